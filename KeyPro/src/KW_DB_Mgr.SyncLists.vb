' Turns the pending-change tables into record arrays for a sync, then applies the per-record sync
' results back to the database. BuildSyncModList picks a GetSyc*List builder by table type. Each
' builder reads rows through LoadTable and fills a fixed-size array, either packed from slot 0 or
' placed at the record's own number. ProccessSyncResults sends results to a SyncProcess* routine;
' for users, successes and deletions go to ProcessUserMainSyncResult before the Users_Mod rows are
' removed. Every routine catches its own exceptions and logs them through oLogger with a numbered
' DBErr code.
#Region "Imports"

Option Strict Off
Option Explicit On 

Imports ADODB
Imports System.Data
Imports System.Data.OleDb
Imports System.Security.Cryptography
#End Region

Partial Public Class KW_DB_Mgr

#Region "Sync Routines"

    ''' <summary>
    ''' Only the _Mod table types and the two bio types are matched, so any other KWDBType leaves
    ''' the function returning Nothing. CompactFlag is passed through unchanged and chooses between
    ''' packed and number-indexed array layout.
    ''' </summary>
    Public Function BuildSyncModList(ByVal TableDesc As KWDBType, ByVal CompactFlag As Boolean) As Object

        Select Case TableDesc
            Case KWDBType.Users_Mod
                Return GetSycUserList(KWDBType.Users_Mod, CompactFlag) 'ModTable

            Case KWDBType.Key_Mod
                Return GetSycKeyList(KWDBType.Key_Mod, CompactFlag)

            Case KWDBType.Groups_Mod
                Return GetSycGrpList(KWDBType.Groups_Mod, CompactFlag) 'Grp_Mod

            Case KWDBType.TZs_Mod
                Return GetSycTZList(KWDBType.TZs_Mod, CompactFlag)  'TZ Mod

            Case KWDBType.RestNodes_Mod 'Rest Mod
                Return GetSycRestList(KWDBType.RestNodes_Mod, CompactFlag)

            Case KWDBType.BioKWUsers, KWDBType.BioKWUsersMod  'Bio
                Return GetSycBioList(TableDesc, CompactFlag)

        End Select
    End Function


    ''' <summary>
    ''' Builds a 2001-slot array (0..2000) from every row of the given table. With iFlag True, rows
    ''' fill slots 0, 1, 2… in table order. With iFlag False, each row lands at its UserID, so
    ''' UserID 57 goes to vUserList(57) and unused slots stay Nothing. An index outside 0..2000
    ''' throws, is logged as DBErr51, and the function returns Nothing.
    ''' </summary>
    Private Function GetSycUserList(ByVal iKWType As KWDBType, ByVal iFlag As Boolean) As Object

        Dim vUserList(2000) As DB_User_Record
        Dim LocalTable As System.Data.DataTable

        Dim LCnt As Integer = -1

        Try
            LocalTable = LoadTable(iKWType, "", False)
            For Each CurRow As DataRow In LocalTable.Rows '  Sorted shows newest first
                With CurRow
                    If iFlag Then ' compact UserList Array
                        LCnt += 1
                    Else ' preserve UserList Array
                        ' Column 0 is converted implicitly to Integer under Option Strict Off and
                        ' used directly as the slot number.
                        LCnt = .Item(0)
                    End If

                    vUserList(LCnt) = New DB_User_Record
                    With vUserList(LCnt)
                        .mUserID = CurRow.Item(0)
                        .mUserFName = CurRow.Item(1)
                        .mUserLName = CurRow.Item(2)
                        .mUserPIN = CurRow.Item(3)
                        .mUserAccessLevel = CurRow.Item(4)
                        ' Mods

                        .mRestKeyFlag = CurRow.Item(5)
                        .mSingleKeyAccFlag = CurRow.Item(6)
                        .mCardAccessFlag = CurRow.Item(7)
                        .mBiometricAccessFlag = CurRow.Item(8)
                        .mEmerRelFlag = CurRow.Item(9)
                        .mOneTimeAccFlag = CurRow.Item(10)
                        .mInstantKeyRel = CurRow.Item(11) ' mInstantKeyRel    9.04.05

                        .mBiometricModFlag = CurRow.Item(12)
                        .mReservedBitFlag = CurRow.Item(13)
                        .mUserCardData(0) = CurRow.Item(14)
                        .mUserCardData(1) = CurRow.Item(15)
                        .mUserCardData(2) = CurRow.Item(16)
                        .mUserCardData(3) = CurRow.Item(17)
                        .mUserCardData(4) = CurRow.Item(18)
                        .mUserCardData(5) = CurRow.Item(19)
                        .mUserCardData(6) = CurRow.Item(20)
                        .mUserCardData(7) = CurRow.Item(21)
                        .mUserCardData(8) = CurRow.Item(22)

                        .mUserStartDate = CurRow.Item(23)
                        .mUserEndDate = CurRow.Item(24)
                        .mDeptID = CurRow.Item(25)
                        .mCRC = CurRow.Item(26)
                        .mChkSum = CurRow.Item(27)
                        .mModType = CurRow.Item(28)

                        .mBiometric_PC_AccessFlag = CurRow.Item(29)

                        ' Extract packedinfo
                        .mPackedData = Val(CStr(CurRow.Item(31).ToString))
                        ' Column 30 is never read. Column 31 is read through Val of its string
                        ' form, so a DBNull gives an empty string and becomes 0 instead of
                        ' throwing. UnpackLongData is called only after mPackedData holds this
                        ' row's value.
                        .UnpackLongData()
                    End With
                End With
            Next CurRow
            ' The array goes back typed as Object, so callers must cast it back to
            ' DB_User_Record() themselves.
            Return vUserList
        Catch ex As Exception
            oLogger.AddLogEntry("DBErr51: " & Err.Number & ">" & Err.Description)
        End Try

    End Function ' GetSycUserList


    '''' Build Sync List of Changed/New Records

    Private Function GetSycKeyList(ByVal iKWType As KWDBType, ByVal iFlag As Boolean) As Object ' DB_Key_Record()

        ' Uses the same packed-or-indexed slot scheme as the user list, with 2001 slots, and logs
        ' failures as DBErr52.
        Dim vKeyList(2000) As DB_Key_Record
        Dim LocalTable As System.Data.DataTable

        Dim LCnt As Integer = -1

        Try
            LocalTable = LoadTable(iKWType, "", False)
            For Each CurRow As DataRow In LocalTable.Rows '  Sorted shows newest first
                With CurRow
                    If iFlag Then ' compact keylist Array
                        LCnt += 1
                    Else ' preserve keylist Array
                        ' In preserve mode the key number in column 0 is the slot, so a key number
                        ' above 2000 ends in the catch block.
                        LCnt = .Item(0)
                    End If

                    vKeyList(LCnt) = New DB_Key_Record
                    With vKeyList(LCnt)
                        .mKeyNo = CurRow.Item(0)
                        .mKeyName = CurRow.Item(1)
                        .mKeyAccess = CurRow.Item(2)
                        .mSKR_Mode = CurRow.Item(3)
                        .mSKR_Enable = CurRow.Item(4)

                        ' Columns 5 to 13 fill the oDallas part in order: FamilalyCode, CRC, then
                        ' the seven SN entries.
                        .oDallas.FamilalyCode = CurRow.Item(5)
                        .oDallas.CRC = CurRow.Item(6)
                        .oDallas.SN(0) = CurRow.Item(7)
                        .oDallas.SN(1) = CurRow.Item(8)
                        .oDallas.SN(2) = CurRow.Item(9)
                        .oDallas.SN(3) = CurRow.Item(10)
                        .oDallas.SN(4) = CurRow.Item(11)
                        .oDallas.SN(5) = CurRow.Item(12)
                        .oDallas.SN(6) = CurRow.Item(13)

                        ' <=  Added 8/18/2009
                        .oLearnedKeyInfoBU.SlaveID = CurRow.Item(14)
                        .oLearnedKeyInfoBU.SlotID = CurRow.Item(15)

                        ' Mods
                        .mKeyName2 = CurRow.Item(16)
                        .mCRC = CurRow.Item(17)
                        .mChkSum = CurRow.Item(18)
                        .mModType = CurRow.Item(19)

                        ' Columns 20 and 21 are skipped, and column 22 supplies the note flag.
                        .mNoteRequiredFlag = CurRow.Item(22)

                    End With
                End With
            Next CurRow
            Return vKeyList
        Catch ex As Exception
            oLogger.AddLogEntry("DBErr52: " & Err.Number & ">" & Err.Description)
        End Try

    End Function ' GetSycKeyList


    Private Function GetSycGrpList(ByVal iKWType As KWDBType, ByVal iFlag As Boolean) As Object

        ' Holds only 251 slots (0..250), so in preserve mode a group number above 250 throws and
        ' is logged as DBErr53.
        Dim vGrpList(250) As DB_Group_Record
        Dim LCnt As Integer = -1

        Try

            Dim LocalTable As System.Data.DataTable = LoadTable(iKWType, "", False)
            Dim vSQL As String

            For Each CurRow As DataRow In LocalTable.Rows '  Sorted shows newest first
                With CurRow

                    If iFlag Then ' compact keylist Array
                        LCnt += 1
                    Else ' preserve keylist Array
                        LCnt = CInt(.Item(0))
                    End If

                    vGrpList(LCnt) = New DB_Group_Record
                    With vGrpList(LCnt)
                        .mGrpNo = CurRow.Item(0)
                        .mGrpName = CurRow.Item(1)
                        .mCRC = CurRow.Item(2)
                        .mChkSum = CurRow.Item(3)
                        .mModType = CurRow.Item(4)

                        ' Column 5 is skipped. Appending "" turns a DBNull into an empty string,
                        ' which Val converts to 0, so a missing relay type becomes 0.
                        .mGrpRelType = CInt(Val(CStr(CurRow.Item(6) & "")))
                    End With
                    ' Get Key List for this groupnumber in normal form
                    vSQL = "GrpNo=" & .Item(0)
                    Dim LocalTable1 As System.Data.DataTable

                    ' Only KWDBType.Groups reads GrpKeyLists; every other type, including
                    ' Groups_Mod, reads GrpKeyLists_Mod. The filter is built from column 0, so
                    ' group 3 gives "GrpNo=3".
                    If iKWType = KWDBType.Groups Then
                        LocalTable1 = LoadTable(KWDBType.GrpKeyLists, vSQL, False)
                    Else
                        LocalTable1 = LoadTable(KWDBType.GrpKeyLists_Mod, vSQL, False)
                    End If

                    ' KCnt restarts at 0 for each group, so member keys fill mGrpKeyList from
                    ' index 0 in the order the rows come back.
                    Dim KCnt As Integer = 0
                    For Each KCurRow As DataRow In LocalTable1.Rows '  Sorted shows newest first
                        With vGrpList(LCnt)
                            .mGrpKeyList(KCnt) = KCurRow.Item(0)
                        End With
                        KCnt += 1
                    Next KCurRow
                End With
            Next CurRow
            Return vGrpList

        Catch ex As Exception
            oLogger.AddLogEntry("DBErr53: " & Err.Number & ">" & Err.Description)
        End Try

    End Function

    Private Function GetSycTZList(ByVal iKWType As KWDBType, ByVal iFlag As Boolean) As Object

        ' Holds only 101 slots (0..100), so in preserve mode a time-zone number above 100 throws
        ' and is logged as DBErr54.
        Dim vTZList(100) As DB_TZ_Record
        Dim LCnt As Integer = -1

        Try
            Dim LocalTable As System.Data.DataTable = LoadTable(iKWType, "", False)

            For Each CurRow As DataRow In LocalTable.Rows '  Sorted shows newest first
                If iFlag Then ' compact keylist Array
                    LCnt += 1
                Else ' preserve keylist Array
                    LCnt = CInt(CurRow.Item(0))
                End If

                vTZList(LCnt) = New DB_TZ_Record
                With vTZList(LCnt)
                    .mTZ_No = CurRow.Item(0)
                    .mTZName = CurRow.Item(1)
                    .mStartHr = CurRow.Item(2)
                    .mEndHr = CurRow.Item(3)
                    .mStartMin = CurRow.Item(4)
                    .mEndMin = CurRow.Item(5)
                    .mTypeTimeDuration = CurRow.Item(6)
                    .mCRC = CurRow.Item(7)
                    .mChkSum = CurRow.Item(8)

                    .mModType = CInt(CurRow.Item(9))
                    ' 2 Byte latch field
                    .mTZDTotalMin = CLng(Val(CStr(CurRow.Item(11).ToString)))
                    ' Column 10 is skipped, and column 11 goes through Val so a DBNull becomes 0.
                    ' UnPackTZDurationMin runs only after mTZDTotalMin is set from that column.
                    .UnPackTZDurationMin()
                End With
            Next CurRow
            Return vTZList
        Catch ex As Exception
            oLogger.AddLogEntry("DBErr54: " & Err.Number & ">" & Err.Description)
        End Try

    End Function

    ''' <summary>
    ''' Builds one node per UserID in a 2001-slot array using the same slot scheme. Each node then
    ''' gets its restriction list read from a second table.
    ''' </summary>
    Private Function GetSycRestList(ByVal iKWType As KWDBType, ByVal iFlag As Boolean) As Object

        Dim vRestList(2000) As DB_RestNode_Record
        Dim LCnt As Integer = -1

        Try
            Dim LocalTable As System.Data.DataTable = LoadTable(iKWType, "", False)
            Dim vSQL As String

            For Each CurRow As DataRow In LocalTable.Rows '  Sorted shows newest first
                If iFlag Then ' compact keylist Array
                    LCnt += 1
                Else ' preserve keylist Array
                    LCnt = CInt(CurRow.Item(0)) ' UserID
                End If

                vRestList(LCnt) = New DB_RestNode_Record
                With vRestList(LCnt)
                    .mUserID = CurRow.Item(0)
                    .mCRC = CurRow.Item(1)
                    .mChkSum = CurRow.Item(2)
                    .mModType = CInt(CurRow.Item(3))
                End With

                ' Get Restricion List for this UserID in normal form
                vSQL = "RestUID=" & CurRow.Item(0) & " ORDER BY RestPosition"
                Dim LocalTable1 As System.Data.DataTable

                ' The RestNodes type reads Restrictions, and any other type reads
                ' Restrictions_Mod. For user 57 the filter is "RestUID=57 ORDER BY RestPosition",
                ' so mRest_List index order follows RestPosition.
                If iKWType = KWDBType.RestNodes Then
                    LocalTable1 = LoadTable(KWDBType.Restrictions, vSQL, False)
                Else
                    LocalTable1 = LoadTable(KWDBType.Restrictions_Mod, vSQL, False)
                End If

                Dim KCnt As Integer = 0
                For Each KCurRow As DataRow In LocalTable1.Rows '  Sorted shows newest first
                    With vRestList(LCnt)

                        .mRest_List(KCnt) = New DB_Restriction_Record
                        ' Column 1 of the restriction row is skipped; columns 0 and 2 to 8 are
                        ' copied.
                        .mRest_List(KCnt).mKey_Grp_No = KCurRow.Item(0)
                        .mRest_List(KCnt).mb1 = KCurRow.Item(2)
                        .mRest_List(KCnt).mb2 = KCurRow.Item(3)
                        .mRest_List(KCnt).mKeyFlag = KCurRow.Item(4)
                        .mRest_List(KCnt).mEnabledFlag = KCurRow.Item(5)
                        .mRest_List(KCnt).mTZ = KCurRow.Item(6)
                        .mRest_List(KCnt).mDOW = KCurRow.Item(7)
                        .mRest_List(KCnt).mRest_Position = KCurRow.Item(8) ' Added 9.23.05
                        KCnt += 1
                    End With
                Next KCurRow
            Next CurRow
            Return vRestList
        Catch ex As Exception
            oLogger.AddLogEntry("DBErr55: " & Err.Number & ">" & Err.Description)
        End Try

    End Function


    ''' <summary>
    ''' Both the main and the _Mod type of each table lead to the same processing routine. Types
    ''' that match no case are ignored without any error.
    ''' </summary>
    Public Sub ProccessSyncResults(ByVal TableDesc As KWDBType, ByVal SyncResults As Collection)

        Select Case TableDesc
            Case KWDBType.Users, KWDBType.Users_Mod
                SyncProcessUsers(SyncResults)

            Case KWDBType.Keys, KWDBType.Key_Mod
                SyncProcessKeys(SyncResults)

            Case KWDBType.Groups, KWDBType.Groups_Mod
                SyncProcessGrps(SyncResults)

            Case KWDBType.TZs, KWDBType.TZs_Mod
                SyncProcessTZs(SyncResults)

            Case KWDBType.RestNodes, KWDBType.RestNodes_Mod
                SyncProcessRests(SyncResults)

            Case KWDBType.BioKWUsers, KWDBType.BioKWUsersMod
                SyncProcessBioUsers(SyncResults)

        End Select
    End Sub


    ''' <summary>
    ''' Splits the user sync results into three lists and handles each one differently. Successes
    ''' copy the pending record to the main table, deletions also remove the user's restriction and
    ''' bio rows, and errors reset the main row's changed mark. In every case the user's Users_Mod
    ''' row is deleted.
    ''' </summary>
    Private Sub SyncProcessUsers(ByVal iColResult As Collection)

        Dim OkList As New Collection
        Dim DelList As New Collection
        Dim ErrList As New Collection
        Dim i, RecCnt As Integer
        Dim vSQL As String
        Dim vIndex As Integer
        Dim vUserList() As DB_User_Record

        Try
            ' The class-level ModTable is reloaded from Users_Mod before any result is classified.
            ModTable = LoadTable(KWDBType.Users_Mod, "", False)

            ' Collection indexing starts at 1. A result code of 0 means success, and each result
            ' goes into exactly one of the three lists. The members are late-bound under Option
            ' Strict Off.
            For i = 1 To iColResult.Count
                If iColResult(i).mKWSyncResultCode = 0 Then
                    vIndex = iColResult(i).DB_Index
                    If DeletedRecordFlag(vIndex, KWDBType.Users) Then
                        DelList.Add(iColResult(i))
                    Else
                        OkList.Add(iColResult(i))
                    End If
                Else
                    ErrList.Add(iColResult(i))
                End If
            Next i

            RecCnt = OkList.Count
            ' With three successes the array spans indices 0..2. With none, ReDim vUserList(-1)
            ' gives an empty array, so its Length is 0.
            ReDim vUserList(RecCnt - 1)
            If RecCnt > 0 Then
                For i = 1 To RecCnt
                    vIndex = OkList(i).DB_Index
                    vUserList(i - 1) = CType(LoadModRecord(vIndex, KWDBType.Users), DB_User_Record)
                Next i
            End If

            ' The main-table update is skipped only when there are no successes and no deletions.
            ' Uses Or, not OrElse, so both sides are always evaluated.
            If vUserList.Length > 0 Or DelList.Count > 0 Then ProcessUserMainSyncResult(vUserList, DelList)

            ' For a failed user, such as 12, the filter " UserID=12" first clears the changed mark
            ' in Users and then drops the pending row. The record can then be edited and synced
            ' again later.
            If ErrList.Count > 0 Then
                For i = 1 To ErrList.Count
                    vSQL = " UserID=" & ErrList(i).DB_Index
                    MarkMainAsUnChanged(KWDBType.Users, vSQL)
                    DeleteTableData(KWDBType.Users_Mod, vSQL)
                Next i
            End If

            ' Pending rows for successful users are deleted only after ProcessUserMainSyncResult
            ' has been given the records loaded from them.
            For i = 1 To OkList.Count
                vSQL = " UserID=" & OkList(i).DB_Index
                DeleteTableData(KWDBType.Users_Mod, vSQL)
            Next i

            ' Deleting a user removes its Users_Mod row, its RestNodes row (by UID), its
            ' Restrictions rows (by RestUID) and its BioKWUsers rows (by UID).
            For i = 1 To DelList.Count
                vSQL = " UserID=" & DelList(i).DB_Index
                DeleteTableData(KWDBType.Users_Mod, vSQL)
                vSQL = " UID=" & DelList(i).DB_Index
                DeleteTableData(KWDBType.RestNodes, vSQL)
                vSQL = " RestUID=" & DelList(i).DB_Index
                DeleteTableData(KWDBType.Restrictions, vSQL)
                vSQL = " UID=" & DelList(i).DB_Index
                DeleteTableData(KWDBType.BioKWUsers, vSQL)
            Next i

        Catch ex As Exception
            ' An exception stops processing where it happened, so any deletes already made stay in
            ' place, and the error is logged as DBErr56.
            oLogger.AddLogEntry("DBErr56: " & Err.Number & ">" & Err.Description)
        End Try

    End Sub


#End Region

End Class
