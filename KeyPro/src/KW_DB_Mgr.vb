' Opens, creates, queries and writes the program's database, which is either an Access file
' reached through the Jet OLE DB provider or a SQL Server database, depending on SQLServerFlag. A
' call to init or DBini must come first: it sets DBPath and DBName, checks that the database
' exists and stores the connection string. cnnOpen then applies that string to the single shared
' OleDbConnection. The query helpers open that connection, fill a DataSet or run a scalar command,
' and usually close it again; overloads with a close flag can leave it open, and the next cnnOpen
' reuses it. Most failures are logged with a numbered code and come back as False, Nothing or
' zero.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Data.SqlClient

Partial Public Class KW_DB_Mgr
    ''' <summary>
    ''' Folder of the Access file, ending in a backslash when set through init or the two-argument
    ''' DBini; it is joined directly to DBName to form the full file path.
    ''' </summary>
    Private DBPath As String
    ''' <summary>
    ''' For Access this holds the file name with its extension (".mdb" or ".rpt"); for SQL Server it
    ''' holds the bare database name.
    ''' </summary>
    Private DBName As String
    ''' <summary>
    ''' Connection string built by BuildCnnStr in DBini; cnnOpen assigns it to cnn whenever the
    ''' connection is not already open.
    ''' </summary>
    Private DBCnnString As String
    ''' <summary>
    ''' For SQL Server, BuildCnnStr returns this field as it stands, so it must hold the full
    ''' connection string before DBini builds DBCnnString.
    ''' </summary>
    Private DBSQLString As String

    'SQL Parameters 
    Private MasterDBCNN As String
    Private SAVelvevelCNN As String
    Private SrName As String
    Private SAName As String
    Private SaPW As String

    ''' <summary>
    ''' One connection shared by every method in the class, so an operation that leaves it open
    ''' affects the state the next call finds.
    ''' </summary>
    Private cnn As New OleDbConnection
    Private oLogger As New Logger
    ''' <summary>
    ''' The LoadTable overloads declare a local of the same name, so they do not assign this field.
    ''' </summary>
    Private ModTable As DataTable
    Private BioDB As Bio_DB_Mgr

    ''' <summary>
    ''' Selects a database inside the folder already stored in DBPath, which init or the
    ''' two-argument DBini must have set. It returns True only when the database is found and the
    ''' connection string has been stored.
    ''' </summary>
    Public Function DBini(ByVal iDBNameS As String) As Boolean
        Try
            ' Closes any current connection first, because cnnOpen only applies the new connection
            ' string when the connection is not open.
            cnnClose()
            If (SQLServerFlag = False) Then 'Access Database
                DBName = iDBNameS & ".mdb"

                ' ExistFile returns an empty string when Dir finds no matching file.
                If Me.ExistFile(DBPath & DBName) = "" Then
                    Return False
                Else
                    DBCnnString = Me.BuildCnnStr(DBPath, DBName, PW)
                    Return True
                End If
            Else
                DBName = iDBNameS
                Call LoadSQLParameters(DBName)

                If (ExistSQLServerDB(DBName) = True) Then
                    DBCnnString = Me.BuildCnnStr(DBPath, iDBNameS, "")
                    Return True
                Else
                    Return False
                End If
            End If
        Catch ex As Exception
            oLogger.AddLogEntry("DBErr1: " & Err.Number & ">" & Err.Description)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Returns True when the Reservations table can be read, which makes this a test of whether
    ''' that table exists in the current database.
    ''' </summary>
    Public Function DBTestReservationFlag() As Boolean
        Return GetReservationFlag()
    End Function


    ''' <summary>
    ''' The rows filled into ds are discarded; only success or failure matters. If cnnOpen fails, no
    ''' Return runs, so the function yields the default False.
    ''' </summary>
    Private Function GetReservationFlag() As Boolean

        Dim strSQL As String
        Dim ds As New DataSet()

        Try
            'Open cnn
            If cnnOpen() Then
                strSQL = "SELECT * FROM Reservations"
                Dim da As New OleDbDataAdapter(strSQL, cnn)
                da.Fill(ds)

                cnnClose()

                Return True

            End If
        Catch ex As Exception
            cnnClose()
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Same as the one-argument DBini, but it also sets DBPath. For Access it first adds a trailing
    ''' backslash, so "C:\Data" and "C:\Data\" both lead to "C:\Data\" plus the name and ".mdb".
    ''' </summary>
    Public Function DBini(ByVal iPathS As String, ByVal iNameS As String) As Boolean

        Try
            cnnClose()

            'determine if the db is Access or SQLServer
            If (SQLServerFlag = False) Then 'Access Database
                ' Mid with a start at the string's length returns only its last character.
                If Mid(iPathS, Len(iPathS)) <> "\" Then
                    iPathS = iPathS & "\"
                End If
                DBPath = iPathS
                DBName = iNameS & ".mdb"
                If Me.ExistFile(DBPath & DBName) = "" Then
                    Return False
                Else
                    DBCnnString = Me.BuildCnnStr(DBPath, DBName, PW)
                    Return True
                End If
            Else 'SQLServer
                DBName = iNameS
                DBPath = iPathS

                Call LoadSQLParameters(DBName)

                If (ExistSQLServerDB(DBName) = True) Then
                    DBCnnString = Me.BuildCnnStr(DBPath, DBName, "")
                    Return True
                Else
                    Return False
                End If
            End If
        Catch ex As Exception
            oLogger.AddLogEntry("DBErr2: " & Err.Number & ">" & Err.Description)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Selects a ".rpt" file in DBPath instead of an ".mdb" file. It checks the file whatever
    ''' SQLServerFlag holds, and builds the connection string through the same BuildCnnStr.
    ''' </summary>
    Public Function DBini(ByVal iDBNameS As String, ByVal ArchiveFlag As Boolean) As Boolean
        cnnClose()
        DBName = iDBNameS & ".rpt"

        If Me.ExistFile(DBPath & DBName) = "" Then
            Return False
        Else
            DBCnnString = Me.BuildCnnStr(DBPath, DBName, PW)
            Return True
        End If
    End Function
    ''' <summary>
    ''' Opens the shared connection only if it is not already open; a state of 1 is
    ''' ConnectionState.Open. A connection left open by an earlier call is reused as it is. On
    ''' failure it shows a message box and logs the error as well as returning False.
    ''' </summary>
    Private Function cnnOpen() As Boolean
        Dim blnOpenOK As Boolean = False

        Try
            ' The connection string is assigned only while the connection is closed, because
            ' OleDbConnection does not allow it to change on an open connection.
            If cnn.State <> 1 Then
                cnn.ConnectionString = DBCnnString
                cnn.Open()
            End If

            If cnn.State = 1 Then
                Return True
            End If
        Catch ex As Exception
            MessageBox.Show("Error in OpenConnection: " & ex.Message)
            oLogger.AddLogEntry("DBErr3: " & Err.Number & ">" & Err.Description)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Any exception from Close is swallowed, so callers can call this at any time, including
    ''' before the first open.
    ''' </summary>
    Public Sub cnnClose()
        Try
            cnn.Close()
        Catch : End Try
    End Sub
    ''' <summary>
    ''' For Access it returns a Jet 4.0 read-write string that carries the database password. For
    ''' SQL Server all three arguments are ignored and DBSQLString is returned.
    ''' </summary>
    Private Function BuildCnnStr(ByVal strDbPath As String, ByVal strDbName As String, ByVal strPW As String) As String
        Dim strOutput As String
        If SQLServerFlag = False Then
            strOutput = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & strDbPath & strDbName & _
                       ";Mode=ReadWrite;Jet OLEDB:Database Password=" & strPW

            Return strOutput
        Else 'build SQL server connection string
            Return DBSQLString
        End If
    End Function
    ''' <summary>
    ''' Uses the Visual Basic Dir function: the result is the matched file name, or an empty string
    ''' when nothing matches.
    ''' </summary>
    Private Function ExistFile(ByVal FileName As String) As String
        Dim ret As String
        ret = Dir(FileName)
        Return ret
    End Function
    ''' <summary>
    ''' Stores the database folder, adding a trailing backslash when it is missing, so later DBini
    ''' calls can append a file name directly.
    ''' </summary>
    Public Sub init(ByVal PathS As String)
        If Mid(PathS, Len(PathS)) <> "\" Then
            PathS = PathS & "\"
        End If

        DBPath = PathS
    End Sub
    ''' <summary>
    ''' Runs the SQL that GetSQL builds for the given table type and filter, and returns the first
    ''' table of the result, closing the connection afterwards. It returns Nothing when the
    ''' connection cannot be opened or the query throws.
    ''' </summary>
    Public Function LoadTable(ByVal Index As KWDBType, ByVal SFilter As String) As DataTable
        Dim ModSQLString As String
        Dim ds As New DataSet()
        Dim ModTable As New DataTable()

        Try
            'Open cnn
            If cnnOpen() Then
                ModSQLString = GetSQL(Index, SFilter)

                Dim da As New OleDbDataAdapter(ModSQLString, cnn)
                da.Fill(ds)

                ModTable = ds.Tables(0)
                cnnClose()

                Return ModTable

            End If
        Catch ex As Exception
            oLogger.AddLogEntry("DBErr01: " & Err.Number & ">" & Err.Description)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Like LoadTable, but the caller decides whether to close the connection. Passing False lets a
    ''' series of loads share one open connection, since cnnOpen leaves an open connection in place.
    ''' </summary>
    Public Function LoadTable(ByVal Index As KWDBType, ByVal SFilter As String, ByVal closeCNNFlag As Boolean) As DataTable
        Dim ModSQLString As String
        Dim ds As New DataSet()
        Dim ModTable As New DataTable()

        Try
            'Open cnn
            If cnnOpen() Then
                ModSQLString = GetSQL(Index, SFilter)

                Dim da As New OleDbDataAdapter(ModSQLString, cnn)
                da.Fill(ds)

                ModTable = ds.Tables(0)
                If closeCNNFlag Then
                    cnnClose()
                End If

                Return ModTable

            End If
        Catch ex As Exception
            oLogger.AddLogEntry("DBErr02: " & Err.Number & ">" & Err.Description)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' For Access it copies TemplateDB.mdb from the application's startup folder to the target,
    ''' adding ".mdb" when the name lacks it. It never overwrites: a missing template or an existing
    ''' target only shows a warning.
    ''' </summary>
    Public Sub NewDatabase(ByVal targetPath As String, ByVal targetDBName As String)
        Dim TemplatePath As String
        Dim TemplateDBName As String
        Dim TemplateFullPath As String 'the full path to the Template Database

        Dim targetFullPath As String

        TemplateDBName = "TemplateDB.mdb"

        TemplatePath = Application.StartupPath & "\"

        Try

            If (SQLServerFlag = False) Then
                TemplateFullPath = TemplatePath & TemplateDBName

                If Mid(targetPath, Len(targetPath)) <> "\" Then
                    targetPath = targetPath & "\"
                End If
                ' Names shorter than four characters cannot already end in ".mdb". They are
                ' extended before Mid would be called with a start below 1. For example, "ab"
                ' becomes "ab.mdb", "Site" becomes "Site.mdb", and "Main.MDB" is kept, because the
                ' check ignores case.
                If Len(targetDBName) < 4 Then
                    targetDBName = targetDBName & ".mdb"
                ElseIf Not UCase(Mid(targetDBName, Len(targetDBName) - 3)) = ".MDB" Then
                    targetDBName = targetDBName & ".mdb"
                End If

                targetFullPath = targetPath & targetDBName

                If Me.ExistFile(TemplateFullPath) = "" Then
                    Dim msg As String
                    msg = gf_Get_GlobalString("2300")

                    MessageBox.Show(msg, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ElseIf Me.ExistFile(targetFullPath) <> "" Then 'Target file already exists
                    Dim msg As String
                    msg = gf_Get_GlobalString("2301")
                    MessageBox.Show(msg, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Else
                    FileCopy(TemplateFullPath, targetFullPath)
                End If
            Else 'SQL Server Database
                Call Me.NewSQLServerDB(targetDBName, targetPath)
            End If
        Catch ex As Exception
            oLogger.AddLogEntry("DBErr03: " & Err.Number & ">" & Err.Description)
        End Try
    End Sub
    ''' <summary>
    ''' Creates the database named by the current DBPath and DBName, so DBini must have run first.
    ''' Unlike the other overload, it adds no backslash or extension, relying on the values DBini
    ''' already stored.
    ''' </summary>
    Public Sub NewDatabase()
        Dim TemplatePath As String
        Dim TemplateDBName As String
        Dim TemplateFullPath As String 'the full path to the Template Database

        Dim targetPath As String
        Dim targetDBName As String
        Dim targetFullPath As String

        TemplateDBName = "TemplateDB.mdb"

        TemplatePath = Application.StartupPath & "\"
        targetPath = DBPath
        targetDBName = DBName

        Try
            If SQLServerFlag = False Then
                TemplateFullPath = TemplatePath & TemplateDBName
                targetFullPath = targetPath & targetDBName

                If Me.ExistFile(TemplateFullPath) = "" Then
                    Dim msg As String
                    msg = gf_Get_GlobalString("2300")
                    MessageBox.Show(msg, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ElseIf Me.ExistFile(targetFullPath) <> "" Then 'Target file already exists
                    Dim msg As String
                    msg = gf_Get_GlobalString("2301")
                    MessageBox.Show(msg, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Else
                    FileCopy(TemplateFullPath, targetFullPath)
                End If
            Else
                Call Me.NewSQLServerDB(targetDBName, targetPath)
            End If
        Catch ex As Exception
            oLogger.AddLogEntry("DBErr04: " & Err.Number & ">" & Err.Description)
        End Try

    End Sub
    ''' <summary>
    ''' Empties every table and its matching _Mod table through DeleteTableData, then closes the
    ''' connection. An exception stops the remaining deletes, and it is only logged.
    ''' </summary>
    Public Sub DeleteAllTables()
        Try
            DeleteTableData(KWDBType.Users, "")
            DeleteTableData(KWDBType.Users_Mod, "")
            DeleteTableData(KWDBType.Keys, "")
            DeleteTableData(KWDBType.Key_Mod, "")
            DeleteTableData(KWDBType.TZs, "")
            DeleteTableData(KWDBType.TZs_Mod, "")
            DeleteTableData(KWDBType.Groups, "")
            DeleteTableData(KWDBType.Groups_Mod, "")
            DeleteTableData(KWDBType.GrpKeyLists, "")
            DeleteTableData(KWDBType.GrpKeyLists_Mod, "")
            DeleteTableData(KWDBType.RestNodes, "")
            DeleteTableData(KWDBType.RestNodes_Mod, "")
            DeleteTableData(KWDBType.Restrictions, "")
            DeleteTableData(KWDBType.Restrictions_Mod, "")

            cnnClose()
        Catch ex As Exception
            oLogger.AddLogEntry("DBErr05: " & Err.Number & ">" & Err.Description)
        End Try
    End Sub
    ''' <summary>
    ''' Returns True when the query for the given type yields a non-empty first value. Users and
    ''' Groups are searched in both the base table and its _Mod table through a UNION. For
    ''' BioKWUsers, any row in UserBios counts.
    ''' </summary>
    Public Function ExitRecord(ByVal itype As KWDBType, ByVal iID As Integer) As Boolean
        Dim strSQL As String
        Dim iUS As String

        Try
            Select Case itype
                Case KWDBType.Users
                    strSQL = "SELECT Users.UserFName FROM Users WHERE Users.UserID=" & iID
                    strSQL = strSQL & " UNION "
                    strSQL = strSQL & "SELECT Users_Mod.UserFName FROM Users_Mod WHERE Users_Mod.UserID=" & iID
                Case KWDBType.Groups
                    strSQL = "SELECT Groups.GrpName FROM Groups WHERE Groups.GrpNo=" & iID
                    strSQL = strSQL & " UNION "
                    strSQL = strSQL & "SELECT Groups_Mod.GrpName FROM Groups_Mod WHERE Groups_Mod.GrpNo=" & iID
                Case KWDBType.RestNodes_Mod
                    strSQL = "SELECT * From RestNodes_Mod WHERE UID=" & iID
                Case KWDBType.Restrictions
                    strSQL = "SELECT * From Restrictions WHERE RestUID=" & iID
                Case KWDBType.Restrictions_Mod
                    strSQL = "SELECT * From Restrictions_Mod WHERE RestUID=" & iID

                Case KWDBType.BioKWUsers
                    strSQL = "SELECT * From UserBios"
            End Select

            ' For a type not listed above, strSQL stays unset; the command then fails inside
            ' ExcuteScalar, which logs the error, and the empty result gives False.
            iUS = ExcuteScalar(strSQL) & ""

            If iUS <> "" Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            oLogger.AddLogEntry("DBErr06: " & Err.Number & ">" & Err.Description)
        End Try

    End Function
    ''' <summary>
    ''' Returns True when no key other than iKeyNo has KeyName2 equal to iTestStock, in either Keys
    ''' or Keys_Mod. The key being edited is excluded so it does not clash with itself.
    ''' </summary>
    Public Function ExistStockNo(ByVal iKeyNo As Long, ByVal iTestStock As String) As Boolean
        Dim strSQL As String
        Dim iUS As String

        Try
            ' Single quotes are doubled so the value stays inside the SQL literal. For example,
            ' the value A'1 is sent as KeyName2='A''1'.
            strSQL = "SELECT * FROM Keys where KeyNo<>" & iKeyNo & " and KeyName2='" & Replace(iTestStock, "'", "''") & "'"
            strSQL = strSQL & " UNION "
            strSQL = strSQL & " SELECT * FROM Keys_Mod  where KeyNo<>" & iKeyNo & " and KeyName2='" & Replace(iTestStock, "'", "''") & "'"

            iUS = ExcuteScalar(strSQL) & ""

            If iUS <> "" Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            oLogger.AddLogEntry("DBErr07: " & Err.Number & ">" & Err.Description)
        End Try
    End Function

    ''' <summary>
    ''' Returns the highest KWTransactionNo. An empty Transactions table gives an empty scalar
    ''' string, which Val turns into 0.
    ''' </summary>
    Public Function GetLastKWTransactionID() As Long
        Dim strSQL As String
        Dim idx As Long

        Try
            strSQL = "Select MAX(KWTransactionNo) from Transactions"
            idx = Val(ExcuteScalar(strSQL))
            Return idx
        Catch ex As Exception
            oLogger.AddLogEntry("DBErr08: " & Err.Number & ">" & Err.Description)
        End Try
    End Function

    ''' <summary>
    ''' Looks for an access-level 1 user, skipping Users rows whose ModType is 5 and Users_Mod rows
    ''' whose ModType is 2.
    ''' </summary>
    Public Function DoesDBContainL1User() As Boolean
        Dim iUS As String
        Dim strSQL As String
        Try
            ' The string joined with the number yields "ModType<>5" in the SQL text.
            strSQL = "SELECT Users.UserFName FROM Users WHERE UserAccessLevel=1 AND ModType" & _
                        "<>" & 5
            strSQL = strSQL & " UNION "
            strSQL = strSQL & "SELECT Users_Mod.UserFName FROM Users_Mod WHERE UserAccessLevel=1 AND ModType" & _
                        "<>" & 2
            iUS = ExcuteScalar(strSQL) & ""

            If iUS <> "" Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            oLogger.AddLogEntry("DBErr09: " & Err.Number & ">" & Err.Description)
        End Try
    End Function
    ''' <summary>
    ''' Inserts one Transactions row for each entry in the array returned by ProcessNoteInfo, then
    ''' calls ProcessDeleteNoteID with the original input. It returns the highest KWTransactionNo
    ''' after the insert, or 0 when the connection fails or an error is logged.
    ''' </summary>
    Public Function StoreTransactions(ByVal iTP As Object) As Long

        Dim TP As DB_Transaction
        Dim oNewRecord As DataRow
        Dim strSQL As String
        Dim strSQL1 As String
        Dim idx As Long
        Dim iNewID As Long
        Dim idx1 As Integer
        Dim iDay As Integer
        Dim iEventType As Integer

        '--step 1: write all information to Transactions table

        '--step 1: Select a existing record from the Transactions table and load it into the DataTable object
        Dim iNoteTP As Object = ProcessNoteInfo(iTP)
        Try
            If cnnOpen() Then
                ' Loads the rows with KWTransactionNo 0 mainly to obtain the column layout. Those
                ' rows are not modified, so Update does not send them again.
                strSQL = "SELECT * FROM Transactions where KWTransactionNo=0"
                Dim da As New OleDbDataAdapter(strSQL, cnn)
                Dim ds As New DataSet
                da.Fill(ds, "Transactions")

                '--step 2: Build Insert command
                Dim cBuilder As OleDbCommandBuilder
                ' The command builder derives the INSERT statement from the SELECT above, so the
                ' new rows' columns must match the Transactions table.
                cBuilder = New OleDbCommandBuilder(da)
                da.InsertCommand = cBuilder.GetInsertCommand()

                iNewID = 0
                With ds.Tables("Transactions")
                    ' Entries are read in order, and the first Nothing entry ends the loop, so any
                    ' entries after it are not stored.
                    For idx1 = 0 To UBound(iNoteTP)
                        TP = iNoteTP(idx1)

                        If Not (TP Is Nothing) Then
                            '--step 3: Create a new row in the Dataset
                            oNewRecord = .NewRow()
                            '--step 4: Add the new row to the DataTable
                            .Rows.Add(oNewRecord)

                            oNewRecord("KWTransactionNo") = TP.mKWTransactionID
                            oNewRecord("EventCode") = TP.mEventCode
                            oNewRecord("InvalidTimeFlag") = TP.mInvalidTimeFlag
                            oNewRecord("TrDate") = TP.mDate

                            Dim iTime As Date
                            ' For Access only the time value goes into TrTime. For SQL Server the
                            ' date and time are joined as text and converted to a single Date, so
                            ' the column holds both.
                            If SQLServerFlag = False Then
                                iTime = TP.mTime
                            Else
                                iTime = TP.mDate & " " & TP.mTime
                            End If
                            oNewRecord("TrTime") = iTime
                            oNewRecord("User1ID") = TP.mUser_1_ID
                            oNewRecord("User1FN") = TP.mUser_1_FN
                            oNewRecord("User1LN") = TP.mUser_1_LN
                            oNewRecord("User2ID") = TP.mUser_2_ID
                            oNewRecord("User2FN") = TP.mUser_2_FN
                            oNewRecord("User2LN") = TP.mUser_2_LN
                            oNewRecord("User3ID") = TP.mUser_3_ID
                            oNewRecord("User3FN") = TP.mUser_3_FN
                            oNewRecord("User3LN") = TP.mUser_3_LN
                            oNewRecord("EffectedUserID") = TP.mEffectedUserID
                            oNewRecord("EffectedUserIDFlag") = TP.mEffectedUserIDFlag
                            oNewRecord("NoteEnabled") = TP.mNoteEnabled
                            oNewRecord("WorkOrderNum") = TP.mWorkOrderNum & ""
                            oNewRecord("Note1") = TP.mNote1 & ""
                            oNewRecord("Note2") = TP.mNote2 & ""
                            oNewRecord("Comment") = TP.mComment & ""

                            oNewRecord("KeyNo") = TP.mKeyNo
                            oNewRecord("KeyName") = TP.mKeyName & ""
                            oNewRecord("KeyName2") = TP.mKeyName2 & ""
                            oNewRecord("Location") = TP.mLocation
                            oNewRecord("BoxNo") = TP.mBoxNo
                            oNewRecord("SKRErrorCode") = TP.mSKR_ErrorCode

                            oNewRecord("TZNo") = TP.mTZNo
                            oNewRecord("GrpNo") = TP.mGrpNo

                            oNewRecord("AlarmNo") = TP.mAlarmNo
                            oNewRecord("AlarmSlotNo") = TP.mAlarmSlotNo
                            oNewRecord("AlarmKeyNo") = TP.mAlarmKeyNo
                            oNewRecord("AlarmUserNo") = TP.mAlarmUserNo
                            oNewRecord("PORFlag") = TP.mPOR_Flag

                            ' TrDOW and EventType are derived rather than copied: one from the
                            ' transaction date through ConvertDOW, the other from the event code
                            ' through GetEventType.
                            iDay = Me.ConvertDOW(CDate(TP.mDate))
                            oNewRecord("TrDOW") = iDay

                            iEventType = Me.GetEventType(TP.mEventCode)
                            oNewRecord("EventType") = iEventType
                        Else
                            Exit For
                        End If
                    Next
                End With
                ' Sends every added row in one Update call, using the generated INSERT command.
                da.Update(ds, "Transactions")

                Call ProcessDeleteNoteID(iTP)

                strSQL1 = "Select MAX(KWTransactionNo) from Transactions"
                ' ExcuteScalar closes the shared connection, so this method leaves it closed on
                ' success.
                idx = Val(ExcuteScalar(strSQL1))
                Return idx

            End If
        Catch ex As Exception
            oLogger.AddLogEntry("DBErr010: " & Err.Number & ">" & Err.Description)
        End Try
    End Function
    ''' <summary>
    ''' Fills and returns the first table of the caller's SQL and leaves the connection open. It
    ''' returns Nothing if the open fails or the query throws.
    ''' </summary>
    Public Function GetReportData(ByVal iSQL As String) As DataTable
        Dim RTable As New DataTable
        Dim ds As New DataSet

        Try
            If cnnOpen() Then
                Dim da As New OleDbDataAdapter(iSQL, cnn)
                da.Fill(ds)

                RTable = ds.Tables(0)
                Return RTable
            End If
        Catch ex As Exception
            oLogger.AddLogEntry("DBErr011: " & Err.Number & ">" & Err.Description)
        End Try
    End Function
    ''' <summary>
    ''' Same as the one-argument GetReportData, but it closes the connection when iCloseFlag is
    ''' True.
    ''' </summary>
    Public Function GetReportData(ByVal iSQL As String, ByVal iCloseFlag As Boolean) As DataTable
        Dim RTable As New DataTable
        Dim ds As New DataSet

        Try
            If cnnOpen() Then
                Dim da As New OleDbDataAdapter(iSQL, cnn)
                da.Fill(ds)

                RTable = ds.Tables(0)
                If iCloseFlag Then
                    cnnClose()
                End If

                Return RTable
            End If
        Catch ex As Exception
            oLogger.AddLogEntry("DBErr012: " & Err.Number & ">" & Err.Description)
        End Try
    End Function
    ''' <summary>
    ''' Returns the first column of the first row as a string, with Nothing turned into an empty
    ''' string by the concatenation. It always closes the connection, both on success and after a
    ''' logged error, so a connection left open by another call is closed here. It returns Nothing
    ''' when the open fails or the command throws.
    ''' </summary>
    Public Function ExcuteScalar(ByVal iSQL As String) As String
        Dim sqlcmd As New OleDbCommand
        Dim iCount As String

        Try
            If cnnOpen() Then
                sqlcmd.Connection = cnn
                sqlcmd.CommandText = iSQL
                iCount = sqlcmd.ExecuteScalar & ""

                cnnClose()
                Return iCount
            End If

        Catch ex As Exception
            oLogger.AddLogEntry("DBErr013: " & Err.Number & ">" & Err.Description)
            cnnClose()
        End Try
    End Function

End Class
