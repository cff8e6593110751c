Imports Microsoft.Win32
Imports System.Data.OleDb
Imports System.Net.Sockets
Imports KeyProParams
Imports MWSched
Imports ADOX
Imports JRO
Imports Microsoft.Office.Core
Imports Outlook
Imports Microsoft.Office.Interop


Partial Public Class frmMainDB
    Inherits System.Windows.Forms.Form

#Region " Class Members "
    ''' <summary>
    ''' The controls are Friend, so any code in the same assembly can reach them. WithEvents lets
    ''' methods bind to their events through Handles clauses.
    ''' </summary>
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    ''' <summary>
    ''' Despite its prefix, txtGrpNo is a ComboBox, so read the chosen value through its Text or
    ''' selected item rather than treating it as free text.
    ''' </summary>
    Friend WithEvents txtGrpNo As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' As a ComboBox, CombDBList has a SelectedIndex of -1 whenever no item is selected, so check
    ''' for that before indexing Items with it.
    ''' </summary>
    Friend WithEvents CombDBList As System.Windows.Forms.ComboBox
    Friend WithEvents BtnUpdateKR As System.Windows.Forms.Button
    ''' <summary>
    ''' A TextBox accepts up to 32767 characters by default, so any length limit on the stored name
    ''' has to come from MaxLength or from code.
    ''' </summary>
    Friend WithEvents txtTZName As System.Windows.Forms.TextBox
    ''' <summary>
    ''' A ColumnHeader's Index in its ListView's Columns matches the SubItems index of each row,
    ''' with SubItems(0) being the item's own Text. The order these fields are declared in plays no
    ''' part in that.
    ''' </summary>
    Friend WithEvents ColKeyPhone As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColKeyLName As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColKeyFName As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents SKR_Combo As System.Windows.Forms.ComboBox
    Friend WithEvents colUserID As System.Windows.Forms.ColumnHeader
    ''' <summary>
    ''' Setting Enabled to False on a GroupBox makes every control inside it behave as disabled,
    ''' whatever each child's own Enabled value, so one property can lock a whole editing area.
    ''' </summary>
    Friend WithEvents SKR_Gb As System.Windows.Forms.GroupBox
    Friend WithEvents txtKeyName As System.Windows.Forms.TextBox
    Friend WithEvents ColID As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    ''' <summary>
    ''' DBMainTab.SelectedIndex follows each page's position in TabPages, not the order the TabPage
    ''' fields are declared in, so reordering the pages changes which index selects which page.
    ''' </summary>
    Friend WithEvents DBMainTab As System.Windows.Forms.TabControl
    Friend WithEvents cmdGetDB As System.Windows.Forms.Button
    ''' <summary>
    ''' In Details view a ListView shows one column per ColumnHeader. A row with fewer SubItems than
    ''' there are columns shows blank cells for the missing ones rather than failing.
    ''' </summary>
    Friend WithEvents LvwKeys As System.Windows.Forms.ListView
    ''' <summary>
    ''' If AllowColumnReorder lets the user drag columns, only DisplayIndex changes. Index, and so
    ''' the SubItems position that code reads, stays the same.
    ''' </summary>
    Friend WithEvents colKeyNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents colKeyName As System.Windows.Forms.ColumnHeader
    Friend WithEvents CmdAdd As System.Windows.Forms.Button
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents lvwGroups As System.Windows.Forms.ListView
    Friend WithEvents colGroupNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents colGroupName As System.Windows.Forms.ColumnHeader
    Friend WithEvents GrpBoxGrp As System.Windows.Forms.GroupBox
    Friend WithEvents lbGroup As System.Windows.Forms.Label
    Friend WithEvents lvwKeyList As System.Windows.Forms.ListView
    Friend WithEvents colGrpKeyNo As System.Windows.Forms.ColumnHeader
    ''' <summary>
    ''' LvwAuthrization must be written exactly as spelled here in Handles clauses and in searches
    ''' for its uses.
    ''' </summary>
    Friend WithEvents LvwAuthrization As System.Windows.Forms.ListView
    Friend WithEvents colGrpKeyName As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvwAvKeys As System.Windows.Forms.ListView
    Friend WithEvents Label5 As System.Windows.Forms.Label
    ''' <summary>
    ''' DateTimePicker.Value always carries both a date and a time of day, whatever the display
    ''' Format. Compare only the Date part when the time should not count.
    ''' </summary>
    Friend WithEvents DTEnd As System.Windows.Forms.DateTimePicker
    ''' <summary>
    ''' The two pickers are not linked. Each has its own MinDate and MaxDate, so nothing keeps
    ''' DTStart at or before DTEnd unless code checks it or sets one picker's limits from the other.
    ''' </summary>
    Friend WithEvents DTStart As System.Windows.Forms.DateTimePicker

    Friend WithEvents LbRNoResv As System.Windows.Forms.Label
    Friend WithEvents GrpNoReservation As System.Windows.Forms.GroupBox
    Friend WithEvents ColResvH7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents LbRStartDate As System.Windows.Forms.Label
    Friend WithEvents LbREndDate As System.Windows.Forms.Label
    ''' <summary>
    ''' Setting Value outside MinDate and MaxDate throws ArgumentOutOfRangeException, so assign
    ''' dates loaded from stored records only after checking they fall within the picker's range.
    ''' </summary>
    Friend WithEvents dtReservEnd As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents dtReservStart As System.Windows.Forms.DateTimePicker
    Friend WithEvents LbResvCount As System.Windows.Forms.Label
    Friend WithEvents LbRUserselect As System.Windows.Forms.Label
    Friend WithEvents CombRUser1 As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents LbRKeyselect As System.Windows.Forms.Label
    Friend WithEvents CombRKey1 As System.Windows.Forms.ComboBox
    Friend WithEvents grpBoxRUser As System.Windows.Forms.GroupBox
    Friend WithEvents lbReservation1 As System.Windows.Forms.Label
    Friend WithEvents CombRKey As System.Windows.Forms.ComboBox
    Friend WithEvents lbReservation2 As System.Windows.Forms.Label
    Friend WithEvents CombRUser As System.Windows.Forms.ComboBox
    Friend WithEvents GrpBoxRKey As System.Windows.Forms.GroupBox
    Friend WithEvents LbR4 As System.Windows.Forms.Label
    Friend WithEvents LbGrpFlag As System.Windows.Forms.Label
    ''' <summary>
    ''' CheckedChanged fires whenever Checked changes, including when code sets it, so a
    ''' Handles-bound handler on CkRSelect also runs while code fills the form.
    ''' </summary>
    Friend WithEvents CkRSelect As System.Windows.Forms.CheckBox
    Friend WithEvents colAvKeyNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents LbRIn As System.Windows.Forms.Label
    Friend WithEvents LbROut As System.Windows.Forms.Label
    ''' <summary>
    ''' Two values from different pickers can differ in their date part even when their clock times
    ''' match, so compare TimeOfDay when only the time counts.
    ''' </summary>
    Friend WithEvents TimeInPicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents TimeOutPicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents lbreservation7 As System.Windows.Forms.Label
    Friend WithEvents ColResvH2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColResvH6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColResvH5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColResvH4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColResvH3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColResvH1 As System.Windows.Forms.ColumnHeader
    ''' <summary>
    ''' The ColResvH fields are declared out of order, but their column positions come from the
    ''' order they are added to this ListView's Columns, which also fixes each SubItems index.
    ''' </summary>
    Friend WithEvents LvwReservations As System.Windows.Forms.ListView
    Friend WithEvents ButRSave As System.Windows.Forms.Button
    Friend WithEvents ButRNew As System.Windows.Forms.Button
    Friend WithEvents ButRDel As System.Windows.Forms.Button
    Friend WithEvents ButRCancel As System.Windows.Forms.Button
    Friend WithEvents LbR1 As System.Windows.Forms.Label
    Friend WithEvents LbR2 As System.Windows.Forms.Label
    Friend WithEvents lbR5 As System.Windows.Forms.Label
    ''' <summary>
    ''' SelectedIndexChanged is raised once per item whose selection changes. Switching from one row
    ''' to another can therefore raise it twice, once while SelectedItems is empty.
    ''' </summary>
    Friend WithEvents lvwUser As System.Windows.Forms.ListView
    Friend WithEvents LbR3 As System.Windows.Forms.Label
    Friend WithEvents LbRKey As System.Windows.Forms.Label
    Friend WithEvents lbRUser As System.Windows.Forms.Label
    Friend WithEvents lbR6 As System.Windows.Forms.Label
    Friend WithEvents colAvKeyName As System.Windows.Forms.ColumnHeader
    Friend WithEvents lbRResv As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ColDeptID As System.Windows.Forms.ColumnHeader
    Friend WithEvents lbtzName As System.Windows.Forms.Label
    Friend WithEvents colEnd As System.Windows.Forms.ColumnHeader
    Friend WithEvents grpReservation As System.Windows.Forms.GroupBox
    Friend WithEvents ButKeyAuthNew As System.Windows.Forms.Button
    Friend WithEvents colStart As System.Windows.Forms.ColumnHeader
    Friend WithEvents colInstant As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lbreservation4 As System.Windows.Forms.Label
    Friend WithEvents LbKeyNo As System.Windows.Forms.Label
    ''' <summary>
    ''' Despite its prefix, txtKeyNo is a Label, not a TextBox, so the user cannot type a key number
    ''' here; only code sets its Text.
    ''' </summary>
    Friend WithEvents txtKeyNo As System.Windows.Forms.Label
    Friend WithEvents lbKeyRing As System.Windows.Forms.Label
    Friend WithEvents txtKeyRing As System.Windows.Forms.TextBox
    Friend WithEvents LbReservation3 As System.Windows.Forms.Label
    ''' <summary>
    ''' A Button raises Click for a mouse press, for Enter or Space while it has focus, and for
    ''' PerformClick, so code bound to cmdRight runs the same way whichever of these triggers it.
    ''' </summary>
    Friend WithEvents cmdRight As System.Windows.Forms.Button
    Friend WithEvents CmdLeft As System.Windows.Forms.Button
    Friend WithEvents txtGrpName As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Hiding a TabPage through Visible or Hide does not take its tab off the strip. A page
    ''' disappears only when it is removed from its TabControl's TabPages.
    ''' </summary>
    Friend WithEvents tbgUsers As System.Windows.Forms.TabPage
    Friend WithEvents tbgReservation As System.Windows.Forms.TabPage
    ''' <summary>
    ''' TimeLimitFrame is a Label, so it only shows text and takes no input.
    ''' </summary>
    Friend WithEvents TimeLimitFrame As System.Windows.Forms.Label
    Friend WithEvents DTLimit As System.Windows.Forms.DateTimePicker
    Friend WithEvents tbgKeys As System.Windows.Forms.TabPage
    Friend WithEvents tbgGroups As System.Windows.Forms.TabPage
    Friend WithEvents tbgTZs As System.Windows.Forms.TabPage
    Friend WithEvents grpBoxTZ As System.Windows.Forms.GroupBox
    Friend WithEvents ColGRT As System.Windows.Forms.ColumnHeader
    ''' <summary>
    ''' CombGrpReleaseType.Text can hold typed text unless DropDownStyle is DropDownList, so reading
    ''' the choice through SelectedIndex or SelectedItem avoids values that match no item.
    ''' </summary>
    Friend WithEvents CombGrpReleaseType As System.Windows.Forms.ComboBox
    Friend WithEvents lvwTZs As System.Windows.Forms.ListView
    Friend WithEvents colTZNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents colTZName As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColStarH As System.Windows.Forms.ColumnHeader
    Friend WithEvents colEndH As System.Windows.Forms.ColumnHeader
    Friend WithEvents colTDNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents colTDName As System.Windows.Forms.ColumnHeader
    Friend WithEvents colTD As System.Windows.Forms.ColumnHeader
    ''' <summary>
    ''' MenuItem and MainMenu are the older WinForms menu types. Each MenuItem raises Click, which
    ''' is where Handles-bound code for these entries runs.
    ''' </summary>
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents ButReasonDelete As System.Windows.Forms.Button
    Friend WithEvents ButReasonUpdate As System.Windows.Forms.Button
    Friend WithEvents ButReasonAdd As System.Windows.Forms.Button
    Friend WithEvents txtreason As System.Windows.Forms.TextBox
    Friend WithEvents LbreasonNo As System.Windows.Forms.Label
    ''' <summary>
    ''' Clearing or refilling a ComboBox's Items can reset SelectedIndex and raise
    ''' SelectedIndexChanged, so handlers bound to CmbReasonNo may run while its list is being
    ''' rebuilt.
    ''' </summary>
    Friend WithEvents CmbReasonNo As System.Windows.Forms.ComboBox
    Friend WithEvents GrpKeyReason As System.Windows.Forms.GroupBox
    Friend WithEvents ColReason As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColReasonID As System.Windows.Forms.ColumnHeader
    Friend WithEvents LvwReason As System.Windows.Forms.ListView
    Friend WithEvents tbgNotes As System.Windows.Forms.TabPage
    Friend WithEvents colOneTime As System.Windows.Forms.ColumnHeader
    Friend WithEvents colEmerRelease As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColKeyNoteFlag As System.Windows.Forms.ColumnHeader
    Friend WithEvents KeyNote_Cb As System.Windows.Forms.CheckBox
    Friend WithEvents colBioAcc As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents LbTZ As System.Windows.Forms.Label
    Friend WithEvents colCardAcc As System.Windows.Forms.ColumnHeader
    Friend WithEvents colSingleFlag As System.Windows.Forms.ColumnHeader
    Friend WithEvents txtKeyAuthFName As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents colRestFlag As System.Windows.Forms.ColumnHeader
    Friend WithEvents ButKeyAuthSave As System.Windows.Forms.Button
    ''' <summary>
    ''' ListView rows keep their own copy of the text in their SubItems. After the data behind a row
    ''' changes, that row must be rewritten or the list reloaded before it shows the new values.
    ''' </summary>
    Friend WithEvents lvwTDs As System.Windows.Forms.ListView
    Friend WithEvents colModType As System.Windows.Forms.ColumnHeader
    Friend WithEvents ckTD As System.Windows.Forms.CheckBox
    Friend WithEvents BtnKeyUpdate As System.Windows.Forms.Button
    Friend WithEvents lbEndTime As System.Windows.Forms.Label
    Friend WithEvents lbStartTime As System.Windows.Forms.Label
    ''' <summary>
    ''' NumericUpDown.Value is a Decimal, so convert it explicitly before storing it in an Integer
    ''' field or record.
    ''' </summary>
    Friend WithEvents UpDwHour As System.Windows.Forms.NumericUpDown
    ''' <summary>
    ''' Assigning a Value outside Minimum and Maximum throws ArgumentOutOfRangeException, so clamp
    ''' stored values into range before setting UpDwHour or UpDwMin.
    ''' </summary>
    Friend WithEvents UpDwMin As System.Windows.Forms.NumericUpDown
    Friend WithEvents colTZCRC As System.Windows.Forms.ColumnHeader
    Friend WithEvents txtKeyAuthLName As System.Windows.Forms.TextBox
    Friend WithEvents colTZCkSum As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColTDCRC As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColTDCkSum As System.Windows.Forms.ColumnHeader
    Friend WithEvents cmdSendDB As System.Windows.Forms.Button
    Friend WithEvents ButKeyAuthDelete As System.Windows.Forms.Button
    Friend WithEvents colAccLevel As System.Windows.Forms.ColumnHeader
    Friend WithEvents CmdSyncDB As System.Windows.Forms.Button
    Friend WithEvents GrpBoxKeyEditor As System.Windows.Forms.GroupBox
    Friend WithEvents CmdGrpSave As System.Windows.Forms.Button
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents cmdGrpNew As System.Windows.Forms.Button
    Friend WithEvents cmdGrpDelete As System.Windows.Forms.Button
    Friend WithEvents txtKeyAuthPhone As System.Windows.Forms.TextBox
    Friend WithEvents CmdTZNew As System.Windows.Forms.Button
    Friend WithEvents cmdTZSave As System.Windows.Forms.Button
    Friend WithEvents CmdTZDel As System.Windows.Forms.Button
    Friend WithEvents CmdCancel As System.Windows.Forms.Button
    Friend WithEvents BtnKeyCancel As System.Windows.Forms.Button
    Friend WithEvents BtnGrpCancel As System.Windows.Forms.Button
    Friend WithEvents ColPCBioFlag As System.Windows.Forms.ColumnHeader
    ''' <summary>
    ''' The menu items appear only if MainMenu1 is assigned to the form's Menu property. A MainMenu
    ''' that is built but never assigned stays hidden.
    ''' </summary>
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents ColUserLName As System.Windows.Forms.ColumnHeader
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents colAcc As System.Windows.Forms.ColumnHeader
    ''' <summary>
    ''' ImageIndex values on ListView items or TreeView nodes point into an ImageList by position,
    ''' so inserting or removing an image in DBImageList shifts every later index.
    ''' </summary>
    Friend WithEvents DBImageList As System.Windows.Forms.ImageList
    Friend WithEvents LbID As System.Windows.Forms.Label
    Friend WithEvents colSKR As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    ''' <summary>
    ''' KeyInfo_TabCtrl is a second TabControl with its own SelectedIndex and TabPages, independent
    ''' of DBMainTab's selection.
    ''' </summary>
    Friend WithEvents KeyInfo_TabCtrl As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents SKR_Cb As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Radio buttons that share a parent container uncheck each other, so at most one of them is
    ''' checked within that container.
    ''' </summary>
    Friend WithEvents Trip_rad As System.Windows.Forms.RadioButton
    Friend WithEvents colKeyAddition As System.Windows.Forms.ColumnHeader
    Friend WithEvents Dual_rad As System.Windows.Forms.RadioButton
    Friend WithEvents Single_rad As System.Windows.Forms.RadioButton
    Friend WithEvents colUserFName As System.Windows.Forms.ColumnHeader
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents GrpKeySecondInfo As System.Windows.Forms.GroupBox
    Friend WithEvents BtnKRSave As System.Windows.Forms.Button
    Friend WithEvents txtKRKeyName As System.Windows.Forms.TextBox
    Friend WithEvents BtnAddKRKey As System.Windows.Forms.Button
    Friend WithEvents BtnRemoveKRKey As System.Windows.Forms.Button
    Friend WithEvents trwKeyRing As System.Windows.Forms.TreeView
    ''' <summary>
    ''' TextBox.Text returns whatever characters were typed, so convert txtStockNo's text with a
    ''' parsing method that reports failure rather than one that throws on letters.
    ''' </summary>
    Friend WithEvents txtStockNo As System.Windows.Forms.TextBox

    Friend WithEvents LBKeyName As System.Windows.Forms.Label
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents MenuDBBackup As System.Windows.Forms.MenuItem
    Friend WithEvents SyncAllCB As System.Windows.Forms.CheckBox
    Friend WithEvents MenuImport As System.Windows.Forms.MenuItem
    Friend WithEvents MenuDBRestore As System.Windows.Forms.MenuItem
    Friend WithEvents MenuDBArchive As System.Windows.Forms.MenuItem
    Friend WithEvents cobTZNo As System.Windows.Forms.ComboBox
    Friend WithEvents MenuBioRestore As System.Windows.Forms.MenuItem
    Friend WithEvents ColTZDuration As System.Windows.Forms.ColumnHeader
    ''' <summary>
    ''' Once assigned, this container owns the non-control components added to it, and disposing it
    ''' disposes each of them. It stays Nothing until then.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    Private oDBMgrPtr As KW_DB_Mgr

    ''' <summary>
    ''' A DataTable holds its rows in memory only. Adding, editing or deleting rows in ReasonTable
    ''' changes nothing in a database until an adapter or command writes them back.
    ''' </summary>
    Private ReasonTable As DataTable
    ''' <summary>
    ''' Assigning one of these record fields to another variable copies the record if its type is a
    ''' Structure but shares it if it is a Class. That decides whether editing the copy also changes
    ''' the field.
    ''' </summary>
    Private TZPack As DB_TZ_Record
    Private GrpPack As DB_Group_Record
    Private KeyPack As DB_Key_Record

    Private oFP_Mgr As CFP_Mgr

    ''' <summary>
    ''' KWFlavor's type is written with its namespace even though KeyProParams is also imported;
    ''' both forms name the same type.
    ''' </summary>
    Private KWFlavor As KeyProParams.KW_Flavor

    ''' <summary>
    ''' Both flags start False, the Boolean default, until code sets them.
    ''' </summary>
    Private NewTZFlag As Boolean
    Private NewGrpFlag As Boolean

    ''' <summary>
    ''' GUIDBName and mDBPath start as Nothing. With the = operator, Nothing compares equal to an
    ''' empty string, but a member call such as Length on Nothing fails.
    ''' </summary>
    Private GUIDBName As String
    Private RootNode As TreeNode

    ''' <summary>
    ''' At class level, Dim declares a Private field, the same access as the Private fields around
    ''' it.
    ''' </summary>
    Dim mActiveKW As String
    Private mDBPath As String

    ''' <summary>
    ''' These Dim fields are Private strings and start as Nothing, not as empty strings, until code
    ''' assigns them.
    ''' </summary>
    Dim YesString As String
    Dim NoString As String
    Dim SKRstring1 As String
    Dim SKRstring2 As String
    Dim SKRstring3 As String
    Dim SKRstring4 As String
    Dim SKRstring5 As String
    Dim KeySingle As String
    Dim KeyDuel As String
    Dim KeyTriple As String

    ' Sort Table rows
    Private UserRowN As Integer
    ''' <summary>
    ''' Like UserRowN above, these Integer fields start at 0 until code assigns them.
    ''' </summary>
    Private KeyRowN As Integer
    Private GrpRowN As Integer
    Private TZRowN As Integer
    Private TDRowN As Integer

    ''' <summary>
    ''' NewNoteFlag and ChangeFlag are Private Booleans that start False until code sets them.
    ''' </summary>
    Dim NewNoteFlag As Boolean
    Dim ChangeFlag As Boolean

    ''' <summary>
    ''' A Visual Basic Collection indexes from 1, not 0. This field stays Nothing until an instance
    ''' is assigned, so create it before the first Add or lookup.
    ''' </summary>
    Dim KeyResvCollection As Collection

    ''' <summary>
    ''' UserSelectFlag is likewise a Private Boolean that starts False.
    ''' </summary>
    Dim UserSelectFlag As Boolean

#End Region

End Class
