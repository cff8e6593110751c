' Runs scripted exchanges with the KW unit over the SCM link as small state machines, with one
' nested bot class per task: identify, alarm viewing with login, and setup. Each BotStateControler
' loop dispatches on oBotStateControl.mActiveState, sends a command, then calls WaitOnMsg.
' WaitOnMsg pumps the UI until the link flags a received message or BotMsgTimeout sets the timeout
' flag, then picks the next state from the stored expectation. The loop stops either at a state
' that leaves a form open or at Terminate, which raises BotEvent with mBotExitCode. Form events
' later preset a state and call BotStateControler again to resume.
Option Strict On
Option Explicit On 

Imports KeyControl.KW42_CmdLst
Imports System.Timers

Partial Public Class SCM_ControlMgr

#Region "SCM Identify Routine"
    Partial Private Class SCM_IdentifyBot
        Implements IDisposable

        ''' <summary>
        ''' Chooses extra work that WaitOnMsg runs on a reply only when its command matches the
        ''' expected one; CaptureIdentifyData builds the identify form from the received message.
        ''' </summary>
        Enum OptProc
            NoOp = 0
            CaptureIdentifyData = 1
        End Enum

        ''' <summary>
        ''' Values are stored as plain integers in BotState_Control, so they mean something only
        ''' inside this class's own Select. The alarm bot's enum gives some numbers to other states
        ''' (6 is Wait_Hold here but UserValidated there); each bot owns a separate BotState_Control
        ''' instance.
        ''' </summary>
        Enum FuncSt 'List of Function States that the Identify Routine can be in
            Init = 0
            BackDoorLogin = 1
            ReqIdentifyData = 2
            DisplayData = 3
            BackDoorLogOut = 4
            BotExit = 5
            Wait_Hold = 6
            LogonResponceError = 7
            Terminate = 250
            InvalidLogon = 253
            Msg_TimeOut = 254
            CommError = 255
        End Enum

        ''' <summary>
        ''' SCM_SetupBot declares its BotEvent with this delegate type, passing the exit code as the
        ''' single argument.
        ''' </summary>
        Public Delegate Sub BotEventEventHandler(ByVal BotEvent As KW_BotEventType)

        ''' <summary>
        ''' Holds this bot's active state plus the expected reply command, next state, error state
        ''' and optional step that SetBotNextState stores before each wait.
        ''' </summary>
        Private oBotStateControl As New BotState_Control

        ''' <summary>
        ''' Normal path: Init logs on through the back door, ReqIdentifyData asks for the data,
        ''' DisplayData shows the form, and Wait_Hold ends the loop with the back-door session still
        ''' open. mIdentifyForm_UserClose later resumes at BotExit to log off and reach Terminate.
        ''' </summary>
        Public Sub BotStateControler()
            ComPacket = New KWMsg
            mContinueFlag = True
            While mContinueFlag
                Select Case oBotStateControl.mActiveState
                    Case FuncSt.Init
                        oSCMptr.BackDoor_LogOn()
                        ' The state is not changed here; WaitOnMsg sets
                        ' oBotStateControl.mActiveState from the reply, and the next loop pass
                        ' reads it.
                        WaitOnMsg(KWMsg.Cmds.AUX_BD_LOGON_REPLY, FuncSt.ReqIdentifyData, FuncSt.CommError, _
                                  OptProc.NoOp)
                    Case FuncSt.ReqIdentifyData
                        ComPacket.Reset()
                        ComPacket.mCommand = KWMsg.Cmds.AUX_INDENTIFY
                        ComPacket.mMsgSize = 0
                        oSCMptr.Send_KW_Msg(ComPacket, True)
                        WaitOnMsg(KWMsg.Cmds.AUX_INDENTIFY_REPLY, FuncSt.DisplayData, FuncSt.CommError, _
                                  OptProc.CaptureIdentifyData)
                    Case FuncSt.DisplayData
                        ' Show is modeless, so this loop can end while the form stays open; the
                        ' session remains logged on until the form raises UserClose.
                        mIdentifyForm.Show()
                        oBotStateControl.mActiveState = FuncSt.Wait_Hold

                    ' Ends the loop without raising BotEvent; control returns to whoever entered
                    ' the loop, and the bot idles until a form event resumes it.
                    Case FuncSt.Wait_Hold
                        mContinueFlag = False

                    Case FuncSt.LogonResponceError
                        ' An AUX_ERROR reply whose first byte is 3 is reported at once as
                        ' SystemBusy, without the back-door logoff; any other reply in this state
                        ' is handled as a comm error.
                        If oSCMptr.mRx_Msg.mCommand = KWMsg.Cmds.AUX_ERROR And oSCMptr.mRx_Msg.mMsgArray(0) = 3 Then
                            mContinueFlag = False
                            RaiseEvent BotEvent(KW_BotEventType.SystemBusy)
                        Else
                            oBotStateControl.mActiveState = FuncSt.CommError
                        End If

                    ' CommError and InvalidLogon record an exit code and route to BotExit, which
                    ' logs off before Terminate; Msg_TimeOut goes straight to Terminate and skips
                    ' the logoff exchange.
                    Case FuncSt.CommError
                        mBotExitCode = KW_BotEventType.Comm_Error
                        oBotStateControl.mActiveState = FuncSt.BotExit
                    Case FuncSt.Msg_TimeOut
                        'Send special Event back to AlarmView to notify KW is not responding
                        mBotExitCode = KW_BotEventType.KWNotResponding
                        oBotStateControl.mActiveState = FuncSt.Terminate
                    Case FuncSt.InvalidLogon
                        mBotExitCode = KW_BotEventType.Invalid_Logon
                        oBotStateControl.mActiveState = FuncSt.BotExit
                    Case FuncSt.BotExit
                        oSCMptr.BackDoor_LogOff()
                        ' Both outcomes lead to Terminate; if this reply times out, the path runs
                        ' through Msg_TimeOut, which replaces the exit code with KWNotResponding.
                        WaitOnMsg(KWMsg.Cmds.AUX_BD_LOGOFF_REPLY, FuncSt.Terminate, FuncSt.Terminate, _
                                  OptProc.NoOp)

                    ' Raises BotEvent with whatever code earlier states stored, e.g.
                    ' FunctionComplete after UserClose or Comm_Error after a mismatched reply.
                    Case FuncSt.Terminate
                        mContinueFlag = False
                        RaiseEvent BotEvent(mBotExitCode)
                End Select
            End While
        End Sub

        ''' <summary>
        ''' Holds the calling state by spinning on Application.DoEvents, so form events and the
        ''' link's receive handling keep running during the wait. The timeout test comes first: if
        ''' both flags are set, the state becomes Msg_TimeOut even though a reply arrived. A reply
        ''' carrying another command is logged with the expected command, the received command and
        ''' the current state, and it sends the bot to the caller's error state.
        ''' </summary>
        Public Sub WaitOnMsg(ByVal WaitCmd As KWMsg.Cmds, ByVal NextState As FuncSt, ByVal ErrorState As FuncSt, _
                            ByVal OP As OptProc) 'Bot "wait" function

            SetBotNextState(WaitCmd, NextState, ErrorState, OP)
            While (oSCMptr.mValidMsgFlag = False And mMsgTimeOutFlag = False) 'Wait until a valid msg arrives or until the msg timeout flag is set
                Application.DoEvents()
            End While

            If mMsgTimeOutFlag = True Then 'If no response is recieved after the appropiate number of attempts, kick out of the current
                'bot loop and send an event back to the user interface
                oBotStateControl.mActiveState = FuncSt.Msg_TimeOut
            ElseIf oSCMptr.mRx_Msg.mCommand = oBotStateControl.mWaitOnCmd Then
                oBotStateControl.mActiveState = oBotStateControl.mNextState 'Valid reply has arrived, process it
                Select Case oBotStateControl.mOptionalProccess
                    Case OptProc.NoOp
                    Case OptProc.CaptureIdentifyData
                        mIdentifyForm = New frmIdentify
                        mIdentifyForm.PopulateData(oSCMptr.mRx_Msg)
                End Select
            Else
                oLogger.AddLogEntry("*SCM Err* Ex>" & CStr(WaitCmd) & "Rx>" & CStr(oSCMptr.mRx_Msg.mCommand) & "St>" & CStr( _
                                  oBotStateControl.mActiveState))
                oBotStateControl.mActiveState = oBotStateControl.mErrorState
            End If

            ' Clearing both flags after every wait is what lets the next WaitOnMsg block again;
            ' otherwise the following wait would return at once on the stale message or timeout.
            oSCMptr.mValidMsgFlag = False
            mMsgTimeOutFlag = False
        End Sub

        ''' <summary>
        ''' Records the expectation that WaitOnMsg tests when its wait ends; the enum values are
        ''' stored as integers.
        ''' </summary>
        Private Sub SetBotNextState(ByVal WaitCmd As KWMsg.Cmds, ByVal NextState As FuncSt, ByVal ErrorState As _
                                   FuncSt, ByVal OP As OptProc)
            oBotStateControl.mWaitOnCmd = WaitCmd
            oBotStateControl.mNextState = CInt(NextState)
            oBotStateControl.mErrorState = CInt(ErrorState)
            oBotStateControl.mOptionalProccess = CInt(OP)
        End Sub

        ''' <summary>
        ''' The flag stays set until a WaitOnMsg finishes, so a call made while no wait is running
        ''' makes the next wait end at once as a timeout.
        ''' </summary>
        Public Sub BotMsgTimeout()
            mMsgTimeOutFlag = True
        End Sub

        ''' <summary>
        ''' Resumes the loop at BotExit with FunctionComplete, so closing the identify window logs
        ''' off the back door and then raises BotEvent.
        ''' </summary>
        Private Sub mIdentifyForm_UserClose() Handles mIdentifyForm.UserClose
            mBotExitCode = KW_BotEventType.FunctionComplete
            oBotStateControl.mActiveState = FuncSt.BotExit
            BotStateControler()
        End Sub

        ''' <summary>
        ''' Empty: disposing the bot neither closes its form nor logs off.
        ''' </summary>
        Public Overloads Sub Dispose() Implements IDisposable.Dispose

        End Sub
    End Class
#End Region

#Region "SCM AlarmView Routine"
    ''' <summary>
    ''' Logs a user on, then collects the alarm list one record at a time into an alarm viewer
    ''' window. It lets the user cancel alarms and re-reads the list afterwards, and it logs off
    ''' when the viewer is closed. Start shows the login dialog; everything after that is driven
    ''' from the form event handlers, which set a state and call BotStateControler.
    ''' </summary>
    Private Class SCM_AlarmBot
        Implements IDisposable

        ''' <summary>
        ''' Values only need to be distinct within this enum; Proc_AlarmCancel triggers no extra
        ''' work.
        ''' </summary>
        Enum OptProc
            NoOp = 0
            ParseLogonResponce = 5
            Proc_AlarmRec = 6
            Proc_AlarmCancel = 7
            Parse_FunctionAccess = 8
        End Enum

        ''' <summary>
        ''' States from 200 up are exit paths: CommError and InvalidLogon pass through BotExit to
        ''' log off, while NoAccess and Msg_TimeOut go straight to Terminate.
        ''' </summary>
        Enum FuncSt 'List of Function States that the Alarm routine can be in
            Init = 0
            StartAlarmGathering = 1
            StreamAlarmGathering = 2
            AlarmGatheringComplete = 3
            AlmCancelResponce = 4
            UserValidated = 6
            LogonResponceError = 7
            NoAlarmsGathered = 8
            BotExit = 200
            NoAccess = 201
            Terminate = 250
            InvalidLogon = 253
            Msg_TimeOut = 254
            CommError = 255
        End Enum

        ''' <summary>
        ''' Raised from Terminate with mBotExitCode, telling the owner how the session ended.
        ''' </summary>
        Public Event BotEvent(ByVal BotEvent As KW_BotEventType)

        Public WithEvents frm_KWLogin As frmLogin
        ''' <summary>
        ''' Created with the bot; it receives records during gathering, and InitDisplay is called on
        ''' it once gathering completes.
        ''' </summary>
        Public WithEvents frmAlarmViewer As New frmAlarmView

        Private oBotStateControl As New BotState_Control
        Private oSCMptr As SCM
        Private mActiveState As FuncSt

        Private mContinueFlag As Boolean

        Private mMsgTimeOutFlag As Boolean
        Private mBotExitCode As KW_BotEventType

        Private oAlarmRecord As KWAlarm
        ''' <summary>
        ''' Records accepted since the last StartAlarmGathering; at end of list it decides between
        ''' AlarmGatheringComplete and NoAlarmsGathered.
        ''' </summary>
        Private mAlarmCt As Integer

        Private mMsgString As String


        ''' <summary>
        ''' ShowDialog is modal, so the dialog's Login and Cancel handlers, and the state loop they
        ''' start, run while this call is still waiting.
        ''' </summary>
        Public Sub Start(ByRef SCMptr As SCM)
            oSCMptr = SCMptr
            ComPacket = New KWMsg
            frm_KWLogin = New frmLogin(mSCM_KPBioModeFlag)
            frm_KWLogin.ShowDialog()
        End Sub

        ''' <summary>
        ''' Gathering asks for the first record with flag byte 1, then asks for each next record
        ''' with byte 0, while WaitOnMsg keeps the state at StreamAlarmGathering. A record reply
        ''' whose first byte is 69 ends the stream. The loop then stops at AlarmGatheringComplete
        ''' with the viewer open, or runs on to Terminate.
        ''' </summary>
        Public Sub BotStateControler()
            ComPacket = New KWMsg
            mContinueFlag = True
            While mContinueFlag
                Select Case oBotStateControl.mActiveState
                    Case FuncSt.UserValidated
                        ComPacket.mCommand = KWMsg.Cmds.AUX_GET_ALARM_LIST_START
                        ComPacket.mMsgSize = 0
                        oSCMptr.Send_KW_Msg(ComPacket, True)
                        ' Parse_FunctionAccess turns a reply whose first byte is 2 into NoAccess;
                        ' any other value continues to StartAlarmGathering.
                        WaitOnMsg(KWMsg.Cmds.AUX_GET_ALARM_LIST_START_REPLY, FuncSt.StartAlarmGathering, _
                                  FuncSt.CommError, OptProc.Parse_FunctionAccess)
                    Case FuncSt.StartAlarmGathering
                        ' Reset here because AlmCancelResponce also returns to this state to read
                        ' the list again after a cancel.
                        mAlarmCt = 0
                        ComPacket.mCommand = KWMsg.Cmds.AUX_GET_ALARM_RECORD
                        ComPacket.mMsgSize = 1
                        ' Byte 1 marks the request for the first record; StreamAlarmGathering
                        ' sends 0 for each following one.
                        ComPacket.mMsgArray(0) = 1
                        oSCMptr.Send_KW_Msg(ComPacket, True)
                        WaitOnMsg(KWMsg.Cmds.AUX_GET_ALARM_RECORD_REPLY, FuncSt.StreamAlarmGathering, _
                                  FuncSt.CommError, OptProc.Proc_AlarmRec)

                    Case FuncSt.StreamAlarmGathering
                        ComPacket.mCommand = KWMsg.Cmds.AUX_GET_ALARM_RECORD
                        ComPacket.mMsgSize = 1
                        ComPacket.mMsgArray(0) = 0
                        oSCMptr.Send_KW_Msg(ComPacket, True)
                        ' The next state is this same state, so the loop keeps asking; only
                        ' Proc_AlarmRec's end-of-list or error branches change it. Example: with
                        ' three alarms, requests go out with 1, 0, 0, 0, and four replies arrive:
                        ' three records, then 69. That leaves mAlarmCt at 3 and the state at
                        ' AlarmGatheringComplete.
                        WaitOnMsg(KWMsg.Cmds.AUX_GET_ALARM_RECORD_REPLY, FuncSt.StreamAlarmGathering, _
                                  FuncSt.CommError, OptProc.Proc_AlarmRec)

                    Case FuncSt.AlarmGatheringComplete
                        frmAlarmViewer.TopMost = True
                        ' Paired with ActivatePingTimer(False) in Bot_CleanExit. Clearing
                        ' mContinueFlag below leaves the session logged on while the viewer is in
                        ' use.
                        frmAlarmViewer.ActivatePingTimer(True)
                        frmAlarmViewer.InitDisplay()
                        mContinueFlag = False

                    Case FuncSt.AlmCancelResponce
                        ' Clears the viewer before the list is gathered again from the first
                        ' record.
                        frmAlarmViewer.ResetDisplay()
                        oBotStateControl.mActiveState = FuncSt.StartAlarmGathering

                    Case FuncSt.NoAlarmsGathered
                        ' The text is fetched by key "2571" through gf_Get_GlobalString; after the
                        ' box is dismissed, the bot logs off and reports FunctionComplete.
                        mMsgString = gf_Get_GlobalString("2571")
                        MsgBox(mMsgString, MsgBoxStyle.SystemModal)
                        oBotStateControl.mActiveState = FuncSt.BotExit
                        mBotExitCode = KW_BotEventType.FunctionComplete

                    Case FuncSt.CommError
                        mBotExitCode = KW_BotEventType.Comm_Error
                        oBotStateControl.mActiveState = FuncSt.BotExit
                    Case FuncSt.Msg_TimeOut
                        'Send special Event back to AlarmView to notify KW is not responding
                        mBotExitCode = KW_BotEventType.KWNotResponding
                        oBotStateControl.mActiveState = FuncSt.Terminate
                    Case FuncSt.InvalidLogon
                        mBotExitCode = KW_BotEventType.Invalid_Logon
                        oBotStateControl.mActiveState = FuncSt.BotExit
                    Case FuncSt.LogonResponceError
                        ' Unlike the identify bot, a busy reply here goes through BotExit, so
                        ' LogOff is sent before SystemBusy is raised.
                        If oSCMptr.mRx_Msg.mCommand = KWMsg.Cmds.AUX_ERROR And oSCMptr.mRx_Msg.mMsgArray(0) = 3 Then
                            mBotExitCode = KW_BotEventType.SystemBusy
                            oBotStateControl.mActiveState = FuncSt.BotExit
                        Else
                            oBotStateControl.mActiveState = FuncSt.CommError
                        End If

                    ' Skips LogOff and reports NoAccess.
                    Case FuncSt.NoAccess
                        oBotStateControl.mActiveState = FuncSt.Terminate
                        mBotExitCode = KW_BotEventType.NoAccess

                    Case FuncSt.BotExit
                        oSCMptr.LogOff()
                        ' Reply or error both lead to Terminate; a timeout runs through
                        ' Msg_TimeOut, which overwrites the exit code with KWNotResponding.
                        WaitOnMsg(KWMsg.Cmds.AUX_LOGOFF_REPLY, FuncSt.Terminate, FuncSt.Terminate, OptProc.NoOp)

                    Case FuncSt.Terminate
                        ' Forms are closed before BotEvent is raised, so the owner's handler runs
                        ' after the login dialog and viewer are closed.
                        Bot_CleanExit()
                        mContinueFlag = False
                        RaiseEvent BotEvent(mBotExitCode)
                End Select
            End While
        End Sub

        Private Sub SetBotNextState(ByVal WaitCmd As KWMsg.Cmds, ByVal NextState As FuncSt, ByVal ErrorState As _
                                   FuncSt, ByVal OP As OptProc)
            oBotStateControl.mWaitOnCmd = WaitCmd
            oBotStateControl.mNextState = CInt(NextState)
            oBotStateControl.mErrorState = CInt(ErrorState)
            oBotStateControl.mOptionalProccess = CInt(OP)
        End Sub

        ''' <summary>
        ''' Same wait as in the identify bot; the optional steps below can override the next state
        ''' even when the command matched.
        ''' </summary>
        Public Sub WaitOnMsg(ByVal WaitCmd As KWMsg.Cmds, ByVal NextState As FuncSt, ByVal ErrorState As FuncSt, _
                            ByVal OP As OptProc) 'Bot "wait" function

            SetBotNextState(WaitCmd, NextState, ErrorState, OP)
            While (oSCMptr.mValidMsgFlag = False And mMsgTimeOutFlag = False) 'Wait until a valid msg arrives or until the msg timeout flag is set
                Application.DoEvents()
            End While

            If mMsgTimeOutFlag = True Then 'If no response is recieved after the appropiate number of attempts, kick out of the current
                'bot loop and send an event back to the user interface
                oBotStateControl.mActiveState = FuncSt.Msg_TimeOut
            ElseIf oSCMptr.mRx_Msg.mCommand = oBotStateControl.mWaitOnCmd Then
                oBotStateControl.mActiveState = oBotStateControl.mNextState 'Valid reply has arrived, process it
                Select Case oBotStateControl.mOptionalProccess
                    Case OptProc.NoOp
                    Case OptProc.ParseLogonResponce
                        ' Any nonzero first byte in the logon reply is handled as a rejected
                        ' logon.
                        If oSCMptr.mRx_Msg.mMsgArray(0) <> 0 Then
                            oBotStateControl.mActiveState = FuncSt.InvalidLogon
                        End If
                    Case OptProc.Proc_AlarmRec
                        ' First byte 0 marks a record. The whole message goes to Rehydrate, and
                        ' the record is added to the viewer; the state stays at
                        ' StreamAlarmGathering so the next record is fetched.
                        If oSCMptr.mRx_Msg.mMsgArray(0) = 0 Then
                            oAlarmRecord = New KWAlarm
                            oAlarmRecord.Reset()
                            oAlarmRecord.Rehydrate(oSCMptr.mRx_Msg)
                            frmAlarmViewer.AddAlarm(oAlarmRecord)
                            mAlarmCt += 1
                        ElseIf oSCMptr.mRx_Msg.mMsgArray(0) = 69 Then 'alarm list complete message 69 == E ==> end of list
                            If mAlarmCt > 0 Then
                                oBotStateControl.mActiveState = FuncSt.AlarmGatheringComplete
                            Else
                                oBotStateControl.mActiveState = FuncSt.NoAlarmsGathered
                            End If
                        Else
                            ' Any other first byte ends gathering in the caller's error state,
                            ' which is CommError for both gathering requests.
                            oBotStateControl.mActiveState = oBotStateControl.mErrorState
                        End If

                    Case OptProc.Proc_AlarmCancel

                    Case OptProc.Parse_FunctionAccess
                        ' Only the value 2 blocks access.
                        If oSCMptr.mRx_Msg.mMsgArray(0) = 2 Then
                            oBotStateControl.mActiveState = FuncSt.NoAccess
                        End If

                End Select
            Else
                oLogger.AddLogEntry("*SCM Err* Ex>" & CStr(WaitCmd) & "Rx>" & CStr(oSCMptr.mRx_Msg.mCommand) & "St>" & CStr( _
                                  oBotStateControl.mActiveState))
                oBotStateControl.mActiveState = oBotStateControl.mErrorState
            End If

            oSCMptr.mValidMsgFlag = False
            mMsgTimeOutFlag = False
        End Sub

        Public Overloads Sub Dispose() Implements IDisposable.Dispose

        End Sub

        ''' <summary>
        ''' Runs on every Terminate, including after a login cancel, so each form reference is
        ''' checked before its flag is set and Close is called.
        ''' </summary>
        Private Sub Bot_CleanExit()
            If Not frm_KWLogin Is Nothing Then
                frm_KWLogin.Visible = False
                frm_KWLogin.mParentShutdownRequest = True
                frm_KWLogin.Close()
            End If

            If Not frmAlarmViewer Is Nothing Then
                frmAlarmViewer.ActivatePingTimer(False)
                frmAlarmViewer.mCloseFlag = True
                frmAlarmViewer.Close()
            End If
        End Sub

        ''' <summary>
        ''' A negative PIN selects fingerprint logon: DoFingerPrintLogon gets the user ID and the
        ''' unit serial, passed through Val so that non-numeric text gives 0, and a negative result
        ''' is handled as no match. Both logon paths wait for the logon reply before hiding the
        ''' dialog, so the loop starts at UserValidated, InvalidLogon or LogonResponceError as the
        ''' reply decided. Example: PIN -1 with a fingerprint result of -1 sends no LogOn; the state
        ''' goes to InvalidLogon, and BotExit then still sends LogOff.
        ''' </summary>
        Private Sub frm_KWLogin_Login(ByVal UID As Integer, ByVal PIN As Integer) Handles frm_KWLogin.Login
            Dim NewPIN As Integer
            If PIN < 0 Then
                NewPIN = oFP_Mgr.DoFingerPrintLogon(UID, CLng(Val(oKWConfigMgr.KW_Info.mSerial)))
                If NewPIN >= 0 Then
                    oSCMptr.LogOn(UID, NewPIN)
                    WaitOnMsg(KWMsg.Cmds.AUX_LOGON_REPLY, FuncSt.UserValidated, FuncSt.LogonResponceError, OptProc.ParseLogonResponce)
                    frm_KWLogin.Visible = False
                    ' Lets pending window messages, such as the dialog being hidden, be processed
                    ' before the loop takes over.
                    Application.DoEvents()
                    BotStateControler()
                Else 'Finger Print is NOT a match, set bot invalid logout
                    oBotStateControl.mActiveState = FuncSt.InvalidLogon
                    BotStateControler()
                End If
            Else 'Login via Key Pad entry 
                oSCMptr.LogOn(UID, PIN)
                WaitOnMsg(KWMsg.Cmds.AUX_LOGON_REPLY, FuncSt.UserValidated, FuncSt.LogonResponceError, OptProc.ParseLogonResponce)
                frm_KWLogin.Visible = False
                Application.DoEvents()
                Call BotStateControler()
            End If
        End Sub

        ''' <summary>
        ''' Goes straight to Terminate with UserCancel; no logon was sent, so no LogOff is needed.
        ''' </summary>
        Private Sub frm_KWLogin_Cancel() Handles frm_KWLogin.Cancel
            oBotStateControl.mActiveState = FuncSt.Terminate
            mBotExitCode = KW_BotEventType.UserCancel
            BotStateControler()
        End Sub

        ''' <summary>
        ''' Closing the viewer logs off and reports FunctionComplete; Bot_CleanExit then closes the
        ''' viewer itself with mCloseFlag set.
        ''' </summary>
        Private Sub frmAlarmViewer_Cancel() Handles frmAlarmViewer.Cancel
            oBotStateControl.mActiveState = FuncSt.BotExit
            mBotExitCode = KW_BotEventType.FunctionComplete
            BotStateControler()
        End Sub

        ''' <summary>
        ''' Each list entry becomes two bytes: the gf_GetHighByte result at index i*2 and the
        ''' gf_GetLowByte result at i*2+1, so entry 3 fills bytes 6 and 7. The reply leads to
        ''' AlmCancelResponce, which re-reads the whole list.
        ''' </summary>
        Private Sub frmAlarmViewer_CancelAlarms(ByVal AlmCancelList() As Integer) Handles frmAlarmViewer.CancelAlarms
            Dim i As Integer
            ComPacket.mCommand = KWMsg.Cmds.AUX_CANCEL_ALARM_LIST_REQ
            ComPacket.mMsgSize = 200 '100 ushorts == 200 Bytes
            For i = 0 To 100
                ComPacket.mMsgArray(CInt(i * 2)) = gf_GetHighByte(AlmCancelList(i))
                ComPacket.mMsgArray(CInt(i * 2 + 1)) = gf_GetLowByte(AlmCancelList(i))
            Next
            oSCMptr.Send_KW_Msg(ComPacket, True)
            WaitOnMsg(KWMsg.Cmds.AUX_CANCEL_ALARM_LIST_REPLY, FuncSt.AlmCancelResponce, FuncSt.CommError, _
                      OptProc.Proc_AlarmCancel)
            BotStateControler()
        End Sub

        ''' <summary>
        ''' Sends a ping that calls no WaitOnMsg, so the state loop is not entered or advanced here.
        ''' </summary>
        Private Sub frmAlarmViewer_PingKW() Handles frmAlarmViewer.PingKW
            oSCMptr.Ping_NoReply()
        End Sub

        Public Sub BotMsgTimeout()
            mMsgTimeOutFlag = True
        End Sub

    End Class

#End Region

#Region "SCM SetupData Routine"
    Partial Private Class SCM_SetupBot
        Implements IDisposable

        ''' <summary>
        ''' Uses BotEventEventHandler, the delegate declared in the identify bot.
        ''' </summary>
        Public Event BotEvent As BotEventEventHandler
        Public WithEvents frm_KWLogin As frmLogin
        Private WithEvents frm_Setup As frmSetup
        Private oBotStateControl As New BotState_Control
        Private oSCMptr As SCM
        Private mActiveState As FuncSt

        Private mContinueFlag As Boolean

        Private mMsgTimeOutFlag As Boolean
        Private mBotExitCode As KW_BotEventType

        Private mAlarmCt As Integer
        Private oTime As Date
        Private oDate As Date
        Private mDateFormat As Integer
        Private mTimeFormat As Integer
        Private mValidSlaveSetting As Boolean
        Private mValidCardSetting As Boolean
        Private mFD_PingSupport As Boolean
        Private mTimerMode As TimerModes
        Private mPingTimeOutCounter As Integer
        ''' <summary>
        ''' Fires KW_Status_OnTimer every 250 ms, but only while enabled.
        ''' </summary>
        Private oPollingTimer As New System.Timers.Timer

        Public Sub New()
            ' Polls every 250 ms once enabled; Elapsed is raised on the setup window's thread (its
            ' SynchronizingObject, set when the window is made).
            oPollingTimer.Interval = 250D
            ' Created disabled, so KW_Status_OnTimer runs only after Enabled is set to True.
            oPollingTimer.Enabled = False
            AddHandler oPollingTimer.Elapsed, AddressOf Me.KW_Status_OnTimer
        End Sub

        ''' <summary>
        ''' Shows the login dialog modally, as the alarm bot does; the call returns only when the
        ''' dialog closes.
        ''' </summary>
        Public Sub Start(ByRef SCMptr As SCM)
            oSCMptr = SCMptr
            ComPacket = New KWMsg
            frm_KWLogin = New frmLogin(mSCM_KPBioModeFlag)
            frm_KWLogin.ShowDialog()
        End Sub
    End Class
#End Region

End Class
