' Runs SQL Server administrative steps and a one-time import from Access databases for the
' KW_DB_Mgr class. The SQL steps work by pointing the shared DBCnnString at the application,
' Master or Velvevel connection string before each cnnOpen, so the order of calls decides which
' database a command reaches. LoadSaAccount must supply the server and account values before
' ExcuteSQLADDUser can reach Velvevel. The import opens a Jet connection to an Access file and
' reads the Users, Keys, Grps and TZs tables by column position into record arrays, converting
' flags along the way. Each array goes to its matching Store method, and fingerprint templates are
' then read the same way from a second Access file in the parent of the import file's folder.
' ImportUserCardInfo writes card data back into one existing Users row.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.IO
Partial Public Class KW_DB_Mgr

#Region "database special command function"

    ''' <summary>
    ''' Builds a CREATE TABLE statement for Reservations and runs it on whatever connection cnnOpen
    ''' opens, so DBCnnString must already point at the target database. ReservationNo is an
    ''' identity column starting at 1 and stepping by 1. Out and in times are stored as a date plus
    ''' separate hour and minute smallints. Any failure, including a table that already exists, is
    ''' only logged, so the caller gets no signal.
    ''' </summary>
    Private Sub CreateReservationTable()
        Try
            Dim sSQLString As String
            sSQLString = "CREATE Table Reservations (ReservationNo  int IDENTITY(1,1) NOT NULL PRIMARY KEY, "
            sSQLString &= "RKeyNo            smallint NOT NULL, "
            sSQLString &= "RUserNo           smallint NOT NULL, "
            sSQLString &= "RDateOut          smalldatetime  NOT NULL, "
            sSQLString &= "RHrOut            smallint NOT NULL, "
            sSQLString &= "RMinOut           smallint NOT NULL, "
            sSQLString &= "RDateIn           smalldatetime  NOT NULL, "
            sSQLString &= "RHrIn             smallint NOT NULL, "
            sSQLString &= "RMinIn            smallint NOT NULL, "
            sSQLString &= "RStatus           smallint NOT NULL, "
            sSQLString &= "Reserved1         char(50) NOT NULL) "
            If cnnOpen() Then

                Dim mCommand As OleDb.OleDbCommand
                mCommand = New OleDb.OleDbCommand(sSQLString, cnn)
                mCommand.ExecuteNonQuery()
            End If
        Catch excep As Exception
            oLogger.AddLogEntry("DBErr709a: " & CStr(Err.Number) & ">" & Err.Description)

        End Try
    End Sub

    ''' <summary>
    ''' Looks the database name up in Sysdatabases through the Master connection and returns True
    ''' when ExcuteScalar gives back a non-empty value. A lookup that fails or throws returns False.
    ''' </summary>
    Private Function ExistSQLServerDB(ByVal iSQLServerDB As String) As Boolean
        Try
            Dim sSQLString As String
            ' The connection string is swapped only when it differs, and the connection opened
            ' under the old string is closed so that later opens are not left on the previous
            ' database.
            If DBCnnString <> MasterDBCNN Then
                DBCnnString = MasterDBCNN
                cnnClose()
            End If
            ' Single quotes are doubled so a name like O'Brien becomes O''Brien inside the
            ' literal. Appending "" turns a Nothing argument into an empty string before Replace
            ' runs.
            sSQLString = "SELECT * FROM Sysdatabases WHERE Name='" & Replace(iSQLServerDB & "", "'", "''") & "'"
            Dim sNewItemNo As String
            sNewItemNo = ExcuteScalar(sSQLString)
            If sNewItemNo = "" Then
                Return False
            End If
            Return True
        Catch excep As Exception
            oLogger.AddLogEntry("DBErr710: " & CStr(Err.Number) & ">" & Err.Description)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' DBName has no declared type and, with Option Strict Off, is passed through as Object. The
    ''' method sets two shared strings: DBSQLString for the application database and MasterDBCNN for
    ''' the Master database. Both are built from the values KeyPro_ConfigMgr loads for that name.
    ''' </summary>
    Private Sub LoadSQLParameters(ByVal DBName)
        Dim sInfo As New KeyPro_ConfigMgr()
        Try
            With sInfo
                .Init()
                .LoadKW_Config_Params(DBName)
                ' With Windows authentication the application string comes from GetSQLParameters.
                ' Otherwise the stored mSQLConnection string is used as is.
                If WindowAuthenticateFlag Then
                    DBSQLString = GetSQLParameters(DBName)
                Else
                    DBSQLString = .KW_Info.mSQLConnection
                End If
                ' The Master string is always built from the configured server name, ID and
                ' password, whichever authentication branch ran above.
                MasterDBCNN = GetCreateRootSQLParameters(.KeyPro_Info.mSQLServerName, _
                        .KW_Info.mSQLKW_ID, .KW_Info.mSQLKW_PW, "Master")

            End With
            sInfo = Nothing
        Catch excep As Exception
            oLogger.AddLogEntry("DBErr711: " & CStr(Err.Number) & ">" & Err.Description)

        End Try
    End Sub

    ''' <summary>
    ''' Stores the server name, account and password that TestUserinVelvevel later uses to build
    ''' SAVelvevelCNN. Nothing is checked here.
    ''' </summary>
    Public Sub LoadSaAccount(ByVal iSrName As String, ByVal iSaName As String, ByVal iSaPW As String)
        SrName = iSrName
        SAName = iSaName
        SaPW = iSaPW
    End Sub
    ''' <summary>
    ''' Returns True once the application database step has run, even when the Velvevel connection
    ''' cannot be opened. It returns False only when the application database cannot be opened or a
    ''' command throws.
    ''' </summary>
    Public Function ExcuteSQLADDUser(ByVal ilogin As String, ByVal iPw As String, ByVal iDBname As String) As Boolean

        Try
            Dim Command As OleDb.OleDbCommand
            ' The user is first added to the application database and given the DB_Owner role,
            ' then the same is done in Velvevel only if the user is not already there.
            DBCnnString = DBSQLString
            If cnnOpen() Then
                ' Sp_Adduser and Sp_addRolemember are run through ExecuteReader. Each reader is
                ' closed at once because no result is read, and the next command on the same
                ' connection needs the reader closed.
                Command = New OleDb.OleDbCommand("Sp_Adduser", cnn)
                Command.CommandType = CommandType.StoredProcedure
                Command.Parameters.Add("@loginname", ilogin)

                Dim dr As OleDb.OleDbDataReader = Command.ExecuteReader()
                dr.Close()
                Dim cm As OleDb.OleDbCommand = New OleDb.OleDbCommand("Sp_addRolemember", cnn)
                cm.CommandType = CommandType.StoredProcedure
                cm.Parameters.Add("@RoleName", "DB_Owner")
                cm.Parameters.Add("@membername", ilogin)
                Dim dr1 As OleDb.OleDbDataReader = cm.ExecuteReader()
                dr1.Close()
                cnn.Close()
            Else
                Return False
            End If

            ' TestUserinVelvevel returns False when it cannot connect, so a failed connection also
            ' leads to an add attempt here.
            If TestUserinVelvevel(ilogin) = False Then

                ' SAVelvevelCNN is built inside TestUserinVelvevel from the LoadSaAccount values,
                ' so that test must run before this line and LoadSaAccount must have been called
                ' first.
                DBCnnString = SAVelvevelCNN
                If cnnOpen() Then
                    Command = New OleDb.OleDbCommand("Sp_Adduser", cnn)
                    Command.CommandType = CommandType.StoredProcedure
                    Command.Parameters.Add("@loginname", ilogin)

                    Dim dr As OleDb.OleDbDataReader = Command.ExecuteReader()
                    dr.Close()
                    Dim cm As OleDb.OleDbCommand = New OleDb.OleDbCommand("Sp_addRolemember", cnn)
                    cm.CommandType = CommandType.StoredProcedure
                    cm.Parameters.Add("@RoleName", "DB_Owner")
                    cm.Parameters.Add("@membername", ilogin)
                    Dim dr1 As OleDb.OleDbDataReader = cm.ExecuteReader()
                    dr1.Close()
                    cnn.Close()
                End If
            End If

            Return True
        Catch excep As Exception
            oLogger.AddLogEntry("DBErr712: " & CStr(Err.Number) & ">" & Err.Description)

            Return False
        End Try

    End Function
    Public Function ExcuteSQLADDLogins(ByVal ilogin As String, ByVal iPw As String, ByVal iDBname As String) As Boolean

        Try
        Catch excep As Exception
            MessageBox.Show(excep.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Builds SAVelvevelCNN from the LoadSaAccount values, makes it the current connection string
    ''' and checks sysusers for the name. The result is True only when ExcuteScalar returns
    ''' something non-empty. When the connection does not open, or an exception is logged, the
    ''' function ends without a Return and yields the Boolean default of False.
    ''' </summary>
    Private Function TestUserinVelvevel(ByVal iUserin As String) As Boolean
        Try
            SAVelvevelCNN = GetCreateRootSQLParameters(SrName, SAName, SaPW, "Velvevel")
            DBCnnString = SAVelvevelCNN
            If cnnOpen() Then

                Dim snewrec As String
                snewrec = "SELECT * FROM sysusers WHERE name='" & Replace(iUserin & "", "'", "''") & "'"
                Dim sNewItemNo As String
                sNewItemNo = ExcuteScalar(snewrec)
                cnn.Close()
                If sNewItemNo = "" Then
                    Return False
                End If
                Return True
            End If
        Catch excep As Exception
            oLogger.AddLogEntry("DBErr713: " & CStr(Err.Number) & ">" & Err.Description)

        End Try
    End Function

#End Region
#Region "Import Data from Access Version KeyPro3"
    ''' <summary>
    ''' Imports in a fixed order: users, keys, groups, then time zones. Each Import method catches
    ''' and logs its own errors, so one failed table does not stop the others and this function
    ''' still returns True. Only failures to open a connection, or other errors raised here, reach
    ''' the Catch, which reports, logs, closes and returns False.
    ''' </summary>
    Public Function ImportMDBData(ByVal mImportDBPath As String) As Boolean

        Dim mImportCnn As OleDb.OleDbConnection
        mImportCnn = New OleDb.OleDbConnection()

        Dim mCnnString As String
        mCnnString = "Provider=Microsoft.Jet.OLEDB.4.0; " _
                    & "Data Source=" & mImportDBPath & ";" _
                    & "Mode=ReadWrite;" _
                    & "Jet OLEDB:Database Password=IMPORT_DB_PASSWORD"
        Try
            With mImportCnn
                .ConnectionString = mCnnString
                .Open()
                ImportUsers(mImportCnn)
                ImportKeys(mImportCnn)
                ImportGrps(mImportCnn)
                ImportTZs(mImportCnn)
                .Close()
            End With
            Dim mAccessBiometricPath As String, mBioXFile As String = "\MW_BTDB.mdb"
            ' The template file is looked for one folder above the import file's folder. For
            ' example, C:\A\B\data.mdb leads to C:\A\MW_BTDB.mdb. A non-empty ExistFile result is
            ' taken to mean the file is there; otherwise the template step is skipped.
            mAccessBiometricPath = ConvertBioPath(mImportDBPath)
            If ExistFile(mAccessBiometricPath & mBioXFile) <> "" Then
                mCnnString = "Provider=Microsoft.Jet.OLEDB.4.0; " _
                        & "Data Source=" & mAccessBiometricPath & mBioXFile & ";" _
                        & "Mode=ReadWrite;" _
                        & "Jet OLEDB:Database Password=BIO_DB_PASSWORD"
                With mImportCnn
                    .ConnectionString = mCnnString
                    .Open()
                    ImportBioUsers(mImportCnn)
                    .Close()

                End With
            End If
            Return True
        Catch excep As Exception

            MessageBox.Show("Error in OpenConnection: " & excep.Message)
            oLogger.AddLogEntry("DBErr801: " & CStr(Err.Number) & ">" & Err.Description)

            mImportCnn.Close()
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reads Users by column ordinal, so the Access column order must match. Column 0 and column 13
    ''' are not read. With Option Strict Off, each Item value is converted implicitly to the field's
    ''' type, and a conversion failure ends the whole table import through the Catch.
    ''' </summary>
    Private Sub ImportUsers(ByVal iCnn As OleDb.OleDbConnection)
        Dim mDS As New DataSet()
        Try
            Dim mCnnString As String
            Dim userTbl As DataTable
            mCnnString = "SELECT * FROM Users"
            Dim userDA As New OleDb.OleDbDataAdapter(mCnnString, iCnn)
            userDA.Fill(mDS)
            userTbl = mDS.Tables(0)
            Dim RowCount As Integer
            Dim MyDataRow As DataRow
            Dim mDB_User_Records() As DB_User_Record
            RowCount = userTbl.Rows.Count
            If RowCount > 0 Then
                ' ReDim with RowCount sets the upper bound to RowCount. The array therefore has
                ' RowCount + 1 slots, and the last slot stays Nothing when it is passed to
                ' StoreUser.
                ReDim mDB_User_Records(RowCount)
                Dim i As Integer
                i = 0
                For Each myDataRow In userTbl.Rows
                    mDB_User_Records(i) = New DB_User_Record
                    With mDB_User_Records(i)
                        .mUserID = myDataRow.Item(1)

                        .mUserFName = myDataRow.Item(2)
                        .mUserLName = myDataRow.Item(3)
                        .mUserAccessLevel = myDataRow.Item(4)
                        .mUserPIN = myDataRow.Item(5)

                        .mCardAccessFlag = myDataRow.Item(6)
                        .mEmerRelFlag = myDataRow.Item(7)
                        .mRestKeyFlag = myDataRow.Item(8)
                        .mSingleKeyAccFlag = ConvertMultiFlag(myDataRow.Item(9))
                        .mOneTimeAccFlag = myDataRow.Item(10)
                        Dim iFacility As Long
                        iFacility = myDataRow.Item(11)
                        Dim iCardNo As Long
                        iCardNo = myDataRow.Item(12)
                        ' Card number and facility code are each split into a high and low part:
                        ' slots 0 and 1 hold the card number, and slots 2 and 3 hold the facility.
                        .mUserCardData(0) = gf_GetHighByte(iCardNo)
                        .mUserCardData(1) = gf_GetLowByte(iCardNo)
                        .mUserCardData(2) = gf_GetHighByte(iFacility)
                        .mUserCardData(3) = gf_GetLowByte(iFacility)
                        .mBiometricAccessFlag = ConvertBioAccess(myDataRow.Item(14))
                        ' The Access source supplies no validity period, so both start and end
                        ' dates are fixed at 1 January 1900.
                        .mUserStartDate = New Date(1900, 1, 1)
                        .mUserEndDate = New Date(1900, 1, 1)
                    End With
                    i = i + 1
                Next
                StoreUser(mDB_User_Records)
            End If
        Catch excep As Exception
            oLogger.AddLogEntry("DBErr802: " & CStr(Err.Number) & ">" & Err.Description)
        End Try
    End Sub
    ''' <summary>
    ''' Reads Keys by ordinal. Columns 3 and 4 become one access level, and columns 5 to 12 fill the
    ''' family code, six serial bytes and CRC of oDallas in that order.
    ''' </summary>
    Private Sub ImportKeys(ByVal iCnn As OleDb.OleDbConnection)
        Dim mDS As New DataSet()
        Try
            Dim mCnnString As String
            Dim KeyTbl As DataTable
            mCnnString = "SELECT * FROM Keys"
            Dim KeyDA As New OleDb.OleDbDataAdapter(mCnnString, iCnn)
            KeyDA.Fill(mDS)
            KeyTbl = mDS.Tables(0)
            Dim RowCount As Integer
            Dim MyDataRow As DataRow
            Dim mDB_Key_Records() As DB_Key_Record
            RowCount = KeyTbl.Rows.Count
            If RowCount > 0 Then
                ReDim mDB_Key_Records(RowCount)
                Dim i As Integer
                i = 0
                For Each myDataRow In KeyTbl.Rows
                    mDB_Key_Records(i) = New DB_Key_Record
                    With mDB_Key_Records(i)
                        .mKeyNo = myDataRow.Item(1)

                        .mKeyName = myDataRow.Item(2)

                        .mKeyAccess = ConvertKeyLevel(myDataRow.Item(3), myDataRow.Item(4))
                        .oDallas.FamilalyCode = myDataRow.Item(5)
                        .oDallas.SN(0) = myDataRow.Item(6)
                        .oDallas.SN(1) = myDataRow.Item(7)
                        .oDallas.SN(2) = myDataRow.Item(8)
                        .oDallas.SN(3) = myDataRow.Item(9)
                        .oDallas.SN(4) = myDataRow.Item(10)
                        .oDallas.SN(5) = myDataRow.Item(11)
                        .oDallas.CRC = myDataRow.Item(12)
                    End With
                    i = i + 1
                Next
                StoreKey(mDB_Key_Records)
            End If
        Catch excep As Exception
            oLogger.AddLogEntry("DBErr803: " & CStr(Err.Number) & ">" & Err.Description)

        End Try
    End Sub

    ''' <summary>
    ''' The loop counter i is not set before the loop and relies on the Integer default of 0.
    ''' </summary>
    Private Sub ImportGrps(ByVal iCnn As OleDb.OleDbConnection)
        Dim mDS As New DataSet()
        Try
            Dim mCnnString As String
            Dim GrpTbl As DataTable
            mCnnString = "SELECT * FROM Grps"
            Dim GrpDA As New OleDb.OleDbDataAdapter(mCnnString, iCnn)
            GrpDA.Fill(mDS)
            GrpTbl = mDS.Tables(0)
            Dim RowCount As Integer
            Dim MyDataRow As DataRow
            Dim mDB_Group_Records() As DB_Group_Record
            Dim iKeyListCnt As Integer
            RowCount = GrpTbl.Rows.Count
            If RowCount > 0 Then
                ReDim mDB_Group_Records(RowCount)
                Dim i As Integer, j As Integer
                iKeyListCnt = 0
                j = 0
                For Each myDataRow In GrpTbl.Rows
                    mDB_Group_Records(i) = New DB_Group_Record
                    With mDB_Group_Records(i)
                        .mGrpNo = myDataRow.Item(1)

                        .mGrpName = myDataRow.Item(2)
                        ' Appending "" before Val turns a DBNull into an empty string, which Val
                        ' reads as 0.
                        .mGrpRelType = Val(myDataRow.Item(6) & "")
                        j = 0
                        ' Scans the 40 columns 3 to 42 and keeps only positive values, packed from
                        ' index 0. For example, values 5, 0, 7, 0 and so on give a key list of 5,
                        ' 7.
                        For iKeyListCnt = 3 To 42
                            If myDataRow.Item(iKeyListCnt) > 0 Then
                                .mGrpKeyList(j) = myDataRow.Item(iKeyListCnt)
                                j = j + 1
                            End If
                        Next iKeyListCnt
                    End With
                    i = i + 1
                Next
                StoreGroup(mDB_Group_Records)
            End If
        Catch excep As Exception
            oLogger.AddLogEntry("DBErr804: " & CStr(Err.Number) & ">" & Err.Description)

        End Try
    End Sub
    ''' <summary>
    ''' Column 0 is used both as the zone number and as the input to ConvertZTFlag. For zones 25 to
    ''' 27 the flag is True and the start time is forced to 00:00, so zone 26 with a start of 8:30
    ''' is stored as 0:00.
    ''' </summary>
    Private Sub ImportTZs(ByVal iCnn As OleDb.OleDbConnection)
        Dim mDS As New DataSet()
        Try
            Dim mCnnString As String
            Dim TZtbl As DataTable
            mCnnString = "SELECT * FROM TZs"
            Dim TZDA As New OleDb.OleDbDataAdapter(mCnnString, iCnn)
            TZDA.Fill(mDS)
            TZtbl = mDS.Tables(0)
            Dim RowCount As Integer
            Dim MyDataRow As DataRow
            Dim mDB_TZ_Records() As DB_TZ_Record
            RowCount = TZtbl.Rows.Count
            If RowCount > 0 Then
                ReDim mDB_TZ_Records(RowCount)
                Dim i As Integer
                i = 0
                For Each myDataRow In TZtbl.Rows

                    mDB_TZ_Records(i) = New DB_TZ_Record
                    With mDB_TZ_Records(i)
                        .mTZ_No = myDataRow.Item(0)
                        .mTZName = myDataRow.Item(1)

                        .mTypeTimeDuration = ConvertZTFlag(myDataRow.Item(0))
                        .mStartHr = myDataRow.Item(2)
                        .mStartMin = myDataRow.Item(3)
                        .mEndHr = myDataRow.Item(4)
                        .mEndMin = myDataRow.Item(5)
                        If .mTypeTimeDuration = True Then
                            .mStartHr = 0
                            .mStartMin = 0
                        End If
                    End With
                    i = i + 1
                Next
                StoreTZ(mDB_TZ_Records)
            End If
        Catch excep As Exception
            oLogger.AddLogEntry("DBErr805: " & CStr(Err.Number) & ">" & Err.Description)

        End Try
    End Sub
    ''' <summary>
    ''' Each template is converted by ConvertTemplate_KP2KP3 before being added to the Collection.
    ''' Keys are the row counter as text ("0", "1", and so on), so they never repeat.
    ''' StoreUserKWBioTemplates is called only when the table has at least one row.
    ''' </summary>
    Private Sub ImportBioUsers(ByVal iCnn As OleDb.OleDbConnection)
        Dim mDS As New DataSet()
        Try
            Dim mCnnString As String
            Dim userTbl As DataTable
            Dim sTemplate As CFP_Template
            mCnnString = "SELECT * FROM UserTemplate"
            Dim userDA As New OleDb.OleDbDataAdapter(mCnnString, iCnn)
            userDA.Fill(mDS)
            userTbl = mDS.Tables(0)
            Dim RowCount As Integer
            Dim MyDataRow As DataRow
            Dim mKWBioTemplates As Collection
            RowCount = userTbl.Rows.Count
            If RowCount > 0 Then
                mKWBioTemplates = New Collection
                Dim i As Integer
                i = 0
                For Each MyDataRow In userTbl.Rows
                    sTemplate = New CFP_Template
                    With sTemplate
                        .mKWSN = MyDataRow.Item(0)
                        .mUID = MyDataRow.Item(1)
                        .mBinaryImportArray = MyDataRow.Item(2)
                        .ConvertTemplate_KP2KP3()
                        mKWBioTemplates.Add(sTemplate, CStr(i))
                    End With
                    i = i + 1
                Next
                StoreUserKWBioTemplates(mKWBioTemplates)
            End If
        Catch excep As Exception
            oLogger.AddLogEntry("DBErr806: " & CStr(Err.Number) & ">" & Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Inverts the value. An Access True becomes False, and False becomes True.
    ''' </summary>
    Private Function ConvertMultiFlag(ByVal iFlag As Boolean) As Boolean
        'iFlag is NOT the same flag
        If iFlag = True Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' The first flag wins. Both flags True gives 1, only the second gives 2, and neither gives 0.
    ''' </summary>
    Private Function ConvertKeyLevel(ByVal iDuelFlag As Boolean, ByVal iTripFlag As Boolean) As Integer
        If iDuelFlag Then
            Return 1
        ElseIf iTripFlag Then
            Return 2
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Numbers 1 to 24 give False and 25 to 27 give True. Any other number matches no case, so the
    ''' function ends without a Return and yields False.
    ''' </summary>
    Private Function ConvertZTFlag(ByVal iNo As Integer) As Boolean
        Select Case iNo
            Case 1 To 24
                Return False
            Case 25 To 27
                Return True
        End Select
    End Function
    ''' <summary>
    ''' Takes the parent of the file's folder: C:\A\B\data.mdb becomes C:\A. A path with too few
    ''' levels throws, which is logged, and the function then returns Nothing. Concatenating Nothing
    ''' in ImportMDBData produces just "\MW_BTDB.mdb".
    ''' </summary>
    Private Function ConvertBioPath(ByVal iDBPath As String) As String
        Try
            Dim di As IO.DirectoryInfo = System.IO.Directory.GetParent(iDBPath)
            Dim txt As String = di.FullName
            Dim dir As String
            dir = IO.Directory.GetParent(txt).FullName
            Return dir
        Catch excep As Exception
            oLogger.AddLogEntry("DBErr807: " & CStr(Err.Number) & ">" & Err.Description)

        End Try
    End Function
    ''' <summary>
    ''' Tests only the lowest bit. For example, 3 gives True and 2 gives False.
    ''' </summary>
    Private Function ConvertBioAccess(ByVal iNumber As Long) As Boolean
        If (iNumber And &H1) <> 0 Then
            Return True
        End If
        Return False
    End Function

#End Region
    ''' <summary>
    ''' Does nothing if cnnOpen fails. Otherwise it loads the single Users row matching mUserID and
    ''' overwrites its nine card data columns. If no row matches, Rows(0) throws and the error is
    ''' only logged.
    ''' </summary>
    Public Sub ImportUserCardInfo(ByVal iUserCard As CardInfo)
        Dim mDS As DataSet
        Try
            Dim mAdapter As OleDb.OleDbDataAdapter
            Dim mNewRecord As DataRow
            Dim mUserTable As DataTable

            Dim mUserNo As Integer
            Dim sSQLString As String
            If cnnOpen() = False Then
                Exit Sub
            End If
            mUserNo = iUserCard.mUserID
            sSQLString = "SELECT * FROM Users Where UserID=" & mUserNo

            mAdapter = New OleDb.OleDbDataAdapter(sSQLString, cnn)
            mDS = New DataSet()
            mAdapter.Fill(mDS, "Users")

            ' OleDbCommandBuilder derives the UPDATE from the SELECT, which requires the Users
            ' table to have a primary key or unique column in the selected columns.
            Dim cb As OleDb.OleDbCommandBuilder = New OleDb.OleDbCommandBuilder(mAdapter)
            mAdapter.UpdateCommand = cb.GetUpdateCommand()

            mUserTable = mDS.Tables("Users")
            mNewRecord = mUserTable.Rows(0)

            mNewRecord("UserCardData1") = iUserCard.mCardData1
            mNewRecord("UserCardData2") = iUserCard.mCardData2
            mNewRecord("UserCardData3") = iUserCard.mCardData3
            mNewRecord("UserCardData4") = iUserCard.mCardData4
            mNewRecord("UserCardData5") = iUserCard.mCardData5
            mNewRecord("UserCardData6") = iUserCard.mCardData6
            mNewRecord("UserCardData7") = iUserCard.mCardData7
            mNewRecord("UserCardData8") = iUserCard.mCardData8
            mNewRecord("UserCardData9") = iUserCard.mCardData9

            ' Only the changed row is sent back, through the generated update command.
            mAdapter.Update(mDS, "Users")

        Catch excep As Exception
            oLogger.AddLogEntry("DBErr808: " & CStr(Err.Number) & ">" & Err.Description)

        End Try
    End Sub

End Class
