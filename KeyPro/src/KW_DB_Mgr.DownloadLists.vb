' Builds in-memory key, time-zone, group and restriction record arrays and merges staged edits
' into the permanent tables. Each Build function reads a blended table with rows of the Delete mod
' type filtered out, copies its columns by fixed position into record objects, and only then calls
' its matching After routine. The After routines shown read the whole staging (_Mod) table and
' pass rows to the Store method with the direct flag. Time zones and groups send Delete rows to
' permanent-table deletes instead, and the routines then empty the staging table. Because the
' Build read comes first, the returned array shows the state before the flush, and errors are
' logged with a DBErr code rather than raised.
#Region "Imports"

Imports System.Data
Imports SimpleDB
Imports System.Web.HttpUtility
#End Region

Partial Public Class KW_DB_Mgr

#Region "Key Code"

    ''' <summary>
    ''' Has no As clause, so it returns Object. The array is one slot longer than the row count: 3
    ''' rows give oKeys(0..3), with oKeys(3) left Nothing, so callers must allow a trailing empty
    ''' entry. On any exception it logs DBErr118 and returns Nothing.
    ''' </summary>
    Public Function BuildKeyListResetKeyTable()
        Dim sMsg As String
        Dim cnt As Integer = 0
        Dim oKeys() As DB_Key_Record
        Dim nTotalKey As Integer
        Try

            ' The criteria keeps out rows whose mod type equals the Delete value, so keys pending
            ' deletion never reach the list.
            sMsg = "ModType<>" & CInt(DBModType.Delete)

            Dim oDataTable As DataTable = LoadTable(KWDBType.KeysBlend, sMsg, False)

            nTotalKey = CInt(oDataTable.Rows.Count)
            ' ReDim takes an upper bound, not a length, which is where the extra empty slot comes
            ' from.
            ReDim oKeys(nTotalKey)
            Dim row As DataRow

            For Each row In oDataTable.Rows
                oKeys(cnt) = New DB_Key_Record

                With oKeys(cnt)
                    ' Columns are read by fixed position, so reordering the table's columns
                    ' silently misassigns fields. Columns 19 to 21 are not read here.
                    .mKeyNo = CInt(row(0))
                    .mKeyName = CStr(row(1))
                    .mKeyAccess = CType(row(2), DB_Key_Record.KeyAccessType)
                    .mSKR_Mode = CType(row(3), DB_Key_Record.SKRType)
                    .mSKR_Enable = CBool(row(4))
                    ' Columns 7 through 13 fill the seven SN entries in order.
                    .oDallas.FamilalyCode = CInt(row(5))
                    .oDallas.CRC = CInt(row(6))
                    .oDallas.SN(0) = CInt(row(7))
                    .oDallas.SN(1) = CInt(row(8))
                    .oDallas.SN(2) = CInt(row(9))
                    .oDallas.SN(3) = CInt(row(10))
                    .oDallas.SN(4) = CInt(row(11))
                    .oDallas.SN(5) = CInt(row(12))
                    .oDallas.SN(6) = CInt(row(13))
                    .oLearnedKeyInfoBU.SlaveID = CInt(row(14))
                    .oLearnedKeyInfoBU.SlotID = CInt(row(15))
                    .mKeyName2 = CStr(row(16))
                    .mCRC = CInt(row(17))
                    .mChkSum = CInt(row(18))
                    .mNoteRequiredFlag = CBool(row(22))

                End With
                cnt += 1
            Next

            ' Runs after the array is filled, so rows flushed now do not change this call's
            ' result.
            ProcessKeyAfter()  'see if something needs to be saved to Perm Tables and certain tables cleared

            Return oKeys

        Catch ex As Exception
            ' Leaving the Try without a Return makes the function yield Nothing.
            oLogger.AddLogEntry("DBErr118: " & CStr(Err.Number) & ">" & Err.Description)
            Exit Try
        End Try

    End Function
    ''' <summary>
    ''' Copies every staged key row into the permanent store and then empties Key_Mod. It does
    ''' nothing when the connection does not open or the staging table is empty.
    ''' </summary>
    Private Sub ProcessKeyAfter()

        Dim sMsg As String
        Dim cnt As Integer = -1
        Try

            If cnnOpen() Then

                Dim oDataTable As DataTable = LoadTable(KWDBType.Key_Mod, "", False)

                ' Returning here skips the final clear, which has nothing to remove anyway.
                If oDataTable.Rows.Count = 0 Then
                    Exit Sub   'no action
                End If

                Dim nTotalKeys As Integer = CInt(oDataTable.Rows.Count)
                ' cnt starts at -1 and is incremented before use, so after the loop it is the last
                ' filled index. For example, 2 rows leave cnt at 1, and the store loop runs 0 to 1
                ' without touching the spare slot.
                Dim oKeys(nTotalKeys) As DB_Key_Record

                Dim row As DataRow
                For Each row In oDataTable.Rows
                    cnt += 1
                    oKeys(cnt) = New DB_Key_Record

                    With oKeys(cnt)
                        .mKeyNo = CInt(row(0))
                        .mKeyName = CStr(row(1))
                        .mKeyAccess = CType(row(2), DB_Key_Record.KeyAccessType)
                        .mSKR_Mode = CType(row(3), DB_Key_Record.SKRType)
                        .mSKR_Enable = CBool(row(4))
                        .oDallas.FamilalyCode = CInt(row(5))
                        .oDallas.CRC = CInt(row(6))
                        .oDallas.SN(0) = CInt(row(7))
                        .oDallas.SN(1) = CInt(row(8))
                        .oDallas.SN(2) = CInt(row(9))
                        .oDallas.SN(3) = CInt(row(10))
                        .oDallas.SN(4) = CInt(row(11))
                        .oDallas.SN(5) = CInt(row(12))
                        .oDallas.SN(6) = CInt(row(13))
                        .oLearnedKeyInfoBU.SlaveID = CInt(row(14))
                        .oLearnedKeyInfoBU.SlotID = CInt(row(15))
                        .mKeyName2 = CStr(row(16))
                        .mCRC = CInt(row(17))
                        .mChkSum = CInt(row(18))
                        ' In the staging layout the mod type sits in column 19.
                        .mModType = CType(row(19), DBModType)
                        .mNoteRequiredFlag = CBool(row(22))

                    End With

                Next

                'Now see what needs to be saved to Perm DB
                If cnt > -1 Then

                    Dim os As DB_Key_Record
                    Dim i As Integer

                    For i = 0 To cnt
                        os = oKeys(i)
                        ' Every staged key goes to StoreKey whatever its mod type.
                        Call Me.StoreKey(os, True)  'direct db storage
                    Next
                End If

                ' This runs only after the store loop finishes. If a store throws, control jumps
                ' to Catch, Key_Mod is kept, and the rows are retried on the next call.
                DeleteTableData(KWDBType.Key_Mod, "") 'no criteria, clear all

            End If

        Catch ex As Exception
            oLogger.AddLogEntry("DBErr119: " & CStr(Err.Number) & ">" & Err.Description)
            Exit Try
        End Try

    End Sub

#End Region

#Region "TZ Code"
    ''' <summary>
    ''' Same pattern as the key list, returning Object: an array with one spare Nothing slot, or
    ''' Nothing after logging DBErr120.
    ''' </summary>
    Public Function BuildTZListResetTZTable()
        Dim sMsg As String
        Dim cnt As Integer = 0
        Dim oTZs() As DB_TZ_Record
        Dim nTotalTZ As Integer
        Try

            sMsg = "ModType<>" & CInt(DBModType.Delete)

            Dim oDataTable As DataTable = LoadTable(KWDBType.TZsBlend, sMsg, False)

            nTotalTZ = CInt(oDataTable.Rows.Count)
            ReDim oTZs(nTotalTZ)
            Dim row As DataRow

            For Each row In oDataTable.Rows
                oTZs(cnt) = New DB_TZ_Record

                With oTZs(cnt)
                    .mTZ_No = CInt(row(0))
                    .mTZName = CStr(row(1))
                    .mStartHr = CInt(row(2))
                    .mEndHr = CInt(row(3))
                    .mStartMin = CInt(row(4))
                    .mEndMin = CInt(row(5))
                    .mTypeTimeDuration = CBool(row(6))
                    .mCRC = CInt(row(7))
                    .mChkSum = CInt(row(8))
                    ' Val on the string form turns a null or empty cell into 0 instead of
                    ' throwing, so "" gives 0 and "1440" gives 1440.
                    .mTZDTotalMin = CLng(Val(row(11).ToString()))
                    ' Must follow the total-minutes assignment, because it unpacks that value.
                    .UnPackTZDurationMin() 'then set the sub days and hours for DB row or label can be set

                End With
                cnt += 1
            Next

            ProcessTZAfter()  'see if something needs to be saved to Perm Tables and certain tables cleared

            Return oTZs

        Catch ex As Exception
            oLogger.AddLogEntry("DBErr120: " & CStr(Err.Number) & ">" & Err.Description)
            Exit Try
        End Try

    End Function
    ''' <summary>
    ''' Flushes TZs_Mod: non-deleted rows are stored and Delete rows remove the matching permanent
    ''' TZ row. The staging table is then cleared.
    ''' </summary>
    Private Sub ProcessTZAfter()

        Dim sMsg As String
        Dim cnt As Integer = -1
        Try

            If cnnOpen() Then

                Dim oDataTable As DataTable = LoadTable(KWDBType.TZs_Mod, "", False)

                If oDataTable.Rows.Count = 0 Then
                    Exit Sub   'no action
                End If

                Dim nTotalTZ As Integer = CInt(oDataTable.Rows.Count)
                Dim oTZs(nTotalTZ) As DB_TZ_Record

                Dim row As DataRow
                For Each row In oDataTable.Rows
                    cnt += 1
                    oTZs(cnt) = New DB_TZ_Record

                    With oTZs(cnt)
                        .mTZ_No = CInt(row(0))
                        .mTZName = CStr(row(1))
                        .mStartHr = CInt(row(2))
                        .mEndHr = CInt(row(3))
                        .mStartMin = CInt(row(4))
                        .mEndMin = CInt(row(5))
                        .mTypeTimeDuration = CBool(row(6))
                        .mCRC = CInt(row(7))
                        .mChkSum = CInt(row(8))
                        ' Column 9 holds the mod type in this layout, and column 10 is not read.
                        .mModType = CType(row(9), DBModType)
                        .mTZDTotalMin = CLng(Val(row(11).ToString()))
                        .UnPackTZDurationMin() 'then set the sub days and hours for DB row or label can be set

                    End With

                Next

                'Now see what needs to be saved to Perm DB
                If cnt > -1 Then

                    Dim oi As Integer
                    Dim os As DB_TZ_Record
                    For oi = 0 To cnt
                        os = oTZs(oi)
                        If os.mModType <> DBModType.Delete Then
                            Call Me.StoreTZ(os, True)
                        Else
                            ' For time zone 5 this builds the criteria "TZNo=5", which removes
                            ' only that zone from the permanent table.
                            sMsg = "TZNo=" & CStr(os.mTZ_No)
                            DeleteTableData(KWDBType.TZs, sMsg)

                        End If
                    Next

                End If

                ' Clearing comes after the loop, so a failure mid-loop leaves the staging rows for
                ' the next run.
                DeleteTableData(KWDBType.TZs_Mod, "") 'no criteria, clear all

            End If

        Catch ex As Exception
            oLogger.AddLogEntry("DBErr121: " & CStr(Err.Number) & ">" & Err.Description)
            Exit Try
        End Try

    End Sub
#End Region

#Region "Group Code"
    ''' <summary>
    ''' Returns Object: an array of groups with one spare Nothing slot, or Nothing after logging
    ''' DBErr122. Each group's key list comes from either the permanent or the staged list table.
    ''' </summary>
    Public Function BuildGrpListResetGrpTable()
        Dim sMsg As String
        Dim cnt As Integer = 0
        Dim oGrps() As DB_Group_Record
        Dim nTotalGrp As Integer
        Dim oDataTable As DataTable
        Try

            sMsg = "ModType<>" & CInt(DBModType.Delete)

            Dim oGrpDataTable As DataTable = LoadTable(KWDBType.GroupsBlend, sMsg, False)

            nTotalGrp = CInt(oGrpDataTable.Rows.Count)
            ReDim oGrps(nTotalGrp)
            Dim row As DataRow

            For Each row In oGrpDataTable.Rows
                oGrps(cnt) = New DB_Group_Record

                With oGrps(cnt)
                    .mGrpNo = CInt(row(0))
                    .mGrpName = CStr(row(1))
                    .mCRC = CInt(row(2))
                    .mChkSum = CInt(row(3))
                    ' Appending "" turns a null cell into "", so Val yields 0 and the release type
                    ' becomes value 0.
                    .mGrpRelType = CType(CInt(Val((row(6) & ""))), DB_Group_Record.GrpReleaseType)
                End With

                ' The mod-type column is looked up per table instead of hard-coded, because its
                ' position differs between layouts.
                Dim nModCol As Integer = modPublic.gf_GetModTypeColNumber(KWDBType.Groups)

                ' FromSystem rows take their key list from the permanent table, and any other
                ' non-deleted row takes the staged list. oDataTable is declared outside the loop
                ' and is not reset between groups.
                If row(nModCol) = DBModType.FromSystem Then
                    'pull latest info from PERM DB
                    sMsg = "GrpNo=" & row(0)
                    oDataTable = LoadTable(KWDBType.GrpKeyLists, sMsg)
                ElseIf row(nModCol) <> DBModType.Delete Then
                    sMsg = "GrpNo=" & row(0)
                    oDataTable = LoadTable(KWDBType.GrpKeyLists_Mod, sMsg)
                End If

                'now process group key list records
                Dim cntr As Integer = 0
                Dim rowx As DataRow

                ' Key numbers from column 0 fill mGrpKeyList from index 0 in the order LoadTable
                ' returns them.
                For Each rowx In oDataTable.Rows

                    With oGrps(cnt)
                        .mGrpKeyList(cntr) = CInt(rowx(0))
                        cntr += 1
                    End With

                Next

                cnt += 1
            Next

            ' The staged key lists were read above, before this call clears GrpKeyLists_Mod.
            ProcessGrpAfter()  'see if something needs to be saved to Perm Tables and certain tables cleared

            Return oGrps

        Catch ex As Exception
            oLogger.AddLogEntry("DBErr122: " & CStr(Err.Number) & ">" & Err.Description)
            Exit Try
        End Try

    End Function
    ''' <summary>
    ''' Flushes Groups_Mod together with the staged key lists that belong to it.
    ''' </summary>
    Private Sub ProcessGrpAfter()

        Dim sMsg As String
        Dim cnt As Integer = -1
        Try

            If cnnOpen() Then

                Dim oDataTable As DataTable = LoadTable(KWDBType.Groups_Mod, "", False)

                If oDataTable.Rows.Count = 0 Then
                    Exit Sub   'no action
                End If

                Dim nTotalGrp As Integer = CInt(oDataTable.Rows.Count)
                Dim oGrps(nTotalGrp) As DB_Group_Record

                Dim row As DataRow
                For Each row In oDataTable.Rows
                    cnt += 1
                    oGrps(cnt) = New DB_Group_Record

                    With oGrps(cnt)
                        .mGrpNo = CInt(row(0))
                        .mGrpName = CStr(row(1))
                        .mCRC = CInt(row(2))
                        .mChkSum = CInt(row(3))
                        ' Column 4 holds the mod type in the staging layout.
                        .mModType = CType(row(4), DBModType)
                        .mGrpRelType = CType(CInt(Val(row(6) & "")), DB_Group_Record.GrpReleaseType)

                        ' Deleted groups skip the key-list load, since only their number is needed
                        ' to remove them.
                        If .mModType <> DBModType.Delete Then

                            'get list
                            sMsg = "GrpNo=" & row(0)
                            ' The list must be read here, before GrpKeyLists_Mod is emptied at the
                            ' end.
                            Dim oKeyLst As DataTable = LoadTable(KWDBType.GrpKeyLists_Mod, sMsg, False)
                            Dim rowx As DataRow
                            Dim cntr As Integer = 0
                            For Each rowx In oKeyLst.Rows
                                .mGrpKeyList(cntr) = CInt(rowx(0))
                                cntr += 1
                            Next

                        End If
                    End With

                Next

                'Now see what needs to be saved to Perm DB
                If cnt > -1 Then

                    Dim os As DB_Group_Record
                    Dim i As Integer
                    For i = 0 To cnt
                        os = oGrps(i)
                        If os.mModType <> DBModType.Delete Then
                            Call Me.StoreGroup(os, True)
                        Else
                            sMsg = "GrpNo=" & CStr(os.mGrpNo)
                            ' A deleted group is removed from both the permanent group table and
                            ' its key-list table, so no orphaned list rows remain.
                            DeleteTableData(KWDBType.Groups, sMsg)  'PERM
                            sMsg = "GrpNo=" & CStr(os.mGrpNo)
                            DeleteTableData(KWDBType.GrpKeyLists, sMsg) 'PERM

                        End If
                    Next

                End If

                DeleteTableData(KWDBType.Groups_Mod, "") 'no criteria, clear all
                ' The key-list staging table is cleared last, because the loop above reads from
                ' it.
                DeleteTableData(KWDBType.GrpKeyLists_Mod, "") 'clear temp list table


            End If

        Catch ex As Exception
            oLogger.AddLogEntry("DBErr123: " & CStr(Err.Number) & ">" & Err.Description)
            Exit Try
        End Try

    End Sub
#End Region

#Region "Restriction Code"
    ''' <summary>
    ''' Builds one node per restriction user, each holding its restriction entries, then triggers
    ''' the restriction flush. On error it logs DBErr124 and returns Nothing.
    ''' </summary>
    Public Function BuildRestListResetRestTables() As Object

        Dim sMsg As String
        Dim cnt As Integer = 0
        Dim oRestNodes() As DB_RestNode_Record
        Dim nTotalNode As Integer
        Dim oRestN As DataTable
        Dim oRest As DataTable
        Try

            sMsg = "ModType<>" & CInt(DBModType.Delete)

            oRestN = LoadTable(KWDBType.RestNodesBlend, sMsg, False)

            nTotalNode = CInt(oRestN.Rows.Count)
            ReDim oRestNodes(nTotalNode)

            Dim row As DataRow
            For Each row In oRestN.Rows
                oRestNodes(cnt) = New DB_RestNode_Record

                With oRestNodes(cnt)
                    .mUserID = CInt(row(0))
                    .mCRC = CInt(row(1))
                    .mChkSum = CInt(row(2))
                End With

                ' This value is overwritten at the Restrictions lookup below, so it is recomputed
                ' for every node.
                Dim nModCol As Integer = modPublic.gf_GetModTypeColNumber(KWDBType.RestNodes)

                If row(nModCol) = DBModType.FromSystem Then
                    'pull latest info from PERM DB
                    sMsg = "RestUID=" & row(0) & " ORDER BY RestPosition"
                    oRest = LoadTable(KWDBType.Restrictions, sMsg, False)
                Else
                    sMsg = "RestUID=" & row(0)
                    oRest = LoadTable(KWDBType.Restrictions_Mod, sMsg, False)
                End If

                'now process restriction records
                Dim cntr As Integer = 0
                Dim rowx As DataRow

                ' Switches nModCol to the Restrictions layout before reading the restriction rows.
                nModCol = modPublic.gf_GetModTypeColNumber(KWDBType.Restrictions)

                For Each rowx In oRest.Rows

                    ' Delete rows are skipped without using a slot, so the list stays packed. For
                    ' example, rows Keep, Delete, Keep fill slots 0 and 1.
                    If rowx(nModCol) <> DBModType.Delete Then

                        With oRestNodes(cnt)

                            .mRest_List(cntr) = New DB_Restriction_Record
                            ' Column 1 is not read.
                            .mRest_List(cntr).mKey_Grp_No = CInt(rowx(0))
                            .mRest_List(cntr).mb1 = CBool(rowx(2))
                            .mRest_List(cntr).mb2 = CBool(rowx(3))
                            .mRest_List(cntr).mKeyFlag = CBool(rowx(4))
                            .mRest_List(cntr).mEnabledFlag = CBool(rowx(5))
                            .mRest_List(cntr).mTZ = CInt(rowx(6))
                            .mRest_List(cntr).mDOW = CInt(rowx(7))
                            .mRest_List(cntr).mRest_Position = CInt(rowx(8))
                            cntr += 1
                        End With

                    End If

                Next

                cnt += 1
            Next

            ' Called only after every node's restriction rows have been read, including those from
            ' Restrictions_Mod.
            ProcessRestAfter()  'see if something needs to be saved to Perm Tables and certain tables cleared

            Return oRestNodes

        Catch ex As Exception
            oLogger.AddLogEntry("DBErr124: " & CStr(Err.Number) & ">" & Err.Description)
            Exit Try
        End Try


    End Function
#End Region

End Class
