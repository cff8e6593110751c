' Pushes the whole local database to a KeyWatcher cabinet through one state machine.
' BotStateControler loops while mContinueFlag is set and dispatches on
' oBotStateControl.mActiveState. Most states build one message in the shared ComPacket, send it
' through oSCMptr, then call WaitOnMsg with the expected reply, a success state, a failure state
' and an optional reply parser. The transitions run from the restore start through users, optional
' biometric templates, keys, restricted nodes, groups, time zones, signatures, predefined notes
' and reservations to logoff. Each finishing or error state sets mBotExitCode and goes to 255,
' which cleans up and raises BotEvent.
Imports System.Data.OleDb
Imports KeyWatcherObjects.DBObjects
Imports MWSched
Imports KeyPro.DBManager.DB_MOD

Partial Public Class SCM_ControlMgr

   ' NOTE: Database Download Utility for KeyWatchers
    Partial Private Class SCM_DownloadDBBot
        Implements IDisposable

        Public Sub BotStateControler()

            ' Every message in the run reuses this one packet object. Each state sets mCommand,
            ' mMsgSize and the data bytes it needs before it sends, and bytes past those keep
            ' whatever an earlier message left.
            ComPacket = New KWMsg
            mContinueFlag = True
            Do While mContinueFlag

                ' Each pass of the loop handles one state. After a wait, the code reads
                ' mActiveState again to see what happened, so the next pass resumes in whatever
                ' state WaitOnMsg left.
                Select Case oBotStateControl.mActiveState

                Case 1 ' Init code goes here
                    mContinueFlag = True
                    ' The status window opened here is fed by the table states through
                    ' SelectDBTable, which gets the list's upper bound, and through PingProgress,
                    ' called once per record sent.
                    frmDLStatus = New frmSCM_DBStatus
                    frmDLStatus.SetUploadDownloadMode(frmSCM_DBStatus.UploadDownloadMode.Download)
                    frmDLStatus.Show()
                    oBotStateControl.mActiveState = 5

                Case 3
                    ' This state checks the last received message. An AUX_ERROR whose first data
                    ' byte is 3 ends the run as SystemBusy. Any other message goes to 254 and ends
                    ' as a communication error.
                    If (oSCMptr.mRx_Msg.mCommand = KWMsg.Cmds.AUX_ERROR) And (oSCMptr.mRx_Msg.mData(0) = 3) Then
                        oBotStateControl.mActiveState = 255
                        mBotExitCode = KW_BotEventType.SystemBusy
                    Else
                        oBotStateControl.mActiveState = 254
                    End If


                Case 5 ' Start Factory settings
                    ComPacket.mCommand = KWMsg.Cmds.AUX_RESTORE_START
                    ' The serial goes out as four bytes in this order: HiWord high, HiWord low,
                    ' LoWord high, LoWord low. The reply is run through TestForBioMetricKW. The
                    ' later choice at the end of the user table depends on mBioEnabledKW.
                    ComPacket.mData(0) = gf_GetHighByte(HiWord(oKWConfigMgr.KW_Info.mSerial))
                    ComPacket.mData(1) = gf_GetLowByte(HiWord(oKWConfigMgr.KW_Info.mSerial))
                    ComPacket.mData(2) = gf_GetHighByte(LoWord(oKWConfigMgr.KW_Info.mSerial))
                    ComPacket.mData(3) = gf_GetLowByte(LoWord(oKWConfigMgr.KW_Info.mSerial))
                    ComPacket.mMsgSize = 4
                    oSCMptr.Send_KW_Msg(ComPacket, True)
                    WaitOnMsg(KWMsg.Cmds.AUX_RESTORE_START_REPLY, FuncSt.Reset_UserDB, FuncSt.CommError, OptProc.TestForBioMetricKW)

                    'Start User Download
                Case 10
                    ' The list's upper bound sizes the progress display. AUX_SELECT_DB_RESET with
                    ' selector 0 opens the user table. The later tables use selector 1 for keys, 2
                    ' for restricted nodes, 3 for groups and 4 for time zones.
                    oDB_List = oDBMgrPtr.BuildUserListResetUserTable()
                    frmDLStatus.SelectDBTable(frmSCM_DBStatus.DBTable.Users, UBound(oDB_List))
                    ComPacket.mCommand = KWMsg.Cmds.AUX_SELECT_DB_RESET
                    ComPacket.mMsgSize = 1
                    ComPacket.mData(0) = 0
                    oSCMptr.Send_KW_Msg(ComPacket, True)
                    WaitOnMsg(KWMsg.Cmds.AUX_SELECT_DB_RESET_REPLY, FuncSt.StreamUsers, FuncSt.CommError, OptProc.NoOp)

                Case 11
                    ComPacket.mCommand = KWMsg.Cmds.AUX_UPD_USER_DB_RECORD
                    ' A Nothing entry sets the next table's state; a record the cabinet did not
                    ' take leaves the loop in the error state.
                    For mDB_Ptr = 0 To UBound(oDB_List)
                        oUserRecord = CType(oDB_List(mDB_Ptr), DB_User_Record)
                        If oUserRecord IsNot Nothing Then
                            ' FreezeDry fills mDataByteArray. The packet is a leading 1, then the
                            ' user ID as high byte and low byte, then 56 record bytes, for 3 + 56
                            ' = 59 bytes.
                            oUserRecord.FreezeDry()
                            ComPacket.mData(0) = 1
                            ComPacket.mData(1) = gf_GetHighByte(oUserRecord.mUserID)
                            ComPacket.mData(2) = gf_GetLowByte(oUserRecord.mUserID)
                            For i As Integer = 0 To 55
                                ComPacket.mData(i + 3) = oUserRecord.mDataByteArray(i)
                            Next
                            ComPacket.mMsgSize = 59
                            frmDLStatus.PingProgress()
                            oSCMptr.Send_KW_Msg(ComPacket, True)
                            WaitOnMsg(KWMsg.Cmds.AUX_UPD_USER_DB_RECORD_REPLY, FuncSt.StreamUsers, FuncSt.CommError, OptProc.ParseUserResponce)
                            ' A record not taken ends the stream, so the table's end cannot hide it.
                            If oBotStateControl.mActiveState <> FuncSt.StreamUsers Then Exit For
                        Else
                            ' The end marker picks the next table. If mBioEnabledKW is set,
                            ' template upload (state 12) comes next; otherwise the bot goes
                            ' straight to keys (state 30).
                            If mBioEnabledKW Then oBotStateControl.mActiveState = 12 Else oBotStateControl.mActiveState = 30
                        End If
                    Next

                Case 12
                    ' The templates are fetched from the database first. The clear command then
                    ' empties the cabinet's stored templates, and ParseBioClearResponce is applied
                    ' to its reply.
                    oDB_ListColl = oDBMgrPtr.GetUserKWBioTemplatesResetBioMOD
                    ComPacket.mCommand = KWMsg.Cmds.AUX_BIO_CLR_ALL_TEMPLATES
                    ComPacket.mMsgSize = 0
                    oSCMptr.Send_KW_Msg(ComPacket, True)
                    WaitOnMsg(KWMsg.Cmds.AUX_BIO_CLR_ALL_TEMPLATES_REPLY, FuncSt.StreamBioTemplates, FuncSt.CommError, OptProc.ParseBioClearResponce)

                Case 13
                    ComPacket.mCommand = KWMsg.Cmds.AUX_UPD_BIO_TEMPLATE
                    ' Templates go one per pass. Item 1 of the 1-based Collection is sent and then
                    ' removed, and on success the state stays at StreamBioTemplates, so the next
                    ' pass sends the next item. An empty collection moves on to keys.
                    If oDB_ListColl.Count >= 1 Then
                        oFPT_Record = CType(oDB_ListColl.Item(1), CFP_Template)
                        If oFPT_Record IsNot Nothing Then
                            oFPT_Record.FreezeDry(True)

                            ' Bytes 0 to 348 of the serialised template fill the packet from
                            ' offset 0. Unlike the table records, there is no leading flag and no
                            ' ID.
                            For i As Integer = 0 To 348
                                ComPacket.mData(i) = oFPT_Record.mDataByteArray(i)
                            Next
                            ComPacket.mMsgSize = 348
                            oSCMptr.Send_KW_Msg(ComPacket, True)
                            WaitOnMsg(KWMsg.Cmds.AUX_UPD_BIO_TEMPLATE_REPLY, FuncSt.StreamBioTemplates, FuncSt.CommError, OptProc.ParseBioResponce)
                        Else
                            oBotStateControl.mActiveState = 30
                        End If
                        ' The item is removed whichever branch ran, including a Nothing item,
                        ' which also ends template upload.
                        oDB_ListColl.Remove(1)
                    Else
                        oBotStateControl.mActiveState = 30
                    End If

                Case 30 ' Start Programing Keys
                    ' The key table follows the same select-then-stream pattern as users, with
                    ' selector 1.
                    oDB_List = oDBMgrPtr.BuildKeyListResetKeyTable()
                    frmDLStatus.SelectDBTable(frmSCM_DBStatus.DBTable.Keys, UBound(oDB_List))
                    ComPacket.mCommand = KWMsg.Cmds.AUX_SELECT_DB_RESET
                    ComPacket.mMsgSize = 1
                    ComPacket.mData(0) = 1
                    oSCMptr.Send_KW_Msg(ComPacket, True)
                    WaitOnMsg(KWMsg.Cmds.AUX_SELECT_DB_RESET_REPLY, FuncSt.StreamKeys, FuncSt.CommError, OptProc.NoOp)

                Case 31
                    ComPacket.mCommand = KWMsg.Cmds.AUX_UPD_KEY_DB_RECORD
                    For mDB_Ptr = 0 To UBound(oDB_List)
                        oKeyRecord = CType(oDB_List(mDB_Ptr), DB_Key_Record)
                        If oKeyRecord IsNot Nothing Then
                            ' Key packets are a leading 1, the key number as high byte and low
                            ' byte, and 45 record bytes: 3 + 45 = 48.
                            oKeyRecord.FreezeDry()
                            ComPacket.mData(0) = 1
                            ComPacket.mData(1) = gf_GetHighByte(oKeyRecord.mKeyNo)
                            ComPacket.mData(2) = gf_GetLowByte(oKeyRecord.mKeyNo)
                            For i As Integer = 0 To 44
                                ComPacket.mData(i + 3) = oKeyRecord.mDataByteArray(i)
                            Next
                            ComPacket.mMsgSize = 48
                            frmDLStatus.PingProgress()
                            oSCMptr.Send_KW_Msg(ComPacket, True)
                            WaitOnMsg(KWMsg.Cmds.AUX_UPD_KEY_DB_RECORD_REPLY, FuncSt.StreamKeys, FuncSt.CommError, OptProc.ParseKeyResponce)
                            ' A record not taken ends the stream, so the table's end cannot hide it.
                            If oBotStateControl.mActiveState <> FuncSt.StreamKeys Then Exit For
                        Else
                            ' The key list's end marker hands over to the restricted-node table,
                            ' state 20, rather than to groups.
                            oBotStateControl.mActiveState = 20
                        End If
                    Next

                    ' Restricted access
                Case 20
                    ' Restricted nodes use selector 2 and stream in state 21.
                    oDB_List = oDBMgrPtr.BuildRestListResetRestTables()
                    frmDLStatus.SelectDBTable(frmSCM_DBStatus.DBTable.Rest, UBound(oDB_List))
                    ComPacket.mCommand = KWMsg.Cmds.AUX_SELECT_DB_RESET
                    ComPacket.mMsgSize = 1
                    ComPacket.mData(0) = 2
                    oSCMptr.Send_KW_Msg(ComPacket, True)
                    WaitOnMsg(KWMsg.Cmds.AUX_SELECT_DB_RESET_REPLY, FuncSt.StreamRest, FuncSt.CommError, OptProc.NoOp)

                Case 21
                    ComPacket.mCommand = KWMsg.Cmds.AUX_UPD_RESTRIC_NODE_DB_RECORD
                    For mDB_Ptr = 0 To UBound(oDB_List)
                        oRestNodeRecord = CType(oDB_List(mDB_Ptr), DB_RestNode_Record)
                        If oRestNodeRecord IsNot Nothing Then
                            oRestNodeRecord.FreezeDry()
                            ' Restricted-node packets start with 4 instead of 1. Then come the
                            ' user ID as high byte and low byte and 106 record bytes: 3 + 106 =
                            ' 109.
                            ComPacket.mData(0) = 4
                            ComPacket.mData(1) = gf_GetHighByte(oRestNodeRecord.mUserID)
                            ComPacket.mData(2) = gf_GetLowByte(oRestNodeRecord.mUserID)
                            For i As Integer = 0 To 105
                                ComPacket.mData(i + 3) = oRestNodeRecord.mDataByteArray(i)
                            Next
                            ComPacket.mMsgSize = 109
                            frmDLStatus.PingProgress()
                            oSCMptr.Send_KW_Msg(ComPacket, True)
                            WaitOnMsg(KWMsg.Cmds.AUX_UPD_RESTRIC_NODE_DB_RECORD_REPLY, FuncSt.StreamRest, FuncSt.CommError, OptProc.ParseNodeResponce)
                            ' A record not taken ends the stream, so the table's end cannot hide it.
                            If oBotStateControl.mActiveState <> FuncSt.StreamRest Then Exit For
                        Else
                            ' After the restricted nodes the groups follow (state 40).
                            oBotStateControl.mActiveState = 40
                        End If
                    Next

                    'Group Download part
                Case 40 ' Start Programing Access Groups
                    oDB_List = oDBMgrPtr.BuildGrpListResetGrpTable()
                    frmDLStatus.SelectDBTable(frmSCM_DBStatus.DBTable.Grps, UBound(oDB_List))
                    ComPacket.mCommand = KWMsg.Cmds.AUX_SELECT_DB_RESET
                    ComPacket.mMsgSize = 1
                    ComPacket.mData(0) = 3
                    oSCMptr.Send_KW_Msg(ComPacket, True)
                    WaitOnMsg(KWMsg.Cmds.AUX_SELECT_DB_RESET_REPLY, FuncSt.StreamGrps, FuncSt.CommError, OptProc.NoOp)

                Case 41
                    ComPacket.mCommand = KWMsg.Cmds.AUX_UPD_GROUP_DB_RECORD
                    For mDB_Ptr = 0 To UBound(oDB_List)
                        oGroupRecord = CType(oDB_List(mDB_Ptr), DB_Group_Record)
                        If oGroupRecord IsNot Nothing Then
                            oGroupRecord.FreezeDry()
                            ' Group packets carry no separate ID bytes. They are a leading 1 and
                            ' 223 record bytes, for 1 + 223 = 224.
                            ComPacket.mData(0) = 1
                            For i As Integer = 0 To 222
                                ComPacket.mData(i + 1) = oGroupRecord.mDataByteArray(i)
                            Next
                            ComPacket.mMsgSize = 224
                            frmDLStatus.PingProgress()
                            oSCMptr.Send_KW_Msg(ComPacket, True)
                            WaitOnMsg(KWMsg.Cmds.AUX_UPD_GROUP_DB_RECORD_REPLY, FuncSt.StreamGrps, FuncSt.CommError, OptProc.ParseGrpResponce)
                            ' A record not taken ends the stream, so the table's end cannot hide it.
                            If oBotStateControl.mActiveState <> FuncSt.StreamGrps Then Exit For
                        Else
                            oBotStateControl.mActiveState = 50
                        End If
                    Next

                    ' TZ Download part
                Case 50
                    ' Time zones use selector 4 and are the last table that goes through the
                    ' status window.
                    oDB_List = oDBMgrPtr.BuildTZListResetTZTable()
                    frmDLStatus.SelectDBTable(frmSCM_DBStatus.DBTable.TZs, UBound(oDB_List))
                    ComPacket.mCommand = KWMsg.Cmds.AUX_SELECT_DB_RESET
                    ComPacket.mMsgSize = 1
                    ComPacket.mData(0) = 4
                    oSCMptr.Send_KW_Msg(ComPacket, True)
                    WaitOnMsg(KWMsg.Cmds.AUX_SELECT_DB_RESET_REPLY, FuncSt.StreamTZs, FuncSt.CommError, OptProc.NoOp)

                Case 51
                    ComPacket.mCommand = KWMsg.Cmds.AUX_UPD_TZ_DB_RECORD
                    For mDB_Ptr = 0 To UBound(oDB_List)
                        oTZRecord = CType(oDB_List(mDB_Ptr), DB_TZ_Record)
                        If oTZRecord IsNot Nothing Then
                            oTZRecord.FreezeDry()
                            ' Time-zone packets are a leading 1 and 27 record bytes, for 1 + 27 =
                            ' 28.
                            ComPacket.mData(0) = 1
                            For i As Integer = 0 To 26
                                ComPacket.mData(i + 1) = oTZRecord.mDataByteArray(i)
                            Next
                            ComPacket.mMsgSize = 28
                            frmDLStatus.PingProgress()
                            oSCMptr.Send_KW_Msg(ComPacket, True)
                            WaitOnMsg(KWMsg.Cmds.AUX_UPD_TZ_DB_RECORD_REPLY, FuncSt.StreamTZs, FuncSt.CommError, OptProc.ParseTZResponce)
                            ' A record not taken ends the stream, so the table's end cannot hide it.
                            If oBotStateControl.mActiveState <> FuncSt.StreamTZs Then Exit For
                        Else
                            ' The end of the time-zone list closes the status window and moves to
                            ' the signature step.
                            oBotStateControl.mActiveState = 100
                            frmDLStatus.Close()
                        End If
                    Next

                    ' Start DB Signature sent Msg
                Case 100
                    ' GenerateDBSigs yields the values mN1 to mN5. They are stored locally through
                    ' SetDBSigature before they are sent. Each value is split into a high byte
                    ' then a low byte after the table choice byte 0, so the message is 1 + 5 × 2 =
                    ' 11 bytes.
                    oDBSigPacket = GenerateDBSigs()
                    oDBMgrPtr.SetDBSigature(oDBSigPacket)
                    ComPacket.mCommand = KWMsg.Cmds.AUX_SET_DB_FLAG_SIGS
                    ComPacket.mMsgSize = 11
                    ComPacket.mData(0) = 0          ' Table Choice
                    ComPacket.mData(1) = gf_GetHighByte(oDBSigPacket.mN1)
                    ComPacket.mData(2) = gf_GetLowByte(oDBSigPacket.mN1)
                    ComPacket.mData(3) = gf_GetHighByte(oDBSigPacket.mN2)
                    ComPacket.mData(4) = gf_GetLowByte(oDBSigPacket.mN2)
                    ComPacket.mData(5) = gf_GetHighByte(oDBSigPacket.mN3)
                    ComPacket.mData(6) = gf_GetLowByte(oDBSigPacket.mN3)
                    ComPacket.mData(7) = gf_GetHighByte(oDBSigPacket.mN4)
                    ComPacket.mData(8) = gf_GetLowByte(oDBSigPacket.mN4)
                    ComPacket.mData(9) = gf_GetHighByte(oDBSigPacket.mN5)
                    ComPacket.mData(10) = gf_GetLowByte(oDBSigPacket.mN5)

                    oSCMptr.Send_KW_Msg(ComPacket, True)
                    WaitOnMsg(KWMsg.Cmds.AUX_SET_DB_FLAG_SIGS_REPLY, FuncSt.StartNoteTableDL, FuncSt.CommError, OptProc.NoOp)

                    ' Static Notes
                Case 60 ' Key Note Set Up Info 
                    ' The note and reservation states pass FuncSt.LogOut as their failure target
                    ' instead of FuncSt.CommError.
                    oDB_ListColl = oDBMgrPtr.GetStaticKeyNoteCollection
                    ComPacket.mCommand = KWMsg.Cmds.AUX_CLEAR_PREDEFINED_NOTES
                    ComPacket.mMsgSize = 0
                    oSCMptr.Send_KW_Msg(ComPacket, True)
                    WaitOnMsg(KWMsg.Cmds.AUX_CLEAR_PREDEFINED_NOTES_REPLY, FuncSt.StreamNotes, FuncSt.LogOut, OptProc.NoOp)

                Case 61 ' Key Setup Info
                    ' Notes go one per pass, like the templates, but item 1 is removed before the
                    ' send. Each packet holds the low byte of mN5, then characters 1 to 40 of mS1
                    ' from gf_GetChar, for 41 bytes. Debug.Write echoes each character with an
                    ' asterisk to the debug output.
                    If oDB_ListColl.Count >= 1 Then
                        NotePack = CType(oDB_ListColl.Item(1), DB_StaticVar)
                        oDB_ListColl.Remove(1)
                        ComPacket.mCommand = KWMsg.Cmds.AUX_UPD_PREDEFINED_NOTE
                        ComPacket.mMsgSize = 41

                        ComPacket.mData(0) = gf_GetLowByte(NotePack.mN5)
                        For i As Integer = 1 To 40
                            System.Diagnostics.Debug.Write(gf_GetChar(i, NotePack.mS1) & "*")
                            ComPacket.mData(i) = gf_GetChar(i, NotePack.mS1)
                        Next

                        oSCMptr.Send_KW_Msg(ComPacket, True)
                        WaitOnMsg(KWMsg.Cmds.AUX_UPD_PREDEFINED_NOTE_REPLY, FuncSt.StreamNotes, FuncSt.LogOut, OptProc.NoOp)
                    Else
                        ' Once the collection is empty, InitSetUpStaticNote runs and the
                        ' reservation step follows.
                        oDBMgrPtr.InitSetUpStaticNote()
                        oBotStateControl.mActiveState = 70
                    End If

                    ' TimeZone Reservation
                Case 70
                    oDB_ListColl = oDBMgrPtr.GetReservationCollection
                    ComPacket.mCommand = KWMsg.Cmds.AUX_CLEAR_RESERVATION_DB
                    ComPacket.mMsgSize = 0
                    oSCMptr.Send_KW_Msg(ComPacket, True)
                    WaitOnMsg(KWMsg.Cmds.AUX_CLEAR_RESERVATION_DB_REPLY, FuncSt.StreamReservations, FuncSt.LogOut, OptProc.NoOp)

                Case 71
                    ' All reservations go out within this single pass. The loop indexes 1 to Count
                    ' over the 1-based Collection and skips Nothing items. Each packet is a
                    ' leading 1 and 15 record bytes, 16 in all.
                    If oDB_ListColl.Count > 0 Then
                        ComPacket.mCommand = KWMsg.Cmds.AUX_UPD_RESERVATION
                        For mDB_Ptr = 1 To oDB_ListColl.Count
                            oReservationRecord = CType(oDB_ListColl.Item(mDB_Ptr), DB_Resv_Record)
                            If oReservationRecord IsNot Nothing Then
                                oReservationRecord.FreezeDry()
                                ComPacket.mData(0) = 1
                                For i As Integer = 0 To 14
                                    ComPacket.mData(i + 1) = oReservationRecord.mDataByteArray(i)
                                Next
                                ComPacket.mMsgSize = 16
                                oSCMptr.Send_KW_Msg(ComPacket, True)
                                WaitOnMsg(KWMsg.Cmds.AUX_UPD_RESERVATION_REPLY, FuncSt.StreamReservations, FuncSt.LogOut, OptProc.NoOp)
                            End If
                        Next
                    End If
                    ' After the last reservation, or when there were none, InitSetUpReservation
                    ' runs and the bot heads for logoff in state 101.
                    oDBMgrPtr.InitSetUpReservation()

                    oBotStateControl.mActiveState = 101
                    frmDLStatus.Close()

                Case 101 ' Shut down SCM Bot
                    ' LogOff is followed by a wait on its reply, and both the success and the
                    ' failure target are BotExit.
                    oSCMptr.LogOff()
                    WaitOnMsg(KWMsg.Cmds.AUX_LOGOFF_REPLY, FuncSt.BotExit, FuncSt.BotExit, OptProc.NoOp)


                Case 2
                    ' The terminal states only map a cause to mBotExitCode and hand over to 255.
                    ' Both 253 and 254 report Comm_Error.
                    oBotStateControl.mActiveState = 255
                    mBotExitCode = KW_BotEventType.Invalid_Logon

                Case 252
                    oBotStateControl.mActiveState = 255
                    mBotExitCode = KW_BotEventType.FunctionComplete

                Case 254
                    oBotStateControl.mActiveState = 255
                    mBotExitCode = KW_BotEventType.Comm_Error

                Case 253
                    oBotStateControl.mActiveState = 255
                    mBotExitCode = KW_BotEventType.Comm_Error

                Case 250
                    oBotStateControl.mActiveState = 255
                    mBotExitCode = KW_BotEventType.NoAccess

                Case 249
                    oBotStateControl.mActiveState = 255
                    mBotExitCode = KW_BotEventType.ABSwitchError

                Case 251
                    oBotStateControl.mActiveState = 255
                    mBotExitCode = KW_BotEventType.IncorrectKWSN

                Case 255 'Closing the Bot
                    ' Cleanup runs and the loop flag is cleared before BotEvent is raised, so the
                    ' event fires after Bot_CleanExit and this pass is the last one.
                    Bot_CleanExit()
                    mContinueFlag = False
                    RaiseEvent BotEvent(mBotExitCode)

                End Select
            Loop
        End Sub 'BotStateControler

    End Class

End Class
