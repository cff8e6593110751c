' Runs one key-removal session with a key cabinet over the SCM link as a state machine that stops
' and restarts around modal login forms, the key-selection form and a polling timer.
' BotStateControler loops over oBotStateControl.mActiveState until a state clears mContinueFlag,
' and form and timer handlers set a new state and call it again, so the flow is a chain of
' re-entrant calls. Each request goes out in the shared ComPacket, and WaitOnMsg then spins until
' a reply or a timeout, picks the next or the error state, and may parse the reply. The path is
' back-door logon, one to three user checks, key choice, back-door logoff, front-door logon as
' user 1, remove-key start and list, status polling and front-door logoff. The exit states all
' lead to Terminate, which closes the forms and raises BotEvent with mBotExitCode.
#Region " Option Statements "

Option Strict On
Option Explicit On

#End Region

#Region " Imports Statements "

Imports System.Data.OleDb

#End Region

Partial Public Class SCM_ControlMgr

#Region " Pansel Module "

    Partial Private Class SCM_RemoveKeyBot
        Implements IDisposable

        ''' <summary>
        ''' Index 0 to 100 (101 slots). BuildRemoveKeyComPacket replaces it with the form's total
        ''' list, read as pairs: the key number at an even index and its note ID at the next.
        ''' </summary>
        Private mKeyList(100) As Integer
        ''' <summary>
        ''' Keys for the second user, copied in by frm_RemoveKey_OK_Multi. Array.Copy throws if the
        ''' form hands over more than 101 entries.
        ''' </summary>
        Private mMultiKeyList(100) As Integer
        Private mTripKeyList(100) As Integer
        ''' <summary>
        ''' 65535 marks a user who has not logged in. The UID and PIN pairs for users 2 and 3 are
        ''' still sent in the remove list, through PutCRCWord, when they are left at this value.
        ''' </summary>
        Private mUID_1 As Integer = 65535
        Private mPIN_1 As Integer = 65535
        Private mUID_2 As Integer = 65535
        Private mPIN_2 As Integer = 65535
        Private mUID_3 As Integer = 65535
        Private mPIN_3 As Integer = 65535
        Private mDisposed As Boolean = False

        ''' <summary>
        ''' Listeners receive the exit code that Terminate raises once the session ends.
        ''' </summary>
        Public Delegate Sub BotEventEventHandler(ByVal BotEvent As KW_BotEventType)

        ''' <summary>
        ''' States of BotStateControler. Init through Logon_FD walk the session forward, and the
        ''' values from 250 up are exit paths that end at Terminate.
        ''' </summary>
        Public Enum FuncSt As Integer
            Init = 0
            User1BD_LogonStart = 5
            BadLogon1ResponceBD = 8
            User1Validated = 11
            User2Validated = 12
            User3Validated = 13
            DualUserLoginStart = 21
            TripUserLoginStart = 22
            QueryKeyAvailability = 23
            StartKeyRemoval = 50
            ReqFunctStart = 51
            SendKeyRemoveList = 52
            LogOff_BD = 59
            Logon_FD = 60
            LogOff_FD = 61
            InvalidLogonFD = 62
            Wait_and_Hold = 100
            PollingForStatus = 101
            KeyRemoveActionComplete = 150
            Terminate = 250
            User_Cancel = 251
            KW_Lockout = 252
            BotExit = 253
            Msg_TimeOut = 254
            CommError = 255
        End Enum

        ''' <summary>
        ''' KWLogin_Login switches on BD_L1, BD_L2 and BD_L3 to choose which login form to hide and
        ''' which user's UID and PIN to fill.
        ''' </summary>
        Public Enum LoginModes As Integer
            BD_L1 = 1
            BD_L2 = 2
            BD_L3 = 3
            FD_L1 = 4
            FD_L2 = 5
            FD_L3 = 6
        End Enum

        ''' <summary>
        ''' Extra parsing that WaitOnMsg runs on a reply whose command matched. It may override the
        ''' next state with a retry or an exit state.
        ''' </summary>
        Public Enum OptProc As Integer
            NoOp = 0
            ParseBDLogonResponce = 1
            ParseBD_UID_PIN_Query = 2
            User2_ParseKeyListAccess = 3
            User3_ParseKeyListAccess = 4
            CaptureKeyStatusResponce = 5
            CaptureMultiKeyFeedBackResponce = 6
            ParseFDLogonResponce = 7
            ParsePollingStatus = 8
        End Enum

        ''' <summary>
        ''' The timer starts disabled. PollingForStatus later sets its interval to 1500 ms and its
        ''' handler re-arms it at 333 ms, so the 250 set here matters only until then.
        ''' </summary>
        Public Sub New()

            oBotStateControl = New BotState_Control()
            oPollingTimer = New System.Timers.Timer()
            oPollingTimer.Interval = 250
            oPollingTimer.Enabled = False
            AddHandler oPollingTimer.Elapsed, AddressOf RemoveKeyTmr_OnTimer

        End Sub

#Region " Bot--Control Functions "

        ''' <summary>
        ''' Runs states until one clears mContinueFlag: a modal form, the open key form,
        ''' Wait_and_Hold, the start of polling or Terminate. Handlers call it again after setting
        ''' mActiveState, so several calls can be nested, and all of them share the one
        ''' mContinueFlag.
        ''' </summary>
        Public Sub BotStateControler()

            ' Set on each entry so a re-entered call runs even after an earlier pass stopped the
            ' loop.
            mContinueFlag = True

            While mContinueFlag = True

                Select Case oBotStateControl.mActiveState

                    Case FuncSt.Init '0
                        ' The session opens in back door. A matching reply leads to the first
                        ' login form, and any other reply leads to CommError.
                        oSCMptr.BackDoor_LogOn()
                        WaitOnMsg(KWMsg.Cmds.AUX_BD_LOGON_REPLY, _
                                  FuncSt.User1BD_LogonStart, _
                                  FuncSt.CommError, _
                                  OptProc.NoOp)

                    Case FuncSt.User1BD_LogonStart '5
                        mBD_ModeActive = True
                        mLoginMode = LoginModes.BD_L1
                        ' ShowDialog blocks until the form closes. Meanwhile its Login and Cancel
                        ' events re-enter BotStateControler from inside the dialog, so this pass
                        ' only stops looping once the dialog has returned.
                        frm_KWLogin1 = New frmLogin(mSCM_KPBioModeFlag)
                        frm_KWLogin1.ShowDialog()
                        mContinueFlag = False

                    Case FuncSt.User1Validated '11
                        ' The key form is modeless. From here its events (key select, OK, multi,
                        ' trip, cancel, ping) drive the session, so the loop stops and the form's
                        ' ping timer is started.
                        frm_RemoveKey = New frmRemoveReturnKeyMain(oDBMgrPtr, frmRemoveReturnKeyMain.KeyMode.REMOVE_KEY, mKWType)
                        frm_RemoveKey.FillKeyListBox(mKeySortType)
                        frm_RemoveKey.Show()
                        frm_RemoveKey.TopMost = True
                        frm_RemoveKey.ResetSlotControl()
                        Application.DoEvents()
                        mContinueFlag = False
                        frm_RemoveKey.ActivatePingTmr(True)

                    Case FuncSt.User2Validated '12
                        ' Reached after the second user's key-list check passes. The next state is
                        ' chosen there: a third login or the key query.
                        Bot_DetermineMultiUserKeyAction()

                    Case FuncSt.DualUserLoginStart '21
                        mLoginMode = LoginModes.BD_L2
                        frm_KWLogin2 = New frmLogin(mSCM_KPBioModeFlag)
                        frm_KWLogin2.ShowDialog()
                        mContinueFlag = False

                    Case FuncSt.TripUserLoginStart '22
                        mLoginMode = LoginModes.BD_L3
                        frm_KWLogin3 = New frmLogin(mSCM_KPBioModeFlag)
                        frm_KWLogin3.ShowDialog()
                        mContinueFlag = False

                    Case FuncSt.User3Validated '13
                        oBotStateControl.mActiveState = FuncSt.QueryKeyAvailability

                    Case FuncSt.BadLogon1ResponceBD '8
                        ' Reached when the first user's PIN check fails or the reply does not
                        ' match. An AUX_ERROR whose byte 0 is 3 ends as SystemBusy; anything else
                        ' goes through InvalidLogonFD and ends as Invalid_Logon.
                        If oSCMptr.mRx_Msg.mCommand = KWMsg.Cmds.AUX_ERROR And oSCMptr.mRx_Msg.mData(0) = 3 Then
                            oBotStateControl.mActiveState = FuncSt.Terminate
                            mBotExitCode = KW_BotEventType.SystemBusy
                        Else
                            oBotStateControl.mActiveState = FuncSt.InvalidLogonFD
                        End If

                    Case FuncSt.Wait_and_Hold '100
                        ' Set after a single-key status query from GetKeyAvailibility. The key
                        ' form stays open and waits for the user's next action.
                        mContinueFlag = False

                    Case FuncSt.QueryKeyAvailability '23
                        ' The packet is built now only to learn whether any key is chosen. With
                        ' none, a message from gf_Get_GlobalString is shown, the back door is
                        ' closed and the session ends through BotExit with FunctionComplete.
                        mValidKeysFlag = BuildRemoveKeyComPacket()
                        If mValidKeysFlag Then
                            oBotStateControl.mActiveState = FuncSt.StartKeyRemoval
                        Else
                            mMsgString = gf_Get_GlobalString("2545")
                            MsgBox(mMsgString, MsgBoxStyle.SystemModal, gsAPPLICATION_NAME)
                            oSCMptr.BackDoor_LogOff()
                            WaitOnMsg(KWMsg.Cmds.AUX_BD_LOGOFF_REPLY, _
                                      FuncSt.BotExit, _
                                      FuncSt.CommError, _
                                      OptProc.NoOp)
                        End If

                    Case FuncSt.StartKeyRemoval '50
                        ' Pinging and the OK/Cancel buttons stop before the back door closes, so
                        ' no back-door ping or user cancel can interleave with the front-door
                        ' exchange that follows.
                        frm_RemoveKey.ActivatePingTmr(False)
                        frm_RemoveKey.Disable_OK_CANCEL_Cmd()
                        oSCMptr.BackDoor_LogOff()
                        WaitOnMsg(KWMsg.Cmds.AUX_BD_LOGOFF_REPLY, _
                                  FuncSt.Logon_FD, _
                                  FuncSt.CommError, _
                                  OptProc.NoOp)

                    Case FuncSt.Logon_FD '60
                        ' Logs in at the front door with user 1's stored UID and PIN.
                        ' ParseFDLogonResponce turns a nonzero status byte into InvalidLogonFD.
                        mBD_ModeActive = False
                        oSCMptr.LogOn(mUID_1, mPIN_1)
                        WaitOnMsg(KWMsg.Cmds.AUX_LOGON_REPLY, _
                                  FuncSt.ReqFunctStart, _
                                  FuncSt.CommError, _
                                  OptProc.ParseFDLogonResponce)

                    Case FuncSt.ReqFunctStart '51
                        ' ComPacket is shared, so it is reset before every request. This request
                        ' carries no payload.
                        ComPacket.Reset()
                        ComPacket.mCommand = KWMsg.Cmds.AUX_REMOVE_KEY_START
                        ComPacket.mMsgSize = 0
                        oSCMptr.Send_KW_Msg(ComPacket, True)
                        WaitOnMsg(KWMsg.Cmds.AUX_REMOVE_KEY_START_REPLY, _
                                  FuncSt.SendKeyRemoveList, _
                                  FuncSt.CommError, _
                                  OptProc.NoOp)

                    Case FuncSt.SendKeyRemoveList '52
                        ' Rebuilt because ReqFunctStart overwrote ComPacket. The key list is read
                        ' again from the form.
                        mValidKeysFlag = BuildRemoveKeyComPacket()
                        oSCMptr.Send_KW_Msg(ComPacket, True)
                        ' A reply whose byte 1 is 72 makes CaptureMultiKeyFeedBackResponce show a
                        ' warning. Polling follows either way.
                        WaitOnMsg(KWMsg.Cmds.AUX_REMOVE_KEY_LIST_REPLY, _
                                  FuncSt.PollingForStatus, _
                                  FuncSt.CommError, _
                                  OptProc.CaptureMultiKeyFeedBackResponce)

                    Case FuncSt.PollingForStatus '101
                        ' The first status poll comes 1500 ms after the list is accepted. Later
                        ' polls use 333 ms, on the window's thread.
                        oPollingTimer.SynchronizingObject = frm_RemoveKey
                        oPollingTimer.Interval = 1500
                        oPollingTimer.Enabled = True
                        ' From here RemoveKeyTmr_OnTimer drives the session, and it calls
                        ' BotStateControler again only when polling ends.
                        mContinueFlag = False

                    Case FuncSt.LogOff_FD '61
                        ' Ends the front-door session. BotExit then reports FunctionComplete.
                        oSCMptr.LogOff()
                        WaitOnMsg(KWMsg.Cmds.AUX_LOGOFF_REPLY, _
                                  FuncSt.BotExit, _
                                  FuncSt.CommError, _
                                  OptProc.NoOp)

                    Case FuncSt.InvalidLogonFD '62
                        ' WaitOnMsg picks BotExit or an error state here, but the next two lines
                        ' override it. Whatever the logoff reply is, the bot terminates with
                        ' Invalid_Logon.
                        oSCMptr.BackDoor_LogOff()
                        WaitOnMsg(KWMsg.Cmds.AUX_BD_LOGOFF_REPLY, _
                                  FuncSt.BotExit, _
                                  FuncSt.CommError, _
                                  OptProc.NoOp)
                        ' Trace: a failed front-door logon goes to InvalidLogonFD, then the
                        ' back-door logoff, then Terminate with Invalid_Logon set.
                        oBotStateControl.mActiveState = FuncSt.Terminate
                        mBotExitCode = KW_BotEventType.Invalid_Logon

                    Case FuncSt.CommError '255
                        ' The error state of most waits. It ends the bot as Comm_Error without
                        ' logging off.
                        oBotStateControl.mActiveState = FuncSt.Terminate
                        mBotExitCode = KW_BotEventType.Comm_Error

                    Case FuncSt.Msg_TimeOut '254
                        ' Set by WaitOnMsg when BotMsgTimeout fired before a reply.
                        oBotStateControl.mActiveState = FuncSt.Terminate
                        mBotExitCode = KW_BotEventType.KWNotResponding

                    Case FuncSt.KW_Lockout '252
                        ' Reached when the second or third user's key-list reply has a status
                        ' other than 0 or 2. As in InvalidLogonFD, the logoff result is overridden
                        ' by Terminate.
                        oSCMptr.BackDoor_LogOff()
                        WaitOnMsg(KWMsg.Cmds.AUX_BD_LOGOFF_REPLY, _
                                  FuncSt.BotExit, _
                                  FuncSt.CommError, _
                                  OptProc.NoOp)
                        oBotStateControl.mActiveState = FuncSt.Terminate
                        mBotExitCode = KW_BotEventType.KW_LockedOut

                    Case FuncSt.User_Cancel '251
                        ' mBD_ModeActive is true from the first login form until Logon_FD. Only
                        ' then is there a back-door session to close before terminating.
                        If mBD_ModeActive Then
                            oSCMptr.BackDoor_LogOff()
                            WaitOnMsg(KWMsg.Cmds.AUX_BD_LOGOFF_REPLY, _
                                      FuncSt.Terminate, _
                                      FuncSt.CommError, _
                                      OptProc.NoOp)
                            ' The exit code is set after the wait. If the logoff reply fails, the
                            ' state becomes CommError, and the next pass replaces UserCancel with
                            ' Comm_Error.
                            mBotExitCode = KW_BotEventType.UserCancel
                        Else
                            oBotStateControl.mActiveState = FuncSt.Terminate
                            mBotExitCode = KW_BotEventType.UserCancel
                        End If

                    ' A normal finish and a finished removal both report FunctionComplete.
                    ' KeyRemoveActionComplete reaches here only if polling sets it outside the
                    ' timer handler's redirect.
                    Case FuncSt.BotExit, FuncSt.KeyRemoveActionComplete '253, 150
                        oBotStateControl.mActiveState = FuncSt.Terminate
                        mBotExitCode = KW_BotEventType.FunctionComplete

                    Case FuncSt.Terminate '250
                        ' The forms are closed and the timer is stopped before BotEvent is raised,
                        ' so listeners see a finished session.
                        Bot_CleanExit()
                        mContinueFlag = False
                        RaiseEvent BotEvent(mBotExitCode)

                End Select

                ' Keeps the forms and the SCM link serviced while the loop spins through states.
                Application.DoEvents()
            End While

        End Sub

        ''' <summary>
        ''' Records the expected reply and the follow-up states, then spins on DoEvents until
        ''' oSCMptr.mValidMsgFlag or mMsgTimeOutFlag is set. It has no timeout of its own, so only
        ''' BotMsgTimeout ends a silent wait. It sets mActiveState but does not run it; the caller's
        ''' loop or a later BotStateControler call does.
        ''' </summary>
        Public Sub WaitOnMsg(ByVal WaitCmd As KWMsg.Cmds, _
                             ByVal NextState As FuncSt, _
                             ByVal ErrorState As FuncSt, _
                             ByVal OP As OptProc)

            Dim j As Integer
            Dim nKeyNo As Integer
            Dim mKeyStatus As Integer
            Dim nBoxNo As Integer

            SetBotNextState(WaitCmd, NextState, ErrorState, OP)

            While (oSCMptr.mValidMsgFlag = False And mMsgTimeOutFlag = False)
                Application.DoEvents()
            End While

            ' A timeout wins even if a message also arrived.
            If (mMsgTimeOutFlag = True) Then
                oBotStateControl.mActiveState = FuncSt.Msg_TimeOut 'Trans to Exit State
            ElseIf (oSCMptr.mRx_Msg.mCommand = oBotStateControl.mWaitOnCmd) Then
                oBotStateControl.mActiveState = CType(oBotStateControl.mNextState, FuncSt)
                If oBotStateControl.mOptionalProccess <> OptProc.NoOp Then
                    Select Case CType(oBotStateControl.mOptionalProccess, OptProc)
                        Case OptProc.NoOp
                        Case OptProc.ParseFDLogonResponce
                            If oSCMptr.mRx_Msg.mData(0) <> 0 Then
                                oBotStateControl.mActiveState = FuncSt.InvalidLogonFD ' Force Exit
                            End If
                        Case OptProc.ParseBD_UID_PIN_Query
                            If oSCMptr.mRx_Msg.mData(0) <> 0 Then
                                oBotStateControl.mActiveState = FuncSt.BadLogon1ResponceBD
                            End If
                        Case OptProc.CaptureKeyStatusResponce
                            ' Key and box are two-byte values, high byte first. For example, bytes
                            ' 2 and 3 of 1 and 4 give key 260.
                            nKeyNo = oSCMptr.mRx_Msg.mData(2) * 256 + oSCMptr.mRx_Msg.mData(3)
                            mKeyStatus = oSCMptr.mRx_Msg.mData(4)
                            nBoxNo = oSCMptr.mRx_Msg.mData(5) * 256 + oSCMptr.mRx_Msg.mData(6)
                            frm_RemoveKey.SetKeyStatus(nKeyNo, mKeyStatus, nBoxNo)
                        Case OptProc.User2_ParseKeyListAccess
                            ' Records start at byte 5 and take 3 bytes each. The bound mMsgSize -
                            ' 3 keeps a whole record in range: with mMsgSize 11, j is 5 and 8,
                            ' reading bytes 5 to 10. Key number 0 is skipped.
                            If oSCMptr.mRx_Msg.mData(0) = 0 Then 'Good Exit, parse returned list from SM
                                For j = 5 To oSCMptr.mRx_Msg.mMsgSize - 3 Step 3
                                    nKeyNo = CType(oSCMptr.mRx_Msg.GetInteger(j), Integer)
                                    mKeyStatus = oSCMptr.mRx_Msg.mData(j + 2)
                                    System.Diagnostics.Debug.WriteLine("KeyNo>" & nKeyNo & " KeyStatus>" & mKeyStatus)
                                    If nKeyNo > 0 Then
                                        If mKeyStatus = 1 Then
                                            frm_RemoveKey.SetMultiUserKeyStatus(nKeyNo, True)
                                        Else
                                            frm_RemoveKey.SetMultiUserKeyStatus(nKeyNo, False)
                                        End If
                                    End If
                                Next
                            ElseIf oSCMptr.mRx_Msg.mData(0) = 2 Then
                                oBotStateControl.mActiveState = FuncSt.DualUserLoginStart
                            Else
                                oBotStateControl.mActiveState = FuncSt.KW_Lockout ' Force Exit
                            End If
                        Case OptProc.User3_ParseKeyListAccess
                            If oSCMptr.mRx_Msg.mData(0) = 0 Then 'Good Exit, parse returned list from SM
                                For j = 5 To oSCMptr.mRx_Msg.mMsgSize - 3 Step 3
                                    nKeyNo = CType(oSCMptr.mRx_Msg.GetInteger(j), Integer)
                                    mKeyStatus = oSCMptr.mRx_Msg.mData(j + 2)
                                    System.Diagnostics.Debug.WriteLine("KeyNo>" & nKeyNo & " KeyStatus>" & mKeyStatus)
                                    If nKeyNo > 0 Then
                                        If mKeyStatus = 1 Then
                                            frm_RemoveKey.SetTripUserKeyStatus(nKeyNo, True)
                                        Else
                                            frm_RemoveKey.SetTripUserKeyStatus(nKeyNo, False)
                                        End If
                                    End If
                                Next
                            ElseIf oSCMptr.mRx_Msg.mData(0) = 2 Then
                                oBotStateControl.mActiveState = FuncSt.TripUserLoginStart
                            Else
                                oBotStateControl.mActiveState = FuncSt.KW_Lockout ' Force Exit
                            End If
                        Case OptProc.ParsePollingStatus
                            ' The reply is looked at only when bit &H2 of byte 0 is set. Otherwise
                            ' the state stays PollingForStatus and the timer handler polls again.
                            ' Event code 5 in byte 1 marks the key in bytes 2 and 3 as out for
                            ' user 1.
                            If (oSCMptr.mRx_Msg.mData(0) And &H2) <> 0 Then
                                Select Case oSCMptr.mRx_Msg.mData(1)
                                    Case 5
                                        Beep()
                                        nKeyNo = CType(oSCMptr.mRx_Msg.GetInteger(2), Integer)
                                        frm_RemoveKey.SetKeyOutStatus(nKeyNo, mUID_1)
                                End Select
                                ' Bit &H1 ends polling, so byte 0 = &H3 records a key and finishes
                                ' in the same reply.
                                If (oSCMptr.mRx_Msg.mData(0) And &H1) <> 0 Then
                                    oBotStateControl.mActiveState = FuncSt.KeyRemoveActionComplete
                                    oPollingTimer.Enabled = False
                                Else
                                    oPollingTimer.Interval = 333
                                    oPollingTimer.Enabled = True
                                End If
                            End If
                        Case OptProc.CaptureMultiKeyFeedBackResponce
                            ' The key form is hidden while the warning shows, with byte 2 placed
                            ' between two global strings, and then shown again.
                            If oSCMptr.mRx_Msg.mData(1) = 72 Then
                                frm_RemoveKey.Visible = False
                                mMsgString = gf_Get_GlobalString("2666") & " <" & oSCMptr.mRx_Msg.mData(2).ToString & "> " & gf_Get_GlobalString("2667")
                                MsgBox(mMsgString, MsgBoxStyle.Exclamation)
                                frm_RemoveKey.Visible = True
                            End If
                    End Select
                End If
            Else
                ' An unexpected command is logged with the expected command, the received command
                ' and the current state before the error state is taken.
                oLogger.AddLogEntry("*SCM Err* Ex>" & CType(WaitCmd, Integer) & "Rx>" & CType(oSCMptr.mRx_Msg.mCommand, Integer) & "St>" & oBotStateControl.mActiveState)
                oBotStateControl.mActiveState = oBotStateControl.mErrorState
            End If
            ' Both flags are cleared so the next wait starts fresh. Left set, the next WaitOnMsg
            ' would return at once on a stale reply.
            oSCMptr.mValidMsgFlag = False
            mMsgTimeOutFlag = False

        End Sub

        ''' <summary>
        ''' Each tick sends one status request and waits for its reply. The timer is disabled first
        ''' because WaitOnMsg pumps DoEvents, and a synchronized tick could otherwise start a second
        ''' poll inside the first.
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
            ' A completed removal re-enters the state machine at LogOff_FD, which ends the
            ' front-door session and finishes with BotExit; a failed poll ends the bot.
            If oBotStateControl.mActiveState = FuncSt.KeyRemoveActionComplete Then
                oBotStateControl.mActiveState = FuncSt.LogOff_FD
                BotStateControler()
            ElseIf oBotStateControl.mActiveState = FuncSt.CommError Or oBotStateControl.mActiveState = FuncSt.Msg_TimeOut Then
                BotStateControler()
            Else
                ' Still PollingForStatus, so the next poll comes in 333 ms.
                oPollingTimer.Interval = 333
                oPollingTimer.Enabled = True
            End If

        End Sub

        ''' <summary>
        ''' Stores the expectation in oBotStateControl as integers. WaitOnMsg casts them back when
        ''' the reply arrives.
        ''' </summary>
        Private Sub SetBotNextState(ByVal WaitCmd As KWMsg.Cmds, _
                                    ByVal NextState As FuncSt, _
                                    ByVal ErrorState As FuncSt, _
                                    ByVal OP As OptProc)

            oBotStateControl.mWaitOnCmd = WaitCmd
            oBotStateControl.mNextState = CType(NextState, Integer)
            oBotStateControl.mErrorState = CType(ErrorState, Integer)
            oBotStateControl.mOptionalProccess = CType(OP, Integer)

        End Sub

        ''' <summary>
        ''' Asks the key form for the third-user list. Any positive entry calls for a third login.
        ''' An empty or all-zero list, or no list at all, goes straight to the key query.
        ''' </summary>
        Private Sub Bot_DetermineMultiUserKeyAction()

            Dim nIndex As Integer
            Dim bTripKeyFound As Boolean = False

            mTripKeyList = frm_RemoveKey.GetTripUserKeyList()
            If mTripKeyList IsNot Nothing Then
                For nIndex = 0 To UBound(mTripKeyList)
                    If mTripKeyList(nIndex) > 0 Then
                        bTripKeyFound = True
                        Exit For
                    End If
                Next
                If bTripKeyFound Then
                    oBotStateControl.mActiveState = FuncSt.TripUserLoginStart
                Else
                    oBotStateControl.mActiveState = FuncSt.QueryKeyAvailability
                End If
            Else
                oBotStateControl.mActiveState = FuncSt.QueryKeyAvailability
            End If

        End Sub

        ''' <summary>
        ''' Used by all three login forms. User_Cancel closes the back door first if it is open.
        ''' </summary>
        Private Sub KWLogin_Cancel()

            oBotStateControl.mActiveState = FuncSt.User_Cancel
            BotStateControler()

        End Sub

        ''' <summary>
        ''' Shared by all three login forms. Stores the ID and PIN for user 1, 2 or 3 by mLoginMode (a
        ''' negative PIN asks for the fingerprint logon) and asks the cabinet, still in back door, whether
        ''' this user may go on.
        ''' </summary>
        Private Sub KWLogin_Login(ByVal UID As Integer, ByVal PIN As Integer)

            ' The cabinet serial is parsed with Val and passed to the fingerprint logon together
            ' with the UID.
            If PIN < 0 Then PIN = oFP_Mgr.DoFingerPrintLogon(UID, CLng(Val(oKWConfigMgr.KW_Info.mSerial)))
            Select Case mLoginMode
                ' The login form in use is hidden before the exchange. Bot_CleanExit closes it
                ' later.
                Case LoginModes.BD_L1 : frm_KWLogin1.Visible = False
                Case LoginModes.BD_L2 : frm_KWLogin2.Visible = False
                Case LoginModes.BD_L3 : frm_KWLogin3.Visible = False
            End Select
            Application.DoEvents()
            ' A PIN still negative after the fingerprint attempt skips the cabinet query, and the
            ' session ends as Invalid_Logon.
            If PIN < 0 Then
                oBotStateControl.mActiveState = FuncSt.InvalidLogonFD
            Else
                Select Case mLoginMode
                    Case LoginModes.BD_L1
                        mUID_1 = UID
                        mPIN_1 = PIN
                        ' User 1 sends no key list. Status 0 leads to User1Validated, while a
                        ' nonzero status or a different reply leads to BadLogon1ResponceBD.
                        BuildUserQueryPacket(KWMsg.Cmds.AUX_CONFIRM_USER_PIN, 1, UID, PIN, Nothing)
                        oSCMptr.Send_KW_Msg(ComPacket, True)
                        WaitOnMsg(KWMsg.Cmds.AUX_CONFIRM_USER_PIN_REPLY, FuncSt.User1Validated, FuncSt.BadLogon1ResponceBD, OptProc.ParseBD_UID_PIN_Query)
                    Case LoginModes.BD_L2
                        mUID_2 = UID
                        mPIN_2 = PIN
                        ' Users 2 and 3 send their key lists. A reply with an unexpected command
                        ' goes to CommError, and the status byte is judged by the key-list parse.
                        BuildUserQueryPacket(KWMsg.Cmds.AUX_QUERY_MU_LOGIN_4_KEYLIST, 2, UID, PIN, mMultiKeyList)
                        oSCMptr.Send_KW_Msg(ComPacket, True)
                        WaitOnMsg(KWMsg.Cmds.AUX_QUERY_MU_LOGIN_4_KEYLIST_REPLY, FuncSt.User2Validated, FuncSt.CommError, OptProc.User2_ParseKeyListAccess)
                    Case LoginModes.BD_L3
                        mUID_3 = UID
                        mPIN_3 = PIN
                        BuildUserQueryPacket(KWMsg.Cmds.AUX_QUERY_MU_LOGIN_4_KEYLIST, 3, UID, PIN, mTripKeyList)
                        oSCMptr.Send_KW_Msg(ComPacket, True)
                        WaitOnMsg(KWMsg.Cmds.AUX_QUERY_MU_LOGIN_4_KEYLIST_REPLY, FuncSt.User3Validated, FuncSt.CommError, OptProc.User3_ParseKeyListAccess)
                End Select
            End If
            ' Carries on from whatever state the exchange above left, including the forced
            ' InvalidLogonFD.
            BotStateControler()

        End Sub

        ''' <summary>
        ''' Back-door user query: byte 0 the login number (1-3), 1-2 the UID and 3-4 the PIN (each sent as
        ''' Encryptor_CRC of its two bytes), 5 the key count, then the keys, high byte first. The reply
        ''' has the status in byte 0 and from byte 5 one record per key: key (2) and status (1 = allowed).
        ''' </summary>
        Private Sub BuildUserQueryPacket(ByVal Cmd As KWMsg.Cmds, ByVal LoginNo As Integer, ByVal UID As Integer, ByVal PIN As Integer, ByVal KeyList() As Integer)

            Dim i As Integer
            Dim mKeyCount As Integer = 0

            ComPacket.Reset()
            ComPacket.mCommand = Cmd
            ComPacket.mComMode = KWMsg.ComModeType.BackDoor
            ComPacket.mData(0) = CByte(LoginNo)
            PutCRCWord(1, UID)
            PutCRCWord(3, PIN)
            ' Only positive entries are packed. For example, {12, 0, 300} gives count 2, bytes 6
            ' to 9 = 00 0C 01 2C and mMsgSize 10.
            If KeyList IsNot Nothing Then
                For i = 0 To UBound(KeyList)
                    If KeyList(i) > 0 Then
                        ComPacket.mData(6 + mKeyCount * 2) = gf_GetHighByte(KeyList(i))
                        ComPacket.mData(7 + mKeyCount * 2) = gf_GetLowByte(KeyList(i))
                        mKeyCount += 1
                    End If
                Next
            End If
            ' Only the low byte of the count is sent. The 101-slot lists keep it below 256.
            ComPacket.mData(5) = gf_GetLowByte(mKeyCount)
            ComPacket.mMsgSize = (mKeyCount * 2) + 6

        End Sub

        ''' <summary>
        ''' Writes the two-byte check value of Value's high and low bytes at Pos and Pos + 1, high
        ''' byte first. Every UID and PIN in these packets goes out this way.
        ''' </summary>
        Private Sub PutCRCWord(ByVal Pos As Integer, ByVal Value As Integer)

            Dim mCRC As Integer = Encryptor_CRC(Chr(gf_GetHighByte(Value)) & Chr(gf_GetLowByte(Value)))
            ComPacket.mData(Pos) = gf_GetHighByte(mCRC)
            ComPacket.mData(Pos + 1) = gf_GetLowByte(mCRC)

        End Sub

        ''' <summary>
        ''' AUX_REMOVE_KEY_LIST: users 2 and 3 as in the multi-user login (UID2, PIN2, UID3, PIN3, each
        ''' Encryptor_CRC of its two bytes; 65535 when that user did not log in), byte 8 the key count, then
        ''' for each key chosen on the form its number and note ID (2 bytes each, high byte first). False
        ''' when no key is chosen.
        ''' </summary>
        Private Function BuildRemoveKeyComPacket() As Boolean

            Dim nIndex As Integer
            Dim nPos As Integer = 9

            ' The list comes from the form on each call, so whatever frm_RemoveKey_OK_Continue
            ' copied into mKeyList is replaced here.
            mKeyList = frm_RemoveKey.GetTotalKeyList()
            ComPacket.Reset()
            ComPacket.mCommand = KWMsg.Cmds.AUX_REMOVE_KEY_LIST
            PutCRCWord(0, mUID_2)
            PutCRCWord(2, mPIN_2)
            PutCRCWord(4, mUID_3)
            PutCRCWord(6, mPIN_3)
            ' Walks pairs up to UBound - 1, so with an odd element count the last lone element is
            ' ignored. A pair whose key is not positive is skipped.
            For nIndex = 0 To UBound(mKeyList) - 1 Step 2
                If mKeyList(nIndex) > 0 Then
                    ComPacket.mData(nPos) = SCM_Glbl.gf_GetHighByte(mKeyList(nIndex))
                    ComPacket.mData(nPos + 1) = SCM_Glbl.gf_GetLowByte(mKeyList(nIndex))
                    ComPacket.mData(nPos + 2) = SCM_Glbl.gf_GetHighByte(mKeyList(nIndex + 1))
                    ComPacket.mData(nPos + 3) = SCM_Glbl.gf_GetLowByte(mKeyList(nIndex + 1))
                    nPos += 4
                End If
            Next
            ' Trace: {7, 3, 0, 0, 15, 0} packs (7, 3) and (15, 0), so nPos goes 9, 13, 17, byte 8
            ' is 2, mMsgSize is 17 and the result is True. With no keys, nPos stays 9 and the
            ' result is False.
            ComPacket.mData(8) = SCM_Glbl.gf_GetLowByte((nPos - 9) \ 4)
            ComPacket.mMsgSize = nPos
            Return nPos > 9

        End Function

        ''' <summary>
        ''' Called from outside. It ends whichever WaitOnMsg is spinning, and that wait then moves
        ''' to Msg_TimeOut.
        ''' </summary>
        Public Sub BotMsgTimeout()

            mMsgTimeOutFlag = True

        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose

        End Sub

        ''' <summary>
        ''' Stops polling and closes each form that was created, skipping the rest. The key form's
        ''' ping timer is stopped before it closes, and DoEvents lets the closes be processed before
        ''' Terminate raises BotEvent.
        ''' </summary>
        Private Sub Bot_CleanExit()

            oPollingTimer.Enabled = False
            If frm_KWLogin1 IsNot Nothing Then
                frm_KWLogin1.Visible = False
                frm_KWLogin1.mParentShutdownRequest = True
                frm_KWLogin1.Close()
            End If
            If frm_KWLogin2 IsNot Nothing Then
                frm_KWLogin2.Visible = False
                frm_KWLogin2.mParentShutdownRequest = True
                frm_KWLogin2.Close()
            End If
            If frm_KWLogin3 IsNot Nothing Then
                frm_KWLogin3.Visible = False
                frm_KWLogin3.mParentShutdownRequest = True
                frm_KWLogin3.Close()
            End If
            If frm_RemoveKey IsNot Nothing Then
                frm_RemoveKey.ActivatePingTmr(False)
                frm_RemoveKey.Visible = False
                frm_RemoveKey.mParentShutdownRequest = True
                frm_RemoveKey.Close()
            End If
            Application.DoEvents()

        End Sub

        ''' <summary>
        ''' Sends user 1's UID and the key number as plain high and low bytes, unlike the
        ''' check-value words of the login packets. The reply is shown through SetKeyStatus, and the
        ''' state machine then parks in Wait_and_Hold.
        ''' </summary>
        Private Sub GetKeyAvailibility(ByVal UID As Integer, ByVal KeyNo As Integer)

            ComPacket.Reset()
            ComPacket.mCommand = KWMsg.Cmds.AUX_GET_USER_KEY_STATUS
            ComPacket.mData(0) = SCM_Glbl.gf_GetHighByte(UID)
            ComPacket.mData(1) = SCM_Glbl.gf_GetLowByte(UID)
            ComPacket.mData(2) = SCM_Glbl.gf_GetHighByte(KeyNo)
            ComPacket.mData(3) = SCM_Glbl.gf_GetLowByte(KeyNo)
            ComPacket.mMsgSize = 4
            oSCMptr.Send_KW_Msg(ComPacket, True)
            WaitOnMsg(KWMsg.Cmds.AUX_GET_USER_KEY_STATUS_REPLY, _
                      FuncSt.Wait_and_Hold, _
                      FuncSt.CommError, _
                      OptProc.CaptureKeyStatusResponce)
            BotStateControler()

        End Sub

        ''' <summary>
        ''' Folds each character into a 16-bit value seeded with &amp;HAAAA, low nibble first and
        ''' then high nibble, each through the 16-entry table. Dividing a value whose low four bits
        ''' are cleared by 16 is exact, so each division acts as a right shift by four, and the
        ''' &amp;HFFF mask keeps 12 bits. The result therefore stays within 0 to 65535, as
        ''' PutCRCWord needs.
        ''' </summary>
        Private Function Encryptor_CRC(ByVal mDataByteString As String) As Integer

            Dim nTableIndex As Integer
            Dim nCRC As Integer
            Dim CRCTable(15) As Integer
            Dim nPos As Integer
            Dim nValue As Integer
            Dim nShift As Integer

            CRCTable(0) = &H0
            CRCTable(1) = &HCC01
            CRCTable(2) = &HD801
            CRCTable(3) = &H1400
            CRCTable(4) = &HF001
            CRCTable(5) = &H3C00
            CRCTable(6) = &H2800
            CRCTable(7) = &HE401
            CRCTable(8) = &HA001
            CRCTable(9) = &H6C00
            CRCTable(10) = &H7800
            CRCTable(11) = &HB401
            CRCTable(12) = &H5000
            CRCTable(13) = &H9C01
            CRCTable(14) = &H8801
            CRCTable(15) = &H4400
            nCRC = &HAAAA

            For nPos = 1 To Len(mDataByteString)
                If nCRC < 0 Then
                    nShift = Not nCRC Or 1
                    nShift = CInt(Not CLng((nShift And &HFFF0) / 16) And &HFFF)
                Else
                    nShift = CInt(CLng((nCRC And &HFFF0) / 16) And &HFFF)
                End If
                ' Low nibble step: the table entry for (character Xor CRC) And 15, Xor the CRC
                ' shifted right by four.
                nValue = CRCTable((Asc(Mid(mDataByteString, nPos, 1)) Xor nCRC) And 15) Xor nShift
                If nValue < 0 Then
                    nShift = Not nValue Or 1
                    nShift = CInt(Not CLng((nShift And &HFFF0) / 16) And &HFFF)
                Else
                    nShift = CInt(CLng((nValue And &HFFF0) / 16) And &HFFF)
                End If
                ' High nibble step: the table entry for (the character's high nibble Xor nValue)
                ' And 15, Xor nValue shifted right by four.
                nTableIndex = CInt((CLng((Asc(Mid(mDataByteString, nPos, 1)) And 240) / 16) And 15 Xor nValue) And 15)
                nCRC = CRCTable(nTableIndex) Xor nShift
            Next

            Return nCRC

        End Function

#End Region

#Region " Event Handlers "

        ''' <summary>
        ''' Clicking a key on the form queries that key's status for user 1.
        ''' </summary>
        Private Sub frm_RemoveKey_UserSelectKey(ByVal KeyNo As Integer) Handles frm_RemoveKey.UserSelectKey

            GetKeyAvailibility(mUID_1, KeyNo)

        End Sub

        ''' <summary>
        ''' The form's list is copied into the 101-slot mKeyList, and the session goes to the key
        ''' query.
        ''' </summary>
        Private Sub frm_RemoveKey_OK_Continue(ByVal KeyList() As Integer) Handles frm_RemoveKey.OK_Continue

            System.Array.Copy(KeyList, mKeyList, KeyList.Length)
            oBotStateControl.mActiveState = FuncSt.QueryKeyAvailability
            BotStateControler()

        End Sub

        ''' <summary>
        ''' mLoginMode is set before the modal form opens because KWLogin_Login uses it to pick the
        ''' user slot. The second login form's Login event continues the flow, not this handler.
        ''' </summary>
        Private Sub frm_RemoveKey_OK_Multi(ByVal KeyList() As Integer) Handles frm_RemoveKey.OK_Multi

            System.Array.Copy(KeyList, mMultiKeyList, KeyList.Length)
            mLoginMode = LoginModes.BD_L2
            frm_KWLogin2 = New frmLogin(mSCM_KPBioModeFlag)
            frm_KWLogin2.ShowDialog()

        End Sub

        ''' <summary>
        ''' Same as the multi path, but for the third user and the trip list.
        ''' </summary>
        Private Sub frm_RemoveKey_OK_Trip(ByVal KeyList() As Integer) Handles frm_RemoveKey.OK_Trip

            System.Array.Copy(KeyList, mTripKeyList, KeyList.Length)
            mLoginMode = LoginModes.BD_L3
            frm_KWLogin3 = New frmLogin(mSCM_KPBioModeFlag)
            frm_KWLogin3.ShowDialog()

        End Sub

        ''' <summary>
        ''' The buttons are disabled before the cancel runs, so a second click cannot start another
        ''' cancel.
        ''' </summary>
        Private Sub frm_RemoveKey_Cancel() Handles frm_RemoveKey.Cancel

            frm_RemoveKey.Disable_OK_CANCEL_Cmd()
            oBotStateControl.mActiveState = FuncSt.User_Cancel
            BotStateControler()

        End Sub

        ''' <summary>
        ''' Fired by the key form's ping timer, which runs from User1Validated until StartKeyRemoval
        ''' or cleanup. It sends a back-door ping without waiting for a reply.
        ''' </summary>
        Private Sub frm_RemoveKey_PingPlease() Handles frm_RemoveKey.PingPlease

            oSCMptr.BD_Ping_NoReply()

        End Sub

        ''' <summary>
        ''' Saves the user's sort choice in the configuration.
        ''' </summary>
        Private Sub frm_RemoveKey_SetDefaultSort(ByVal SortType As KeyList_KW.KeyListComboTypes) Handles frm_RemoveKey.SetDefaultSort

            oKWConfigMgr.SetLastSortType(CType(SortType, Integer))

        End Sub

        ''' <summary>
        ''' All three login forms go to KWLogin_Login. mLoginMode, not the sending form, decides
        ''' whose ID and PIN are stored.
        ''' </summary>
        Private Sub frm_KWLogin1_Login(ByVal UID As Integer, ByVal PIN As Integer) Handles frm_KWLogin1.Login

            KWLogin_Login(UID, PIN)

        End Sub

        Private Sub frm_KWLogin1_Cancel() Handles frm_KWLogin1.Cancel

            KWLogin_Cancel()

        End Sub

        Private Sub frm_KWLogin2_Login(ByVal UID As Integer, ByVal PIN As Integer) Handles frm_KWLogin2.Login

            KWLogin_Login(UID, PIN)

        End Sub

        Private Sub frm_KWLogin2_Cancel() Handles frm_KWLogin2.Cancel

            KWLogin_Cancel()

        End Sub

        Private Sub frm_KWLogin3_Login(ByVal UID As Integer, ByVal PIN As Integer) Handles frm_KWLogin3.Login

            KWLogin_Login(UID, PIN)

        End Sub

        Private Sub frm_KWLogin3_Cancel() Handles frm_KWLogin3.Cancel

            KWLogin_Cancel()

        End Sub

#End Region

    End Class

    Partial Private Class SCM_ReturnKeyBot
        Implements IDisposable

        ''' <summary>
        ''' Its handlers take one KW_BotEventType argument, as BotEventEventHandler declares.
        ''' </summary>
        Public Event BotEvent As BotEventEventHandler

        ''' <summary>
        ''' These fields have the same names and types as the state fields that SCM_RemoveKeyBot's
        ''' methods read: the BotState_Control record, the SCM link, the database manager, the
        ''' polling timer, the exit code and the loop and timeout flags.
        ''' </summary>
        Private oBotStateControl As BotState_Control
        Private oSCMptr As SCM
        Private oDBMgrPtr As KW_DB_Mgr
        Private oPollingTimer As System.Timers.Timer
        Private mActiveState As FuncSt
        Private mBotExitCode As KW_BotEventType
        Private mContinueFlag As Boolean
        Private mMsgTimeOutFlag As Boolean
        Private mValidKeysFlag As Boolean
        Private mLoginMode As LoginModes
        Private mBD_ModeActive As Boolean
        Private mFD_ModeActive As Boolean
        Private mKeySortType As KeyList_KW.KeyListComboTypes
        Private mKW_ReturnKeyMode As Integer
        Private mKW_MaxVBox As Integer
        Private mKW_SKR_Flag As Boolean
        Private mNoteReqFlag As Boolean
        Private mAutoKeyCount As Integer
        Private mBoxNo As Integer
        Private mHB As Integer
        Private mLB As Integer
        Private mtempInt As Integer
        Private mTempString As String
        Private mMsgString As String

    End Class

#End Region

End Class
