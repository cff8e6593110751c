Partial Class frmConfigure_SQL_KP
	Inherits System.Windows.Forms.Form

	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	'This call is required by the Windows Form Designer.
	Private components As System.ComponentModel.IContainer
	
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
	Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
	Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents AU_Rad As System.Windows.Forms.RadioButton
	Friend WithEvents KP_Rad As System.Windows.Forms.RadioButton
	Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
	Friend WithEvents Access_lbl As System.Windows.Forms.Label
	Friend WithEvents UserName_lbl As System.Windows.Forms.Label
	Friend WithEvents GrpDeleteUser As System.Windows.Forms.GroupBox
	Friend WithEvents Label6 As System.Windows.Forms.Label
	Friend WithEvents txtUserName As System.Windows.Forms.TextBox
	Friend WithEvents ButDel As System.Windows.Forms.Button
	Friend WithEvents ButPCDelete As System.Windows.Forms.Button
	Friend WithEvents ButPCAdd As System.Windows.Forms.Button
	Friend WithEvents GrpPCUsers As System.Windows.Forms.GroupBox
	Friend WithEvents Label9 As System.Windows.Forms.Label
	Friend WithEvents Label8 As System.Windows.Forms.Label
	Friend WithEvents Label7 As System.Windows.Forms.Label
	Friend WithEvents LbUID As System.Windows.Forms.Label
	Friend WithEvents txtPCUser As System.Windows.Forms.TextBox
	Friend WithEvents TxtPW As System.Windows.Forms.TextBox
	Friend WithEvents CombPCUserLevel As System.Windows.Forms.ComboBox
	Friend WithEvents ButPCUpdate As System.Windows.Forms.Button
	Friend WithEvents CkPWPretect As System.Windows.Forms.CheckBox
	Friend WithEvents LvwPCUsers As System.Windows.Forms.ListView
	Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
	Friend WithEvents Bio_gb As System.Windows.Forms.GroupBox
	Friend WithEvents TestBio As System.Windows.Forms.Button
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents KP_BiometricPort_Txt As System.Windows.Forms.TextBox
	Friend WithEvents BioEnabledKP_CB As System.Windows.Forms.CheckBox
	Friend WithEvents ColPCUserName As System.Windows.Forms.ColumnHeader
	Friend WithEvents ColPCUserPW As System.Windows.Forms.ColumnHeader
	Friend WithEvents ColPCUserAccessLevel As System.Windows.Forms.ColumnHeader
	Friend WithEvents ColID As System.Windows.Forms.ColumnHeader
	Friend WithEvents SaveCmd As System.Windows.Forms.Button
	Friend WithEvents CancelCmd As System.Windows.Forms.Button
	Friend WithEvents ChangePathCmd1 As System.Windows.Forms.Button
	Friend WithEvents MainConfigPathTxt As System.Windows.Forms.TextBox
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents SQL_Server_txt As System.Windows.Forms.TextBox
	Friend WithEvents INIConfigPath As System.Windows.Forms.GroupBox
	Friend WithEvents Label5 As System.Windows.Forms.Label
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents Label4 As System.Windows.Forms.Label
	Friend WithEvents SA_Login_txt As System.Windows.Forms.TextBox
	Friend WithEvents SA_PW_txt As System.Windows.Forms.TextBox
	Friend WithEvents Label10 As System.Windows.Forms.Label
	Friend WithEvents Test_Cmd As System.Windows.Forms.Button
	Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
	Friend WithEvents UserInfo_CB As System.Windows.Forms.CheckBox
	Friend WithEvents Note_CB As System.Windows.Forms.CheckBox
	Friend WithEvents Reservation_CB As System.Windows.Forms.CheckBox
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmConfigure_SQL_KP))
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.INIConfigPath = New System.Windows.Forms.GroupBox
        Me.ChangePathCmd1 = New System.Windows.Forms.Button
        Me.MainConfigPathTxt = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Test_Cmd = New System.Windows.Forms.Button
        Me.Label10 = New System.Windows.Forms.Label
        Me.SA_PW_txt = New System.Windows.Forms.TextBox
        Me.SA_Login_txt = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.SQL_Server_txt = New System.Windows.Forms.TextBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.AU_Rad = New System.Windows.Forms.RadioButton
        Me.KP_Rad = New System.Windows.Forms.RadioButton
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.Access_lbl = New System.Windows.Forms.Label
        Me.UserName_lbl = New System.Windows.Forms.Label
        Me.ButPCDelete = New System.Windows.Forms.Button
        Me.ButPCAdd = New System.Windows.Forms.Button
        Me.GrpPCUsers = New System.Windows.Forms.GroupBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.LbUID = New System.Windows.Forms.Label
        Me.txtPCUser = New System.Windows.Forms.TextBox
        Me.TxtPW = New System.Windows.Forms.TextBox
        Me.CombPCUserLevel = New System.Windows.Forms.ComboBox
        Me.ButPCUpdate = New System.Windows.Forms.Button
        Me.CkPWPretect = New System.Windows.Forms.CheckBox
        Me.LvwPCUsers = New System.Windows.Forms.ListView
        Me.ColPCUserName = New System.Windows.Forms.ColumnHeader
        Me.ColPCUserPW = New System.Windows.Forms.ColumnHeader
        Me.ColPCUserAccessLevel = New System.Windows.Forms.ColumnHeader
        Me.ColID = New System.Windows.Forms.ColumnHeader
        Me.GrpDeleteUser = New System.Windows.Forms.GroupBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtUserName = New System.Windows.Forms.TextBox
        Me.ButDel = New System.Windows.Forms.Button
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.Bio_gb = New System.Windows.Forms.GroupBox
        Me.TestBio = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.KP_BiometricPort_Txt = New System.Windows.Forms.TextBox
        Me.BioEnabledKP_CB = New System.Windows.Forms.CheckBox
        Me.SaveCmd = New System.Windows.Forms.Button
        Me.CancelCmd = New System.Windows.Forms.Button
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.UserInfo_CB = New System.Windows.Forms.CheckBox
        Me.Note_CB = New System.Windows.Forms.CheckBox
        Me.Reservation_CB = New System.Windows.Forms.CheckBox
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.INIConfigPath.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.GrpPCUsers.SuspendLayout()
        Me.GrpDeleteUser.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.Bio_gb.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Location = New System.Drawing.Point(32, 16)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(640, 336)
        Me.TabControl1.TabIndex = 1
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.INIConfigPath)
        Me.TabPage1.Controls.Add(Me.GroupBox2)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(632, 310)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Tag = "0651"
        Me.TabPage1.Text = "*General"
        '
        'INIConfigPath
        '
        Me.INIConfigPath.Controls.Add(Me.ChangePathCmd1)
        Me.INIConfigPath.Controls.Add(Me.MainConfigPathTxt)
        Me.INIConfigPath.Controls.Add(Me.Label1)
        Me.INIConfigPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.INIConfigPath.ForeColor = System.Drawing.Color.Blue
        Me.INIConfigPath.Location = New System.Drawing.Point(16, 232)
        Me.INIConfigPath.Name = "INIConfigPath"
        Me.INIConfigPath.Size = New System.Drawing.Size(600, 72)
        Me.INIConfigPath.TabIndex = 7
        Me.INIConfigPath.TabStop = False
        Me.INIConfigPath.Tag = ""
        Me.INIConfigPath.Text = "Select Folder for KW Configuration files"
        '
        'ChangePathCmd1
        '
        Me.ChangePathCmd1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ChangePathCmd1.Location = New System.Drawing.Point(456, 40)
        Me.ChangePathCmd1.Name = "ChangePathCmd1"
        Me.ChangePathCmd1.Size = New System.Drawing.Size(104, 24)
        Me.ChangePathCmd1.TabIndex = 7
        Me.ChangePathCmd1.Tag = "0662"
        Me.ChangePathCmd1.Text = "*Edit Path"
        '
        'MainConfigPathTxt
        '
        Me.MainConfigPathTxt.Location = New System.Drawing.Point(16, 40)
        Me.MainConfigPathTxt.Name = "MainConfigPathTxt"
        Me.MainConfigPathTxt.ReadOnly = True
        Me.MainConfigPathTxt.Size = New System.Drawing.Size(432, 22)
        Me.MainConfigPathTxt.TabIndex = 6
        Me.MainConfigPathTxt.Text = ""
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(16, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(424, 24)
        Me.Label1.TabIndex = 5
        Me.Label1.Tag = ""
        Me.Label1.Text = "KW Configuration Path"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Test_Cmd)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.SA_PW_txt)
        Me.GroupBox2.Controls.Add(Me.SA_Login_txt)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.SQL_Server_txt)
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.ForeColor = System.Drawing.Color.Blue
        Me.GroupBox2.Location = New System.Drawing.Point(16, 104)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(600, 120)
        Me.GroupBox2.TabIndex = 5
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Tag = "0657"
        Me.GroupBox2.Text = "SQL Server Setup"
        '
        'Test_Cmd
        '
        Me.Test_Cmd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Test_Cmd.ForeColor = System.Drawing.Color.Black
        Me.Test_Cmd.Location = New System.Drawing.Point(32, 72)
        Me.Test_Cmd.Name = "Test_Cmd"
        Me.Test_Cmd.Size = New System.Drawing.Size(152, 40)
        Me.Test_Cmd.TabIndex = 19
        Me.Test_Cmd.Text = "Test  SQL Connection"
        '
        'Label10
        '
        Me.Label10.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label10.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label10.Location = New System.Drawing.Point(320, 24)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(232, 24)
        Me.Label10.TabIndex = 18
        Me.Label10.Tag = ""
        Me.Label10.Text = "Velvevel Instance Login"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'SA_PW_txt
        '
        Me.SA_PW_txt.Location = New System.Drawing.Point(440, 72)
        Me.SA_PW_txt.MaxLength = 20
        Me.SA_PW_txt.Name = "SA_PW_txt"
        Me.SA_PW_txt.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.SA_PW_txt.Size = New System.Drawing.Size(112, 22)
        Me.SA_PW_txt.TabIndex = 17
        Me.SA_PW_txt.Text = ""
        '
        'SA_Login_txt
        '
        Me.SA_Login_txt.Location = New System.Drawing.Point(440, 48)
        Me.SA_Login_txt.MaxLength = 20
        Me.SA_Login_txt.Name = "SA_Login_txt"
        Me.SA_Login_txt.Size = New System.Drawing.Size(112, 22)
        Me.SA_Login_txt.TabIndex = 16
        Me.SA_Login_txt.Text = ""
        '
        'Label4
        '
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label4.Location = New System.Drawing.Point(320, 72)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(120, 24)
        Me.Label4.TabIndex = 15
        Me.Label4.Tag = ""
        Me.Label4.Text = "Password"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label3.Location = New System.Drawing.Point(320, 48)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(120, 24)
        Me.Label3.TabIndex = 14
        Me.Label3.Tag = ""
        Me.Label3.Text = "Login"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label5
        '
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label5.Location = New System.Drawing.Point(32, 24)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(152, 24)
        Me.Label5.TabIndex = 13
        Me.Label5.Tag = ""
        Me.Label5.Text = "SQL Server Name"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'SQL_Server_txt
        '
        Me.SQL_Server_txt.Location = New System.Drawing.Point(32, 48)
        Me.SQL_Server_txt.Name = "SQL_Server_txt"
        Me.SQL_Server_txt.Size = New System.Drawing.Size(152, 22)
        Me.SQL_Server_txt.TabIndex = 8
        Me.SQL_Server_txt.Text = ""
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.AU_Rad)
        Me.GroupBox1.Controls.Add(Me.KP_Rad)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.Color.Blue
        Me.GroupBox1.Location = New System.Drawing.Point(16, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(600, 72)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Tag = "0654"
        Me.GroupBox1.Text = "*Select Key-Pro Operating Mode"
        '
        'AU_Rad
        '
        Me.AU_Rad.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AU_Rad.ForeColor = System.Drawing.Color.Black
        Me.AU_Rad.Location = New System.Drawing.Point(16, 48)
        Me.AU_Rad.Name = "AU_Rad"
        Me.AU_Rad.Size = New System.Drawing.Size(216, 16)
        Me.AU_Rad.TabIndex = 2
        Me.AU_Rad.Tag = "0656"
        Me.AU_Rad.Text = "*Automotive"
        '
        'KP_Rad
        '
        Me.KP_Rad.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KP_Rad.ForeColor = System.Drawing.Color.Black
        Me.KP_Rad.Location = New System.Drawing.Point(16, 24)
        Me.KP_Rad.Name = "KP_Rad"
        Me.KP_Rad.Size = New System.Drawing.Size(216, 16)
        Me.KP_Rad.TabIndex = 0
        Me.KP_Rad.Tag = "0655"
        Me.KP_Rad.Text = "*Standard Key-Pro"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.Access_lbl)
        Me.TabPage3.Controls.Add(Me.UserName_lbl)
        Me.TabPage3.Controls.Add(Me.ButPCDelete)
        Me.TabPage3.Controls.Add(Me.ButPCAdd)
        Me.TabPage3.Controls.Add(Me.GrpPCUsers)
        Me.TabPage3.Controls.Add(Me.CkPWPretect)
        Me.TabPage3.Controls.Add(Me.LvwPCUsers)
        Me.TabPage3.Controls.Add(Me.GrpDeleteUser)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(632, 310)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Tag = "0652"
        Me.TabPage3.Text = "*Key-Pro User Security"
        Me.TabPage3.Visible = False
        '
        'Access_lbl
        '
        Me.Access_lbl.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Access_lbl.Location = New System.Drawing.Point(344, 24)
        Me.Access_lbl.Name = "Access_lbl"
        Me.Access_lbl.Size = New System.Drawing.Size(152, 16)
        Me.Access_lbl.TabIndex = 9
        Me.Access_lbl.Tag = "0665"
        Me.Access_lbl.Text = "*Access Level"
        Me.Access_lbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'UserName_lbl
        '
        Me.UserName_lbl.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.UserName_lbl.Location = New System.Drawing.Point(152, 24)
        Me.UserName_lbl.Name = "UserName_lbl"
        Me.UserName_lbl.Size = New System.Drawing.Size(184, 16)
        Me.UserName_lbl.TabIndex = 8
        Me.UserName_lbl.Tag = "0664"
        Me.UserName_lbl.Text = "*User Name"
        Me.UserName_lbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ButPCDelete
        '
        Me.ButPCDelete.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ButPCDelete.Location = New System.Drawing.Point(528, 96)
        Me.ButPCDelete.Name = "ButPCDelete"
        Me.ButPCDelete.Size = New System.Drawing.Size(80, 48)
        Me.ButPCDelete.TabIndex = 4
        Me.ButPCDelete.Tag = "0668"
        Me.ButPCDelete.Text = "*Delete User"
        '
        'ButPCAdd
        '
        Me.ButPCAdd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ButPCAdd.Location = New System.Drawing.Point(528, 40)
        Me.ButPCAdd.Name = "ButPCAdd"
        Me.ButPCAdd.Size = New System.Drawing.Size(80, 48)
        Me.ButPCAdd.TabIndex = 3
        Me.ButPCAdd.Tag = "0667"
        Me.ButPCAdd.Text = "*Add User"
        '
        'GrpPCUsers
        '
        Me.GrpPCUsers.Controls.Add(Me.Label9)
        Me.GrpPCUsers.Controls.Add(Me.Label8)
        Me.GrpPCUsers.Controls.Add(Me.Label7)
        Me.GrpPCUsers.Controls.Add(Me.LbUID)
        Me.GrpPCUsers.Controls.Add(Me.txtPCUser)
        Me.GrpPCUsers.Controls.Add(Me.TxtPW)
        Me.GrpPCUsers.Controls.Add(Me.CombPCUserLevel)
        Me.GrpPCUsers.Controls.Add(Me.ButPCUpdate)
        Me.GrpPCUsers.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GrpPCUsers.Location = New System.Drawing.Point(136, 224)
        Me.GrpPCUsers.Name = "GrpPCUsers"
        Me.GrpPCUsers.Size = New System.Drawing.Size(480, 80)
        Me.GrpPCUsers.TabIndex = 2
        Me.GrpPCUsers.TabStop = False
        Me.GrpPCUsers.Text = "Add Key-Pro User"
        '
        'Label9
        '
        Me.Label9.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label9.Location = New System.Drawing.Point(264, 16)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(88, 16)
        Me.Label9.TabIndex = 12
        Me.Label9.Text = "Level"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label8
        '
        Me.Label8.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label8.Location = New System.Drawing.Point(152, 16)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(104, 16)
        Me.Label8.TabIndex = 11
        Me.Label8.Text = "Password"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label7
        '
        Me.Label7.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label7.Location = New System.Drawing.Point(16, 16)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(128, 16)
        Me.Label7.TabIndex = 10
        Me.Label7.Text = "User Name"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'LbUID
        '
        Me.LbUID.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LbUID.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LbUID.Location = New System.Drawing.Point(8, 40)
        Me.LbUID.Name = "LbUID"
        Me.LbUID.Size = New System.Drawing.Size(64, 16)
        Me.LbUID.TabIndex = 9
        Me.LbUID.Visible = False
        '
        'txtPCUser
        '
        Me.txtPCUser.Location = New System.Drawing.Point(8, 40)
        Me.txtPCUser.MaxLength = 26
        Me.txtPCUser.Name = "txtPCUser"
        Me.txtPCUser.Size = New System.Drawing.Size(136, 20)
        Me.txtPCUser.TabIndex = 1
        Me.txtPCUser.Text = ""
        '
        'TxtPW
        '
        Me.TxtPW.Location = New System.Drawing.Point(152, 40)
        Me.TxtPW.MaxLength = 8
        Me.TxtPW.Name = "TxtPW"
        Me.TxtPW.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TxtPW.Size = New System.Drawing.Size(104, 20)
        Me.TxtPW.TabIndex = 2
        Me.TxtPW.Text = ""
        '
        'CombPCUserLevel
        '
        Me.CombPCUserLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CombPCUserLevel.Items.AddRange(New Object() {"1", "2", "3", "4"})
        Me.CombPCUserLevel.Location = New System.Drawing.Point(264, 40)
        Me.CombPCUserLevel.Name = "CombPCUserLevel"
        Me.CombPCUserLevel.Size = New System.Drawing.Size(88, 21)
        Me.CombPCUserLevel.TabIndex = 3
        '
        'ButPCUpdate
        '
        Me.ButPCUpdate.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ButPCUpdate.Location = New System.Drawing.Point(384, 24)
        Me.ButPCUpdate.Name = "ButPCUpdate"
        Me.ButPCUpdate.Size = New System.Drawing.Size(80, 32)
        Me.ButPCUpdate.TabIndex = 4
        Me.ButPCUpdate.Text = "Update"
        '
        'CkPWPretect
        '
        Me.CkPWPretect.Location = New System.Drawing.Point(16, 16)
        Me.CkPWPretect.Name = "CkPWPretect"
        Me.CkPWPretect.Size = New System.Drawing.Size(112, 32)
        Me.CkPWPretect.TabIndex = 1
        Me.CkPWPretect.TabStop = False
        Me.CkPWPretect.Tag = "0663"
        Me.CkPWPretect.Text = "*Require Password Logon"
        '
        'LvwPCUsers
        '
        Me.LvwPCUsers.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColPCUserName, Me.ColPCUserPW, Me.ColPCUserAccessLevel, Me.ColID})
        Me.LvwPCUsers.FullRowSelect = True
        Me.LvwPCUsers.GridLines = True
        Me.LvwPCUsers.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.LvwPCUsers.HoverSelection = True
        Me.LvwPCUsers.Location = New System.Drawing.Point(144, 40)
        Me.LvwPCUsers.MultiSelect = False
        Me.LvwPCUsers.Name = "LvwPCUsers"
        Me.LvwPCUsers.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LvwPCUsers.Size = New System.Drawing.Size(360, 168)
        Me.LvwPCUsers.TabIndex = 0
        Me.LvwPCUsers.TabStop = False
        Me.LvwPCUsers.View = System.Windows.Forms.View.Details
        '
        'ColPCUserName
        '
        Me.ColPCUserName.Text = "User Name"
        Me.ColPCUserName.Width = 198
        '
        'ColPCUserPW
        '
        Me.ColPCUserPW.Text = "User Password"
        Me.ColPCUserPW.Width = 0
        '
        'ColPCUserAccessLevel
        '
        Me.ColPCUserAccessLevel.Text = "Access Level"
        Me.ColPCUserAccessLevel.Width = 152
        '
        'ColID
        '
        Me.ColID.Width = 0
        '
        'GrpDeleteUser
        '
        Me.GrpDeleteUser.Controls.Add(Me.Label6)
        Me.GrpDeleteUser.Controls.Add(Me.txtUserName)
        Me.GrpDeleteUser.Controls.Add(Me.ButDel)
        Me.GrpDeleteUser.Location = New System.Drawing.Point(136, 224)
        Me.GrpDeleteUser.Name = "GrpDeleteUser"
        Me.GrpDeleteUser.Size = New System.Drawing.Size(480, 80)
        Me.GrpDeleteUser.TabIndex = 7
        Me.GrpDeleteUser.TabStop = False
        Me.GrpDeleteUser.Tag = "0666"
        Me.GrpDeleteUser.Text = "*Delete Key-Pro User"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(16, 24)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(72, 16)
        Me.Label6.TabIndex = 2
        Me.Label6.Tag = "0664"
        Me.Label6.Text = "*User Name:"
        '
        'txtUserName
        '
        Me.txtUserName.Location = New System.Drawing.Point(96, 24)
        Me.txtUserName.MaxLength = 29
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.Size = New System.Drawing.Size(184, 20)
        Me.txtUserName.TabIndex = 0
        Me.txtUserName.Text = ""
        '
        'ButDel
        '
        Me.ButDel.Location = New System.Drawing.Point(336, 24)
        Me.ButDel.Name = "ButDel"
        Me.ButDel.Size = New System.Drawing.Size(104, 24)
        Me.ButDel.TabIndex = 1
        Me.ButDel.Tag = "0669"
        Me.ButDel.Text = "*Delete"
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.Bio_gb)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(632, 310)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Tag = "0653"
        Me.TabPage4.Text = "*Key-Pro Biometrics"
        Me.TabPage4.Visible = False
        '
        'Bio_gb
        '
        Me.Bio_gb.Controls.Add(Me.TestBio)
        Me.Bio_gb.Controls.Add(Me.Label2)
        Me.Bio_gb.Controls.Add(Me.KP_BiometricPort_Txt)
        Me.Bio_gb.Controls.Add(Me.BioEnabledKP_CB)
        Me.Bio_gb.Location = New System.Drawing.Point(24, 8)
        Me.Bio_gb.Name = "Bio_gb"
        Me.Bio_gb.Size = New System.Drawing.Size(592, 88)
        Me.Bio_gb.TabIndex = 5
        Me.Bio_gb.TabStop = False
        Me.Bio_gb.Tag = "0670"
        Me.Bio_gb.Text = "*Configure Biometric reader"
        '
        'TestBio
        '
        Me.TestBio.Location = New System.Drawing.Point(440, 24)
        Me.TestBio.Name = "TestBio"
        Me.TestBio.Size = New System.Drawing.Size(128, 48)
        Me.TestBio.TabIndex = 6
        Me.TestBio.Tag = "0673"
        Me.TestBio.Text = "*Test"
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(40, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(160, 24)
        Me.Label2.TabIndex = 5
        Me.Label2.Tag = "0672"
        Me.Label2.Text = "*< Select Comm. port"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'KP_BiometricPort_Txt
        '
        Me.KP_BiometricPort_Txt.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KP_BiometricPort_Txt.Location = New System.Drawing.Point(8, 48)
        Me.KP_BiometricPort_Txt.Name = "KP_BiometricPort_Txt"
        Me.KP_BiometricPort_Txt.Size = New System.Drawing.Size(32, 22)
        Me.KP_BiometricPort_Txt.TabIndex = 3
        Me.KP_BiometricPort_Txt.Text = ""
        '
        'BioEnabledKP_CB
        '
        Me.BioEnabledKP_CB.Location = New System.Drawing.Point(8, 16)
        Me.BioEnabledKP_CB.Name = "BioEnabledKP_CB"
        Me.BioEnabledKP_CB.Size = New System.Drawing.Size(288, 24)
        Me.BioEnabledKP_CB.TabIndex = 2
        Me.BioEnabledKP_CB.Tag = "0671"
        Me.BioEnabledKP_CB.Text = "*Enable Biometric Reader to Key-Pro"
        '
        'SaveCmd
        '
        Me.SaveCmd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SaveCmd.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SaveCmd.Location = New System.Drawing.Point(32, 376)
        Me.SaveCmd.Name = "SaveCmd"
        Me.SaveCmd.Size = New System.Drawing.Size(360, 40)
        Me.SaveCmd.TabIndex = 2
        Me.SaveCmd.Tag = "0674"
        Me.SaveCmd.Text = "*Save Changes"
        '
        'CancelCmd
        '
        Me.CancelCmd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CancelCmd.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CancelCmd.Location = New System.Drawing.Point(448, 376)
        Me.CancelCmd.Name = "CancelCmd"
        Me.CancelCmd.Size = New System.Drawing.Size(224, 40)
        Me.CancelCmd.TabIndex = 3
        Me.CancelCmd.Tag = "0675"
        Me.CancelCmd.Text = "*Cancel"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.UserInfo_CB)
        Me.TabPage2.Controls.Add(Me.Note_CB)
        Me.TabPage2.Controls.Add(Me.Reservation_CB)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(632, 310)
        Me.TabPage2.TabIndex = 4
        Me.TabPage2.Text = "*Key-Pro Features"
        '
        'UserInfo_CB
        '
        Me.UserInfo_CB.Location = New System.Drawing.Point(32, 120)
        Me.UserInfo_CB.Name = "UserInfo_CB"
        Me.UserInfo_CB.Size = New System.Drawing.Size(168, 16)
        Me.UserInfo_CB.TabIndex = 5
        Me.UserInfo_CB.Tag = "3750"
        Me.UserInfo_CB.Text = "*Hide User Info Tab"
        '
        'Note_CB
        '
        Me.Note_CB.Location = New System.Drawing.Point(32, 80)
        Me.Note_CB.Name = "Note_CB"
        Me.Note_CB.Size = New System.Drawing.Size(224, 24)
        Me.Note_CB.TabIndex = 4
        Me.Note_CB.Tag = "3746"
        Me.Note_CB.Text = "*Enable Key Note features"
        '
        'Reservation_CB
        '
        Me.Reservation_CB.Location = New System.Drawing.Point(32, 40)
        Me.Reservation_CB.Name = "Reservation_CB"
        Me.Reservation_CB.Size = New System.Drawing.Size(224, 24)
        Me.Reservation_CB.TabIndex = 3
        Me.Reservation_CB.Tag = "3745"
        Me.Reservation_CB.Text = "*Enable Key Reservation features"
        '
        'frmConfigure_SQL_KP
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(704, 430)
        Me.Controls.Add(Me.CancelCmd)
        Me.Controls.Add(Me.SaveCmd)
        Me.Controls.Add(Me.TabControl1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmConfigure_SQL_KP"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Key-Pro Setup"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.INIConfigPath.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.GrpPCUsers.ResumeLayout(False)
        Me.GrpDeleteUser.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.Bio_gb.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
