' Copies user, key, group, time-zone and restriction records from in-memory record objects into
' database tables through OleDb data adapters. Apart from RestMarkasDelete, each method follows
' one pattern: return at once when cnnOpen is False, fill a DataSet from a SELECT, let an
' OleDbCommandBuilder generate the insert command (and the update command where an existing row
' may be edited), add or edit DataRows, then push them with Update. The overloads taking an array
' only insert new rows, while the single-record overloads look up the row by its ID and edit it or
' add one. TZModifyRecord and RestModifyRecord write into the _Mod tables and then call
' MarkMainAsChanged, and the restriction methods clear a user's Restrictions_Mod rows through
' DeleteTableData before new ones are written. Failures inside a Try block are only logged with a
' numbered DBErr code, so callers get neither an exception nor a result.
Partial Public Class KW_DB_Mgr


#Region "Store Record Information"

    ''' <summary>
    ''' Copies every Restrictions row of one user into Restrictions_Mod as new rows. Source columns
    ''' are read by position (0 KeyGrpNo through 9 ModType), so this depends on the column order of
    ''' Restrictions. Only an insert command is built, so rows already in Restrictions_Mod are left
    ''' as they are.
    ''' </summary>
    Private Sub StoreRestrictionMod(ByVal iUID As Integer)
        Dim dr As DataRow, i As Integer, sSQL As String, drNew As DataRow
        Dim TR As DB_Restriction_Record, cRestrictions As Collection, dt As DataTable
        Dim oOLEDB_cb As OleDb.OleDbCommandBuilder, dataAdapter As OleDb.OleDbDataAdapter, ds As DataSet

        Try
            If Me.cnnOpen = False Then Exit Sub

            ' LoadTable receives only the condition text, for example RestUID=42, not a full
            ' query.
            sSQL = "RestUID=" & iUID

            dt = Me.LoadTable(KWDBType.Restrictions, sSQL, False)
            With dt
                cRestrictions = New Collection
                For Each dr In .Rows
                    TR = New DB_Restriction_Record

                    TR.mKey_Grp_No = dr.Item(0) 'KeyGrpNo
                    TR.mRestUID = dr.Item(1)
                    TR.mb1 = dr.Item(2)
                    TR.mb2 = dr.Item(3)
                    TR.mKeyFlag = dr.Item(4)
                    TR.mEnabledFlag = dr.Item(5)
                    TR.mTZ = dr.Item(6)
                    TR.mDOW = dr.Item(7)
                    TR.mRest_Position = dr.Item(8)

                    ' Any mod type other than Delete is written as 3, and a Delete row keeps the
                    ' Delete value, so after the copy only those two values appear in ModType.
                    If dr.Item(9) <> DBModType.Delete Then
                        TR.mModType = 3
                    Else
                        TR.mModType = dr.Item(9)
                    End If

                    cRestrictions.Add(TR)
                Next
            End With

            ' The whole table is filled so the command builder can derive its INSERT from this
            ' SELECT; Update later sends only the rows added below, not the loaded ones.
            sSQL = "SELECT * FROM Restrictions_Mod"
            ds = New DataSet
            dataAdapter = New OleDb.OleDbDataAdapter(sSQL, Me.cnn)
            dataAdapter.Fill(ds, "Rests")

            oOLEDB_cb = New OleDb.OleDbCommandBuilder(dataAdapter)
            dataAdapter.InsertCommand = oOLEDB_cb.GetInsertCommand

            For i = 1 To cRestrictions.Count()
                TR = cRestrictions.Item(i)

                dt = ds.Tables("Rests")

                drNew = ds.Tables("Rests").NewRow

                ds.Tables("Rests").Rows.Add(drNew)

                With drNew
                    .Item("KeyGrpNo") = TR.mKey_Grp_No
                    .Item("RestUID") = TR.mRestUID
                    .Item("b1") = TR.mb1
                    .Item("b2") = TR.mb2
                    .Item("KeyFlag") = TR.mKeyFlag
                    .Item("EnabledFlag") = TR.mEnabledFlag
                    .Item("TZNo") = TR.mTZ
                    .Item("DOW") = TR.mDOW

                    .Item("RestPosition") = TR.mRest_Position

                    .Item("ModType") = TR.mModType
                End With

                dt = Nothing
            Next
            ' One Update call sends every added row; if it throws, the error is logged as
            ' DBErr114x and the remaining rows are not stored.
            dataAdapter.Update(ds, "Rests")

        Catch ex As Exception
            oLogger.AddLogEntry("DBErr114x: " & Err.Number & ">" & Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts or updates the TimeZones_Mod row whose TZNo is TR.mTZ_No, stamps it with DBAction as
    ''' ModType, and then calls MarkMainAsChanged for KWDBType.TZs with the same number.
    ''' </summary>
    Public Sub TZModifyRecord(ByVal TR As DB_TZ_Record, ByVal DBAction As KW_DB_Mgr.DBModType)
        Dim sSQL As String, drNew As DataRow
        Dim oOLEDB_cb As OleDb.OleDbCommandBuilder, dataAdapter As OleDb.OleDbDataAdapter, ds As DataSet
        Dim ID As Integer

        Try
            If Me.cnnOpen = False Then Exit Sub

            ID = TR.mTZ_No

            sSQL = "SELECT * FROM TimeZones_Mod Where TZNo=" & ID

            dataAdapter = New OleDb.OleDbDataAdapter(sSQL, Me.cnn)
            ds = New DataSet
            dataAdapter.Fill(ds, "TimeZones")
            oOLEDB_cb = New OleDb.OleDbCommandBuilder(dataAdapter)
            dataAdapter.InsertCommand = oOLEDB_cb.GetInsertCommand
            ' The update command is needed because the row may already exist; OleDbCommandBuilder
            ' can only generate it when the SELECT returns a primary key or unique column,
            ' otherwise GetUpdateCommand throws and the catch logs DBErr14.
            dataAdapter.UpdateCommand = oOLEDB_cb.GetUpdateCommand

            With ds.Tables("TimeZones")
                ' When several rows share the TZNo, only the first one is edited.
                If .Rows.Count = 0 Then
                    ' a row does not exist yet so create a new one...
                    drNew = .NewRow
                    ' add the new row to the table
                    .Rows.Add(drNew)
                Else
                    ' If a row already exists
                    drNew = .Rows.Item(0)
                End If

                drNew("TZNo") = TR.mTZ_No
                drNew("TZName") = TR.mTZName
                drNew("StartHr") = TR.mStartHr
                drNew("EndHr") = TR.mEndHr
                drNew("StartMin") = TR.mStartMin
                drNew("EndMin") = TR.mEndMin
                drNew("TypeTimeDuration") = TR.mTypeTimeDuration

                drNew("TZCRC") = TR.mCRC
                drNew("TZChkSum") = TR.mChkSum

                drNew("ModType") = DBAction
                ' The pack call runs before Reserved2 is read, so Reserved2 holds mTZDTotalMin as
                ' that call leaves it.
                TR.PackTZDuarationMin()
                drNew("Reserved2") = TR.mTZDTotalMin

            End With

            dataAdapter.Update(ds, "TimeZones")

            ' Reached only after Update returns without error, so a failed save does not call
            ' MarkMainAsChanged.
            Me.MarkMainAsChanged(KWDBType.TZs, ID)

        Catch ex As Exception
            oLogger.AddLogEntry("DBErr14: " & Err.Number & ">" & Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Saves a user's restriction set in two stages: inserts or updates the RestNodes_Mod header
    ''' row for ReR.mUserID, then replaces the user's Restrictions_Mod rows with the entries of
    ''' ReR.mRest_List. MarkMainAsChanged for RestNodes runs last.
    ''' </summary>
    Public Sub RestModifyRecord(ByVal ReR As DB_RestNode_Record, ByVal DBAction As KW_DB_Mgr.DBModType)
        Dim sSQL As String, drNew As DataRow
        Dim oOLEDB_cb As OleDb.OleDbCommandBuilder, dataAdapter As OleDb.OleDbDataAdapter, ds As DataSet
        Dim ID As Integer
        Dim i As Integer
        Dim oOLEDB_cb2 As OleDb.OleDbCommandBuilder, dataAdapter2 As OleDb.OleDbDataAdapter, ds2 As DataSet


        Try
            If Me.cnnOpen = False Then Exit Sub

            ID = ReR.mUserID

            ' The same ID keys both tables, as UID in RestNodes_Mod and as RestUID in
            ' Restrictions_Mod.
            sSQL = "SELECT * FROM RestNodes_Mod Where UID=" & ID

            dataAdapter = New OleDb.OleDbDataAdapter(sSQL, Me.cnn)
            ds = New DataSet
            dataAdapter.Fill(ds, "RestNodes")
            oOLEDB_cb = New OleDb.OleDbCommandBuilder(dataAdapter)
            dataAdapter.InsertCommand = oOLEDB_cb.GetInsertCommand
            dataAdapter.UpdateCommand = oOLEDB_cb.GetUpdateCommand

            With ds.Tables("RestNodes")
                If .Rows.Count = 0 Then
                    ' a row does not exist yet so create a new one...
                    drNew = .NewRow
                    ' add the new row to the table
                    .Rows.Add(drNew)
                Else
                    ' If a row already exists
                    drNew = .Rows.Item(0)
                End If

                ' fill with the data about the user
                drNew("UID") = ReR.mUserID
                drNew("RestCRC") = ReR.mCRC
                drNew("RestchkSum") = ReR.mChkSum

                drNew("ModType") = DBAction

            End With

            ' The header is stored before the old detail rows are deleted; if a later step throws,
            ' the header stays saved while the detail rows may already be removed.
            dataAdapter.Update(ds, "RestNodes")

            ' The user's earlier pending rows are deleted first so the inserts below replace the
            ' list instead of adding to it.
            sSQL = "RestUID=" & ID
            Me.DeleteTableData(KWDBType.Restrictions_Mod, sSQL)


            ' After the delete this query normally returns no rows; it gives the command builder
            ' the table schema and the INSERT command.
            sSQL = "SELECT * FROM Restrictions_Mod Where RestUID=" & ID

            dataAdapter2 = New OleDb.OleDbDataAdapter(sSQL, Me.cnn)
            ds2 = New DataSet
            dataAdapter2.Fill(ds2, "Rests")
            oOLEDB_cb2 = New OleDb.OleDbCommandBuilder(dataAdapter2)
            dataAdapter2.InsertCommand = oOLEDB_cb2.GetInsertCommand

            With ds2.Tables("Rests")
                ' The loop ends at UBound minus one, so the array's last element is never written,
                ' and it stops at the first entry whose KeyGrpNo is 0. Example: entries with
                ' KeyGrpNo 4, 9, 0, 6 write two rows, positions 1 and 2, and the 6 is never
                ' reached.
                For i = 0 To UBound(ReR.mRest_List) - 1
                    If ReR.mRest_List(i).mKey_Grp_No = 0 Then Exit For

                    drNew = .NewRow
                    .Rows.Add(drNew)

                    drNew("KeyGrpNo") = ReR.mRest_List(i).mKey_Grp_No
                    drNew("RestUID") = ID
                    drNew("b1") = ReR.mRest_List(i).mb1
                    drNew("b2") = ReR.mRest_List(i).mb2
                    drNew("KeyFlag") = ReR.mRest_List(i).mKeyFlag
                    drNew("EnabledFlag") = ReR.mRest_List(i).mEnabledFlag
                    drNew("TZNo") = ReR.mRest_List(i).mTZ
                    drNew("DOW") = ReR.mRest_List(i).mDOW

                    ' RestPosition is the loop index plus one, so it is 1-based and ignores the
                    ' entry's own mRest_Position.
                    drNew("RestPosition") = i + 1
                    ' An entry whose own mModType is 2 keeps 2; every other entry takes DBAction.
                    ' With DBAction = Delete, an entry at 2 is stored as 2 and one at 1 is stored
                    ' as Delete.
                    If ReR.mRest_List(i).mModType <> 2 Then
                        drNew("ModType") = DBAction
                    Else

                        drNew("ModType") = ReR.mRest_List(i).mModType
                    End If
                Next i
            End With
            dataAdapter2.Update(ds2, "Rests")

            Me.MarkMainAsChanged(KWDBType.RestNodes, ID)

        Catch ex As Exception
            oLogger.AddLogEntry("DBErr15: " & Err.Number & ">" & Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Acts only when ExitRecord returns True for a Restrictions record of iUID, otherwise does
    ''' nothing. It flags RestNodes for the user as changed, clears the user's Restrictions_Mod rows
    ''' and then calls ProcessRestDeleteMainToMod. There is no Try block, so exceptions from these
    ''' calls reach the caller.
    ''' </summary>
    Public Sub RestMarkasDelete(ByVal iUID As Integer)
        Dim fldNames As String

        If Me.ExitRecord(KWDBType.Restrictions, iUID) Then

            MarkMainAsChanged(KWDBType.RestNodes, iUID)

            fldNames = "RestUID=" & iUID
            ' Clearing comes first, so the user's Restrictions_Mod rows are gone when
            ' ProcessRestDeleteMainToMod runs.
            DeleteTableData(KWDBType.Restrictions_Mod, fldNames)
            Me.ProcessRestDeleteMainToMod(iUID)
        End If

    End Sub

    ''' <summary>
    ''' UR is late-bound and must be an array, since UBound is taken from it, whose elements are
    ''' DB_User_Record or Nothing. Each non-Nothing element becomes a new Users row with ModType
    ''' FromSystem and Nothing slots are skipped. Only an insert command exists, so existing Users
    ''' rows are not changed.
    ''' </summary>
    Public Sub StoreUser(ByVal UR As Object)
        ' The purpose of this function is to store the User information
        ' inside an array parameter passed thru to a table in the database.
        Dim i As Integer, drNew As DataRow, sSQL As String
        Dim uRec As DB_User_Record
        Dim oOLEDB_cb As OleDb.OleDbCommandBuilder, dataAdapter As OleDb.OleDbDataAdapter, ds As DataSet

        Try
            If Me.cnnOpen = False Then Exit Sub

            ' The whole Users table is filled so the command builder can derive the INSERT; only
            ' added rows are sent.
            sSQL = "SELECT * FROM Users"
            dataAdapter = New OleDb.OleDbDataAdapter(sSQL, Me.cnn)
            ds = New DataSet
            dataAdapter.Fill(ds, "Users")
            oOLEDB_cb = New OleDb.OleDbCommandBuilder(dataAdapter)
            dataAdapter.InsertCommand = oOLEDB_cb.GetInsertCommand

            i = 0
            With ds.Tables("Users")
                ' Both bounds are inclusive: an array with UBound 9 gives ten passes, indices 0 to
                ' 9.
                For i = 0 To UBound(UR)
                    uRec = UR(i)

                    If Not uRec Is Nothing Then
                        drNew = .NewRow
                        .Rows.Add(drNew)
                        drNew("UserID") = uRec.mUserID
                        drNew("UserFName") = uRec.mUserFName
                        ' In VB a Nothing string also equals "", so an empty or missing last name
                        ' is stored as a single space.
                        If uRec.mUserLName <> "" Then
                            drNew("UserLName") = uRec.mUserLName
                        Else
                            drNew("UserLName") = " "
                        End If
                        drNew("UserPIN") = uRec.mUserPIN
                        drNew("UserAccessLevel") = uRec.mUserAccessLevel
                        drNew("RestKeyFlag") = uRec.mRestKeyFlag
                        drNew("SingleKeyAccFlag") = uRec.mSingleKeyAccFlag
                        drNew("CardAccessFlag") = uRec.mCardAccessFlag
                        drNew("BiometricAccessFlag") = uRec.mBiometricAccessFlag
                        drNew("EmerRelFlag") = uRec.mEmerRelFlag
                        drNew("OneTimeAccFlag") = uRec.mOneTimeAccFlag
                        drNew("InstantRelFlag") = uRec.mInstantKeyRel
                        drNew("BiometricModFlag") = uRec.mBiometricModFlag
                        drNew("ReservedBitFlag") = uRec.mReservedBitFlag

                        ' mUserCardData needs at least nine elements (0 to 8); a shorter array
                        ' throws here, and since Update has not run yet, no user from this call is
                        ' saved.
                        drNew("UserCardData1") = uRec.mUserCardData(0)
                        drNew("UserCardData2") = uRec.mUserCardData(1)
                        drNew("UserCardData3") = uRec.mUserCardData(2)
                        drNew("UserCardData4") = uRec.mUserCardData(3)
                        drNew("UserCardData5") = uRec.mUserCardData(4)
                        drNew("UserCardData6") = uRec.mUserCardData(5)
                        drNew("UserCardData7") = uRec.mUserCardData(6)
                        drNew("UserCardData8") = uRec.mUserCardData(7)
                        drNew("UserCardData9") = uRec.mUserCardData(8)
                        drNew("StartDate") = uRec.mUserStartDate
                        drNew("EndDate") = uRec.mUserEndDate
                        drNew("DeptID") = uRec.mDeptID
                        drNew("UserCRC") = uRec.mCRC
                        drNew("UserChkSum") = uRec.mChkSum

                        drNew("ModType") = DBModType.FromSystem

                        drNew("BioPCAccessFlag") = uRec.mBiometric_PC_AccessFlag
                        ' PackLongData runs before mPackedData is read, so Reserved2 gets the
                        ' value as packed by that call.
                        uRec.PackLongData()
                        drNew("Reserved2") = uRec.mPackedData

                    End If
                Next
            End With
            ' All added rows go out in one Update call; with default adapter settings, rows sent
            ' before a failing row stay stored, and the error is only logged as DBErr16.
            dataAdapter.Update(ds, "Users")
        Catch ex As Exception
            oLogger.AddLogEntry("DBErr16: " & Err.Number & ">" & Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts or updates the Users row matching UR.mUserID. The field mapping is the same as in
    ''' the array overload, so a column change there has to be made here as well.
    ''' </summary>
    Public Sub StoreUser(ByVal UR As DB_User_Record, ByVal SingleRecord As Boolean)
        ' The purpose of this function is to store the User information
        ' of a single record to a table in the database.
        Dim drNew As DataRow, sSQL As String
        Dim oOLEDB_cb As OleDb.OleDbCommandBuilder, dataAdapter As OleDb.OleDbDataAdapter, ds As DataSet


        Try
            If Me.cnnOpen = False Then Exit Sub

            ' The numeric ID is concatenated into the query, so at most the rows with this UserID
            ' are loaded.
            sSQL = "SELECT * FROM Users WHERE UserID=" & UR.mUserID

            dataAdapter = New OleDb.OleDbDataAdapter(sSQL, Me.cnn)

            ds = New DataSet
            dataAdapter.Fill(ds, "Users")
            oOLEDB_cb = New OleDb.OleDbCommandBuilder(dataAdapter)
            dataAdapter.InsertCommand = oOLEDB_cb.GetInsertCommand
            dataAdapter.UpdateCommand = oOLEDB_cb.GetUpdateCommand

            With ds.Tables("Users")
                If .Rows.Count = 0 Then
                    ' a row does not exist yet so create a new one...
                    drNew = .NewRow
                    ' add the new row to the table
                    .Rows.Add(drNew)
                Else
                    ' If a row already exists
                    drNew = .Rows.Item(0)
                End If

                ' fill with the data about the user
                drNew("UserID") = UR.mUserID
                drNew("UserFName") = UR.mUserFName
                If UR.mUserLName <> "" Then
                    drNew("UserLName") = UR.mUserLName
                Else
                    drNew("UserLName") = " "
                End If

                drNew("UserPIN") = UR.mUserPIN
                drNew("UserAccessLevel") = UR.mUserAccessLevel
                drNew("RestKeyFlag") = UR.mRestKeyFlag
                drNew("SingleKeyAccFlag") = UR.mSingleKeyAccFlag
                drNew("CardAccessFlag") = UR.mCardAccessFlag
                drNew("BiometricAccessFlag") = UR.mBiometricAccessFlag

                drNew("EmerRelFlag") = UR.mEmerRelFlag
                drNew("OneTimeAccFlag") = UR.mOneTimeAccFlag
                drNew("InstantRelFlag") = UR.mInstantKeyRel
                drNew("BiometricModFlag") = UR.mBiometricModFlag
                drNew("ReservedBitFlag") = UR.mReservedBitFlag

                drNew("UserCardData1") = UR.mUserCardData(0)
                drNew("UserCardData2") = UR.mUserCardData(1)
                drNew("UserCardData3") = UR.mUserCardData(2)
                drNew("UserCardData4") = UR.mUserCardData(3)
                drNew("UserCardData5") = UR.mUserCardData(4)
                drNew("UserCardData6") = UR.mUserCardData(5)
                drNew("UserCardData7") = UR.mUserCardData(6)
                drNew("UserCardData8") = UR.mUserCardData(7)
                drNew("UserCardData9") = UR.mUserCardData(8)
                drNew("StartDate") = UR.mUserStartDate
                drNew("EndDate") = UR.mUserEndDate
                drNew("DeptID") = UR.mDeptID
                drNew("UserCRC") = UR.mCRC
                drNew("UserChkSum") = UR.mChkSum

                ' ModType is set to FromSystem even when an existing row is edited, overwriting
                ' its previous value.
                drNew("ModType") = DBModType.FromSystem

                drNew("BioPCAccessFlag") = UR.mBiometric_PC_AccessFlag
                UR.PackLongData()
                drNew("Reserved2") = UR.mPackedData


            End With
            dataAdapter.Update(ds, "Users")

        Catch ex As Exception
            oLogger.AddLogEntry("DBErr17: " & Err.Number & ">" & Err.Description)
        End Try

    End Sub

    ''' <summary>
    ''' Same bulk-insert pattern as the array StoreUser, for Keys: KR must be an array, Nothing
    ''' elements are skipped, and each other element becomes a new row with ModType FromSystem.
    ''' </summary>
    Public Sub StoreKey(ByVal KR As Object)
        'The purpose of this function is to set the Key information
        Dim drNew As DataRow, i As Integer, sSQL As String
        Dim mrsKeys As DB_Key_Record
        Dim oOLEDB_cb As OleDb.OleDbCommandBuilder, dataAdapter As OleDb.OleDbDataAdapter, ds As DataSet

        Try
            If Me.cnnOpen = False Then Exit Sub

            sSQL = "SELECT * FROM Keys"
            dataAdapter = New OleDb.OleDbDataAdapter(sSQL, Me.cnn)
            ds = New DataSet
            dataAdapter.Fill(ds, "Keys")
            oOLEDB_cb = New OleDb.OleDbCommandBuilder(dataAdapter)
            dataAdapter.InsertCommand = oOLEDB_cb.GetInsertCommand

            i = 0
            With ds.Tables("Keys")
                For i = 0 To UBound(KR)
                    mrsKeys = KR(i)

                    If Not mrsKeys Is Nothing Then
                        drNew = .NewRow
                        .Rows.Add(drNew)

                        drNew("KeyNo") = mrsKeys.mKeyNo
                        drNew("KeyName") = mrsKeys.mKeyName
                        drNew("KeyAccess") = mrsKeys.mKeyAccess
                        drNew("SKRType") = mrsKeys.mSKR_Mode
                        drNew("SKREnable") = mrsKeys.mSKR_Enable
                        ' The Dallas data fills FamilyCode, DallasCRC and seven serial columns SN1
                        ' to SN7 from SN(0) to SN(6); oDallas and oLearnedKeyInfoBU must both be
                        ' set, or the access throws and no key from this call is saved.
                        drNew("FamilyCode") = mrsKeys.oDallas.FamilalyCode
                        drNew("DallasCRC") = mrsKeys.oDallas.CRC
                        drNew("SN1") = mrsKeys.oDallas.SN(0)
                        drNew("SN2") = mrsKeys.oDallas.SN(1)
                        drNew("SN3") = mrsKeys.oDallas.SN(2)
                        drNew("SN4") = mrsKeys.oDallas.SN(3)
                        drNew("SN5") = mrsKeys.oDallas.SN(4)
                        drNew("SN6") = mrsKeys.oDallas.SN(5)
                        drNew("SN7") = mrsKeys.oDallas.SN(6)

                        drNew("SlaveID") = mrsKeys.oLearnedKeyInfoBU.SlaveID
                        drNew("SlotID") = mrsKeys.oLearnedKeyInfoBU.SlotID

                        ' Appending "" turns a Nothing name into an empty string before it is
                        ' stored.
                        drNew("KeyName2") = mrsKeys.mKeyName2 & ""
                        drNew("KeyCRC") = mrsKeys.mCRC
                        drNew("KeyChkSum") = mrsKeys.mChkSum
                        ' Reserved3 carries mNoteRequiredFlag.
                        drNew("Reserved3") = mrsKeys.mNoteRequiredFlag

                        ' Every inserted key row is stamped FromSystem regardless of the record's
                        ' content.
                        drNew("ModType") = DBModType.FromSystem

                    End If
                Next
            End With
            dataAdapter.Update(ds, "Keys")

        Catch ex As Exception
            oLogger.AddLogEntry("DBErr18: " & Err.Number & ">" & Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts or updates the Keys row matching KR.mKeyNo, with the same field mapping as the array
    ''' overload.
    ''' </summary>
    Public Sub StoreKey(ByVal KR As DB_Key_Record, ByVal SingleRecord As Boolean)

        Dim drNew As DataRow, sSQL As String, mrsKeys As DB_Key_Record
        Dim oOLEDB_cb As OleDb.OleDbCommandBuilder, dataAdapter As OleDb.OleDbDataAdapter, ds As DataSet

        Try
            If Me.cnnOpen = False Then Exit Sub

            sSQL = "SELECT * FROM Keys Where KeyNo=" & KR.mKeyNo

            dataAdapter = New OleDb.OleDbDataAdapter(sSQL, Me.cnn)

            ds = New DataSet
            dataAdapter.Fill(ds, "Keys")
            oOLEDB_cb = New OleDb.OleDbCommandBuilder(dataAdapter)
            dataAdapter.InsertCommand = oOLEDB_cb.GetInsertCommand
            dataAdapter.UpdateCommand = oOLEDB_cb.GetUpdateCommand

            With ds.Tables("Keys")

                ' mrsKeys refers to the same object as KR.
                mrsKeys = KR

                If .Rows.Count = 0 Then
                    ' a row does not exist yet so create a new one...
                    drNew = .NewRow
                    ' add the new row to the table
                    .Rows.Add(drNew)
                Else
                    ' If a row already exists
                    drNew = .Rows.Item(0)
                End If

                drNew("KeyNo") = mrsKeys.mKeyNo
                drNew("KeyName") = mrsKeys.mKeyName
                drNew("KeyAccess") = mrsKeys.mKeyAccess
                drNew("SKRType") = mrsKeys.mSKR_Mode
                drNew("SKREnable") = mrsKeys.mSKR_Enable
                drNew("FamilyCode") = mrsKeys.oDallas.FamilalyCode
                drNew("DallasCRC") = mrsKeys.oDallas.CRC
                drNew("SN1") = mrsKeys.oDallas.SN(0)
                drNew("SN2") = mrsKeys.oDallas.SN(1)
                drNew("SN3") = mrsKeys.oDallas.SN(2)
                drNew("SN4") = mrsKeys.oDallas.SN(3)
                drNew("SN5") = mrsKeys.oDallas.SN(4)
                drNew("SN6") = mrsKeys.oDallas.SN(5)
                drNew("SN7") = mrsKeys.oDallas.SN(6)
                drNew("SlaveID") = mrsKeys.oLearnedKeyInfoBU.SlaveID
                drNew("SlotID") = mrsKeys.oLearnedKeyInfoBU.SlotID
                drNew("KeyName2") = mrsKeys.mKeyName2 & ""
                drNew("KeyCRC") = mrsKeys.mCRC
                drNew("KeyChkSum") = mrsKeys.mChkSum
                drNew("Reserved3") = mrsKeys.mNoteRequiredFlag
                ' As with users, an edited row has its ModType overwritten with FromSystem.
                drNew("ModType") = DBModType.FromSystem

            End With

            dataAdapter.Update(ds, "Keys")

        Catch ex As Exception
            oLogger.AddLogEntry("DBErr19: " & Err.Number & ">" & Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts groups and their key lists. Groups and GroupKeyLists are filled into one DataSet as
    ''' tables Groups and GrpKeyList, each with its own adapter and command builder, so each Update
    ''' call must name the table its adapter was built for. GR must be an array of DB_Group_Record
    ''' or Nothing.
    ''' </summary>
    Public Sub StoreGroup(ByVal GR As Object)
        'The purpose of this function is to store the Group information
        Dim drNew As DataRow, drNew2 As DataRow, i As Integer, sSQL As String
        Dim mrsGrp As DB_Group_Record, j As Integer = 0
        Dim oOLEDB_cb As OleDb.OleDbCommandBuilder, oOLEDB_cb2 As OleDb.OleDbCommandBuilder
        Dim dataAdapter As OleDb.OleDbDataAdapter, ds As DataSet, dataAdapter2 As OleDb.OleDbDataAdapter
        Dim dt As DataTable


        Try

            If Me.cnnOpen = False Then Exit Sub


            sSQL = "SELECT * FROM Groups"
            dataAdapter = New OleDb.OleDbDataAdapter(sSQL, Me.cnn)
            ds = New DataSet
            dataAdapter.Fill(ds, "Groups")

            oOLEDB_cb = New OleDb.OleDbCommandBuilder(dataAdapter)
            dataAdapter.InsertCommand = oOLEDB_cb.GetInsertCommand

            sSQL = "SELECT * FROM GroupKeyLists"
            dataAdapter2 = New OleDb.OleDbDataAdapter(sSQL, Me.cnn)
            ' The second adapter fills the same DataSet, adding the GrpKeyList table beside
            ' Groups.
            dataAdapter2.Fill(ds, "GrpKeyList")

            oOLEDB_cb2 = New OleDb.OleDbCommandBuilder(dataAdapter2)
            dataAdapter2.InsertCommand = oOLEDB_cb2.GetInsertCommand

            With ds.Tables("Groups")
                For i = 0 To UBound(GR)
                    mrsGrp = GR(i)

                    If Not mrsGrp Is Nothing Then
                        drNew = .NewRow
                        .Rows.Add(drNew)

                        drNew("GrpNo") = mrsGrp.mGrpNo
                        drNew("GrpName") = mrsGrp.mGrpName

                        drNew("GrpCRC") = mrsGrp.mCRC
                        drNew("GrpChkSum") = mrsGrp.mChkSum

                        drNew("ModType") = DBModType.FromSystem

                        ' Reserved2 holds mGrpRelType.
                        drNew("Reserved2") = mrsGrp.mGrpRelType

                        ' Scans the 101 slots 0 to 100, so mGrpKeyList needs at least 101
                        ' elements. Unlike RestModifyRecord, a slot with 0 is skipped without
                        ' ending the scan, so positions keep gaps: slots holding 12, 0, 9 give
                        ' rows with GrpKeyPosition 1 and 3.
                        For j = 0 To 100
                            If mrsGrp.mGrpKeyList(j) > 0 Then
                                dt = ds.Tables("GrpKeyList")

                                drNew2 = dt.NewRow
                                dt.Rows.Add(drNew2)
                                drNew2("KeyNo") = mrsGrp.mGrpKeyList(j)
                                drNew2("GrpNo") = mrsGrp.mGrpNo
                                drNew2("GrpKeyPosition") = j + 1

                                drNew2("ModType") = DBModType.FromSystem
                                dt = Nothing
                            End If
                        Next
                    End If
                Next
            End With

            ' Groups are sent before key lists; if the first Update throws, the second never runs,
            ' so group rows already stored may have no key list rows.
            dataAdapter.Update(ds, "Groups")
            dataAdapter2.Update(ds, "GrpKeyList")
        Catch ex As Exception
            oLogger.AddLogEntry("DBErr110: " & Err.Number & ">" & Err.Description)
        End Try
    End Sub

#End Region
End Class
