' Moves records between the database and in-memory records or arrays through OleDb, and logs any
' failure as a numbered DBErr entry instead of rethrowing it. Most write methods follow one
' pattern: open the connection with cnnOpen, fill a DataSet from a SELECT filtered on a key, build
' commands with OleDbCommandBuilder, edit an existing row or add one, then call Update and
' cnnClose. ProcessRestAfter applies changes staged in RestNodes_Mod and Restrictions_Mod to the
' main tables and then empties the staging tables. KW_Static rows are grouped by StaticVarID, and
' the signature row uses DB_Sig.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb

Partial Public Class KW_DB_Mgr





    ''' <summary>
    ''' Applies the staged changes in two passes. The first pass reads every staged node, plus its
    ''' staged restrictions when the node is not a delete. The second pass either stores each node
    ''' through StoreRestriction or deletes its rows from the main tables. An empty staging table
    ''' returns early without clearing anything.
    ''' </summary>
    Private Sub ProcessRestAfter()
        Dim i, j, ubnd As Integer
        Dim tName As String
        Dim RestA As DataTable
        Dim dsR As DataRow
        Dim sSQLSub As String

        Dim rTable As DataTable
        Dim rAfter() As DB_RestNode_Record
        Dim dr As DataRow

        Try
            ubnd = -1
            If Me.cnnOpen Then
                RestA = LoadTable(KWDBType.RestNodes_Mod, "", False)
                If RestA.Rows.Count = 0 Then Exit Sub
                i = RestA.Rows.Count
                ' ubnd, not the array length, marks the last filled slot, and the apply loop below
                ' stops at ubnd.
                ReDim rAfter(i)


                For Each dsR In RestA.Rows
                    ubnd = ubnd + 1

                    rAfter(ubnd) = New DB_RestNode_Record
                    With rAfter(ubnd)
                        ' Columns are read by position: user ID, CRC, checksum and mod type, in
                        ' that order.
                        .mUserID = CInt(dsR(0))
                        .mCRC = CInt(dsR(1))
                        .mChkSum = CInt(dsR(2))
                        .mModType = CInt(dsR(3))
                        If .mModType <> DBModType.Delete Then
                            ' Picks this node's staged restriction rows, leaving out any that are
                            ' themselves marked as deletes.
                            sSQLSub = ("RestUID=" & dsR(0) & " AND ModType<>" & DBModType.Delete)
                            rTable = LoadTable(KWDBType.Restrictions_Mod, sSQLSub, False)
                            j = 0
                            For Each dr In rTable.Rows
                                ' Restriction columns are also read by position, and column 1 is
                                ' not copied. j fills mRest_List from index 0 in row order.
                                .mRest_List(j) = New DB_Restriction_Record
                                .mRest_List(j).mKey_Grp_No = CInt(dr(0))
                                .mRest_List(j).mb1 = CBool(dr(2))
                                .mRest_List(j).mb2 = CBool(dr(3))
                                .mRest_List(j).mKeyFlag = CBool(dr(4))
                                .mRest_List(j).mEnabledFlag = CBool(dr(5))
                                .mRest_List(j).mTZ = CInt(dr(6))
                                .mRest_List(j).mDOW = CInt(dr(7))
                                .mRest_List(j).mRest_Position = CInt(dr(8))
                                j = j + 1
                            Next
                        End If
                    End With
                Next

                If ubnd > -1 Then

                    For i = 0 To ubnd
                        With rAfter(i)
                            If .mModType <> DBModType.Delete Then
                                ' Non-delete nodes go to StoreRestriction together with the
                                ' restriction list gathered above.
                                StoreRestriction(rAfter(i), True)
                            Else
                                ' A delete removes the node row by UID and all of its restriction
                                ' rows by RestUID.
                                sSQLSub = "UID=" & .mUserID
                                DeleteTableData(KWDBType.RestNodes, sSQLSub)
                                sSQLSub = "RestUID=" & .mUserID
                                DeleteTableData(KWDBType.Restrictions, sSQLSub)
                            End If
                        End With
                    Next

                End If

                ' The staging tables are cleared only after every node has been applied. An
                ' exception earlier in the method jumps to the Catch and skips these deletes, so
                ' the staged rows stay in place.
                DeleteTableData(KWDBType.RestNodes_Mod, "")
                DeleteTableData(KWDBType.Restrictions_Mod, "")
            End If
        Catch ex As Exception
            oLogger.AddLogEntry("DBErr125: " & Err.Number & ">" & Err.Description)
        End Try


    End Sub

    ''' <summary>
    ''' Inserts or updates the UsersInfo row whose UID is iDr(0). iDr must supply at least 12
    ''' values: index 0 is the UID and indexes 1 to 11 map to Field1 to Field11.
    ''' </summary>
    Sub UserInfoModify(ByVal iDr)

        Dim i As Integer
        Dim sql, tName As String
        Dim dr As DataRow
        Dim cb As OleDbCommandBuilder
        Dim da As OleDbDataAdapter
        Dim ds As DataSet
        tName = "UsersInfo"
        i = iDr(0)
        sql = "SELECT * FROM UsersInfo Where UID=" & i
        Try
            If Me.cnnOpen Then
                da = New OleDbDataAdapter(sql, cnn)
                ds = New DataSet
                da.Fill(ds, tName)
                cb = New OleDbCommandBuilder(da)
                ' The command builder needs the SELECT to return a primary key or unique column to
                ' build the update command. Without one, GetUpdateCommand throws and the failure
                ' is logged.
                da.InsertCommand = cb.GetInsertCommand()
                da.UpdateCommand = cb.GetUpdateCommand()

                With ds.Tables(tName)
                    ' No matching row means a new row is added, which Update sends as an INSERT.
                    ' Otherwise the first row is edited and sent as an UPDATE.
                    If .Rows.Count = 0 Then
                        dr = .NewRow()
                        .Rows.Add(dr)
                    Else
                        dr = .Rows(0)
                    End If

                    dr("UID") = iDr(0)
                    dr("Field1") = iDr(1)
                    dr("Field2") = iDr(2)
                    dr("Field3") = iDr(3)
                    dr("Field4") = iDr(4)
                    dr("Field5") = iDr(5)
                    dr("Field6") = iDr(6)
                    dr("Field7") = iDr(7)
                    dr("Field8") = iDr(8)
                    dr("Field9") = iDr(9)
                    dr("Field10") = iDr(10)
                    dr("Field11") = iDr(11)

                End With

                ' Update chooses the insert or update command for each row from its RowState.
                da.Update(ds, tName)
                Me.cnnClose()
            End If
        Catch ex As Exception
            oLogger.AddLogEntry("DBErr126: " & Err.Number & ">" & Err.Description)
        End Try


    End Sub

    ''' <summary>
    ''' Replaces every KeyRingKeys row for iKeyNo. iKRNames is a two-column array: the ring name is
    ''' taken from row 0 only, and column 1 gives each key name. Example: a 3-row array has UBound
    ''' 2, so three rows are inserted, all sharing the name in iKRNames(0,0).
    ''' </summary>
    Sub KeyRingKeyNamesModify(ByVal iKRNames As Object, ByVal iKeyNo As Integer)

        Dim k As Integer
        Dim sKeyRing As String
        Dim dr As DataRow
        Dim sSQL As String
        Dim cb As OleDbCommandBuilder
        Dim da As OleDbDataAdapter
        Dim ds As DataSet
        Try
            sSQL = "DELETE FROM KeyRingKeys WHERE KeyNo=" & iKeyNo
            ' The delete runs before the Nothing check, so passing Nothing simply clears this
            ' key's rows.
            Me.ActionExcute(sSQL)

            If iKRNames Is Nothing Then Exit Sub
            ' After the delete this SELECT returns no rows. It only gives the adapter a schema for
            ' the new rows.
            sSQL = "SELECT * FROM KeyRingKeys WHERE KeyNo=" & iKeyNo

            If Me.cnnOpen Then
                da = New OleDbDataAdapter(sSQL, cnn)
                ds = New DataSet
                da.Fill(ds, "KRKeys")
                cb = New OleDbCommandBuilder(da)
                da.InsertCommand = cb.GetInsertCommand()
                sKeyRing = iKRNames(0, 0)
                With ds.Tables("KRKeys")
                    For k = 0 To UBound(iKRNames)
                        dr = .NewRow()
                        .Rows.Add(dr)
                        dr("KeyRingName") = sKeyRing
                        ' Appending "" turns a null entry into an empty string.
                        dr("KRKeyName") = iKRNames(k, 1) & ""
                        dr("KeyNo") = iKeyNo
                    Next

                End With

                da.Update(ds, "KRKeys")
                Me.cnnClose()
            End If
        Catch ex As Exception
            oLogger.AddLogEntry("DBErr127: " & Err.Number & ">" & Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Returns an n-by-2 array built from columns 1 and 2 of each row, taken by position. It
    ''' returns Nothing when there are no rows, when the connection does not open, or when an error
    ''' is logged.
    ''' </summary>
    Function GetKeyRingArray(ByVal iKeyNo As Integer) As Object

        Dim sql As String
        Dim i As Integer

        sql = "SELECT * FROM KeyRingKeys WHERE KeyNo=" & iKeyNo
        Dim da As OleDbDataAdapter
        Dim ds As New DataSet
        Dim dt As New DataTable
        Dim AllNames As String(,)
        Dim dr As DataRow

        Try
            If Me.cnnOpen Then
                da = New OleDbDataAdapter(sql, cnn)
                da.Fill(ds)
                dt = ds.Tables(0)
                ' The rows are already in memory, so the connection is closed before the array is
                ' built.
                cnnClose()
                i = 0
                If dt.Rows.Count > 0 Then
                    ReDim AllNames(dt.Rows.Count - 1, 1)
                    For Each dr In dt.Rows
                        AllNames(i, 0) = dr(1)
                        AllNames(i, 1) = dr(2)
                        i = i + 1
                    Next
                    GetKeyRingArray = AllNames
                Else
                    GetKeyRingArray = Nothing
                End If
            End If
        Catch ex As Exception
            oLogger.AddLogEntry("DBErr128: " & Err.Number & ">" & Err.Description)
        End Try
    End Function
    ''' <summary>
    ''' Same insert-or-update pattern, keyed on ID. iDr supplies five values in this order: ID,
    ''' FName, LName, Phone and KeyID.
    ''' </summary>
    Sub UpdateKeyAuthorization(ByVal iDr As Object)
        Dim i As Integer
        Dim sql, tName As String
        Dim dr As DataRow
        Dim cb As OleDbCommandBuilder
        Dim da As OleDbDataAdapter
        Dim ds As DataSet
        tName = "KeyAuth"
        i = iDr(0)
        sql = "SELECT * FROM KeyAuthorizations Where ID=" & i
        Try
            If Me.cnnOpen Then
                da = New OleDbDataAdapter(sql, cnn)
                ds = New DataSet
                da.Fill(ds, tName)
                cb = New OleDbCommandBuilder(da)
                da.InsertCommand = cb.GetInsertCommand()
                da.UpdateCommand = cb.GetUpdateCommand()

                With ds.Tables(tName)
                    If .Rows.Count = 0 Then
                        dr = .NewRow()
                        .Rows.Add(dr)
                    Else
                        dr = .Rows(0)
                    End If

                    dr("ID") = iDr(0)
                    dr("FName") = iDr(1)
                    dr("LName") = iDr(2)
                    dr("Phone") = iDr(3)
                    dr("KeyID") = iDr(4)
                End With

                da.Update(ds, tName)
                Me.cnnClose()
            End If
        Catch ex As Exception
            oLogger.AddLogEntry("DBErr129: " & Err.Number & ">" & Err.Description)
        End Try
    End Sub
    ''' <summary>
    ''' Inserts or updates the single KW_Static row at DB_Sig, copying every string, number and
    ''' boolean field of iDBSigP.
    ''' </summary>
    Sub SetDBSigature(ByVal iDBSigP As DB_StaticVar)
        Dim dr As DataRow
        Dim sql As String
        sql = "SELECT * FROM KW_Static WHERE StaticVarID=" & DB_StaticVar.StaticVarTypes.DB_Sig
        Dim da As OleDbDataAdapter
        Dim ds As DataSet
        Dim cb As OleDbCommandBuilder
        Try
            If Me.cnnOpen Then
                da = New OleDbDataAdapter(sql, cnn)
                ds = New DataSet
                da.Fill(ds, "KWStatic")
                cb = New OleDbCommandBuilder(da)
                da.InsertCommand = cb.GetInsertCommand()
                da.UpdateCommand = cb.GetUpdateCommand()

                With ds.Tables("KWStatic")
                    If .Rows.Count = 0 Then
                        dr = .NewRow()
                        .Rows.Add(dr)
                    Else
                        dr = .Rows(0)
                    End If

                    dr("StaticVarID") = DB_StaticVar.StaticVarTypes.DB_Sig
                    ' Appending "" stores an empty string in place of a null string field.
                    dr("S1") = iDBSigP.mS1 & ""
                    dr("S2") = iDBSigP.mS2 & ""
                    dr("S3") = iDBSigP.mS3 & ""
                    dr("S4") = iDBSigP.mS4 & ""
                    dr("N1") = iDBSigP.mN1
                    dr("N2") = iDBSigP.mN2
                    dr("N3") = iDBSigP.mN3
                    dr("N4") = iDBSigP.mN4
                    dr("N5") = iDBSigP.mN5
                    dr("B1") = iDBSigP.mB1
                    dr("B2") = iDBSigP.mB2
                End With

                da.Update(ds, "KWStatic")
                Me.cnnClose()
            End If
        Catch ex As Exception
            oLogger.AddLogEntry("DBErr201: " & Err.Number & ">" & Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Reads only N1 to N5 of the signature row, so the string and boolean fields keep a new
    ''' DB_StaticVar's defaults. With no row it returns an unfilled DB_StaticVar. After an error the
    ''' return value is never assigned, so it is Nothing.
    ''' </summary>
    Function GetDBSignature() As DB_StaticVar
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim sql As String
        Dim RP As New DB_StaticVar
        sql = "SELECT * FROM KW_Static WHERE StaticVarID=" & DB_StaticVar.StaticVarTypes.DB_Sig
        Try
            If Me.cnnOpen Then
                cmd = New OleDbCommand(sql, cnn)
                dr = cmd.ExecuteReader
                If dr.HasRows Then
                    dr.Read()
                    RP.mN1 = dr("N1")
                    RP.mN2 = dr("N2")
                    RP.mN3 = dr("N3")
                    RP.mN4 = dr("N4")
                    RP.mN5 = dr("N5")
                    dr.Close()
                End If

                cnn.Close()
            End If
            GetDBSignature = RP
        Catch ex As Exception
            oLogger.AddLogEntry("DBErr202: " & Err.Number & ">" & Err.Description)
            ' The connection is closed here because an error skips the normal close above.
            cnnClose()
        End Try
    End Function
    ''' <summary>
    ''' StaticVarID 0 is inserted or updated on its first matching row. Any other ID always appends
    ''' a new row, so repeated calls pile up entries. Example: adding ID 1 twice leaves two rows
    ''' with StaticVarID 1.
    ''' </summary>
    Sub AddStaticPack(ByVal iP As DB_StaticVar)
        Dim dr As DataRow
        Dim lSVrT As Long = iP.mStaticVarID
        Dim sql As String
        sql = "SELECT * FROM KW_Static WHERE StaticVarID=" & lSVrT
        Dim da As OleDbDataAdapter
        Dim ds As DataSet
        Dim cb As OleDbCommandBuilder
        Try
            If Me.cnnOpen Then
                da = New OleDbDataAdapter(sql, cnn)
                ds = New DataSet
                da.Fill(ds, "KWStatic")
                cb = New OleDbCommandBuilder(da)
                da.InsertCommand = cb.GetInsertCommand()
                da.UpdateCommand = cb.GetUpdateCommand()

                With ds.Tables("KWStatic")
                    Select Case lSVrT
                        ' Case 1 and Case Else behave the same way: each always adds a new row.
                        Case 0
                            If .Rows.Count = 0 Then
                                dr = .NewRow()
                                .Rows.Add(dr)
                            Else
                                dr = .Rows(0)
                            End If
                            '1 Room Add
                        Case 1

                            dr = .NewRow()

                            .Rows.Add(dr)

                        Case Else
                            dr = .NewRow()
                            .Rows.Add(dr)
                    End Select

                    dr("StaticVarID") = lSVrT
                    dr("S1") = iP.mS1 & ""
                    dr("S2") = iP.mS2 & ""
                    dr("S3") = iP.mS3 & ""
                    dr("S4") = iP.mS4 & ""
                    dr("N1") = iP.mN1
                    dr("N2") = iP.mN2
                    dr("N3") = iP.mN3
                    dr("N4") = iP.mN4
                    dr("N5") = iP.mN5
                    dr("B1") = iP.mB1
                    dr("B2") = iP.mB2
                End With

                da.Update(ds, "KWStatic")
                Me.cnnClose()
            End If
        Catch ex As Exception
            oLogger.AddLogEntry("DBErr203: " & Err.Number & ">" & Err.Description)
        End Try
    End Sub
    ''' <summary>
    ''' Matches a row on both N5 and StaticVarID, so N5 picks one entry within a type. Example:
    ''' StaticVarID 1 with N5 = 4 edits the row that has N5 = 4 among the ID 1 rows appended by
    ''' AddStaticPack. With no match, a new row is inserted.
    ''' </summary>
    Sub UpdateStaticPack(ByVal iP As DB_StaticVar)
        Dim dr As DataRow
        Dim lSVrP As Long = iP.mN5
        Dim sql As String
        sql = "SELECT * FROM KW_Static WHERE N5=" & lSVrP & " AND  StaticVarID=" & iP.mStaticVarID
        Dim da As OleDbDataAdapter
        Dim ds As DataSet
        Dim cb As OleDbCommandBuilder
        Try
            If Me.cnnOpen Then
                da = New OleDbDataAdapter(sql, cnn)
                ds = New DataSet
                da.Fill(ds, "KWStatic")
                cb = New OleDbCommandBuilder(da)
                da.InsertCommand = cb.GetInsertCommand()
                da.UpdateCommand = cb.GetUpdateCommand()

                With ds.Tables("KWStatic")
                    ' When several rows match, only the first is rewritten.
                    If .Rows.Count = 0 Then
                        dr = .NewRow()
                        .Rows.Add(dr)
                    Else
                        dr = .Rows(0)
                    End If


                    dr("StaticVarID") = iP.mStaticVarID
                    dr("S1") = iP.mS1 & ""
                    dr("S2") = iP.mS2 & ""
                    dr("S3") = iP.mS3 & ""
                    dr("S4") = iP.mS4 & ""
                    dr("N1") = iP.mN1
                    dr("N2") = iP.mN2
                    dr("N3") = iP.mN3
                    dr("N4") = iP.mN4
                    dr("N5") = iP.mN5
                    dr("B1") = iP.mB1
                    dr("B2") = iP.mB2
                End With

                da.Update(ds, "KWStatic")
                Me.cnnClose()
            End If
        Catch ex As Exception
            oLogger.AddLogEntry("DBErr204: " & Err.Number & ">" & Err.Description)
        End Try
    End Sub

End Class
