' Runs device conversations as message-driven state machines nested inside SCM_ControlMgr. One
' removes a group of keys after a user logs on, one streams live-key, inventory or key-and-alarm
' reports under a back-door logon, and one starts an identify session. Each bot keeps its state in
' a BotState_Control, and BotStateControler loops over that state, sending a KWMsg through the SCM
' and calling WaitOnMsg. WaitOnMsg stores the expected reply, next state, error state and optional
' parser, then pumps UI events until the valid-message or timeout flag is set. Form events, the
' polling timer and Start re-enter BotStateControler after setting a state, and ending paths go
' through Terminate, which closes the bot's forms and raises BotEvent with the exit code.
Partial Class SCM_ControlMgr


#Region " Public Groups "
    Partial Private Class SCM_RemoveGrp
        Implements IDisposable

#Region " Dispose Code "
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
#End Region

#Region " Public, Private, Friend Members / Properties "

#Region " Delegates "
        ''' <summary>
        ''' Signature of the BotEvent that reports how a bot finished, carrying one KW_BotEventType
        ''' exit code.
        ''' </summary>
        Public Delegate Sub BotEventEventHandler(ByVal BotEvent As KW_BotEventType)
#End Region

        ''' <summary>
        ''' Holds the active state plus the expected reply command, next state, error state and
        ''' parser written by SetBotNextState; every state change in this class goes through it.
        ''' </summary>
        Private oBotStateControl As New BotState_Control
        ''' <summary>
        ''' Polls the device for removal progress once a group is accepted; it starts disabled and
        ''' is armed only from the PollingForStatus state or the timer handler itself.
        ''' </summary>
        Private oPollingTimer As New System.Timers.Timer

        Public Sub New()
            ' 250 ms is only the initial value; PollingForStatus sets 750 ms before the first poll
            ' and the handler switches to 333 ms afterwards.
            oPollingTimer.Interval = 250
            oPollingTimer.Enabled = False
            AddHandler oPollingTimer.Elapsed, AddressOf RemoveKeyTmr_OnTimer
        End Sub
#End Region ' Public, Private, Friend Members / Properties

#Region " Code Scope Enumerations "
        ''' <summary>
        ''' Steps of the remove-group conversation; values from 100 up are exit and error states
        ''' that log off, report and end the bot.
        ''' </summary>
        Public Enum FuncSt

            Init = 0
            UserValidated = 5
            RemoveGrpStartGUI = 10
            InvalidGrpReq = 11
            PollingForStatus = 15
            LogOff_FD = 50
            'Begin Bot return exit code cases                    
            WaitAndHold = 100
            BotExit = 200
            GrpRemoveActionComplete = 201
            Terminate = 250
            LogonResponceError = 251
            InvalidLogon = 253
            Msg_TimeOut = 254
            CommError = 255
        End Enum

        ''' <summary>
        ''' Chooses which reply parser WaitOnMsg runs after the expected command arrives; NoOp skips
        ''' parsing.
        ''' </summary>
        Public Enum OptProc
            NoOp = 0
            ParseStartResponce = 1
            ParseLogonResponce = 5
            ParseGrpRemoveResponce = 8
            ParsePollingStatus = 10
        End Enum
#End Region ' Code Scope Enumerations

#Region " State Machine Code "

        ''' <summary>
        ''' Runs states until one clears mContinueFlag. It is re-entered from the login form, the
        ''' group dialog and the polling timer, each of which sets mActiveState first. Nested runs
        ''' share mContinueFlag, so a Terminate reached inside a nested run also ends the outer loop
        ''' once control returns to it. Each entry replaces ComPacket with a fresh KWMsg.
        ''' </summary>
        Public Sub BotStateControler()
            ComPacket = New KWMsg
            mContinueFlag = True
            While (mContinueFlag)

                Select Case oBotStateControl.mActiveState

                    '################################################################################################################                    
                    Case FuncSt.UserValidated ' Removing a group of keys

                        'Send The Command
                        ComPacket.mCommand = KWMsg.Cmds.AUX_REMOVE_GROUP_START
                        ' The start command carries no payload; a non-zero first reply byte is
                        ' turned into InvalidLogon by ParseStartResponce.
                        ComPacket.mMsgSize = 0
                        oSCMptr.Send_KW_Msg(ComPacket, True)

                        WaitOnMsg(KWMsg.Cmds.AUX_REMOVE_GROUP_START_REPLY, _
                                  FuncSt.RemoveGrpStartGUI, _
                                  FuncSt.CommError, _
                                  OptProc.ParseStartResponce)

                        '################################################################################################################  
                    Case FuncSt.RemoveGrpStartGUI

                        ' ShowDialog blocks here until the dialog closes; meanwhile its RemoveGrp
                        ' and Cancel events run WaitOnMsg and re-enter BotStateControler from
                        ' within this call.
                        frm_RemoveGrp = New frmRemoveGrp
                        Call frm_RemoveGrp.InitGroupList(oDBMgrPtr)
                        frm_RemoveGrp.ShowDialog()
                        ' After the dialog closes, WaitAndHold only stops this loop; if a nested
                        ' run already reached Terminate it left mContinueFlag False, so the loop
                        ' exits before this state is examined.
                        oBotStateControl.mActiveState = FuncSt.WaitAndHold

                        '################################################################################################################                     
                    Case FuncSt.WaitAndHold


                        ' Ends this pass without changing state, leaving the next move to a form
                        ' event or the timer.
                        mContinueFlag = False

                        '################################################################################################################                        
                    Case FuncSt.PollingForStatus
                        ' The first poll comes 750 ms after the group is accepted. Later polls use
                        ' 333 ms, set in RemoveKeyTmr_OnTimer. The loop exits here, and the timer
                        ' callbacks drive everything after this point, on the window's thread.
                        oPollingTimer.SynchronizingObject = frm_RemoveGrp
                        oPollingTimer.Interval = 750
                        oPollingTimer.Enabled = True
                        mContinueFlag = False
                        ' Lets the window process pending messages before this loop returns to its
                        ' caller.
                        Application.DoEvents()

                    Case FuncSt.LogOff_FD
                        ' The exit code is set to FunctionComplete before the logoff reply is
                        ' awaited; a bad reply moves to CommError, which overwrites it with
                        ' Comm_Error and logs off again through BotExit.
                        oSCMptr.LogOff()
                        mBotExitCode = KW_BotEventType.FunctionComplete
                        WaitOnMsg(KWMsg.Cmds.AUX_LOGOFF_REPLY, _
                                   FuncSt.Terminate, _
                                  FuncSt.CommError, _
                                  OptProc.NoOp)
                        'Begin bot exit sequence cases        
                        '################################################################################################################                        
                    Case FuncSt.InvalidGrpReq
                        ' Reached when ParseGrpRemoveResponce sees a non-zero first byte; the exit
                        ' goes through BotExit so the session is logged off.
                        mBotExitCode = KW_BotEventType.Grp_DoesNotExist
                        oBotStateControl.mActiveState = FuncSt.BotExit

                        '################################################################################################################
                    Case FuncSt.CommError
                        mBotExitCode = KW_BotEventType.Comm_Error
                        oBotStateControl.mActiveState = FuncSt.BotExit

                        '################################################################################################################
                    Case FuncSt.Msg_TimeOut
                        ' A timeout skips the logoff in BotExit and goes straight to Terminate, as
                        ' the device did not answer the last request.
                        mBotExitCode = KW_BotEventType.KWNotResponding
                        oBotStateControl.mActiveState = FuncSt.Terminate

                        '################################################################################################################                        
                    Case FuncSt.InvalidLogon
                        ' Also reached when the fingerprint check fails before any LogOn was sent;
                        ' BotExit still sends LogOff.
                        mBotExitCode = KW_BotEventType.Invalid_Logon
                        oBotStateControl.mActiveState = FuncSt.BotExit

                        '################################################################################################################
                    Case FuncSt.LogonResponceError
                        ' Entered when the logon reply had the wrong command. An AUX_ERROR reply
                        ' whose first byte is 3 is reported as SystemBusy and logged off; any
                        ' other reply ends at Terminate keeping the earlier mBotExitCode.
                        If oSCMptr.mRx_Msg.mCommand = KWMsg.Cmds.AUX_ERROR And oSCMptr.mRx_Msg(0) = 3 Then
                            mBotExitCode = KW_BotEventType.SystemBusy
                            oBotStateControl.mActiveState = FuncSt.BotExit
                        Else
                            oBotStateControl.mActiveState = FuncSt.Terminate
                        End If

                        '################################################################################################################
                    Case FuncSt.GrpRemoveActionComplete
                        ' The timer handler replaces this state with LogOff_FD before re-entering;
                        ' if this loop does see it, the bot ends with FunctionComplete without a
                        ' logoff.
                        oBotStateControl.mActiveState = FuncSt.Terminate
                        mBotExitCode = KW_BotEventType.FunctionComplete

                        '################################################################################################################
                    Case FuncSt.BotExit
                        ' Both the reply and any error lead to Terminate, so a failed logoff
                        ' cannot loop back here; a timeout still passes through Msg_TimeOut first.
                        oSCMptr.LogOff()
                        WaitOnMsg(KWMsg.Cmds.AUX_LOGOFF_REPLY, _
                                  FuncSt.Terminate, _
                                  FuncSt.Terminate, _
                                  OptProc.NoOp)

                    Case FuncSt.Terminate
                        ' Forms are closed before the event is raised, so the listener sees this
                        ' bot's windows already gone.
                        Bot_CleanExit()
                        mContinueFlag = False
                        RaiseEvent BotEvent(mBotExitCode)

                End Select
            End While
        End Sub

        ''' <summary>
        ''' Records what WaitOnMsg must expect and where to go next; it writes only the
        ''' BotState_Control fields and leaves mActiveState unchanged.
        ''' </summary>
        Private Sub SetBotNextState(ByVal WaitCmd As KWMsg.Cmds, _
                                    ByVal NextState As FuncSt, _
                                    ByVal ErrorState As FuncSt, _
                                    ByVal OP As OptProc)
            oBotStateControl.mWaitOnCmd = WaitCmd
            oBotStateControl.mNextState = NextState
            oBotStateControl.mErrorState = ErrorState
            oBotStateControl.mOptionalProccess = OP
        End Sub
        ''' <summary>
        ''' Blocks by pumping UI events until the SCM marks a valid message or BotMsgTimeout sets
        ''' the timeout flag; neither flag is set here. A timeout always goes to Msg_TimeOut
        ''' regardless of ErrorState, a reply with the wrong command is logged and goes to
        ''' ErrorState, and a matching one goes to NextState, which the chosen parser may then
        ''' override. Both flags are cleared at the end.
        ''' </summary>
        Public Sub WaitOnMsg(ByVal WaitCmd As KWMsg.Cmds, _
                                   ByVal NextState As FuncSt, _
                                    ByVal ErrorState As FuncSt, _
                                    ByVal OP As OptProc)
            Dim oInt As Integer
            Dim oByte As Byte

            SetBotNextState(WaitCmd, NextState, ErrorState, OP)

            ' And evaluates both operands here; the loop stops as soon as either flag becomes
            ' True.
            While Not oSCMptr.mValidMsgFlag And Not mMsgTimeOutFlag
                Application.DoEvents()
            End While

            If mMsgTimeOutFlag Then
                oBotStateControl.mActiveState = FuncSt.Msg_TimeOut
            Else
                If oSCMptr.mRx_Msg.mCommand = oBotStateControl.mWaitOnCmd Then
                    oBotStateControl.mActiveState = oBotStateControl.mNextState
                    If oBotStateControl.mOptionalProccess <> OptProc.NoOp Then

                        Select Case oBotStateControl.mOptionalProccess
                            Case OptProc.NoOp
                            Case OptProc.ParseLogonResponce
                                ' Any non-zero status byte in the logon reply is treated as a
                                ' rejected logon.
                                If oSCMptr.mRx_Msg(0) <> 0 Then oBotStateControl.mActiveState = FuncSt.InvalidLogon


                            Case OptProc.ParseStartResponce

                                If oSCMptr.mRx_Msg(0) <> 0 Then oBotStateControl.mActiveState = FuncSt.InvalidLogon

                            Case OptProc.ParseGrpRemoveResponce

                                If oSCMptr.mRx_Msg(0) <> 0 Then
                                    oBotStateControl.mActiveState = FuncSt.InvalidGrpReq
                                Else
                                    ' With status 0, a second byte of 72 shows a warning built
                                    ' from global strings 2666 and 2667 with the third byte
                                    ' between angle brackets; the state stays PollingForStatus
                                    ' either way.
                                    If oSCMptr.mRx_Msg(1) = 72 Then
                                        mMsgString = gf_Get_GlobalString("2666") & " <" & oSCMptr.mRx_Msg(2).ToString & "> " & gf_Get_GlobalString("2667")
                                        MsgBox(mMsgString, MsgBoxStyle.Exclamation)
                                    End If
                                End If

                            Case OptProc.ParsePollingStatus
                                ' Status bit 1 flags a key event in this reply; byte 1 gives its
                                ' type, and for type 5 the removed key number is read as an
                                ' integer starting at byte 2 and added to the dialog list. Other
                                ' types are ignored.
                                If oSCMptr.mRx_Msg(0) And &H2 Then  ' Key The Is Removed
                                    oByte = oSCMptr.mRx_Msg(1)
                                    Select Case oByte
                                        Case &H5  ' Key Removed
                                            Beep()
                                            oInt = oSCMptr.mRx_Msg.GetInteger(2)
                                            frm_RemoveGrp.AddKeyRemoval(oInt)
                                        Case Else
                                    End Select
                                End If
                                ' Bit 0 marks the task done. While it is clear the timer is
                                ' re-armed here, and the handler re-arms it again with the 333 ms
                                ' interval.
                                If oSCMptr.mRx_Msg(0) And 1 Then ' Task Done
                                    oBotStateControl.mActiveState = FuncSt.GrpRemoveActionComplete
                                Else
                                    oPollingTimer.Enabled = True
                                End If

                        End Select
                    End If
                Else
                    'Invalid Command Response Cmd
                    oLogger.AddLogEntry("*SCM Err* Ex>" & WaitCmd & "Rx>" & oSCMptr.mRx_Msg.mCommand & "St>" & oBotStateControl.mActiveState)
                    ' The log entry above records expected command, received command and current
                    ' state before the switch to the error state.
                    oBotStateControl.mActiveState = oBotStateControl.mErrorState
                End If
            End If

            ' Without this reset the next WaitOnMsg would exit at once on the previous message or
            ' timeout.
            oSCMptr.mValidMsgFlag = False
            mMsgTimeOutFlag = False
        End Sub

        ''' <summary>
        ''' Hides each open form, marks the shutdown as parent-requested, then closes it; closing
        ''' frm_RemoveGrp also ends its ShowDialog call in RemoveGrpStartGUI.
        ''' </summary>
        Private Sub Bot_CleanExit()


            If Not (frm_KWLogin Is Nothing) Then
                frm_KWLogin.Visible = False
                ' The flag is set before Close so it is already in place when the form's closing
                ' events run.
                frm_KWLogin.mParentShutdownRequest = True
                frm_KWLogin.Close()
            End If

            If Not (frm_RemoveGrp Is Nothing) Then
                frm_RemoveGrp.Visible = False
                frm_RemoveGrp.mParentShutdownRequest = True
                frm_RemoveGrp.Close()
            End If
        End Sub

        ''' <summary>
        ''' A negative PIN selects fingerprint logon: DoFingerPrintLogon takes the UID and the
        ''' numeric serial, and a non-negative result is sent to LogOn in place of a PIN, while a
        ''' negative result goes straight to InvalidLogon. After the wait, BotStateControler runs
        ''' whichever state WaitOnMsg left: UserValidated, LogonResponceError, InvalidLogon or
        ''' Msg_TimeOut.
        ''' </summary>
        Private Sub frm_KWLogin_Login(ByVal UID As Integer, ByVal PIN As Integer) Handles frm_KWLogin.Login
            Dim FPO_Val As Integer

            If PIN < 0 Then 'Validating Biometric user

                FPO_Val = oFP_Mgr.DoFingerPrintLogon(UID, Val(oKWConfigMgr.KW_Info.mSerial))

                If FPO_Val >= 0 Then
                    oSCMptr.LogOn(UID, FPO_Val)
                    WaitOnMsg(KWMsg.Cmds.AUX_LOGON_REPLY, _
                                 FuncSt.UserValidated, _
                                 FuncSt.LogonResponceError, _
                                 OptProc.ParseLogonResponce)

                    ' The login form is hidden and DoEvents lets it update before the state
                    ' machine starts sending.
                    frm_KWLogin.Visible = False
                    Application.DoEvents()
                    BotStateControler()
                Else
                    oBotStateControl.mActiveState = FuncSt.InvalidLogon
                    BotStateControler()
                End If

            Else  'Validating PIN Code user

                oSCMptr.LogOn(UID, PIN)
                WaitOnMsg(KWMsg.Cmds.AUX_LOGON_REPLY, _
                             FuncSt.UserValidated, _
                             FuncSt.LogonResponceError, _
                             OptProc.ParseLogonResponce)

                frm_KWLogin.Visible = False
                Application.DoEvents()
                BotStateControler()



            End If
        End Sub

        ''' <summary>
        ''' Cancel at login ends without LogOff, since no logon was sent.
        ''' </summary>
        Private Sub frm_KWLogin_Cancel() Handles frm_KWLogin.Cancel
            oBotStateControl.mActiveState = FuncSt.Terminate
            mBotExitCode = KW_BotEventType.UserCancel
            BotStateControler()
        End Sub

        ''' <summary>
        ''' Sets the flag that ends the wait loop in WaitOnMsg; that wait clears it again when it
        ''' finishes.
        ''' </summary>
        Public Sub BotMsgTimeout()
            mMsgTimeOutFlag = True
        End Sub

        ''' <summary>
        ''' Runs on the dialog's thread through SynchronizingObject. Disabling first keeps the timer
        ''' from firing again while this poll waits for its reply.
        ''' </summary>
        Private Sub RemoveKeyTmr_OnTimer(ByVal source As Object, ByVal e As System.Timers.ElapsedEventArgs)
            oPollingTimer.Enabled = False
            ComPacket.Reset()
            ComPacket.mCommand = KWMsg.Cmds.AUX_GET_SM_STATUS_SLASH_CONT
            ComPacket.mMsgSize = 0
            oSCMptr.Send_KW_Msg(ComPacket, True)

            WaitOnMsg(KWMsg.Cmds.AUX_GET_SM_STATUS_SLASH_CONT_REPLY, _
                      FuncSt.PollingForStatus, _
                      FuncSt.CommError, _
                      OptProc.ParsePollingStatus)

            ' After a poll, a finished task moves on to logoff. A poll still in progress re-arms
            ' the timer at 333 ms. CommError and Msg_TimeOut re-enter the state machine, which
            ' reports them and logs off where the cabinet still answers.
            If oBotStateControl.mActiveState = FuncSt.GrpRemoveActionComplete Then
                oBotStateControl.mActiveState = FuncSt.LogOff_FD
                BotStateControler()
            ElseIf oBotStateControl.mActiveState = FuncSt.PollingForStatus Then
                oPollingTimer.Interval = 333
                oPollingTimer.Enabled = True

            Else
                BotStateControler()
            End If
        End Sub

        ''' <summary>
        ''' Cancel in the dialog goes through BotExit, so the logged-on session is logged off before
        ''' Terminate.
        ''' </summary>
        Private Sub frm_RemoveGrp_Cancel() Handles frm_RemoveGrp.Cancel
            oBotStateControl.mActiveState = FuncSt.BotExit
            mBotExitCode = KW_BotEventType.UserCancel
            BotStateControler()
        End Sub

        ''' <summary>
        ''' Sends the chosen group as a one-byte payload made by gf_GetLowByte. A non-zero status
        ''' byte in the reply leads to InvalidGrpReq; otherwise the state becomes PollingForStatus.
        ''' </summary>
        Private Sub frm_RemoveGrp_RemoveGrp(ByVal GrpNo As Integer) Handles frm_RemoveGrp.RemoveGrp

            ComPacket.mCommand = KWMsg.Cmds.AUX_REMOVE_GROUP_DATA
            ComPacket.mMsgSize = 1
            ComPacket(0) = gf_GetLowByte(GrpNo)
            oSCMptr.Send_KW_Msg(ComPacket, True)

            WaitOnMsg(KWMsg.Cmds.AUX_REMOVE_GROUP_DATA_REPLY, _
                      FuncSt.PollingForStatus, _
                      FuncSt.CommError, _
                      OptProc.ParseGrpRemoveResponce)
            ' In PollingForStatus this arms the timer and returns to the dialog; on an error path
            ' it runs to Terminate, which closes the dialog.
            BotStateControler()
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Streams a report of keys in use, key inventory or live keys with alarms into oLiveKeyCol
    ''' under a back-door logon. Start sets the SCM and report type, then BotStateControler runs to
    ''' Terminate in that one call, repeating the get command until the device signals the end, and
    ''' raises BotEvent with the result.
    ''' </summary>
    Private Class SCM_LiveKey_Bot
        Implements IDisposable

        ''' <summary>
        ''' Raised at Terminate; with FunctionComplete, oLiveKeyCol holds the collected records.
        ''' </summary>
        Public Event BotEvent(ByVal BotEvent As KW_BotEventType)

#Region " Dispose Code "
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
#End Region
#Region " Public, Private, Friend Members / Properties "
        Private Const MAX_TRANS = 5000
        Private oBotStateControl As New BotState_Control
        Private oSCMptr As SCM
        Private mActiveState As FuncSt
        Private mContinueFlag As Boolean
        Private mBotExitCode As KW_BotEventType
        Private mMsgTimeOutFlag As Boolean = False
        Public mKeyInUseMode As LiveKeyReport_Types
        ''' <summary>
        ''' Public result list, replaced at SelectReportType; holds LiveKeyInfo items for in-use and
        ''' inventory reports and LiveKey_n_AlarmPacket items for the key-and-alarm report.
        ''' </summary>
        Public oLiveKeyCol As Collection
        Private oLiveKeyInfo As LiveKeyInfo
        Private oLiveAlarmAndKeyInfo As LiveKey_n_AlarmPacket
        ''' <summary>
        ''' Non-modal wait window shown while streaming and closed by Bot_CleanExit.
        ''' </summary>
        Private mLiveKeyPleaseWait As frmLiveKeyPleaseWait

#End Region ' Public, Private, Friend Members / Properties

#Region " Code Scope Enumerations "
        ''' <summary>
        ''' Conversation steps; the three Stream states repeat themselves until a reply reports the
        ''' end.
        ''' </summary>
        Public Enum FuncSt

            Init = 0
            BackDoorLogin = 1
            ReqLiveKey_Start = 2
            SelectReportType = 3
            StreamLiveRpt = 10
            StreamKeyInventoryRpt = 11
            StreamLiveKey_n_AlarmRpt = 12
            RptComplete = 20

            LogonResponceError = 100


            'Begin Bot logoff exit code             
            Terminate = 250
            'Begin bot return exit code cases 
            BotExit = 253
            Msg_TimeOut = 254
            CommError = 255
        End Enum

        Public Enum OptProc
            NoOp = 0
            ProccessLiveKeyInfo = 1
            ProccessLiveKey_ALARM_Info = 2
        End Enum
#End Region ' Code Scope Enumerations

#Region " State Machine Code "

        ''' <summary>
        ''' Stores the SCM and report type, gives ComPacket a fresh KWMsg and runs the state machine
        ''' to completion before returning.
        ''' </summary>
        Public Sub Start(ByRef SCMptr As SCM, ByVal LiveRptType As LiveKeyReport_Types)
            oSCMptr = SCMptr
            mKeyInUseMode = LiveRptType
            ComPacket = New KWMsg
            oBotStateControl.mNextState = 0
            BotStateControler()
        End Sub

        Public Sub BotStateControler()
            ComPacket = New KWMsg
            mContinueFlag = True
            While (mContinueFlag)

                Select Case oBotStateControl.mActiveState
                    Case FuncSt.Init
                        ' Back-door logon; any reply with another command leads to CommError.
                        oSCMptr.BackDoor_LogOn()
                        WaitOnMsg(KWMsg.Cmds.AUX_BD_LOGON_REPLY, _
                                  FuncSt.ReqLiveKey_Start, _
                                  FuncSt.CommError, _
                                  OptProc.NoOp)

                    Case FuncSt.ReqLiveKey_Start

                        ComPacket.mCommand = KWMsg.Cmds.AUX_LIVE_KEY_START
                        ComPacket.mMsgSize = 0
                        oSCMptr.Send_KW_Msg(ComPacket, True)

                        WaitOnMsg(KWMsg.Cmds.AUX_LIVE_KEY_START_REPLY, _
                                         FuncSt.SelectReportType, _
                                         FuncSt.CommError, _
                                         OptProc.NoOp)

                    ' Shows the wait window and picks the streaming state: INUSE goes to
                    ' StreamLiveRpt, INVENTORY to StreamKeyInventoryRpt, and any other type to
                    ' StreamLiveKey_n_AlarmRpt. A new collection is started before streaming.
                    Case FuncSt.SelectReportType
                        mLiveKeyPleaseWait = New frmLiveKeyPleaseWait
                        mLiveKeyPleaseWait.Show()
                        If mKeyInUseMode = LiveKeyReport_Types.INUSE Then
                            oBotStateControl.mActiveState = FuncSt.StreamLiveRpt
                        ElseIf mKeyInUseMode = LiveKeyReport_Types.INVENTORY Then
                            oBotStateControl.mActiveState = FuncSt.StreamKeyInventoryRpt
                        Else
                            oBotStateControl.mActiveState = FuncSt.StreamLiveKey_n_AlarmRpt
                        End If
                        oLiveKeyCol = New Collection


                    Case FuncSt.StreamLiveRpt


                        ' NextState is this same state, so each good reply triggers another
                        ' request until ProccessLiveKeyInfo switches to RptComplete on a non-zero
                        ' status byte.
                        ComPacket.mCommand = KWMsg.Cmds.AUX_KEY_KEY_IN_USE_GET
                        ComPacket.mMsgSize = 0
                        oSCMptr.Send_KW_Msg(ComPacket, True)

                        WaitOnMsg(KWMsg.Cmds.AUX_KEY_KEY_IN_USE_GET_REPLY, _
                                         FuncSt.StreamLiveRpt, _
                                         FuncSt.CommError, _
                                         OptProc.ProccessLiveKeyInfo)

                    Case FuncSt.StreamKeyInventoryRpt


                        ComPacket.mCommand = KWMsg.Cmds.AUX_KEY_INVENTORY_GET
                        ComPacket.mMsgSize = 0
                        oSCMptr.Send_KW_Msg(ComPacket, True)

                        WaitOnMsg(KWMsg.Cmds.AUX_KEY_INVENTORY_GET_REPLY, _
                                         FuncSt.StreamKeyInventoryRpt, _
                                         FuncSt.CommError, _
                                         OptProc.ProccessLiveKeyInfo)


                    Case FuncSt.StreamLiveKey_n_AlarmRpt


                        ComPacket.mCommand = KWMsg.Cmds.AUX_LIVE_KEY_GET
                        ComPacket.mMsgSize = 0
                        oSCMptr.Send_KW_Msg(ComPacket, True)

                        WaitOnMsg(KWMsg.Cmds.AUX_LIVE_KEY_GET_REPLY, _
                                         FuncSt.StreamLiveKey_n_AlarmRpt, _
                                         FuncSt.CommError, _
                                         OptProc.ProccessLiveKey_ALARM_Info)

                    Case FuncSt.RptComplete
                        ' Logs off the back door; a good reply reaches BotExit and then Terminate
                        ' with FunctionComplete.
                        oSCMptr.BackDoor_LogOff()

                        WaitOnMsg(KWMsg.Cmds.AUX_BD_LOGOFF_REPLY, _
                                  FuncSt.BotExit, _
                                  FuncSt.CommError, _
                                  OptProc.NoOp)


                    Case FuncSt.CommError


                        ' Errors and timeouts both end with Comm_Error and no back-door logoff.
                        oBotStateControl.mActiveState = FuncSt.Terminate
                        mBotExitCode = KW_BotEventType.Comm_Error


                    Case FuncSt.Msg_TimeOut

                        oBotStateControl.mActiveState = FuncSt.Terminate
                        mBotExitCode = KW_BotEventType.Comm_Error

                    Case FuncSt.BotExit
                        oBotStateControl.mActiveState = FuncSt.Terminate
                        mBotExitCode = KW_BotEventType.FunctionComplete

                    Case FuncSt.Terminate
                        Bot_CleanExit()
                        mContinueFlag = False
                        RaiseEvent BotEvent(mBotExitCode)

                End Select
            End While
        End Sub
        Public Sub BotMsgTimeout()
            mMsgTimeOutFlag = True
        End Sub

        Private Sub SetBotNextState(ByVal WaitCmd As KWMsg.Cmds, _
                                     ByVal NextState As FuncSt, _
                                     ByVal ErrorState As FuncSt, _
                                     ByVal OP As OptProc)
            oBotStateControl.mWaitOnCmd = WaitCmd
            oBotStateControl.mNextState = NextState
            oBotStateControl.mErrorState = ErrorState
            oBotStateControl.mOptionalProccess = OP
        End Sub
        ''' <summary>
        ''' Same wait-and-match logic as in SCM_RemoveGrp, except a wrong reply is not logged; the
        ''' parsers fill oLiveKeyCol and switch to RptComplete when the first reply byte is
        ''' non-zero.
        ''' </summary>
        Public Sub WaitOnMsg(ByVal WaitCmd As KWMsg.Cmds, _
                                   ByVal NextState As FuncSt, _
                                    ByVal ErrorState As FuncSt, _
                                    ByVal OP As OptProc)

            Dim oInt As Integer
            Dim x As Integer

            SetBotNextState(WaitCmd, NextState, ErrorState, OP)

            While Not oSCMptr.mValidMsgFlag And Not mMsgTimeOutFlag
                Application.DoEvents()
            End While

            If mMsgTimeOutFlag Then
                oBotStateControl.mActiveState = FuncSt.Msg_TimeOut
            Else
                If oSCMptr.mRx_Msg.mCommand = oBotStateControl.mWaitOnCmd Then
                    oBotStateControl.mActiveState = oBotStateControl.mNextState
                    If oBotStateControl.mOptionalProccess <> OptProc.NoOp Then

                        Select Case oBotStateControl.mOptionalProccess
                            Case OptProc.NoOp
                            Case OptProc.ProccessLiveKeyInfo

                                ' Status byte 0 means the reply carries records starting at byte
                                ' 2; any other value ends the report without reading records.
                                If oSCMptr.mRx_Msg(0) = 0 Then
                                    If (mKeyInUseMode = LiveKeyReport_Types.INUSE) Then
                                        ' Records are 21 bytes each, starting at byte 2, read
                                        ' while the start offset is below mMsgSize. Example:
                                        ' mMsgSize 44 gives x = 2 and 23, two records; mMsgSize 2
                                        ' gives none.
                                        For x = 2 To oSCMptr.mRx_Msg.mMsgSize - 1 Step 21


                                            oLiveKeyInfo = New LiveKeyInfo
                                            oLiveKeyInfo.mEventID = oSCMptr.mRx_Msg(x)
                                            oLiveKeyInfo.mBoxNo = oSCMptr.mRx_Msg(x + 1)
                                            oLiveKeyInfo.mKeyNo = oSCMptr.mRx_Msg.GetInteger(x + 2)
                                            oInt = oSCMptr.mRx_Msg.GetInteger(x + 4)

                                            ' Date word layout: day in bits 0-4, month in bits
                                            ' 5-8, year in bits 9-15. Example: 11375 gives day 15,
                                            ' month 3, year 22; the year is kept as the raw 7-bit
                                            ' value, and a day or month of 0 is raised to 1.
                                            oLiveKeyInfo.mDay = oInt And &H1F
                                            If oLiveKeyInfo.mDay < 1 Then
                                                oLiveKeyInfo.mDay = 1
                                            End If
                                            oLiveKeyInfo.mMonth = (oInt And &H1E0) >> 5
                                            If oLiveKeyInfo.mMonth < 1 Then
                                                oLiveKeyInfo.mMonth = 1
                                            End If

                                            oLiveKeyInfo.mYr = (oInt And &HFE00) >> 9

                                            oInt = oSCMptr.mRx_Msg.GetInteger(x + 6)

                                            ' Time word: hour in bits 0-4, minute in bits 5-10;
                                            ' seconds come from the low 6 bits of the separate
                                            ' byte at x+8.
                                            oLiveKeyInfo.mHr = oInt And &H1F
                                            oLiveKeyInfo.mMin = (oInt And &H7E0) >> 5
                                            oInt = oSCMptr.mRx_Msg(x + 8)
                                            oLiveKeyInfo.mSec = oInt And &H3F

                                            ' Three user IDs follow as integers at offsets 9, 11
                                            ' and 13; bit 1 of byte x+15 marks the key overdue.
                                            oLiveKeyInfo.mUserID_1 = oSCMptr.mRx_Msg.GetInteger(x + 9)
                                            oLiveKeyInfo.mUserID_2 = oSCMptr.mRx_Msg.GetInteger(x + 11)
                                            oLiveKeyInfo.mUserID_3 = oSCMptr.mRx_Msg.GetInteger(x + 13)

                                            oLiveKeyInfo.mOverDueFlag = (oSCMptr.mRx_Msg(x + 15) And &H2) <> 0
                                            oLiveKeyCol.Add(oLiveKeyInfo)

                                        Next

                                    ElseIf mKeyInUseMode = LiveKeyReport_Types.INVENTORY Then
                                        ' Inventory records are 4 bytes: key number integer at x,
                                        ' box at x+2, slot at x+3. Example: mMsgSize 10 gives
                                        ' records at x = 2 and 6.
                                        For x = 2 To oSCMptr.mRx_Msg.mMsgSize - 1 Step 4
                                            oLiveKeyInfo = New LiveKeyInfo
                                            oLiveKeyInfo.mKeyNo = oSCMptr.mRx_Msg.GetInteger(x)
                                            oLiveKeyInfo.mBoxNo = oSCMptr.mRx_Msg(x + 2)
                                            oLiveKeyInfo.mSlotNo = oSCMptr.mRx_Msg(x + 3)
                                            oLiveKeyCol.Add(oLiveKeyInfo)

                                        Next
                                    End If

                                Else
                                    oBotStateControl.mActiveState = FuncSt.RptComplete
                                End If


                            Case OptProc.ProccessLiveKey_ALARM_Info
                                If oSCMptr.mRx_Msg(0) = 0 Then
                                    oLiveAlarmAndKeyInfo = New LiveKey_n_AlarmPacket
                                    ' Rehydrate reads the whole reply into one packet, so each
                                    ' reply adds exactly one collection item.
                                    oLiveAlarmAndKeyInfo.Rehydrate(oSCMptr.mRx_Msg)
                                    oLiveKeyCol.Add(oLiveAlarmAndKeyInfo)

                                Else
                                    oBotStateControl.mActiveState = FuncSt.RptComplete
                                End If
                        End Select
                    End If
                Else
                    'Invalid Command Response Cmd
                    oBotStateControl.mActiveState = oBotStateControl.mErrorState
                End If
            End If

            oSCMptr.mValidMsgFlag = False
            mMsgTimeOutFlag = False
        End Sub

        Private Sub Bot_CleanExit()
            ' Closes the wait window if one was shown; DoEvents lets the close take effect before
            ' BotEvent is raised.
            If Not mLiveKeyPleaseWait Is Nothing Then mLiveKeyPleaseWait.Close()
            Application.DoEvents()
        End Sub
#End Region

    End Class

    Partial Private Class SCM_IdentifyBot
        Implements IDisposable

#Region " Public, Private, Friend Members / Properties "

        ''' <summary>
        ''' BotEvent of the identify bot, typed by BotEventEventHandler.
        ''' </summary>
        Public Event BotEvent As BotEventEventHandler
        Private WithEvents mIdentifyForm As frmIdentify
        Private oSCMptr As SCM
        Private mActiveState As FuncSt
        Private mContinueFlag As Boolean
        Private mMsgTimeOutFlag As Boolean
        Private mBotExitCode As KW_BotEventType


#End Region ' Public, Private, Friend Members / Properties

#Region " State Machine Code "
        ''' <summary>
        ''' Keeps the SCM reference, gives ComPacket a fresh KWMsg and clears the next state before
        ''' entering BotStateControler.
        ''' </summary>
        Public Sub Start(ByRef SCMptr As SCM)
            oSCMptr = SCMptr
            ComPacket = New KWMsg
            oBotStateControl.mNextState = 0
            BotStateControler()
        End Sub
#End Region

    End Class

#End Region 'Public Groups


End Class 'SCM_ControlMgr
