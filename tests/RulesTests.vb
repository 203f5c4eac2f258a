''' <summary>The rules window, the folder-to-user mappings and importing by mapping.</summary>
<TestFixture>
Public Class RulesTests

    <SetUp>
    Public Sub Start()
        StartProgram()
    End Sub

    <Test>
    Public Sub RulesWindowSavesOnCloseAndShowsTheSameValuesAgain()
        Dim rules As New frmRules1
        rules.Show()
        rules.txtMinResSize.Text = "1500"
        rules.tbMonitorMins.Text = "7"
        rules.txtIgnoreList.Text = "confidential;draft"
        rules.RadioPosIdSubject.Checked = True
        rules.ckEmailBody.Checked = True
        rules.Close()
        Assert.That(File.ReadAllText(Path.Combine(inhaleruserpath, "rules2.ini")), Does.Contain("<MINRESUMESIZE>1500</MINRESUMESIZE>"))
        InitializeInhalerData()
        Assert.That(rulesMinResumeSize, [Is].EqualTo(1500))
        Dim again As New frmRules1
        again.Show()
        Assert.That(again.txtIgnoreList.Text, [Is].EqualTo("confidential;draft"))
        Assert.That(again.RadioPosIdSubject.Checked And again.ckEmailBody.Checked)
        again.Close()
    End Sub

    <Test>
    Public Sub DeletingTheLastFilterKeepsTheIgnoreList()
        rulesignoreList = "confidential"
        importfiltersxml = "<IMPORTFILTER0><Name>Java</Name><Maycontain>java</Maycontain></IMPORTFILTER0>"
        Dim rules As New frmRules1
        rules.Show()
        GetType(frmRules1).GetMethod("Label3_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(rules, {rules.Label3, EventArgs.Empty})
        rules.lstFilters.SelectedIndex = 0
        ' The person answers Yes when asked whether to delete the filter.
        Dim answer As New Timer With {.Interval = 100, .Enabled = True}
        AddHandler answer.Tick, Sub()
                                    For Each f As Form In Application.OpenForms
                                        Dim yes = f.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.Text.Replace("&", "") = "Yes")
                                        If yes IsNot Nothing Then yes.PerformClick() : Exit Sub
                                    Next
                                End Sub
        rules.cmdDeleteFilter.PerformClick()
        answer.Dispose()
        Assert.That(rules.lstFilters.Items.Count, [Is].EqualTo(0))
        Assert.That(rules.txtIgnoreList.Text, [Is].EqualTo("confidential"))
        rules.Close()
        Assert.That(File.ReadAllText(Path.Combine(inhaleruserpath, "rules2.ini")), Does.Contain("<IGNORELIST>confidential</IGNORELIST>"))
    End Sub

    <Test>
    Public Sub MappingWindowAddsAnEntryAndItsRow()
        Dim rules As New frmRules1
        rules.Show()
        Dim map As New frmUserMap With {.opener = rules, .FilterIndex = rules.lstFolderNames.Items.Count, .EditMode = "ADD"}
        map.Show()
        map.cmbMailType.Text = "Outlook"
        map.txtMailFolder.Text = "\Mailbox\Jobs"
        map.txtUserID.Text = "CD"
        map.Command1.PerformClick()
        Assert.That(rules.lstFolderNames.Items(0), [Is].EqualTo("User Name: CD Folder: \Mailbox\Jobs"))
        rules.Close()
        InitializeInhalerData()
        Assert.That(ParseXML("ASSIGN", emailFilters(0)), [Is].EqualTo("CD"))
        Assert.That(ParseXML("MAILTYPE", emailFilters(0)), [Is].EqualTo("Outlook"))
    End Sub

    <Test>
    Public Sub EnabledMappingsImportWithTheirOwnUsers()
        Using server As New ServerProcess
            Dim files As String = NewTempFolder()
            Dim disabled As String = NewTempFolder()
            File.WriteAllText(Path.Combine(files, "a.txt"), ResumeText("a@example.com"))
            File.WriteAllText(Path.Combine(disabled, "c.txt"), ResumeText("c@example.com"))
            Dim store As String = NewTempFolder()
            Environment.SetEnvironmentVariable("INHALER_OUTLOOK_STORE", store)
            WriteMessage(Path.Combine(store, "Mailbox", "Jobs", "m.eml"), "cv", "attached", "cv.txt", ResumeText("m@example.com"))
            emailspecsxml = "<EMAILFILTER0><MAILTYPE></MAILTYPE><DIR>" & files & "</DIR><ASSIGN>AB</ASSIGN><ENABLED></ENABLED></EMAILFILTER0>" &
                "<EMAILFILTER1><MAILTYPE>Outlook</MAILTYPE><FOLDER>\Mailbox\Jobs</FOLDER><ASSIGN>CD</ASSIGN><ROLLUP>12 - Sales</ROLLUP></EMAILFILTER1>" &
                "<EMAILFILTER2><DIR>" & disabled & "</DIR><ASSIGN>EF</ASSIGN><ENABLED>N</ENABLED></EMAILFILTER2>"
            LoadEmailArray()
            mainMonitorRules = True
            Inhale_All(Connection(server))
            Dim fields = server.Resumes().Select(Function(r) File.ReadAllText(Path.Combine(r, "fields.xml"))).ToList()
            Assert.That(fields.Count, [Is].EqualTo(2), ActivityText())
            Assert.That(fields, Has.Some.Contains("<WrittenBy>AB</WrittenBy>"))
            Assert.That(fields, Has.Some.Contains("<WrittenBy>CD</WrittenBy>").And.Contains("<rolluplist>12</rolluplist>"))
            Assert.That(File.Exists(Path.Combine(disabled, "c.txt")))
        End Using
    End Sub

    <Test>
    Public Sub MappingWithADatabaseOfItsOwnSignsInAndImportsIntoIt()
        Using server As New ServerProcess(tls:=True)
            Dim beta As String = Path.Combine(server.DataFolder, "databases", "beta")
            Directory.CreateDirectory(beta)
            File.WriteAllText(Path.Combine(beta, "users.txt"), "CD:cdpw" & vbLf)
            Dim files As String = NewTempFolder()
            File.WriteAllText(Path.Combine(files, "b.txt"), ResumeText("b@example.com"))
            Dim rules As New frmRules1
            rules.Show()
            Dim map As New frmUserMap With {.opener = rules, .FilterIndex = rules.lstFolderNames.Items.Count, .EditMode = "ADD"}
            map.Show()
            map.txtFolder.Text = files
            map.txtUserID.Text = "CD"
            ' The person pastes the database's link in the sign-in window once it has opened.
            Dim ticks As Integer = 0
            Dim typist As New Timer With {.Interval = 100, .Enabled = True}
            AddHandler typist.Tick, Sub()
                                        ticks += 1
                                        Dim asp = Application.OpenForms.OfType(Of frmASP)().FirstOrDefault()
                                        If asp Is Nothing OrElse asp.Timer2.Enabled Then Exit Sub
                                        If ticks > 100 Then asp.Close() : Exit Sub
                                        If asp.txtURL.Text.Contains("uid=") Then Exit Sub
                                        asp.txtURL.Text = "localhost/pcr.asp?uid=beta"
                                        asp.cmdGO.PerformClick()
                                    End Sub
            map.SSTab1.SelectedIndex = 1
            map.cmdASP.PerformClick()
            typist.Dispose()
            Assert.That(map.lblDatabaseText.Text, [Is].EqualTo("beta"))
            map.Command1.PerformClick()
            rules.Close()
            InitializeInhalerData()
            mainMonitorRules = True
            Inhale_All(Connection(server))
            Assert.That(server.Resumes(), [Is].Empty)
            Dim held = Directory.GetDirectories(Path.Combine(beta, "resumes"))
            Assert.That(held.Length, [Is].EqualTo(1), ActivityText())
            Assert.That(File.ReadAllText(Path.Combine(held(0), "fields.xml")), Does.Contain("<WrittenBy>CD</WrittenBy>"))
        End Using
    End Sub

    <Test>
    Public Sub FilterAndMappingNumbersStopAtTheFirstGap()
        importfiltersxml = "<IMPORTFILTER0><Name>A</Name></IMPORTFILTER0><IMPORTFILTER1><Name>B</Name></IMPORTFILTER1><IMPORTFILTER3><Name>D</Name></IMPORTFILTER3>"
        emailspecsxml = "<EMAILFILTER0><ASSIGN>X</ASSIGN></EMAILFILTER0><EMAILFILTER2><ASSIGN>Z</ASSIGN></EMAILFILTER2>"
        WriteInhalerRules()
        InitializeInhalerData()
        Assert.That(importFilters.Select(Function(f) f.name), [Is].EqualTo({"A", "B"}))
        Assert.That(emailFilters.Length, [Is].EqualTo(1))
    End Sub

    <Test>
    Public Sub MatchFilterTakesTheFirstMatchingFilter()
        importFilters = {New ImportFilter With {.name = "net", .MayContain = "C++, vb.net"}, New ImportFilter With {.name = "java", .MayContain = "java;spring"}}
        Assert.That(Match_Filter("knows C++ well"), [Is].EqualTo(0))
        Assert.That(Match_Filter("vbXnet"), [Is].EqualTo(-1))
        Assert.That(Match_Filter("java and spring"), [Is].EqualTo(1))
        Assert.That(Match_Filter("spring only"), [Is].EqualTo(-1))
        Assert.That(Match_Filter("java only"), [Is].EqualTo(-1))
    End Sub

    <Test>
    Public Sub JobIdComesFromTheFolderName()
        Assert.That(JobIdFromFolderName("Sales Rep (4512)"), [Is].EqualTo("4512"))
        Assert.That(JobIdFromFolderName("Job #88"), [Is].EqualTo("88"))
        Assert.That(JobIdFromFolderName("Position 77"), [Is].EqualTo("77"))
        Assert.That(JobIdFromFolderName("Archive"), [Is].EqualTo("Archive"))
        Assert.That(JobIdFromFolderName("ab"), [Is].EqualTo(""))
    End Sub
End Class
