' Moves user, key, group, time-zone, restriction and fingerprint data between ADO.NET tables and
' the record objects used by KW_DB_Mgr. The two loader functions search the shared ModTable field
' for a row by number and copy its columns by position into a new record, so the caller must have
' loaded ModTable with the table for the same record kind first. Group and restriction-node
' records also pull their child rows through LoadTable. The two sync routines go the other way:
' they read the whole Users or Keys table through an OleDbDataAdapter, insert or overwrite a row
' for each non-empty record in the pack, delete rows named in a deletion collection, and send all
' changes back in one Update call. Each routine catches its own errors and logs a numbered DBErr
' code instead of raising.
Option Strict Off
Option Explicit On 
Imports Microsoft.Office.Interop
Imports System.Data.OleDb
Partial Public Class KW_DB_Mgr

#Region "Module Tables Routines"

    ''' <summary>
    ''' Builds one record of the kind picked by iType from the first ModTable row whose column 0
    ''' equals iNo. Columns are read by fixed position, and some positions are skipped on purpose,
    ''' so a change to the table layout must be mirrored here. The result is Nothing when no row
    ''' matches, when iType is none of the five handled kinds, or when an exception is caught. The
    ''' caller casts the Object to the record type it asked for.
    ''' </summary>
    Private Function LoadModRecord(ByVal iNo As Integer, ByVal iType As KWDBType) As Object

        Dim oRow As System.Data.DataRow

        Try
            Select Case iType
                Case KWDBType.Users
                    Dim iRecord As New DB_User_Record
                    With ModTable
                        For Each oRow In .Rows
                            ' With Option Strict Off this is a late-bound comparison of the cell
                            ' with the integer. The Return inside the match ends the scan, so a
                            ' later duplicate number is never seen.
                            If oRow(0) = iNo Then
                                With iRecord
                                    .mUserID = oRow(0)
                                    .mUserFName = oRow(1)
                                    .mUserLName = oRow(2)
                                    .mUserPIN = oRow(3)

                                    .mUserAccessLevel = oRow(4)
                                    .mRestKeyFlag = oRow(5)
                                    .mSingleKeyAccFlag = oRow(6)
                                    .mCardAccessFlag = oRow(7)
                                    .mBiometricAccessFlag = oRow(8)
                                    .mEmerRelFlag = oRow(9)
                                    .mOneTimeAccFlag = oRow(10)
                                    .mInstantKeyRel = oRow(11)
                                    .mBiometricModFlag = oRow(12)
                                    .mReservedBitFlag = oRow(13)

                                    .mUserCardData(0) = oRow(14)
                                    .mUserCardData(1) = oRow(15)
                                    .mUserCardData(2) = oRow(16)
                                    .mUserCardData(3) = oRow(17)
                                    .mUserCardData(4) = oRow(18)
                                    .mUserCardData(5) = oRow(19)
                                    .mUserCardData(6) = oRow(20)
                                    .mUserCardData(7) = oRow(21)
                                    .mUserCardData(8) = oRow(22)

                                    .mUserStartDate = oRow(23)
                                    .mUserEndDate = oRow(24)
                                    .mDeptID = oRow(25)
                                    .mCRC = oRow(26)
                                    .mChkSum = oRow(27)

                                    .mBiometric_PC_AccessFlag = oRow(29)
                                    ' Val on the cell's ToString turns an empty or DBNull cell
                                    ' into 0 instead of throwing. UnpackLongData must run after
                                    ' mPackedData is assigned, because it spreads that packed
                                    ' value into the record's fields.
                                    .mPackedData = Val(oRow(31).ToString)
                                    .UnpackLongData()
                                End With
                                Return iRecord
                            End If
                        Next
                    End With
                Case KWDBType.Keys
                    Dim iRecord As New DB_Key_Record
                    With ModTable
                        For Each oRow In .Rows
                            If oRow(0) = iNo Then
                                With iRecord
                                    .mKeyNo = oRow(0)
                                    .mKeyName = oRow(1)
                                    .mKeyAccess = oRow(2)
                                    .mSKR_Mode = oRow(3)
                                    .mSKR_Enable = oRow(4)

                                    .oDallas.FamilalyCode = oRow(5)
                                    .oDallas.CRC = oRow(6)
                                    .oDallas.SN(0) = oRow(7)
                                    .oDallas.SN(1) = oRow(8)
                                    .oDallas.SN(2) = oRow(9)
                                    .oDallas.SN(3) = oRow(10)
                                    .oDallas.SN(4) = oRow(11)
                                    .oDallas.SN(5) = oRow(12)
                                    .oDallas.SN(6) = oRow(13)

                                    .oLearnedKeyInfoBU.SlaveID = oRow(14)
                                    .oLearnedKeyInfoBU.SlotID = oRow(15)
                                    .mKeyName2 = oRow(16)
                                    .mCRC = oRow(17)
                                    .mChkSum = oRow(18)
                                    .mNoteRequiredFlag = oRow(22)
                                End With
                                Return iRecord
                            End If
                        Next
                    End With
                Case KWDBType.Groups
                    Dim iRecord As New DB_Group_Record
                    With ModTable
                        Dim strCriteria As String
                        Dim tblchild As DataTable
                        Dim iCount As Integer
                        Dim oChildRow As System.Data.DataRow

                        For Each oRow In .Rows
                            If oRow(0) = iNo Then
                                With iRecord
                                    .mGrpNo = oRow(0)
                                    .mGrpName = oRow(1)
                                    .mCRC = oRow(2)
                                    .mChkSum = oRow(3)

                                    ' Appending "" turns a DBNull cell into an empty string, so
                                    ' Val gives 0 rather than failing.
                                    .mGrpRelType = Val(oRow(6) & "")
                                End With
                                'load related group key list
                                strCriteria = "GrpNo=" & oRow(0)
                                ' The group's key list is filled from index 0 in the order
                                ' LoadTable returns the child rows. Only each child row's first
                                ' column is kept. With no child rows the list stays as the new
                                ' record built it.
                                tblchild = LoadTable(KWDBType.GrpKeyLists_Mod, strCriteria)
                                iCount = 0
                                For Each oChildRow In tblchild.Rows
                                    With iRecord
                                        .mGrpKeyList(iCount) = oChildRow(0)
                                        iCount += 1
                                    End With
                                Next
                                Return iRecord
                            End If
                        Next
                    End With
                Case KWDBType.TZs
                    Dim iRecord As New DB_TZ_Record
                    With ModTable
                        For Each oRow In .Rows
                            If oRow(0) = iNo Then
                                With iRecord
                                    .mTZ_No = oRow(0)
                                    .mTZName = oRow(1)
                                    .mStartHr = oRow(2)
                                    .mEndHr = oRow(3)
                                    .mStartMin = oRow(4)
                                    .mEndMin = oRow(5)
                                    .mTypeTimeDuration = oRow(6)
                                    .mCRC = oRow(7)
                                    .mChkSum = oRow(8)
                                    ' As with the user packed data, Val makes a blank cell 0.
                                    ' UnPackTZDurationMin then derives the duration fields from
                                    ' this total, so the two lines must stay in this order.
                                    .mTZDTotalMin = Val(oRow(11).ToString)
                                    .UnPackTZDurationMin()
                                End With
                                Return iRecord
                            End If
                        Next
                    End With
                Case KWDBType.RestNodes
                    Dim iRecord As New DB_RestNode_Record
                    Dim tblchild As DataTable
                    Dim strCriteria As String
                    Dim iCount As Integer
                    Dim oChildRow As System.Data.DataRow
                    With ModTable
                        For Each oRow In .Rows
                            If oRow(0) = iNo Then
                                With iRecord
                                    .mUserID = oRow(0)
                                    .mCRC = oRow(1)
                                    .mChkSum = oRow(2)
                                    'load related rest list
                                    strCriteria = "RestUID=" & oRow(0) & " AND ModType<>" & DBModType.Delete
                                    strCriteria += " ORDER BY RestPosition"
                                    tblchild = LoadTable(KWDBType.Restrictions_Mod, strCriteria)
                                    iCount = 0
                                    For Each oChildRow In tblchild.Rows
                                        With iRecord
                                            ' Each slot gets a fresh DB_Restriction_Record before
                                            ' its fields are set. Child column 1 is not copied.
                                            .mRest_List(iCount) = New DB_Restriction_Record
                                            .mRest_List(iCount).mKey_Grp_No = oChildRow(0)
                                            .mRest_List(iCount).mb1 = oChildRow(2)
                                            .mRest_List(iCount).mb2 = oChildRow(3)
                                            .mRest_List(iCount).mKeyFlag = oChildRow(4)
                                            .mRest_List(iCount).mEnabledFlag = oChildRow(5)
                                            .mRest_List(iCount).mTZ = oChildRow(6)
                                            .mRest_List(iCount).mDOW = oChildRow(7)
                                            .mRest_List(iCount).mRest_Position = oChildRow(8)
                                            iCount += 1
                                        End With
                                    Next
                                End With
                                Return iRecord
                            End If
                        Next
                    End With
            End Select
        Catch ex As Exception
            ' The VB Err object carries the number and text of the caught exception. After
            ' logging, the function falls through and returns Nothing.
            oLogger.AddLogEntry("DBErr514: " & Err.Number & ">" & Err.Description)
        End Try
    End Function

    ''' <summary>
    ''' Fingerprint templates are keyed by the pair of column 0 (user) and column 1 (template
    ''' index). For example, a user with templates 0 and 1 has two rows, and iTmpID selects one of
    ''' them. The function returns Nothing when no row matches or after logging DBErr515. IRecord is
    ''' created up front but is handed back only on a match.
    ''' </summary>
    Private Function LoadModBioRecord(ByVal iNo As Integer, ByVal iTmpID As Integer) As Object
        Dim oRow As System.Data.DataRow

        Dim IRecord As New CFP_Template
        Try
            With ModTable
                For Each oRow In .Rows
                    If (oRow(0) = iNo) And (oRow(1) = iTmpID) Then
                        With IRecord
                            .mUID = oRow(0)
                            .mTemplateIndexID = oRow(1)
                            .mUserFPTemplate = oRow(2)
                            .mKWSN = oRow(3)
                        End With
                        Return IRecord
                    End If
                Next
            End With
        Catch ex As Exception
            oLogger.AddLogEntry("DBErr515: " & Err.Number & ">" & Err.Description)
        End Try
    End Function

    ''' <summary>
    ''' Writes a pack of DB_User_Record objects into the Users table, then removes the users listed
    ''' in iColDelete. UPack is indexed from 0 to its upper bound through late binding, and Nothing
    ''' entries are skipped. iColDelete is a 1-based VB Collection whose items expose DB_Index. If
    ''' cnnOpen returns False, nothing is read or written.
    ''' </summary>
    Private Sub ProcessUserMainSyncResult(ByVal UPack As Object, ByVal iColDelete As Collection)
        'Purpose: Process PC from system record
        Dim i As Integer
        Dim ivcount As Integer
        Dim itempVal As Integer
        Dim oRow As System.Data.DataRow

        Try
            Dim iRecord As DB_User_Record
            If cnnOpen() Then
                Dim strSQL As String = "SELECT * FROM Users"
                Dim adapter As OleDbDataAdapter = New OleDbDataAdapter(strSQL, cnn)
                Dim dstemp As DataSet = New DataSet
                adapter.Fill(dstemp, "Users")

                ' The builder derives INSERT, UPDATE and DELETE statements from the SELECT.
                ' Generating UPDATE and DELETE needs the Users query to return a primary key or
                ' unique column; without one these calls throw and the catch logs DBErr516.
                Dim builder As OleDbCommandBuilder = New OleDbCommandBuilder(adapter)
                adapter.InsertCommand = builder.GetInsertCommand()
                adapter.UpdateCommand = builder.GetUpdateCommand()
                adapter.DeleteCommand = builder.GetDeleteCommand()

                Dim SysTable As DataTable = dstemp.Tables("Users")

                For i = 0 To UBound(UPack)
                    If UPack(i) IsNot Nothing Then
                        iRecord = UPack(i)
                        itempVal = iRecord.mUserID

                        ' The scan has no early exit, so ivcount ends at the last matching index,
                        ' and -1 means no match. For example, with table UserIDs 3, 5, 7 and
                        ' mUserID 5, ivcount becomes 1.
                        ivcount = -1
                        Dim icount As Integer = 0
                        For Each oRow In SysTable.Rows
                            If oRow(0) = itempVal Then
                                ivcount = icount
                            End If
                            icount += 1
                        Next
                        ' A new row is added before its columns are filled, so Update sends it as
                        ' an INSERT. A matched row becomes Modified and is sent as an UPDATE.
                        If ivcount = -1 Then
                            oRow = SysTable.NewRow
                            SysTable.Rows.Add(oRow)
                        Else
                            oRow = SysTable.Rows(ivcount)
                        End If

                        oRow("UserID") = iRecord.mUserID
                        oRow("UserFName") = iRecord.mUserFName
                        oRow("UserLName") = iRecord.mUserLName
                        oRow("UserAccessLevel") = iRecord.mUserAccessLevel
                        oRow("UserPIN") = iRecord.mUserPIN
                        oRow("RestKeyFlag") = iRecord.mRestKeyFlag
                        oRow("SingleKeyAccFlag") = iRecord.mSingleKeyAccFlag
                        oRow("CardAccessFlag") = iRecord.mCardAccessFlag
                        oRow("BiometricAccessFlag") = iRecord.mBiometricAccessFlag
                        oRow("EmerRelFlag") = iRecord.mEmerRelFlag
                        oRow("OneTimeAccFlag") = iRecord.mOneTimeAccFlag
                        oRow("InstantRelFlag") = iRecord.mInstantKeyRel
                        oRow("BiometricModFlag") = iRecord.mBiometricModFlag
                        oRow("ReservedBitFlag") = iRecord.mReservedBitFlag

                        oRow("UserCardData1") = iRecord.mUserCardData(0)
                        oRow("UserCardData2") = iRecord.mUserCardData(1)
                        oRow("UserCardData3") = iRecord.mUserCardData(2)
                        oRow("UserCardData4") = iRecord.mUserCardData(3)
                        oRow("UserCardData5") = iRecord.mUserCardData(4)
                        oRow("UserCardData6") = iRecord.mUserCardData(5)
                        oRow("UserCardData7") = iRecord.mUserCardData(6)
                        oRow("UserCardData8") = iRecord.mUserCardData(7)
                        oRow("UserCardData9") = iRecord.mUserCardData(8)
                        oRow("DeptID") = iRecord.mDeptID
                        oRow("UserCRC") = iRecord.mCRC
                        oRow("UserChkSum") = iRecord.mChkSum
                        ' Tags the row as coming from the system side rather than from a local
                        ' edit. DBModType values in ModType are what the loaders filter on, for
                        ' example excluding Delete.
                        oRow("ModType") = DBModType.FromSystem
                        oRow("StartDate") = iRecord.mUserStartDate
                        oRow("EndDate") = iRecord.mUserEndDate
                        oRow("BioPCAccessFlag") = iRecord.mBiometric_PC_AccessFlag

                        ' PackLongData must run before mPackedData is read. It is the reverse of
                        ' UnpackLongData in LoadModRecord, and the packed value is stored in the
                        ' Reserved2 column.
                        iRecord.PackLongData()
                        oRow("Reserved2") = iRecord.mPackedData
                    End If
                Next
                ' Deletions run only after every upsert, so the RowState test below can tell rows
                ' touched in this call from rows left as they were.
                For i = 1 To iColDelete.Count
                    itempVal = CType(iColDelete.Item(i).DB_Index, Integer)
                    ivcount = -1

                    Dim icount As Integer = 0
                    For Each oRow In SysTable.Rows
                        ' Only Unchanged rows can be deleted. A user also present in UPack is now
                        ' Added or Modified and survives: with IDs 3, 5, 7, updating 5 and
                        ' deleting 5 and 7 removes only 7. Rows already Deleted are skipped before
                        ' their column is read, which would otherwise throw.
                        If oRow.RowState = DataRowState.Unchanged Then
                            If oRow(0) = itempVal Then
                                ivcount = icount
                            End If
                        End If
                        icount += 1
                    Next

                    ' An ID with no eligible row is ignored without any log entry.
                    If ivcount > -1 Then
                        oRow = SysTable.Rows(ivcount)
                        oRow.Delete()
                    End If
                Next

                ' One Update call sends every pending insert, update and delete. An exception here
                ' is only logged, and the DataSet is a local, so its unsent changes are dropped.
                adapter.Update(dstemp, "Users")
                SysTable = Nothing

            End If

        Catch ex As Exception
            oLogger.AddLogEntry("DBErr516: " & Err.Number & ">" & Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors the user routine for the Keys table: rows are matched on column 0 against mKeyNo,
    ''' tagged FromSystem, deleted under the same Unchanged-only rule, and errors are logged as
    ''' DBErr517.
    ''' </summary>
    Private Sub ProcessKeyMainSyncResult(ByVal KPack As Object, ByVal iColDelete As Collection)
        'Purpose: Process PC from system record
        Dim i As Integer
        Dim ivcount As Integer
        Dim itempVal As Integer
        Dim oRow As System.Data.DataRow
        Dim oKeyRow As System.Data.DataRow = Nothing
        Try

            Dim iRecord As DB_Key_Record

            If cnnOpen Then
                Dim strSQL As String = "SELECT * FROM Keys"
                Dim adapter As OleDbDataAdapter = New OleDbDataAdapter(strSQL, cnn)
                Dim dstemp As DataSet = New DataSet
                adapter.Fill(dstemp, "Keys")

                Dim builder As OleDbCommandBuilder = New OleDbCommandBuilder(adapter)
                adapter.InsertCommand = builder.GetInsertCommand()
                adapter.UpdateCommand = builder.GetUpdateCommand()
                adapter.DeleteCommand = builder.GetDeleteCommand()

                Dim SysTable As DataTable = dstemp.Tables("Keys")

                For i = 0 To UBound(KPack)
                    If KPack(i) IsNot Nothing Then
                        iRecord = KPack(i)
                        itempVal = iRecord.mKeyNo

                        ivcount = -1
                        Dim icount As Integer = 0
                        For Each oRow In SysTable.Rows
                            If oRow(0) = itempVal Then
                                ivcount = icount
                            End If
                            icount += 1
                        Next

                        ' The branches are in the opposite order to the user routine, but the
                        ' effect is the same: reuse the last matching row or append a new one.
                        If ivcount > -1 Then
                            oKeyRow = SysTable.Rows(ivcount)
                        Else
                            oKeyRow = SysTable.NewRow
                            SysTable.Rows.Add(oKeyRow)
                        End If

                        With oKeyRow
                            .Item("KeyNo") = iRecord.mKeyNo
                            .Item("KeyName") = iRecord.mKeyName
                            .Item("KeyAccess") = iRecord.mKeyAccess
                            .Item("SKRType") = iRecord.mSKR_Mode
                            .Item("SKREnable") = iRecord.mSKR_Enable

                            .Item("FamilyCode") = iRecord.oDallas.FamilalyCode
                            .Item("DallasCRC") = iRecord.oDallas.CRC
                            .Item("SN1") = iRecord.oDallas.SN(0)
                            .Item("SN2") = iRecord.oDallas.SN(1)
                            .Item("SN3") = iRecord.oDallas.SN(2)
                            .Item("SN4") = iRecord.oDallas.SN(3)
                            .Item("SN5") = iRecord.oDallas.SN(4)
                            .Item("SN6") = iRecord.oDallas.SN(5)
                            .Item("SN7") = iRecord.oDallas.SN(6)

                            .Item("SlaveID") = iRecord.oLearnedKeyInfoBU.SlaveID
                            .Item("SlotID") = iRecord.oLearnedKeyInfoBU.SlotID
                            .Item("KeyName2") = iRecord.mKeyName2
                            .Item("KeyCRC") = iRecord.mCRC
                            .Item("KeyChkSum") = iRecord.mChkSum
                            ' The note-required flag is kept in the Reserved3 column. Key records
                            ' have no packing step, unlike user records.
                            .Item("Reserved3") = iRecord.mNoteRequiredFlag
                            .Item("ModType") = DBModType.FromSystem
                        End With
                    End If
                Next

                For i = 1 To iColDelete.Count
                    itempVal = CType(iColDelete.Item(i).DB_Index, Integer)
                    ivcount = -1

                    Dim icnt As Integer = 0
                    For Each oRow In SysTable.Rows
                        ' As with users, rows added or overwritten in this call and rows already
                        ' deleted are never chosen for deletion.
                        If oRow.RowState = DataRowState.Unchanged Then
                            If oRow(0) = itempVal Then
                                ivcount = icnt
                            End If
                        End If
                        icnt += 1
                    Next


                    If ivcount > -1 Then
                        oKeyRow = SysTable.Rows(ivcount)
                        oKeyRow.Delete()
                    End If
                Next

                ' Pushes all key inserts, updates and deletes to the database in a single call.
                adapter.Update(dstemp, "Keys")

                SysTable = Nothing

            End If

        Catch ex As Exception
            oLogger.AddLogEntry("DBErr517: " & Err.Number & ">" & Err.Description)
        End Try
    End Sub

#End Region
End Class
