' Drives a session with a KW unit through a state machine in two nested bot classes. Each state
' sends one KWMsg command through the shared SCM object and calls WaitOnMsg. WaitOnMsg records the
' expected reply, the next and error states and a post-processing step, then pumps form events
' until a reply or a timeout arrives and sets the next state. BotStateControler loops over
' oBotStateControl.mActiveState until a state clears mContinueFlag, and it is re-entered from
' login, form and timer handlers that set a state first. In the setup bot, a validated login
' gathers time, options, card reader and slave data into frmSetup. The bot then rests while a
' timer pings the unit or polls its status, sharing ComPacket, oPollingTimer and flags such as
' mValidCardSetting across calls.
Option Strict Off
Option Explicit On 
Imports System.IO.File
Imports System.Convert
Imports System.Threading
Imports System.Math
Imports System.Timers
Partial Public Class SCM_ControlMgr

    Partial Private Class SCM_SetupBot
        Implements IDisposable
        ''' <summary>
        ''' Signature for BotEvent handlers; the bot raises the event from Terminate with
        ''' mBotExitCode as the reason it ended.
        ''' </summary>
        Public Delegate Sub BotEventEventHandler(ByVal BotEvent As KW_BotEventType)
        ''' <summary>
        ''' States of BotStateControler. WaitOnMsg writes these values as integers into the error
        ''' log, so renumbering changes log output; the values from &amp;HFA up form the error and
        ''' exit path.
        ''' </summary>
        Public Enum FuncSt
            Init = &H0
            UserValidated = &H5
            StartSetupGathering_1 = &HA
            StartSetupGathering_2 = &HB
            StartSetupGathering_3 = &HC
            StartSetupGathering_4 = &HD
            ShowInfo = &H14
            RefreshDoorStatus = &H15
            SetTime_DateP1 = &H32
            SetTime_DateP2 = &H33
            Hold_And_Ping = &H63
            WaitAndHold = &H64
            WaitForSMComplete = &H65
            PollingForStatus = &H66
            BotExit = &HC8

            Terminate = &HFA
            LogonResponceError = &HFB
            InvalidLogon = &HFD
            Msg_TimeOut = &HFE
            CommError = &HFF

        End Enum
        ''' <summary>
        ''' Selects what WaitOnMsg does with a reply whose command matched. The step can overrule
        ''' the next state, for example ParseLogonResponce turns a nonzero status byte into
        ''' InvalidLogon.
        ''' </summary>
        Public Enum OptProc
            NoOp = &H0
            ParseStartResponce = &H1
            ParseLogonResponce = &H5
            LatchTimeDateInfo = &HA
            LatchSetupOptions = &HB
            LatchCardReaderType = &HC
            LatchSlaveInfo = &HD
            ParseUpdateResponce = &H19
            ParseSlaveSettingResponce = &H1A
            ParsePollingStatus = &H1B
        End Enum

        ''' <summary>
        ''' Runs states one after another until a state clears mContinueFlag. States that send a
        ''' command leave the choice of next state to WaitOnMsg; the other states set mActiveState
        ''' themselves. Callers set mActiveState before calling, and each call starts with a new
        ''' ComPacket.
        ''' </summary>
        Public Sub BotStateControler()
            ComPacket = New KWMsg
            mContinueFlag = True
            While mContinueFlag
                Select Case oBotStateControl.mActiveState
                    Case FuncSt.UserValidated
                        ' The form is built before the start command is sent, because
                        ' ParseStartResponce latches the serial data into it.
                        frm_Setup = New frmSetup
                        ' Polls and pings run on the window's thread, as Mono's forms need.
                        oPollingTimer.SynchronizingObject = frm_Setup
                        ComPacket.mCommand = KWMsg.Cmds.AUX_SETUP_START
                        ComPacket.mMsgSize = 0
                        oSCMptr.Send_KW_Msg(ComPacket, True)
                        ' The start reply decides which gathering steps run, since its parsing
                        ' sets mValidCardSetting, mValidSlaveSetting and mFD_PingSupport.
                        WaitOnMsg(KWMsg.Cmds.AUX_SETUP_START_REPLY, FuncSt.StartSetupGathering_1, _
                                  FuncSt.CommError, OptProc.ParseStartResponce)

                    Case FuncSt.StartSetupGathering_1
                        ComPacket.mCommand = KWMsg.Cmds.AUX_GET_SYSTEM_TIME_DATE
                        ComPacket.mMsgSize = 0
                        oSCMptr.Send_KW_Msg(ComPacket, True)
                        WaitOnMsg(KWMsg.Cmds.AUX_GET_SYSTEM_TIME_DATE_REPLY, FuncSt.StartSetupGathering_2, _
                                 FuncSt.CommError, OptProc.LatchTimeDateInfo)

                    Case FuncSt.StartSetupGathering_2
                        ComPacket.mCommand = KWMsg.Cmds.AUX_GETSET_SETUP_OPTIONS
                        ' Byte 0 = 0 makes the GETSET command read the options;
                        ' frm_Setup_UpdateSettings sends 1 to write them.
                        ComPacket(0) = 0
                        ComPacket.mMsgSize = 1
                        oSCMptr.Send_KW_Msg(ComPacket, True)
                        WaitOnMsg(KWMsg.Cmds.AUX_GETSET_SETUP_OPTIONS_REPLY, FuncSt.StartSetupGathering_3, _
                                FuncSt.CommError, OptProc.LatchSetupOptions)

                    Case FuncSt.StartSetupGathering_3
                        ' When the start reply was 8 bytes or shorter this step sends nothing, and
                        ' the loop runs the next case straight away.
                        If mValidCardSetting = True Then
                            ComPacket.mCommand = KWMsg.Cmds.AUX_GETSET_CARDREADER_TYPE
                            ComPacket(0) = 0
                            ComPacket.mMsgSize = 1
                            oSCMptr.Send_KW_Msg(ComPacket, True)
                            WaitOnMsg(KWMsg.Cmds.AUX_GETSET_CARDREADER_TYPE_REPLY, FuncSt.StartSetupGathering_4, _
                                    FuncSt.CommError, OptProc.LatchCardReaderType)
                        Else
                            oBotStateControl.mActiveState = FuncSt.StartSetupGathering_4
                        End If


                    Case FuncSt.StartSetupGathering_4
                        If mValidSlaveSetting = True Then
                            ComPacket.mCommand = KWMsg.Cmds.AUX_GET_SYS_SLAVE_SETTINGS
                            ComPacket.mMsgSize = 0
                            oSCMptr.Send_KW_Msg(ComPacket, True)
                            ' Both the next and the error state are ShowInfo, so a wrong reply
                            ' here still shows the form; only a timeout leaves through
                            ' Msg_TimeOut.
                            WaitOnMsg(KWMsg.Cmds.AUX_GET_SYS_SLAVE_SETTINGS_REPLY, FuncSt.ShowInfo, _
                                 FuncSt.ShowInfo, OptProc.LatchSlaveInfo)
                        Else
                            oBotStateControl.mActiveState = FuncSt.ShowInfo
                        End If


                    ' Reached from polling when the status byte has bits 0 and 1 both set. It
                    ' rereads the slave data and returns to ShowInfo, which redraws and shows the
                    ' form again.
                    Case FuncSt.RefreshDoorStatus
                        ComPacket.mCommand = KWMsg.Cmds.AUX_GET_SYS_SLAVE_SETTINGS
                        ComPacket.mMsgSize = 0
                        oSCMptr.Send_KW_Msg(ComPacket, True)
                        WaitOnMsg(KWMsg.Cmds.AUX_GET_SYS_SLAVE_SETTINGS_REPLY, FuncSt.ShowInfo, _
                                FuncSt.CommError, OptProc.LatchSlaveInfo)

                    Case FuncSt.ShowInfo
                        ' ShowInfo runs again after each door refresh. Show is non-modal, so the
                        ' loop carries on and later work comes from the form's events.
                        frm_Setup.DisplayGUI_Data()
                        frm_Setup.Show()

                        ' Without ping support the loop simply ends and no timer is started here;
                        ' only form events move the bot on.
                        If mFD_PingSupport = True Then
                            oBotStateControl.mActiveState = FuncSt.Hold_And_Ping
                        Else
                            mContinueFlag = False
                        End If

                    Case FuncSt.SetTime_DateP1
                        ComPacket.mCommand = KWMsg.Cmds.AUX_UPD_SYSTEM_TIME
                        ComPacket(0) = gf_GetLowByte(oTime.Hour)
                        ComPacket(1) = gf_GetLowByte(oTime.Minute)
                        ComPacket(2) = gf_GetLowByte(oTime.Second)
                        ComPacket(3) = gf_GetLowByte(mTimeFormat)
                        ComPacket.mMsgSize = 4
                        oSCMptr.Send_KW_Msg(ComPacket, True)
                        WaitOnMsg(KWMsg.Cmds.AUX_UPD_SYSTEM_TIME_REPLY, FuncSt.SetTime_DateP2, _
                               FuncSt.CommError, OptProc.ParseUpdateResponce)


                    Case FuncSt.SetTime_DateP2
                        ComPacket.mCommand = KWMsg.Cmds.AUX_UPD_SYSTEM_DATE
                        ComPacket(0) = gf_GetLowByte(oDate.Day)
                        ComPacket(1) = gf_GetLowByte(oDate.Month)
                        ' The unit receives the year as an offset from 2000, so 2024 sends 24; any
                        ' year up to 2000 sends 0.
                        If oDate.Year > 2000 Then
                            ComPacket(2) = gf_GetLowByte(oDate.Year - 2000)
                        Else
                            ComPacket(2) = 0
                        End If

                        ComPacket(3) = gf_GetLowByte(mDateFormat)
                        ComPacket.mMsgSize = 4
                        oSCMptr.Send_KW_Msg(ComPacket, True)
                        WaitOnMsg(KWMsg.Cmds.AUX_UPD_SYSTEM_DATE_REPLY, FuncSt.WaitAndHold, _
                              FuncSt.CommError, OptProc.ParseUpdateResponce)


                    Case FuncSt.WaitAndHold
                        ' Each confirmed update ends here. Zeroing the counter restarts the idle
                        ' count, so the bot exits only after 19 pings with no update between them.
                        mPingTimeOutCounter = 0
                        mContinueFlag = False


                    ' Both states arm the timer in poll mode; KW_Status_OnTimer sends the first
                    ' status request 1500 ms later and reschedules itself.
                    Case FuncSt.WaitForSMComplete, FuncSt.PollingForStatus
                        mTimerMode = TimerModes.POLL_FOR_STATUS
                        oPollingTimer.Interval = 1500
                        oPollingTimer.Enabled = True
                        mContinueFlag = False


                    Case FuncSt.Hold_And_Ping
                        ' The first ping follows 5000 ms after this; KW_Status_OnTimer sets 10000
                        ' ms for each later one.
                        mTimerMode = TimerModes.PING_NO_REPLY
                        mPingTimeOutCounter = 0
                        mContinueFlag = False
                        oPollingTimer.Interval = 5000
                        oPollingTimer.Enabled = True
                        mContinueFlag = False

                    Case FuncSt.CommError
                        mBotExitCode = KW_BotEventType.Comm_Error
                        oBotStateControl.mActiveState = FuncSt.BotExit

                    Case FuncSt.Msg_TimeOut
                        ' A timeout skips BotExit, so no LogOff is sent. The same happens when the
                        ' LogOff reply itself times out, and the exit code is then replaced by
                        ' KWNotResponding.
                        mBotExitCode = KW_BotEventType.KWNotResponding
                        oBotStateControl.mActiveState = FuncSt.Terminate

                    Case FuncSt.InvalidLogon
                        mBotExitCode = KW_BotEventType.Invalid_Logon
                        oBotStateControl.mActiveState = FuncSt.BotExit

                    Case FuncSt.LogonResponceError
                        ' An AUX_ERROR reply with code 3 in byte 0 is reported as SystemBusy, and
                        ' any other wrong reply counts as a comm error. And does not
                        ' short-circuit, so byte 0 is read even when the command differs.
                        If (oSCMptr.mRx_Msg.mCommand = KWMsg.Cmds.AUX_ERROR And _
                           oSCMptr.mRx_Msg(0) = 3) Then
                            mBotExitCode = KW_BotEventType.SystemBusy
                            oBotStateControl.mActiveState = FuncSt.BotExit
                        Else
                            oBotStateControl.mActiveState = FuncSt.CommError
                        End If

                    Case FuncSt.BotExit
                        ' The timer is stopped first so no poll or ping starts during logoff. Both
                        ' outcomes of the reply lead to Terminate.
                        oPollingTimer.Enabled = False
                        oSCMptr.LogOff()
                        WaitOnMsg(KWMsg.Cmds.AUX_LOGOFF_REPLY, FuncSt.Terminate, _
                                   FuncSt.Terminate, OptProc.NoOp)

                    Case FuncSt.Terminate
                        Bot_CleanExit()
                        mContinueFlag = False

                        ' Raised after the forms are closed, as the bot's single report of how it
                        ' ended.
                        RaiseEvent BotEvent(mBotExitCode)
                End Select
            End While
        End Sub
        ''' <summary>
        ''' Stores the wait target in oBotStateControl, where WaitOnMsg reads it back once the reply
        ''' arrives.
        ''' </summary>
        Private Sub SetBotNextState(ByVal WaitCmd As KWMsg.Cmds, ByVal NextState As SCM_SetupBot.FuncSt, _
                                    ByVal ErrorState As SCM_SetupBot.FuncSt, ByVal OP As SCM_SetupBot.OptProc)
            oBotStateControl.mWaitOnCmd = WaitCmd
            oBotStateControl.mNextState = NextState
            oBotStateControl.mErrorState = ErrorState
            oBotStateControl.mOptionalProccess = OP
        End Sub


        ''' <summary>
        ''' Sets mActiveState from the outcome: a timeout wins over any reply, a matching command
        ''' goes to NextState and then through OP, and any other command is logged and goes to
        ''' ErrorState. It does not run the next state itself; the calling loop or BotStateControler
        ''' does.
        ''' </summary>
        Public Sub WaitOnMsg(ByVal WaitCmd As KWMsg.Cmds, ByVal NextState As SCM_SetupBot.FuncSt, _
                    ByVal ErrorState As SCM_SetupBot.FuncSt, ByVal OP As SCM_SetupBot.OptProc)
            SetBotNextState(WaitCmd, NextState, ErrorState, OP)
            ' The wait spins on Application.DoEvents, so form events can run while it waits. The
            ' polling timer is held off meanwhile, as its poll or ping would take over the wait,
            ' and runs again after it. The wait ends only when a valid message arrives or
            ' BotMsgTimeout sets the timeout flag.
            Dim TimerWasOn As Boolean = oPollingTimer.Enabled
            oPollingTimer.Enabled = False
            While oSCMptr.mValidMsgFlag = False And mMsgTimeOutFlag = False
                Application.DoEvents()
            End While
            oPollingTimer.Enabled = TimerWasOn
            If mMsgTimeOutFlag = True Then
                oBotStateControl.mActiveState = FuncSt.Msg_TimeOut
            ElseIf oSCMptr.mRx_Msg.mCommand = oBotStateControl.mWaitOnCmd Then
                oBotStateControl.mActiveState = oBotStateControl.mNextState
                Select Case oBotStateControl.mOptionalProccess

                    Case OptProc.NoOp

                    Case OptProc.ParseLogonResponce
                        If oSCMptr.mRx_Msg(0) <> 0 Then
                            oBotStateControl.mActiveState = FuncSt.InvalidLogon
                        End If

                    Case OptProc.ParseStartResponce

                        If oSCMptr.mRx_Msg(0) <> 0 Then
                            oBotStateControl.mActiveState = FuncSt.InvalidLogon
                        Else
                            ' A start reply of 9 bytes or more carries the extra data, and a value
                            ' of 2 or more in byte 8 means the unit takes pings. With 8 bytes or
                            ' fewer, mFD_PingSupport keeps its earlier value.
                            If oSCMptr.mRx_Msg.mMsgSize > 8 Then
                                mValidSlaveSetting = True
                                mValidCardSetting = True
                                If oSCMptr.mRx_Msg(8) >= 2 Then
                                    mFD_PingSupport = True
                                Else
                                    mFD_PingSupport = False
                                End If
                            Else
                                mValidSlaveSetting = False
                                mValidCardSetting = False
                            End If
                            frm_Setup.LatchSN(oSCMptr.mRx_Msg, oKWConfigMgr.KW_Info.mKWName)
                        End If

                    Case OptProc.LatchTimeDateInfo
                        frm_Setup.TimeDateInfo(oSCMptr.mRx_Msg)

                    Case OptProc.LatchSetupOptions
                        frm_Setup.SetupInfo(oSCMptr.mRx_Msg)

                    Case OptProc.LatchCardReaderType
                        frm_Setup.SetupInfo_CR_Type(oSCMptr.mRx_Msg(2)) ' Array position 2 Value not other than this
                    Case OptProc.LatchSlaveInfo
                        frm_Setup.SlaveSettingInfo(oSCMptr.mRx_Msg)

                    Case OptProc.ParseUpdateResponce

                    Case OptProc.ParseSlaveSettingResponce
                        If oSCMptr.mRx_Msg(0) <> 0 Then

                        Else

                        End If

                    Case OptProc.ParsePollingStatus
                        ' Bit 1 gates the check. Status 3 asks for a door refresh and stops the
                        ' timer, and status 2 re-arms the timer at 333 ms. With bit 1 clear the
                        ' state stays PollingForStatus, so a byte of 1 changes nothing here.
                        If (oSCMptr.mRx_Msg(0) And 2) <> 0 Then
                            If (oSCMptr.mRx_Msg(0) And 1) <> 0 Then
                                oBotStateControl.mActiveState = FuncSt.RefreshDoorStatus
                                oPollingTimer.Enabled = False
                            Else
                                oPollingTimer.Interval = 333
                                oPollingTimer.Enabled = True
                            End If
                        End If

                End Select

            Else
                ' Logs the expected command, the received command and the state that was waiting,
                ' all as integers, before the state is switched to the error state.
                oLogger.AddLogEntry("*SCM Err* Ex>" & CInt(WaitCmd) & "Rx>" & CInt(oSCMptr.mRx_Msg.mCommand) & "St>" & _
                                    CInt(oBotStateControl.mActiveState))
                oBotStateControl.mActiveState = oBotStateControl.mErrorState
            End If
            ' Both flags are cleared on every path, so the next wait does not end at once on this
            ' reply or timeout.
            oSCMptr.mValidMsgFlag = False
            mMsgTimeOutFlag = False
        End Sub


        Public Sub Dispose() Implements System.IDisposable.Dispose
        End Sub
        ''' <summary>
        ''' Stops the timer so no further poll or ping is sent, then hides and closes whichever
        ''' forms exist. The shutdown flag is set before Close, so it is already true while each
        ''' form closes.
        ''' </summary>
        Private Sub Bot_CleanExit()
            oPollingTimer.Enabled = False
            If Not frm_KWLogin Is Nothing Then
                frm_KWLogin.Visible = False
                frm_KWLogin.mParentShutdownRequest = True
                frm_KWLogin.Close()
            End If
            If Not frm_Setup Is Nothing Then
                frm_Setup.Visible = False
                frm_Setup.mParentShutdownRequest = True
                frm_Setup.Close()
            End If
        End Sub

        Private Sub frm_KWLogin_Login(ByVal UID As Integer, ByVal PIN As Integer) Handles frm_KWLogin.Login
            ' A negative PIN selects fingerprint logon. The value that DoFingerPrintLogon returns
            ' is sent in place of the PIN, and a negative result counts as an invalid logon. The
            ' serial goes through Val, so "1234" gives 1234 and text without leading digits gives
            ' 0.
            If PIN < 0 Then ' Scanning for user BIO data
                Dim mTEK As Integer = oFP_Mgr.DoFingerPrintLogon(UID, CLng(Val(oKWConfigMgr.KW_Info.mSerial)))
                If mTEK >= 0 Then
                    oSCMptr.LogOn(UID, mTEK)
                    WaitOnMsg(KWMsg.Cmds.AUX_LOGON_REPLY, FuncSt.UserValidated, _
                              FuncSt.LogonResponceError, OptProc.ParseLogonResponce)



                    ' The login form is hidden and pending events run before the state machine
                    ' starts from the state WaitOnMsg chose: UserValidated, InvalidLogon,
                    ' LogonResponceError or Msg_TimeOut.
                    frm_KWLogin.Visible = False
                    Application.DoEvents()
                    BotStateControler()
                Else
                    ' No logon was sent, yet InvalidLogon still goes through BotExit, which sends
                    ' LogOff.
                    oBotStateControl.mActiveState = FuncSt.InvalidLogon
                    BotStateControler()
                End If
            Else
                oSCMptr.LogOn(UID, PIN)
                WaitOnMsg(KWMsg.Cmds.AUX_LOGON_REPLY, FuncSt.UserValidated, _
                          FuncSt.LogonResponceError, OptProc.ParseLogonResponce)

                frm_KWLogin.Visible = False
                Application.DoEvents()
                BotStateControler()
            End If
        End Sub

        Private Sub frm_KWLogin_Cancel() Handles frm_KWLogin.Cancel
            ' Cancel goes straight to Terminate, so no LogOff is sent.
            oBotStateControl.mActiveState = FuncSt.Terminate
            mBotExitCode = KW_BotEventType.UserCancel
            BotStateControler()
        End Sub
        ''' <summary>
        ''' Chooses what KW_Status_OnTimer does on each tick; the last state that armed the timer
        ''' sets the mode.
        ''' </summary>
        Public Enum TimerModes
            POLL_FOR_STATUS
            PING_NO_REPLY
        End Enum
        ''' <summary>
        ''' Handles both polling and pinging. It disables the timer first so no second tick fires
        ''' while it sends or waits, and it re-arms the timer only when the bot stays idle.
        ''' </summary>
        Private Sub KW_Status_OnTimer(ByVal source As Object, _
                   ByVal e As System.Timers.ElapsedEventArgs)
            oPollingTimer.Enabled = False
            ComPacket.Reset()
            If mTimerMode = TimerModes.POLL_FOR_STATUS Then
                ComPacket.mCommand = KWMsg.Cmds.AUX_GET_SM_STATUS_SLASH_CONT
                ComPacket.mMsgSize = 0
                oSCMptr.Send_KW_Msg(ComPacket, True)
                ' The timer is off at this point, so WaitOnMsg leaves it off; re-arming happens
                ' below or in ParsePollingStatus.
                WaitOnMsg(KWMsg.Cmds.AUX_GET_SM_STATUS_SLASH_CONT_REPLY, FuncSt.PollingForStatus, _
                          FuncSt.CommError, OptProc.ParsePollingStatus)
                ' Only RefreshDoorStatus, CommError and Msg_TimeOut re-enter the state machine. Any
                ' other resulting state keeps polling every 333 ms.
                If oBotStateControl.mActiveState = FuncSt.RefreshDoorStatus Or _
                   oBotStateControl.mActiveState = FuncSt.CommError Or _
                   oBotStateControl.mActiveState = FuncSt.Msg_TimeOut Then
                    BotStateControler()
                Else
                    oPollingTimer.Interval = 333
                    oPollingTimer.Enabled = True
                End If
            ElseIf mTimerMode = TimerModes.PING_NO_REPLY Then
                mPingTimeOutCounter += 1
                ComPacket.mCommand = KWMsg.Cmds.AUX_FRONTDOOR_PING_NO_REPLY
                ComPacket.mMsgSize = 0
                ' The ping is sent with False as the second argument, and no reply is awaited.
                oSCMptr.Send_KW_Msg(ComPacket, False)
                ' Nineteen ticks with no update between them end the session normally. The first
                ' tick comes after 5 s and each of the other 18 after 10 s, so the exit falls 185
                ' s after Hold_And_Ping.
                If mPingTimeOutCounter >= 19 Then
                    oBotStateControl.mActiveState = FuncSt.BotExit
                    mBotExitCode = KW_BotEventType.FunctionComplete
                    BotStateControler()
                Else
                    oPollingTimer.Interval = 10000
                    oPollingTimer.Enabled = True
                End If

            End If

        End Sub

        ''' <summary>
        ''' Only sets the flag; the DoEvents loop in WaitOnMsg sees it and moves the bot to
        ''' Msg_TimeOut.
        ''' </summary>
        Public Sub BotMsgTimeout()
            mMsgTimeOutFlag = True
        End Sub
        ''' <summary>
        ''' Stores the values the SetTime states send, then runs the state machine from
        ''' SetTime_DateP1. That state sends the time, then the date, and ends at WaitAndHold.
        ''' </summary>
        Private Sub frm_Setup_UpdateTimeDate(ByVal mTime As Date, ByVal mDate As Date, ByVal DateFormat As Integer, ByVal TimeFormat As Integer) Handles frm_Setup.UpdateTimeDate
            oTime = mTime
            oDate = mDate
            mDateFormat = DateFormat
            mTimeFormat = TimeFormat

            oBotStateControl.mActiveState = FuncSt.SetTime_DateP1
            BotStateControler()
        End Sub

        ''' <summary>
        ''' The user closing the form ends the session normally, with LogOff sent through BotExit.
        ''' </summary>
        Private Sub frm_Setup_UserCloseForm() Handles frm_Setup.UserCloseForm
            oBotStateControl.mActiveState = FuncSt.BotExit
            mBotExitCode = KW_BotEventType.FunctionComplete
            BotStateControler()
        End Sub

        ''' <summary>
        ''' Byte 0 = 1 writes the card reader type given in byte 1. A confirmed reply goes to
        ''' WaitAndHold, which resets the ping count and ends the loop.
        ''' </summary>
        Private Sub frm_Setup_UpdateCardReader(ByVal CardType As Integer) Handles frm_Setup.UpdateCardReader
            ComPacket.mCommand = KWMsg.Cmds.AUX_GETSET_CARDREADER_TYPE
            ComPacket(0) = 1
            ComPacket(1) = gf_GetLowByte(CardType)
            ComPacket.mMsgSize = 2
            oSCMptr.Send_KW_Msg(ComPacket, True)
            WaitOnMsg(KWMsg.Cmds.AUX_GETSET_CARDREADER_TYPE_REPLY, FuncSt.WaitAndHold, _
                    FuncSt.CommError, OptProc.NoOp)
            BotStateControler()
        End Sub

        ''' <summary>
        ''' Sends the door sensor setting for one box. On success the state machine polls from
        ''' WaitForSMComplete until the status calls for a door refresh.
        ''' </summary>
        Private Sub frm_Setup_UpdateSlaveSettings(ByVal BoxID As Integer, _
                                           ByVal EnableFlag As Boolean) Handles frm_Setup.UpdateSlaveSettings

            ComPacket.mCommand = KWMsg.Cmds.AUX_SET_SLV_DR_SENSOR_DATA
            ComPacket(0) = gf_GetLowByte(BoxID)
            If EnableFlag = True Then
                ComPacket(1) = 1
            Else
                ComPacket(1) = 0
            End If
            ComPacket.mMsgSize = 2
            oSCMptr.Send_KW_Msg(ComPacket, True)
            WaitOnMsg(KWMsg.Cmds.AUX_SET_SLV_DR_SENSOR_DATA_REPLY, FuncSt.WaitForSMComplete, _
                    FuncSt.CommError, OptProc.NoOp)
            BotStateControler()
        End Sub

        ''' <summary>
        ''' Writes the options back: AUX_GETSET_SETUP_OPTIONS with byte 0 = 1 (set) and the options at
        ''' the offsets frmSetup.SetupInfo reads them from (flags as 1 or 0, the two display lines as 16
        ''' characters each).
        ''' </summary>
        Private Sub frm_Setup_UpdateSettings(ByVal KWOptions As KWSetupOptions) Handles frm_Setup.UpdateSettings
            Dim i As Integer
            ComPacket.Reset()
            ComPacket.mCommand = KWMsg.Cmds.AUX_GETSET_SETUP_OPTIONS
            ComPacket(0) = 1
            ComPacket(1) = gf_GetLowByte(KWOptions.mDateFormat)
            ComPacket(2) = IIf(KWOptions.mAccEnable, 1, 0)
            ComPacket(3) = gf_GetLowByte(KWOptions.mReturnMethod)
            ComPacket(4) = IIf(KWOptions.mGrpRel, 1, 0)
            ComPacket(5) = IIf(KWOptions.mRemoveByKeyName, 1, 0)
            ComPacket(6) = gf_GetLowByte(KWOptions.mAlmSound)
            ComPacket(7) = IIf(KWOptions.mKWRelayInputOp, 1, 0)
            ComPacket(8) = IIf(KWOptions.mKWCardReaderOp, 1, 0)
            ComPacket(9) = IIf(KWOptions.mKWArchiveWarning, 1, 0)
            ComPacket(10) = IIf(KWOptions.mKWAlmRelayLatch, 1, 0)
            ComPacket(11) = IIf(KWOptions.mSKREnable, 1, 0)
            ComPacket(12) = IIf(KWOptions.mKeyNotTakenAlm, 1, 0)
            ComPacket(13) = IIf(KWOptions.mKWBioEnable, 1, 0)
            ComPacket(14) = IIf(KWOptions.mDeptAccess, 1, 0)
            ' Positions 1 to 16 are taken from each line padded with 16 spaces, so a short line
            ' still fills every byte. For example, "ABC" sends A, B, C and 13 spaces.
            For i = 0 To 15
                ComPacket(15 + i) = gf_GetChar(i + 1, KWOptions.mKWLine1 & Space(16))
                ComPacket(31 + i) = gf_GetChar(i + 1, KWOptions.mKWLine2 & Space(16))
            Next i
            ComPacket(49) = IIf(KWOptions.mCardLoginPINEnable, 1, 0)
            ComPacket(50) = gf_GetLowByte(KWOptions.mRemoveKeyNoteConfig)
            ComPacket(51) = gf_GetLowByte(KWOptions.mReturnKeyNoteConfig)
            ComPacket.mMsgSize = 52
            oSCMptr.Send_KW_Msg(ComPacket, True)
            WaitOnMsg(KWMsg.Cmds.AUX_GETSET_SETUP_OPTIONS_REPLY, FuncSt.WaitAndHold, _
                    FuncSt.CommError, OptProc.ParseUpdateResponce)
            ' ParseUpdateResponce takes no action, so any reply with the right command counts as
            ' success and leads to WaitAndHold.
            BotStateControler()
        End Sub

    End Class

    Partial Private Class SCM_Release_LocationBot
        Implements IDisposable
        ''' <summary>
        ''' Raised once, from the Terminate or BotExit case, with mBotExitCode.
        ''' </summary>
        Public Event BotEvent As BotEventEventHandler
        Public WithEvents frm_KWLogin As frmLogin
        Private WithEvents mfrmRel_Loc As frmRelLocation
        Private mMsgString As String
        ''' <summary>
        ''' Holds the active state plus the wait target that SetBotNextState stores.
        ''' </summary>
        Private oBotStateControl As New BotState_Control
        Private oSCMptr As SCM
        Private mActiveState As FuncSt


        ''' <summary>
        ''' Keeps the SCM for all later sends and the logoff, and makes the packet before the login
        ''' form opens, because ShowDialog blocks until that form closes.
        ''' </summary>
        Public Sub Start(ByRef SCMptr As SCM)
            oSCMptr = SCMptr
            ComPacket = New KWMsg
            frm_KWLogin = New frmLogin(mSCM_KPBioModeFlag)
            frm_KWLogin.ShowDialog()
            ' fall back to the do next state as set by the authentication routine.
        End Sub


        Private mContinueFlag As Boolean
        Private mMsgTimeOutFlag As Boolean
        Private mMaxVBox As Integer
        Private mBotExitCode As KW_BotEventType
        Private msgString As String


        ''' <summary>
        ''' Works like the setup bot's loop but makes a single request: it asks for the release
        ''' location, shows the release form modally, then stops.
        ''' </summary>
        Public Sub BotStateControler()
            ComPacket = New KWMsg
            mContinueFlag = True
            While mContinueFlag

                Select Case oBotStateControl.mActiveState

                    Case FuncSt.UserValidated
                        mfrmRel_Loc = New frmRelLocation
                        ComPacket.mCommand = KWMsg.Cmds.AUX_REL_LOCATION_REQ
                        ComPacket.mMsgSize = 0
                        oSCMptr.Send_KW_Msg(ComPacket, True)
                        ' A wrong reply goes to NeedUpdate, which shares the AUX_ERROR check with
                        ' LogonResponceError.
                        WaitOnMsg(KWMsg.Cmds.AUX_REL_LOCATION_REPLY, FuncSt.ShowGUI, _
                                  FuncSt.NeedUpdate, OptProc.ParseStartResponce)

                    Case FuncSt.NoAccessMsg
                        ' Shows a message taken from the global string table, then leaves through
                        ' NoAccess and LogOff.
                        msgString = gf_Get_GlobalString("2591")
                        MsgBox(msgString, MsgBoxStyle.Information)
                        oBotStateControl.mActiveState = FuncSt.NoAccess

                    ' ShowDialog blocks, so Wait_n_Hold only runs after the release form closes.
                    Case FuncSt.ShowGUI
                        mfrmRel_Loc.ShowDialog()
                        oBotStateControl.mActiveState = FuncSt.Wait_n_Hold

                    Case FuncSt.Wait_n_Hold
                        ' Ends the loop without exiting; a later call with a new state continues
                        ' the session.
                        mContinueFlag = False

                    Case FuncSt.CommError
                        mBotExitCode = KW_BotEventType.Comm_Error
                        oBotStateControl.mActiveState = FuncSt.BotExit

                    Case FuncSt.Msg_TimeOut
                        mBotExitCode = KW_BotEventType.KWNotResponding
                        oBotStateControl.mActiveState = FuncSt.Terminate

                    Case FuncSt.InvalidLogon
                        mBotExitCode = KW_BotEventType.Invalid_Logon
                        oBotStateControl.mActiveState = FuncSt.BotExit

                    ' NoAccess keeps its exit code but goes through LogOff, so LogOff is still
                    ' sent.
                    Case FuncSt.NoAccess
                        mBotExitCode = KW_BotEventType.NoAccess
                        oBotStateControl.mActiveState = FuncSt.LogOff

                    Case FuncSt.LogonResponceError, FuncSt.NeedUpdate
                        If (oSCMptr.mRx_Msg.mCommand = KWMsg.Cmds.AUX_ERROR And _
                           oSCMptr.mRx_Msg(0) = 3) Then
                            mBotExitCode = KW_BotEventType.SystemBusy
                            oBotStateControl.mActiveState = FuncSt.BotExit
                        Else
                            oBotStateControl.mActiveState = FuncSt.CommError
                        End If

                    Case FuncSt.UserCancel
                        mBotExitCode = KW_BotEventType.UserCancel
                        oBotStateControl.mActiveState = FuncSt.BotExit

                    Case FuncSt.NormalExit
                        mBotExitCode = KW_BotEventType.FunctionComplete
                        oBotStateControl.mActiveState = FuncSt.BotExit

                    Case FuncSt.LogOff
                        oSCMptr.LogOff()
                        WaitOnMsg(KWMsg.Cmds.AUX_LOGOFF_REPLY, FuncSt.Terminate, _
                                   FuncSt.Terminate, OptProc.NoOp)

                    ' In this class BotExit ends without LogOff. Only the LogOff path sends
                    ' it.
                    Case FuncSt.Terminate, FuncSt.BotExit
                        Bot_CleanExit()
                        mContinueFlag = False

                        RaiseEvent BotEvent(mBotExitCode)
                End Select
            End While
        End Sub

        ''' <summary>
        ''' Does the same as the setup bot's version, typed with this class's enums.
        ''' </summary>
        Private Sub SetBotNextState(ByVal WaitCmd As KWMsg.Cmds, ByVal NextState As SCM_Release_LocationBot.FuncSt, _
                                    ByVal ErrorState As SCM_Release_LocationBot.FuncSt, ByVal OP As SCM_Release_LocationBot.OptProc)
            oBotStateControl.mWaitOnCmd = WaitCmd
            oBotStateControl.mNextState = NextState
            oBotStateControl.mErrorState = ErrorState
            oBotStateControl.mOptionalProccess = OP
        End Sub

    End Class


End Class
