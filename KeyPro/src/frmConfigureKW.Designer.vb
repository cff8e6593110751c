Partial Class frmConfigureKW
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

	Friend WithEvents btnOK As System.Windows.Forms.Button
	Friend WithEvents btnCancel As System.Windows.Forms.Button
	Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
	Friend WithEvents tpgGeneral As System.Windows.Forms.TabPage
	Friend WithEvents SQL_ACCOUNT_gb As System.Windows.Forms.GroupBox
	Friend WithEvents SA_PW_txt As System.Windows.Forms.TextBox
	Friend WithEvents SA_Login_txt As System.Windows.Forms.TextBox
	Friend WithEvents Label4 As System.Windows.Forms.Label
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents ImportCmd As System.Windows.Forms.Button
	Friend WithEvents EnrollStationCB As System.Windows.Forms.CheckBox
	Friend WithEvents txtSerialNumber As System.Windows.Forms.TextBox
	Friend WithEvents SN_lbl As System.Windows.Forms.Label
	Friend WithEvents txtName As System.Windows.Forms.TextBox
	Friend WithEvents KWName_lbl As System.Windows.Forms.Label
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents tpgCommunication As System.Windows.Forms.TabPage
	Friend WithEvents Label7 As System.Windows.Forms.Label
	Friend WithEvents Label6 As System.Windows.Forms.Label
	Friend WithEvents Label5 As System.Windows.Forms.Label
	Friend WithEvents txtIPAddress4 As System.Windows.Forms.TextBox
	Friend WithEvents txtIPAddress3 As System.Windows.Forms.TextBox
	Friend WithEvents txtIPAddress2 As System.Windows.Forms.TextBox
	Friend WithEvents txtIPAddress1 As System.Windows.Forms.TextBox
	Friend WithEvents lblIPAddress As System.Windows.Forms.Label
	Friend WithEvents lblModemPort As System.Windows.Forms.Label
	Friend WithEvents txtModemPort As System.Windows.Forms.TextBox
	Friend WithEvents txtPhoneNumber As System.Windows.Forms.TextBox
	Friend WithEvents lblPhoneNumber As System.Windows.Forms.Label
	Friend WithEvents lblCommPort As System.Windows.Forms.Label
	Friend WithEvents txtCommPort As System.Windows.Forms.TextBox
	Friend WithEvents radNetwork As System.Windows.Forms.RadioButton
	Friend WithEvents radModem As System.Windows.Forms.RadioButton
	Friend WithEvents radDirect As System.Windows.Forms.RadioButton
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents tpgScheduler As System.Windows.Forms.TabPage
	Friend WithEvents Locked_CB As System.Windows.Forms.CheckBox
	Friend WithEvents grpTransactionScheduler As System.Windows.Forms.GroupBox
	Friend WithEvents lblDayOfMonth As System.Windows.Forms.Label
	Friend WithEvents ddwnDayOfMonth As System.Windows.Forms.ComboBox
	Friend WithEvents lblOnThe As System.Windows.Forms.Label
	Friend WithEvents lblMonthly As System.Windows.Forms.Label
	Friend WithEvents lblOn As System.Windows.Forms.Label
	Friend WithEvents ddwnDayofWeek As System.Windows.Forms.ComboBox
	Friend WithEvents lblWeekly As System.Windows.Forms.Label
	Friend WithEvents lblDaily As System.Windows.Forms.Label
	Friend WithEvents lblPeriodically As System.Windows.Forms.Label
	Friend WithEvents ddwnPeriod As System.Windows.Forms.ComboBox
	Friend WithEvents radMonthly As System.Windows.Forms.RadioButton
	Friend WithEvents radWeekly As System.Windows.Forms.RadioButton
	Friend WithEvents radDaily As System.Windows.Forms.RadioButton
	Friend WithEvents radPeriodically As System.Windows.Forms.RadioButton
	Friend WithEvents radRealtime As System.Windows.Forms.RadioButton
	Friend WithEvents dtpTime As System.Windows.Forms.DateTimePicker
	Friend WithEvents chkEnableTransactionScheduler As System.Windows.Forms.CheckBox
	Friend WithEvents lblHeader As System.Windows.Forms.Label
	Friend WithEvents Lock_lbl As System.Windows.Forms.Label
	Friend WithEvents tpgPE_Mail As System.Windows.Forms.TabPage
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents Label8 As System.Windows.Forms.Label
	Friend WithEvents SMTP_Mail_txt As System.Windows.Forms.TextBox
	Friend WithEvents EmailAlert_CB As System.Windows.Forms.CheckBox
	Friend WithEvents ConfigureEMail_Cmd As System.Windows.Forms.Button
	Friend WithEvents NewKW_Cmd As System.Windows.Forms.Button
	Friend WithEvents DelKW_Cmd As System.Windows.Forms.Button

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmConfigureKW))
		Me.btnOK = New System.Windows.Forms.Button
		Me.btnCancel = New System.Windows.Forms.Button
		Me.TabControl1 = New System.Windows.Forms.TabControl
		Me.tpgGeneral = New System.Windows.Forms.TabPage
		Me.SQL_ACCOUNT_gb = New System.Windows.Forms.GroupBox
		Me.SA_PW_txt = New System.Windows.Forms.TextBox
		Me.SA_Login_txt = New System.Windows.Forms.TextBox
		Me.Label4 = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me.ImportCmd = New System.Windows.Forms.Button
		Me.EnrollStationCB = New System.Windows.Forms.CheckBox
		Me.txtSerialNumber = New System.Windows.Forms.TextBox
		Me.SN_lbl = New System.Windows.Forms.Label
		Me.txtName = New System.Windows.Forms.TextBox
		Me.KWName_lbl = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.tpgCommunication = New System.Windows.Forms.TabPage
		Me.Label7 = New System.Windows.Forms.Label
		Me.Label6 = New System.Windows.Forms.Label
		Me.Label5 = New System.Windows.Forms.Label
		Me.txtIPAddress4 = New System.Windows.Forms.TextBox
		Me.txtIPAddress3 = New System.Windows.Forms.TextBox
		Me.txtIPAddress2 = New System.Windows.Forms.TextBox
		Me.txtIPAddress1 = New System.Windows.Forms.TextBox
		Me.lblIPAddress = New System.Windows.Forms.Label
		Me.lblModemPort = New System.Windows.Forms.Label
		Me.txtModemPort = New System.Windows.Forms.TextBox
		Me.txtPhoneNumber = New System.Windows.Forms.TextBox
		Me.lblPhoneNumber = New System.Windows.Forms.Label
		Me.lblCommPort = New System.Windows.Forms.Label
		Me.txtCommPort = New System.Windows.Forms.TextBox
		Me.radNetwork = New System.Windows.Forms.RadioButton
		Me.radModem = New System.Windows.Forms.RadioButton
		Me.radDirect = New System.Windows.Forms.RadioButton
		Me.Label2 = New System.Windows.Forms.Label
		Me.tpgScheduler = New System.Windows.Forms.TabPage
		Me.Locked_CB = New System.Windows.Forms.CheckBox
		Me.grpTransactionScheduler = New System.Windows.Forms.GroupBox
		Me.lblDayOfMonth = New System.Windows.Forms.Label
		Me.ddwnDayOfMonth = New System.Windows.Forms.ComboBox
		Me.lblOnThe = New System.Windows.Forms.Label
		Me.lblMonthly = New System.Windows.Forms.Label
		Me.lblOn = New System.Windows.Forms.Label
		Me.ddwnDayofWeek = New System.Windows.Forms.ComboBox
		Me.lblWeekly = New System.Windows.Forms.Label
		Me.lblDaily = New System.Windows.Forms.Label
		Me.lblPeriodically = New System.Windows.Forms.Label
		Me.ddwnPeriod = New System.Windows.Forms.ComboBox
		Me.radMonthly = New System.Windows.Forms.RadioButton
		Me.radWeekly = New System.Windows.Forms.RadioButton
		Me.radDaily = New System.Windows.Forms.RadioButton
		Me.radPeriodically = New System.Windows.Forms.RadioButton
		Me.radRealtime = New System.Windows.Forms.RadioButton
		Me.dtpTime = New System.Windows.Forms.DateTimePicker
		Me.chkEnableTransactionScheduler = New System.Windows.Forms.CheckBox
		Me.lblHeader = New System.Windows.Forms.Label
		Me.Lock_lbl = New System.Windows.Forms.Label
		Me.tpgPE_Mail = New System.Windows.Forms.TabPage
		Me.GroupBox1 = New System.Windows.Forms.GroupBox
		Me.Label8 = New System.Windows.Forms.Label
		Me.SMTP_Mail_txt = New System.Windows.Forms.TextBox
		Me.EmailAlert_CB = New System.Windows.Forms.CheckBox
		Me.ConfigureEMail_Cmd = New System.Windows.Forms.Button
		Me.NewKW_Cmd = New System.Windows.Forms.Button
		Me.DelKW_Cmd = New System.Windows.Forms.Button
		Me.TabControl1.SuspendLayout()
		Me.tpgGeneral.SuspendLayout()
		Me.SQL_ACCOUNT_gb.SuspendLayout()
		Me.tpgCommunication.SuspendLayout()
		Me.tpgScheduler.SuspendLayout()
		Me.grpTransactionScheduler.SuspendLayout()
		Me.tpgPE_Mail.SuspendLayout()
		Me.GroupBox1.SuspendLayout()
		Me.SuspendLayout()
		'
		'btnOK
		'
		Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.btnOK.Location = New System.Drawing.Point(280, 360)
		Me.btnOK.Name = "btnOK"
		Me.btnOK.Size = New System.Drawing.Size(80, 32)
		Me.btnOK.TabIndex = 0
		Me.btnOK.Tag = "0731"
		Me.btnOK.Text = "*OK"
		'
		'btnCancel
		'
		Me.btnCancel.CausesValidation = False
		Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.btnCancel.Location = New System.Drawing.Point(192, 360)
		Me.btnCancel.Name = "btnCancel"
		Me.btnCancel.Size = New System.Drawing.Size(80, 32)
		Me.btnCancel.TabIndex = 2
		Me.btnCancel.Tag = "0730"
		Me.btnCancel.Text = "*Cancel"
		'
		'TabControl1
		'
		Me.TabControl1.Controls.Add(Me.tpgGeneral)
		Me.TabControl1.Controls.Add(Me.tpgCommunication)
		Me.TabControl1.Controls.Add(Me.tpgScheduler)
		Me.TabControl1.Controls.Add(Me.tpgPE_Mail)
		Me.TabControl1.Location = New System.Drawing.Point(8, 8)
		Me.TabControl1.Name = "TabControl1"
		Me.TabControl1.SelectedIndex = 0
		Me.TabControl1.Size = New System.Drawing.Size(352, 336)
		Me.TabControl1.TabIndex = 3
		'
		'tpgGeneral
		'
		Me.tpgGeneral.Controls.Add(Me.SQL_ACCOUNT_gb)
		Me.tpgGeneral.Controls.Add(Me.ImportCmd)
		Me.tpgGeneral.Controls.Add(Me.EnrollStationCB)
		Me.tpgGeneral.Controls.Add(Me.txtSerialNumber)
		Me.tpgGeneral.Controls.Add(Me.SN_lbl)
		Me.tpgGeneral.Controls.Add(Me.txtName)
		Me.tpgGeneral.Controls.Add(Me.KWName_lbl)
		Me.tpgGeneral.Controls.Add(Me.Label1)
		Me.tpgGeneral.Location = New System.Drawing.Point(4, 22)
		Me.tpgGeneral.Name = "tpgGeneral"
		Me.tpgGeneral.Size = New System.Drawing.Size(344, 310)
		Me.tpgGeneral.TabIndex = 0
		Me.tpgGeneral.Tag = "0701"
		Me.tpgGeneral.Text = "*General"
		'
		'SQL_ACCOUNT_gb
		'
		Me.SQL_ACCOUNT_gb.Controls.Add(Me.SA_PW_txt)
		Me.SQL_ACCOUNT_gb.Controls.Add(Me.SA_Login_txt)
		Me.SQL_ACCOUNT_gb.Controls.Add(Me.Label4)
		Me.SQL_ACCOUNT_gb.Controls.Add(Me.Label3)
		Me.SQL_ACCOUNT_gb.Location = New System.Drawing.Point(16, 128)
		Me.SQL_ACCOUNT_gb.Name = "SQL_ACCOUNT_gb"
		Me.SQL_ACCOUNT_gb.Size = New System.Drawing.Size(312, 88)
		Me.SQL_ACCOUNT_gb.TabIndex = 11
		Me.SQL_ACCOUNT_gb.TabStop = False
		Me.SQL_ACCOUNT_gb.Text = " SQL KW Instance Login "
		'
		'SA_PW_txt
		'
		Me.SA_PW_txt.Location = New System.Drawing.Point(152, 40)
		Me.SA_PW_txt.MaxLength = 20
		Me.SA_PW_txt.Name = "SA_PW_txt"
		Me.SA_PW_txt.PasswordChar = Microsoft.VisualBasic.ChrW(42)
		Me.SA_PW_txt.Size = New System.Drawing.Size(112, 20)
		Me.SA_PW_txt.TabIndex = 10
		Me.SA_PW_txt.Text = ""
		'
		'SA_Login_txt
		'
		Me.SA_Login_txt.Location = New System.Drawing.Point(152, 16)
		Me.SA_Login_txt.MaxLength = 20
		Me.SA_Login_txt.Name = "SA_Login_txt"
		Me.SA_Login_txt.Size = New System.Drawing.Size(112, 20)
		Me.SA_Login_txt.TabIndex = 9
		Me.SA_Login_txt.Text = ""
		'
		'Label4
		'
		Me.Label4.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Label4.Location = New System.Drawing.Point(16, 48)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(120, 16)
		Me.Label4.TabIndex = 8
		Me.Label4.Tag = ""
		Me.Label4.Text = "Password"
		'
		'Label3
		'
		Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Label3.Location = New System.Drawing.Point(16, 24)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(120, 16)
		Me.Label3.TabIndex = 6
		Me.Label3.Tag = ""
		Me.Label3.Text = "Login"
		'
		'ImportCmd
		'
		Me.ImportCmd.Enabled = False
		Me.ImportCmd.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.ImportCmd.Location = New System.Drawing.Point(16, 272)
		Me.ImportCmd.Name = "ImportCmd"
		Me.ImportCmd.Size = New System.Drawing.Size(120, 24)
		Me.ImportCmd.TabIndex = 10
		Me.ImportCmd.Tag = "2515"
		Me.ImportCmd.Text = "*Import DB"
		Me.ImportCmd.Visible = False
		'
		'EnrollStationCB
		'
		Me.EnrollStationCB.Location = New System.Drawing.Point(16, 248)
		Me.EnrollStationCB.Name = "EnrollStationCB"
		Me.EnrollStationCB.Size = New System.Drawing.Size(264, 16)
		Me.EnrollStationCB.TabIndex = 9
		Me.EnrollStationCB.Tag = "0707"
		Me.EnrollStationCB.Text = "*Enrollment Station"
		'
		'txtSerialNumber
		'
		Me.txtSerialNumber.Location = New System.Drawing.Point(144, 88)
		Me.txtSerialNumber.MaxLength = 6
		Me.txtSerialNumber.Name = "txtSerialNumber"
		Me.txtSerialNumber.Size = New System.Drawing.Size(88, 20)
		Me.txtSerialNumber.TabIndex = 8
		Me.txtSerialNumber.Text = ""
		'
		'SN_lbl
		'
		Me.SN_lbl.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.SN_lbl.Location = New System.Drawing.Point(16, 96)
		Me.SN_lbl.Name = "SN_lbl"
		Me.SN_lbl.Size = New System.Drawing.Size(120, 16)
		Me.SN_lbl.TabIndex = 7
		Me.SN_lbl.Tag = "0706"
		Me.SN_lbl.Text = "*Serial Number:"
		'
		'txtName
		'
		Me.txtName.Enabled = False
		Me.txtName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtName.Location = New System.Drawing.Point(144, 60)
		Me.txtName.MaxLength = 20
		Me.txtName.Name = "txtName"
		Me.txtName.Size = New System.Drawing.Size(192, 20)
		Me.txtName.TabIndex = 6
		Me.txtName.Text = ""
		'
		'KWName_lbl
		'
		Me.KWName_lbl.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.KWName_lbl.Location = New System.Drawing.Point(16, 64)
		Me.KWName_lbl.Name = "KWName_lbl"
		Me.KWName_lbl.Size = New System.Drawing.Size(120, 16)
		Me.KWName_lbl.TabIndex = 5
		Me.KWName_lbl.Tag = "0705"
		Me.KWName_lbl.Text = "*KeyWatcher Name:"
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(8, 8)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(328, 40)
		Me.Label1.TabIndex = 4
		Me.Label1.Tag = "0704"
		Me.Label1.Text = "*Identify the KeyWatcher. Enter a name and a serial number for the Key Watcher."
		'
		'tpgCommunication
		'
		Me.tpgCommunication.Controls.Add(Me.Label7)
		Me.tpgCommunication.Controls.Add(Me.Label6)
		Me.tpgCommunication.Controls.Add(Me.Label5)
		Me.tpgCommunication.Controls.Add(Me.txtIPAddress4)
		Me.tpgCommunication.Controls.Add(Me.txtIPAddress3)
		Me.tpgCommunication.Controls.Add(Me.txtIPAddress2)
		Me.tpgCommunication.Controls.Add(Me.txtIPAddress1)
		Me.tpgCommunication.Controls.Add(Me.lblIPAddress)
		Me.tpgCommunication.Controls.Add(Me.lblModemPort)
		Me.tpgCommunication.Controls.Add(Me.txtModemPort)
		Me.tpgCommunication.Controls.Add(Me.txtPhoneNumber)
		Me.tpgCommunication.Controls.Add(Me.lblPhoneNumber)
		Me.tpgCommunication.Controls.Add(Me.lblCommPort)
		Me.tpgCommunication.Controls.Add(Me.txtCommPort)
		Me.tpgCommunication.Controls.Add(Me.radNetwork)
		Me.tpgCommunication.Controls.Add(Me.radModem)
		Me.tpgCommunication.Controls.Add(Me.radDirect)
		Me.tpgCommunication.Controls.Add(Me.Label2)
		Me.tpgCommunication.Location = New System.Drawing.Point(4, 22)
		Me.tpgCommunication.Name = "tpgCommunication"
		Me.tpgCommunication.Size = New System.Drawing.Size(344, 310)
		Me.tpgCommunication.TabIndex = 2
		Me.tpgCommunication.Tag = "0702"
		Me.tpgCommunication.Text = "*Communication"
		'
		'Label7
		'
		Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label7.Location = New System.Drawing.Point(288, 240)
		Me.Label7.Name = "Label7"
		Me.Label7.Size = New System.Drawing.Size(16, 16)
		Me.Label7.TabIndex = 21
		Me.Label7.Text = "."
		Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label6
		'
		Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label6.Location = New System.Drawing.Point(240, 240)
		Me.Label6.Name = "Label6"
		Me.Label6.Size = New System.Drawing.Size(16, 16)
		Me.Label6.TabIndex = 20
		Me.Label6.Text = "."
		Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label5
		'
		Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label5.Location = New System.Drawing.Point(192, 240)
		Me.Label5.Name = "Label5"
		Me.Label5.Size = New System.Drawing.Size(16, 16)
		Me.Label5.TabIndex = 19
		Me.Label5.Text = "."
		Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'txtIPAddress4
		'
		Me.txtIPAddress4.Location = New System.Drawing.Point(304, 236)
		Me.txtIPAddress4.MaxLength = 3
		Me.txtIPAddress4.Name = "txtIPAddress4"
		Me.txtIPAddress4.Size = New System.Drawing.Size(32, 20)
		Me.txtIPAddress4.TabIndex = 18
		Me.txtIPAddress4.Text = ""
		Me.txtIPAddress4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'txtIPAddress3
		'
		Me.txtIPAddress3.Location = New System.Drawing.Point(256, 236)
		Me.txtIPAddress3.MaxLength = 3
		Me.txtIPAddress3.Name = "txtIPAddress3"
		Me.txtIPAddress3.Size = New System.Drawing.Size(32, 20)
		Me.txtIPAddress3.TabIndex = 17
		Me.txtIPAddress3.Text = ""
		Me.txtIPAddress3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'txtIPAddress2
		'
		Me.txtIPAddress2.Location = New System.Drawing.Point(208, 236)
		Me.txtIPAddress2.MaxLength = 3
		Me.txtIPAddress2.Name = "txtIPAddress2"
		Me.txtIPAddress2.Size = New System.Drawing.Size(32, 20)
		Me.txtIPAddress2.TabIndex = 16
		Me.txtIPAddress2.Text = ""
		Me.txtIPAddress2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'txtIPAddress1
		'
		Me.txtIPAddress1.Location = New System.Drawing.Point(160, 236)
		Me.txtIPAddress1.MaxLength = 3
		Me.txtIPAddress1.Name = "txtIPAddress1"
		Me.txtIPAddress1.Size = New System.Drawing.Size(32, 20)
		Me.txtIPAddress1.TabIndex = 15
		Me.txtIPAddress1.Text = ""
		Me.txtIPAddress1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'lblIPAddress
		'
		Me.lblIPAddress.Location = New System.Drawing.Point(64, 240)
		Me.lblIPAddress.Name = "lblIPAddress"
		Me.lblIPAddress.Size = New System.Drawing.Size(96, 16)
		Me.lblIPAddress.TabIndex = 14
		Me.lblIPAddress.Tag = "0715"
		Me.lblIPAddress.Text = "*IP Address"
		'
		'lblModemPort
		'
		Me.lblModemPort.Location = New System.Drawing.Point(64, 176)
		Me.lblModemPort.Name = "lblModemPort"
		Me.lblModemPort.Size = New System.Drawing.Size(96, 16)
		Me.lblModemPort.TabIndex = 13
		Me.lblModemPort.Tag = "0713"
		Me.lblModemPort.Text = "*Modem Port #"
		'
		'txtModemPort
		'
		Me.txtModemPort.Location = New System.Drawing.Point(160, 172)
		Me.txtModemPort.Name = "txtModemPort"
		Me.txtModemPort.Size = New System.Drawing.Size(24, 20)
		Me.txtModemPort.TabIndex = 12
		Me.txtModemPort.Text = ""
		Me.txtModemPort.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'txtPhoneNumber
		'
		Me.txtPhoneNumber.Location = New System.Drawing.Point(160, 148)
		Me.txtPhoneNumber.MaxLength = 25
		Me.txtPhoneNumber.Name = "txtPhoneNumber"
		Me.txtPhoneNumber.Size = New System.Drawing.Size(144, 20)
		Me.txtPhoneNumber.TabIndex = 11
		Me.txtPhoneNumber.Text = ""
		'
		'lblPhoneNumber
		'
		Me.lblPhoneNumber.Location = New System.Drawing.Point(64, 152)
		Me.lblPhoneNumber.Name = "lblPhoneNumber"
		Me.lblPhoneNumber.Size = New System.Drawing.Size(88, 16)
		Me.lblPhoneNumber.TabIndex = 10
		Me.lblPhoneNumber.Tag = "0712"
		Me.lblPhoneNumber.Text = "*Phone Number"
		'
		'lblCommPort
		'
		Me.lblCommPort.Location = New System.Drawing.Point(64, 84)
		Me.lblCommPort.Name = "lblCommPort"
		Me.lblCommPort.Size = New System.Drawing.Size(96, 16)
		Me.lblCommPort.TabIndex = 9
		Me.lblCommPort.Tag = "0710"
		Me.lblCommPort.Text = "*Comm Port #"
		'
		'txtCommPort
		'
		Me.txtCommPort.Location = New System.Drawing.Point(160, 80)
		Me.txtCommPort.MaxLength = 2
		Me.txtCommPort.Name = "txtCommPort"
		Me.txtCommPort.Size = New System.Drawing.Size(24, 20)
		Me.txtCommPort.TabIndex = 8
		Me.txtCommPort.Text = ""
		Me.txtCommPort.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'radNetwork
		'
		Me.radNetwork.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.radNetwork.Location = New System.Drawing.Point(24, 208)
		Me.radNetwork.Name = "radNetwork"
		Me.radNetwork.Size = New System.Drawing.Size(136, 24)
		Me.radNetwork.TabIndex = 7
		Me.radNetwork.Tag = "0714"
		Me.radNetwork.Text = "*Network (LAN)"
		'
		'radModem
		'
		Me.radModem.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.radModem.Location = New System.Drawing.Point(24, 120)
		Me.radModem.Name = "radModem"
		Me.radModem.Size = New System.Drawing.Size(136, 24)
		Me.radModem.TabIndex = 6
		Me.radModem.Tag = "0711"
		Me.radModem.Text = "*Modem"
		'
		'radDirect
		'
		Me.radDirect.Checked = True
		Me.radDirect.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.radDirect.Location = New System.Drawing.Point(24, 56)
		Me.radDirect.Name = "radDirect"
		Me.radDirect.Size = New System.Drawing.Size(136, 24)
		Me.radDirect.TabIndex = 5
		Me.radDirect.TabStop = True
		Me.radDirect.Tag = "0709"
		Me.radDirect.Text = "*Direct (Comm Port)"
		'
		'Label2
		'
		Me.Label2.Location = New System.Drawing.Point(8, 8)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(328, 40)
		Me.Label2.TabIndex = 4
		Me.Label2.Tag = "0708"
		Me.Label2.Text = "*Choose the method Key-Pro will use to connect with the KeyWatcher."
		'
		'tpgScheduler
		'
		Me.tpgScheduler.Controls.Add(Me.Locked_CB)
		Me.tpgScheduler.Controls.Add(Me.grpTransactionScheduler)
		Me.tpgScheduler.Controls.Add(Me.chkEnableTransactionScheduler)
		Me.tpgScheduler.Controls.Add(Me.lblHeader)
		Me.tpgScheduler.Controls.Add(Me.Lock_lbl)
		Me.tpgScheduler.Location = New System.Drawing.Point(4, 22)
		Me.tpgScheduler.Name = "tpgScheduler"
		Me.tpgScheduler.Size = New System.Drawing.Size(344, 310)
		Me.tpgScheduler.TabIndex = 1
		Me.tpgScheduler.Tag = "0703"
		Me.tpgScheduler.Text = "*Scheduler"
		'
		'Locked_CB
		'
		Me.Locked_CB.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Locked_CB.Location = New System.Drawing.Point(8, 80)
		Me.Locked_CB.Name = "Locked_CB"
		Me.Locked_CB.Size = New System.Drawing.Size(320, 16)
		Me.Locked_CB.TabIndex = 6
		Me.Locked_CB.Tag = "0718"
		Me.Locked_CB.Text = "*Lock to this PC"
		Me.Locked_CB.Visible = False
		'
		'grpTransactionScheduler
		'
		Me.grpTransactionScheduler.Controls.Add(Me.lblDayOfMonth)
		Me.grpTransactionScheduler.Controls.Add(Me.ddwnDayOfMonth)
		Me.grpTransactionScheduler.Controls.Add(Me.lblOnThe)
		Me.grpTransactionScheduler.Controls.Add(Me.lblMonthly)
		Me.grpTransactionScheduler.Controls.Add(Me.lblOn)
		Me.grpTransactionScheduler.Controls.Add(Me.ddwnDayofWeek)
		Me.grpTransactionScheduler.Controls.Add(Me.lblWeekly)
		Me.grpTransactionScheduler.Controls.Add(Me.lblDaily)
		Me.grpTransactionScheduler.Controls.Add(Me.lblPeriodically)
		Me.grpTransactionScheduler.Controls.Add(Me.ddwnPeriod)
		Me.grpTransactionScheduler.Controls.Add(Me.radMonthly)
		Me.grpTransactionScheduler.Controls.Add(Me.radWeekly)
		Me.grpTransactionScheduler.Controls.Add(Me.radDaily)
		Me.grpTransactionScheduler.Controls.Add(Me.radPeriodically)
		Me.grpTransactionScheduler.Controls.Add(Me.radRealtime)
		Me.grpTransactionScheduler.Controls.Add(Me.dtpTime)
		Me.grpTransactionScheduler.Location = New System.Drawing.Point(8, 128)
		Me.grpTransactionScheduler.Name = "grpTransactionScheduler"
		Me.grpTransactionScheduler.Size = New System.Drawing.Size(328, 168)
		Me.grpTransactionScheduler.TabIndex = 5
		Me.grpTransactionScheduler.TabStop = False
		Me.grpTransactionScheduler.Visible = False
		'
		'lblDayOfMonth
		'
		Me.lblDayOfMonth.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.lblDayOfMonth.Location = New System.Drawing.Point(224, 128)
		Me.lblDayOfMonth.Name = "lblDayOfMonth"
		Me.lblDayOfMonth.Size = New System.Drawing.Size(96, 16)
		Me.lblDayOfMonth.TabIndex = 15
		Me.lblDayOfMonth.Tag = "0726"
		Me.lblDayOfMonth.Text = "*day of the month."
		'
		'ddwnDayOfMonth
		'
		Me.ddwnDayOfMonth.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ddwnDayOfMonth.Location = New System.Drawing.Point(168, 128)
		Me.ddwnDayOfMonth.Name = "ddwnDayOfMonth"
		Me.ddwnDayOfMonth.Size = New System.Drawing.Size(48, 21)
		Me.ddwnDayOfMonth.TabIndex = 14
		'
		'lblOnThe
		'
		Me.lblOnThe.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.lblOnThe.Location = New System.Drawing.Point(128, 128)
		Me.lblOnThe.Name = "lblOnThe"
		Me.lblOnThe.Size = New System.Drawing.Size(40, 16)
		Me.lblOnThe.TabIndex = 13
		Me.lblOnThe.Tag = "0725"
		Me.lblOnThe.Text = "*on the"
		'
		'lblMonthly
		'
		Me.lblMonthly.Location = New System.Drawing.Point(16, 104)
		Me.lblMonthly.Name = "lblMonthly"
		Me.lblMonthly.Size = New System.Drawing.Size(232, 16)
		Me.lblMonthly.TabIndex = 12
		Me.lblMonthly.Tag = "0724"
		Me.lblMonthly.Text = "*Collect transactions each month at..."
		'
		'lblOn
		'
		Me.lblOn.Location = New System.Drawing.Point(128, 128)
		Me.lblOn.Name = "lblOn"
		Me.lblOn.Size = New System.Drawing.Size(24, 16)
		Me.lblOn.TabIndex = 11
		Me.lblOn.Tag = "0727"
		Me.lblOn.Text = "*on"
		'
		'ddwnDayofWeek
		'
		Me.ddwnDayofWeek.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ddwnDayofWeek.Location = New System.Drawing.Point(168, 128)
		Me.ddwnDayofWeek.Name = "ddwnDayofWeek"
		Me.ddwnDayofWeek.Size = New System.Drawing.Size(104, 21)
		Me.ddwnDayofWeek.TabIndex = 10
		'
		'lblWeekly
		'
		Me.lblWeekly.Location = New System.Drawing.Point(16, 104)
		Me.lblWeekly.Name = "lblWeekly"
		Me.lblWeekly.Size = New System.Drawing.Size(232, 16)
		Me.lblWeekly.TabIndex = 9
		Me.lblWeekly.Tag = "0732"
		Me.lblWeekly.Text = "*Collect transactions each week at..."
		'
		'lblDaily
		'
		Me.lblDaily.Location = New System.Drawing.Point(16, 104)
		Me.lblDaily.Name = "lblDaily"
		Me.lblDaily.Size = New System.Drawing.Size(232, 16)
		Me.lblDaily.TabIndex = 8
		Me.lblDaily.Tag = "0733"
		Me.lblDaily.Text = "*Collect transactions each day at..."
		'
		'lblPeriodically
		'
		Me.lblPeriodically.Location = New System.Drawing.Point(16, 104)
		Me.lblPeriodically.Name = "lblPeriodically"
		Me.lblPeriodically.Size = New System.Drawing.Size(232, 16)
		Me.lblPeriodically.TabIndex = 6
		Me.lblPeriodically.Tag = "0758"
		Me.lblPeriodically.Text = "*Collect transactions once every..."
		'
		'ddwnPeriod
		'
		Me.ddwnPeriod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ddwnPeriod.Location = New System.Drawing.Point(16, 128)
		Me.ddwnPeriod.Name = "ddwnPeriod"
		Me.ddwnPeriod.Size = New System.Drawing.Size(104, 21)
		Me.ddwnPeriod.TabIndex = 5
		'
		'radMonthly
		'
		Me.radMonthly.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.radMonthly.Location = New System.Drawing.Point(176, 72)
		Me.radMonthly.Name = "radMonthly"
		Me.radMonthly.TabIndex = 4
		Me.radMonthly.Tag = "0723"
		Me.radMonthly.Text = "*Monthly"
		'
		'radWeekly
		'
		Me.radWeekly.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.radWeekly.Location = New System.Drawing.Point(176, 48)
		Me.radWeekly.Name = "radWeekly"
		Me.radWeekly.TabIndex = 3
		Me.radWeekly.Tag = "0722"
		Me.radWeekly.Text = "*Weekly"
		'
		'radDaily
		'
		Me.radDaily.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.radDaily.Location = New System.Drawing.Point(16, 72)
		Me.radDaily.Name = "radDaily"
		Me.radDaily.TabIndex = 2
		Me.radDaily.Tag = "0721"
		Me.radDaily.Text = "*Daily"
		'
		'radPeriodically
		'
		Me.radPeriodically.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.radPeriodically.Location = New System.Drawing.Point(16, 48)
		Me.radPeriodically.Name = "radPeriodically"
		Me.radPeriodically.TabIndex = 1
		Me.radPeriodically.Tag = "0720"
		Me.radPeriodically.Text = "*Periodically"
		'
		'radRealtime
		'
		Me.radRealtime.Checked = True
		Me.radRealtime.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.radRealtime.Location = New System.Drawing.Point(16, 24)
		Me.radRealtime.Name = "radRealtime"
		Me.radRealtime.Size = New System.Drawing.Size(184, 16)
		Me.radRealtime.TabIndex = 0
		Me.radRealtime.TabStop = True
		Me.radRealtime.Tag = "0719"
		Me.radRealtime.Text = "*Real-time transaction collection"
		'
		'dtpTime
		'
		Me.dtpTime.Format = System.Windows.Forms.DateTimePickerFormat.Time
		Me.dtpTime.Location = New System.Drawing.Point(16, 128)
		Me.dtpTime.Name = "dtpTime"
		Me.dtpTime.ShowUpDown = True
		Me.dtpTime.Size = New System.Drawing.Size(104, 20)
		Me.dtpTime.TabIndex = 7
		Me.dtpTime.Value = New Date(2003, 5, 7, 0, 0, 0, 0)
		'
		'chkEnableTransactionScheduler
		'
		Me.chkEnableTransactionScheduler.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkEnableTransactionScheduler.Location = New System.Drawing.Point(8, 56)
		Me.chkEnableTransactionScheduler.Name = "chkEnableTransactionScheduler"
		Me.chkEnableTransactionScheduler.Size = New System.Drawing.Size(320, 16)
		Me.chkEnableTransactionScheduler.TabIndex = 4
		Me.chkEnableTransactionScheduler.Tag = "0717"
		Me.chkEnableTransactionScheduler.Text = "*Auto Transaction Gathering"
		'
		'lblHeader
		'
		Me.lblHeader.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.lblHeader.Location = New System.Drawing.Point(8, 8)
		Me.lblHeader.Name = "lblHeader"
		Me.lblHeader.Size = New System.Drawing.Size(328, 40)
		Me.lblHeader.TabIndex = 3
		Me.lblHeader.Tag = "0716"
		Me.lblHeader.Text = "*Transactions can be collected automatically on a defined schedule. You can choose the time period used by the scheduler."
		'
		'Lock_lbl
		'
		Me.Lock_lbl.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Lock_lbl.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Lock_lbl.Location = New System.Drawing.Point(8, 104)
		Me.Lock_lbl.Name = "Lock_lbl"
		Me.Lock_lbl.Size = New System.Drawing.Size(176, 16)
		Me.Lock_lbl.TabIndex = 8
		'
		'tpgPE_Mail
		'
		Me.tpgPE_Mail.Controls.Add(Me.GroupBox1)
		Me.tpgPE_Mail.Controls.Add(Me.ConfigureEMail_Cmd)
		Me.tpgPE_Mail.Location = New System.Drawing.Point(4, 22)
		Me.tpgPE_Mail.Name = "tpgPE_Mail"
		Me.tpgPE_Mail.Size = New System.Drawing.Size(344, 310)
		Me.tpgPE_Mail.TabIndex = 3
		Me.tpgPE_Mail.Tag = "3150"
		Me.tpgPE_Mail.Text = "*Priority EMail Alert"
		'
		'GroupBox1
		'
		Me.GroupBox1.Controls.Add(Me.Label8)
		Me.GroupBox1.Controls.Add(Me.SMTP_Mail_txt)
		Me.GroupBox1.Controls.Add(Me.EmailAlert_CB)
		Me.GroupBox1.Location = New System.Drawing.Point(24, 24)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(296, 192)
		Me.GroupBox1.TabIndex = 1
		Me.GroupBox1.TabStop = False
		'
		'Label8
		'
		Me.Label8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label8.Location = New System.Drawing.Point(16, 64)
		Me.Label8.Name = "Label8"
		Me.Label8.Size = New System.Drawing.Size(264, 16)
		Me.Label8.TabIndex = 2
		Me.Label8.Tag = "3152"
		Me.Label8.Text = "*SMTP MAIL SERVER NAME"
		Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'SMTP_Mail_txt
		'
		Me.SMTP_Mail_txt.Location = New System.Drawing.Point(16, 80)
		Me.SMTP_Mail_txt.Name = "SMTP_Mail_txt"
		Me.SMTP_Mail_txt.Size = New System.Drawing.Size(264, 20)
		Me.SMTP_Mail_txt.TabIndex = 1
		Me.SMTP_Mail_txt.Text = ""
		'
		'EmailAlert_CB
		'
		Me.EmailAlert_CB.Location = New System.Drawing.Point(16, 24)
		Me.EmailAlert_CB.Name = "EmailAlert_CB"
		Me.EmailAlert_CB.Size = New System.Drawing.Size(264, 16)
		Me.EmailAlert_CB.TabIndex = 0
		Me.EmailAlert_CB.Tag = "3151"
		Me.EmailAlert_CB.Text = "*Enable Automated EMail Alerts"
		'
		'ConfigureEMail_Cmd
		'
		Me.ConfigureEMail_Cmd.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.ConfigureEMail_Cmd.Location = New System.Drawing.Point(24, 240)
		Me.ConfigureEMail_Cmd.Name = "ConfigureEMail_Cmd"
		Me.ConfigureEMail_Cmd.Size = New System.Drawing.Size(296, 48)
		Me.ConfigureEMail_Cmd.TabIndex = 0
		Me.ConfigureEMail_Cmd.Tag = "3153"
		Me.ConfigureEMail_Cmd.Text = "*Configure Email Alert(s)"
		'
		'NewKW_Cmd
		'
		Me.NewKW_Cmd.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.NewKW_Cmd.Location = New System.Drawing.Point(8, 360)
		Me.NewKW_Cmd.Name = "NewKW_Cmd"
		Me.NewKW_Cmd.Size = New System.Drawing.Size(88, 32)
		Me.NewKW_Cmd.TabIndex = 4
		Me.NewKW_Cmd.Tag = "0728"
		Me.NewKW_Cmd.Text = "*Add New KW"
		'
		'DelKW_Cmd
		'
		Me.DelKW_Cmd.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.DelKW_Cmd.Location = New System.Drawing.Point(104, 360)
		Me.DelKW_Cmd.Name = "DelKW_Cmd"
		Me.DelKW_Cmd.Size = New System.Drawing.Size(80, 32)
		Me.DelKW_Cmd.TabIndex = 5
		Me.DelKW_Cmd.Tag = "0729"
		Me.DelKW_Cmd.Text = "*Delete KW"
		'
		'frmConfigureKW
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(367, 402)
		Me.Controls.Add(Me.DelKW_Cmd)
		Me.Controls.Add(Me.NewKW_Cmd)
		Me.Controls.Add(Me.TabControl1)
		Me.Controls.Add(Me.btnCancel)
		Me.Controls.Add(Me.btnOK)
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmConfigureKW"
		Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Tag = "0700"
		Me.Text = "*Configure KeyWatcher"
		Me.TabControl1.ResumeLayout(False)
		Me.tpgGeneral.ResumeLayout(False)
		Me.SQL_ACCOUNT_gb.ResumeLayout(False)
		Me.tpgCommunication.ResumeLayout(False)
		Me.tpgScheduler.ResumeLayout(False)
		Me.grpTransactionScheduler.ResumeLayout(False)
		Me.tpgPE_Mail.ResumeLayout(False)
		Me.GroupBox1.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub

End Class
