Partial Class frmSetup
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmSetup))
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.KWTime_gb = New System.Windows.Forms.GroupBox
        Me.TwentyFourRad = New System.Windows.Forms.RadioButton
        Me.TwelveHrRad = New System.Windows.Forms.RadioButton
        Me.KW_Time = New System.Windows.Forms.DateTimePicker
        Me.UpdateTimeDateCmd = New System.Windows.Forms.Button
        Me.SyncWithPC_Cmd = New System.Windows.Forms.Button
        Me.DateTimeGb = New System.Windows.Forms.GroupBox
        Me.Euro2Rad = New System.Windows.Forms.RadioButton
        Me.Euro1Rad = New System.Windows.Forms.RadioButton
        Me.USRad = New System.Windows.Forms.RadioButton
        Me.KWDayCalander = New System.Windows.Forms.MonthCalendar
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.Line2 = New System.Windows.Forms.TextBox
        Me.Comp_lbl = New System.Windows.Forms.Label
        Me.Line1 = New System.Windows.Forms.TextBox
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.EnableAlarmRelayCB = New System.Windows.Forms.CheckBox
        Me.EnableAlarm_gb = New System.Windows.Forms.GroupBox
        Me.AccessEnableAlmCB = New System.Windows.Forms.CheckBox
        Me.KeyNotTakenAlmCB = New System.Windows.Forms.CheckBox
        Me.ArchiveWarnAlmCB = New System.Windows.Forms.CheckBox
        Me.Alm_Sound_GB = New System.Windows.Forms.GroupBox
        Me.Alm_5Min_Rad = New System.Windows.Forms.RadioButton
        Me.Alm_On_Rad = New System.Windows.Forms.RadioButton
        Me.Alm_Off_Rad = New System.Windows.Forms.RadioButton
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.CardLoginPINEnable = New System.Windows.Forms.CheckBox
        Me.GrpRel_gb = New System.Windows.Forms.GroupBox
        Me.AllAvail_Rad = New System.Windows.Forms.RadioButton
        Me.NextAvail_Rad = New System.Windows.Forms.RadioButton
        Me.KR_gb = New System.Windows.Forms.GroupBox
        Me.RemoveByName_Cmd = New System.Windows.Forms.RadioButton
        Me.RemoveByNo_Cmd = New System.Windows.Forms.RadioButton
        Me.DeptAccessEnableCB = New System.Windows.Forms.CheckBox
        Me.KeyRet_gb = New System.Windows.Forms.GroupBox
        Me.SKR_CB = New System.Windows.Forms.CheckBox
        Me.NRReturnRad = New System.Windows.Forms.RadioButton
        Me.ManReturnRad = New System.Windows.Forms.RadioButton
        Me.AutoReturnRad = New System.Windows.Forms.RadioButton
        Me.TabPage5 = New System.Windows.Forms.TabPage
        Me.DoorLabel = New System.Windows.Forms.Label
        Me.SlaveSettings_LB = New System.Windows.Forms.ListBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.BoxIDTXT = New System.Windows.Forms.TextBox
        Me.UpdateDoorSensorCmd = New System.Windows.Forms.Button
        Me.Door_Disable_Rad = New System.Windows.Forms.RadioButton
        Me.Door_Enable_Rad = New System.Windows.Forms.RadioButton
        Me.TabPage6 = New System.Windows.Forms.TabPage
        Me.CardReader_CB = New System.Windows.Forms.CheckBox
        Me.CardReaderGroupBox = New System.Windows.Forms.GroupBox
        Me.UpdateCR_Cmd = New System.Windows.Forms.Button
        Me.CR_T7 = New System.Windows.Forms.RadioButton
        Me.CR_T6 = New System.Windows.Forms.RadioButton
        Me.CR_T5 = New System.Windows.Forms.RadioButton
        Me.CR_T4 = New System.Windows.Forms.RadioButton
        Me.CR_T3 = New System.Windows.Forms.RadioButton
        Me.CR_T2 = New System.Windows.Forms.RadioButton
        Me.CR_T1 = New System.Windows.Forms.RadioButton
        Me.CR_T0 = New System.Windows.Forms.RadioButton
        Me.TabPage7 = New System.Windows.Forms.TabPage
        Me.Note_GB = New System.Windows.Forms.GroupBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.RemoveNoteDisable = New System.Windows.Forms.RadioButton
        Me.RemoveComment = New System.Windows.Forms.CheckBox
        Me.RemoveAlphaRad = New System.Windows.Forms.RadioButton
        Me.RemoveNumericRad = New System.Windows.Forms.RadioButton
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.ReturnNoteDisable = New System.Windows.Forms.RadioButton
        Me.ReturnComment = New System.Windows.Forms.CheckBox
        Me.ReturnAlphaRad = New System.Windows.Forms.RadioButton
        Me.ReturnNumericRad = New System.Windows.Forms.RadioButton
        Me.KWName_lbl = New System.Windows.Forms.Label
        Me.UpdateCmd = New System.Windows.Forms.Button
        Me.CloseCmd = New System.Windows.Forms.Button
        Me.KWSN_lbl = New System.Windows.Forms.Label
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.KWTime_gb.SuspendLayout()
        Me.DateTimeGb.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.EnableAlarm_gb.SuspendLayout()
        Me.Alm_Sound_GB.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.GrpRel_gb.SuspendLayout()
        Me.KR_gb.SuspendLayout()
        Me.KeyRet_gb.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        Me.CardReaderGroupBox.SuspendLayout()
        Me.TabPage7.SuspendLayout()
        Me.Note_GB.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.AccessibleDescription = resources.GetString("TabControl1.AccessibleDescription")
        Me.TabControl1.AccessibleName = resources.GetString("TabControl1.AccessibleName")
        Me.TabControl1.Alignment = CType(resources.GetObject("TabControl1.Alignment"), System.Windows.Forms.TabAlignment)
        Me.TabControl1.Anchor = CType(resources.GetObject("TabControl1.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Appearance = CType(resources.GetObject("TabControl1.Appearance"), System.Windows.Forms.TabAppearance)
        Me.TabControl1.BackgroundImage = CType(resources.GetObject("TabControl1.BackgroundImage"), System.Drawing.Image)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Controls.Add(Me.TabPage6)
        Me.TabControl1.Controls.Add(Me.TabPage7)
        Me.TabControl1.Dock = CType(resources.GetObject("TabControl1.Dock"), System.Windows.Forms.DockStyle)
        Me.TabControl1.Enabled = CType(resources.GetObject("TabControl1.Enabled"), Boolean)
        Me.TabControl1.Font = CType(resources.GetObject("TabControl1.Font"), System.Drawing.Font)
        Me.TabControl1.ImeMode = CType(resources.GetObject("TabControl1.ImeMode"), System.Windows.Forms.ImeMode)
        Me.TabControl1.ItemSize = CType(resources.GetObject("TabControl1.ItemSize"), System.Drawing.Size)
        Me.TabControl1.Location = CType(resources.GetObject("TabControl1.Location"), System.Drawing.Point)
        Me.TabControl1.Multiline = True
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.Padding = CType(resources.GetObject("TabControl1.Padding"), System.Drawing.Point)
        Me.TabControl1.RightToLeft = CType(resources.GetObject("TabControl1.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.ShowToolTips = CType(resources.GetObject("TabControl1.ShowToolTips"), Boolean)
        Me.TabControl1.Size = CType(resources.GetObject("TabControl1.Size"), System.Drawing.Size)
        Me.TabControl1.TabIndex = CType(resources.GetObject("TabControl1.TabIndex"), Integer)
        Me.TabControl1.Text = resources.GetString("TabControl1.Text")
        Me.TabControl1.Visible = CType(resources.GetObject("TabControl1.Visible"), Boolean)
        '
        'TabPage1
        '
        Me.TabPage1.AccessibleDescription = resources.GetString("TabPage1.AccessibleDescription")
        Me.TabPage1.AccessibleName = resources.GetString("TabPage1.AccessibleName")
        Me.TabPage1.Anchor = CType(resources.GetObject("TabPage1.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.TabPage1.AutoScroll = CType(resources.GetObject("TabPage1.AutoScroll"), Boolean)
        Me.TabPage1.AutoScrollMargin = CType(resources.GetObject("TabPage1.AutoScrollMargin"), System.Drawing.Size)
        Me.TabPage1.AutoScrollMinSize = CType(resources.GetObject("TabPage1.AutoScrollMinSize"), System.Drawing.Size)
        Me.TabPage1.BackgroundImage = CType(resources.GetObject("TabPage1.BackgroundImage"), System.Drawing.Image)
        Me.TabPage1.Controls.Add(Me.KWTime_gb)
        Me.TabPage1.Controls.Add(Me.KW_Time)
        Me.TabPage1.Controls.Add(Me.UpdateTimeDateCmd)
        Me.TabPage1.Controls.Add(Me.SyncWithPC_Cmd)
        Me.TabPage1.Controls.Add(Me.DateTimeGb)
        Me.TabPage1.Controls.Add(Me.KWDayCalander)
        Me.TabPage1.Dock = CType(resources.GetObject("TabPage1.Dock"), System.Windows.Forms.DockStyle)
        Me.TabPage1.Enabled = CType(resources.GetObject("TabPage1.Enabled"), Boolean)
        Me.TabPage1.Font = CType(resources.GetObject("TabPage1.Font"), System.Drawing.Font)
        Me.TabPage1.ImageIndex = CType(resources.GetObject("TabPage1.ImageIndex"), Integer)
        Me.TabPage1.ImeMode = CType(resources.GetObject("TabPage1.ImeMode"), System.Windows.Forms.ImeMode)
        Me.TabPage1.Location = CType(resources.GetObject("TabPage1.Location"), System.Drawing.Point)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.RightToLeft = CType(resources.GetObject("TabPage1.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.TabPage1.Size = CType(resources.GetObject("TabPage1.Size"), System.Drawing.Size)
        Me.TabPage1.TabIndex = CType(resources.GetObject("TabPage1.TabIndex"), Integer)
        Me.TabPage1.Tag = "0526"
        Me.TabPage1.Text = resources.GetString("TabPage1.Text")
        Me.TabPage1.ToolTipText = resources.GetString("TabPage1.ToolTipText")
        Me.TabPage1.Visible = CType(resources.GetObject("TabPage1.Visible"), Boolean)
        '
        'KWTime_gb
        '
        Me.KWTime_gb.AccessibleDescription = resources.GetString("KWTime_gb.AccessibleDescription")
        Me.KWTime_gb.AccessibleName = resources.GetString("KWTime_gb.AccessibleName")
        Me.KWTime_gb.Anchor = CType(resources.GetObject("KWTime_gb.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.KWTime_gb.BackgroundImage = CType(resources.GetObject("KWTime_gb.BackgroundImage"), System.Drawing.Image)
        Me.KWTime_gb.Controls.Add(Me.TwentyFourRad)
        Me.KWTime_gb.Controls.Add(Me.TwelveHrRad)
        Me.KWTime_gb.Dock = CType(resources.GetObject("KWTime_gb.Dock"), System.Windows.Forms.DockStyle)
        Me.KWTime_gb.Enabled = CType(resources.GetObject("KWTime_gb.Enabled"), Boolean)
        Me.KWTime_gb.Font = CType(resources.GetObject("KWTime_gb.Font"), System.Drawing.Font)
        Me.KWTime_gb.ForeColor = System.Drawing.Color.Blue
        Me.KWTime_gb.ImeMode = CType(resources.GetObject("KWTime_gb.ImeMode"), System.Windows.Forms.ImeMode)
        Me.KWTime_gb.Location = CType(resources.GetObject("KWTime_gb.Location"), System.Drawing.Point)
        Me.KWTime_gb.Name = "KWTime_gb"
        Me.KWTime_gb.RightToLeft = CType(resources.GetObject("KWTime_gb.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.KWTime_gb.Size = CType(resources.GetObject("KWTime_gb.Size"), System.Drawing.Size)
        Me.KWTime_gb.TabIndex = CType(resources.GetObject("KWTime_gb.TabIndex"), Integer)
        Me.KWTime_gb.TabStop = False
        Me.KWTime_gb.Tag = "0534"
        Me.KWTime_gb.Text = resources.GetString("KWTime_gb.Text")
        Me.KWTime_gb.Visible = CType(resources.GetObject("KWTime_gb.Visible"), Boolean)
        '
        'TwentyFourRad
        '
        Me.TwentyFourRad.AccessibleDescription = resources.GetString("TwentyFourRad.AccessibleDescription")
        Me.TwentyFourRad.AccessibleName = resources.GetString("TwentyFourRad.AccessibleName")
        Me.TwentyFourRad.Anchor = CType(resources.GetObject("TwentyFourRad.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.TwentyFourRad.Appearance = CType(resources.GetObject("TwentyFourRad.Appearance"), System.Windows.Forms.Appearance)
        Me.TwentyFourRad.BackgroundImage = CType(resources.GetObject("TwentyFourRad.BackgroundImage"), System.Drawing.Image)
        Me.TwentyFourRad.CheckAlign = CType(resources.GetObject("TwentyFourRad.CheckAlign"), System.Drawing.ContentAlignment)
        Me.TwentyFourRad.Dock = CType(resources.GetObject("TwentyFourRad.Dock"), System.Windows.Forms.DockStyle)
        Me.TwentyFourRad.Enabled = CType(resources.GetObject("TwentyFourRad.Enabled"), Boolean)
        Me.TwentyFourRad.FlatStyle = CType(resources.GetObject("TwentyFourRad.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.TwentyFourRad.Font = CType(resources.GetObject("TwentyFourRad.Font"), System.Drawing.Font)
        Me.TwentyFourRad.ForeColor = System.Drawing.Color.Black
        Me.TwentyFourRad.Image = CType(resources.GetObject("TwentyFourRad.Image"), System.Drawing.Image)
        Me.TwentyFourRad.ImageAlign = CType(resources.GetObject("TwentyFourRad.ImageAlign"), System.Drawing.ContentAlignment)
        Me.TwentyFourRad.ImageIndex = CType(resources.GetObject("TwentyFourRad.ImageIndex"), Integer)
        Me.TwentyFourRad.ImeMode = CType(resources.GetObject("TwentyFourRad.ImeMode"), System.Windows.Forms.ImeMode)
        Me.TwentyFourRad.Location = CType(resources.GetObject("TwentyFourRad.Location"), System.Drawing.Point)
        Me.TwentyFourRad.Name = "TwentyFourRad"
        Me.TwentyFourRad.RightToLeft = CType(resources.GetObject("TwentyFourRad.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.TwentyFourRad.Size = CType(resources.GetObject("TwentyFourRad.Size"), System.Drawing.Size)
        Me.TwentyFourRad.TabIndex = CType(resources.GetObject("TwentyFourRad.TabIndex"), Integer)
        Me.TwentyFourRad.Tag = "0536"
        Me.TwentyFourRad.Text = resources.GetString("TwentyFourRad.Text")
        Me.TwentyFourRad.TextAlign = CType(resources.GetObject("TwentyFourRad.TextAlign"), System.Drawing.ContentAlignment)
        Me.TwentyFourRad.Visible = CType(resources.GetObject("TwentyFourRad.Visible"), Boolean)
        '
        'TwelveHrRad
        '
        Me.TwelveHrRad.AccessibleDescription = resources.GetString("TwelveHrRad.AccessibleDescription")
        Me.TwelveHrRad.AccessibleName = resources.GetString("TwelveHrRad.AccessibleName")
        Me.TwelveHrRad.Anchor = CType(resources.GetObject("TwelveHrRad.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.TwelveHrRad.Appearance = CType(resources.GetObject("TwelveHrRad.Appearance"), System.Windows.Forms.Appearance)
        Me.TwelveHrRad.BackgroundImage = CType(resources.GetObject("TwelveHrRad.BackgroundImage"), System.Drawing.Image)
        Me.TwelveHrRad.CheckAlign = CType(resources.GetObject("TwelveHrRad.CheckAlign"), System.Drawing.ContentAlignment)
        Me.TwelveHrRad.Dock = CType(resources.GetObject("TwelveHrRad.Dock"), System.Windows.Forms.DockStyle)
        Me.TwelveHrRad.Enabled = CType(resources.GetObject("TwelveHrRad.Enabled"), Boolean)
        Me.TwelveHrRad.FlatStyle = CType(resources.GetObject("TwelveHrRad.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.TwelveHrRad.Font = CType(resources.GetObject("TwelveHrRad.Font"), System.Drawing.Font)
        Me.TwelveHrRad.ForeColor = System.Drawing.Color.Black
        Me.TwelveHrRad.Image = CType(resources.GetObject("TwelveHrRad.Image"), System.Drawing.Image)
        Me.TwelveHrRad.ImageAlign = CType(resources.GetObject("TwelveHrRad.ImageAlign"), System.Drawing.ContentAlignment)
        Me.TwelveHrRad.ImageIndex = CType(resources.GetObject("TwelveHrRad.ImageIndex"), Integer)
        Me.TwelveHrRad.ImeMode = CType(resources.GetObject("TwelveHrRad.ImeMode"), System.Windows.Forms.ImeMode)
        Me.TwelveHrRad.Location = CType(resources.GetObject("TwelveHrRad.Location"), System.Drawing.Point)
        Me.TwelveHrRad.Name = "TwelveHrRad"
        Me.TwelveHrRad.RightToLeft = CType(resources.GetObject("TwelveHrRad.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.TwelveHrRad.Size = CType(resources.GetObject("TwelveHrRad.Size"), System.Drawing.Size)
        Me.TwelveHrRad.TabIndex = CType(resources.GetObject("TwelveHrRad.TabIndex"), Integer)
        Me.TwelveHrRad.Tag = "0535"
        Me.TwelveHrRad.Text = resources.GetString("TwelveHrRad.Text")
        Me.TwelveHrRad.TextAlign = CType(resources.GetObject("TwelveHrRad.TextAlign"), System.Drawing.ContentAlignment)
        Me.TwelveHrRad.Visible = CType(resources.GetObject("TwelveHrRad.Visible"), Boolean)
        '
        'KW_Time
        '
        Me.KW_Time.AccessibleDescription = resources.GetString("KW_Time.AccessibleDescription")
        Me.KW_Time.AccessibleName = resources.GetString("KW_Time.AccessibleName")
        Me.KW_Time.Anchor = CType(resources.GetObject("KW_Time.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.KW_Time.BackgroundImage = CType(resources.GetObject("KW_Time.BackgroundImage"), System.Drawing.Image)
        Me.KW_Time.CalendarFont = CType(resources.GetObject("KW_Time.CalendarFont"), System.Drawing.Font)
        Me.KW_Time.Dock = CType(resources.GetObject("KW_Time.Dock"), System.Windows.Forms.DockStyle)
        Me.KW_Time.DropDownAlign = CType(resources.GetObject("KW_Time.DropDownAlign"), System.Windows.Forms.LeftRightAlignment)
        Me.KW_Time.Enabled = CType(resources.GetObject("KW_Time.Enabled"), Boolean)
        Me.KW_Time.Font = CType(resources.GetObject("KW_Time.Font"), System.Drawing.Font)
        Me.KW_Time.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.KW_Time.ImeMode = CType(resources.GetObject("KW_Time.ImeMode"), System.Windows.Forms.ImeMode)
        Me.KW_Time.Location = CType(resources.GetObject("KW_Time.Location"), System.Drawing.Point)
        Me.KW_Time.Name = "KW_Time"
        Me.KW_Time.RightToLeft = CType(resources.GetObject("KW_Time.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.KW_Time.ShowUpDown = True
        Me.KW_Time.Size = CType(resources.GetObject("KW_Time.Size"), System.Drawing.Size)
        Me.KW_Time.TabIndex = CType(resources.GetObject("KW_Time.TabIndex"), Integer)
        Me.KW_Time.Value = New Date(2004, 2, 4, 23, 59, 59, 0)
        Me.KW_Time.Visible = CType(resources.GetObject("KW_Time.Visible"), Boolean)
        '
        'UpdateTimeDateCmd
        '
        Me.UpdateTimeDateCmd.AccessibleDescription = resources.GetString("UpdateTimeDateCmd.AccessibleDescription")
        Me.UpdateTimeDateCmd.AccessibleName = resources.GetString("UpdateTimeDateCmd.AccessibleName")
        Me.UpdateTimeDateCmd.Anchor = CType(resources.GetObject("UpdateTimeDateCmd.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.UpdateTimeDateCmd.BackgroundImage = CType(resources.GetObject("UpdateTimeDateCmd.BackgroundImage"), System.Drawing.Image)
        Me.UpdateTimeDateCmd.Dock = CType(resources.GetObject("UpdateTimeDateCmd.Dock"), System.Windows.Forms.DockStyle)
        Me.UpdateTimeDateCmd.Enabled = CType(resources.GetObject("UpdateTimeDateCmd.Enabled"), Boolean)
        Me.UpdateTimeDateCmd.FlatStyle = CType(resources.GetObject("UpdateTimeDateCmd.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.UpdateTimeDateCmd.Font = CType(resources.GetObject("UpdateTimeDateCmd.Font"), System.Drawing.Font)
        Me.UpdateTimeDateCmd.Image = CType(resources.GetObject("UpdateTimeDateCmd.Image"), System.Drawing.Image)
        Me.UpdateTimeDateCmd.ImageAlign = CType(resources.GetObject("UpdateTimeDateCmd.ImageAlign"), System.Drawing.ContentAlignment)
        Me.UpdateTimeDateCmd.ImageIndex = CType(resources.GetObject("UpdateTimeDateCmd.ImageIndex"), Integer)
        Me.UpdateTimeDateCmd.ImeMode = CType(resources.GetObject("UpdateTimeDateCmd.ImeMode"), System.Windows.Forms.ImeMode)
        Me.UpdateTimeDateCmd.Location = CType(resources.GetObject("UpdateTimeDateCmd.Location"), System.Drawing.Point)
        Me.UpdateTimeDateCmd.Name = "UpdateTimeDateCmd"
        Me.UpdateTimeDateCmd.RightToLeft = CType(resources.GetObject("UpdateTimeDateCmd.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.UpdateTimeDateCmd.Size = CType(resources.GetObject("UpdateTimeDateCmd.Size"), System.Drawing.Size)
        Me.UpdateTimeDateCmd.TabIndex = CType(resources.GetObject("UpdateTimeDateCmd.TabIndex"), Integer)
        Me.UpdateTimeDateCmd.Tag = "0538"
        Me.UpdateTimeDateCmd.Text = resources.GetString("UpdateTimeDateCmd.Text")
        Me.UpdateTimeDateCmd.TextAlign = CType(resources.GetObject("UpdateTimeDateCmd.TextAlign"), System.Drawing.ContentAlignment)
        Me.UpdateTimeDateCmd.Visible = CType(resources.GetObject("UpdateTimeDateCmd.Visible"), Boolean)
        '
        'SyncWithPC_Cmd
        '
        Me.SyncWithPC_Cmd.AccessibleDescription = resources.GetString("SyncWithPC_Cmd.AccessibleDescription")
        Me.SyncWithPC_Cmd.AccessibleName = resources.GetString("SyncWithPC_Cmd.AccessibleName")
        Me.SyncWithPC_Cmd.Anchor = CType(resources.GetObject("SyncWithPC_Cmd.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.SyncWithPC_Cmd.BackgroundImage = CType(resources.GetObject("SyncWithPC_Cmd.BackgroundImage"), System.Drawing.Image)
        Me.SyncWithPC_Cmd.Dock = CType(resources.GetObject("SyncWithPC_Cmd.Dock"), System.Windows.Forms.DockStyle)
        Me.SyncWithPC_Cmd.Enabled = CType(resources.GetObject("SyncWithPC_Cmd.Enabled"), Boolean)
        Me.SyncWithPC_Cmd.FlatStyle = CType(resources.GetObject("SyncWithPC_Cmd.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.SyncWithPC_Cmd.Font = CType(resources.GetObject("SyncWithPC_Cmd.Font"), System.Drawing.Font)
        Me.SyncWithPC_Cmd.Image = CType(resources.GetObject("SyncWithPC_Cmd.Image"), System.Drawing.Image)
        Me.SyncWithPC_Cmd.ImageAlign = CType(resources.GetObject("SyncWithPC_Cmd.ImageAlign"), System.Drawing.ContentAlignment)
        Me.SyncWithPC_Cmd.ImageIndex = CType(resources.GetObject("SyncWithPC_Cmd.ImageIndex"), Integer)
        Me.SyncWithPC_Cmd.ImeMode = CType(resources.GetObject("SyncWithPC_Cmd.ImeMode"), System.Windows.Forms.ImeMode)
        Me.SyncWithPC_Cmd.Location = CType(resources.GetObject("SyncWithPC_Cmd.Location"), System.Drawing.Point)
        Me.SyncWithPC_Cmd.Name = "SyncWithPC_Cmd"
        Me.SyncWithPC_Cmd.RightToLeft = CType(resources.GetObject("SyncWithPC_Cmd.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.SyncWithPC_Cmd.Size = CType(resources.GetObject("SyncWithPC_Cmd.Size"), System.Drawing.Size)
        Me.SyncWithPC_Cmd.TabIndex = CType(resources.GetObject("SyncWithPC_Cmd.TabIndex"), Integer)
        Me.SyncWithPC_Cmd.Tag = "0537"
        Me.SyncWithPC_Cmd.Text = resources.GetString("SyncWithPC_Cmd.Text")
        Me.SyncWithPC_Cmd.TextAlign = CType(resources.GetObject("SyncWithPC_Cmd.TextAlign"), System.Drawing.ContentAlignment)
        Me.SyncWithPC_Cmd.Visible = CType(resources.GetObject("SyncWithPC_Cmd.Visible"), Boolean)
        '
        'DateTimeGb
        '
        Me.DateTimeGb.AccessibleDescription = resources.GetString("DateTimeGb.AccessibleDescription")
        Me.DateTimeGb.AccessibleName = resources.GetString("DateTimeGb.AccessibleName")
        Me.DateTimeGb.Anchor = CType(resources.GetObject("DateTimeGb.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.DateTimeGb.BackgroundImage = CType(resources.GetObject("DateTimeGb.BackgroundImage"), System.Drawing.Image)
        Me.DateTimeGb.Controls.Add(Me.Euro2Rad)
        Me.DateTimeGb.Controls.Add(Me.Euro1Rad)
        Me.DateTimeGb.Controls.Add(Me.USRad)
        Me.DateTimeGb.Dock = CType(resources.GetObject("DateTimeGb.Dock"), System.Windows.Forms.DockStyle)
        Me.DateTimeGb.Enabled = CType(resources.GetObject("DateTimeGb.Enabled"), Boolean)
        Me.DateTimeGb.Font = CType(resources.GetObject("DateTimeGb.Font"), System.Drawing.Font)
        Me.DateTimeGb.ForeColor = System.Drawing.Color.Blue
        Me.DateTimeGb.ImeMode = CType(resources.GetObject("DateTimeGb.ImeMode"), System.Windows.Forms.ImeMode)
        Me.DateTimeGb.Location = CType(resources.GetObject("DateTimeGb.Location"), System.Drawing.Point)
        Me.DateTimeGb.Name = "DateTimeGb"
        Me.DateTimeGb.RightToLeft = CType(resources.GetObject("DateTimeGb.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.DateTimeGb.Size = CType(resources.GetObject("DateTimeGb.Size"), System.Drawing.Size)
        Me.DateTimeGb.TabIndex = CType(resources.GetObject("DateTimeGb.TabIndex"), Integer)
        Me.DateTimeGb.TabStop = False
        Me.DateTimeGb.Tag = "0530"
        Me.DateTimeGb.Text = resources.GetString("DateTimeGb.Text")
        Me.DateTimeGb.Visible = CType(resources.GetObject("DateTimeGb.Visible"), Boolean)
        '
        'Euro2Rad
        '
        Me.Euro2Rad.AccessibleDescription = resources.GetString("Euro2Rad.AccessibleDescription")
        Me.Euro2Rad.AccessibleName = resources.GetString("Euro2Rad.AccessibleName")
        Me.Euro2Rad.Anchor = CType(resources.GetObject("Euro2Rad.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Euro2Rad.Appearance = CType(resources.GetObject("Euro2Rad.Appearance"), System.Windows.Forms.Appearance)
        Me.Euro2Rad.BackgroundImage = CType(resources.GetObject("Euro2Rad.BackgroundImage"), System.Drawing.Image)
        Me.Euro2Rad.CheckAlign = CType(resources.GetObject("Euro2Rad.CheckAlign"), System.Drawing.ContentAlignment)
        Me.Euro2Rad.Dock = CType(resources.GetObject("Euro2Rad.Dock"), System.Windows.Forms.DockStyle)
        Me.Euro2Rad.Enabled = CType(resources.GetObject("Euro2Rad.Enabled"), Boolean)
        Me.Euro2Rad.FlatStyle = CType(resources.GetObject("Euro2Rad.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.Euro2Rad.Font = CType(resources.GetObject("Euro2Rad.Font"), System.Drawing.Font)
        Me.Euro2Rad.ForeColor = System.Drawing.Color.Black
        Me.Euro2Rad.Image = CType(resources.GetObject("Euro2Rad.Image"), System.Drawing.Image)
        Me.Euro2Rad.ImageAlign = CType(resources.GetObject("Euro2Rad.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Euro2Rad.ImageIndex = CType(resources.GetObject("Euro2Rad.ImageIndex"), Integer)
        Me.Euro2Rad.ImeMode = CType(resources.GetObject("Euro2Rad.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Euro2Rad.Location = CType(resources.GetObject("Euro2Rad.Location"), System.Drawing.Point)
        Me.Euro2Rad.Name = "Euro2Rad"
        Me.Euro2Rad.RightToLeft = CType(resources.GetObject("Euro2Rad.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Euro2Rad.Size = CType(resources.GetObject("Euro2Rad.Size"), System.Drawing.Size)
        Me.Euro2Rad.TabIndex = CType(resources.GetObject("Euro2Rad.TabIndex"), Integer)
        Me.Euro2Rad.Tag = "0533"
        Me.Euro2Rad.Text = resources.GetString("Euro2Rad.Text")
        Me.Euro2Rad.TextAlign = CType(resources.GetObject("Euro2Rad.TextAlign"), System.Drawing.ContentAlignment)
        Me.Euro2Rad.Visible = CType(resources.GetObject("Euro2Rad.Visible"), Boolean)
        '
        'Euro1Rad
        '
        Me.Euro1Rad.AccessibleDescription = resources.GetString("Euro1Rad.AccessibleDescription")
        Me.Euro1Rad.AccessibleName = resources.GetString("Euro1Rad.AccessibleName")
        Me.Euro1Rad.Anchor = CType(resources.GetObject("Euro1Rad.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Euro1Rad.Appearance = CType(resources.GetObject("Euro1Rad.Appearance"), System.Windows.Forms.Appearance)
        Me.Euro1Rad.BackgroundImage = CType(resources.GetObject("Euro1Rad.BackgroundImage"), System.Drawing.Image)
        Me.Euro1Rad.CheckAlign = CType(resources.GetObject("Euro1Rad.CheckAlign"), System.Drawing.ContentAlignment)
        Me.Euro1Rad.Dock = CType(resources.GetObject("Euro1Rad.Dock"), System.Windows.Forms.DockStyle)
        Me.Euro1Rad.Enabled = CType(resources.GetObject("Euro1Rad.Enabled"), Boolean)
        Me.Euro1Rad.FlatStyle = CType(resources.GetObject("Euro1Rad.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.Euro1Rad.Font = CType(resources.GetObject("Euro1Rad.Font"), System.Drawing.Font)
        Me.Euro1Rad.ForeColor = System.Drawing.Color.Black
        Me.Euro1Rad.Image = CType(resources.GetObject("Euro1Rad.Image"), System.Drawing.Image)
        Me.Euro1Rad.ImageAlign = CType(resources.GetObject("Euro1Rad.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Euro1Rad.ImageIndex = CType(resources.GetObject("Euro1Rad.ImageIndex"), Integer)
        Me.Euro1Rad.ImeMode = CType(resources.GetObject("Euro1Rad.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Euro1Rad.Location = CType(resources.GetObject("Euro1Rad.Location"), System.Drawing.Point)
        Me.Euro1Rad.Name = "Euro1Rad"
        Me.Euro1Rad.RightToLeft = CType(resources.GetObject("Euro1Rad.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Euro1Rad.Size = CType(resources.GetObject("Euro1Rad.Size"), System.Drawing.Size)
        Me.Euro1Rad.TabIndex = CType(resources.GetObject("Euro1Rad.TabIndex"), Integer)
        Me.Euro1Rad.Tag = "0532"
        Me.Euro1Rad.Text = resources.GetString("Euro1Rad.Text")
        Me.Euro1Rad.TextAlign = CType(resources.GetObject("Euro1Rad.TextAlign"), System.Drawing.ContentAlignment)
        Me.Euro1Rad.Visible = CType(resources.GetObject("Euro1Rad.Visible"), Boolean)
        '
        'USRad
        '
        Me.USRad.AccessibleDescription = resources.GetString("USRad.AccessibleDescription")
        Me.USRad.AccessibleName = resources.GetString("USRad.AccessibleName")
        Me.USRad.Anchor = CType(resources.GetObject("USRad.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.USRad.Appearance = CType(resources.GetObject("USRad.Appearance"), System.Windows.Forms.Appearance)
        Me.USRad.BackgroundImage = CType(resources.GetObject("USRad.BackgroundImage"), System.Drawing.Image)
        Me.USRad.CheckAlign = CType(resources.GetObject("USRad.CheckAlign"), System.Drawing.ContentAlignment)
        Me.USRad.Dock = CType(resources.GetObject("USRad.Dock"), System.Windows.Forms.DockStyle)
        Me.USRad.Enabled = CType(resources.GetObject("USRad.Enabled"), Boolean)
        Me.USRad.FlatStyle = CType(resources.GetObject("USRad.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.USRad.Font = CType(resources.GetObject("USRad.Font"), System.Drawing.Font)
        Me.USRad.ForeColor = System.Drawing.Color.Black
        Me.USRad.Image = CType(resources.GetObject("USRad.Image"), System.Drawing.Image)
        Me.USRad.ImageAlign = CType(resources.GetObject("USRad.ImageAlign"), System.Drawing.ContentAlignment)
        Me.USRad.ImageIndex = CType(resources.GetObject("USRad.ImageIndex"), Integer)
        Me.USRad.ImeMode = CType(resources.GetObject("USRad.ImeMode"), System.Windows.Forms.ImeMode)
        Me.USRad.Location = CType(resources.GetObject("USRad.Location"), System.Drawing.Point)
        Me.USRad.Name = "USRad"
        Me.USRad.RightToLeft = CType(resources.GetObject("USRad.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.USRad.Size = CType(resources.GetObject("USRad.Size"), System.Drawing.Size)
        Me.USRad.TabIndex = CType(resources.GetObject("USRad.TabIndex"), Integer)
        Me.USRad.Tag = "0531"
        Me.USRad.Text = resources.GetString("USRad.Text")
        Me.USRad.TextAlign = CType(resources.GetObject("USRad.TextAlign"), System.Drawing.ContentAlignment)
        Me.USRad.Visible = CType(resources.GetObject("USRad.Visible"), Boolean)
        '
        'KWDayCalander
        '
        Me.KWDayCalander.AccessibleDescription = resources.GetString("KWDayCalander.AccessibleDescription")
        Me.KWDayCalander.AccessibleName = resources.GetString("KWDayCalander.AccessibleName")
        Me.KWDayCalander.Anchor = CType(resources.GetObject("KWDayCalander.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.KWDayCalander.AnnuallyBoldedDates = CType(resources.GetObject("KWDayCalander.AnnuallyBoldedDates"), System.DateTime())
        Me.KWDayCalander.BackgroundImage = CType(resources.GetObject("KWDayCalander.BackgroundImage"), System.Drawing.Image)
        Me.KWDayCalander.BoldedDates = CType(resources.GetObject("KWDayCalander.BoldedDates"), System.DateTime())
        Me.KWDayCalander.CalendarDimensions = CType(resources.GetObject("KWDayCalander.CalendarDimensions"), System.Drawing.Size)
        Me.KWDayCalander.Dock = CType(resources.GetObject("KWDayCalander.Dock"), System.Windows.Forms.DockStyle)
        Me.KWDayCalander.Enabled = CType(resources.GetObject("KWDayCalander.Enabled"), Boolean)
        Me.KWDayCalander.FirstDayOfWeek = CType(resources.GetObject("KWDayCalander.FirstDayOfWeek"), System.Windows.Forms.Day)
        Me.KWDayCalander.Font = CType(resources.GetObject("KWDayCalander.Font"), System.Drawing.Font)
        Me.KWDayCalander.ImeMode = CType(resources.GetObject("KWDayCalander.ImeMode"), System.Windows.Forms.ImeMode)
        Me.KWDayCalander.Location = CType(resources.GetObject("KWDayCalander.Location"), System.Drawing.Point)
        Me.KWDayCalander.MonthlyBoldedDates = CType(resources.GetObject("KWDayCalander.MonthlyBoldedDates"), System.DateTime())
        Me.KWDayCalander.Name = "KWDayCalander"
        Me.KWDayCalander.RightToLeft = CType(resources.GetObject("KWDayCalander.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.KWDayCalander.ShowWeekNumbers = CType(resources.GetObject("KWDayCalander.ShowWeekNumbers"), Boolean)
        Me.KWDayCalander.Size = CType(resources.GetObject("KWDayCalander.Size"), System.Drawing.Size)
        Me.KWDayCalander.TabIndex = CType(resources.GetObject("KWDayCalander.TabIndex"), Integer)
        Me.KWDayCalander.Visible = CType(resources.GetObject("KWDayCalander.Visible"), Boolean)
        '
        'TabPage2
        '
        Me.TabPage2.AccessibleDescription = resources.GetString("TabPage2.AccessibleDescription")
        Me.TabPage2.AccessibleName = resources.GetString("TabPage2.AccessibleName")
        Me.TabPage2.Anchor = CType(resources.GetObject("TabPage2.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.TabPage2.AutoScroll = CType(resources.GetObject("TabPage2.AutoScroll"), Boolean)
        Me.TabPage2.AutoScrollMargin = CType(resources.GetObject("TabPage2.AutoScrollMargin"), System.Drawing.Size)
        Me.TabPage2.AutoScrollMinSize = CType(resources.GetObject("TabPage2.AutoScrollMinSize"), System.Drawing.Size)
        Me.TabPage2.BackgroundImage = CType(resources.GetObject("TabPage2.BackgroundImage"), System.Drawing.Image)
        Me.TabPage2.Controls.Add(Me.Line2)
        Me.TabPage2.Controls.Add(Me.Comp_lbl)
        Me.TabPage2.Controls.Add(Me.Line1)
        Me.TabPage2.Dock = CType(resources.GetObject("TabPage2.Dock"), System.Windows.Forms.DockStyle)
        Me.TabPage2.Enabled = CType(resources.GetObject("TabPage2.Enabled"), Boolean)
        Me.TabPage2.Font = CType(resources.GetObject("TabPage2.Font"), System.Drawing.Font)
        Me.TabPage2.ImageIndex = CType(resources.GetObject("TabPage2.ImageIndex"), Integer)
        Me.TabPage2.ImeMode = CType(resources.GetObject("TabPage2.ImeMode"), System.Windows.Forms.ImeMode)
        Me.TabPage2.Location = CType(resources.GetObject("TabPage2.Location"), System.Drawing.Point)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.RightToLeft = CType(resources.GetObject("TabPage2.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.TabPage2.Size = CType(resources.GetObject("TabPage2.Size"), System.Drawing.Size)
        Me.TabPage2.TabIndex = CType(resources.GetObject("TabPage2.TabIndex"), Integer)
        Me.TabPage2.Tag = "0527"
        Me.TabPage2.Text = resources.GetString("TabPage2.Text")
        Me.TabPage2.ToolTipText = resources.GetString("TabPage2.ToolTipText")
        Me.TabPage2.Visible = CType(resources.GetObject("TabPage2.Visible"), Boolean)
        '
        'Line2
        '
        Me.Line2.AccessibleDescription = resources.GetString("Line2.AccessibleDescription")
        Me.Line2.AccessibleName = resources.GetString("Line2.AccessibleName")
        Me.Line2.Anchor = CType(resources.GetObject("Line2.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Line2.AutoSize = CType(resources.GetObject("Line2.AutoSize"), Boolean)
        Me.Line2.BackgroundImage = CType(resources.GetObject("Line2.BackgroundImage"), System.Drawing.Image)
        Me.Line2.Dock = CType(resources.GetObject("Line2.Dock"), System.Windows.Forms.DockStyle)
        Me.Line2.Enabled = CType(resources.GetObject("Line2.Enabled"), Boolean)
        Me.Line2.Font = CType(resources.GetObject("Line2.Font"), System.Drawing.Font)
        Me.Line2.ImeMode = CType(resources.GetObject("Line2.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Line2.Location = CType(resources.GetObject("Line2.Location"), System.Drawing.Point)
        Me.Line2.MaxLength = CType(resources.GetObject("Line2.MaxLength"), Integer)
        Me.Line2.Multiline = CType(resources.GetObject("Line2.Multiline"), Boolean)
        Me.Line2.Name = "Line2"
        Me.Line2.PasswordChar = CType(resources.GetObject("Line2.PasswordChar"), Char)
        Me.Line2.RightToLeft = CType(resources.GetObject("Line2.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.InitializeComponentPart2()
        Me.InitializeComponentPart3()
        Me.InitializeComponentPart4()
        Me.InitializeComponentPart5()
    End Sub

End Class
