' Three nested bot classes of SCM_ControlMgr run a message exchange with a KW unit as state
' machines. Each state sends a KWMsg through the shared SCM object and calls WaitOnMsg. WaitOnMsg
' records the expected reply command, next state, error state and parse option, pumps Windows
' messages until SCM flags a received message or BotMsgTimeout fires, then picks the next state
' from the reply. The upload bot logs on through the back door, asks for the unreported
' transaction count, sends the KW serial number, pulls transactions one at a time, folds follow-up
' records into their parent, stores the batch through KW_DB_Mgr, confirms archiving and logs off.
' Its failure paths all funnel into Terminate, which closes its form and raises BotEvent with an
' exit code. The download bot holds its state codes, the same wait logic with logon and biometric
' parsing, and a generator of random signature numbers, and the sync bot holds its entry points
' and working fields.
Imports System.Threading
Imports System.Data.OleDb
Imports MWSched
Partial Public Class SCM_ControlMgr


#Region "---------DATABASE DOWNLOAD BOT ---------"


#Region "--- Database Download Bot"
    Partial Private Class SCM_DownloadDBBot
        Implements System.IDisposable
        ''' <summary>
        ''' Signature for a bot event handler that receives only the exit event type.
        ''' </summary>
        Public Delegate Sub BotEventEventHandler(ByVal BotEvent As KW_BotEventType)
        ''' <summary>
        ''' State codes for the download machine: stages below 100 come in reset-then-stream pairs
        ''' per table (users 10/11, keys 30/31 and so on), 100 and 101 end the session, and codes
        ''' from 249 up are exit and error states.
        ''' </summary>
        Enum FuncSt As Integer
            Init = 0
            UserValidated = 1
            InvalidLogon = 2
            LogonResponceError = 3
            StartDL_Request = 5
            Reset_UserDB = 10
            StreamUsers = 11
            Reset_BioDB = 12
            StreamBioTemplates = 13
            Reset_RestDB = 20
            StreamRest = 21
            Reset_KeyDB = 30
            StreamKeys = 31
            Reset_GrpDB = 40
            StreamGrps = 41
            Reset_TZDB = 50
            StreamTZs = 51
            StartNoteTableDL = 60
            StreamNotes = 61
            StartReservationTableDL = 70
            StreamReservations = 71
            SetDBSigs = 100
            LogOut = 101
            AB_SwitchError = 249 'Bot switcher Error! used to start bots
            NoAccess = 250
            BadSN = 251
            BotExit = 252
            Msg_TimeOut = 253
            CommError = 254
            Terminate = 255
        End Enum

        ''' <summary>
        ''' Selects the reply parsing WaitOnMsg runs after the expected command arrives; in this
        ''' class's WaitOnMsg only ParseLogonResponce and TestForBioMetricKW act, and every other
        ''' value leaves the state already chosen.
        ''' </summary>
        Enum OptProc As Integer
            NoOp = 0
            ParseLogonResponce = 1
            ParseUserResponce = 2
            ParseKeyResponce = 3
            ParseNodeResponce = 4
            ParseGrpResponce = 5
            ParseTZResponce = 6
            TestForBioMetricKW = 7
            ParseBioResponce = 8
            ParseBioClearResponce = 10
        End Enum
        Private NotePack As New DB_StaticVar
        Private oReservationRecord As New DB_Resv_Record

        ''' <summary>
        ''' Blocks until a reply or a timeout, then chooses the next state. DoEvents keeps other
        ''' events handled during the wait. Precedence is timeout first, then a command mismatch
        ''' sending the bot to ErrorState; only a matching command reaches NextState and the
        ''' optional parse, which may override it.
        ''' </summary>
        Public Sub WaitOnMsg(ByVal WaitCmd As KWMsg.Cmds, ByVal NextState As FuncSt, ByVal ErrorState As FuncSt, ByVal OP As OptProc)
            Call SetBotNextState(WaitCmd, NextState, ErrorState, OP)
            While (Not oSCMptr.mValidMsgFlag) And (Not mMsgTimeOutFlag)
                System.Windows.Forms.Application.DoEvents()
            End While
            '----- Check for Msg Timeout!
            If (mMsgTimeOutFlag) Then
                oBotStateControl.mActiveState = FuncSt.Msg_TimeOut
            Else 'No Timeout
                '---- Validate the command expected!
                If oSCMptr.mRx_Msg.mCommand = oBotStateControl.mWaitOnCmd Then
                    '---- Jump to next Active state
                    oBotStateControl.mActiveState = oBotStateControl.mNextState
                    '---- Next Process any optional proccessing required
                    Select Case oBotStateControl.mOptionalProccess
                        Case OptProc.NoOp
                            '--- do nothing
                        Case OptProc.ParseLogonResponce
                            ' Status byte 0 of the logon reply is zero only on success; any other
                            ' value, e.g. 1, replaces NextState with InvalidLogon.
                            If oSCMptr.mRx_Msg(0) <> 0 Then
                                oBotStateControl.mActiveState = FuncSt.InvalidLogon
                            Else
                                oBotStateControl.mActiveState = FuncSt.UserValidated
                            End If
                        ' Byte 0 is the reply status; on zero, byte 1 says whether the KW is
                        ' biometric-enabled (0 means not) and the state stays at NextState.
                        Case OptProc.TestForBioMetricKW
                            If oSCMptr.mRx_Msg(0) = 0 Then
                                If oSCMptr.mRx_Msg(1) = 0 Then
                                    mBioEnabledKW = False
                                Else
                                    mBioEnabledKW = True
                                End If
                            ElseIf oSCMptr.mRx_Msg(0) = KWMsg.MsgStatus.SSN_Invalid Then
                                ' SSN_Invalid overrides NextState with BadSN; any other nonzero
                                ' status is a refusal whose kind is decided by byte 1.
                                oBotStateControl.mActiveState = FuncSt.BadSN
                            Else
                                ' On a failed logon, byte 1 = &H52 ("R", as Sync and Upload read it) is
                                ' treated as a bot switcher error rather than a plain access refusal.
                                If oSCMptr.mRx_Msg(1) = &H52 Then
                                    oBotStateControl.mActiveState = FuncSt.AB_SwitchError
                                Else
                                    oBotStateControl.mActiveState = FuncSt.NoAccess
                                End If
                            End If
                        Case Else
                            '--- do nothing
                    End Select
                Else
                    '---- Set State machine to Error State!
                    oLogger.AddLogEntry("*SCM Err* Ex>" & WaitCmd & "Rx>" & oSCMptr.mRx_Msg.mCommand & "St>" & oBotStateControl.mActiveState)
                    ' A reply with a different command is logged and sends the machine to the
                    ' ErrorState given to this wait, skipping the optional parse.
                    oBotStateControl.mActiveState = oBotStateControl.mErrorState
                End If
            End If
            ' Both flags are cleared on every path so the next WaitOnMsg waits for a new reply
            ' instead of reacting to this reply or this timeout.
            oSCMptr.mValidMsgFlag = False
            mMsgTimeOutFlag = False
        End Sub

        ''' <summary>
        ''' Hides and then closes the download status form and the login form, each only when it
        ''' exists.
        ''' </summary>
        Private Sub Bot_CleanExit()
            If Not (frmDLStatus Is Nothing) Then
                frmDLStatus.Visible = False
                frmDLStatus.Close()
            End If
            If Not (frm_KWLogin Is Nothing) Then
                frm_KWLogin.Visible = False
                frm_KWLogin.Close()
            End If
        End Sub

        ''' <summary>
        ''' Sets the flag that ends WaitOnMsg's polling loop; the pending wait then resolves to
        ''' Msg_TimeOut and clears the flag again.
        ''' </summary>
        Public Sub BotMsgTimeout()
            mMsgTimeOutFlag = True
        End Sub

        Public Sub New()
            MyBase.New()
            ' The bot's BotState_Control holds the current state and the expectations set before
            ' each wait, so it must exist before any WaitOnMsg call.
            oBotStateControl = New BotState_Control
        End Sub

        ''' <summary>
        ''' Records what the coming reply must be and where the machine goes on success or failure;
        ''' WaitOnMsg reads these fields once the wait ends.
        ''' </summary>
        Private Sub SetBotNextState(ByVal WaitCmd As KWMsg.Cmds, ByVal NextState As FuncSt, ByVal ErrorState As FuncSt, ByVal OP As OptProc)
            oBotStateControl.mWaitOnCmd = WaitCmd
            oBotStateControl.mNextState = NextState
            oBotStateControl.mErrorState = ErrorState
            oBotStateControl.mOptionalProccess = OP
        End Sub


        Public Sub Dispose() Implements System.IDisposable.Dispose
        End Sub

        ''' <summary>
        ''' Builds a new packet of five random numbers. Randomize reseeds from the system timer; Rnd
        ''' returns a value in [0,1), so 65535*Rnd()+1 lies in [1,65536) and Int gives 1 to 65535,
        ''' e.g. Rnd 0 gives 1, 0.5 gives 32768 and 0.99999 gives 65535.
        ''' </summary>
        Private Function GenerateDBSigs() As DB_StaticVar
            Dim Sig_Packet As New DB_StaticVar
            Randomize() 'random numbers
            Sig_Packet.mN1 = Int(65535 * Rnd() + 1)
            Sig_Packet.mN2 = Int(65535 * Rnd() + 1)
            Sig_Packet.mN3 = Int(65535 * Rnd() + 1)
            Sig_Packet.mN4 = Int(65535 * Rnd() + 1)
            Sig_Packet.mN5 = Int(65535 * Rnd() + 1)
            Return Sig_Packet
        End Function

    End Class
#End Region
#End Region

#Region "---------SYNCHRONIZE CRC DATABASE BOT & CLASS DECLARATION---------"
#Region "--- SyncDB Bot "
    Partial Private Class SCM_SyncDBBot
        Implements System.IDisposable

        ''' <summary>
        ''' Login dialog shown modally by the first Start overload; WithEvents lets this class
        ''' handle its events.
        ''' </summary>
        Public WithEvents frm_KWLogin As frmLogin
        Public Event BotEvent As BotEventEventHandler
        Private Const SYNCDBSize As Integer = 2000
        Private Const SYNCUserDBSIZE As Integer = 2000
        Private Const SYNCKEYDBSIZE As Integer = 2000
        Private Const SYNCRESTNODEDBSIZE As Integer = 2000
        Private Const SYNCGRPDBSIZE As Integer = 250
        Private Const SYNCTZDBSIZE As Integer = 100
        Private Const MAX_USER_BIO_TEMPLATE_CT As Integer = 3
        Private Const MAX_TEMPLATE_ALLOC As Integer = 5

        Private oSCMptr As SCM
        Private oDBMgrPtr As KW_DB_Mgr

        Private mBotExitCode As KW_BotEventType
        Private mActiveState As FuncSt
        Private mContinueFlag As Boolean
        Private oDB_List As Object

        Private mParentReq_BioUpdateFlag As Boolean
        Private mRequestBioUpdate As Boolean
        Private mActiveBioUserID As Integer
        Private mTemplateIndex As Integer
        Private mBioTemplate As CFP_Template
        Private mEnrollStationKW As Boolean
        Private mLastUserID As Integer
        Private mSyncListCompleteFlag As Boolean

        ''' <summary>
        ''' Entry point through the login dialog. ShowDialog does not return until the form closes,
        ''' so everything the session needs (SCM and database manager, enrol-station flag, a new
        ''' ComPacket) is stored first.
        ''' </summary>
        Public Sub Start(ByRef SCMptr As SCM, ByRef DBMgrPtr As KW_DB_Mgr, ByVal EnrollStationFlag As Boolean)
            oSCMptr = SCMptr
            oDBMgrPtr = DBMgrPtr
            mEnrollStationKW = EnrollStationFlag
            '----- A parent process is ordering the KW biomatric templates
            mParentReq_BioUpdateFlag = True
            ComPacket = New KWMsg
            frm_KWLogin = New frmLogin(mSCM_KPBioModeFlag)
            frm_KWLogin.ShowDialog()
        End Sub

        ''' <summary>
        ''' Entry point without the dialog: logs on with the given user ID and PIN, waits for
        ''' AUX_LOGON_REPLY with logon parsing and LogonResponceError as the error state, then runs
        ''' the state controller from whatever state that wait chose.
        ''' </summary>
        Public Sub Start(ByRef SCMptr As SCM, ByRef DBMgrPtr As KW_DB_Mgr, ByVal EnrollStationFlag As Boolean, ByVal UID As Integer, ByVal PIN As Integer)
            oSCMptr = SCMptr
            oDBMgrPtr = DBMgrPtr
            mEnrollStationKW = EnrollStationFlag
            mParentReq_BioUpdateFlag = True
            ComPacket = New KWMsg
            Call oSCMptr.LogOn(UID, PIN)
            WaitOnMsg(KWMsg.Cmds.AUX_LOGON_REPLY, FuncSt.UserValidated, FuncSt.LogonResponceError, OptProc.ParseLogonResponce)
            System.Windows.Forms.Application.DoEvents()
            BotStateControler()
        End Sub

#Region "  --- Variables for SYNC Bot Operation  ---"
        Private mCRCIndexPtr As Integer
        Private mDBStartIndex As Integer
        Private mIndexPtr As Integer
        Private oUserRecord As DB_User_Record
        Private oKeyRecord As DB_Key_Record
        Private oRestNodeRecord As DB_RestNode_Record
        Private oGroupRecord As DB_Group_Record
        Private oTZRecord As DB_TZ_Record
        Private oDB_ListColl As Collection
        Private oKP_DBSigPacket As DB_StaticVar
        Private oKW_DBSigPacket As DB_StaticVar

#Region "----- Sync List Comparison for Upload/Downloads"
        Private oSyncStatDB As Collection
        Private oSyncResultDB As Collection
        Private oSyncActionReq As SyncStat
        Private mSyncElementID As Integer
        Private mSyncElementIndexID As Integer
        Private mDB_Ptr As Integer
#End Region

        Private mBioEnabledKW As Boolean

#End Region

    End Class

#End Region

#Region "--- Universal Upload Transactions Bot & Class Declaration"
    ''' <summary>
    ''' Pulls unreported transactions from the KW and stores them; the whole run happens inside
    ''' Start, which returns only once the controller has reached Terminate.
    ''' </summary>
    Private Class SCM_UL_TransactionBot
        Implements System.IDisposable
        ''' <summary>
        ''' Raised once per run, from Terminate, with the exit code and the scheduler flag given to
        ''' Start.
        ''' </summary>
        Public Event BotEvent(ByVal BotEvent As KW_BotEventType, ByVal SchedulerFlag As Boolean)
        Public Event PostTransaction(ByVal Trans As DB_Transaction)


        ''' <summary>
        ''' Initial capacity of oTransRecordDB and the step by which PushTransRecord grows it.
        ''' </summary>
        Private Const MAX_TRANS As Integer = 5000
        Private TransStats As frmTransStats
        ''' <summary>
        ''' Holds the value KW_DB_Mgr.StoreTransactions returns when the upload completes.
        ''' </summary>
        Public mBotLastTransID As Long
        ''' <summary>
        ''' True for unattended runs: no progress form or message box is shown, and the flag is
        ''' echoed back in BotEvent.
        ''' </summary>
        Private mSchedulerFlag As Boolean
        Private oBotStateControl As BotState_Control
        Private oSCMptr As SCM
        Private oDBMgrPtr As KW_DB_Mgr
        Public mKWActive As String

        ''' <summary>
        ''' Event codes of the follow-up records PushTransRecord folds into the record before them
        ''' (values of DB_Transaction.KW3_T).
        ''' </summary>
        Enum DBTransCode As Integer
            AcceptOpen = DB_Transaction.KW3_T.EVENT_KEY_DUAL_USER_REMOVE_P2
            KEYACCESS = DB_Transaction.KW3_T.EVENT_KEY_TRIP_USER_REMOVE_P2
            NearLiftEvent = DB_Transaction.KW3_T.EVENT_KEY_DUAL_USER_RETURN_P2
            AcceptClose = DB_Transaction.KW3_T.EVENT_KEY_TRIP_USER_RETURN_P2
            FullLiftEvent = DB_Transaction.KW3_T.EVENT_KEY_TRIP_USER_REMOVE_P3
            Relock_Event = DB_Transaction.KW3_T.EVENT_KEY_TRIP_USER_RETURN_P3
            GoodMatch = DB_Transaction.KW3_T.EVENT_KEY_NAME_2
            AddNote = DB_Transaction.KW3_T.EVENT_NOTE
        End Enum

        ''' <summary>
        ''' Upload states; the main path is Init, QuerryTransCount, ReqDL_Start, StreamTransactions
        ''' (repeated), UL_Complete, ArchiveConfirm, BotExit, and each exit state leads to
        ''' Terminate.
        ''' </summary>
        Enum FuncSt As Integer
            Init = 0
            BackDoorLogin = 1
            QuerryTransCount = 2
            ReqDL_Start = 3
            StreamTransactions = 4
            UL_Complete = 5
            ArchiveConfirm = 6
            LogonResponceError = 10
            Terminate = 250
            BadSN = 251
            BotExit = 253
            Msg_TimeOut = 254
            CommError = 255
        End Enum

        Enum OptProc As Integer
            NoOp = 0
            ParseSNValidation = 1
            ProccessTrans = 2
            ParseTransCount = 3
        End Enum


        Private mActiveState As FuncSt
        Private mContinueFlag As Boolean
        Private mBotExitCode As KW_BotEventType
        Private mMsgTimeOutFlag As Boolean = False

        ''' <summary>
        ''' Declared with upper bound MAX_TRANS, so it starts with 5001 slots (0 to 5000); slots
        ''' from mTransDBPtr on stay Nothing.
        ''' </summary>
        Public oTransRecordDB(MAX_TRANS) As DB_Transaction
        ''' <summary>
        ''' Scratch record reused for every transaction reply; PushTransRecord copies it into a new
        ''' slot or merges its fields.
        ''' </summary>
        Private oTransRecord As New DB_Transaction
        Private oMultiTransRecord As New DB_Transaction
        Private mReHydrateMode As Integer
        ''' <summary>
        ''' Count of stored records and index of the next free slot in oTransRecordDB.
        ''' </summary>
        Private mTransDBPtr As Integer
        Private mMsgString As String

        ''' <summary>
        ''' Runs the whole upload synchronously: stores the pointers and flags, then enters
        ''' BotStateControler, which returns only after Terminate has raised BotEvent.
        ''' </summary>
        Public Sub Start(ByRef SCMptr As SCM, ByRef DBMgrPtr As KW_DB_Mgr, ByVal SchedulerFlag As Boolean, ByVal RedundantKWName As String)
            oSCMptr = SCMptr
            oDBMgrPtr = DBMgrPtr
            mSchedulerFlag = SchedulerFlag
            mKWActive = RedundantKWName
            ComPacket = New KWMsg
            oBotStateControl.mNextState = FuncSt.Init
            BotStateControler()
        End Sub


        ''' <summary>
        ''' Each loop pass runs the case for the current state; most send one KWMsg and let
        ''' WaitOnMsg choose the next state, and the loop stops only when Terminate clears
        ''' mContinueFlag.
        ''' </summary>
        Public Sub BotStateControler()
            ComPacket = New KWMsg
            mContinueFlag = True
            While mContinueFlag
                Select Case oBotStateControl.mActiveState
                    Case FuncSt.Init
                        oSCMptr.BackDoor_LogOn()
                        WaitOnMsg(KWMsg.Cmds.AUX_BD_LOGON_REPLY, FuncSt.QuerryTransCount, FuncSt.CommError, OptProc.NoOp)

                    Case FuncSt.QuerryTransCount
                        ' ParseTransCount on the reply jumps straight to UL_Complete when the
                        ' count is zero or less.
                        ComPacket.mCommand = KWMsg.Cmds.AUX_REQ_UNREPORTED_TRANS_CNT
                        ComPacket.mMsgSize = 0
                        Call oSCMptr.Send_KW_Msg(ComPacket, True)
                        WaitOnMsg(KWMsg.Cmds.AUX_REQ_UNREPORTED_TRANS_CNT_REPLY, FuncSt.ReqDL_Start, FuncSt.CommError, OptProc.ParseTransCount)

                    Case FuncSt.ReqDL_Start
                        ComPacket.mCommand = KWMsg.Cmds.AUX_REQ_TRANSACTION_DL_START
                        ' The four bytes carry the serial number from its high word to its low
                        ' word, high byte first within each, and mMsgSize 4 sends just those; a
                        ' reply status of SSN_Invalid becomes BadSN.
                        ComPacket.mData(3) = gf_GetLowByte(LoWord(oKWConfigMgr.KW_Info.mSerial))
                        ComPacket.mData(2) = gf_GetHighByte(LoWord(oKWConfigMgr.KW_Info.mSerial))
                        ComPacket.mData(1) = gf_GetLowByte(HiWord(oKWConfigMgr.KW_Info.mSerial))
                        ComPacket.mData(0) = gf_GetHighByte(HiWord(oKWConfigMgr.KW_Info.mSerial))
                        ComPacket.mMsgSize = 4 '4 char serial number sent to KW
                        Call oSCMptr.Send_KW_Msg(ComPacket, True)
                        WaitOnMsg(KWMsg.Cmds.AUX_REQ_TRANSACTION_DL_START_REPLY, FuncSt.StreamTransactions, FuncSt.CommError, OptProc.ParseSNValidation)

                    Case FuncSt.StreamTransactions
                        ComPacket.mCommand = KWMsg.Cmds.AUX_GET_TRANSACTION
                        ComPacket.mMsgSize = 0
                        Call oSCMptr.Send_KW_Msg(ComPacket, True)
                        ' NextState is this same state, so each matching reply requests the next
                        ' transaction; ProccessTrans leaves the loop via UL_Complete on
                        ' No_More_Data or via CommError on any other status.
                        WaitOnMsg(KWMsg.Cmds.AUX_GET_TRANSACTION_REPLY, FuncSt.StreamTransactions, FuncSt.CommError, OptProc.ProccessTrans)
                    Case FuncSt.UL_Complete ' Download Complete Confirm upload done!
                        ' The collected records are stored before the archive confirmation goes
                        ' out, and StoreTransactions' return value is kept in mBotLastTransID.
                        mBotLastTransID = oDBMgrPtr.StoreTransactions(oTransRecordDB)
                        ComPacket.mCommand = KWMsg.Cmds.AUX_PC_ARCHIVE_CONFIRM
                        ComPacket.mMsgSize = 0
                        Call oSCMptr.Send_KW_Msg(ComPacket, True)
                        WaitOnMsg(KWMsg.Cmds.AUX_PC_ARCHIVE_CONFIRM_REPLY, FuncSt.ArchiveConfirm, FuncSt.CommError, OptProc.NoOp)

                    Case FuncSt.ArchiveConfirm
                        ' After the back-door logoff reply, BotExit sets FunctionComplete.
                        oSCMptr.BackDoor_LogOff()
                        WaitOnMsg(KWMsg.Cmds.AUX_BD_LOGOFF_REPLY, FuncSt.BotExit, FuncSt.CommError, OptProc.NoOp)

                        '---------- CLEAN EXIT OR BAD EXIT CODE TEST, ALLOWS SCM (PARENT BRANCH TO LOG OUT)
                    Case FuncSt.CommError
                        ' Exit and error states set the code and pass to Terminate on the next
                        ' pass; a timeout reports the same Comm_Error code as a comm error.
                        oBotStateControl.mActiveState = FuncSt.Terminate
                        mBotExitCode = KW_BotEventType.Comm_Error
                    Case FuncSt.Msg_TimeOut
                        oBotStateControl.mActiveState = FuncSt.Terminate
                        mBotExitCode = KW_BotEventType.Comm_Error
                    Case FuncSt.BotExit
                        oBotStateControl.mActiveState = FuncSt.Terminate
                        mBotExitCode = KW_BotEventType.FunctionComplete
                    Case FuncSt.BadSN
                        oBotStateControl.mActiveState = FuncSt.Terminate
                        mBotExitCode = KW_BotEventType.IncorrectKWSN
                    Case FuncSt.Terminate
                        ' Closes the progress form and stops the loop before raising BotEvent, so
                        ' handlers run after the bot's UI is gone.
                        Call Bot_CleanExit()
                        mContinueFlag = False
                        RaiseEvent BotEvent(mBotExitCode, mSchedulerFlag)
                End Select ' End If bot active State
            End While ' End of While Continue Flag
        End Sub

        ''' <summary>
        ''' Ends WaitOnMsg's polling loop; the pending wait resolves to Msg_TimeOut, which
        ''' terminates with Comm_Error.
        ''' </summary>
        Public Sub BotMsgTimeout()
            mMsgTimeOutFlag = True
        End Sub

        Public Sub New()
            MyBase.New()
            oBotStateControl = New BotState_Control
        End Sub

        ''' <summary>
        ''' Adds one received transaction. Follow-up codes listed in DBTransCode copy their second
        ''' user, third user, key name or note fields into the last stored record instead of taking
        ''' a slot, and are dropped when nothing is stored yet. Any other code is appended as a new
        ''' DB_Transaction filled by mClone.
        ''' </summary>
        Private Sub PushTransRecord(ByVal T_Record As DB_Transaction)
            Dim mDeleteTrans As New DB_Transaction
            Select Case T_Record.mEventCode 'Test to see if User was posted in Record
                Case DBTransCode.AcceptOpen, DBTransCode.KEYACCESS, DBTransCode.NearLiftEvent, DBTransCode.AcceptClose
                    If mTransDBPtr <= 0 Then Exit Sub
                    oTransRecordDB(mTransDBPtr - 1).mUser_2_FN = T_Record.mUser_2_FN
                    oTransRecordDB(mTransDBPtr - 1).mUser_2_LN = T_Record.mUser_2_LN
                    oTransRecordDB(mTransDBPtr - 1).mUser_2_ID = T_Record.mUser_2_ID
                Case DBTransCode.FullLiftEvent, DBTransCode.Relock_Event
                    If mTransDBPtr <= 0 Then Exit Sub
                    oTransRecordDB(mTransDBPtr - 1).mUser_3_FN = T_Record.mUser_3_FN
                    oTransRecordDB(mTransDBPtr - 1).mUser_3_LN = T_Record.mUser_3_LN
                    oTransRecordDB(mTransDBPtr - 1).mUser_3_ID = T_Record.mUser_3_ID
                Case DBTransCode.GoodMatch 'Store Keyname
                    If mTransDBPtr <= 0 Then Exit Sub
                    oTransRecordDB(mTransDBPtr - 1).mKeyName2 = T_Record.mKeyName2
                Case DBTransCode.AddNote
                    If mTransDBPtr <= 0 Then Exit Sub
                    oTransRecordDB(mTransDBPtr - 1).mComment = T_Record.mComment
                    oTransRecordDB(mTransDBPtr - 1).mNote1 = T_Record.mNote1
                    oTransRecordDB(mTransDBPtr - 1).mNoteEnabled = True
                Case Else
                    ' Growth example: starting at 5001 slots, when mTransDBPtr reaches 5001 the
                    ' array is resized to upper bound 10001 (10002 slots), keeping existing
                    ' records.
                    If mTransDBPtr < 0 Then mTransDBPtr = 0
                    If mTransDBPtr >= oTransRecordDB.Length Then
                        ReDim Preserve oTransRecordDB(oTransRecordDB.Length + MAX_TRANS)
                    End If
                    ' A new object per slot keeps each entry apart from oTransRecord, which
                    ' WaitOnMsg resets and refills for the next reply.
                    oTransRecordDB(mTransDBPtr) = New DB_Transaction
                    oTransRecordDB(mTransDBPtr).mClone(T_Record)
                    mTransDBPtr += 1
            End Select
        End Sub
        Private Sub SetBotNextState(ByVal WaitCmd As KWMsg.Cmds, ByVal NextState As FuncSt, ByVal ErrorState As FuncSt, ByVal OP As OptProc)
            oBotStateControl.mWaitOnCmd = WaitCmd
            oBotStateControl.mNextState = NextState
            oBotStateControl.mErrorState = ErrorState
            oBotStateControl.mOptionalProccess = OP
        End Sub

        ''' <summary>
        ''' Same wait-and-dispatch as the download bot's WaitOnMsg with the upload parse options; it
        ''' returns with the next state in oBotStateControl.mActiveState and both wait flags
        ''' cleared.
        ''' </summary>
        Public Sub WaitOnMsg(ByVal WaitCmd As KWMsg.Cmds, ByVal NextState As FuncSt, ByVal ErrorState As FuncSt, ByVal OP As OptProc)
            Call SetBotNextState(WaitCmd, NextState, ErrorState, OP)
            While (Not oSCMptr.mValidMsgFlag) And (Not mMsgTimeOutFlag)
                System.Windows.Forms.Application.DoEvents()
            End While
            '----- Check for Msg Timeout!
            If (mMsgTimeOutFlag) Then
                oBotStateControl.mActiveState = FuncSt.Msg_TimeOut
            Else 'No Timeout
                '---- Validate the command expected!
                If oSCMptr.mRx_Msg.mCommand = oBotStateControl.mWaitOnCmd Then
                    '---- Jump to next Active state
                    oBotStateControl.mActiveState = oBotStateControl.mNextState
                    '---- Next Process any optional proccessing required
                    Select Case oBotStateControl.mOptionalProccess
                        Case OptProc.NoOp
                            '--- do nothing
                        Case OptProc.ParseSNValidation
                            ' Only SSN_Invalid is rejected; any other status keeps
                            ' StreamTransactions as the next state.
                            If oSCMptr.mRx_Msg(0) = KWMsg.MsgStatus.SSN_Invalid Then
                                oBotStateControl.mActiveState = FuncSt.BadSN
                            End If
                        Case OptProc.ProccessTrans
                            ' Only a reply with status empty_nullPacket carries a transaction.
                            If oSCMptr.mRx_Msg(0) = KWMsg.MsgStatus.empty_nullPacket Then
                                ' The reused record is reset and refilled from the received
                                ' message before being stored or merged; the progress form is
                                ' pinged only in interactive runs, the only case in which it was
                                ' created.
                                oTransRecord.Reset()
                                oTransRecord.ReHydrate(oSCMptr.mRx_Msg)
                                PushTransRecord(oTransRecord)
                                If Not (mSchedulerFlag) Then
                                    TransStats.PingStatus()
                                End If
                            ElseIf oSCMptr.mRx_Msg(0) = KWMsg.MsgStatus.No_More_Data Then
                                oBotStateControl.mActiveState = FuncSt.UL_Complete
                            Else
                                oBotStateControl.mActiveState = oBotStateControl.mErrorState
                            End If

                        Case OptProc.ParseTransCount
                            Dim mTransCount As Integer
                            ' The count is read from the start of the reply; a positive count
                            ' sizes the progress bar, while zero or less shows message 2546 in
                            ' interactive runs and goes straight to UL_Complete, which still calls
                            ' StoreTransactions and sends the archive confirmation.
                            mTransCount = oSCMptr.mRx_Msg.GetInteger(0)
                            If mTransCount > 0 Then
                                If Not (mSchedulerFlag) Then
                                    TransStats = New frmTransStats
                                    TransStats.InitStatusBar(mTransCount)
                                End If
                            Else
                                If Not (mSchedulerFlag) Then
                                    mMsgString = gf_Get_GlobalString("2546")
                                    MsgBox(mMsgString, MsgBoxStyle.Information)
                                End If
                                oBotStateControl.mActiveState = FuncSt.UL_Complete 'If No trans to send, quit bot.
                            End If
                    End Select
                Else
                    '---- Set State machine to Error State!
                    oLogger.AddLogEntry("*SCM Err* Ex>" & WaitCmd & "Rx>" & oSCMptr.mRx_Msg.mCommand & "St>" & oBotStateControl.mActiveState)
                    ' The log entry records the expected command, the received command and the
                    ' state that issued the wait.
                    oBotStateControl.mActiveState = oBotStateControl.mErrorState
                End If
            End If
            oSCMptr.mValidMsgFlag = False
            mMsgTimeOutFlag = False
        End Sub


        Public Sub Dispose() Implements System.IDisposable.Dispose

        End Sub

        ''' <summary>
        ''' Closes the progress form only if one was created, then pumps messages so the close is
        ''' processed before BotEvent is raised.
        ''' </summary>
        Private Sub Bot_CleanExit()
            If Not (TransStats Is Nothing) Then
                TransStats.Visible = False
                TransStats.Close()
            End If
            System.Windows.Forms.Application.DoEvents()
        End Sub

    End Class
#End Region

#End Region

End Class
