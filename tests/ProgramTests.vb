''' <summary>The program's start and its settings (issue on the build and start).</summary>
<TestFixture>
Public Class ProgramTests

    <SetUp>
    Public Sub Start()
        StartProgram()
    End Sub

    <Test>
    Public Sub MainSettingsAreWrittenAndReadBack()
        mainblResumeDir = "/data/resumes"
        mainMonitorFolder = True
        mainmapitype = "Outlook"
        configpassword = "p@ss"
        WriteInhalerData()
        mainblResumeDir = "" : mainMonitorFolder = False : mainmapitype = "" : configpassword = ""
        InitializeInhalerData()
        Assert.That(mainblResumeDir, [Is].EqualTo("/data/resumes"))
        Assert.That(mainMonitorFolder, [Is].True)
        Assert.That(mainmapitype, [Is].EqualTo("Outlook"))
        Assert.That(configpassword, [Is].EqualTo("p@ss"))
        Assert.That(File.ReadAllText(Path.Combine(inhaleruserpath, "inhaler2.ini")), Does.Not.Contain("p@ss"))
    End Sub

    <Test>
    Public Sub MonitorMinutesSetTheTimerAndDefaultToFifteen()
        rulesmonitormins = 3
        WriteInhalerRules()
        InitializeInhalerData()
        Assert.That(Inhaler3.My.MyProject.Forms.frmInhalerMain.Timer1.Interval, [Is].EqualTo(180000))
        File.Delete(Path.Combine(inhaleruserpath, "rules2.ini"))
        InitializeInhalerData()
        Assert.That(Inhaler3.My.MyProject.Forms.frmInhalerMain.Timer1.Interval, [Is].EqualTo(900000))
    End Sub

    <Test>
    Public Sub CombineSqlValuesQuotesEachDistinctEntry()
        Dim result As String = Combine_SQL_Values("a||b's||a")
        Assert.That(result.Split(","c).OrderBy(Function(s) s), [Is].EqualTo({"'a'", "'b''s'"}))
    End Sub

    <Test>
    Public Sub TextHelpersKeepTheTextTheyAreGiven()
        Assert.That(ReplaceAll("a    b", "  ", " "), [Is].EqualTo("a b"))
        Assert.That(Ns_Common.QPDecode("line" & vbCrLf & "..dot"), [Is].EqualTo("line" & vbCrLf & ".dot"))
        Dim bloc As New codebloc
        bloc.HTMLsource = "first "
        bloc.Send("second", "")
        Assert.That(bloc.HTMLsource, [Is].EqualTo("first second"))
        Dim spell As String = New clsPCRTXT32(inhalerapppath, inhaleruserpath).Spell_Encode("<a title=""x &gt; y"">link</a>")
        Assert.That(spell, Does.Contain("link").And.Not.Contain("y"""))
    End Sub

    <Test>
    Public Sub PostXmlDataAnswersEmptyWhenTheServerIsAway()
        Assert.That(PostXMLData("<ACTION>TEST</ACTION>", "http://localhost:1/pcrbin/inhale2.exe", 5), [Is].EqualTo(""))
    End Sub

    <Test>
    Public Sub EveryWindowOpens()
        For Each f As Form In {New frmconfig, New frmRules1, New frmEmlVerify, New frmMapiList, New frmUserMap, New frmASP, New frmInhalerMain}
            f.Show()
            Assert.That(f.Visible, f.Name)
            f.Close()
        Next
    End Sub
End Class
