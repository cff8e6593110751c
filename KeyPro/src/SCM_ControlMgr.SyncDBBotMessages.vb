' Runs message-driven state machines that bring the KW databases and the local KP store into step
' and, in a second bot, begin a key removal session. WaitOnMsg records the reply command it
' expects, the next and error states and an optional parse step. It then pumps messages until the
' SCM object flags a valid reply or BotMsgTimeout flags a timeout. The parse step may store
' rehydrated records through oDBMgrPtr, fill the CRC table or override the chosen state. Login
' form events start the logon exchange and then pass control to BotStateControler.
Imports KeyControl
Imports System.Timers
Imports System.Threading

Partial Public Class SCM_ControlMgr

#Region "Sync DB Bot"
    Partial Private Class SCM_SyncDBBot
        Implements IDisposable

        ''' <summary>
        ''' One result per sync-down reply, added to oSyncResultDB: the element ID being sent, the
        ''' template ID (set only for template replies) and the first reply byte as the KW result
        ''' code.
        ''' </summary>
        Private Class SyncStat
            Public DB_Index As Integer
            Public DB_TemplateID As Integer
            Public SyncActionReq As SyncAction
            Public mKWSyncResultCode As Integer
        End Class

        ''' <summary>
        ''' One entry per six-byte group of a sync packet: the index, CRC and checksum read as
        ''' integers at offsets 0, 2 and 4 of that group.
        ''' </summary>
        Private Class Sync_CRCChkSum_Packet
            Public mIndex As Integer
            Public mCRC As Integer
            Public mChksum As Integer
        End Class

        Public Delegate Sub BotEventEventHandler(ByVal BotEvent As KW_BotEventType)

        ''' <summary>
        ''' States are grouped by table in blocks of ten: 10s user, 20s key, 30s rest, 40s group and
        ''' 50s TZ. Values from 100 up cover steps after the sync and the error and exit states.
        ''' </summary>
        Public Enum FuncSt As Integer
            Init = 0
            UserValidated = 1
            GetDB_Sigs = 2
            DetermineSyncMode = 3
            DetermineSyncNextAction = 5
            StartUserCRC_Aquition = 10
            ProccessUserCRC_List = 11
            DoUserDB_SyncUp = 12
            ClearUserBioFlag = 13
            Querry_For_UserSyncDown = 14
            DoUserDB_SyncDown = 15
            Querry_ForUserBioSyncDown = 16
            ClearBioTemplatesAtKW = 17
            DoUserBioDB_SyncDown = 18
            StartKeyCRC_Aquition = 20
            ProccessKeyCRC_List = 21
            DoKeyDB_SyncUp = 22
            Querry_For_KeySyncDown = 23
            DoKeyDB_SyncDown = 24
            StartRestCRC_Aquition = 30
            ProccessRestCRC_List = 31
            DoRestDB_SyncUp = 32
            Querry_For_RestSyncDown = 33
            DoRestDB_SyncDown = 34
            StartGrpCRC_Aquition = 40
            ProccessGrpCRC_List = 41
            DoGrpDB_SyncUp = 42
            Querry_For_GrpSyncDown = 43
            DoGrpDB_SyncDown = 44
            StartTZCRC_Aquition = 50
            ProccessTZCRC_List = 51
            DoTZDB_SyncUp = 52
            Querry_For_TZSyncDown = 53
            DoTZDB_SyncDown = 54
            SetDBSigs = 100
            StartNoteTableDL = 101
            StreamNotes = 102
            StartReservationTableDL = 103
            StreamReservations = 104
            ColdBootKW = 199
            InvalidLogon = 200
            LogonResponceError = 201
            LogOut = 203
            AB_SwitchError = 249
            BotExit = 250
            Msg_TimeOut = 251
            CommError = 252
            BadSN = 253
            NoAccess = 254
            Terminate = 255
        End Enum

        ''' <summary>
        ''' Chooses which parse WaitOnMsg runs on a matching reply before the state controller acts
        ''' on the new state.
        ''' </summary>
        Public Enum OptProc As Integer
            NoOp = 0
            ParseLogonResponce = 1
            CaptureDBSigs = 2
            ProccessSyncPackets = 3
            TestForBioMetricKW = 9
            RehydrateUser = 10
            RehydrateBioTemplate = 11
            RehydrateRestNode = 12
            RehydrateKey = 13
            RehydrateGrp = 14
            RehydrateTZ = 15
            ParseSyncDownResults = 20
            ParseSyncDownTemplateResults = 21
            CaptureClearBioFlagResult = 22
        End Enum

        Public Enum SyncAction As Integer
            KW_2_KP_Update = 1
            KW_2_KP_AddNew = 2
            KP_Delete = 3
            KW_2_KP_SpecialUpdate = 4
        End Enum

#Region "   -- Declarations --   "

#Region "    TimeOut Control   "

        ''' <summary>
        ''' Shared between WaitOnMsg and the state controller: the awaited command, the next and
        ''' error states, the optional process and the active state.
        ''' </summary>
        Private oBotStateControl As New BotState_Control

        ''' <summary>
        ''' Set only by BotMsgTimeout and cleared at the end of each WaitOnMsg, so a timeout ends
        ''' just the wait that is running.
        ''' </summary>
        Private mMsgTimeOutFlag As Boolean = False

#End Region

#Region "    AutoKeyControl   "

        ''' <summary>
        ''' Set from bits of the first byte of the signature reply in CaptureDBSigs; this code only
        ''' ever sets them to True.
        ''' </summary>
        Private DB_UserModFlag As Boolean = False
        Private DB_KeyModFlag As Boolean = False
        Private DB_RestModFlag As Boolean = False
        Private DB_GrpModFlag As Boolean = False
        Private DB_TZModFlag As Boolean = False

        ''' <summary>
        ''' Indexed directly by the CRC index carried in each sync packet, with slots 0 to 2000;
        ''' indices outside that range are skipped when packets are parsed.
        ''' </summary>
        Private oKWSync_CRC_DB(2000) As Sync_CRCChkSum_Packet

        ''' <summary>
        ''' RehydrateBioTemplate fills slots 0 to 2 before it stores the array.
        ''' </summary>
        Private mBioTemplateArray() As CFP_Template = New CFP_Template(5) {}  '[0-2] = Finger 1-3 & [3-5] = Finder 4-6

        Private NotePack As New DB_StaticVar

        Private oReservationRecord As New DB_Resv_Record

#End Region

#End Region

#Region "   -- Private Methods --   "

        ''' <summary>
        ''' The enum values are stored as Integers, so the state controller compares them against
        ''' the FuncSt numbers.
        ''' </summary>
        Private Sub SetBotNextState(ByVal WaitCmd As KWMsg.Cmds, ByVal NextState As FuncSt, ByVal ErrorState As FuncSt, ByVal OP As OptProc)

            oBotStateControl.mWaitOnCmd = WaitCmd
            oBotStateControl.mNextState = CInt(NextState)
            oBotStateControl.mErrorState = CInt(ErrorState)
            oBotStateControl.mOptionalProccess = CInt(OP)

        End Sub

        ''' <summary>
        ''' Blocks the caller until the reply arrives or the timeout fires, then sets mActiveState
        ''' for the state controller; the caller must send the request first.
        ''' </summary>
        Public Sub WaitOnMsg(ByVal WaitCmd As KWMsg.Cmds, ByVal NextState As FuncSt, ByVal ErrorState As FuncSt, ByVal OP As OptProc)

            SetBotNextState(WaitCmd, NextState, ErrorState, OP)

            ' Application.DoEvents keeps the message pump running during the wait; the loop ends
            ' only when some other code sets one of the two flags.
            Do Until oSCMptr.mValidMsgFlag Or mMsgTimeOutFlag
                Application.DoEvents()
            Loop

            ' A timeout wins even if a reply arrived at the same moment, and in that case no parse
            ' step runs.
            If mMsgTimeOutFlag Then
                oBotStateControl.mActiveState = FuncSt.Msg_TimeOut
            Else
                ' A reply with a different command is logged and sends the bot to the caller's
                ' error state, skipping the parse.
                If oSCMptr.mRx_Msg.mCommand = oBotStateControl.mWaitOnCmd Then 'Msg Sent matches the requested Msg Rx'd
                    'Msg Valid
                    oBotStateControl.mActiveState = oBotStateControl.mNextState
                    If oBotStateControl.mOptionalProccess <> OptProc.NoOp Then
                        Select Case oBotStateControl.mOptionalProccess
                            Case OptProc.NoOp
                                'Just set state and exit
                            Case OptProc.ParseLogonResponce
                                ' The byte is converted to Boolean, so any nonzero value means
                                ' failure: 0 keeps UserValidated, while 5 switches to
                                ' InvalidLogon.
                                If oSCMptr.mRx_Msg.GetByte(0) Then
                                    'Logon Failed
                                    oBotStateControl.mActiveState = FuncSt.InvalidLogon
                                End If
                            Case OptProc.CaptureDBSigs
                                ' Bit map of the first byte: &H1 user, &H2 key, &H8 group, &H10
                                ' TZ, &H20 rest; &H4 is not tested. Example: &H0B sets the user,
                                ' key and group flags.
                                If (oSCMptr.mRx_Msg.GetByte(0) And &H1) <> 0 Then
                                    DB_UserModFlag = True
                                End If
                                If (oSCMptr.mRx_Msg.GetByte(0) And &H2) <> 0 Then
                                    DB_KeyModFlag = True
                                End If
                                If (oSCMptr.mRx_Msg.GetByte(0) And &H8) <> 0 Then
                                    DB_GrpModFlag = True
                                End If
                                If (oSCMptr.mRx_Msg.GetByte(0) And &H10) <> 0 Then
                                    DB_TZModFlag = True
                                End If
                                If (oSCMptr.mRx_Msg.GetByte(0) And &H20) <> 0 Then
                                    DB_RestModFlag = True
                                End If
                                ' Five signature words sit two bytes apart at offsets 1, 3, 5, 7
                                ' and 9, after the flag byte.
                                oKW_DBSigPacket = New DB_StaticVar
                                oKW_DBSigPacket.mN1 = oSCMptr.mRx_Msg.GetInteger(1)
                                oKW_DBSigPacket.mN2 = oSCMptr.mRx_Msg.GetInteger(3)
                                oKW_DBSigPacket.mN3 = oSCMptr.mRx_Msg.GetInteger(5)
                                oKW_DBSigPacket.mN4 = oSCMptr.mRx_Msg.GetInteger(7)
                                oKW_DBSigPacket.mN5 = oSCMptr.mRx_Msg.GetInteger(9)

                                ' If all five KW signatures are zero, the state becomes
                                ' ColdBootKW; otherwise the local signature is loaded so the two
                                ' sets can be compared later.
                                If oKW_DBSigPacket.mN1 = 0 And oKW_DBSigPacket.mN2 = 0 And oKW_DBSigPacket.mN3 = 0 And oKW_DBSigPacket.mN4 = 0 And oKW_DBSigPacket.mN5 = 0 Then
                                    'Cold Boot KW
                                    oBotStateControl.mActiveState = FuncSt.ColdBootKW
                                Else
                                    oKP_DBSigPacket = New DB_StaticVar
                                    oKP_DBSigPacket = oDBMgrPtr.GetDBSignature
                                End If

                            Case OptProc.ProccessSyncPackets
                                Dim CRCIndex As Integer
                                ' Walks the payload in six-byte steps. Example: mMsgSize 12 gives
                                ' ptr 0 and 6, so two entries.
                                For ptr As Integer = 0 To (oSCMptr.mRx_Msg.mMsgSize - 1) Step 6
                                    CRCIndex = oSCMptr.mRx_Msg.GetInteger(ptr)
                                    If CRCIndex >= 0 AndAlso CRCIndex <= oKWSync_CRC_DB.GetUpperBound(0) Then
                                        oKWSync_CRC_DB(CRCIndex) = New Sync_CRCChkSum_Packet
                                        oKWSync_CRC_DB(CRCIndex).mIndex = CRCIndex
                                        oKWSync_CRC_DB(CRCIndex).mCRC = oSCMptr.mRx_Msg.GetInteger(ptr + 2)
                                        oKWSync_CRC_DB(CRCIndex).mChksum = oSCMptr.mRx_Msg.GetInteger(ptr + 4)
                                    End If
                                Next
                                ' An empty packet marks the end of the list. Otherwise the next
                                ' request starts after the last index read: a final index of 41
                                ' gives mCRCIndexPtr 42, even if that index fell outside the
                                ' table.
                                If oSCMptr.mRx_Msg.mMsgSize = 0 Then
                                    mSyncListCompleteFlag = True
                                Else
                                    mSyncListCompleteFlag = False
                                    mCRCIndexPtr = CRCIndex + 1
                                End If
                            Case OptProc.TestForBioMetricKW
                                ' Status 0 means access was granted and byte 1 tells whether the
                                ' KW is biometric. Status &H60 means BadSN. Any other status gives
                                ' AB_SwitchError when byte 1 is &H52, and NoAccess otherwise.
                                If oSCMptr.mRx_Msg.GetByte(0) = 0 Then
                                    If oSCMptr.mRx_Msg.GetByte(1) = 0 Then
                                        mBioEnabledKW = False
                                    Else
                                        mBioEnabledKW = True
                                    End If
                                ElseIf oSCMptr.mRx_Msg.GetByte(0) = &H60 Then
                                    oBotStateControl.mActiveState = FuncSt.BadSN
                                Else
                                    If oSCMptr.mRx_Msg.GetByte(1) = &H52 Then '"R"
                                        'Attempted Access to Admin Station.
                                        oBotStateControl.mActiveState = FuncSt.AB_SwitchError
                                    Else
                                        oBotStateControl.mActiveState = FuncSt.NoAccess
                                    End If

                                End If
                            Case OptProc.RehydrateUser
                                ' A nonzero status byte means no record is stored, but the state
                                ' still moves to the next state already set.
                                If oSCMptr.mRx_Msg.GetByte(0) = 0 Then
                                    oUserRecord = New DB_User_Record
                                    oUserRecord.ReHydrate(oSCMptr.mRx_Msg)
                                    'Check to see if Bio Template Update Required
                                    If mBioEnabledKW And oUserRecord.mBiometricModFlag Then
                                        mActiveBioUserID = oUserRecord.mUserID
                                        mRequestBioUpdate = True
                                        mTemplateIndex = 0
                                    Else
                                        mRequestBioUpdate = False
                                    End If
                                    oDBMgrPtr.StoreUser(oUserRecord, True, mEnrollStationKW)
                                End If
                            Case OptProc.RehydrateBioTemplate
                                If oSCMptr.mRx_Msg.GetByte(0) = 0 Then
                                    ' A slot is filled only on status 0; a failed reply still
                                    ' advances the index and leaves that slot as it was.
                                    mBioTemplateArray(mTemplateIndex) = New CFP_Template
                                    mBioTemplateArray(mTemplateIndex).Re_Hydratye(oSCMptr.mRx_Msg)
                                End If
                                mTemplateIndex += 1
                                ' After the third template reply, the user's old templates are
                                ' deleted before the new array is stored. The state is then forced
                                ' to ClearUserBioFlag, overriding the next state.
                                If mTemplateIndex >= 3 Then
                                    '--Purge
                                    oDBMgrPtr.DeleteUserBioTemplate(mActiveBioUserID, KW_DB_Mgr.KWDBType.BioKWUsers)
                                    '--And Store New tempaltes in Proper Dispositions
                                    oDBMgrPtr.StoreUserBioTemplate(mActiveBioUserID, mBioTemplateArray, mEnrollStationKW)
                                    mRequestBioUpdate = False
                                    oBotStateControl.mActiveState = FuncSt.ClearUserBioFlag
                                End If
                            ' The local bio modification flag is cleared only when the KW reports
                            ' status 0.
                            Case OptProc.CaptureClearBioFlagResult
                                If oSCMptr.mRx_Msg.GetByte(0) = 0 Then
                                    'Clear Flag at KP DB
                                    oDBMgrPtr.ClearUserBioModFlag(mActiveBioUserID)
                                End If

                            ' Keys, rest nodes, groups and TZs follow the same pattern: rehydrate
                            ' only on status 0, then store with True as the second argument.
                            Case OptProc.RehydrateKey
                                If oSCMptr.mRx_Msg.GetByte(0) = 0 Then
                                    oKeyRecord = New DB_Key_Record
                                    oKeyRecord.ReHydrate(oSCMptr.mRx_Msg)
                                    oDBMgrPtr.StoreKey(oKeyRecord, True)
                                End If
                            Case OptProc.RehydrateRestNode
                                If oSCMptr.mRx_Msg.GetByte(0) = 0 Then
                                    oRestNodeRecord = New DB_RestNode_Record
                                    oRestNodeRecord.ReHydrate(oSCMptr.mRx_Msg)
                                    oDBMgrPtr.StoreRestriction(oRestNodeRecord, True)
                                End If
                            Case OptProc.RehydrateGrp
                                If oSCMptr.mRx_Msg.GetByte(0) = 0 Then
                                    oGroupRecord = New DB_Group_Record
                                    oGroupRecord.ReHydrate(oSCMptr.mRx_Msg)
                                    oDBMgrPtr.StoreGroup(oGroupRecord, True)
                                End If
                            Case OptProc.RehydrateTZ
                                If oSCMptr.mRx_Msg.GetByte(0) = 0 Then
                                    oTZRecord = New DB_TZ_Record
                                    oTZRecord.ReHydrate(oSCMptr.mRx_Msg)
                                    oDBMgrPtr.StoreTZ(oTZRecord, True)
                                End If
                            Case OptProc.ParseSyncDownResults
                                ' mSyncElementID must be set before the sync-down request is sent,
                                ' so the result can be matched to its element.
                                oSyncActionReq = New SyncStat
                                oSyncActionReq.DB_Index = mSyncElementID
                                oSyncActionReq.mKWSyncResultCode = oSCMptr.mRx_Msg.GetByte(0)
                                oSyncResultDB.Add(oSyncActionReq)
                            ' Same as above, but the template index is also recorded so each
                            ' template's result can be traced.
                            Case OptProc.ParseSyncDownTemplateResults
                                oSyncActionReq = New SyncStat
                                oSyncActionReq.DB_Index = mSyncElementID
                                oSyncActionReq.DB_TemplateID = mSyncElementIndexID
                                oSyncActionReq.mKWSyncResultCode = oSCMptr.mRx_Msg.GetByte(0)

                                oSyncResultDB.Add(oSyncActionReq)

                        End Select
                    End If
                Else
                    ' Logs the expected command, the received command and the current state as
                    ' numbers.
                    oLogger.AddLogEntry("*SCM Err* Ex>" & WaitCmd & "Rx>" & oSCMptr.mRx_Msg.mCommand & "St>" & oBotStateControl.mActiveState)
                    oBotStateControl.mActiveState = oBotStateControl.mErrorState
                End If

            End If

            ' Both flags are reset for the next wait; without this, the next WaitOnMsg loop would
            ' end at once on the stale flag.
            oSCMptr.mValidMsgFlag = False
            mMsgTimeOutFlag = False

        End Sub

        ''' <summary>
        ''' Sets the form's shutdown request before hiding and closing it; nothing is done when no
        ''' login form exists.
        ''' </summary>
        Private Sub Bot_CleanExit()

            If Not frm_KWLogin Is Nothing Then
                frm_KWLogin.mParentShutdownRequest = True
                frm_KWLogin.Visible = False
                frm_KWLogin.Close()
            End If

        End Sub

        Private Sub frm_KWLogin_Login(ByVal UID As Integer, ByVal PIN As Integer) Handles frm_KWLogin.Login
            ' A negative PIN selects fingerprint logon, and the matched template index is then
            ' sent in place of the PIN.
            If PIN < 0 Then  ' Use PIN as Template Index - Fingerprint Auth
                Dim mTID As Integer = oFP_Mgr.DoFingerPrintLogon(UID, Val(oKWConfigMgr.KW_Info.mSerial))
                ' A negative template index counts as a failed match, so InvalidLogon is set
                ' without sending a logon.
                If mTID >= 0 Then
                    oSCMptr.LogOn(UID, mTID)
                    WaitOnMsg(KWMsg.Cmds.AUX_LOGON_REPLY, FuncSt.UserValidated, FuncSt.LogonResponceError, OptProc.ParseLogonResponce)
                    ' The form is hidden only after the reply is handled, and DoEvents lets it
                    ' repaint before the controller runs.
                    frm_KWLogin.Visible = False
                    Application.DoEvents()
                    BotStateControler()
                Else
                    oBotStateControl.mActiveState = FuncSt.InvalidLogon
                    BotStateControler()
                End If
            Else ' Standard Form of Login
                oSCMptr.LogOn(UID, PIN)
                WaitOnMsg(KWMsg.Cmds.AUX_LOGON_REPLY, FuncSt.UserValidated, FuncSt.LogonResponceError, OptProc.ParseLogonResponce)
                frm_KWLogin.Visible = False
                Application.DoEvents()
                BotStateControler()
            End If

        End Sub

        ''' <summary>
        ''' Cancel goes straight to Terminate with UserCancel as the exit code, and the controller
        ''' then carries out the exit.
        ''' </summary>
        Private Sub frm_KWLogin_Cancel() Handles frm_KWLogin.Cancel
            oBotStateControl.mActiveState = FuncSt.Terminate
            mBotExitCode = KW_BotEventType.UserCancel
            BotStateControler()
        End Sub

#Region "    -- IDisposable Pattern    "

#Region "   Implemented Interfaces   "

#Region "    IDisposable   "

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

#End Region

#End Region

#End Region

#End Region

#Region "   -- Public Methods --   "

        ''' <summary>
        ''' Called from outside when the reply timer expires; it only sets the flag that ends the
        ''' WaitOnMsg loop.
        ''' </summary>
        Public Sub BotMsgTimeout()
            mMsgTimeOutFlag = True
        End Sub

        ''' <summary>
        ''' Builds five new signature values: Randomize seeds the generator and Rnd is in [0,1). So
        ''' 65535*Rnd+1 truncated gives 1 to 65535, never zero, and never matches the all-zero
        ''' cold-boot pattern.
        ''' </summary>
        Private Function GenerateDBSigs() As DB_StaticVar
            Dim ResultDB As New DB_StaticVar
            Randomize()
            ResultDB.mN1 = CInt(Int((65535 * Rnd()) + 1))
            ResultDB.mN2 = CInt(Int((65535 * Rnd()) + 1))
            ResultDB.mN3 = CInt(Int((65535 * Rnd()) + 1))
            ResultDB.mN4 = CInt(Int((65535 * Rnd()) + 1))
            ResultDB.mN5 = CInt(Int((65535 * Rnd()) + 1))
            Return ResultDB
        End Function

#End Region

    End Class

    Partial Private Class SCM_RemoveKeyBot
        Implements IDisposable

#Region "    -- Declarations --   "

        ''' <summary>
        ''' Login, remove-key form and timer fields for this bot; the state fields mirror those of
        ''' the sync bot.
        ''' </summary>
        Private WithEvents frm_KWLogin2 As frmLogin
        Private WithEvents frm_KWLogin1 As frmLogin
        Public Event BotEvent As BotEventEventHandler
        Private WithEvents frm_RemoveKey As frmRemoveReturnKeyMain
        Private WithEvents frm_KWLogin3 As frmLogin
        Private mKeySortType As KeyList_KW.KeyListComboTypes
        Private oBotStateControl As BotState_Control

        ''' <summary>
        ''' References to the shared SCM and database manager, assigned in Start and used for every
        ''' exchange that follows.
        ''' </summary>
        Private oSCMptr As SCM
        Private oDBMgrPtr As KW_DB_Mgr
        Private oPollingTimer As System.Timers.Timer

        Private mMsgString As String
        Private mActiveState As FuncSt
        Private mContinueFlag As Boolean
        Private mMsgTimeOutFlag As Boolean
        Private mValidKeysFlag As Boolean
        Private mBD_ModeActive As Boolean

        Private mLoginMode As LoginModes

        Private mBotExitCode As KW_BotEventType


#Region "    -- IDisposable Pattern    "
#End Region


#End Region

#Region "   -- Private Methods --   "

#End Region

#Region "   -- Public Methods --   "


        ''' <summary>
        ''' Must run before any other step: it stores the references, sends the back-door logon and
        ''' waits for AUX_BD_LOGON_REPLY. It moves to User1BD_LogonStart on a match, or to CommError
        ''' otherwise, then hands control to BotStateControler.
        ''' </summary>
        Public Sub Start(ByRef SCMptr As SCM, ByRef DBMgrPtr As KW_DB_Mgr, ByVal KeySortType As KeyList_KW.KeyListComboTypes)
            oSCMptr = SCMptr
            oDBMgrPtr = DBMgrPtr
            mKeySortType = KeySortType
            oSCMptr.BackDoor_LogOn()
            WaitOnMsg(KWMsg.Cmds.AUX_BD_LOGON_REPLY, FuncSt.User1BD_LogonStart, FuncSt.CommError, OptProc.NoOp)
            BotStateControler()
        End Sub

#End Region
    End Class

#End Region

End Class
