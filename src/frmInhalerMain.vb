Imports System.Threading

''' <summary>
''' The main window: the main* settings, Start/Stop monitoring, the résumé preview and activity
''' log, and the doors to the configuration, rules and e-mail verification windows.
''' </summary>
Friend Class frmInhalerMain

    Private startHidden As Boolean

    ''' <summary>-hide is taken before the window is made: under Mono, ShowInTaskbar set once the
    ''' window exists makes a new window and leaves the old one on the screen, empty.</summary>
    Public Sub New()
        InitializeComponent()
        startHidden = InStr(Command(), "-hide", CompareMethod.Text) > 0
        If startHidden Then
            ShowInTaskbar = False
            WindowState = FormWindowState.Minimized
        End If
    End Sub

    Private Sub frmInhalerMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        apppath = Application.StartupPath
        inhalerapppath = apppath
        inhaleruserpath = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "inhaler3")
        My.Computer.FileSystem.CreateDirectory(inhaleruserpath)

        If InStr(Command(), "register", CompareMethod.Text) > 0 Then
            selfregister(Command())
            End
        End If
        If CheckForExistingInstance() <> 0 Then End

        ' The import runs on a background thread and writes to these controls, as frmEmlVerify's
        ' run does.
        CheckForIllegalCrossThreadCalls = False
        statusUpdater = New modInhalerRun.clsStatusUpdater
        statusUpdater.StatusBar = StatusBar
        statusUpdater.ResumePreview = ResumePreview
        statusUpdater.ActivityLog = ActivityLog

        InitializeInhalerData()
        My.Computer.FileSystem.CreateDirectory(rulesMapilog)
        strErrorLog_Loc = rulesMapilog & "\inhaler.log"
        My.Computer.FileSystem.CreateDirectory(GetTempDir() & "\inhaler")
        demomode = "DEMO"

        NotifyIcon1.Icon = Me.Icon
        NotifyiconClose = NotifyIcon1
        Show_Settings()
        If mainmonitoringenabled Then Set_Monitoring(True)
    End Sub

    Private Sub Show_Settings()
        txtImportPath.Text = mainblResumeDir
        ckRecurseHD.Checked = mainblRecurseFoldersHD
        ckMonitorDir.Checked = mainMonitorFolder
        ckIntlFile.Checked = Val(mainIntlFile) = 1
        cmbMailType.Text = mainmapitype
        txtMailFolder.Text = mainmapifolder
        ckRecurse.Checked = mainblRecurseFolders
        ckMonitorMapi.Checked = mainMonitorEmail
        ckIntlMail.Checked = Val(mainIntlEmail) = 1
        ckMonitorRules.Checked = mainMonitorRules
    End Sub

    Private Sub Save_Settings()
        mainblResumeDir = txtImportPath.Text
        mainblRecurseFoldersHD = ckRecurseHD.Checked
        mainMonitorFolder = ckMonitorDir.Checked
        mainIntlFile = IIf(ckIntlFile.Checked, "1", "0")
        mainmapitype = cmbMailType.Text
        mainmapifolder = txtMailFolder.Text
        mainblRecurseFolders = ckRecurse.Checked
        mainMonitorEmail = ckMonitorMapi.Checked
        mainIntlEmail = IIf(ckIntlMail.Checked, "1", "0")
        mainMonitorRules = ckMonitorRules.Checked
        WriteInhalerData()
    End Sub

    Private Sub Set_Monitoring(ByVal enabled As Boolean)
        mainmonitoringenabled = enabled
        btnStart.Text = IIf(enabled, "Stop Monitoring", "Start Monitoring")
        Timer1.Enabled = enabled
        If enabled Then Run_Pass()
    End Sub

    ''' <summary>
    ''' Starts one import pass on a background thread, unless the last one is still running.
    ''' </summary>
    Private Sub Run_Pass()
        If statusUpdater.Runningthread IsNot Nothing AndAlso statusUpdater.Runningthread.IsAlive Then Exit Sub
        Save_Settings()
        Dim info As New modInhalerRun.clsInhalerInfoStructure
        info.AssignedUser = configlogin
        info.DatabaseUser = configlogin
        info.DatabaseURL = configurl
        info.DatabasePassword = configpassword
        info.WebToken = configwebtoken
        info.DatabaseId = configdatabaseid
        info.Rollup = configrollup
        info.RecurseModeFile = mainblRecurseFoldersHD
        info.InhaleFolderFile = mainblResumeDir
        info.InhaleTypeFile = IIf(mainMonitorFolder, "FILE", "")
        info.IntlModeFile = mainIntlFile
        info.InhaleTypeEmail = IIf(mainMonitorEmail, mainmapitype, "")
        info.InhaleFolderEmail = mainmapifolder
        info.RecurseModeEmail = mainblRecurseFolders
        info.IntlmodeEmail = mainIntlEmail
        info.CheckEmail = mainMonitorEmail
        statusUpdater.Runningthread = New Thread(Sub() Inhale_All(info))
        statusUpdater.Runningthread.IsBackground = True
        statusUpdater.Runningthread.Start()
    End Sub

    Private Sub btnStart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStart.Click
        Set_Monitoring(Not mainmonitoringenabled)
        Save_Settings()
    End Sub

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Run_Pass()
    End Sub

    Private Sub btnBrowseFolder_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBrowseFolder.Click
        If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then txtImportPath.Text = FolderBrowserDialog1.SelectedPath
    End Sub

    Private Sub btnBrowseMail_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBrowseMail.Click
        Select Case cmbMailType.Text
            Case Is = "PCR Mail"
                frmPCRFolderList.ShowDialog()
                If OutlookFolder <> "" Then txtMailFolder.Text = OutlookFolder
                frmPCRFolderList.Dispose()
            Case Is = "Outlook"
                frmMapiList.ShowDialog()
                If OutlookFolder <> "" Then txtMailFolder.Text = CheckPath(OutlookFolder)
                frmMapiList.Dispose()
        End Select
    End Sub

    Private Sub btnConfig_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnConfig.Click
        frmconfig.ShowDialog()
    End Sub

    Private Sub btnRules_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRules.Click
        frmRules1.ShowDialog()
    End Sub

    Private Sub btnVerify_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnVerify.Click
        frmEmlVerify.ShowDialog()
    End Sub

    Private Sub Exit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExit.Click, mnuExit.Click
        Save_Settings()
        Exit_Application()
    End Sub

    Private Sub frmInhalerMain_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        Save_Settings()
    End Sub

    Private Sub Show_Window(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuShow.Click, NotifyIcon1.DoubleClick
        ShowInTaskbar = True
        WindowState = FormWindowState.Normal
        Activate()
    End Sub

End Class
