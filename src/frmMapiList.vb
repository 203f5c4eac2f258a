' Lists the Outlook mail folders as a tree and stores the path of the one the user picks in
' OutlookFolder. When the form is shown, it gets the MAPI namespace and calls Recurse_Dropdown,
' which walks the folders depth-first and adds nodes to TreeView1. Because DoEvents runs during
' the walk, Command2 can set cancellist and stop it early. Command1 builds the path from the
' selected node.
Imports Microsoft.Office.Interop
Friend Class frmMapiList

    Dim myNameSpace As Outlook.NameSpace
    ''' <summary>
    ''' Set by Command2 and checked once per mail folder in Recurse_Dropdown.
    ''' </summary>
    Dim cancellist As Boolean

    Private Sub frmMapiList_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
    End Sub

    Private Sub frmMapiList_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

    End Sub

    Private Sub frmMapiList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' do nothing

    End Sub

    Private Sub Recurse_Dropdown(ByVal outlookfolders As Outlook.Folders, ByVal treefolder As TreeNode)

        Dim tagtext As String
        Dim tagvalue As String

        Dim mychildnode As TreeNode = Nothing

        Try

            ' Outlook collections are 1-based, so the loop runs from 1 to Count.
            For nodecount = 1 To outlookfolders.Count

                tagtext = Trim(outlookfolders.Item(nodecount).Name)
                tagvalue = Trim(outlookfolders.Item(nodecount).Name)

                If outlookfolders.Item(nodecount).DefaultItemType = Outlook.OlItemType.olMailItem Then

                    ' A folder with a blank name gets no node, and its subfolders are not listed.
                    mychildnode = Nothing
                    If treefolder Is Nothing Then
                        If Len(tagtext) > 0 And Len(tagvalue) > 0 Then
                            mychildnode = TreeView1.Nodes.Add(tagtext, tagvalue)
                        End If
                    Else
                        If Len(tagtext) > 0 And Len(tagvalue) > 0 Then
                            mychildnode = treefolder.Nodes.Add(tagtext, tagvalue)
                        End If
                    End If
                    If outlookfolders.Item(nodecount).Folders.Count > 0 And mychildnode IsNot Nothing Then
                        Recurse_Dropdown(outlookfolders.Item(nodecount).Folders, mychildnode)
                    End If
                    ' Exit For leaves only the current level. Each enclosing call checks the flag
                    ' again after its recursive call returns, so the stop reaches the top.
                    If cancellist = True Then
                        Exit For
                    End If
                    DoEvents()

                End If

            Next nodecount

        Catch ex As System.Exception

            MsgBox("Error: MapiList:Recurse_Dropdown; Error#: " & Err.Number & "; Desc: " & Err.Description)

        End Try

    End Sub

    Private Sub Command1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command1.Click

        On Error Resume Next
        ' For example, "Inbox" under "Mailbox" gives "\Mailbox\Inbox". If no node is selected, the
        ' error is skipped and OutlookFolder keeps its earlier value.
        OutlookFolder = "\" & TreeView1.SelectedNode.FullPath
        Me.Close()

    End Sub

    Private Sub Command2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command2.Click

        cancellist = True
        Me.Close()

    End Sub

    Private Sub frmMapiList_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus

    End Sub

    Private Sub frmMapiList_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        Try

            With OutlookApplication

                myNameSpace = .GetNamespace("MAPI")
                ' Passing Nothing makes the top-level stores root nodes of TreeView1.
                Recurse_Dropdown(myNameSpace.Folders, Nothing)
                Label1.Visible = False
                ' Both objects are released only after the whole tree has been built from them.
                ReleaseObj(myNameSpace)
                ReleaseObj(OutlookApplication)

            End With

        Catch ex As System.Exception

            MsgBox("Error: MapiList:Form_Load; Error#: " & Err.Number & "; Desc: " & Err.Description)

        End Try

    End Sub

End Class
