<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFP_Maint
#Region "Windows Form Designer generated code "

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

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmFP_Maint))
		Me.GroupBox1 = New System.Windows.Forms.GroupBox
		Me.User_LN_lbl = New System.Windows.Forms.Label
		Me.User_FN_lbl = New System.Windows.Forms.Label
		Me.UID_lbl = New System.Windows.Forms.Label
		Me.Label5 = New System.Windows.Forms.Label
		Me.TemplateList = New System.Windows.Forms.ListBox
		Me.Delete_Cmd = New System.Windows.Forms.Button
		Me.AddTemplateCmd = New System.Windows.Forms.Button
		Me.GroupBox3 = New System.Windows.Forms.GroupBox
		Me.Finger_rad_9 = New System.Windows.Forms.RadioButton
		Me.Finger_rad_8 = New System.Windows.Forms.RadioButton
		Me.Finger_rad_7 = New System.Windows.Forms.RadioButton
		Me.Finger_rad_6 = New System.Windows.Forms.RadioButton
		Me.Finger_rad_5 = New System.Windows.Forms.RadioButton
		Me.RightHandPicBox = New System.Windows.Forms.PictureBox
		Me.GroupBox2 = New System.Windows.Forms.GroupBox
		Me.Finger_rad_4 = New System.Windows.Forms.RadioButton
		Me.Finger_rad_3 = New System.Windows.Forms.RadioButton
		Me.Finger_rad_2 = New System.Windows.Forms.RadioButton
		Me.Finger_rad_1 = New System.Windows.Forms.RadioButton
		Me.Finger_rad_0 = New System.Windows.Forms.RadioButton
		Me.LeftHandPicBox = New System.Windows.Forms.PictureBox
		Me.GroupBox4 = New System.Windows.Forms.GroupBox
		Me.Tot_TemplateLbl = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.TemplateN_lbl = New System.Windows.Forms.Label
		Me.FP_ImageList = New System.Windows.Forms.ImageList(Me.components)
		Me.Close_Cmd = New System.Windows.Forms.Button
		Me.LH_lbl = New System.Windows.Forms.Label
		Me.RH_lbl = New System.Windows.Forms.Label
		Me.GroupBox1.SuspendLayout()
		Me.GroupBox3.SuspendLayout()
		Me.GroupBox2.SuspendLayout()
		Me.GroupBox4.SuspendLayout()
		Me.SuspendLayout()
		'
		'GroupBox1
		'
		Me.GroupBox1.Controls.Add(Me.RH_lbl)
		Me.GroupBox1.Controls.Add(Me.LH_lbl)
		Me.GroupBox1.Controls.Add(Me.User_LN_lbl)
		Me.GroupBox1.Controls.Add(Me.User_FN_lbl)
		Me.GroupBox1.Controls.Add(Me.UID_lbl)
		Me.GroupBox1.Controls.Add(Me.Label5)
		Me.GroupBox1.Controls.Add(Me.TemplateList)
		Me.GroupBox1.Controls.Add(Me.Delete_Cmd)
		Me.GroupBox1.Controls.Add(Me.AddTemplateCmd)
		Me.GroupBox1.Controls.Add(Me.GroupBox3)
		Me.GroupBox1.Controls.Add(Me.GroupBox2)
		Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.GroupBox1.Location = New System.Drawing.Point(32, 72)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(504, 336)
		Me.GroupBox1.TabIndex = 2
		Me.GroupBox1.TabStop = False
		Me.GroupBox1.Tag = "0902"
		Me.GroupBox1.Text = "*User Biometric info"
		'
		'User_LN_lbl
		'
		Me.User_LN_lbl.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.User_LN_lbl.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.User_LN_lbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.User_LN_lbl.Location = New System.Drawing.Point(24, 80)
		Me.User_LN_lbl.Name = "User_LN_lbl"
		Me.User_LN_lbl.Size = New System.Drawing.Size(176, 24)
		Me.User_LN_lbl.TabIndex = 11
		'
		'User_FN_lbl
		'
		Me.User_FN_lbl.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.User_FN_lbl.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.User_FN_lbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.User_FN_lbl.Location = New System.Drawing.Point(24, 56)
		Me.User_FN_lbl.Name = "User_FN_lbl"
		Me.User_FN_lbl.Size = New System.Drawing.Size(176, 24)
		Me.User_FN_lbl.TabIndex = 10
		'
		'UID_lbl
		'
		Me.UID_lbl.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.UID_lbl.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.UID_lbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.UID_lbl.Location = New System.Drawing.Point(24, 32)
		Me.UID_lbl.Name = "UID_lbl"
		Me.UID_lbl.Size = New System.Drawing.Size(80, 24)
		Me.UID_lbl.TabIndex = 9
		'
		'Label5
		'
		Me.Label5.Location = New System.Drawing.Point(24, 168)
		Me.Label5.Name = "Label5"
		Me.Label5.Size = New System.Drawing.Size(167, 21)
		Me.Label5.TabIndex = 8
		Me.Label5.Tag = "0905"
		Me.Label5.Text = "*Existing Templates"
		'
		'TemplateList
		'
		Me.TemplateList.Location = New System.Drawing.Point(24, 200)
		Me.TemplateList.Name = "TemplateList"
		Me.TemplateList.Size = New System.Drawing.Size(168, 121)
		Me.TemplateList.TabIndex = 4
		'
		'Delete_Cmd
		'
		Me.Delete_Cmd.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Delete_Cmd.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Delete_Cmd.Location = New System.Drawing.Point(224, 280)
		Me.Delete_Cmd.Name = "Delete_Cmd"
		Me.Delete_Cmd.Size = New System.Drawing.Size(264, 40)
		Me.Delete_Cmd.TabIndex = 3
		Me.Delete_Cmd.Tag = "*0907"
		Me.Delete_Cmd.Text = "*Delete Template"
		'
		'AddTemplateCmd
		'
		Me.AddTemplateCmd.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.AddTemplateCmd.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.AddTemplateCmd.Location = New System.Drawing.Point(224, 232)
		Me.AddTemplateCmd.Name = "AddTemplateCmd"
		Me.AddTemplateCmd.Size = New System.Drawing.Size(264, 40)
		Me.AddTemplateCmd.TabIndex = 2
		Me.AddTemplateCmd.Tag = "0906"
		Me.AddTemplateCmd.Text = "*Add Template"
		'
		'GroupBox3
		'
		Me.GroupBox3.Controls.Add(Me.Finger_rad_9)
		Me.GroupBox3.Controls.Add(Me.Finger_rad_8)
		Me.GroupBox3.Controls.Add(Me.Finger_rad_7)
		Me.GroupBox3.Controls.Add(Me.Finger_rad_6)
		Me.GroupBox3.Controls.Add(Me.Finger_rad_5)
		Me.GroupBox3.Controls.Add(Me.RightHandPicBox)
		Me.GroupBox3.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.GroupBox3.Location = New System.Drawing.Point(360, 40)
		Me.GroupBox3.Name = "GroupBox3"
		Me.GroupBox3.RightToLeft = System.Windows.Forms.RightToLeft.Yes
		Me.GroupBox3.Size = New System.Drawing.Size(128, 176)
		Me.GroupBox3.TabIndex = 1
		Me.GroupBox3.TabStop = False
		Me.GroupBox3.Tag = "0904"
		'
		'Finger_rad_9
		'
		Me.Finger_rad_9.Location = New System.Drawing.Point(96, 16)
		Me.Finger_rad_9.Name = "Finger_rad_9"
		Me.Finger_rad_9.Size = New System.Drawing.Size(13, 14)
		Me.Finger_rad_9.TabIndex = 6
		'
		'Finger_rad_8
		'
		Me.Finger_rad_8.Location = New System.Drawing.Point(72, 16)
		Me.Finger_rad_8.Name = "Finger_rad_8"
		Me.Finger_rad_8.Size = New System.Drawing.Size(13, 14)
		Me.Finger_rad_8.TabIndex = 5
		'
		'Finger_rad_7
		'
		Me.Finger_rad_7.Location = New System.Drawing.Point(56, 16)
		Me.Finger_rad_7.Name = "Finger_rad_7"
		Me.Finger_rad_7.Size = New System.Drawing.Size(13, 14)
		Me.Finger_rad_7.TabIndex = 4
		'
		'Finger_rad_6
		'
		Me.Finger_rad_6.Location = New System.Drawing.Point(40, 16)
		Me.Finger_rad_6.Name = "Finger_rad_6"
		Me.Finger_rad_6.Size = New System.Drawing.Size(13, 14)
		Me.Finger_rad_6.TabIndex = 3
		'
		'Finger_rad_5
		'
		Me.Finger_rad_5.Location = New System.Drawing.Point(8, 16)
		Me.Finger_rad_5.Name = "Finger_rad_5"
		Me.Finger_rad_5.Size = New System.Drawing.Size(13, 14)
		Me.Finger_rad_5.TabIndex = 2
		'
		'RightHandPicBox
		'
		Me.RightHandPicBox.Location = New System.Drawing.Point(16, 32)
		Me.RightHandPicBox.Name = "RightHandPicBox"
		Me.RightHandPicBox.Size = New System.Drawing.Size(100, 120)
		Me.RightHandPicBox.TabIndex = 0
		Me.RightHandPicBox.TabStop = False
		'
		'GroupBox2
		'
		Me.GroupBox2.Controls.Add(Me.Finger_rad_4)
		Me.GroupBox2.Controls.Add(Me.Finger_rad_3)
		Me.GroupBox2.Controls.Add(Me.Finger_rad_2)
		Me.GroupBox2.Controls.Add(Me.Finger_rad_1)
		Me.GroupBox2.Controls.Add(Me.Finger_rad_0)
		Me.GroupBox2.Controls.Add(Me.LeftHandPicBox)
		Me.GroupBox2.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.GroupBox2.Location = New System.Drawing.Point(224, 40)
		Me.GroupBox2.Name = "GroupBox2"
		Me.GroupBox2.Size = New System.Drawing.Size(128, 176)
		Me.GroupBox2.TabIndex = 0
		Me.GroupBox2.TabStop = False
		Me.GroupBox2.Tag = "0903"
		'
		'Finger_rad_4
		'
		Me.Finger_rad_4.Location = New System.Drawing.Point(104, 16)
		Me.Finger_rad_4.Name = "Finger_rad_4"
		Me.Finger_rad_4.Size = New System.Drawing.Size(13, 14)
		Me.Finger_rad_4.TabIndex = 5
		'
		'Finger_rad_3
		'
		Me.Finger_rad_3.Location = New System.Drawing.Point(72, 16)
		Me.Finger_rad_3.Name = "Finger_rad_3"
		Me.Finger_rad_3.Size = New System.Drawing.Size(13, 14)
		Me.Finger_rad_3.TabIndex = 4
		'
		'Finger_rad_2
		'
		Me.Finger_rad_2.Location = New System.Drawing.Point(56, 16)
		Me.Finger_rad_2.Name = "Finger_rad_2"
		Me.Finger_rad_2.Size = New System.Drawing.Size(13, 14)
		Me.Finger_rad_2.TabIndex = 3
		'
		'Finger_rad_1
		'
		Me.Finger_rad_1.Location = New System.Drawing.Point(40, 16)
		Me.Finger_rad_1.Name = "Finger_rad_1"
		Me.Finger_rad_1.Size = New System.Drawing.Size(13, 14)
		Me.Finger_rad_1.TabIndex = 2
		'
		'Finger_rad_0
		'
		Me.Finger_rad_0.Location = New System.Drawing.Point(16, 16)
		Me.Finger_rad_0.Name = "Finger_rad_0"
		Me.Finger_rad_0.Size = New System.Drawing.Size(13, 14)
		Me.Finger_rad_0.TabIndex = 1
		'
		'LeftHandPicBox
		'
		Me.LeftHandPicBox.Location = New System.Drawing.Point(16, 40)
		Me.LeftHandPicBox.Name = "LeftHandPicBox"
		Me.LeftHandPicBox.Size = New System.Drawing.Size(100, 120)
		Me.LeftHandPicBox.TabIndex = 0
		Me.LeftHandPicBox.TabStop = False
		'
		'GroupBox4
		'
		Me.GroupBox4.Controls.Add(Me.Tot_TemplateLbl)
		Me.GroupBox4.Controls.Add(Me.Label2)
		Me.GroupBox4.Controls.Add(Me.TemplateN_lbl)
		Me.GroupBox4.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.GroupBox4.Location = New System.Drawing.Point(32, 8)
		Me.GroupBox4.Name = "GroupBox4"
		Me.GroupBox4.Size = New System.Drawing.Size(192, 56)
		Me.GroupBox4.TabIndex = 3
		Me.GroupBox4.TabStop = False
		Me.GroupBox4.Tag = "0901"
		Me.GroupBox4.Text = "*Template utilization"
		'
		'Tot_TemplateLbl
		'
		Me.Tot_TemplateLbl.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Tot_TemplateLbl.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Tot_TemplateLbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Tot_TemplateLbl.Location = New System.Drawing.Point(104, 24)
		Me.Tot_TemplateLbl.Name = "Tot_TemplateLbl"
		Me.Tot_TemplateLbl.Size = New System.Drawing.Size(72, 24)
		Me.Tot_TemplateLbl.TabIndex = 2
		Me.Tot_TemplateLbl.Text = "Label3"
		'
		'Label2
		'
		Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.Location = New System.Drawing.Point(88, 24)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(16, 24)
		Me.Label2.TabIndex = 1
		Me.Label2.Text = ":"
		Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'TemplateN_lbl
		'
		Me.TemplateN_lbl.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.TemplateN_lbl.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.TemplateN_lbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.TemplateN_lbl.Location = New System.Drawing.Point(16, 24)
		Me.TemplateN_lbl.Name = "TemplateN_lbl"
		Me.TemplateN_lbl.Size = New System.Drawing.Size(72, 24)
		Me.TemplateN_lbl.TabIndex = 0
		Me.TemplateN_lbl.Text = "Label1"
		'
		'FP_ImageList
		'
		Me.FP_ImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth16Bit
		Me.FP_ImageList.ImageSize = New System.Drawing.Size(100, 120)
		Me.FP_ImageList.ImageStream = CType(resources.GetObject("FP_ImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
		Me.FP_ImageList.TransparentColor = System.Drawing.Color.Transparent
		'
		'Close_Cmd
		'
		Me.Close_Cmd.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Close_Cmd.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Close_Cmd.Location = New System.Drawing.Point(32, 416)
		Me.Close_Cmd.Name = "Close_Cmd"
		Me.Close_Cmd.Size = New System.Drawing.Size(504, 32)
		Me.Close_Cmd.TabIndex = 4
		Me.Close_Cmd.Tag = "0908"
		Me.Close_Cmd.Text = "*Close"
		'
		'LH_lbl
		'
		Me.LH_lbl.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.LH_lbl.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.LH_lbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LH_lbl.Location = New System.Drawing.Point(224, 16)
		Me.LH_lbl.Name = "LH_lbl"
		Me.LH_lbl.Size = New System.Drawing.Size(128, 24)
		Me.LH_lbl.TabIndex = 12
		Me.LH_lbl.Tag = "0903"
		Me.LH_lbl.Text = "*Left Hand"
		Me.LH_lbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'RH_lbl
		'
		Me.RH_lbl.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.RH_lbl.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.RH_lbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.RH_lbl.Location = New System.Drawing.Point(360, 16)
		Me.RH_lbl.Name = "RH_lbl"
		Me.RH_lbl.Size = New System.Drawing.Size(128, 24)
		Me.RH_lbl.TabIndex = 13
		Me.RH_lbl.Tag = "0904"
		Me.RH_lbl.Text = "*Right Hand"
		Me.RH_lbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'frmFP_Maint
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(568, 458)
		Me.Controls.Add(Me.Close_Cmd)
		Me.Controls.Add(Me.GroupBox4)
		Me.Controls.Add(Me.GroupBox1)
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmFP_Maint"
		Me.Tag = "0900"
		Me.Text = "*Edit User Biometrics"
		Me.GroupBox1.ResumeLayout(False)
		Me.GroupBox3.ResumeLayout(False)
		Me.GroupBox2.ResumeLayout(False)
		Me.GroupBox4.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents FP_ImageList As System.Windows.Forms.ImageList
    Friend WithEvents LeftHandPicBox As System.Windows.Forms.PictureBox
    Friend WithEvents RightHandPicBox As System.Windows.Forms.PictureBox
    Friend WithEvents Finger_rad_0 As System.Windows.Forms.RadioButton
    Friend WithEvents Finger_rad_1 As System.Windows.Forms.RadioButton
    Friend WithEvents Finger_rad_2 As System.Windows.Forms.RadioButton
    Friend WithEvents Finger_rad_3 As System.Windows.Forms.RadioButton
    Friend WithEvents Finger_rad_4 As System.Windows.Forms.RadioButton
    Friend WithEvents Finger_rad_5 As System.Windows.Forms.RadioButton
    Friend WithEvents Finger_rad_6 As System.Windows.Forms.RadioButton
    Friend WithEvents Finger_rad_7 As System.Windows.Forms.RadioButton
    Friend WithEvents Finger_rad_8 As System.Windows.Forms.RadioButton
    Friend WithEvents Finger_rad_9 As System.Windows.Forms.RadioButton
    Friend WithEvents TemplateList As System.Windows.Forms.ListBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents UID_lbl As System.Windows.Forms.Label
    Friend WithEvents User_FN_lbl As System.Windows.Forms.Label
    Friend WithEvents User_LN_lbl As System.Windows.Forms.Label
    Friend WithEvents Close_Cmd As System.Windows.Forms.Button
    Friend WithEvents Tot_TemplateLbl As System.Windows.Forms.Label
    Friend WithEvents TemplateN_lbl As System.Windows.Forms.Label
    Friend WithEvents AddTemplateCmd As System.Windows.Forms.Button
    Friend WithEvents Delete_Cmd As System.Windows.Forms.Button
    Friend WithEvents LH_lbl As System.Windows.Forms.Label
    Friend WithEvents RH_lbl As System.Windows.Forms.Label
#End Region 
End Class
