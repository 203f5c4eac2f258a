Imports System.Xml

''' <summary>
''' Lists the recruiting server's mail folders as a tree; OK leaves the chosen one in OutlookFolder
''' as "description -- (intcode)", the form ParsePCRmailFolder reads back, and Cancel leaves it empty.
''' </summary>
Friend Class frmPCRFolderList

    Private Sub frmPCRFolderList_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        OutlookFolder = ""
        TreeView1.Nodes.Clear()
        Try
            Dim request As String = "<ACTION>GETPCRMAILFOLDERSV3</ACTION>" & vbCrLf & "<Sender>" & vbCrLf & "<Id>" & configdatabaseid & "</Id>" & vbCrLf & "<Credential type=""clear"">" & configpassword & "</Credential>" & vbCrLf & "<Username>" & configlogin & "</Username><webtoken>" & configwebtoken & "</webtoken>" & vbCrLf & "</Sender>" & vbCrLf
            Dim folderDOM As New XmlDocument
            folderDOM.LoadXml("<root>" & ParseXML("folders", PostXMLData(request, configurl & "/pcrbin/inhale2.exe", 60)) & "</root>")
            Recurse_Dropdown(folderDOM.DocumentElement.ChildNodes, TreeView1.Nodes)
            TreeView1.ExpandAll()
            Label1.Visible = False
        Catch ex As Exception
            Label1.Text = "The mail folders could not be read."
        End Try
    End Sub

    Private Sub Recurse_Dropdown(ByVal XMLnodes As XmlNodeList, ByVal treefolder As TreeNodeCollection)
        For Each node As XmlNode In XMLnodes
            If node.Name = "code" Then
                Dim child As TreeNode = treefolder.Add(node.Attributes("description").Value)
                child.Tag = node.Attributes("description").Value & " -- (" & node.Attributes("intcode").Value & ")"
                Recurse_Dropdown(node.ChildNodes, child.Nodes)
            End If
        Next
    End Sub

    Private Sub Command1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Command1.Click
        If TreeView1.SelectedNode IsNot Nothing Then OutlookFolder = TreeView1.SelectedNode.Tag
        Close()
    End Sub

    Private Sub Command2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Command2.Click
        OutlookFolder = ""
        Close()
    End Sub
End Class
