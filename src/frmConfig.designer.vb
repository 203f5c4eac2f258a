<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmconfig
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmconfig))
        Me.Frame4 = New System.Windows.Forms.GroupBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.tbRollup = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tbMAPIProfile = New System.Windows.Forms.TextBox()
        Me.tbMAPIPassword = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ckAuto = New System.Windows.Forms.CheckBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.lblHostnameText = New System.Windows.Forms.Label()
        Me.lblHostname = New System.Windows.Forms.Label()
        Me.lblDatabaseText = New System.Windows.Forms.Label()
        Me.lblUsernameText = New System.Windows.Forms.Label()
        Me.lblDatabase = New System.Windows.Forms.Label()
        Me.lblUsername = New System.Windows.Forms.Label()
        Me.ckUseProxieServer = New System.Windows.Forms.CheckBox()
        Me.cmdASP = New System.Windows.Forms.Button()
        Me.cmdTest = New System.Windows.Forms.Button()
        Me.Frame4.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Frame4
        '
        Me.Frame4.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Frame4.Controls.Add(Me.Button2)
        Me.Frame4.Controls.Add(Me.Button1)
        Me.Frame4.Controls.Add(Me.tbRollup)
        Me.Frame4.Controls.Add(Me.Label1)
        Me.Frame4.Controls.Add(Me.tbMAPIProfile)
        Me.Frame4.Controls.Add(Me.tbMAPIPassword)
        Me.Frame4.Controls.Add(Me.Label5)
        Me.Frame4.Controls.Add(Me.Label6)
        Me.Frame4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame4.Location = New System.Drawing.Point(13, 216)
        Me.Frame4.Name = "Frame4"
        Me.Frame4.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame4.Size = New System.Drawing.Size(435, 155)
        Me.Frame4.TabIndex = 42
        Me.Frame4.TabStop = False
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.Color.Gainsboro
        Me.Button2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button2.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button2.Image = My.Resources.Resources.tstwrong
        Me.Button2.Location = New System.Drawing.Point(372, 119)
        Me.Button2.Name = "Button2"
        Me.Button2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button2.Size = New System.Drawing.Size(23, 20)
        Me.Button2.TabIndex = 38
        Me.Button2.UseVisualStyleBackColor = False
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.Gainsboro
        Me.Button1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button1.Location = New System.Drawing.Point(398, 119)
        Me.Button1.Name = "Button1"
        Me.Button1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button1.Size = New System.Drawing.Size(23, 20)
        Me.Button1.TabIndex = 39
        Me.Button1.Text = "..."
        Me.Button1.UseVisualStyleBackColor = False
        '
        'tbRollup
        '
        Me.tbRollup.AcceptsReturn = True
        Me.tbRollup.BackColor = System.Drawing.SystemColors.Window
        Me.tbRollup.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.tbRollup.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbRollup.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tbRollup.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.tbRollup.Location = New System.Drawing.Point(8, 119)
        Me.tbRollup.MaxLength = 0
        Me.tbRollup.Name = "tbRollup"
        Me.tbRollup.ReadOnly = True
        Me.tbRollup.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tbRollup.Size = New System.Drawing.Size(358, 20)
        Me.tbRollup.TabIndex = 37
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(8, 103)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(137, 17)
        Me.Label1.TabIndex = 38
        Me.Label1.Text = "Rollup List"
        '
        'tbMAPIProfile
        '
        Me.tbMAPIProfile.AcceptsReturn = True
        Me.tbMAPIProfile.BackColor = System.Drawing.SystemColors.Window
        Me.tbMAPIProfile.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.tbMAPIProfile.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbMAPIProfile.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tbMAPIProfile.Location = New System.Drawing.Point(8, 34)
        Me.tbMAPIProfile.MaxLength = 0
        Me.tbMAPIProfile.Name = "tbMAPIProfile"
        Me.tbMAPIProfile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tbMAPIProfile.Size = New System.Drawing.Size(413, 20)
        Me.tbMAPIProfile.TabIndex = 8
        '
        'tbMAPIPassword
        '
        Me.tbMAPIPassword.AcceptsReturn = True
        Me.tbMAPIPassword.BackColor = System.Drawing.SystemColors.Window
        Me.tbMAPIPassword.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.tbMAPIPassword.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbMAPIPassword.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tbMAPIPassword.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.tbMAPIPassword.Location = New System.Drawing.Point(8, 78)
        Me.tbMAPIPassword.MaxLength = 0
        Me.tbMAPIPassword.Name = "tbMAPIPassword"
        Me.tbMAPIPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.tbMAPIPassword.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tbMAPIPassword.Size = New System.Drawing.Size(413, 20)
        Me.tbMAPIPassword.TabIndex = 9
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(8, 18)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(137, 17)
        Me.Label5.TabIndex = 34
        Me.Label5.Text = "MAPI Profile"
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(8, 62)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(137, 17)
        Me.Label6.TabIndex = 33
        Me.Label6.Text = "MAPI Password"
        '
        'ckAuto
        '
        Me.ckAuto.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ckAuto.Cursor = System.Windows.Forms.Cursors.Default
        Me.ckAuto.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ckAuto.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ckAuto.Location = New System.Drawing.Point(12, 398)
        Me.ckAuto.Name = "ckAuto"
        Me.ckAuto.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ckAuto.Size = New System.Drawing.Size(221, 17)
        Me.ckAuto.TabIndex = 39
        Me.ckAuto.Text = "Auto Launch When Windows Starts"
        Me.ckAuto.UseVisualStyleBackColor = False
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.Color.Gainsboro
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Hand
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdOK.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(347, 386)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(101, 29)
        Me.cmdOK.TabIndex = 41
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Frame2.Controls.Add(Me.lblHostnameText)
        Me.Frame2.Controls.Add(Me.lblHostname)
        Me.Frame2.Controls.Add(Me.lblDatabaseText)
        Me.Frame2.Controls.Add(Me.lblUsernameText)
        Me.Frame2.Controls.Add(Me.lblDatabase)
        Me.Frame2.Controls.Add(Me.lblUsername)
        Me.Frame2.Controls.Add(Me.ckUseProxieServer)
        Me.Frame2.Controls.Add(Me.cmdASP)
        Me.Frame2.Controls.Add(Me.cmdTest)
        Me.Frame2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(12, 12)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(436, 198)
        Me.Frame2.TabIndex = 44
        Me.Frame2.TabStop = False
        '
        'lblHostnameText
        '
        Me.lblHostnameText.AutoSize = True
        Me.lblHostnameText.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHostnameText.Location = New System.Drawing.Point(101, 114)
        Me.lblHostnameText.Name = "lblHostnameText"
        Me.lblHostnameText.Size = New System.Drawing.Size(116, 18)
        Me.lblHostnameText.TabIndex = 31
        Me.lblHostnameText.Text = "(not configured)"
        '
        'lblHostname
        '
        Me.lblHostname.AutoSize = True
        Me.lblHostname.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHostname.Location = New System.Drawing.Point(9, 114)
        Me.lblHostname.Name = "lblHostname"
        Me.lblHostname.Size = New System.Drawing.Size(93, 19)
        Me.lblHostname.TabIndex = 30
        Me.lblHostname.Text = "Hostname:"
        '
        'lblDatabaseText
        '
        Me.lblDatabaseText.AutoSize = True
        Me.lblDatabaseText.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDatabaseText.Location = New System.Drawing.Point(101, 163)
        Me.lblDatabaseText.Name = "lblDatabaseText"
        Me.lblDatabaseText.Size = New System.Drawing.Size(116, 18)
        Me.lblDatabaseText.TabIndex = 29
        Me.lblDatabaseText.Text = "(not configured)"
        '
        'lblUsernameText
        '
        Me.lblUsernameText.AutoSize = True
        Me.lblUsernameText.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUsernameText.Location = New System.Drawing.Point(101, 138)
        Me.lblUsernameText.Name = "lblUsernameText"
        Me.lblUsernameText.Size = New System.Drawing.Size(116, 18)
        Me.lblUsernameText.TabIndex = 28
        Me.lblUsernameText.Text = "(not configured)"
        '
        'lblDatabase
        '
        Me.lblDatabase.AutoSize = True
        Me.lblDatabase.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDatabase.Location = New System.Drawing.Point(9, 163)
        Me.lblDatabase.Name = "lblDatabase"
        Me.lblDatabase.Size = New System.Drawing.Size(87, 19)
        Me.lblDatabase.TabIndex = 27
        Me.lblDatabase.Text = "Database:"
        '
        'lblUsername
        '
        Me.lblUsername.AutoSize = True
        Me.lblUsername.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUsername.Location = New System.Drawing.Point(8, 138)
        Me.lblUsername.Name = "lblUsername"
        Me.lblUsername.Size = New System.Drawing.Size(93, 19)
        Me.lblUsername.TabIndex = 26
        Me.lblUsername.Text = "Username:"
        '
        'ckUseProxieServer
        '
        Me.ckUseProxieServer.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ckUseProxieServer.Cursor = System.Windows.Forms.Cursors.Default
        Me.ckUseProxieServer.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ckUseProxieServer.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ckUseProxieServer.Location = New System.Drawing.Point(13, 76)
        Me.ckUseProxieServer.Name = "ckUseProxieServer"
        Me.ckUseProxieServer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ckUseProxieServer.Size = New System.Drawing.Size(125, 17)
        Me.ckUseProxieServer.TabIndex = 24
        Me.ckUseProxieServer.Text = "Use Proxy Server"
        Me.ckUseProxieServer.UseVisualStyleBackColor = False
        '
        'cmdASP
        '
        Me.cmdASP.BackColor = System.Drawing.Color.DarkGreen
        Me.cmdASP.Cursor = System.Windows.Forms.Cursors.Hand
        Me.cmdASP.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdASP.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdASP.ForeColor = System.Drawing.Color.White
        Me.cmdASP.Location = New System.Drawing.Point(11, 16)
        Me.cmdASP.Name = "cmdASP"
        Me.cmdASP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdASP.Size = New System.Drawing.Size(411, 41)
        Me.cmdASP.TabIndex = 23
        Me.cmdASP.Text = "Click here to Connect to Database"
        Me.cmdASP.UseVisualStyleBackColor = False
        '
        'cmdTest
        '
        Me.cmdTest.BackColor = System.Drawing.Color.Gainsboro
        Me.cmdTest.Cursor = System.Windows.Forms.Cursors.Hand
        Me.cmdTest.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdTest.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdTest.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdTest.Location = New System.Drawing.Point(371, 72)
        Me.cmdTest.Name = "cmdTest"
        Me.cmdTest.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdTest.Size = New System.Drawing.Size(49, 21)
        Me.cmdTest.TabIndex = 22
        Me.cmdTest.Text = "TEST"
        Me.cmdTest.UseVisualStyleBackColor = False
        '
        'frmconfig
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(460, 427)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.Frame4)
        Me.Controls.Add(Me.ckAuto)
        Me.Controls.Add(Me.cmdOK)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmconfig"
        Me.Text = "DorsaVo Inhaler Configuration"
        Me.Frame4.ResumeLayout(False)
        Me.Frame4.PerformLayout()
        Me.Frame2.ResumeLayout(False)
        Me.Frame2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents Frame4 As System.Windows.Forms.GroupBox
    Public WithEvents tbMAPIProfile As System.Windows.Forms.TextBox
    Public WithEvents tbMAPIPassword As System.Windows.Forms.TextBox
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents ckAuto As System.Windows.Forms.CheckBox
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents ckUseProxieServer As System.Windows.Forms.CheckBox
    Public WithEvents cmdASP As System.Windows.Forms.Button
    Public WithEvents cmdTest As System.Windows.Forms.Button
    Public WithEvents Button1 As System.Windows.Forms.Button
    Public WithEvents tbRollup As System.Windows.Forms.TextBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents lblDatabase As System.Windows.Forms.Label
    Friend WithEvents lblUsername As System.Windows.Forms.Label
    Friend WithEvents lblDatabaseText As System.Windows.Forms.Label
    Friend WithEvents lblUsernameText As System.Windows.Forms.Label
    Friend WithEvents lblHostnameText As System.Windows.Forms.Label
    Friend WithEvents lblHostname As System.Windows.Forms.Label
End Class
