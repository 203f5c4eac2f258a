<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmUserMap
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUserMap))
        Me.SSTab1 = New System.Windows.Forms.TabControl()
        Me._SSTab1_TabPage0 = New System.Windows.Forms.TabPage()
        Me.ckIntlMail = New System.Windows.Forms.CheckBox()
        Me.ckIntlFile = New System.Windows.Forms.CheckBox()
        Me.ckFileRecurse = New System.Windows.Forms.CheckBox()
        Me.ckMailRecurse = New System.Windows.Forms.CheckBox()
        Me.cmbMailType = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me._Label1_0 = New System.Windows.Forms.Label()
        Me._Label1_3 = New System.Windows.Forms.Label()
        Me._Label1_4 = New System.Windows.Forms.Label()
        Me.txtMailFolder = New System.Windows.Forms.TextBox()
        Me.txtUserID = New System.Windows.Forms.TextBox()
        Me.Command4 = New System.Windows.Forms.Button()
        Me.Command5 = New System.Windows.Forms.Button()
        Me.txtFolder = New System.Windows.Forms.TextBox()
        Me._SSTab1_TabPage1 = New System.Windows.Forms.TabPage()
        Me.lblHostnameText = New System.Windows.Forms.Label()
        Me.lblHostname = New System.Windows.Forms.Label()
        Me.lblDatabaseText = New System.Windows.Forms.Label()
        Me.lblUsernameText = New System.Windows.Forms.Label()
        Me.lblDatabase = New System.Windows.Forms.Label()
        Me.lblUsername = New System.Windows.Forms.Label()
        Me.cmdASP = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.lbRollup = New System.Windows.Forms.Label()
        Me.tbRollup = New System.Windows.Forms.TextBox()
        Me.Command3 = New System.Windows.Forms.Button()
        Me.Command2 = New System.Windows.Forms.Button()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.ckEnabled = New System.Windows.Forms.CheckBox()
        Me.SSTab1.SuspendLayout()
        Me._SSTab1_TabPage0.SuspendLayout()
        Me._SSTab1_TabPage1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SSTab1
        '
        Me.SSTab1.Appearance = System.Windows.Forms.TabAppearance.FlatButtons
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage0)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage1)
        Me.SSTab1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTab1.ItemSize = New System.Drawing.Size(42, 18)
        Me.SSTab1.Location = New System.Drawing.Point(12, 12)
        Me.SSTab1.Name = "SSTab1"
        Me.SSTab1.SelectedIndex = 1
        Me.SSTab1.Size = New System.Drawing.Size(512, 298)
        Me.SSTab1.TabIndex = 5
        '
        '_SSTab1_TabPage0
        '
        Me._SSTab1_TabPage0.BackColor = System.Drawing.Color.WhiteSmoke
        Me._SSTab1_TabPage0.Controls.Add(Me.ckIntlMail)
        Me._SSTab1_TabPage0.Controls.Add(Me.ckIntlFile)
        Me._SSTab1_TabPage0.Controls.Add(Me.ckFileRecurse)
        Me._SSTab1_TabPage0.Controls.Add(Me.ckMailRecurse)
        Me._SSTab1_TabPage0.Controls.Add(Me.cmbMailType)
        Me._SSTab1_TabPage0.Controls.Add(Me.Label1)
        Me._SSTab1_TabPage0.Controls.Add(Me._Label1_0)
        Me._SSTab1_TabPage0.Controls.Add(Me._Label1_3)
        Me._SSTab1_TabPage0.Controls.Add(Me._Label1_4)
        Me._SSTab1_TabPage0.Controls.Add(Me.txtMailFolder)
        Me._SSTab1_TabPage0.Controls.Add(Me.txtUserID)
        Me._SSTab1_TabPage0.Controls.Add(Me.Command4)
        Me._SSTab1_TabPage0.Controls.Add(Me.Command5)
        Me._SSTab1_TabPage0.Controls.Add(Me.txtFolder)
        Me._SSTab1_TabPage0.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage0.Name = "_SSTab1_TabPage0"
        Me._SSTab1_TabPage0.Size = New System.Drawing.Size(504, 272)
        Me._SSTab1_TabPage0.TabIndex = 0
        Me._SSTab1_TabPage0.Text = "Resume Location"
        '
        'ckIntlMail
        '
        Me.ckIntlMail.AutoSize = True
        Me.ckIntlMail.Location = New System.Drawing.Point(208, 134)
        Me.ckIntlMail.Name = "ckIntlMail"
        Me.ckIntlMail.Size = New System.Drawing.Size(84, 18)
        Me.ckIntlMail.TabIndex = 25
        Me.ckIntlMail.Text = "International"
        Me.ckIntlMail.UseVisualStyleBackColor = True
        '
        'ckIntlFile
        '
        Me.ckIntlFile.AutoSize = True
        Me.ckIntlFile.Location = New System.Drawing.Point(208, 42)
        Me.ckIntlFile.Name = "ckIntlFile"
        Me.ckIntlFile.Size = New System.Drawing.Size(84, 18)
        Me.ckIntlFile.TabIndex = 24
        Me.ckIntlFile.Text = "International"
        Me.ckIntlFile.UseVisualStyleBackColor = True
        '
        'ckFileRecurse
        '
        Me.ckFileRecurse.AutoSize = True
        Me.ckFileRecurse.Location = New System.Drawing.Point(90, 42)
        Me.ckFileRecurse.Name = "ckFileRecurse"
        Me.ckFileRecurse.Size = New System.Drawing.Size(116, 18)
        Me.ckFileRecurse.TabIndex = 22
        Me.ckFileRecurse.Text = "Include Subfolders"
        Me.ckFileRecurse.UseVisualStyleBackColor = True
        '
        'ckMailRecurse
        '
        Me.ckMailRecurse.AutoSize = True
        Me.ckMailRecurse.Location = New System.Drawing.Point(90, 134)
        Me.ckMailRecurse.Name = "ckMailRecurse"
        Me.ckMailRecurse.Size = New System.Drawing.Size(116, 18)
        Me.ckMailRecurse.TabIndex = 23
        Me.ckMailRecurse.Text = "Include Subfolders"
        Me.ckMailRecurse.UseVisualStyleBackColor = True
        '
        'cmbMailType
        '
        Me.cmbMailType.FormattingEnabled = True
        Me.cmbMailType.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.cmbMailType.IntegralHeight = False
        Me.cmbMailType.Location = New System.Drawing.Point(90, 80)
        Me.cmbMailType.Name = "cmbMailType"
        Me.cmbMailType.Size = New System.Drawing.Size(303, 22)
        Me.cmbMailType.TabIndex = 21
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label1.Location = New System.Drawing.Point(8, 80)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(76, 20)
        Me.Label1.TabIndex = 20
        Me.Label1.Text = "Mail Type:"
        '
        '_Label1_0
        '
        Me._Label1_0.BackColor = System.Drawing.Color.WhiteSmoke
        Me._Label1_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me._Label1_0.Location = New System.Drawing.Point(8, 178)
        Me._Label1_0.Name = "_Label1_0"
        Me._Label1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_0.Size = New System.Drawing.Size(76, 16)
        Me._Label1_0.TabIndex = 12
        Me._Label1_0.Text = "User Name:"
        '
        '_Label1_3
        '
        Me._Label1_3.BackColor = System.Drawing.Color.WhiteSmoke
        Me._Label1_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_3.ForeColor = System.Drawing.SystemColors.WindowText
        Me._Label1_3.Location = New System.Drawing.Point(8, 19)
        Me._Label1_3.Name = "_Label1_3"
        Me._Label1_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_3.Size = New System.Drawing.Size(41, 17)
        Me._Label1_3.TabIndex = 13
        Me._Label1_3.Text = "Folder:"
        '
        '_Label1_4
        '
        Me._Label1_4.BackColor = System.Drawing.Color.WhiteSmoke
        Me._Label1_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_4.ForeColor = System.Drawing.SystemColors.WindowText
        Me._Label1_4.Location = New System.Drawing.Point(8, 108)
        Me._Label1_4.Name = "_Label1_4"
        Me._Label1_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_4.Size = New System.Drawing.Size(61, 17)
        Me._Label1_4.TabIndex = 18
        Me._Label1_4.Text = "Mail Folder:"
        '
        'txtMailFolder
        '
        Me.txtMailFolder.AcceptsReturn = True
        Me.txtMailFolder.BackColor = System.Drawing.SystemColors.Window
        Me.txtMailFolder.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMailFolder.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMailFolder.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMailFolder.Location = New System.Drawing.Point(90, 108)
        Me.txtMailFolder.MaxLength = 0
        Me.txtMailFolder.Name = "txtMailFolder"
        Me.txtMailFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMailFolder.Size = New System.Drawing.Size(303, 20)
        Me.txtMailFolder.TabIndex = 0
        '
        'txtUserID
        '
        Me.txtUserID.AcceptsReturn = True
        Me.txtUserID.BackColor = System.Drawing.SystemColors.Window
        Me.txtUserID.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtUserID.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtUserID.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtUserID.Location = New System.Drawing.Point(90, 178)
        Me.txtUserID.MaxLength = 0
        Me.txtUserID.Name = "txtUserID"
        Me.txtUserID.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtUserID.Size = New System.Drawing.Size(303, 20)
        Me.txtUserID.TabIndex = 1
        '
        'Command4
        '
        Me.Command4.BackColor = System.Drawing.Color.Gainsboro
        Me.Command4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Command4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Command4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command4.Location = New System.Drawing.Point(298, 39)
        Me.Command4.Name = "Command4"
        Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command4.Size = New System.Drawing.Size(95, 22)
        Me.Command4.TabIndex = 16
        Me.Command4.Text = "Browse"
        Me.Command4.UseVisualStyleBackColor = False
        '
        'Command5
        '
        Me.Command5.BackColor = System.Drawing.Color.Gainsboro
        Me.Command5.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Command5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Command5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command5.Location = New System.Drawing.Point(298, 131)
        Me.Command5.Name = "Command5"
        Me.Command5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command5.Size = New System.Drawing.Size(95, 22)
        Me.Command5.TabIndex = 17
        Me.Command5.Text = "Select Folder"
        Me.Command5.UseVisualStyleBackColor = False
        '
        'txtFolder
        '
        Me.txtFolder.AcceptsReturn = True
        Me.txtFolder.BackColor = System.Drawing.SystemColors.Window
        Me.txtFolder.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtFolder.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFolder.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFolder.Location = New System.Drawing.Point(90, 16)
        Me.txtFolder.MaxLength = 0
        Me.txtFolder.Name = "txtFolder"
        Me.txtFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFolder.Size = New System.Drawing.Size(303, 20)
        Me.txtFolder.TabIndex = 19
        '
        '_SSTab1_TabPage1
        '
        Me._SSTab1_TabPage1.BackColor = System.Drawing.Color.WhiteSmoke
        Me._SSTab1_TabPage1.Controls.Add(Me.lblHostnameText)
        Me._SSTab1_TabPage1.Controls.Add(Me.lblHostname)
        Me._SSTab1_TabPage1.Controls.Add(Me.lblDatabaseText)
        Me._SSTab1_TabPage1.Controls.Add(Me.lblUsernameText)
        Me._SSTab1_TabPage1.Controls.Add(Me.lblDatabase)
        Me._SSTab1_TabPage1.Controls.Add(Me.lblUsername)
        Me._SSTab1_TabPage1.Controls.Add(Me.cmdASP)
        Me._SSTab1_TabPage1.Controls.Add(Me.Button2)
        Me._SSTab1_TabPage1.Controls.Add(Me.Button1)
        Me._SSTab1_TabPage1.Controls.Add(Me.lbRollup)
        Me._SSTab1_TabPage1.Controls.Add(Me.tbRollup)
        Me._SSTab1_TabPage1.Controls.Add(Me.Command3)
        Me._SSTab1_TabPage1.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage1.Name = "_SSTab1_TabPage1"
        Me._SSTab1_TabPage1.Size = New System.Drawing.Size(504, 272)
        Me._SSTab1_TabPage1.TabIndex = 1
        Me._SSTab1_TabPage1.Text = "Database (Optional)"
        '
        'lblHostnameText
        '
        Me.lblHostnameText.AutoSize = True
        Me.lblHostnameText.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHostnameText.Location = New System.Drawing.Point(110, 74)
        Me.lblHostnameText.Name = "lblHostnameText"
        Me.lblHostnameText.Size = New System.Drawing.Size(64, 18)
        Me.lblHostnameText.TabIndex = 48
        Me.lblHostnameText.Text = "(not set)"
        '
        'lblHostname
        '
        Me.lblHostname.AutoSize = True
        Me.lblHostname.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHostname.Location = New System.Drawing.Point(18, 74)
        Me.lblHostname.Name = "lblHostname"
        Me.lblHostname.Size = New System.Drawing.Size(93, 19)
        Me.lblHostname.TabIndex = 47
        Me.lblHostname.Text = "Hostname:"
        '
        'lblDatabaseText
        '
        Me.lblDatabaseText.AutoSize = True
        Me.lblDatabaseText.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDatabaseText.Location = New System.Drawing.Point(110, 123)
        Me.lblDatabaseText.Name = "lblDatabaseText"
        Me.lblDatabaseText.Size = New System.Drawing.Size(64, 18)
        Me.lblDatabaseText.TabIndex = 46
        Me.lblDatabaseText.Text = "(not set)"
        '
        'lblUsernameText
        '
        Me.lblUsernameText.AutoSize = True
        Me.lblUsernameText.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUsernameText.Location = New System.Drawing.Point(110, 98)
        Me.lblUsernameText.Name = "lblUsernameText"
        Me.lblUsernameText.Size = New System.Drawing.Size(64, 18)
        Me.lblUsernameText.TabIndex = 45
        Me.lblUsernameText.Text = "(not set)"
        '
        'lblDatabase
        '
        Me.lblDatabase.AutoSize = True
        Me.lblDatabase.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDatabase.Location = New System.Drawing.Point(18, 123)
        Me.lblDatabase.Name = "lblDatabase"
        Me.lblDatabase.Size = New System.Drawing.Size(87, 19)
        Me.lblDatabase.TabIndex = 44
        Me.lblDatabase.Text = "Database:"
        '
        'lblUsername
        '
        Me.lblUsername.AutoSize = True
        Me.lblUsername.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUsername.Location = New System.Drawing.Point(17, 98)
        Me.lblUsername.Name = "lblUsername"
        Me.lblUsername.Size = New System.Drawing.Size(93, 19)
        Me.lblUsername.TabIndex = 43
        Me.lblUsername.Text = "Username:"
        '
        'cmdASP
        '
        Me.cmdASP.BackColor = System.Drawing.Color.DarkGreen
        Me.cmdASP.Cursor = System.Windows.Forms.Cursors.Hand
        Me.cmdASP.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdASP.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdASP.ForeColor = System.Drawing.Color.White
        Me.cmdASP.Location = New System.Drawing.Point(22, 14)
        Me.cmdASP.Name = "cmdASP"
        Me.cmdASP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdASP.Size = New System.Drawing.Size(465, 41)
        Me.cmdASP.TabIndex = 42
        Me.cmdASP.Text = "Click here to Connect to Database"
        Me.cmdASP.UseVisualStyleBackColor = False
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.Color.Gainsboro
        Me.Button2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button2.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button2.Image = My.Resources.Resources.tstwrong
        Me.Button2.Location = New System.Drawing.Point(435, 196)
        Me.Button2.Name = "Button2"
        Me.Button2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button2.Size = New System.Drawing.Size(23, 20)
        Me.Button2.TabIndex = 41
        Me.Button2.UseVisualStyleBackColor = False
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.Gainsboro
        Me.Button1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button1.Location = New System.Drawing.Point(464, 196)
        Me.Button1.Name = "Button1"
        Me.Button1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button1.Size = New System.Drawing.Size(23, 20)
        Me.Button1.TabIndex = 40
        Me.Button1.Text = "..."
        Me.Button1.UseVisualStyleBackColor = False
        '
        'lbRollup
        '
        Me.lbRollup.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lbRollup.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbRollup.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbRollup.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lbRollup.Location = New System.Drawing.Point(12, 196)
        Me.lbRollup.Name = "lbRollup"
        Me.lbRollup.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbRollup.Size = New System.Drawing.Size(73, 16)
        Me.lbRollup.TabIndex = 17
        Me.lbRollup.Text = "Rollup List:"
        '
        'tbRollup
        '
        Me.tbRollup.AcceptsReturn = True
        Me.tbRollup.BackColor = System.Drawing.SystemColors.Window
        Me.tbRollup.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.tbRollup.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbRollup.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tbRollup.Location = New System.Drawing.Point(81, 196)
        Me.tbRollup.MaxLength = 0
        Me.tbRollup.Name = "tbRollup"
        Me.tbRollup.ReadOnly = True
        Me.tbRollup.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tbRollup.Size = New System.Drawing.Size(348, 20)
        Me.tbRollup.TabIndex = 16
        '
        'Command3
        '
        Me.Command3.BackColor = System.Drawing.Color.Gainsboro
        Me.Command3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Command3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command3.Location = New System.Drawing.Point(370, 233)
        Me.Command3.Name = "Command3"
        Me.Command3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command3.Size = New System.Drawing.Size(117, 22)
        Me.Command3.TabIndex = 10
        Me.Command3.Text = "Test Connection"
        Me.Command3.UseVisualStyleBackColor = False
        '
        'Command2
        '
        Me.Command2.BackColor = System.Drawing.Color.Gainsboro
        Me.Command2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Command2.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Command2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Command2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command2.Location = New System.Drawing.Point(358, 316)
        Me.Command2.Name = "Command2"
        Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command2.Size = New System.Drawing.Size(76, 33)
        Me.Command2.TabIndex = 7
        Me.Command2.Text = "Cancel"
        Me.Command2.UseVisualStyleBackColor = False
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.Color.Gainsboro
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Command1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Command1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Location = New System.Drawing.Point(444, 316)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(76, 33)
        Me.Command1.TabIndex = 6
        Me.Command1.Text = "OK"
        Me.Command1.UseVisualStyleBackColor = False
        '
        'ckEnabled
        '
        Me.ckEnabled.AutoSize = True
        Me.ckEnabled.Location = New System.Drawing.Point(13, 316)
        Me.ckEnabled.Name = "ckEnabled"
        Me.ckEnabled.Size = New System.Drawing.Size(65, 17)
        Me.ckEnabled.TabIndex = 24
        Me.ckEnabled.Text = "Enabled"
        Me.ckEnabled.UseVisualStyleBackColor = True
        '
        'frmUserMap
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.ClientSize = New System.Drawing.Size(536, 361)
        Me.Controls.Add(Me.ckEnabled)
        Me.Controls.Add(Me.Command2)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me.SSTab1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmUserMap"
        Me.Text = "Add/Edit Inhaler User Map"
        Me.SSTab1.ResumeLayout(False)
        Me._SSTab1_TabPage0.ResumeLayout(False)
        Me._SSTab1_TabPage0.PerformLayout()
        Me._SSTab1_TabPage1.ResumeLayout(False)
        Me._SSTab1_TabPage1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents SSTab1 As System.Windows.Forms.TabControl
    Public WithEvents _SSTab1_TabPage0 As System.Windows.Forms.TabPage
    Public WithEvents _Label1_0 As System.Windows.Forms.Label
    Public WithEvents _Label1_3 As System.Windows.Forms.Label
    Public WithEvents _Label1_4 As System.Windows.Forms.Label
    Public WithEvents txtMailFolder As System.Windows.Forms.TextBox
    Public WithEvents txtUserID As System.Windows.Forms.TextBox
    Public WithEvents Command4 As System.Windows.Forms.Button
    Public WithEvents Command5 As System.Windows.Forms.Button
    Public WithEvents txtFolder As System.Windows.Forms.TextBox
    Public WithEvents _SSTab1_TabPage1 As System.Windows.Forms.TabPage
    Public WithEvents Command3 As System.Windows.Forms.Button
    Public WithEvents Command2 As System.Windows.Forms.Button
    Public WithEvents Command1 As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Public WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbMailType As System.Windows.Forms.ComboBox
    Friend WithEvents ckFileRecurse As System.Windows.Forms.CheckBox
    Friend WithEvents ckMailRecurse As System.Windows.Forms.CheckBox
    Friend WithEvents ckIntlMail As System.Windows.Forms.CheckBox
    Friend WithEvents ckIntlFile As System.Windows.Forms.CheckBox
    Friend WithEvents ckEnabled As System.Windows.Forms.CheckBox
    Public WithEvents lbRollup As System.Windows.Forms.Label
    Public WithEvents tbRollup As System.Windows.Forms.TextBox
    Public WithEvents Button1 As System.Windows.Forms.Button
    Public WithEvents Button2 As System.Windows.Forms.Button
    Public WithEvents cmdASP As System.Windows.Forms.Button
    Friend WithEvents lblHostnameText As Label
    Friend WithEvents lblHostname As Label
    Friend WithEvents lblDatabaseText As Label
    Friend WithEvents lblUsernameText As Label
    Friend WithEvents lblDatabase As Label
    Friend WithEvents lblUsername As Label
End Class
