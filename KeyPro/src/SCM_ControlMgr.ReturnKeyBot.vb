' Runs the key-return sequence as a state machine. BotStateControler repeatedly handles the active
' state: it either sends a message through oSCMptr and hands WaitOnMsg the expected reply and the
' states to follow, or shows a login or key form and leaves the loop. The sequence logs on through
' the back door and reads the return mode, collects logins and key choices, then logs off the back
' door and logs on normally with mUID_1 and mPIN_1. It then runs an automatic, manual or
' non-random return, optionally with a second user's login, and watches progress with
' oPollingTimer. Cancel, timeout, error and completion states end in Terminate, which cleans up
' and raises BotEvent with mBotExitCode.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports System.Threading
Imports System.Timers

Partial Public Class SCM_ControlMgr

#Region "Return Key Bot"
    Partial Private Class SCM_ReturnKeyBot
        Implements IDisposable

        ''' <summary>
        ''' The three forms are declared WithEvents so Handles clauses can bind to them. Assigning a
        ''' new instance to a field moves those handlers onto the new form.
        ''' </summary>
        Private WithEvents frm_KWLogin As frmLogin
        Private WithEvents frm_ReturnKey As frmRemoveReturnKeyMain
        Private WithEvents frm_AutoManKey As frm_AutoManKeyReturn


        ''' <summary>
        ''' Entry point. It stores the SCM and database pointers and the note and sort options used
        ''' by later states, marks BotStart as the next state and runs the controller. These fields
        ''' must be set before any state runs, because every state reaches the device through
        ''' oSCMptr.
        ''' </summary>
        Public Sub Start(ByRef SCMptr As SCM, ByRef DBMgrPtr As KW_DB_Mgr, _
        ByVal NoteReqFlag As Boolean, ByVal KeySortType As KeyList_KW.KeyListComboTypes)

            oSCMptr = SCMptr
            oDBMgrPtr = DBMgrPtr
            mNoteReqFlag = NoteReqFlag
            mKeySortType = KeySortType
            ComPacket = New KWMsg
            oBotStateControl.mNextState = FuncSt.BotStart
            ' Runs the state loop on the caller's thread.
            Call BotStateControler()
        End Sub

        ''' <summary>
        ''' Each pass handles mActiveState once. The loop runs until a state clears mContinueFlag,
        ''' which happens when a modal login dialog closes, a key form is shown, the polling timer
        ''' is armed, or Terminate runs. Continuing after that needs another call to this method.
        ''' That call replaces ComPacket and sets mContinueFlag again, so no packet contents carry
        ''' over between calls.
        ''' </summary>
        Sub BotStateControler()
            ComPacket = New KWMsg
            mContinueFlag = True
            While (mContinueFlag = True)
                Select Case (oBotStateControl.mActiveState)
                    Case FuncSt.BotStart
                        ' A back-door logon comes first. Every later back-door query depends on
                        ' it.
                        oSCMptr.BackDoor_LogOn()
                        Call WaitOnMsg(KWMsg.Cmds.AUX_BD_LOGON_REPLY, _
                        FuncSt.QueryReturnMethod, _
                        FuncSt.CommError, _
                        OptProc.NoOp)

                    Case FuncSt.QueryReturnMethod
                        ' This is a zero-length back-door request for the return mode. The
                        ' ReadSettings option is passed along with the expected reply.
                        ComPacket.mCommand = KWMsg.Cmds.AUX_GET_KEY_RETURN_MODE
                        ComPacket.mComMode = KWMsg.ComModeType.BackDoor
                        ComPacket.mMsgSize = 0
                        oSCMptr.Send_KW_Msg(ComPacket, True)
                        Call WaitOnMsg(KWMsg.Cmds.AUX_GET_KEY_RETURN_MODE_REPLY, _
                        FuncSt.User1BD_LogonStart, _
                        FuncSt.CommError, _
                        OptProc.ReadSettings)

                    Case FuncSt.User1BD_LogonStart
                        ' mBD_ModeActive records that a back-door session is open.
                        ' Ext_CancelProcess reads it to decide which logoff to send.
                        mBD_ModeActive = True
                        mLoginMode = LoginModes.BD_L1
                        frm_KWLogin = New frmLogin(mSCM_KPBioModeFlag)
                        ' ShowDialog blocks until the login dialog closes. The loop then stops, so
                        ' the next state has to be started from outside this loop.
                        frm_KWLogin.ShowDialog()
                        mContinueFlag = False

                    Case FuncSt.LoadReturnKeyForm
                        ' A required note forces the SKR path, so the key list form is loaded even
                        ' when the return mode is not 3.
                        If (mNoteReqFlag = True) Then mKW_SKR_Flag = True
                        If (mKW_SKR_Flag = True) Or (mKW_ReturnKeyMode = 3) Then

                            ' The list form is only built on the SKR path or in mode 3. Later
                            ' states test frm_ReturnKey for Nothing to tell which path was taken.
                            frm_ReturnKey = New frmRemoveReturnKeyMain(oDBMgrPtr, _
                                            frmRemoveReturnKeyMain.KeyMode.RETURN_KEY, _
                                            mKWType)

                            Call frm_ReturnKey.FillKeyListBox(mKeySortType)

                            frm_ReturnKey.Show()
                            frm_ReturnKey.TopMost = True
                            frm_ReturnKey.ResetSlotControl()
                            System.Windows.Forms.Application.DoEvents()
                            ' The loop is released before the form's ping timer is started, so the
                            ' form drives the next step.
                            mContinueFlag = False
                            frm_ReturnKey.ActivatePingTmr(True)
                        Else
                            ' Without the list form, the back door is closed and the return starts
                            ' straight away.
                            oBotStateControl.mActiveState = FuncSt.BD_LogOff_StartKeyReturn
                        End If

                    Case FuncSt.InvalidLogon
                        oBotStateControl.mActiveState = FuncSt.InvalidLogon_BD_LogOff
                        ' The exit code is set here, so Invalid_Logon survives the logoff that
                        ' follows.
                        mBotExitCode = KW_BotEventType.Invalid_Logon

                    Case FuncSt.InvalidLogon_BD_LogOff
                        oSCMptr.BackDoor_LogOff()
                        ' Both outcomes of the logoff lead to Terminate, so a failed logoff cannot
                        ' loop back into CommError.
                        Call WaitOnMsg(KWMsg.Cmds.AUX_BD_LOGOFF_REPLY, _
                        FuncSt.Terminate, _
                        FuncSt.Terminate, _
                        OptProc.NoOp)

                    Case FuncSt.Addition_BD_LogonProc
                        ' The multi-user decision is handed to Bot_DetermineMultiUserKeyAction,
                        ' which sets the following state.
                        Call Bot_DetermineMultiUserKeyAction()

                    Case FuncSt.Addition_BD_LogonProc_2
                        ' This is the second and third back-door logins. They differ from the
                        ' first only in the login mode the dialog sees.
                        mLoginMode = LoginModes.BD_L2
                        frm_KWLogin = New frmLogin(mSCM_KPBioModeFlag)
                        frm_KWLogin.ShowDialog()
                        mContinueFlag = False

                    Case FuncSt.Addition_BD_LogonProc_3
                        mLoginMode = LoginModes.BD_L3
                        frm_KWLogin = New frmLogin(mSCM_KPBioModeFlag)
                        frm_KWLogin.ShowDialog()
                        mContinueFlag = False

                    Case FuncSt.ReturnKeyForm_Continue
                        oBotStateControl.mActiveState = FuncSt.QueryReturnViolationStatus

                    Case FuncSt.CommError
                        ' An AUX_ERROR reply whose first data byte is 3 ends the session as
                        ' SystemBusy. Any other failure is treated as a bad logon and goes through
                        ' the back-door logoff. For example, a reply of AUX_ERROR with Item(0) = 5
                        ' leads to InvalidLogon, then InvalidLogon_BD_LogOff, then Terminate with
                        ' Invalid_Logon.
                        If (oSCMptr.mRx_Msg.mCommand = KWMsg.Cmds.AUX_ERROR) And (oSCMptr.mRx_Msg.Item(0) = 3) Then
                            oBotStateControl.mActiveState = FuncSt.Terminate
                            mBotExitCode = KW_BotEventType.SystemBusy
                        Else
                            oBotStateControl.mActiveState = FuncSt.InvalidLogon
                        End If

                    Case FuncSt.WaitFor_UserInput
                        ' The loop pauses here until a form event sets the next state.
                        mContinueFlag = False

                    Case FuncSt.QueryReturnViolationStatus
                        ' Get_ReturnViolationStatusComPacket fills ComPacket and reports whether
                        ' there is anything to ask. When it returns False, the status query is
                        ' skipped and the bot goes straight to checking availability.
                        mValidKeysFlag = Get_ReturnViolationStatusComPacket()
                        If (mValidKeysFlag = True) Then
                            oSCMptr.Send_KW_Msg(ComPacket, True)
                            Call WaitOnMsg(KWMsg.Cmds.AUX_GET_SKR23_STATUS_REPLY, _
                              FuncSt.QueryKeyReturnAvailability, _
                              FuncSt.CommError, _
                              OptProc.ProccessReturnViolationStats)
                        Else
                            oBotStateControl.mActiveState = FuncSt.QueryKeyReturnAvailability
                        End If

                    Case FuncSt.QueryKeyReturnAvailability
                        ' This state dereferences frm_ReturnKey. It is reached only through
                        ' ReturnKeyForm_Continue and QueryReturnViolationStatus, which follow the
                        ' list form path.
                        frm_ReturnKey.ActivatePingTmr(False)
                        ' GetKeyReturnList decides whether any selected key can be returned.
                        ' Either way the back door is closed. A usable list continues to
                        ' StartKeyReturn, and an empty one ends through BotExit after message
                        ' 2545.
                        mValidKeysFlag = GetKeyReturnList()
                        If (mValidKeysFlag = True) Then
                            oSCMptr.BackDoor_LogOff()
                            Call WaitOnMsg(KWMsg.Cmds.AUX_BD_LOGOFF_REPLY, _
                            FuncSt.StartKeyReturn, _
                            FuncSt.CommError, _
                            OptProc.NoOp)
                        Else
                            mMsgString = gf_Get_GlobalString("2545")
                            ' SystemModal keeps the message in front of the TopMost key form.
                            MsgBox(mMsgString, MsgBoxStyle.SystemModal, gsAPPLICATION_NAME)
                            oSCMptr.BackDoor_LogOff()
                            Call WaitOnMsg(KWMsg.Cmds.AUX_BD_LOGOFF_REPLY, _
                            FuncSt.BotExit, _
                            FuncSt.CommError, _
                            OptProc.NoOp)
                        End If

                    Case FuncSt.BD_LogOff_StartKeyReturn
                        ' This is the path taken when no list form is used: the back-door session
                        ' is closed before the normal logon.
                        oSCMptr.BackDoor_LogOff()
                        Call WaitOnMsg(KWMsg.Cmds.AUX_BD_LOGOFF_REPLY, _
                        FuncSt.StartKeyReturn, _
                        FuncSt.CommError, _
                        OptProc.NoOp)

                    Case FuncSt.StartKeyReturn
                        ' From here on only a normal session is open, so a cancel now sends the
                        ' normal logoff.
                        mBD_ModeActive = False

                        If (mKW_SKR_Flag = True) Then
                            ' The list form's OK and Cancel buttons are disabled once the return
                            ' is under way.
                            frm_ReturnKey.Disable_OK_CANCEL_Cmd()

                            mFD_ModeActive = True
                            ' The normal logon uses the first user's ID and PIN. On the SKR path,
                            ' the mode is chosen after the logon reply, in DetermineReturnMethod.
                            oSCMptr.LogOn(mUID_1, mPIN_1)
                            Call WaitOnMsg(KWMsg.Cmds.AUX_LOGON_REPLY, _
                             FuncSt.DetermineReturnMethod, _
                             FuncSt.CommError, _
                             OptProc.NoOp)
                        Else
                            ' Without SKR, the mode is chosen before logon. Modes 1 and 2 lead to
                            ' a data-entry form, and mode 3 goes straight to the non-random
                            ' return.
                            Select Case (mKW_ReturnKeyMode)
                                Case 1
                                    mFD_ModeActive = True
                                    oSCMptr.LogOn(mUID_1, mPIN_1)
                                    Call WaitOnMsg(KWMsg.Cmds.AUX_LOGON_REPLY, _
                                    FuncSt.ReturnKey_Auto_Start_DataEntry, _
                                    FuncSt.CommError, _
                                    OptProc.NoOp)
                                Case 2
                                    mFD_ModeActive = True
                                    oSCMptr.LogOn(mUID_1, mPIN_1)
                                    Call WaitOnMsg(KWMsg.Cmds.AUX_LOGON_REPLY, _
                                     FuncSt.ReturnKey_Man_Start_DataEntry, _
                                     FuncSt.CommError, _
                                     OptProc.NoOp)
                                Case 3
                                    mFD_ModeActive = True
                                    oSCMptr.LogOn(mUID_1, mPIN_1)
                                    Call WaitOnMsg(KWMsg.Cmds.AUX_LOGON_REPLY, _
                                     FuncSt.ReturnKey_NR_Start, _
                                     FuncSt.CommError, _
                                     OptProc.NoOp)
                            End Select
                        End If

                    Case FuncSt.DetermineReturnMethod
                        Select Case (mKW_ReturnKeyMode)
                            ' On the SKR path, keys were already chosen in the list form. Mode 1
                            ' therefore skips the automatic data-entry form, while mode 2 still
                            ' opens the manual form to collect the box number.
                            Case 1 : oBotStateControl.mActiveState = FuncSt.ReturnKey_Auto_Start
                            Case 2 : oBotStateControl.mActiveState = FuncSt.ReturnKey_Man_Start_DataEntry
                            Case 3 : oBotStateControl.mActiveState = FuncSt.ReturnKey_NR_Start
                        End Select

                    Case FuncSt.WaitFor_PingTimer
                        ' This is a shorter 750 ms poll than the 2000 ms progress polls. DoEvents
                        ' lets the forms process messages after the loop is released.
                        oPollingTimer.Interval = 750
                        oPollingTimer.Enabled = True
                        mContinueFlag = False
                        System.Windows.Forms.Application.DoEvents()

                    Case FuncSt.ReturnKey_Auto_Start_DataEntry
                        ' The flag value True selects the automatic entry mode of the shared form.
                        ' The manual path passes False.
                        frm_AutoManKey = New frm_AutoManKeyReturn(True)
                        frm_AutoManKey.Show()
                        frm_AutoManKey.TopMost = True
                        oBotStateControl.mActiveState = FuncSt.WaitFor_UserInput

                    Case FuncSt.ReturnKey_Auto_Start
                        ' On the SKR path, the automatic key count comes from GetKeyReturnCount.
                        ' Otherwise mAutoKeyCount keeps whatever value it already holds.
                        If (mKW_SKR_Flag = True) Then mAutoKeyCount = GetKeyReturnCount()
                        ' Reset clears any earlier packet before the zero-length start command is
                        ' built.
                        ComPacket.Reset()
                        ComPacket.mCommand = KWMsg.Cmds.AUX_RETURN_KEY_AUTO_START
                        ComPacket.mMsgSize = 0
                        oSCMptr.Send_KW_Msg(ComPacket, True)
                        Call WaitOnMsg(KWMsg.Cmds.AUX_RETURN_KEY_AUTO_START_REPLY, _
                        FuncSt.QuerryFor_Auto_MultipleLogin, _
                        FuncSt.CommError, OptProc.NoOp)

                    Case FuncSt.QuerryFor_Auto_MultipleLogin
                        ' A second user is added only when mUID_2 is below 65535. With mUID_2 =
                        ' 65535, no multi-user login packet is sent and the state moves directly
                        ' to ReturnKey_Auto_Start_2.
                        If (mUID_2 < 65535) Then
                            Call BuilMultipleLoginPacket()
                            oSCMptr.Send_KW_Msg(ComPacket, True)

                            Call WaitOnMsg(KWMsg.Cmds.AUX_MULTI_USER_LOGIN_REPLY, _
                            FuncSt.ReturnKey_Auto_Start_2, _
                            FuncSt.CommError, OptProc.NoOp)
                        Else
                            oBotStateControl.mActiveState = FuncSt.ReturnKey_Auto_Start_2
                        End If

                    Case FuncSt.ReturnKey_Auto_Start_2
                        If (Not frm_ReturnKey Is Nothing) Then
                            ' With the list form, BuildReturnKeyComPacket fills the packet first.
                            ' The command and Item(0) are then overwritten with the auto key-count
                            ' command and the count. The rest of the built packet, including its
                            ' size, is sent as it stands.
                            mValidKeysFlag = BuildReturnKeyComPacket()
                            ComPacket.mCommand = KWMsg.Cmds.AUX_RETURN_KEY_AUTO_KEY_CT
                            ComPacket.Item(0) = gf_GetLowByte(mAutoKeyCount)
                            oSCMptr.Send_KW_Msg(ComPacket, True)
                            Call WaitOnMsg(KWMsg.Cmds.AUX_RETURN_KEY_AUTO_KEY_CT_REPLY, _
                            FuncSt.ReturnKey_Auto_WatchProgress, _
                            FuncSt.CommError, OptProc.NoOp)
                        Else
                            ' Without the list form, a one-byte packet is built from scratch. Its
                            ' only data byte is gf_GetLowByte of mAutoKeyCount.
                            ComPacket.Reset()
                            ComPacket.mCommand = KWMsg.Cmds.AUX_RETURN_KEY_AUTO_KEY_CT
                            ComPacket.mMsgSize = 1
                            ComPacket.Item(0) = gf_GetLowByte(mAutoKeyCount)
                            oSCMptr.Send_KW_Msg(ComPacket, True)
                            Call WaitOnMsg(KWMsg.Cmds.AUX_RETURN_KEY_AUTO_KEY_CT_REPLY, _
                            FuncSt.ReturnKey_Auto_WatchProgress, _
                            FuncSt.CommError, OptProc.NoOp)
                        End If

                    Case FuncSt.ReturnKey_Auto_WatchProgress
                        ' Progress is polled every 2000 ms by the timer, on the shown window's
                        ' thread. The loop is released until the timer handler moves the state on.
                        oPollingTimer.SynchronizingObject = IIf(frm_ReturnKey Is Nothing, frm_AutoManKey, frm_ReturnKey)
                        ' The timer is System.Timers.Timer. Because SynchronizingObject is set,
                        ' Elapsed is marshalled onto the chosen form's UI thread. IIf returns
                        ' Object, and Option Strict Off lets it be assigned to SynchronizingObject
                        ' without a cast.
                        oPollingTimer.Interval = 2000
                        oPollingTimer.Enabled = True
                        mContinueFlag = False

                    Case FuncSt.ReturnKey_Man_Start_DataEntry
                        ' The manual form is limited to mKW_MaxVBox through SetMaxBox.
                        frm_AutoManKey = New frm_AutoManKeyReturn(False)
                        frm_AutoManKey.SetMaxBox(mKW_MaxVBox)
                        frm_AutoManKey.Show()
                        frm_AutoManKey.TopMost = True
                        oBotStateControl.mActiveState = FuncSt.WaitFor_UserInput

                    Case FuncSt.ReturnKey_Man_Start
                        ' On the SKR path, the data-entry form is hidden once its box number is
                        ' taken and the manual start is sent.
                        If (mKW_SKR_Flag = True) Then frm_AutoManKey.Hide()
                        ComPacket.Reset()
                        ComPacket.mCommand = KWMsg.Cmds.AUX_RETURN_KEY_MANUAL_START
                        ComPacket.mMsgSize = 0
                        oSCMptr.Send_KW_Msg(ComPacket, True)
                        Call WaitOnMsg(KWMsg.Cmds.AUX_RETURN_KEY_MANUAL_START_REPLY, _
                        FuncSt.QuerryFor_Man_MultipleLogin, _
                        FuncSt.CommError, OptProc.NoOp)

                    Case FuncSt.QuerryFor_Man_MultipleLogin
                        ' This is the same second-user test as on the automatic path: an mUID_2
                        ' below 65535 sends the extra login first.
                        If (mUID_2 < 65535) Then
                            Call BuilMultipleLoginPacket()
                            oSCMptr.Send_KW_Msg(ComPacket, True)
                            Call WaitOnMsg(KWMsg.Cmds.AUX_MULTI_USER_LOGIN_REPLY, _
                            FuncSt.ReturnKey_Man_Start_2, _
                            FuncSt.CommError, OptProc.NoOp)
                        Else
                            oBotStateControl.mActiveState = FuncSt.ReturnKey_Man_Start_2
                        End If

                    Case FuncSt.ReturnKey_Man_Start_2
                        If (Not frm_ReturnKey Is Nothing) Then
                            ' This mirrors the automatic path. The built key packet is reused,
                            ' with its command and first byte replaced by the manual box number.
                            mValidKeysFlag = BuildReturnKeyComPacket()
                            ComPacket.mCommand = KWMsg.Cmds.AUX_RETURN_KEY_MANUAL_BOXNO
                            ComPacket.Item(0) = gf_GetLowByte(mBoxNo)
                            oSCMptr.Send_KW_Msg(ComPacket, True)
                            Call WaitOnMsg(KWMsg.Cmds.AUX_RETURN_KEY_MANUAL_BOXNO_REPLY, _
                            FuncSt.ReturnKey_Man_WatchProgress, _
                            FuncSt.CommError, OptProc.NoOp)
                        Else
                            ' Without the list form, the box number alone makes up a one-byte
                            ' packet.
                            ComPacket.Reset()
                            ComPacket.mCommand = KWMsg.Cmds.AUX_RETURN_KEY_MANUAL_BOXNO
                            ComPacket.mMsgSize = 1
                            ComPacket.Item(0) = gf_GetLowByte(mBoxNo)
                            oSCMptr.Send_KW_Msg(ComPacket, True)
                            Call WaitOnMsg(KWMsg.Cmds.AUX_RETURN_KEY_MANUAL_BOXNO_REPLY, _
                             FuncSt.ReturnKey_Man_WatchProgress, _
                             FuncSt.CommError, OptProc.NoOp)
                        End If

                    Case FuncSt.ReturnKey_Man_WatchProgress
                        ' This uses the same progress polling as the automatic path: a 2000 ms
                        ' timer on whichever form is showing, with the loop released.
                        oPollingTimer.SynchronizingObject = IIf(frm_ReturnKey Is Nothing, frm_AutoManKey, frm_ReturnKey)
                        oPollingTimer.Interval = 2000
                        oPollingTimer.Enabled = True
                        mContinueFlag = False

                    Case FuncSt.ReturnKey_NR_Start
                        ' The key list is checked again after the normal logon. An empty list ends
                        ' through BotExit before any start command is sent.
                        mValidKeysFlag = GetKeyReturnList()
                        If (mValidKeysFlag = True) Then
                            ComPacket.Reset()
                            ComPacket.mCommand = KWMsg.Cmds.AUX_RETURN_KEY_NONRANDOM_START
                            ComPacket.mMsgSize = 0
                            oSCMptr.Send_KW_Msg(ComPacket, True)
                            Call WaitOnMsg(KWMsg.Cmds.AUX_RETURN_KEY_NONRANDOM_START_REPLY, _
                            FuncSt.QuerryFor_NR_MultipleLogin, _
                            FuncSt.CommError, OptProc.NoOp)
                        Else
                            oBotStateControl.mActiveState = FuncSt.BotExit
                        End If

                    Case FuncSt.QuerryFor_NR_MultipleLogin
                        ' This is the same second-user test as on the other two paths.
                        If (mUID_2 < 65535) Then
                            Call BuilMultipleLoginPacket()
                            oSCMptr.Send_KW_Msg(ComPacket, True)
                            Call WaitOnMsg(KWMsg.Cmds.AUX_MULTI_USER_LOGIN_REPLY, _
                             FuncSt.ReturnKey_NR_Start_2, _
                             FuncSt.CommError, OptProc.NoOp)
                        Else
                            oBotStateControl.mActiveState = FuncSt.ReturnKey_NR_Start_2
                        End If

                    Case FuncSt.ReturnKey_NR_Start_2
                        ' Here the packet from BuildReturnKeyComPacket is sent unchanged, as the
                        ' key list itself. A False result ends the bot without sending anything.
                        mValidKeysFlag = BuildReturnKeyComPacket()
                        If (mValidKeysFlag = True) Then
                            oSCMptr.Send_KW_Msg(ComPacket, True)
                            Call WaitOnMsg(KWMsg.Cmds.AUX_RETURN_KEY_LIST_REPLY, _
                            FuncSt.ReturnKey_NR_WatchProgress, _
                            FuncSt.CommError, OptProc.NoOp)
                        Else
                            oBotStateControl.mActiveState = FuncSt.BotExit
                        End If

                    Case FuncSt.ReturnKey_NR_WatchProgress
                        ' Non-random progress is polled the same way as the automatic and manual
                        ' returns.
                        oPollingTimer.SynchronizingObject = IIf(frm_ReturnKey Is Nothing, frm_AutoManKey, frm_ReturnKey)
                        oPollingTimer.Interval = 2000
                        oPollingTimer.Enabled = True
                        mContinueFlag = False

                    Case FuncSt.vb_DistributionComplete
                        oBotStateControl.mActiveState = FuncSt.FD_LogOff_Exit
                        ' FunctionComplete is set before the normal logoff. BotExit sets the same
                        ' code again on the way to Terminate.
                        mBotExitCode = KW_BotEventType.FunctionComplete

                    Case FuncSt.FD_LogOff_Exit
                        oSCMptr.LogOff()
                        Call WaitOnMsg(KWMsg.Cmds.AUX_LOGOFF_REPLY, _
                        FuncSt.BotExit, _
                        FuncSt.CommError, _
                        OptProc.NoOp)

                    Case FuncSt.vb_SilentTimeoutOccurance
                        oBotStateControl.mActiveState = FuncSt.Terminate
                        ' A silent timeout ends the session as KW_LockedOut without sending any
                        ' logoff.
                        mBotExitCode = KW_BotEventType.KW_LockedOut

                    Case FuncSt.Ext_CancelProcess
                        ' The back-door session is checked first. Only the session marked active
                        ' is logged off, and a cancel with neither session open terminates at
                        ' once. All three branches exit as UserCancel. However, a failed logoff
                        ' goes to CommError, which replaces the code with Invalid_Logon unless the
                        ' reply is the busy error.
                        If (mBD_ModeActive = True) Then
                            mBotExitCode = KW_BotEventType.UserCancel
                            oSCMptr.BackDoor_LogOff()

                            Call WaitOnMsg(KWMsg.Cmds.AUX_BD_LOGOFF_REPLY, FuncSt.Terminate, _
                            FuncSt.CommError, OptProc.NoOp)
                        ElseIf (mFD_ModeActive = True) Then
                            mBotExitCode = KW_BotEventType.UserCancel
                            oSCMptr.LogOff()
                            Call WaitOnMsg(KWMsg.Cmds.AUX_LOGOFF_REPLY, FuncSt.Terminate, _
                            FuncSt.CommError, OptProc.NoOp)
                        Else
                            mBotExitCode = KW_BotEventType.UserCancel
                            oBotStateControl.mActiveState = FuncSt.Terminate

                        End If

                    ' Both external error states end the session as Comm_Error without logging
                    ' off.
                    Case FuncSt.Ext_ExitCommError_Operation, FuncSt.Ext_LocalSystemBusy
                        oBotStateControl.mActiveState = FuncSt.Terminate
                        mBotExitCode = KW_BotEventType.Comm_Error

                    Case FuncSt.BotExit
                        oBotStateControl.mActiveState = FuncSt.Terminate
                        ' Every normal completion passes through here, so the exit code is
                        ' FunctionComplete whatever state came before.
                        mBotExitCode = KW_BotEventType.FunctionComplete

                    Case FuncSt.Terminate
                        ' Cleanup runs before BotEvent is raised, and the loop is stopped first,
                        ' so handlers of the event see the bot already shut down.
                        Bot_CleanExit()
                        mContinueFlag = False
                        RaiseEvent BotEvent(mBotExitCode)
                End Select
            End While
        End Sub

    End Class
#End Region

End Class
