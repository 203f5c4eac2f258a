Imports Inhaler3.Ns_Common

''' <summary>
''' Edits one mail-and-folder mapping rule, stored as a string of tagged values in the shared
''' emailFilters array at FilterIndex. Load parses that string into the controls and into private
''' strings that hold the server connection. The connection comes from the frmASP sign-in dialog,
''' and the test and rollup-picker buttons read it. Command1 rebuilds the tagged string with the
''' same tags, writes it back and updates the opener's list. The caller must set EditMode,
''' FilterIndex and opener before the form loads.
''' </summary>
Friend Class frmUserMap
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' FilterIndex is the position in both emailFilters and opener.lstFolderNames, so the two must
    ''' stay aligned; Command1 writes both at this index.
    ''' </summary>
    Public FilterIndex As Integer
    ''' <summary>
    ''' Compared exactly with "EDIT" and "ADD". Any other value makes Load use defaults and Command1
    ''' save nothing, though it still closes the form.
    ''' </summary>
    Public EditMode As String ' ADD or EDIT
    Public opener As frmRules1


    ''' <summary>
    ''' These are plain strings, not controls. They hold the connection settings loaded from the
    ''' spec or returned by cmdASP, are shown only through the labels, and are reused by the test,
    ''' the rollup picker and the save.
    ''' </summary>
    Private spec, txtURL, txtUserName, txtPassword, txtdatabaseid, txtWebToken As String

    Private Sub frmUserMap_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Dispose()
    End Sub

    Private Sub frmUserMap_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        SSTab1.SelectedIndex = 0
        cmbMailType.Items.Add("MAPI Compatible")
        cmbMailType.Items.Add("Outlook")
        cmbMailType.Items.Add("PCR Mail")

        If EditMode = "EDIT" Then

            ' Each ParseXML call passes "" as the default, so a missing tag leaves its field
            ' empty.
            spec = emailFilters(FilterIndex)

            txtMailFolder.Text = ParseXML("FOLDER", spec, Nothing, "")

            txtFolder.Text = ParseXML("DIR", spec, Nothing, "")

            txtUserID.Text = ParseXML("ASSIGN", spec, Nothing, "")

            ' Only the exact value "Y" ticks a box, which matches the "Y" or "" that Command1
            ' writes.
            If ParseXML("MRECURSE", spec, Nothing, "") = "Y" Then ckMailRecurse.Checked = True
            If ParseXML("RECURSE", spec, Nothing, "") = "Y" Then ckFileRecurse.Checked = True


            cmbMailType.Text = ParseXML("MAILTYPE", spec, Nothing, "")

            txtdatabaseid = ParseXML("DATABASE", spec, Nothing, "")
            txtUserName = ParseXML("USERNAME", spec, Nothing, "")
            ' Password and token are saved as Base64 of StrEncode with this same key, so Load and
            ' Command1 must keep the key and the order of the two steps identical.
            txtPassword = StrDecode(DecodeBase64(ParseXML("PASSWORD", spec, Nothing, "")), 272808307, True)
            txtWebToken = StrDecode(DecodeBase64(ParseXML("WEBTOKEN", spec, Nothing, "")), 272808307, True)
            txtURL = ParseXML("URL", spec, Nothing, "")

            lblHostnameText.Text = txtURL
            lblUsernameText.Text = txtUserName
            lblDatabaseText.Text = txtdatabaseid

            tbRollup.Text = ParseXML("ROLLUP", spec, Nothing, "")

            ' Val gives 0 for an empty or non-numeric tag, so an older spec without these tags
            ' loads unchecked.
            ckIntlFile.Checked = IIf(Val(ParseXML("INTLFILE", spec, Nothing, "")) = 1, True, False)
            ckIntlMail.Checked = IIf(Val(ParseXML("INTLMAIL", spec, Nothing, "")) = 1, True, False)
            ' A missing tag counts as enabled, because Command1 writes "" for enabled and "N" only
            ' for disabled.
            If ParseXML("ENABLED", spec, Nothing, "") = "N" Then
                ckEnabled.Checked = False
            Else
                ckEnabled.Checked = True
            End If
            If Len(cmbMailType.Text) = 0 Then cmbMailType.Text = "Outlook"
        Else
            cmbMailType.Text = "Outlook"
            ckEnabled.Checked = True
        End If

        Dim ToolTip1 As New ToolTip
        ToolTip1.SetToolTip(Button2, "Clear Rollup List Selection")

    End Sub

    Private Sub Command3_Click(sender As Object, e As EventArgs) Handles Command3.Click
        Dim asmCommands As String = ""
        Dim sResponse As String = ""
        Dim sPassword As String = ""
        ' With no URL on the form the test is skipped.
        If Trim(txtURL) <> "" Then
            Dim sTestURL As String
            If Trim(txtURL) <> "" Then
                sTestURL = Trim(txtURL)
            Else
                sTestURL = Trim("")
            End If
            sTestURL = sTestURL & "/pcrbin/inhale2.exe"


            Dim asCommand As String = "<TESTPCRURL><ACTION>TEST</ACTION>" & vbNewLine &
                                      "<Sender>" & vbNewLine &
                                      "<Id>" & txtdatabaseid & "</Id>" & vbNewLine &
                                      "<Credential type=""clear"">" & txtPassword & "</Credential>" & vbNewLine &
                                      "<Username>" & txtUserName & "</Username><webtoken>" & txtWebToken & "</webtoken>" & vbNewLine &
                                      "</Sender></TESTPCRURL>"


            sResponse = PostXMLData(asCommand, sTestURL, 60)
            ' Success is judged only by the reply starting with "DATABASE". Any other reply,
            ' including an empty one, is replaced by a fixed message.
            If Strings.Left(sResponse, 8) <> "DATABASE" Then
                sResponse = "It appears that the inhale2.exe cgi does not exist on your server. Please contact SelleLor for assistance."
            End If
            MsgBox(sResponse)
        Else
            MsgBox("Test Not Run. Using Current Connection.")
        End If
    End Sub
    Private Sub Command1_Click(sender As Object, e As EventArgs) Handles Command1.Click


        ' The tags mirror the ones Load reads. Checkboxes become "Y" or "", 1 or 0, and ENABLED is
        ' inverted to "" or "N".
        Dim mappingspec As String = "<MAILTYPE>" & cmbMailType.Text & "</MAILTYPE><FOLDER>" & txtMailFolder.Text & "</FOLDER><MRECURSE>" & IIf(ckMailRecurse.Checked, "Y", "") & "</MRECURSE><DIR>" & txtFolder.Text & "</DIR>" &
            "<RECURSE>" & IIf(ckFileRecurse.Checked, "Y", "") & "</RECURSE><URL>" & txtURL & "</URL><ASSIGN>" & txtUserID.Text & "</ASSIGN><DATABASE>" & txtdatabaseid & "</DATABASE><USERNAME>" & txtUserName & "</USERNAME>" &
            "<PASSWORD>" & EncodeBase64(StrEncode(txtPassword, 272808307, True)) & "</PASSWORD><WEBTOKEN>" & EncodeBase64(StrEncode(txtWebToken, 272808307, True)) & "</WEBTOKEN><INTLFILE>" & IIf(ckIntlFile.Checked, 1, 0) & "</INTLFILE><INTLMAIL>" & IIf(ckIntlMail.Checked, 1, 0) & "</INTLMAIL><ENABLED>" & IIf(ckEnabled.Checked, "", "N") & "</ENABLED><ROLLUP>" & tbRollup.Text & "</ROLLUP>"

        If EditMode = "EDIT" Then
            emailFilters(FilterIndex) = mappingspec
            opener.lstFolderNames.Items(FilterIndex) = "User Name: " & txtUserID.Text & " Folder: " & Trim(txtMailFolder.Text & " " & txtFolder.Text)
        End If

        If EditMode = "ADD" Then
            opener.lstFolderNames.Items.Add("User Name: " & txtUserID.Text & " Folder: " & Trim(txtMailFolder.Text & " " & txtFolder.Text))
            ' The list item is added first, so after ReDim Preserve the array upper bound equals
            ' the new item count. The caller must already have set FilterIndex to the new slot.
            ReDim Preserve emailFilters(opener.lstFolderNames.Items.Count)
            emailFilters(FilterIndex) = mappingspec
        End If
        Close()
    End Sub

    Private Sub Command2_Click(sender As Object, e As EventArgs) Handles Command2.Click
        ' Errors raised while closing are ignored.
        On Error Resume Next
        Close()
    End Sub

    Private Sub txtUserName_TextChanged(sender As Object, e As EventArgs)
        txtUserID.Text = sender.text
    End Sub

    Private Sub Command4_Click(sender As Object, e As EventArgs) Handles Command4.Click
        ' Cancelling or returning an empty path leaves the folder unchanged.
        If FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
        If Len(FolderBrowserDialog1.SelectedPath) > 0 Then txtFolder.Text = FolderBrowserDialog1.SelectedPath
    End Sub

    Private Sub Command5_Click(sender As Object, e As EventArgs) Handles Command5.Click
        ' The picker dialogs return their choice through the shared OutlookFolder value, and an
        ' empty value means nothing was chosen. A mail type that matches no case does nothing.
        Select Case cmbMailType.Text
            Case Is = "PCR Mail"
                frmPCRFolderList.ShowDialog()
                If OutlookFolder <> "" Then txtMailFolder.Text = OutlookFolder
                frmPCRFolderList.Dispose()

            Case Is = "Outlook"
                frmMapiList.ShowDialog()
                If OutlookFolder <> "" Then txtMailFolder.Text = CheckPath(OutlookFolder)
                frmMapiList.Dispose()
            Case Is = "MAPI Server"
                MsgBox("MAPI Server Not Implemented")
        End Select
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        On Error Resume Next
        Cursor.Current = Cursors.WaitCursor

        ' The picker uses the connection currently on this form, including one obtained through
        ' cmdASP but not yet saved.
        Dim Information As New clsInhalerInfoStructure
        With Information
            .AssignedUser = txtUserID.Text
            .DatabaseUser = txtUserName
            .DatabaseURL = txtURL
            .DatabasePassword = txtPassword
            .WebToken = txtWebToken
            .DatabaseId = txtdatabaseid
        End With

        Dim frm As New frmDropdown
        frm.Opener = Information
        frm.DropdownType = "ROLLUP"
        frm.DropdownCaption = "Please Select a Rollup List"
        frm.ShowDialog()

        ' The picked item is tagged text. A code of "A1" with description "Sales" shows as "A1 -
        ' Sales".
        If Len(frm.selecteditem) > 0 Then
            tbRollup.Text = ParseXML("code", frm.selecteditem, Nothing, "") & " - " & ParseXML("description", frm.selecteditem, Nothing, "")
        End If

        frm.Close()
        Cursor.Current = Cursors.Default

    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        tbRollup.Text = ""
    End Sub


    Private Sub cmdASP_Click(sender As Object, e As EventArgs) Handles cmdASP.Click
        Dim myfrm As New frmASP

        If Len(txtURL) = 0 Then
            myfrm.sURL = ""
        Else
            If InStr(1, txtURL, "uid=", CompareMethod.Text) = 0 Then
                myfrm.sURL = txtURL & "/pcr.asp?uid=" & txtdatabaseid
            Else
                myfrm.sURL = txtURL
            End If
        End If

        myfrm.sUsername = txtUserName
        myfrm.sDatabaseId = txtdatabaseid

        myfrm.ShowDialog()

        Dim ret As frmASP.AccessTokenResponse = myfrm.Response

        ' Only a non-empty token counts as a sign-in; otherwise every field stays as it was. The
        ' password is cleared because the token is used in its place.
        If Len(ret.WebToken) > 0 Then
            txtURL = ret.Host
            txtUserName = ret.login
            txtPassword = ""
            txtdatabaseid = ret.UID
            txtWebToken = ret.WebToken

            ' Parse URL so that only the hostname is displayed
            Dim myuri As New Uri(ret.Host)
            ' Keeps only the host name: any path, query or port is dropped and the scheme is
            ' always https.
            txtURL = ("https://" & myuri.Host)
            lblHostnameText.Text = myuri.Host
            lblUsernameText.Text = txtUserName
            lblDatabaseText.Text = txtdatabaseid
        End If

        myfrm.Close()

    End Sub

End Class
