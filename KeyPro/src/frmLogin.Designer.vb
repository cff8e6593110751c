Partial Class frmLogin
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents UserID_lbl As System.Windows.Forms.Label
    Friend WithEvents UserPIN_lbl As System.Windows.Forms.Label
    Friend WithEvents UID_txt As System.Windows.Forms.TextBox
    Friend WithEvents UPIN_txt As System.Windows.Forms.TextBox
    Friend WithEvents OK_Cmd As System.Windows.Forms.Button
    Friend WithEvents Cancel_cmd As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmLogin))
        Me.UserID_lbl = New System.Windows.Forms.Label
        Me.UserPIN_lbl = New System.Windows.Forms.Label
        Me.UID_txt = New System.Windows.Forms.TextBox
        Me.UPIN_txt = New System.Windows.Forms.TextBox
        Me.OK_Cmd = New System.Windows.Forms.Button
        Me.Cancel_cmd = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'UserID_lbl
        '
        Me.UserID_lbl.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.UserID_lbl.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.UserID_lbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UserID_lbl.Location = New System.Drawing.Point(24, 16)
        Me.UserID_lbl.Name = "UserID_lbl"
        Me.UserID_lbl.Size = New System.Drawing.Size(96, 24)
        Me.UserID_lbl.TabIndex = 0
        Me.UserID_lbl.Tag = "0791"
        Me.UserID_lbl.Text = "*User ID:"
        Me.UserID_lbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'UserPIN_lbl
        '
        Me.UserPIN_lbl.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.UserPIN_lbl.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.UserPIN_lbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UserPIN_lbl.Location = New System.Drawing.Point(24, 48)
        Me.UserPIN_lbl.Name = "UserPIN_lbl"
        Me.UserPIN_lbl.Size = New System.Drawing.Size(96, 24)
        Me.UserPIN_lbl.TabIndex = 1
        Me.UserPIN_lbl.Tag = "0792"
        Me.UserPIN_lbl.Text = "*User PIN:"
        Me.UserPIN_lbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'UID_txt
        '
        Me.UID_txt.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UID_txt.Location = New System.Drawing.Point(136, 16)
        Me.UID_txt.MaxLength = 4
        Me.UID_txt.Name = "UID_txt"
        Me.UID_txt.Size = New System.Drawing.Size(88, 22)
        Me.UID_txt.TabIndex = 2
        Me.UID_txt.Text = ""
        '
        'UPIN_txt
        '
        Me.UPIN_txt.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UPIN_txt.Location = New System.Drawing.Point(136, 48)
        Me.UPIN_txt.MaxLength = 4
        Me.UPIN_txt.Name = "UPIN_txt"
        Me.UPIN_txt.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.UPIN_txt.Size = New System.Drawing.Size(88, 22)
        Me.UPIN_txt.TabIndex = 3
        Me.UPIN_txt.Text = ""
        '
        'OK_Cmd
        '
        Me.OK_Cmd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.OK_Cmd.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OK_Cmd.Location = New System.Drawing.Point(24, 80)
        Me.OK_Cmd.Name = "OK_Cmd"
        Me.OK_Cmd.Size = New System.Drawing.Size(96, 40)
        Me.OK_Cmd.TabIndex = 4
        Me.OK_Cmd.Tag = "0793"
        Me.OK_Cmd.Text = "*OK"
        '
        'Cancel_cmd
        '
        Me.Cancel_cmd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cancel_cmd.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cancel_cmd.Location = New System.Drawing.Point(136, 80)
        Me.Cancel_cmd.Name = "Cancel_cmd"
        Me.Cancel_cmd.Size = New System.Drawing.Size(96, 40)
        Me.Cancel_cmd.TabIndex = 5
        Me.Cancel_cmd.Tag = "0794"
        Me.Cancel_cmd.Text = "*CANCEL"
        '
        'frmLogin
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(246, 130)
        Me.Controls.Add(Me.Cancel_cmd)
        Me.Controls.Add(Me.OK_Cmd)
        Me.Controls.Add(Me.UPIN_txt)
        Me.Controls.Add(Me.UID_txt)
        Me.Controls.Add(Me.UserPIN_lbl)
        Me.Controls.Add(Me.UserID_lbl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLogin"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "0790"
        Me.Text = "*KeyWatcher Logon"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub

End Class
