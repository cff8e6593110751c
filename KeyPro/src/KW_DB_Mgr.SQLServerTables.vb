' Builds the SQL Server side of the key-management database and hands biometric template work to a
' Bio_DB_Mgr helper. The biometric wrappers each put a new Bio_DB_Mgr in the shared BioDB field,
' initialise it against DBPath and DBName, make one call and drop it, logging a numbered DBErr
' code on any exception. NewSQLServerDB connects through the master database to issue CREATE
' DATABASE. It then repoints DBCnnString at the new database before CreateSQLServerDBTables runs
' the per-area table builders in a fixed order. Most areas get a live table plus a _Mod twin with
' the same columns, and each statement runs over the shared cnn connection only when cnnOpen
' returns True.
#Region " Imports Statements"

Imports ADODB
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports ADOX
Imports JRO

#End Region

Partial Public Class KW_DB_Mgr

#Region " DB Fields"

#End Region

#Region " Public Access Methods"
	''' <summary>
	''' Returns whatever Bio_DB_Mgr.GetKPBioUserDigitID gives for this user and template. The result
	''' is assigned through the function name, so if construction, initialisation or the lookup
	''' throws, the error is logged as DBErr609 and the caller gets the Integer default of 0, which
	''' looks the same as a real result of 0.
	''' </summary>
	Public Function GetPCBioUserDigitID(ByVal UID As Long, ByVal TemplateID As Integer) As Integer
		Try
			' A new helper is built on every call, so each request starts from its own initKPBio
			' set-up rather than from whatever an earlier call left in BioDB.
			BioDB = New Bio_DB_Mgr
			BioDB.initKPBio(DBPath, DBName)
			GetPCBioUserDigitID = BioDB.GetKPBioUserDigitID(UID, TemplateID)
			' Only reached on success; an exception jumps straight to the Catch before BioDB is
			' cleared.
			BioDB = Nothing
		Catch ex As Exception
			oLogger.AddLogEntry("DBErr609: " & Err.Number & ">" & Err.Description)
		End Try
	End Function

	''' <summary>
	''' Deletes all templates stored for KWDBType.BioKWUsers. Unlike the KW methods further down, it
	''' initialises the helper with initKPBio, which takes no password.
	''' </summary>
	Public Sub DeleteUserKPBioTemplates()
		Try
			BioDB = New Bio_DB_Mgr
			BioDB.initKPBio(DBPath, DBName)
			BioDB.DeleteAllTmplate(KWDBType.BioKWUsers)
			BioDB = Nothing
		Catch ex As Exception
			oLogger.AddLogEntry("DBErr610: " & Err.Number & ">" & Err.Description)
		End Try
	End Sub

	''' <summary>
	''' Passes the whole collection to StoreKPBioTmplate in one call. Any failure, including one
	''' part way through the collection, is reported only as DBErr611 in the log, and no exception
	''' reaches the caller.
	''' </summary>
	Public Sub StoreUserKPBioTemplates(ByVal iCol As Collection)
		Try
			BioDB = New Bio_DB_Mgr
			BioDB.initKPBio(DBPath, DBName)
			BioDB.StoreKPBioTmplate(iCol)
			BioDB = Nothing
		Catch ex As Exception
			oLogger.AddLogEntry("DBErr611: " & Err.Number & ">" & Err.Description)
		End Try
	End Sub

	''' <summary>
	''' Resets BiometricModFlag to 0 for one user in the Users table built by CreateUserTables. iUID
	''' is an Integer, so the concatenation yields only digits and possibly a minus sign; for iUID =
	''' 17 the statement becomes Update Users SET BiometricModFlag=0 WHERE UserID=17.
	''' </summary>
	Public Sub ClearUserBioModFlag(ByVal iUID As Integer)
		Try
			Dim SQLString As String
			SQLString = "Update Users SET BiometricModFlag=0 WHERE UserID=" & iUID
			ActionExcute(SQLString)
		Catch ex As Exception
			oLogger.AddLogEntry("DBErr612: " & Err.Number & ">" & Err.Description)
		End Try

	End Sub

#End Region

#Region " Get Biometric Templates"

	''' <summary>
	''' Fetches the KW-side template list by calling GetUserBioTmplate with 0, the requested
	''' KWDBType and True, after initialising the helper with initKWBio and the stored PW. The
	''' return type is Object, and on failure it comes back as Nothing after DBErr613 is logged, so
	''' callers must check for Nothing before using it.
	''' </summary>
	Private Function GetSycBioList(ByVal iKWType As KWDBType, ByVal iFlag As Boolean) As Object
		Try
			BioDB = New Bio_DB_Mgr
			BioDB.initKWBio(DBPath, DBName, PW)
			GetSycBioList = BioDB.GetUserBioTmplate(0, iKWType, True)
			BioDB = Nothing
		Catch ex As Exception
			oLogger.AddLogEntry("DBErr613: " & Err.Number & ">" & Err.Description)
		End Try
	End Function

	''' <summary>
	''' Writes a collection of templates into the KW-side store through StoreKWBioUserCollection,
	''' using the password-aware initKWBio set-up. Failures are logged as DBErr614 and not rethrown.
	''' </summary>
	Private Sub StoreUserKWBioTemplates(ByVal iCol As Collection)
		Try
			BioDB = New Bio_DB_Mgr
			BioDB.initKWBio(DBPath, DBName, PW)
			BioDB.StoreKWBioUserCollection(iCol)
			BioDB = Nothing
		Catch ex As Exception
			oLogger.AddLogEntry("DBErr614: " & Err.Number & ">" & Err.Description)
		End Try
	End Sub

#End Region

#Region "Update KW SQL server tables"

	''' <summary>
	''' Creates a new SQL Server database named iDBNameS and then builds its tables. The connection
	''' string is switched twice. It first points at master, where CREATE DATABASE runs because the
	''' target does not exist yet. After cnn is closed, it points at the new database so that each
	''' cnnOpen inside CreateSQLServerDBTables opens it. Exceptions raised directly here are logged
	''' as DBErr701 and swallowed.
	''' </summary>
	Private Sub NewSQLServerDB(ByVal iDBNameS As String, ByVal iSQLDBPath As String)
		Dim SQLStr As String
		Dim SQLComm As OleDbCommand
		Try
			' GetCreateRootSQLParameters builds a connection string from the server name, the SA
			' login, its password and a database name; here the database is Master.
			MasterDBCNN = GetCreateRootSQLParameters(SrName, SAName, SaPW, "Master")
			DBCnnString = MasterDBCNN
			iSQLDBPath = ""
			' Wraps the name in square brackets and doubles any closing bracket. A name such as
			' Site]A therefore becomes [Site]]A] and is read as one identifier rather than ending
			' the bracket early.
			Dim QuotedDBName As String = "[" & Replace(iDBNameS, "]", "]]") & "]"
			If iSQLDBPath <> "" Then
				SQLStr = "CREATE DATABASE " & QuotedDBName & " ON PRIMARY (NAME =" & QuotedDBName & _
					", FILENAME='" & Replace(iSQLDBPath & iDBNameS, "'", "''") & ".mdf')"
			Else
				SQLStr = "CREATE DATABASE " & QuotedDBName
			End If

			' If master cannot be opened, the CREATE is skipped and DBCnnString is left unchanged.
			If cnnOpen() Then
				'create DB
				SQLComm = New OleDbCommand(SQLStr, cnn)
				SQLComm.ExecuteNonQuery()
				' The master session is closed before the connection string changes, so the next
				' cnnOpen starts from a closed connection.
				cnn.Close()
				' DBSQLString keeps the new database's connection string alongside DBCnnString.
				DBSQLString = GetCreateRootSQLParameters(SrName, SAName, SaPW, iDBNameS)
				DBCnnString = DBSQLString
			End If

			CreateSQLServerDBTables()
			' Closes cnn after the builders; none of the builders close it themselves.
			cnn.Close()
		Catch ex As Exception
			oLogger.AddLogEntry("DBErr701: " & Err.Number & ">" & Err.Description)
		End Try
	End Sub

	''' <summary>
	''' Runs the table builders in a fixed sequence over one connection. Each builder has its own
	''' Try/Catch, so an exception in one, such as a table that already exists, is logged under that
	''' builder's code and the next builder still runs. None of the tables declare foreign keys, so
	''' no reference between tables depends on this order.
	''' </summary>
	Private Sub CreateSQLServerDBTables()
		If cnnOpen() Then
			CreateUserTables()
			CreateKeyTables()
			CreateGrpTables()
			CreateTZTables()
			CreateRestTables()
			CreateBioUserTables()
			CreateTransStaticTables()
			CreateAccessaryTables()
			CreateReservationTable()
		End If
	End Sub

	''' <summary>
	''' Creates Users and its twin Users_Mod with identical column lists. The two strings are built
	''' separately, so a column added to one must be added to the other by hand. Both statements sit
	''' in one Try: if Users cannot be created, Users_Mod is not attempted and only DBErr702 is
	''' logged.
	''' </summary>
	Private Sub CreateUserTables()
		Try
			Dim SQLStr As String
			Dim SQLComm As OleDbCommand
			' UserID is a smallint primary key, so user numbers range from -32768 to 32767 and
			' duplicates are rejected. The char(50) name columns are fixed width, so a first name
			' of Ann is stored and read back padded with 47 trailing spaces.
			SQLStr = "CREATE Table Users (UserID  smallint NOT NULL PRIMARY KEY, "
			SQLStr = SQLStr + "UserFName        char(50) NOT NULL, "
			SQLStr = SQLStr + "UserLName        char(50) , "
			SQLStr = SQLStr + "UserPIN          int      NOT NULL, "
			SQLStr = SQLStr + "UserAccessLevel  tinyint  NOT NULL, "
			SQLStr = SQLStr + "RestKeyFlag      smallint    NOT NULL, "
			SQLStr = SQLStr + "SingleKeyAccFlag smallint    NOT NULL, "
			SQLStr = SQLStr + "CardAccessFlag   smallint    NOT NULL, "
			SQLStr = SQLStr + "BiometricAccessFlag  smallint    NOT NULL, "
			SQLStr = SQLStr + "EmerRelFlag      smallint    NOT NULL, "
			SQLStr = SQLStr + "OneTimeAccFlag   smallint    NOT NULL, "
			SQLStr = SQLStr + "InstantRelFlag   smallint    NOT NULL, "
			SQLStr = SQLStr + "BiometricModFlag smallint    NOT NULL, "
			SQLStr = SQLStr + "ReservedBitFlag  smallint    NOT NULL, "
			' The nine UserCardData columns are NOT NULL ints with no default, so every insert
			' must supply all of them.
			SQLStr = SQLStr + "UserCardData1    int     NOT NULL, "
			SQLStr = SQLStr + "UserCardData2    int     NOT NULL, "
			SQLStr = SQLStr + "UserCardData3    int     NOT NULL, "
			SQLStr = SQLStr + "UserCardData4    int     NOT NULL, "
			SQLStr = SQLStr + "UserCardData5    int     NOT NULL, "
			SQLStr = SQLStr + "UserCardData6    int     NOT NULL, "
			SQLStr = SQLStr + "UserCardData7    int     NOT NULL, "
			SQLStr = SQLStr + "UserCardData8    int     NOT NULL, "
			SQLStr = SQLStr + "UserCardData9    int     NOT NULL, "
			' smalldatetime keeps minute precision and has a limited year range, so values outside
			' that range are rejected on insert.
			SQLStr = SQLStr + "StartDate        smalldatetime NOT NULL, "
			SQLStr = SQLStr + "EndDate          smalldatetime NOT NULL, "
			SQLStr = SQLStr + "DeptID           tinyint  NOT NULL, "
			SQLStr = SQLStr + "UserCRC          int     NOT NULL, "
			SQLStr = SQLStr + "UserChkSum       int     NOT NULL, "
			SQLStr = SQLStr + "ModType          tinyint  NOT NULL, "
			SQLStr = SQLStr + "BioPCAccessFlag  smallint  NOT NULL, "
			' Besides UserLName, the three Reserved columns are the only nullable ones in Users,
			' so inserts may leave them out.
			SQLStr = SQLStr + "Reserved1        char(20), "
			SQLStr = SQLStr + "Reserved2        int, "
			SQLStr = SQLStr + "Reserved3        smallint)  "

			' The statement runs only if cnnOpen reports an open connection. When it returns False
			' nothing is logged and the table is simply not created.
			If cnnOpen() Then
				SQLComm = New OleDbCommand(SQLStr, cnn)
				SQLComm.ExecuteNonQuery()
			End If

			'Modification table
			SQLStr = "CREATE Table Users_Mod (UserID  smallint NOT NULL PRIMARY KEY, "
			SQLStr = SQLStr + "UserFName        char(50) NOT NULL, "
			SQLStr = SQLStr + "UserLName        char(50), "
			SQLStr = SQLStr + "UserPIN          int      NOT NULL, "
			SQLStr = SQLStr + "UserAccessLevel  tinyint  NOT NULL, "
			SQLStr = SQLStr + "RestKeyFlag      smallint    NOT NULL, "
			SQLStr = SQLStr + "SingleKeyAccFlag smallint    NOT NULL, "
			SQLStr = SQLStr + "CardAccessFlag   smallint    NOT NULL, "
			SQLStr = SQLStr + "BiometricAccessFlag  smallint    NOT NULL, "
			SQLStr = SQLStr + "EmerRelFlag      smallint    NOT NULL, "
			SQLStr = SQLStr + "OneTimeAccFlag   smallint    NOT NULL, "
			SQLStr = SQLStr + "InstantRelFlag   smallint    NOT NULL, "
			SQLStr = SQLStr + "BiometricModFlag smallint    NOT NULL, "
			SQLStr = SQLStr + "ReservedBitFlag  smallint    NOT NULL, "
			SQLStr = SQLStr + "UserCardData1    int     NOT NULL, "
			SQLStr = SQLStr + "UserCardData2    int     NOT NULL, "
			SQLStr = SQLStr + "UserCardData3    int     NOT NULL, "
			SQLStr = SQLStr + "UserCardData4    int     NOT NULL, "
			SQLStr = SQLStr + "UserCardData5    int     NOT NULL, "
			SQLStr = SQLStr + "UserCardData6    int     NOT NULL, "
			SQLStr = SQLStr + "UserCardData7    int     NOT NULL, "
			SQLStr = SQLStr + "UserCardData8    int     NOT NULL, "
			SQLStr = SQLStr + "UserCardData9    int     NOT NULL, "
			SQLStr = SQLStr + "StartDate        smalldatetime NOT NULL, "
			SQLStr = SQLStr + "EndDate          smalldatetime NOT NULL, "
			SQLStr = SQLStr + "DeptID           tinyint  NOT NULL, "
			SQLStr = SQLStr + "UserCRC          int     NOT NULL, "
			SQLStr = SQLStr + "UserChkSum       int     NOT NULL, "
			SQLStr = SQLStr + "ModType          tinyint  NOT NULL, "
			SQLStr = SQLStr + "BioPCAccessFlag  smallint  NOT NULL, "
			SQLStr = SQLStr + "Reserved1        char(20), "
			SQLStr = SQLStr + "Reserved2        int, "
			SQLStr = SQLStr + "Reserved3        smallint)  "

			If cnnOpen() Then
				SQLComm = New OleDbCommand(SQLStr, cnn)
				SQLComm.ExecuteNonQuery()
			End If
		Catch ex As Exception
			oLogger.AddLogEntry("DBErr702: " & Err.Number & ">" & Err.Description)
		End Try
	End Sub

	''' <summary>
	''' Builds Keys and Keys_Mod from the same column list, with KeyNo as the smallint primary key.
	''' SN1 to SN7 are seven separate required int columns, so each must be written on insert. A
	''' failure on Keys skips Keys_Mod in the same Try and is logged as DBErr703.
	''' </summary>
	Private Sub CreateKeyTables()
		Try
			Dim SQLComm As OleDbCommand
			Dim SQLStr As String

			SQLStr = "CREATE Table Keys (KeyNo    smallint NOT NULL PRIMARY KEY, "
			SQLStr = SQLStr + "KeyName          char(50) NOT NULL, "
			SQLStr = SQLStr + "KeyAccess        tinyint  NOT NULL, "
			SQLStr = SQLStr + "SKRType          tinyint  NOT NULL, "
			SQLStr = SQLStr + "SKREnable        smallint NOT NULL, "
			SQLStr = SQLStr + "FamilyCode       int      NOT NULL, "
			SQLStr = SQLStr + "DallasCRC        int      NOT NULL, "
			SQLStr = SQLStr + "SN1              int      NOT NULL, "
			SQLStr = SQLStr + "SN2              int      NOT NULL, "
			SQLStr = SQLStr + "SN3              int      NOT NULL, "
			SQLStr = SQLStr + "SN4              int      NOT NULL, "
			SQLStr = SQLStr + "SN5              int      NOT NULL, "
			SQLStr = SQLStr + "SN6              int      NOT NULL, "
			SQLStr = SQLStr + "SN7              int      NOT NULL, "
			SQLStr = SQLStr + "SlaveID          int      NOT NULL, "
			SQLStr = SQLStr + "SlotID           int      NOT NULL, "
			SQLStr = SQLStr + "KeyName2         char(50) NOT NULL, "
			SQLStr = SQLStr + "KeyCRC           int      NOT NULL, "
			SQLStr = SQLStr + "KeyChkSum        int      NOT NULL, "
			SQLStr = SQLStr + "ModType          tinyint  NOT NULL, "
			SQLStr = SQLStr + "Reserved1         char(20), "
			SQLStr = SQLStr + "Reserved2         int, "
			SQLStr = SQLStr + "Reserved3         smallint) "

			If cnnOpen() Then
				SQLComm = New OleDbCommand(SQLStr, cnn)
				SQLComm.ExecuteNonQuery()
			End If

			SQLStr = "CREATE Table Keys_Mod (KeyNo smallint NOT NULL PRIMARY KEY, "
			SQLStr = SQLStr + "KeyName          char(50) NOT NULL, "
			SQLStr = SQLStr + "KeyAccess        tinyint  NOT NULL, "
			SQLStr = SQLStr + "SKRType          tinyint  NOT NULL, "
			SQLStr = SQLStr + "SKREnable        smallint NOT NULL, "
			SQLStr = SQLStr + "FamilyCode       int      NOT NULL, "
			SQLStr = SQLStr + "DallasCRC        int      NOT NULL, "
			SQLStr = SQLStr + "SN1              int      NOT NULL, "
			SQLStr = SQLStr + "SN2              int      NOT NULL, "
			SQLStr = SQLStr + "SN3              int      NOT NULL, "
			SQLStr = SQLStr + "SN4              int      NOT NULL, "
			SQLStr = SQLStr + "SN5              int      NOT NULL, "
			SQLStr = SQLStr + "SN6              int      NOT NULL, "
			SQLStr = SQLStr + "SN7              int      NOT NULL, "
			SQLStr = SQLStr + "SlaveID          int      NOT NULL, "
			SQLStr = SQLStr + "SlotID           int      NOT NULL, "
			SQLStr = SQLStr + "KeyName2         char(50) NOT NULL, "
			SQLStr = SQLStr + "KeyCRC           int      NOT NULL, "
			SQLStr = SQLStr + "KeyChkSum        int      NOT NULL, "
			SQLStr = SQLStr + "ModType          tinyint  NOT NULL, "
			SQLStr = SQLStr + "Reserved1         char(20), "
			SQLStr = SQLStr + "Reserved2         int, "
			SQLStr = SQLStr + "Reserved3         smallint) "

			If cnnOpen() Then
				SQLComm = New OleDbCommand(SQLStr, cnn)
				SQLComm.ExecuteNonQuery()
			End If
		Catch ex As Exception
			oLogger.AddLogEntry("DBErr703: " & Err.Number & ">" & Err.Description)
		End Try
	End Sub

	''' <summary>
	''' Creates four tables: Groups and Groups_Mod keyed by GrpNo, and the GroupKeyLists pair
	''' holding KeyNo and GrpNo rows. A failure on any statement stops the ones after it in this
	''' method and logs DBErr704.
	''' </summary>
	Private Sub CreateGrpTables()
		Try
			Dim SQLComm As OleDbCommand
			Dim SQLStr As String
			SQLStr = "CREATE Table Groups (GrpNo  smallint NOT NULL PRIMARY KEY, "
			SQLStr = SQLStr + "GrpName          char(50) NOT NULL, "
			SQLStr = SQLStr + "GrpCRC           int      NOT NULL, "
			SQLStr = SQLStr + "GrpChkSum        int      NOT NULL, "
			SQLStr = SQLStr + "ModType          tinyint  NOT NULL, "
			SQLStr = SQLStr + "Reserved1         char(20), "
			SQLStr = SQLStr + "Reserved2         int, "
			SQLStr = SQLStr + "Reserved3         smallint)  "

			If cnnOpen() Then
				SQLComm = New OleDbCommand(SQLStr, cnn)
				SQLComm.ExecuteNonQuery()
			End If

			'Modification table
			SQLStr = "CREATE Table Groups_Mod (GrpNo  smallint NOT NULL PRIMARY KEY, "
			SQLStr = SQLStr + "GrpName          char(50) NOT NULL, "
			SQLStr = SQLStr + "GrpCRC           int      NOT NULL, "
			SQLStr = SQLStr + "GrpChkSum        int      NOT NULL, "
			SQLStr = SQLStr + "ModType          tinyint  NOT NULL, "
			SQLStr = SQLStr + "Reserved1         char(20), "
			SQLStr = SQLStr + "Reserved2         int, "
			SQLStr = SQLStr + "Reserved3         smallint)  "

			If cnnOpen() Then
				SQLComm = New OleDbCommand(SQLStr, cnn)
				SQLComm.ExecuteNonQuery()
			End If

			' GroupKeyLists has no primary key or unique constraint, so the same KeyNo and GrpNo
			' pair can be inserted more than once. GrpKeyPosition is stored, but nothing here
			' enforces its uniqueness within a group.
			SQLStr = "CREATE Table GroupKeyLists (KeyNo  smallint NOT NULL, "
			SQLStr = SQLStr + "GrpNo                   smallint NOT NULL, "
			SQLStr = SQLStr + "GrpKeyPosition          smallint NOT NULL, "
			SQLStr = SQLStr + "ModType                 tinyint  NOT NULL) "

			If cnnOpen() Then
				SQLComm = New OleDbCommand(SQLStr, cnn)
				SQLComm.ExecuteNonQuery()
			End If

			SQLStr = "CREATE Table GroupKeyLists_Mod (KeyNo  smallint NOT NULL, "
			SQLStr = SQLStr + "GrpNo                   smallint NOT NULL, "
			SQLStr = SQLStr + "GrpKeyPosition          smallint NOT NULL, "
			SQLStr = SQLStr + "ModType                 tinyint  NOT NULL) "

			If cnnOpen() Then
				SQLComm = New OleDbCommand(SQLStr, cnn)
				SQLComm.ExecuteNonQuery()
			End If
		Catch ex As Exception
			oLogger.AddLogEntry("DBErr704: " & Err.Number & ">" & Err.Description)
		End Try
	End Sub
	''' <summary>
	''' Creates TimeZones and TimeZones_Mod, keyed by a tinyint TZNo, so zone numbers run from 0 to
	''' 255. The hour and minute columns are also tinyint and accept any value up to 255, since no
	''' CHECK constraint limits them to clock ranges. Failures log DBErr705.
	''' </summary>
	Private Sub CreateTZTables()
		Try
			Dim SQLComm As OleDbCommand
			Dim SQLStr As String

			SQLStr = "CREATE Table TimeZones (TZNo tinyint NOT NULL PRIMARY KEY, "
			SQLStr = SQLStr + "TZName            char(50) NOT NULL, "
			SQLStr = SQLStr + "StartHr           tinyint  NOT NULL, "
			SQLStr = SQLStr + "EndHr             tinyint  NOT NULL, "
			SQLStr = SQLStr + "StartMin          tinyint  NOT NULL, "
			SQLStr = SQLStr + "EndMin            tinyint  NOT NULL, "
			SQLStr = SQLStr + "TypeTimeDuration  smallint NOT NULL, "
			SQLStr = SQLStr + "TZCRC             int      NOT NULL, "
			SQLStr = SQLStr + "TZChkSum          int      NOT NULL, "
			SQLStr = SQLStr + "ModType           tinyint  NOT NULL, "
			SQLStr = SQLStr + "Reserved1         char(20), "
			SQLStr = SQLStr + "Reserved2         int, "
			SQLStr = SQLStr + "Reserved3         smallint)"

			If cnnOpen() Then
				SQLComm = New OleDbCommand(SQLStr, cnn)
				SQLComm.ExecuteNonQuery()
			End If

			SQLStr = "CREATE Table TimeZones_Mod (TZNo tinyint NOT NULL PRIMARY KEY, "
			SQLStr = SQLStr + "TZName            char(50) NOT NULL, "
			SQLStr = SQLStr + "StartHr           tinyint  NOT NULL, "
			SQLStr = SQLStr + "EndHr             tinyint  NOT NULL, "
			SQLStr = SQLStr + "StartMin          tinyint  NOT NULL, "
			SQLStr = SQLStr + "EndMin            tinyint  NOT NULL, "
			SQLStr = SQLStr + "TypeTimeDuration  smallint NOT NULL, "
			SQLStr = SQLStr + "TZCRC             int      NOT NULL, "
			SQLStr = SQLStr + "TZChkSum          int      NOT NULL, "
			SQLStr = SQLStr + "ModType           tinyint  NOT NULL, "
			SQLStr = SQLStr + "Reserved1         char(20), "
			SQLStr = SQLStr + "Reserved2         int, "
			SQLStr = SQLStr + "Reserved3         smallint)"

			If cnnOpen() Then
				SQLComm = New OleDbCommand(SQLStr, cnn)
				SQLComm.ExecuteNonQuery()
			End If
		Catch ex As Exception
			oLogger.AddLogEntry("DBErr705: " & Err.Number & ">" & Err.Description)
		End Try
	End Sub

	''' <summary>
	''' Creates four tables: RestNodes and RestNodes_Mod keyed by a smallint UID, and Restrictions
	''' with its _Mod twin. A failure stops the remaining statements here and logs DBErr706.
	''' </summary>
	Private Sub CreateRestTables()
		Try
			Dim SQLComm As OleDbCommand
			Dim SQLStr As String

			SQLStr = "CREATE Table RestNodes (UID  smallint NOT NULL PRIMARY KEY, "
			SQLStr = SQLStr + "RestCRC           int NOT NULL, "
			SQLStr = SQLStr + "RestchkSum        int NOT NULL, "
			SQLStr = SQLStr + "ModType           tinyint  NOT NULL, "
			SQLStr = SQLStr + "Reserved1         char(20), "
			SQLStr = SQLStr + "Reserved2         int, "
			SQLStr = SQLStr + "Reserved3         smallint)  "

			If cnnOpen() Then
				SQLComm = New OleDbCommand(SQLStr, cnn)
				SQLComm.ExecuteNonQuery()
			End If

			SQLStr = "CREATE Table RestNodes_Mod (UID  smallint NOT NULL PRIMARY KEY, "
			SQLStr = SQLStr + "RestCRC           int NOT NULL, "
			SQLStr = SQLStr + "RestchkSum        int NOT NULL, "
			SQLStr = SQLStr + "ModType           tinyint  NOT NULL, "
			SQLStr = SQLStr + "Reserved1         char(20), "
			SQLStr = SQLStr + "Reserved2         int, "
			SQLStr = SQLStr + "Reserved3         smallint)  "

			If cnnOpen() Then
				SQLComm = New OleDbCommand(SQLStr, cnn)
				SQLComm.ExecuteNonQuery()
			End If

			' Restrictions has no key, so one KeyGrpNo and RestUID pair may have many rows. Its
			' TZNo column is tinyint like TimeZones.TZNo, but no foreign key ties the two
			' together.
			SQLStr = "CREATE Table Restrictions (KeyGrpNo  smallint NOT NULL, "
			SQLStr = SQLStr + "RestUID                   smallint NOT NULL, "
			SQLStr = SQLStr + "b1                        smallint NOT NULL, "
			SQLStr = SQLStr + "b2                        smallint NOT NULL, "
			SQLStr = SQLStr + "KeyFlag                   smallint NOT NULL, "
			SQLStr = SQLStr + "EnabledFlag               smallint NOT NULL, "
			SQLStr = SQLStr + "TZNo                      tinyint NOT NULL, "
			SQLStr = SQLStr + "DOW                       tinyint NOT NULL, "
			SQLStr = SQLStr + "RestPosition              smallint NOT NULL, "
			SQLStr = SQLStr + "ModType                   tinyint  NOT NULL) "

			If cnnOpen() Then
				SQLComm = New OleDbCommand(SQLStr, cnn)
				SQLComm.ExecuteNonQuery()
			End If

			SQLStr = "CREATE Table Restrictions_Mod (KeyGrpNo  smallint NOT NULL, "
			SQLStr = SQLStr + "RestUID                   smallint NOT NULL, "
			SQLStr = SQLStr + "b1                        smallint NOT NULL, "
			SQLStr = SQLStr + "b2                        smallint NOT NULL, "
			SQLStr = SQLStr + "KeyFlag                   smallint NOT NULL, "
			SQLStr = SQLStr + "EnabledFlag               smallint NOT NULL, "
			SQLStr = SQLStr + "TZNo                      tinyint NOT NULL, "
			SQLStr = SQLStr + "DOW                       tinyint NOT NULL, "
			SQLStr = SQLStr + "RestPosition              smallint NOT NULL, "
			SQLStr = SQLStr + "ModType                   tinyint  NOT NULL) "

			If cnnOpen() Then
				SQLComm = New OleDbCommand(SQLStr, cnn)
				SQLComm.ExecuteNonQuery()
			End If
		Catch ex As Exception
			oLogger.AddLogEntry("DBErr706: " & Err.Number & ">" & Err.Description)
		End Try
	End Sub

	''' <summary>
	''' Creates UserBios and UserBios_Mod, which hold template bytes in an image column. With no
	''' primary key, a UID may have several rows, told apart only by BioIndex and KWSN, and the
	''' database does not reject duplicates. Failures log DBErr707.
	''' </summary>
	Private Sub CreateBioUserTables()
		Try
			Dim SQLComm As OleDbCommand
			Dim SQLStr As String

			SQLStr = "CREATE Table UserBios (UID           smallint NOT NULL, "
			SQLStr = SQLStr + "BioIndex                  smallint NOT NULL, "
			SQLStr = SQLStr + "BioTemplate               image    NOT NULL, "
			SQLStr = SQLStr + "KWSN                      int      NOT NULL, "
			SQLStr = SQLStr + "ModType                   tinyint  NOT NULL) "

			If cnnOpen() Then
				SQLComm = New OleDbCommand(SQLStr, cnn)
				SQLComm.ExecuteNonQuery()
			End If

			SQLStr = "CREATE Table UserBios_Mod (UID       smallint NOT NULL, "
			SQLStr = SQLStr + "BioIndex                  smallint NOT NULL, "
			SQLStr = SQLStr + "BioTemplate               image    NOT NULL, "
			SQLStr = SQLStr + "KWSN                      int      NOT NULL, "
			SQLStr = SQLStr + "ModType                   tinyint  NOT NULL) "

			If cnnOpen() Then
				SQLComm = New OleDbCommand(SQLStr, cnn)
				SQLComm.ExecuteNonQuery()
			End If
		Catch ex As Exception
			oLogger.AddLogEntry("DBErr707: " & Err.Number & ">" & Err.Description)
		End Try
	End Sub

	''' <summary>
	''' Creates Transactions and KW_Static; neither has a _Mod twin. Both use IDENTITY(1,1), so SQL
	''' Server numbers rows 1, 2, 3 and so on, and inserts normally omit the ID column. A failure on
	''' Transactions skips KW_Static and logs DBErr708.
	''' </summary>
	Private Sub CreateTransStaticTables()
		Try
			Dim SQLComm As OleDbCommand
			Dim SQLStr As String

			SQLStr = "CREATE Table Transactions (KWTransactionNo int IDENTITY(1,1) NOT NULL PRIMARY KEY, "
			SQLStr = SQLStr + "EventCode         smallint  NOT NULL, "
			SQLStr = SQLStr + "InvalidTimeFlag   smallint  NOT NULL, "
			' TrDate and TrTime are both smalldatetime, so each holds a full date and time to the
			' minute, with seconds rounded off.
			SQLStr = SQLStr + "TrDate            smalldatetime  NOT NULL, "
			SQLStr = SQLStr + "TrTime            smalldatetime  NOT NULL, "
			SQLStr = SQLStr + "User1ID           smallint  NOT NULL, "
			' Every name, note and comment column here is NOT NULL, so an event with no second or
			' third user must still supply values for those columns.
			SQLStr = SQLStr + "User1FN           char(50) NOT NULL, "
			SQLStr = SQLStr + "User1LN           char(50) NOT NULL, "
			SQLStr = SQLStr + "User2ID           smallint NOT NULL, "
			SQLStr = SQLStr + "User2FN           char(50) NOT NULL, "
			SQLStr = SQLStr + "User2LN           char(50) NOT NULL, "
			SQLStr = SQLStr + "User3ID           smallint NOT NULL, "
			SQLStr = SQLStr + "User3FN           char(50) NOT NULL, "
			SQLStr = SQLStr + "User3LN           char(50) NOT NULL, "
			SQLStr = SQLStr + "EffectedUserID    smallint NOT NULL, "
			SQLStr = SQLStr + "EffectedUserIDFlag  smallint NOT NULL, "
			SQLStr = SQLStr + "NoteEnabled       smallint NOT NULL, "
			SQLStr = SQLStr + "WorkOrderNum      char(50) NOT NULL, "
			SQLStr = SQLStr + "Note1             char(50) NOT NULL, "
			SQLStr = SQLStr + "Note2             char(50) NOT NULL, "
			SQLStr = SQLStr + "Comment           char(200) NOT NULL, "
			SQLStr = SQLStr + "KeyNo             smallint NOT NULL, "
			SQLStr = SQLStr + "KeyName           char(50) NOT NULL, "
			SQLStr = SQLStr + "KeyName2          char(50) NOT NULL, "
			SQLStr = SQLStr + "Location          smallint NOT NULL, "
			SQLStr = SQLStr + "BoxNo             smallint NOT NULL, "
			SQLStr = SQLStr + "SKRErrorCode      int      NOT NULL, "
			SQLStr = SQLStr + "TZNo              tinyint  NOT NULL, "
			SQLStr = SQLStr + "GrpNo             tinyint  NOT NULL, "
			SQLStr = SQLStr + "AlarmNo           smallint NOT NULL, "
			SQLStr = SQLStr + "AlarmSlotNo       int      NOT NULL, "
			SQLStr = SQLStr + "AlarmKeyNo        smallint NOT NULL, "
			SQLStr = SQLStr + "AlarmUserNo       int      NOT NULL, "
			SQLStr = SQLStr + "PORFlag           smallint NOT NULL, "
			SQLStr = SQLStr + "EventType         tinyint  NOT NULL, "
			SQLStr = SQLStr + "TrDOW             tinyint  NOT NULL, "
			SQLStr = SQLStr + "Reserved1         char(20), "
			SQLStr = SQLStr + "Reserved2         int, "
			SQLStr = SQLStr + "Reserved3         smallint)  "

			If cnnOpen() Then
				SQLComm = New OleDbCommand(SQLStr, cnn)
				SQLComm.ExecuteNonQuery()
			End If

			' KW_Static holds generic rows of four strings, five ints and two smallints tagged by
			' StaticVarID. StaticVarID has no unique constraint, so the same ID can appear in
			' several rows.
			SQLStr = "Create table KW_Static (ID   int IDENTITY(1,1) NOT NULL PRIMARY KEY, "
			SQLStr = SQLStr + "StaticVarID       tinyint  NOT NULL, "
			SQLStr = SQLStr + "S1                char(50) NOT NULL, "
			SQLStr = SQLStr + "S2                char(50) NOT NULL, "
			SQLStr = SQLStr + "S3                char(50) NOT NULL, "
			SQLStr = SQLStr + "S4                char(50) NOT NULL, "
			SQLStr = SQLStr + "N1                int      NOT NULL, "
			SQLStr = SQLStr + "N2                int      NOT NULL, "
			SQLStr = SQLStr + "N3                int      NOT NULL, "
			SQLStr = SQLStr + "N4                int      NOT NULL, "
			SQLStr = SQLStr + "N5                int      NOT NULL, "
			SQLStr = SQLStr + "B1                smallint NOT NULL, "
			SQLStr = SQLStr + "B2                smallint NOT NULL) "
			If cnnOpen() Then
				SQLComm = New OleDbCommand(SQLStr, cnn)
				SQLComm.ExecuteNonQuery()
			End If
		Catch ex As Exception
			oLogger.AddLogEntry("DBErr708: " & Err.Number & ">" & Err.Description)
		End Try
	End Sub

	''' <summary>
	''' Creates three supporting tables: KeyAuthorizations with an identity ID, KeyRingKeys with no
	''' key at all, and UsersInfo keyed by UID. One Try covers all three, so a failure skips the
	''' rest and logs DBErr709.
	''' </summary>
	Private Sub CreateAccessaryTables()
		Try
			Dim SQLComm As OleDbCommand
			Dim SQLStr As String

			SQLStr = "CREATE Table KeyAuthorizations (ID int IDENTITY(1,1) NOT NULL PRIMARY KEY, "
			SQLStr = SQLStr + "FName            char(50) NOT NULL, "
			SQLStr = SQLStr + "LName            char(50) NOT NULL, "
			SQLStr = SQLStr + "Phone            char(50) NOT NULL, "
			SQLStr = SQLStr + "KeyID            smallint NOT NULL) "

			If cnnOpen() Then
				SQLComm = New OleDbCommand(SQLStr, cnn)
				SQLComm.ExecuteNonQuery()
			End If

			' KeyRingKeys rows are identified only by their values, so a key may appear on several
			' rings and repeated rows are allowed.
			SQLStr = "CREATE Table KeyRingKeys (KeyNo smallint  NOT NULL, "
			SQLStr = SQLStr + "KRKeyName            char(50)  NOT NULL, "
			SQLStr = SQLStr + "KeyRingName          char(50)  NOT NULL) "

			If cnnOpen() Then
				SQLComm = New OleDbCommand(SQLStr, cnn)
				SQLComm.ExecuteNonQuery()
			End If
			SQLStr = "CREATE Table UsersInfo (UID  smallint NOT NULL PRIMARY KEY, "
			SQLStr = SQLStr + "Field1            char(50) NOT NULL, "
			SQLStr = SQLStr + "Field2            char(50) NOT NULL, "
			SQLStr = SQLStr + "Field3            char(50) NOT NULL, "
			SQLStr = SQLStr + "Field4            char(50) NOT NULL, "
			SQLStr = SQLStr + "Field5            char(50) NOT NULL, "
			SQLStr = SQLStr + "Field6            char(50) NOT NULL, "
			SQLStr = SQLStr + "Field7            char(50) NOT NULL, "
			SQLStr = SQLStr + "Field8            char(50) NOT NULL, "
			SQLStr = SQLStr + "Field9            char(50) NOT NULL, "
			SQLStr = SQLStr + "Field10           char(50) NOT NULL, "
			' Field11 is varchar(max), the only unbounded text column in this schema and the only
			' nullable one in UsersInfo. Field1 to Field10 are fixed-width char(50) and required.
			SQLStr = SQLStr + "Field11           varchar(max)) "

			If cnnOpen() Then
				SQLComm = New OleDbCommand(SQLStr, cnn)
				SQLComm.ExecuteNonQuery()
			End If
		Catch ex As Exception
			oLogger.AddLogEntry("DBErr709: " & Err.Number & ">" & Err.Description)
		End Try
	End Sub

#End Region

End Class
