Partial Class TransactionConfig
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

    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents F2 As System.Windows.Forms.GroupBox
    Friend WithEvents F2CB_b As System.Windows.Forms.CheckBox
    Friend WithEvents F2CB_a As System.Windows.Forms.CheckBox
    Friend WithEvents F3 As System.Windows.Forms.GroupBox
    Friend WithEvents F3CB_c As System.Windows.Forms.CheckBox
    Friend WithEvents F3CB_b As System.Windows.Forms.CheckBox
    Friend WithEvents F3CB_a As System.Windows.Forms.CheckBox
    Friend WithEvents F1 As System.Windows.Forms.GroupBox
    Friend WithEvents F1CB_a As System.Windows.Forms.CheckBox
    Friend WithEvents F4 As System.Windows.Forms.GroupBox
    Friend WithEvents F4CB_e As System.Windows.Forms.CheckBox
    Friend WithEvents F4CB_d As System.Windows.Forms.CheckBox
    Friend WithEvents F4CB_c As System.Windows.Forms.CheckBox
    Friend WithEvents F4CB_b As System.Windows.Forms.CheckBox
    Friend WithEvents F4CB_a As System.Windows.Forms.CheckBox
    Friend WithEvents F5 As System.Windows.Forms.GroupBox
    Friend WithEvents F5CB_c As System.Windows.Forms.CheckBox
    Friend WithEvents F5CB_b As System.Windows.Forms.CheckBox
    Friend WithEvents F5CB_a As System.Windows.Forms.CheckBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(TransactionConfig))
        Me.F2 = New System.Windows.Forms.GroupBox()
        Me.F2CB_b = New System.Windows.Forms.CheckBox()
        Me.F2CB_a = New System.Windows.Forms.CheckBox()
        Me.F4 = New System.Windows.Forms.GroupBox()
        Me.F4CB_e = New System.Windows.Forms.CheckBox()
        Me.F4CB_d = New System.Windows.Forms.CheckBox()
        Me.F4CB_c = New System.Windows.Forms.CheckBox()
        Me.F4CB_b = New System.Windows.Forms.CheckBox()
        Me.F4CB_a = New System.Windows.Forms.CheckBox()
        Me.F5 = New System.Windows.Forms.GroupBox()
        Me.F5CB_c = New System.Windows.Forms.CheckBox()
        Me.F5CB_b = New System.Windows.Forms.CheckBox()
        Me.F5CB_a = New System.Windows.Forms.CheckBox()
        Me.F3 = New System.Windows.Forms.GroupBox()
        Me.F3CB_c = New System.Windows.Forms.CheckBox()
        Me.F3CB_b = New System.Windows.Forms.CheckBox()
        Me.F3CB_a = New System.Windows.Forms.CheckBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.F1 = New System.Windows.Forms.GroupBox()
        Me.F1CB_a = New System.Windows.Forms.CheckBox()
        Me.F2.SuspendLayout()
        Me.F4.SuspendLayout()
        Me.F5.SuspendLayout()
        Me.F3.SuspendLayout()
        Me.F1.SuspendLayout()
        Me.SuspendLayout()
        '
        'F2
        '
        Me.F2.Controls.Add(Me.F2CB_b)
        Me.F2.Controls.Add(Me.F2CB_a)
        Me.F2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F2.Location = New System.Drawing.Point(16, 64)
        Me.F2.Name = "F2"
        Me.F2.Size = New System.Drawing.Size(432, 72)
        Me.F2.TabIndex = 0
        Me.F2.TabStop = False
        Me.F2.Tag = "2702"
        Me.F2.Text = "*Key Transactions"
        '
        'F2CB_b
        '
        Me.F2CB_b.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.F2CB_b.Location = New System.Drawing.Point(24, 40)
        Me.F2CB_b.Name = "F2CB_b"
        Me.F2CB_b.Size = New System.Drawing.Size(264, 16)
        Me.F2CB_b.TabIndex = 1
        Me.F2CB_b.Tag = "2711"
        Me.F2CB_b.Text = "*Key Returns"
        '
        'F2CB_a
        '
        Me.F2CB_a.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.F2CB_a.Location = New System.Drawing.Point(24, 24)
        Me.F2CB_a.Name = "F2CB_a"
        Me.F2CB_a.Size = New System.Drawing.Size(264, 16)
        Me.F2CB_a.TabIndex = 0
        Me.F2CB_a.Tag = "2710"
        Me.F2CB_a.Text = "*Key Removals"
        '
        'F4
        '
        Me.F4.Controls.Add(Me.F4CB_e)
        Me.F4.Controls.Add(Me.F4CB_d)
        Me.F4.Controls.Add(Me.F4CB_c)
        Me.F4.Controls.Add(Me.F4CB_b)
        Me.F4.Controls.Add(Me.F4CB_a)
        Me.F4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F4.Location = New System.Drawing.Point(16, 232)
        Me.F4.Name = "F4"
        Me.F4.Size = New System.Drawing.Size(432, 120)
        Me.F4.TabIndex = 1
        Me.F4.TabStop = False
        Me.F4.Tag = "2704"
        Me.F4.Text = "*Database Transactions"
        '
        'F4CB_e
        '
        Me.F4CB_e.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.F4CB_e.Location = New System.Drawing.Point(24, 80)
        Me.F4CB_e.Name = "F4CB_e"
        Me.F4CB_e.Size = New System.Drawing.Size(248, 16)
        Me.F4CB_e.TabIndex = 8
        Me.F4CB_e.Tag = "2719"
        Me.F4CB_e.Text = "*Database Downloads"
        '
        'F4CB_d
        '
        Me.F4CB_d.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.F4CB_d.Location = New System.Drawing.Point(24, 64)
        Me.F4CB_d.Name = "F4CB_d"
        Me.F4CB_d.Size = New System.Drawing.Size(248, 16)
        Me.F4CB_d.TabIndex = 7
        Me.F4CB_d.Tag = "2718"
        Me.F4CB_d.Text = "*TZs"
        '
        'F4CB_c
        '
        Me.F4CB_c.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.F4CB_c.Location = New System.Drawing.Point(24, 48)
        Me.F4CB_c.Name = "F4CB_c"
        Me.F4CB_c.Size = New System.Drawing.Size(248, 16)
        Me.F4CB_c.TabIndex = 6
        Me.F4CB_c.Tag = "2717"
        Me.F4CB_c.Text = "*Groups"
        '
        'F4CB_b
        '
        Me.F4CB_b.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.F4CB_b.Location = New System.Drawing.Point(24, 32)
        Me.F4CB_b.Name = "F4CB_b"
        Me.F4CB_b.Size = New System.Drawing.Size(248, 16)
        Me.F4CB_b.TabIndex = 5
        Me.F4CB_b.Tag = "2716"
        Me.F4CB_b.Text = "*Keys"
        '
        'F4CB_a
        '
        Me.F4CB_a.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.F4CB_a.Location = New System.Drawing.Point(24, 16)
        Me.F4CB_a.Name = "F4CB_a"
        Me.F4CB_a.Size = New System.Drawing.Size(248, 16)
        Me.F4CB_a.TabIndex = 4
        Me.F4CB_a.Tag = "2715"
        Me.F4CB_a.Text = "*Users"
        '
        'F5
        '
        Me.F5.Controls.Add(Me.F5CB_c)
        Me.F5.Controls.Add(Me.F5CB_b)
        Me.F5.Controls.Add(Me.F5CB_a)
        Me.F5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F5.Location = New System.Drawing.Point(16, 360)
        Me.F5.Name = "F5"
        Me.F5.Size = New System.Drawing.Size(432, 96)
        Me.F5.TabIndex = 2
        Me.F5.TabStop = False
        Me.F5.Tag = "2705"
        Me.F5.Text = "*System Transactions"
        '
        'F5CB_c
        '
        Me.F5CB_c.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.F5CB_c.Location = New System.Drawing.Point(24, 56)
        Me.F5CB_c.Name = "F5CB_c"
        Me.F5CB_c.Size = New System.Drawing.Size(256, 16)
        Me.F5CB_c.TabIndex = 7
        Me.F5CB_c.Tag = "2722"
        Me.F5CB_c.Text = "*Reboots"
        '
        'F5CB_b
        '
        Me.F5CB_b.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.F5CB_b.Location = New System.Drawing.Point(24, 40)
        Me.F5CB_b.Name = "F5CB_b"
        Me.F5CB_b.Size = New System.Drawing.Size(256, 16)
        Me.F5CB_b.TabIndex = 6
        Me.F5CB_b.Tag = "2721"
        Me.F5CB_b.Text = "*Time Date Events"
        '
        'F5CB_a
        '
        Me.F5CB_a.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.F5CB_a.Location = New System.Drawing.Point(24, 24)
        Me.F5CB_a.Name = "F5CB_a"
        Me.F5CB_a.Size = New System.Drawing.Size(288, 16)
        Me.F5CB_a.TabIndex = 5
        Me.F5CB_a.Tag = "2720"
        Me.F5CB_a.Text = "*Information / Warning Events"
        '
        'F3
        '
        Me.F3.Controls.Add(Me.F3CB_c)
        Me.F3.Controls.Add(Me.F3CB_b)
        Me.F3.Controls.Add(Me.F3CB_a)
        Me.F3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F3.Location = New System.Drawing.Point(16, 144)
        Me.F3.Name = "F3"
        Me.F3.Size = New System.Drawing.Size(432, 80)
        Me.F3.TabIndex = 3
        Me.F3.TabStop = False
        Me.F3.Tag = "2703"
        Me.F3.Text = "*Alarm Transactions"
        '
        'F3CB_c
        '
        Me.F3CB_c.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.F3CB_c.Location = New System.Drawing.Point(24, 48)
        Me.F3CB_c.Name = "F3CB_c"
        Me.F3CB_c.Size = New System.Drawing.Size(256, 16)
        Me.F3CB_c.TabIndex = 8
        Me.F3CB_c.Tag = "2714"
        Me.F3CB_c.Text = "*Alarm Cancels"
        '
        'F3CB_b
        '
        Me.F3CB_b.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.F3CB_b.Location = New System.Drawing.Point(24, 32)
        Me.F3CB_b.Name = "F3CB_b"
        Me.F3CB_b.Size = New System.Drawing.Size(256, 16)
        Me.F3CB_b.TabIndex = 7
        Me.F3CB_b.Tag = "2713"
        Me.F3CB_b.Text = "*System Alarms"
        '
        'F3CB_a
        '
        Me.F3CB_a.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.F3CB_a.Location = New System.Drawing.Point(24, 16)
        Me.F3CB_a.Name = "F3CB_a"
        Me.F3CB_a.Size = New System.Drawing.Size(256, 16)
        Me.F3CB_a.TabIndex = 5
        Me.F3CB_a.Tag = "2712"
        Me.F3CB_a.Text = "*Key Alarms"
        '
        'Button1
        '
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.Location = New System.Drawing.Point(16, 472)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(200, 48)
        Me.Button1.TabIndex = 4
        Me.Button1.Tag = "2730"
        Me.Button1.Text = "*Save Changes"
        '
        'Button2
        '
        Me.Button2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button2.Location = New System.Drawing.Point(248, 472)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(200, 48)
        Me.Button2.TabIndex = 5
        Me.Button2.Tag = "2731"
        Me.Button2.Text = "*Close"
        '
        'F1
        '
        Me.F1.Controls.Add(Me.F1CB_a)
        Me.F1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F1.Location = New System.Drawing.Point(16, 8)
        Me.F1.Name = "F1"
        Me.F1.Size = New System.Drawing.Size(432, 56)
        Me.F1.TabIndex = 7
        Me.F1.TabStop = False
        Me.F1.Tag = "2701"
        Me.F1.Text = "*User Logons"
        '
        'F1CB_a
        '
        Me.F1CB_a.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.F1CB_a.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F1CB_a.Location = New System.Drawing.Point(24, 24)
        Me.F1CB_a.Name = "F1CB_a"
        Me.F1CB_a.Size = New System.Drawing.Size(264, 16)
        Me.F1CB_a.TabIndex = 7
        Me.F1CB_a.Tag = "2701"
        Me.F1CB_a.Text = "*User Logons"
        '
        'TransactionConfig
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(472, 534)
        Me.Controls.Add(Me.F1)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.F3)
        Me.Controls.Add(Me.F5)
        Me.Controls.Add(Me.F4)
        Me.Controls.Add(Me.F2)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "TransactionConfig"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Transaction Filter"
        Me.F2.ResumeLayout(False)
        Me.F4.ResumeLayout(False)
        Me.F5.ResumeLayout(False)
        Me.F3.ResumeLayout(False)
        Me.F1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
