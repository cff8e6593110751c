' Runs one long operation at a time against a KW, with mActiveFunctionFlag marking that an
' operation owns the oSCM link. Each start loads the KW's configuration, connects through oSCM,
' prepares oDBMgrPtr for that KW and hands control to a bot object chosen by the function type.
' Link timeouts from oSCM go to whichever bot mActiveFuntionID names, and a bot's completion event
' disconnects, disposes the bot and clears the flag. Scheduled transaction downloads arrive
' through the scheduler event; when the manager is busy or paused they wait in oKW_QueMgr, and a
' 15-second timer starts them one at a time. The sync-all run walks the configured KW list and
' then retries, in up to two more passes, the KWs left in oSystemSync_QueMgr.
Imports KeyPro.KeyList_KW
Imports KeyPro.FP_Mgr

Partial Public Class SCM_ControlMgr

    ''' <summary>
    ''' Starts KWFunction on the KW named KW_Name, or shows message 0952 and does nothing else when
    ''' a function is already active. The flag is set True before the connect attempt, so a call
    ''' made while the connect is in progress is refused as busy. Every path that starts no bot
    ''' leaves the flag False.
    ''' </summary>
    Public Sub SCM_FunctionStart(ByVal KW_Name As String, ByVal KWFunction As KW_FunctionType)
        ' ConnStatus is tested as a condition at the connect check, where Visual Basic treats any
        ' nonzero value as True.
        Dim ConnStatus, sortID As Integer
        Dim Response As Boolean
        Dim lMsg As String

        If Not mActiveFunctionFlag Then
            'Load KW Configuration Parameters By KW Name
            Response = oKWConfigMgr.LoadKW_Config_Params(KW_Name)
            ' False means no configuration was found for this name. In that case a scheduled
            ' download is queued with the scheduler using all-zero timing and False activation,
            ' and any other function gets the literal message.
            If Response Then
                mActiveFunctionFlag = True
                ' ConnectKW uses KW_Info and KeyPro_Info as filled by LoadKW_Config_Params, so
                ' that load must come first.
                ConnStatus = oSCM.ConnectKW(oKWConfigMgr.KW_Info, oKWConfigMgr.KeyPro_Info)     'Connect Communicator

                If ConnStatus Then

                    ' These are set only after a successful connect. The timeout handler
                    ' dispatches on mActiveFuntionID, and a failed connect leaves it holding the
                    ' previous function.
                    mActiveFuntionID = KWFunction
                    mActiveKW = KW_Name

                    'Setup Fingerprint DB if enabled.
                    If mSCM_KPBioModeFlag Then
                        ' m_Init_FPMgr runs before the biometric database connection is attached.
                        ' Both run here before this KW's DBini call in the branches below.
                        oFP_Mgr.m_Init_FPMgr()
                        oFP_Mgr.mInitBioDBConnection(oDBMgrPtr)
                    End If


                    ' All branches except IDENTIFY, RELEASE_LOCATION and SYNC_ALL_KWS call
                    ' DBini(KW_Name) first. A False result shows message 0950, then "> " and the
                    ' name, and clears the flag, so no bot is started and the link is closed after
                    ' the Select.
                    Select Case KWFunction


                        ' Both return-key types use one bot. The third Start argument is True only
                        ' for RETURN_KEY_W_NOTES, and the sort type last saved in the
                        ' configuration is passed along.
                        Case KW_FunctionType.RETURN_KEY, KW_FunctionType.RETURN_KEY_W_NOTES
                            Response = oDBMgrPtr.DBini(KW_Name)

                            If Not Response Then
                                lMsg = gf_Get_GlobalString("0950")
                                MsgBox(lMsg & "> " & KW_Name)
                                mActiveFunctionFlag = False
                            Else
                                mActiveFunctionFlag = True
                                oLogger.AddLogEntry("Function Start> ReturnKey")
                                oSCM_ReturnKeyBot = New SCM_ReturnKeyBot
                                sortID = oKWConfigMgr.GetLastSortType()

                                If KWFunction = KW_FunctionType.RETURN_KEY Then
                                    oSCM_ReturnKeyBot.Start(oSCM, oDBMgrPtr, False, sortID)
                                Else
                                    oSCM_ReturnKeyBot.Start(oSCM, oDBMgrPtr, True, sortID)
                                End If

                            End If


                        ' Upload writes its start entry to both the general log and the database
                        ' log, with the KW name appended.
                        Case KW_FunctionType.UPLOAD_DB
                            Response = oDBMgrPtr.DBini(KW_Name)
                            If Not Response Then
                                lMsg = gf_Get_GlobalString("0950")
                                MsgBox(lMsg & "> " & KW_Name)
                                mActiveFunctionFlag = False
                            Else
                                mActiveFunctionFlag = True
                                oLogger.AddLogEntry("Function Start> Upload DB " & KW_Name)
                                oLogger.AddDBLogEntry("Function Start> Upload DB " & KW_Name)
                                oSCM_UploadDBBot = New SCM_UploadDBBot
                                oSCM_UploadDBBot.Start(oSCM, oDBMgrPtr)
                            End If

                        ' Manual and scheduled transaction collection share SCM_UL_TransactionBot.
                        ' The two paths differ only in the Boolean passed to Start (False here,
                        ' True for the scheduled case) and in the log text.
                        Case KW_FunctionType.DOWNLOAD_TRANSACTIONS
                            Response = oDBMgrPtr.DBini(KW_Name)
                            If Not Response Then
                                lMsg = gf_Get_GlobalString("0950")
                                MsgBox(lMsg & "> " & KW_Name)
                                mActiveFunctionFlag = False
                            Else
                                mActiveFunctionFlag = True
                                oLogger.AddLogEntry("Function Start> Trans Collect " & KW_Name)
                                oLogger.AddDBLogEntry("Function Start> Trans Collect " & KW_Name)
                                oSCM_UL_TransBot = New SCM_UL_TransactionBot
                                oSCM_UL_TransBot.Start(oSCM, oDBMgrPtr, False, KW_Name)
                            End If

                        Case KW_FunctionType.DOWNLOAD_TRANSACTIONS_SCHED

                            Response = oDBMgrPtr.DBini(KW_Name)
                            If Not Response Then
                                lMsg = gf_Get_GlobalString("0950")
                                MsgBox(lMsg & "> " & KW_Name)
                                mActiveFunctionFlag = False
                            Else
                                mActiveFunctionFlag = True
                                oLogger.AddLogEntry("Function Start> Sched Trans Collect")
                                oLogger.AddDBLogEntry("Function Start> Sched Trans Collect")
                                oSCM_UL_TransBot = New SCM_UL_TransactionBot
                                oSCM_UL_TransBot.Start(oSCM, oDBMgrPtr, True, KW_Name)
                            End If

                        ' Downloading the database also needs DoesDBContainL1User to succeed after
                        ' DBini. Otherwise message 2525 is shown without the KW name and the flag
                        ' is cleared.
                        Case KW_FunctionType.DOWNLOAD_DB

                            Response = oDBMgrPtr.DBini(KW_Name)

                            If Not Response Then
                                lMsg = gf_Get_GlobalString("0950")
                                MsgBox(lMsg & "> " & KW_Name)
                                mActiveFunctionFlag = False

                            Else

                                If oDBMgrPtr.DoesDBContainL1User() Then
                                    mActiveFunctionFlag = True
                                    oLogger.AddLogEntry("Function Start> Download DB " & KW_Name)
                                    oLogger.AddDBLogEntry("Function Start> Download DB " & KW_Name)
                                    oSCM_DownLoadDBBot = New SCM_DownloadDBBot
                                    oSCM_DownLoadDBBot.Start(oSCM, oDBMgrPtr)
                                Else
                                    lMsg = gf_Get_GlobalString("2525")
                                    MsgBox(lMsg)
                                    mActiveFunctionFlag = False
                                End If

                            End If

                        ' Remove Key reads the last sort type, as Return Key does, and passes it
                        ' as the bot's third argument.
                        Case KW_FunctionType.REMOVE_KEY
                            Response = oDBMgrPtr.DBini(KW_Name)

                            If Not Response Then
                                lMsg = gf_Get_GlobalString("0950")
                                MsgBox(lMsg & "> " & KW_Name)
                                mActiveFunctionFlag = False
                            Else
                                mActiveFunctionFlag = True
                                sortID = oKWConfigMgr.GetLastSortType()
                                oLogger.AddLogEntry("Function Start> Remove Key")
                                oSCM_RemoveKeyBot = New SCM_RemoveKeyBot
                                oSCM_RemoveKeyBot.Start(oSCM, oDBMgrPtr, sortID)
                            End If

                        ' The database is initialised for Alarm, but the alarm bot receives only
                        ' the link.
                        Case KW_FunctionType.ALARM

                            Response = oDBMgrPtr.DBini(KW_Name)

                            If Not Response Then
                                lMsg = gf_Get_GlobalString("0950")
                                MsgBox(lMsg & "> " & KW_Name)
                                mActiveFunctionFlag = False
                            Else
                                mActiveFunctionFlag = True
                                oLogger.AddLogEntry("Function Start> Alarm")
                                oSCM_AlarmBot = New SCM_AlarmBot
                                oSCM_AlarmBot.Start(oSCM)
                            End If

                        ' Identify needs no database, so it goes straight to its bot with the link
                        ' alone.
                        Case KW_FunctionType.IDENTIFY
                            mActiveFunctionFlag = True
                            oLogger.AddLogEntry("Function Start> KW Identify")
                            oSCM_IdentifyBot = New SCM_IdentifyBot
                            oSCM_IdentifyBot.Start(oSCM)

                        ' Sync applies the same L1-user check as Download DB and also passes the
                        ' KW's enrollment-station setting from KW_Info.
                        Case KW_FunctionType.SYSNC_DB
                            Response = oDBMgrPtr.DBini(KW_Name)
                            If Not Response Then
                                lMsg = gf_Get_GlobalString("0950")
                                MsgBox(lMsg & "> " & KW_Name)
                                mActiveFunctionFlag = False
                            Else

                                If oDBMgrPtr.DoesDBContainL1User() Then
                                    mActiveFunctionFlag = True
                                    oLogger.AddLogEntry("Function Start> Sync DB " & KW_Name)
                                    oLogger.AddDBLogEntry("Function Start> Sync DB " & KW_Name)
                                    oSCM_SyncBot = New SCM_SyncDBBot
                                    oSCM_SyncBot.Start(oSCM, oDBMgrPtr, oKWConfigMgr.KW_Info.mEnrollmentStation)
                                Else
                                    lMsg = gf_Get_GlobalString("2525")
                                    MsgBox(lMsg)
                                    mActiveFunctionFlag = False
                                End If


                            End If

                        ' Only the logon form is shown here; the sync passes themselves run in
                        ' SyncKWSystem, which sets the flag and connects each cabinet itself, so
                        ' the flag is cleared here and the link closed below.
                        Case KW_FunctionType.SYNC_ALL_KWS
                            ' The logon form is built with the PC biometric setting, as
                            ' SCM_SyncKWSystem does.
                            frm_KW_SyncAll_Login = New frmLogin(oKWConfigMgr.KeyPro_Info.mPCBioMetricEnabled)
                            frm_KW_SyncAll_Login.Show()
                            mActiveFunctionFlag = False

                        ' DBini must succeed for Setup, although the setup bot receives only the
                        ' link.
                        Case KW_FunctionType.SETUP
                            Response = oDBMgrPtr.DBini(KW_Name)
                            If Not Response Then
                                lMsg = gf_Get_GlobalString("0950")
                                MsgBox(lMsg & "> " & KW_Name)
                                mActiveFunctionFlag = False
                            Else
                                mActiveFunctionFlag = True
                                oLogger.AddLogEntry("Function Start> Setup")
                                oSCM_SetupBot = New SCM_SetupBot
                                oSCM_SetupBot.Start(oSCM)
                            End If

                        ' Release Location needs no database and, like Identify, starts its bot
                        ' with the link alone.
                        Case KW_FunctionType.RELEASE_LOCATION
                            mActiveFunctionFlag = True
                            oLogger.AddLogEntry("Function Start> KW Rel_Loc")
                            oSCM_Release_Location_Bot = New SCM_Release_LocationBot
                            oSCM_Release_Location_Bot.Start(oSCM)

                        ' Remove Group passes both the link and the database manager to
                        ' SCM_RemoveGrp.
                        Case KW_FunctionType.REMOVE_GROUP
                            Response = oDBMgrPtr.DBini(KW_Name)
                            If Not Response Then
                                lMsg = gf_Get_GlobalString("0950")
                                MsgBox(lMsg & "> " & KW_Name)
                                mActiveFunctionFlag = False
                            Else
                                mActiveFunctionFlag = True
                                oLogger.AddLogEntry("Function Start> Remove Grp")
                                oSCM_RemoveGrpBot = New SCM_RemoveGrp
                                oSCM_RemoveGrpBot.Start(oSCM, oDBMgrPtr)
                            End If

                        ' The three report functions map to INUSE, INVENTORY and, for the
                        ' remaining case (only LIVEKEY_AND_ALARM_REPORT here), KEY_ALARM_STATUS.
                        Case KW_FunctionType.LIVEKEY_INUSE_REPORT, KW_FunctionType.LIVEKEY_INVENTORY_REPORT, KW_FunctionType.LIVEKEY_AND_ALARM_REPORT
                            Response = oDBMgrPtr.DBini(KW_Name)
                            If Not Response Then
                                lMsg = gf_Get_GlobalString("0950")
                                MsgBox(lMsg & "> " & KW_Name)
                                mActiveFunctionFlag = False
                            Else
                                mActiveFunctionFlag = True
                                oLogger.AddLogEntry("Function Start> LiveKey")
                                oSCM_LiveKeyRptBot = New SCM_LiveKey_Bot
                                If KWFunction = KW_FunctionType.LIVEKEY_INUSE_REPORT Then
                                    oSCM_LiveKeyRptBot.Start(oSCM, LiveKeyReport_Types.INUSE)
                                ElseIf KWFunction = KW_FunctionType.LIVEKEY_INVENTORY_REPORT Then
                                    oSCM_LiveKeyRptBot.Start(oSCM, LiveKeyReport_Types.INVENTORY)
                                Else
                                    oSCM_LiveKeyRptBot.Start(oSCM, LiveKeyReport_Types.KEY_ALARM_STATUS)
                                End If

                            End If
                    End Select
                    ' A branch that started no bot (no database, no L1 user) closes the link too.
                    If Not mActiveFunctionFlag Then oSCM.Disconnect()
                Else
                    'Unable Connect to KW
                    mActiveFunctionFlag = False
                    ' Disconnect is still called after a failed connect to release the port.
                    ' Scheduled downloads skip the system-modal message box, so an unattended run
                    ' shows nothing and only logs.
                    oSCM.Disconnect()   'Disconnect Comm Port
                    If KWFunction <> KW_FunctionType.DOWNLOAD_TRANSACTIONS_SCHED Then
                        lMsg = gf_Get_GlobalString("0951")
                        MsgBox(lMsg, vbSystemModal)
                    End If
                    ' The KW name is appended to the log text with no separator.
                    oLogger.AddLogEntry("KW Connection Error" & oKWConfigMgr.KW_Info.mKWName)

                End If
            Else
                'No Kw.ini file defined
                If KWFunction = KW_FunctionType.DOWNLOAD_TRANSACTIONS_SCHED Then
                    'add to the que
                    oKW_Scheduler.QueKW(KW_Name, 0, 0, 0, 0, 0, 0, False)
                Else
                    ' This message is a literal rather than a lookup through gf_Get_GlobalString.
                    MsgBox("No KW.INI File Located", vbSystemModal)
                    oLogger.AddLogEntry("KW INI Error" & oKWConfigMgr.KW_Info.mKWName)
                End If
            End If
        Else
            ' Both callers in this file check mActiveFunctionFlag before calling, so scheduled
            ' starts queue instead of reaching this busy message.
            lMsg = gf_Get_GlobalString("0952")
            MsgBox(lMsg, vbSystemModal)
        End If
    End Sub

    ''' <summary>
    ''' Shows the same logon form as the SYNC_ALL_KWS branch, but touches neither the flag nor the
    ''' link.
    ''' </summary>
    Public Sub SCM_SyncKWSystem()
        frm_KW_SyncAll_Login = New frmLogin(oKWConfigMgr.KeyPro_Info.mPCBioMetricEnabled)
        frm_KW_SyncAll_Login.Show()
    End Sub

    ''' <summary>
    ''' Passes the KW name and the seven oTransSchedulerInfo fields to QueKW in this order:
    ''' frequency, periodic minute rate, month day, week day, hour, minute, activated flag.
    ''' </summary>
    Public Sub UpdateKWSchedulerSettings(ByVal KW_Param As KWParams)
        Dim Res As Boolean

        Res = oKW_Scheduler.QueKW(KW_Param.mKWName, KW_Param.oTransSchedulerInfo.mFreq, _
                                          KW_Param.oTransSchedulerInfo.mPeriodicMinRate, KW_Param.oTransSchedulerInfo.mMonthDay, KW_Param.oTransSchedulerInfo.mWeekDay, _
                                          KW_Param.oTransSchedulerInfo.mHour, KW_Param.oTransSchedulerInfo.mMin, KW_Param.oTransSchedulerInfo.mActivated)



    End Sub


    ''' <summary>
    ''' Creates every collaborator whose events this class handles, so the Handles clauses are bound
    ''' once construction ends. The queue timer is given a 15000 ms (15 s) interval but starts
    ''' disabled, and is switched on only when a scheduled request has been queued.
    ''' </summary>
    Public Sub New()

        oKW_Scheduler = New MWSched.KWSched
        oSCMEmailMgr = New Email_Alm_Mgr
        oSCM = New SCM
        oKWConfigMgr = New KeyPro_ConfigMgr
        oKW_QueMgr = New SCM_ControlMgr.Que_mgr
        oFP_Mgr = New CFP_Mgr
        oLogger = New Logger
        oQueTimer = New Timers.Timer
        oQueTimer.Interval = 15000
        oQueTimer.Enabled = False
    End Sub

    ''' <summary>
    ''' Routes a link timeout to the bot of the active function. SYNC_ALL_KWS shares oSCM_SyncBot
    ''' with SYSNC_DB because SyncKWSystem sets that ID while it runs the sync bot for each KW.
    ''' </summary>
    Private Sub oSCM_MsgResponseTimeOut() Handles oSCM.MsgResponseTimeOut
        Select Case mActiveFuntionID

            Case KW_FunctionType.RETURN_KEY, KW_FunctionType.RETURN_KEY_W_NOTES
                oSCM_ReturnKeyBot.BotMsgTimeout()

            Case KW_FunctionType.DOWNLOAD_DB
                oSCM_DownLoadDBBot.BotMsgTimeout()

            Case KW_FunctionType.UPLOAD_DB
                'Fault on Dumping TimeStamps
                oSCM_UploadDBBot.BotMsgTimeout()

            Case KW_FunctionType.DOWNLOAD_TRANSACTIONS, KW_FunctionType.DOWNLOAD_TRANSACTIONS_SCHED
                oSCM_UL_TransBot.BotMsgTimeout()
            Case KW_FunctionType.REMOVE_KEY
                oSCM_RemoveKeyBot.BotMsgTimeout()
            Case KW_FunctionType.ALARM
                oSCM_AlarmBot.BotMsgTimeout()
            Case KW_FunctionType.IDENTIFY
                oSCM_IdentifyBot.BotMsgTimeout()
            Case KW_FunctionType.SYNC_ALL_KWS, KW_FunctionType.SYSNC_DB
                oSCM_SyncBot.BotMsgTimeout()
            Case KW_FunctionType.SETUP
                oSCM_SetupBot.BotMsgTimeout()
            Case KW_FunctionType.REMOVE_GROUP
                oSCM_RemoveGrpBot.BotMsgTimeout()
            Case KW_FunctionType.LIVEKEY_INUSE_REPORT, KW_FunctionType.LIVEKEY_INVENTORY_REPORT, KW_FunctionType.LIVEKEY_AND_ALARM_REPORT
                oSCM_LiveKeyRptBot.BotMsgTimeout()
            Case KW_FunctionType.RELEASE_LOCATION
                oSCM_Release_Location_Bot.BotMsgTimeout()
        End Select
    End Sub

    ''' <summary>
    ''' Passes the connection status code and text on to listeners unchanged.
    ''' </summary>
    Private Sub oSCM_ConnectionStatus(ByVal N As SCM.ConnStats, ByVal S As String) Handles oSCM.ConnectionStatus
        RaiseEvent CommStatus(N, S)
    End Sub

    ''' <summary>
    ''' Runs the sync over every configured KW as a state machine. State1 covers the full list,
    ''' State2 and State3 retry whatever is in oSystemSync_QueMgr, and StateComplete ends the run.
    ''' The flag stays True for the whole run, so single functions and scheduled starts are refused
    ''' or queued until it ends.
    ''' </summary>
    Private Sub SyncKWSystem(ByVal UID As Integer, ByVal PIN As Integer)
        ' A new queue is created on every call, and its count after each pass decides whether
        ' another pass follows.
        oSystemSync_QueMgr = New SCM_ControlMgr.Que_mgr
        Dim x, PinCal As Integer
        Dim KW_Name As String
        Dim ListEndPtr As Integer
        Dim sKW As String
        Dim KWConnectStatus As Integer
        Dim funcStartResponse, FuncCompleteFlag As Boolean
        Dim lMsg As String
        Dim xState As SystemSyncState = SystemSyncState.State1

        ' The list must be rebuilt before mKW_List and mTotalKWCount are read below.
        oKWConfigMgr.Build_KW_List()

        If Not mActiveFunctionFlag Then
            mActiveFunctionFlag = True
            frm_SyncAllStstus = New frmSyncAllStats
            frm_SyncAllStstus.Start()
            'Setup Fingerprint DB if enabled.
            If mSCM_KPBioModeFlag Then

                ' In biometric mode the database is first initialised for the first listed KW, so
                ' the fingerprint manager has a connection for the logon that may follow.
                oDBMgrPtr.DBini(oKWConfigMgr.mKW_List(0))
                oFP_Mgr.m_Init_FPMgr()
                oFP_Mgr.mInitBioDBConnection(oDBMgrPtr)
            End If

            ' A negative PIN means no credentials were supplied. The configuration of the first
            ' listed KW is then loaded, so its serial (converted with Val) can be used for the
            ' fingerprint logon.
            If PIN < 0 Then
                'if the pin,uid was not specified then promt the user
                funcStartResponse = oKWConfigMgr.LoadKW_Config_Params(oKWConfigMgr.mKW_List(0))
                PinCal = oFP_Mgr.DoFingerPrintLogon(UID, Val(oKWConfigMgr.KW_Info.mSerial))

                ' A negative PinCal is a failed logon. PIN stays negative, so the loop below never
                ' runs.
                If PinCal >= 0 Then
                    PIN = PinCal
                Else
                    DisplayExitResults(KW_BotEventType.Invalid_Logon)
                End If

            End If

            ' No cabinet is synced without a logon (a fingerprint logon that failed leaves PIN < 0).
            FuncCompleteFlag = (PIN >= 0)

            ' Example: with 5 KWs configured, State1 visits indices 0 to 4. If 2 KWs end up
            ' queued, State2 runs 2 iterations; if any remain, State3 runs again and moves to
            ' State4. State4 then moves to StateComplete, which ends the loop, so there are at
            ' most three passes.
            While FuncCompleteFlag
                Select Case xState

                    Case SystemSyncState.State1
                        mSCM_SytemSyncEnabled = True
                        ' The end index is fixed before the For loop starts. In the retry passes
                        ' it is the queue count taken at that moment.
                        ListEndPtr = oKWConfigMgr.mTotalKWCount - 1

                    Case SystemSyncState.State2
                        mSCM_SytemSyncEnabled = True
                        ListEndPtr = oSystemSync_QueMgr.mTotalQueCt - 1

                    Case SystemSyncState.State3
                        mSCM_SytemSyncEnabled = True
                        ListEndPtr = oSystemSync_QueMgr.mTotalQueCt - 1

                    Case SystemSyncState.State4, SystemSyncState.StateComplete
                        ' An end index of -1 makes the For loop below run zero times, so State4
                        ' only moves on to StateComplete, and StateComplete only ends the loop.
                        ListEndPtr = -1

                End Select

                ' The loop index is the field mKWSyncAllPtr, so the current list position is held
                ' on the instance during each pass.
                For mKWSyncAllPtr = 0 To ListEndPtr

                    Select Case xState

                        Case SystemSyncState.State1
                            KW_Name = oKWConfigMgr.mKW_List(mKWSyncAllPtr)
                            frm_SyncAllStstus.SetActiveKW(KW_Name)


                        Case SystemSyncState.State2
                            ' The retry passes take their KW names from the queue with Get_KW
                            ' rather than by index.
                            KW_Name = oSystemSync_QueMgr.Get_KW
                            frm_SyncAllStstus.SetSyncStatus("2nd System Pass")
                            frm_SyncAllStstus.SetActiveKW(KW_Name)

                        Case SystemSyncState.State3
                            KW_Name = oSystemSync_QueMgr.Get_KW
                            frm_SyncAllStstus.SetSyncStatus("3rd System Pass")
                            frm_SyncAllStstus.SetActiveKW(KW_Name)


                        Case SystemSyncState.State4

                    End Select

                    ' Set for each KW so a link timeout during this KW reaches oSCM_SyncBot.
                    mActiveFuntionID = KW_FunctionType.SYNC_ALL_KWS
                    mActiveKW = KW_Name
                    funcStartResponse = oKWConfigMgr.LoadKW_Config_Params(KW_Name)

                    If funcStartResponse Then
                        frm_SyncAllStstus.Refresh()
                        KWConnectStatus = oSCM.ConnectKW(oKWConfigMgr.KW_Info, oKWConfigMgr.KeyPro_Info)

                        If KWConnectStatus Then
                            ' Unlike SCM_FunctionStart, this path initialises the fingerprint
                            ' manager after DBini for each KW rather than before it.
                            funcStartResponse = oDBMgrPtr.DBini(KW_Name)


                            If Not funcStartResponse Then
                                lMsg = gf_Get_GlobalString("0950")
                                MsgBox(lMsg & "> " & KW_Name)
                            Else
                                If mSCM_KPBioModeFlag Then
                                    oFP_Mgr.m_Init_FPMgr()
                                    oFP_Mgr.mInitBioDBConnection(oDBMgrPtr)

                                End If
                                If oDBMgrPtr.DoesDBContainL1User() Then
                                    oLogger.AddLogEntry("Function Start> Sync DB " & KW_Name)
                                    oLogger.AddDBLogEntry("Function Start> Sync DB " & KW_Name)
                                    oSCM_SyncBot = New SCM_SyncDBBot
                                    ' This Start overload also receives UID and PIN from the logon
                                    ' at the top of the run.
                                    oSCM_SyncBot.Start(oSCM, oDBMgrPtr, oKWConfigMgr.KW_Info.mEnrollmentStation, UID, PIN)
                                Else
                                    lMsg = gf_Get_GlobalString("2525")
                                    MsgBox(lMsg)
                                End If

                            End If
                            ' The sync bot's end has closed the link; a cabinet not synced closes it here.
                            oSCM.Disconnect()
                        Else
                            ' On a failed connect the KW is only logged, with no message box, and
                            ' the pass moves on to the next entry.
                            oSCM.Disconnect()
                            oLogger.AddLogEntry("KW Connection Error" & oKWConfigMgr.KW_Info.mKWName)
                        End If
                    Else
                        ' A missing configuration shows a system-modal box for this KW, and the
                        ' pass then continues.
                        MsgBox("No KW.INI File Located", vbSystemModal)
                        oLogger.AddLogEntry("KW INI Error" & oKWConfigMgr.KW_Info.mKWName)
                    End If

                Next

                ' mSCM_SytemSyncEnabled is True only while a pass's For loop is running in State1
                ' to State3.
                mSCM_SytemSyncEnabled = False


                Select Case xState
                    Case SystemSyncState.State1
                        ' Any KW left in the queue after the first pass enlarges the status form
                        ' and lists each one with a ">1st" suffix, reading indices 1 to
                        ' mTotalQueCt. The run then moves to the second pass.
                        If oSystemSync_QueMgr.mTotalQueCt > 0 Then
                            'Failed to sync all is OK> Go to Phase2
                            frm_SyncAllStstus.ResizeLargeError()
                            xState = SystemSyncState.State2

                            For x = 1 To oSystemSync_QueMgr.mTotalQueCt
                                sKW = oSystemSync_QueMgr.Read_KW(x)
                                frm_SyncAllStstus.AddKWFailureList(sKW & ">1st")
                            Next
                        Else
                            xState = SystemSyncState.StateComplete
                        End If

                    Case SystemSyncState.State2

                        ' The same rule applies after the second pass: leftover KWs are listed
                        ' with ">2nd" and a third pass follows, or else the run completes.
                        If oSystemSync_QueMgr.mTotalQueCt > 0 Then
                            xState = SystemSyncState.State3

                            For x = 1 To oSystemSync_QueMgr.mTotalQueCt
                                sKW = oSystemSync_QueMgr.Read_KW(x)
                                frm_SyncAllStstus.AddKWFailureList(sKW & ">2nd")
                            Next
                        Else
                            xState = SystemSyncState.StateComplete
                        End If

                    Case SystemSyncState.State3
                        ' After the third pass no further attempt is made. Leftover KWs are listed
                        ' with ">3rd" and the run moves through State4 to completion.
                        If oSystemSync_QueMgr.mTotalQueCt > 0 Then
                            xState = SystemSyncState.State4

                            For x = 1 To oSystemSync_QueMgr.mTotalQueCt
                                sKW = oSystemSync_QueMgr.Get_KW()
                                frm_SyncAllStstus.AddKWFailureList(sKW & ">3rd")
                            Next
                        Else
                            frm_SyncAllStstus.Refresh()
                            xState = SystemSyncState.StateComplete
                        End If

                    Case SystemSyncState.State4
                        xState = SystemSyncState.StateComplete

                    Case SystemSyncState.StateComplete
                        FuncCompleteFlag = False

                End Select
            End While

            ' The status form is closed out before the flag is cleared, so no new function can
            ' start while the form is still ending.
            frm_SyncAllStstus.Refresh()
            frm_SyncAllStstus.EndDisplay()
            mActiveFunctionFlag = False
        Else

            lMsg = gf_Get_GlobalString("0952")
            MsgBox(lMsg, vbSystemModal)

        End If
    End Sub

    ''' <summary>
    ''' Starts a scheduled transaction download for KW, or queues it. mActiveSchedulerQueing turns
    ''' away an overlapping entry to this handler. The pause flag and the busy flag both send the
    ''' name to oKW_QueMgr and enable the timer.
    ''' </summary>
    Private Sub oKW_Scheduler_Task_KWStart(ByVal KW As String) Handles oKW_Scheduler.Task_KWStart

        If Not mActiveSchedulerQueing And Not mDisableSchedulerFlag Then

            mActiveSchedulerQueing = True

            If Not mActiveFunctionFlag Then
                Debug.WriteLine("***" & KW & "***>" & Now)
                SCM_FunctionStart(KW, KW_FunctionType.DOWNLOAD_TRANSACTIONS_SCHED)
            Else
                Debug.WriteLine("***" & KW & "***>BUSY_1" & Now)
                ' The manager is busy with another function, so the KW waits in the queue for the
                ' timer.
                oKW_QueMgr.Add_KW(KW)
                oQueTimer.Enabled = True
            End If

            ' Cleared only after SCM_FunctionStart returns, so a scheduler event that arrives
            ' during the start is queued.
            mActiveSchedulerQueing = False
        Else
            If mDisableSchedulerFlag Then
                Debug.WriteLine("***" & KW & "***>Pause" & Now)
            Else
                Debug.WriteLine("***" & KW & "***>BUSY_2" & Now)
            End If
            oKW_QueMgr.Add_KW(KW)
            oQueTimer.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Retries one queued KW per tick. Example: with two KWs queued and the manager idle, the first
    ''' tick starts one and keeps the timer on. Later ticks wait while that function is active, the
    ''' next idle tick starts the second, and a tick that finds the queue empty turns the timer off.
    ''' </summary>
    Private Sub oQueTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oQueTimer.Elapsed
        Dim sKW As String
        Dim TimerActive As Boolean

        ' The timer is disabled while the tick is handled, so a slow start cannot overlap a second
        ' tick.
        oQueTimer.Enabled = False

        If Not mDisableSchedulerFlag Then

            If Not mActiveFunctionFlag Then
                sKW = oKW_QueMgr.Get_KW()

                ' An empty name from Get_KW is taken as an empty queue.
                If sKW.Length > 0 Then
                    Debug.WriteLine("***" & sKW & " Que Start***>" & Now)
                    SCM_FunctionStart(sKW, KW_FunctionType.DOWNLOAD_TRANSACTIONS_SCHED)
                    TimerActive = True
                Else
                    TimerActive = False
                    Debug.WriteLine("*** Que Empty ***>" & Now)
                End If

            Else
                TimerActive = True
            End If

        Else
            ' While paused the timer keeps running, so queued KWs resume once
            ' mDisableSchedulerFlag is cleared.
            TimerActive = True
            Debug.WriteLine("***" & sKW & " Que PAUSE***>" & Now)
        End If
        oQueTimer.Enabled = TimerActive

    End Sub

    ''' <summary>
    ''' Ends an upload: shows the result, closes the link, disposes the bot and clears the flag. The
    ''' flag is cleared before KWFunctionComplete is raised, so a listener of that event can start
    ''' the next function.
    ''' </summary>
    Private Sub oSCM_UploadDBBot_BotEvent(ByVal BotEvent As KW_BotEventType) Handles oSCM_UploadDBBot.BotEvent
        DisplayExitResults(BotEvent)
        oSCM.Disconnect()
        oSCM_UploadDBBot.Dispose()
        mActiveFunctionFlag = False
        RaiseEvent KWFunctionComplete(KW_FunctionType.UPLOAD_DB)
    End Sub

End Class
