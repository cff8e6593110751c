''' <summary>
''' Lets the user pick a KW unit and ask for a maintenance or report action on it, but carries out
''' none of those actions itself: each button raises ReqKWFunctStart with a request code and the
''' unit name, and closing raises Done. Init must run first; it stores the chosen unit, fills the
''' selector from the configuration manager, enables buttons by the user's rights, then shows the
''' form, which triggers Load and the localized captions. ActiveKW is the shared state: Init and
''' selector changes write it, and every button handler reads it at click time.
''' </summary>
Public Class frmKW_Functions

    ''' <summary>
    ''' Listeners do the real work; the KW name sent is whatever ActiveKW holds when the button is
    ''' clicked, not when the form opened.
    ''' </summary>
    Public Event ReqKWFunctStart(ByVal FunctionType As frmKW_FunctionsReq, ByVal KW As String)
    ''' <summary>
    ''' Raised from the Closing handler, so listeners hear it as closing begins, before the form is
    ''' gone.
    ''' </summary>
    Public Event Done()

    ''' <summary>
    ''' Controls exist only after InitializeComponent, so Init, setSecurityLevel and Globalize
    ''' depend on construction having finished.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ' ============================================================================================================
    '  The following code provides KeyWatcher Functional 
    '       I      I      I        
    '       I      I      I--------------->>>  Report and System maintenance capability for KW Units
    '  THIS IS THE PLACE
    ' ============================================================================================================
    Private ActiveKW As String

#Region " Init Code "
    '.====================================================================================
    '|  Name:  Init()
    '|  Type:  Subroutine
    '|  Date:  JAN 2003
    '|
    '|  Description:
    ' *---------------
    '| Init the KW Function Screen 
    '|
    '|
    '| Parameter Definitions:
    ' ------------------------
    '|  none:
    '|
    '| Code Modification History:
    ' ----------------------------
    '| Date      Reason
    '| 20040907  changed parameter from labo security to KP_UserSecurityCP
    '|
    '.====================================================================================
    Public Sub Init(ByVal ActiveSelectedKW As String, ByVal oS As KP_SecurityMgr.KP_UserSecurityCP)
        '
        ActiveKW = ActiveSelectedKW
        '
        InitKW_PullDownCombo(ActiveSelectedKW)
        '
        setSecurityLevel(oS)
        '
        Me.Show()
    End Sub

    ''' <summary>
    ''' Items are appended without clearing the list first, so calling this a second time on the
    ''' same form would list every unit twice.
    ''' </summary>
    Public Sub InitKW_PullDownCombo(ByVal ActiveSelectedKW As String)
        Dim i As Int32
        ' A fresh configuration manager is built and initialized on each call; its unit count and
        ' list are only read after CM.Init().
        Dim CM As New KeyPro_ConfigMgr
        '
        CM.Init()
        'Build KW Name List
        For i = 0 To CM.mTotalKWCount - 1
            ' Reads mKW_List from index 0 up to mTotalKWCount - 1; with a count of 0 the loop body
            ' never runs and the selector is left empty.
            KWSelector_Combo.Items.Add(CM.mKW_List(i))
        Next
        ' ActiveKW was already set by Init, so the active unit does not depend on this assignment
        ' raising SelectedIndexChanged.
        KWSelector_Combo.Text = ActiveSelectedKW
        '
    End Sub

    ' ***************************************************************************************
    '                       EVENT HANDLERS
    ' ***************************************************************************************

#End Region

#Region " VB7 "
    ''' <summary>
    ''' The handler never sets e.Cancel, so it does not stop the close.
    ''' </summary>
    Private Sub frmKW_Functions_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        RaiseEvent Done()
    End Sub
    Private Sub RemoveKeyCmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveKeyCmd.Click
        RaiseEvent ReqKWFunctStart(frmKW_FunctionsReq.REMOVE_KEY, ActiveKW)
    End Sub

    ''' <summary>
    ''' The Notes checkbox picks between two codes: checked sends RETURN_KEY_W_NOTES (15), unchecked
    ''' sends RETURN_KEY (6), with the same unit name either way.
    ''' </summary>
    Private Sub ReturnKeyCmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReturnKeyCmd.Click
        If Notes_CB.Checked = True Then
            RaiseEvent ReqKWFunctStart(frmKW_FunctionsReq.RETURN_KEY_W_NOTES, ActiveKW)
        Else
            RaiseEvent ReqKWFunctStart(frmKW_FunctionsReq.RETURN_KEY, ActiveKW)
        End If
    End Sub

    ''' <summary>
    ''' Only a change of selected index updates ActiveKW; the name is read from the combo text after
    ''' the change.
    ''' </summary>
    Private Sub KWSelector_Combo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KWSelector_Combo.SelectedIndexChanged
        ActiveKW = KWSelector_Combo.Text
    End Sub

    Private Sub AlmCmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AlmCmd.Click
        RaiseEvent ReqKWFunctStart(frmKW_FunctionsReq.ALARM, ActiveKW)
    End Sub

    Private Sub IndentifyCmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IndentifyCmd.Click
        RaiseEvent ReqKWFunctStart(frmKW_FunctionsReq.IDENTIFY, ActiveKW)
    End Sub

    Private Sub KWSetupCmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KWSetupCmd.Click
        RaiseEvent ReqKWFunctStart(frmKW_FunctionsReq.SETUP, ActiveKW)
    End Sub

    Private Sub RemoveGrpCmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveGrpCmd.Click
        RaiseEvent ReqKWFunctStart(frmKW_FunctionsReq.REMOVE_GROUP, ActiveKW)
    End Sub

    ''' <summary>
    ''' This button is not touched by setSecurityLevel, so its enabled state stays as set elsewhere
    ''' whatever the user's rights.
    ''' </summary>
    Private Sub Rel_Loc_Cmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rel_Loc_Cmd.Click
        RaiseEvent ReqKWFunctStart(frmKW_FunctionsReq.RELEASE_LOCATION, ActiveKW)
    End Sub

#End Region

#Region " Set Security Level "
    '.====================================================================================
    '|  Name:  setSecurityLevel
    '|  Type:  Subroutine - Private
    '|  Date: 20040907
    '|
    '|  Description:
    ' *---------------
    ' Sets access privileges based on user level
    '|
    '| Parameter Definitions:
    ' ------------------------
    ' ioS: Reference to the User login Class
    '.====================================================================================
    Private Sub setSecurityLevel(ByVal ioS As KP_SecurityMgr.KP_UserSecurityCP)
        ' With no security object, all six managed buttons are enabled.
        If ioS Is Nothing Then
            RemoveGrpCmd.Enabled = True
            RemoveKeyCmd.Enabled = True
            ReturnKeyCmd.Enabled = True
            IndentifyCmd.Enabled = True
            AlmCmd.Enabled = True
            KWSetupCmd.Enabled = True
        Else
            'Windw 5 main window, kw function buttons ()
            RemoveGrpCmd.Enabled = ioS.GetOptionAvailbility(KP_SecurityMgr.KP_UserSecurityCP.MainTabDefinition.KW_Functions_Window, KP_SecurityMgr.KP_UserSecurityCP.TabObjectDefinitions.Main_KWDB_Cmd)
            RemoveKeyCmd.Enabled = ioS.GetOptionAvailbility(KP_SecurityMgr.KP_UserSecurityCP.MainTabDefinition.KW_Functions_Window, KP_SecurityMgr.KP_UserSecurityCP.TabObjectDefinitions.Main_KWFunction_Cmd)
            ReturnKeyCmd.Enabled = ioS.GetOptionAvailbility(KP_SecurityMgr.KP_UserSecurityCP.MainTabDefinition.KW_Functions_Window, KP_SecurityMgr.KP_UserSecurityCP.TabObjectDefinitions.Main_KWReports_Cmd)
            IndentifyCmd.Enabled = ioS.GetOptionAvailbility(KP_SecurityMgr.KP_UserSecurityCP.MainTabDefinition.KW_Functions_Window, KP_SecurityMgr.KP_UserSecurityCP.TabObjectDefinitions.Main_KP_Setup_Cmd)
            AlmCmd.Enabled = ioS.GetOptionAvailbility(KP_SecurityMgr.KP_UserSecurityCP.MainTabDefinition.KW_Functions_Window, KP_SecurityMgr.KP_UserSecurityCP.TabObjectDefinitions.Main_KWTransactions_Cmd)
            KWSetupCmd.Enabled = ioS.GetOptionAvailbility(KP_SecurityMgr.KP_UserSecurityCP.MainTabDefinition.KW_Functions_Window, KP_SecurityMgr.KP_UserSecurityCP.TabObjectDefinitions.Main_KW_Setup_Cmd)
        End If

    End Sub
#End Region

#Region "TextLoader"
    Private Sub Globalize()
        ' Strings come from the "KeyPro.KeyPro" resources in this form's assembly; a key with no
        ' entry makes GetString return Nothing, leaving that caption blank.
        Dim rm As New System.Resources.ResourceManager("KeyPro.KeyPro", GetType(frmKW_Functions).Module.Assembly)

        'Initialize property settings for MultiLingual support.
        Me.Text = rm.GetString("0780", System.Globalization.CultureInfo.CurrentCulture)
        Label1.Text = rm.GetString("0781", System.Globalization.CultureInfo.CurrentCulture)
        RemoveKeyCmd.Text = rm.GetString("0782", System.Globalization.CultureInfo.CurrentCulture)
        RemoveGrpCmd.Text = rm.GetString("0783", System.Globalization.CultureInfo.CurrentCulture)
        ReturnKeyCmd.Text = rm.GetString("0784", System.Globalization.CultureInfo.CurrentCulture)
        AlmCmd.Text = rm.GetString("0785", System.Globalization.CultureInfo.CurrentCulture)

        IndentifyCmd.Text = rm.GetString("0786", System.Globalization.CultureInfo.CurrentCulture)
        KWSetupCmd.Text = rm.GetString("0787", System.Globalization.CultureInfo.CurrentCulture)

        'new controls added at run time need explicit MultiLingual support.
        Notes_CB.Text = rm.GetString("2511", System.Globalization.CultureInfo.CurrentCulture)
        ' These two captions use keys from a separate range (2511, 2555) from the 0780–0787 block
        ' used for the other controls.
        Rel_Loc_Cmd.Text = rm.GetString("2555", System.Globalization.CultureInfo.CurrentCulture)

    End Sub

#End Region

#Region " frmKW_Functions_Load() "

    '================================================================================
    '   NAME: frmKW_Functions_Load()
    ' TYPE: Subroutine
    ' DATE: 5/21/2, Support MultiLingual Application 
    '================================================================================
    Private Sub frmKW_Functions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Load runs once, when Init first shows the form, so the localized captions replace the
        ' designer text before the user sees it.
        Globalize()
    End Sub

#End Region

    ''' <summary>
    ''' Codes start at 1 and count up in declaration order, so RETURN_KEY is 6, RETURN_KEY_W_NOTES
    ''' is 15 and SYNC_ALL_KWS is 17; inserting a member mid-list shifts every later value for any
    ''' listener that compares or stores the numbers. This form raises eight of these codes.
    ''' </summary>
    Public Enum frmKW_FunctionsReq As Integer
        UPLOAD_DB = 1
        DOWNLOAD_DB
        SYSNC_DB
        REMOVE_KEY
        REMOVE_GROUP
        RETURN_KEY
        SETUP
        DOWNLOAD_TRANSACTIONS
        DOWNLOAD_TRANSACTIONS_SCHED
        ALARM
        IDENTIFY
        LIVEKEY_INUSE_REPORT
        LIVEKEY_INVENTORY_REPORT
        LIVEKEY_AND_ALARM_REPORT
        RETURN_KEY_W_NOTES
        RELEASE_LOCATION
        SYNC_ALL_KWS
    End Enum

End Class
