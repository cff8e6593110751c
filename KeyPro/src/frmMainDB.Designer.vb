Option Strict Off
Option Explicit On 

Imports System
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms
Partial Public Class frmMainDB
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim ListViewItem2 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("")
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMainDB))
        Me.DBMainTab = New System.Windows.Forms.TabControl
        Me.tbgUsers = New System.Windows.Forms.TabPage
        Me.CmdAdd = New System.Windows.Forms.Button
        Me.lvwUser = New System.Windows.Forms.ListView
        Me.colUserID = New System.Windows.Forms.ColumnHeader
        Me.colUserFName = New System.Windows.Forms.ColumnHeader
        Me.ColUserLName = New System.Windows.Forms.ColumnHeader
        Me.colAccLevel = New System.Windows.Forms.ColumnHeader
        Me.colRestFlag = New System.Windows.Forms.ColumnHeader
        Me.colSingleFlag = New System.Windows.Forms.ColumnHeader
        Me.colCardAcc = New System.Windows.Forms.ColumnHeader
        Me.colBioAcc = New System.Windows.Forms.ColumnHeader
        Me.colEmerRelease = New System.Windows.Forms.ColumnHeader
        Me.colOneTime = New System.Windows.Forms.ColumnHeader
        Me.colInstant = New System.Windows.Forms.ColumnHeader
        Me.colStart = New System.Windows.Forms.ColumnHeader
        Me.colEnd = New System.Windows.Forms.ColumnHeader
        Me.ColDeptID = New System.Windows.Forms.ColumnHeader
        Me.ColPCBioFlag = New System.Windows.Forms.ColumnHeader
        Me.tbgKeys = New System.Windows.Forms.TabPage
        Me.GrpBoxKeyEditor = New System.Windows.Forms.GroupBox
        Me.LBKeyName = New System.Windows.Forms.Label
        Me.txtStockNo = New System.Windows.Forms.TextBox
        Me.txtKeyName = New System.Windows.Forms.TextBox
        Me.LbKeyNo = New System.Windows.Forms.Label
        Me.txtKeyNo = New System.Windows.Forms.Label
        Me.KeyInfo_TabCtrl = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.KeyNote_Cb = New System.Windows.Forms.CheckBox
        Me.SKR_Gb = New System.Windows.Forms.GroupBox
        Me.SKR_Combo = New System.Windows.Forms.ComboBox
        Me.SKR_Cb = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Trip_rad = New System.Windows.Forms.RadioButton
        Me.Dual_rad = New System.Windows.Forms.RadioButton
        Me.Single_rad = New System.Windows.Forms.RadioButton
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.BtnUpdateKR = New System.Windows.Forms.Button
        Me.BtnKRSave = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtKRKeyName = New System.Windows.Forms.TextBox
        Me.BtnAddKRKey = New System.Windows.Forms.Button
        Me.BtnRemoveKRKey = New System.Windows.Forms.Button
        Me.trwKeyRing = New System.Windows.Forms.TreeView
        Me.txtKeyRing = New System.Windows.Forms.TextBox
        Me.lbKeyRing = New System.Windows.Forms.Label
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.GrpKeySecondInfo = New System.Windows.Forms.GroupBox
        Me.LbID = New System.Windows.Forms.Label
        Me.txtKeyAuthPhone = New System.Windows.Forms.TextBox
        Me.txtKeyAuthLName = New System.Windows.Forms.TextBox
        Me.txtKeyAuthFName = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.ButKeyAuthDelete = New System.Windows.Forms.Button
        Me.ButKeyAuthSave = New System.Windows.Forms.Button
        Me.ButKeyAuthNew = New System.Windows.Forms.Button
        Me.LvwAuthrization = New System.Windows.Forms.ListView
        Me.ColKeyFName = New System.Windows.Forms.ColumnHeader
        Me.ColKeyLName = New System.Windows.Forms.ColumnHeader
        Me.ColKeyPhone = New System.Windows.Forms.ColumnHeader
        Me.ColID = New System.Windows.Forms.ColumnHeader
        Me.BtnKeyCancel = New System.Windows.Forms.Button
        Me.BtnKeyUpdate = New System.Windows.Forms.Button
        Me.LvwKeys = New System.Windows.Forms.ListView
        Me.colKeyNo = New System.Windows.Forms.ColumnHeader
        Me.colKeyName = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.colAcc = New System.Windows.Forms.ColumnHeader
        Me.colSKR = New System.Windows.Forms.ColumnHeader
        Me.colKeyAddition = New System.Windows.Forms.ColumnHeader
        Me.ColKeyNoteFlag = New System.Windows.Forms.ColumnHeader
        Me.tbgGroups = New System.Windows.Forms.TabPage
        Me.BtnGrpCancel = New System.Windows.Forms.Button
        Me.CmdGrpSave = New System.Windows.Forms.Button
        Me.cmdGrpDelete = New System.Windows.Forms.Button
        Me.cmdGrpNew = New System.Windows.Forms.Button
        Me.GrpBoxGrp = New System.Windows.Forms.GroupBox
        Me.CombGrpReleaseType = New System.Windows.Forms.ComboBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.txtGrpNo = New System.Windows.Forms.ComboBox
        Me.CmdLeft = New System.Windows.Forms.Button
        Me.cmdRight = New System.Windows.Forms.Button
        Me.lvwAvKeys = New System.Windows.Forms.ListView
        Me.colAvKeyNo = New System.Windows.Forms.ColumnHeader
        Me.colAvKeyName = New System.Windows.Forms.ColumnHeader
        Me.Label3 = New System.Windows.Forms.Label
        Me.lvwKeyList = New System.Windows.Forms.ListView
        Me.colGrpKeyNo = New System.Windows.Forms.ColumnHeader
        Me.colGrpKeyName = New System.Windows.Forms.ColumnHeader
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtGrpName = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.lbGroup = New System.Windows.Forms.Label
        Me.lvwGroups = New System.Windows.Forms.ListView
        Me.colGroupNo = New System.Windows.Forms.ColumnHeader
        Me.colGroupName = New System.Windows.Forms.ColumnHeader
        Me.colModType = New System.Windows.Forms.ColumnHeader
        Me.ColGRT = New System.Windows.Forms.ColumnHeader
        Me.tbgTZs = New System.Windows.Forms.TabPage
        Me.CmdCancel = New System.Windows.Forms.Button
        Me.CmdTZDel = New System.Windows.Forms.Button
        Me.cmdTZSave = New System.Windows.Forms.Button
        Me.CmdTZNew = New System.Windows.Forms.Button
        Me.lvwTDs = New System.Windows.Forms.ListView
        Me.colTDNo = New System.Windows.Forms.ColumnHeader
        Me.colTDName = New System.Windows.Forms.ColumnHeader
        Me.colTD = New System.Windows.Forms.ColumnHeader
        Me.ColTDCRC = New System.Windows.Forms.ColumnHeader
        Me.ColTDCkSum = New System.Windows.Forms.ColumnHeader
        Me.lvwTZs = New System.Windows.Forms.ListView
        Me.colTZNo = New System.Windows.Forms.ColumnHeader
        Me.colTZName = New System.Windows.Forms.ColumnHeader
        Me.ColStarH = New System.Windows.Forms.ColumnHeader
        Me.colEndH = New System.Windows.Forms.ColumnHeader
        Me.colTZCRC = New System.Windows.Forms.ColumnHeader
        Me.colTZCkSum = New System.Windows.Forms.ColumnHeader
        Me.ColTZDuration = New System.Windows.Forms.ColumnHeader
        Me.grpBoxTZ = New System.Windows.Forms.GroupBox
        Me.TimeLimitFrame = New System.Windows.Forms.Label
        Me.DTLimit = New System.Windows.Forms.DateTimePicker
        Me.UpDwMin = New System.Windows.Forms.NumericUpDown
        Me.UpDwHour = New System.Windows.Forms.NumericUpDown
        Me.lbEndTime = New System.Windows.Forms.Label
        Me.lbStartTime = New System.Windows.Forms.Label
        Me.DTEnd = New System.Windows.Forms.DateTimePicker
        Me.DTStart = New System.Windows.Forms.DateTimePicker
        Me.ckTD = New System.Windows.Forms.CheckBox
        Me.cobTZNo = New System.Windows.Forms.ComboBox
        Me.txtTZName = New System.Windows.Forms.TextBox
        Me.lbtzName = New System.Windows.Forms.Label
        Me.LbTZ = New System.Windows.Forms.Label
        Me.tbgNotes = New System.Windows.Forms.TabPage
        Me.ButReasonDelete = New System.Windows.Forms.Button
        Me.ButReasonUpdate = New System.Windows.Forms.Button
        Me.ButReasonAdd = New System.Windows.Forms.Button
        Me.GrpKeyReason = New System.Windows.Forms.GroupBox
        Me.CmbReasonNo = New System.Windows.Forms.ComboBox
        Me.LbreasonNo = New System.Windows.Forms.Label
        Me.txtreason = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.LvwReason = New System.Windows.Forms.ListView
        Me.ColReasonID = New System.Windows.Forms.ColumnHeader
        Me.ColReason = New System.Windows.Forms.ColumnHeader
        Me.tbgReservation = New System.Windows.Forms.TabPage
        Me.GrpNoReservation = New System.Windows.Forms.GroupBox
        Me.LbRNoResv = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.dtReservEnd = New System.Windows.Forms.DateTimePicker
        Me.dtReservStart = New System.Windows.Forms.DateTimePicker
        Me.LbResvCount = New System.Windows.Forms.Label
        Me.grpBoxRUser = New System.Windows.Forms.GroupBox
        Me.CombRKey1 = New System.Windows.Forms.ComboBox
        Me.LbRKeyselect = New System.Windows.Forms.Label
        Me.CombRUser1 = New System.Windows.Forms.ComboBox
        Me.LbRUserselect = New System.Windows.Forms.Label
        Me.GrpBoxRKey = New System.Windows.Forms.GroupBox
        Me.CombRUser = New System.Windows.Forms.ComboBox
        Me.lbReservation2 = New System.Windows.Forms.Label
        Me.CombRKey = New System.Windows.Forms.ComboBox
        Me.lbReservation1 = New System.Windows.Forms.Label
        Me.CkRSelect = New System.Windows.Forms.CheckBox
        Me.TimeInPicker = New System.Windows.Forms.DateTimePicker
        Me.TimeOutPicker = New System.Windows.Forms.DateTimePicker
        Me.lbreservation7 = New System.Windows.Forms.Label
        Me.LvwReservations = New System.Windows.Forms.ListView
        Me.ColResvH1 = New System.Windows.Forms.ColumnHeader
        Me.ColResvH2 = New System.Windows.Forms.ColumnHeader
        Me.ColResvH3 = New System.Windows.Forms.ColumnHeader
        Me.ColResvH4 = New System.Windows.Forms.ColumnHeader
        Me.ColResvH5 = New System.Windows.Forms.ColumnHeader
        Me.ColResvH6 = New System.Windows.Forms.ColumnHeader
        Me.ColResvH7 = New System.Windows.Forms.ColumnHeader
        Me.ButRSave = New System.Windows.Forms.Button
        Me.ButRNew = New System.Windows.Forms.Button
        Me.ButRDel = New System.Windows.Forms.Button
        Me.ButRCancel = New System.Windows.Forms.Button
        Me.grpReservation = New System.Windows.Forms.GroupBox
        Me.LbREndDate = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.LbGrpFlag = New System.Windows.Forms.Label
        Me.LbRIn = New System.Windows.Forms.Label
        Me.LbROut = New System.Windows.Forms.Label
        Me.lbRResv = New System.Windows.Forms.Label
        Me.lbR6 = New System.Windows.Forms.Label
        Me.LbRStartDate = New System.Windows.Forms.Label
        Me.lbRUser = New System.Windows.Forms.Label
        Me.LbRKey = New System.Windows.Forms.Label
        Me.LbR3 = New System.Windows.Forms.Label
        Me.lbR5 = New System.Windows.Forms.Label
        Me.LbR4 = New System.Windows.Forms.Label
        Me.LbR2 = New System.Windows.Forms.Label
        Me.LbR1 = New System.Windows.Forms.Label
        Me.lbreservation4 = New System.Windows.Forms.Label
        Me.LbReservation3 = New System.Windows.Forms.Label
        Me.cmdGetDB = New System.Windows.Forms.Button
        Me.cmdSendDB = New System.Windows.Forms.Button
        Me.CmdSyncDB = New System.Windows.Forms.Button
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MenuDBBackup = New System.Windows.Forms.MenuItem
        Me.MenuDBRestore = New System.Windows.Forms.MenuItem
        Me.MenuDBArchive = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.MenuBioRestore = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.MenuImport = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.DBImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.Label5 = New System.Windows.Forms.Label
        Me.CombDBList = New System.Windows.Forms.ComboBox
        Me.SyncAllCB = New System.Windows.Forms.CheckBox
        Me.DBMainTab.SuspendLayout()
        Me.tbgUsers.SuspendLayout()
        Me.tbgKeys.SuspendLayout()
        Me.GrpBoxKeyEditor.SuspendLayout()
        Me.KeyInfo_TabCtrl.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.SKR_Gb.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.GrpKeySecondInfo.SuspendLayout()
        Me.tbgGroups.SuspendLayout()
        Me.GrpBoxGrp.SuspendLayout()
        Me.tbgTZs.SuspendLayout()
        Me.grpBoxTZ.SuspendLayout()
        CType(Me.UpDwMin, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UpDwHour, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbgNotes.SuspendLayout()
        Me.GrpKeyReason.SuspendLayout()
        Me.tbgReservation.SuspendLayout()
        Me.GrpNoReservation.SuspendLayout()
        Me.grpBoxRUser.SuspendLayout()
        Me.GrpBoxRKey.SuspendLayout()
        Me.grpReservation.SuspendLayout()
        Me.SuspendLayout()
        '
        'DBMainTab
        '
        Me.DBMainTab.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DBMainTab.Controls.Add(Me.tbgUsers)
        Me.DBMainTab.Controls.Add(Me.tbgKeys)
        Me.DBMainTab.Controls.Add(Me.tbgGroups)
        Me.DBMainTab.Controls.Add(Me.tbgTZs)
        Me.DBMainTab.Controls.Add(Me.tbgNotes)
        Me.DBMainTab.Controls.Add(Me.tbgReservation)
        Me.DBMainTab.HotTrack = True
        Me.DBMainTab.ItemSize = New System.Drawing.Size(100, 21)
        Me.DBMainTab.Location = New System.Drawing.Point(0, 0)
        Me.DBMainTab.Name = "DBMainTab"
        Me.DBMainTab.SelectedIndex = 0
        Me.DBMainTab.Size = New System.Drawing.Size(912, 480)
        Me.DBMainTab.TabIndex = 0
        '
        'tbgUsers
        '
        Me.tbgUsers.Controls.Add(Me.CmdAdd)
        Me.tbgUsers.Controls.Add(Me.lvwUser)
        Me.tbgUsers.Location = New System.Drawing.Point(4, 25)
        Me.tbgUsers.Name = "tbgUsers"
        Me.tbgUsers.Size = New System.Drawing.Size(904, 451)
        Me.tbgUsers.TabIndex = 5
        Me.tbgUsers.Text = "Users"
        '
        'CmdAdd
        '
        Me.CmdAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CmdAdd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdAdd.Location = New System.Drawing.Point(8, 424)
        Me.CmdAdd.Name = "CmdAdd"
        Me.CmdAdd.Size = New System.Drawing.Size(888, 24)
        Me.CmdAdd.TabIndex = 1
        Me.CmdAdd.Tag = "1164"
        Me.CmdAdd.Text = "*New User"
        '
        'lvwUser
        '
        Me.lvwUser.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lvwUser.BackColor = System.Drawing.SystemColors.Window
        Me.lvwUser.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colUserID, Me.colUserFName, Me.ColUserLName, Me.colAccLevel, Me.colRestFlag, Me.colSingleFlag, Me.colCardAcc, Me.colBioAcc, Me.colEmerRelease, Me.colOneTime, Me.colInstant, Me.colStart, Me.colEnd, Me.ColDeptID, Me.ColPCBioFlag})
        Me.lvwUser.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvwUser.FullRowSelect = True
        Me.lvwUser.GridLines = True
        Me.lvwUser.Location = New System.Drawing.Point(8, 8)
        Me.lvwUser.MultiSelect = False
        Me.lvwUser.Name = "lvwUser"
        Me.lvwUser.Size = New System.Drawing.Size(888, 408)
        Me.lvwUser.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvwUser.TabIndex = 0
        Me.lvwUser.View = System.Windows.Forms.View.Details
        '
        'colUserID
        '
        Me.colUserID.Text = "*UserID"
        '
        'colUserFName
        '
        Me.colUserFName.Text = "*First Name"
        Me.colUserFName.Width = 83
        '
        'ColUserLName
        '
        Me.ColUserLName.Text = "*Last Name"
        Me.ColUserLName.Width = 80
        '
        'colAccLevel
        '
        Me.colAccLevel.Text = " *Level"
        Me.colAccLevel.Width = 50
        '
        'colRestFlag
        '
        Me.colRestFlag.Text = "*Restriction"
        Me.colRestFlag.Width = 70
        '
        'colSingleFlag
        '
        Me.colSingleFlag.Text = "*Single Key"
        Me.colSingleFlag.Width = 70
        '
        'colCardAcc
        '
        Me.colCardAcc.Text = "*Card Access"
        Me.colCardAcc.Width = 70
        '
        'colBioAcc
        '
        Me.colBioAcc.Text = "*Bio Access"
        Me.colBioAcc.Width = 80
        '
        'colEmerRelease
        '
        Me.colEmerRelease.Text = "*Emerg Release"
        Me.colEmerRelease.Width = 80
        '
        'colOneTime
        '
        Me.colOneTime.Text = "*One Time"
        Me.colOneTime.Width = 80
        '
        'colInstant
        '
        Me.colInstant.Text = "*Instant Release"
        '
        'colStart
        '
        Me.colStart.Text = "*StartTime"
        '
        'colEnd
        '
        Me.colEnd.Text = "*End Time"
        '
        'ColDeptID
        '
        Me.ColDeptID.Text = "*DeptID"
        Me.ColDeptID.Width = 50
        '
        'ColPCBioFlag
        '
        Me.ColPCBioFlag.Text = "*PCBioFlag"
        '
        'tbgKeys
        '
        Me.tbgKeys.Controls.Add(Me.GrpBoxKeyEditor)
        Me.tbgKeys.Controls.Add(Me.LvwKeys)
        Me.tbgKeys.Location = New System.Drawing.Point(4, 25)
        Me.tbgKeys.Name = "tbgKeys"
        Me.tbgKeys.Size = New System.Drawing.Size(904, 451)
        Me.tbgKeys.TabIndex = 4
        Me.tbgKeys.Text = "Keys"
        '
        'GrpBoxKeyEditor
        '
        Me.GrpBoxKeyEditor.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GrpBoxKeyEditor.Controls.Add(Me.LBKeyName)
        Me.GrpBoxKeyEditor.Controls.Add(Me.txtStockNo)
        Me.GrpBoxKeyEditor.Controls.Add(Me.txtKeyName)
        Me.GrpBoxKeyEditor.Controls.Add(Me.LbKeyNo)
        Me.GrpBoxKeyEditor.Controls.Add(Me.txtKeyNo)
        Me.GrpBoxKeyEditor.Controls.Add(Me.KeyInfo_TabCtrl)
        Me.GrpBoxKeyEditor.Controls.Add(Me.BtnKeyCancel)
        Me.GrpBoxKeyEditor.Controls.Add(Me.BtnKeyUpdate)
        Me.GrpBoxKeyEditor.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GrpBoxKeyEditor.Location = New System.Drawing.Point(488, 0)
        Me.GrpBoxKeyEditor.Name = "GrpBoxKeyEditor"
        Me.GrpBoxKeyEditor.Size = New System.Drawing.Size(408, 440)
        Me.GrpBoxKeyEditor.TabIndex = 5
        Me.GrpBoxKeyEditor.TabStop = False
        '
        'LBKeyName
        '
        Me.LBKeyName.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LBKeyName.Location = New System.Drawing.Point(16, 40)
        Me.LBKeyName.Name = "LBKeyName"
        Me.LBKeyName.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.LBKeyName.Size = New System.Drawing.Size(88, 16)
        Me.LBKeyName.TabIndex = 22
        Me.LBKeyName.Tag = "1174"
        Me.LBKeyName.Text = "*Key Name"
        '
        'txtStockNo
        '
        Me.txtStockNo.Location = New System.Drawing.Point(112, 16)
        Me.txtStockNo.MaxLength = 9
        Me.txtStockNo.Name = "txtStockNo"
        Me.txtStockNo.Size = New System.Drawing.Size(272, 20)
        Me.txtStockNo.TabIndex = 1
        Me.txtStockNo.Text = ""
        '
        'txtKeyName
        '
        Me.txtKeyName.Location = New System.Drawing.Point(112, 40)
        Me.txtKeyName.MaxLength = 16
        Me.txtKeyName.Name = "txtKeyName"
        Me.txtKeyName.Size = New System.Drawing.Size(272, 20)
        Me.txtKeyName.TabIndex = 2
        Me.txtKeyName.Text = ""
        '
        'LbKeyNo
        '
        Me.LbKeyNo.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LbKeyNo.Location = New System.Drawing.Point(8, 16)
        Me.LbKeyNo.Name = "LbKeyNo"
        Me.LbKeyNo.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.LbKeyNo.Size = New System.Drawing.Size(96, 16)
        Me.LbKeyNo.TabIndex = 18
        Me.LbKeyNo.Tag = "1173"
        Me.LbKeyNo.Text = "*Key Number"
        '
        'txtKeyNo
        '
        Me.txtKeyNo.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtKeyNo.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.txtKeyNo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtKeyNo.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.txtKeyNo.Location = New System.Drawing.Point(112, 16)
        Me.txtKeyNo.Name = "txtKeyNo"
        Me.txtKeyNo.Size = New System.Drawing.Size(72, 24)
        Me.txtKeyNo.TabIndex = 17
        Me.txtKeyNo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'KeyInfo_TabCtrl
        '
        Me.KeyInfo_TabCtrl.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.KeyInfo_TabCtrl.Controls.Add(Me.TabPage1)
        Me.KeyInfo_TabCtrl.Controls.Add(Me.TabPage2)
        Me.KeyInfo_TabCtrl.Controls.Add(Me.TabPage3)
        Me.KeyInfo_TabCtrl.Location = New System.Drawing.Point(16, 64)
        Me.KeyInfo_TabCtrl.Name = "KeyInfo_TabCtrl"
        Me.KeyInfo_TabCtrl.SelectedIndex = 0
        Me.KeyInfo_TabCtrl.Size = New System.Drawing.Size(376, 336)
        Me.KeyInfo_TabCtrl.TabIndex = 16
        Me.KeyInfo_TabCtrl.Visible = False
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.KeyNote_Cb)
        Me.TabPage1.Controls.Add(Me.SKR_Gb)
        Me.TabPage1.Controls.Add(Me.SKR_Cb)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(368, 310)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Tag = "1183"
        Me.TabPage1.Text = "*Key Info:"
        '
        'KeyNote_Cb
        '
        Me.KeyNote_Cb.Location = New System.Drawing.Point(56, 144)
        Me.KeyNote_Cb.Name = "KeyNote_Cb"
        Me.KeyNote_Cb.Size = New System.Drawing.Size(184, 16)
        Me.KeyNote_Cb.TabIndex = 18
        Me.KeyNote_Cb.Tag = "3315"
        Me.KeyNote_Cb.Text = "*Key Note Required"
        '
        'SKR_Gb
        '
        Me.SKR_Gb.Controls.Add(Me.SKR_Combo)
        Me.SKR_Gb.Location = New System.Drawing.Point(56, 208)
        Me.SKR_Gb.Name = "SKR_Gb"
        Me.SKR_Gb.Size = New System.Drawing.Size(264, 72)
        Me.SKR_Gb.TabIndex = 17
        Me.SKR_Gb.TabStop = False
        Me.SKR_Gb.Tag = "1180"
        Me.SKR_Gb.Text = "*Secure Key Return"
        Me.SKR_Gb.Visible = False
        '
        'SKR_Combo
        '
        Me.SKR_Combo.Location = New System.Drawing.Point(16, 32)
        Me.SKR_Combo.Name = "SKR_Combo"
        Me.SKR_Combo.Size = New System.Drawing.Size(232, 21)
        Me.SKR_Combo.TabIndex = 5
        '
        'SKR_Cb
        '
        Me.SKR_Cb.Location = New System.Drawing.Point(56, 176)
        Me.SKR_Cb.Name = "SKR_Cb"
        Me.SKR_Cb.Size = New System.Drawing.Size(184, 16)
        Me.SKR_Cb.TabIndex = 4
        Me.SKR_Cb.Tag = "1178"
        Me.SKR_Cb.Text = "*Secure Key Return Enable"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Trip_rad)
        Me.GroupBox1.Controls.Add(Me.Dual_rad)
        Me.GroupBox1.Controls.Add(Me.Single_rad)
        Me.GroupBox1.Location = New System.Drawing.Point(56, 24)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(264, 104)
        Me.GroupBox1.TabIndex = 14
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Tag = "1179"
        Me.GroupBox1.Text = "*Key Access"
        '
        'Trip_rad
        '
        Me.Trip_rad.Location = New System.Drawing.Point(32, 72)
        Me.Trip_rad.Name = "Trip_rad"
        Me.Trip_rad.Size = New System.Drawing.Size(168, 16)
        Me.Trip_rad.TabIndex = 3
        Me.Trip_rad.Tag = "1177"
        Me.Trip_rad.Text = "*Triple User"
        '
        'Dual_rad
        '
        Me.Dual_rad.Location = New System.Drawing.Point(32, 48)
        Me.Dual_rad.Name = "Dual_rad"
        Me.Dual_rad.Size = New System.Drawing.Size(168, 16)
        Me.Dual_rad.TabIndex = 2
        Me.Dual_rad.Tag = "1176"
        Me.Dual_rad.Text = "*Dual User"
        '
        'Single_rad
        '
        Me.Single_rad.Checked = True
        Me.Single_rad.Location = New System.Drawing.Point(32, 24)
        Me.Single_rad.Name = "Single_rad"
        Me.Single_rad.Size = New System.Drawing.Size(168, 16)
        Me.Single_rad.TabIndex = 1
        Me.Single_rad.TabStop = True
        Me.Single_rad.Tag = "1175"
        Me.Single_rad.Text = "*Single User"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.BtnUpdateKR)
        Me.TabPage2.Controls.Add(Me.BtnKRSave)
        Me.TabPage2.Controls.Add(Me.Label4)
        Me.TabPage2.Controls.Add(Me.txtKRKeyName)
        Me.TabPage2.Controls.Add(Me.BtnAddKRKey)
        Me.TabPage2.Controls.Add(Me.BtnRemoveKRKey)
        Me.TabPage2.Controls.Add(Me.trwKeyRing)
        Me.TabPage2.Controls.Add(Me.txtKeyRing)
        Me.TabPage2.Controls.Add(Me.lbKeyRing)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(368, 310)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Tag = "1184"
        Me.TabPage2.Text = "*Key Ring Info"
        Me.TabPage2.Visible = False
        '
        'BtnUpdateKR
        '
        Me.BtnUpdateKR.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BtnUpdateKR.Location = New System.Drawing.Point(280, 8)
        Me.BtnUpdateKR.Name = "BtnUpdateKR"
        Me.BtnUpdateKR.Size = New System.Drawing.Size(80, 32)
        Me.BtnUpdateKR.TabIndex = 7
        Me.BtnUpdateKR.Tag = "1189"
        Me.BtnUpdateKR.Text = "*Update Key Ring Name"
        '
        'BtnKRSave
        '
        Me.BtnKRSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnKRSave.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BtnKRSave.Location = New System.Drawing.Point(8, 280)
        Me.BtnKRSave.Name = "BtnKRSave"
        Me.BtnKRSave.Size = New System.Drawing.Size(352, 24)
        Me.BtnKRSave.TabIndex = 10
        Me.BtnKRSave.Tag = "1192"
        Me.BtnKRSave.Text = "*Save Key Ring Changes"
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label4.Location = New System.Drawing.Point(16, 240)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(80, 24)
        Me.Label4.TabIndex = 25
        Me.Label4.Tag = "1188"
        Me.Label4.Text = "*Key in Key Ring"
        '
        'txtKRKeyName
        '
        Me.txtKRKeyName.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtKRKeyName.Location = New System.Drawing.Point(104, 232)
        Me.txtKRKeyName.MaxLength = 49
        Me.txtKRKeyName.Multiline = True
        Me.txtKRKeyName.Name = "txtKRKeyName"
        Me.txtKRKeyName.Size = New System.Drawing.Size(168, 24)
        Me.txtKRKeyName.TabIndex = 8
        Me.txtKRKeyName.Text = ""
        '
        'BtnAddKRKey
        '
        Me.BtnAddKRKey.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnAddKRKey.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BtnAddKRKey.Location = New System.Drawing.Point(280, 224)
        Me.BtnAddKRKey.Name = "BtnAddKRKey"
        Me.BtnAddKRKey.Size = New System.Drawing.Size(80, 32)
        Me.BtnAddKRKey.TabIndex = 9
        Me.BtnAddKRKey.Tag = "1191"
        Me.BtnAddKRKey.Text = "*Add Key To Ring"
        '
        'BtnRemoveKRKey
        '
        Me.BtnRemoveKRKey.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnRemoveKRKey.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BtnRemoveKRKey.Location = New System.Drawing.Point(280, 104)
        Me.BtnRemoveKRKey.Name = "BtnRemoveKRKey"
        Me.BtnRemoveKRKey.Size = New System.Drawing.Size(80, 32)
        Me.BtnRemoveKRKey.TabIndex = 19
        Me.BtnRemoveKRKey.Tag = "1190"
        Me.BtnRemoveKRKey.Text = "*Remove Selected"
        '
        'trwKeyRing
        '
        Me.trwKeyRing.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.trwKeyRing.ImageIndex = -1
        Me.trwKeyRing.Location = New System.Drawing.Point(8, 40)
        Me.trwKeyRing.Name = "trwKeyRing"
        Me.trwKeyRing.SelectedImageIndex = -1
        Me.trwKeyRing.Size = New System.Drawing.Size(264, 184)
        Me.trwKeyRing.TabIndex = 17
        '
        'txtKeyRing
        '
        Me.txtKeyRing.Location = New System.Drawing.Point(104, 8)
        Me.txtKeyRing.MaxLength = 49
        Me.txtKeyRing.Multiline = True
        Me.txtKeyRing.Name = "txtKeyRing"
        Me.txtKeyRing.Size = New System.Drawing.Size(168, 24)
        Me.txtKeyRing.TabIndex = 6
        Me.txtKeyRing.Text = ""
        '
        'lbKeyRing
        '
        Me.lbKeyRing.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbKeyRing.Location = New System.Drawing.Point(8, 16)
        Me.lbKeyRing.Name = "lbKeyRing"
        Me.lbKeyRing.Size = New System.Drawing.Size(80, 16)
        Me.lbKeyRing.TabIndex = 15
        Me.lbKeyRing.Tag = "1187"
        Me.lbKeyRing.Text = "*Key Ring Name"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.GrpKeySecondInfo)
        Me.TabPage3.Controls.Add(Me.ButKeyAuthDelete)
        Me.TabPage3.Controls.Add(Me.ButKeyAuthSave)
        Me.TabPage3.Controls.Add(Me.ButKeyAuthNew)
        Me.TabPage3.Controls.Add(Me.LvwAuthrization)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(368, 310)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Tag = "1185"
        Me.TabPage3.Text = "*Secondary User Info"
        '
        'GrpKeySecondInfo
        '
        Me.GrpKeySecondInfo.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.GrpKeySecondInfo.Controls.Add(Me.LbID)
        Me.GrpKeySecondInfo.Controls.Add(Me.txtKeyAuthPhone)
        Me.GrpKeySecondInfo.Controls.Add(Me.txtKeyAuthLName)
        Me.GrpKeySecondInfo.Controls.Add(Me.txtKeyAuthFName)
        Me.GrpKeySecondInfo.Controls.Add(Me.Label9)
        Me.GrpKeySecondInfo.Controls.Add(Me.Label8)
        Me.GrpKeySecondInfo.Controls.Add(Me.Label7)
        Me.GrpKeySecondInfo.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GrpKeySecondInfo.Location = New System.Drawing.Point(4, 184)
        Me.GrpKeySecondInfo.Name = "GrpKeySecondInfo"
        Me.GrpKeySecondInfo.Size = New System.Drawing.Size(280, 120)
        Me.GrpKeySecondInfo.TabIndex = 17
        Me.GrpKeySecondInfo.TabStop = False
        '
        'LbID
        '
        Me.LbID.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LbID.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LbID.Location = New System.Drawing.Point(72, 22)
        Me.LbID.Name = "LbID"
        Me.LbID.Size = New System.Drawing.Size(56, 16)
        Me.LbID.TabIndex = 17
        Me.LbID.Visible = False
        '
        'txtKeyAuthPhone
        '
        Me.txtKeyAuthPhone.Location = New System.Drawing.Point(72, 86)
        Me.txtKeyAuthPhone.MaxLength = 15
        Me.txtKeyAuthPhone.Name = "txtKeyAuthPhone"
        Me.txtKeyAuthPhone.Size = New System.Drawing.Size(200, 20)
        Me.txtKeyAuthPhone.TabIndex = 20
        Me.txtKeyAuthPhone.Text = ""
        '
        'txtKeyAuthLName
        '
        Me.txtKeyAuthLName.Location = New System.Drawing.Point(72, 54)
        Me.txtKeyAuthLName.MaxLength = 15
        Me.txtKeyAuthLName.Name = "txtKeyAuthLName"
        Me.txtKeyAuthLName.Size = New System.Drawing.Size(200, 20)
        Me.txtKeyAuthLName.TabIndex = 19
        Me.txtKeyAuthLName.Text = ""
        '
        'txtKeyAuthFName
        '
        Me.txtKeyAuthFName.Location = New System.Drawing.Point(72, 22)
        Me.txtKeyAuthFName.MaxLength = 15
        Me.txtKeyAuthFName.Name = "txtKeyAuthFName"
        Me.txtKeyAuthFName.Size = New System.Drawing.Size(200, 20)
        Me.txtKeyAuthFName.TabIndex = 18
        Me.txtKeyAuthFName.Text = ""
        '
        'Label9
        '
        Me.Label9.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label9.Location = New System.Drawing.Point(8, 86)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.Label9.Size = New System.Drawing.Size(56, 16)
        Me.Label9.TabIndex = 16
        Me.Label9.Tag = "1195"
        Me.Label9.Text = "Phone"
        '
        'Label8
        '
        Me.Label8.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label8.Location = New System.Drawing.Point(8, 56)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.Label8.Size = New System.Drawing.Size(56, 16)
        Me.Label8.TabIndex = 15
        Me.Label8.Tag = "1194"
        Me.Label8.Text = "Last Name"
        '
        'Label7
        '
        Me.Label7.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label7.Location = New System.Drawing.Point(8, 22)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.Label7.Size = New System.Drawing.Size(56, 16)
        Me.Label7.TabIndex = 14
        Me.Label7.Tag = "1193"
        Me.Label7.Text = "First Name"
        '
        'ButKeyAuthDelete
        '
        Me.ButKeyAuthDelete.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.ButKeyAuthDelete.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ButKeyAuthDelete.Location = New System.Drawing.Point(292, 272)
        Me.ButKeyAuthDelete.Name = "ButKeyAuthDelete"
        Me.ButKeyAuthDelete.Size = New System.Drawing.Size(72, 24)
        Me.ButKeyAuthDelete.TabIndex = 15
        Me.ButKeyAuthDelete.Tag = "1198"
        Me.ButKeyAuthDelete.Text = "*Delete"
        '
        'ButKeyAuthSave
        '
        Me.ButKeyAuthSave.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.ButKeyAuthSave.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ButKeyAuthSave.Location = New System.Drawing.Point(292, 240)
        Me.ButKeyAuthSave.Name = "ButKeyAuthSave"
        Me.ButKeyAuthSave.Size = New System.Drawing.Size(72, 24)
        Me.ButKeyAuthSave.TabIndex = 14
        Me.ButKeyAuthSave.Tag = "1197"
        Me.ButKeyAuthSave.Text = "*Save"
        '
        'ButKeyAuthNew
        '
        Me.ButKeyAuthNew.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.ButKeyAuthNew.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ButKeyAuthNew.Location = New System.Drawing.Point(292, 208)
        Me.ButKeyAuthNew.Name = "ButKeyAuthNew"
        Me.ButKeyAuthNew.Size = New System.Drawing.Size(72, 24)
        Me.ButKeyAuthNew.TabIndex = 16
        Me.ButKeyAuthNew.Tag = "1196"
        Me.ButKeyAuthNew.Text = "*New"
        '
        'LvwAuthrization
        '
        Me.LvwAuthrization.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.LvwAuthrization.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColKeyFName, Me.ColKeyLName, Me.ColKeyPhone, Me.ColID})
        Me.LvwAuthrization.FullRowSelect = True
        Me.LvwAuthrization.GridLines = True
        Me.LvwAuthrization.Location = New System.Drawing.Point(4, 16)
        Me.LvwAuthrization.Name = "LvwAuthrization"
        Me.LvwAuthrization.Size = New System.Drawing.Size(356, 160)
        Me.LvwAuthrization.TabIndex = 0
        Me.LvwAuthrization.View = System.Windows.Forms.View.Details
        '
        'ColKeyFName
        '
        Me.ColKeyFName.Text = "First Name"
        Me.ColKeyFName.Width = 115
        '
        'ColKeyLName
        '
        Me.ColKeyLName.Text = "Last Name"
        Me.ColKeyLName.Width = 115
        '
        'ColKeyPhone
        '
        Me.ColKeyPhone.Text = "Phone"
        Me.ColKeyPhone.Width = 115
        '
        'ColID
        '
        Me.ColID.Text = "ID"
        Me.ColID.Width = 0
        '
        'BtnKeyCancel
        '
        Me.BtnKeyCancel.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.BtnKeyCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BtnKeyCancel.Location = New System.Drawing.Point(32, 408)
        Me.BtnKeyCancel.Name = "BtnKeyCancel"
        Me.BtnKeyCancel.Size = New System.Drawing.Size(152, 24)
        Me.BtnKeyCancel.TabIndex = 22
        Me.BtnKeyCancel.Tag = "1181"
        Me.BtnKeyCancel.Text = "*Cancel"
        '
        'BtnKeyUpdate
        '
        Me.BtnKeyUpdate.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.BtnKeyUpdate.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BtnKeyUpdate.Location = New System.Drawing.Point(252, 408)
        Me.BtnKeyUpdate.Name = "BtnKeyUpdate"
        Me.BtnKeyUpdate.Size = New System.Drawing.Size(128, 24)
        Me.BtnKeyUpdate.TabIndex = 21
        Me.BtnKeyUpdate.Tag = "1182"
        Me.BtnKeyUpdate.Text = "*Update"
        '
        'LvwKeys
        '
        Me.LvwKeys.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.LvwKeys.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colKeyNo, Me.colKeyName, Me.ColumnHeader1, Me.ColumnHeader2, Me.colAcc, Me.colSKR, Me.colKeyAddition, Me.ColKeyNoteFlag})
        Me.LvwKeys.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LvwKeys.FullRowSelect = True
        Me.LvwKeys.GridLines = True
        Me.LvwKeys.Location = New System.Drawing.Point(16, 8)
        Me.LvwKeys.MultiSelect = False
        Me.LvwKeys.Name = "LvwKeys"
        Me.LvwKeys.Size = New System.Drawing.Size(456, 432)
        Me.LvwKeys.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.LvwKeys.TabIndex = 0
        Me.LvwKeys.View = System.Windows.Forms.View.Details
        '
        'colKeyNo
        '
        Me.colKeyNo.Text = "*Key No."
        Me.colKeyNo.Width = 70
        '
        'colKeyName
        '
        Me.colKeyName.Text = "*Key Name"
        Me.colKeyName.Width = 170
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = ""
        Me.ColumnHeader1.Width = 0
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = ""
        Me.ColumnHeader2.Width = 0
        '
        'colAcc
        '
        Me.colAcc.Text = "*KeyAcc"
        Me.colAcc.Width = 70
        '
        'colSKR
        '
        Me.colSKR.Text = "*SKR"
        Me.colSKR.Width = 70
        '
        'colKeyAddition
        '
        Me.colKeyAddition.Text = "Key Addition"
        Me.colKeyAddition.Width = 0
        '
        'ColKeyNoteFlag
        '
        Me.ColKeyNoteFlag.Text = "Note "
        '
        'tbgGroups
        '
        Me.tbgGroups.Controls.Add(Me.BtnGrpCancel)
        Me.tbgGroups.Controls.Add(Me.CmdGrpSave)
        Me.tbgGroups.Controls.Add(Me.cmdGrpDelete)
        Me.tbgGroups.Controls.Add(Me.cmdGrpNew)
        Me.tbgGroups.Controls.Add(Me.GrpBoxGrp)
        Me.tbgGroups.Controls.Add(Me.lvwGroups)
        Me.tbgGroups.Location = New System.Drawing.Point(4, 25)
        Me.tbgGroups.Name = "tbgGroups"
        Me.tbgGroups.Size = New System.Drawing.Size(904, 451)
        Me.tbgGroups.TabIndex = 2
        Me.tbgGroups.Text = "Groups"
        '
        'BtnGrpCancel
        '
        Me.BtnGrpCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnGrpCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BtnGrpCancel.Location = New System.Drawing.Point(776, 408)
        Me.BtnGrpCancel.Name = "BtnGrpCancel"
        Me.BtnGrpCancel.Size = New System.Drawing.Size(104, 32)
        Me.BtnGrpCancel.TabIndex = 18
        Me.BtnGrpCancel.Tag = "1211"
        Me.BtnGrpCancel.Text = "*Cancel"
        '
        'CmdGrpSave
        '
        Me.CmdGrpSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CmdGrpSave.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdGrpSave.Location = New System.Drawing.Point(648, 408)
        Me.CmdGrpSave.Name = "CmdGrpSave"
        Me.CmdGrpSave.Size = New System.Drawing.Size(104, 32)
        Me.CmdGrpSave.TabIndex = 16
        Me.CmdGrpSave.Tag = "1210"
        Me.CmdGrpSave.Text = "*Save"
        '
        'cmdGrpDelete
        '
        Me.cmdGrpDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdGrpDelete.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdGrpDelete.Location = New System.Drawing.Point(512, 408)
        Me.cmdGrpDelete.Name = "cmdGrpDelete"
        Me.cmdGrpDelete.Size = New System.Drawing.Size(112, 32)
        Me.cmdGrpDelete.TabIndex = 17
        Me.cmdGrpDelete.Tag = "1209"
        Me.cmdGrpDelete.Text = "*Delete"
        '
        'cmdGrpNew
        '
        Me.cmdGrpNew.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdGrpNew.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdGrpNew.Location = New System.Drawing.Point(376, 408)
        Me.cmdGrpNew.Name = "cmdGrpNew"
        Me.cmdGrpNew.Size = New System.Drawing.Size(112, 32)
        Me.cmdGrpNew.TabIndex = 15
        Me.cmdGrpNew.Tag = "1208"
        Me.cmdGrpNew.Text = "*New"
        '
        'GrpBoxGrp
        '
        Me.GrpBoxGrp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GrpBoxGrp.Controls.Add(Me.CombGrpReleaseType)
        Me.GrpBoxGrp.Controls.Add(Me.Label10)
        Me.GrpBoxGrp.Controls.Add(Me.txtGrpNo)
        Me.GrpBoxGrp.Controls.Add(Me.CmdLeft)
        Me.GrpBoxGrp.Controls.Add(Me.cmdRight)
        Me.GrpBoxGrp.Controls.Add(Me.lvwAvKeys)
        Me.GrpBoxGrp.Controls.Add(Me.Label3)
        Me.GrpBoxGrp.Controls.Add(Me.lvwKeyList)
        Me.GrpBoxGrp.Controls.Add(Me.Label2)
        Me.GrpBoxGrp.Controls.Add(Me.txtGrpName)
        Me.GrpBoxGrp.Controls.Add(Me.Label1)
        Me.GrpBoxGrp.Controls.Add(Me.lbGroup)
        Me.GrpBoxGrp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GrpBoxGrp.Location = New System.Drawing.Point(376, 16)
        Me.GrpBoxGrp.Name = "GrpBoxGrp"
        Me.GrpBoxGrp.Size = New System.Drawing.Size(504, 376)
        Me.GrpBoxGrp.TabIndex = 2
        Me.GrpBoxGrp.TabStop = False
        Me.GrpBoxGrp.Tag = "1212"
        Me.GrpBoxGrp.Text = "*Selected Group"
        '
        'CombGrpReleaseType
        '
        Me.CombGrpReleaseType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CombGrpReleaseType.Location = New System.Drawing.Point(304, 40)
        Me.CombGrpReleaseType.Name = "CombGrpReleaseType"
        Me.CombGrpReleaseType.Size = New System.Drawing.Size(192, 21)
        Me.CombGrpReleaseType.TabIndex = 14
        '
        'Label10
        '
        Me.Label10.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label10.Location = New System.Drawing.Point(304, 16)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(152, 16)
        Me.Label10.TabIndex = 13
        Me.Label10.Tag = "3103"
        Me.Label10.Text = "*Group Release Type:"
        '
        'txtGrpNo
        '
        Me.txtGrpNo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.txtGrpNo.Location = New System.Drawing.Point(8, 40)
        Me.txtGrpNo.Name = "txtGrpNo"
        Me.txtGrpNo.Size = New System.Drawing.Size(56, 21)
        Me.txtGrpNo.TabIndex = 12
        '
        'CmdLeft
        '
        Me.CmdLeft.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CmdLeft.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdLeft.Location = New System.Drawing.Point(224, 152)
        Me.CmdLeft.Name = "CmdLeft"
        Me.CmdLeft.Size = New System.Drawing.Size(56, 40)
        Me.CmdLeft.TabIndex = 11
        Me.CmdLeft.Text = "<"
        '
        'cmdRight
        '
        Me.cmdRight.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdRight.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdRight.Location = New System.Drawing.Point(224, 248)
        Me.cmdRight.Name = "cmdRight"
        Me.cmdRight.Size = New System.Drawing.Size(56, 40)
        Me.cmdRight.TabIndex = 10
        Me.cmdRight.Text = ">"
        '
        'lvwAvKeys
        '
        Me.lvwAvKeys.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvwAvKeys.CheckBoxes = True
        Me.lvwAvKeys.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colAvKeyNo, Me.colAvKeyName})
        Me.lvwAvKeys.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvwAvKeys.FullRowSelect = True
        Me.lvwAvKeys.GridLines = True
        Me.lvwAvKeys.Location = New System.Drawing.Point(288, 96)
        Me.lvwAvKeys.Name = "lvwAvKeys"
        Me.lvwAvKeys.Size = New System.Drawing.Size(208, 272)
        Me.lvwAvKeys.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvwAvKeys.TabIndex = 9
        Me.lvwAvKeys.View = System.Windows.Forms.View.Details
        '
        'colAvKeyNo
        '
        Me.colAvKeyNo.Text = "Key No"
        '
        'colAvKeyName
        '
        Me.colAvKeyName.Text = "Key Name"
        Me.colAvKeyName.Width = 144
        '
        'Label3
        '
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label3.Location = New System.Drawing.Point(288, 80)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(200, 16)
        Me.Label3.TabIndex = 8
        Me.Label3.Tag = "1207"
        Me.Label3.Text = "*Available Keys"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lvwKeyList
        '
        Me.lvwKeyList.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lvwKeyList.CheckBoxes = True
        Me.lvwKeyList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colGrpKeyNo, Me.colGrpKeyName})
        Me.lvwKeyList.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvwKeyList.FullRowSelect = True
        Me.lvwKeyList.GridLines = True
        Me.lvwKeyList.Location = New System.Drawing.Point(8, 96)
        Me.lvwKeyList.Name = "lvwKeyList"
        Me.lvwKeyList.Size = New System.Drawing.Size(208, 272)
        Me.lvwKeyList.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvwKeyList.TabIndex = 7
        Me.lvwKeyList.View = System.Windows.Forms.View.Details
        '
        'colGrpKeyNo
        '
        Me.colGrpKeyNo.Text = "Key No"
        '
        'colGrpKeyName
        '
        Me.colGrpKeyName.Text = "Key Name"
        Me.colGrpKeyName.Width = 144
        '
        'Label2
        '
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label2.Location = New System.Drawing.Point(8, 72)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(200, 16)
        Me.Label2.TabIndex = 6
        Me.Label2.Tag = "1206"
        Me.Label2.Text = "*Keys in the Group"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtGrpName
        '
        Me.txtGrpName.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtGrpName.Location = New System.Drawing.Point(72, 40)
        Me.txtGrpName.MaxLength = 49
        Me.txtGrpName.Name = "txtGrpName"
        Me.txtGrpName.Size = New System.Drawing.Size(224, 20)
        Me.txtGrpName.TabIndex = 5
        Me.txtGrpName.Text = ""
        '
        'Label1
        '
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label1.Location = New System.Drawing.Point(72, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(224, 16)
        Me.Label1.TabIndex = 3
        Me.Label1.Tag = "1205"
        Me.Label1.Text = "*Group Name:"
        '
        'lbGroup
        '
        Me.lbGroup.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbGroup.Location = New System.Drawing.Point(8, 16)
        Me.lbGroup.Name = "lbGroup"
        Me.lbGroup.Size = New System.Drawing.Size(56, 16)
        Me.lbGroup.TabIndex = 2
        Me.lbGroup.Tag = "1204"
        Me.lbGroup.Text = "*Group No:"
        '
        'lvwGroups
        '
        Me.lvwGroups.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lvwGroups.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colGroupNo, Me.colGroupName, Me.colModType, Me.ColGRT})
        Me.lvwGroups.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvwGroups.FullRowSelect = True
        Me.lvwGroups.GridLines = True
        Me.lvwGroups.Location = New System.Drawing.Point(32, 16)
        Me.lvwGroups.MultiSelect = False
        Me.lvwGroups.Name = "lvwGroups"
        Me.lvwGroups.Size = New System.Drawing.Size(320, 424)
        Me.lvwGroups.TabIndex = 0
        Me.lvwGroups.View = System.Windows.Forms.View.Details
        '
        'colGroupNo
        '
        Me.colGroupNo.Text = "*Group Number"
        Me.colGroupNo.Width = 99
        '
        'colGroupName
        '
        Me.colGroupName.Text = "*Group Name"
        Me.colGroupName.Width = 210
        '
        'colModType
        '
        Me.colModType.Text = "ModType"
        Me.colModType.Width = 0
        '
        'ColGRT
        '
        Me.ColGRT.Text = "GrpReleaseType"
        Me.ColGRT.Width = 0
        '
        'tbgTZs
        '
        Me.tbgTZs.Controls.Add(Me.CmdCancel)
        Me.tbgTZs.Controls.Add(Me.CmdTZDel)
        Me.tbgTZs.Controls.Add(Me.cmdTZSave)
        Me.tbgTZs.Controls.Add(Me.CmdTZNew)
        Me.tbgTZs.Controls.Add(Me.lvwTDs)
        Me.tbgTZs.Controls.Add(Me.lvwTZs)
        Me.tbgTZs.Controls.Add(Me.grpBoxTZ)
        Me.tbgTZs.Location = New System.Drawing.Point(4, 25)
        Me.tbgTZs.Name = "tbgTZs"
        Me.tbgTZs.Size = New System.Drawing.Size(904, 451)
        Me.tbgTZs.TabIndex = 3
        Me.tbgTZs.Text = "Time Zones"
        '
        'CmdCancel
        '
        Me.CmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdCancel.Location = New System.Drawing.Point(696, 408)
        Me.CmdCancel.Name = "CmdCancel"
        Me.CmdCancel.Size = New System.Drawing.Size(136, 32)
        Me.CmdCancel.TabIndex = 10
        Me.CmdCancel.Tag = "1229"
        Me.CmdCancel.Text = "*Cancel"
        '
        'CmdTZDel
        '
        Me.CmdTZDel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CmdTZDel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdTZDel.Location = New System.Drawing.Point(544, 408)
        Me.CmdTZDel.Name = "CmdTZDel"
        Me.CmdTZDel.Size = New System.Drawing.Size(120, 32)
        Me.CmdTZDel.TabIndex = 9
        Me.CmdTZDel.Tag = "1228"
        Me.CmdTZDel.Text = "*Delete"
        '
        'cmdTZSave
        '
        Me.cmdTZSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdTZSave.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdTZSave.Location = New System.Drawing.Point(392, 408)
        Me.cmdTZSave.Name = "cmdTZSave"
        Me.cmdTZSave.Size = New System.Drawing.Size(120, 32)
        Me.cmdTZSave.TabIndex = 8
        Me.cmdTZSave.Tag = "1227"
        Me.cmdTZSave.Text = "*Save"
        '
        'CmdTZNew
        '
        Me.CmdTZNew.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CmdTZNew.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdTZNew.Location = New System.Drawing.Point(64, 408)
        Me.CmdTZNew.Name = "CmdTZNew"
        Me.CmdTZNew.Size = New System.Drawing.Size(264, 32)
        Me.CmdTZNew.TabIndex = 9
        Me.CmdTZNew.Tag = "1226"
        Me.CmdTZNew.Text = "*New TZ"
        '
        'lvwTDs
        '
        Me.lvwTDs.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lvwTDs.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colTDNo, Me.colTDName, Me.colTD, Me.ColTDCRC, Me.ColTDCkSum})
        Me.lvwTDs.FullRowSelect = True
        Me.lvwTDs.GridLines = True
        Me.lvwTDs.Location = New System.Drawing.Point(512, 16)
        Me.lvwTDs.MultiSelect = False
        Me.lvwTDs.Name = "lvwTDs"
        Me.lvwTDs.Size = New System.Drawing.Size(320, 232)
        Me.lvwTDs.TabIndex = 4
        Me.lvwTDs.View = System.Windows.Forms.View.Details
        '
        'colTDNo
        '
        Me.colTDNo.Text = "TD No"
        '
        'colTDName
        '
        Me.colTDName.Text = "Time Duration Name"
        Me.colTDName.Width = 130
        '
        'colTD
        '
        Me.colTD.Text = "Time Duration"
        Me.colTD.Width = 120
        '
        'ColTDCRC
        '
        Me.ColTDCRC.Text = ""
        Me.ColTDCRC.Width = 0
        '
        'ColTDCkSum
        '
        Me.ColTDCkSum.Text = ""
        Me.ColTDCkSum.Width = 0
        '
        'lvwTZs
        '
        Me.lvwTZs.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lvwTZs.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colTZNo, Me.colTZName, Me.ColStarH, Me.colEndH, Me.colTZCRC, Me.colTZCkSum, Me.ColTZDuration})
        Me.lvwTZs.FullRowSelect = True
        Me.lvwTZs.GridLines = True
        Me.lvwTZs.Location = New System.Drawing.Point(64, 16)
        Me.lvwTZs.MultiSelect = False
        Me.lvwTZs.Name = "lvwTZs"
        Me.lvwTZs.Size = New System.Drawing.Size(432, 232)
        Me.lvwTZs.TabIndex = 2
        Me.lvwTZs.View = System.Windows.Forms.View.Details
        '
        'colTZNo
        '
        Me.colTZNo.Text = "TZ No"
        '
        'colTZName
        '
        Me.colTZName.Text = "Time Zone Name"
        Me.colTZName.Width = 120
        '
        'ColStarH
        '
        Me.ColStarH.Text = "Start Time"
        Me.ColStarH.Width = 80
        '
        'colEndH
        '
        Me.colEndH.Text = "End Time"
        Me.colEndH.Width = 80
        '
        'colTZCRC
        '
        Me.colTZCRC.Text = ""
        Me.colTZCRC.Width = 0
        '
        'colTZCkSum
        '
        Me.colTZCkSum.Text = ""
        Me.colTZCkSum.Width = 0
        '
        'ColTZDuration
        '
        Me.ColTZDuration.Text = "*Time Limit"
        Me.ColTZDuration.Width = 80
        '
        'grpBoxTZ
        '
        Me.grpBoxTZ.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.grpBoxTZ.Controls.Add(Me.TimeLimitFrame)
        Me.grpBoxTZ.Controls.Add(Me.DTLimit)
        Me.grpBoxTZ.Controls.Add(Me.UpDwMin)
        Me.grpBoxTZ.Controls.Add(Me.UpDwHour)
        Me.grpBoxTZ.Controls.Add(Me.lbEndTime)
        Me.grpBoxTZ.Controls.Add(Me.lbStartTime)
        Me.grpBoxTZ.Controls.Add(Me.DTEnd)
        Me.grpBoxTZ.Controls.Add(Me.DTStart)
        Me.grpBoxTZ.Controls.Add(Me.ckTD)
        Me.grpBoxTZ.Controls.Add(Me.cobTZNo)
        Me.grpBoxTZ.Controls.Add(Me.txtTZName)
        Me.grpBoxTZ.Controls.Add(Me.lbtzName)
        Me.grpBoxTZ.Controls.Add(Me.LbTZ)
        Me.grpBoxTZ.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpBoxTZ.Location = New System.Drawing.Point(64, 256)
        Me.grpBoxTZ.Name = "grpBoxTZ"
        Me.grpBoxTZ.Size = New System.Drawing.Size(768, 128)
        Me.grpBoxTZ.TabIndex = 1
        Me.grpBoxTZ.TabStop = False
        Me.grpBoxTZ.Tag = "1220"
        Me.grpBoxTZ.Text = "*Time Zone/Duration Editor"
        '
        'TimeLimitFrame
        '
        Me.TimeLimitFrame.Location = New System.Drawing.Point(576, 24)
        Me.TimeLimitFrame.Name = "TimeLimitFrame"
        Me.TimeLimitFrame.Size = New System.Drawing.Size(128, 24)
        Me.TimeLimitFrame.TabIndex = 31
        Me.TimeLimitFrame.Tag = "2600"
        Me.TimeLimitFrame.Text = "*Time Limit"
        Me.TimeLimitFrame.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DTLimit
        '
        Me.DTLimit.CustomFormat = "HH:mm"
        Me.DTLimit.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DTLimit.Location = New System.Drawing.Point(576, 48)
        Me.DTLimit.Name = "DTLimit"
        Me.DTLimit.ShowUpDown = True
        Me.DTLimit.Size = New System.Drawing.Size(128, 20)
        Me.DTLimit.TabIndex = 30
        Me.DTLimit.Value = New Date(2003, 11, 25, 0, 0, 0, 0)
        '
        'UpDwMin
        '
        Me.UpDwMin.Location = New System.Drawing.Point(352, 88)
        Me.UpDwMin.Maximum = New Decimal(New Integer() {59, 0, 0, 0})
        Me.UpDwMin.Name = "UpDwMin"
        Me.UpDwMin.Size = New System.Drawing.Size(80, 20)
        Me.UpDwMin.TabIndex = 5
        Me.UpDwMin.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'UpDwHour
        '
        Me.UpDwHour.Location = New System.Drawing.Point(208, 88)
        Me.UpDwHour.Maximum = New Decimal(New Integer() {23, 0, 0, 0})
        Me.UpDwHour.Name = "UpDwHour"
        Me.UpDwHour.Size = New System.Drawing.Size(80, 20)
        Me.UpDwHour.TabIndex = 4
        Me.UpDwHour.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbEndTime
        '
        Me.lbEndTime.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbEndTime.Location = New System.Drawing.Point(352, 64)
        Me.lbEndTime.Name = "lbEndTime"
        Me.lbEndTime.Size = New System.Drawing.Size(104, 23)
        Me.lbEndTime.TabIndex = 16
        Me.lbEndTime.Tag = "1225"
        Me.lbEndTime.Text = "*End Time"
        Me.lbEndTime.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbStartTime
        '
        Me.lbStartTime.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbStartTime.Location = New System.Drawing.Point(208, 64)
        Me.lbStartTime.Name = "lbStartTime"
        Me.lbStartTime.Size = New System.Drawing.Size(104, 23)
        Me.lbStartTime.TabIndex = 15
        Me.lbStartTime.Tag = "1224"
        Me.lbStartTime.Text = "*Start Time"
        Me.lbStartTime.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DTEnd
        '
        Me.DTEnd.CustomFormat = "HH:mm"
        Me.DTEnd.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DTEnd.Location = New System.Drawing.Point(352, 88)
        Me.DTEnd.Name = "DTEnd"
        Me.DTEnd.ShowUpDown = True
        Me.DTEnd.Size = New System.Drawing.Size(112, 20)
        Me.DTEnd.TabIndex = 7
        Me.DTEnd.Value = New Date(2003, 11, 25, 0, 0, 0, 0)
        '
        'DTStart
        '
        Me.DTStart.CustomFormat = "HH:mm"
        Me.DTStart.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DTStart.Location = New System.Drawing.Point(208, 88)
        Me.DTStart.Name = "DTStart"
        Me.DTStart.ShowUpDown = True
        Me.DTStart.Size = New System.Drawing.Size(112, 20)
        Me.DTStart.TabIndex = 6
        Me.DTStart.Value = New Date(2003, 11, 25, 0, 0, 0, 0)
        '
        'ckTD
        '
        Me.ckTD.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ckTD.Location = New System.Drawing.Point(48, 80)
        Me.ckTD.Name = "ckTD"
        Me.ckTD.Size = New System.Drawing.Size(104, 32)
        Me.ckTD.TabIndex = 3
        Me.ckTD.Tag = "1223"
        Me.ckTD.Text = "*Time Duration"
        '
        'cobTZNo
        '
        Me.cobTZNo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobTZNo.Location = New System.Drawing.Point(72, 32)
        Me.cobTZNo.Name = "cobTZNo"
        Me.cobTZNo.Size = New System.Drawing.Size(72, 21)
        Me.cobTZNo.TabIndex = 1
        '
        'txtTZName
        '
        Me.txtTZName.Location = New System.Drawing.Point(208, 32)
        Me.txtTZName.MaxLength = 49
        Me.txtTZName.Name = "txtTZName"
        Me.txtTZName.Size = New System.Drawing.Size(240, 20)
        Me.txtTZName.TabIndex = 2
        Me.txtTZName.Text = ""
        '
        'lbtzName
        '
        Me.lbtzName.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbtzName.Location = New System.Drawing.Point(160, 32)
        Me.lbtzName.Name = "lbtzName"
        Me.lbtzName.Size = New System.Drawing.Size(48, 16)
        Me.lbtzName.TabIndex = 1
        Me.lbtzName.Tag = "1222"
        Me.lbtzName.Text = "*Name"
        '
        'LbTZ
        '
        Me.LbTZ.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LbTZ.Location = New System.Drawing.Point(48, 32)
        Me.LbTZ.Name = "LbTZ"
        Me.LbTZ.Size = New System.Drawing.Size(24, 16)
        Me.LbTZ.TabIndex = 0
        Me.LbTZ.Tag = "1221"
        Me.LbTZ.Text = "No"
        '
        'tbgNotes
        '
        Me.tbgNotes.Controls.Add(Me.ButReasonDelete)
        Me.tbgNotes.Controls.Add(Me.ButReasonUpdate)
        Me.tbgNotes.Controls.Add(Me.ButReasonAdd)
        Me.tbgNotes.Controls.Add(Me.GrpKeyReason)
        Me.tbgNotes.Controls.Add(Me.LvwReason)
        Me.tbgNotes.Location = New System.Drawing.Point(4, 25)
        Me.tbgNotes.Name = "tbgNotes"
        Me.tbgNotes.Size = New System.Drawing.Size(904, 451)
        Me.tbgNotes.TabIndex = 6
        Me.tbgNotes.Text = "*Notes"
        '
        'ButReasonDelete
        '
        Me.ButReasonDelete.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.ButReasonDelete.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ButReasonDelete.Location = New System.Drawing.Point(608, 360)
        Me.ButReasonDelete.Name = "ButReasonDelete"
        Me.ButReasonDelete.Size = New System.Drawing.Size(112, 24)
        Me.ButReasonDelete.TabIndex = 27
        Me.ButReasonDelete.Tag = "1198"
        Me.ButReasonDelete.Text = "*Delete"
        '
        'ButReasonUpdate
        '
        Me.ButReasonUpdate.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.ButReasonUpdate.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ButReasonUpdate.Location = New System.Drawing.Point(432, 360)
        Me.ButReasonUpdate.Name = "ButReasonUpdate"
        Me.ButReasonUpdate.Size = New System.Drawing.Size(112, 24)
        Me.ButReasonUpdate.TabIndex = 26
        Me.ButReasonUpdate.Tag = "1182"
        Me.ButReasonUpdate.Text = "*Update"
        '
        'ButReasonAdd
        '
        Me.ButReasonAdd.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.ButReasonAdd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ButReasonAdd.Location = New System.Drawing.Point(256, 360)
        Me.ButReasonAdd.Name = "ButReasonAdd"
        Me.ButReasonAdd.Size = New System.Drawing.Size(112, 24)
        Me.ButReasonAdd.TabIndex = 25
        Me.ButReasonAdd.Tag = "1196"
        Me.ButReasonAdd.Text = "*New"
        '
        'GrpKeyReason
        '
        Me.GrpKeyReason.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.GrpKeyReason.Controls.Add(Me.CmbReasonNo)
        Me.GrpKeyReason.Controls.Add(Me.LbreasonNo)
        Me.GrpKeyReason.Controls.Add(Me.txtreason)
        Me.GrpKeyReason.Controls.Add(Me.Label6)
        Me.GrpKeyReason.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GrpKeyReason.Location = New System.Drawing.Point(256, 280)
        Me.GrpKeyReason.Name = "GrpKeyReason"
        Me.GrpKeyReason.Size = New System.Drawing.Size(464, 64)
        Me.GrpKeyReason.TabIndex = 24
        Me.GrpKeyReason.TabStop = False
        '
        'CmbReasonNo
        '
        Me.CmbReasonNo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbReasonNo.Location = New System.Drawing.Point(8, 32)
        Me.CmbReasonNo.Name = "CmbReasonNo"
        Me.CmbReasonNo.Size = New System.Drawing.Size(48, 21)
        Me.CmbReasonNo.TabIndex = 26
        '
        'LbreasonNo
        '
        Me.LbreasonNo.Location = New System.Drawing.Point(8, 16)
        Me.LbreasonNo.Name = "LbreasonNo"
        Me.LbreasonNo.Size = New System.Drawing.Size(40, 16)
        Me.LbreasonNo.TabIndex = 25
        Me.LbreasonNo.Tag = "1186"
        Me.LbreasonNo.Text = "*No"
        '
        'txtreason
        '
        Me.txtreason.Location = New System.Drawing.Point(64, 32)
        Me.txtreason.MaxLength = 40
        Me.txtreason.Name = "txtreason"
        Me.txtreason.Size = New System.Drawing.Size(384, 20)
        Me.txtreason.TabIndex = 24
        Me.txtreason.Text = ""
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(64, 16)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(80, 16)
        Me.Label6.TabIndex = 23
        Me.Label6.Tag = "2750"
        Me.Label6.Text = "*Note"
        '
        'LvwReason
        '
        Me.LvwReason.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.LvwReason.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColReasonID, Me.ColReason})
        Me.LvwReason.FullRowSelect = True
        Me.LvwReason.GridLines = True
        Me.LvwReason.Location = New System.Drawing.Point(256, 80)
        Me.LvwReason.Name = "LvwReason"
        Me.LvwReason.Size = New System.Drawing.Size(464, 184)
        Me.LvwReason.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.LvwReason.TabIndex = 2
        Me.LvwReason.View = System.Windows.Forms.View.Details
        '
        'ColReasonID
        '
        Me.ColReasonID.Text = "*No"
        Me.ColReasonID.Width = 50
        '
        'ColReason
        '
        Me.ColReason.Text = "*Notes"
        Me.ColReason.Width = 400
        '
        'tbgReservation
        '
        Me.tbgReservation.Controls.Add(Me.GrpNoReservation)
        Me.tbgReservation.Controls.Add(Me.Label14)
        Me.tbgReservation.Controls.Add(Me.Label13)
        Me.tbgReservation.Controls.Add(Me.dtReservEnd)
        Me.tbgReservation.Controls.Add(Me.dtReservStart)
        Me.tbgReservation.Controls.Add(Me.LbResvCount)
        Me.tbgReservation.Controls.Add(Me.grpBoxRUser)
        Me.tbgReservation.Controls.Add(Me.GrpBoxRKey)
        Me.tbgReservation.Controls.Add(Me.CkRSelect)
        Me.tbgReservation.Controls.Add(Me.TimeInPicker)
        Me.tbgReservation.Controls.Add(Me.TimeOutPicker)
        Me.tbgReservation.Controls.Add(Me.lbreservation7)
        Me.tbgReservation.Controls.Add(Me.LvwReservations)
        Me.tbgReservation.Controls.Add(Me.ButRSave)
        Me.tbgReservation.Controls.Add(Me.ButRNew)
        Me.tbgReservation.Controls.Add(Me.ButRDel)
        Me.tbgReservation.Controls.Add(Me.ButRCancel)
        Me.tbgReservation.Controls.Add(Me.grpReservation)
        Me.tbgReservation.Controls.Add(Me.lbreservation4)
        Me.tbgReservation.Controls.Add(Me.LbReservation3)
        Me.tbgReservation.Location = New System.Drawing.Point(4, 25)
        Me.tbgReservation.Name = "tbgReservation"
        Me.tbgReservation.Size = New System.Drawing.Size(904, 451)
        Me.tbgReservation.TabIndex = 7
        Me.tbgReservation.Text = "*Key Reservations"
        '
        'GrpNoReservation
        '
        Me.GrpNoReservation.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.GrpNoReservation.Controls.Add(Me.LbRNoResv)
        Me.GrpNoReservation.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GrpNoReservation.Location = New System.Drawing.Point(8, 8)
        Me.GrpNoReservation.Name = "GrpNoReservation"
        Me.GrpNoReservation.Size = New System.Drawing.Size(888, 440)
        Me.GrpNoReservation.TabIndex = 52
        Me.GrpNoReservation.TabStop = False
        '
        'LbRNoResv
        '
        Me.LbRNoResv.Location = New System.Drawing.Point(192, 152)
        Me.LbRNoResv.Name = "LbRNoResv"
        Me.LbRNoResv.Size = New System.Drawing.Size(472, 56)
        Me.LbRNoResv.TabIndex = 0
        Me.LbRNoResv.Text = "*Warning ! There is no reservation available on the database."
        '
        'Label14
        '
        Me.Label14.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label14.Location = New System.Drawing.Point(456, 192)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(56, 24)
        Me.Label14.TabIndex = 51
        Me.Label14.Text = "Date In "
        '
        'Label13
        '
        Me.Label13.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label13.Location = New System.Drawing.Point(456, 152)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(56, 24)
        Me.Label13.TabIndex = 50
        Me.Label13.Text = "Date Out "
        '
        'dtReservEnd
        '
        Me.dtReservEnd.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.dtReservEnd.Location = New System.Drawing.Point(520, 192)
        Me.dtReservEnd.Name = "dtReservEnd"
        Me.dtReservEnd.TabIndex = 49
        '
        'dtReservStart
        '
        Me.dtReservStart.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.dtReservStart.Location = New System.Drawing.Point(520, 152)
        Me.dtReservStart.Name = "dtReservStart"
        Me.dtReservStart.TabIndex = 48
        '
        'LbResvCount
        '
        Me.LbResvCount.Location = New System.Drawing.Point(24, 368)
        Me.LbResvCount.Name = "LbResvCount"
        Me.LbResvCount.Size = New System.Drawing.Size(384, 24)
        Me.LbResvCount.TabIndex = 46
        '
        'grpBoxRUser
        '
        Me.grpBoxRUser.Controls.Add(Me.CombRKey1)
        Me.grpBoxRUser.Controls.Add(Me.LbRKeyselect)
        Me.grpBoxRUser.Controls.Add(Me.CombRUser1)
        Me.grpBoxRUser.Controls.Add(Me.LbRUserselect)
        Me.grpBoxRUser.Location = New System.Drawing.Point(520, 48)
        Me.grpBoxRUser.Name = "grpBoxRUser"
        Me.grpBoxRUser.Size = New System.Drawing.Size(360, 72)
        Me.grpBoxRUser.TabIndex = 44
        Me.grpBoxRUser.TabStop = False
        Me.grpBoxRUser.Visible = False
        '
        'CombRKey1
        '
        Me.CombRKey1.Location = New System.Drawing.Point(80, 40)
        Me.CombRKey1.Name = "CombRKey1"
        Me.CombRKey1.Size = New System.Drawing.Size(264, 21)
        Me.CombRKey1.TabIndex = 42
        '
        'LbRKeyselect
        '
        Me.LbRKeyselect.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LbRKeyselect.Location = New System.Drawing.Point(8, 40)
        Me.LbRKeyselect.Name = "LbRKeyselect"
        Me.LbRKeyselect.Size = New System.Drawing.Size(48, 24)
        Me.LbRKeyselect.TabIndex = 41
        Me.LbRKeyselect.Text = "*Key No"
        '
        'CombRUser1
        '
        Me.CombRUser1.Location = New System.Drawing.Point(80, 16)
        Me.CombRUser1.Name = "CombRUser1"
        Me.CombRUser1.Size = New System.Drawing.Size(264, 21)
        Me.CombRUser1.TabIndex = 40
        '
        'LbRUserselect
        '
        Me.LbRUserselect.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LbRUserselect.Location = New System.Drawing.Point(8, 16)
        Me.LbRUserselect.Name = "LbRUserselect"
        Me.LbRUserselect.Size = New System.Drawing.Size(64, 24)
        Me.LbRUserselect.TabIndex = 39
        Me.LbRUserselect.Text = "*User No"
        '
        'GrpBoxRKey
        '
        Me.GrpBoxRKey.Controls.Add(Me.CombRUser)
        Me.GrpBoxRKey.Controls.Add(Me.lbReservation2)
        Me.GrpBoxRKey.Controls.Add(Me.CombRKey)
        Me.GrpBoxRKey.Controls.Add(Me.lbReservation1)
        Me.GrpBoxRKey.Location = New System.Drawing.Point(520, 48)
        Me.GrpBoxRKey.Name = "GrpBoxRKey"
        Me.GrpBoxRKey.Size = New System.Drawing.Size(360, 72)
        Me.GrpBoxRKey.TabIndex = 43
        Me.GrpBoxRKey.TabStop = False
        '
        'CombRUser
        '
        Me.CombRUser.Location = New System.Drawing.Point(80, 40)
        Me.CombRUser.Name = "CombRUser"
        Me.CombRUser.Size = New System.Drawing.Size(256, 21)
        Me.CombRUser.TabIndex = 26
        '
        'lbReservation2
        '
        Me.lbReservation2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbReservation2.Location = New System.Drawing.Point(8, 40)
        Me.lbReservation2.Name = "lbReservation2"
        Me.lbReservation2.Size = New System.Drawing.Size(56, 24)
        Me.lbReservation2.TabIndex = 25
        Me.lbReservation2.Text = "*User No"
        '
        'CombRKey
        '
        Me.CombRKey.Location = New System.Drawing.Point(80, 16)
        Me.CombRKey.Name = "CombRKey"
        Me.CombRKey.Size = New System.Drawing.Size(256, 21)
        Me.CombRKey.TabIndex = 5
        '
        'lbReservation1
        '
        Me.lbReservation1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbReservation1.Location = New System.Drawing.Point(16, 16)
        Me.lbReservation1.Name = "lbReservation1"
        Me.lbReservation1.Size = New System.Drawing.Size(112, 24)
        Me.lbReservation1.TabIndex = 3
        Me.lbReservation1.Text = "*Key No"
        '
        'CkRSelect
        '
        Me.CkRSelect.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CkRSelect.Location = New System.Drawing.Point(520, 24)
        Me.CkRSelect.Name = "CkRSelect"
        Me.CkRSelect.Size = New System.Drawing.Size(120, 24)
        Me.CkRSelect.TabIndex = 35
        Me.CkRSelect.Text = "*Select by User"
        '
        'TimeInPicker
        '
        Me.TimeInPicker.CustomFormat = "HH:mm"
        Me.TimeInPicker.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.TimeInPicker.Location = New System.Drawing.Point(816, 192)
        Me.TimeInPicker.Name = "TimeInPicker"
        Me.TimeInPicker.ShowUpDown = True
        Me.TimeInPicker.Size = New System.Drawing.Size(72, 20)
        Me.TimeInPicker.TabIndex = 34
        Me.TimeInPicker.Value = New Date(2007, 11, 15, 23, 59, 0, 0)
        '
        'TimeOutPicker
        '
        Me.TimeOutPicker.CustomFormat = "HH:mm"
        Me.TimeOutPicker.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.TimeOutPicker.Location = New System.Drawing.Point(816, 152)
        Me.TimeOutPicker.MinDate = New Date(2007, 12, 14, 0, 0, 0, 0)
        Me.TimeOutPicker.Name = "TimeOutPicker"
        Me.TimeOutPicker.ShowUpDown = True
        Me.TimeOutPicker.Size = New System.Drawing.Size(72, 20)
        Me.TimeOutPicker.TabIndex = 33
        Me.TimeOutPicker.Value = New Date(2007, 12, 14, 0, 0, 0, 0)
        '
        'lbreservation7
        '
        Me.lbreservation7.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbreservation7.Location = New System.Drawing.Point(24, 16)
        Me.lbreservation7.Name = "lbreservation7"
        Me.lbreservation7.Size = New System.Drawing.Size(360, 16)
        Me.lbreservation7.TabIndex = 32
        Me.lbreservation7.Text = "*Key Reservations"
        Me.lbreservation7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LvwReservations
        '
        Me.LvwReservations.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColResvH1, Me.ColResvH2, Me.ColResvH3, Me.ColResvH4, Me.ColResvH5, Me.ColResvH6, Me.ColResvH7})
        Me.LvwReservations.FullRowSelect = True
        Me.LvwReservations.GridLines = True
        Me.LvwReservations.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem2})
        Me.LvwReservations.Location = New System.Drawing.Point(8, 40)
        Me.LvwReservations.Name = "LvwReservations"
        Me.LvwReservations.Size = New System.Drawing.Size(424, 320)
        Me.LvwReservations.TabIndex = 31
        Me.LvwReservations.View = System.Windows.Forms.View.Details
        '
        'ColResvH1
        '
        Me.ColResvH1.Text = " No"
        Me.ColResvH1.Width = 0
        '
        'ColResvH2
        '
        Me.ColResvH2.Text = "*Key No"
        Me.ColResvH2.Width = 70
        '
        'ColResvH3
        '
        Me.ColResvH3.Text = "*User No"
        Me.ColResvH3.Width = 70
        '
        'ColResvH4
        '
        Me.ColResvH4.Text = "*Date Out"
        Me.ColResvH4.Width = 70
        '
        'ColResvH5
        '
        Me.ColResvH5.Text = "*Time Out"
        Me.ColResvH5.Width = 65
        '
        'ColResvH6
        '
        Me.ColResvH6.Text = "Date In"
        Me.ColResvH6.Width = 70
        '
        'ColResvH7
        '
        Me.ColResvH7.Text = "*Time In"
        Me.ColResvH7.Width = 65
        '
        'ButRSave
        '
        Me.ButRSave.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ButRSave.Location = New System.Drawing.Point(672, 400)
        Me.ButRSave.Name = "ButRSave"
        Me.ButRSave.Size = New System.Drawing.Size(184, 32)
        Me.ButRSave.TabIndex = 30
        Me.ButRSave.Text = "*Save"
        '
        'ButRNew
        '
        Me.ButRNew.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ButRNew.Location = New System.Drawing.Point(504, 400)
        Me.ButRNew.Name = "ButRNew"
        Me.ButRNew.Size = New System.Drawing.Size(168, 32)
        Me.ButRNew.TabIndex = 29
        Me.ButRNew.Text = "*New Reservation"
        '
        'ButRDel
        '
        Me.ButRDel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ButRDel.Location = New System.Drawing.Point(216, 400)
        Me.ButRDel.Name = "ButRDel"
        Me.ButRDel.Size = New System.Drawing.Size(160, 32)
        Me.ButRDel.TabIndex = 28
        Me.ButRDel.Text = "*Delete"
        '
        'ButRCancel
        '
        Me.ButRCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ButRCancel.Location = New System.Drawing.Point(72, 400)
        Me.ButRCancel.Name = "ButRCancel"
        Me.ButRCancel.Size = New System.Drawing.Size(144, 32)
        Me.ButRCancel.TabIndex = 27
        Me.ButRCancel.Text = "*Cancel"
        '
        'grpReservation
        '
        Me.grpReservation.Controls.Add(Me.LbREndDate)
        Me.grpReservation.Controls.Add(Me.Label11)
        Me.grpReservation.Controls.Add(Me.LbGrpFlag)
        Me.grpReservation.Controls.Add(Me.LbRIn)
        Me.grpReservation.Controls.Add(Me.LbROut)
        Me.grpReservation.Controls.Add(Me.lbRResv)
        Me.grpReservation.Controls.Add(Me.lbR6)
        Me.grpReservation.Controls.Add(Me.LbRStartDate)
        Me.grpReservation.Controls.Add(Me.lbRUser)
        Me.grpReservation.Controls.Add(Me.LbRKey)
        Me.grpReservation.Controls.Add(Me.LbR3)
        Me.grpReservation.Controls.Add(Me.lbR5)
        Me.grpReservation.Controls.Add(Me.LbR4)
        Me.grpReservation.Controls.Add(Me.LbR2)
        Me.grpReservation.Controls.Add(Me.LbR1)
        Me.grpReservation.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpReservation.Location = New System.Drawing.Point(456, 232)
        Me.grpReservation.Name = "grpReservation"
        Me.grpReservation.Size = New System.Drawing.Size(432, 144)
        Me.grpReservation.TabIndex = 26
        Me.grpReservation.TabStop = False
        '
        'LbREndDate
        '
        Me.LbREndDate.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LbREndDate.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LbREndDate.ForeColor = System.Drawing.Color.Red
        Me.LbREndDate.Location = New System.Drawing.Point(312, 80)
        Me.LbREndDate.Name = "LbREndDate"
        Me.LbREndDate.Size = New System.Drawing.Size(112, 24)
        Me.LbREndDate.TabIndex = 22
        '
        'Label11
        '
        Me.Label11.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label11.Location = New System.Drawing.Point(240, 80)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(64, 24)
        Me.Label11.TabIndex = 21
        Me.Label11.Text = "Date In"
        '
        'LbGrpFlag
        '
        Me.LbGrpFlag.Location = New System.Drawing.Point(80, 80)
        Me.LbGrpFlag.Name = "LbGrpFlag"
        Me.LbGrpFlag.Size = New System.Drawing.Size(24, 16)
        Me.LbGrpFlag.TabIndex = 20
        Me.LbGrpFlag.Visible = False
        '
        'LbRIn
        '
        Me.LbRIn.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LbRIn.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LbRIn.ForeColor = System.Drawing.Color.Red
        Me.LbRIn.Location = New System.Drawing.Point(312, 112)
        Me.LbRIn.Name = "LbRIn"
        Me.LbRIn.Size = New System.Drawing.Size(112, 24)
        Me.LbRIn.TabIndex = 19
        '
        'LbROut
        '
        Me.LbROut.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LbROut.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LbROut.ForeColor = System.Drawing.Color.Red
        Me.LbROut.Location = New System.Drawing.Point(312, 48)
        Me.LbROut.Name = "LbROut"
        Me.LbROut.Size = New System.Drawing.Size(112, 24)
        Me.LbROut.TabIndex = 18
        '
        'lbRResv
        '
        Me.lbRResv.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbRResv.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbRResv.ForeColor = System.Drawing.Color.Red
        Me.lbRResv.Location = New System.Drawing.Point(112, 16)
        Me.lbRResv.Name = "lbRResv"
        Me.lbRResv.Size = New System.Drawing.Size(120, 24)
        Me.lbRResv.TabIndex = 13
        '
        'lbR6
        '
        Me.lbR6.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbR6.Location = New System.Drawing.Point(8, 16)
        Me.lbR6.Name = "lbR6"
        Me.lbR6.Size = New System.Drawing.Size(96, 24)
        Me.lbR6.TabIndex = 12
        Me.lbR6.Text = "*Reservation No"
        '
        'LbRStartDate
        '
        Me.LbRStartDate.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LbRStartDate.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LbRStartDate.ForeColor = System.Drawing.Color.Red
        Me.LbRStartDate.Location = New System.Drawing.Point(312, 16)
        Me.LbRStartDate.Name = "LbRStartDate"
        Me.LbRStartDate.Size = New System.Drawing.Size(112, 24)
        Me.LbRStartDate.TabIndex = 9
        '
        'lbRUser
        '
        Me.lbRUser.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbRUser.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbRUser.ForeColor = System.Drawing.Color.Red
        Me.lbRUser.Location = New System.Drawing.Point(112, 80)
        Me.lbRUser.Name = "lbRUser"
        Me.lbRUser.Size = New System.Drawing.Size(120, 24)
        Me.lbRUser.TabIndex = 8
        '
        'LbRKey
        '
        Me.LbRKey.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LbRKey.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LbRKey.ForeColor = System.Drawing.Color.Red
        Me.LbRKey.Location = New System.Drawing.Point(112, 48)
        Me.LbRKey.Name = "LbRKey"
        Me.LbRKey.Size = New System.Drawing.Size(120, 24)
        Me.LbRKey.TabIndex = 7
        '
        'LbR3
        '
        Me.LbR3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LbR3.Location = New System.Drawing.Point(240, 112)
        Me.LbR3.Name = "LbR3"
        Me.LbR3.Size = New System.Drawing.Size(64, 24)
        Me.LbR3.TabIndex = 6
        Me.LbR3.Text = "*Time In"
        '
        'lbR5
        '
        Me.lbR5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbR5.Location = New System.Drawing.Point(240, 48)
        Me.lbR5.Name = "lbR5"
        Me.lbR5.Size = New System.Drawing.Size(64, 24)
        Me.lbR5.TabIndex = 5
        Me.lbR5.Text = "*Time Out"
        '
        'LbR4
        '
        Me.LbR4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LbR4.Location = New System.Drawing.Point(240, 16)
        Me.LbR4.Name = "LbR4"
        Me.LbR4.Size = New System.Drawing.Size(64, 24)
        Me.LbR4.TabIndex = 4
        Me.LbR4.Text = "Date Out"
        '
        'LbR2
        '
        Me.LbR2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LbR2.Location = New System.Drawing.Point(40, 80)
        Me.LbR2.Name = "LbR2"
        Me.LbR2.Size = New System.Drawing.Size(64, 24)
        Me.LbR2.TabIndex = 3
        Me.LbR2.Text = "*User No"
        '
        'LbR1
        '
        Me.LbR1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LbR1.Location = New System.Drawing.Point(40, 48)
        Me.LbR1.Name = "LbR1"
        Me.LbR1.Size = New System.Drawing.Size(64, 24)
        Me.LbR1.TabIndex = 2
        Me.LbR1.Text = "*Key No"
        '
        'lbreservation4
        '
        Me.lbreservation4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbreservation4.Location = New System.Drawing.Point(736, 192)
        Me.lbreservation4.Name = "lbreservation4"
        Me.lbreservation4.Size = New System.Drawing.Size(64, 24)
        Me.lbreservation4.TabIndex = 20
        Me.lbreservation4.Text = "*Time In "
        '
        'LbReservation3
        '
        Me.LbReservation3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LbReservation3.Location = New System.Drawing.Point(736, 152)
        Me.LbReservation3.Name = "LbReservation3"
        Me.LbReservation3.Size = New System.Drawing.Size(56, 24)
        Me.LbReservation3.TabIndex = 9
        Me.LbReservation3.Text = "*Time Out "
        '
        'cmdGetDB
        '
        Me.cmdGetDB.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdGetDB.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdGetDB.Location = New System.Drawing.Point(8, 504)
        Me.cmdGetDB.Name = "cmdGetDB"
        Me.cmdGetDB.Size = New System.Drawing.Size(128, 32)
        Me.cmdGetDB.TabIndex = 2
        Me.cmdGetDB.Tag = "1165"
        Me.cmdGetDB.Text = "*Get Database"
        '
        'cmdSendDB
        '
        Me.cmdSendDB.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdSendDB.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdSendDB.Location = New System.Drawing.Point(144, 504)
        Me.cmdSendDB.Name = "cmdSendDB"
        Me.cmdSendDB.Size = New System.Drawing.Size(128, 32)
        Me.cmdSendDB.TabIndex = 3
        Me.cmdSendDB.Tag = "1166"
        Me.cmdSendDB.Text = "*Send Database"
        '
        'CmdSyncDB
        '
        Me.CmdSyncDB.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CmdSyncDB.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdSyncDB.Location = New System.Drawing.Point(280, 504)
        Me.CmdSyncDB.Name = "CmdSyncDB"
        Me.CmdSyncDB.Size = New System.Drawing.Size(400, 32)
        Me.CmdSyncDB.TabIndex = 4
        Me.CmdSyncDB.Tag = "1167"
        Me.CmdSyncDB.Text = "*Sync Database"
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MenuItem2, Me.MenuItem6})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuDBBackup, Me.MenuDBRestore, Me.MenuDBArchive})
        Me.MenuItem1.Text = "&File"
        '
        'MenuDBBackup
        '
        Me.MenuDBBackup.Index = 0
        Me.MenuDBBackup.Text = "&Backup KW Database"
        '
        'MenuDBRestore
        '
        Me.MenuDBRestore.Index = 1
        Me.MenuDBRestore.Text = "&Restore KW Database"
        '
        'MenuDBArchive
        '
        Me.MenuDBArchive.Index = 2
        Me.MenuDBArchive.Text = "&Archive KW Database"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 1
        Me.MenuItem2.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuBioRestore})
        Me.MenuItem2.Text = "&KP Biometric DB"
        '
        'MenuBioRestore
        '
        Me.MenuBioRestore.Index = 0
        Me.MenuBioRestore.Text = "Restore"
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 2
        Me.MenuItem6.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuImport, Me.MenuItem3})
        Me.MenuItem6.Text = "&Import Utility"
        '
        'MenuImport
        '
        Me.MenuImport.Index = 0
        Me.MenuImport.Text = "Import User"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 1
        Me.MenuItem3.Text = "Import User Card info"
        '
        'DBImageList
        '
        Me.DBImageList.ImageSize = New System.Drawing.Size(18, 18)
        Me.DBImageList.ImageStream = CType(resources.GetObject("DBImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.DBImageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'Label5
        '
        Me.Label5.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(704, 488)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(192, 16)
        Me.Label5.TabIndex = 9
        Me.Label5.Tag = "1168"
        Me.Label5.Text = "*Select KeyWatcher"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CombDBList
        '
        Me.CombDBList.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CombDBList.Location = New System.Drawing.Point(712, 512)
        Me.CombDBList.Name = "CombDBList"
        Me.CombDBList.Size = New System.Drawing.Size(192, 21)
        Me.CombDBList.TabIndex = 10
        '
        'SyncAllCB
        '
        Me.SyncAllCB.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SyncAllCB.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SyncAllCB.Location = New System.Drawing.Point(280, 488)
        Me.SyncAllCB.Name = "SyncAllCB"
        Me.SyncAllCB.Size = New System.Drawing.Size(400, 16)
        Me.SyncAllCB.TabIndex = 11
        Me.SyncAllCB.Tag = "2601"
        Me.SyncAllCB.Text = "*Sync All KW Systems"
        '
        'frmMainDB
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(912, 541)
        Me.Controls.Add(Me.SyncAllCB)
        Me.Controls.Add(Me.CombDBList)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.CmdSyncDB)
        Me.Controls.Add(Me.cmdSendDB)
        Me.Controls.Add(Me.cmdGetDB)
        Me.Controls.Add(Me.DBMainTab)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu1
        Me.Name = "frmMainDB"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmMainDB"
        Me.DBMainTab.ResumeLayout(False)
        Me.tbgUsers.ResumeLayout(False)
        Me.tbgKeys.ResumeLayout(False)
        Me.GrpBoxKeyEditor.ResumeLayout(False)
        Me.KeyInfo_TabCtrl.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.SKR_Gb.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.GrpKeySecondInfo.ResumeLayout(False)
        Me.tbgGroups.ResumeLayout(False)
        Me.GrpBoxGrp.ResumeLayout(False)
        Me.tbgTZs.ResumeLayout(False)
        Me.grpBoxTZ.ResumeLayout(False)
        CType(Me.UpDwMin, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UpDwHour, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbgNotes.ResumeLayout(False)
        Me.GrpKeyReason.ResumeLayout(False)
        Me.tbgReservation.ResumeLayout(False)
        Me.GrpNoReservation.ResumeLayout(False)
        Me.grpBoxRUser.ResumeLayout(False)
        Me.GrpBoxRKey.ResumeLayout(False)
        Me.grpReservation.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
