Option Strict Off
Option Explicit On 
Imports Microsoft.Office.Interop
Partial Public Class SCM_ControlMgr

    Partial Private Class SCM_SyncDBBot
        Implements IDisposable

        ''' <summary>
        ''' Performs one step per loop pass, chosen by mActiveState, and returns only after state
        ''' 255 has run; it blocks its caller for the whole session, since every wait happens inside
        ''' WaitOnMsg calls made from this loop.
        ''' </summary>
        Public Sub BotStateControler()
            Dim i As Integer
            ' One packet object is reused for every request, so each case sets mCommand and
            ' mMsgSize itself and only fills the Data bytes its message needs; bytes past mMsgSize
            ' may hold leftovers from an earlier request.
            ComPacket = New KWMsg
            ' Only state 255 clears this flag, so every exit path must end by moving the state to
            ' 255.
            mContinueFlag = True
            Do While mContinueFlag
                ' There is no Case Else, so a state value with no case here, such as 0, does
                ' nothing and the loop repeats until something else changes mActiveState.
                Select Case oBotStateControl.mActiveState
                    Case 1
                        ' Opens the sync by sending the four-byte serial; the reply step and both
                        ' outcome targets are handed to WaitOnMsg below rather than chosen here.
                        ComPacket.mCommand = KWMsg.Cmds.AUX_SYNC_START_REQ
                        ' The 32-bit serial goes out most significant byte first: high word high
                        ' byte, high word low byte, low word high byte, low word low byte, so a
                        ' serial of &H12345678 is sent as 12 34 56 78.
                        ComPacket.Data(0) = gf_GetHighByte(HiWord(oKWConfigMgr.KW_Info.mSerial))
                        ComPacket.Data(1) = gf_GetLowByte(HiWord(oKWConfigMgr.KW_Info.mSerial))
                        ComPacket.Data(2) = gf_GetHighByte(LoWord(oKWConfigMgr.KW_Info.mSerial))
                        ComPacket.Data(3) = gf_GetLowByte(LoWord(oKWConfigMgr.KW_Info.mSerial))
                        ComPacket.mMsgSize = 4
                        oSCMptr.Send_KW_Msg(ComPacket, True)
                        WaitOnMsg(KWMsg.Cmds.AUX_SYNC_START_REQ_REPLY, FuncSt.GetDB_Sigs, FuncSt.CommError, OptProc.TestForBioMetricKW)
                    Case 2
                        ' A request with no payload; the reply is passed to the CaptureDBSigs
                        ' step, and the success target DetermineSyncMode leads to the signature
                        ' comparison that follows.
                        ComPacket.mCommand = KWMsg.Cmds.AUX_GET_DB_FLAG_SIGS
                        ComPacket.mMsgSize = 0
                        oSCMptr.Send_KW_Msg(ComPacket, True)
                        WaitOnMsg(KWMsg.Cmds.AUX_GET_DB_FLAG_SIGS_REPLY, FuncSt.DetermineSyncMode, FuncSt.CommError, OptProc.CaptureDBSigs)
                    ' Compares all five signature values read from the KW side with the local
                    ' ones; a difference in any single value forces a download of all five tables,
                    ' while a full match leaves the force flags as they already were.
                    Case 3 'Clock 2 sync down
                        'DetermineSyncMode......Capture the infor from the db_commam
                        If Not (oKW_DBSigPacket.mN1 = oKP_DBSigPacket.mN1 And oKW_DBSigPacket.mN2 = oKP_DBSigPacket.mN2 And oKW_DBSigPacket.mN3 = oKP_DBSigPacket.mN3 And oKW_DBSigPacket.mN4 = oKP_DBSigPacket.mN4 And oKW_DBSigPacket.mN5 = oKP_DBSigPacket.mN5) Then
                            ' Setting all flags here means the download loop in state 5 visits
                            ' users, keys, restriction nodes, groups and time zones in turn before
                            ' any upload starts.
                            DB_UserModFlag = True ' Set Force flags
                            DB_KeyModFlag = True
                            DB_RestModFlag = True
                            DB_GrpModFlag = True
                            DB_TZModFlag = True
                        End If
                        'Key DB Checksums are different...issue sync protocal.
                        oBotStateControl.mActiveState = 5
                    ' Picks one table per visit, in the fixed order users, keys, restriction
                    ' nodes, groups, time zones, and clears that table's flag so that the next
                    ' return to this state moves on to the next flagged table.
                    Case 5 'Determin which DB to process
                        If DB_UserModFlag Then
                            ' Users are compared from index 0 and every other table from index 1,
                            ' so index 0 of those tables is never compared, queued or deleted.
                            mDBStartIndex = 0
                            ' The False argument is used for these download-side lists and True
                            ' for the upload lists built in states 14 to 53.
                            oDB_List = oDBMgrPtr.BuildSyncList(KW_DB_Mgr.KWDBType.Users, False)
                            oBotStateControl.mActiveState = 10
                            DB_UserModFlag = False
                        ElseIf DB_KeyModFlag Then
                            mDBStartIndex = 1
                            oDB_List = oDBMgrPtr.BuildSyncList(KW_DB_Mgr.KWDBType.Keys, False)
                            oBotStateControl.mActiveState = 20
                            DB_KeyModFlag = False
                        ElseIf DB_RestModFlag Then
                            mDBStartIndex = 1
                            oDB_List = oDBMgrPtr.BuildSyncList(KW_DB_Mgr.KWDBType.RestNodes, False)
                            oBotStateControl.mActiveState = 30
                            DB_RestModFlag = False
                        ElseIf DB_GrpModFlag Then
                            mDBStartIndex = 1
                            oDB_List = oDBMgrPtr.BuildSyncList(KW_DB_Mgr.KWDBType.Groups, False)
                            oBotStateControl.mActiveState = 40
                            DB_GrpModFlag = False
                        ElseIf DB_TZModFlag Then
                            mDBStartIndex = 1
                            oDB_List = oDBMgrPtr.BuildSyncList(KW_DB_Mgr.KWDBType.TZs, False)
                            oBotStateControl.mActiveState = 50
                            DB_TZModFlag = False
                        Else
                            ' With no force flag left, the download phase is over and the upload
                            ' phase starts with modified users.
                            oBotStateControl.mActiveState = 14 '... No User Sync Req
                        End If
                        ' These resets run for every branch of this state, so each CRC pull starts
                        ' at index pointer 0 with an empty result table.
                        mCRCIndexPtr = 0
                        mSyncListCompleteFlag = False
                        ' Array.Clear sets every slot of the CRC table to Nothing, so any index
                        ' the KW reply does not refill is later treated as absent on the KW side.
                        Array.Clear(oKWSync_CRC_DB, 0, oKWSync_CRC_DB.Length)
                    Case 10 'User Sync down
                        ' Repeats the CRC request each pass until the completion flag is set;
                        ' neither mCRCIndexPtr nor the flag is changed in this method, so only the
                        ' reply processing reached through WaitOnMsg can advance the pull.
                        If Not (mSyncListCompleteFlag) Then
                            ComPacket.mCommand = KWMsg.Cmds.AUX_REQ_CRC_DATA
                            ' The first data byte selects the table: 0 users, 1 keys, 2
                            ' restriction nodes, 3 groups, 4 time zones, followed by the 16-bit
                            ' CRC index pointer high byte first.
                            ComPacket.Data(0) = 0 'Users 
                            ComPacket.Data(1) = gf_GetHighByte(mCRCIndexPtr)
                            ComPacket.Data(2) = gf_GetLowByte(mCRCIndexPtr)
                            ComPacket.mMsgSize = 3
                            oSCMptr.Send_KW_Msg(ComPacket, True)
                            WaitOnMsg(KWMsg.Cmds.AUX_REQ_CRC_DATA_REPLY, FuncSt.StartUserCRC_Aquition, FuncSt.CommError, OptProc.ProccessSyncPackets)
                        Else
                            oBotStateControl.mActiveState = 11
                        End If
                    Case 11 'User Sync List compare
                        ' Builds a fresh action queue by walking every index of the KW CRC table
                        ' beside the same index of the local sync list.
                        oSyncStatDB = New Collection
                        ' The fixed upper bound of 2000 requires both oKWSync_CRC_DB and oDB_List
                        ' to accept index 2000 for user lists.
                        For mIndexPtr = mDBStartIndex To 2000
                            ' Four outcomes per index: present on both sides and matching does
                            ' nothing, present on both and differing queues an update, present
                            ' only on the KW side queues an add, present only locally queues a
                            ' local delete; absent on both does nothing.
                            If Not (oKWSync_CRC_DB(mIndexPtr) Is Nothing) Then
                                oUserRecord = oDB_List(mIndexPtr)
                                If (Not (oUserRecord Is Nothing)) Then
                                    ' FreezeDry is called before mCRC and mChkSum are read here,
                                    ' and likewise before every local record's fields are read
                                    ' elsewhere in this method.
                                    oUserRecord.FreezeDry()
                                    ' Both the CRC and the checksum must match for the record to
                                    ' be skipped; VB And evaluates both comparisons, so a mismatch
                                    ' in either one queues an update.
                                    If (oUserRecord.mCRC = oKWSync_CRC_DB(mIndexPtr).mCRC And oUserRecord.mChkSum = oKWSync_CRC_DB(mIndexPtr).mChksum) Then
                                        'No Sync reg
                                    Else
                                        oSyncActionReq = New SyncStat
                                        oSyncActionReq.DB_Index = mIndexPtr
                                        oSyncActionReq.SyncActionReq = SyncAction.KW_2_KP_Update
                                        oSyncStatDB.Add(oSyncActionReq)
                                    End If
                                Else 'No User Record on PC, Down Load from KW
                                    ' Example: if the KW table has an entry at index 7 and
                                    ' oDB_List(7) is Nothing, index 7 is queued as KW_2_KP_AddNew
                                    ' and later fetched with AUX_GET_USER_DB_RECORD.
                                    oSyncActionReq = New SyncStat
                                    oSyncActionReq.DB_Index = mIndexPtr
                                    oSyncActionReq.SyncActionReq = SyncAction.KW_2_KP_AddNew
                                    oSyncStatDB.Add(oSyncActionReq)
                                End If
                            Else
                                ' An index missing from the KW CRC table but present locally is
                                ' queued for deletion from the local user table.
                                oUserRecord = oDB_List(mIndexPtr)
                                If (Not (oUserRecord Is Nothing)) Then
                                    oSyncActionReq = New SyncStat
                                    oSyncActionReq.DB_Index = mIndexPtr
                                    oSyncActionReq.SyncActionReq = SyncAction.KP_Delete
                                    oSyncStatDB.Add(oSyncActionReq)
                                End If
                            End If
                        Next mIndexPtr
                        ' Cleared before processing starts; nothing in this method sets it again,
                        ' so the template request branch of state 12 only runs after the reply
                        ' steps reached through WaitOnMsg set it.
                        mRequestBioUpdate = False
                        oBotStateControl.mActiveState = 12
                    Case 12 '...Process Sync Actions
                        ' A pending template request takes priority over the queue, and
                        ' mActiveBioUserID and mTemplateIndex must already name the user and
                        ' template slot to fetch.
                        If (mRequestBioUpdate) Then
                            ComPacket.mCommand = KWMsg.Cmds.AUX_BIO_GETUSERTEMPLATE
                            ComPacket.Data(0) = gf_GetHighByte(mActiveBioUserID)
                            ComPacket.Data(1) = gf_GetLowByte(mActiveBioUserID)
                            ComPacket.Data(2) = gf_GetLowByte(mTemplateIndex)  '0 or 1
                            ComPacket.mMsgSize = 3
                            oSCMptr.Send_KW_Msg(ComPacket, True)
                            WaitOnMsg(KWMsg.Cmds.AUX_BIO_GETUSERTEMPLATE_REPLY, FuncSt.DoUserDB_SyncUp, FuncSt.CommError, OptProc.RehydrateBioTemplate)
                        Else
                            ' The Collection is 1-based and Item(1) is always the oldest entry, so
                            ' actions run in the index order the compare loop added them.
                            If oSyncStatDB.Count >= 1 Then
                                oSyncActionReq = oSyncStatDB.Item(1)
                                Select Case oSyncActionReq.SyncActionReq
                                    Case SyncAction.KP_Delete
                                        ' A delete is done locally with no message to the KW side,
                                        ' so the next pass goes straight on to the following
                                        ' queued action.
                                        oDBMgrPtr.DeleteTableData(KW_DB_Mgr.KWDBType.Users, oSyncActionReq.DB_Index)
                                    Case SyncAction.KW_2_KP_Update, SyncAction.KW_2_KP_AddNew
                                        ComPacket.mCommand = KWMsg.Cmds.AUX_GET_USER_DB_RECORD
                                        ComPacket.Data(0) = gf_GetHighByte(oSyncActionReq.DB_Index)
                                        ComPacket.Data(1) = gf_GetLowByte(oSyncActionReq.DB_Index)
                                        ComPacket.mMsgSize = 2
                                        oSCMptr.Send_KW_Msg(ComPacket, True)
                                        ' Update and add share one fetch, keyed by the 16-bit
                                        ' index sent high byte first; the reply goes to the
                                        ' RehydrateUser step.
                                        WaitOnMsg(KWMsg.Cmds.AUX_GET_USER_DB_RECORD_REPLY, FuncSt.DoUserDB_SyncUp, FuncSt.CommError, OptProc.RehydrateUser)
                                    Case Else
                                        'No ACtion
                                End Select
                                ' The entry leaves the queue on every branch, including Case Else,
                                ' so each action is taken once per pass through the compare.
                                oSyncStatDB.Remove(1)
                            Else
                                ' An empty queue ends this table; returning to state 5 picks the
                                ' next flagged table or starts the upload phase.
                                oBotStateControl.mActiveState = 5
                            End If
                        End If
                    ' No case in this method sets state 13, so it is entered only through targets
                    ' chosen inside WaitOnMsg; it needs mActiveBioUserID to be set already.
                    Case 13 'Clear Bio Flag Req
                        ComPacket.mCommand = KWMsg.Cmds.AUX_CLR_BIO_FLAG
                        ComPacket.Data(0) = gf_GetHighByte(mActiveBioUserID)
                        ComPacket.Data(1) = gf_GetLowByte(mActiveBioUserID)
                        ComPacket.mMsgSize = 2
                        oSCMptr.Send_KW_Msg(ComPacket, True)
                        WaitOnMsg(KWMsg.Cmds.AUX_CLR_BIO_FLAG_REPLY, FuncSt.DoUserDB_SyncUp, FuncSt.CommError, OptProc.CaptureClearBioFlagResult)
                    ' Same CRC pull as the user table but with table code 1; the same
                    ' loop-until-complete rule applies.
                    Case 20 'Key Sync Down
                        If Not (mSyncListCompleteFlag) Then
                            ComPacket.mCommand = KWMsg.Cmds.AUX_REQ_CRC_DATA
                            ComPacket.Data(0) = 1 'Keys 
                            ComPacket.Data(1) = gf_GetHighByte(mCRCIndexPtr)
                            ComPacket.Data(2) = gf_GetLowByte(mCRCIndexPtr)
                            ComPacket.mMsgSize = 3
                            oSCMptr.Send_KW_Msg(ComPacket, True)
                            WaitOnMsg(KWMsg.Cmds.AUX_REQ_CRC_DATA_REPLY, FuncSt.StartKeyCRC_Aquition, FuncSt.CommError, OptProc.ProccessSyncPackets)
                        Else
                            oBotStateControl.mActiveState = 21
                        End If
                    Case 21 'Key Sync Data Compare
                        oSyncStatDB = New Collection
                        ' Keys are compared from index 1 up to the same fixed bound of 2000 and
                        ' classified by the same four outcomes as users.
                        For mIndexPtr = mDBStartIndex To 2000
                            If Not (oKWSync_CRC_DB(mIndexPtr) Is Nothing) Then
                                oKeyRecord = oDB_List(mIndexPtr)
                                If Not (oKeyRecord Is Nothing) Then
                                    oKeyRecord.FreezeDry()
                                    If (oKeyRecord.mCRC = oKWSync_CRC_DB(mIndexPtr).mCRC And oKeyRecord.mChkSum = oKWSync_CRC_DB(mIndexPtr).mChksum) Then
                                        'No Sync reg
                                    Else
                                        oSyncActionReq = New SyncStat
                                        oSyncActionReq.DB_Index = mIndexPtr
                                        oSyncActionReq.SyncActionReq = SyncAction.KW_2_KP_Update
                                        oSyncStatDB.Add(oSyncActionReq)
                                    End If
                                Else 'No User Record on PC, Down Load from KW
                                    oSyncActionReq = New SyncStat
                                    oSyncActionReq.DB_Index = mIndexPtr
                                    oSyncActionReq.SyncActionReq = SyncAction.KW_2_KP_AddNew
                                    oSyncStatDB.Add(oSyncActionReq)
                                End If
                            Else
                                oKeyRecord = oDB_List(mIndexPtr)
                                If Not (oKeyRecord Is Nothing) Then
                                    oSyncActionReq = New SyncStat
                                    oSyncActionReq.DB_Index = mIndexPtr
                                    oSyncActionReq.SyncActionReq = SyncAction.KP_Delete
                                    oSyncStatDB.Add(oSyncActionReq)
                                End If
                            End If
                        Next mIndexPtr
                        ' Moves to the key action queue; unlike the user path there is no
                        ' biometric branch.
                        oBotStateControl.mActiveState = 22
                    Case 22 'Key DB Sync Request
                        ' Processes one queued key action per pass, oldest first, exactly as state
                        ' 12 does for users.
                        If oSyncStatDB.Count >= 1 Then
                            oSyncActionReq = oSyncStatDB.Item(1)
                            Select Case oSyncActionReq.SyncActionReq
                                Case SyncAction.KP_Delete
                                    oDBMgrPtr.DeleteTableData(KW_DB_Mgr.KWDBType.Keys, oSyncActionReq.DB_Index)
                                Case SyncAction.KW_2_KP_Update, SyncAction.KW_2_KP_AddNew
                                    ComPacket.mCommand = KWMsg.Cmds.AUX_GET_KEY_DB_RECORD
                                    ComPacket.Data(0) = gf_GetHighByte(oSyncActionReq.DB_Index)
                                    ComPacket.Data(1) = gf_GetLowByte(oSyncActionReq.DB_Index)
                                    ComPacket.mMsgSize = 2
                                    oSCMptr.Send_KW_Msg(ComPacket, True)
                                    WaitOnMsg(KWMsg.Cmds.AUX_GET_KEY_DB_RECORD_REPLY, FuncSt.DoKeyDB_SyncUp, FuncSt.CommError, OptProc.RehydrateKey)
                                Case Else
                                    'No ACtion
                            End Select
                            oSyncStatDB.Remove(1)
                        Else
                            oBotStateControl.mActiveState = 5
                        End If
                    ' Restriction node CRC pull, table code 2.
                    Case 30 ' Restriction node sync down
                        If Not (mSyncListCompleteFlag) Then
                            ComPacket.mCommand = KWMsg.Cmds.AUX_REQ_CRC_DATA
                            ComPacket.Data(0) = 2 'REST Nodes 
                            ComPacket.Data(1) = gf_GetHighByte(mCRCIndexPtr)
                            ComPacket.Data(2) = gf_GetLowByte(mCRCIndexPtr)
                            ComPacket.mMsgSize = 3
                            oSCMptr.Send_KW_Msg(ComPacket, True)
                            WaitOnMsg(KWMsg.Cmds.AUX_REQ_CRC_DATA_REPLY, FuncSt.StartRestCRC_Aquition, FuncSt.CommError, OptProc.ProccessSyncPackets)
                        Else
                            oBotStateControl.mActiveState = 31
                        End If
                    Case 31 'Rest Node DB Sync Compare
                        oSyncStatDB = New Collection
                        For mIndexPtr = mDBStartIndex To 2000
                            If Not (oKWSync_CRC_DB(mIndexPtr) Is Nothing) Then
                                ' Restriction nodes are compared from index 1 up to 2000.
                                oRestNodeRecord = oDB_List(mIndexPtr)
                                If (Not (oRestNodeRecord Is Nothing)) Then
                                    oRestNodeRecord.FreezeDry()
                                    If (oRestNodeRecord.mCRC = oKWSync_CRC_DB(mIndexPtr).mCRC And oRestNodeRecord.mChkSum = oKWSync_CRC_DB(mIndexPtr).mChksum) Then
                                        'No Sync reg
                                    Else
                                        oSyncActionReq = New SyncStat
                                        oSyncActionReq.DB_Index = mIndexPtr
                                        oSyncActionReq.SyncActionReq = SyncAction.KW_2_KP_Update
                                        oSyncStatDB.Add(oSyncActionReq)
                                    End If
                                Else 'No User Record on PC, Down Load from KW
                                    oSyncActionReq = New SyncStat
                                    oSyncActionReq.DB_Index = mIndexPtr
                                    ' Here an entry found only on the KW side is queued as
                                    ' KW_2_KP_Update rather than AddNew, which matches state 32
                                    ' handling only KP_Delete and KW_2_KP_Update.
                                    oSyncActionReq.SyncActionReq = SyncAction.KW_2_KP_Update
                                    oSyncStatDB.Add(oSyncActionReq)
                                End If
                            Else
                                oRestNodeRecord = oDB_List(mIndexPtr)
                                If (Not (oRestNodeRecord Is Nothing)) Then
                                    oSyncActionReq = New SyncStat
                                    oSyncActionReq.DB_Index = mIndexPtr
                                    oSyncActionReq.SyncActionReq = SyncAction.KP_Delete
                                    oSyncStatDB.Add(oSyncActionReq)
                                End If
                            End If
                        Next mIndexPtr
                        oBotStateControl.mActiveState = 32
                    Case 32 'Restriction Node Sync Action Process
                        ' One restriction node action per pass; any action other than delete or
                        ' update falls into Case Else and is dropped when the entry is removed.
                        If oSyncStatDB.Count >= 1 Then
                            oSyncActionReq = oSyncStatDB.Item(1)
                            Select Case oSyncActionReq.SyncActionReq
                                Case SyncAction.KP_Delete
                                    oDBMgrPtr.DeleteTableData(KW_DB_Mgr.KWDBType.RestNodes, oSyncActionReq.DB_Index)
                                Case SyncAction.KW_2_KP_Update
                                    ComPacket.mCommand = KWMsg.Cmds.AUX_GET_RESTRIC_NODE_DB_RECORD
                                    ComPacket.Data(0) = gf_GetHighByte(oSyncActionReq.DB_Index)
                                    ComPacket.Data(1) = gf_GetLowByte(oSyncActionReq.DB_Index)
                                    ComPacket.mMsgSize = 2
                                    oSCMptr.Send_KW_Msg(ComPacket, True)
                                    WaitOnMsg(KWMsg.Cmds.AUX_GET_RESTRIC_NODE_DB_RECORD_REPLY, FuncSt.DoRestDB_SyncUp, FuncSt.CommError, OptProc.RehydrateRestNode)
                                Case Else
                                    'No ACtion
                            End Select
                            oSyncStatDB.Remove(1)
                        Else
                            oBotStateControl.mActiveState = 5
                        End If
                    ' Group CRC pull, table code 3.
                    Case 40 'Group Sync Down ... Get CRC List
                        If Not (mSyncListCompleteFlag) Then
                            ComPacket.mCommand = KWMsg.Cmds.AUX_REQ_CRC_DATA
                            ComPacket.Data(0) = 3 'Groups 
                            ComPacket.Data(1) = gf_GetHighByte(mCRCIndexPtr)
                            ComPacket.Data(2) = gf_GetLowByte(mCRCIndexPtr)
                            ComPacket.mMsgSize = 3
                            oSCMptr.Send_KW_Msg(ComPacket, True)
                            WaitOnMsg(KWMsg.Cmds.AUX_REQ_CRC_DATA_REPLY, FuncSt.StartGrpCRC_Aquition, FuncSt.CommError, OptProc.ProccessSyncPackets)
                        Else
                            oBotStateControl.mActiveState = 41
                        End If
                    Case 41 'Compare Group CRC List
                        oSyncStatDB = New Collection
                        ' Groups are bounded by SYNCGRPDBSIZE instead of 2000, so the CRC table
                        ' and group sync list must accept that index.
                        For mIndexPtr = mDBStartIndex To SYNCGRPDBSIZE
                            If Not (oKWSync_CRC_DB(mIndexPtr) Is Nothing) Then
                                oGroupRecord = oDB_List(mIndexPtr)
                                If (Not (oGroupRecord Is Nothing)) Then
                                    oGroupRecord.FreezeDry()
                                    If (oGroupRecord.mCRC = oKWSync_CRC_DB(mIndexPtr).mCRC And oGroupRecord.mChkSum = oKWSync_CRC_DB(mIndexPtr).mChksum) Then
                                        'No Sync reg
                                    Else
                                        oSyncActionReq = New SyncStat
                                        oSyncActionReq.DB_Index = mIndexPtr
                                        oSyncActionReq.SyncActionReq = SyncAction.KW_2_KP_Update
                                        oSyncStatDB.Add(oSyncActionReq)
                                    End If
                                Else 'No User Record on PC, Down Load from KW
                                    oSyncActionReq = New SyncStat
                                    oSyncActionReq.DB_Index = mIndexPtr
                                    ' As with restriction nodes, a group present only on the KW
                                    ' side is queued as an update because state 42 has no AddNew
                                    ' case.
                                    oSyncActionReq.SyncActionReq = SyncAction.KW_2_KP_Update
                                    oSyncStatDB.Add(oSyncActionReq)
                                End If
                            Else
                                oGroupRecord = oDB_List(mIndexPtr)
                                If (Not (oGroupRecord Is Nothing)) Then
                                    oSyncActionReq = New SyncStat
                                    oSyncActionReq.DB_Index = mIndexPtr
                                    oSyncActionReq.SyncActionReq = SyncAction.KP_Delete
                                    oSyncStatDB.Add(oSyncActionReq)
                                End If
                            End If
                        Next mIndexPtr
                        oBotStateControl.mActiveState = 42
                    Case 42 ' Group Sync Action Process
                        If oSyncStatDB.Count >= 1 Then
                            oSyncActionReq = oSyncStatDB.Item(1)
                            Select Case oSyncActionReq.SyncActionReq
                                Case SyncAction.KP_Delete
                                    oDBMgrPtr.DeleteTableData(KW_DB_Mgr.KWDBType.Groups, oSyncActionReq.DB_Index)
                                Case SyncAction.KW_2_KP_Update
                                    ComPacket.mCommand = KWMsg.Cmds.AUX_GET_GROUP_DB_RECORD
                                    ' Only the low byte of the group index is sent, in a one-byte
                                    ' message, so group indexes are used here as 0 to 255 values.
                                    ComPacket.Data(0) = gf_GetLowByte(oSyncActionReq.DB_Index)
                                    ComPacket.mMsgSize = 1
                                    oSCMptr.Send_KW_Msg(ComPacket, True)
                                    WaitOnMsg(KWMsg.Cmds.AUX_GET_GROUP_DB_RECORD_REPLY, FuncSt.DoGrpDB_SyncUp, FuncSt.CommError, OptProc.RehydrateGrp)
                                Case Else
                                    'No ACtion
                            End Select
                            oSyncStatDB.Remove(1)
                        Else
                            oBotStateControl.mActiveState = 5
                        End If
                    ' Time zone CRC pull, table code 4.
                    Case 50 ' TZ Sync Down ... Get CRC List
                        If Not (mSyncListCompleteFlag) Then
                            ComPacket.mCommand = KWMsg.Cmds.AUX_REQ_CRC_DATA
                            ComPacket.Data(0) = 4 'TZs
                            ComPacket.Data(1) = gf_GetHighByte(mCRCIndexPtr)
                            ComPacket.Data(2) = gf_GetLowByte(mCRCIndexPtr)
                            ComPacket.mMsgSize = 3
                            oSCMptr.Send_KW_Msg(ComPacket, True)
                            WaitOnMsg(KWMsg.Cmds.AUX_REQ_CRC_DATA_REPLY, FuncSt.StartTZCRC_Aquition, FuncSt.CommError, OptProc.ProccessSyncPackets)
                        Else
                            oBotStateControl.mActiveState = 51
                        End If
                    Case 51 'Compare TZ Lists
                        oSyncStatDB = New Collection
                        ' Time zones are bounded by SYNCTZDBSIZE, which the CRC table and time
                        ' zone sync list must both accept.
                        For mIndexPtr = mDBStartIndex To SYNCTZDBSIZE
                            If Not (oKWSync_CRC_DB(mIndexPtr) Is Nothing) Then
                                oTZRecord = oDB_List(mIndexPtr)
                                If (Not (oTZRecord Is Nothing)) Then
                                    oTZRecord.FreezeDry()
                                    If (oTZRecord.mCRC = oKWSync_CRC_DB(mIndexPtr).mCRC And oTZRecord.mChkSum = oKWSync_CRC_DB(mIndexPtr).mChksum) Then
                                        'No Sync reg
                                    Else
                                        oSyncActionReq = New SyncStat
                                        oSyncActionReq.DB_Index = mIndexPtr
                                        oSyncActionReq.SyncActionReq = SyncAction.KW_2_KP_Update
                                        oSyncStatDB.Add(oSyncActionReq)
                                    End If
                                Else 'No User Record on PC, Down Load from KW
                                    oSyncActionReq = New SyncStat
                                    oSyncActionReq.DB_Index = mIndexPtr
                                    ' A time zone present only on the KW side is queued as an
                                    ' update, the only fetch action state 52 handles.
                                    oSyncActionReq.SyncActionReq = SyncAction.KW_2_KP_Update
                                    oSyncStatDB.Add(oSyncActionReq)
                                End If
                            Else
                                oTZRecord = oDB_List(mIndexPtr)
                                If (Not (oTZRecord Is Nothing)) Then
                                    oSyncActionReq = New SyncStat
                                    oSyncActionReq.DB_Index = mIndexPtr
                                    oSyncActionReq.SyncActionReq = SyncAction.KP_Delete
                                    oSyncStatDB.Add(oSyncActionReq)
                                End If
                            End If
                        Next mIndexPtr
                        oBotStateControl.mActiveState = 52
                    Case 52 ' TZ Sync Action Process
                        If oSyncStatDB.Count >= 1 Then
                            oSyncActionReq = oSyncStatDB.Item(1)
                            Select Case oSyncActionReq.SyncActionReq
                                Case SyncAction.KP_Delete
                                    oDBMgrPtr.DeleteTableData(KW_DB_Mgr.KWDBType.TZs, oSyncActionReq.DB_Index)
                                Case SyncAction.KW_2_KP_Update
                                    ComPacket.mCommand = KWMsg.Cmds.AUX_GET_TZ_DB_RECORD
                                    ' Like groups, the time zone index goes out as a single low
                                    ' byte.
                                    ComPacket.Data(0) = gf_GetLowByte(oSyncActionReq.DB_Index)
                                    ComPacket.mMsgSize = 1
                                    oSCMptr.Send_KW_Msg(ComPacket, True)
                                    WaitOnMsg(KWMsg.Cmds.AUX_GET_TZ_DB_RECORD_REPLY, FuncSt.DoTZDB_SyncUp, FuncSt.CommError, OptProc.RehydrateTZ)
                                Case Else
                                    'No ACtion
                            End Select
                            oSyncStatDB.Remove(1)
                        Else
                            oBotStateControl.mActiveState = 5
                        End If
                    ' Upload phase: builds the list of locally modified users to push to the KW
                    ' side.
                    Case 14 'KP 2 KW... User Sync Up
                        'Handle Modified CR and Change data
                        oDB_List = oDBMgrPtr.BuildSyncList(KW_DB_Mgr.KWDBType.Users_Mod, True)
                        ' The list is treated as empty when its first slot is Nothing; in that
                        ' case the user upload is skipped and the template upload begins.
                        If (oDB_List(0) Is Nothing) Then
                            oBotStateControl.mActiveState = 16
                        Else
                            oBotStateControl.mActiveState = 15
                            ' Each upload table starts with a new result collection and index 0;
                            ' the results are handed to ProccessSyncResults when the table's list
                            ' runs out.
                            oSyncResultDB = New Collection
                            mSyncElementID = 0
                            mIndexPtr = 0
                        End If
                    Case 15
                        'DO INTERFACE ITEM ONLY
                        oUserRecord = oDB_List(mIndexPtr)
                        ' The list is walked from index 0 until the first Nothing slot, so a gap
                        ' in the list ends the upload for this table.
                        If Not (oUserRecord Is Nothing) Then
                            oUserRecord.FreezeDry()
                            ComPacket.mCommand = KWMsg.Cmds.AUX_UPD_USER_DB_RECORD
                            ' Header is the modification type in one byte and the user ID high
                            ' byte first, then the record bytes starting at Data(3).
                            ComPacket.Data(0) = gf_GetLowByte(oUserRecord.mModType)
                            ComPacket.Data(1) = gf_GetHighByte(oUserRecord.mUserID)
                            ComPacket.Data(2) = gf_GetLowByte(oUserRecord.mUserID)
                            ' Keeps the ID of the record in flight so the reply step can tie the
                            ' KW result to this user.
                            mSyncElementID = oUserRecord.mUserID
                            ' Copies 56 record bytes into Data(3) to Data(58), giving 3 + 56 = 59
                            ' bytes, the size set below.
                            For i = 0 To 55
                                ComPacket.Data(i + 3) = oUserRecord.mDataByteArray(i)
                            Next
                            ComPacket.mMsgSize = 59 '59
                            oSCMptr.Send_KW_Msg(ComPacket, True)
                            WaitOnMsg(KWMsg.Cmds.AUX_UPD_USER_DB_RECORD_REPLY, FuncSt.DoUserDB_SyncDown, FuncSt.CommError, OptProc.ParseSyncDownResults)
                        Else
                            'Go on to Next Bot
                            oDBMgrPtr.ProccessSyncResults(KW_DB_Mgr.KWDBType.Users_Mod, oSyncResultDB)
                            ' Runs only after the Nothing slot is reached, so the results of every
                            ' record sent in this table are passed together.
                            oBotStateControl.mActiveState = 16
                        End If
                        ' The pointer advances on both branches; after the end of the list it no
                        ' longer matters because the state has already moved on.
                        mIndexPtr += 1
                    Case 16 'Sync User Template to KW
                        ' Builds the list of modified biometric templates; when empty the upload
                        ' moves straight to keys.
                        oDB_List = oDBMgrPtr.BuildSyncList(KW_DB_Mgr.KWDBType.BioKWUsersMod, True)
                        If (oDB_List(0) Is Nothing) Then
                            oBotStateControl.mActiveState = 23  'Key DB
                        Else
                            oBotStateControl.mActiveState = 18
                            oSyncResultDB = New Collection
                            mSyncElementID = 0
                            mIndexPtr = 0
                            ' Starting at -1 makes the first template's UID count as a new user
                            ' whenever it is 0 or more.
                            mLastUserID = -1
                        End If
                    Case 17 'Clear Bio Template Ready Flag
                        ComPacket.mCommand = KWMsg.Cmds.AUX_BIO_CLR_USER_TEMPLATE
                        ' Clears the KW template for mBioTemplate.mUID before new templates are
                        ' sent; this message sends the UID low byte first, unlike the other user
                        ' ID fields in this method.
                        ComPacket.Data(0) = gf_GetLowByte(mBioTemplate.mUID)
                        ComPacket.Data(1) = gf_GetHighByte(mBioTemplate.mUID)
                        ComPacket.mMsgSize = 2
                        oSCMptr.Send_KW_Msg(ComPacket, True)
                        WaitOnMsg(KWMsg.Cmds.AUX_BIO_CLR_USER_TEMPLATE_REPLY, FuncSt.DoUserBioDB_SyncDown, FuncSt.CommError, OptProc.NoOp)
                    Case 18 '***
                        ' Reads the template at mIndexPtr; the index only advances in the send
                        ' branch, so after a clear the same template is read again.
                        mBioTemplate = oDB_List(mIndexPtr)
                        If Not (mBioTemplate Is Nothing) Then
                            'Prevent Template Duplication... Must get primary and partial in same pass.
                            If mBioTemplate.mUID > mLastUserID Then
                                ' A new UID is recorded and state 17 clears that user's templates
                                ' first; when state 18 next runs, the same entry now equals
                                ' mLastUserID and takes the send branch.
                                mLastUserID = mBioTemplate.mUID
                                oBotStateControl.mActiveState = 17
                            Else
                                'DO INTERFACE ITEM ONLY
                                mBioTemplate.FreezeDry(True)
                                ' Example: UIDs 5, 5, 9 in list order give clear 5, send, send,
                                ' clear 9, send; this holds only if the list is ordered by
                                ' ascending UID with a user's templates adjacent.
                                ComPacket.mCommand = KWMsg.Cmds.AUX_UPD_BIO_TEMPLATE
                                ' Both the template slot and the user ID are kept for the reply
                                ' step that records the result.
                                mSyncElementIndexID = mBioTemplate.mTemplateIndexID
                                mSyncElementID = mBioTemplate.mUID
                                ' The template bytes are copied from Data(0) with no header,
                                ' because FreezeDry(True) has already produced the message layout.
                                For i = 0 To 348
                                    ComPacket.Data(i) = mBioTemplate.mDataByteArray(i)
                                Next
                                ComPacket.mMsgSize = 348
                                oSCMptr.Send_KW_Msg(ComPacket, True)
                                WaitOnMsg(KWMsg.Cmds.AUX_UPD_BIO_TEMPLATE_REPLY, FuncSt.DoUserBioDB_SyncDown, FuncSt.CommError, OptProc.ParseSyncDownTemplateResults)
                                ' Moves past the template just sent, which the clear branch above
                                ' does not do.
                                mIndexPtr += 1
                            End If
                        Else
                            'Go on to Next Bot
                            oDBMgrPtr.ProccessSyncResults(KW_DB_Mgr.KWDBType.BioKWUsersMod, oSyncResultDB)
                            ' All templates are done; the collected results are handed over before
                            ' the key upload starts.
                            oBotStateControl.mActiveState = 23  'Key DB
                        End If
                    Case 23 'KP 2 KW... KeyCode Sync Up
                        'Handle Modified CR and Change data
                        oDB_List = oDBMgrPtr.BuildSyncList(KW_DB_Mgr.KWDBType.Key_Mod, True)
                        ' Empty key change list skips straight to the restriction node upload.
                        If (oDB_List(0) Is Nothing) Then
                            oBotStateControl.mActiveState = 33  'Do Restriction Node 
                        Else
                            oBotStateControl.mActiveState = 24
                            oSyncResultDB = New Collection
                            mSyncElementID = 0
                            mIndexPtr = 0
                        End If
                    Case 24
                        'DO INTERFACE ITEM ONLY
                        oKeyRecord = oDB_List(mIndexPtr)
                        If Not (oKeyRecord Is Nothing) Then
                            oKeyRecord.FreezeDry()
                            ComPacket.mCommand = KWMsg.Cmds.AUX_UPD_KEY_DB_RECORD
                            ' Header is the modification type and the 16-bit key number high byte
                            ' first.
                            ComPacket.Data(0) = gf_GetLowByte(oKeyRecord.mModType)
                            ComPacket.Data(1) = gf_GetHighByte(oKeyRecord.mKeyNo)
                            ComPacket.Data(2) = gf_GetLowByte(oKeyRecord.mKeyNo)
                            mSyncElementID = oKeyRecord.mKeyNo
                            ' Copies 45 record bytes into Data(3) to Data(47), giving 3 + 45 = 48
                            ' bytes.
                            For i = 0 To 44
                                ComPacket.Data(i + 3) = oKeyRecord.mDataByteArray(i)
                                ' Writes each byte to the debug output with its index; this has no
                                ' effect on the message sent.
                                Debug.WriteLine("[" & i & "]>" & oKeyRecord.mDataByteArray(i))
                            Next
                            ComPacket.mMsgSize = 48
                            oSCMptr.Send_KW_Msg(ComPacket, True)
                            WaitOnMsg(KWMsg.Cmds.AUX_UPD_KEY_DB_RECORD_REPLY, FuncSt.DoKeyDB_SyncDown, FuncSt.CommError, OptProc.ParseSyncDownResults)
                        Else
                            'Go on to Next Bot
                            oDBMgrPtr.ProccessSyncResults(KW_DB_Mgr.KWDBType.Key_Mod, oSyncResultDB)
                            ' Results for all keys sent are passed over before moving on to
                            ' restriction nodes.
                            oBotStateControl.mActiveState = 33
                        End If
                        mIndexPtr += 1
                    Case 33 'KP 2 KW... Restriction Node Sync Up
                        'Handle Modified CR and Change data
                        oDB_List = oDBMgrPtr.BuildSyncList(KW_DB_Mgr.KWDBType.RestNodes_Mod, True)
                        ' Empty restriction node change list skips to the group upload.
                        If (oDB_List(0) Is Nothing) Then
                            oBotStateControl.mActiveState = 43
                        Else
                            oBotStateControl.mActiveState = 34
                            oSyncResultDB = New Collection
                            mSyncElementID = 0
                            mIndexPtr = 0
                        End If
                    Case 34
                        'DO INTERFACE ITEM ONLY
                        oRestNodeRecord = oDB_List(mIndexPtr)
                        If Not (oRestNodeRecord Is Nothing) Then
                            oRestNodeRecord.FreezeDry()
                            ComPacket.mCommand = KWMsg.Cmds.AUX_UPD_RESTRIC_NODE_DB_RECORD
                            ComPacket.Data(0) = gf_GetLowByte(oRestNodeRecord.mModType)
                            ' The record identifier sent in the header comes from mUserID, high
                            ' byte first.
                            ComPacket.Data(1) = gf_GetHighByte(oRestNodeRecord.mUserID)
                            ComPacket.Data(2) = gf_GetLowByte(oRestNodeRecord.mUserID)
                            mSyncElementID = oRestNodeRecord.mUserID
                            ' Copies 106 record bytes into Data(3) to Data(108), giving 3 + 106 =
                            ' 109 bytes.
                            For i = 0 To 105
                                ComPacket.Data(i + 3) = oRestNodeRecord.mDataByteArray(i)
                            Next
                            ComPacket.mMsgSize = 109
                            oSCMptr.Send_KW_Msg(ComPacket, True)
                            WaitOnMsg(KWMsg.Cmds.AUX_UPD_RESTRIC_NODE_DB_RECORD_REPLY, FuncSt.DoRestDB_SyncDown, FuncSt.CommError, OptProc.ParseSyncDownResults)
                        Else
                            'Go on to Next Bot
                            oDBMgrPtr.ProccessSyncResults(KW_DB_Mgr.KWDBType.RestNodes_Mod, oSyncResultDB)
                            oBotStateControl.mActiveState = 43
                        End If
                        mIndexPtr += 1
                    Case 43 'KP 2 KW... Group Sync Up
                        'Handle Modified CR and Change data
                        oDB_List = oDBMgrPtr.BuildSyncList(KW_DB_Mgr.KWDBType.Groups_Mod, True)
                        ' Empty group change list skips to the time zone upload.
                        If (oDB_List(0) Is Nothing) Then
                            oBotStateControl.mActiveState = 53
                        Else
                            oBotStateControl.mActiveState = 44
                            oSyncResultDB = New Collection
                            mSyncElementID = 0
                            mIndexPtr = 0
                        End If
                    Case 44
                        oGroupRecord = oDB_List(mIndexPtr)
                        If Not (oGroupRecord Is Nothing) Then
                            oGroupRecord.FreezeDry()
                            ComPacket.mCommand = KWMsg.Cmds.AUX_UPD_GROUP_DB_RECORD
                            ' Groups carry only the modification type in the header; the group
                            ' number is not sent separately and is kept in mSyncElementID for the
                            ' reply step.
                            ComPacket.Data(0) = gf_GetLowByte(oGroupRecord.mModType)
                            mSyncElementID = oGroupRecord.mGrpNo
                            ' Copies 223 record bytes into Data(1) to Data(223), giving 1 + 223 =
                            ' 224 bytes.
                            For i = 0 To 222
                                ComPacket.Data(i + 1) = oGroupRecord.mDataByteArray(i)
                            Next
                            ComPacket.mMsgSize = 224
                            oSCMptr.Send_KW_Msg(ComPacket, True)
                            WaitOnMsg(KWMsg.Cmds.AUX_UPD_GROUP_DB_RECORD_REPLY, FuncSt.DoGrpDB_SyncDown, FuncSt.CommError, OptProc.ParseSyncDownResults)
                        Else
                            'Go on to Next Bot
                            oDBMgrPtr.ProccessSyncResults(KW_DB_Mgr.KWDBType.Groups_Mod, oSyncResultDB)
                            oBotStateControl.mActiveState = 53
                        End If
                        mIndexPtr += 1
                    Case 53 'KP 2 KW... TZ Sync Up
                        'Handle Modified CR and Change data
                        oDB_List = oDBMgrPtr.BuildSyncList(KW_DB_Mgr.KWDBType.TZs_Mod, True)
                        ' Empty time zone change list ends the upload phase and goes to the
                        ' signature update.
                        If (oDB_List(0) Is Nothing) Then
                            oBotStateControl.mActiveState = 100
                        Else
                            oBotStateControl.mActiveState = 54
                            oSyncResultDB = New Collection
                            mSyncElementID = 0
                            mIndexPtr = 0
                        End If
                    Case 54
                        oTZRecord = oDB_List(mIndexPtr)
                        If Not (oTZRecord Is Nothing) Then
                            oTZRecord.FreezeDry()
                            ComPacket.mCommand = KWMsg.Cmds.AUX_UPD_TZ_DB_RECORD
                            ' Like groups, only the modification type precedes the record; the
                            ' time zone number goes to mSyncElementID.
                            ComPacket.Data(0) = gf_GetLowByte(oTZRecord.mModType)
                            mSyncElementID = oTZRecord.mTZ_No
                            ' Copies 27 record bytes into Data(1) to Data(27), giving 1 + 27 = 28
                            ' bytes.
                            For i = 0 To 26
                                ComPacket.Data(i + 1) = oTZRecord.mDataByteArray(i)
                            Next
                            ComPacket.mMsgSize = 28
                            oSCMptr.Send_KW_Msg(ComPacket, True)
                            WaitOnMsg(KWMsg.Cmds.AUX_UPD_TZ_DB_RECORD_REPLY, FuncSt.DoTZDB_SyncDown, FuncSt.CommError, OptProc.ParseSyncDownResults)
                        Else
                            'Go on to Next Bot
                            oDBMgrPtr.ProccessSyncResults(KW_DB_Mgr.KWDBType.TZs_Mod, oSyncResultDB)
                            oBotStateControl.mActiveState = 100
                        End If
                        mIndexPtr += 1
                    Case 100 'Sync Class State Flags
                        ' A new signature set is generated after all downloads and uploads and
                        ' becomes the local copy used in the state 3 comparison of the next
                        ' session.
                        oKP_DBSigPacket = GenerateDBSigs()
                        ' Storing the set locally and sending the same set to the KW side below
                        ' puts both sides on equal values, so a later session whose tables are
                        ' unchanged finds no difference in state 3.
                        oDBMgrPtr.SetDBSigature(oKP_DBSigPacket)
                        ComPacket.mCommand = KWMsg.Cmds.AUX_SET_DB_FLAG_SIGS
                        ' One leading zero byte plus five 16-bit values high byte first gives 1 +
                        ' 5 * 2 = 11 bytes.
                        ComPacket.mMsgSize = 11
                        ComPacket.Data(0) = 0
                        ComPacket.Data(1) = gf_GetHighByte(oKP_DBSigPacket.mN1)
                        ComPacket.Data(2) = gf_GetLowByte(oKP_DBSigPacket.mN1)
                        ComPacket.Data(3) = gf_GetHighByte(oKP_DBSigPacket.mN2)
                        ComPacket.Data(4) = gf_GetLowByte(oKP_DBSigPacket.mN2)
                        ComPacket.Data(5) = gf_GetHighByte(oKP_DBSigPacket.mN3)
                        ComPacket.Data(6) = gf_GetLowByte(oKP_DBSigPacket.mN3)
                        ComPacket.Data(7) = gf_GetHighByte(oKP_DBSigPacket.mN4)
                        ComPacket.Data(8) = gf_GetLowByte(oKP_DBSigPacket.mN4)
                        ComPacket.Data(9) = gf_GetHighByte(oKP_DBSigPacket.mN5)
                        ComPacket.Data(10) = gf_GetLowByte(oKP_DBSigPacket.mN5)
                        oSCMptr.Send_KW_Msg(ComPacket, True)
                        ' On success the session moves on to the predefined note download.
                        WaitOnMsg(KWMsg.Cmds.AUX_SET_DB_FLAG_SIGS_REPLY, FuncSt.StartNoteTableDL, FuncSt.CommError, OptProc.NoOp)
                    Case 101
                        ' The note collection is fetched before the KW note table is cleared, so
                        ' state 102 can stream it afterwards.
                        oDB_ListColl = oDBMgrPtr.GetStaticKeyNoteCollection()
                        'First Clear Out KW Note Table
                        ComPacket.mCommand = KWMsg.Cmds.AUX_CLEAR_PREDEFINED_NOTES
                        ComPacket.mMsgSize = 0
                        oSCMptr.Send_KW_Msg(ComPacket, True)
                        ' From here on a failed reply leads to LogOut rather than CommError.
                        WaitOnMsg(KWMsg.Cmds.AUX_CLEAR_PREDEFINED_NOTES_REPLY, FuncSt.StreamNotes, FuncSt.LogOut, OptProc.NoOp)
                    Case 102
                        ' Sends one note per pass and removes it from the front of the 1-based
                        ' collection, so the loop stops when the collection is empty.
                        If oDB_ListColl.Count >= 1 Then
                            NotePack = oDB_ListColl.Item(1)
                            oDB_ListColl.Remove(1)
                            ComPacket.mCommand = KWMsg.Cmds.AUX_UPD_PREDEFINED_NOTE
                            ComPacket.mMsgSize = 41
                            ' The first byte is the low byte of mN5, followed by 40 characters of
                            ' mS1 taken with gf_GetChar at positions 1 to 40, giving 1 + 40 = 41
                            ' bytes.
                            ComPacket.Data(0) = gf_GetLowByte(NotePack.mN5)
                            For i = 1 To 40
                                Debug.Write(gf_GetChar(i, NotePack.mS1) & "*")
                                ComPacket.Data(i) = gf_GetChar(i, NotePack.mS1)
                            Next
                            oSCMptr.Send_KW_Msg(ComPacket, True)
                            WaitOnMsg(KWMsg.Cmds.AUX_UPD_PREDEFINED_NOTE_REPLY, FuncSt.StreamNotes, FuncSt.LogOut, OptProc.NoOp)
                        Else
                            ' Called only after every note has been sent, then the reservation
                            ' download starts.
                            oDBMgrPtr.InitSetUpStaticNote()
                            oBotStateControl.mActiveState = 103
                        End If
                    Case 103
                        ' Fetches the reservation collection before clearing the KW reservation
                        ' table.
                        oDB_ListColl = oDBMgrPtr.GetReservationCollection()
                        ComPacket.mCommand = KWMsg.Cmds.AUX_CLEAR_RESERVATION_DB
                        ComPacket.mMsgSize = 0
                        oSCMptr.Send_KW_Msg(ComPacket, True)
                        WaitOnMsg(KWMsg.Cmds.AUX_CLEAR_RESERVATION_DB_REPLY, FuncSt.StreamReservations, FuncSt.LogOut, OptProc.NoOp)
                    Case 104
                        ComPacket.mCommand = KWMsg.Cmds.AUX_UPD_RESERVATION
                        ' Unlike the other stream states, all reservations go out within one pass,
                        ' with a WaitOnMsg after each send; Nothing entries are skipped.
                        For mDB_Ptr = 1 To oDB_ListColl.Count
                            oReservationRecord = oDB_ListColl(mDB_Ptr)
                            If Not (oReservationRecord Is Nothing) Then
                                oReservationRecord.FreezeDry()
                                ComPacket.Data(0) = 1
                                ' A fixed leading 1 plus 15 record bytes in Data(1) to Data(15)
                                ' gives 1 + 15 = 16 bytes.
                                For i = 0 To 14
                                    ComPacket.Data(i + 1) = oReservationRecord.mDataByteArray(i)
                                Next
                                ComPacket.mMsgSize = 16
                                oSCMptr.Send_KW_Msg(ComPacket, True)
                                WaitOnMsg(KWMsg.Cmds.AUX_UPD_RESERVATION_REPLY, FuncSt.StreamReservations, FuncSt.LogOut, OptProc.NoOp)
                            End If
                        Next mDB_Ptr
                        oDBMgrPtr.InitSetUpReservation()
                        ' Any state chosen during the loop is replaced here by 203, so the session
                        ' always goes on to log off after the loop completes.
                        oBotStateControl.mActiveState = 203
                    Case 199 'ColdBoot
                        ' Cold boot path: the exit code is set before waiting, and both outcomes
                        ' go to Terminate.
                        oSCMptr.LogOff()
                        mBotExitCode = KW_BotEventType.ColdBootKW
                        WaitOnMsg(KWMsg.Cmds.AUX_LOGOFF_REPLY, FuncSt.Terminate, FuncSt.Terminate, OptProc.NoOp)
                    Case 203
                        ' Normal end: logs off and both outcomes go to BotExit; mBotExitCode is
                        ' not set in this state.
                        oSCMptr.LogOff()
                        WaitOnMsg(KWMsg.Cmds.AUX_LOGOFF_REPLY, FuncSt.BotExit, FuncSt.BotExit, OptProc.NoOp)
                    Case 201 ' Handle Cold Boot 199..Warm Boot 240
                        ' Checks the last received message: an AUX_ERROR whose first data byte is
                        ' 3 ends the bot as SystemBusy, and anything else is handled as a
                        ' communication error through state 252.
                        If (oSCMptr.mRx_Msg.mCommand = KWMsg.Cmds.AUX_ERROR And oSCMptr.mRx_Msg.Data(0) = 3) Then
                            oBotStateControl.mActiveState = 255
                            mBotExitCode = KW_BotEventType.SystemBusy
                        Else
                            oBotStateControl.mActiveState = 252
                        End If
                    ' This and the following exit states only set an exit code and move to 255,
                    ' where the cleanup and the event happen.
                    Case 200 'Invalid Logon
                        oBotStateControl.mActiveState = 255
                        mBotExitCode = KW_BotEventType.Invalid_Logon
                    Case 250 'Exit Successful Function Complete
                        oBotStateControl.mActiveState = 255
                        mBotExitCode = KW_BotEventType.FunctionComplete
                    Case 252 'Exit Comm_Timeout Error Condition
                        oBotStateControl.mActiveState = 255
                        mBotExitCode = KW_BotEventType.Comm_Error
                    ' Checksum failures and timeouts (state 252) both report Comm_Error, so the
                    ' event does not tell them apart.
                    Case 251 'Exit ComChecksumFail 
                        oBotStateControl.mActiveState = 255
                        mBotExitCode = KW_BotEventType.Comm_Error
                    Case 253 'Exit KWSN Detect
                        oBotStateControl.mActiveState = 255
                        mBotExitCode = KW_BotEventType.IncorrectKWSN
                    Case 254 'Exit NoAccess
                        oBotStateControl.mActiveState = 255
                        mBotExitCode = KW_BotEventType.NoAccess
                    Case 249 'ABSwitchError
                        oBotStateControl.mActiveState = 255
                        mBotExitCode = KW_BotEventType.ABSwitchError
                    Case 255
                        ' Cleanup runs before the event is raised; clearing the flag lets the Do
                        ' While test end the loop after this pass.
                        Bot_CleanExit()
                        mContinueFlag = False
                        ' The event carries the exit code set by whichever state led here, or the
                        ' value it already held if that state set none.
                        RaiseEvent BotEvent(mBotExitCode)
                End Select
            Loop
        End Sub


    End Class

End Class
