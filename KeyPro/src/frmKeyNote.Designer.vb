Partial Class frmKeyNote
	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents Coment_rt As System.Windows.Forms.RichTextBox
    Friend WithEvents KeyNametxt As System.Windows.Forms.TextBox
    Friend WithEvents KeyNotxt As System.Windows.Forms.TextBox
    Friend WithEvents NoteCombo As System.Windows.Forms.ComboBox
    Friend WithEvents WorkOrdertxt As System.Windows.Forms.TextBox
    Friend WithEvents CancelCmd As System.Windows.Forms.Button
    Friend WithEvents OKCmd As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmKeyNote))
        Me.Coment_rt = New System.Windows.Forms.RichTextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.KeyNametxt = New System.Windows.Forms.TextBox
        Me.KeyNotxt = New System.Windows.Forms.TextBox
        Me.NoteCombo = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.WorkOrdertxt = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.CancelCmd = New System.Windows.Forms.Button
        Me.OKCmd = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Coment_rt
        '
        Me.Coment_rt.Location = New System.Drawing.Point(16, 200)
        Me.Coment_rt.Name = "Coment_rt"
        Me.Coment_rt.Size = New System.Drawing.Size(288, 152)
        Me.Coment_rt.TabIndex = 3
        Me.Coment_rt.Text = "Type Comments Here"
        '
        'Label3
        '
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label3.ForeColor = System.Drawing.Color.Blue
        Me.Label3.Location = New System.Drawing.Point(16, 176)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(192, 24)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Comments"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.KeyNametxt)
        Me.GroupBox1.Controls.Add(Me.KeyNotxt)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(288, 80)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        '
        'Label2
        '
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Blue
        Me.Label2.Location = New System.Drawing.Point(112, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(144, 16)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Name"
        '
        'Label1
        '
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Blue
        Me.Label1.Location = New System.Drawing.Point(24, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(64, 16)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Key No."
        '
        'KeyNametxt
        '
        Me.KeyNametxt.Location = New System.Drawing.Point(112, 40)
        Me.KeyNametxt.Name = "KeyNametxt"
        Me.KeyNametxt.ReadOnly = True
        Me.KeyNametxt.Size = New System.Drawing.Size(144, 20)
        Me.KeyNametxt.TabIndex = 7
        Me.KeyNametxt.Text = ""
        '
        'KeyNotxt
        '
        Me.KeyNotxt.Location = New System.Drawing.Point(24, 40)
        Me.KeyNotxt.Name = "KeyNotxt"
        Me.KeyNotxt.ReadOnly = True
        Me.KeyNotxt.Size = New System.Drawing.Size(64, 20)
        Me.KeyNotxt.TabIndex = 6
        Me.KeyNotxt.Text = ""
        '
        'NoteCombo
        '
        Me.NoteCombo.Location = New System.Drawing.Point(16, 128)
        Me.NoteCombo.Name = "NoteCombo"
        Me.NoteCombo.Size = New System.Drawing.Size(120, 21)
        Me.NoteCombo.TabIndex = 8
        '
        'Label4
        '
        Me.Label4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label4.ForeColor = System.Drawing.Color.Blue
        Me.Label4.Location = New System.Drawing.Point(16, 112)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(120, 16)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Note"
        '
        'WorkOrdertxt
        '
        Me.WorkOrdertxt.Location = New System.Drawing.Point(176, 128)
        Me.WorkOrdertxt.Name = "WorkOrdertxt"
        Me.WorkOrdertxt.Size = New System.Drawing.Size(128, 20)
        Me.WorkOrdertxt.TabIndex = 10
        Me.WorkOrdertxt.Text = ""
        '
        'Label5
        '
        Me.Label5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label5.ForeColor = System.Drawing.Color.Blue
        Me.Label5.Location = New System.Drawing.Point(176, 112)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(128, 16)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "Work Order"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.CancelCmd)
        Me.GroupBox2.Controls.Add(Me.OKCmd)
        Me.GroupBox2.Location = New System.Drawing.Point(320, 8)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(128, 344)
        Me.GroupBox2.TabIndex = 12
        Me.GroupBox2.TabStop = False
        '
        'CancelCmd
        '
        Me.CancelCmd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CancelCmd.Location = New System.Drawing.Point(8, 280)
        Me.CancelCmd.Name = "CancelCmd"
        Me.CancelCmd.Size = New System.Drawing.Size(112, 48)
        Me.CancelCmd.TabIndex = 1
        Me.CancelCmd.Text = "Cancel"
        '
        'OKCmd
        '
        Me.OKCmd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.OKCmd.Location = New System.Drawing.Point(8, 216)
        Me.OKCmd.Name = "OKCmd"
        Me.OKCmd.Size = New System.Drawing.Size(112, 48)
        Me.OKCmd.TabIndex = 0
        Me.OKCmd.Text = "OK"
        '
        'frmKeyNote
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(456, 362)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.WorkOrdertxt)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.NoteCombo)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Coment_rt)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmKeyNote"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Add Note"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
