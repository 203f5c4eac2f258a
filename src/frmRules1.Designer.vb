<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRules1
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
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRules1))
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtContains = New System.Windows.Forms.TextBox()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.cbnullfields = New System.Windows.Forms.CheckBox()
        Me.grpMonitor = New System.Windows.Forms.GroupBox()
        Me.lblcheck2 = New System.Windows.Forms.Label()
        Me.tbMonitorMins = New System.Windows.Forms.TextBox()
        Me.lblcheck1 = New System.Windows.Forms.Label()
        Me.ckSendReceive = New System.Windows.Forms.CheckBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.txtMinResSize = New System.Windows.Forms.TextBox()
        Me.txtMaxResSize = New System.Windows.Forms.TextBox()
        Me.VScroll1 = New System.Windows.Forms.VScrollBar()
        Me.VScroll2 = New System.Windows.Forms.VScrollBar()
        Me.txtMAPILogPath = New System.Windows.Forms.TextBox()
        Me.cmdBrowseMapiPath = New System.Windows.Forms.Button()
        Me.chkDisableLocalLogging = New System.Windows.Forms.CheckBox()
        Me.chkMove2Subfolders = New System.Windows.Forms.CheckBox()
        Me.Frame3 = New System.Windows.Forms.GroupBox()
        Me.radioFLEow = New System.Windows.Forms.RadioButton()
        Me.radioDupeFnLnEm = New System.Windows.Forms.RadioButton()
        Me.radioFLEOnly = New System.Windows.Forms.RadioButton()
        Me.ckEmailBody = New System.Windows.Forms.CheckBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmdDeleteFilter = New System.Windows.Forms.Button()
        Me.cmdAddFilter = New System.Windows.Forms.Button()
        Me.lstFilters = New System.Windows.Forms.ListBox()
        Me.cmbFilterIdentifier = New System.Windows.Forms.ComboBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.lstFolderNames = New System.Windows.Forms.ListBox()
        Me.btnAddFolder = New System.Windows.Forms.Button()
        Me.btnDeleteFolder = New System.Windows.Forms.Button()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.txtIgnoreList = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.RadioPosIdNone = New System.Windows.Forms.RadioButton()
        Me.RadioPosIdFolder = New System.Windows.Forms.RadioButton()
        Me.RadioPosIdSubject = New System.Windows.Forms.RadioButton()
        Me.Panel1.SuspendLayout()
        Me.grpMonitor.SuspendLayout()
        Me.Frame3.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.Color.Gainsboro
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Hand
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdOK.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(552, 511)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(101, 29)
        Me.cmdOK.TabIndex = 114
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'txtContains
        '
        Me.txtContains.AcceptsReturn = True
        Me.txtContains.BackColor = System.Drawing.SystemColors.Window
        Me.txtContains.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtContains.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtContains.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtContains.Location = New System.Drawing.Point(12, 132)
        Me.txtContains.MaxLength = 0
        Me.txtContains.Multiline = True
        Me.txtContains.Name = "txtContains"
        Me.txtContains.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtContains.Size = New System.Drawing.Size(358, 49)
        Me.txtContains.TabIndex = 83
        Me.ToolTip1.SetToolTip(Me.txtContains, "Separate Words with a Comma")
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.GroupBox1)
        Me.Panel1.Controls.Add(Me.cbnullfields)
        Me.Panel1.Controls.Add(Me.grpMonitor)
        Me.Panel1.Controls.Add(Me.ckSendReceive)
        Me.Panel1.Controls.Add(Me.Label20)
        Me.Panel1.Controls.Add(Me.Label21)
        Me.Panel1.Controls.Add(Me.Label26)
        Me.Panel1.Controls.Add(Me.txtMinResSize)
        Me.Panel1.Controls.Add(Me.txtMaxResSize)
        Me.Panel1.Controls.Add(Me.VScroll1)
        Me.Panel1.Controls.Add(Me.VScroll2)
        Me.Panel1.Controls.Add(Me.txtMAPILogPath)
        Me.Panel1.Controls.Add(Me.cmdBrowseMapiPath)
        Me.Panel1.Controls.Add(Me.chkDisableLocalLogging)
        Me.Panel1.Controls.Add(Me.chkMove2Subfolders)
        Me.Panel1.Controls.Add(Me.Frame3)
        Me.Panel1.Controls.Add(Me.ckEmailBody)
        Me.Panel1.Location = New System.Drawing.Point(7, 36)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(646, 462)
        Me.Panel1.TabIndex = 115
        '
        'cbnullfields
        '
        Me.cbnullfields.Location = New System.Drawing.Point(16, 201)
        Me.cbnullfields.Name = "cbnullfields"
        Me.cbnullfields.Size = New System.Drawing.Size(320, 18)
        Me.cbnullfields.TabIndex = 122
        Me.cbnullfields.Text = "Replace Data if Field is Empty (Resume + Fields Only)"
        Me.cbnullfields.UseVisualStyleBackColor = True
        '
        'grpMonitor
        '
        Me.grpMonitor.Controls.Add(Me.lblcheck2)
        Me.grpMonitor.Controls.Add(Me.tbMonitorMins)
        Me.grpMonitor.Controls.Add(Me.lblcheck1)
        Me.grpMonitor.Location = New System.Drawing.Point(14, 294)
        Me.grpMonitor.Name = "grpMonitor"
        Me.grpMonitor.Size = New System.Drawing.Size(606, 55)
        Me.grpMonitor.TabIndex = 126
        Me.grpMonitor.TabStop = False
        Me.grpMonitor.Text = "Monitor Options"
        '
        'lblcheck2
        '
        Me.lblcheck2.Location = New System.Drawing.Point(222, 25)
        Me.lblcheck2.Name = "lblcheck2"
        Me.lblcheck2.Size = New System.Drawing.Size(70, 16)
        Me.lblcheck2.TabIndex = 124
        Me.lblcheck2.Text = "Minute(s)"
        '
        'tbMonitorMins
        '
        Me.tbMonitorMins.Location = New System.Drawing.Point(169, 25)
        Me.tbMonitorMins.Name = "tbMonitorMins"
        Me.tbMonitorMins.Size = New System.Drawing.Size(47, 21)
        Me.tbMonitorMins.TabIndex = 13
        '
        'lblcheck1
        '
        Me.lblcheck1.Location = New System.Drawing.Point(16, 25)
        Me.lblcheck1.Name = "lblcheck1"
        Me.lblcheck1.Size = New System.Drawing.Size(154, 20)
        Me.lblcheck1.TabIndex = 122
        Me.lblcheck1.Text = "Check For New Items Every"
        '
        'ckSendReceive
        '
        Me.ckSendReceive.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ckSendReceive.Cursor = System.Windows.Forms.Cursors.Default
        Me.ckSendReceive.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ckSendReceive.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ckSendReceive.Location = New System.Drawing.Point(16, 80)
        Me.ckSendReceive.Name = "ckSendReceive"
        Me.ckSendReceive.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ckSendReceive.Size = New System.Drawing.Size(606, 34)
        Me.ckSendReceive.TabIndex = 116
        Me.ckSendReceive.Text = "Do not send/receive mail before inhaling (Outlook Only)"
        Me.ckSendReceive.UseVisualStyleBackColor = False
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Label20.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label20.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label20.Location = New System.Drawing.Point(15, 22)
        Me.Label20.Name = "Label20"
        Me.Label20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label20.Size = New System.Drawing.Size(153, 13)
        Me.Label20.TabIndex = 123
        Me.Label20.Text = "Minimum Resume Text Size (Bytes)"
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label21.Location = New System.Drawing.Point(295, 22)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(153, 13)
        Me.Label21.TabIndex = 124
        Me.Label21.Text = "Maximum Resume Text Size (Bytes)"
        '
        'Label26
        '
        Me.Label26.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Label26.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label26.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label26.Location = New System.Drawing.Point(14, 124)
        Me.Label26.Name = "Label26"
        Me.Label26.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label26.Size = New System.Drawing.Size(301, 13)
        Me.Label26.TabIndex = 125
        Me.Label26.Text = "MAPI message log path"
        '
        'txtMinResSize
        '
        Me.txtMinResSize.AcceptsReturn = True
        Me.txtMinResSize.BackColor = System.Drawing.SystemColors.Window
        Me.txtMinResSize.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMinResSize.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMinResSize.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMinResSize.Location = New System.Drawing.Point(169, 19)
        Me.txtMinResSize.MaxLength = 0
        Me.txtMinResSize.Name = "txtMinResSize"
        Me.txtMinResSize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMinResSize.Size = New System.Drawing.Size(84, 20)
        Me.txtMinResSize.TabIndex = 111
        '
        'txtMaxResSize
        '
        Me.txtMaxResSize.AcceptsReturn = True
        Me.txtMaxResSize.BackColor = System.Drawing.SystemColors.Window
        Me.txtMaxResSize.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMaxResSize.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMaxResSize.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMaxResSize.Location = New System.Drawing.Point(454, 22)
        Me.txtMaxResSize.MaximumSize = New System.Drawing.Size(85, 85)
        Me.txtMaxResSize.MaxLength = 0
        Me.txtMaxResSize.Name = "txtMaxResSize"
        Me.txtMaxResSize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMaxResSize.Size = New System.Drawing.Size(84, 20)
        Me.txtMaxResSize.TabIndex = 113
        '
        'VScroll1
        '
        Me.VScroll1.Cursor = System.Windows.Forms.Cursors.Default
        Me.VScroll1.LargeChange = 1000
        Me.VScroll1.Location = New System.Drawing.Point(256, 19)
        Me.VScroll1.Maximum = 15000000
        Me.VScroll1.Minimum = 1
        Me.VScroll1.Name = "VScroll1"
        Me.VScroll1.Size = New System.Drawing.Size(17, 25)
        Me.VScroll1.SmallChange = 100
        Me.VScroll1.TabIndex = 112
        Me.VScroll1.TabStop = True
        Me.VScroll1.Value = 7000000
        '
        'VScroll2
        '
        Me.VScroll2.Cursor = System.Windows.Forms.Cursors.Default
        Me.VScroll2.LargeChange = 10000
        Me.VScroll2.Location = New System.Drawing.Point(538, 22)
        Me.VScroll2.Maximum = 15000000
        Me.VScroll2.Minimum = 1
        Me.VScroll2.Name = "VScroll2"
        Me.VScroll2.Size = New System.Drawing.Size(17, 25)
        Me.VScroll2.SmallChange = 5000
        Me.VScroll2.TabIndex = 114
        Me.VScroll2.TabStop = True
        Me.VScroll2.Value = 7000000
        '
        'txtMAPILogPath
        '
        Me.txtMAPILogPath.AcceptsReturn = True
        Me.txtMAPILogPath.BackColor = System.Drawing.SystemColors.Window
        Me.txtMAPILogPath.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMAPILogPath.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMAPILogPath.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMAPILogPath.Location = New System.Drawing.Point(16, 140)
        Me.txtMAPILogPath.MaxLength = 0
        Me.txtMAPILogPath.Name = "txtMAPILogPath"
        Me.txtMAPILogPath.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMAPILogPath.Size = New System.Drawing.Size(409, 20)
        Me.txtMAPILogPath.TabIndex = 117
        '
        'cmdBrowseMapiPath
        '
        Me.cmdBrowseMapiPath.BackColor = System.Drawing.Color.Gainsboro
        Me.cmdBrowseMapiPath.Cursor = System.Windows.Forms.Cursors.Hand
        Me.cmdBrowseMapiPath.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdBrowseMapiPath.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowseMapiPath.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdBrowseMapiPath.Location = New System.Drawing.Point(428, 140)
        Me.cmdBrowseMapiPath.Name = "cmdBrowseMapiPath"
        Me.cmdBrowseMapiPath.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdBrowseMapiPath.Size = New System.Drawing.Size(61, 20)
        Me.cmdBrowseMapiPath.TabIndex = 118
        Me.cmdBrowseMapiPath.Text = "Browse"
        Me.cmdBrowseMapiPath.UseVisualStyleBackColor = False
        '
        'chkDisableLocalLogging
        '
        Me.chkDisableLocalLogging.BackColor = System.Drawing.Color.WhiteSmoke
        Me.chkDisableLocalLogging.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkDisableLocalLogging.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDisableLocalLogging.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkDisableLocalLogging.Location = New System.Drawing.Point(298, 170)
        Me.chkDisableLocalLogging.Name = "chkDisableLocalLogging"
        Me.chkDisableLocalLogging.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkDisableLocalLogging.Size = New System.Drawing.Size(232, 25)
        Me.chkDisableLocalLogging.TabIndex = 121
        Me.chkDisableLocalLogging.Text = "Disable logging on local computer"
        Me.chkDisableLocalLogging.UseVisualStyleBackColor = False
        '
        'chkMove2Subfolders
        '
        Me.chkMove2Subfolders.BackColor = System.Drawing.Color.WhiteSmoke
        Me.chkMove2Subfolders.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkMove2Subfolders.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMove2Subfolders.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkMove2Subfolders.Location = New System.Drawing.Point(16, 50)
        Me.chkMove2Subfolders.Name = "chkMove2Subfolders"
        Me.chkMove2Subfolders.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkMove2Subfolders.Size = New System.Drawing.Size(606, 34)
        Me.chkMove2Subfolders.TabIndex = 115
        Me.chkMove2Subfolders.Text = "Allow Messages to Be Moved From Inbox to Sub Folders (Outlook Only)"
        Me.chkMove2Subfolders.UseVisualStyleBackColor = False
        '
        'Frame3
        '
        Me.Frame3.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Frame3.Controls.Add(Me.radioFLEow)
        Me.Frame3.Controls.Add(Me.radioDupeFnLnEm)
        Me.Frame3.Controls.Add(Me.radioFLEOnly)
        Me.Frame3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame3.Location = New System.Drawing.Point(16, 362)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame3.Size = New System.Drawing.Size(606, 62)
        Me.Frame3.TabIndex = 127
        Me.Frame3.TabStop = False
        Me.Frame3.Text = "Duplicate Handling"
        '
        'radioFLEow
        '
        Me.radioFLEow.BackColor = System.Drawing.Color.WhiteSmoke
        Me.radioFLEow.Cursor = System.Windows.Forms.Cursors.Default
        Me.radioFLEow.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.radioFLEow.ForeColor = System.Drawing.SystemColors.ControlText
        Me.radioFLEow.Location = New System.Drawing.Point(399, 18)
        Me.radioFLEow.Name = "radioFLEow"
        Me.radioFLEow.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.radioFLEow.Size = New System.Drawing.Size(205, 34)
        Me.radioFLEow.TabIndex = 16
        Me.radioFLEow.TabStop = True
        Me.radioFLEow.Text = "First/Last/Email" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(Update Resume + Fields)"
        Me.radioFLEow.UseVisualStyleBackColor = False
        '
        'radioDupeFnLnEm
        '
        Me.radioDupeFnLnEm.BackColor = System.Drawing.Color.WhiteSmoke
        Me.radioDupeFnLnEm.Cursor = System.Windows.Forms.Cursors.Default
        Me.radioDupeFnLnEm.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.radioDupeFnLnEm.ForeColor = System.Drawing.SystemColors.ControlText
        Me.radioDupeFnLnEm.Location = New System.Drawing.Point(19, 18)
        Me.radioDupeFnLnEm.Name = "radioDupeFnLnEm"
        Me.radioDupeFnLnEm.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.radioDupeFnLnEm.Size = New System.Drawing.Size(145, 34)
        Me.radioDupeFnLnEm.TabIndex = 14
        Me.radioDupeFnLnEm.TabStop = True
        Me.radioDupeFnLnEm.Text = "First/Last/Email/Phone" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(Move to Dupl Folder)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.radioDupeFnLnEm.UseVisualStyleBackColor = False
        '
        'radioFLEOnly
        '
        Me.radioFLEOnly.BackColor = System.Drawing.Color.WhiteSmoke
        Me.radioFLEOnly.Cursor = System.Windows.Forms.Cursors.Default
        Me.radioFLEOnly.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.radioFLEOnly.ForeColor = System.Drawing.SystemColors.ControlText
        Me.radioFLEOnly.Location = New System.Drawing.Point(220, 18)
        Me.radioFLEOnly.Name = "radioFLEOnly"
        Me.radioFLEOnly.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.radioFLEOnly.Size = New System.Drawing.Size(148, 34)
        Me.radioFLEOnly.TabIndex = 15
        Me.radioFLEOnly.TabStop = True
        Me.radioFLEOnly.Text = "First/Last/Email" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(Update Resume Only)"
        Me.radioFLEOnly.UseVisualStyleBackColor = False
        '
        'ckEmailBody
        '
        Me.ckEmailBody.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ckEmailBody.Cursor = System.Windows.Forms.Cursors.Default
        Me.ckEmailBody.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ckEmailBody.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ckEmailBody.Location = New System.Drawing.Point(16, 166)
        Me.ckEmailBody.Name = "ckEmailBody"
        Me.ckEmailBody.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ckEmailBody.Size = New System.Drawing.Size(161, 33)
        Me.ckEmailBody.TabIndex = 120
        Me.ckEmailBody.Text = "Place Email Body in Notes"
        Me.ckEmailBody.UseVisualStyleBackColor = False
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.Frame1)
        Me.Panel2.Controls.Add(Me.Frame2)
        Me.Panel2.Location = New System.Drawing.Point(660, 36)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(646, 462)
        Me.Panel2.TabIndex = 116
        Me.Panel2.Visible = False
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Frame1.Controls.Add(Me.Label1)
        Me.Frame1.Controls.Add(Me.cmdDeleteFilter)
        Me.Frame1.Controls.Add(Me.cmdAddFilter)
        Me.Frame1.Controls.Add(Me.lstFilters)
        Me.Frame1.Controls.Add(Me.txtContains)
        Me.Frame1.Controls.Add(Me.cmbFilterIdentifier)
        Me.Frame1.Controls.Add(Me.Label15)
        Me.Frame1.Controls.Add(Me.Label16)
        Me.Frame1.Controls.Add(Me.Label17)
        Me.Frame1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(10, 8)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(613, 230)
        Me.Frame1.TabIndex = 90
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Identification"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(9, 203)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(592, 17)
        Me.Label1.TabIndex = 95
        Me.Label1.Text = "* User Name must exist for rule to apply. Otherwise it will use default User Name" &
    "."
        '
        'cmdDeleteFilter
        '
        Me.cmdDeleteFilter.BackColor = System.Drawing.Color.Gainsboro
        Me.cmdDeleteFilter.Cursor = System.Windows.Forms.Cursors.Hand
        Me.cmdDeleteFilter.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdDeleteFilter.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDeleteFilter.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDeleteFilter.Location = New System.Drawing.Point(379, 65)
        Me.cmdDeleteFilter.Name = "cmdDeleteFilter"
        Me.cmdDeleteFilter.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDeleteFilter.Size = New System.Drawing.Size(57, 23)
        Me.cmdDeleteFilter.TabIndex = 82
        Me.cmdDeleteFilter.Text = "Delete"
        Me.cmdDeleteFilter.UseVisualStyleBackColor = False
        '
        'cmdAddFilter
        '
        Me.cmdAddFilter.BackColor = System.Drawing.Color.Gainsboro
        Me.cmdAddFilter.Cursor = System.Windows.Forms.Cursors.Hand
        Me.cmdAddFilter.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAddFilter.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAddFilter.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAddFilter.Location = New System.Drawing.Point(379, 36)
        Me.cmdAddFilter.Name = "cmdAddFilter"
        Me.cmdAddFilter.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAddFilter.Size = New System.Drawing.Size(57, 23)
        Me.cmdAddFilter.TabIndex = 81
        Me.cmdAddFilter.Text = "<- Add"
        Me.cmdAddFilter.UseVisualStyleBackColor = False
        '
        'lstFilters
        '
        Me.lstFilters.BackColor = System.Drawing.SystemColors.Window
        Me.lstFilters.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstFilters.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstFilters.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstFilters.ItemHeight = 14
        Me.lstFilters.Location = New System.Drawing.Point(12, 36)
        Me.lstFilters.Name = "lstFilters"
        Me.lstFilters.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstFilters.Size = New System.Drawing.Size(358, 60)
        Me.lstFilters.TabIndex = 80
        '
        'cmbFilterIdentifier
        '
        Me.cmbFilterIdentifier.BackColor = System.Drawing.SystemColors.Window
        Me.cmbFilterIdentifier.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbFilterIdentifier.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbFilterIdentifier.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbFilterIdentifier.Location = New System.Drawing.Point(379, 132)
        Me.cmbFilterIdentifier.Name = "cmbFilterIdentifier"
        Me.cmbFilterIdentifier.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbFilterIdentifier.Size = New System.Drawing.Size(218, 22)
        Me.cmbFilterIdentifier.TabIndex = 84
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Label15.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label15.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label15.Location = New System.Drawing.Point(9, 16)
        Me.Label15.Name = "Label15"
        Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label15.Size = New System.Drawing.Size(361, 17)
        Me.Label15.TabIndex = 94
        Me.Label15.Text = "Filter Name:"
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Label16.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label16.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label16.Location = New System.Drawing.Point(376, 116)
        Me.Label16.Name = "Label16"
        Me.Label16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label16.Size = New System.Drawing.Size(189, 17)
        Me.Label16.TabIndex = 88
        Me.Label16.Text = "Assign to User Name:"
        '
        'Label17
        '
        Me.Label17.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Label17.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label17.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label17.Location = New System.Drawing.Point(12, 116)
        Me.Label17.Name = "Label17"
        Me.Label17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label17.Size = New System.Drawing.Size(358, 13)
        Me.Label17.TabIndex = 87
        Me.Label17.Text = "Resume or Email Contains (Use Comma ',' = OR  Semicolon ';' = AND):"
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Frame2.Controls.Add(Me.lstFolderNames)
        Me.Frame2.Controls.Add(Me.btnAddFolder)
        Me.Frame2.Controls.Add(Me.btnDeleteFolder)
        Me.Frame2.Controls.Add(Me.Label18)
        Me.Frame2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(10, 258)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(613, 189)
        Me.Frame2.TabIndex = 91
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "Add Additional Folder/User Name (Outlook/Local Directory Only)"
        '
        'lstFolderNames
        '
        Me.lstFolderNames.BackColor = System.Drawing.SystemColors.Window
        Me.lstFolderNames.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstFolderNames.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstFolderNames.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstFolderNames.ItemHeight = 14
        Me.lstFolderNames.Location = New System.Drawing.Point(12, 36)
        Me.lstFolderNames.Name = "lstFolderNames"
        Me.lstFolderNames.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstFolderNames.Size = New System.Drawing.Size(529, 130)
        Me.lstFolderNames.TabIndex = 85
        '
        'btnAddFolder
        '
        Me.btnAddFolder.BackColor = System.Drawing.Color.Gainsboro
        Me.btnAddFolder.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnAddFolder.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAddFolder.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAddFolder.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnAddFolder.Location = New System.Drawing.Point(547, 36)
        Me.btnAddFolder.Name = "btnAddFolder"
        Me.btnAddFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnAddFolder.Size = New System.Drawing.Size(57, 23)
        Me.btnAddFolder.TabIndex = 86
        Me.btnAddFolder.Text = "<- Add"
        Me.btnAddFolder.UseVisualStyleBackColor = False
        '
        'btnDeleteFolder
        '
        Me.btnDeleteFolder.BackColor = System.Drawing.Color.Gainsboro
        Me.btnDeleteFolder.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnDeleteFolder.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDeleteFolder.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDeleteFolder.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnDeleteFolder.Location = New System.Drawing.Point(547, 65)
        Me.btnDeleteFolder.Name = "btnDeleteFolder"
        Me.btnDeleteFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnDeleteFolder.Size = New System.Drawing.Size(57, 23)
        Me.btnDeleteFolder.TabIndex = 87
        Me.btnDeleteFolder.Text = "Delete"
        Me.btnDeleteFolder.UseVisualStyleBackColor = False
        '
        'Label18
        '
        Me.Label18.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Label18.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label18.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label18.Location = New System.Drawing.Point(12, 20)
        Me.Label18.Name = "Label18"
        Me.Label18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label18.Size = New System.Drawing.Size(61, 17)
        Me.Label18.TabIndex = 93
        Me.Label18.Text = "Name:"
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Controls.Add(Me.Label39)
        Me.Panel3.Controls.Add(Me.txtIgnoreList)
        Me.Panel3.Location = New System.Drawing.Point(1312, 36)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(646, 462)
        Me.Panel3.TabIndex = 116
        Me.Panel3.Visible = False
        '
        'Label39
        '
        Me.Label39.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Label39.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label39.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label39.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label39.Location = New System.Drawing.Point(17, 10)
        Me.Label39.Name = "Label39"
        Me.Label39.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label39.Size = New System.Drawing.Size(609, 17)
        Me.Label39.TabIndex = 101
        Me.Label39.Text = "Ignore List (Separate By Semi-Colon)"
        '
        'txtIgnoreList
        '
        Me.txtIgnoreList.AcceptsReturn = True
        Me.txtIgnoreList.BackColor = System.Drawing.SystemColors.Window
        Me.txtIgnoreList.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtIgnoreList.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtIgnoreList.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtIgnoreList.Location = New System.Drawing.Point(17, 30)
        Me.txtIgnoreList.MaxLength = 0
        Me.txtIgnoreList.Multiline = True
        Me.txtIgnoreList.Name = "txtIgnoreList"
        Me.txtIgnoreList.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtIgnoreList.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtIgnoreList.Size = New System.Drawing.Size(609, 416)
        Me.txtIgnoreList.TabIndex = 100
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Gainsboro
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Label2.Location = New System.Drawing.Point(7, 11)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(83, 22)
        Me.Label2.TabIndex = 117
        Me.Label2.Text = "Options"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Label3.Location = New System.Drawing.Point(92, 11)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(83, 22)
        Me.Label3.TabIndex = 118
        Me.Label3.Text = "Filters"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Label4.Location = New System.Drawing.Point(178, 11)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(83, 22)
        Me.Label4.TabIndex = 119
        Me.Label4.Text = "Ignore Words"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RadioPosIdSubject)
        Me.GroupBox1.Controls.Add(Me.RadioPosIdFolder)
        Me.GroupBox1.Controls.Add(Me.RadioPosIdNone)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 235)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(606, 50)
        Me.GroupBox1.TabIndex = 128
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Link To Position"
        '
        'RadioPosIdNone
        '
        Me.RadioPosIdNone.AutoSize = True
        Me.RadioPosIdNone.Location = New System.Drawing.Point(16, 20)
        Me.RadioPosIdNone.Name = "RadioPosIdNone"
        Me.RadioPosIdNone.Size = New System.Drawing.Size(50, 17)
        Me.RadioPosIdNone.TabIndex = 0
        Me.RadioPosIdNone.TabStop = True
        Me.RadioPosIdNone.Text = "None"
        Me.RadioPosIdNone.UseVisualStyleBackColor = True
        '
        'RadioPosIdFolder
        '
        Me.RadioPosIdFolder.AutoSize = True
        Me.RadioPosIdFolder.Location = New System.Drawing.Point(131, 20)
        Me.RadioPosIdFolder.Name = "RadioPosIdFolder"
        Me.RadioPosIdFolder.Size = New System.Drawing.Size(213, 17)
        Me.RadioPosIdFolder.TabIndex = 1
        Me.RadioPosIdFolder.TabStop = True
        Me.RadioPosIdFolder.Text = "Use Position Id From Email Folder Name"
        Me.RadioPosIdFolder.UseVisualStyleBackColor = True
        '
        'RadioPosIdSubject
        '
        Me.RadioPosIdSubject.AutoSize = True
        Me.RadioPosIdSubject.Location = New System.Drawing.Point(399, 20)
        Me.RadioPosIdSubject.Name = "RadioPosIdSubject"
        Me.RadioPosIdSubject.Size = New System.Drawing.Size(189, 17)
        Me.RadioPosIdSubject.TabIndex = 2
        Me.RadioPosIdSubject.TabStop = True
        Me.RadioPosIdSubject.Text = "Use Position Id From Email Subject"
        Me.RadioPosIdSubject.UseVisualStyleBackColor = True
        '
        'frmRules1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(660, 552)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.cmdOK)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmRules1"
        Me.Text = "Inhaler Preferences"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.grpMonitor.ResumeLayout(False)
        Me.grpMonitor.PerformLayout()
        Me.Frame3.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.Frame2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents cmdOK As Button
    Friend WithEvents FolderBrowserDialog1 As FolderBrowserDialog
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    Friend WithEvents SaveFileDialog1 As SaveFileDialog
    Friend WithEvents Panel2 As Panel
    Friend WithEvents Panel1 As Panel
    Friend WithEvents cbnullfields As CheckBox
    Friend WithEvents grpMonitor As GroupBox
    Friend WithEvents lblcheck2 As Label
    Friend WithEvents tbMonitorMins As TextBox
    Friend WithEvents lblcheck1 As Label
    Public WithEvents ckSendReceive As CheckBox
    Public WithEvents Label20 As Label
    Public WithEvents Label21 As Label
    Public WithEvents Label26 As Label
    Public WithEvents txtMinResSize As TextBox
    Public WithEvents txtMaxResSize As TextBox
    Public WithEvents VScroll1 As VScrollBar
    Public WithEvents VScroll2 As VScrollBar
    Public WithEvents txtMAPILogPath As TextBox
    Public WithEvents cmdBrowseMapiPath As Button
    Public WithEvents chkDisableLocalLogging As CheckBox
    Public WithEvents chkMove2Subfolders As CheckBox
    Public WithEvents Frame3 As GroupBox
    Public WithEvents radioFLEow As RadioButton
    Public WithEvents radioDupeFnLnEm As RadioButton
    Public WithEvents radioFLEOnly As RadioButton
    Public WithEvents ckEmailBody As CheckBox
    Public WithEvents Frame1 As GroupBox
    Public WithEvents Label1 As Label
    Public WithEvents cmdDeleteFilter As Button
    Public WithEvents cmdAddFilter As Button
    Public WithEvents lstFilters As ListBox
    Public WithEvents txtContains As TextBox
    Public WithEvents cmbFilterIdentifier As ComboBox
    Public WithEvents Label15 As Label
    Public WithEvents Label16 As Label
    Public WithEvents Label17 As Label
    Public WithEvents Frame2 As GroupBox
    Public WithEvents lstFolderNames As ListBox
    Public WithEvents btnAddFolder As Button
    Public WithEvents btnDeleteFolder As Button
    Public WithEvents Label18 As Label
    Friend WithEvents Panel3 As Panel
    Public WithEvents Label39 As Label
    Public WithEvents txtIgnoreList As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents RadioPosIdSubject As RadioButton
    Friend WithEvents RadioPosIdFolder As RadioButton
    Friend WithEvents RadioPosIdNone As RadioButton
End Class
