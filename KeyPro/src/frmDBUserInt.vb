' Declares the controls, events and private state of a Windows Forms form that edits one user
' record, with tabs for personal info, access restrictions, card data and biometric access.
' Controls are declared WithEvents so that handler methods can bind to them with Handles clauses.
' The constructor calls InitializeComponent before anything else, and the form starts with
' mFirstLoad_Flag set True. Listeners learn of the form's progress through the public events done,
' NextNewUserID and AfterUserSave. Dispose releases the designer's component container and then
' the base form.
Option Strict Off
Option Explicit On
Imports System.Xml.Serialization
Imports System.Data.OleDb

Partial Public Class frmDBUserInt
        Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Each control field is declared WithEvents. Assigning a new object to one of these fields
    ''' detaches the Handles-bound handlers from the old object and attaches them to the new one.
    ''' </summary>
    Friend WithEvents ckEmerg As System.Windows.Forms.CheckBox
    Friend WithEvents ckOneTime As System.Windows.Forms.CheckBox
    Friend WithEvents BtnInfoDel As System.Windows.Forms.Button
    Friend WithEvents txt5 As System.Windows.Forms.TextBox
    Friend WithEvents txt1 As System.Windows.Forms.TextBox
    Friend WithEvents ckRest As System.Windows.Forms.CheckBox
    Friend WithEvents txtDeptID As System.Windows.Forms.ComboBox
    Friend WithEvents MultipleKW_UpdateCb As System.Windows.Forms.CheckBox
    Friend WithEvents txt2 As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents ckCardAcc As System.Windows.Forms.CheckBox
    Friend WithEvents ckBioAcc As System.Windows.Forms.CheckBox
    Friend WithEvents txt3 As System.Windows.Forms.TextBox
    Friend WithEvents tbBioInfo As System.Windows.Forms.TabPage
    Friend WithEvents Edit_UserBioCmd As System.Windows.Forms.Button
    ''' <summary>
    ''' RaiseEvent on this event does nothing if no listener has attached a handler, so the form can
    ''' raise it without checking for subscribers.
    ''' </summary>
    Public Event done As doneEventHandler
    Friend WithEvents ckPCBioAcc As System.Windows.Forms.CheckBox
    Friend WithEvents CkMultiKey As System.Windows.Forms.CheckBox
    Friend WithEvents txt4 As System.Windows.Forms.TextBox
    Friend WithEvents LbRest As System.Windows.Forms.Label
    Friend WithEvents LbRestno As System.Windows.Forms.Label
    Friend WithEvents CkKeyPaddisable As System.Windows.Forms.CheckBox
    Friend WithEvents CkUserdisable As System.Windows.Forms.CheckBox
    Friend WithEvents MultiKey_Combo As System.Windows.Forms.ComboBox
    Friend WithEvents txt6 As System.Windows.Forms.TextBox
    Friend WithEvents tbCardInfo As System.Windows.Forms.TabPage
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents CardInfoUpdate_cmd As System.Windows.Forms.Button
    Friend WithEvents txt7 As System.Windows.Forms.TextBox
    Friend WithEvents CardID_txt As System.Windows.Forms.TextBox
    Friend WithEvents FC_txt As System.Windows.Forms.TextBox
    Friend WithEvents CardImport_GB As System.Windows.Forms.GroupBox
    Friend WithEvents txt8 As System.Windows.Forms.TextBox
    Friend WithEvents CardID_lbl As System.Windows.Forms.Label
    Friend WithEvents SixtyFourBit_GB As System.Windows.Forms.GroupBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents CD_7 As System.Windows.Forms.TextBox
    Friend WithEvents CD_6 As System.Windows.Forms.TextBox
    Friend WithEvents CD_5 As System.Windows.Forms.TextBox
    Friend WithEvents CD_4 As System.Windows.Forms.TextBox
    Friend WithEvents CD_3 As System.Windows.Forms.TextBox
    Friend WithEvents CD_2 As System.Windows.Forms.TextBox
    Friend WithEvents txt9 As System.Windows.Forms.TextBox
    Friend WithEvents CD_1 As System.Windows.Forms.TextBox
    Friend WithEvents CD_0 As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    ''' <summary>
    ''' Like done, this event is only delivered to listeners that have attached a handler before it
    ''' is raised.
    ''' </summary>
    Public Event NextNewUserID As NextNewUserIDEventHandler
    Public Event AfterUserSave As AfterUserSaveEventHandler
    ''' <summary>
    ''' The New initializer runs after MyBase.New and before the rest of the constructor, so
    ''' UserRecord already holds an object when the constructor body starts. Because the field is
    ''' Public, outside code can still replace it.
    ''' </summary>
    Public UserRecord As New DB_User_Record
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    ''' <summary>
    ''' The type is nested inside KW_DB_Mgr, so its values are read and compared through that
    ''' class's name.
    ''' </summary>
    Private saveType As KW_DB_Mgr.DBModType
    Private oUserDBMgr As KW_DB_Mgr
    Private RestNodeP As DB_RestNode_Record
    Private mDBPath As String
    Private oFP_Mgr As CFP_Mgr
    ''' <summary>
    ''' Each form instance gets its own CardInfo object here; instances never share it.
    ''' </summary>
    Private oCardInfo As New CardInfo
    Private mActiveKW As String
    Private mKWSN As String
    ''' <summary>
    ''' This field starts as Nothing. Its Handles-bound handlers only begin receiving events once a
    ''' selector object is assigned to it.
    ''' </summary>
    Private WithEvents MultipleKWSelector As frmMultipleKWSelector
    Private mBioAccessFlag As Boolean
    Private YesString As String
    Private NoString As String
    ''' <summary>
    ''' A Boolean field defaults to False until code sets it.
    ''' </summary>
    Private mRestChangeFlag As Boolean
    Friend WithEvents txtUserID As System.Windows.Forms.TextBox
    Friend WithEvents txtFName As System.Windows.Forms.TextBox
    Friend WithEvents txt10 As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtLastName As System.Windows.Forms.TextBox
    Friend WithEvents txtPIN As System.Windows.Forms.TextBox
    Friend WithEvents CmbUserLevel As System.Windows.Forms.ComboBox
    Friend WithEvents lvwRest As System.Windows.Forms.ListView
    Friend WithEvents colKeyGrpNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents colEnableFlag As System.Windows.Forms.ColumnHeader
    Friend WithEvents CoTZno As System.Windows.Forms.ColumnHeader
    Friend WithEvents tbRest As System.Windows.Forms.TabPage
    Friend WithEvents tbinfo As System.Windows.Forms.TabPage
    Friend WithEvents lbComment As System.Windows.Forms.Label
    Friend WithEvents txtComment As System.Windows.Forms.TextBox
    Friend WithEvents CmdUpdate As System.Windows.Forms.Button
    Friend WithEvents lbField1 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents ckstartTime As System.Windows.Forms.CheckBox
    Friend WithEvents GrpBoxStart As System.Windows.Forms.GroupBox
    Friend WithEvents DTStart As System.Windows.Forms.DateTimePicker
    Friend WithEvents DTEnd As System.Windows.Forms.DateTimePicker
    Friend WithEvents GrpBoxGrpKey As System.Windows.Forms.GroupBox
    Friend WithEvents CombTZ As System.Windows.Forms.ComboBox
    Friend WithEvents LvwGrpKey As System.Windows.Forms.ListView
    Friend WithEvents colKeyGrpNumber As System.Windows.Forms.ColumnHeader
    Friend WithEvents colKeyGrpName As System.Windows.Forms.ColumnHeader
    Friend WithEvents CmdRestRemove As System.Windows.Forms.Button
    Friend WithEvents CmdRestAdd As System.Windows.Forms.Button
    Friend WithEvents lbKeyGrpList As System.Windows.Forms.Label
    Friend WithEvents lbField2 As System.Windows.Forms.Label
    Friend WithEvents GrpRestFlag As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents KeyRestFlag As System.Windows.Forms.RadioButton
    Friend WithEvents Dow3 As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Dow0 As System.Windows.Forms.CheckBox
    Friend WithEvents Dow1 As System.Windows.Forms.CheckBox
    Friend WithEvents Dow2 As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Dow4 As System.Windows.Forms.CheckBox
    Friend WithEvents ckInstant As System.Windows.Forms.CheckBox
    Friend WithEvents Dow5 As System.Windows.Forms.CheckBox
    Friend WithEvents lbField3 As System.Windows.Forms.Label
    Friend WithEvents Dow6 As System.Windows.Forms.CheckBox
    Friend WithEvents colName As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents colDOWS As System.Windows.Forms.ColumnHeader
    Friend WithEvents colDow As System.Windows.Forms.ColumnHeader
    Friend WithEvents BtnDel As System.Windows.Forms.Button
    Friend WithEvents UserTab As System.Windows.Forms.TabControl
    Friend WithEvents BtnInfoUpdate As System.Windows.Forms.Button
    Friend WithEvents lbField10 As System.Windows.Forms.Label
    Friend WithEvents lbField9 As System.Windows.Forms.Label
    Friend WithEvents lbField8 As System.Windows.Forms.Label
    Friend WithEvents FC_lbl As System.Windows.Forms.Label
    Friend WithEvents lbField4 As System.Windows.Forms.Label
    Friend WithEvents lbField7 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents lbField6 As System.Windows.Forms.Label
    Friend WithEvents lbField5 As System.Windows.Forms.Label
    Friend WithEvents CardTypeCombo As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' VB array bounds give the upper index, so this array has 101 slots (indices 0 to 100), and
    ''' every slot starts empty.
    ''' </summary>
    Private mCardType_ListBoxColl(100) As GenericListObj
    ''' <summary>
    ''' Starts False by default. The constructor sets it True for every new form instance, and the
    ''' constructor shown here is the only place it is assigned.
    ''' </summary>
    Private mFirstLoad_Flag As Boolean
#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' The control fields are declared without New, so they remain Nothing until assigned. Any code
    ''' that touches a control must therefore come after the InitializeComponent call.
    ''' </summary>
    Public Sub New()
        ' The base Form constructor must run first so that the form object is fully set up before
        ' its controls are built and added.
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        '' Add any initialization after the InitializeComponent() call
        Dim oCard_type As New GenericListObj
        ' Set last, after InitializeComponent, so the flag is True once the form and its controls
        ' exist.
        mFirstLoad_Flag = True
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposing is True only when Dispose is called from code, not from the finalizer. Only in
        ' that case should other managed objects be released.
        If disposing Then
            ' components can be Nothing when the form holds no designer components that need a
            ' container, so it is checked before use.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' Always runs, whatever the value of disposing, so the base form can release its own
        ' resources and its child controls.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
#End Region
End Class
