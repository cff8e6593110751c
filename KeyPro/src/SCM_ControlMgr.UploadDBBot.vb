' Pulls a full backup of the device's database into the local store over the message link, driven
' by one state machine. The login handler sends the logon, waits for the reply and then starts
' BotStateControler. Each state there sends one command and calls WaitOnMsg, which pumps UI
' messages until a reply or timeout flag is set and then chooses the next state, the error state,
' or a state set by the reply payload. Users, keys, restriction nodes, groups and time zones are
' streamed one record per request into fixed buffers and stored in that order, with bio templates
' for flagged users fetched between user records. Afterwards five random signatures are stored
' locally and sent to the device, the session logs off, and every path ends in BotExit, which
' raises BotEvent with the exit code gathered along the way.
Option Strict Off
Option Explicit On 
Imports VB = Microsoft.VisualBasic
Imports System.Math

Partial Public Class SCM_ControlMgr
    Partial Private Class SCM_UploadDBBot
        Implements IDisposable

        ''' <summary>
        ''' Holds the templates of the user currently being fetched; all six slots are cleared per
        ''' user, but only indices 0 to 2 are requested, so the rest stay Nothing when the array is
        ''' handed to the database manager.
        ''' </summary>
        Private mBioTemplateArray(5) As CFP_Template
        'OBJECT NAMES MOVED FROM LOCAL
        '*****************************************

        Private oUserRecordDB(2000) As DB_User_Record
        ''' <summary>
        ''' Each buffer is filled by its Push routine up to its upper bound, so a (2000) array takes
        ''' 2001 records; the group buffer is sized by MAX_GRPS and the TZ buffer takes 101.
        ''' </summary>
        Private oKeyRecordDB(2000) As DB_Key_Record
        Private oRestNodeRecordDB(2000) As DB_RestNode_Record
        Private oGroupRecordDB(MAX_GRPS) As DB_Group_Record
        Private oTZRecordDB(100) As DB_TZ_Record

        '*******************************************

        Private mMsgTimeOutFlag As Boolean = False

        ''' <summary>
        ''' Runs until BotExit clears mContinueFlag; a state either sets mActiveState directly or
        ''' sends a command and lets WaitOnMsg set it from the reply, so each pass handles exactly
        ''' one step.
        ''' </summary>
        Public Sub BotStateControler()
            '*************************************************
            'Main function Controler State Machine
            '*************************************************

            ComPacket = New KWMsg
            ' The Stream states loop back to themselves through WaitOnMsg, so this flag, cleared
            ' only in BotExit, is what ends the loop.
            mContinueFlag = True
            While mContinueFlag
                Select Case oBotStateControl.mActiveState


                    Case FuncSt.UserValidated
                        ComPacket.mCommand = KWMsg.Cmds.AUX_BACKUP_START
                        ' The serial goes out high word first, high byte first; with the word and
                        ' byte helpers taking the upper and lower halves, a serial of &H12345678
                        ' is sent as 12 34 56 78.
                        ComPacket(0) = gf_GetHighByte(HiWord(CLng(oKWConfigMgr.KW_Info.mSerial)))
                        ComPacket(1) = gf_GetLowByte(HiWord(CLng(oKWConfigMgr.KW_Info.mSerial)))
                        ComPacket(2) = gf_GetHighByte(LoWord(CLng(oKWConfigMgr.KW_Info.mSerial)))
                        ComPacket(3) = gf_GetLowByte(LoWord(CLng(oKWConfigMgr.KW_Info.mSerial)))
                        ComPacket.mMsgSize = 4
                        oSCMptr.Send_KW_Msg(ComPacket, True)
                        ' CaptureDBStats can override the next state with InvalidSN,
                        ' BiometricDisabled or BadResponceCreateAccount, depending on the reply
                        ' bytes.
                        WaitOnMsg(KWMsg.Cmds.AUX_BACKUP_START_REPLY, FuncSt.StartUserBackup, FuncSt.CommError, OptProc.CaptureDBStats)

                    Case FuncSt.StartUserBackup
                        ' All local tables are deleted before any record arrives, so a comm error
                        ' during any stream exits with the local store empty or partly refilled.
                        oDBMgrPtr.DeleteAllTables()
                        Call ResetUserDB()
                        frmULStatus.SelectDBTable(frmSCM_DBStatus.DBTable.Users, mMaxUserCt)
                        mRequestBioUpdate = False
                        ComPacket.mCommand = KWMsg.Cmds.AUX_BU_STARTFILE
                        ComPacket.mMsgSize = 1
                        ' The STARTFILE payload byte selects the table to stream: 0 users, 1 keys,
                        ' 2 restriction nodes, 3 groups, 4 time zones.
                        ComPacket(0) = 0
                        oSCMptr.Send_KW_Msg(ComPacket, True)
                        WaitOnMsg(KWMsg.Cmds.AUX_BU_STARTFILE_REPLY, FuncSt.StreamUsers, FuncSt.CommError, OptProc.NoOp)


                    Case FuncSt.StreamUsers
                        ' While a flagged user's templates are pending, template requests replace
                        ' record requests; RehydrateBioTemplate clears mRequestBioUpdate after the
                        ' third reply, and the next pass asks for the next user.
                        If mRequestBioUpdate Then

                            ComPacket.mCommand = KWMsg.Cmds.AUX_BIO_GETUSERTEMPLATE
                            ComPacket(0) = gf_GetHighByte(mActiveBioUserID)
                            ComPacket(1) = gf_GetLowByte(mActiveBioUserID)
                            ' Only the low byte of the template index is sent; the index runs from
                            ' 0 to 2 here.
                            ComPacket(2) = gf_GetLowByte(mTemplateIndex)

                            ComPacket.mMsgSize = 3
                            oSCMptr.Send_KW_Msg(ComPacket, True)
                            WaitOnMsg(KWMsg.Cmds.AUX_BIO_GETUSERTEMPLATE_REPLY, FuncSt.StreamUsers, FuncSt.CommError, OptProc.RehydrateBioTemplate)
                        Else
                            ComPacket.mCommand = KWMsg.Cmds.AUX_BU_GETNEXTRECORD
                            ComPacket.mMsgSize = 0
                            oSCMptr.Send_KW_Msg(ComPacket, True)
                            ' This stays in StreamUsers for every record; RehydrateUser switches
                            ' to StoreUserDB only when the reply's first byte is nonzero.
                            WaitOnMsg(KWMsg.Cmds.AUX_GET_USER_DB_RECORD_REPLY, FuncSt.StreamUsers, FuncSt.CommError, OptProc.RehydrateUser)
                        End If

                    Case FuncSt.StoreUserDB
                        ' Reached only from RehydrateUser at end of stream; storing moves straight
                        ' on to the key table without waiting on the device.
                        oDBMgrPtr.StoreUser(oUserRecordDB)

                        oBotStateControl.mActiveState = FuncSt.StartKeyBackup

                    Case FuncSt.StartKeyBackup
                        Call ResetKeyDB()
                        frmULStatus.SelectDBTable(frmSCM_DBStatus.DBTable.Keys, mMaxKeyCt)
                        ComPacket.mCommand = KWMsg.Cmds.AUX_BU_STARTFILE
                        ComPacket.mMsgSize = 1
                        ComPacket(0) = 1
                        oSCMptr.Send_KW_Msg(ComPacket, True)
                        WaitOnMsg(KWMsg.Cmds.AUX_BU_STARTFILE_REPLY, FuncSt.StreamKey, FuncSt.CommError, OptProc.NoOp)

                    Case FuncSt.StreamKey
                        ComPacket.mCommand = KWMsg.Cmds.AUX_BU_GETNEXTRECORD
                        ComPacket.mMsgSize = 0
                        oSCMptr.Send_KW_Msg(ComPacket, True)
                        WaitOnMsg(KWMsg.Cmds.AUX_GET_KEY_DB_RECORD_REPLY, FuncSt.StreamKey, FuncSt.CommError, OptProc.RehydrateKey)

                    Case FuncSt.StoreKey
                        oDBMgrPtr.StoreKey(oKeyRecordDB)

                        oBotStateControl.mActiveState = FuncSt.StartRestBackup

                    Case FuncSt.StartRestBackup
                        Call ResetNodeDB()
                        frmULStatus.SelectDBTable(frmSCM_DBStatus.DBTable.Rest, mMaxRestCt)
                        ComPacket.mCommand = KWMsg.Cmds.AUX_BU_STARTFILE
                        ComPacket.mMsgSize = 1
                        ComPacket(0) = 2
                        oSCMptr.Send_KW_Msg(ComPacket, True)
                        WaitOnMsg(KWMsg.Cmds.AUX_BU_STARTFILE_REPLY, FuncSt.StreamRest, FuncSt.CommError, OptProc.NoOp)

                    Case FuncSt.StreamRest
                        ComPacket.mCommand = KWMsg.Cmds.AUX_BU_GETNEXTRECORD
                        ComPacket.mMsgSize = 0
                        oSCMptr.Send_KW_Msg(ComPacket, True)
                        WaitOnMsg(KWMsg.Cmds.AUX_GET_RESTRIC_NODE_DB_RECORD_REPLY, FuncSt.StreamRest, FuncSt.CommError, OptProc.RehydrateRestriction)

                    Case FuncSt.StoreRest
                        ' Restriction nodes are stored before groups, although CaptureDBStats
                        ' reads the group count ahead of the restriction count.
                        oDBMgrPtr.StoreRestriction(oRestNodeRecordDB)
                        oBotStateControl.mActiveState = FuncSt.StartGrpBackup

                    Case FuncSt.StartGrpBackup
                        Call ResetGrpDB()
                        frmULStatus.SelectDBTable(frmSCM_DBStatus.DBTable.Grps, mMaxGrpCt)
                        ComPacket.mCommand = KWMsg.Cmds.AUX_BU_STARTFILE
                        ComPacket.mMsgSize = 1
                        ComPacket(0) = 3
                        oSCMptr.Send_KW_Msg(ComPacket, True)
                        WaitOnMsg(KWMsg.Cmds.AUX_BU_STARTFILE_REPLY, FuncSt.StreamGrps, FuncSt.CommError, OptProc.NoOp)

                    Case FuncSt.StreamGrps
                        ComPacket.mCommand = KWMsg.Cmds.AUX_BU_GETNEXTRECORD
                        ComPacket.mMsgSize = 0
                        oSCMptr.Send_KW_Msg(ComPacket, True)
                        WaitOnMsg(KWMsg.Cmds.AUX_GET_GROUP_DB_RECORD_REPLY, FuncSt.StreamGrps, FuncSt.CommError, OptProc.RehydrateGroup)


                    Case FuncSt.StoreGrp
                        oDBMgrPtr.StoreGroup(oGroupRecordDB)
                        oBotStateControl.mActiveState = FuncSt.StartTZBackup

                    Case FuncSt.StartTZBackup
                        Call ResetTZDB()
                        frmULStatus.SelectDBTable(frmSCM_DBStatus.DBTable.TZs, mMaxTZCt)
                        ComPacket.mCommand = KWMsg.Cmds.AUX_BU_STARTFILE
                        ComPacket.mMsgSize = 1
                        ComPacket(0) = 4
                        oSCMptr.Send_KW_Msg(ComPacket, True)

                        WaitOnMsg(KWMsg.Cmds.AUX_BU_STARTFILE_REPLY, FuncSt.StreamTZ, FuncSt.CommError, OptProc.NoOp)

                    Case FuncSt.StreamTZ
                        ComPacket.mCommand = KWMsg.Cmds.AUX_BU_GETNEXTRECORD
                        ComPacket.mMsgSize = 0
                        oSCMptr.Send_KW_Msg(ComPacket, True)
                        WaitOnMsg(KWMsg.Cmds.AUX_GET_TZ_DB_RECORD_REPLY, FuncSt.StreamTZ, FuncSt.CommError, OptProc.RehydrateTZ)

                    Case FuncSt.StoreTZ
                        oDBMgrPtr.StoreTZ(oTZRecordDB)
                        oBotStateControl.mActiveState = FuncSt.SetBackUpSigs
                        ' The status form is created in CaptureDBStats, so it exists here only
                        ' after a successful backup start.
                        frmULStatus.Close()


                    Case FuncSt.SetBackUpSigs
                        ' The new signatures are stored locally before they are sent, so a failed
                        ' device reply still leaves them in the local store.
                        oDBSigPacket = GenerateDBSigs()
                        oDBMgrPtr.SetDBSigature(oDBSigPacket)
                        ComPacket.mCommand = KWMsg.Cmds.AUX_SET_DB_FLAG_SIGS
                        ' Eleven bytes: one flag byte, then five 16-bit signatures, each as a high
                        ' and a low byte.
                        ComPacket.mMsgSize = 11
                        ComPacket(0) = 0 'No file sigs being set
                        ComPacket(1) = gf_GetHighByte(CInt(oDBSigPacket.mN1))
                        ComPacket(2) = gf_GetLowByte(CInt(oDBSigPacket.mN1))
                        ComPacket(3) = gf_GetHighByte(CInt(oDBSigPacket.mN2))
                        ComPacket(4) = gf_GetLowByte(CInt(oDBSigPacket.mN2))
                        ComPacket(5) = gf_GetHighByte(CInt(oDBSigPacket.mN3))
                        ComPacket(6) = gf_GetLowByte(CInt(oDBSigPacket.mN3))
                        ComPacket(7) = gf_GetHighByte(CInt(oDBSigPacket.mN4))
                        ComPacket(8) = gf_GetLowByte(CInt(oDBSigPacket.mN4))
                        ComPacket(9) = gf_GetHighByte(CInt(oDBSigPacket.mN5))
                        ComPacket(10) = gf_GetLowByte(CInt(oDBSigPacket.mN5))
                        oSCMptr.Send_KW_Msg(ComPacket, True)
                        ' The signatures must be acknowledged before logoff; any other reply goes
                        ' to CommError.
                        WaitOnMsg(KWMsg.Cmds.AUX_SET_DB_FLAG_SIGS_REPLY, FuncSt.LogOut, FuncSt.CommError, OptProc.NoOp)

                    Case FuncSt.LogOut
                        mBotExitCode = KW_BotEventType.FunctionComplete
                        oSCMptr.LogOff()
                        ' Logoff success and failure both lead to BotExit, so the exit code set
                        ' above is kept.
                        WaitOnMsg(KWMsg.Cmds.AUX_LOGOFF_REPLY, FuncSt.BotExit, FuncSt.BotExit, OptProc.NoOp)

                    Case FuncSt.LogonResponceError
                        oBotStateControl.mActiveState = FuncSt.BotExit
                        mBotExitCode = KW_BotEventType.Invalid_Logon

                    Case FuncSt.CommError
                        ' Only an AUX_ERROR whose first byte is 3 maps to SystemBusy; any other
                        ' unexpected reply goes through ReSync and exits as Comm_Error. Both sides
                        ' of And are evaluated, so byte 0 is read whatever the command is.
                        If ((oSCMptr.mRx_Msg.mCommand = KWMsg.Cmds.AUX_ERROR) And (oSCMptr.mRx_Msg(0) = 3)) Then
                            mBotExitCode = KW_BotEventType.SystemBusy
                            oBotStateControl.mActiveState = FuncSt.BotExit
                        Else
                            oBotStateControl.mActiveState = FuncSt.ReSync
                        End If

                    Case FuncSt.Cancel
                        ' The login form is disposed here, and Dispose disposes it again at
                        ' teardown.
                        frm_KWLogin.Dispose()

                        oBotStateControl.mActiveState = FuncSt.BotExit
                        mBotExitCode = KW_BotEventType.FunctionComplete

                    Case FuncSt.ReSync
                        oBotStateControl.mActiveState = FuncSt.BotExit
                        mBotExitCode = KW_BotEventType.Comm_Error
                    Case FuncSt.KwServiceError
                        oBotStateControl.mActiveState = FuncSt.BotExit
                        mBotExitCode = KW_BotEventType.Comm_Error
                    Case FuncSt.BiometricDisabled
                        oBotStateControl.mActiveState = FuncSt.BotExit
                        mBotExitCode = KW_BotEventType.ABSwitchError
                    Case FuncSt.BadResponceCreateAccount
                        oBotStateControl.mActiveState = FuncSt.BotExit
                        mBotExitCode = KW_BotEventType.NoAccess
                    Case FuncSt.InvalidSN
                        oBotStateControl.mActiveState = FuncSt.BotExit
                        mBotExitCode = KW_BotEventType.IncorrectKWSN
                    Case FuncSt.BotExit
                        ' The exit code must be set before reaching this state; the event is
                        ' raised after mContinueFlag is cleared, so the loop ends once the
                        ' handlers return.
                        Bot_CleanExit()
                        mContinueFlag = False
                        RaiseEvent BotEvent(mBotExitCode)
                End Select
            End While
        End Sub

        Private Sub Bot_CleanExit()

        End Sub
        Public Sub New()
            ' ComPacket is created in BotStateControler, not here, so WaitOnMsg alone can run
            ' before the loop starts, as the login handler does.
            oBotStateControl = New BotState_Control
        End Sub
        ''' <summary>
        ''' Records the reply to expect and the states and payload step that WaitOnMsg applies,
        ''' before the wait begins.
        ''' </summary>
        Private Sub SetBotNextState(ByVal WaitCmd As KWMsg.Cmds, ByVal NextState As FuncSt, ByVal ErrorState As FuncSt, ByVal OP As OptProc)
            oBotStateControl.mWaitOnCmd = WaitCmd
            oBotStateControl.mNextState = CInt(NextState)
            oBotStateControl.mErrorState = CInt(ErrorState)
            oBotStateControl.mOptionalProccess = CInt(OP)
        End Sub
        ''' <summary>
        ''' Blocks the caller until the receive side sets mValidMsgFlag or BotMsgTimeout sets
        ''' mMsgTimeOutFlag. A timeout goes to KwServiceError. A matching command takes the next
        ''' state and then runs the payload step, which may override it. Any other command takes the
        ''' error state and is logged.
        ''' </summary>
        Public Sub WaitOnMsg(ByVal WaitCmd As KWMsg.Cmds, ByVal NextState As FuncSt, ByVal ErrorState As FuncSt, ByVal OP As OptProc)


            Call SetBotNextState(WaitCmd, NextState, ErrorState, OP)


            While Not oSCMptr.mValidMsgFlag And Not mMsgTimeOutFlag
                ' DoEvents lets the receive and timeout handlers set their flags; other UI events,
                ' such as the login Cancel, can also run inside this loop.
                System.Windows.Forms.Application.DoEvents()

                'Wait for the command
            End While
            If mMsgTimeOutFlag Then
                oBotStateControl.mActiveState = FuncSt.KwServiceError
            ElseIf oSCMptr.mRx_Msg.mCommand = oBotStateControl.mWaitOnCmd Then

                ' The next state is set before the payload step so that step can replace it, for
                ' example at end of stream or on a failed logon.
                oBotStateControl.mActiveState = oBotStateControl.mNextState

                If oBotStateControl.mOptionalProccess <> 0 Then

                    Select Case oBotStateControl.mOptionalProccess
                        Case OptProc.NoOp

                        Case OptProc.ParseLogonResponce
                            If oSCMptr.mRx_Msg(0) <> 0 Then

                                oBotStateControl.mActiveState = FuncSt.LogonResponceError
                            End If

                        Case OptProc.RehydrateUser
                            ' A first byte of 0 carries a record; any other value marks the end of
                            ' the user file.
                            If oSCMptr.mRx_Msg(0) = 0 Then
                                oUserRecord = New DB_User_Record

                                oUserRecord.ReHydrate(oSCMptr.mRx_Msg)

                                ' Template fetching is armed only when the device reported
                                ' biometrics enabled in CaptureDBStats and this user has the
                                ' access flag.
                                If mBioEnabledKW And oUserRecord.mBiometricAccessFlag Then
                                    mRequestBioUpdate = True
                                    mActiveBioUserID = oUserRecord.mUserID
                                    mTemplateIndex = 0
                                    For i As Integer = 0 To 5
                                        mBioTemplateArray(i) = Nothing
                                    Next
                                Else
                                    mRequestBioUpdate = False
                                End If

                                ' The user record is buffered before its templates are fetched, so
                                ' template storage for a user always follows its record here.
                                Call PushUserRecord(oUserRecord)


                                Call frmULStatus.PingProgress()

                            Else  'Received all of the needed dataset
                                oBotStateControl.mActiveState = FuncSt.StoreUserDB
                            End If

                        Case OptProc.RehydrateKey
                            If oSCMptr.mRx_Msg(0) = 0 Then
                                oKeyRecord = New DB_Key_Record

                                oKeyRecord.ReHydrate(oSCMptr.mRx_Msg)

                                Call PushKeyRecord(oKeyRecord)

                                Call frmULStatus.PingProgress()

                            Else  'Received all of the needed dataset
                                oBotStateControl.mActiveState = FuncSt.StoreKey
                            End If

                        Case OptProc.RehydrateRestriction
                            If oSCMptr.mRx_Msg(0) = 0 Then
                                oRestNodeRecord = New DB_RestNode_Record

                                oRestNodeRecord.ReHydrate(oSCMptr.mRx_Msg)

                                Call PushNodeRecord(oRestNodeRecord)

                                Call frmULStatus.PingProgress()

                            Else  'Received all of the needed dataset
                                oBotStateControl.mActiveState = FuncSt.StoreRest
                            End If

                        Case OptProc.RehydrateGroup
                            If oSCMptr.mRx_Msg(0) = 0 Then
                                oGroupRecord = New DB_Group_Record

                                oGroupRecord.ReHydrate(oSCMptr.mRx_Msg)

                                Call PushGrpRecord(oGroupRecord)

                                Call frmULStatus.PingProgress()

                            Else  'Received all of the needed dataset
                                oBotStateControl.mActiveState = FuncSt.StoreGrp
                            End If

                        Case OptProc.RehydrateTZ
                            If oSCMptr.mRx_Msg(0) = 0 Then
                                oTZRecord = New DB_TZ_Record

                                oTZRecord.ReHydrate(oSCMptr.mRx_Msg)

                                Call PushTZRecord(oTZRecord)

                                Call frmULStatus.PingProgress()

                            Else  'Received all of the needed dataset
                                oBotStateControl.mActiveState = FuncSt.StoreTZ
                            End If

                        Case OptProc.RehydrateBioTemplate
                            ' A nonzero first byte leaves the slot as Nothing, but the index still
                            ' advances, so a failed template does not stall the user stream.
                            If oSCMptr.mRx_Msg(0) = 0 Then
                                mBioTemplateArray(mTemplateIndex) = New CFP_Template
                                mBioTemplateArray(mTemplateIndex).Re_Hydratye(oSCMptr.mRx_Msg)
                            End If

                            mTemplateIndex = mTemplateIndex + 1

                            ' After three replies, whether filled or not, the user's templates in
                            ' the local store are deleted and replaced by this array.
                            If mTemplateIndex >= 3 Then
                                oDBMgrPtr.DeleteUserBioTemplate(mActiveBioUserID, KW_DB_Mgr.KWDBType.BioKWUsers)
                                oDBMgrPtr.StoreUserBioTemplate(mActiveBioUserID, mBioTemplateArray, False)
                                mRequestBioUpdate = False

                            End If

                        Case OptProc.CaptureDBStats
                            If oSCMptr.mRx_Msg(0) = 0 Then
                                ' Payload byte 1 equal to 1 marks the device as bio-enabled; any
                                ' other value disables template fetching for the whole backup.
                                If oSCMptr.mRx_Msg(1) = 1 Then
                                    mBioEnabledKW = True
                                Else
                                    mBioEnabledKW = False
                                End If
                                ' The record counts come from payload positions 2 to 10 in steps
                                ' of two and only size the progress display for each table.
                                mMaxUserCt = CInt(oSCMptr.mRx_Msg.GetInteger(2))
                                mMaxKeyCt = CInt(oSCMptr.mRx_Msg.GetInteger(4))
                                mMaxGrpCt = CInt(oSCMptr.mRx_Msg.GetInteger(6))
                                mMaxTZCt = CInt(oSCMptr.mRx_Msg.GetInteger(8))
                                mMaxRestCt = CInt(oSCMptr.mRx_Msg.GetInteger(10))
                                frmULStatus = New frmSCM_DBStatus
                                frmULStatus.SetUploadDownloadMode(frmSCM_DBStatus.UploadDownloadMode.Upload)
                                frmULStatus.Show()
                            ElseIf oSCMptr.mRx_Msg(0) = 96 Then
                                oBotStateControl.mActiveState = FuncSt.InvalidSN
                            Else
                                If oSCMptr.mRx_Msg(1) = 82 Then
                                    oBotStateControl.mActiveState = FuncSt.BiometricDisabled
                                Else
                                    oBotStateControl.mActiveState = FuncSt.BadResponceCreateAccount
                                End If
                            End If
                    End Select

                End If
            Else
                ' A reply other than the awaited one is treated as an error for this step; the log
                ' line records the expected command, the received command and the new state.
                oBotStateControl.mActiveState = oBotStateControl.mErrorState
                '*************************************************
                'Added to debug errors 
                oLogger.AddLogEntry("*SCM Err* Ex>" & CStr(WaitCmd) & "Rx>" & CStr(oSCMptr.mRx_Msg.mCommand) & "St>" & CStr(oBotStateControl.mActiveState))
                '*************************************************
            End If


            ' Both flags are cleared only after the reply is processed, so the next WaitOnMsg
            ' starts fresh and a stale timeout cannot end it early.
            oSCMptr.mValidMsgFlag = False
            mMsgTimeOutFlag = False
        End Sub
        Private Sub frm_KWLogin_Login(ByVal UID As Integer, ByVal PIN As Integer) Handles frm_KWLogin.Login
            ' A negative PIN selects fingerprint logon; the fingerprint manager supplies the PIN,
            ' and a negative result skips the logon and exits as Invalid_Logon.
            If PIN < 0 Then
                Dim PinVal As Integer
                PinVal = oFP_Mgr.DoFingerPrintLogon(UID, CLng(Val(oKWConfigMgr.KW_Info.mSerial)))

                If PinVal >= 0 Then
                    oSCMptr.LogOn(UID, PinVal)
                    'MUST CLEAR LOCK KEY AND WAIT FOR REPLY
                    WaitOnMsg(KWMsg.Cmds.AUX_LOGON_REPLY, FuncSt.UserValidated, FuncSt.LogonResponceError, OptProc.ParseLogonResponce)
                    ' The form is hidden only after the logon reply, and DoEvents lets it repaint
                    ' before the state machine takes over this call.
                    frm_KWLogin.Visible = False
                    System.Windows.Forms.Application.DoEvents()
                    ' The state machine starts from whatever WaitOnMsg chose: UserValidated,
                    ' LogonResponceError, or KwServiceError on timeout.
                    BotStateControler()
                Else
                    oBotStateControl.mActiveState = FuncSt.LogonResponceError
                    BotStateControler()
                End If
            Else
                oSCMptr.LogOn(UID, PIN)
                'MUST CLEAR LOCK KEY AND WAIT FOR REPLY
                WaitOnMsg(KWMsg.Cmds.AUX_LOGON_REPLY, FuncSt.UserValidated, FuncSt.LogonResponceError, OptProc.ParseLogonResponce)
                frm_KWLogin.Visible = False
                System.Windows.Forms.Application.DoEvents()
                BotStateControler()
            End If

        End Sub
        ''' <summary>
        ''' Cancelling jumps straight to BotExit, so the state machine runs one pass and raises
        ''' BotEvent with UserCancel.
        ''' </summary>
        Private Sub frm_KWLogin_Cancel() Handles frm_KWLogin.Cancel
            oBotStateControl.mActiveState = FuncSt.BotExit
            mBotExitCode = KW_BotEventType.UserCancel
            BotStateControler()
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            Call frm_KWLogin.Dispose()
            ' The status form is created only when the backup starts, so it can still be Nothing
            ' here.
            If frmULStatus IsNot Nothing Then
                frmULStatus.Dispose()
            End If

        End Sub
        ''' <summary>
        ''' Called from outside the bot; the wait loop in WaitOnMsg ends on its next pass and the
        ''' current step goes to KwServiceError.
        ''' </summary>
        Public Sub BotMsgTimeout()
            mMsgTimeOutFlag = True
        End Sub
        ''' <summary>
        ''' Randomize seeds Rnd from the timer, and Rnd returns values in [0, 1), so each value
        ''' falls in 1 to 65535; for example Rnd = 0.5 gives Int(32767.5 + 1) = 32768.
        ''' </summary>
        Private Function GenerateDBSigs() As DB_StaticVar
            GenerateDBSigs = New DB_StaticVar
            Randomize()
            GenerateDBSigs.mN1 = CInt(Int((65535 * Rnd()) + 1))
            GenerateDBSigs.mN2 = CInt(Int((65535 * Rnd()) + 1))
            GenerateDBSigs.mN3 = CInt(Int((65535 * Rnd()) + 1))
            GenerateDBSigs.mN4 = CInt(Int((65535 * Rnd()) + 1))
            GenerateDBSigs.mN5 = CInt(Int((65535 * Rnd()) + 1))
        End Function
        ''' <summary>
        ''' Only the write index is reset; earlier entries stay in the array, since the whole array
        ''' is passed to the Store call.
        ''' </summary>
        Private Sub ResetUserDB()
            mUserDBPtr = 0
        End Sub
        Private Sub PushUserRecord(ByVal UserRecord As DB_User_Record)
            ' Records past the upper bound are dropped without error, while the caller still
            ' advances the progress bar for them.
            If mUserDBPtr > UBound(oUserRecordDB) Then Exit Sub

            ' Each slot gets its own new record, filled through mClone from the received one.
            oUserRecordDB(mUserDBPtr) = New DB_User_Record
            oUserRecordDB(mUserDBPtr).mClone(UserRecord)
            mUserDBPtr = mUserDBPtr + 1
        End Sub
        Private Sub ResetKeyDB()
            mKeyDBPtr = 0
        End Sub
        Private Sub PushKeyRecord(ByVal KeyRecord As DB_Key_Record)
            ' Same bound rule as the user buffer: records past index 2000 are dropped.
            If mKeyDBPtr > UBound(oKeyRecordDB) Then Exit Sub

            oKeyRecordDB(mKeyDBPtr) = New DB_Key_Record
            oKeyRecordDB(mKeyDBPtr).mClone(KeyRecord)
            mKeyDBPtr = mKeyDBPtr + 1
        End Sub
        Private Sub ResetNodeDB()
            mNodePtr = 0
        End Sub
        Private Sub PushNodeRecord(ByVal NodeRecord As DB_RestNode_Record)
            ' Same bound rule as the user buffer: records past index 2000 are dropped.
            If mNodePtr > UBound(oRestNodeRecordDB) Then Exit Sub

            oRestNodeRecordDB(mNodePtr) = New DB_RestNode_Record
            oRestNodeRecordDB(mNodePtr).mClone(NodeRecord)
            mNodePtr = mNodePtr + 1
        End Sub
        Private Sub ResetGrpDB()
            mGrpPtr = 0
        End Sub
        Private Sub PushGrpRecord(ByVal GrpRecord As DB_Group_Record)
            ' Same bound rule, with the group buffer's upper bound set by MAX_GRPS.
            If mGrpPtr > UBound(oGroupRecordDB) Then Exit Sub

            oGroupRecordDB(mGrpPtr) = New DB_Group_Record
            oGroupRecordDB(mGrpPtr).mClone(GrpRecord)
            mGrpPtr = mGrpPtr + 1
        End Sub
        Private Sub ResetTZDB()
            mTZPtr = 0
        End Sub
        Private Sub PushTZRecord(ByVal TZRecord As DB_TZ_Record)
            ' Same bound rule, with the TZ buffer's upper bound at 100.
            If mTZPtr > UBound(oTZRecordDB) Then Exit Sub

            oTZRecordDB(mTZPtr) = New DB_TZ_Record
            oTZRecordDB(mTZPtr).mClone(TZRecord)
            mTZPtr = mTZPtr + 1
        End Sub

        ''' <summary>
        ''' BotEvent is raised once, in BotExit, with the exit code gathered during the run.
        ''' </summary>
        Public Delegate Sub BotEventEventHandler(ByVal BotEvent As KW_BotEventType)
    End Class
End Class
