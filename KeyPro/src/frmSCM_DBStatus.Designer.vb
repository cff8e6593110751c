Partial Class frmSCM_DBStatus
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

	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents DBU_PBar As System.Windows.Forms.ProgressBar
	Friend WithEvents DBK_PBar As System.Windows.Forms.ProgressBar
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
	Friend WithEvents Label5 As System.Windows.Forms.Label
	Friend WithEvents N_of As System.Windows.Forms.Label
	Friend WithEvents Tot_lbl As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
	Friend WithEvents Label7 As System.Windows.Forms.Label
	Friend WithEvents DBR_PBar As System.Windows.Forms.ProgressBar
    Friend WithEvents DBG_PBar As System.Windows.Forms.ProgressBar
	Friend WithEvents DBTZ_PBar As System.Windows.Forms.ProgressBar
    '-----------------------------------------------------------------------------------------------------------
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    '-----------------------------------------------------------------------------------------------------------
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.DBU_PBar = New System.Windows.Forms.ProgressBar
        Me.DBK_PBar = New System.Windows.Forms.ProgressBar
        Me.DBR_PBar = New System.Windows.Forms.ProgressBar
        Me.DBG_PBar = New System.Windows.Forms.ProgressBar
        Me.DBTZ_PBar = New System.Windows.Forms.ProgressBar
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.N_of = New System.Windows.Forms.Label
        Me.Tot_lbl = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'DBU_PBar
        '
        Me.DBU_PBar.Location = New System.Drawing.Point(96, 40)
        Me.DBU_PBar.Name = "DBU_PBar"
        Me.DBU_PBar.Size = New System.Drawing.Size(184, 16)
        Me.DBU_PBar.TabIndex = 0
        '
        'DBK_PBar
        '
        Me.DBK_PBar.Location = New System.Drawing.Point(96, 56)
        Me.DBK_PBar.Name = "DBK_PBar"
        Me.DBK_PBar.Size = New System.Drawing.Size(184, 16)
        Me.DBK_PBar.TabIndex = 1
        '
        'DBR_PBar
        '
        Me.DBR_PBar.Location = New System.Drawing.Point(96, 72)
        Me.DBR_PBar.Name = "DBR_PBar"
        Me.DBR_PBar.Size = New System.Drawing.Size(184, 16)
        Me.DBR_PBar.TabIndex = 2
        '
        'DBG_PBar
        '
        Me.DBG_PBar.Location = New System.Drawing.Point(96, 88)
        Me.DBG_PBar.Name = "DBG_PBar"
        Me.DBG_PBar.Size = New System.Drawing.Size(184, 16)
        Me.DBG_PBar.TabIndex = 3
        '
        'DBTZ_PBar
        '
        Me.DBTZ_PBar.Location = New System.Drawing.Point(96, 104)
        Me.DBTZ_PBar.Name = "DBTZ_PBar"
        Me.DBTZ_PBar.Size = New System.Drawing.Size(184, 16)
        Me.DBTZ_PBar.TabIndex = 4
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Label1.Location = New System.Drawing.Point(16, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 16)
        Me.Label1.TabIndex = 5
        Me.Label1.Tag = "0852"
        Me.Label1.Text = "*Users"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Label2.Location = New System.Drawing.Point(16, 56)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(80, 16)
        Me.Label2.TabIndex = 6
        Me.Label2.Tag = "0853"
        Me.Label2.Text = "*Keys"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Label3.Location = New System.Drawing.Point(16, 72)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(80, 16)
        Me.Label3.TabIndex = 7
        Me.Label3.Tag = "0854"
        Me.Label3.Text = "*Restrictions"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label4.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Label4.Location = New System.Drawing.Point(16, 88)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(80, 16)
        Me.Label4.TabIndex = 8
        Me.Label4.Tag = "0855"
        Me.Label4.Text = "*Groups"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label5.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Label5.Location = New System.Drawing.Point(16, 104)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(80, 16)
        Me.Label5.TabIndex = 9
        Me.Label5.Tag = "0856"
        Me.Label5.Text = "*TZs"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'N_of
        '
        Me.N_of.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.N_of.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.N_of.Location = New System.Drawing.Point(16, 16)
        Me.N_of.Name = "N_of"
        Me.N_of.Size = New System.Drawing.Size(40, 16)
        Me.N_of.TabIndex = 10
        Me.N_of.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Tot_lbl
        '
        Me.Tot_lbl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Tot_lbl.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Tot_lbl.Location = New System.Drawing.Point(72, 16)
        Me.Tot_lbl.Name = "Tot_lbl"
        Me.Tot_lbl.Size = New System.Drawing.Size(40, 16)
        Me.Tot_lbl.TabIndex = 11
        Me.Tot_lbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label6
        '
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label6.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(56, 16)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(16, 16)
        Me.Label6.TabIndex = 12
        Me.Label6.Text = ":"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label7
        '
        Me.Label7.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.Blue
        Me.Label7.Location = New System.Drawing.Point(112, 16)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(160, 16)
        Me.Label7.TabIndex = 13
        Me.Label7.Tag = "0851"
        Me.Label7.Text = "*Please Wait ...."
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmSCM_DBStatus
        '
        Me.AutoScale = False
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CausesValidation = False
        Me.ClientSize = New System.Drawing.Size(296, 130)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Tot_lbl)
        Me.Controls.Add(Me.N_of)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.DBTZ_PBar)
        Me.Controls.Add(Me.DBG_PBar)
        Me.Controls.Add(Me.DBR_PBar)
        Me.Controls.Add(Me.DBK_PBar)
        Me.Controls.Add(Me.DBU_PBar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSCM_DBStatus"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "0890"
        Me.Text = "*Database upload in progress"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub
End Class
