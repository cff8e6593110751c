' Reads and writes key reservation data for the database manager: it saves one reservation row,
' numbers new reservations, deletes them, and loads reservations along with the users allowed on
' each key. UpdateReservation calls GetResevNumber to fill in a missing number.
' LoadKeyReservationCol joins getUserNoRestCol and GetKeyUserRecord for each key to build that
' key's list of candidate users. RStatus holds a DBModType value: UpdateReservation writes AddNew
' or Update, and InitSetUpReservation resets every row to 0. Most methods catch errors, log a
' numbered DBErr code, and return an empty or partial result instead of throwing.
Option Strict Off
Option Explicit On 

Imports System.Data.OleDb

Partial Public Class KW_DB_Mgr

    ''' <summary>
    ''' Status codes stored in columns such as RStatus and mModType; several names share a value, so
    ''' a stored number cannot tell which alias was used.
    ''' </summary>
    Public Enum DBModType
        FromSystem = 0
        AddNew = 1
        Delete = 2
        Update = 3
        Unconditional = 4
        MainDataChanged = 5
        ''' <summary>
        ''' UnChanged is 0, the same as FromSystem, which is the value InitSetUpReservation writes
        ''' to every reservation.
        ''' </summary>
        UnChanged = FromSystem
        ''' <summary>
        ''' Ignore and Sync both equal MainDataChanged (5), so a Select Case on this enum treats all
        ''' three as one case.
        ''' </summary>
        Ignore = MainDataChanged
        Sync = MainDataChanged
    End Enum
    ''' <summary>
    ''' Table selectors; most entities come in a base, _Mod and Blend triple numbered consecutively.
    ''' </summary>
    Public Enum KWDBType
        Users = 1
        Users_Mod = 2
        UsersBlend = 3
        Keys = 4
        Key_Mod = 5
        KeysBlend = 6
        Groups = 7
        Groups_Mod = 8
        GroupsBlend = 9
        Restrictions = 10
        Restrictions_Mod = 11
        RestrictionBlend = 12
        RestNodes = 13
        RestNodes_Mod = 14
        RestNodesBlend = 15
        TZs = 16
        TZs_Mod = 17
        TZsBlend = 18
        Transactions = 19
        GrpKeyLists = 20
        GrpKeyLists_Mod = 21
        GrpKeyListsBlend = 22

        RestKeyList = 23
        RestKeyList_Mod = 24
        UserInfo = 25
        StaticDB = 26
        BioKWUsers = 27
        BioKWUsersMod = 28
        KeyAuthorization = 29

        KeyRingName = 30

        ''' <summary>
        ''' Passed to LoadTable by LoadKeyReservationCol to fetch key rows joined with their
        ''' reservations.
        ''' </summary>
        KeyReservations = 31
    End Enum
    Public Enum KeyListMode
        KeyWatcherKeyLists = 1
        AptmentKeyLists = 2
        AutoKeyLists = 3
    End Enum

    ''' <summary>
    ''' Saves one reservation, inserting it if no row with its number exists and updating it
    ''' otherwise; returns False if the connection cannot be opened or any step throws.
    ''' </summary>
    Public Function UpdateReservation(ByVal iPack As DB_Resv_Record, _
        ByVal iNewFlag As Boolean) As Boolean
        Try
            If cnnOpen() = False Then Exit Function

            Dim rsDBRecord As DataRow
            Dim I As Long
            I = iPack.mReservationNo
            If I = 0 Then
                iPack.mReservationNo = GetResevNumber()
            End If
            Dim SQL As String
            SQL = "SELECT * FROM Reservations Where ReservationNo=" & I
            Dim oDataAdapt As New OleDbDataAdapter(SQL, cnn)
            Dim oCmdBuilder As OleDbCommandBuilder
            Dim myDataSet As New DataSet
            oDataAdapt.Fill(myDataSet, "Reservations")
            ' The command builder derives INSERT and UPDATE statements from the schema of the
            ' SELECT above, so the query must keep returning the full Reservations row including
            ' its key column.
            oCmdBuilder = New OleDbCommandBuilder(oDataAdapt)
            oDataAdapt.InsertCommand = oCmdBuilder.GetInsertCommand
            oDataAdapt.UpdateCommand = oCmdBuilder.GetUpdateCommand
            Dim DbRecordTable As DataTable
            DbRecordTable = myDataSet.Tables("Reservations")
            ' A row added through Rows.Add is in the Added state and is sent as an INSERT; an
            ' existing row edited in place is sent as an UPDATE.
            If DbRecordTable.Rows.Count = 0 Then
                rsDBRecord = DbRecordTable.NewRow()
                DbRecordTable.Rows.Add(rsDBRecord)
            Else
                rsDBRecord = DbRecordTable.Rows(0)
            End If
            'assignment

            rsDBRecord("ReservationNo") = iPack.mReservationNo
            rsDBRecord("RKeyNo") = iPack.mResvKeyNo
            rsDBRecord("RUserNo") = iPack.mResvUserNo
            rsDBRecord("RDateOut") = iPack.mResvDateOut
            rsDBRecord("RHrOut") = iPack.mResvHrOut
            rsDBRecord("RMinOut") = iPack.mResvMinOut
            rsDBRecord("RDateIn") = iPack.mResvDateIn
            rsDBRecord("RHrIn") = iPack.mResvHrIn
            rsDBRecord("RMinIn") = iPack.mResvMinIn
            ' iNewFlag only decides the status written to RStatus; whether the row is inserted or
            ' updated depends solely on whether the SELECT found a row.
            If iNewFlag Then
                rsDBRecord("RStatus") = DBModType.AddNew
            Else
                rsDBRecord("RStatus") = DBModType.Update
            End If

            rsDBRecord("Reserved1") = ""
            DbRecordTable = Nothing
            ' Update pushes the pending row change through the commands built above; the
            ' connection is closed only after this succeeds.
            oDataAdapt.Update(myDataSet, "Reservations")
            cnnClose()
            UpdateReservation = True

        Catch ex As Exception
            oLogger.AddLogEntry("DBErr901: " & Err.Number & ">" & Err.Description)
            UpdateReservation = False
        End Try

    End Function
    ''' <summary>
    ''' Returns the lowest positive reservation number not yet used, scanning the sorted numbers for
    ''' the first gap: for 1,2,4 it returns 3, for 1,2,3 it returns 4, and for an empty table or a
    ''' failed connection it returns 1.
    ''' </summary>
    Private Function GetResevNumber() As Integer
        Dim I As Integer
        Dim DBDataTable As New DataTable
        Dim DBDataSet As New DataSet
        Dim SQL As String
        Dim rsDBRecord As DataRow
        Dim oDa As OleDbDataAdapter
        If cnnOpen() Then
            SQL = "SELECT ReservationNo from Reservations Order by ReservationNo"
            oDa = New OleDbDataAdapter(SQL, cnn)
            oDa.Fill(DBDataSet)
            DBDataTable = DBDataSet.Tables(0)
            cnnClose()
        End If
        I = 1
        If DBDataTable.Rows.Count > 0 Then
            For Each rsDBRecord In DBDataTable.Rows
                ' The scan stops at the first row whose number differs from the counter, which
                ' relies on the ascending ORDER BY in the query.
                If I <> rsDBRecord(0) Then Exit For
                I = I + 1
            Next
        End If
        Return I
    End Function

    ''' <summary>
    ''' Deletes a reservation by number through ActionExcute; it returns True unless that call
    ''' throws.
    ''' </summary>
    Public Function DeleteResv(ByVal iResevID As Long) As Boolean
        Try
            Dim SQL As String
            SQL = "DELETE * FROM Reservations Where ReservationNo=" & iResevID
            ActionExcute(SQL)
            DeleteResv = True

        Catch ex As Exception
            oLogger.AddLogEntry("DBErr902: " & Err.Number & ">" & Err.Description)
            DeleteResv = False
        End Try
    End Function

    ''' <summary>
    ''' Builds one DB_Key_Record per key, each holding its reservations and the users who may
    ''' reserve it, from rows assumed to be grouped by key number in column 0.
    ''' </summary>
    Public Function LoadKeyReservationCol() As Collection
        Dim Rtn As Collection
        Try
            Dim DBDataTable As DataTable
            Dim rsDBRecord As DataRow
            Dim HaveRecordFlag As Boolean
            Rtn = New Collection
            Dim I As Integer = 0
            Dim iKeyRecord As DB_Key_Record
            Dim iKeyID As Integer
            Dim ResevCol1 As Collection
            Dim ResevCol As New Collection
            Dim iReservationRecord As DB_Resv_Record
            Dim kRestRecord As New DB_Restriction_Record
            Dim KUserNoRestCol As Collection
            Dim RestAllTotalCol As New Collection

            ' Each row carries the key number and name in columns 0 and 1, followed by reservation
            ' fields from column 2 on, which are empty when the key has no reservation.
            DBDataTable = LoadTable(KWDBType.KeyReservations, "")
            If DBDataTable.Rows.Count > 0 Then
                HaveRecordFlag = True
            Else
                HaveRecordFlag = False
            End If

            ' Fetched once, so the same restriction objects are added to every key's user list and
            ' are shared between keys.
            KUserNoRestCol = getUserNoRestCol()
            For Each rsDBRecord In DBDataTable.Rows
                ' A change of key number closes the previous key: its collected reservations are
                ' attached and it is added to the result before a new record is started. Keys
                ' whose rows are not adjacent would produce duplicate records.
                If I <> rsDBRecord(0) Then
                    If Not iKeyRecord Is Nothing Then
                        iKeyRecord.ReservationRecords = ResevCol
                        Rtn.Add(iKeyRecord)
                        ResevCol = New Collection
                    End If
                    iKeyRecord = New DB_Key_Record
                    I = rsDBRecord(0)
                    iKeyRecord.mKeyNo = I
                    iKeyRecord.mKeyName = mTrim(rsDBRecord(1))
                    Dim J As Integer
                    For J = 1 To KUserNoRestCol.Count()
                        kRestRecord = KUserNoRestCol(J)
                        RestAllTotalCol.Add(kRestRecord)
                    Next
                    ' Each key's user list is the users without key restrictions, followed by the
                    ' users restricted to this key directly or through a group.
                    ResevCol1 = GetKeyUserRecord(I)
                    For J = 1 To ResevCol1.Count()
                        kRestRecord = ResevCol1(J)
                        RestAllTotalCol.Add(kRestRecord)
                    Next
                    iKeyRecord.ReservUserRecords = RestAllTotalCol
                    RestAllTotalCol = New Collection
                End If

                ' Appending "" turns a DBNull reservation number into an empty string, so key rows
                ' with no reservation add nothing to ResevCol.
                If rsDBRecord(2) & "" <> "" Then
                    iReservationRecord = New DB_Resv_Record
                    iReservationRecord.mReservationNo = rsDBRecord(2)
                    iReservationRecord.mResvKeyNo = rsDBRecord(3)
                    iReservationRecord.mResvUserNo = rsDBRecord(4)
                    iReservationRecord.mResvDateOut = rsDBRecord(5)
                    iReservationRecord.mResvHrOut = rsDBRecord(6)
                    iReservationRecord.mResvMinOut = rsDBRecord(7)
                    iReservationRecord.mResvDateIn = rsDBRecord(8)
                    iReservationRecord.mResvHrIn = rsDBRecord(9)
                    iReservationRecord.mResvMinIn = rsDBRecord(10)
                    iReservationRecord.mResvStatus = rsDBRecord(11)
                    ResevCol.Add(iReservationRecord)
                End If
            Next

            ' The loop closes a key only when the next key starts, so the last key is added here;
            ' HaveRecordFlag avoids adding Nothing when the table was empty.
            If HaveRecordFlag Then
                iKeyRecord.ReservationRecords = ResevCol
                Rtn.Add(iKeyRecord)
            End If
            LoadKeyReservationCol = Rtn
        Catch ex As Exception
            oLogger.AddLogEntry("DBErr903: " & Err.Number & ">" & Err.Description)
            ' On error the keys completed before the failure are returned.
            LoadKeyReservationCol = Rtn
        End Try
    End Function
    ''' <summary>
    ''' Lists users whose RestKeyFlag is 0 as restriction records with mEnabledFlag False and
    ''' mKeyFlag True, ready to merge into each key's user list.
    ''' </summary>
    Private Function getUserNoRestCol() As Collection
        Dim KRestTotalCol As New Collection
        Dim SQL As String
        Dim rsDBRecord As DataRow
        Dim KRestRecord As DB_Restriction_Record
        Dim DBDataTable As DataTable
        Try
            SQL = "SELECT distinct Users.UserID, Users.UserFName, Users.UserLName FROM Users WHERE Users.RestKeyFlag= 0"
            DBDataTable = GetReportData(SQL)
            For Each rsDBRecord In DBDataTable.Rows
                KRestRecord = New DB_Restriction_Record
                KRestRecord.mEnabledFlag = False
                KRestRecord.mKeyFlag = True
                KRestRecord.mRestUID = rsDBRecord(0)
                KRestRecord.mUFName = mTrim(rsDBRecord(1))
                KRestRecord.mULName = mTrim(rsDBRecord(2))
                KRestTotalCol.Add(KRestRecord)
            Next
            Return KRestTotalCol

        Catch ex As Exception
            oLogger.AddLogEntry("DBErr904: " & Err.Number & ">" & Err.Description)
            Return KRestTotalCol
        End Try
    End Function
    ''' <summary>
    ''' Collects the users restricted on one key: first direct key restrictions, then restrictions
    ''' on groups whose key list contains the key. Val turns a non-numeric iKeyNo into 0.
    ''' </summary>
    Private Function GetKeyUserRecord(ByVal iKeyNo As String) As Collection
        Dim KRestTotalCol As New Collection
        Dim SQL As String
        Dim rsDBRecord As DataRow
        Dim KRestRecord As DB_Restriction_Record

        Dim DBDataTable As DataTable
        Try
            SQL = "SELECT DISTINCT Keys.KeyNo, Restrictions.KeyFlag, "
            SQL = SQL & " Users.UserID, Users.UserFName, Users.UserLName, Restrictions.TZNo, Restrictions.DOW "
            SQL = SQL & " FROM (Keys LEFT JOIN Restrictions ON Keys.KeyNo ="
            SQL = SQL & " Restrictions.KeyGrpNo) LEFT JOIN Users ON Restrictions.RestUID = Users.UserID "
            SQL = SQL & " WHERE Keys.KeyNo=" & Val(iKeyNo)
            SQL = SQL & " ORDER BY Restrictions.KeyFlag,Users.UserID"

            DBDataTable = GetReportData(SQL)
            For Each rsDBRecord In DBDataTable.Rows
                KRestRecord = New DB_Restriction_Record

                ' KeyFlag arrives as a Boolean from the Access provider and as a number or null
                ' from SQL Server, so it is normalised to 1 or 0 before the test below. A key with
                ' no restriction row yields a null flag, becomes 0, and is skipped.
                If SQLServerFlag = False Then
                    If Not IsDBNull(rsDBRecord(1)) AndAlso rsDBRecord(1) = True Then rsDBRecord(1) = 1 Else rsDBRecord(1) = 0
                Else
                    If Val(rsDBRecord(1) & "") = 0 Then
                        rsDBRecord(1) = 0
                    End If
                End If
                If rsDBRecord(1) <> 0 Then
                    KRestRecord.mKey_Grp_No = rsDBRecord(0)
                    KRestRecord.mEnabledFlag = rsDBRecord(1)
                    KRestRecord.mKeyFlag = True
                    KRestRecord.mRestUID = Val(rsDBRecord(2) & "")
                    KRestRecord.mUFName = mTrim(rsDBRecord(3) & "")
                    KRestRecord.mULName = mTrim(rsDBRecord(4) & "")
                    KRestRecord.mHoliday_TZ = Val(rsDBRecord(5) & "")
                    KRestRecord.mDOW = Val(rsDBRecord(6) & "")
                    KRestTotalCol.Add(KRestRecord)
                End If
            Next
            'check the restriction for key
            SQL = "SELECT DISTINCT Restrictions.RestUID, Users.UserFName, Users.UserLName, "
            SQL = SQL & "Restrictions.TZNo, Restrictions.DOW "
            SQL = SQL & " FROM (Restrictions INNER JOIN GroupKeyLists ON Restrictions.KeyGrpNo"
            SQL = SQL & "=GroupKeyLists.GrpNo) INNER JOIN Users ON Restrictions.RestUID = Users.UserID"
            ' KeyFlag = 0 marks a restriction whose KeyGrpNo is a group number rather than a key
            ' number.
            SQL = SQL & " WHERE Restrictions.KeyFlag = 0"
            SQL = SQL & " And GroupKeyLists.KeyNo=" & Val(iKeyNo)
            DBDataTable = GetReportData(SQL)
            For Each rsDBRecord In DBDataTable.Rows
                KRestRecord = New DB_Restriction_Record
                KRestRecord.mKey_Grp_No = iKeyNo
                KRestRecord.mEnabledFlag = True
                KRestRecord.mKeyFlag = False
                KRestRecord.mRestUID = rsDBRecord(0)
                KRestRecord.mUFName = mTrim(rsDBRecord(1) & "")
                KRestRecord.mULName = mTrim(rsDBRecord(2) & "")
                KRestRecord.mHoliday_TZ = rsDBRecord(3)
                KRestRecord.mDOW = rsDBRecord(4)
                KRestTotalCol.Add(KRestRecord)
            Next

            Return KRestTotalCol

        Catch ex As Exception
            oLogger.AddLogEntry("DBErr905: " & Err.Number & ">" & Err.Description)
            Return KRestTotalCol
        End Try

    End Function

    ''' <summary>
    ''' Lists every key a user is restricted to, expanding group restrictions into the keys of that
    ''' group. A key reached both directly and through a group appears more than once.
    ''' </summary>
    Public Function LoadUserKeyCol(ByVal iUserID As String) As Collection
        Dim Rtn As New Collection
        Dim SQL As String
        Dim DBDataTable As DataTable
        Dim rsDBRecord As DataRow
        Dim rsDBRecord1 As DataRow
        Dim DBDataTable1 As DataTable
        Dim iKeyID As Integer
        Dim iKeyRecord As DB_Key_Record
        Try
            SQL = "SELECT DISTINCT Users.UserID, Restrictions.KeyGrpNo, Keys.KeyName, Restrictions.KeyFlag "
            SQL = SQL & " FROM (Users INNER JOIN Restrictions ON Users.UserID = Restrictions.RestUID) "
            SQL = SQL & " LEFT JOIN Keys ON Restrictions.KeyGrpNo = Keys.KeyNo"
            ' The filter keeps direct key restrictions only when the key still exists, and keeps
            ' all group restrictions, where the Keys join matches nothing useful.
            SQL = SQL & " WHERE Users.UserID=" & Val(iUserID) & " AND (Keys.KeyNo Is Not Null OR Restrictions.KeyFlag = 0)"

            DBDataTable = GetReportData(SQL)
            If DBDataTable.Rows.Count > 0 Then
                For Each rsDBRecord In DBDataTable.Rows
                    iKeyID = rsDBRecord(1)
                    ' A true KeyFlag means KeyGrpNo is a key number, which is added as-is;
                    ' otherwise it is a group number and the group's keys are loaded by a second
                    ' query.
                    If rsDBRecord(3) = True Then
                        iKeyRecord = New DB_Key_Record
                        iKeyRecord.mKeyNo = rsDBRecord(1)
                        iKeyRecord.mKeyName = rsDBRecord(2)
                        iKeyRecord.mModType = DBModType.FromSystem
                        Rtn.Add(iKeyRecord)
                    Else
                        SQL = "SELECT Keys.KeyNo, Keys.KeyName"
                        SQL = SQL & " FROM (GroupKeyLists INNER JOIN Keys ON GroupKeyLists.KeyNo = Keys.KeyNo) "
                        SQL = SQL & " INNER JOIN Groups ON GroupKeyLists.GrpNo = Groups.GrpNo"
                        SQL = SQL & " WHERE Groups.GrpNo =" & iKeyID
                        DBDataTable1 = GetReportData(SQL)
                        For Each rsDBRecord1 In DBDataTable1.Rows
                            iKeyRecord = New DB_Key_Record
                            iKeyRecord.mKeyNo = rsDBRecord1(0)
                            iKeyRecord.mKeyName = rsDBRecord1(1)
                            ' Keys reached through a group get this fixed mod type instead of
                            ' FromSystem, which separates them from directly restricted keys.
                            iKeyRecord.mModType = &H3E7
                            Rtn.Add(iKeyRecord)
                        Next
                    End If

                Next
            End If
            LoadUserKeyCol = Rtn
        Catch ex As Exception
            oLogger.AddLogEntry("DBErr906: " & Err.Number & ">" & Err.Description)
            LoadUserKeyCol = Rtn
        End Try
    End Function
    ''' <summary>
    ''' Loads one time zone by number; if several rows match, the last one read wins, and if none
    ''' match or the connection fails it returns Nothing.
    ''' </summary>
    Public Function GetTimeZonePacket(ByVal iTZ As Integer) As DB_TZ_Record
        Dim SQL As String
        Dim rtnPacket As DB_TZ_Record
        Dim DBcmd As OleDbCommand
        Dim rs As OleDbDataReader
        Try
            SQL = "Select * from TimeZones WHERE TZNo=" & iTZ
            If cnnOpen() Then
                DBcmd = New OleDbCommand(SQL, cnn)
                rs = DBcmd.ExecuteReader
                Do While rs.Read
                    rtnPacket = New DB_TZ_Record
                    rtnPacket.mTZ_No = rs("TZNo")
                    rtnPacket.mTZName = rs("TZName") & ""
                    rtnPacket.mStartHr = rs("StartHr") & ""
                    rtnPacket.mEndHr = rs("EndHr") & ""
                    rtnPacket.mStartMin = rs("StartMin")
                    rtnPacket.mEndMin = rs("EndMin")
                    rtnPacket.mTypeTimeDuration = rs("TypeTimeDuration")
                    ' The total-minutes value is stored in the Reserved2 column.
                    rtnPacket.mTZDTotalMin = rs("Reserved2")
                Loop
                rs.Close()
                cnn.Close()
                GetTimeZonePacket = rtnPacket
            End If
        Catch ex As Exception
            oLogger.AddLogEntry("DBErr907: " & Err.Number & ">" & Err.Description)
            GetTimeZonePacket = Nothing
        End Try

    End Function
    ''' <summary>
    ''' Returns every reservation, or an empty collection when either reservation flag is off;
    ''' RStatus is not read.
    ''' </summary>
    Public Function GetReservationCollection() As Collection
        Dim SQL As String
        Dim DBcmd As OleDbCommand
        Dim rs As OleDbDataReader
        Dim rtnCol As New Collection
        Try
            If ReservationFlag = False Then Return rtnCol
            If DBReservationFlag = False Then Return rtnCol

            SQL = "SELECT * FROM Reservations"

            If cnnOpen() Then
                DBcmd = New OleDbCommand(SQL, cnn)
                rs = DBcmd.ExecuteReader
                Dim pRecord As DB_Resv_Record
                Do While rs.Read
                    pRecord = New DB_Resv_Record
                    pRecord.mReservationNo = rs("ReservationNo")
                    pRecord.mResvKeyNo = rs("RKeyNo") & ""
                    pRecord.mResvUserNo = rs("RUserNo") & ""
                    pRecord.mResvDateOut = rs("RDateOut") & ""
                    pRecord.mResvHrOut = rs("RHrOut")
                    pRecord.mResvMinOut = rs("RMinOut")
                    pRecord.mResvHrIn = rs("RHrIn")
                    pRecord.mResvMinIn = rs("RMinIn")
                    pRecord.mResvDateIn = rs("RDateIn") & ""
                    ' Called only after all date and time fields are set on the record.
                    pRecord.mLoadResevDuration()
                    rtnCol.Add(pRecord)
                Loop
                rs.Close()
                cnn.Close()
            End If
            GetReservationCollection = rtnCol
        Catch ex As Exception
            oLogger.AddLogEntry("DBErr908: " & Err.Number & ">" & Err.Description)
            GetReservationCollection = rtnCol
        End Try
    End Function
    ''' <summary>
    ''' Resets RStatus to 0 (FromSystem) on all reservations when both reservation flags are on,
    ''' clearing the AddNew and Update marks written by UpdateReservation.
    ''' </summary>
    Public Sub InitSetUpReservation()
        Try
            Dim SQL As String
            If ReservationFlag = False Then Exit Sub
            If DBReservationFlag = False Then Exit Sub
            SQL = "Update Reservations Set RStatus=" & 0
            ActionExcute(SQL)
        Catch ex As Exception
            oLogger.AddLogEntry("DBErr209: " & Err.Number & ">" & Err.Description)
        End Try
    End Sub

End Class
