Partial Class frmSetup
	Inherits System.Windows.Forms.Form

	Friend WithEvents KWTime_gb As System.Windows.Forms.GroupBox
	Friend WithEvents Comp_lbl As System.Windows.Forms.Label
	Friend WithEvents EnableAlarm_gb As System.Windows.Forms.GroupBox
	Friend WithEvents Alm_Sound_GB As System.Windows.Forms.GroupBox
	Friend WithEvents KR_gb As System.Windows.Forms.GroupBox
	Friend WithEvents KeyRet_gb As System.Windows.Forms.GroupBox
	Friend WithEvents GrpRel_gb As System.Windows.Forms.GroupBox
	Friend WithEvents RemoveByNo_Cmd As System.Windows.Forms.RadioButton
	Friend WithEvents RemoveByName_Cmd As System.Windows.Forms.RadioButton
	Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
	Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
	Friend WithEvents CR_T0 As System.Windows.Forms.RadioButton
	Friend WithEvents CR_T1 As System.Windows.Forms.RadioButton
	Friend WithEvents CR_T2 As System.Windows.Forms.RadioButton
	Friend WithEvents CR_T3 As System.Windows.Forms.RadioButton
	Friend WithEvents CR_T4 As System.Windows.Forms.RadioButton
	Friend WithEvents CR_T5 As System.Windows.Forms.RadioButton
	Friend WithEvents CR_T6 As System.Windows.Forms.RadioButton
	Friend WithEvents CR_T7 As System.Windows.Forms.RadioButton
	Friend WithEvents UpdateCR_Cmd As System.Windows.Forms.Button
	Friend WithEvents CardReaderGroupBox As System.Windows.Forms.GroupBox
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents Door_Enable_Rad As System.Windows.Forms.RadioButton
	Friend WithEvents Door_Disable_Rad As System.Windows.Forms.RadioButton
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents SlaveSettings_LB As System.Windows.Forms.ListBox
	Friend WithEvents UpdateDoorSensorCmd As System.Windows.Forms.Button
	Friend WithEvents BoxIDTXT As System.Windows.Forms.TextBox
	Friend WithEvents DoorLabel As System.Windows.Forms.Label
	Friend WithEvents CardLoginPINEnable As System.Windows.Forms.CheckBox
	Friend WithEvents CardReader_CB As System.Windows.Forms.CheckBox
	Friend WithEvents TabPage7 As System.Windows.Forms.TabPage
	Friend WithEvents Note_GB As System.Windows.Forms.GroupBox
	Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
	Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
	Friend WithEvents RemoveAlphaRad As System.Windows.Forms.RadioButton
	Friend WithEvents RemoveNumericRad As System.Windows.Forms.RadioButton
	Friend WithEvents ReturnAlphaRad As System.Windows.Forms.RadioButton
	Friend WithEvents ReturnNumericRad As System.Windows.Forms.RadioButton
	Friend WithEvents RemoveComment As System.Windows.Forms.CheckBox
	Friend WithEvents ReturnComment As System.Windows.Forms.CheckBox
	Friend WithEvents RemoveNoteDisable As System.Windows.Forms.RadioButton
	Friend WithEvents ReturnNoteDisable As System.Windows.Forms.RadioButton
End Class
