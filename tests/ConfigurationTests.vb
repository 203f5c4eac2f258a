''' <summary>The configuration window's web sign-in, server test and rollup picker.</summary>
<TestFixture>
Public Class ConfigurationTests

    <Test>
    Public Sub WebSignInGivesATokenTheServerAcceptsAndTheRollupPickerReturnsTheChoice()
        StartProgram()
        Using server As New ServerProcess(tls:=True)
            Dim asp As New frmASP With {.sUsername = "jane", .sDatabaseId = "demo", .sURL = "localhost"}
            asp.OpenURL()
            Assert.That(asp.Response.WebToken, [Is].Not.Null.And.Not.Empty)
            Assert.That(asp.Response.UID, [Is].EqualTo("demo"))
            Dim test As String = "<ACTION>TEST</ACTION><Sender><Id>demo</Id><Credential type=""clear""></Credential><Username>jane</Username><Webtoken>" & asp.Response.WebToken & "</Webtoken></Sender>"
            Assert.That(PostXMLData(test, "https://localhost/pcrbin/inhale2.exe", 60), Does.StartWith("DATABASE"))
            Assert.That(PostXMLData(test.Replace(asp.Response.WebToken, "forged"), "https://localhost/pcrbin/inhale2.exe", 60), Does.Not.StartWith("DATABASE"))
            Dim blank As New frmASP
            ' A message that the address could not be opened is answered, so the checks below tell.
            Dim answer As New Timer With {.Interval = 100, .Enabled = True}
            AddHandler answer.Tick, Sub()
                                        For Each f As Form In Application.OpenForms
                                            Dim ok = f.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.Text = "OK")
                                            If ok IsNot Nothing Then ok.PerformClick() : Exit Sub
                                        Next
                                    End Sub
            blank.Show()
            blank.OpenURL()
            answer.Dispose()
            Assert.That(blank.txtURL.Text, [Is].EqualTo("about:blank"))
            Assert.That(blank.Web1.Source.AbsoluteUri, [Is].EqualTo("about:blank"))
            blank.Close()

            Dim picker As New frmDropdown With {.DropdownType = "ROLLUP", .DropdownCaption = "Rollup"}
            picker.Opener = New modInhalerRun.clsInhalerInfoStructure With {.DatabaseURL = "https://localhost", .DatabaseId = "demo", .DatabaseUser = "jane", .WebToken = asp.Response.WebToken}
            picker.Show()
            Assert.That(picker.lstItems.Items.Count, [Is].EqualTo(2))
            picker.lstItems.SelectedIndex = 1
            picker.cmdOK.PerformClick()
            Assert.That(ParseXML("code", picker.selecteditem), [Is].EqualTo("14"))
            Assert.That(ParseXML("description", picker.selecteditem), [Is].EqualTo("Engineering"))
        End Using
    End Sub

    <Test>
    Public Sub FirstRunShowsTheSettingsInMemoryAndKeepsThem()
        StartProgram()
        configmapiprofile = "jobs"
        configurl = "https://local host"
        Dim cfg As New frmconfig
        cfg.Show()
        Assert.That(cfg.tbMAPIProfile.Text, [Is].EqualTo("jobs"))
        Assert.That(cfg.lblHostnameText.Text, [Is].EqualTo("(not configured)"))
        cfg.Close()
        Assert.That(File.ReadAllText(Path.Combine(inhaleruserpath, "inhaler2.ini")), Does.Contain("<MAPIPROFILE>jobs</MAPIPROFILE>"))
    End Sub

    <Test>
    Public Sub AutoLaunchWritesAndRemovesTheRunValue()
        StartProgram()
        Dim cfg As New frmconfig
        Dim click = GetType(frmconfig).GetMethod("ckAuto_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        cfg.ckAuto.Checked = True
        click.Invoke(cfg, {cfg.ckAuto, EventArgs.Empty})
        Dim run = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Run")
        Assert.That(CStr(run.GetValue("Inhaler3")), Does.EndWith("Inhaler3.exe -hide"))
        cfg.ckAuto.Checked = False
        click.Invoke(cfg, {cfg.ckAuto, EventArgs.Empty})
        run = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Run")
        Assert.That(run.GetValue("Inhaler3"), [Is].Null)
    End Sub
End Class
