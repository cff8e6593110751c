Partial Public Class frmSetup
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart2()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmSetup))
        '
        'Line2
        '
        Me.Line2.ScrollBars = CType(resources.GetObject("Line2.ScrollBars"), System.Windows.Forms.ScrollBars)
        Me.Line2.Size = CType(resources.GetObject("Line2.Size"), System.Drawing.Size)
        Me.Line2.TabIndex = CType(resources.GetObject("Line2.TabIndex"), Integer)
        Me.Line2.Text = resources.GetString("Line2.Text")
        Me.Line2.TextAlign = CType(resources.GetObject("Line2.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.Line2.Visible = CType(resources.GetObject("Line2.Visible"), Boolean)
        Me.Line2.WordWrap = CType(resources.GetObject("Line2.WordWrap"), Boolean)
        '
        'Comp_lbl
        '
        Me.Comp_lbl.AccessibleDescription = resources.GetString("Comp_lbl.AccessibleDescription")
        Me.Comp_lbl.AccessibleName = resources.GetString("Comp_lbl.AccessibleName")
        Me.Comp_lbl.Anchor = CType(resources.GetObject("Comp_lbl.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Comp_lbl.AutoSize = CType(resources.GetObject("Comp_lbl.AutoSize"), Boolean)
        Me.Comp_lbl.Dock = CType(resources.GetObject("Comp_lbl.Dock"), System.Windows.Forms.DockStyle)
        Me.Comp_lbl.Enabled = CType(resources.GetObject("Comp_lbl.Enabled"), Boolean)
        Me.Comp_lbl.Font = CType(resources.GetObject("Comp_lbl.Font"), System.Drawing.Font)
        Me.Comp_lbl.Image = CType(resources.GetObject("Comp_lbl.Image"), System.Drawing.Image)
        Me.Comp_lbl.ImageAlign = CType(resources.GetObject("Comp_lbl.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Comp_lbl.ImageIndex = CType(resources.GetObject("Comp_lbl.ImageIndex"), Integer)
        Me.Comp_lbl.ImeMode = CType(resources.GetObject("Comp_lbl.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Comp_lbl.Location = CType(resources.GetObject("Comp_lbl.Location"), System.Drawing.Point)
        Me.Comp_lbl.Name = "Comp_lbl"
        Me.Comp_lbl.RightToLeft = CType(resources.GetObject("Comp_lbl.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Comp_lbl.Size = CType(resources.GetObject("Comp_lbl.Size"), System.Drawing.Size)
        Me.Comp_lbl.TabIndex = CType(resources.GetObject("Comp_lbl.TabIndex"), Integer)
        Me.Comp_lbl.Tag = "0539"
        Me.Comp_lbl.Text = resources.GetString("Comp_lbl.Text")
        Me.Comp_lbl.TextAlign = CType(resources.GetObject("Comp_lbl.TextAlign"), System.Drawing.ContentAlignment)
        Me.Comp_lbl.Visible = CType(resources.GetObject("Comp_lbl.Visible"), Boolean)
        '
        'Line1
        '
        Me.Line1.AccessibleDescription = resources.GetString("Line1.AccessibleDescription")
        Me.Line1.AccessibleName = resources.GetString("Line1.AccessibleName")
        Me.Line1.Anchor = CType(resources.GetObject("Line1.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Line1.AutoSize = CType(resources.GetObject("Line1.AutoSize"), Boolean)
        Me.Line1.BackgroundImage = CType(resources.GetObject("Line1.BackgroundImage"), System.Drawing.Image)
        Me.Line1.Dock = CType(resources.GetObject("Line1.Dock"), System.Windows.Forms.DockStyle)
        Me.Line1.Enabled = CType(resources.GetObject("Line1.Enabled"), Boolean)
        Me.Line1.Font = CType(resources.GetObject("Line1.Font"), System.Drawing.Font)
        Me.Line1.ImeMode = CType(resources.GetObject("Line1.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Line1.Location = CType(resources.GetObject("Line1.Location"), System.Drawing.Point)
        Me.Line1.MaxLength = CType(resources.GetObject("Line1.MaxLength"), Integer)
        Me.Line1.Multiline = CType(resources.GetObject("Line1.Multiline"), Boolean)
        Me.Line1.Name = "Line1"
        Me.Line1.PasswordChar = CType(resources.GetObject("Line1.PasswordChar"), Char)
        Me.Line1.RightToLeft = CType(resources.GetObject("Line1.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Line1.ScrollBars = CType(resources.GetObject("Line1.ScrollBars"), System.Windows.Forms.ScrollBars)
        Me.Line1.Size = CType(resources.GetObject("Line1.Size"), System.Drawing.Size)
        Me.Line1.TabIndex = CType(resources.GetObject("Line1.TabIndex"), Integer)
        Me.Line1.Text = resources.GetString("Line1.Text")
        Me.Line1.TextAlign = CType(resources.GetObject("Line1.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.Line1.Visible = CType(resources.GetObject("Line1.Visible"), Boolean)
        Me.Line1.WordWrap = CType(resources.GetObject("Line1.WordWrap"), Boolean)
        '
        'TabPage3
        '
        Me.TabPage3.AccessibleDescription = resources.GetString("TabPage3.AccessibleDescription")
        Me.TabPage3.AccessibleName = resources.GetString("TabPage3.AccessibleName")
        Me.TabPage3.Anchor = CType(resources.GetObject("TabPage3.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.TabPage3.AutoScroll = CType(resources.GetObject("TabPage3.AutoScroll"), Boolean)
        Me.TabPage3.AutoScrollMargin = CType(resources.GetObject("TabPage3.AutoScrollMargin"), System.Drawing.Size)
        Me.TabPage3.AutoScrollMinSize = CType(resources.GetObject("TabPage3.AutoScrollMinSize"), System.Drawing.Size)
        Me.TabPage3.BackgroundImage = CType(resources.GetObject("TabPage3.BackgroundImage"), System.Drawing.Image)
        Me.TabPage3.Controls.Add(Me.EnableAlarmRelayCB)
        Me.TabPage3.Controls.Add(Me.EnableAlarm_gb)
        Me.TabPage3.Controls.Add(Me.Alm_Sound_GB)
        Me.TabPage3.Dock = CType(resources.GetObject("TabPage3.Dock"), System.Windows.Forms.DockStyle)
        Me.TabPage3.Enabled = CType(resources.GetObject("TabPage3.Enabled"), Boolean)
        Me.TabPage3.Font = CType(resources.GetObject("TabPage3.Font"), System.Drawing.Font)
        Me.TabPage3.ImageIndex = CType(resources.GetObject("TabPage3.ImageIndex"), Integer)
        Me.TabPage3.ImeMode = CType(resources.GetObject("TabPage3.ImeMode"), System.Windows.Forms.ImeMode)
        Me.TabPage3.Location = CType(resources.GetObject("TabPage3.Location"), System.Drawing.Point)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.RightToLeft = CType(resources.GetObject("TabPage3.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.TabPage3.Size = CType(resources.GetObject("TabPage3.Size"), System.Drawing.Size)
        Me.TabPage3.TabIndex = CType(resources.GetObject("TabPage3.TabIndex"), Integer)
        Me.TabPage3.Tag = "0528"
        Me.TabPage3.Text = resources.GetString("TabPage3.Text")
        Me.TabPage3.ToolTipText = resources.GetString("TabPage3.ToolTipText")
        Me.TabPage3.Visible = CType(resources.GetObject("TabPage3.Visible"), Boolean)
        '
        'EnableAlarmRelayCB
        '
        Me.EnableAlarmRelayCB.AccessibleDescription = resources.GetString("EnableAlarmRelayCB.AccessibleDescription")
        Me.EnableAlarmRelayCB.AccessibleName = resources.GetString("EnableAlarmRelayCB.AccessibleName")
        Me.EnableAlarmRelayCB.Anchor = CType(resources.GetObject("EnableAlarmRelayCB.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.EnableAlarmRelayCB.Appearance = CType(resources.GetObject("EnableAlarmRelayCB.Appearance"), System.Windows.Forms.Appearance)
        Me.EnableAlarmRelayCB.BackgroundImage = CType(resources.GetObject("EnableAlarmRelayCB.BackgroundImage"), System.Drawing.Image)
        Me.EnableAlarmRelayCB.CheckAlign = CType(resources.GetObject("EnableAlarmRelayCB.CheckAlign"), System.Drawing.ContentAlignment)
        Me.EnableAlarmRelayCB.Dock = CType(resources.GetObject("EnableAlarmRelayCB.Dock"), System.Windows.Forms.DockStyle)
        Me.EnableAlarmRelayCB.Enabled = CType(resources.GetObject("EnableAlarmRelayCB.Enabled"), Boolean)
        Me.EnableAlarmRelayCB.FlatStyle = CType(resources.GetObject("EnableAlarmRelayCB.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.EnableAlarmRelayCB.Font = CType(resources.GetObject("EnableAlarmRelayCB.Font"), System.Drawing.Font)
        Me.EnableAlarmRelayCB.ForeColor = System.Drawing.Color.Blue
        Me.EnableAlarmRelayCB.Image = CType(resources.GetObject("EnableAlarmRelayCB.Image"), System.Drawing.Image)
        Me.EnableAlarmRelayCB.ImageAlign = CType(resources.GetObject("EnableAlarmRelayCB.ImageAlign"), System.Drawing.ContentAlignment)
        Me.EnableAlarmRelayCB.ImageIndex = CType(resources.GetObject("EnableAlarmRelayCB.ImageIndex"), Integer)
        Me.EnableAlarmRelayCB.ImeMode = CType(resources.GetObject("EnableAlarmRelayCB.ImeMode"), System.Windows.Forms.ImeMode)
        Me.EnableAlarmRelayCB.Location = CType(resources.GetObject("EnableAlarmRelayCB.Location"), System.Drawing.Point)
        Me.EnableAlarmRelayCB.Name = "EnableAlarmRelayCB"
        Me.EnableAlarmRelayCB.RightToLeft = CType(resources.GetObject("EnableAlarmRelayCB.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.EnableAlarmRelayCB.Size = CType(resources.GetObject("EnableAlarmRelayCB.Size"), System.Drawing.Size)
        Me.EnableAlarmRelayCB.TabIndex = CType(resources.GetObject("EnableAlarmRelayCB.TabIndex"), Integer)
        Me.EnableAlarmRelayCB.Tag = "0548"
        Me.EnableAlarmRelayCB.Text = resources.GetString("EnableAlarmRelayCB.Text")
        Me.EnableAlarmRelayCB.TextAlign = CType(resources.GetObject("EnableAlarmRelayCB.TextAlign"), System.Drawing.ContentAlignment)
        Me.EnableAlarmRelayCB.Visible = CType(resources.GetObject("EnableAlarmRelayCB.Visible"), Boolean)
        '
        'EnableAlarm_gb
        '
        Me.EnableAlarm_gb.AccessibleDescription = resources.GetString("EnableAlarm_gb.AccessibleDescription")
        Me.EnableAlarm_gb.AccessibleName = resources.GetString("EnableAlarm_gb.AccessibleName")
        Me.EnableAlarm_gb.Anchor = CType(resources.GetObject("EnableAlarm_gb.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.EnableAlarm_gb.BackgroundImage = CType(resources.GetObject("EnableAlarm_gb.BackgroundImage"), System.Drawing.Image)
        Me.EnableAlarm_gb.Controls.Add(Me.AccessEnableAlmCB)
        Me.EnableAlarm_gb.Controls.Add(Me.KeyNotTakenAlmCB)
        Me.EnableAlarm_gb.Controls.Add(Me.ArchiveWarnAlmCB)
        Me.EnableAlarm_gb.Dock = CType(resources.GetObject("EnableAlarm_gb.Dock"), System.Windows.Forms.DockStyle)
        Me.EnableAlarm_gb.Enabled = CType(resources.GetObject("EnableAlarm_gb.Enabled"), Boolean)
        Me.EnableAlarm_gb.Font = CType(resources.GetObject("EnableAlarm_gb.Font"), System.Drawing.Font)
        Me.EnableAlarm_gb.ForeColor = System.Drawing.Color.Blue
        Me.EnableAlarm_gb.ImeMode = CType(resources.GetObject("EnableAlarm_gb.ImeMode"), System.Windows.Forms.ImeMode)
        Me.EnableAlarm_gb.Location = CType(resources.GetObject("EnableAlarm_gb.Location"), System.Drawing.Point)
        Me.EnableAlarm_gb.Name = "EnableAlarm_gb"
        Me.EnableAlarm_gb.RightToLeft = CType(resources.GetObject("EnableAlarm_gb.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.EnableAlarm_gb.Size = CType(resources.GetObject("EnableAlarm_gb.Size"), System.Drawing.Size)
        Me.EnableAlarm_gb.TabIndex = CType(resources.GetObject("EnableAlarm_gb.TabIndex"), Integer)
        Me.EnableAlarm_gb.TabStop = False
        Me.EnableAlarm_gb.Tag = "0540"
        Me.EnableAlarm_gb.Text = resources.GetString("EnableAlarm_gb.Text")
        Me.EnableAlarm_gb.Visible = CType(resources.GetObject("EnableAlarm_gb.Visible"), Boolean)
        '
        'AccessEnableAlmCB
        '
        Me.AccessEnableAlmCB.AccessibleDescription = resources.GetString("AccessEnableAlmCB.AccessibleDescription")
        Me.AccessEnableAlmCB.AccessibleName = resources.GetString("AccessEnableAlmCB.AccessibleName")
        Me.AccessEnableAlmCB.Anchor = CType(resources.GetObject("AccessEnableAlmCB.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.AccessEnableAlmCB.Appearance = CType(resources.GetObject("AccessEnableAlmCB.Appearance"), System.Windows.Forms.Appearance)
        Me.AccessEnableAlmCB.BackgroundImage = CType(resources.GetObject("AccessEnableAlmCB.BackgroundImage"), System.Drawing.Image)
        Me.AccessEnableAlmCB.CheckAlign = CType(resources.GetObject("AccessEnableAlmCB.CheckAlign"), System.Drawing.ContentAlignment)
        Me.AccessEnableAlmCB.Dock = CType(resources.GetObject("AccessEnableAlmCB.Dock"), System.Windows.Forms.DockStyle)
        Me.AccessEnableAlmCB.Enabled = CType(resources.GetObject("AccessEnableAlmCB.Enabled"), Boolean)
        Me.AccessEnableAlmCB.FlatStyle = CType(resources.GetObject("AccessEnableAlmCB.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.AccessEnableAlmCB.Font = CType(resources.GetObject("AccessEnableAlmCB.Font"), System.Drawing.Font)
        Me.AccessEnableAlmCB.Image = CType(resources.GetObject("AccessEnableAlmCB.Image"), System.Drawing.Image)
        Me.AccessEnableAlmCB.ImageAlign = CType(resources.GetObject("AccessEnableAlmCB.ImageAlign"), System.Drawing.ContentAlignment)
        Me.AccessEnableAlmCB.ImageIndex = CType(resources.GetObject("AccessEnableAlmCB.ImageIndex"), Integer)
        Me.AccessEnableAlmCB.ImeMode = CType(resources.GetObject("AccessEnableAlmCB.ImeMode"), System.Windows.Forms.ImeMode)
        Me.AccessEnableAlmCB.Location = CType(resources.GetObject("AccessEnableAlmCB.Location"), System.Drawing.Point)
        Me.AccessEnableAlmCB.Name = "AccessEnableAlmCB"
        Me.AccessEnableAlmCB.RightToLeft = CType(resources.GetObject("AccessEnableAlmCB.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.AccessEnableAlmCB.Size = CType(resources.GetObject("AccessEnableAlmCB.Size"), System.Drawing.Size)
        Me.AccessEnableAlmCB.TabIndex = CType(resources.GetObject("AccessEnableAlmCB.TabIndex"), Integer)
        Me.AccessEnableAlmCB.Tag = "0543"
        Me.AccessEnableAlmCB.Text = resources.GetString("AccessEnableAlmCB.Text")
        Me.AccessEnableAlmCB.TextAlign = CType(resources.GetObject("AccessEnableAlmCB.TextAlign"), System.Drawing.ContentAlignment)
        Me.AccessEnableAlmCB.Visible = CType(resources.GetObject("AccessEnableAlmCB.Visible"), Boolean)
        '
        'KeyNotTakenAlmCB
        '
        Me.KeyNotTakenAlmCB.AccessibleDescription = resources.GetString("KeyNotTakenAlmCB.AccessibleDescription")
        Me.KeyNotTakenAlmCB.AccessibleName = resources.GetString("KeyNotTakenAlmCB.AccessibleName")
        Me.KeyNotTakenAlmCB.Anchor = CType(resources.GetObject("KeyNotTakenAlmCB.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.KeyNotTakenAlmCB.Appearance = CType(resources.GetObject("KeyNotTakenAlmCB.Appearance"), System.Windows.Forms.Appearance)
        Me.KeyNotTakenAlmCB.BackgroundImage = CType(resources.GetObject("KeyNotTakenAlmCB.BackgroundImage"), System.Drawing.Image)
        Me.KeyNotTakenAlmCB.CheckAlign = CType(resources.GetObject("KeyNotTakenAlmCB.CheckAlign"), System.Drawing.ContentAlignment)
        Me.KeyNotTakenAlmCB.Dock = CType(resources.GetObject("KeyNotTakenAlmCB.Dock"), System.Windows.Forms.DockStyle)
        Me.KeyNotTakenAlmCB.Enabled = CType(resources.GetObject("KeyNotTakenAlmCB.Enabled"), Boolean)
        Me.KeyNotTakenAlmCB.FlatStyle = CType(resources.GetObject("KeyNotTakenAlmCB.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.KeyNotTakenAlmCB.Font = CType(resources.GetObject("KeyNotTakenAlmCB.Font"), System.Drawing.Font)
        Me.KeyNotTakenAlmCB.Image = CType(resources.GetObject("KeyNotTakenAlmCB.Image"), System.Drawing.Image)
        Me.KeyNotTakenAlmCB.ImageAlign = CType(resources.GetObject("KeyNotTakenAlmCB.ImageAlign"), System.Drawing.ContentAlignment)
        Me.KeyNotTakenAlmCB.ImageIndex = CType(resources.GetObject("KeyNotTakenAlmCB.ImageIndex"), Integer)
        Me.KeyNotTakenAlmCB.ImeMode = CType(resources.GetObject("KeyNotTakenAlmCB.ImeMode"), System.Windows.Forms.ImeMode)
        Me.KeyNotTakenAlmCB.Location = CType(resources.GetObject("KeyNotTakenAlmCB.Location"), System.Drawing.Point)
        Me.KeyNotTakenAlmCB.Name = "KeyNotTakenAlmCB"
        Me.KeyNotTakenAlmCB.RightToLeft = CType(resources.GetObject("KeyNotTakenAlmCB.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.KeyNotTakenAlmCB.Size = CType(resources.GetObject("KeyNotTakenAlmCB.Size"), System.Drawing.Size)
        Me.KeyNotTakenAlmCB.TabIndex = CType(resources.GetObject("KeyNotTakenAlmCB.TabIndex"), Integer)
        Me.KeyNotTakenAlmCB.Tag = "0541"
        Me.KeyNotTakenAlmCB.Text = resources.GetString("KeyNotTakenAlmCB.Text")
        Me.KeyNotTakenAlmCB.TextAlign = CType(resources.GetObject("KeyNotTakenAlmCB.TextAlign"), System.Drawing.ContentAlignment)
        Me.KeyNotTakenAlmCB.Visible = CType(resources.GetObject("KeyNotTakenAlmCB.Visible"), Boolean)
        '
        'ArchiveWarnAlmCB
        '
        Me.ArchiveWarnAlmCB.AccessibleDescription = resources.GetString("ArchiveWarnAlmCB.AccessibleDescription")
        Me.ArchiveWarnAlmCB.AccessibleName = resources.GetString("ArchiveWarnAlmCB.AccessibleName")
        Me.ArchiveWarnAlmCB.Anchor = CType(resources.GetObject("ArchiveWarnAlmCB.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.ArchiveWarnAlmCB.Appearance = CType(resources.GetObject("ArchiveWarnAlmCB.Appearance"), System.Windows.Forms.Appearance)
        Me.ArchiveWarnAlmCB.BackgroundImage = CType(resources.GetObject("ArchiveWarnAlmCB.BackgroundImage"), System.Drawing.Image)
        Me.ArchiveWarnAlmCB.CheckAlign = CType(resources.GetObject("ArchiveWarnAlmCB.CheckAlign"), System.Drawing.ContentAlignment)
        Me.ArchiveWarnAlmCB.Dock = CType(resources.GetObject("ArchiveWarnAlmCB.Dock"), System.Windows.Forms.DockStyle)
        Me.ArchiveWarnAlmCB.Enabled = CType(resources.GetObject("ArchiveWarnAlmCB.Enabled"), Boolean)
        Me.ArchiveWarnAlmCB.FlatStyle = CType(resources.GetObject("ArchiveWarnAlmCB.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.ArchiveWarnAlmCB.Font = CType(resources.GetObject("ArchiveWarnAlmCB.Font"), System.Drawing.Font)
        Me.ArchiveWarnAlmCB.Image = CType(resources.GetObject("ArchiveWarnAlmCB.Image"), System.Drawing.Image)
        Me.ArchiveWarnAlmCB.ImageAlign = CType(resources.GetObject("ArchiveWarnAlmCB.ImageAlign"), System.Drawing.ContentAlignment)
        Me.ArchiveWarnAlmCB.ImageIndex = CType(resources.GetObject("ArchiveWarnAlmCB.ImageIndex"), Integer)
        Me.ArchiveWarnAlmCB.ImeMode = CType(resources.GetObject("ArchiveWarnAlmCB.ImeMode"), System.Windows.Forms.ImeMode)
        Me.ArchiveWarnAlmCB.Location = CType(resources.GetObject("ArchiveWarnAlmCB.Location"), System.Drawing.Point)
        Me.ArchiveWarnAlmCB.Name = "ArchiveWarnAlmCB"
        Me.ArchiveWarnAlmCB.RightToLeft = CType(resources.GetObject("ArchiveWarnAlmCB.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ArchiveWarnAlmCB.Size = CType(resources.GetObject("ArchiveWarnAlmCB.Size"), System.Drawing.Size)
        Me.ArchiveWarnAlmCB.TabIndex = CType(resources.GetObject("ArchiveWarnAlmCB.TabIndex"), Integer)
        Me.ArchiveWarnAlmCB.Tag = "0542"
        Me.ArchiveWarnAlmCB.Text = resources.GetString("ArchiveWarnAlmCB.Text")
        Me.ArchiveWarnAlmCB.TextAlign = CType(resources.GetObject("ArchiveWarnAlmCB.TextAlign"), System.Drawing.ContentAlignment)
        Me.ArchiveWarnAlmCB.Visible = CType(resources.GetObject("ArchiveWarnAlmCB.Visible"), Boolean)
        '
        'Alm_Sound_GB
        '
        Me.Alm_Sound_GB.AccessibleDescription = resources.GetString("Alm_Sound_GB.AccessibleDescription")
        Me.Alm_Sound_GB.AccessibleName = resources.GetString("Alm_Sound_GB.AccessibleName")
        Me.Alm_Sound_GB.Anchor = CType(resources.GetObject("Alm_Sound_GB.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Alm_Sound_GB.BackgroundImage = CType(resources.GetObject("Alm_Sound_GB.BackgroundImage"), System.Drawing.Image)
        Me.Alm_Sound_GB.Controls.Add(Me.Alm_5Min_Rad)
        Me.Alm_Sound_GB.Controls.Add(Me.Alm_On_Rad)
        Me.Alm_Sound_GB.Controls.Add(Me.Alm_Off_Rad)
        Me.Alm_Sound_GB.Dock = CType(resources.GetObject("Alm_Sound_GB.Dock"), System.Windows.Forms.DockStyle)
        Me.Alm_Sound_GB.Enabled = CType(resources.GetObject("Alm_Sound_GB.Enabled"), Boolean)
        Me.Alm_Sound_GB.Font = CType(resources.GetObject("Alm_Sound_GB.Font"), System.Drawing.Font)
        Me.Alm_Sound_GB.ForeColor = System.Drawing.Color.Blue
        Me.Alm_Sound_GB.ImeMode = CType(resources.GetObject("Alm_Sound_GB.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Alm_Sound_GB.Location = CType(resources.GetObject("Alm_Sound_GB.Location"), System.Drawing.Point)
        Me.Alm_Sound_GB.Name = "Alm_Sound_GB"
        Me.Alm_Sound_GB.RightToLeft = CType(resources.GetObject("Alm_Sound_GB.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Alm_Sound_GB.Size = CType(resources.GetObject("Alm_Sound_GB.Size"), System.Drawing.Size)
        Me.Alm_Sound_GB.TabIndex = CType(resources.GetObject("Alm_Sound_GB.TabIndex"), Integer)
        Me.Alm_Sound_GB.TabStop = False
        Me.Alm_Sound_GB.Tag = "0544"
        Me.Alm_Sound_GB.Text = resources.GetString("Alm_Sound_GB.Text")
        Me.Alm_Sound_GB.Visible = CType(resources.GetObject("Alm_Sound_GB.Visible"), Boolean)
        '
        'Alm_5Min_Rad
        '
        Me.Alm_5Min_Rad.AccessibleDescription = resources.GetString("Alm_5Min_Rad.AccessibleDescription")
        Me.Alm_5Min_Rad.AccessibleName = resources.GetString("Alm_5Min_Rad.AccessibleName")
        Me.Alm_5Min_Rad.Anchor = CType(resources.GetObject("Alm_5Min_Rad.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Alm_5Min_Rad.Appearance = CType(resources.GetObject("Alm_5Min_Rad.Appearance"), System.Windows.Forms.Appearance)
        Me.Alm_5Min_Rad.BackgroundImage = CType(resources.GetObject("Alm_5Min_Rad.BackgroundImage"), System.Drawing.Image)
        Me.Alm_5Min_Rad.CheckAlign = CType(resources.GetObject("Alm_5Min_Rad.CheckAlign"), System.Drawing.ContentAlignment)
        Me.Alm_5Min_Rad.Dock = CType(resources.GetObject("Alm_5Min_Rad.Dock"), System.Windows.Forms.DockStyle)
        Me.Alm_5Min_Rad.Enabled = CType(resources.GetObject("Alm_5Min_Rad.Enabled"), Boolean)
        Me.Alm_5Min_Rad.FlatStyle = CType(resources.GetObject("Alm_5Min_Rad.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.Alm_5Min_Rad.Font = CType(resources.GetObject("Alm_5Min_Rad.Font"), System.Drawing.Font)
        Me.Alm_5Min_Rad.Image = CType(resources.GetObject("Alm_5Min_Rad.Image"), System.Drawing.Image)
        Me.Alm_5Min_Rad.ImageAlign = CType(resources.GetObject("Alm_5Min_Rad.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Alm_5Min_Rad.ImageIndex = CType(resources.GetObject("Alm_5Min_Rad.ImageIndex"), Integer)
        Me.Alm_5Min_Rad.ImeMode = CType(resources.GetObject("Alm_5Min_Rad.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Alm_5Min_Rad.Location = CType(resources.GetObject("Alm_5Min_Rad.Location"), System.Drawing.Point)
        Me.Alm_5Min_Rad.Name = "Alm_5Min_Rad"
        Me.Alm_5Min_Rad.RightToLeft = CType(resources.GetObject("Alm_5Min_Rad.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Alm_5Min_Rad.Size = CType(resources.GetObject("Alm_5Min_Rad.Size"), System.Drawing.Size)
        Me.Alm_5Min_Rad.TabIndex = CType(resources.GetObject("Alm_5Min_Rad.TabIndex"), Integer)
        Me.Alm_5Min_Rad.Tag = "0547"
        Me.Alm_5Min_Rad.Text = resources.GetString("Alm_5Min_Rad.Text")
        Me.Alm_5Min_Rad.TextAlign = CType(resources.GetObject("Alm_5Min_Rad.TextAlign"), System.Drawing.ContentAlignment)
        Me.Alm_5Min_Rad.Visible = CType(resources.GetObject("Alm_5Min_Rad.Visible"), Boolean)
        '
        'Alm_On_Rad
        '
        Me.Alm_On_Rad.AccessibleDescription = resources.GetString("Alm_On_Rad.AccessibleDescription")
        Me.Alm_On_Rad.AccessibleName = resources.GetString("Alm_On_Rad.AccessibleName")
        Me.Alm_On_Rad.Anchor = CType(resources.GetObject("Alm_On_Rad.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Alm_On_Rad.Appearance = CType(resources.GetObject("Alm_On_Rad.Appearance"), System.Windows.Forms.Appearance)
        Me.Alm_On_Rad.BackgroundImage = CType(resources.GetObject("Alm_On_Rad.BackgroundImage"), System.Drawing.Image)
        Me.Alm_On_Rad.CheckAlign = CType(resources.GetObject("Alm_On_Rad.CheckAlign"), System.Drawing.ContentAlignment)
        Me.Alm_On_Rad.Dock = CType(resources.GetObject("Alm_On_Rad.Dock"), System.Windows.Forms.DockStyle)
        Me.Alm_On_Rad.Enabled = CType(resources.GetObject("Alm_On_Rad.Enabled"), Boolean)
        Me.Alm_On_Rad.FlatStyle = CType(resources.GetObject("Alm_On_Rad.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.Alm_On_Rad.Font = CType(resources.GetObject("Alm_On_Rad.Font"), System.Drawing.Font)
        Me.Alm_On_Rad.Image = CType(resources.GetObject("Alm_On_Rad.Image"), System.Drawing.Image)
        Me.Alm_On_Rad.ImageAlign = CType(resources.GetObject("Alm_On_Rad.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Alm_On_Rad.ImageIndex = CType(resources.GetObject("Alm_On_Rad.ImageIndex"), Integer)
        Me.Alm_On_Rad.ImeMode = CType(resources.GetObject("Alm_On_Rad.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Alm_On_Rad.Location = CType(resources.GetObject("Alm_On_Rad.Location"), System.Drawing.Point)
        Me.Alm_On_Rad.Name = "Alm_On_Rad"
        Me.Alm_On_Rad.RightToLeft = CType(resources.GetObject("Alm_On_Rad.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Alm_On_Rad.Size = CType(resources.GetObject("Alm_On_Rad.Size"), System.Drawing.Size)
        Me.Alm_On_Rad.TabIndex = CType(resources.GetObject("Alm_On_Rad.TabIndex"), Integer)
        Me.Alm_On_Rad.Tag = "0546"
        Me.Alm_On_Rad.Text = resources.GetString("Alm_On_Rad.Text")
        Me.Alm_On_Rad.TextAlign = CType(resources.GetObject("Alm_On_Rad.TextAlign"), System.Drawing.ContentAlignment)
        Me.Alm_On_Rad.Visible = CType(resources.GetObject("Alm_On_Rad.Visible"), Boolean)
        '
        'Alm_Off_Rad
        '
        Me.Alm_Off_Rad.AccessibleDescription = resources.GetString("Alm_Off_Rad.AccessibleDescription")
        Me.Alm_Off_Rad.AccessibleName = resources.GetString("Alm_Off_Rad.AccessibleName")
        Me.Alm_Off_Rad.Anchor = CType(resources.GetObject("Alm_Off_Rad.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Alm_Off_Rad.Appearance = CType(resources.GetObject("Alm_Off_Rad.Appearance"), System.Windows.Forms.Appearance)
        Me.Alm_Off_Rad.BackgroundImage = CType(resources.GetObject("Alm_Off_Rad.BackgroundImage"), System.Drawing.Image)
        Me.Alm_Off_Rad.CheckAlign = CType(resources.GetObject("Alm_Off_Rad.CheckAlign"), System.Drawing.ContentAlignment)
        Me.Alm_Off_Rad.Dock = CType(resources.GetObject("Alm_Off_Rad.Dock"), System.Windows.Forms.DockStyle)
        Me.Alm_Off_Rad.Enabled = CType(resources.GetObject("Alm_Off_Rad.Enabled"), Boolean)
        Me.Alm_Off_Rad.FlatStyle = CType(resources.GetObject("Alm_Off_Rad.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.Alm_Off_Rad.Font = CType(resources.GetObject("Alm_Off_Rad.Font"), System.Drawing.Font)
        Me.Alm_Off_Rad.Image = CType(resources.GetObject("Alm_Off_Rad.Image"), System.Drawing.Image)
        Me.Alm_Off_Rad.ImageAlign = CType(resources.GetObject("Alm_Off_Rad.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Alm_Off_Rad.ImageIndex = CType(resources.GetObject("Alm_Off_Rad.ImageIndex"), Integer)
        Me.Alm_Off_Rad.ImeMode = CType(resources.GetObject("Alm_Off_Rad.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Alm_Off_Rad.Location = CType(resources.GetObject("Alm_Off_Rad.Location"), System.Drawing.Point)
        Me.Alm_Off_Rad.Name = "Alm_Off_Rad"
        Me.Alm_Off_Rad.RightToLeft = CType(resources.GetObject("Alm_Off_Rad.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Alm_Off_Rad.Size = CType(resources.GetObject("Alm_Off_Rad.Size"), System.Drawing.Size)
        Me.Alm_Off_Rad.TabIndex = CType(resources.GetObject("Alm_Off_Rad.TabIndex"), Integer)
        Me.Alm_Off_Rad.Tag = "0545"
        Me.Alm_Off_Rad.Text = resources.GetString("Alm_Off_Rad.Text")
        Me.Alm_Off_Rad.TextAlign = CType(resources.GetObject("Alm_Off_Rad.TextAlign"), System.Drawing.ContentAlignment)
        Me.Alm_Off_Rad.Visible = CType(resources.GetObject("Alm_Off_Rad.Visible"), Boolean)
        '
        'TabPage4
        '
        Me.TabPage4.AccessibleDescription = resources.GetString("TabPage4.AccessibleDescription")
        Me.TabPage4.AccessibleName = resources.GetString("TabPage4.AccessibleName")
        Me.TabPage4.Anchor = CType(resources.GetObject("TabPage4.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.TabPage4.AutoScroll = CType(resources.GetObject("TabPage4.AutoScroll"), Boolean)
        Me.TabPage4.AutoScrollMargin = CType(resources.GetObject("TabPage4.AutoScrollMargin"), System.Drawing.Size)
        Me.TabPage4.AutoScrollMinSize = CType(resources.GetObject("TabPage4.AutoScrollMinSize"), System.Drawing.Size)
        Me.TabPage4.BackgroundImage = CType(resources.GetObject("TabPage4.BackgroundImage"), System.Drawing.Image)
        Me.TabPage4.Controls.Add(Me.CardLoginPINEnable)
        Me.TabPage4.Controls.Add(Me.GrpRel_gb)
        Me.TabPage4.Controls.Add(Me.KR_gb)
        Me.TabPage4.Controls.Add(Me.KeyRet_gb)
        Me.TabPage4.Dock = CType(resources.GetObject("TabPage4.Dock"), System.Windows.Forms.DockStyle)
        Me.TabPage4.Enabled = CType(resources.GetObject("TabPage4.Enabled"), Boolean)
        Me.TabPage4.Font = CType(resources.GetObject("TabPage4.Font"), System.Drawing.Font)
        Me.TabPage4.ImageIndex = CType(resources.GetObject("TabPage4.ImageIndex"), Integer)
        Me.TabPage4.ImeMode = CType(resources.GetObject("TabPage4.ImeMode"), System.Windows.Forms.ImeMode)
        Me.TabPage4.Location = CType(resources.GetObject("TabPage4.Location"), System.Drawing.Point)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.RightToLeft = CType(resources.GetObject("TabPage4.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.TabPage4.Size = CType(resources.GetObject("TabPage4.Size"), System.Drawing.Size)
        Me.TabPage4.TabIndex = CType(resources.GetObject("TabPage4.TabIndex"), Integer)
        Me.TabPage4.Tag = "0529"
        Me.TabPage4.Text = resources.GetString("TabPage4.Text")
        Me.TabPage4.ToolTipText = resources.GetString("TabPage4.ToolTipText")
        Me.TabPage4.Visible = CType(resources.GetObject("TabPage4.Visible"), Boolean)
        '
        'CardLoginPINEnable
        '
        Me.CardLoginPINEnable.AccessibleDescription = resources.GetString("CardLoginPINEnable.AccessibleDescription")
        Me.CardLoginPINEnable.AccessibleName = resources.GetString("CardLoginPINEnable.AccessibleName")
        Me.CardLoginPINEnable.Anchor = CType(resources.GetObject("CardLoginPINEnable.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.CardLoginPINEnable.Appearance = CType(resources.GetObject("CardLoginPINEnable.Appearance"), System.Windows.Forms.Appearance)
        Me.CardLoginPINEnable.BackgroundImage = CType(resources.GetObject("CardLoginPINEnable.BackgroundImage"), System.Drawing.Image)
        Me.CardLoginPINEnable.CheckAlign = CType(resources.GetObject("CardLoginPINEnable.CheckAlign"), System.Drawing.ContentAlignment)
        Me.CardLoginPINEnable.Dock = CType(resources.GetObject("CardLoginPINEnable.Dock"), System.Windows.Forms.DockStyle)
        Me.CardLoginPINEnable.Enabled = CType(resources.GetObject("CardLoginPINEnable.Enabled"), Boolean)
        Me.CardLoginPINEnable.FlatStyle = CType(resources.GetObject("CardLoginPINEnable.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.CardLoginPINEnable.Font = CType(resources.GetObject("CardLoginPINEnable.Font"), System.Drawing.Font)
        Me.CardLoginPINEnable.ForeColor = System.Drawing.Color.Blue
        Me.CardLoginPINEnable.Image = CType(resources.GetObject("CardLoginPINEnable.Image"), System.Drawing.Image)
        Me.CardLoginPINEnable.ImageAlign = CType(resources.GetObject("CardLoginPINEnable.ImageAlign"), System.Drawing.ContentAlignment)
        Me.CardLoginPINEnable.ImageIndex = CType(resources.GetObject("CardLoginPINEnable.ImageIndex"), Integer)
        Me.CardLoginPINEnable.ImeMode = CType(resources.GetObject("CardLoginPINEnable.ImeMode"), System.Windows.Forms.ImeMode)
        Me.CardLoginPINEnable.Location = CType(resources.GetObject("CardLoginPINEnable.Location"), System.Drawing.Point)
        Me.CardLoginPINEnable.Name = "CardLoginPINEnable"
        Me.CardLoginPINEnable.RightToLeft = CType(resources.GetObject("CardLoginPINEnable.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.CardLoginPINEnable.Size = CType(resources.GetObject("CardLoginPINEnable.Size"), System.Drawing.Size)
        Me.CardLoginPINEnable.TabIndex = CType(resources.GetObject("CardLoginPINEnable.TabIndex"), Integer)
        Me.CardLoginPINEnable.Tag = "0561"
        Me.CardLoginPINEnable.Text = resources.GetString("CardLoginPINEnable.Text")
        Me.CardLoginPINEnable.TextAlign = CType(resources.GetObject("CardLoginPINEnable.TextAlign"), System.Drawing.ContentAlignment)
        Me.CardLoginPINEnable.Visible = CType(resources.GetObject("CardLoginPINEnable.Visible"), Boolean)
        '
        'GrpRel_gb
        '
        Me.GrpRel_gb.AccessibleDescription = resources.GetString("GrpRel_gb.AccessibleDescription")
        Me.GrpRel_gb.AccessibleName = resources.GetString("GrpRel_gb.AccessibleName")
        Me.GrpRel_gb.Anchor = CType(resources.GetObject("GrpRel_gb.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.GrpRel_gb.BackgroundImage = CType(resources.GetObject("GrpRel_gb.BackgroundImage"), System.Drawing.Image)
        Me.GrpRel_gb.Controls.Add(Me.AllAvail_Rad)
        Me.GrpRel_gb.Controls.Add(Me.NextAvail_Rad)
        Me.GrpRel_gb.Dock = CType(resources.GetObject("GrpRel_gb.Dock"), System.Windows.Forms.DockStyle)
        Me.GrpRel_gb.Enabled = CType(resources.GetObject("GrpRel_gb.Enabled"), Boolean)
        Me.GrpRel_gb.Font = CType(resources.GetObject("GrpRel_gb.Font"), System.Drawing.Font)
        Me.GrpRel_gb.ForeColor = System.Drawing.Color.Blue
        Me.GrpRel_gb.ImeMode = CType(resources.GetObject("GrpRel_gb.ImeMode"), System.Windows.Forms.ImeMode)
        Me.GrpRel_gb.Location = CType(resources.GetObject("GrpRel_gb.Location"), System.Drawing.Point)
        Me.GrpRel_gb.Name = "GrpRel_gb"
        Me.GrpRel_gb.RightToLeft = CType(resources.GetObject("GrpRel_gb.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.GrpRel_gb.Size = CType(resources.GetObject("GrpRel_gb.Size"), System.Drawing.Size)
        Me.GrpRel_gb.TabIndex = CType(resources.GetObject("GrpRel_gb.TabIndex"), Integer)
        Me.GrpRel_gb.TabStop = False
        Me.GrpRel_gb.Tag = "0556"
        Me.GrpRel_gb.Text = resources.GetString("GrpRel_gb.Text")
        Me.GrpRel_gb.Visible = CType(resources.GetObject("GrpRel_gb.Visible"), Boolean)
        '
        'AllAvail_Rad
        '
        Me.AllAvail_Rad.AccessibleDescription = resources.GetString("AllAvail_Rad.AccessibleDescription")
        Me.AllAvail_Rad.AccessibleName = resources.GetString("AllAvail_Rad.AccessibleName")
        Me.AllAvail_Rad.Anchor = CType(resources.GetObject("AllAvail_Rad.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.AllAvail_Rad.Appearance = CType(resources.GetObject("AllAvail_Rad.Appearance"), System.Windows.Forms.Appearance)
        Me.AllAvail_Rad.BackgroundImage = CType(resources.GetObject("AllAvail_Rad.BackgroundImage"), System.Drawing.Image)
        Me.AllAvail_Rad.CheckAlign = CType(resources.GetObject("AllAvail_Rad.CheckAlign"), System.Drawing.ContentAlignment)
        Me.AllAvail_Rad.Dock = CType(resources.GetObject("AllAvail_Rad.Dock"), System.Windows.Forms.DockStyle)
        Me.AllAvail_Rad.Enabled = CType(resources.GetObject("AllAvail_Rad.Enabled"), Boolean)
        Me.AllAvail_Rad.FlatStyle = CType(resources.GetObject("AllAvail_Rad.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.AllAvail_Rad.Font = CType(resources.GetObject("AllAvail_Rad.Font"), System.Drawing.Font)
        Me.AllAvail_Rad.Image = CType(resources.GetObject("AllAvail_Rad.Image"), System.Drawing.Image)
        Me.AllAvail_Rad.ImageAlign = CType(resources.GetObject("AllAvail_Rad.ImageAlign"), System.Drawing.ContentAlignment)
        Me.AllAvail_Rad.ImageIndex = CType(resources.GetObject("AllAvail_Rad.ImageIndex"), Integer)
        Me.AllAvail_Rad.ImeMode = CType(resources.GetObject("AllAvail_Rad.ImeMode"), System.Windows.Forms.ImeMode)
        Me.AllAvail_Rad.Location = CType(resources.GetObject("AllAvail_Rad.Location"), System.Drawing.Point)
        Me.AllAvail_Rad.Name = "AllAvail_Rad"
        Me.AllAvail_Rad.RightToLeft = CType(resources.GetObject("AllAvail_Rad.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.AllAvail_Rad.Size = CType(resources.GetObject("AllAvail_Rad.Size"), System.Drawing.Size)
    End Sub

End Class
