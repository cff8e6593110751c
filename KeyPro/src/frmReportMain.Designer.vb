Partial Public Class frmReportMain
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmReportMain))
        Me.ButRptRun = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.CombTransDB = New System.Windows.Forms.ComboBox
        Me.CkArchiveRpt = New System.Windows.Forms.CheckBox
        Me.lbArch = New System.Windows.Forms.Label
        Me.CombArchDB = New System.Windows.Forms.ComboBox
        Me.colhdDOW = New System.Windows.Forms.ColumnHeader
        Me.ColRUserID = New System.Windows.Forms.ColumnHeader
        Me.ColRFName = New System.Windows.Forms.ColumnHeader
        Me.ColRLName = New System.Windows.Forms.ColumnHeader
        Me.ColRDeptID = New System.Windows.Forms.ColumnHeader
        Me.ColRKeyNo = New System.Windows.Forms.ColumnHeader
        Me.ColRKeyName = New System.Windows.Forms.ColumnHeader
        Me.ColRGrpNo = New System.Windows.Forms.ColumnHeader
        Me.ColRGrpName = New System.Windows.Forms.ColumnHeader
        Me.ColRTZNo = New System.Windows.Forms.ColumnHeader
        Me.ColRTZName = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader6 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader7 = New System.Windows.Forms.ColumnHeader
        Me.TabReport = New System.Windows.Forms.TabControl
        Me.TabRUsers = New System.Windows.Forms.TabPage
        Me.CkRUsers = New System.Windows.Forms.CheckBox
        Me.LvwRptUsersUser = New System.Windows.Forms.ListView
        Me.ColumnHeader20 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader21 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader22 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader23 = New System.Windows.Forms.ColumnHeader
        Me.lvwRUserEvents = New System.Windows.Forms.ListView
        Me.ColEvents = New System.Windows.Forms.ColumnHeader
        Me.ColIndex = New System.Windows.Forms.ColumnHeader
        Me.CkRUserEventsAll = New System.Windows.Forms.CheckBox
        Me.TabRKeys = New System.Windows.Forms.TabPage
        Me.GrpLiveKey = New System.Windows.Forms.GroupBox
        Me.CkLiveKeySort = New System.Windows.Forms.CheckBox
        Me.RadButInUse = New System.Windows.Forms.RadioButton
        Me.RadBtnInven = New System.Windows.Forms.RadioButton
        Me.RadLiveStatus = New System.Windows.Forms.RadioButton
        Me.RadRLiveKey = New System.Windows.Forms.RadioButton
        Me.CkRKeyKey = New System.Windows.Forms.CheckBox
        Me.CkRKeyUser = New System.Windows.Forms.CheckBox
        Me.LvwRptKeysUser = New System.Windows.Forms.ListView
        Me.ColumnHeader8 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader9 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader10 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader11 = New System.Windows.Forms.ColumnHeader
        Me.RadRInconKey = New System.Windows.Forms.RadioButton
        Me.RadRKey = New System.Windows.Forms.RadioButton
        Me.LvwRptTransKey = New System.Windows.Forms.ListView
        Me.ColRTransKeyKeyNo = New System.Windows.Forms.ColumnHeader
        Me.ColRTransKeyKeyName = New System.Windows.Forms.ColumnHeader
        Me.ColRTransKeyStock = New System.Windows.Forms.ColumnHeader
        Me.TabRTrans = New System.Windows.Forms.TabPage
        Me.LvwRTrans = New System.Windows.Forms.ListView
        Me.ColumnHeader13 = New System.Windows.Forms.ColumnHeader
        Me.ColTransIndex = New System.Windows.Forms.ColumnHeader
        Me.CkRTrans = New System.Windows.Forms.CheckBox
        Me.TabRAlarms = New System.Windows.Forms.TabPage
        Me.LvwRAlarms = New System.Windows.Forms.ListView
        Me.ColumnHeader12 = New System.Windows.Forms.ColumnHeader
        Me.ColAlarmIndex = New System.Windows.Forms.ColumnHeader
        Me.CkRAlarm = New System.Windows.Forms.CheckBox
        Me.TabRDB = New System.Windows.Forms.TabPage
        Me.GrpRptKeyResv = New System.Windows.Forms.GroupBox
        Me.CkresvUser = New System.Windows.Forms.CheckBox
        Me.CkRevKey = New System.Windows.Forms.CheckBox
        Me.CkResvDate = New System.Windows.Forms.CheckBox
        Me.LvwResvUser = New System.Windows.Forms.ListView
        Me.ColRevUserNo = New System.Windows.Forms.ColumnHeader
        Me.ColRevUserName = New System.Windows.Forms.ColumnHeader
        Me.LvwResvKey = New System.Windows.Forms.ListView
        Me.ColRevKeyNo = New System.Windows.Forms.ColumnHeader
        Me.ColRevKeyName = New System.Windows.Forms.ColumnHeader
        Me.dtpRsvDateto = New System.Windows.Forms.DateTimePicker
        Me.dtpRsvDateFrom = New System.Windows.Forms.DateTimePicker
        Me.lbRevDateTo = New System.Windows.Forms.Label
        Me.LbRevDateFrom = New System.Windows.Forms.Label
        Me.RadBtnDBKeyReserv = New System.Windows.Forms.RadioButton
        Me.GrpIndKey = New System.Windows.Forms.GroupBox
        Me.RadIndKey = New System.Windows.Forms.RadioButton
        Me.RadIndKeyRing = New System.Windows.Forms.RadioButton
        Me.lvwKeyRing = New System.Windows.Forms.ListView
        Me.ColumnHeader14 = New System.Windows.Forms.ColumnHeader
        Me.CkIndKeyRing = New System.Windows.Forms.CheckBox
        Me.lvwIndKey = New System.Windows.Forms.ListView
        Me.ColIndKeyID = New System.Windows.Forms.ColumnHeader
        Me.ColIndKeyRingName = New System.Windows.Forms.ColumnHeader
        Me.CkIndKey = New System.Windows.Forms.CheckBox
        Me.GrpKey = New System.Windows.Forms.GroupBox
        Me.CkSecondUser = New System.Windows.Forms.CheckBox
        Me.CkRestriction = New System.Windows.Forms.CheckBox
        Me.LvwRptDBKey = New System.Windows.Forms.ListView
        Me.ColRDBKeyNo = New System.Windows.Forms.ColumnHeader
        Me.ColRDBKeyName = New System.Windows.Forms.ColumnHeader
        Me.ColRDBStock = New System.Windows.Forms.ColumnHeader
        Me.CkTrpAcc = New System.Windows.Forms.CheckBox
        Me.CkDualAcc = New System.Windows.Forms.CheckBox
        Me.RadButDBKeyReason = New System.Windows.Forms.RadioButton
        Me.RadBtnDBIndKey = New System.Windows.Forms.RadioButton
        Me.RadBtnDBGrpUser = New System.Windows.Forms.RadioButton
        Me.GrpRDBUser = New System.Windows.Forms.GroupBox
        Me.CkUserInfo = New System.Windows.Forms.CheckBox
        Me.CkUserDisabled = New System.Windows.Forms.CheckBox
        Me.dtRDeactive = New System.Windows.Forms.DateTimePicker
        Me.CombRDeactiveEquel = New System.Windows.Forms.ComboBox
        Me.LbDeactive = New System.Windows.Forms.Label
        Me.CombRDept = New System.Windows.Forms.ComboBox
        Me.LbUserDept = New System.Windows.Forms.Label
        Me.LbUserAccLevel = New System.Windows.Forms.Label
        Me.CkRTZs = New System.Windows.Forms.CheckBox
        Me.lvwRTZ = New System.Windows.Forms.ListView
        Me.ColTZNo = New System.Windows.Forms.ColumnHeader
        Me.ColTZName = New System.Windows.Forms.ColumnHeader
        Me.CkRGrps = New System.Windows.Forms.CheckBox
        Me.lvwRGroups = New System.Windows.Forms.ListView
        Me.colGroupNo = New System.Windows.Forms.ColumnHeader
        Me.colGroupName = New System.Windows.Forms.ColumnHeader
        Me.LvwRptDBUser = New System.Windows.Forms.ListView
        Me.ColumnHeader16 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader17 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader24 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader25 = New System.Windows.Forms.ColumnHeader
        Me.CombRDBAccess = New System.Windows.Forms.ComboBox
        Me.RadBtnDBTZs = New System.Windows.Forms.RadioButton
        Me.RadBtnDBGrp = New System.Windows.Forms.RadioButton
        Me.RadBtnDBKeyDetail = New System.Windows.Forms.RadioButton
        Me.RadBtnDBKey = New System.Windows.Forms.RadioButton
        Me.RadBtnDBUserDetail = New System.Windows.Forms.RadioButton
        Me.RadBtnDBUser = New System.Windows.Forms.RadioButton
        Me.TabRNote = New System.Windows.Forms.TabPage
        Me.GrpRNote = New System.Windows.Forms.GroupBox
        Me.ButLoadNoteComment = New System.Windows.Forms.Button
        Me.LvwRComment = New System.Windows.Forms.ListView
        Me.ColComment = New System.Windows.Forms.ColumnHeader
        Me.txtRComSearch = New System.Windows.Forms.TextBox
        Me.LbCommentSearch = New System.Windows.Forms.Label
        Me.lvwRNote = New System.Windows.Forms.ListView
        Me.ColRNote = New System.Windows.Forms.ColumnHeader
        Me.ckAllNote = New System.Windows.Forms.CheckBox
        Me.GrpNoteEventFilter = New System.Windows.Forms.GroupBox
        Me.RadNoteReturn = New System.Windows.Forms.RadioButton
        Me.RadNoteKeyRemove = New System.Windows.Forms.RadioButton
        Me.RadNoteAll = New System.Windows.Forms.RadioButton
        Me.ckAllNoteKeys = New System.Windows.Forms.CheckBox
        Me.LvwNoteKey = New System.Windows.Forms.ListView
        Me.ColRNoteKeyNo = New System.Windows.Forms.ColumnHeader
        Me.ColRNoteKeyName = New System.Windows.Forms.ColumnHeader
        Me.ColRNoteStock = New System.Windows.Forms.ColumnHeader
        Me.ckAllNoteUser = New System.Windows.Forms.CheckBox
        Me.LvwNoteUser = New System.Windows.Forms.ListView
        Me.ColumnHeader26 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader27 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader28 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader29 = New System.Windows.Forms.ColumnHeader
        Me.RadRNoteUser = New System.Windows.Forms.RadioButton
        Me.RadRNoteKey = New System.Windows.Forms.RadioButton
        Me.lvwRWorkOrder = New System.Windows.Forms.ListView
        Me.ColRWorkOrder = New System.Windows.Forms.ColumnHeader
        Me.RadBtnRNote = New System.Windows.Forms.RadioButton
        Me.RadBtnRWork = New System.Windows.Forms.RadioButton
        Me.ckAllWorkOrder = New System.Windows.Forms.CheckBox
        Me.GrpRDateTime = New System.Windows.Forms.GroupBox
        Me.dtpRStartTime = New System.Windows.Forms.DateTimePicker
        Me.Label10 = New System.Windows.Forms.Label
        Me.dtpRStartDate = New System.Windows.Forms.DateTimePicker
        Me.Label8 = New System.Windows.Forms.Label
        Me.dtpREndTime = New System.Windows.Forms.DateTimePicker
        Me.dtpREndDate = New System.Windows.Forms.DateTimePicker
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.GrpDateTimeFilter = New System.Windows.Forms.GroupBox
        Me.ckDOW6 = New System.Windows.Forms.CheckBox
        Me.CkDOW5 = New System.Windows.Forms.CheckBox
        Me.CkDOW4 = New System.Windows.Forms.CheckBox
        Me.CkDow3 = New System.Windows.Forms.CheckBox
        Me.CkDOW2 = New System.Windows.Forms.CheckBox
        Me.CkDOW1 = New System.Windows.Forms.CheckBox
        Me.CkDow0 = New System.Windows.Forms.CheckBox
        Me.dtpRDailyEndTime = New System.Windows.Forms.DateTimePicker
        Me.dtpRDailyStartTime = New System.Windows.Forms.DateTimePicker
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.TabReport.SuspendLayout()
        Me.TabRUsers.SuspendLayout()
        Me.TabRKeys.SuspendLayout()
        Me.GrpLiveKey.SuspendLayout()
        Me.TabRTrans.SuspendLayout()
        Me.TabRAlarms.SuspendLayout()
        Me.TabRDB.SuspendLayout()
        Me.GrpRptKeyResv.SuspendLayout()
        Me.GrpIndKey.SuspendLayout()
        Me.GrpKey.SuspendLayout()
        Me.GrpRDBUser.SuspendLayout()
        Me.TabRNote.SuspendLayout()
        Me.GrpRNote.SuspendLayout()
        Me.GrpNoteEventFilter.SuspendLayout()
        Me.GrpRDateTime.SuspendLayout()
        Me.GrpDateTimeFilter.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButRptRun
        '
        Me.ButRptRun.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButRptRun.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ButRptRun.Location = New System.Drawing.Point(256, 440)
        Me.ButRptRun.Name = "ButRptRun"
        Me.ButRptRun.Size = New System.Drawing.Size(624, 24)
        Me.ButRptRun.TabIndex = 0
        Me.ButRptRun.Tag = "2017"
        Me.ButRptRun.Text = "*Run Report"
        '
        'Label1
        '
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label1.Location = New System.Drawing.Point(16, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(120, 24)
        Me.Label1.TabIndex = 1
        Me.Label1.Tag = "2001"
        Me.Label1.Text = "*KW Database"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'CombTransDB
        '
        Me.CombTransDB.Location = New System.Drawing.Point(152, 8)
        Me.CombTransDB.Name = "CombTransDB"
        Me.CombTransDB.Size = New System.Drawing.Size(176, 21)
        Me.CombTransDB.TabIndex = 2
        '
        'CkArchiveRpt
        '
        Me.CkArchiveRpt.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CkArchiveRpt.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CkArchiveRpt.Location = New System.Drawing.Point(432, 8)
        Me.CkArchiveRpt.Name = "CkArchiveRpt"
        Me.CkArchiveRpt.Size = New System.Drawing.Size(152, 24)
        Me.CkArchiveRpt.TabIndex = 3
        Me.CkArchiveRpt.Tag = "2015"
        Me.CkArchiveRpt.Text = "*Archived Reports"
        '
        'lbArch
        '
        Me.lbArch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbArch.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbArch.Location = New System.Drawing.Point(584, 8)
        Me.lbArch.Name = "lbArch"
        Me.lbArch.Size = New System.Drawing.Size(112, 24)
        Me.lbArch.TabIndex = 4
        Me.lbArch.Tag = "2016"
        Me.lbArch.Text = "*Archive Database"
        Me.lbArch.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'CombArchDB
        '
        Me.CombArchDB.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CombArchDB.Location = New System.Drawing.Point(720, 8)
        Me.CombArchDB.Name = "CombArchDB"
        Me.CombArchDB.Size = New System.Drawing.Size(160, 21)
        Me.CombArchDB.TabIndex = 5
        '
        'colhdDOW
        '
        Me.colhdDOW.Text = "DOW"
        Me.colhdDOW.Width = 120
        '
        'ColRUserID
        '
        Me.ColRUserID.Text = "UserID"
        '
        'ColRFName
        '
        Me.ColRFName.Text = "First Name"
        Me.ColRFName.Width = 100
        '
        'ColRLName
        '
        Me.ColRLName.Text = "Last Name"
        Me.ColRLName.Width = 100
        '
        'ColRDeptID
        '
        Me.ColRDeptID.Text = "Dept ID"
        '
        'ColRKeyNo
        '
        Me.ColRKeyNo.Text = "Key Number"
        Me.ColRKeyNo.Width = 100
        '
        'ColRKeyName
        '
        Me.ColRKeyName.Text = "Key Name"
        Me.ColRKeyName.Width = 150
        '
        'ColRGrpNo
        '
        Me.ColRGrpNo.Text = "Group Number"
        Me.ColRGrpNo.Width = 100
        '
        'ColRGrpName
        '
        Me.ColRGrpName.Text = "Group Name"
        Me.ColRGrpName.Width = 150
        '
        'ColRTZNo
        '
        Me.ColRTZNo.Text = "Number"
        Me.ColRTZNo.Width = 100
        '
        'ColRTZName
        '
        Me.ColRTZName.Text = "Time Zone/Duration Name"
        Me.ColRTZName.Width = 150
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Key Number"
        Me.ColumnHeader5.Width = 100
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "Key Name"
        Me.ColumnHeader6.Width = 150
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "UserID"
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "First Name"
        Me.ColumnHeader2.Width = 100
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Last Name"
        Me.ColumnHeader3.Width = 100
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Dept ID"
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = "DOW"
        Me.ColumnHeader7.Width = 120
        '
        'TabReport
        '
        Me.TabReport.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabReport.Controls.Add(Me.TabRUsers)
        Me.TabReport.Controls.Add(Me.TabRKeys)
        Me.TabReport.Controls.Add(Me.TabRTrans)
        Me.TabReport.Controls.Add(Me.TabRAlarms)
        Me.TabReport.Controls.Add(Me.TabRDB)
        Me.TabReport.Controls.Add(Me.TabRNote)
        Me.TabReport.Location = New System.Drawing.Point(256, 40)
        Me.TabReport.Name = "TabReport"
        Me.TabReport.SelectedIndex = 0
        Me.TabReport.Size = New System.Drawing.Size(624, 392)
        Me.TabReport.TabIndex = 18
        '
        'TabRUsers
        '
        Me.TabRUsers.Controls.Add(Me.CkRUsers)
        Me.TabRUsers.Controls.Add(Me.LvwRptUsersUser)
        Me.TabRUsers.Controls.Add(Me.lvwRUserEvents)
        Me.TabRUsers.Controls.Add(Me.CkRUserEventsAll)
        Me.TabRUsers.Location = New System.Drawing.Point(4, 22)
        Me.TabRUsers.Name = "TabRUsers"
        Me.TabRUsers.Size = New System.Drawing.Size(616, 366)
        Me.TabRUsers.TabIndex = 0
        Me.TabRUsers.Tag = "2018"
        Me.TabRUsers.Text = "*Users Report"
        '
        'CkRUsers
        '
        Me.CkRUsers.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CkRUsers.Location = New System.Drawing.Point(16, 32)
        Me.CkRUsers.Name = "CkRUsers"
        Me.CkRUsers.Size = New System.Drawing.Size(200, 24)
        Me.CkRUsers.TabIndex = 10
        Me.CkRUsers.Tag = "2024"
        Me.CkRUsers.Text = "*Audit All User"
        '
        'LvwRptUsersUser
        '
        Me.LvwRptUsersUser.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LvwRptUsersUser.CheckBoxes = True
        Me.LvwRptUsersUser.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader20, Me.ColumnHeader21, Me.ColumnHeader22, Me.ColumnHeader23})
        Me.LvwRptUsersUser.FullRowSelect = True
        Me.LvwRptUsersUser.GridLines = True
        Me.LvwRptUsersUser.Location = New System.Drawing.Point(16, 64)
        Me.LvwRptUsersUser.Name = "LvwRptUsersUser"
        Me.LvwRptUsersUser.Size = New System.Drawing.Size(328, 280)
        Me.LvwRptUsersUser.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.LvwRptUsersUser.TabIndex = 9
        Me.LvwRptUsersUser.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader20
        '
        Me.ColumnHeader20.Text = "*User ID"
        '
        'ColumnHeader21
        '
        Me.ColumnHeader21.Text = "*First Name"
        Me.ColumnHeader21.Width = 100
        '
        'ColumnHeader22
        '
        Me.ColumnHeader22.Text = "*Last Name"
        Me.ColumnHeader22.Width = 100
        '
        'ColumnHeader23
        '
        Me.ColumnHeader23.Text = "*Dept ID"
        '
        'lvwRUserEvents
        '
        Me.lvwRUserEvents.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvwRUserEvents.CheckBoxes = True
        Me.lvwRUserEvents.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColEvents, Me.ColIndex})
        Me.lvwRUserEvents.FullRowSelect = True
        Me.lvwRUserEvents.GridLines = True
        Me.lvwRUserEvents.Location = New System.Drawing.Point(368, 64)
        Me.lvwRUserEvents.Name = "lvwRUserEvents"
        Me.lvwRUserEvents.Size = New System.Drawing.Size(208, 280)
        Me.lvwRUserEvents.TabIndex = 8
        Me.lvwRUserEvents.View = System.Windows.Forms.View.Details
        '
        'ColEvents
        '
        Me.ColEvents.Text = "*Events Name"
        Me.ColEvents.Width = 200
        '
        'ColIndex
        '
        Me.ColIndex.Width = 0
        '
        'CkRUserEventsAll
        '
        Me.CkRUserEventsAll.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CkRUserEventsAll.Location = New System.Drawing.Point(368, 40)
        Me.CkRUserEventsAll.Name = "CkRUserEventsAll"
        Me.CkRUserEventsAll.Size = New System.Drawing.Size(176, 16)
        Me.CkRUserEventsAll.TabIndex = 7
        Me.CkRUserEventsAll.Tag = "2025"
        Me.CkRUserEventsAll.Text = "*All Event "
        '
        'TabRKeys
        '
        Me.TabRKeys.Controls.Add(Me.GrpLiveKey)
        Me.TabRKeys.Controls.Add(Me.RadRLiveKey)
        Me.TabRKeys.Controls.Add(Me.CkRKeyKey)
        Me.TabRKeys.Controls.Add(Me.CkRKeyUser)
        Me.TabRKeys.Controls.Add(Me.LvwRptKeysUser)
        Me.TabRKeys.Controls.Add(Me.RadRInconKey)
        Me.TabRKeys.Controls.Add(Me.RadRKey)
        Me.TabRKeys.Controls.Add(Me.LvwRptTransKey)
        Me.TabRKeys.Location = New System.Drawing.Point(4, 22)
        Me.TabRKeys.Name = "TabRKeys"
        Me.TabRKeys.Size = New System.Drawing.Size(616, 366)
        Me.TabRKeys.TabIndex = 6
        Me.TabRKeys.Tag = "2019"
        Me.TabRKeys.Text = "*Keys Report"
        Me.TabRKeys.Visible = False
        '
        'GrpLiveKey
        '
        Me.GrpLiveKey.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GrpLiveKey.Controls.Add(Me.CkLiveKeySort)
        Me.GrpLiveKey.Controls.Add(Me.RadButInUse)
        Me.GrpLiveKey.Controls.Add(Me.RadBtnInven)
        Me.GrpLiveKey.Controls.Add(Me.RadLiveStatus)
        Me.GrpLiveKey.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GrpLiveKey.Location = New System.Drawing.Point(120, 80)
        Me.GrpLiveKey.Name = "GrpLiveKey"
        Me.GrpLiveKey.Size = New System.Drawing.Size(400, 208)
        Me.GrpLiveKey.TabIndex = 27
        Me.GrpLiveKey.TabStop = False
        Me.GrpLiveKey.Tag = "3320"
        Me.GrpLiveKey.Text = "*Live Key Reports"
        '
        'CkLiveKeySort
        '
        Me.CkLiveKeySort.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CkLiveKeySort.Location = New System.Drawing.Point(240, 168)
        Me.CkLiveKeySort.Name = "CkLiveKeySort"
        Me.CkLiveKeySort.Size = New System.Drawing.Size(144, 16)
        Me.CkLiveKeySort.TabIndex = 30
        Me.CkLiveKeySort.Tag = "2664"
        Me.CkLiveKeySort.Text = "*Sort by Slot"
        '
        'RadButInUse
        '
        Me.RadButInUse.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadButInUse.Location = New System.Drawing.Point(32, 128)
        Me.RadButInUse.Name = "RadButInUse"
        Me.RadButInUse.Size = New System.Drawing.Size(200, 32)
        Me.RadButInUse.TabIndex = 29
        Me.RadButInUse.Tag = "2029"
        Me.RadButInUse.Text = "*Key In Use Report"
        '
        'RadBtnInven
        '
        Me.RadBtnInven.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadBtnInven.Location = New System.Drawing.Point(32, 80)
        Me.RadBtnInven.Name = "RadBtnInven"
        Me.RadBtnInven.Size = New System.Drawing.Size(200, 32)
        Me.RadBtnInven.TabIndex = 28
        Me.RadBtnInven.Tag = "2028"
        Me.RadBtnInven.Text = "*Key Inventory Report"
        '
        'RadLiveStatus
        '
        Me.RadLiveStatus.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadLiveStatus.Location = New System.Drawing.Point(32, 32)
        Me.RadLiveStatus.Name = "RadLiveStatus"
        Me.RadLiveStatus.Size = New System.Drawing.Size(200, 32)
        Me.RadLiveStatus.TabIndex = 27
        Me.RadLiveStatus.Tag = "2621"
        Me.RadLiveStatus.Text = "*System Status"
        '
        'RadRLiveKey
        '
        Me.RadRLiveKey.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadRLiveKey.Location = New System.Drawing.Point(400, 8)
        Me.RadRLiveKey.Name = "RadRLiveKey"
        Me.RadRLiveKey.Size = New System.Drawing.Size(200, 24)
        Me.RadRLiveKey.TabIndex = 25
        Me.RadRLiveKey.Tag = "2620"
        Me.RadRLiveKey.Text = "*Live Keys"
        '
        'CkRKeyKey
        '
        Me.CkRKeyKey.Checked = True
        Me.CkRKeyKey.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CkRKeyKey.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CkRKeyKey.Location = New System.Drawing.Point(352, 40)
        Me.CkRKeyKey.Name = "CkRKeyKey"
        Me.CkRKeyKey.Size = New System.Drawing.Size(128, 16)
        Me.CkRKeyKey.TabIndex = 24
        Me.CkRKeyKey.Tag = "2031"
        Me.CkRKeyKey.Text = "*All Key"
        '
        'CkRKeyUser
        '
        Me.CkRKeyUser.Checked = True
        Me.CkRKeyUser.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CkRKeyUser.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CkRKeyUser.Location = New System.Drawing.Point(16, 40)
        Me.CkRKeyUser.Name = "CkRKeyUser"
        Me.CkRKeyUser.Size = New System.Drawing.Size(128, 16)
        Me.CkRKeyUser.TabIndex = 23
        Me.CkRKeyUser.Tag = "2030"
        Me.CkRKeyUser.Text = "*All User"
        '
        'LvwRptKeysUser
        '
        Me.LvwRptKeysUser.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LvwRptKeysUser.CheckBoxes = True
        Me.LvwRptKeysUser.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader8, Me.ColumnHeader9, Me.ColumnHeader10, Me.ColumnHeader11})
        Me.LvwRptKeysUser.FullRowSelect = True
        Me.LvwRptKeysUser.GridLines = True
        Me.LvwRptKeysUser.Location = New System.Drawing.Point(16, 59)
        Me.LvwRptKeysUser.Name = "LvwRptKeysUser"
        Me.LvwRptKeysUser.Size = New System.Drawing.Size(328, 285)
        Me.LvwRptKeysUser.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.LvwRptKeysUser.TabIndex = 21
        Me.LvwRptKeysUser.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader8
        '
        Me.ColumnHeader8.Text = "*UserID"
        '
        'ColumnHeader9
        '
        Me.ColumnHeader9.Text = "*First Name"
        Me.ColumnHeader9.Width = 100
        '
        'ColumnHeader10
        '
        Me.ColumnHeader10.Text = "*Last Name"
        Me.ColumnHeader10.Width = 100
        '
        'ColumnHeader11
        '
        Me.ColumnHeader11.Text = "*Dept ID"
        '
        'RadRInconKey
        '
        Me.RadRInconKey.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadRInconKey.Location = New System.Drawing.Point(200, 8)
        Me.RadRInconKey.Name = "RadRInconKey"
        Me.RadRInconKey.Size = New System.Drawing.Size(184, 24)
        Me.RadRInconKey.TabIndex = 5
        Me.RadRInconKey.Tag = "2027"
        Me.RadRInconKey.Text = "*Inconsistent Keys"
        '
        'RadRKey
        '
        Me.RadRKey.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadRKey.Location = New System.Drawing.Point(16, 8)
        Me.RadRKey.Name = "RadRKey"
        Me.RadRKey.Size = New System.Drawing.Size(168, 24)
        Me.RadRKey.TabIndex = 4
        Me.RadRKey.Tag = "2026"
        Me.RadRKey.Text = "*Audit Keys"
        '
        'LvwRptTransKey
        '
        Me.LvwRptTransKey.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LvwRptTransKey.CheckBoxes = True
        Me.LvwRptTransKey.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColRTransKeyKeyNo, Me.ColRTransKeyKeyName, Me.ColRTransKeyStock})
        Me.LvwRptTransKey.FullRowSelect = True
        Me.LvwRptTransKey.GridLines = True
        Me.LvwRptTransKey.Location = New System.Drawing.Point(352, 64)
        Me.LvwRptTransKey.Name = "LvwRptTransKey"
        Me.LvwRptTransKey.Size = New System.Drawing.Size(248, 285)
        Me.LvwRptTransKey.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.LvwRptTransKey.TabIndex = 22
        Me.LvwRptTransKey.View = System.Windows.Forms.View.Details
        '
        'ColRTransKeyKeyNo
        '
        Me.ColRTransKeyKeyNo.Text = "*Key Number"
        Me.ColRTransKeyKeyNo.Width = 100
        '
        'ColRTransKeyKeyName
        '
        Me.ColRTransKeyKeyName.Text = "*Key Name"
        Me.ColRTransKeyKeyName.Width = 150
        '
        'ColRTransKeyStock
        '
        Me.ColRTransKeyStock.Text = "*Stock Number"
        Me.ColRTransKeyStock.Width = 100
        '
        'TabRTrans
        '
        Me.TabRTrans.Controls.Add(Me.LvwRTrans)
        Me.TabRTrans.Controls.Add(Me.CkRTrans)
        Me.TabRTrans.Location = New System.Drawing.Point(4, 22)
        Me.TabRTrans.Name = "TabRTrans"
        Me.TabRTrans.Size = New System.Drawing.Size(616, 366)
        Me.TabRTrans.TabIndex = 5
        Me.TabRTrans.Tag = "2020"
        Me.TabRTrans.Text = "*Transactions Report"
        Me.TabRTrans.Visible = False
        '
        'LvwRTrans
        '
        Me.LvwRTrans.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LvwRTrans.CheckBoxes = True
        Me.LvwRTrans.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader13, Me.ColTransIndex})
        Me.LvwRTrans.FullRowSelect = True
        Me.LvwRTrans.GridLines = True
        Me.LvwRTrans.Location = New System.Drawing.Point(204, 55)
        Me.LvwRTrans.Name = "LvwRTrans"
        Me.LvwRTrans.Size = New System.Drawing.Size(208, 289)
        Me.LvwRTrans.TabIndex = 10
        Me.LvwRTrans.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader13
        '
        Me.ColumnHeader13.Text = "*Events Name"
        Me.ColumnHeader13.Width = 200
        '
        'ColTransIndex
        '
        Me.ColTransIndex.Width = 0
        '
        'CkRTrans
        '
        Me.CkRTrans.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CkRTrans.Location = New System.Drawing.Point(204, 31)
        Me.CkRTrans.Name = "CkRTrans"
        Me.CkRTrans.Size = New System.Drawing.Size(176, 16)
        Me.CkRTrans.TabIndex = 9
        Me.CkRTrans.Tag = "2032"
        Me.CkRTrans.Text = "*All "
        '
        'TabRAlarms
        '
        Me.TabRAlarms.Controls.Add(Me.LvwRAlarms)
        Me.TabRAlarms.Controls.Add(Me.CkRAlarm)
        Me.TabRAlarms.Location = New System.Drawing.Point(4, 22)
        Me.TabRAlarms.Name = "TabRAlarms"
        Me.TabRAlarms.Size = New System.Drawing.Size(616, 366)
        Me.TabRAlarms.TabIndex = 7
        Me.TabRAlarms.Tag = "2021"
        Me.TabRAlarms.Text = "*Alarms Report"
        Me.TabRAlarms.Visible = False
        '
        'LvwRAlarms
        '
        Me.LvwRAlarms.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LvwRAlarms.CheckBoxes = True
        Me.LvwRAlarms.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader12, Me.ColAlarmIndex})
        Me.LvwRAlarms.FullRowSelect = True
        Me.LvwRAlarms.GridLines = True
        Me.LvwRAlarms.Location = New System.Drawing.Point(204, 55)
        Me.LvwRAlarms.Name = "LvwRAlarms"
        Me.LvwRAlarms.Size = New System.Drawing.Size(208, 289)
        Me.LvwRAlarms.TabIndex = 10
        Me.LvwRAlarms.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader12
        '
        Me.ColumnHeader12.Text = "*Events Name"
        Me.ColumnHeader12.Width = 200
        '
        'ColAlarmIndex
        '
        Me.ColAlarmIndex.Width = 0
        '
        'CkRAlarm
        '
        Me.CkRAlarm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CkRAlarm.Location = New System.Drawing.Point(204, 31)
        Me.CkRAlarm.Name = "CkRAlarm"
        Me.CkRAlarm.Size = New System.Drawing.Size(176, 16)
        Me.CkRAlarm.TabIndex = 9
        Me.CkRAlarm.Tag = "2033"
        Me.CkRAlarm.Text = "*All Alarms"
        '
        'TabRDB
        '
        Me.TabRDB.Controls.Add(Me.GrpRptKeyResv)
        Me.TabRDB.Controls.Add(Me.RadBtnDBKeyReserv)
        Me.TabRDB.Controls.Add(Me.GrpIndKey)
        Me.TabRDB.Controls.Add(Me.GrpKey)
        Me.TabRDB.Controls.Add(Me.RadButDBKeyReason)
        Me.TabRDB.Controls.Add(Me.RadBtnDBIndKey)
        Me.TabRDB.Controls.Add(Me.RadBtnDBGrpUser)
        Me.TabRDB.Controls.Add(Me.GrpRDBUser)
        Me.TabRDB.Controls.Add(Me.RadBtnDBTZs)
        Me.TabRDB.Controls.Add(Me.RadBtnDBGrp)
        Me.TabRDB.Controls.Add(Me.RadBtnDBKeyDetail)
        Me.TabRDB.Controls.Add(Me.RadBtnDBKey)
        Me.TabRDB.Controls.Add(Me.RadBtnDBUserDetail)
        Me.TabRDB.Controls.Add(Me.RadBtnDBUser)
        Me.TabRDB.Location = New System.Drawing.Point(4, 22)
        Me.TabRDB.Name = "TabRDB"
        Me.TabRDB.Size = New System.Drawing.Size(616, 366)
        Me.TabRDB.TabIndex = 10
        Me.TabRDB.Tag = "2022"
        Me.TabRDB.Text = "*Database Report"
        '
        'GrpRptKeyResv
        '
        Me.GrpRptKeyResv.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GrpRptKeyResv.Controls.Add(Me.CkresvUser)
        Me.GrpRptKeyResv.Controls.Add(Me.CkRevKey)
        Me.GrpRptKeyResv.Controls.Add(Me.CkResvDate)
        Me.GrpRptKeyResv.Controls.Add(Me.LvwResvUser)
        Me.GrpRptKeyResv.Controls.Add(Me.LvwResvKey)
        Me.GrpRptKeyResv.Controls.Add(Me.dtpRsvDateto)
        Me.GrpRptKeyResv.Controls.Add(Me.dtpRsvDateFrom)
        Me.GrpRptKeyResv.Controls.Add(Me.lbRevDateTo)
        Me.GrpRptKeyResv.Controls.Add(Me.LbRevDateFrom)
        Me.GrpRptKeyResv.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GrpRptKeyResv.Location = New System.Drawing.Point(16, 112)
        Me.GrpRptKeyResv.Name = "GrpRptKeyResv"
        Me.GrpRptKeyResv.Size = New System.Drawing.Size(576, 240)
        Me.GrpRptKeyResv.TabIndex = 66
        Me.GrpRptKeyResv.TabStop = False
        '
        'CkresvUser
        '
        Me.CkresvUser.Location = New System.Drawing.Point(312, 56)
        Me.CkresvUser.Name = "CkresvUser"
        Me.CkresvUser.Size = New System.Drawing.Size(72, 16)
        Me.CkresvUser.TabIndex = 59
        Me.CkresvUser.Text = "*All"
        '
        'CkRevKey
        '
        Me.CkRevKey.Location = New System.Drawing.Point(16, 56)
        Me.CkRevKey.Name = "CkRevKey"
        Me.CkRevKey.Size = New System.Drawing.Size(96, 16)
        Me.CkRevKey.TabIndex = 58
        Me.CkRevKey.Text = "*All"
        '
        'CkResvDate
        '
        Me.CkResvDate.Location = New System.Drawing.Point(16, 16)
        Me.CkResvDate.Name = "CkResvDate"
        Me.CkResvDate.Size = New System.Drawing.Size(112, 16)
        Me.CkResvDate.TabIndex = 57
        Me.CkResvDate.Text = "*All Reservation"
        '
        'LvwResvUser
        '
        Me.LvwResvUser.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LvwResvUser.CheckBoxes = True
        Me.LvwResvUser.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColRevUserNo, Me.ColRevUserName})
        Me.LvwResvUser.FullRowSelect = True
        Me.LvwResvUser.GridLines = True
        Me.LvwResvUser.Location = New System.Drawing.Point(312, 72)
        Me.LvwResvUser.Name = "LvwResvUser"
        Me.LvwResvUser.Size = New System.Drawing.Size(256, 152)
        Me.LvwResvUser.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.LvwResvUser.TabIndex = 56
        Me.LvwResvUser.View = System.Windows.Forms.View.Details
        '
        'ColRevUserNo
        '
        Me.ColRevUserNo.Text = "*User No"
        Me.ColRevUserNo.Width = 101
        '
        'ColRevUserName
        '
        Me.ColRevUserName.Text = "*User Name"
        Me.ColRevUserName.Width = 150
        '
        'LvwResvKey
        '
        Me.LvwResvKey.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LvwResvKey.CheckBoxes = True
        Me.LvwResvKey.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColRevKeyNo, Me.ColRevKeyName})
        Me.LvwResvKey.FullRowSelect = True
        Me.LvwResvKey.GridLines = True
        Me.LvwResvKey.Location = New System.Drawing.Point(16, 72)
        Me.LvwResvKey.Name = "LvwResvKey"
        Me.LvwResvKey.Size = New System.Drawing.Size(256, 152)
        Me.LvwResvKey.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.LvwResvKey.TabIndex = 55
        Me.LvwResvKey.View = System.Windows.Forms.View.Details
        '
        'ColRevKeyNo
        '
        Me.ColRevKeyNo.Text = "*Key Number"
        Me.ColRevKeyNo.Width = 100
        '
        'ColRevKeyName
        '
        Me.ColRevKeyName.Text = "*Key Name"
        Me.ColRevKeyName.Width = 150
        '
        'dtpRsvDateto
        '
        Me.dtpRsvDateto.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpRsvDateto.Location = New System.Drawing.Point(464, 16)
        Me.dtpRsvDateto.Name = "dtpRsvDateto"
        Me.dtpRsvDateto.Size = New System.Drawing.Size(96, 20)
        Me.dtpRsvDateto.TabIndex = 54
        '
        'dtpRsvDateFrom
        '
        Me.dtpRsvDateFrom.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpRsvDateFrom.Location = New System.Drawing.Point(264, 16)
        Me.dtpRsvDateFrom.Name = "dtpRsvDateFrom"
        Me.dtpRsvDateFrom.Size = New System.Drawing.Size(104, 20)
        Me.dtpRsvDateFrom.TabIndex = 53
        '
        'lbRevDateTo
        '
        Me.lbRevDateTo.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbRevDateTo.Location = New System.Drawing.Point(384, 16)
        Me.lbRevDateTo.Name = "lbRevDateTo"
        Me.lbRevDateTo.Size = New System.Drawing.Size(72, 16)
        Me.lbRevDateTo.TabIndex = 3
        Me.lbRevDateTo.Text = "*End Date"
        '
        'LbRevDateFrom
        '
        Me.LbRevDateFrom.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LbRevDateFrom.Location = New System.Drawing.Point(176, 16)
        Me.LbRevDateFrom.Name = "LbRevDateFrom"
        Me.LbRevDateFrom.Size = New System.Drawing.Size(88, 16)
        Me.LbRevDateFrom.TabIndex = 2
        Me.LbRevDateFrom.Text = "*Start Date"
        '
        'RadBtnDBKeyReserv
        '
        Me.RadBtnDBKeyReserv.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadBtnDBKeyReserv.Location = New System.Drawing.Point(16, 80)
        Me.RadBtnDBKeyReserv.Name = "RadBtnDBKeyReserv"
        Me.RadBtnDBKeyReserv.Size = New System.Drawing.Size(176, 24)
        Me.RadBtnDBKeyReserv.TabIndex = 65
        Me.RadBtnDBKeyReserv.Tag = "3710"
        Me.RadBtnDBKeyReserv.Text = "*List of Key Reservations"
        '
        'GrpIndKey
        '
        Me.GrpIndKey.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GrpIndKey.Controls.Add(Me.RadIndKey)
        Me.GrpIndKey.Controls.Add(Me.RadIndKeyRing)
        Me.GrpIndKey.Controls.Add(Me.lvwKeyRing)
        Me.GrpIndKey.Controls.Add(Me.CkIndKeyRing)
        Me.GrpIndKey.Controls.Add(Me.lvwIndKey)
        Me.GrpIndKey.Controls.Add(Me.CkIndKey)
        Me.GrpIndKey.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GrpIndKey.Location = New System.Drawing.Point(32, 104)
        Me.GrpIndKey.Name = "GrpIndKey"
        Me.GrpIndKey.Size = New System.Drawing.Size(576, 256)
        Me.GrpIndKey.TabIndex = 64
        Me.GrpIndKey.TabStop = False
        '
        'RadIndKey
        '
        Me.RadIndKey.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadIndKey.Location = New System.Drawing.Point(312, 16)
        Me.RadIndKey.Name = "RadIndKey"
        Me.RadIndKey.Size = New System.Drawing.Size(168, 16)
        Me.RadIndKey.TabIndex = 32
        Me.RadIndKey.Tag = "2623"
        Me.RadIndKey.Text = "*By Key Ring Name"
        '
        'RadIndKeyRing
        '
        Me.RadIndKeyRing.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadIndKeyRing.Location = New System.Drawing.Point(48, 16)
        Me.RadIndKeyRing.Name = "RadIndKeyRing"
        Me.RadIndKeyRing.Size = New System.Drawing.Size(168, 16)
        Me.RadIndKeyRing.TabIndex = 31
        Me.RadIndKeyRing.Tag = "2622"
        Me.RadIndKeyRing.Text = "*By Keys in Ring"
        '
        'lvwKeyRing
        '
        Me.lvwKeyRing.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvwKeyRing.CheckBoxes = True
        Me.lvwKeyRing.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader14})
        Me.lvwKeyRing.FullRowSelect = True
        Me.lvwKeyRing.GridLines = True
        Me.lvwKeyRing.Location = New System.Drawing.Point(48, 72)
        Me.lvwKeyRing.Name = "lvwKeyRing"
        Me.lvwKeyRing.Size = New System.Drawing.Size(216, 168)
        Me.lvwKeyRing.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvwKeyRing.TabIndex = 30
        Me.lvwKeyRing.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader14
        '
        Me.ColumnHeader14.Text = "*Key in Ring"
        Me.ColumnHeader14.Width = 200
        '
        'CkIndKeyRing
        '
        Me.CkIndKeyRing.Checked = True
        Me.CkIndKeyRing.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CkIndKeyRing.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CkIndKeyRing.Location = New System.Drawing.Point(48, 48)
        Me.CkIndKeyRing.Name = "CkIndKeyRing"
        Me.CkIndKeyRing.Size = New System.Drawing.Size(176, 16)
        Me.CkIndKeyRing.TabIndex = 29
        Me.CkIndKeyRing.Tag = "2624"
        Me.CkIndKeyRing.Text = "*All Keys in Ring"
        '
        'lvwIndKey
        '
        Me.lvwIndKey.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvwIndKey.CheckBoxes = True
        Me.lvwIndKey.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColIndKeyID, Me.ColIndKeyRingName})
        Me.lvwIndKey.FullRowSelect = True
        Me.lvwIndKey.GridLines = True
        Me.lvwIndKey.Location = New System.Drawing.Point(312, 72)
        Me.lvwIndKey.Name = "lvwIndKey"
        Me.lvwIndKey.Size = New System.Drawing.Size(248, 168)
        Me.lvwIndKey.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvwIndKey.TabIndex = 28
        Me.lvwIndKey.View = System.Windows.Forms.View.Details
        '
        'ColIndKeyID
        '
        Me.ColIndKeyID.Text = "*Key Number"
        Me.ColIndKeyID.Width = 86
        '
        'ColIndKeyRingName
        '
        Me.ColIndKeyRingName.Text = "*Key Ring Name"
        Me.ColIndKeyRingName.Width = 150
        '
        'CkIndKey
        '
        Me.CkIndKey.Checked = True
        Me.CkIndKey.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CkIndKey.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CkIndKey.Location = New System.Drawing.Point(312, 48)
        Me.CkIndKey.Name = "CkIndKey"
        Me.CkIndKey.Size = New System.Drawing.Size(176, 16)
        Me.CkIndKey.TabIndex = 27
        Me.CkIndKey.Tag = "2042"
        Me.CkIndKey.Text = "*All Key"
        '
        'GrpKey
        '
        Me.GrpKey.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GrpKey.Controls.Add(Me.CkSecondUser)
        Me.GrpKey.Controls.Add(Me.CkRestriction)
        Me.GrpKey.Controls.Add(Me.LvwRptDBKey)
        Me.GrpKey.Controls.Add(Me.CkTrpAcc)
        Me.GrpKey.Controls.Add(Me.CkDualAcc)
        Me.GrpKey.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GrpKey.Location = New System.Drawing.Point(32, 104)
        Me.GrpKey.Name = "GrpKey"
        Me.GrpKey.Size = New System.Drawing.Size(540, 240)
        Me.GrpKey.TabIndex = 63
        Me.GrpKey.TabStop = False
        '
        'CkSecondUser
        '
        Me.CkSecondUser.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CkSecondUser.Location = New System.Drawing.Point(280, 40)
        Me.CkSecondUser.Name = "CkSecondUser"
        Me.CkSecondUser.Size = New System.Drawing.Size(208, 16)
        Me.CkSecondUser.TabIndex = 30
        Me.CkSecondUser.Tag = "2057"
        Me.CkSecondUser.Text = "*Show Secondary Users"
        '
        'CkRestriction
        '
        Me.CkRestriction.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CkRestriction.Location = New System.Drawing.Point(280, 16)
        Me.CkRestriction.Name = "CkRestriction"
        Me.CkRestriction.Size = New System.Drawing.Size(208, 16)
        Me.CkRestriction.TabIndex = 29
        Me.CkRestriction.Tag = "2056"
        Me.CkRestriction.Text = "*Show Restrictions"
        '
        'LvwRptDBKey
        '
        Me.LvwRptDBKey.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LvwRptDBKey.CheckBoxes = True
        Me.LvwRptDBKey.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColRDBKeyNo, Me.ColRDBKeyName, Me.ColRDBStock})
        Me.LvwRptDBKey.FullRowSelect = True
        Me.LvwRptDBKey.GridLines = True
        Me.LvwRptDBKey.Location = New System.Drawing.Point(152, 56)
        Me.LvwRptDBKey.Name = "LvwRptDBKey"
        Me.LvwRptDBKey.Size = New System.Drawing.Size(248, 176)
        Me.LvwRptDBKey.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.LvwRptDBKey.TabIndex = 28
        Me.LvwRptDBKey.View = System.Windows.Forms.View.Details
        '
        'ColRDBKeyNo
        '
        Me.ColRDBKeyNo.Text = "*Key Number"
        Me.ColRDBKeyNo.Width = 100
        '
        'ColRDBKeyName
        '
        Me.ColRDBKeyName.Text = "*Key Name"
        Me.ColRDBKeyName.Width = 150
        '
        'ColRDBStock
        '
        Me.ColRDBStock.Text = "*Stock Number"
        Me.ColRDBStock.Width = 100
        '
        'CkTrpAcc
        '
        Me.CkTrpAcc.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CkTrpAcc.Location = New System.Drawing.Point(152, 40)
        Me.CkTrpAcc.Name = "CkTrpAcc"
        Me.CkTrpAcc.Size = New System.Drawing.Size(104, 16)
        Me.CkTrpAcc.TabIndex = 27
        Me.CkTrpAcc.Tag = "2052"
        Me.CkTrpAcc.Text = "*Triple Access"
        '
        'CkDualAcc
        '
        Me.CkDualAcc.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CkDualAcc.Location = New System.Drawing.Point(152, 16)
        Me.CkDualAcc.Name = "CkDualAcc"
        Me.CkDualAcc.Size = New System.Drawing.Size(104, 16)
        Me.CkDualAcc.TabIndex = 26
        Me.CkDualAcc.Tag = "2053"
        Me.CkDualAcc.Text = "*Dual Access"
        '
        'RadButDBKeyReason
        '
        Me.RadButDBKeyReason.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadButDBKeyReason.Location = New System.Drawing.Point(464, 24)
        Me.RadButDBKeyReason.Name = "RadButDBKeyReason"
        Me.RadButDBKeyReason.Size = New System.Drawing.Size(144, 48)
        Me.RadButDBKeyReason.TabIndex = 60
        Me.RadButDBKeyReason.Tag = "2751"
        Me.RadButDBKeyReason.Text = "*List of Key Notes"
        '
        'RadBtnDBIndKey
        '
        Me.RadBtnDBIndKey.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadBtnDBIndKey.Location = New System.Drawing.Point(320, 32)
        Me.RadBtnDBIndKey.Name = "RadBtnDBIndKey"
        Me.RadBtnDBIndKey.Size = New System.Drawing.Size(128, 24)
        Me.RadBtnDBIndKey.TabIndex = 8
        Me.RadBtnDBIndKey.Tag = "2041"
        Me.RadBtnDBIndKey.Text = "*List of Individual Key"
        '
        'RadBtnDBGrpUser
        '
        Me.RadBtnDBGrpUser.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadBtnDBGrpUser.Location = New System.Drawing.Point(168, 56)
        Me.RadBtnDBGrpUser.Name = "RadBtnDBGrpUser"
        Me.RadBtnDBGrpUser.Size = New System.Drawing.Size(128, 24)
        Me.RadBtnDBGrpUser.TabIndex = 7
        Me.RadBtnDBGrpUser.Tag = "2040"
        Me.RadBtnDBGrpUser.Text = " *List of Group Users"
        '
        'GrpRDBUser
        '
        Me.GrpRDBUser.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GrpRDBUser.Controls.Add(Me.CkUserInfo)
        Me.GrpRDBUser.Controls.Add(Me.CkUserDisabled)
        Me.GrpRDBUser.Controls.Add(Me.dtRDeactive)
        Me.GrpRDBUser.Controls.Add(Me.CombRDeactiveEquel)
        Me.GrpRDBUser.Controls.Add(Me.LbDeactive)
        Me.GrpRDBUser.Controls.Add(Me.CombRDept)
        Me.GrpRDBUser.Controls.Add(Me.LbUserDept)
        Me.GrpRDBUser.Controls.Add(Me.LbUserAccLevel)
        Me.GrpRDBUser.Controls.Add(Me.CkRTZs)
        Me.GrpRDBUser.Controls.Add(Me.lvwRTZ)
        Me.GrpRDBUser.Controls.Add(Me.CkRGrps)
        Me.GrpRDBUser.Controls.Add(Me.lvwRGroups)
        Me.GrpRDBUser.Controls.Add(Me.LvwRptDBUser)
        Me.GrpRDBUser.Controls.Add(Me.CombRDBAccess)
        Me.GrpRDBUser.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GrpRDBUser.Location = New System.Drawing.Point(24, 104)
        Me.GrpRDBUser.Name = "GrpRDBUser"
        Me.GrpRDBUser.Size = New System.Drawing.Size(576, 256)
        Me.GrpRDBUser.TabIndex = 6
        Me.GrpRDBUser.TabStop = False
        '
        'CkUserInfo
        '
        Me.CkUserInfo.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CkUserInfo.Location = New System.Drawing.Point(264, 16)
        Me.CkUserInfo.Name = "CkUserInfo"
        Me.CkUserInfo.Size = New System.Drawing.Size(104, 16)
        Me.CkUserInfo.TabIndex = 55
        Me.CkUserInfo.Text = "Personnel Info"
        '
        'CkUserDisabled
        '
        Me.CkUserDisabled.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CkUserDisabled.Location = New System.Drawing.Point(264, 32)
        Me.CkUserDisabled.Name = "CkUserDisabled"
        Me.CkUserDisabled.Size = New System.Drawing.Size(112, 16)
        Me.CkUserDisabled.TabIndex = 54
        Me.CkUserDisabled.Tag = "2662"
        Me.CkUserDisabled.Text = "*Disabled Users"
        '
        'dtRDeactive
        '
        Me.dtRDeactive.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtRDeactive.Location = New System.Drawing.Point(448, 32)
        Me.dtRDeactive.Name = "dtRDeactive"
        Me.dtRDeactive.Size = New System.Drawing.Size(112, 20)
        Me.dtRDeactive.TabIndex = 53
        '
        'CombRDeactiveEquel
        '
        Me.CombRDeactiveEquel.Items.AddRange(New Object() {"", "=", ">", "<"})
        Me.CombRDeactiveEquel.Location = New System.Drawing.Point(384, 32)
        Me.CombRDeactiveEquel.Name = "CombRDeactiveEquel"
        Me.CombRDeactiveEquel.Size = New System.Drawing.Size(48, 21)
        Me.CombRDeactiveEquel.TabIndex = 36
        '
        'LbDeactive
        '
        Me.LbDeactive.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LbDeactive.Location = New System.Drawing.Point(384, 16)
        Me.LbDeactive.Name = "LbDeactive"
        Me.LbDeactive.Size = New System.Drawing.Size(176, 16)
        Me.LbDeactive.TabIndex = 35
        Me.LbDeactive.Tag = "2051"
        Me.LbDeactive.Text = "*Deactive Date"
        '
        'CombRDept
        '
        Me.CombRDept.Location = New System.Drawing.Point(152, 32)
        Me.CombRDept.Name = "CombRDept"
        Me.CombRDept.Size = New System.Drawing.Size(80, 21)
        Me.CombRDept.TabIndex = 33
        '
        'LbUserDept
        '
        Me.LbUserDept.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LbUserDept.Location = New System.Drawing.Point(152, 16)
        Me.LbUserDept.Name = "LbUserDept"
        Me.LbUserDept.Size = New System.Drawing.Size(104, 16)
        Me.LbUserDept.TabIndex = 32
        Me.LbUserDept.Tag = "2055"
        Me.LbUserDept.Text = "*Department ID"
        '
        'LbUserAccLevel
        '
        Me.LbUserAccLevel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LbUserAccLevel.Location = New System.Drawing.Point(32, 16)
        Me.LbUserAccLevel.Name = "LbUserAccLevel"
        Me.LbUserAccLevel.Size = New System.Drawing.Size(128, 16)
        Me.LbUserAccLevel.TabIndex = 31
        Me.LbUserAccLevel.Tag = "2054"
        Me.LbUserAccLevel.Text = "*User Access Level"
        '
        'CkRTZs
        '
        Me.CkRTZs.Location = New System.Drawing.Point(384, 56)
        Me.CkRTZs.Name = "CkRTZs"
        Me.CkRTZs.Size = New System.Drawing.Size(150, 24)
        Me.CkRTZs.TabIndex = 30
        Me.CkRTZs.Tag = "2058"
        Me.CkRTZs.Text = "*Apply TZ Filter(s)"
        '
        'lvwRTZ
        '
        Me.lvwRTZ.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lvwRTZ.CheckBoxes = True
        Me.lvwRTZ.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColTZNo, Me.ColTZName})
        Me.lvwRTZ.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvwRTZ.FullRowSelect = True
        Me.lvwRTZ.GridLines = True
        Me.lvwRTZ.Location = New System.Drawing.Point(384, 80)
        Me.lvwRTZ.MultiSelect = False
        Me.lvwRTZ.Name = "lvwRTZ"
        Me.lvwRTZ.Size = New System.Drawing.Size(176, 168)
        Me.lvwRTZ.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvwRTZ.TabIndex = 29
        Me.lvwRTZ.View = System.Windows.Forms.View.Details
        '
        'ColTZNo
        '
        Me.ColTZNo.Text = "*TZ No."
        Me.ColTZNo.Width = 70
        '
        'ColTZName
        '
        Me.ColTZName.Text = "*TZ Name"
        Me.ColTZName.Width = 100
        '
        'CkRGrps
        '
        Me.CkRGrps.Checked = True
        Me.CkRGrps.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CkRGrps.Location = New System.Drawing.Point(216, 8)
        Me.CkRGrps.Name = "CkRGrps"
        Me.CkRGrps.Size = New System.Drawing.Size(96, 24)
        Me.CkRGrps.TabIndex = 28
        Me.CkRGrps.Tag = "2050"
        Me.CkRGrps.Text = "*All Group"
        '
        'lvwRGroups
        '
        Me.lvwRGroups.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lvwRGroups.CheckBoxes = True
        Me.lvwRGroups.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colGroupNo, Me.colGroupName})
        Me.lvwRGroups.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvwRGroups.FullRowSelect = True
        Me.lvwRGroups.GridLines = True
        Me.lvwRGroups.Location = New System.Drawing.Point(216, 40)
        Me.lvwRGroups.MultiSelect = False
        Me.lvwRGroups.Name = "lvwRGroups"
        Me.lvwRGroups.Size = New System.Drawing.Size(272, 208)
        Me.lvwRGroups.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvwRGroups.TabIndex = 27
        Me.lvwRGroups.View = System.Windows.Forms.View.Details
        '
        'colGroupNo
        '
        Me.colGroupNo.Text = "*Group Number"
        Me.colGroupNo.Width = 100
        '
        'colGroupName
        '
        Me.colGroupName.Text = "*Group Name"
        Me.colGroupName.Width = 160
        '
        'LvwRptDBUser
        '
        Me.LvwRptDBUser.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LvwRptDBUser.CheckBoxes = True
        Me.LvwRptDBUser.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader16, Me.ColumnHeader17, Me.ColumnHeader24, Me.ColumnHeader25})
        Me.LvwRptDBUser.FullRowSelect = True
        Me.LvwRptDBUser.GridLines = True
        Me.LvwRptDBUser.Location = New System.Drawing.Point(32, 56)
        Me.LvwRptDBUser.Name = "LvwRptDBUser"
        Me.LvwRptDBUser.Size = New System.Drawing.Size(328, 192)
        Me.LvwRptDBUser.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.LvwRptDBUser.TabIndex = 11
        Me.LvwRptDBUser.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader16
        '
        Me.ColumnHeader16.Text = "*UserID"
        '
        'ColumnHeader17
        '
        Me.ColumnHeader17.Text = "*First Name"
        Me.ColumnHeader17.Width = 100
        '
        'ColumnHeader24
        '
        Me.ColumnHeader24.Text = "*Last Name"
        Me.ColumnHeader24.Width = 100
        '
        'ColumnHeader25
        '
        Me.ColumnHeader25.Text = "*Dept ID"
        '
        'CombRDBAccess
        '
        Me.CombRDBAccess.Location = New System.Drawing.Point(32, 32)
        Me.CombRDBAccess.Name = "CombRDBAccess"
        Me.CombRDBAccess.Size = New System.Drawing.Size(104, 21)
        Me.CombRDBAccess.TabIndex = 0
        '
        'RadBtnDBTZs
        '
        Me.RadBtnDBTZs.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadBtnDBTZs.Location = New System.Drawing.Point(320, 56)
        Me.RadBtnDBTZs.Name = "RadBtnDBTZs"
        Me.RadBtnDBTZs.Size = New System.Drawing.Size(120, 24)
        Me.RadBtnDBTZs.TabIndex = 5
        Me.RadBtnDBTZs.Tag = "2037"
        Me.RadBtnDBTZs.Text = "* List of Time Zones"
        '
        'RadBtnDBGrp
        '
        Me.RadBtnDBGrp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadBtnDBGrp.Location = New System.Drawing.Point(16, 56)
        Me.RadBtnDBGrp.Name = "RadBtnDBGrp"
        Me.RadBtnDBGrp.Size = New System.Drawing.Size(128, 24)
        Me.RadBtnDBGrp.TabIndex = 4
        Me.RadBtnDBGrp.Tag = "2036"
        Me.RadBtnDBGrp.Text = "*List of Group Keys"
        '
        'RadBtnDBKeyDetail
        '
        Me.RadBtnDBKeyDetail.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadBtnDBKeyDetail.Location = New System.Drawing.Point(168, 32)
        Me.RadBtnDBKeyDetail.Name = "RadBtnDBKeyDetail"
        Me.RadBtnDBKeyDetail.Size = New System.Drawing.Size(144, 24)
        Me.RadBtnDBKeyDetail.TabIndex = 3
        Me.RadBtnDBKeyDetail.Tag = "2039"
        Me.RadBtnDBKeyDetail.Text = " *Detailed List of Keys"
        '
        'RadBtnDBKey
        '
        Me.RadBtnDBKey.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadBtnDBKey.Location = New System.Drawing.Point(16, 32)
        Me.RadBtnDBKey.Name = "RadBtnDBKey"
        Me.RadBtnDBKey.Size = New System.Drawing.Size(144, 24)
        Me.RadBtnDBKey.TabIndex = 2
        Me.RadBtnDBKey.Tag = "2035"
        Me.RadBtnDBKey.Text = "*Summary  List of Keys"
        '
        'RadBtnDBUserDetail
        '
        Me.RadBtnDBUserDetail.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadBtnDBUserDetail.Location = New System.Drawing.Point(168, 8)
        Me.RadBtnDBUserDetail.Name = "RadBtnDBUserDetail"
        Me.RadBtnDBUserDetail.Size = New System.Drawing.Size(160, 24)
        Me.RadBtnDBUserDetail.TabIndex = 1
        Me.RadBtnDBUserDetail.Tag = "2038"
        Me.RadBtnDBUserDetail.Text = "*Detailed List of Users"
        '
        'RadBtnDBUser
        '
        Me.RadBtnDBUser.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadBtnDBUser.Location = New System.Drawing.Point(16, 8)
        Me.RadBtnDBUser.Name = "RadBtnDBUser"
        Me.RadBtnDBUser.Size = New System.Drawing.Size(176, 24)
        Me.RadBtnDBUser.TabIndex = 0
        Me.RadBtnDBUser.Tag = "2034"
        Me.RadBtnDBUser.Text = "*Summary List of Users"
        '
        'TabRNote
        '
        Me.TabRNote.Controls.Add(Me.GrpRNote)
        Me.TabRNote.Controls.Add(Me.GrpNoteEventFilter)
        Me.TabRNote.Controls.Add(Me.ckAllNoteKeys)
        Me.TabRNote.Controls.Add(Me.LvwNoteKey)
        Me.TabRNote.Controls.Add(Me.ckAllNoteUser)
        Me.TabRNote.Controls.Add(Me.LvwNoteUser)
        Me.TabRNote.Controls.Add(Me.RadRNoteUser)
        Me.TabRNote.Controls.Add(Me.RadRNoteKey)
        Me.TabRNote.Controls.Add(Me.lvwRWorkOrder)
        Me.TabRNote.Controls.Add(Me.RadBtnRNote)
        Me.TabRNote.Controls.Add(Me.RadBtnRWork)
        Me.TabRNote.Controls.Add(Me.ckAllWorkOrder)
        Me.TabRNote.Location = New System.Drawing.Point(4, 22)
        Me.TabRNote.Name = "TabRNote"
        Me.TabRNote.Size = New System.Drawing.Size(616, 366)
        Me.TabRNote.TabIndex = 9
        Me.TabRNote.Tag = "2023"
        Me.TabRNote.Text = "*Notes Report"
        '
        'GrpRNote
        '
        Me.GrpRNote.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GrpRNote.Controls.Add(Me.ButLoadNoteComment)
        Me.GrpRNote.Controls.Add(Me.LvwRComment)
        Me.GrpRNote.Controls.Add(Me.txtRComSearch)
        Me.GrpRNote.Controls.Add(Me.LbCommentSearch)
        Me.GrpRNote.Controls.Add(Me.lvwRNote)
        Me.GrpRNote.Controls.Add(Me.ckAllNote)
        Me.GrpRNote.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GrpRNote.Location = New System.Drawing.Point(16, 104)
        Me.GrpRNote.Name = "GrpRNote"
        Me.GrpRNote.Size = New System.Drawing.Size(592, 256)
        Me.GrpRNote.TabIndex = 26
        Me.GrpRNote.TabStop = False
        '
        'ButLoadNoteComment
        '
        Me.ButLoadNoteComment.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ButLoadNoteComment.Location = New System.Drawing.Point(344, 216)
        Me.ButLoadNoteComment.Name = "ButLoadNoteComment"
        Me.ButLoadNoteComment.Size = New System.Drawing.Size(240, 32)
        Me.ButLoadNoteComment.TabIndex = 56
        Me.ButLoadNoteComment.Tag = "2757"
        Me.ButLoadNoteComment.Text = "*Load Selected Notes Comment"
        '
        'LvwRComment
        '
        Me.LvwRComment.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LvwRComment.CheckBoxes = True
        Me.LvwRComment.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColComment})
        Me.LvwRComment.GridLines = True
        Me.LvwRComment.Location = New System.Drawing.Point(344, 32)
        Me.LvwRComment.Name = "LvwRComment"
        Me.LvwRComment.Size = New System.Drawing.Size(240, 128)
        Me.LvwRComment.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.LvwRComment.TabIndex = 55
        Me.LvwRComment.View = System.Windows.Forms.View.Details
        '
        'ColComment
        '
        Me.ColComment.Text = "*Comment"
        Me.ColComment.Width = 230
        '
        'txtRComSearch
        '
        Me.txtRComSearch.Location = New System.Drawing.Point(344, 192)
        Me.txtRComSearch.Name = "txtRComSearch"
        Me.txtRComSearch.Size = New System.Drawing.Size(240, 20)
        Me.txtRComSearch.TabIndex = 53
        Me.txtRComSearch.Text = ""
        '
        'LbCommentSearch
        '
        Me.LbCommentSearch.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LbCommentSearch.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LbCommentSearch.Location = New System.Drawing.Point(344, 168)
        Me.LbCommentSearch.Name = "LbCommentSearch"
        Me.LbCommentSearch.Size = New System.Drawing.Size(136, 16)
        Me.LbCommentSearch.TabIndex = 52
        Me.LbCommentSearch.Tag = "2756"
        Me.LbCommentSearch.Text = "*Comment Search"
        Me.LbCommentSearch.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lvwRNote
        '
        Me.lvwRNote.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lvwRNote.CheckBoxes = True
        Me.lvwRNote.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColRNote})
        Me.lvwRNote.GridLines = True
        Me.lvwRNote.Location = New System.Drawing.Point(16, 32)
        Me.lvwRNote.Name = "lvwRNote"
        Me.lvwRNote.Size = New System.Drawing.Size(320, 216)
        Me.lvwRNote.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvwRNote.TabIndex = 19
        Me.lvwRNote.View = System.Windows.Forms.View.Details
        '
        'ColRNote
        '
        Me.ColRNote.Text = "*Note"
        Me.ColRNote.Width = 310
        '
        'ckAllNote
        '
        Me.ckAllNote.Checked = True
        Me.ckAllNote.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ckAllNote.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ckAllNote.Location = New System.Drawing.Point(16, 8)
        Me.ckAllNote.Name = "ckAllNote"
        Me.ckAllNote.Size = New System.Drawing.Size(136, 24)
        Me.ckAllNote.TabIndex = 18
        Me.ckAllNote.Tag = "2049"
        Me.ckAllNote.Text = "*All Note"
        '
        'GrpNoteEventFilter
        '
        Me.GrpNoteEventFilter.Controls.Add(Me.RadNoteReturn)
        Me.GrpNoteEventFilter.Controls.Add(Me.RadNoteKeyRemove)
        Me.GrpNoteEventFilter.Controls.Add(Me.RadNoteAll)
        Me.GrpNoteEventFilter.Location = New System.Drawing.Point(392, 8)
        Me.GrpNoteEventFilter.Name = "GrpNoteEventFilter"
        Me.GrpNoteEventFilter.Size = New System.Drawing.Size(216, 96)
        Me.GrpNoteEventFilter.TabIndex = 25
        Me.GrpNoteEventFilter.TabStop = False
        Me.GrpNoteEventFilter.Text = "*Event Filter"
        '
        'RadNoteReturn
        '
        Me.RadNoteReturn.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadNoteReturn.Location = New System.Drawing.Point(16, 64)
        Me.RadNoteReturn.Name = "RadNoteReturn"
        Me.RadNoteReturn.Size = New System.Drawing.Size(184, 24)
        Me.RadNoteReturn.TabIndex = 15
        Me.RadNoteReturn.Tag = ""
        Me.RadNoteReturn.Text = "Key Return"
        '
        'RadNoteKeyRemove
        '
        Me.RadNoteKeyRemove.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadNoteKeyRemove.Location = New System.Drawing.Point(16, 40)
        Me.RadNoteKeyRemove.Name = "RadNoteKeyRemove"
        Me.RadNoteKeyRemove.Size = New System.Drawing.Size(184, 24)
        Me.RadNoteKeyRemove.TabIndex = 14
        Me.RadNoteKeyRemove.Tag = ""
        Me.RadNoteKeyRemove.Text = "Key Remove"
        '
        'RadNoteAll
        '
        Me.RadNoteAll.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadNoteAll.Location = New System.Drawing.Point(16, 16)
        Me.RadNoteAll.Name = "RadNoteAll"
        Me.RadNoteAll.Size = New System.Drawing.Size(184, 24)
        Me.RadNoteAll.TabIndex = 13
        Me.RadNoteAll.Tag = ""
        Me.RadNoteAll.Text = "All"
        '
        'ckAllNoteKeys
        '
        Me.ckAllNoteKeys.Checked = True
        Me.ckAllNoteKeys.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ckAllNoteKeys.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ckAllNoteKeys.Location = New System.Drawing.Point(88, 80)
        Me.ckAllNoteKeys.Name = "ckAllNoteKeys"
        Me.ckAllNoteKeys.Size = New System.Drawing.Size(88, 24)
        Me.ckAllNoteKeys.TabIndex = 24
        Me.ckAllNoteKeys.Tag = "2031"
        Me.ckAllNoteKeys.Text = "*All Keys"
        '
        'LvwNoteKey
        '
        Me.LvwNoteKey.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LvwNoteKey.CheckBoxes = True
        Me.LvwNoteKey.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColRNoteKeyNo, Me.ColRNoteKeyName, Me.ColRNoteStock})
        Me.LvwNoteKey.FullRowSelect = True
        Me.LvwNoteKey.GridLines = True
        Me.LvwNoteKey.Location = New System.Drawing.Point(72, 112)
        Me.LvwNoteKey.Name = "LvwNoteKey"
        Me.LvwNoteKey.Size = New System.Drawing.Size(248, 240)
        Me.LvwNoteKey.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.LvwNoteKey.TabIndex = 23
        Me.LvwNoteKey.View = System.Windows.Forms.View.Details
        '
        'ColRNoteKeyNo
        '
        Me.ColRNoteKeyNo.Text = "*Key Number"
        Me.ColRNoteKeyNo.Width = 100
        '
        'ColRNoteKeyName
        '
        Me.ColRNoteKeyName.Text = "*Key Name"
        Me.ColRNoteKeyName.Width = 150
        '
        'ColRNoteStock
        '
        Me.ColRNoteStock.Text = "*Stock Number"
        Me.ColRNoteStock.Width = 100
        '
        'ckAllNoteUser
        '
        Me.ckAllNoteUser.Checked = True
        Me.ckAllNoteUser.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ckAllNoteUser.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ckAllNoteUser.Location = New System.Drawing.Point(16, 80)
        Me.ckAllNoteUser.Name = "ckAllNoteUser"
        Me.ckAllNoteUser.Size = New System.Drawing.Size(136, 24)
        Me.ckAllNoteUser.TabIndex = 19
        Me.ckAllNoteUser.Tag = "2030"
        Me.ckAllNoteUser.Text = "*All Users"
        '
        'LvwNoteUser
        '
        Me.LvwNoteUser.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LvwNoteUser.CheckBoxes = True
        Me.LvwNoteUser.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader26, Me.ColumnHeader27, Me.ColumnHeader28, Me.ColumnHeader29})
        Me.LvwNoteUser.FullRowSelect = True
        Me.LvwNoteUser.GridLines = True
        Me.LvwNoteUser.Location = New System.Drawing.Point(16, 112)
        Me.LvwNoteUser.Name = "LvwNoteUser"
        Me.LvwNoteUser.Size = New System.Drawing.Size(328, 240)
        Me.LvwNoteUser.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.LvwNoteUser.TabIndex = 18
        Me.LvwNoteUser.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader26
        '
        Me.ColumnHeader26.Text = "*UserID"
        '
        'ColumnHeader27
        '
        Me.ColumnHeader27.Text = "*First Name"
        Me.ColumnHeader27.Width = 100
        '
        'ColumnHeader28
        '
        Me.ColumnHeader28.Text = "*Last Name"
        Me.ColumnHeader28.Width = 100
        '
        'ColumnHeader29
        '
        Me.ColumnHeader29.Text = "*Dept ID"
        '
        'RadRNoteUser
        '
        Me.RadRNoteUser.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadRNoteUser.Location = New System.Drawing.Point(16, 16)
        Me.RadRNoteUser.Name = "RadRNoteUser"
        Me.RadRNoteUser.Size = New System.Drawing.Size(160, 24)
        Me.RadRNoteUser.TabIndex = 16
        Me.RadRNoteUser.Tag = "2044"
        Me.RadRNoteUser.Text = "*By User"
        '
        'RadRNoteKey
        '
        Me.RadRNoteKey.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadRNoteKey.Location = New System.Drawing.Point(16, 40)
        Me.RadRNoteKey.Name = "RadRNoteKey"
        Me.RadRNoteKey.Size = New System.Drawing.Size(160, 24)
        Me.RadRNoteKey.TabIndex = 15
        Me.RadRNoteKey.Tag = "2043"
        Me.RadRNoteKey.Text = "*By Key"
        '
        'lvwRWorkOrder
        '
        Me.lvwRWorkOrder.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lvwRWorkOrder.CheckBoxes = True
        Me.lvwRWorkOrder.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColRWorkOrder})
        Me.lvwRWorkOrder.GridLines = True
        Me.lvwRWorkOrder.Location = New System.Drawing.Point(136, 112)
        Me.lvwRWorkOrder.Name = "lvwRWorkOrder"
        Me.lvwRWorkOrder.Size = New System.Drawing.Size(208, 224)
        Me.lvwRWorkOrder.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvwRWorkOrder.TabIndex = 14
        Me.lvwRWorkOrder.View = System.Windows.Forms.View.Details
        '
        'ColRWorkOrder
        '
        Me.ColRWorkOrder.Text = "*Work Order"
        Me.ColRWorkOrder.Width = 200
        '
        'RadBtnRNote
        '
        Me.RadBtnRNote.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadBtnRNote.Location = New System.Drawing.Point(200, 40)
        Me.RadBtnRNote.Name = "RadBtnRNote"
        Me.RadBtnRNote.Size = New System.Drawing.Size(160, 24)
        Me.RadBtnRNote.TabIndex = 13
        Me.RadBtnRNote.Tag = "2046"
        Me.RadBtnRNote.Text = "*By Note"
        '
        'RadBtnRWork
        '
        Me.RadBtnRWork.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadBtnRWork.Location = New System.Drawing.Point(200, 16)
        Me.RadBtnRWork.Name = "RadBtnRWork"
        Me.RadBtnRWork.Size = New System.Drawing.Size(160, 24)
        Me.RadBtnRWork.TabIndex = 12
        Me.RadBtnRWork.Tag = "2045"
        Me.RadBtnRWork.Text = "*By Work Order"
        '
        'ckAllWorkOrder
        '
        Me.ckAllWorkOrder.Checked = True
        Me.ckAllWorkOrder.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ckAllWorkOrder.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ckAllWorkOrder.Location = New System.Drawing.Point(152, 80)
        Me.ckAllWorkOrder.Name = "ckAllWorkOrder"
        Me.ckAllWorkOrder.Size = New System.Drawing.Size(136, 24)
        Me.ckAllWorkOrder.TabIndex = 11
        Me.ckAllWorkOrder.Tag = "2050"
        Me.ckAllWorkOrder.Text = "*All Work Order"
        '
        'GrpRDateTime
        '
        Me.GrpRDateTime.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GrpRDateTime.Controls.Add(Me.dtpRStartTime)
        Me.GrpRDateTime.Controls.Add(Me.Label10)
        Me.GrpRDateTime.Controls.Add(Me.dtpRStartDate)
        Me.GrpRDateTime.Controls.Add(Me.Label8)
        Me.GrpRDateTime.Controls.Add(Me.dtpREndTime)
        Me.GrpRDateTime.Controls.Add(Me.dtpREndDate)
        Me.GrpRDateTime.Controls.Add(Me.Label5)
        Me.GrpRDateTime.Controls.Add(Me.Label7)
        Me.GrpRDateTime.Controls.Add(Me.GrpDateTimeFilter)
        Me.GrpRDateTime.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GrpRDateTime.Location = New System.Drawing.Point(8, 40)
        Me.GrpRDateTime.Name = "GrpRDateTime"
        Me.GrpRDateTime.Size = New System.Drawing.Size(240, 384)
        Me.GrpRDateTime.TabIndex = 47
        Me.GrpRDateTime.TabStop = False
        '
        'dtpRStartTime
        '
        Me.dtpRStartTime.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.dtpRStartTime.Location = New System.Drawing.Point(96, 56)
        Me.dtpRStartTime.Name = "dtpRStartTime"
        Me.dtpRStartTime.ShowUpDown = True
        Me.dtpRStartTime.Size = New System.Drawing.Size(136, 20)
        Me.dtpRStartTime.TabIndex = 54
        Me.dtpRStartTime.Value = New Date(2004, 2, 4, 0, 0, 0, 0)
        '
        'Label10
        '
        Me.Label10.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label10.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label10.Location = New System.Drawing.Point(8, 56)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(80, 16)
        Me.Label10.TabIndex = 53
        Me.Label10.Tag = "2004"
        Me.Label10.Text = "*Start Time"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'dtpRStartDate
        '
        Me.dtpRStartDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpRStartDate.Location = New System.Drawing.Point(96, 24)
        Me.dtpRStartDate.Name = "dtpRStartDate"
        Me.dtpRStartDate.Size = New System.Drawing.Size(136, 20)
        Me.dtpRStartDate.TabIndex = 52
        '
        'Label8
        '
        Me.Label8.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label8.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label8.Location = New System.Drawing.Point(8, 24)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(80, 16)
        Me.Label8.TabIndex = 51
        Me.Label8.Tag = "2003"
        Me.Label8.Text = "*Start Date"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'dtpREndTime
        '
        Me.dtpREndTime.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.dtpREndTime.Location = New System.Drawing.Point(96, 120)
        Me.dtpREndTime.Name = "dtpREndTime"
        Me.dtpREndTime.ShowUpDown = True
        Me.dtpREndTime.Size = New System.Drawing.Size(136, 20)
        Me.dtpREndTime.TabIndex = 50
        Me.dtpREndTime.Value = New Date(2004, 2, 4, 23, 59, 59, 0)
        '
        'dtpREndDate
        '
        Me.dtpREndDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpREndDate.Location = New System.Drawing.Point(96, 88)
        Me.dtpREndDate.Name = "dtpREndDate"
        Me.dtpREndDate.Size = New System.Drawing.Size(136, 20)
        Me.dtpREndDate.TabIndex = 48
        '
        'Label5
        '
        Me.Label5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label5.Location = New System.Drawing.Point(8, 120)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(80, 16)
        Me.Label5.TabIndex = 49
        Me.Label5.Tag = "2006"
        Me.Label5.Text = "*End Time"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label7
        '
        Me.Label7.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label7.Location = New System.Drawing.Point(8, 88)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(80, 16)
        Me.Label7.TabIndex = 47
        Me.Label7.Tag = "2005"
        Me.Label7.Text = "*End Date"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GrpDateTimeFilter
        '
        Me.GrpDateTimeFilter.Controls.Add(Me.ckDOW6)
        Me.GrpDateTimeFilter.Controls.Add(Me.CkDOW5)
        Me.GrpDateTimeFilter.Controls.Add(Me.CkDOW4)
        Me.GrpDateTimeFilter.Controls.Add(Me.CkDow3)
        Me.GrpDateTimeFilter.Controls.Add(Me.CkDOW2)
        Me.GrpDateTimeFilter.Controls.Add(Me.CkDOW1)
        Me.GrpDateTimeFilter.Controls.Add(Me.CkDow0)
        Me.GrpDateTimeFilter.Controls.Add(Me.dtpRDailyEndTime)
        Me.GrpDateTimeFilter.Controls.Add(Me.dtpRDailyStartTime)
        Me.GrpDateTimeFilter.Controls.Add(Me.Label4)
        Me.GrpDateTimeFilter.Controls.Add(Me.Label2)
        Me.GrpDateTimeFilter.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GrpDateTimeFilter.Location = New System.Drawing.Point(8, 168)
        Me.GrpDateTimeFilter.Name = "GrpDateTimeFilter"
        Me.GrpDateTimeFilter.Size = New System.Drawing.Size(224, 208)
        Me.GrpDateTimeFilter.TabIndex = 48
        Me.GrpDateTimeFilter.TabStop = False
        Me.GrpDateTimeFilter.Tag = "2007"
        Me.GrpDateTimeFilter.Text = "*Daily Filter"
        '
        'ckDOW6
        '
        Me.ckDOW6.Checked = True
        Me.ckDOW6.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ckDOW6.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ckDOW6.Location = New System.Drawing.Point(120, 144)
        Me.ckDOW6.Name = "ckDOW6"
        Me.ckDOW6.Size = New System.Drawing.Size(96, 24)
        Me.ckDOW6.TabIndex = 85
        Me.ckDOW6.Tag = "2014"
        Me.ckDOW6.Text = "*Saturday"
        '
        'CkDOW5
        '
        Me.CkDOW5.Checked = True
        Me.CkDOW5.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CkDOW5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CkDOW5.Location = New System.Drawing.Point(120, 112)
        Me.CkDOW5.Name = "CkDOW5"
        Me.CkDOW5.Size = New System.Drawing.Size(96, 32)
        Me.CkDOW5.TabIndex = 84
        Me.CkDOW5.Tag = "2013"
        Me.CkDOW5.Text = "*Friday"
        '
        'CkDOW4
        '
        Me.CkDOW4.Checked = True
        Me.CkDOW4.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CkDOW4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CkDOW4.Location = New System.Drawing.Point(120, 88)
        Me.CkDOW4.Name = "CkDOW4"
        Me.CkDOW4.Size = New System.Drawing.Size(96, 32)
        Me.CkDOW4.TabIndex = 83
        Me.CkDOW4.Tag = "2012"
        Me.CkDOW4.Text = "*Thursday"
        '
        'CkDow3
        '
        Me.CkDow3.Checked = True
        Me.CkDow3.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CkDow3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CkDow3.Location = New System.Drawing.Point(8, 160)
        Me.CkDow3.Name = "CkDow3"
        Me.CkDow3.Size = New System.Drawing.Size(96, 32)
        Me.CkDow3.TabIndex = 82
        Me.CkDow3.Tag = "2011"
        Me.CkDow3.Text = "*Wednesday"
        '
        'CkDOW2
        '
        Me.CkDOW2.Checked = True
        Me.CkDOW2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CkDOW2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CkDOW2.Location = New System.Drawing.Point(8, 136)
        Me.CkDOW2.Name = "CkDOW2"
        Me.CkDOW2.Size = New System.Drawing.Size(96, 32)
        Me.CkDOW2.TabIndex = 81
        Me.CkDOW2.Tag = "2010"
        Me.CkDOW2.Text = "*Tuesday"
        '
        'CkDOW1
        '
        Me.CkDOW1.Checked = True
        Me.CkDOW1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CkDOW1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CkDOW1.Location = New System.Drawing.Point(8, 112)
        Me.CkDOW1.Name = "CkDOW1"
        Me.CkDOW1.Size = New System.Drawing.Size(96, 32)
        Me.CkDOW1.TabIndex = 80
        Me.CkDOW1.Tag = "2009"
        Me.CkDOW1.Text = "*Monday"
        '
        'CkDow0
        '
        Me.CkDow0.Checked = True
        Me.CkDow0.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CkDow0.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CkDow0.Location = New System.Drawing.Point(8, 88)
        Me.CkDow0.Name = "CkDow0"
        Me.CkDow0.Size = New System.Drawing.Size(96, 32)
        Me.CkDow0.TabIndex = 79
        Me.CkDow0.Tag = "2008"
        Me.CkDow0.Text = "*Sunday"
        '
        'dtpRDailyEndTime
        '
        Me.dtpRDailyEndTime.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.dtpRDailyEndTime.Location = New System.Drawing.Point(104, 48)
        Me.dtpRDailyEndTime.Name = "dtpRDailyEndTime"
        Me.dtpRDailyEndTime.ShowUpDown = True
        Me.dtpRDailyEndTime.Size = New System.Drawing.Size(104, 20)
        Me.dtpRDailyEndTime.TabIndex = 78
        Me.dtpRDailyEndTime.Value = New Date(2004, 2, 4, 23, 59, 59, 0)
        '
        'dtpRDailyStartTime
        '
        Me.dtpRDailyStartTime.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.dtpRDailyStartTime.Location = New System.Drawing.Point(104, 16)
        Me.dtpRDailyStartTime.Name = "dtpRDailyStartTime"
        Me.dtpRDailyStartTime.ShowUpDown = True
        Me.dtpRDailyStartTime.Size = New System.Drawing.Size(104, 20)
        Me.dtpRDailyStartTime.TabIndex = 77
        Me.dtpRDailyStartTime.Value = New Date(2004, 2, 4, 0, 0, 0, 0)
        '
        'Label4
        '
        Me.Label4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label4.Location = New System.Drawing.Point(16, 48)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(72, 16)
        Me.Label4.TabIndex = 76
        Me.Label4.Tag = "2006"
        Me.Label4.Text = "*End Time"
        '
        'Label2
        '
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label2.Location = New System.Drawing.Point(16, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 16)
        Me.Label2.TabIndex = 75
        Me.Label2.Tag = "2004"
        Me.Label2.Text = "*Start Time"
        '
        'frmReportMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(888, 469)
        Me.Controls.Add(Me.GrpRDateTime)
        Me.Controls.Add(Me.TabReport)
        Me.Controls.Add(Me.CombArchDB)
        Me.Controls.Add(Me.lbArch)
        Me.Controls.Add(Me.CkArchiveRpt)
        Me.Controls.Add(Me.CombTransDB)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ButRptRun)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmReportMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = ""
        Me.Text = "KW Report"
        Me.TabReport.ResumeLayout(False)
        Me.TabRUsers.ResumeLayout(False)
        Me.TabRKeys.ResumeLayout(False)
        Me.GrpLiveKey.ResumeLayout(False)
        Me.TabRTrans.ResumeLayout(False)
        Me.TabRAlarms.ResumeLayout(False)
        Me.TabRDB.ResumeLayout(False)
        Me.GrpRptKeyResv.ResumeLayout(False)
        Me.GrpIndKey.ResumeLayout(False)
        Me.GrpKey.ResumeLayout(False)
        Me.GrpRDBUser.ResumeLayout(False)
        Me.TabRNote.ResumeLayout(False)
        Me.GrpRNote.ResumeLayout(False)
        Me.GrpNoteEventFilter.ResumeLayout(False)
        Me.GrpRDateTime.ResumeLayout(False)
        Me.GrpDateTimeFilter.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
