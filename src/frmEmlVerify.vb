''' <summary>
''' Verification screen. It reloads the sender address and domain from verify.ini and saves them on
''' close. Runs start on a background thread, and a monitor thread polls displaystatus once a second
''' to refresh the display. Both touch the controls only through Invoke, on the form's own thread.
''' </summary>
Friend Class frmEmlVerify
    ''' <summary>
    ''' Started in Load and aborted in FormClosed.
    ''' </summary>
    Private monitorthread As System.Threading.Thread
    ''' <summary>
    ''' Saves both text boxes to verify.ini, then stops the monitor; any error here, including a
    ''' failed write, is swallowed.
    ''' </summary>
    Private Sub frmEmlVerify_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Dim xmlcode As New codebloc
        Try
            xmlcode.Send("<VERIFYADDRESS>" & vrfyaddress.Text & "</VERIFYADDRESS>", vbCrLf)
            xmlcode.Send("<VERIFYDOMAIN>" & vrfydomain.Text & "</VERIFYDOMAIN>", vbCrLf)
            ' Append is False, so the file is replaced each time.
            My.Computer.FileSystem.WriteAllText(inhaleruserpath & "\verify.ini", xmlcode.HTMLsource, False, System.Text.Encoding.UTF8)
            monitorthread.Abort()
            ' DoEvents keeps the form's thread pumping messages, so an Invoke the monitor has
            ' already queued can finish while it ends.
            Do While monitorthread.IsAlive
                Globals.Sleep(10)
                Globals.DoEvents()
            Loop
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmEmlVerify_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

    End Sub
    Private Sub frmEmlVerify_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim xmlstring As String

        ' An existing status object is left as it is, so reopening the form still shows the last
        ' run's slots.
        If displaystatus Is Nothing Then
            displaystatus = New clsRunEmlVerify.clsEmlProcessInfo
            ' There are 100 thread slots, 0 to 99, matching the loops in btnStop_Click and
            ' Thread_Monitor.
            For xj = 0 To 99
                displaystatus.inprocess(xj) = "DONE"
                displaystatus.threadprogress(xj) = "WAITING"
            Next
        End If

        Try
            ' A missing or unreadable file is ignored, and the boxes keep their designer values.
            xmlstring = My.Computer.FileSystem.ReadAllText(inhaleruserpath & "\verify.ini")
            vrfyaddress.Text = ParseXML("VERIFYADDRESS", xmlstring, Nothing, "")
            vrfydomain.Text = ParseXML("VERIFYDOMAIN", xmlstring, Nothing, "")
        Catch ex As Exception

        End Try

        ListView1.Columns(0).Width = 600

        ' The cutoff defaults to one year before now.
        dtRecheck.Value = DateAdd(DateInterval.Year, -1, Now)

        monitorthread = New System.Threading.Thread(AddressOf Thread_Monitor)
        ' As a background thread it won't keep the process running after the form goes.
        monitorthread.IsBackground = True
        monitorthread.Start()

    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click
        Dim newthread As System.Threading.Thread

        ' Each run gets a new status object; the monitor picks it up on its next tick.
        displaystatus = New clsRunEmlVerify.clsEmlProcessInfo

        newthread = New System.Threading.Thread(AddressOf Start_Process)
        newthread.IsBackground = True
        newthread.Start()

    End Sub


    ''' <summary>
    ''' Runs on a worker thread. It copies global settings into the config, reads the form's
    ''' controls through Invoke, and then blocks in Execute until the run returns.
    ''' </summary>
    Public Sub Start_Process()
        Dim config As New clsInhalerInfoStructure

        config.AssignedUser = configlogin
        config.DatabaseUser = configlogin
        config.DatabaseURL = configurl
        config.DatabasePassword = configpassword

        config.WebToken = configwebtoken

        config.RecurseModeFile = mainblRecurseFoldersHD
        config.DatabaseId = configdatabaseid

        config.InhaleFolderFile = mainblResumeDir
        config.InhaleTypeFile = "FILE"
        config.IntlModeFile = mainIntlFile

        ' Invoke is synchronous, so the config is complete before Execute starts.
        Invoke(Sub()
                   config.VerifyEmailAddress = vrfyaddress.Text
                   config.VerifyDomainName = vrfydomain.Text

                   config.VerifyUseCutoff = ckUseCutoff.Checked
                   config.VerifyCutoffDate = dtRecheck.Value
                   config.VerifyGrayList = ckGraylist.Checked
                   config.VerifyBlacklist = ckBlacklist.Checked
                   ' Val reads the leading number, so "3" gives 3, "2.6" rounds to 3, and empty or
                   ' non-numeric text gives 0.
                   config.VerifyRetries = Val(txRetries.Text)

                   config.Rollup = configrollup

                   btnStop.Enabled = True
                   btnStart.Enabled = False
               End Sub)

        Dim verifyrun As New clsRunEmlVerify
        verifyrun.Execute(config)
        Invoke(Sub()
                   btnStop.Enabled = False
                   btnStart.Enabled = True
               End Sub)


    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim verify As New clsEmlVerify

        ' Checks the SMTP connection with a fixed test address and shows the result.
        MsgBox(verify.CheckSMTPconnection("tester@mailcheck.test"))

    End Sub

    Private Sub btnStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStop.Click
        Dim i As Integer

        ' Slot 0 of Cancelled is the stop flag for the whole run.
        displaystatus.Cancelled(0) = True

        btnStop.Text = "Stopping..."

        For i = 0 To 99
            Try
                ' A slot with no thread throws here, and its inprocess value is then left as it
                ' was.
                displaystatus.threads(i).Abort()
                displaystatus.inprocess(i) = "DONE" 'dispstatus not necessary but migt help in the Thread_Monitor
            Catch ex As Exception

            End Try
        Next
        btnStop.Text = "Stop"
        btnStop.Enabled = False
        btnStart.Enabled = True
        ' The monitor enables Start only while this is not "RUNNING", so clearing it keeps the
        ' buttons in the stopped state.
        displaystatus.VerifyStatus(0) = ""
    End Sub


    ''' <summary>
    ''' Loops once a second and exits only when displaystatus is Nothing. Each tick marshals one UI
    ''' update through Invoke.
    ''' </summary>
    Public Sub Thread_Monitor()

        ' Static locals keep their values between ticks. They cache each row's shown text plus its
        ' state, so a row is redrawn only when one of them changes.
        Static oldproc(99) As String
        Static oldsup As String

        Dim statusmsg As String
        Dim newname As String
        Dim whichimage As Integer
        Dim inprocess As String

        Do While True
            Try
                If displaystatus Is Nothing Then Exit Do

                Invoke(Sub()
                           If displaystatus.StatusUpdate(0) <> oldsup Then
                               lblprogress.Text = displaystatus.StatusUpdate(0)

                               oldsup = displaystatus.StatusUpdate(0)
                           End If

                           For i = 0 To 99
                               statusmsg = "THREAD " & Format(i, "00") & ": " & displaystatus.threadprogress(i)
                               inprocess = displaystatus.inprocess(i)

                               ' The first tick adds all 100 rows with image 0. On the second tick
                               ' oldproc is still empty, so every row is rewritten with its real
                               ' image.
                               If ListView1.Items.Count <= i Then
                                   ListView1.Items.Add(statusmsg, 0)

                               Else
                                   newname = statusmsg
                                   If oldproc(i) <> newname & " " & inprocess Then

                                       ' Image 1 marks a slot whose inprocess is "DONE", and image
                                       ' 0 marks any other value.
                                       If inprocess = "DONE" Then
                                           whichimage = 1
                                       Else
                                           whichimage = 0
                                       End If
                                       ListView1.Items(i).Text = newname
                                       ListView1.Items(i).ImageIndex = whichimage
                                       oldproc(i) = newname & " " & inprocess


                                   End If
                               End If
                           Next

                           ' This overrides the button states set by Start_Process on every tick.
                           If displaystatus.VerifyStatus(0) = "RUNNING" Then
                               btnStart.Enabled = False
                               btnStop.Enabled = True
                           Else
                               btnStart.Enabled = True
                               btnStop.Enabled = False
                           End If

                           If displaystatus.TotalCount(0) > 0 And displaystatus.ProcessedCount(0) > 0 Then
                               PrMeter.Visible = True
                           Else
                               PrMeter.Visible = False
                           End If

                           If PrMeter.Visible = True Then
                               PrMeter.Maximum = displaystatus.TotalCount(0)
                               ' Setting a ProgressBar Value above Maximum throws, so it is
                               ' clamped. For example, total 500 and processed 520 shows 500.
                               If displaystatus.ProcessedCount(0) > displaystatus.TotalCount(0) Then
                                   PrMeter.Value = PrMeter.Maximum
                               Else
                                   PrMeter.Value = displaystatus.ProcessedCount(0)
                               End If
                           End If
                       End Sub)

                Globals.DoEvents()

            Catch ex As Exception

            End Try
            ' The sleep also runs after a caught exception, so errors simply retry a second later.
            Globals.Sleep(1000)
        Loop


    End Sub

    ''' <summary>
    ''' The local ListView1 shadows the form's control and is taken from sender.
    ''' </summary>
    Private Sub ListView1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        Dim ListView1 As ListView
        Dim threadid As Integer
        Dim fieldval As Integer
        Dim restrictlow As Integer
        Dim restricthi As Integer
        Dim records(9) As String
        Dim numrecord As Integer

        Try
            ListView1 = CType(sender, ListView)

            ' Item text is "THREAD 07: ..." and characters 8 to 9 are "07". That gives thread 7,
            ' which lists verifyid entries 70 to 79 in records(0) to records(9). Any error, such
            ' as having no item selected, is ignored.
            threadid = Val(Mid(ListView1.SelectedItems(0).Text, 8, 2))
            fieldval = threadid * 10
            restrictlow = fieldval
            restricthi = fieldval + 9
            For i = restrictlow To restricthi
                records(numrecord) = displaystatus.verifyid(i)
                numrecord += 1
            Next
            MsgBox(Join(records, vbCrLf))
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ckUseCutoff_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckUseCutoff.CheckedChanged
        ' Turning on the cutoff disables the blacklist and graylist options, and turning it off
        ' enables them again.
        If ckUseCutoff.Checked = True Then
            ckBlacklist.Enabled = False
            ckGraylist.Enabled = False
        Else
            ckBlacklist.Enabled = True
            ckGraylist.Enabled = True
        End If
    End Sub

End Class
