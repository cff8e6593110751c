Partial Class frmSQL_SA_Login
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

    Friend WithEvents SA_Login_ID As System.Windows.Forms.TextBox
    Friend WithEvents SA_Login_PW As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents OK_Cmd As System.Windows.Forms.Button
    Friend WithEvents Cancel_Cmd As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmSQL_SA_Login))
        Me.SA_Login_ID = New System.Windows.Forms.TextBox
        Me.SA_Login_PW = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.OK_Cmd = New System.Windows.Forms.Button
        Me.Cancel_Cmd = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'SA_Login_ID
        '
        Me.SA_Login_ID.Location = New System.Drawing.Point(120, 16)
        Me.SA_Login_ID.Name = "SA_Login_ID"
        Me.SA_Login_ID.Size = New System.Drawing.Size(96, 20)
        Me.SA_Login_ID.TabIndex = 0
        Me.SA_Login_ID.Text = ""
        '
        'SA_Login_PW
        '
        Me.SA_Login_PW.Location = New System.Drawing.Point(120, 48)
        Me.SA_Login_PW.Name = "SA_Login_PW"
        Me.SA_Login_PW.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.SA_Login_PW.Size = New System.Drawing.Size(96, 20)
        Me.SA_Login_PW.TabIndex = 1
        Me.SA_Login_PW.Text = ""
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label1.Location = New System.Drawing.Point(16, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(104, 24)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "SQL-SA-UID"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label2.Location = New System.Drawing.Point(16, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(104, 24)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "SQL-SA-PW"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'OK_Cmd
        '
        Me.OK_Cmd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.OK_Cmd.Location = New System.Drawing.Point(16, 88)
        Me.OK_Cmd.Name = "OK_Cmd"
        Me.OK_Cmd.Size = New System.Drawing.Size(96, 32)
        Me.OK_Cmd.TabIndex = 4
        Me.OK_Cmd.Text = "OK"
        '
        'Cancel_Cmd
        '
        Me.Cancel_Cmd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cancel_Cmd.Location = New System.Drawing.Point(120, 88)
        Me.Cancel_Cmd.Name = "Cancel_Cmd"
        Me.Cancel_Cmd.Size = New System.Drawing.Size(96, 32)
        Me.Cancel_Cmd.TabIndex = 5
        Me.Cancel_Cmd.Text = "Cancel"
        '
        'frmSQL_SA_Login
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(234, 136)
        Me.Controls.Add(Me.Cancel_Cmd)
        Me.Controls.Add(Me.OK_Cmd)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.SA_Login_PW)
        Me.Controls.Add(Me.SA_Login_ID)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmSQL_SA_Login"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "SQL-SA Login"
        Me.ResumeLayout(False)

    End Sub

End Class
