Option Explicit On 

Imports System
Imports System.Data
Imports ADOX
Imports System.Data.OleDb
Imports JRO

Partial Public Class frmReportMain
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend makes every control below reachable from any code in the same assembly. WithEvents
    ''' attaches each Handles clause to whatever instance the field holds at the moment, so
    ''' assigning a new control moves those handlers to it and drops them from the old one.
    ''' </summary>
    Friend WithEvents CombTransDB As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Each ColumnHeader shows nothing on its own. It takes effect only once it is added to a
    ''' ListView's Columns collection, and its position there, counting from 0, is the SubItems
    ''' index that fills it, so column 0 shows the item's own Text.
    ''' </summary>
    Friend WithEvents ColRUserID As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColRFName As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColRLName As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColRDeptID As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColRKeyNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColRKeyName As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColRGrpNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColRGrpName As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColRTZNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColRTZName As System.Windows.Forms.ColumnHeader
    ''' <summary>
    ''' ColumnHeader7 and the other numbered headers are tied to their ListView only by position in
    ''' its Columns collection, so moving one there changes which SubItem it displays.
    ''' </summary>
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColEvents As System.Windows.Forms.ColumnHeader
    ''' <summary>
    ''' A DateTimePicker Value is a full DateTime even when the control shows only a date or only a
    ''' time. The time picker therefore also carries a date, and the date picker a time, and one
    ''' moment built from the pair needs the date part of one and the time part of the other.
    ''' </summary>
    Friend WithEvents dtpRStartTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpRStartDate As System.Windows.Forms.DateTimePicker
    ''' <summary>
    ''' The end pair splits the same way. Comparing the two Values directly also compares their
    ''' hidden parts, so two pickers that show the same time can still hold unequal values.
    ''' </summary>
    Friend WithEvents dtpREndTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpREndDate As System.Windows.Forms.DateTimePicker
    ''' <summary>
    ''' A GroupBox is also a parent container, so RadioButtons placed inside it form their own
    ''' exclusive set, apart from radio buttons elsewhere on the form.
    ''' </summary>
    Friend WithEvents GrpRptKeyResv As System.Windows.Forms.GroupBox
    Friend WithEvents TabRUsers As System.Windows.Forms.TabPage
    Friend WithEvents TabRKeys As System.Windows.Forms.TabPage
    Friend WithEvents TabRAlarms As System.Windows.Forms.TabPage
    Friend WithEvents TabRTrans As System.Windows.Forms.TabPage
    Friend WithEvents TabRDB As System.Windows.Forms.TabPage
    Friend WithEvents TabRNote As System.Windows.Forms.TabPage
    ''' <summary>
    ''' With AutoCheck on, which is the default, checking a RadioButton clears the others that share
    ''' its parent container. CheckedChanged fires on both the button turning on and the one turning
    ''' off, so a handler on it runs twice per switch unless it tests Checked.
    ''' </summary>
    Friend WithEvents RadRInconKey As System.Windows.Forms.RadioButton
    Friend WithEvents RadRKey As System.Windows.Forms.RadioButton
    Friend WithEvents RadBtnRNote As System.Windows.Forms.RadioButton
    Friend WithEvents RadBtnRWork As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' A ListView shows its columns only in Details view. In LargeIcon, SmallIcon and List views
    ''' the ColumnHeaders stay in the collection but the SubItems are not shown.
    ''' </summary>
    Friend WithEvents lvwRWorkOrder As System.Windows.Forms.ListView
    Friend WithEvents ColRWorkOrder As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader20 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader21 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader22 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader23 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader12 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader13 As System.Windows.Forms.ColumnHeader
    Friend WithEvents RadBtnDBKeyReserv As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' A CheckBox raises CheckedChanged only when Checked actually flips. Setting Checked to the
    ''' value it already holds raises nothing, so a handler that refreshes on that event does not
    ''' run then.
    ''' </summary>
    Friend WithEvents CkRUserEventsAll As System.Windows.Forms.CheckBox
    Friend WithEvents CkRUsers As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Items.Clear removes rows but keeps Columns. An item with fewer SubItems than there are
    ''' columns leaves the extra columns blank rather than throwing.
    ''' </summary>
    Friend WithEvents lvwRUserEvents As System.Windows.Forms.ListView
    ''' <summary>
    ''' With CheckBoxes enabled, a ListView's CheckedItems and SelectedItems are separate sets, so
    ''' an item can be checked without being selected and the other way round.
    ''' </summary>
    Friend WithEvents LvwRptTransKey As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader8 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader9 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader10 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader11 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LvwRptUsersUser As System.Windows.Forms.ListView
    Friend WithEvents LvwRptKeysUser As System.Windows.Forms.ListView
    Friend WithEvents LvwRAlarms As System.Windows.Forms.ListView
    Friend WithEvents CkRAlarm As System.Windows.Forms.CheckBox
    Friend WithEvents LvwRTrans As System.Windows.Forms.ListView
    Friend WithEvents lbArch As System.Windows.Forms.Label
    Friend WithEvents ColIndKeyRingName As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColRevKeyNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColIndKeyID As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader14 As System.Windows.Forms.ColumnHeader
    Friend WithEvents CkIndKey As System.Windows.Forms.CheckBox
    Friend WithEvents lvwIndKey As System.Windows.Forms.ListView
    Friend WithEvents CkIndKeyRing As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lvwKeyRing As System.Windows.Forms.ListView
    Friend WithEvents CkRTrans As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' TabReport holds TabPages, and SelectedTab returns one of those page instances, so it can be
    ''' tested by reference. SelectedIndex follows the order of the pages in TabPages, not the order
    ''' of these declarations.
    ''' </summary>
    Friend WithEvents TabReport As System.Windows.Forms.TabControl
    Friend WithEvents GrpRDateTime As System.Windows.Forms.GroupBox
    Friend WithEvents RadIndKeyRing As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' SelectedIndex is -1 and SelectedItem is Nothing while no entry is chosen in the ComboBox.
    ''' </summary>
    Friend WithEvents CombArchDB As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Click fires once per press, whether from the mouse or from Space or Enter while the button
    ''' has focus. A Handles clause on the field reaches only the instance the field holds at that
    ''' moment.
    ''' </summary>
    Friend WithEvents ButRptRun As System.Windows.Forms.Button
    Friend WithEvents RadIndKey As System.Windows.Forms.RadioButton
    Friend WithEvents GrpIndKey As System.Windows.Forms.GroupBox

#End Region

#Region " Form  Controls "

    ''' <summary>
    ''' The order of these declarations has no effect on layout. Tab order comes from TabIndex, and
    ''' z-order comes from position in the parent's Controls collection.
    ''' </summary>
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    ''' <summary>
    ''' Whether the RadBtnDB buttons exclude one another depends only on whether they share a parent
    ''' container, not on their shared name prefix.
    ''' </summary>
    Friend WithEvents RadBtnDBUser As System.Windows.Forms.RadioButton
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColRDBStock As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColRDBKeyName As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColRevKeyName As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColRDBKeyNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ColTZName As System.Windows.Forms.ColumnHeader
    Friend WithEvents CkDualAcc As System.Windows.Forms.CheckBox
    Friend WithEvents ColTZNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents CkTrpAcc As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' ListView.Sorting orders items only by each item's Text, which is the first column. Ordering
    ''' by any other column needs a ListViewItemSorter.
    ''' </summary>
    Friend WithEvents LvwRptDBKey As System.Windows.Forms.ListView
    Friend WithEvents CkRestriction As System.Windows.Forms.CheckBox
    Friend WithEvents LvwResvUser As System.Windows.Forms.ListView
    Friend WithEvents CkSecondUser As System.Windows.Forms.CheckBox
    Friend WithEvents GrpKey As System.Windows.Forms.GroupBox
    Friend WithEvents CkUserInfo As System.Windows.Forms.CheckBox
    Friend WithEvents LbCommentSearch As System.Windows.Forms.Label
    Friend WithEvents GrpNoteEventFilter As System.Windows.Forms.GroupBox
    Friend WithEvents ColComment As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColRevUserNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents ButLoadNoteComment As System.Windows.Forms.Button
    Friend WithEvents LvwRComment As System.Windows.Forms.ListView
    ''' <summary>
    ''' TextBox.Text is never Nothing; an empty box returns String.Empty. TextChanged fires on each
    ''' edit, including each keystroke.
    ''' </summary>
    Friend WithEvents txtRComSearch As System.Windows.Forms.TextBox
    Friend WithEvents ColRNote As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvwRNote As System.Windows.Forms.ListView
    Friend WithEvents ckAllNote As System.Windows.Forms.CheckBox
    Friend WithEvents GrpRNote As System.Windows.Forms.GroupBox
    Friend WithEvents RadNoteReturn As System.Windows.Forms.RadioButton
    Friend WithEvents RadNoteKeyRemove As System.Windows.Forms.RadioButton
    Friend WithEvents colGroupName As System.Windows.Forms.ColumnHeader
    Friend WithEvents RadNoteAll As System.Windows.Forms.RadioButton
    Friend WithEvents colGroupNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColRevUserName As System.Windows.Forms.ColumnHeader
    Friend WithEvents GrpDateTimeFilter As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' VB identifiers ignore case, so ckDOW6, CkDow3 and CkDow0 can be referred to under any
    ''' spelling. The seven boxes are told apart only by the trailing digit, from 0 to 6.
    ''' </summary>
    Friend WithEvents ckDOW6 As System.Windows.Forms.CheckBox
    Friend WithEvents CkDOW5 As System.Windows.Forms.CheckBox
    Friend WithEvents CkDOW4 As System.Windows.Forms.CheckBox
    Friend WithEvents CkDow3 As System.Windows.Forms.CheckBox
    Friend WithEvents CkDOW2 As System.Windows.Forms.CheckBox
    Friend WithEvents CkDOW1 As System.Windows.Forms.CheckBox
    Friend WithEvents CkDow0 As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' The daily pair also holds full DateTime values. A start later than the end, such as 22:00 to
    ''' 06:00, gives an empty range under a plain comparison, because no TimeOfDay is both at or
    ''' after 22:00 and at or before 06:00.
    ''' </summary>
    Friend WithEvents dtpRDailyEndTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpRDailyStartTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents RadBtnDBIndKey As System.Windows.Forms.RadioButton
    Friend WithEvents CkResvDate As System.Windows.Forms.CheckBox
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents RadButDBKeyReason As System.Windows.Forms.RadioButton
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents CkLiveKeySort As System.Windows.Forms.CheckBox
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents CkUserDisabled As System.Windows.Forms.CheckBox
    Friend WithEvents RadButInUse As System.Windows.Forms.RadioButton
    Friend WithEvents RadBtnInven As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' dtpRsvDateto and dtpRsvDateFrom are independent controls. Each keeps its own Value between
    ''' its MinDate and MaxDate, but neither is held on the same side of the other.
    ''' </summary>
    Friend WithEvents dtpRsvDateto As System.Windows.Forms.DateTimePicker
    Friend WithEvents RadLiveStatus As System.Windows.Forms.RadioButton
    Friend WithEvents GrpLiveKey As System.Windows.Forms.GroupBox
    Friend WithEvents RadRLiveKey As System.Windows.Forms.RadioButton
    Friend WithEvents dtRDeactive As System.Windows.Forms.DateTimePicker
    ''' <summary>
    ''' When a ComboBox's DropDownStyle is DropDown, the user can type text that is not in Items, so
    ''' Text can hold a value that matches no entry. DropDownList allows only listed entries.
    ''' </summary>
    Friend WithEvents CombRDeactiveEquel As System.Windows.Forms.ComboBox
    Friend WithEvents LbDeactive As System.Windows.Forms.Label
    Friend WithEvents CombRDept As System.Windows.Forms.ComboBox
    Friend WithEvents colhdDOW As System.Windows.Forms.ColumnHeader
    Friend WithEvents dtpRsvDateFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents LbUserDept As System.Windows.Forms.Label
    Friend WithEvents LbUserAccLevel As System.Windows.Forms.Label
    Friend WithEvents CkArchiveRpt As System.Windows.Forms.CheckBox
    Friend WithEvents ColRNoteStock As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColRTransKeyStock As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColRNoteKeyName As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColRNoteKeyNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColRTransKeyKeyName As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColRTransKeyKeyNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents RadBtnDBGrpUser As System.Windows.Forms.RadioButton
    Friend WithEvents LvwResvKey As System.Windows.Forms.ListView
    Friend WithEvents CkRTZs As System.Windows.Forms.CheckBox
    Friend WithEvents RadBtnDBUserDetail As System.Windows.Forms.RadioButton
    Friend WithEvents lbRevDateTo As System.Windows.Forms.Label
    Friend WithEvents RadBtnDBKey As System.Windows.Forms.RadioButton
    Friend WithEvents RadBtnDBKeyDetail As System.Windows.Forms.RadioButton
    Friend WithEvents RadBtnDBGrp As System.Windows.Forms.RadioButton
    Friend WithEvents RadBtnDBTZs As System.Windows.Forms.RadioButton
    Friend WithEvents GrpRDBUser As System.Windows.Forms.GroupBox
    Friend WithEvents CombRDBAccess As System.Windows.Forms.ComboBox
    Friend WithEvents ColumnHeader16 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader17 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents ColumnHeader24 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader25 As System.Windows.Forms.ColumnHeader
    Friend WithEvents LvwRptDBUser As System.Windows.Forms.ListView
    Friend WithEvents LbRevDateFrom As System.Windows.Forms.Label
    Friend WithEvents RadRNoteKey As System.Windows.Forms.RadioButton
    Friend WithEvents ckAllWorkOrder As System.Windows.Forms.CheckBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents RadRNoteUser As System.Windows.Forms.RadioButton
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents LvwNoteUser As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader26 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader27 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader28 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader29 As System.Windows.Forms.ColumnHeader
    ''' <summary>
    ''' Checked is False on a newly created CheckBox, so a box starts unticked until a property or
    ''' code sets it.
    ''' </summary>
    Friend WithEvents CkRevKey As System.Windows.Forms.CheckBox
#End Region

#Region " Public Event "

    ''' <summary>
    ''' RaiseEvent on either event with no subscribers does nothing and throws nothing, so a caller
    ''' that never handles Done gets no signal at all.
    ''' </summary>
    Public Event LiveKeyRequest As LiveKeyRequestEventHandler
    ''' <summary>
    ''' Handlers added for Done run synchronously on the thread that raises it, in the order they
    ''' were added. If one throws, the remaining handlers are skipped and the exception reaches the
    ''' code that called RaiseEvent.
    ''' </summary>
    Public Event Done As DoneEventHandler

#End Region

#Region " Private Data "

    ''' <summary>
    ''' Starts as Nothing, like the manager above.
    ''' </summary>
    Private rptPackPtr As ReportPackect

    ''' <summary>
    ''' Starts as Nothing; it has no items to read until it is assigned.
    ''' </summary>
    Private TimeZoneCollection As Collection
    ''' <summary>
    ''' KWFlavor holds the default of KeyProParams.KW_Flavor until it is assigned: zero for an enum
    ''' or other value type, or Nothing for a class.
    ''' </summary>
    Private KWFlavor As KeyProParams.KW_Flavor

    ''' <summary>
    ''' Starts as Nothing rather than an empty string; VB's = treats the two as equal, but calling a
    ''' String method on it throws.
    ''' </summary>
    Private RptLOGOnUser As String

    ''' <summary>
    ''' Both paths start as Nothing, so a test with = "" passes before either is set.
    ''' </summary>
    Private MainRptDBPath As String
    ''' <summary>
    ''' While ArchiveDBPath is Nothing, VB's Len returns 0 and Trim returns an empty string, but
    ''' calling ArchiveDBPath.Length or ArchiveDBPath.Trim() throws NullReferenceException.
    ''' </summary>
    Private ArchiveDBPath As String
    ''' <summary>
    ''' The three tables start as Nothing; reading Rows or Columns before they are assigned throws.
    ''' </summary>
    Private UserTable As DataTable
    ''' <summary>
    ''' DataTable is a reference type, so assigning KeyTable to another variable shares one table,
    ''' and rows added through either name appear in both.
    ''' </summary>
    Private KeyTable As DataTable
    Private GroupTable As DataTable
    ''' <summary>
    ''' Both flags start False.
    ''' </summary>
    Private LoadFlag As Boolean
    Private TestTimeFlag As Boolean

    ''' <summary>
    ''' The three sort indices start at 0.
    ''' </summary>
    Private UserSortI As Integer
    Private KeySortI As Integer
    Private GrpSortI As Integer
    ''' <summary>
    ''' Public field with no property behind it: any code can change it at any time, with no
    ''' validation and no change notification.
    ''' </summary>
    Public LiveStatusFlag As Boolean

    ''' <summary>
    ''' These WithEvents controls are declared among the private data, but they are Friend and their
    ''' Handles wiring works the same as for the controls above.
    ''' </summary>
    Friend WithEvents CkresvUser As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' A WithEvents field declared here has the same type and Handles wiring as one declared in the
    ''' designer region. The control appears on screen only once it is added to some Controls
    ''' collection.
    ''' </summary>
    Friend WithEvents ckAllNoteUser As System.Windows.Forms.CheckBox
    Friend WithEvents lvwRTZ As System.Windows.Forms.ListView
    Friend WithEvents LvwNoteKey As System.Windows.Forms.ListView
    Friend WithEvents ckAllNoteKeys As System.Windows.Forms.CheckBox
    Friend WithEvents lvwRGroups As System.Windows.Forms.ListView

    ''' <summary>
    ''' CheckState has three values, but the user can reach Indeterminate only when ThreeState is
    ''' True. When ThreeState is False, Checked alone gives the state.
    ''' </summary>
    Friend WithEvents CkRGrps As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' ColIndex, ColAlarmIndex and ColTransIndex are plain ColumnHeaders, and their declarations do
    ''' not tie any of them to a particular ListView.
    ''' </summary>
    Friend WithEvents ColIndex As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColAlarmIndex As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColTransIndex As System.Windows.Forms.ColumnHeader
    ''' <summary>
    ''' CkRKeyUser and CkRKeyKey are independent. Unlike radio buttons, checkboxes in one container
    ''' never clear each other, so both can be checked at the same time.
    ''' </summary>
    Friend WithEvents CkRKeyUser As System.Windows.Forms.CheckBox
    Friend WithEvents CkRKeyKey As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Starts False.
    ''' </summary>
    Private ChangFlag As Boolean
#End Region

End Class
