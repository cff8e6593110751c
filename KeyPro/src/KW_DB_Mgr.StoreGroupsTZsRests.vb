Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports KeyWorksRW
Partial Public Class KW_DB_Mgr
    ''' <summary>
    ''' Writes one group row, inserting or updating by GrpNo, and rebuilds its key list. Nothing
    ''' happens when cnnOpen does not return True.
    ''' </summary>
    Public Sub StoreGroup(ByVal GR As DB_Group_Record, ByVal SingleRecord As Boolean)
        Dim col_max, i, n As Integer
        Dim sql As String
        Dim oaddapter, keyaddapter As OleDbDataAdapter
        Dim GroupBld As OleDbCommandBuilder
        Dim KeybyGroupBld As OleDbCommandBuilder

        Dim ds, dsKeys As DataSet
        Dim GRRow, KeyRow As DataRow
        Dim kTable As DataTable


        Try
            If cnnOpen() = True Then 'Retur true if open
                'Get the grouop row
                i = GR.mGrpNo 'The group to retrieve
                sql = "SELECT * FROM Groups Where GrpNo=" & i
                oaddapter = New OleDbDataAdapter(sql, cnn)
                ds = New DataSet
                oaddapter.Fill(ds, "Groups")

                ' The command builder derives its commands from this SELECT, which needs the
                ' table's primary key in the result. Only Insert and Update are set, so no row is
                ' deleted through this adapter.
                GroupBld = New OleDbCommandBuilder(oaddapter)
                oaddapter.InsertCommand = GroupBld.GetInsertCommand()
                oaddapter.UpdateCommand = GroupBld.GetUpdateCommand()

                Dim MyGrpTable As DataTable = ds.Tables("Groups")

                If MyGrpTable.Rows.Count = 0 Then 'Group was not found
                    ' No row for this GrpNo means a new group. The field assignments below then
                    ' serve both the insert and the update.
                    GRRow = MyGrpTable.NewRow
                    MyGrpTable.Rows.Add(GRRow)
                Else
                    GRRow = MyGrpTable.Rows(0)  'The Record was found so now update it
                End If
                GRRow.Item("GrpNo") = GR.mGrpNo
                GRRow.Item("GrpName") = GR.mGrpName
                GRRow.Item("GrpCRC") = GR.mCRC
                GRRow.Item("GrpChkSum") = GR.mChkSum
                GRRow.Item("ModType") = DBModType.FromSystem
                GRRow.Item("Reserved2") = GR.mGrpRelType

                MyGrpTable = Nothing 'Release the pointer to the table

                ' The group row is written on its own before the key list is touched. The two
                ' updates are not in one transaction, so if the key list step fails, the new group
                ' row is already saved.
                oaddapter.Update(ds, "Groups")

                'Now we need to build to Grouplist table
                'The Keys may have changed so simple delete the Key list first
                'And then do a insert to ensure that the system matches
                'The Primary key is a combination of both the key and the GRoup number

                'Delete all keys associated with this group
                sql = "GrpNo=" & i
                ' The key list is cleared and rebuilt rather than compared, so stored positions
                ' always follow the current array order.
                DeleteTableData(KWDBType.GrpKeyLists, sql)

                'Add it back in its original order
                sql = "SELECT * FROM GroupKeyLists Where GrpNo=" & i
                ' This select is run to give the command builder and the table the GroupKeyLists
                ' schema for the inserts below.
                keyaddapter = New OleDbDataAdapter(sql, cnn)
                dsKeys = New DataSet
                keyaddapter.Fill(dsKeys, "GrpKeyLists")
                KeybyGroupBld = New OleDbCommandBuilder(keyaddapter)
                keyaddapter.InsertCommand = KeybyGroupBld.GetInsertCommand()
                kTable = dsKeys.Tables("GrpKeyLists")

                col_max = UBound(GR.mGrpKeyList)

                For n = 0 To col_max
                    'only add a row of there is a key here
                    If GR.mGrpKeyList(n) > 0 Then 'Empty key index need not be added.
                        KeyRow = kTable.NewRow
                        kTable.Rows.Add(KeyRow)
                        KeyRow.Item("GrpNo") = GR.mGrpNo
                        KeyRow.Item("KeyNo") = GR.mGrpKeyList(n)
                        ' GrpKeyPosition is the array index plus one, and skipped zero slots still
                        ' use up a position. So {5, 0, 7} is stored as key 5 at position 1 and key
                        ' 7 at position 3.
                        KeyRow.Item("GrpKeyPosition") = n + 1 '(First col in the DB must be 1 not zero
                        KeyRow.Item("ModType") = DBModType.FromSystem
                    End If
                Next
                kTable = Nothing 'Release the points to the table
                keyaddapter.Update(dsKeys, "GrpKeyLists")

            End If
        Catch ex As Exception
            ' Every failure is logged under this code and swallowed, so the caller gets no sign
            ' that the group was not stored.
            oLogger.AddLogEntry("DBErr111: " & Err.Number & ">" & Err.Description)
        End Try
    End Sub
    ''' <summary>
    ''' TR must be an array. Each element is assigned to a DB_TZ_Record, and Nothing entries are
    ''' skipped.
    ''' </summary>
    Public Sub StoreTZ(ByVal TR As Object) 'obj is a array of DBTZ records
        Dim i As Integer
        Dim Tz As DB_TZ_Record
        Dim sql As String
        Dim oaddapter As OleDbDataAdapter
        Dim TZBld As OleDbCommandBuilder

        Dim ds As DataSet
        Dim TZRow As DataRow

        Try
            If cnnOpen() = True Then 'Retur true if open
                sql = "SELECT * FROM TimeZones"
                oaddapter = New OleDbDataAdapter(sql, cnn)
                ds = New DataSet
                oaddapter.Fill(ds, "TZs")

                TZBld = New OleDbCommandBuilder(oaddapter)
                oaddapter.InsertCommand = TZBld.GetInsertCommand()
                oaddapter.UpdateCommand = TZBld.GetUpdateCommand()

                Dim MyTZTable As DataTable = ds.Tables("TZs")

                ' Every non-Nothing entry is added as a new row. Existing TimeZones rows are
                ' neither cleared nor matched by TZNo, so this adapter only ever inserts.
                For i = 0 To UBound(TR)
                    Tz = TR(i)
                    If Tz Is Nothing = False Then
                        TZRow = MyTZTable.NewRow
                        MyTZTable.Rows.Add(TZRow)
                        TZRow.Item("TZNo") = Tz.mTZ_No
                        TZRow.Item("TZName") = Tz.mTZName
                        TZRow.Item("StartHr") = Tz.mStartHr
                        TZRow.Item("EndHr") = Tz.mEndHr
                        TZRow.Item("StartMin") = Tz.mStartMin
                        TZRow.Item("EndMin") = Tz.mEndMin
                        TZRow.Item("TypeTimeDuration") = Tz.mTypeTimeDuration
                        TZRow.Item("TZCRC") = Tz.mCRC
                        TZRow.Item("TZChkSum") = Tz.mChkSum
                        TZRow.Item("ModType") = DBModType.FromSystem
                        ' PackTZDuarationMin must run before mTZDTotalMin is read, or Reserved2
                        ' gets whatever total the record held before.
                        Tz.PackTZDuarationMin()  'Make sure to save this field for sorts.
                        TZRow.Item("Reserved2") = Tz.mTZDTotalMin
                    End If
                Next
                MyTZTable = Nothing 'Release the reference to the table without killing it
                oaddapter.Update(ds, "TZs")
            End If
        Catch ex As Exception
            oLogger.AddLogEntry("DBErr112: " & Err.Number & ">" & Err.Description)
        End Try
    End Sub
    ''' <summary>
    ''' Upserts one time zone keyed by TZNo. The first matching row is updated, otherwise a new one
    ''' is inserted.
    ''' </summary>
    Public Sub StoreTZ(ByVal TR As DB_TZ_Record, ByVal SingleRecord As Boolean)
        Dim sql As String
        Dim oaddapter As OleDbDataAdapter
        Dim TZBld As OleDbCommandBuilder

        Dim ds As DataSet
        Dim TZRow As DataRow

        Try
            If cnnOpen() = True Then 'Retur true if open
                sql = "SELECT * FROM TimeZones WHERE TZNo=" & TR.mTZ_No
                oaddapter = New OleDbDataAdapter(sql, cnn)
                ds = New DataSet
                oaddapter.Fill(ds, "TZs")

                TZBld = New OleDbCommandBuilder(oaddapter)
                oaddapter.InsertCommand = TZBld.GetInsertCommand()
                oaddapter.UpdateCommand = TZBld.GetUpdateCommand()

                Dim MyTZTable As DataTable = ds.Tables("TZs")
                Dim Tz As DB_TZ_Record = TR

                If MyTZTable.Rows.Count = 0 Then
                    TZRow = MyTZTable.NewRow
                    MyTZTable.Rows.Add(TZRow)
                Else
                    TZRow = MyTZTable.Rows(0)  'The Record was found In The DB so Update it
                End If

                TZRow.Item("TZNo") = Tz.mTZ_No
                TZRow.Item("TZName") = Tz.mTZName
                TZRow.Item("StartHr") = Tz.mStartHr
                TZRow.Item("EndHr") = Tz.mEndHr
                TZRow.Item("StartMin") = Tz.mStartMin
                TZRow.Item("EndMin") = Tz.mEndMin
                TZRow.Item("TypeTimeDuration") = Tz.mTypeTimeDuration
                TZRow.Item("TZCRC") = Tz.mCRC
                TZRow.Item("TZChkSum") = Tz.mChkSum
                ' Same ordering rule: pack first, then read mTZDTotalMin.
                Tz.PackTZDuarationMin()  'Make sure to save this field for sorts.
                TZRow.Item("Reserved2") = Tz.mTZDTotalMin
                TZRow.Item("ModType") = DBModType.FromSystem
                MyTZTable = Nothing 'Release the reference to the table without killing it
                oaddapter.Update(ds, "TZs")
            End If
        Catch ex As Exception
            oLogger.AddLogEntry("DBErr113: " & Err.Number & ">" & Err.Description)
        End Try
    End Sub
    ''' <summary>
    ''' By the code, RR must be an array of DB_RestNode_Record. Nothing entries are skipped.
    ''' </summary>
    Public Sub StoreRestriction(ByVal RR As Object) 'obj is a array of DBTZ records
        Dim i, x As Integer
        Dim Rest_N As DB_RestNode_Record
        Dim sql As String
        Dim leoSchema As OleDbDataAdapter
        Dim RestNodesBld, RestrictionBld As OleDbCommandBuilder
        Dim ds As DataSet
        Dim NRow, RSL As DataRow
        Dim R As DB_Restriction_Record

        Try
            If cnnOpen() = True Then 'Return true if open
                'first, load the resriction nodes table in the dataset with all current records.
                sql = "SELECT * FROM RestNodes"
                leoSchema = New OleDbDataAdapter(sql, cnn)
                ds = New DataSet
                leoSchema.Fill(ds, "RestNodes")
                'Now add restriction records to the dataset, by loading it with a select on restriction.
                'We need to change the SQL and refill the ds only
                sql = "SELECT * FROM Restrictions"
                Dim RestsAddapter As OleDbDataAdapter = New OleDbDataAdapter(sql, cnn)
                RestsAddapter.Fill(ds, "Rests")

                RestNodesBld = New OleDbCommandBuilder(leoSchema)
                leoSchema.InsertCommand = RestNodesBld.GetInsertCommand()

                RestrictionBld = New OleDbCommandBuilder(RestsAddapter)
                RestsAddapter.InsertCommand = RestrictionBld.GetInsertCommand()

                ' Rows are only ever added here. Both tables are loaded whole just to give the
                ' adapters their schema, and no existing row is changed or removed.
                For i = 0 To UBound(RR)
                    Rest_N = RR(i)
                    If Rest_N Is Nothing = False Then
                        NRow = ds.Tables("RestNodes").NewRow
                        ds.Tables("RestNodes").Rows.Add(NRow)
                        NRow.Item("UID") = Rest_N.mUserID
                        NRow.Item("RestCRC") = Rest_N.mCRC
                        NRow.Item("RestchkSum") = Rest_N.mChkSum
                        NRow.Item("Modtype") = DBModType.FromSystem
                        For x = 0 To UBound(Rest_N.mRest_List) - 1 'Only store restricted records!
                            R = Rest_N.mRest_List(x)
                            If R.mKey_Grp_No = 0 Then GoTo Skip_II
                            RSL = ds.Tables("Rests").NewRow
                            ds.Tables("Rests").Rows.Add(RSL)
                            RSL.Item("KeyGrpNo") = R.mKey_Grp_No
                            RSL.Item("RestUID") = Rest_N.mUserID
                            RSL.Item("b1") = R.mb1
                            RSL.Item("b2") = R.mb2
                            RSL.Item("KeyFlag") = R.mKeyFlag
                            RSL.Item("EnabledFlag") = R.mEnabledFlag
                            RSL.Item("TZNo") = R.mTZ
                            RSL.Item("DOW") = R.mDOW
                            ' Unlike group key lists, RestPosition keeps the 0-based index, and
                            ' entries with group 0 leave gaps. Groups {3, 0, 8} are stored at
                            ' positions 0 and 2.
                            RSL.Item("RestPosition") = x '0 based array
                            RSL.Item("ModType") = DBModType.FromSystem
Skip_II:
                        Next x
                    End If
                Next i
                'We need to update both at the same time!
                leoSchema.Update(ds, "RestNodes")
                ' Nodes were already written in a separate update. If this insert fails, those
                ' node rows stay in the table.
                RestsAddapter.Update(ds, "Rests")
            End If
        Catch ex As Exception
            oLogger.AddLogEntry("DBErr114: " & Err.Number & ">" & Err.Description)
        End Try
    End Sub
    ''' <summary>
    ''' Upserts the user's node row, then replaces the user's whole restriction set by deleting by
    ''' RestUID and inserting each entry with a non-zero group. An empty list leaves the node with
    ''' no restrictions.
    ''' </summary>
    Public Sub StoreRestriction(ByVal RR As DB_RestNode_Record, ByVal SingleFlag As Boolean)
        Dim sql As String
        Dim leoSchema As OleDbDataAdapter
        Dim RestrictionBld As OleDbCommandBuilder
        Dim RestNodesBld As OleDbCommandBuilder

        Dim ds As DataSet
        Dim RestNodeRow As DataRow
        Dim R As DB_Restriction_Record

        Dim RDS As DataSet
        Dim RNRow As DataRow
        Dim RestrictionAD As OleDbDataAdapter

        Try
            If cnnOpen() = True Then 'Retur true if open
                'first, load the resriction node for this user in the dataset.

                Dim ID As Integer = RR.mUserID

                sql = "SELECT * FROM RestNodes Where UID=" & ID

                leoSchema = New OleDbDataAdapter(sql, cnn)
                ds = New DataSet
                leoSchema.Fill(ds, "RestNodes")

                RestNodesBld = New OleDbCommandBuilder(leoSchema)
                leoSchema.InsertCommand = RestNodesBld.GetInsertCommand()
                leoSchema.UpdateCommand = RestNodesBld.GetUpdateCommand()

                Dim MyRestNodeTable As DataTable = ds.Tables("RestNodes")
                If MyRestNodeTable.Rows.Count = 0 Then 'The node was not found
                    RestNodeRow = MyRestNodeTable.NewRow
                    MyRestNodeTable.Rows.Add(RestNodeRow)
                Else
                    RestNodeRow = MyRestNodeTable.Rows(0)  'The Record was found In The DB so Update it
                End If

                RestNodeRow.Item("UID") = RR.mUserID
                RestNodeRow.Item("RestCRC") = RR.mCRC
                RestNodeRow.Item("RestchkSum") = RR.mChkSum
                RestNodeRow.Item("ModType") = DBModType.FromSystem
                MyRestNodeTable = Nothing 'Release the reference to table
                leoSchema.Update(ds, "RestNodes")

                'Need to delete old Restrcitions for this UID and then add only the ones with a non-zero in them.

                Dim Rest_Post As Integer
                Dim RestList As String = "RestUID=" & ID
                ' Deleting first keeps old restrictions from surviving when a user's list no
                ' longer holds that group.
                DeleteTableData(KWDBType.Restrictions, RestList)

                sql = "SELECT * FROM Restrictions Where RestUID=" & ID
                RDS = New DataSet
                RestrictionAD = New OleDbDataAdapter(sql, cnn)
                RestrictionAD.Fill(RDS, "Rests")

                RestrictionBld = New OleDbCommandBuilder(RestrictionAD)
                RestrictionAD.InsertCommand = RestrictionBld.GetInsertCommand()
                Dim MyRestTable As DataTable = RDS.Tables("Rests")

                'Finally do a single insert to rebuild the rest list
                'Only need to store Restricted records
                For Rest_Post = 0 To UBound(RR.mRest_List) - 1
                    R = RR.mRest_List(Rest_Post)
                    If R.mKey_Grp_No = 0 Then GoTo skip_KK
                    RNRow = MyRestTable.NewRow
                    MyRestTable.Rows.Add(RNRow)
                    RNRow.Item("KeyGrpNo") = R.mKey_Grp_No
                    RNRow.Item("RestUID") = ID
                    RNRow.Item("b1") = R.mb1
                    RNRow.Item("b2") = R.mb2
                    RNRow.Item("KeyFlag") = R.mKeyFlag
                    RNRow.Item("EnabledFlag") = R.mEnabledFlag
                    RNRow.Item("TZNo") = R.mTZ
                    RNRow.Item("DOW") = R.mDOW
                    ' Same 0-based, gap-keeping numbering as the bulk StoreRestriction.
                    RNRow.Item("RestPosition") = Rest_Post '0 based array 
                    RNRow.Item("ModType") = DBModType.FromSystem
skip_KK:
                Next
                MyRestTable = Nothing 'Release the reference to the table
                RestrictionAD.Update(RDS, "Rests")
            End If
        Catch ex As Exception
            oLogger.AddLogEntry("DBErr115: " & Err.Number & ">" & Err.Description)
        End Try
    End Sub


#Region "Load System Memory"

    Public Function BuildUserListResetUserTable() As Object
        'Not included in the table are the ones with ModType 2 this is a deleted user
        Try
            Dim Pntr As Integer = 0
            Dim rec_max As Integer
            Dim sql As String = "ModType<>" & DBModType.Delete
            Dim Ur As DataRow
            Dim myTZTable As DataTable
            myTZTable = LoadTable(KWDBType.UsersBlend, sql, False)
            rec_max = myTZTable.Rows.Count
            ' Dim with rec_max gives rec_max + 1 slots, so the last element is always Nothing and
            ' callers must skip it. For 3 rows the array has indices 0 to 3.
            Dim User_RA(rec_max) As DB_User_Record
            For Each Ur In myTZTable.Rows
                User_RA(Pntr) = New DB_User_Record
                With User_RA(Pntr)
                    ' Columns are read by ordinal, so the UsersBlend column order must match these
                    ' indices. Columns 28 and 30 are not read here.
                    .mUserID = Ur.Item(0)
                    .mUserFName = Ur.Item(1)
                    .mUserLName = Ur.Item(2)
                    .mUserPIN = Ur.Item(3)
                    .mUserAccessLevel = Ur.Item(4)
                    .mRestKeyFlag = Ur.Item(5)
                    .mSingleKeyAccFlag = Ur.Item(6)
                    .mCardAccessFlag = Ur.Item(7)
                    .mBiometricAccessFlag = Ur.Item(8)
                    .mEmerRelFlag = Ur.Item(9)
                    .mOneTimeAccFlag = Ur.Item(10)
                    .mInstantKeyRel = Ur.Item(11)
                    .mBiometricModFlag = Ur.Item(12)
                    .mReservedBitFlag = Ur.Item(13)
                    .mUserCardData(0) = Ur.Item(14)
                    .mUserCardData(1) = Ur.Item(15)
                    .mUserCardData(2) = Ur.Item(16)
                    .mUserCardData(3) = Ur.Item(17)
                    .mUserCardData(4) = Ur.Item(18)
                    .mUserCardData(5) = Ur.Item(19)
                    .mUserCardData(6) = Ur.Item(20)
                    .mUserCardData(7) = Ur.Item(21)
                    .mUserCardData(8) = Ur.Item(22)
                    .mUserStartDate = Ur.Item(23)
                    .mUserEndDate = Ur.Item(24)
                    .mDeptID = Ur.Item(25)
                    .mCRC = Ur.Item(26)
                    .mChkSum = Ur.Item(27)
                    .mBiometric_PC_AccessFlag = Ur.Item(29)
                    ' Val on the string form turns a null column into 0 instead of throwing.
                    .mPackedData = Val(Ur.Item(31).ToString)
                    .UnpackLongData() 'Must call this to populate the array with stuff. 
                End With
                Pntr += 1
            Next
            ' The queued changes are applied after the user list above has already been read from
            ' the table.
            ProcessUserAfter()
            Return User_RA
        Catch ex As Exception
            ' After logging, the function falls through and returns Nothing, so callers must cope
            ' with a missing array.
            oLogger.AddLogEntry("DBErr116: " & Err.Number & ">" & Err.Description)
        End Try
    End Function
    Private Sub ProcessUserAfter()
        ' Starts at -1 and is incremented before each use, so after the loop it holds the last
        ' filled index.
        Dim Pntr As Integer = -1
        Try
            If cnnOpen() = True Then 'Return true if open
                Dim Aftertable As DataTable = LoadTable(KWDBType.Users_Mod, "", False)
                If Aftertable.Rows.Count = 0 Then
                    Exit Sub
                End If

                Dim rec_max As Integer = Aftertable.Rows.Count
                ' One slot more than the row count. The trailing slot is never processed because
                ' the loop below stops at Pntr.
                Dim ModUser_RA(rec_max) As DB_User_Record
                Dim ModUserRow As DataRow

                For Each ModUserRow In Aftertable.Rows
                    Pntr += 1
                    ModUser_RA(Pntr) = New DB_User_Record
                    With ModUser_RA(Pntr)
                        .mUserID = ModUserRow.Item(0)
                        .mUserFName = ModUserRow.Item(1)
                        .mUserLName = ModUserRow.Item(2)
                        .mUserPIN = ModUserRow.Item(3)
                        .mUserAccessLevel = ModUserRow.Item(4)
                        .mRestKeyFlag = ModUserRow.Item(5)
                        .mSingleKeyAccFlag = ModUserRow.Item(6)
                        .mCardAccessFlag = ModUserRow.Item(7)
                        .mBiometricAccessFlag = ModUserRow.Item(8)
                        .mEmerRelFlag = ModUserRow.Item(9)
                        .mOneTimeAccFlag = ModUserRow.Item(10)
                        .mInstantKeyRel = ModUserRow.Item(11)
                        .mBiometricModFlag = ModUserRow.Item(12)
                        .mReservedBitFlag = ModUserRow.Item(13)
                        .mUserCardData(0) = ModUserRow.Item(14)
                        .mUserCardData(1) = ModUserRow.Item(15)
                        .mUserCardData(2) = ModUserRow.Item(16)
                        .mUserCardData(3) = ModUserRow.Item(17)
                        .mUserCardData(4) = ModUserRow.Item(18)
                        .mUserCardData(5) = ModUserRow.Item(19)
                        .mUserCardData(6) = ModUserRow.Item(20)
                        .mUserCardData(7) = ModUserRow.Item(21)
                        .mUserCardData(8) = ModUserRow.Item(22)
                        .mUserStartDate = ModUserRow.Item(23)
                        .mUserEndDate = ModUserRow.Item(24)
                        .mDeptID = ModUserRow.Item(25)
                        .mCRC = ModUserRow.Item(26)
                        .mChkSum = ModUserRow.Item(27)
                        .mBiometric_PC_AccessFlag = ModUserRow.Item(29)
                        .mModType = ModUserRow.Item(28)
                        .mPackedData = Val(ModUserRow.Item(31).ToString)
                        .UnpackLongData() 'Must call this to populate the array with stuff. 
                    End With
                Next ModUserRow
                Dim cnt As Integer
                If Pntr > -1 Then 'Process the change table on record by record basis.
                    'We may need to add/modify a record
                    For cnt = 0 To Pntr
                        With ModUser_RA(cnt)
                            If .mModType <> KeyPro.KW_DB_Mgr.DBModType.Delete Then
                                StoreUser(ModUser_RA(cnt), True) 'Store the record in thr user table
                            Else
                                ' A queued delete removes only the Users row for this UserID. No
                                ' restriction or node rows are deleted here.
                                Dim where As String = "UserID=" & .mUserID
                                DeleteTableData(KWDBType.Users, where)
                            End If
                        End With
                    Next
                End If
                ' This is reached only when every queued change was applied without an exception.
                ' Otherwise the queue stays and is read again on the next load, including changes
                ' already applied.
                DeleteTableData(KWDBType.Users_Mod, "") 'Now clean out the mod table.
            End If
        Catch ex As Exception
            oLogger.AddLogEntry("DBErr117: " & Err.Number & ">" & Err.Description)
        End Try
    End Sub
#End Region
End Class
