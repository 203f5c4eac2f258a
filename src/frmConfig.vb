''' <summary>
''' A settings dialog for the shared config values: Load copies them into the controls, and closing
''' the form writes them back through Save_Ini and then disposes the form. cmdASP runs a sign-in
''' through frmASP and replaces the host, login, database id and web token. cmdTest posts a test
''' message to the server with those values, Button1 picks a rollup list, and ckAuto adds or removes
''' a Windows autorun entry. checkforchange stays False until Load has filled the controls, which
''' keeps Reset_Rollup from clearing the rollup during that first fill.
''' </summary>
Class frmconfig
    ''' <summary>
    ''' Read only by Reset_Rollup, which does nothing while this is False.
    ''' </summary>
    Dim checkforchange As Boolean = False


    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Me.Close()
    End Sub

    Private Sub cmdASP_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdASP.Click
        Dim myfrmASP As New Inhaler3.frmASP
        If InStr(1, configurl, "uid=", vbTextCompare) = 0 Then
            myfrmASP.sURL = configurl & "/pcr.asp?uid=" & configdatabaseid
        Else
            myfrmASP.sURL = configurl
        End If
        myfrmASP.sUsername = configlogin
        myfrmASP.sDatabaseId = configdatabaseid
        myfrmASP.ShowDialog()


        With myfrmASP.Response
            ' Only a non-empty WebToken counts as a successful sign-in, so a cancelled or failed
            ' dialog leaves every setting as it was. The stored password is blanked because the
            ' token is used from now on.
            If Len(.WebToken) > 0 Then
                configurl = .Host
                configlogin = .login
                configpassword = ""
                configdatabaseid = .UID
                configwebtoken = .WebToken
                ' New Uri throws if .Host is not an absolute address, and nothing in this handler
                ' catches it.
                Dim theuri As Uri = New Uri(.Host)
                configurl = "https://" & theuri.Host
                ' After sign-in a rollup chosen for the old database no longer applies, so it is
                ' cleared. Reset_Rollup only does this once Load has finished.
                Reset_Rollup()
                lblHostnameText.Text = theuri.Host
                lblUsernameText.Text = configlogin
                lblDatabaseText.Text = configdatabaseid
              End If
        End With

        myfrmASP.Close()

    End Sub


    Private Sub frmconfig_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' This runs before Dispose because Save_Ini reads its values from the form's controls.
        Save_Ini()
        Me.Dispose()

    End Sub

    Private Sub frmconfig_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try


            Dim filesizer As Integer
            Dim creatini As Boolean
            ' FileLen throws when the file does not exist yet (first run).
            Try
                filesizer = FileLen(inhaleruserpath & "\inhaler2.ini")
                creatini = False
            Catch
                creatini = True
            End Try

            ' The comparison is case-sensitive. A configurl without a lowercase "http", or one
            ' that is not a well-formed address, leaves the labels at "(not configured)".
            Dim theuri As Uri = Nothing
            If InStr(1, configurl, "http", CompareMethod.Binary) > 0 AndAlso Uri.TryCreate(configurl, UriKind.Absolute, theuri) Then

                lblHostnameText.Text = theuri.Host
                lblUsernameText.Text = configlogin
                lblDatabaseText.Text = configdatabaseid
            End If


            tbMAPIProfile.Text = configmapiprofile
            tbMAPIPassword.Text = configmapipassword
            tbRollup.Text = configrollup
            ckAuto.Checked = configautolaunch
            ckUseProxieServer.Checked = configuseproxyserver

            ' Set last, so that only changes made after the controls are filled can clear the
            ' rollup.
            checkforchange = True
            Dim toolt2 As New ToolTip()
            toolt2.SetToolTip(Button2, "Clear Rollup List Selection")
        Catch ex As Exception

        End Try

    End Sub

    Private Sub cmdTest_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdTest.Click
        Try
            Dim result As String = ""
            Dim strdata As String

            ' The message carries the stored database id, password, login and web token, one tag
            ' per line.
            strdata = "<ACTION>TEST</ACTION>" & vbCrLf & "<Sender>" & vbCrLf & "<Id>" & configdatabaseid & "</Id>" & vbCrLf & "<Credential type=""clear"">" & configpassword & "</Credential>" & vbCrLf & "<Username>" & configlogin & "</Username>" & vbCrLf & "<Webtoken>" & configwebtoken & "</Webtoken></Sender>" & vbCrLf

            result = PostXMLData(strdata, configurl & "/pcrbin/inhale2.exe", 60)

            ' A reply that starts with "DATABASE" is shown as it is. Any other reply, including an
            ' empty one, is replaced by the fixed message.
            If Strings.Left(result, 8) <> "DATABASE" Then
                result = "It appears that the inhale2.exe cgi does not exist on your server. Please contact SelleLor for assistance."

            End If

            MsgBox(result)

        Catch ex As Exception
            MsgBox("Error: cmdTest_Click; Error#: " & Err.Number & "; Desc: " & Err.Description)
        End Try



    End Sub

    ''' <summary>
    ''' Copies the control values back into the shared config values, then persists them with
    ''' WriteInhalerData. Errors are written to the activity log rather than raised, so closing the
    ''' form cannot fail here.
    ''' </summary>
    Sub Save_Ini()
        Dim bloc As New codebloc
        Try


            configmapiprofile = tbMAPIProfile.Text
            configautolaunch = ckAuto.Checked
            configuseproxyserver = ckUseProxieServer.Checked
            configmapipassword = tbMAPIPassword.Text
            configautolaunch = ckAuto.Checked
            configrollup = tbRollup.Text

            WriteInhalerData()

        Catch
            statusUpdater.UpdateActivityLog("ERROR: " & Err.Description)
        End Try

    End Sub


    Private Sub ckUseProxieServer_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckUseProxieServer.CheckedChanged
        ' Keeps the shared value in step as soon as the box is toggled, before Save_Ini runs on
        ' close.
        configuseproxyserver = sender.checked
    End Sub

    Private Sub tbURL_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub ckAuto_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckAuto.CheckedChanged

    End Sub

    Private Sub ckAuto_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ckAuto.Click
        Try

            Dim masterkey As Microsoft.Win32.RegistryKey

            ' A checked box writes an "Inhaler3" value under the current user's Run key, which
            ' launches the program with "-hide". An unchecked box deletes that value, and passing
            ' False means a missing value raises no error. Any registry failure only goes to the
            ' activity log.
            If ckAuto.CheckState = CheckState.Checked Then
                ' Add entry to Windows autorun key
                masterkey = My.Computer.Registry.CurrentUser.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Run", True)
                masterkey.SetValue("Inhaler3", CheckPath(apppath) & "\Inhaler3.exe -hide", Microsoft.Win32.RegistryValueKind.String)
                masterkey.Close()
            Else
                ' Remove from autorun
                masterkey = My.Computer.Registry.CurrentUser.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Run", True)
                masterkey.DeleteValue("Inhaler3", False)
                masterkey.Close()
            End If

        Catch ex As Exception
            statusUpdater.UpdateActivityLog("ERROR: Function Autorun Inhaler " & Err.Description)

        End Try


    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        ' Any failure skips on to the next statement, so the dialog is still closed and the cursor
        ' still restored.
        On Error Resume Next
        Cursor.Current = Cursors.WaitCursor

        ' The dropdown gets the current server credentials so that it can fetch the rollup lists
        ' itself.
        Dim tmpassoc As New modInhalerRun.clsInhalerInfoStructure
        tmpassoc.AssignedUser = configlogin
        tmpassoc.DatabaseUser = configlogin
        tmpassoc.DatabaseURL = configurl
        tmpassoc.DatabasePassword = configpassword
        tmpassoc.WebToken = configwebtoken
        tmpassoc.DatabaseId = configdatabaseid

        Dim myfrmdropdown As New frmDropdown
        myfrmdropdown.Opener = tmpassoc
        myfrmdropdown.DropdownType = "ROLLUP"
        myfrmdropdown.DropdownCaption = "Please Select a Rollup List"
        myfrmdropdown.ShowDialog()
        If Len(myfrmdropdown.selecteditem) > 0 Then
            ' The selected item is parsed for its code and description. Code "12" with description
            ' "Sales" shows "12 - Sales", and code "0" leaves the box empty.
            tbRollup.Text = ParseXML("code", myfrmdropdown.selecteditem) & " - " & ParseXML("description", myfrmdropdown.selecteditem)
            If ParseXML("code", myfrmdropdown.selecteditem) = "0" Then
                tbRollup.Text = ""
            End If
        End If

        myfrmdropdown.Close()

        Cursor.Current = Cursors.Default


    End Sub

    Private Sub tbdbid_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

    End Sub

    Private Sub tbdbid_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub tbdbid_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

    End Sub

    Private Sub tbdbid_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Reset_Rollup()
    End Sub
    ''' <summary>
    ''' Clears tbRollup when it holds text and checkforchange is True. Calls made during Load leave
    ''' it untouched.
    ''' </summary>
    Sub Reset_Rollup()
        Dim msgRes As Integer
        If Len(tbRollup.Text) > 0 And checkforchange = True Then
            If msgRes = vbYes Then
                tbRollup.Text = ""
            End If

            tbRollup.Text = ""

        End If
    End Sub

    Private Sub tbLogin_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub tbLogin_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Reset_Rollup()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' This is the "Clear Rollup List Selection" button named by the tooltip set in Load.
        ' Because configrollup is only updated in Save_Ini, clearing the box here is saved only
        ' when the form closes.
        tbRollup.Text = ""
    End Sub
End Class
