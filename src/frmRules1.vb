''' <summary>
''' Edits import rules kept in the rules* variables and in the importfiltersxml and emailspecsxml
''' strings, and writes them back when the form closes. On load, LoadFilterArray and LoadEmailArray
''' parse the two XML strings into the importFilters and emailFilters arrays and their list boxes,
''' and each rules* value is copied into its control. While the form is open, the filter editors
''' write straight into importFilters through Update_Import2. Folder mappings are added or edited
''' through frmUserMap dialogs, and label clicks switch between three panels like tabs. On
''' FormClosed, Save_Rule_Settings rebuilds both XML strings from the arrays, copies the controls
''' back into the rules* variables and calls WriteInhalerRules, so any way of closing the form
''' saves.
''' </summary>
Friend Class frmRules1
    Inherits System.Windows.Forms.Form

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Close()

    End Sub
    Private Sub frmRules1_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        Save_Rule_Settings()

    End Sub
    ''' <summary>
    ''' Runs from FormClosed. Each XML string is assigned the HTMLsourceReset result that follows
    ''' its own group of Send calls on the same codebloc. On Error Resume Next lets a failing step
    ''' be skipped so the remaining values are still copied and written.
    ''' </summary>
    Private Function Save_Rule_Settings()

        Dim modobj As New codebloc

        On Error Resume Next

        Dim loopy As Integer, i As Integer
        Dim x As Integer
        Dim xx As Integer
        x = 0
        xx = 0

        importspecsxml = ""
        importfiltersxml = ""
        emailspecsxml = ""

        ' This HTMLsourceReset comes before any Send on the new codebloc.
        importspecsxml = modobj.HTMLsourceReset
        ' xx counts only named filters, so the tags are renumbered without gaps. With entries A, a
        ' cleared slot and C, the output is IMPORTFILTER0 for A and IMPORTFILTER1 for C.
        ' LoadFilterArray stops at the first missing number, so a gap would hide every later
        ' filter.
        For loopy = 0 To Ubound(importFilters)
            ' Entries blanked by Clear_Import2 have an empty name and are dropped here, which is
            ' how a deleted filter leaves the saved XML.
            If importFilters(loopy).name <> "" Then


                modobj.Send("<IMPORTFILTER" & xx & ">", vbCrLf)
                modobj.Send("<Name>" & "" & importFilters(loopy).name & "</Name>", vbCrLf)
                modobj.Send("<Mustcontain>" & "" & importFilters(loopy).MustContain & "</Mustcontain>", vbCrLf)
                modobj.Send("<MayContain>" & "" & importFilters(loopy).MayContain & "</MayContain>", vbCrLf)
                modobj.Send("<Identification>" & "" & importFilters(loopy).Identification & "</Identification>", vbCrLf)
                modobj.Send("</IMPORTFILTER" & xx & ">", vbCrLf)

                xx = xx + 1

            End If
        Next loopy

        importfiltersxml = modobj.HTMLsourceReset
        For i = 0 To Ubound(emailFilters)
            If emailFilters(i) <> "" Then
                ' The stored mapping text follows the opening tag unchanged, and x renumbers from
                ' 0 as above, matching the EMAILFILTER scan in LoadEmailArray.
                modobj.Send("<EMAILFILTER" & "" & x & ">" & emailFilters(i), vbCrLf)
                modobj.Send("</EMAILFILTER" & x & ">", vbCrLf)
                x = x + 1
            End If
        Next i

        emailspecsxml = modobj.HTMLsourceReset
        ' Val turns non-numeric or empty text into 0, so an empty size box saves 0.
        rulesMinResumeSize = Val(txtMinResSize.Text)
        rulesMaxResumeSize = Val(txtMaxResSize.Text)
        rulesMapilog = txtMAPILogPath.Text
        rulesMapidisable = chkDisableLocalLogging.Checked
        rulesmoveInbox = chkMove2Subfolders.Checked
        rulesignoreList = txtIgnoreList.Text

        ' Only a checked button changes the value; if none is checked, the previous
        ' rulesblFName2PosID stays.
        If RadioPosIdNone.Checked Then rulesblFName2PosID = 0
        If RadioPosIdFolder.Checked Then rulesblFName2PosID = 1
        If RadioPosIdSubject.Checked Then rulesblFName2PosID = 2

        rulesblstoremailbody = ckEmailBody.Checked

        ' Codes 1, 4 and 5 are written here. Load maps 0, 1 and 2 all to radioDupeFnLnEm, so a
        ' stored 0 or 2 comes back as 1 once the form is closed.
        If radioDupeFnLnEm.Checked = True Then rulesblDupCheck = 1
        If radioFLEOnly.Checked = True Then rulesblDupCheck = 4
        If radioFLEow.Checked = True Then rulesblDupCheck = 5

        rulesMinResumeSize = Val(txtMinResSize.Text)
        rulesMaxResumeSize = Val(txtMaxResSize.Text)
        rulesMapilog = txtMAPILogPath.Text
        rulesignoreList = txtIgnoreList.Text

        rulesmonitormins = Val(tbMonitorMins.Text)
        rulesoverwriteempty = cbnullfields.Checked

        ' Saved as 1 or 0; Load treats any value above 0 as checked.
        If ckSendReceive.Checked = True Then
            rulessendreceive = 1
        Else
            rulessendreceive = 0
        End If

        ' Called last, after every rules* value and both XML strings above have been updated.
        WriteInhalerRules()


    End Function
    ''' <summary>
    ''' emailFilters is set to Nothing first, so after the ReDim it holds one empty string.
    ''' importFilters keeps only its element 0, which LoadFilterArray overwrites when at least one
    ''' filter is stored.
    ''' </summary>
    Private Sub frmRules1_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Load

        On Error Resume Next


        Me.lstFilters.Items.Clear()
        Me.lstFolderNames.Items.Clear()
        emailFilters = Nothing
        ReDim Preserve importFilters(0)
        ReDim Preserve emailFilters(0)
        LoadFilterArray()
        LoadEmailArray()

        txtMinResSize.Text = Val(rulesMinResumeSize)
        txtMaxResSize.Text = Val(rulesMaxResumeSize)
        txtMAPILogPath.Text = rulesMapilog
        chkDisableLocalLogging.Checked = rulesMapidisable
        chkMove2Subfolders.Checked = rulesmoveInbox
        Dim loopy As Integer = 0
        txtIgnoreList.Text = rulesignoreList
        tbMonitorMins.Text = CStr(rulesmonitormins)
        ' Only True touches the box; False leaves it as it already was.
        If rulesoverwriteempty = True Then
            cbnullfields.Checked = True
        End If
        'Dupe Handling Rules


        If rulesblDupCheck = 0 Or rulesblDupCheck = 1 Or rulesblDupCheck = 2 Then radioDupeFnLnEm.Checked = True
        If rulesblDupCheck = 4 Then radioFLEOnly.Checked = True
        If rulesblDupCheck = 5 Then radioFLEow.Checked = True

        If rulessendreceive > 0 Then
            ckSendReceive.Checked = True
        End If


        'Set the Folder Name If with PosID Radio buttons
        If rulesblFName2PosID = 0 Then RadioPosIdNone.Checked = True
        If rulesblFName2PosID = 1 Then RadioPosIdFolder.Checked = True
        If rulesblFName2PosID = 2 Then RadioPosIdSubject.Checked = True
        ckEmailBody.Checked = rulesblstoremailbody

        ' All three panels share one left position; the label clicks show one at a time.
        Panel1.Left = Label2.Left
        Panel2.Left = Label2.Left
        Panel3.Left = Label2.Left


    End Sub
    ''' <summary>
    ''' SelectedPath is checked rather than the dialog result; an empty path leaves the text box
    ''' unchanged.
    ''' </summary>
    Private Sub cmdBrowseMapiPath_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBrowseMapiPath.Click


        FolderBrowserDialog1.ShowDialog()
        If Len(FolderBrowserDialog1.SelectedPath) > 0 Then
            txtMAPILogPath.Text = FolderBrowserDialog1.SelectedPath
        End If

    End Sub
    ''' <summary>
    ''' Reads the chosen .rul file under inhaleruserpath and takes its Name element. A rule named
    ''' General in any case, or with a blank name, is refused with a warning.
    ''' </summary>
    Private Sub cmdOpenRules_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        Dim rulename As String
        Dim perm As String
        Dim rulesdoc As String

        OpenFileDialog1.Reset()
        OpenFileDialog1.Filter = "Inhaler Rule (*.rul)|*.rul"
        OpenFileDialog1.ShowDialog()

        perm = OpenFileDialog1.FileName
        If perm <> "" Then

            rulesdoc = My.Computer.FileSystem.ReadAllText(inhaleruserpath & "\" & perm)
            rulename = ParseXML("Name", rulesdoc, Nothing, "")

            If LCase(rulename) = "general" Or Trim(rulename) = "" Then
                MsgBox("You can not replace the 'General' rule!", MsgBoxStyle.Exclamation)
                Exit Sub
            End If

        End If

    End Sub
    ''' <summary>
    ''' Blanks the first filter whose name matches exactly, with case counting. The slot stays, so
    ''' array indices do not shift, and Save_Rule_Settings then skips it because its name is empty.
    ''' </summary>
    Public Sub Clear_Import2(ByVal filterid As String)

        On Error Resume Next
        Dim loopy As Integer
        For loopy = 0 To Ubound(importFilters)
            If filterid = importFilters(loopy).name Then
                importFilters(loopy).name = ""
                importFilters(loopy).MustContain = ""
                importFilters(loopy).MayContain = ""
                importFilters(loopy).Identification = ""

                Exit For
            End If
        Next loopy

    End Sub
    ''' <summary>
    ''' Shows the matching filter's MayContain and Identification in the editors. MustContain has no
    ''' editor here and is left as loaded.
    ''' </summary>
    Public Sub Reposition_Import2(ByVal filterid As String)

        On Error Resume Next
        Dim loopy As Integer
        For loopy = 0 To Ubound(importFilters)
            If filterid = importFilters(loopy).name Then
                txtContains.Text = importFilters(loopy).MayContain
                cmbFilterIdentifier.Text = importFilters(loopy).Identification
                Exit For
            End If
        Next loopy

    End Sub
    ''' <summary>
    ''' The "(Empty)" seed only makes the loop run at least once. It parses EMAILFILTER0,
    ''' EMAILFILTER1 and so on, stopping at the first number missing from emailspecsxml. Array index
    ''' and list position therefore match, which btnDeleteFolder and lstFolderNames_DoubleClick rely
    ''' on.
    ''' </summary>
    Public Sub LoadEmailArray()

        On Error Resume Next
        Dim emailstring As String
        Dim loopy As Integer, x As Integer
        loopy = 0
        x = 0
        emailstring = "(Empty)"
        Do While emailstring <> ""
            emailstring = ParseXML("EMAILFILTER" & loopy, emailspecsxml, Nothing, "")
            If emailstring <> "" Then
                ReDim Preserve emailFilters(loopy)
                emailFilters(loopy) = emailstring
                ' With ASSIGN U1, FOLDER Jobs and an empty DIR, Trim drops the trailing space and
                ' the item reads "User Name: U1 Folder: Jobs".
                lstFolderNames.Items.Add("User Name: " & ParseXML("ASSIGN", emailstring, Nothing, "") & " Folder: " & Trim(ParseXML("FOLDER", emailstring, Nothing, "") & " " & ParseXML("DIR", emailstring, Nothing, "")))
            End If

            loopy = loopy + 1
        Loop

    End Sub
    ''' <summary>
    ''' Copies the two editors into the first filter with that name. It runs on every key and mouse
    ''' release in either editor, so importFilters follows the editors as the user types and Save
    ''' needs no separate apply step.
    ''' </summary>
    Public Sub Update_Import2(ByVal filterid As String)

        On Error Resume Next


        Dim loopy As Integer
        For loopy = 0 To Ubound(importFilters)
            If filterid = importFilters(loopy).name Then
                importFilters(loopy).MayContain = txtContains.Text
                importFilters(loopy).Identification = cmbFilterIdentifier.Text
                Exit For
            End If
        Next loopy


    End Sub
    ''' <summary>
    ''' Names are compared ignoring case, so "Resume" is refused when "resume" exists. The new
    ''' filter is appended at Ubound+1 and selected, which fires lstFilters_SelectedIndexChanged and
    ''' loads its empty fields into the editors.
    ''' </summary>
    Private Sub cmdAddFilter_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAddFilter.Click

        On Error Resume Next

        Dim filtername As String, i As Integer
        Dim loopy As Integer
        filtername = Trim(InputBox("Enter Name or Description of Filter:", "", "", -1, -1))
        If filtername <> "" Then
            For loopy = 0 To Ubound(importFilters)
                If LCase(importFilters(loopy).name) = LCase(filtername) Then
                    MsgBox("Name in use. Please enter another.")
                    Exit Sub
                End If
            Next loopy
            ReDim Preserve importFilters(Ubound(importFilters) + 1)
            importFilters(Ubound(importFilters)).name = filtername
            lstFilters.Items.Add(filtername)
            lstFilters.SelectedIndex = lstFilters.Items.Count - 1
        End If


    End Sub
    ''' <summary>
    ''' Clears the selected filter in the array, then rebuilds the list from named entries only.
    ''' List positions can then differ from array indices, so lookups go by name, not by index.
    ''' </summary>
    Private Sub cmdDeleteFilter_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDeleteFilter.Click

        On Error Resume Next
        Dim loopy As Integer
        Dim result As String
        result = MsgBox("Are you sure you want to delete this filter?", MsgBoxStyle.Question + MsgBoxStyle.YesNo)
        If result = MsgBoxResult.No Then
            Exit Sub
        End If
        If lstFilters.SelectedIndex < 0 Then Exit Sub

        Clear_Import2(lstFilters.Items.Item(lstFilters.SelectedIndex))
        lstFilters.Items.Clear()
        For loopy = 0 To Ubound(importFilters)
            If importFilters(loopy).name <> "" Then
                lstFilters.Items.Add(importFilters(loopy).name)
            End If
        Next loopy

        ' With an empty list SetSelected raises an error, and On Error Resume Next moves on to
        ' clearing the editors below.
        lstFilters.SetSelected(0, True)
        If lstFilters.Items.Count = 0 Then
            txtContains.Text = ""
            cmbFilterIdentifier.Text = ""
        End If


    End Sub
    ''' <summary>
    ''' FilterIndex is the current item count, one past the last mapping, with EditMode ADD;
    ''' frmUserMap gets this form through opener.
    ''' </summary>
    Private Sub btnAddFolder_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnAddFolder.Click


        On Error Resume Next
        Dim usermap As New frmUserMap
        usermap.opener = Me

        usermap.FilterIndex = Val(lstFolderNames.Items.Count)
        usermap.EditMode = "ADD"
        usermap.ShowDialog()


    End Sub
    ''' <summary>
    ''' Removes the selected mapping from both emailFilters and the list. This relies on both
    ''' following the same order from LoadEmailArray.
    ''' </summary>
    Private Sub btnDeleteFolder_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnDeleteFolder.Click


        Dim MyAnswer As Short

        'Convert emailFilters array to an Arraylist type.
        Dim myEmails As ArrayList = New ArrayList(emailFilters.ToList)

        Try
            MyAnswer = MsgBox("Are you sure you want to delete this mapping?", MsgBoxStyle.YesNo + MsgBoxStyle.Question)
            If MyAnswer = MsgBoxResult.Yes Then

                Dim s As Integer
                ' With no selection s is -1, so myEmails(s) throws and the Catch shows the error
                ' text before either collection changes.
                s = lstFolderNames.SelectedIndex

                'Remove the selected item based on the listboxs selected index.
                myEmails.Remove(myEmails(s))

                'Convert the Array List back into a string() and assign it to our original emailfilters array.
                emailFilters = myEmails.ToArray(GetType(System.String))

                'Remove the selected item from the listbox.
                lstFolderNames.Items.Remove(lstFolderNames.Items(lstFolderNames.SelectedIndex))
            End If
        Catch
            MsgBox(Err.Description)
        End Try
    End Sub
    ''' <summary>
    ''' Loads the editors for the newly selected filter, looked up by its name.
    ''' </summary>
    Private Sub lstFilters_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstFilters.SelectedIndexChanged

        Reposition_Import2(lstFilters.Items.Item(lstFilters.SelectedIndex))

    End Sub
    ''' <summary>
    ''' KeyUp and MouseUp on both editors push their contents back through Update_Import2. The -1
    ''' check skips this when no filter is selected.
    ''' </summary>
    Private Sub txtContains_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtContains.KeyUp
        If lstFilters.SelectedIndex = -1 Then Exit Sub
        Update_Import2(lstFilters.Items.Item(lstFilters.SelectedIndex))

    End Sub
    Private Sub txtContains_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles txtContains.MouseUp
        If lstFilters.SelectedIndex = -1 Then Exit Sub
        Update_Import2(lstFilters.Items.Item(lstFilters.SelectedIndex))

    End Sub
    Private Sub cmbFilterIdentifier_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles cmbFilterIdentifier.KeyUp
        If lstFilters.SelectedIndex = -1 Then Exit Sub
        Update_Import2(lstFilters.Items.Item(lstFilters.SelectedIndex))

    End Sub
    Private Sub cmbFilterIdentifier_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmbFilterIdentifier.MouseUp
        If lstFilters.SelectedIndex = -1 Then Exit Sub
        Update_Import2(lstFilters.Items.Item(lstFilters.SelectedIndex))

    End Sub
    ''' <summary>
    ''' Opens the mapping dialog in EDIT mode for the selected row, whose index equals the
    ''' emailFilters index.
    ''' </summary>
    Private Sub lstFolderNames_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstFolderNames.DoubleClick


        On Error Resume Next
        Dim usermap As New frmUserMap
        usermap.opener = Me

        usermap.FilterIndex = lstFolderNames.SelectedIndex
        usermap.EditMode = "EDIT"
        usermap.ShowDialog()


    End Sub
    ''' <summary>
    ''' Uses the same numbered-tag scan as LoadEmailArray. Because the loop stops at the first
    ''' missing tag, x equals loopy whenever a filter is stored.
    ''' </summary>
    Public Sub LoadFilterArray()
        On Error Resume Next
        Dim loopy As Integer, filterstring As String, x As Integer
        loopy = 0
        x = 0
        filterstring = "(Empty)"
        Do While filterstring <> ""
            filterstring = ParseXML("IMPORTFILTER" & loopy, importfiltersxml, Nothing, "")
            If filterstring <> "" Then
                ReDim Preserve importFilters(x)
                importFilters(x).name = ParseXML("NAME", filterstring, Nothing, "")
                importFilters(x).MustContain = ParseXML("MUSTCONTAIN", filterstring, Nothing, "")
                importFilters(x).MayContain = ParseXML("MAYCONTAIN", filterstring, Nothing, "")
                importFilters(x).Identification = ParseXML("IDENTIFICATION", filterstring, Nothing, "")
                lstFilters.Items.Add(importFilters(x).name)
                x = x + 1
            End If
            loopy = loopy + 1
        Loop
        ' Selecting item 0 fires SelectedIndexChanged and fills the editors. With no filters it
        ' raises an error, which On Error Resume Next passes over.
        lstFilters.SetSelected(0, True)

    End Sub
    ''' <summary>
    ''' Adds OldValue minus NewValue, so moving the bar up one step raises the size by one: text 50,
    ''' OldValue 10 and NewValue 9 give 51. Results of 0 or less are ignored, so scrolling never
    ''' sets a value below 1.
    ''' </summary>
    Private Sub VScroll1_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles VScroll1.Scroll

        Dim itmp As Integer
        itmp = Val(txtMinResSize.Text) + (eventArgs.OldValue - eventArgs.NewValue)
        If itmp > 0 Then txtMinResSize.Text = CStr(itmp)

    End Sub
    Private Sub VScroll2_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles VScroll2.Scroll
        Dim itmp As Integer
        itmp = Val(txtMaxResSize.Text) + (eventArgs.OldValue - eventArgs.NewValue)

        If itmp > 0 Then txtMaxResSize.Text = CStr(itmp)
    End Sub
    ''' <summary>
    ''' Warns on every click, including a repeat click; the choice is saved as rulesblDupCheck 5.
    ''' </summary>
    Private Sub radioFLEow_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles radioFLEow.Click
        MsgBox("WARNING: This setting can result in data fields being overwritten by newly submitted information. Be sure to fully understand how this feature operates before setting this option.", MsgBoxStyle.Exclamation, "DorsaVo Inhaler")
    End Sub
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Labels 2, 3 and 4 act as tabs for panels 1, 2 and 3. The clicked label is shaded Gainsboro,
    ''' the others take the form's back color, and only the matching panel is shown.
    ''' </summary>
    Private Sub Label2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label2.Click

        sender.BackColor = Color.Gainsboro
        Label4.BackColor = Me.BackColor
        Label3.BackColor = Me.BackColor
        Panel1.Visible = True
        Panel2.Visible = False
        Panel3.Visible = False

    End Sub

    Private Sub Label3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label3.Click

        sender.BackColor = Color.Gainsboro
        Label2.BackColor = Me.BackColor
        Label4.BackColor = Me.BackColor
        Panel1.Visible = False
        Panel2.Visible = True
        Panel3.Visible = False

    End Sub

    Private Sub Label4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label4.Click

        sender.BackColor = Color.Gainsboro
        Label2.BackColor = Me.BackColor
        Label3.BackColor = Me.BackColor
        Panel1.Visible = False
        Panel2.Visible = False
        Panel3.Visible = True

    End Sub
End Class
