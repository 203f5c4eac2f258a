''' <summary>E-mail verification against the DNS and mail server stand-ins.</summary>
<TestFixture>
Public Class VerifyTests
    Private server As ServerProcess

    <SetUp>
    Public Sub Start()
        StartProgram()
        server = New ServerProcess(smtp:=True)
        File.WriteAllLines(Path.Combine(server.DataFolder, "mailboxes.txt"), {"good@mailcheck.test", "grey@jobs.test|greylist"})
    End Sub

    <TearDown>
    Public Sub [Stop]()
        server.Dispose()
    End Sub

    <Test>
    Public Sub CheckEmailTellsEachOutcome()
        Dim v As New clsEmlVerify With {.FromAddr = "checker@recruit.test", .DomainAddr = "recruit.test"}
        Assert.That(v.Check_Email("good@mailcheck.test"), [Is].EqualTo(clsEmlVerify.eEMAIL_ADDRESS_VERIFY.GOOD_EMAIL))
        Assert.That(v.Check_Email("nobody@mailcheck.test"), [Is].EqualTo(clsEmlVerify.eEMAIL_ADDRESS_VERIFY.BAD_EMAIL))
        Assert.That(v.Check_Email("grey@jobs.test"), [Is].EqualTo(clsEmlVerify.eEMAIL_ADDRESS_VERIFY.GREYLISTED_EMAIL))
        Assert.That(v.Check_Email("someone@nosuch.test"), [Is].EqualTo(clsEmlVerify.eEMAIL_ADDRESS_VERIFY.BAD_MX))
        Assert.That(v.Check_Email("not an address"), [Is].EqualTo(clsEmlVerify.eEMAIL_ADDRESS_VERIFY.MALFORMED))
        Assert.That(v.Check_Email("good@mailcheck.example"), [Is].EqualTo(clsEmlVerify.eEMAIL_ADDRESS_VERIFY.MALFORMED))
        Assert.That(v.CheckSMTPconnection("probe@mailcheck.test"), [Is].EqualTo(clsEmlVerify.eEMAIL_ADDRESS_VERIFY.GOODCONNECTION))
    End Sub

    <Test>
    Public Sub CheckEmailReportsNoConnectionWhenTheMailServerIsAway()
        server.Dispose()
        Dim v As New clsEmlVerify
        Assert.That(v.Check_Email("good@mailcheck.test"), [Is].EqualTo(clsEmlVerify.eEMAIL_ADDRESS_VERIFY.UNKNOWN_OR_ERROR))
    End Sub

    <Test>
    Public Sub CheckEmailReadsRepliesThatArriveInPieces()
        server.Dispose()
        Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 25)
        listener.Server.SetSocketOption(Net.Sockets.SocketOptionLevel.Socket, Net.Sockets.SocketOptionName.ReuseAddress, True)
        For tries As Integer = 1 To 50
            Try
                listener.Start()
                Exit For
            Catch ex As Net.Sockets.SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
        ' A mail server whose every reply reaches the reader in two TCP segments.
        Dim mx As New Threading.Thread(Sub()
                                           Using client = listener.AcceptTcpClient(), stream = client.GetStream(), reader As New StreamReader(stream)
                                               Dim send = Sub(reply As String)
                                                              Dim bytes = Text.Encoding.ASCII.GetBytes(reply & vbCrLf)
                                                              stream.Write(bytes, 0, 2)
                                                              Threading.Thread.Sleep(300)
                                                              stream.Write(bytes, 2, bytes.Length - 2)
                                                          End Sub
                                               send("220 mx.mailcheck.test ESMTP ready")
                                               Do
                                                   Dim line As String = reader.ReadLine()
                                                   If line Is Nothing OrElse line.StartsWith("QUIT") Then Exit Do
                                                   send("250 OK")
                                               Loop
                                           End Using
                                       End Sub) With {.IsBackground = True}
        mx.Start()
        Try
            Assert.That(New clsEmlVerify().Check_Email("good@mailcheck.test"), [Is].EqualTo(clsEmlVerify.eEMAIL_ADDRESS_VERIFY.GOOD_EMAIL))
        Finally
            listener.Stop()
        End Try
    End Sub

    <Test>
    Public Sub VerificationWindowRunsWithAnEmptyRetriesBox()
        Connection(server)
        Dim form As New frmEmlVerify
        form.Show()
        form.vrfyaddress.Text = "checker@recruit.test"
        form.vrfydomain.Text = "recruit.test"
        form.txRetries.Text = ""
        form.Start_Process()
        Dim shown As Date = Now.AddSeconds(10)
        Do Until form.lblprogress.Text = "Finished" OrElse Now > shown
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Loop
        Assert.That(form.lblprogress.Text, [Is].EqualTo("Finished"))
        Assert.That(form.btnStart.Enabled)
        form.Close()
    End Sub

    <Test, Timeout(180000)>
    Public Sub VerificationRunSendsEachResultBackToTheServer()
        File.WriteAllLines(Path.Combine(server.Database, "verify.txt"), {"good@mailcheck.test", "nobody@mailcheck.test", "grey@jobs.test", "someone@nosuch.test", "done@mailcheck.test|GOOD|1|2026-01-01T00:00:00"})
        displaystatus = New clsRunEmlVerify.clsEmlProcessInfo
        For i As Integer = 0 To 99
            displaystatus.inprocess(i) = "DONE"
        Next
        Dim info = Connection(server)
        info.VerifyEmailAddress = "checker@recruit.test"
        info.VerifyDomainName = "recruit.test"
        info.VerifyRetries = 10
        Dim run As New clsRunEmlVerify
        run.Execute(info)
        Dim results = File.ReadAllLines(Path.Combine(server.Database, "verify.txt")).ToDictionary(Function(l) l.Split("|"c)(0), Function(l) l.Split("|"c)(1))
        Assert.That(results("good@mailcheck.test"), [Is].EqualTo("GOOD"))
        Assert.That(results("nobody@mailcheck.test"), [Is].EqualTo("BADM"))
        Assert.That(results("grey@jobs.test"), [Is].EqualTo("GRAY"))
        Assert.That(results("someone@nosuch.test"), [Is].EqualTo("MXNG"))
        Assert.That(displaystatus.TotalCount(0), [Is].EqualTo(4))
        Assert.That(displaystatus.ProcessedCount(0), [Is].EqualTo(4))
        Assert.That(displaystatus.StatusUpdate(0), [Is].EqualTo("Finished"))
    End Sub
End Class
