<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frm_EMail_Config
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

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckedListBox2 As System.Windows.Forms.CheckedListBox
    Friend WithEvents CheckedListBox1 As System.Windows.Forms.CheckedListBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents User_GB As System.Windows.Forms.GroupBox
    Friend WithEvents UserGB_Close As System.Windows.Forms.Button
    Friend WithEvents CheckedListBox4 As System.Windows.Forms.CheckedListBox
    Friend WithEvents Edit_8 As System.Windows.Forms.Button
    Friend WithEvents Edit_7 As System.Windows.Forms.Button
    Friend WithEvents Edit_6 As System.Windows.Forms.Button
    Friend WithEvents Edit_5 As System.Windows.Forms.Button
    Friend WithEvents Edit_2 As System.Windows.Forms.Button
    Friend WithEvents Edit_1 As System.Windows.Forms.Button
    Friend WithEvents CB_8 As System.Windows.Forms.CheckBox
    Friend WithEvents CB_7 As System.Windows.Forms.CheckBox
    Friend WithEvents CB_6 As System.Windows.Forms.CheckBox
    Friend WithEvents CB_2 As System.Windows.Forms.CheckBox
    Friend WithEvents CB_5 As System.Windows.Forms.CheckBox
    Friend WithEvents CB_4 As System.Windows.Forms.CheckBox
    Friend WithEvents CB_3 As System.Windows.Forms.CheckBox
    Friend WithEvents CB_1 As System.Windows.Forms.CheckBox
    Friend WithEvents Key_GB As System.Windows.Forms.GroupBox
    Friend WithEvents KeyGB_Close As System.Windows.Forms.Button
    Friend WithEvents CheckedListBox3 As System.Windows.Forms.CheckedListBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents LBL_U_Descriptor As System.Windows.Forms.Label
    Friend WithEvents LBL_K_Descriptor As System.Windows.Forms.Label
    Friend WithEvents SaveIt_CMD1 As System.Windows.Forms.Button
    Friend WithEvents SaveIt_CMD4 As System.Windows.Forms.Button
    Friend WithEvents SaveIt_CMD3 As System.Windows.Forms.Button
    Friend WithEvents Edit_3 As System.Windows.Forms.Button
    Friend WithEvents ReturnKeyCB As System.Windows.Forms.CheckBox
    Friend WithEvents RemoveKeyCB As System.Windows.Forms.CheckBox
    Friend WithEvents AllUser_CB As System.Windows.Forms.CheckBox
    Friend WithEvents AllKey_CB As System.Windows.Forms.CheckBox
    Friend WithEvents AllAlarmCB As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents EM_User1 As System.Windows.Forms.TextBox
    Friend WithEvents EM_User2 As System.Windows.Forms.TextBox
    Friend WithEvents EM_User3 As System.Windows.Forms.TextBox
    Friend WithEvents CB_9 As System.Windows.Forms.CheckBox
    Friend WithEvents CB_10 As System.Windows.Forms.CheckBox
    Friend WithEvents Edit_10 As System.Windows.Forms.Button
    Friend WithEvents Audible_Cb As System.Windows.Forms.CheckBox
    Friend WithEvents MailFrom_gb As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents SenderNametxt As System.Windows.Forms.TextBox
    Friend WithEvents SaveEmailUsers_Cmd As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer. 
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frm_EMail_Config))
        Me.Label1 = New System.Windows.Forms.Label
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.Audible_Cb = New System.Windows.Forms.CheckBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Edit_10 = New System.Windows.Forms.Button
        Me.CB_10 = New System.Windows.Forms.CheckBox
        Me.CB_9 = New System.Windows.Forms.CheckBox
        Me.AllAlarmCB = New System.Windows.Forms.CheckBox
        Me.Edit_3 = New System.Windows.Forms.Button
        Me.User_GB = New System.Windows.Forms.GroupBox
        Me.LBL_U_Descriptor = New System.Windows.Forms.Label
        Me.UserGB_Close = New System.Windows.Forms.Button
        Me.SaveIt_CMD4 = New System.Windows.Forms.Button
        Me.AllUser_CB = New System.Windows.Forms.CheckBox
        Me.CheckedListBox4 = New System.Windows.Forms.CheckedListBox
        Me.Edit_8 = New System.Windows.Forms.Button
        Me.Edit_7 = New System.Windows.Forms.Button
        Me.Edit_6 = New System.Windows.Forms.Button
        Me.Edit_5 = New System.Windows.Forms.Button
        Me.Edit_2 = New System.Windows.Forms.Button
        Me.Edit_1 = New System.Windows.Forms.Button
        Me.CB_8 = New System.Windows.Forms.CheckBox
        Me.CB_7 = New System.Windows.Forms.CheckBox
        Me.CB_6 = New System.Windows.Forms.CheckBox
        Me.CB_2 = New System.Windows.Forms.CheckBox
        Me.CB_5 = New System.Windows.Forms.CheckBox
        Me.CB_4 = New System.Windows.Forms.CheckBox
        Me.CB_3 = New System.Windows.Forms.CheckBox
        Me.CB_1 = New System.Windows.Forms.CheckBox
        Me.Key_GB = New System.Windows.Forms.GroupBox
        Me.LBL_K_Descriptor = New System.Windows.Forms.Label
        Me.SaveIt_CMD3 = New System.Windows.Forms.Button
        Me.KeyGB_Close = New System.Windows.Forms.Button
        Me.AllKey_CB = New System.Windows.Forms.CheckBox
        Me.CheckedListBox3 = New System.Windows.Forms.CheckedListBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.SaveIt_CMD1 = New System.Windows.Forms.Button
        Me.CheckedListBox2 = New System.Windows.Forms.CheckedListBox
        Me.CheckedListBox1 = New System.Windows.Forms.CheckedListBox
        Me.ReturnKeyCB = New System.Windows.Forms.CheckBox
        Me.RemoveKeyCB = New System.Windows.Forms.CheckBox
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.SaveEmailUsers_Cmd = New System.Windows.Forms.Button
        Me.MailFrom_gb = New System.Windows.Forms.GroupBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.SenderNametxt = New System.Windows.Forms.TextBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.EM_User3 = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.EM_User2 = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.EM_User1 = New System.Windows.Forms.TextBox
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.User_GB.SuspendLayout()
        Me.Key_GB.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.MailFrom_gb.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(80, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(544, 32)
        Me.Label1.TabIndex = 3
        Me.Label1.Tag = "3163"
        Me.Label1.Text = "*Automated Email Alert Notification"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(16, 32)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(664, 552)
        Me.TabControl1.TabIndex = 8
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Audible_Cb)
        Me.TabPage1.Controls.Add(Me.GroupBox3)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(656, 526)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Tag = "3160"
        Me.TabPage1.Text = "*Alarm Configuration"
        '
        'Audible_Cb
        '
        Me.Audible_Cb.Location = New System.Drawing.Point(40, 8)
        Me.Audible_Cb.Name = "Audible_Cb"
        Me.Audible_Cb.Size = New System.Drawing.Size(576, 24)
        Me.Audible_Cb.TabIndex = 5
        Me.Audible_Cb.Tag = "3164"
        Me.Audible_Cb.Text = "*Enable Audible Alarm For Priority Alerts"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Edit_10)
        Me.GroupBox3.Controls.Add(Me.CB_10)
        Me.GroupBox3.Controls.Add(Me.CB_9)
        Me.GroupBox3.Controls.Add(Me.AllAlarmCB)
        Me.GroupBox3.Controls.Add(Me.Edit_3)
        Me.GroupBox3.Controls.Add(Me.User_GB)
        Me.GroupBox3.Controls.Add(Me.Edit_8)
        Me.GroupBox3.Controls.Add(Me.Edit_7)
        Me.GroupBox3.Controls.Add(Me.Edit_6)
        Me.GroupBox3.Controls.Add(Me.Edit_5)
        Me.GroupBox3.Controls.Add(Me.Edit_2)
        Me.GroupBox3.Controls.Add(Me.Edit_1)
        Me.GroupBox3.Controls.Add(Me.CB_8)
        Me.GroupBox3.Controls.Add(Me.CB_7)
        Me.GroupBox3.Controls.Add(Me.CB_6)
        Me.GroupBox3.Controls.Add(Me.CB_2)
        Me.GroupBox3.Controls.Add(Me.CB_5)
        Me.GroupBox3.Controls.Add(Me.CB_4)
        Me.GroupBox3.Controls.Add(Me.CB_3)
        Me.GroupBox3.Controls.Add(Me.CB_1)
        Me.GroupBox3.Controls.Add(Me.Key_GB)
        Me.GroupBox3.Location = New System.Drawing.Point(40, 240)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(576, 280)
        Me.GroupBox3.TabIndex = 4
        Me.GroupBox3.TabStop = False
        '
        'Edit_10
        '
        Me.Edit_10.Enabled = False
        Me.Edit_10.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Edit_10.Location = New System.Drawing.Point(240, 224)
        Me.Edit_10.Name = "Edit_10"
        Me.Edit_10.Size = New System.Drawing.Size(64, 24)
        Me.Edit_10.TabIndex = 38
        Me.Edit_10.Tag = "3179"
        Me.Edit_10.Text = "*Edit"
        '
        'CB_10
        '
        Me.CB_10.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CB_10.Location = New System.Drawing.Point(24, 232)
        Me.CB_10.Name = "CB_10"
        Me.CB_10.Size = New System.Drawing.Size(208, 16)
        Me.CB_10.TabIndex = 37
        Me.CB_10.Tag = "3177"
        Me.CB_10.Text = "*ALARM: Return Key Violation"
        '
        'CB_9
        '
        Me.CB_9.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CB_9.Location = New System.Drawing.Point(24, 256)
        Me.CB_9.Name = "CB_9"
        Me.CB_9.Size = New System.Drawing.Size(208, 16)
        Me.CB_9.TabIndex = 36
        Me.CB_9.Tag = "3178"
        Me.CB_9.Text = "*ALARM: AC Power Loss"
        '
        'AllAlarmCB
        '
        Me.AllAlarmCB.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.AllAlarmCB.Location = New System.Drawing.Point(8, 8)
        Me.AllAlarmCB.Name = "AllAlarmCB"
        Me.AllAlarmCB.Size = New System.Drawing.Size(232, 16)
        Me.AllAlarmCB.TabIndex = 35
        Me.AllAlarmCB.Tag = "3168"
        Me.AllAlarmCB.Text = "*Select All Alarms"
        '
        'Edit_3
        '
        Me.Edit_3.Enabled = False
        Me.Edit_3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Edit_3.Location = New System.Drawing.Point(240, 80)
        Me.Edit_3.Name = "Edit_3"
        Me.Edit_3.Size = New System.Drawing.Size(64, 24)
        Me.Edit_3.TabIndex = 34
        Me.Edit_3.Tag = "3179"
        Me.Edit_3.Text = "*Edit"
        '
        'User_GB
        '
        Me.User_GB.Controls.Add(Me.LBL_U_Descriptor)
        Me.User_GB.Controls.Add(Me.UserGB_Close)
        Me.User_GB.Controls.Add(Me.SaveIt_CMD4)
        Me.User_GB.Controls.Add(Me.AllUser_CB)
        Me.User_GB.Controls.Add(Me.CheckedListBox4)
        Me.User_GB.Location = New System.Drawing.Point(320, 8)
        Me.User_GB.Name = "User_GB"
        Me.User_GB.Size = New System.Drawing.Size(240, 240)
        Me.User_GB.TabIndex = 33
        Me.User_GB.TabStop = False
        Me.User_GB.Tag = "3180"
        Me.User_GB.Text = "*Users"
        Me.User_GB.Visible = False
        '
        'LBL_U_Descriptor
        '
        Me.LBL_U_Descriptor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBL_U_Descriptor.Location = New System.Drawing.Point(40, 16)
        Me.LBL_U_Descriptor.Name = "LBL_U_Descriptor"
        Me.LBL_U_Descriptor.Size = New System.Drawing.Size(152, 24)
        Me.LBL_U_Descriptor.TabIndex = 16
        Me.LBL_U_Descriptor.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'UserGB_Close
        '
        Me.UserGB_Close.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.UserGB_Close.Location = New System.Drawing.Point(16, 208)
        Me.UserGB_Close.Name = "UserGB_Close"
        Me.UserGB_Close.Size = New System.Drawing.Size(80, 24)
        Me.UserGB_Close.TabIndex = 15
        Me.UserGB_Close.Tag = "3182"
        Me.UserGB_Close.Text = "*Close"
        '
        'SaveIt_CMD4
        '
        Me.SaveIt_CMD4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SaveIt_CMD4.Location = New System.Drawing.Point(144, 208)
        Me.SaveIt_CMD4.Name = "SaveIt_CMD4"
        Me.SaveIt_CMD4.Size = New System.Drawing.Size(80, 24)
        Me.SaveIt_CMD4.TabIndex = 14
        Me.SaveIt_CMD4.Tag = "3183"
        Me.SaveIt_CMD4.Text = "*Save"
        '
        'AllUser_CB
        '
        Me.AllUser_CB.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.AllUser_CB.Location = New System.Drawing.Point(8, 40)
        Me.AllUser_CB.Name = "AllUser_CB"
        Me.AllUser_CB.Size = New System.Drawing.Size(200, 16)
        Me.AllUser_CB.TabIndex = 13
        Me.AllUser_CB.Tag = "3181"
        Me.AllUser_CB.Text = "*All Users"
        '
        'CheckedListBox4
        '
        Me.CheckedListBox4.CheckOnClick = True
        Me.CheckedListBox4.Location = New System.Drawing.Point(16, 64)
        Me.CheckedListBox4.Name = "CheckedListBox4"
        Me.CheckedListBox4.Size = New System.Drawing.Size(208, 139)
        Me.CheckedListBox4.TabIndex = 12
        '
        'Edit_8
        '
        Me.Edit_8.Enabled = False
        Me.Edit_8.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Edit_8.Location = New System.Drawing.Point(240, 200)
        Me.Edit_8.Name = "Edit_8"
        Me.Edit_8.Size = New System.Drawing.Size(64, 24)
        Me.Edit_8.TabIndex = 28
        Me.Edit_8.Tag = "3179"
        Me.Edit_8.Text = "*Edit"
        '
        'Edit_7
        '
        Me.Edit_7.Enabled = False
        Me.Edit_7.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Edit_7.Location = New System.Drawing.Point(240, 176)
        Me.Edit_7.Name = "Edit_7"
        Me.Edit_7.Size = New System.Drawing.Size(64, 24)
        Me.Edit_7.TabIndex = 27
        Me.Edit_7.Tag = "3179"
        Me.Edit_7.Text = "*Edit"
        '
        'Edit_6
        '
        Me.Edit_6.Enabled = False
        Me.Edit_6.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Edit_6.Location = New System.Drawing.Point(240, 152)
        Me.Edit_6.Name = "Edit_6"
        Me.Edit_6.Size = New System.Drawing.Size(64, 24)
        Me.Edit_6.TabIndex = 26
        Me.Edit_6.Tag = "3179"
        Me.Edit_6.Text = "*Edit"
        '
        'Edit_5
        '
        Me.Edit_5.Enabled = False
        Me.Edit_5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Edit_5.Location = New System.Drawing.Point(240, 128)
        Me.Edit_5.Name = "Edit_5"
        Me.Edit_5.Size = New System.Drawing.Size(64, 24)
        Me.Edit_5.TabIndex = 25
        Me.Edit_5.Tag = "3179"
        Me.Edit_5.Text = "*Edit"
        '
        'Edit_2
        '
        Me.Edit_2.Enabled = False
        Me.Edit_2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Edit_2.Location = New System.Drawing.Point(240, 56)
        Me.Edit_2.Name = "Edit_2"
        Me.Edit_2.Size = New System.Drawing.Size(64, 24)
        Me.Edit_2.TabIndex = 22
        Me.Edit_2.Tag = "3179"
        Me.Edit_2.Text = "*Edit"
        '
        'Edit_1
        '
        Me.Edit_1.Enabled = False
        Me.Edit_1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Edit_1.Location = New System.Drawing.Point(240, 32)
        Me.Edit_1.Name = "Edit_1"
        Me.Edit_1.Size = New System.Drawing.Size(64, 24)
        Me.Edit_1.TabIndex = 21
        Me.Edit_1.Tag = "3179"
        Me.Edit_1.Text = "*Edit"
        '
        'CB_8
        '
        Me.CB_8.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CB_8.Location = New System.Drawing.Point(24, 208)
        Me.CB_8.Name = "CB_8"
        Me.CB_8.Size = New System.Drawing.Size(208, 16)
        Me.CB_8.TabIndex = 20
        Me.CB_8.Tag = "3176"
        Me.CB_8.Text = "*ALARM Cancel"
        '
        'CB_7
        '
        Me.CB_7.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CB_7.Location = New System.Drawing.Point(24, 184)
        Me.CB_7.Name = "CB_7"
        Me.CB_7.Size = New System.Drawing.Size(208, 16)
        Me.CB_7.TabIndex = 19
        Me.CB_7.Tag = "3175"
        Me.CB_7.Text = "*ALARM: Problem Key"
        '
        'CB_6
        '
        Me.CB_6.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CB_6.Location = New System.Drawing.Point(24, 160)
        Me.CB_6.Name = "CB_6"
        Me.CB_6.Size = New System.Drawing.Size(208, 16)
        Me.CB_6.TabIndex = 18
        Me.CB_6.Tag = "3174"
        Me.CB_6.Text = "*ALARM: Key Illegal Return"
        '
        'CB_2
        '
        Me.CB_2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CB_2.Location = New System.Drawing.Point(24, 64)
        Me.CB_2.Name = "CB_2"
        Me.CB_2.Size = New System.Drawing.Size(208, 16)
        Me.CB_2.TabIndex = 17
        Me.CB_2.Tag = "3170"
        Me.CB_2.Text = "*ALARM: Key Not Taken"
        '
        'CB_5
        '
        Me.CB_5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CB_5.Location = New System.Drawing.Point(24, 136)
        Me.CB_5.Name = "CB_5"
        Me.CB_5.Size = New System.Drawing.Size(208, 16)
        Me.CB_5.TabIndex = 16
        Me.CB_5.Tag = "3173"
        Me.CB_5.Text = "*ALARM: Ilegal Access"
        '
        'CB_4
        '
        Me.CB_4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CB_4.Location = New System.Drawing.Point(24, 112)
        Me.CB_4.Name = "CB_4"
        Me.CB_4.Size = New System.Drawing.Size(208, 16)
        Me.CB_4.TabIndex = 15
        Me.CB_4.Tag = "3172"
        Me.CB_4.Text = "*ALARM: Illegal Entry"
        '
        'CB_3
        '
        Me.CB_3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CB_3.Location = New System.Drawing.Point(24, 88)
        Me.CB_3.Name = "CB_3"
        Me.CB_3.Size = New System.Drawing.Size(208, 16)
        Me.CB_3.TabIndex = 14
        Me.CB_3.Tag = "3171"
        Me.CB_3.Text = "*ALARM: Door Left Open"
        '
        'CB_1
        '
        Me.CB_1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CB_1.Location = New System.Drawing.Point(24, 40)
        Me.CB_1.Name = "CB_1"
        Me.CB_1.Size = New System.Drawing.Size(208, 16)
        Me.CB_1.TabIndex = 13
        Me.CB_1.Tag = "3169"
        Me.CB_1.Text = "*ALARM: Key OverDue"
        '
        'Key_GB
        '
        Me.Key_GB.Controls.Add(Me.LBL_K_Descriptor)
        Me.Key_GB.Controls.Add(Me.SaveIt_CMD3)
        Me.Key_GB.Controls.Add(Me.KeyGB_Close)
        Me.Key_GB.Controls.Add(Me.AllKey_CB)
        Me.Key_GB.Controls.Add(Me.CheckedListBox3)
        Me.Key_GB.Location = New System.Drawing.Point(320, 8)
        Me.Key_GB.Name = "Key_GB"
        Me.Key_GB.Size = New System.Drawing.Size(240, 240)
        Me.Key_GB.TabIndex = 30
        Me.Key_GB.TabStop = False
        Me.Key_GB.Tag = "3184"
        Me.Key_GB.Text = "*Keys"
        Me.Key_GB.Visible = False
        '
        'LBL_K_Descriptor
        '
        Me.LBL_K_Descriptor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBL_K_Descriptor.Location = New System.Drawing.Point(40, 16)
        Me.LBL_K_Descriptor.Name = "LBL_K_Descriptor"
        Me.LBL_K_Descriptor.Size = New System.Drawing.Size(152, 24)
        Me.LBL_K_Descriptor.TabIndex = 18
        Me.LBL_K_Descriptor.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'SaveIt_CMD3
        '
        Me.SaveIt_CMD3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SaveIt_CMD3.Location = New System.Drawing.Point(144, 208)
        Me.SaveIt_CMD3.Name = "SaveIt_CMD3"
        Me.SaveIt_CMD3.Size = New System.Drawing.Size(80, 24)
        Me.SaveIt_CMD3.TabIndex = 17
        Me.SaveIt_CMD3.Tag = "3183"
        Me.SaveIt_CMD3.Text = "*Save"
        '
        'KeyGB_Close
        '
        Me.KeyGB_Close.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.KeyGB_Close.Location = New System.Drawing.Point(16, 208)
        Me.KeyGB_Close.Name = "KeyGB_Close"
        Me.KeyGB_Close.Size = New System.Drawing.Size(80, 24)
        Me.KeyGB_Close.TabIndex = 16
        Me.KeyGB_Close.Tag = "3182"
        Me.KeyGB_Close.Text = "*Close"
        '
        'AllKey_CB
        '
        Me.AllKey_CB.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.AllKey_CB.Location = New System.Drawing.Point(8, 40)
        Me.AllKey_CB.Name = "AllKey_CB"
        Me.AllKey_CB.Size = New System.Drawing.Size(200, 16)
        Me.AllKey_CB.TabIndex = 13
        Me.AllKey_CB.Tag = "3185"
        Me.AllKey_CB.Text = "*All Keys"
        '
        'CheckedListBox3
        '
        Me.CheckedListBox3.CheckOnClick = True
        Me.CheckedListBox3.Location = New System.Drawing.Point(16, 64)
        Me.CheckedListBox3.Name = "CheckedListBox3"
        Me.CheckedListBox3.Size = New System.Drawing.Size(208, 139)
        Me.CheckedListBox3.TabIndex = 12
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.SaveIt_CMD1)
        Me.GroupBox1.Controls.Add(Me.CheckedListBox2)
        Me.GroupBox1.Controls.Add(Me.CheckedListBox1)
        Me.GroupBox1.Controls.Add(Me.ReturnKeyCB)
        Me.GroupBox1.Controls.Add(Me.RemoveKeyCB)
        Me.GroupBox1.Location = New System.Drawing.Point(40, 32)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(576, 184)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        '
        'SaveIt_CMD1
        '
        Me.SaveIt_CMD1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SaveIt_CMD1.Location = New System.Drawing.Point(256, 32)
        Me.SaveIt_CMD1.Name = "SaveIt_CMD1"
        Me.SaveIt_CMD1.Size = New System.Drawing.Size(64, 136)
        Me.SaveIt_CMD1.TabIndex = 15
        Me.SaveIt_CMD1.Tag = "3167"
        Me.SaveIt_CMD1.Text = "*Save"
        '
        'CheckedListBox2
        '
        Me.CheckedListBox2.CheckOnClick = True
        Me.CheckedListBox2.Location = New System.Drawing.Point(336, 32)
        Me.CheckedListBox2.Name = "CheckedListBox2"
        Me.CheckedListBox2.Size = New System.Drawing.Size(224, 139)
        Me.CheckedListBox2.TabIndex = 8
        '
        'CheckedListBox1
        '
        Me.CheckedListBox1.CheckOnClick = True
        Me.CheckedListBox1.Location = New System.Drawing.Point(16, 32)
        Me.CheckedListBox1.Name = "CheckedListBox1"
        Me.CheckedListBox1.Size = New System.Drawing.Size(224, 139)
        Me.CheckedListBox1.TabIndex = 7
        '
        'ReturnKeyCB
        '
        Me.ReturnKeyCB.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ReturnKeyCB.Location = New System.Drawing.Point(336, 8)
        Me.ReturnKeyCB.Name = "ReturnKeyCB"
        Me.ReturnKeyCB.Size = New System.Drawing.Size(224, 16)
        Me.ReturnKeyCB.TabIndex = 6
        Me.ReturnKeyCB.Tag = "3166"
        Me.ReturnKeyCB.Text = "*Return  Key Occurs"
        '
        'RemoveKeyCB
        '
        Me.RemoveKeyCB.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RemoveKeyCB.Location = New System.Drawing.Point(16, 8)
        Me.RemoveKeyCB.Name = "RemoveKeyCB"
        Me.RemoveKeyCB.Size = New System.Drawing.Size(216, 16)
        Me.RemoveKeyCB.TabIndex = 5
        Me.RemoveKeyCB.Tag = "3165"
        Me.RemoveKeyCB.Text = "*Remove Key Occurs"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.SaveEmailUsers_Cmd)
        Me.TabPage2.Controls.Add(Me.MailFrom_gb)
        Me.TabPage2.Controls.Add(Me.GroupBox2)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(656, 526)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Tag = "3161"
        Me.TabPage2.Text = "*Email Recipients"
        '
        'SaveEmailUsers_Cmd
        '
        Me.SaveEmailUsers_Cmd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SaveEmailUsers_Cmd.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SaveEmailUsers_Cmd.Location = New System.Drawing.Point(136, 424)
        Me.SaveEmailUsers_Cmd.Name = "SaveEmailUsers_Cmd"
        Me.SaveEmailUsers_Cmd.Size = New System.Drawing.Size(376, 48)
        Me.SaveEmailUsers_Cmd.TabIndex = 7
        Me.SaveEmailUsers_Cmd.Tag = "3226"
        Me.SaveEmailUsers_Cmd.Text = "*Save"
        '
        'MailFrom_gb
        '
        Me.MailFrom_gb.Controls.Add(Me.Label5)
        Me.MailFrom_gb.Controls.Add(Me.SenderNametxt)
        Me.MailFrom_gb.Location = New System.Drawing.Point(128, 56)
        Me.MailFrom_gb.Name = "MailFrom_gb"
        Me.MailFrom_gb.Size = New System.Drawing.Size(384, 112)
        Me.MailFrom_gb.TabIndex = 1
        Me.MailFrom_gb.TabStop = False
        Me.MailFrom_gb.Tag = "3220"
        Me.MailFrom_gb.Text = "*Mail From:"
        '
        'Label5
        '
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Location = New System.Drawing.Point(40, 40)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(312, 16)
        Me.Label5.TabIndex = 2
        Me.Label5.Tag = "3221"
        Me.Label5.Text = "*Your E-Mail Address"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'SenderNametxt
        '
        Me.SenderNametxt.Location = New System.Drawing.Point(40, 56)
        Me.SenderNametxt.Name = "SenderNametxt"
        Me.SenderNametxt.Size = New System.Drawing.Size(312, 20)
        Me.SenderNametxt.TabIndex = 1
        Me.SenderNametxt.Text = ""
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.EM_User3)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.EM_User2)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.EM_User1)
        Me.GroupBox2.Location = New System.Drawing.Point(128, 184)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(384, 224)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Tag = "3222"
        Me.GroupBox2.Text = "*Send Key-Pro Automated Email Alert(s) To:"
        '
        'Label4
        '
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(40, 168)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(312, 16)
        Me.Label4.TabIndex = 5
        Me.Label4.Tag = "3225"
        Me.Label4.Text = "*Email Recipient #3"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'EM_User3
        '
        Me.EM_User3.Location = New System.Drawing.Point(40, 184)
        Me.EM_User3.Name = "EM_User3"
        Me.EM_User3.Size = New System.Drawing.Size(312, 20)
        Me.EM_User3.TabIndex = 4
        Me.EM_User3.Text = ""
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(40, 104)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(312, 16)
        Me.Label3.TabIndex = 3
        Me.Label3.Tag = "3224"
        Me.Label3.Text = "*Email Recipient #2"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'EM_User2
        '
        Me.EM_User2.Location = New System.Drawing.Point(40, 120)
        Me.EM_User2.Name = "EM_User2"
        Me.EM_User2.Size = New System.Drawing.Size(312, 20)
        Me.EM_User2.TabIndex = 2
        Me.EM_User2.Text = ""
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(40, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(312, 16)
        Me.Label2.TabIndex = 1
        Me.Label2.Tag = "3223"
        Me.Label2.Text = "*Email Recipient #1"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'EM_User1
        '
        Me.EM_User1.Location = New System.Drawing.Point(40, 64)
        Me.EM_User1.Name = "EM_User1"
        Me.EM_User1.Size = New System.Drawing.Size(312, 20)
        Me.EM_User1.TabIndex = 0
        Me.EM_User1.Text = ""
        '
        'frm_EMail_Config
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(696, 590)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frm_EMail_Config"
        Me.Tag = "3162"
        Me.Text = "*Configure Automated E-Mail Notifications"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.User_GB.ResumeLayout(False)
        Me.Key_GB.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.MailFrom_gb.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
