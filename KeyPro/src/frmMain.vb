' Runs the main window of a key-control desktop program: it checks for a second copy, loads
' configuration, builds the database, control and security managers, and fills a selector with the
' configured KW names. Each toolbar button opens one cached child form, hands it the selected KW
' and any objects it needs, and minimizes this window until that form raises Done. Requests raised
' by child forms are translated into SCM_ControlMgr function calls, and the manager's completion,
' status and live-data events are routed back to whichever child form is open. When a password
' system is on, SetKPUserAccess enables buttons from the logged-on user's rights and closes every
' child form on logoff.
Option Strict Off
Option Explicit On

Imports SCM
Imports System.Resources
Imports System.Globalization
Public Class frmMain
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Windows Forms needs a single-threaded COM apartment on the UI thread; the program starts
    ''' here and ends when this form closes.
    ''' </summary>
    <STAThread()> _
    Public Shared Sub Main()
        Application.Run(New frmMain)
    End Sub

    ''' <summary>
    ''' Each child form is kept in a WithEvents field so its events reach the handlers below; a
    ''' field is Nothing while that form is not open, and its Done handler resets it to Nothing.
    ''' </summary>
    Public WithEvents frmKWFunctions As frmKW_Functions
    Public WithEvents frmKWSetup As frmConfigureKW
    Public WithEvents frmKPSetup As frmConfigureKP
    Public WithEvents frmSQLKPSetup As frmConfigure_SQL_KP
    Public WithEvents frmDBEdit As frmMainDB
    Public WithEvents frmTransaction As frmTrans
    Public WithEvents frmReport As frmReportMain
    Public WithEvents frmLogon As frm_KP_Logon
    Public WithEvents oSCM_Control_Mgr As SCM_ControlMgr

    Public oMainKeyProConfigMgr As KeyPro_ConfigMgr
    Public oDBMgr As KW_DB_Mgr
    Public oSCM_DBMgr As KW_DB_Mgr
    Public oKP_SecurityMgr As KP_SecurityMgr
    ''' <summary>
    ''' Name of the KW chosen in the selector; child forms get it only when they are created, so a
    ''' later change in the selector does not reach a form that is already open, except the KW setup
    ''' form, which is re-initialised on every click.
    ''' </summary>
    Public mActiveSelectedKW As String

    ''' <summary>
    ''' True while a user is logged on through SetKPUserAccess; the logon button uses it to decide
    ''' between logging off and opening the logon form.
    ''' </summary>
    Private PWLogin As Boolean
    ''' <summary>
    ''' Written only by the setup forms' Done handlers; KeyPro_Init reads it to decide whether to
    ''' retry after a missing configuration file.
    ''' </summary>
    Private mKP_ReInitFlag As Boolean
    Private mLogonUser As String
    ''' <summary>
    ''' Result of KeyPro_Init; starts True and is only ever set to False in this class, so once
    ''' cleared, later KeyPro_Init calls also return False.
    ''' </summary>
    Private StartupOKFlag As Boolean = True
    ''' <summary>
    ''' Rights of the logged-on user, or Nothing when nobody is logged on; passed on to the KW
    ''' functions form.
    ''' </summary>
    Private mLocalSecurityP As KP_SecurityMgr.KP_UserSecurityCP

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Captions are localised before initialisation, so SetKPUserAccess can later overwrite the
    ''' logon button text.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = gsAPPLICATION_NAME
        Globalize()

        ' A second running copy gets message 1013 and closes; a failed initialisation also closes
        ' the form, which ends the program.
        If Not PrevInstance() Then
            If KeyPro_Init() Then
                Me.Show()
                Me.Refresh()
            Else
                Me.Close()
            End If
        Else
            Dim nText As String = gf_Get_GlobalString("1013")
            MsgBox(nText)
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Picks the SQL Server or the file-based setup form by SQLServerFlag; the first click creates
    ''' and initialises it, later clicks only show the cached one.
    ''' </summary>
    Private Sub KPConfig_Cmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KPConfig_Cmd.Click

        If SQLServerFlag Then
            If frmSQLKPSetup Is Nothing Then
                frmSQLKPSetup = New frmConfigure_SQL_KP
                frmSQLKPSetup.Init(oKP_SecurityMgr, False)
            Else
                frmSQLKPSetup.Show()
            End If
        Else
            If frmKPSetup Is Nothing Then
                frmKPSetup = New frmConfigureKP
                frmKPSetup.Init(oKP_SecurityMgr, False)
            Else
                frmKPSetup.Show()
            End If
        End If

        ' Rebuilds every manager object; assigning the new SCM_ControlMgr to the WithEvents field
        ' moves the event handlers off the old instance and onto the new one.
        KeyPro_Init()
    End Sub

    Private Sub KWFunctions_Cmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KWFunctions_Cmd.Click
        If frmKWFunctions Is Nothing Then
            frmKWFunctions = New frmKW_Functions
            frmKWFunctions.Init(mActiveSelectedKW, mLocalSecurityP)
        Else
            frmKWFunctions.Show()
        End If
        Me.WindowState = FormWindowState.Minimized
    End Sub

    ''' <summary>
    ''' Both branches call InitKW, so an open setup form is reloaded with the currently selected KW
    ''' instead of just being shown.
    ''' </summary>
    Private Sub KWConfig_Cmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KWConfig_Cmd.Click
        If frmKWSetup Is Nothing Then
            frmKWSetup = New frmConfigureKW
            frmKWSetup.InitKW(mActiveSelectedKW, oSCM_DBMgr)
        Else
            frmKWSetup.InitKW(mActiveSelectedKW, oSCM_DBMgr)
        End If
    End Sub

    Private Sub KWDB_Cmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KWDB_Cmd.Click
        If frmDBEdit Is Nothing Then
            frmDBEdit = New frmMainDB()
            frmDBEdit.Init(oDBMgr, mActiveSelectedKW)
        Else
            frmDBEdit.Show()
        End If
        Me.WindowState = FormWindowState.Minimized
    End Sub

    Private Sub KWTransactions_Cmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KWTransactions_Cmd.Click
        If frmTransaction Is Nothing Then
            frmTransaction = New frmTrans
            frmTransaction.Init(mActiveSelectedKW)
        Else
            frmTransaction.Show()
        End If
        Me.WindowState = FormWindowState.Minimized
    End Sub

    Private Sub KWReports_Cmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KWReports_Cmd.Click
        If frmReport Is Nothing Then
            frmReport = New frmReportMain
            frmReport.Init(mActiveSelectedKW, mLogonUser)
        Else
            frmReport.Show()
        End If
        Me.WindowState = FormWindowState.Minimized
    End Sub

    ''' <summary>
    ''' Returns early while the control manager does not exist yet, which is the case until
    ''' KeyPro_Init has run; a checked box disables transaction collecting.
    ''' </summary>
    Private Sub Scheduler_Cb_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Scheduler_Cb.CheckedChanged
        If oSCM_Control_Mgr Is Nothing Then
            Exit Sub
        End If

        If Scheduler_Cb.Checked = True Then
            oSCM_Control_Mgr.DisableTransactionCollecting(True)
        Else
            oSCM_Control_Mgr.DisableTransactionCollecting(False)
        End If
    End Sub

    ''' <summary>
    ''' Also stores the choice with SetLastKW, so LoadKWSelectorCombo can select the same KW on the
    ''' next start.
    ''' </summary>
    Private Sub KWSelectorCmbo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KWSelectorCmbo.SelectedIndexChanged
        mActiveSelectedKW = KWSelectorCmbo.Text
        oMainKeyProConfigMgr.SetLastKW(mActiveSelectedKW)
    End Sub

    Private Sub frmKWSetup_KWSchedChange(ByVal KW_Params As KeyPro.KWParams) Handles frmKWSetup.KWSchedChange
        oSCM_Control_Mgr.UpdateKWSchedulerSettings(KW_Params)
    End Sub

    ''' <summary>
    ''' Lets pending UI messages run before starting, then maps each form request one-to-one onto
    ''' the matching SCM_ControlMgr function type; values not listed are ignored.
    ''' </summary>
    Private Sub frmKWFunctions_ReqKWFunctStart(ByVal FunctionType As KeyPro.frmKW_Functions.frmKW_FunctionsReq, ByVal KW As String) Handles frmKWFunctions.ReqKWFunctStart
        Application.DoEvents()
        Select Case FunctionType
            Case frmKW_Functions.frmKW_FunctionsReq.REMOVE_KEY
                oSCM_Control_Mgr.SCM_FunctionStart(KW, SCM_ControlMgr.KW_FunctionType.REMOVE_KEY)
            Case frmKW_Functions.frmKW_FunctionsReq.REMOVE_GROUP
                oSCM_Control_Mgr.SCM_FunctionStart(KW, SCM_ControlMgr.KW_FunctionType.REMOVE_GROUP)
            Case frmKW_Functions.frmKW_FunctionsReq.RETURN_KEY
                oSCM_Control_Mgr.SCM_FunctionStart(KW, SCM_ControlMgr.KW_FunctionType.RETURN_KEY)
            Case frmKW_Functions.frmKW_FunctionsReq.RETURN_KEY_W_NOTES
                oSCM_Control_Mgr.SCM_FunctionStart(KW, SCM_ControlMgr.KW_FunctionType.RETURN_KEY_W_NOTES)
            Case frmKW_Functions.frmKW_FunctionsReq.SETUP
                oSCM_Control_Mgr.SCM_FunctionStart(KW, SCM_ControlMgr.KW_FunctionType.SETUP)
            Case frmKW_Functions.frmKW_FunctionsReq.ALARM
                oSCM_Control_Mgr.SCM_FunctionStart(KW, SCM_ControlMgr.KW_FunctionType.ALARM)
            Case frmKW_Functions.frmKW_FunctionsReq.IDENTIFY
                oSCM_Control_Mgr.SCM_FunctionStart(KW, SCM_ControlMgr.KW_FunctionType.IDENTIFY)
            Case frmKW_Functions.frmKW_FunctionsReq.RELEASE_LOCATION
                oSCM_Control_Mgr.SCM_FunctionStart(KW, SCM_ControlMgr.KW_FunctionType.RELEASE_LOCATION)
        End Select

    End Sub

    ''' <summary>
    ''' Only the transaction download request is handled; the transaction list is refreshed right
    ''' after the start call, and the check covers the form field having been cleared meanwhile.
    ''' </summary>
    Private Sub frmTransaction_ReqKWFunctStart(ByVal FunctionType As KeyPro.frmTrans.frmTrans_FunctionsReq, ByVal KWName As String) Handles frmTransaction.ReqKWFunctStart
        Select Case FunctionType
            Case frmTrans.frmTrans_FunctionsReq.DOWNLOAD_TRANSACTIONS
                oSCM_Control_Mgr.SCM_FunctionStart(KWName, SCM_ControlMgr.KW_FunctionType.DOWNLOAD_TRANSACTIONS)
                If Not frmTransaction Is Nothing Then
                    frmTransaction.RefreshTrans(False)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Three requests run against the named KW, while SyncAllKWSystems calls SCM_SyncKWSystem,
    ''' which takes no KW name.
    ''' </summary>
    Private Sub frmDBEdit_ReqKWFunctStart(ByVal FunctionType As KeyPro.frmMainDB.frmDB_FunctionsReq, ByVal KWName As String) Handles frmDBEdit.ReqKWFunctStart
        Select Case FunctionType
            Case frmMainDB.frmDB_FunctionsReq.DownLoadDB
                oSCM_Control_Mgr.SCM_FunctionStart(KWName, SCM_ControlMgr.KW_FunctionType.DOWNLOAD_DB)
            Case frmMainDB.frmDB_FunctionsReq.UploadDB
                oSCM_Control_Mgr.SCM_FunctionStart(KWName, SCM_ControlMgr.KW_FunctionType.UPLOAD_DB)
            Case frmMainDB.frmDB_FunctionsReq.SyncDB
                oSCM_Control_Mgr.SCM_FunctionStart(KWName, SCM_ControlMgr.KW_FunctionType.SYSNC_DB)
            Case frmMainDB.frmDB_FunctionsReq.SyncAllKWSystems
                oSCM_Control_Mgr.SCM_SyncKWSystem()
        End Select
    End Sub

    Private Sub frmTransaction_Done() Handles frmTransaction.Done
        Me.WindowState = FormWindowState.Normal
        frmTransaction = Nothing
    End Sub

    Private Sub frmDBEdit_Done() Handles frmDBEdit.Done
        Me.WindowState = FormWindowState.Normal
        frmDBEdit = Nothing
    End Sub

    ''' <summary>
    ''' When KWPrectionSystem is on, passing Nothing logs the user off, which disables the buttons
    ''' and closes all child forms, so a fresh logon is needed after setup; otherwise the logon
    ''' button is disabled.
    ''' </summary>
    Private Sub frmKPSetup_Done(ByVal ReInitFlag As Boolean) Handles frmKPSetup.Done
        mKP_ReInitFlag = ReInitFlag

        Me.WindowState = FormWindowState.Normal
        frmKPSetup = Nothing

        If oKP_SecurityMgr.KWPrectionSystem Then
            Me.LogOn_Off_Cmd.Enabled = True
            SetKPUserAccess(Nothing)
        Else
            Me.LogOn_Off_Cmd.Enabled = False
            Me.LogOn_Off_Cmd.Text = "Logon / Logoff"
        End If
    End Sub

    Private Sub frmSQLKPSetup_Done(ByVal ReInitFlag As Boolean) Handles frmSQLKPSetup.Done
        mKP_ReInitFlag = ReInitFlag

        Me.WindowState = FormWindowState.Normal
        frmSQLKPSetup = Nothing

        If oKP_SecurityMgr.KWPrectionSystem Then
            Me.LogOn_Off_Cmd.Enabled = True
            SetKPUserAccess(Nothing)
        Else
            Me.LogOn_Off_Cmd.Enabled = False
            Me.LogOn_Off_Cmd.Text = "Logon / Logoff"
        End If
    End Sub

    ''' <summary>
    ''' The KW list may have changed in setup, so the selector is rebuilt, which also reselects the
    ''' last used KW.
    ''' </summary>
    Private Sub frmKWSetup_Done(ByVal ReInitFlag As Boolean) Handles frmKWSetup.Done
        mKP_ReInitFlag = ReInitFlag

        Me.WindowState = FormWindowState.Normal
        frmKWSetup = Nothing
        LoadKWSelectorCombo()
    End Sub

    Private Sub frmKWFunctions_Done() Handles frmKWFunctions.Done
        Me.WindowState = FormWindowState.Normal
        frmKWFunctions = Nothing
    End Sub

    Private Sub frmReport_Done() Handles frmReport.Done
        Me.WindowState = FormWindowState.Normal
        frmReport = Nothing
    End Sub

    ''' <summary>
    ''' The three database functions refresh the database form for the manager's active KW and
    ''' restore it, and the key functions restore the KW functions form; this relies on that form
    ''' still being open. DOWNLOAD_TRANSACTIONS does nothing here because
    ''' frmTransaction_ReqKWFunctStart refreshes the list itself, and other types are ignored.
    ''' </summary>
    Private Sub oSCM_Control_Mgr_KWFunctionComplete(ByVal KWFunction As SCM_ControlMgr.KW_FunctionType) Handles oSCM_Control_Mgr.KWFunctionComplete
        Dim KWName As String
        Select Case KWFunction
            Case SCM_ControlMgr.KW_FunctionType.DOWNLOAD_DB
                KWName = oSCM_Control_Mgr.mActiveKW
                frmDBEdit.RefreshDBScreens(KWName)
                frmDBEdit.WindowState = FormWindowState.Normal
            Case SCM_ControlMgr.KW_FunctionType.DOWNLOAD_TRANSACTIONS
            Case SCM_ControlMgr.KW_FunctionType.UPLOAD_DB
                KWName = oSCM_Control_Mgr.mActiveKW
                frmDBEdit.RefreshDBScreens(KWName)
                frmDBEdit.WindowState = FormWindowState.Normal
            Case SCM_ControlMgr.KW_FunctionType.SYSNC_DB
                KWName = oSCM_Control_Mgr.mActiveKW
                frmDBEdit.RefreshDBScreens(KWName)
                frmDBEdit.WindowState = FormWindowState.Normal
            Case SCM_ControlMgr.KW_FunctionType.REMOVE_KEY
                frmKWFunctions.WindowState = FormWindowState.Normal
            Case SCM_ControlMgr.KW_FunctionType.RETURN_KEY
                frmKWFunctions.WindowState = FormWindowState.Normal
            Case SCM_ControlMgr.KW_FunctionType.REMOVE_GROUP
                frmKWFunctions.WindowState = FormWindowState.Normal
        End Select
    End Sub

    ''' <summary>
    ''' Panel 0 of each status bar gets the text for the connection state, and panel 1 gets the
    ''' detail text S. On Connected, only the KW functions form's panel 1 is updated, and
    ''' NotConnected blanks panel 1 on both bars.
    ''' </summary>
    Private Sub oSCM_Control_Mgr_CommStatus(ByVal N As SCM.ConnStats, ByVal S As String) Handles oSCM_Control_Mgr.CommStatus
        Dim Status As String = gf_GetConnectionDescriptor(N)

        KeyPro_StatusBar.Panels(0).Text = Status
        If Not frmKWFunctions Is Nothing Then
            frmKWFunctions.KWFunct_StatusBar.Panels(0).Text = Status
        End If

        Select Case N
            Case SCM.ConnStats.AtemptingConnection
                KeyPro_StatusBar.Panels(1).Text = S
                If Not frmKWFunctions Is Nothing Then
                    frmKWFunctions.KWFunct_StatusBar.Panels(1).Text = S
                End If
            Case SCM.ConnStats.Connected
                If Not frmKWFunctions Is Nothing Then
                    frmKWFunctions.KWFunct_StatusBar.Panels(1).Text = S
                End If
            Case SCM.ConnStats.NotConnected
                KeyPro_StatusBar.Panels(1).Text = ""
                If Not frmKWFunctions Is Nothing Then
                    frmKWFunctions.KWFunct_StatusBar.Panels(1).Text = ""
                End If
        End Select

        KeyPro_StatusBar.Refresh()
        If Not frmKWFunctions Is Nothing Then
            frmKWFunctions.KWFunct_StatusBar.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Live key rows go to the status or the plain live key detail, depending on the report form's
    ''' LiveStatusFlag; the report form must be open when this event arrives.
    ''' </summary>
    Private Sub oSCM_Control_Mgr_LiveKeyData(ByVal LiveKeyCol As Microsoft.VisualBasic.Collection) Handles oSCM_Control_Mgr.LiveKeyData
        If frmReport.LiveStatusFlag = True Then
            frmReport.LoadLiveStatusKeyReportDetail(LiveKeyCol)
        Else
            frmReport.LoadLiveKeyReportDetail(LiveKeyCol)
        End If
    End Sub

    ''' <summary>
    ''' The managers are created anew on every call, so a repeat call drops the previous instances.
    ''' </summary>
    Private Function KeyPro_Init() As Boolean

        RevNo.Text = "v1.9"
        oDBMgr = New KW_DB_Mgr
        oSCM_DBMgr = New KW_DB_Mgr
        oSCM_Control_Mgr = New SCM_ControlMgr
        oMainKeyProConfigMgr = New KeyPro_ConfigMgr
        oKP_SecurityMgr = New KP_SecurityMgr

        Dim nText As String
        ' On NoErrors, every manager is initialised from the same main config path; the control
        ' manager also gets the biometric flag and KW type from the config.
        Dim ReturnStatus As KeyPro_ConfigMgr.InitStatus = oMainKeyProConfigMgr.Init()
        Select Case ReturnStatus
            Case KeyPro_ConfigMgr.InitStatus.NoErrors
                oDBMgr.init(oMainKeyProConfigMgr.KeyPro_Info.mMainConfigPath)
                oSCM_DBMgr.init(oMainKeyProConfigMgr.KeyPro_Info.mMainConfigPath)
                oSCM_Control_Mgr.Init(oSCM_DBMgr, oMainKeyProConfigMgr.KeyPro_Info.mPCBioMetricEnabled, oMainKeyProConfigMgr.KeyPro_Info.mKWType)
                oKP_SecurityMgr.Init(oMainKeyProConfigMgr.KeyPro_Info.mMainConfigPath)

                InitSchedulerOnStartUp()
                LoadKWSelectorCombo()

                '**** Security Initialization
                If oMainKeyProConfigMgr.KeyPro_Info.mPWSystem Then
                    ' With a password system, passing Nothing starts in the logged-off state with
                    ' all buttons disabled; without one, the logon button is disabled and the
                    ' buttons keep their designer state.
                    SetKPUserAccess(Nothing)
                Else
                    Me.LogOn_Off_Cmd.Enabled = False
                End If

            ' A missing main ini shows message 1012 and opens the matching setup form with its
            ' first-run flag set to True.
            Case KeyPro_ConfigMgr.InitStatus.NoKeyProIni
                '**** Failure Return ******
                nText = gf_Get_GlobalString("1012")
                MsgBox(nText, 64)
                If SQLServerFlag Then
                    If frmSQLKPSetup Is Nothing Then
                        frmSQLKPSetup = New frmConfigure_SQL_KP
                        frmSQLKPSetup.Init(oKP_SecurityMgr, True)
                    Else
                        frmSQLKPSetup.Show()
                    End If
                Else
                    If frmKPSetup Is Nothing Then
                        frmKPSetup = New frmConfigureKP
                        frmKPSetup.Init(oKP_SecurityMgr, True)
                    Else
                        frmKPSetup.Show()
                    End If
                End If

                ' If a Done handler has already set the re-init flag, initialisation is run again;
                ' otherwise StartupOKFlag is cleared and the caller closes the main form.
                If mKP_ReInitFlag = True Then
                    KeyPro_Init()
                Else
                    StartupOKFlag = False
                End If
            ' A missing KW ini shows message 1011 and opens the KW setup form in new-KW mode, then
            ' follows the same retry or fail rule as above.
            Case KeyPro_ConfigMgr.InitStatus.NoKWIni
                nText = gf_Get_GlobalString("1011")
                MsgBox(nText, 64)
                If frmKWSetup Is Nothing Then
                    frmKWSetup = New frmConfigureKW
                    frmKWSetup.NewKW(oSCM_DBMgr)
                Else
                    frmKWSetup.NewKW(oSCM_DBMgr)
                End If
                If mKP_ReInitFlag = True Then
                    KeyPro_Init()
                Else
                    StartupOKFlag = False
                End If
        End Select

        '*** Controls the display of the form
        KeyPro_Init = StartupOKFlag
    End Function

    ''' <summary>
    ''' The list is rebuilt from the config manager, and the last used KW is selected by its index.
    ''' Example: list A, B, C with last KW B gives index 1; a name not in the list keeps index 0,
    ''' and if a name repeats, the last match wins.
    ''' </summary>
    Private Sub LoadKWSelectorCombo()
        Dim i As Integer
        Dim LastKW As String
        Dim iLastKW As Integer
        Dim nKW_String As String
        KWSelectorCmbo.Items.Clear()
        oMainKeyProConfigMgr.Build_KW_List()
        LastKW = oMainKeyProConfigMgr.GetLastKW()

        iLastKW = 0

        For i = 0 To oMainKeyProConfigMgr.mTotalKWCount - 1
            KWSelectorCmbo.Items.Add(oMainKeyProConfigMgr.mKW_List(i))
            nKW_String = oMainKeyProConfigMgr.mKW_List(i)
            If LastKW = nKW_String Then
                iLastKW = i
            End If
        Next i

        ' With no KWs nothing is selected, so SelectedIndexChanged does not fire and
        ' mActiveSelectedKW keeps its earlier value.
        If Not oMainKeyProConfigMgr.mTotalKWCount <= 0 Then
            KWSelectorCmbo.SelectedIndex = iLastKW
        End If

    End Sub

    ''' <summary>
    ''' Applies the checkbox's current state to the new control manager, because the CheckedChanged
    ''' handler returned early before the manager existed.
    ''' </summary>
    Private Sub InitSchedulerOnStartUp()
        If Scheduler_Cb.Checked = True Then
            oSCM_Control_Mgr.DisableTransactionCollecting(True)
        Else
            oSCM_Control_Mgr.DisableTransactionCollecting(False)
        End If
    End Sub

    ''' <summary>
    ''' Works as a toggle: when logged on, it logs off through SetKPUserAccess(Nothing); otherwise
    ''' it opens the logon form and minimizes this window.
    ''' </summary>
    Private Sub LogOn_Off_Cmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LogOn_Off_Cmd.Click
        If PWLogin Then
            SetKPUserAccess(Nothing)
        Else
            If frmLogon Is Nothing Then
                frmLogon = New frm_KP_Logon
                frmLogon.Init(oKP_SecurityMgr)
            Else
                frmLogon.Show()
            End If
            Me.WindowState = FormWindowState.Minimized
        End If

    End Sub

    ''' <summary>
    ''' Cancel clears the form and the user name. A non-cancelled result without rights leaves the
    ''' logon form open and this window minimized, so the user can try again; a success applies the
    ''' rights before clearing the field.
    ''' </summary>
    Private Sub frmLogon_Done(ByVal iP As KeyPro.KP_SecurityMgr.KP_UserSecurityCP, ByVal CancelFlag As Boolean, ByVal UserName As String) Handles frmLogon.Done
        If CancelFlag Then
            frmLogon = Nothing
            Me.WindowState = FormWindowState.Normal
            mLogonUser = ""
        Else
            If iP Is Nothing Then
                mLogonUser = ""
                Exit Sub
            Else
                SetKPUserAccess(iP)
                Me.WindowState = FormWindowState.Normal
                frmLogon = Nothing
                mLogonUser = UserName
            End If
        End If
    End Sub

    ''' <summary>
    ''' Nothing means logged off: every function button is disabled, each open child form is closed
    ''' and released, and the logon button gets text 1010.
    ''' </summary>
    Private Sub SetKPUserAccess(ByVal iSP As KP_SecurityMgr.KP_UserSecurityCP)
        mLocalSecurityP = iSP
        Dim nText As String

        ''**** if user = nothing then reset all buttons
        If iSP Is Nothing Then
            KWConfig_Cmd.Enabled = False
            KPConfig_Cmd.Enabled = False
            KWDB_Cmd.Enabled = False
            KWFunctions_Cmd.Enabled = False
            KWReports_Cmd.Enabled = False
            KWTransactions_Cmd.Enabled = False
            Scheduler_Cb.Enabled = False
            LogOn_Off_Cmd.Enabled = True

            '*** Close opened forms ***
            If Not frmKWFunctions Is Nothing Then
                frmKWFunctions.Close()
                frmKWFunctions = Nothing
            End If
            If Not frmKWSetup Is Nothing Then
                frmKWSetup.Close()
                frmKWSetup = Nothing
            End If
            If Not frmKPSetup Is Nothing Then
                frmKPSetup.Close()
                frmKPSetup = Nothing
            End If
            If Not frmSQLKPSetup Is Nothing Then
                frmSQLKPSetup.Close()
                frmSQLKPSetup = Nothing
            End If
            If Not frmDBEdit Is Nothing Then
                frmDBEdit.Close()
                frmDBEdit = Nothing
            End If
            If Not frmTransaction Is Nothing Then
                frmTransaction.Close()
                frmTransaction = Nothing
            End If
            If Not frmReport Is Nothing Then
                frmReport.Close()
                frmReport = Nothing
            End If

            LogOn_Off_Cmd.Text = "Logon"
            nText = gf_Get_GlobalString("1010")
            LogOn_Off_Cmd.Text = nText
            PWLogin = False
            Exit Sub
        End If

        ' Each button is enabled only if the user's security profile allows that object on the
        ' main window.
        KPConfig_Cmd.Enabled = iSP.GetOptionAvailbility(KP_SecurityMgr.KP_UserSecurityCP.MainTabDefinition.Main_Window, KP_SecurityMgr.KP_UserSecurityCP.TabObjectDefinitions.Main_KP_Setup_Cmd)
        KWConfig_Cmd.Enabled = iSP.GetOptionAvailbility(KP_SecurityMgr.KP_UserSecurityCP.MainTabDefinition.Main_Window, KP_SecurityMgr.KP_UserSecurityCP.TabObjectDefinitions.Main_KW_Setup_Cmd)
        KWDB_Cmd.Enabled = iSP.GetOptionAvailbility(KP_SecurityMgr.KP_UserSecurityCP.MainTabDefinition.Main_Window, KP_SecurityMgr.KP_UserSecurityCP.TabObjectDefinitions.Main_KWDB_Cmd)
        KWFunctions_Cmd.Enabled = iSP.GetOptionAvailbility(KP_SecurityMgr.KP_UserSecurityCP.MainTabDefinition.Main_Window, KP_SecurityMgr.KP_UserSecurityCP.TabObjectDefinitions.Main_KWFunction_Cmd)
        KWReports_Cmd.Enabled = iSP.GetOptionAvailbility(KP_SecurityMgr.KP_UserSecurityCP.MainTabDefinition.Main_Window, KP_SecurityMgr.KP_UserSecurityCP.TabObjectDefinitions.Main_KWReports_Cmd)
        KWTransactions_Cmd.Enabled = iSP.GetOptionAvailbility(KP_SecurityMgr.KP_UserSecurityCP.MainTabDefinition.Main_Window, KP_SecurityMgr.KP_UserSecurityCP.TabObjectDefinitions.Main_KWTransactions_Cmd)
        Scheduler_Cb.Enabled = iSP.GetOptionAvailbility(KP_SecurityMgr.KP_UserSecurityCP.MainTabDefinition.Main_Window, KP_SecurityMgr.KP_UserSecurityCP.TabObjectDefinitions.Main_Sched_Cb)

        PWLogin = True
        nText = gf_Get_GlobalString("1009")
        LogOn_Off_Cmd.Text = nText
        ' Only frmLogon_Done calls this with rights, so the logon form is open here and is closed
        ' once the rights are applied.
        frmLogon.Close()
        frmLogon = Nothing

    End Sub

    ''' <summary>
    ''' Only the three live key report types start a manager function; any other report type is
    ''' ignored.
    ''' </summary>
    Private Sub frmReport_LiveKeyRequest(ByVal KWName As String, ByVal iType As KeyPro.ReportPackect.ReportType) Handles frmReport.LiveKeyRequest
        If iType = ReportPackect.ReportType.LiveKeyInUse Then
            oSCM_Control_Mgr.SCM_FunctionStart(KWName, SCM_ControlMgr.KW_FunctionType.LIVEKEY_INUSE_REPORT)
        End If
        If iType = ReportPackect.ReportType.LiveKeyInventory Then
            oSCM_Control_Mgr.SCM_FunctionStart(KWName, SCM_ControlMgr.KW_FunctionType.LIVEKEY_INVENTORY_REPORT)
        End If
        If iType = ReportPackect.ReportType.LiveKeySystemStatus Then
            oSCM_Control_Mgr.SCM_FunctionStart(KWName, SCM_ControlMgr.KW_FunctionType.LIVEKEY_AND_ALARM_REPORT)
        End If
    End Sub

    ''' <summary>
    ''' GetProcessesByName includes this process, so the upper bound is 0 when it runs alone and 1
    ''' or more when another copy with the same process name is running.
    ''' </summary>
    Private Function PrevInstance() As Boolean
        If UBound(System.Diagnostics.Process.GetProcessesByName(System.Diagnostics.Process.GetCurrentProcess.ProcessName)) > 0 Then
            PrevInstance = True
        Else
            PrevInstance = False
            Exit Function
        End If
    End Function

    ''' <summary>
    ''' Button and label captions are read from the KeyPro.KeyPro resources in this assembly, using
    ''' keys 1000 to 1008 for the current UI culture.
    ''' </summary>
    Private Sub Globalize()
        Dim oRes As ResourceManager = New ResourceManager("KeyPro.KeyPro", GetType(frmMain).Module.Assembly)
        Me.KWDB_Cmd.Text = oRes.GetString("1000", CultureInfo.CurrentCulture)
        Me.KWFunctions_Cmd.Text = oRes.GetString("1001", CultureInfo.CurrentCulture)
        Me.KWReports_Cmd.Text = oRes.GetString("1002", CultureInfo.CurrentCulture)
        Me.KWTransactions_Cmd.Text = oRes.GetString("1003", CultureInfo.CurrentCulture)
        Me.LogOn_Off_Cmd.Text = oRes.GetString("1004", CultureInfo.CurrentCulture)
        Me.KPConfig_Cmd.Text = oRes.GetString("1005", CultureInfo.CurrentCulture)
        Me.KWConfig_Cmd.Text = oRes.GetString("1006", CultureInfo.CurrentCulture)
        Me.Label2.Text = oRes.GetString("1007", CultureInfo.CurrentCulture)
        Me.Scheduler_Cb.Text = oRes.GetString("1008", CultureInfo.CurrentCulture)
    End Sub

End Class
