<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEmlVerify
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEmlVerify))
        Me.btnClose = New System.Windows.Forms.Button()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.tbRun = New System.Windows.Forms.TabPage()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.Threads = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.PrMeter = New System.Windows.Forms.ProgressBar()
        Me.lblprogress = New System.Windows.Forms.Label()
        Me.btnStop = New System.Windows.Forms.Button()
        Me.btnStart = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.vrfydomain = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.vrfyaddress = New System.Windows.Forms.TextBox()
        Me.lbltitle = New System.Windows.Forms.Label()
        Me.tbOptions = New System.Windows.Forms.TabPage()
        Me.ckGraylist = New System.Windows.Forms.CheckBox()
        Me.txRetries = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ckBlacklist = New System.Windows.Forms.CheckBox()
        Me.dtRecheck = New System.Windows.Forms.DateTimePicker()
        Me.ckUseCutoff = New System.Windows.Forms.CheckBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.tbRun.SuspendLayout()
        Me.tbOptions.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(574, 501)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(98, 31)
        Me.btnClose.TabIndex = 5
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "hourglass2.jpg")
        Me.ImageList1.Images.SetKeyName(1, "done.jpg")
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tbRun)
        Me.TabControl1.Controls.Add(Me.tbOptions)
        Me.TabControl1.Location = New System.Drawing.Point(12, 9)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(660, 486)
        Me.TabControl1.TabIndex = 16
        '
        'tbRun
        '
        Me.tbRun.Controls.Add(Me.ListView1)
        Me.tbRun.Controls.Add(Me.PrMeter)
        Me.tbRun.Controls.Add(Me.lblprogress)
        Me.tbRun.Controls.Add(Me.btnStop)
        Me.tbRun.Controls.Add(Me.btnStart)
        Me.tbRun.Controls.Add(Me.Label2)
        Me.tbRun.Controls.Add(Me.vrfydomain)
        Me.tbRun.Controls.Add(Me.Label1)
        Me.tbRun.Controls.Add(Me.vrfyaddress)
        Me.tbRun.Controls.Add(Me.lbltitle)
        Me.tbRun.Location = New System.Drawing.Point(4, 22)
        Me.tbRun.Name = "tbRun"
        Me.tbRun.Padding = New System.Windows.Forms.Padding(3)
        Me.tbRun.Size = New System.Drawing.Size(652, 460)
        Me.tbRun.TabIndex = 0
        Me.tbRun.Text = "Run"
        Me.tbRun.UseVisualStyleBackColor = True
        '
        'ListView1
        '
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Threads})
        Me.ListView1.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListView1.GridLines = True
        Me.ListView1.LabelWrap = False
        Me.ListView1.LargeImageList = Me.ImageList1
        Me.ListView1.Location = New System.Drawing.Point(9, 160)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(630, 282)
        Me.ListView1.SmallImageList = Me.ImageList1
        Me.ListView1.TabIndex = 21
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'Threads
        '
        Me.Threads.Text = "Thread Status"
        Me.Threads.Width = 625
        '
        'PrMeter
        '
        Me.PrMeter.Location = New System.Drawing.Point(10, 103)
        Me.PrMeter.Name = "PrMeter"
        Me.PrMeter.Size = New System.Drawing.Size(629, 26)
        Me.PrMeter.TabIndex = 20
        '
        'lblprogress
        '
        Me.lblprogress.AutoSize = True
        Me.lblprogress.Location = New System.Drawing.Point(7, 132)
        Me.lblprogress.Name = "lblprogress"
        Me.lblprogress.Size = New System.Drawing.Size(57, 13)
        Me.lblprogress.TabIndex = 18
        Me.lblprogress.Text = "Progress..."
        '
        'btnStop
        '
        Me.btnStop.Enabled = False
        Me.btnStop.Location = New System.Drawing.Point(541, 66)
        Me.btnStop.Name = "btnStop"
        Me.btnStop.Size = New System.Drawing.Size(98, 31)
        Me.btnStop.TabIndex = 17
        Me.btnStop.Text = "Stop"
        Me.btnStop.UseVisualStyleBackColor = True
        '
        'btnStart
        '
        Me.btnStart.Location = New System.Drawing.Point(437, 66)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(98, 31)
        Me.btnStart.TabIndex = 16
        Me.btnStart.Text = "Start"
        Me.btnStart.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 77)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(69, 13)
        Me.Label2.TabIndex = 15
        Me.Label2.Text = "From Domain"
        '
        'vrfydomain
        '
        Me.vrfydomain.Location = New System.Drawing.Point(111, 77)
        Me.vrfydomain.Name = "vrfydomain"
        Me.vrfydomain.Size = New System.Drawing.Size(235, 20)
        Me.vrfydomain.TabIndex = 14
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 51)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(99, 13)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "From Email Address"
        '
        'vrfyaddress
        '
        Me.vrfyaddress.Location = New System.Drawing.Point(111, 51)
        Me.vrfyaddress.Name = "vrfyaddress"
        Me.vrfyaddress.Size = New System.Drawing.Size(235, 20)
        Me.vrfyaddress.TabIndex = 12
        '
        'lbltitle
        '
        Me.lbltitle.Location = New System.Drawing.Point(6, 12)
        Me.lbltitle.Name = "lbltitle"
        Me.lbltitle.Size = New System.Drawing.Size(633, 39)
        Me.lbltitle.TabIndex = 1
        Me.lbltitle.Text = resources.GetString("lbltitle.Text")
        '
        'tbOptions
        '
        Me.tbOptions.Controls.Add(Me.ckGraylist)
        Me.tbOptions.Controls.Add(Me.txRetries)
        Me.tbOptions.Controls.Add(Me.Label3)
        Me.tbOptions.Controls.Add(Me.ckBlacklist)
        Me.tbOptions.Controls.Add(Me.dtRecheck)
        Me.tbOptions.Controls.Add(Me.ckUseCutoff)
        Me.tbOptions.Controls.Add(Me.Button1)
        Me.tbOptions.Location = New System.Drawing.Point(4, 22)
        Me.tbOptions.Name = "tbOptions"
        Me.tbOptions.Padding = New System.Windows.Forms.Padding(3)
        Me.tbOptions.Size = New System.Drawing.Size(652, 460)
        Me.tbOptions.TabIndex = 1
        Me.tbOptions.Text = "Options"
        Me.tbOptions.UseVisualStyleBackColor = True
        '
        'ckGraylist
        '
        Me.ckGraylist.AutoSize = True
        Me.ckGraylist.Location = New System.Drawing.Point(18, 119)
        Me.ckGraylist.Name = "ckGraylist"
        Me.ckGraylist.Size = New System.Drawing.Size(184, 17)
        Me.ckGraylist.TabIndex = 27
        Me.ckGraylist.Text = "Recheck Graylisted Emails ONLY"
        Me.ckGraylist.UseVisualStyleBackColor = True
        '
        'txRetries
        '
        Me.txRetries.Location = New System.Drawing.Point(151, 173)
        Me.txRetries.Name = "txRetries"
        Me.txRetries.Size = New System.Drawing.Size(61, 20)
        Me.txRetries.TabIndex = 26
        Me.txRetries.Text = "3"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(15, 173)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(130, 13)
        Me.Label3.TabIndex = 25
        Me.Label3.Text = "Number of Times to Retry:"
        '
        'ckBlacklist
        '
        Me.ckBlacklist.AutoSize = True
        Me.ckBlacklist.Location = New System.Drawing.Point(18, 96)
        Me.ckBlacklist.Name = "ckBlacklist"
        Me.ckBlacklist.Size = New System.Drawing.Size(189, 17)
        Me.ckBlacklist.TabIndex = 24
        Me.ckBlacklist.Text = "Recheck Blacklisted Emails ONLY"
        Me.ckBlacklist.UseVisualStyleBackColor = True
        '
        'dtRecheck
        '
        Me.dtRecheck.Location = New System.Drawing.Point(18, 43)
        Me.dtRecheck.Name = "dtRecheck"
        Me.dtRecheck.Size = New System.Drawing.Size(304, 20)
        Me.dtRecheck.TabIndex = 23
        '
        'ckUseCutoff
        '
        Me.ckUseCutoff.AutoSize = True
        Me.ckUseCutoff.Location = New System.Drawing.Point(18, 20)
        Me.ckUseCutoff.Name = "ckUseCutoff"
        Me.ckUseCutoff.Size = New System.Drawing.Size(304, 17)
        Me.ckUseCutoff.TabIndex = 22
        Me.ckUseCutoff.Text = "Recheck GOOD emails originally checked before this date:"
        Me.ckUseCutoff.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(6, 432)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(79, 22)
        Me.Button1.TabIndex = 20
        Me.Button1.Text = "Tester"
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'frmEmlVerify
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(684, 544)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.btnClose)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmEmlVerify"
        Me.Text = "Email Verification"
        Me.TabControl1.ResumeLayout(False)
        Me.tbRun.ResumeLayout(False)
        Me.tbRun.PerformLayout()
        Me.tbOptions.ResumeLayout(False)
        Me.tbOptions.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tbRun As System.Windows.Forms.TabPage
    Friend WithEvents tbOptions As System.Windows.Forms.TabPage
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents Threads As System.Windows.Forms.ColumnHeader
    Friend WithEvents PrMeter As System.Windows.Forms.ProgressBar
    Friend WithEvents lblprogress As System.Windows.Forms.Label
    Friend WithEvents btnStop As System.Windows.Forms.Button
    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents vrfydomain As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents vrfyaddress As System.Windows.Forms.TextBox
    Friend WithEvents lbltitle As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents dtRecheck As System.Windows.Forms.DateTimePicker
    Friend WithEvents ckUseCutoff As System.Windows.Forms.CheckBox
    Friend WithEvents ckBlacklist As System.Windows.Forms.CheckBox
    Friend WithEvents txRetries As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ckGraylist As System.Windows.Forms.CheckBox
End Class
