<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPCRFolderList
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TreeView1 = New System.Windows.Forms.TreeView()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.Command2 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(290, 18)
        Me.Label1.Text = "Scanning Folders..."
        Me.TreeView1.Location = New System.Drawing.Point(12, 30)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.Size = New System.Drawing.Size(290, 220)
        Me.Command2.Location = New System.Drawing.Point(156, 258)
        Me.Command2.Name = "Command2"
        Me.Command2.Size = New System.Drawing.Size(69, 29)
        Me.Command2.Text = "Cancel"
        Me.Command1.Location = New System.Drawing.Point(232, 258)
        Me.Command1.Name = "Command1"
        Me.Command1.Size = New System.Drawing.Size(69, 29)
        Me.Command1.Text = "OK"
        Me.ClientSize = New System.Drawing.Size(314, 297)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TreeView1)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me.Command2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmPCRFolderList"
        Me.Text = "Select a Mail Folder"
        Me.ResumeLayout(False)
    End Sub
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Command1 As System.Windows.Forms.Button
    Friend WithEvents Command2 As System.Windows.Forms.Button
End Class
