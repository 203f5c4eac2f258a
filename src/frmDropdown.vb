''' <summary>
''' Asks the recruiting server for a list (DropdownType, such as ROLLUP) with the Opener's
''' connection, and leaves the chosen entry in selecteditem as &lt;code&gt;…&lt;/code&gt;&lt;description&gt;…&lt;/description&gt;.
''' </summary>
Friend Class frmDropdown
    Public Opener As modInhalerRun.clsInhalerInfoStructure
    Public DropdownType As String
    Public DropdownCaption As String
    Public selecteditem As String = ""

    Private Sub frmDropdown_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Text = DropdownCaption
        lblCaption.Text = DropdownCaption
        Dim request As String = "<ACTION>GETDROPDOWN</ACTION>" & vbCrLf & "<Sender>" & vbCrLf & "<Id>" & Opener.DatabaseId & "</Id>" & vbCrLf & "<Credential type=""clear"">" & Opener.DatabasePassword & "</Credential>" & vbCrLf & "<Username>" & Opener.DatabaseUser & "</Username><webtoken>" & Opener.WebToken & "</webtoken>" & vbCrLf & "<DropdownType>" & DropdownType & "</DropdownType>" & vbCrLf & "</Sender>" & vbCrLf
        Dim reply As String = PostXMLData(request, Opener)
        Dim n As Integer = 0
        Dim entry As String = ParseXML("item0", reply)
        Do While Len(entry) > 0
            lstItems.Items.Add(New ListItem With {.Entry = entry})
            n += 1
            entry = ParseXML("item" & n, reply)
        Loop
        If n = 0 Then lblCaption.Text = "The server returned no entries."
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click, lstItems.DoubleClick
        If lstItems.SelectedItem IsNot Nothing Then selecteditem = lstItems.SelectedItem.Entry
        Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        selecteditem = ""
        Close()
    End Sub

    Private Class ListItem
        Public Entry As String
        Public Overrides Function ToString() As String
            Return ParseXML("code", Entry) & " - " & ParseXML("description", Entry)
        End Function
    End Class
End Class
