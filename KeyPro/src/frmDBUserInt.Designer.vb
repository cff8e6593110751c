Option Strict Off
Option Explicit On

Imports KeyControl.Utilities
Partial Public Class frmDBUserInt
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmDBUserInt))
		Me.txtUserID = New System.Windows.Forms.TextBox
		Me.txtFName = New System.Windows.Forms.TextBox
		Me.Label1 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me.txtLastName = New System.Windows.Forms.TextBox
		Me.Label4 = New System.Windows.Forms.Label
		Me.txtPIN = New System.Windows.Forms.TextBox
		Me.Label5 = New System.Windows.Forms.Label
		Me.Label6 = New System.Windows.Forms.Label
		Me.CmbUserLevel = New System.Windows.Forms.ComboBox
		Me.UserTab = New System.Windows.Forms.TabControl
		Me.tbRest = New System.Windows.Forms.TabPage
		Me.LbRestno = New System.Windows.Forms.Label
		Me.LbRest = New System.Windows.Forms.Label
		Me.GrpBoxGrpKey = New System.Windows.Forms.GroupBox
		Me.GrpRestFlag = New System.Windows.Forms.RadioButton
		Me.KeyRestFlag = New System.Windows.Forms.RadioButton
		Me.Label7 = New System.Windows.Forms.Label
		Me.LvwGrpKey = New System.Windows.Forms.ListView
		Me.colKeyGrpNumber = New System.Windows.Forms.ColumnHeader
		Me.colKeyGrpName = New System.Windows.Forms.ColumnHeader
		Me.CmdRestRemove = New System.Windows.Forms.Button
		Me.CmdRestAdd = New System.Windows.Forms.Button
		Me.lbKeyGrpList = New System.Windows.Forms.Label
		Me.Label8 = New System.Windows.Forms.Label
		Me.CombTZ = New System.Windows.Forms.ComboBox
		Me.Dow0 = New System.Windows.Forms.CheckBox
		Me.Dow1 = New System.Windows.Forms.CheckBox
		Me.Dow2 = New System.Windows.Forms.CheckBox
		Me.Dow3 = New System.Windows.Forms.CheckBox
		Me.Dow4 = New System.Windows.Forms.CheckBox
		Me.Dow5 = New System.Windows.Forms.CheckBox
		Me.Dow6 = New System.Windows.Forms.CheckBox
		Me.lvwRest = New System.Windows.Forms.ListView
		Me.colKeyGrpNo = New System.Windows.Forms.ColumnHeader
		Me.colName = New System.Windows.Forms.ColumnHeader
		Me.colEnableFlag = New System.Windows.Forms.ColumnHeader
		Me.CoTZno = New System.Windows.Forms.ColumnHeader
		Me.colDow = New System.Windows.Forms.ColumnHeader
		Me.colDOWS = New System.Windows.Forms.ColumnHeader
		Me.tbBioInfo = New System.Windows.Forms.TabPage
		Me.Edit_UserBioCmd = New System.Windows.Forms.Button
		Me.tbinfo = New System.Windows.Forms.TabPage
		Me.BtnInfoDel = New System.Windows.Forms.Button
		Me.BtnInfoUpdate = New System.Windows.Forms.Button
		Me.txtComment = New System.Windows.Forms.TextBox
		Me.txt10 = New System.Windows.Forms.TextBox
		Me.txt9 = New System.Windows.Forms.TextBox
		Me.txt8 = New System.Windows.Forms.TextBox
		Me.txt7 = New System.Windows.Forms.TextBox
		Me.txt6 = New System.Windows.Forms.TextBox
		Me.txt5 = New System.Windows.Forms.TextBox
		Me.txt4 = New System.Windows.Forms.TextBox
		Me.txt3 = New System.Windows.Forms.TextBox
		Me.txt2 = New System.Windows.Forms.TextBox
		Me.txt1 = New System.Windows.Forms.TextBox
		Me.lbComment = New System.Windows.Forms.Label
		Me.lbField10 = New System.Windows.Forms.Label
		Me.lbField9 = New System.Windows.Forms.Label
		Me.lbField8 = New System.Windows.Forms.Label
		Me.lbField7 = New System.Windows.Forms.Label
		Me.lbField6 = New System.Windows.Forms.Label
		Me.lbField5 = New System.Windows.Forms.Label
		Me.lbField4 = New System.Windows.Forms.Label
		Me.lbField3 = New System.Windows.Forms.Label
		Me.lbField2 = New System.Windows.Forms.Label
		Me.lbField1 = New System.Windows.Forms.Label
		Me.tbCardInfo = New System.Windows.Forms.TabPage
		Me.SixtyFourBit_GB = New System.Windows.Forms.GroupBox
		Me.Label14 = New System.Windows.Forms.Label
		Me.CD_0 = New System.Windows.Forms.TextBox
		Me.CD_1 = New System.Windows.Forms.TextBox
		Me.CD_2 = New System.Windows.Forms.TextBox
		Me.CD_3 = New System.Windows.Forms.TextBox
		Me.CD_4 = New System.Windows.Forms.TextBox
		Me.CD_5 = New System.Windows.Forms.TextBox
		Me.CD_7 = New System.Windows.Forms.TextBox
		Me.Label12 = New System.Windows.Forms.Label
		Me.CD_6 = New System.Windows.Forms.TextBox
		Me.Label13 = New System.Windows.Forms.Label
		Me.CardImport_GB = New System.Windows.Forms.GroupBox
		Me.FC_txt = New System.Windows.Forms.TextBox
		Me.FC_lbl = New System.Windows.Forms.Label
		Me.CardID_txt = New System.Windows.Forms.TextBox
		Me.CardID_lbl = New System.Windows.Forms.Label
		Me.CardInfoUpdate_cmd = New System.Windows.Forms.Button
		Me.CardTypeCombo = New System.Windows.Forms.ComboBox
		Me.Label11 = New System.Windows.Forms.Label
		Me.CmdUpdate = New System.Windows.Forms.Button
		Me.ckstartTime = New System.Windows.Forms.CheckBox
		Me.GrpBoxStart = New System.Windows.Forms.GroupBox
		Me.Label9 = New System.Windows.Forms.Label
		Me.Label10 = New System.Windows.Forms.Label
		Me.DTEnd = New System.Windows.Forms.DateTimePicker
		Me.DTStart = New System.Windows.Forms.DateTimePicker
		Me.BtnDel = New System.Windows.Forms.Button
		Me.GroupBox1 = New System.Windows.Forms.GroupBox
		Me.MultiKey_Combo = New System.Windows.Forms.ComboBox
		Me.ckRest = New System.Windows.Forms.CheckBox
		Me.ckInstant = New System.Windows.Forms.CheckBox
		Me.ckEmerg = New System.Windows.Forms.CheckBox
		Me.ckOneTime = New System.Windows.Forms.CheckBox
		Me.CkMultiKey = New System.Windows.Forms.CheckBox
		Me.txtDeptID = New System.Windows.Forms.ComboBox
		Me.MultipleKW_UpdateCb = New System.Windows.Forms.CheckBox
		Me.GroupBox2 = New System.Windows.Forms.GroupBox
		Me.ckPCBioAcc = New System.Windows.Forms.CheckBox
		Me.ckBioAcc = New System.Windows.Forms.CheckBox
		Me.ckCardAcc = New System.Windows.Forms.CheckBox
		Me.GroupBox3 = New System.Windows.Forms.GroupBox
		Me.CkKeyPaddisable = New System.Windows.Forms.CheckBox
		Me.CkUserdisable = New System.Windows.Forms.CheckBox
		Me.UserTab.SuspendLayout()
		Me.tbRest.SuspendLayout()
		Me.GrpBoxGrpKey.SuspendLayout()
		Me.tbBioInfo.SuspendLayout()
		Me.tbinfo.SuspendLayout()
		Me.tbCardInfo.SuspendLayout()
		Me.SixtyFourBit_GB.SuspendLayout()
		Me.CardImport_GB.SuspendLayout()
		Me.GrpBoxStart.SuspendLayout()
		Me.GroupBox1.SuspendLayout()
		Me.GroupBox2.SuspendLayout()
		Me.GroupBox3.SuspendLayout()
		Me.SuspendLayout()
		'
		'txtUserID
		'
		Me.txtUserID.Location = New System.Drawing.Point(88, 8)
		Me.txtUserID.MaxLength = 4
		Me.txtUserID.Name = "txtUserID"
		Me.txtUserID.Size = New System.Drawing.Size(96, 20)
		Me.txtUserID.TabIndex = 1
		Me.txtUserID.Text = ""
		'
		'txtFName
		'
		Me.txtFName.Location = New System.Drawing.Point(280, 8)
		Me.txtFName.MaxLength = 16
		Me.txtFName.Name = "txtFName"
		Me.txtFName.Size = New System.Drawing.Size(192, 20)
		Me.txtFName.TabIndex = 3
		Me.txtFName.Text = ""
		'
		'Label1
		'
		Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Label1.Location = New System.Drawing.Point(16, 8)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(64, 16)
		Me.Label1.TabIndex = 3
		Me.Label1.Tag = "1021"
		Me.Label1.Text = "*User ID"
		'
		'Label2
		'
		Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Label2.Location = New System.Drawing.Point(208, 8)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(64, 16)
		Me.Label2.TabIndex = 4
		Me.Label2.Tag = "1023"
		Me.Label2.Text = "*First Name"
		'
		'Label3
		'
		Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Label3.Location = New System.Drawing.Point(208, 40)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(64, 16)
		Me.Label3.TabIndex = 5
		Me.Label3.Tag = "1024"
		Me.Label3.Text = "*Last Name"
		'
		'txtLastName
		'
		Me.txtLastName.Location = New System.Drawing.Point(280, 40)
		Me.txtLastName.MaxLength = 16
		Me.txtLastName.Name = "txtLastName"
		Me.txtLastName.Size = New System.Drawing.Size(192, 20)
		Me.txtLastName.TabIndex = 4
		Me.txtLastName.Text = ""
		'
		'Label4
		'
		Me.Label4.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Label4.Location = New System.Drawing.Point(16, 40)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(64, 16)
		Me.Label4.TabIndex = 7
		Me.Label4.Tag = "1022"
		Me.Label4.Text = "*PIN"
		'
		'txtPIN
		'
		Me.txtPIN.Location = New System.Drawing.Point(88, 40)
		Me.txtPIN.MaxLength = 4
		Me.txtPIN.Name = "txtPIN"
		Me.txtPIN.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
		Me.txtPIN.Size = New System.Drawing.Size(96, 20)
		Me.txtPIN.TabIndex = 2
		Me.txtPIN.Text = ""
		'
		'Label5
		'
		Me.Label5.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Label5.Location = New System.Drawing.Point(488, 8)
		Me.Label5.Name = "Label5"
		Me.Label5.Size = New System.Drawing.Size(72, 24)
		Me.Label5.TabIndex = 9
		Me.Label5.Tag = "1025"
		Me.Label5.Text = "*Access Level"
		'
		'Label6
		'
		Me.Label6.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Label6.Location = New System.Drawing.Point(488, 40)
		Me.Label6.Name = "Label6"
		Me.Label6.Size = New System.Drawing.Size(56, 24)
		Me.Label6.TabIndex = 10
		Me.Label6.Tag = "1026"
		Me.Label6.Text = "*Dept ID"
		'
		'CmbUserLevel
		'
		Me.CmbUserLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.CmbUserLevel.Items.AddRange(New Object() {"1", "2", "3", "4", "5"})
		Me.CmbUserLevel.Location = New System.Drawing.Point(568, 8)
		Me.CmbUserLevel.Name = "CmbUserLevel"
		Me.CmbUserLevel.Size = New System.Drawing.Size(112, 21)
		Me.CmbUserLevel.TabIndex = 5
		'
		'UserTab
		'
		Me.UserTab.Controls.Add(Me.tbRest)
		Me.UserTab.Controls.Add(Me.tbBioInfo)
		Me.UserTab.Controls.Add(Me.tbinfo)
		Me.UserTab.Controls.Add(Me.tbCardInfo)
		Me.UserTab.Location = New System.Drawing.Point(128, 72)
		Me.UserTab.Name = "UserTab"
		Me.UserTab.SelectedIndex = 0
		Me.UserTab.Size = New System.Drawing.Size(688, 352)
		Me.UserTab.TabIndex = 19
		'
		'tbRest
		'
		Me.tbRest.Controls.Add(Me.LbRestno)
		Me.tbRest.Controls.Add(Me.LbRest)
		Me.tbRest.Controls.Add(Me.GrpBoxGrpKey)
		Me.tbRest.Controls.Add(Me.lvwRest)
		Me.tbRest.Location = New System.Drawing.Point(4, 22)
		Me.tbRest.Name = "tbRest"
		Me.tbRest.Size = New System.Drawing.Size(680, 326)
		Me.tbRest.TabIndex = 0
		Me.tbRest.Tag = "1053"
		Me.tbRest.Text = "*Restriction"
		'
		'LbRestno
		'
		Me.LbRestno.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.LbRestno.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LbRestno.Location = New System.Drawing.Point(112, 304)
		Me.LbRestno.Name = "LbRestno"
		Me.LbRestno.Size = New System.Drawing.Size(96, 16)
		Me.LbRestno.TabIndex = 15
		Me.LbRestno.Tag = "1037"
		'
		'LbRest
		'
		Me.LbRest.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.LbRest.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LbRest.Location = New System.Drawing.Point(8, 304)
		Me.LbRest.Name = "LbRest"
		Me.LbRest.Size = New System.Drawing.Size(96, 16)
		Me.LbRest.TabIndex = 14
		Me.LbRest.Tag = "2604"
		Me.LbRest.Text = "*Total Restrictions:"
		'
		'GrpBoxGrpKey
		'
		Me.GrpBoxGrpKey.Controls.Add(Me.GrpRestFlag)
		Me.GrpBoxGrpKey.Controls.Add(Me.KeyRestFlag)
		Me.GrpBoxGrpKey.Controls.Add(Me.Label7)
		Me.GrpBoxGrpKey.Controls.Add(Me.LvwGrpKey)
		Me.GrpBoxGrpKey.Controls.Add(Me.CmdRestRemove)
		Me.GrpBoxGrpKey.Controls.Add(Me.CmdRestAdd)
		Me.GrpBoxGrpKey.Controls.Add(Me.lbKeyGrpList)
		Me.GrpBoxGrpKey.Controls.Add(Me.Label8)
		Me.GrpBoxGrpKey.Controls.Add(Me.CombTZ)
		Me.GrpBoxGrpKey.Controls.Add(Me.Dow0)
		Me.GrpBoxGrpKey.Controls.Add(Me.Dow1)
		Me.GrpBoxGrpKey.Controls.Add(Me.Dow2)
		Me.GrpBoxGrpKey.Controls.Add(Me.Dow3)
		Me.GrpBoxGrpKey.Controls.Add(Me.Dow4)
		Me.GrpBoxGrpKey.Controls.Add(Me.Dow5)
		Me.GrpBoxGrpKey.Controls.Add(Me.Dow6)
		Me.GrpBoxGrpKey.Location = New System.Drawing.Point(344, 8)
		Me.GrpBoxGrpKey.Name = "GrpBoxGrpKey"
		Me.GrpBoxGrpKey.Size = New System.Drawing.Size(328, 296)
		Me.GrpBoxGrpKey.TabIndex = 9
		Me.GrpBoxGrpKey.TabStop = False
		'
		'GrpRestFlag
		'
		Me.GrpRestFlag.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.GrpRestFlag.Location = New System.Drawing.Point(160, 16)
		Me.GrpRestFlag.Name = "GrpRestFlag"
		Me.GrpRestFlag.Size = New System.Drawing.Size(120, 24)
		Me.GrpRestFlag.TabIndex = 19
		Me.GrpRestFlag.Tag = "1036"
		Me.GrpRestFlag.Text = "*Group Restriction"
		'
		'KeyRestFlag
		'
		Me.KeyRestFlag.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.KeyRestFlag.Location = New System.Drawing.Point(16, 16)
		Me.KeyRestFlag.Name = "KeyRestFlag"
		Me.KeyRestFlag.TabIndex = 18
		Me.KeyRestFlag.Tag = "1035"
		Me.KeyRestFlag.Text = "*Key Restriction"
		'
		'Label7
		'
		Me.Label7.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Label7.Location = New System.Drawing.Point(24, 248)
		Me.Label7.Name = "Label7"
		Me.Label7.Size = New System.Drawing.Size(128, 16)
		Me.Label7.TabIndex = 17
		Me.Label7.Tag = "1039"
		Me.Label7.Text = "*Day of the Week"
		'
		'LvwGrpKey
		'
		Me.LvwGrpKey.CheckBoxes = True
		Me.LvwGrpKey.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colKeyGrpNumber, Me.colKeyGrpName})
		Me.LvwGrpKey.FullRowSelect = True
		Me.LvwGrpKey.GridLines = True
		Me.LvwGrpKey.Location = New System.Drawing.Point(88, 64)
		Me.LvwGrpKey.MultiSelect = False
		Me.LvwGrpKey.Name = "LvwGrpKey"
		Me.LvwGrpKey.Size = New System.Drawing.Size(216, 144)
		Me.LvwGrpKey.TabIndex = 16
		Me.LvwGrpKey.View = System.Windows.Forms.View.Details
		'
		'colKeyGrpNumber
		'
		Me.colKeyGrpNumber.Text = "*No"
		'
		'colKeyGrpName
		'
		Me.colKeyGrpName.Text = "*Name"
		Me.colKeyGrpName.Width = 150
		'
		'CmdRestRemove
		'
		Me.CmdRestRemove.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.CmdRestRemove.Location = New System.Drawing.Point(8, 136)
		Me.CmdRestRemove.Name = "CmdRestRemove"
		Me.CmdRestRemove.Size = New System.Drawing.Size(56, 32)
		Me.CmdRestRemove.TabIndex = 15
		Me.CmdRestRemove.Text = ">"
		'
		'CmdRestAdd
		'
		Me.CmdRestAdd.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.CmdRestAdd.Location = New System.Drawing.Point(8, 96)
		Me.CmdRestAdd.Name = "CmdRestAdd"
		Me.CmdRestAdd.Size = New System.Drawing.Size(56, 32)
		Me.CmdRestAdd.TabIndex = 14
		Me.CmdRestAdd.Text = "<"
		'
		'lbKeyGrpList
		'
		Me.lbKeyGrpList.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.lbKeyGrpList.Location = New System.Drawing.Point(104, 40)
		Me.lbKeyGrpList.Name = "lbKeyGrpList"
		Me.lbKeyGrpList.Size = New System.Drawing.Size(136, 16)
		Me.lbKeyGrpList.TabIndex = 13
		Me.lbKeyGrpList.Tag = "1037"
		Me.lbKeyGrpList.Text = "*Available Key/Group List"
		'
		'Label8
		'
		Me.Label8.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Label8.Location = New System.Drawing.Point(24, 224)
		Me.Label8.Name = "Label8"
		Me.Label8.Size = New System.Drawing.Size(128, 16)
		Me.Label8.TabIndex = 10
		Me.Label8.Tag = "1038"
		Me.Label8.Text = "*Available Time Zone List"
		'
		'CombTZ
		'
		Me.CombTZ.Location = New System.Drawing.Point(160, 224)
		Me.CombTZ.Name = "CombTZ"
		Me.CombTZ.Size = New System.Drawing.Size(144, 21)
		Me.CombTZ.TabIndex = 9
		'
		'Dow0
		'
		Me.Dow0.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Dow0.Location = New System.Drawing.Point(264, 264)
		Me.Dow0.Name = "Dow0"
		Me.Dow0.Size = New System.Drawing.Size(32, 24)
		Me.Dow0.TabIndex = 6
		Me.Dow0.Tag = "1046"
		Me.Dow0.Text = "*S"
		'
		'Dow1
		'
		Me.Dow1.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Dow1.Location = New System.Drawing.Point(224, 264)
		Me.Dow1.Name = "Dow1"
		Me.Dow1.Size = New System.Drawing.Size(32, 24)
		Me.Dow1.TabIndex = 5
		Me.Dow1.Tag = "1045"
		Me.Dow1.Text = "*F"
		'
		'Dow2
		'
		Me.Dow2.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Dow2.Location = New System.Drawing.Point(184, 264)
		Me.Dow2.Name = "Dow2"
		Me.Dow2.Size = New System.Drawing.Size(32, 24)
		Me.Dow2.TabIndex = 4
		Me.Dow2.Tag = "1044"
		Me.Dow2.Text = "*T"
		'
		'Dow3
		'
		Me.Dow3.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Dow3.Location = New System.Drawing.Point(144, 264)
		Me.Dow3.Name = "Dow3"
		Me.Dow3.Size = New System.Drawing.Size(32, 24)
		Me.Dow3.TabIndex = 3
		Me.Dow3.Tag = "1043"
		Me.Dow3.Text = "*W"
		'
		'Dow4
		'
		Me.Dow4.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Dow4.Location = New System.Drawing.Point(104, 264)
		Me.Dow4.Name = "Dow4"
		Me.Dow4.Size = New System.Drawing.Size(32, 24)
		Me.Dow4.TabIndex = 2
		Me.Dow4.Tag = "1042"
		Me.Dow4.Text = "*T"
		'
		'Dow5
		'
		Me.Dow5.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Dow5.Location = New System.Drawing.Point(64, 264)
		Me.Dow5.Name = "Dow5"
		Me.Dow5.Size = New System.Drawing.Size(32, 24)
		Me.Dow5.TabIndex = 1
		Me.Dow5.Tag = "1041"
		Me.Dow5.Text = "*M"
		'
		'Dow6
		'
		Me.Dow6.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Dow6.Location = New System.Drawing.Point(24, 264)
		Me.Dow6.Name = "Dow6"
		Me.Dow6.Size = New System.Drawing.Size(32, 24)
		Me.Dow6.TabIndex = 0
		Me.Dow6.Tag = "1040"
		Me.Dow6.Text = "*S"
		'
		'lvwRest
		'
		Me.lvwRest.CheckBoxes = True
		Me.lvwRest.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colKeyGrpNo, Me.colName, Me.colEnableFlag, Me.CoTZno, Me.colDow, Me.colDOWS})
		Me.lvwRest.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lvwRest.FullRowSelect = True
		Me.lvwRest.GridLines = True
		Me.lvwRest.Location = New System.Drawing.Point(8, 8)
		Me.lvwRest.Name = "lvwRest"
		Me.lvwRest.Size = New System.Drawing.Size(328, 288)
		Me.lvwRest.TabIndex = 2
		Me.lvwRest.View = System.Windows.Forms.View.Details
		'
		'colKeyGrpNo
		'
		Me.colKeyGrpNo.Text = "*No"
		'
		'colName
		'
		Me.colName.Text = "*Name"
		Me.colName.Width = 120
		'
		'colEnableFlag
		'
		Me.colEnableFlag.Text = "*Key"
		Me.colEnableFlag.Width = 40
		'
		'CoTZno
		'
		Me.CoTZno.Text = "*TZ"
		Me.CoTZno.Width = 30
		'
		'colDow
		'
		Me.colDow.Width = 0
		'
		'colDOWS
		'
		Me.colDOWS.Text = "*DOW"
		Me.colDOWS.Width = 70
		'
		'tbBioInfo
		'
		Me.tbBioInfo.Controls.Add(Me.Edit_UserBioCmd)
		Me.tbBioInfo.Location = New System.Drawing.Point(4, 22)
		Me.tbBioInfo.Name = "tbBioInfo"
		Me.tbBioInfo.Size = New System.Drawing.Size(680, 326)
		Me.tbBioInfo.TabIndex = 2
		Me.tbBioInfo.Tag = "1055"
		Me.tbBioInfo.Text = "*Key-Pro To KW Biometric Access"
		'
		'Edit_UserBioCmd
		'
		Me.Edit_UserBioCmd.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Edit_UserBioCmd.Location = New System.Drawing.Point(8, 48)
		Me.Edit_UserBioCmd.Name = "Edit_UserBioCmd"
		Me.Edit_UserBioCmd.Size = New System.Drawing.Size(192, 32)
		Me.Edit_UserBioCmd.TabIndex = 34
		Me.Edit_UserBioCmd.Tag = "1074"
		Me.Edit_UserBioCmd.Text = "*Edit User Biometrics"
		'
		'tbinfo
		'
		Me.tbinfo.Controls.Add(Me.BtnInfoDel)
		Me.tbinfo.Controls.Add(Me.BtnInfoUpdate)
		Me.tbinfo.Controls.Add(Me.txtComment)
		Me.tbinfo.Controls.Add(Me.txt10)
		Me.tbinfo.Controls.Add(Me.txt9)
		Me.tbinfo.Controls.Add(Me.txt8)
		Me.tbinfo.Controls.Add(Me.txt7)
		Me.tbinfo.Controls.Add(Me.txt6)
		Me.tbinfo.Controls.Add(Me.txt5)
		Me.tbinfo.Controls.Add(Me.txt4)
		Me.tbinfo.Controls.Add(Me.txt3)
		Me.tbinfo.Controls.Add(Me.txt2)
		Me.tbinfo.Controls.Add(Me.txt1)
		Me.tbinfo.Controls.Add(Me.lbComment)
		Me.tbinfo.Controls.Add(Me.lbField10)
		Me.tbinfo.Controls.Add(Me.lbField9)
		Me.tbinfo.Controls.Add(Me.lbField8)
		Me.tbinfo.Controls.Add(Me.lbField7)
		Me.tbinfo.Controls.Add(Me.lbField6)
		Me.tbinfo.Controls.Add(Me.lbField5)
		Me.tbinfo.Controls.Add(Me.lbField4)
		Me.tbinfo.Controls.Add(Me.lbField3)
		Me.tbinfo.Controls.Add(Me.lbField2)
		Me.tbinfo.Controls.Add(Me.lbField1)
		Me.tbinfo.Location = New System.Drawing.Point(4, 22)
		Me.tbinfo.Name = "tbinfo"
		Me.tbinfo.Size = New System.Drawing.Size(680, 326)
		Me.tbinfo.TabIndex = 1
		Me.tbinfo.Tag = "1054"
		Me.tbinfo.Text = "*Personal Info"
		'
		'BtnInfoDel
		'
		Me.BtnInfoDel.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.BtnInfoDel.Location = New System.Drawing.Point(104, 248)
		Me.BtnInfoDel.Name = "BtnInfoDel"
		Me.BtnInfoDel.Size = New System.Drawing.Size(184, 24)
		Me.BtnInfoDel.TabIndex = 12
		Me.BtnInfoDel.Tag = "1072"
		Me.BtnInfoDel.Text = "*Delete User Info"
		'
		'BtnInfoUpdate
		'
		Me.BtnInfoUpdate.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.BtnInfoUpdate.Location = New System.Drawing.Point(464, 248)
		Me.BtnInfoUpdate.Name = "BtnInfoUpdate"
		Me.BtnInfoUpdate.Size = New System.Drawing.Size(192, 24)
		Me.BtnInfoUpdate.TabIndex = 13
		Me.BtnInfoUpdate.Tag = "1073"
		Me.BtnInfoUpdate.Text = "*Update Personal Info"
		'
		'txtComment
		'
		Me.txtComment.Location = New System.Drawing.Point(104, 184)
		Me.txtComment.Multiline = True
		Me.txtComment.Name = "txtComment"
		Me.txtComment.Size = New System.Drawing.Size(552, 56)
		Me.txtComment.TabIndex = 11
		Me.txtComment.Text = ""
		'
		'txt10
		'
		Me.txt10.Location = New System.Drawing.Point(416, 144)
		Me.txt10.MaxLength = 49
		Me.txt10.Name = "txt10"
		Me.txt10.Size = New System.Drawing.Size(232, 20)
		Me.txt10.TabIndex = 10
		Me.txt10.Text = ""
		'
		'txt9
		'
		Me.txt9.Location = New System.Drawing.Point(416, 112)
		Me.txt9.MaxLength = 49
		Me.txt9.Name = "txt9"
		Me.txt9.Size = New System.Drawing.Size(232, 20)
		Me.txt9.TabIndex = 9
		Me.txt9.Text = ""
		'
		'txt8
		'
		Me.txt8.Location = New System.Drawing.Point(416, 80)
		Me.txt8.MaxLength = 49
		Me.txt8.Name = "txt8"
		Me.txt8.Size = New System.Drawing.Size(232, 20)
		Me.txt8.TabIndex = 8
		Me.txt8.Text = ""
		'
		'txt7
		'
		Me.txt7.Location = New System.Drawing.Point(416, 48)
		Me.txt7.MaxLength = 49
		Me.txt7.Name = "txt7"
		Me.txt7.Size = New System.Drawing.Size(232, 20)
		Me.txt7.TabIndex = 7
		Me.txt7.Text = ""
		'
		'txt6
		'
		Me.txt6.Location = New System.Drawing.Point(416, 16)
		Me.txt6.MaxLength = 49
		Me.txt6.Name = "txt6"
		Me.txt6.Size = New System.Drawing.Size(232, 20)
		Me.txt6.TabIndex = 6
		Me.txt6.Text = ""
		'
		'txt5
		'
		Me.txt5.Location = New System.Drawing.Point(104, 144)
		Me.txt5.MaxLength = 49
		Me.txt5.Name = "txt5"
		Me.txt5.Size = New System.Drawing.Size(216, 20)
		Me.txt5.TabIndex = 5
		Me.txt5.Text = ""
		'
		'txt4
		'
		Me.txt4.Location = New System.Drawing.Point(104, 112)
		Me.txt4.MaxLength = 49
		Me.txt4.Name = "txt4"
		Me.txt4.Size = New System.Drawing.Size(216, 20)
		Me.txt4.TabIndex = 4
		Me.txt4.Text = ""
		'
		'txt3
		'
		Me.txt3.Location = New System.Drawing.Point(104, 80)
		Me.txt3.MaxLength = 49
		Me.txt3.Name = "txt3"
		Me.txt3.Size = New System.Drawing.Size(216, 20)
		Me.txt3.TabIndex = 3
		Me.txt3.Text = ""
		'
		'txt2
		'
		Me.txt2.Location = New System.Drawing.Point(104, 48)
		Me.txt2.MaxLength = 49
		Me.txt2.Name = "txt2"
		Me.txt2.Size = New System.Drawing.Size(216, 20)
		Me.txt2.TabIndex = 2
		Me.txt2.Text = ""
		'
		'txt1
		'
		Me.txt1.Location = New System.Drawing.Point(104, 16)
		Me.txt1.MaxLength = 49
		Me.txt1.Name = "txt1"
		Me.txt1.Size = New System.Drawing.Size(216, 20)
		Me.txt1.TabIndex = 1
		Me.txt1.Text = ""
		'
		'lbComment
		'
		Me.lbComment.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.lbComment.Location = New System.Drawing.Point(16, 184)
		Me.lbComment.Name = "lbComment"
		Me.lbComment.Size = New System.Drawing.Size(72, 24)
		Me.lbComment.TabIndex = 10
		Me.lbComment.Tag = "1066"
		Me.lbComment.Text = "*Comment"
		'
		'lbField10
		'
		Me.lbField10.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.lbField10.Location = New System.Drawing.Point(344, 144)
		Me.lbField10.Name = "lbField10"
		Me.lbField10.Size = New System.Drawing.Size(48, 24)
		Me.lbField10.TabIndex = 9
		Me.lbField10.Tag = "1071"
		Me.lbField10.Text = "*Country"
		'
		'lbField9
		'
		Me.lbField9.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.lbField9.Location = New System.Drawing.Point(344, 112)
		Me.lbField9.Name = "lbField9"
		Me.lbField9.Size = New System.Drawing.Size(32, 24)
		Me.lbField9.TabIndex = 8
		Me.lbField9.Tag = "1070"
		Me.lbField9.Text = "*Zip"
		'
		'lbField8
		'
		Me.lbField8.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.lbField8.Location = New System.Drawing.Point(344, 80)
		Me.lbField8.Name = "lbField8"
		Me.lbField8.Size = New System.Drawing.Size(40, 24)
		Me.lbField8.TabIndex = 7
		Me.lbField8.Tag = "1069"
		Me.lbField8.Text = "*State"
		'
		'lbField7
		'
		Me.lbField7.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.lbField7.Location = New System.Drawing.Point(344, 48)
		Me.lbField7.Name = "lbField7"
		Me.lbField7.Size = New System.Drawing.Size(56, 24)
		Me.lbField7.TabIndex = 6
		Me.lbField7.Tag = "1068"
		Me.lbField7.Text = "*City"
		'
		'lbField6
		'
		Me.lbField6.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.lbField6.Location = New System.Drawing.Point(344, 16)
		Me.lbField6.Name = "lbField6"
		Me.lbField6.Size = New System.Drawing.Size(56, 24)
		Me.lbField6.TabIndex = 5
		Me.lbField6.Tag = "1067"
		Me.lbField6.Text = "*Address"
		'
		'lbField5
		'
		Me.lbField5.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.lbField5.Location = New System.Drawing.Point(16, 144)
		Me.lbField5.Name = "lbField5"
		Me.lbField5.Size = New System.Drawing.Size(72, 24)
		Me.lbField5.TabIndex = 4
		Me.lbField5.Tag = "1065"
		Me.lbField5.Text = "*Email"
		'
		'lbField4
		'
		Me.lbField4.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.lbField4.Location = New System.Drawing.Point(16, 112)
		Me.lbField4.Name = "lbField4"
		Me.lbField4.Size = New System.Drawing.Size(56, 24)
		Me.lbField4.TabIndex = 3
		Me.lbField4.Tag = "1064"
		Me.lbField4.Text = "*Phone-2"
		'
		'lbField3
		'
		Me.lbField3.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.lbField3.Location = New System.Drawing.Point(16, 80)
		Me.lbField3.Name = "lbField3"
		Me.lbField3.Size = New System.Drawing.Size(72, 24)
		Me.lbField3.TabIndex = 2
		Me.lbField3.Tag = "1063"
		Me.lbField3.Text = "*Phone-1"
		'
		'lbField2
		'
		Me.lbField2.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.lbField2.Location = New System.Drawing.Point(16, 48)
		Me.lbField2.Name = "lbField2"
		Me.lbField2.Size = New System.Drawing.Size(48, 24)
		Me.lbField2.TabIndex = 1
		Me.lbField2.Tag = "1062"
		Me.lbField2.Text = "*Title"
		'
		'lbField1
		'
		Me.lbField1.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.lbField1.Location = New System.Drawing.Point(16, 16)
		Me.lbField1.Name = "lbField1"
		Me.lbField1.Size = New System.Drawing.Size(72, 24)
		Me.lbField1.TabIndex = 0
		Me.lbField1.Tag = "1061"
		Me.lbField1.Text = "*Empolyee ID"
		'
		'tbCardInfo
		'
		Me.tbCardInfo.Controls.Add(Me.SixtyFourBit_GB)
		Me.tbCardInfo.Controls.Add(Me.CardImport_GB)
		Me.tbCardInfo.Controls.Add(Me.CardInfoUpdate_cmd)
		Me.tbCardInfo.Controls.Add(Me.CardTypeCombo)
		Me.tbCardInfo.Controls.Add(Me.Label11)
		Me.tbCardInfo.Location = New System.Drawing.Point(4, 22)
		Me.tbCardInfo.Name = "tbCardInfo"
		Me.tbCardInfo.Size = New System.Drawing.Size(680, 326)
		Me.tbCardInfo.TabIndex = 3
		Me.tbCardInfo.Tag = "3200"
		Me.tbCardInfo.Text = "*Card Reader Import"
		'
		'SixtyFourBit_GB
		'
		Me.SixtyFourBit_GB.Controls.Add(Me.Label14)
		Me.SixtyFourBit_GB.Controls.Add(Me.CD_0)
		Me.SixtyFourBit_GB.Controls.Add(Me.CD_1)
		Me.SixtyFourBit_GB.Controls.Add(Me.CD_2)
		Me.SixtyFourBit_GB.Controls.Add(Me.CD_3)
		Me.SixtyFourBit_GB.Controls.Add(Me.CD_4)
		Me.SixtyFourBit_GB.Controls.Add(Me.CD_5)
		Me.SixtyFourBit_GB.Controls.Add(Me.CD_7)
		Me.SixtyFourBit_GB.Controls.Add(Me.Label12)
		Me.SixtyFourBit_GB.Controls.Add(Me.CD_6)
		Me.SixtyFourBit_GB.Controls.Add(Me.Label13)
		Me.SixtyFourBit_GB.Location = New System.Drawing.Point(32, 88)
		Me.SixtyFourBit_GB.Name = "SixtyFourBit_GB"
		Me.SixtyFourBit_GB.Size = New System.Drawing.Size(384, 112)
		Me.SixtyFourBit_GB.TabIndex = 17
		Me.SixtyFourBit_GB.TabStop = False
		'
		'Label14
		'
		Me.Label14.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label14.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label14.Location = New System.Drawing.Point(72, 16)
		Me.Label14.Name = "Label14"
		Me.Label14.Size = New System.Drawing.Size(240, 24)
		Me.Label14.TabIndex = 26
		Me.Label14.Tag = "3203"
		Me.Label14.Text = "Hexadecimal  data Only"
		Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'CD_0
		'
		Me.CD_0.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CD_0.Location = New System.Drawing.Point(344, 72)
		Me.CD_0.Name = "CD_0"
		Me.CD_0.Size = New System.Drawing.Size(32, 22)
		Me.CD_0.TabIndex = 25
		Me.CD_0.Text = ""
		Me.CD_0.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'CD_1
		'
		Me.CD_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CD_1.Location = New System.Drawing.Point(296, 72)
		Me.CD_1.MaxLength = 2
		Me.CD_1.Name = "CD_1"
		Me.CD_1.Size = New System.Drawing.Size(32, 22)
		Me.CD_1.TabIndex = 24
		Me.CD_1.Text = ""
		Me.CD_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'CD_2
		'
		Me.CD_2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CD_2.Location = New System.Drawing.Point(248, 72)
		Me.CD_2.MaxLength = 2
		Me.CD_2.Name = "CD_2"
		Me.CD_2.Size = New System.Drawing.Size(32, 22)
		Me.CD_2.TabIndex = 23
		Me.CD_2.Text = ""
		Me.CD_2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'CD_3
		'
		Me.CD_3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CD_3.Location = New System.Drawing.Point(200, 72)
		Me.CD_3.MaxLength = 2
		Me.CD_3.Name = "CD_3"
		Me.CD_3.Size = New System.Drawing.Size(32, 22)
		Me.CD_3.TabIndex = 22
		Me.CD_3.Text = ""
		Me.CD_3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'CD_4
		'
		Me.CD_4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CD_4.Location = New System.Drawing.Point(152, 72)
		Me.CD_4.MaxLength = 2
		Me.CD_4.Name = "CD_4"
		Me.CD_4.Size = New System.Drawing.Size(32, 22)
		Me.CD_4.TabIndex = 21
		Me.CD_4.Text = ""
		Me.CD_4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'CD_5
		'
		Me.CD_5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CD_5.Location = New System.Drawing.Point(104, 72)
		Me.CD_5.MaxLength = 2
		Me.CD_5.Name = "CD_5"
		Me.CD_5.Size = New System.Drawing.Size(32, 22)
		Me.CD_5.TabIndex = 20
		Me.CD_5.Text = ""
		Me.CD_5.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'CD_7
		'
		Me.CD_7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CD_7.Location = New System.Drawing.Point(8, 72)
		Me.CD_7.MaxLength = 2
		Me.CD_7.Name = "CD_7"
		Me.CD_7.Size = New System.Drawing.Size(32, 22)
		Me.CD_7.TabIndex = 19
		Me.CD_7.Text = ""
		Me.CD_7.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'Label12
		'
		Me.Label12.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label12.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Label12.Location = New System.Drawing.Point(8, 32)
		Me.Label12.Name = "Label12"
		Me.Label12.Size = New System.Drawing.Size(32, 24)
		Me.Label12.TabIndex = 18
		Me.Label12.Tag = "3202"
		Me.Label12.Text = "*LSB"
		Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'CD_6
		'
		Me.CD_6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CD_6.Location = New System.Drawing.Point(56, 72)
		Me.CD_6.MaxLength = 2
		Me.CD_6.Name = "CD_6"
		Me.CD_6.Size = New System.Drawing.Size(32, 22)
		Me.CD_6.TabIndex = 17
		Me.CD_6.Text = ""
		Me.CD_6.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'Label13
		'
		Me.Label13.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label13.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Label13.Location = New System.Drawing.Point(344, 32)
		Me.Label13.Name = "Label13"
		Me.Label13.Size = New System.Drawing.Size(32, 24)
		Me.Label13.TabIndex = 16
		Me.Label13.Tag = "3203"
		Me.Label13.Text = "*MSB"
		Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'CardImport_GB
		'
		Me.CardImport_GB.Controls.Add(Me.FC_txt)
		Me.CardImport_GB.Controls.Add(Me.FC_lbl)
		Me.CardImport_GB.Controls.Add(Me.CardID_txt)
		Me.CardImport_GB.Controls.Add(Me.CardID_lbl)
		Me.CardImport_GB.Location = New System.Drawing.Point(32, 88)
		Me.CardImport_GB.Name = "CardImport_GB"
		Me.CardImport_GB.Size = New System.Drawing.Size(384, 112)
		Me.CardImport_GB.TabIndex = 16
		Me.CardImport_GB.TabStop = False
		'
		'FC_txt
		'
		Me.FC_txt.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FC_txt.Location = New System.Drawing.Point(16, 72)
		Me.FC_txt.Name = "FC_txt"
		Me.FC_txt.Size = New System.Drawing.Size(120, 22)
		Me.FC_txt.TabIndex = 19
		Me.FC_txt.Text = ""
		Me.FC_txt.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'FC_lbl
		'
		Me.FC_lbl.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.FC_lbl.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.FC_lbl.Location = New System.Drawing.Point(16, 32)
		Me.FC_lbl.Name = "FC_lbl"
		Me.FC_lbl.Size = New System.Drawing.Size(120, 24)
		Me.FC_lbl.TabIndex = 18
		Me.FC_lbl.Tag = "3202"
		Me.FC_lbl.Text = "*Facility Code"
		Me.FC_lbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'CardID_txt
		'
		Me.CardID_txt.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CardID_txt.Location = New System.Drawing.Point(152, 72)
		Me.CardID_txt.Name = "CardID_txt"
		Me.CardID_txt.Size = New System.Drawing.Size(216, 22)
		Me.CardID_txt.TabIndex = 17
		Me.CardID_txt.Text = ""
		Me.CardID_txt.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'CardID_lbl
		'
		Me.CardID_lbl.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.CardID_lbl.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.CardID_lbl.Location = New System.Drawing.Point(152, 32)
		Me.CardID_lbl.Name = "CardID_lbl"
		Me.CardID_lbl.Size = New System.Drawing.Size(216, 24)
		Me.CardID_lbl.TabIndex = 16
		Me.CardID_lbl.Tag = "3203"
		Me.CardID_lbl.Text = "*Card Number"
		Me.CardID_lbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'CardInfoUpdate_cmd
		'
		Me.CardInfoUpdate_cmd.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.CardInfoUpdate_cmd.Location = New System.Drawing.Point(32, 216)
		Me.CardInfoUpdate_cmd.Name = "CardInfoUpdate_cmd"
		Me.CardInfoUpdate_cmd.Size = New System.Drawing.Size(384, 40)
		Me.CardInfoUpdate_cmd.TabIndex = 13
		Me.CardInfoUpdate_cmd.Tag = "3204"
		Me.CardInfoUpdate_cmd.Text = "*Save Card Information"
		'
		'CardTypeCombo
		'
		Me.CardTypeCombo.Location = New System.Drawing.Point(32, 48)
		Me.CardTypeCombo.Name = "CardTypeCombo"
		Me.CardTypeCombo.Size = New System.Drawing.Size(200, 21)
		Me.CardTypeCombo.TabIndex = 10
		'
		'Label11
		'
		Me.Label11.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label11.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Label11.Location = New System.Drawing.Point(32, 24)
		Me.Label11.Name = "Label11"
		Me.Label11.Size = New System.Drawing.Size(200, 24)
		Me.Label11.TabIndex = 9
		Me.Label11.Tag = "3201"
		Me.Label11.Text = "*Select Card Data Type"
		Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'CmdUpdate
		'
		Me.CmdUpdate.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.CmdUpdate.Location = New System.Drawing.Point(640, 464)
		Me.CmdUpdate.Name = "CmdUpdate"
		Me.CmdUpdate.Size = New System.Drawing.Size(168, 48)
		Me.CmdUpdate.TabIndex = 8
		Me.CmdUpdate.Tag = "1052"
		Me.CmdUpdate.Text = "*Update"
		'
		'ckstartTime
		'
		Me.ckstartTime.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.ckstartTime.Location = New System.Drawing.Point(192, 432)
		Me.ckstartTime.Name = "ckstartTime"
		Me.ckstartTime.Size = New System.Drawing.Size(336, 16)
		Me.ckstartTime.TabIndex = 21
		Me.ckstartTime.Tag = "1047"
		Me.ckstartTime.Text = "*Enable auto Activation/De-Activation"
		'
		'GrpBoxStart
		'
		Me.GrpBoxStart.Controls.Add(Me.Label9)
		Me.GrpBoxStart.Controls.Add(Me.Label10)
		Me.GrpBoxStart.Controls.Add(Me.DTEnd)
		Me.GrpBoxStart.Controls.Add(Me.DTStart)
		Me.GrpBoxStart.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.GrpBoxStart.Location = New System.Drawing.Point(184, 448)
		Me.GrpBoxStart.Name = "GrpBoxStart"
		Me.GrpBoxStart.Size = New System.Drawing.Size(344, 64)
		Me.GrpBoxStart.TabIndex = 24
		Me.GrpBoxStart.TabStop = False
		'
		'Label9
		'
		Me.Label9.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Label9.Location = New System.Drawing.Point(32, 16)
		Me.Label9.Name = "Label9"
		Me.Label9.Size = New System.Drawing.Size(112, 16)
		Me.Label9.TabIndex = 27
		Me.Label9.Tag = "1049"
		Me.Label9.Text = "*Start date:"
		'
		'Label10
		'
		Me.Label10.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Label10.Location = New System.Drawing.Point(216, 16)
		Me.Label10.Name = "Label10"
		Me.Label10.Size = New System.Drawing.Size(112, 16)
		Me.Label10.TabIndex = 26
		Me.Label10.Tag = "1050"
		Me.Label10.Text = "*End date:"
		'
		'DTEnd
		'
		Me.DTEnd.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
		Me.DTEnd.Location = New System.Drawing.Point(216, 32)
		Me.DTEnd.Name = "DTEnd"
		Me.DTEnd.Size = New System.Drawing.Size(112, 20)
		Me.DTEnd.TabIndex = 24
		Me.DTEnd.Value = New Date(2003, 11, 23, 0, 0, 0, 0)
		'
		'DTStart
		'
		Me.DTStart.CustomFormat = ""
		Me.DTStart.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
		Me.DTStart.Location = New System.Drawing.Point(32, 32)
		Me.DTStart.Name = "DTStart"
		Me.DTStart.Size = New System.Drawing.Size(120, 20)
		Me.DTStart.TabIndex = 23
		Me.DTStart.Value = New Date(2003, 11, 23, 0, 0, 0, 0)
		'
		'BtnDel
		'
		Me.BtnDel.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.BtnDel.Location = New System.Drawing.Point(544, 464)
		Me.BtnDel.Name = "BtnDel"
		Me.BtnDel.Size = New System.Drawing.Size(80, 48)
		Me.BtnDel.TabIndex = 14
		Me.BtnDel.Tag = "1051"
		Me.BtnDel.Text = "*Delete"
		'
		'GroupBox1
		'
		Me.GroupBox1.Controls.Add(Me.MultiKey_Combo)
		Me.GroupBox1.Controls.Add(Me.ckRest)
		Me.GroupBox1.Controls.Add(Me.ckInstant)
		Me.GroupBox1.Controls.Add(Me.ckEmerg)
		Me.GroupBox1.Controls.Add(Me.ckOneTime)
		Me.GroupBox1.Controls.Add(Me.CkMultiKey)
		Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.GroupBox1.Location = New System.Drawing.Point(8, 72)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(120, 216)
		Me.GroupBox1.TabIndex = 7
		Me.GroupBox1.TabStop = False
		'
		'MultiKey_Combo
		'
		Me.MultiKey_Combo.Location = New System.Drawing.Point(8, 72)
		Me.MultiKey_Combo.Name = "MultiKey_Combo"
		Me.MultiKey_Combo.Size = New System.Drawing.Size(104, 21)
		Me.MultiKey_Combo.TabIndex = 6
		'
		'ckRest
		'
		Me.ckRest.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.ckRest.Location = New System.Drawing.Point(8, 16)
		Me.ckRest.Name = "ckRest"
		Me.ckRest.TabIndex = 1
		Me.ckRest.Tag = "1027"
		Me.ckRest.Text = "*Key Restriction "
		'
		'ckInstant
		'
		Me.ckInstant.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.ckInstant.Location = New System.Drawing.Point(8, 176)
		Me.ckInstant.Name = "ckInstant"
		Me.ckInstant.TabIndex = 5
		Me.ckInstant.Tag = "1031"
		Me.ckInstant.Text = "*Instant Release"
		'
		'ckEmerg
		'
		Me.ckEmerg.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.ckEmerg.Location = New System.Drawing.Point(8, 144)
		Me.ckEmerg.Name = "ckEmerg"
		Me.ckEmerg.TabIndex = 4
		Me.ckEmerg.Tag = "1030"
		Me.ckEmerg.Text = "*Emerg Release"
		'
		'ckOneTime
		'
		Me.ckOneTime.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.ckOneTime.Location = New System.Drawing.Point(8, 112)
		Me.ckOneTime.Name = "ckOneTime"
		Me.ckOneTime.TabIndex = 3
		Me.ckOneTime.Tag = "1029"
		Me.ckOneTime.Text = "*One Time "
		'
		'CkMultiKey
		'
		Me.CkMultiKey.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.CkMultiKey.Location = New System.Drawing.Point(8, 48)
		Me.CkMultiKey.Name = "CkMultiKey"
		Me.CkMultiKey.TabIndex = 2
		Me.CkMultiKey.Tag = "1028"
		Me.CkMultiKey.Text = "*Multi Key"
		'
		'txtDeptID
		'
		Me.txtDeptID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.txtDeptID.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15"})
		Me.txtDeptID.Location = New System.Drawing.Point(568, 40)
		Me.txtDeptID.Name = "txtDeptID"
		Me.txtDeptID.Size = New System.Drawing.Size(112, 21)
		Me.txtDeptID.TabIndex = 6
		'
		'MultipleKW_UpdateCb
		'
		Me.MultipleKW_UpdateCb.Location = New System.Drawing.Point(544, 432)
		Me.MultipleKW_UpdateCb.Name = "MultipleKW_UpdateCb"
		Me.MultipleKW_UpdateCb.Size = New System.Drawing.Size(264, 16)
		Me.MultipleKW_UpdateCb.TabIndex = 29
		Me.MultipleKW_UpdateCb.Tag = "1048"
		Me.MultipleKW_UpdateCb.Text = "*Update multiple KWs"
		'
		'GroupBox2
		'
		Me.GroupBox2.Controls.Add(Me.ckPCBioAcc)
		Me.GroupBox2.Controls.Add(Me.ckBioAcc)
		Me.GroupBox2.Controls.Add(Me.ckCardAcc)
		Me.GroupBox2.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.GroupBox2.Location = New System.Drawing.Point(8, 288)
		Me.GroupBox2.Name = "GroupBox2"
		Me.GroupBox2.Size = New System.Drawing.Size(120, 136)
		Me.GroupBox2.TabIndex = 31
		Me.GroupBox2.TabStop = False
		'
		'ckPCBioAcc
		'
		Me.ckPCBioAcc.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.ckPCBioAcc.Location = New System.Drawing.Point(8, 96)
		Me.ckPCBioAcc.Name = "ckPCBioAcc"
		Me.ckPCBioAcc.TabIndex = 12
		Me.ckPCBioAcc.Tag = "1034"
		Me.ckPCBioAcc.Text = "*PC Biometric Access"
		'
		'ckBioAcc
		'
		Me.ckBioAcc.Enabled = False
		Me.ckBioAcc.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.ckBioAcc.Location = New System.Drawing.Point(8, 56)
		Me.ckBioAcc.Name = "ckBioAcc"
		Me.ckBioAcc.TabIndex = 13
		Me.ckBioAcc.Tag = "1033"
		Me.ckBioAcc.Text = "*KW Biometric Access"
		'
		'ckCardAcc
		'
		Me.ckCardAcc.Enabled = False
		Me.ckCardAcc.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.ckCardAcc.Location = New System.Drawing.Point(8, 20)
		Me.ckCardAcc.Name = "ckCardAcc"
		Me.ckCardAcc.TabIndex = 11
		Me.ckCardAcc.Tag = "1032"
		Me.ckCardAcc.Text = "*Card Access"
		'
		'GroupBox3
		'
		Me.GroupBox3.Controls.Add(Me.CkKeyPaddisable)
		Me.GroupBox3.Controls.Add(Me.CkUserdisable)
		Me.GroupBox3.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.GroupBox3.Location = New System.Drawing.Point(8, 432)
		Me.GroupBox3.Name = "GroupBox3"
		Me.GroupBox3.Size = New System.Drawing.Size(160, 88)
		Me.GroupBox3.TabIndex = 32
		Me.GroupBox3.TabStop = False
		'
		'CkKeyPaddisable
		'
		Me.CkKeyPaddisable.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.CkKeyPaddisable.Location = New System.Drawing.Point(8, 48)
		Me.CkKeyPaddisable.Name = "CkKeyPaddisable"
		Me.CkKeyPaddisable.Size = New System.Drawing.Size(136, 24)
		Me.CkKeyPaddisable.TabIndex = 36
		Me.CkKeyPaddisable.Tag = "2603"
		Me.CkKeyPaddisable.Text = "*Key Pad Logon Disable"
		'
		'CkUserdisable
		'
		Me.CkUserdisable.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.CkUserdisable.Location = New System.Drawing.Point(8, 16)
		Me.CkUserdisable.Name = "CkUserdisable"
		Me.CkUserdisable.Size = New System.Drawing.Size(144, 24)
		Me.CkUserdisable.TabIndex = 35
		Me.CkUserdisable.Tag = "2602"
		Me.CkUserdisable.Text = "*User Disable"
		'
		'frmDBUserInt
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(824, 530)
		Me.Controls.Add(Me.GroupBox3)
		Me.Controls.Add(Me.GroupBox2)
		Me.Controls.Add(Me.MultipleKW_UpdateCb)
		Me.Controls.Add(Me.txtDeptID)
		Me.Controls.Add(Me.GroupBox1)
		Me.Controls.Add(Me.BtnDel)
		Me.Controls.Add(Me.GrpBoxStart)
		Me.Controls.Add(Me.ckstartTime)
		Me.Controls.Add(Me.CmdUpdate)
		Me.Controls.Add(Me.UserTab)
		Me.Controls.Add(Me.txtPIN)
		Me.Controls.Add(Me.txtLastName)
		Me.Controls.Add(Me.txtFName)
		Me.Controls.Add(Me.txtUserID)
		Me.Controls.Add(Me.CmbUserLevel)
		Me.Controls.Add(Me.Label6)
		Me.Controls.Add(Me.Label5)
		Me.Controls.Add(Me.Label4)
		Me.Controls.Add(Me.Label3)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.Label1)
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.MaximizeBox = False
		Me.Name = "frmDBUserInt"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Tag = "1020"
		Me.Text = "*KW User Edit"
		Me.UserTab.ResumeLayout(False)
		Me.tbRest.ResumeLayout(False)
		Me.GrpBoxGrpKey.ResumeLayout(False)
		Me.tbBioInfo.ResumeLayout(False)
		Me.tbinfo.ResumeLayout(False)
		Me.tbCardInfo.ResumeLayout(False)
		Me.SixtyFourBit_GB.ResumeLayout(False)
		Me.CardImport_GB.ResumeLayout(False)
		Me.GrpBoxStart.ResumeLayout(False)
		Me.GroupBox1.ResumeLayout(False)
		Me.GroupBox2.ResumeLayout(False)
		Me.GroupBox3.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
#End Region
End Class
