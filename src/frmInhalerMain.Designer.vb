<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInhalerMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.TrayMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuShow = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.btnConfig = New System.Windows.Forms.Button()
        Me.btnRules = New System.Windows.Forms.Button()
        Me.btnVerify = New System.Windows.Forms.Button()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.grpFile = New System.Windows.Forms.GroupBox()
        Me.txtImportPath = New System.Windows.Forms.TextBox()
        Me.btnBrowseFolder = New System.Windows.Forms.Button()
        Me.ckRecurseHD = New System.Windows.Forms.CheckBox()
        Me.ckMonitorDir = New System.Windows.Forms.CheckBox()
        Me.ckIntlFile = New System.Windows.Forms.CheckBox()
        Me.grpMail = New System.Windows.Forms.GroupBox()
        Me.cmbMailType = New System.Windows.Forms.ComboBox()
        Me.txtMailFolder = New System.Windows.Forms.TextBox()
        Me.btnBrowseMail = New System.Windows.Forms.Button()
        Me.ckRecurse = New System.Windows.Forms.CheckBox()
        Me.ckMonitorMapi = New System.Windows.Forms.CheckBox()
        Me.ckIntlMail = New System.Windows.Forms.CheckBox()
        Me.ckMonitorRules = New System.Windows.Forms.CheckBox()
        Me.btnStart = New System.Windows.Forms.Button()
        Me.ResumePreview = New System.Windows.Forms.TextBox()
        Me.ActivityLog = New System.Windows.Forms.ListBox()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.StatusBar = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TrayMenu.SuspendLayout()
        Me.grpFile.SuspendLayout()
        Me.grpMail.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.ContextMenuStrip = Me.TrayMenu
        Me.NotifyIcon1.Text = "Resume Inhaler"
        Me.NotifyIcon1.Visible = True
        '
        'TrayMenu
        '
        Me.TrayMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuShow, Me.mnuExit})
        Me.TrayMenu.Name = "TrayMenu"
        Me.mnuShow.Name = "mnuShow"
        Me.mnuShow.Text = "Show"
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Text = "Exit"
        '
        'buttons
        '
        Me.btnConfig.Location = New System.Drawing.Point(12, 12)
        Me.btnConfig.Name = "btnConfig"
        Me.btnConfig.Size = New System.Drawing.Size(110, 27)
        Me.btnConfig.Text = "Configuration"
        Me.btnRules.Location = New System.Drawing.Point(128, 12)
        Me.btnRules.Name = "btnRules"
        Me.btnRules.Size = New System.Drawing.Size(110, 27)
        Me.btnRules.Text = "Rules"
        Me.btnVerify.Location = New System.Drawing.Point(244, 12)
        Me.btnVerify.Name = "btnVerify"
        Me.btnVerify.Size = New System.Drawing.Size(130, 27)
        Me.btnVerify.Text = "E-mail Verification"
        Me.btnExit.Location = New System.Drawing.Point(562, 12)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(110, 27)
        Me.btnExit.Text = "Exit"
        '
        'grpFile
        '
        Me.grpFile.Controls.Add(Me.txtImportPath)
        Me.grpFile.Controls.Add(Me.btnBrowseFolder)
        Me.grpFile.Controls.Add(Me.ckRecurseHD)
        Me.grpFile.Controls.Add(Me.ckMonitorDir)
        Me.grpFile.Controls.Add(Me.ckIntlFile)
        Me.grpFile.Location = New System.Drawing.Point(12, 45)
        Me.grpFile.Name = "grpFile"
        Me.grpFile.Size = New System.Drawing.Size(660, 75)
        Me.grpFile.Text = "Import Folder"
        Me.txtImportPath.Location = New System.Drawing.Point(10, 20)
        Me.txtImportPath.Name = "txtImportPath"
        Me.txtImportPath.Size = New System.Drawing.Size(600, 20)
        Me.btnBrowseFolder.Location = New System.Drawing.Point(616, 18)
        Me.btnBrowseFolder.Name = "btnBrowseFolder"
        Me.btnBrowseFolder.Size = New System.Drawing.Size(34, 23)
        Me.btnBrowseFolder.Text = "..."
        Me.ckRecurseHD.Location = New System.Drawing.Point(10, 46)
        Me.ckRecurseHD.Name = "ckRecurseHD"
        Me.ckRecurseHD.Size = New System.Drawing.Size(150, 20)
        Me.ckRecurseHD.Text = "Include Subfolders"
        Me.ckMonitorDir.Location = New System.Drawing.Point(170, 46)
        Me.ckMonitorDir.Name = "ckMonitorDir"
        Me.ckMonitorDir.Size = New System.Drawing.Size(150, 20)
        Me.ckMonitorDir.Text = "Watch this Folder"
        Me.ckIntlFile.Location = New System.Drawing.Point(330, 46)
        Me.ckIntlFile.Name = "ckIntlFile"
        Me.ckIntlFile.Size = New System.Drawing.Size(150, 20)
        Me.ckIntlFile.Text = "International Mode"
        '
        'grpMail
        '
        Me.grpMail.Controls.Add(Me.cmbMailType)
        Me.grpMail.Controls.Add(Me.txtMailFolder)
        Me.grpMail.Controls.Add(Me.btnBrowseMail)
        Me.grpMail.Controls.Add(Me.ckRecurse)
        Me.grpMail.Controls.Add(Me.ckMonitorMapi)
        Me.grpMail.Controls.Add(Me.ckIntlMail)
        Me.grpMail.Location = New System.Drawing.Point(12, 126)
        Me.grpMail.Name = "grpMail"
        Me.grpMail.Size = New System.Drawing.Size(660, 75)
        Me.grpMail.Text = "Mail"
        Me.cmbMailType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMailType.Items.AddRange(New Object() {"MAPI Compatible", "Outlook", "PCR Mail"})
        Me.cmbMailType.Location = New System.Drawing.Point(10, 20)
        Me.cmbMailType.Name = "cmbMailType"
        Me.cmbMailType.Size = New System.Drawing.Size(140, 21)
        Me.txtMailFolder.Location = New System.Drawing.Point(156, 20)
        Me.txtMailFolder.Name = "txtMailFolder"
        Me.txtMailFolder.Size = New System.Drawing.Size(454, 20)
        Me.btnBrowseMail.Location = New System.Drawing.Point(616, 18)
        Me.btnBrowseMail.Name = "btnBrowseMail"
        Me.btnBrowseMail.Size = New System.Drawing.Size(34, 23)
        Me.btnBrowseMail.Text = "..."
        Me.ckRecurse.Location = New System.Drawing.Point(10, 46)
        Me.ckRecurse.Name = "ckRecurse"
        Me.ckRecurse.Size = New System.Drawing.Size(150, 20)
        Me.ckRecurse.Text = "Include Subfolders"
        Me.ckMonitorMapi.Location = New System.Drawing.Point(170, 46)
        Me.ckMonitorMapi.Name = "ckMonitorMapi"
        Me.ckMonitorMapi.Size = New System.Drawing.Size(150, 20)
        Me.ckMonitorMapi.Text = "Watch Mail"
        Me.ckIntlMail.Location = New System.Drawing.Point(330, 46)
        Me.ckIntlMail.Name = "ckIntlMail"
        Me.ckIntlMail.Size = New System.Drawing.Size(150, 20)
        Me.ckIntlMail.Text = "International Mode"
        '
        'ckMonitorRules, btnStart
        '
        Me.ckMonitorRules.Location = New System.Drawing.Point(22, 210)
        Me.ckMonitorRules.Name = "ckMonitorRules"
        Me.ckMonitorRules.Size = New System.Drawing.Size(250, 20)
        Me.ckMonitorRules.Text = "Use the Rule Mappings"
        Me.btnStart.Location = New System.Drawing.Point(502, 206)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(170, 27)
        Me.btnStart.Text = "Start Monitoring"
        '
        'ResumePreview, ActivityLog
        '
        Me.ResumePreview.Location = New System.Drawing.Point(12, 240)
        Me.ResumePreview.Multiline = True
        Me.ResumePreview.Name = "ResumePreview"
        Me.ResumePreview.ReadOnly = True
        Me.ResumePreview.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.ResumePreview.Size = New System.Drawing.Size(660, 150)
        Me.ActivityLog.HorizontalScrollbar = True
        Me.ActivityLog.Location = New System.Drawing.Point(12, 396)
        Me.ActivityLog.Name = "ActivityLog"
        Me.ActivityLog.Size = New System.Drawing.Size(660, 160)
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusBar})
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusBar.Name = "StatusBar"
        Me.StatusBar.Text = "Status: Idle"
        '
        'frmInhalerMain
        '
        Me.ClientSize = New System.Drawing.Size(684, 590)
        Me.Controls.Add(Me.btnConfig)
        Me.Controls.Add(Me.btnRules)
        Me.Controls.Add(Me.btnVerify)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.grpFile)
        Me.Controls.Add(Me.grpMail)
        Me.Controls.Add(Me.ckMonitorRules)
        Me.Controls.Add(Me.btnStart)
        Me.Controls.Add(Me.ResumePreview)
        Me.Controls.Add(Me.ActivityLog)
        Me.Controls.Add(Me.StatusStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmInhalerMain"
        Me.Text = "Resume Inhaler"
        Me.TrayMenu.ResumeLayout(False)
        Me.grpFile.ResumeLayout(False)
        Me.grpFile.PerformLayout()
        Me.grpMail.ResumeLayout(False)
        Me.grpMail.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents TrayMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuShow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents btnConfig As System.Windows.Forms.Button
    Friend WithEvents btnRules As System.Windows.Forms.Button
    Friend WithEvents btnVerify As System.Windows.Forms.Button
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents grpFile As System.Windows.Forms.GroupBox
    Friend WithEvents txtImportPath As System.Windows.Forms.TextBox
    Friend WithEvents btnBrowseFolder As System.Windows.Forms.Button
    Friend WithEvents ckRecurseHD As System.Windows.Forms.CheckBox
    Friend WithEvents ckMonitorDir As System.Windows.Forms.CheckBox
    Friend WithEvents ckIntlFile As System.Windows.Forms.CheckBox
    Friend WithEvents grpMail As System.Windows.Forms.GroupBox
    Friend WithEvents cmbMailType As System.Windows.Forms.ComboBox
    Friend WithEvents txtMailFolder As System.Windows.Forms.TextBox
    Friend WithEvents btnBrowseMail As System.Windows.Forms.Button
    Friend WithEvents ckRecurse As System.Windows.Forms.CheckBox
    Friend WithEvents ckMonitorMapi As System.Windows.Forms.CheckBox
    Friend WithEvents ckIntlMail As System.Windows.Forms.CheckBox
    Friend WithEvents ckMonitorRules As System.Windows.Forms.CheckBox
    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents ResumePreview As System.Windows.Forms.TextBox
    Friend WithEvents ActivityLog As System.Windows.Forms.ListBox
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents StatusBar As System.Windows.Forms.ToolStripStatusLabel
End Class
