Imports System.Data.OleDb


''' <summary>
''' Holds the PC user table (name, password and access level) either in a Jet file or in a SQL
''' Server database, depending on SQLServerFlag when init runs. Every query goes through the one
''' shared connection that OpenCNN opens.
''' </summary>
Public Class KW_PW_DB

#Region "Travels to all methods"
    ''' <summary>
    ''' Shared by all methods. OpenCNN opens it on demand, and each public routine closes it through
    ''' cnnClose or by closing a reader that owns it, so the next call can apply a changed
    ''' connection string.
    ''' </summary>
    Private PCPWConnection As New OleDbConnection
    ''' <summary>
    ''' Set by init, LoadSQLParas and the SQL Server routines. OpenCNN copies it into the connection
    ''' only while the connection is closed, so a new value has no effect until the connection has
    ''' been closed.
    ''' </summary>
    Dim PcCnnString As String
    Dim initLoadFlag As Boolean
#End Region

    ''' <summary>
    ''' Joined to the folder given to init, once a trailing backslash is ensured, to form the Jet
    ''' file path.
    ''' </summary>
    Const PCDbName = "PCUsers.mdb"
    Const PCDBPW = "YOUR_DB_PASSWORD"

#Region "Initialization"

    ''' <summary>
    ''' Points the connection string at PCUsers.mdb in the given folder, and creates the file and
    ''' its table when no file is found there. In SQL Server mode the folder is ignored and the
    ''' stored server settings are used instead.
    ''' </summary>
    Public Sub init(ByVal iDBpath As String)
        If SQLServerFlag = False Then 'InitAccess BIO DB... assume callled when DatabaseCheck occured.
            Dim PathStr As String
            Dim FileStr As String
            Dim lastChStr As String
            Dim PCPWDB As String
            'Update String PCPWDB
            lastChStr = Mid(iDBpath, Len(iDBpath))
            If lastChStr <> "\" Then
                iDBpath = iDBpath & "\"
            End If
            PCPWDB = iDBpath & PCDbName
            '-- Set parameters
            PcCnnString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & PCPWDB & ";Mode=ReadWrite;" & "Jet OLEDB:Database Password=YOUR_DB_PASSWORD"
            'Test to see if BIO DB Exists as expected.
            PathStr = PCPWDB
            ' Dir returns an empty string when no file matches, and that is the only case that
            ' builds a new database.
            FileStr = Dir(PathStr)
            If FileStr = "" Then
                '-- Not found so build new.
                NewPCDatabase()
            End If
        Else 'update PcCnnString
            ' LoadSQLParas builds a Velvevel connection string from stored settings; no file check
            ' or creation happens in this mode.
            LoadSQLParas()
        End If
    End Sub   'init - STD.

    ''' <summary>
    ''' Copies the Jet file from the old folder into the new one, replacing any file already there,
    ''' and leaves the connection string pointing at the copy. In SQL Server mode it does nothing.
    ''' </summary>
    Public Sub init(ByVal iOldPath As String, ByVal iNewPath As String)

        If SQLServerFlag = False Then 'InitAccess BIO DB... assume called when copy to new access.
            Dim PathStr As String
            Dim FileStr As String
            Dim lastChStr As String
            Dim NewPCPWDB As String
            Dim OldPCPWDB As String
            'Update String PCPWDB for new access path
            lastChStr = Mid(iNewPath, Len(iNewPath))
            If lastChStr <> "\" Then
                iNewPath = iNewPath & "\"
            End If
            NewPCPWDB = iNewPath & PCDbName
            lastChStr = Mid(iOldPath, Len(iOldPath)) 'update old path
            If lastChStr <> "\" Then
                iOldPath = iOldPath & "\"
            End If
            OldPCPWDB = iOldPath & PCDbName
            '-- Set parameters
            PcCnnString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & NewPCPWDB & ";Mode=ReadWrite;" & "Jet OLEDB:Database Password=YOUR_DB_PASSWORD"

            'Test to see if new BIO DB Exists as expected ( probably shouldn't )
            PathStr = NewPCPWDB
            FileStr = Dir(PathStr)
            If FileStr = "" Then
                'do nothing
            Else
                ' The existing target is deleted first so FileCopy writes a fresh copy of the old
                ' database.
                Kill(NewPCPWDB)
            End If
            ' Errors here, such as a missing source file, are not caught and reach the caller.
            FileCopy(OldPCPWDB, NewPCPWDB)
        End If

    End Sub
#End Region
#Region "Send Data Rtns"

    ''' <summary>
    ''' Returns every PCUsers row as a new DataTable. If the connection cannot be opened, or an
    ''' error is shown in a message box, the function falls through and returns Nothing.
    ''' </summary>
    Public Function LoadPCUserTable() As DataTable

        'Fills the PW DB (Jet) Tables
        Dim SQLChklist As String
        Dim MyDataTable As DataTable
        Dim MyDatatblset As New DataSet

        SQLChklist = "SELECT * FROM PCUsers"
        MyDataTable = New DataTable
        Try
            If OpenCNN() Then
                ' The adapter uses the connection that OpenCNN already opened, so Fill leaves it
                ' open and cnnClose below closes it.
                Dim ChklistData As New System.Data.OleDb.OleDbDataAdapter(SQLChklist, PCPWConnection)
                'load data
                ChklistData.Fill(MyDatatblset)
                MyDataTable = MyDatatblset.Tables(0)
                cnnClose()
                Return MyDataTable
            Else
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Function   'LoadPCUserTable - STD.

    ''' <summary>
    ''' Writes name, password and level to the row whose PCUserID equals UID, or inserts a new row
    ''' when no such row exists, leaving the new PCUserID to the autoincrement column. Returns True
    ''' after saving, False after an error message, and False by default when the connection cannot
    ''' be opened.
    ''' </summary>
    Public Function UpdatePCUserTable(ByVal UID As Long, ByVal iUserName As String, ByVal iUserPW As String, ByVal iAccessL As Integer) As Boolean
        Dim SQLupdatelist As String
        Dim adUsersTable As OleDb.OleDbDataAdapter
        Dim dsUsers As DataSet
        Dim cmdUsers As OleDb.OleDbCommandBuilder
        Dim UserRow As DataRow
        Dim MyDataTable As DataTable

        'Load the table into a DataSet
        SQLupdatelist = "SELECT * FROM PCUsers WHERE PCUserID=" & UID

        Try
            If OpenCNN() Then
                adUsersTable = New OleDb.OleDbDataAdapter(SQLupdatelist, PCPWConnection)
                dsUsers = New DataSet
                'Load PCUsers table into DataSet
                adUsersTable.Fill(dsUsers, "PCUsers")
                MyDataTable = dsUsers.Tables("PCUsers")
                ' The command builder derives insert and update commands from the SELECT, which
                ' works because the selected columns include the primary key PCUserID.
                cmdUsers = New OleDb.OleDbCommandBuilder(adUsersTable)

                'Ask the CommandBuilder for the complete set of insert, update, and delete commands.
                adUsersTable.InsertCommand = cmdUsers.GetInsertCommand
                adUsersTable.UpdateCommand = cmdUsers.GetUpdateCommand
                'Update record in the Data Set.
                '  get row from filtered data perform update or add is needed.
                If MyDataTable.Rows.Count = 0 Then
                    UserRow = MyDataTable.NewRow
                    MyDataTable.Rows.Add(UserRow)
                Else
                    UserRow = MyDataTable.Rows(0)
                End If
                '  updated feilds in Datatable.
                UserRow("PCUserName") = iUserName
                UserRow("PCUserPW") = iUserPW
                UserRow("PCUserAccess") = iAccessL
                ' Only the local variable is cleared; the DataSet still holds the edited table
                ' that Update writes back.
                MyDataTable = Nothing

                'Write the modified record back to the underlying  table.
                adUsersTable.Update(dsUsers, "PCUsers")

                Return True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Return False  'assume MSG had been issued on Open error.
        Finally
            ' Runs on every path, including the early return, so the connection is closed whether
            ' or not the save succeeded.
            cnnClose()
        End Try
    End Function 'UpdatePCUserTable- STD.

    ''' <summary>
    ''' Deletes every row whose name matches; a Nothing name is sent as an empty string. Returns
    ''' True even when no row matched, since the affected-row count is not checked. Returns False on
    ''' an error with no message shown, and False by default when the connection cannot be opened.
    ''' </summary>
    Public Function DeletePCUser(ByVal iUserName As String) As Boolean
        Dim SQLcmdstr As String
        Dim command As OleDb.OleDbCommand
        Dim numData As Integer

        SQLcmdstr = "delete from PCUsers where PCUserName=?"
        command = New OleDb.OleDbCommand
        Try
            If OpenCNN() Then
                command.Connection = PCPWConnection
                command.CommandText = SQLcmdstr
                command.Parameters.AddWithValue("@PCUserName", If(iUserName, ""))
                numData = command.ExecuteNonQuery
                Return True
            End If
        Catch ex As Exception
            Return False  'assume MSG had been issued on Open error.
        Finally
            cnnClose()
        End Try
    End Function 'deletePCUser -STD.
#End Region
#Region "Get-Exist Data"

    ''' <summary>
    ''' Looks up a user by name and checks the password. Returns the stored access level on a match,
    ''' 99 when no row is found or its stored password is blank, and 98 when the password differs.
    ''' If the connection cannot be opened it returns 0.
    ''' </summary>
    Public Function GetPCUsersLevel(ByVal iPCUserName As String, ByVal iPCUserPW As String) As Integer
        Dim SQLChkListstr As String
        SQLChkListstr = "Select " & "* FROM PCUsers WHERE PCUserName=?"
        Dim RevPW As String
        Dim AccessL As Integer

        If OpenCNN() Then
            Dim command As New OleDbCommand(SQLChkListstr, PCPWConnection)
            command.Parameters.AddWithValue("@PCUserName", If(iPCUserName, ""))
            ' CloseConnection makes reader.Close also close the shared connection, so no cnnClose
            ' call is needed in this method.
            Dim reader As OleDbDataReader = command.ExecuteReader(CommandBehavior.CloseConnection)
            RevPW = ""
            AccessL = 0
            ' When several rows share the name, the last one read supplies both the password and
            ' the level.
            Do While reader.Read
                ' The stored password is trimmed, which drops fixed-width padding, and
                ' upper-cased, but iPCUserPW is compared as given. A caller must therefore pass it
                ' already in upper case: stored "abc " becomes "ABC" and only "ABC" matches.
                RevPW = UCase(Trim(reader("PCUserPW")))
                AccessL = reader("PCUserAccess")
            Loop
            reader.Close()
            If RevPW = "" Then
                Return 99
            ElseIf RevPW = iPCUserPW Then
                Return AccessL
            Else : Return 98
            End If
        Else
        End If
    End Function  'GetPCUserPW - STD.

    ''' <summary>
    ''' Reports whether any user has access level 1 by reading the first name returned. A missing
    ''' row gives Nothing, which VB compares equal to "", so the result is False. Also returns False
    ''' by default when the connection cannot be opened.
    ''' </summary>
    Public Function LevelOneUserExist() As Boolean
        Dim SQLChkListstr As String
        SQLChkListstr = "Select PCUserName from PCUsers where PCUserAccess=1"
        Dim RevName As String

        If OpenCNN() Then
            Dim command As New OleDbCommand(SQLChkListstr, PCPWConnection)
            RevName = command.ExecuteScalar
            cnnClose()
            If RevName <> "" Then
                Return True
            Else : Return False
            End If
        Else
        End If
    End Function    'LevelOneUserExist - STD.

    ''' <summary>
    ''' Checks whether another user, one whose PCUserID differs from iUID, already has this name, so
    ''' a user keeping its own name is not reported as a duplicate. For example, if user 5 is named
    ''' "Ann", iUID 5 gives False and iUID 7 gives True.
    ''' </summary>
    Public Function PCUserExist(ByVal iUID As Long, ByVal iUserName As String) As Boolean
        Dim SQLChkListstr As String
        SQLChkListstr = "Select " & "PCUserName " & "from PCUsers " & "where " & "PCUserID<>" & iUID & " AND PCUserName" & "=?"
        Dim RevName As String

        If OpenCNN() Then
            Dim command As New OleDbCommand(SQLChkListstr, PCPWConnection)
            command.Parameters.AddWithValue("@PCUserName", If(iUserName, ""))
            RevName = command.ExecuteScalar
            cnnClose()
            If RevName <> "" Then
                Return True
            Else : Return False
            End If
        Else
        End If
    End Function   'PCUserExist - STD.

#End Region
#Region "Seting PC PW Database"

    ''' <summary>
    ''' Any error from Close is discarded, so this can be called on any path, including on a
    ''' connection that is already closed, without raising.
    ''' </summary>
    Sub cnnClose()

        Try
            PCPWConnection.Close()
        Catch
        End Try
    End Sub   'cnnClose - STD.

    ''' <summary>
    ''' Appends one new PCUsers row per item of iCol; each item is a string array of name, password
    ''' and access level in slots 0 to 2. Existing rows are left as they are and only an insert
    ''' command is built. Collection items are 1-based, hence the loop from 1 to Count.
    ''' </summary>
    Public Sub StorePCUsers(ByVal iCol As Collection)

        Dim SQLStr As String
        Dim adbPCUsers As OleDb.OleDbDataAdapter
        Dim cmdUsers As OleDb.OleDbCommandBuilder
        Dim UpdatePCWDs As DataSet
        Dim rowCount As Integer
        Dim colData() As String
        Dim PCUsersTable As DataTable
        Dim PCUsersRow As DataRow

        '-- Initialize the sql statement.
        SQLStr = "SELECT * FROM PCUsers"

        Try
            If OpenCNN() = True Then
                '-- Initialize the data adapter. 
                adbPCUsers = New OleDb.OleDbDataAdapter(SQLStr, PCPWConnection)
                '-- Initialize the data set.
                UpdatePCWDs = New DataSet
                '-- Fill the data set using the adapter.
                adbPCUsers.Fill(UpdatePCWDs, "PCUsers")
                '-- Initialize the command builder.
                cmdUsers = New OleDb.OleDbCommandBuilder(adbPCUsers)
                '-- Request the complete set of commands.
                adbPCUsers.InsertCommand = cmdUsers.GetInsertCommand
                '-- Update existing data set table with new record collection
                PCUsersTable = UpdatePCWDs.Tables("PCUsers")
                For rowCount = 1 To iCol.Count
                    ' The array from ReDim is replaced by the collection item on the next line, so
                    ' the item itself must hold at least three elements.
                    ReDim colData(2)
                    colData = iCol.Item(rowCount)
                    '-- Process the fields in the PWCs.
                    PCUsersRow = PCUsersTable.NewRow
                    ' The row is added before its fields are filled; the values are still saved
                    ' because Update runs after the loop.
                    PCUsersTable.Rows.Add(PCUsersRow)
                    PCUsersRow("PCUserName") = colData(0)
                    PCUsersRow("PCUserPW") = colData(1)
                    PCUsersRow("PCUserAccess") = colData(2)
                Next
                PCUsersTable = Nothing
                adbPCUsers.Update(UpdatePCWDs, "PCUsers")
                cnnClose()
            End If 'cnn & open
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Applies PcCnnString only when the connection is not already open, then returns True if the
    ''' connection ends up open. An open failure shows a message box and returns False. A connection
    ''' already open on another database is reused as is.
    ''' </summary>
    Private Function OpenCNN() As Boolean
        'Opens a connection to the database. 

        Try
            '-- Open the connection to the database.
            If PCPWConnection.State <> ConnectionState.Open Then
                PCPWConnection.ConnectionString = PcCnnString
                PCPWConnection.Open()
            End If

            '-- Check the connection state.
            If PCPWConnection.State = ConnectionState.Open Then
                Return True
            Else
            End If
        Catch ex As Exception
            MsgBox("Error in OpenConnection: " & ex.Message)
            Return False
        End Try
    End Function  ' OpenCNN - Std.

    ''' <summary>
    ''' Uses ADOX to create the Jet file named in PcCnnString, then adds the PCUsers table. Its
    ''' columns are an autoincrement integer PCUserID, a 30-character name, an 8-character password
    ''' and a small-integer access level, with a primary key named ID on PCUserID.
    ''' </summary>
    Private Sub NewPCDatabase()

        Dim cat As ADOX.Catalog
        Dim tbl As ADOX.Table
        Dim Col As ADOX.Column
        Dim Key As ADOX.Key

        cat = New ADOX.Catalog
        tbl = New ADOX.Table

        'Create the database. 
        cat.Create(PcCnnString)

        With tbl

            ' Name the new table and set the parent catalog.
            .Name = "PCUsers"
            ' The table must be linked to the catalog before the provider-specific Autoincrement
            ' property can be set on its column.
            .ParentCatalog = cat

            ' Add columns. 
            .Columns.Append("PCUserID", ADOX.DataTypeEnum.adInteger)

            ' Set Autoincrement Property
            Col = .Columns("PCUserID")
            Col.Properties("Autoincrement").Value = True

            .Columns.Append("PCUserName", ADOX.DataTypeEnum.adWChar, 30)
            .Columns.Append("PCUserPW", ADOX.DataTypeEnum.adWChar, 8)
            .Columns.Append("PCUserAccess", ADOX.DataTypeEnum.adSmallInt)
        End With

        ' Save the table to the database. 
        cat.Tables.Append(tbl)

        ' Create a unique ID key.
        Key = New ADOX.Key

        Key.Name = "ID"
        Key.Type = ADOX.KeyTypeEnum.adKeyPrimary
        Key.Columns.Append("PCUserID")

        ' The key is appended to the table as stored in the catalog, after the table itself has
        ' been appended.
        With cat.Tables("PCUsers")
            .Keys.Append(Key, ADOX.KeyTypeEnum.adKeyPrimary)
        End With

        ' Release the connection
        cat.Tables.Refresh()
        'Released crossed Object
        Key = Nothing
        tbl = Nothing
        ' Clearing ActiveConnection releases the catalog's connection, so the new file is no
        ' longer held open by it when OpenCNN later opens the database.
        cat.ActiveConnection = Nothing
        cat = Nothing

    End Sub 'NewBioDatabase - STD modified

    ''' <summary>
    ''' Connects to Master with the given server name, ID and password and creates the Velvevel
    ''' database. It then switches the connection string to Velvevel and creates PCUsers, plus
    ''' UserBios and UserBios_Mod, which share one column layout. Returns True when all statements
    ''' ran, or False after showing the error.
    ''' </summary>
    Public Function NewSQLServerPCBioDB(ByVal iSN As String, ByVal iSID As String, ByVal iSPW As String) As Boolean
        Try
            PcCnnString = GetCreateRootSQLParameters(iSN, iSID, iSPW, "Master")

            'Build DB and table for below.
            'Build Velvevel DB and enough tables to be added to later
            Dim cmdString As String
            cmdString = "CREATE DATABASE Velvevel"

            If OpenCNN() = True Then
                Dim command As New OleDbCommand(cmdString, PCPWConnection)
                command.ExecuteNonQuery()
                ' This close must come before the switch of databases, because OpenCNN only
                ' applies a new connection string while the connection is closed.
                PCPWConnection.Close()
            End If

            PcCnnString = GetCreateRootSQLParameters(iSN, iSID, iSPW, "Velvevel")
            ' The name and password widths match the Jet table built by NewPCDatabase, while
            ' PCUserAccess is tinyint here.
            cmdString = "CREATE Table PCUsers (PCUserID  int IDENTITY(1,1) NOT NULL PRIMARY KEY, "
            cmdString = cmdString & "PCUserName        char(30)   NOT NULL, "
            cmdString = cmdString & "PCUserPW          char(8)    NOT NULL, "
            cmdString = cmdString & "PCUserAccess      tinyint    NOT NULL) "
            ' The connection stays open after this statement, so the next two OpenCNN calls reuse
            ' it on Velvevel.
            If OpenCNN() = True Then
                Dim command As New OleDbCommand(cmdString, PCPWConnection)
                command.ExecuteNonQuery()
            End If

            cmdString = "CREATE Table UserBios (UID           int      NOT NULL, "
            cmdString = cmdString & "BioIndex                  smallint NOT NULL, "
            cmdString = cmdString & "BioTemplate               image    NOT NULL, "
            cmdString = cmdString & "KWSN                      int      NOT NULL, "
            cmdString = cmdString & "DigitID                   smallint NOT NULL, "
            cmdString = cmdString & "ModType                   tinyint  NOT NULL) "
            If OpenCNN() = True Then
                Dim command As New OleDbCommand(cmdString, PCPWConnection)
                command.ExecuteNonQuery()
            End If

            cmdString = "CREATE Table UserBios_Mod (UID       int        NOT NULL, "
            cmdString = cmdString & "BioIndex                  smallint   NOT NULL, "
            cmdString = cmdString & "BioTemplate               image      NOT NULL, "
            cmdString = cmdString & "KWSN                      int        NOT NULL, "
            cmdString = cmdString & "DigitID                   smallint   NOT NULL, "
            cmdString = cmdString & "ModType                   tinyint    NOT NULL) "
            If OpenCNN() = True Then
                Dim command As New OleDbCommand(cmdString, PCPWConnection)
                command.ExecuteNonQuery()
            End If
            PCPWConnection.Close()
            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Return False
        End Try
    End Function    'StoreSQLServerBioDB - UNCHK'D

    ''' <summary>
    ''' Reads the stored server name, root ID and root password through KeyPro_ConfigMgr and points
    ''' the connection string at the Velvevel database. Init and LoadKeyPro_Prarams run before the
    ''' KeyPro_Info values are read.
    ''' </summary>
    Private Function LoadSQLParas() As Boolean
        Dim mySQLServerName, mySQLRoot_Id, mySQLRoot_PW As String
        'Function to apply when retrieving stored SQLServer parameters - UNCHK'D
        'Update the Db connection string with stored parameters
        ' Update Proy Var with SQL Parameters
        'Define config manager
        Dim SQLMgr As New KeyPro_ConfigMgr
        With SQLMgr
            .Init()
            .LoadKeyPro_Prarams()

            'KeyPro system ConfigMgr
            mySQLServerName = .KeyPro_Info.mSQLServerName
            mySQLRoot_Id = .KeyPro_Info.mSQLRoot_ID
            mySQLRoot_PW = .KeyPro_Info.mSQLRoot_PW
        End With
        SQLMgr = Nothing
        PcCnnString = GetCreateRootSQLParameters(mySQLServerName, mySQLRoot_Id, mySQLRoot_PW, "Velvevel")
    End Function   'LoadSQLParas -UNCK'D

    ''' <summary>
    ''' Connects to Master and looks for a Velvevel entry in sysdatabases, returning True when one
    ''' is found. PcCnnString is left pointing at Master. If the connection cannot be opened the
    ''' function returns False by default.
    ''' </summary>
    Private Function GetSQLPCDBExist() As Boolean
        PcCnnString = GetSQLParameters("Master")
        Dim cmdString As String
        cmdString = "SELECT * FROM Sysdatabases WHERE Name='Velvevel'"
        Dim command As New OleDbCommand
        Dim IsDBExist As String

        If OpenCNN() = True Then
            command.Connection = PCPWConnection
            command.CommandText = cmdString
            ' Appending "" turns a Nothing result, meaning no row, into an empty string for the
            ' test below.
            IsDBExist = command.ExecuteScalar() & ""
            PCPWConnection.Close()
            If IsDBExist = "" Then
                Return False
            Else
                Return True
            End If
        Else

        End If

    End Function    'GetSQLPCDBExist - STD MODIFIED

#End Region
#Region "Testing Rtns"
    ''' <summary>
    ''' Stores the three values in SQLServerName, SQLServerUID and SQLServerPW, builds a Master
    ''' connection string and reports whether a connection opens. The connection is closed on both
    ''' paths, and on failure OpenCNN has already shown the error.
    ''' </summary>
    Public Function testCNN(ByVal iSRName As String, ByVal iSRUID As String, ByVal iSRPW As String) As Boolean
        SQLServerName = iSRName
        SQLServerUID = iSRUID
        SQLServerPW = iSRPW
        PcCnnString = GetSQLParameters("Master")
        If OpenCNN() Then
            PCPWConnection.Close()
            Return True
        Else
            PCPWConnection.Close()
        End If
        Return False
    End Function
    ''' <summary>
    ''' Returns whether Velvevel exists, and only then moves the connection string from Master to
    ''' Velvevel. After a False result, later queries still target Master.
    ''' </summary>
    Public Function CheckRootDB() As Boolean
        Dim rc As Boolean

        rc = GetSQLPCDBExist()
        If rc Then
            PcCnnString = GetSQLParameters("Velvevel")
        End If
        Return rc

    End Function
#End Region

End Class


''' <summary>
''' Holds one user as fields and converts between those fields and a packed byte record. ReHydrate
''' reads a received KWMsg; FreezeDry writes mDataByteArray with a CRC and a checksum.
''' </summary>
Public Class DB_User_Record
    ''' <summary>
    ''' Used as the index of the checksum's low byte, so the written record spans bytes 0 to 55 of
    ''' mDataByteArray.
    ''' </summary>
    Public Const USER_RECORD_SIZE As Integer = 55
#Region "BitFields"

    Public mUserID As Integer
    Public mUserPIN As Integer
    Public mUserAccessLevel As Integer
    Public mUserFName As String
    Public mUserLName As String
    Public mRestKeyFlag As Boolean
    Public mSingleKeyAccFlag As Boolean
    Public mCardAccessFlag As Boolean
    Public mBiometricAccessFlag As Boolean
    Public mBiometric_PC_AccessFlag As Boolean
    Public mEmerRelFlag As Boolean
    Public mOneTimeAccFlag As Boolean
    Public mBiometricModFlag As Boolean
    Public mReservedBitFlag As Boolean
    Public mUserDisabledFlag As Boolean
    Public mManualKeyPadDisableFlag As Boolean

    Public mMultiKeyCt As Integer  'byte  upper nibble byte offset 47

    ''' <summary>
    ''' Bit 0 holds mUserDisabledFlag, bit 1 holds mManualKeyPadDisableFlag and bits 2 to 5 hold
    ''' mMultiKeyCt, as set by PackLongData and read by UnpackLongData.
    ''' </summary>
    Public mPackedData As Long

#End Region
#Region "UserCard"

    ''' <summary>
    ''' Declared with nine slots, indices 0 to 8, but only 0 to 7 are read, written and copied.
    ''' </summary>
    Public mUserCardData(8) As Integer

#End Region
#Region "Dept and Dates"

    Public mDeptID As Integer
    Public mUserStartDate As Date
    Public mUserEndDate As Date

#End Region
#Region "Additinal Access and Checksums"

    Public mInstantKeyRel As Boolean

    Public mCRC As Integer
    Public mChkSum As Integer
    ''' <summary>
    ''' 256 bytes, of which FreezeDry fills bytes 0 to 55.
    ''' </summary>
    Public mDataByteArray(255) As Byte                 'Dehydration
    ''' <summary>
    ''' Rebuilt by Calc_CRC from bytes 0 to 51; Calc_ChkSum then appends bytes 0 to 53 to it.
    ''' </summary>
    Private mDataByteString As String       ' usage - Dehydration/Hydration
#End Region
#Region "SQL uses"
    Public mModType As KW_DB_Mgr.DBModType                 'ModSetting

    Public UserInfo As Object    'New system UID field to store simple users' record ID of user related to this Bio record

#End Region
#Region "ReHydration"

    ''' <summary>
    ''' Fills the fields from RawDataMsg.DKeyDataArray, whose indexes are one higher than the
    ''' matching mDataByteArray indexes in FreezeDry. For example, the user ID is read from 1 and 2
    ''' but written to 0 and 1. Two-byte values arrive high byte first.
    ''' </summary>
    Public Sub ReHydrate(ByVal RawDataMsg As KWMsg)
        Dim Ct As Integer

        'Possibly made keyfob/card data register a single integer which combines the first 3 bytes with first two as MSBs
        'RawDataMsg unpacks the card/fob data into 3 byes with the first 2 bytes being the high order bytes.

        '12/14/05 small mod to fix Registration
        mRestKeyFlag = False
        ' These flags and the multi-key count are cleared first because the bit tests below only
        ' ever set a flag to True, so a reused record would otherwise keep bits from an earlier
        ' message.
        mSingleKeyAccFlag = False
        mCardAccessFlag = False
        mBiometricAccessFlag = False
        mEmerRelFlag = False
        mOneTimeAccFlag = False
        mBiometricModFlag = False
        mInstantKeyRel = False
        mUserDisabledFlag = False
        mManualKeyPadDisableFlag = False
        mMultiKeyCt = 0
        ' For example, byte 1 = 3 and byte 2 = 232 give 256*3+232 = 1000.
        mUserID = 256 * CInt(RawDataMsg.DKeyDataArray(1)) + CInt(RawDataMsg.DKeyDataArray(2))
        mUserPIN = 256 * CInt(RawDataMsg.DKeyDataArray(3)) + CInt(RawDataMsg.DKeyDataArray(4))
        mUserAccessLevel = CInt(RawDataMsg.DKeyDataArray(5))
        mUserFName = RawDataMsg.GetString(6, 16)
        mUserLName = RawDataMsg.GetString(22, 16)
        'Begin with flag bit 1
        If RawDataMsg.DKeyDataArray(38) And &H1 Then mRestKeyFlag = True
        ' Byte 38 carries eight flags, from 0x01 for mRestKeyFlag through 0x80 for mInstantKeyRel.
        ' For example, 0x85 sets mRestKeyFlag, mCardAccessFlag and mInstantKeyRel.
        If RawDataMsg.DKeyDataArray(38) And &H2 Then mSingleKeyAccFlag = True
        If RawDataMsg.DKeyDataArray(38) And &H4 Then mCardAccessFlag = True
        If RawDataMsg.DKeyDataArray(38) And &H8 Then mBiometricAccessFlag = True
        If RawDataMsg.DKeyDataArray(38) And &H10 Then mEmerRelFlag = True
        If RawDataMsg.DKeyDataArray(38) And &H20 Then mOneTimeAccFlag = True
        If RawDataMsg.DKeyDataArray(38) And &H40 Then mBiometricModFlag = True
        If RawDataMsg.DKeyDataArray(38) And &H80 Then mInstantKeyRel = True
        For Ct = 0 To 7
            mUserCardData(Ct) = CInt(RawDataMsg.DKeyDataArray(39 + Ct))
        Next Ct
        ' Byte 48 holds the department in its low nibble, so IDs run 0 to 15, and three more flags
        ' in bits 0x10 to 0x40. For example, 0x25 gives department 5 and sets mUserDisabledFlag.
        mDeptID = CInt(RawDataMsg.DKeyDataArray(48) And &HF)
        If RawDataMsg.DKeyDataArray(48) And &H10 Then mBiometric_PC_AccessFlag = True
        If RawDataMsg.DKeyDataArray(48) And &H20 Then mUserDisabledFlag = True
        If RawDataMsg.DKeyDataArray(48) And &H40 Then mManualKeyPadDisableFlag = True

        PackLongData()

        ' The multi-key count is the upper nibble of byte 47, e.g. 0x30 gives 3.
        mMultiKeyCt = (RawDataMsg.DKeyDataArray(47) And &HF0) >> 4

        ExtractStartEndDates(RawDataMsg)

        ' Both values are the high byte times 256 plus the low byte; they are stored as received,
        ' not recomputed or compared here.
        mCRC = (256 * RawDataMsg.DKeyDataArray(53)) + RawDataMsg.DKeyDataArray(54)
        mChkSum = (256 * RawDataMsg.DKeyDataArray(USER_RECORD_SIZE)) + RawDataMsg.DKeyDataArray(56)

    End Sub
#End Region
#Region "DeHydration"

    ''' <summary>
    ''' Writes the fields into mDataByteArray: bytes 0 to 51 hold data, bytes 52 and 53 a CRC over 0
    ''' to 51, and bytes 54 and 55 a checksum over 0 to 53. The steps must keep this order, since
    ''' each check value covers the bytes written before it.
    ''' </summary>
    Public Sub FreezeDry()
        Dim Ct As Integer, TmpInt As Integer

        mDataByteArray(0) = gf_GetHighByte(mUserID)
        mDataByteArray(1) = gf_GetLowByte(mUserID)
        mDataByteArray(2) = gf_GetHighByte(mUserPIN)
        mDataByteArray(3) = gf_GetLowByte(mUserPIN)
        mDataByteArray(4) = gf_GetLowByte(mUserAccessLevel)

        ' trim any blanks so SetChar puts pad in dataArray
        mUserFName = mUserFName.TrimEnd

        ' Each name occupies 16 bytes, 5 to 20 for the first name and 21 to 36 for the last, with
        ' character positions counted from 1.
        For Ct = 0 To 15
            mDataByteArray(Ct + 5) = gf_GetChar(Ct + 1, (mUserFName))
        Next Ct

        mUserLName = mUserLName.TrimEnd
        For Ct = 0 To 15
            mDataByteArray(Ct + 21) = gf_GetChar(Ct + 1, mUserLName)
        Next Ct

        ' Builds the flag byte with the same bit values ReHydrate tests. For example,
        ' mRestKeyFlag, mCardAccessFlag and mInstantKeyRel give 0x01+0x04+0x80 = 0x85.
        TmpInt = 0

        If mRestKeyFlag Then TmpInt += &H1
        If mSingleKeyAccFlag Then TmpInt += &H2
        If mCardAccessFlag Then TmpInt += &H4
        If mBiometricAccessFlag Then TmpInt += &H8
        If mEmerRelFlag Then TmpInt += &H10
        If mOneTimeAccFlag Then TmpInt += &H20
        If mBiometricModFlag Then TmpInt += &H40
        If mInstantKeyRel Then TmpInt += &H80

        mDataByteArray(37) = gf_GetLowByte(TmpInt)

        ' Card bytes go to 38 to 45. Byte 46 carries the multi-key count in its upper nibble, so a
        ' count of 3 becomes 0x30, and counts above 15 lose their high bits through the 0xF mask.
        For Ct = 0 To 7
            mDataByteArray(Ct + 38) = gf_GetLowByte(mUserCardData(Ct))
        Next Ct
        mDataByteArray(46) = gf_GetLowByte(mMultiKeyCt And &HF) << 4

        TmpInt = 0

        ' Only the low nibble of the department survives, e.g. 18 becomes 2, leaving bits 0x10,
        ' 0x20 and 0x40 for the three extra flags.
        TmpInt = (CInt(gf_GetLowByte(mDeptID)) And &HF)   '12/22/05 strip off MSB to preserve multi key Nibble 
        If mBiometric_PC_AccessFlag Then TmpInt = TmpInt Or &H10
        If mUserDisabledFlag Then TmpInt = TmpInt Or &H20
        If mManualKeyPadDisableFlag Then TmpInt = TmpInt Or &H40

        mDataByteArray(47) = gf_GetLowByte(TmpInt)

        ' Must run before Calc_CRC, because the CRC covers bytes 48 to 51 where the dates go.
        InjectStartEndDates()

        ' The CRC covers bytes 0 to 51 and the checksum computed next covers 0 to 53, so the CRC
        ' bytes are themselves part of the checksum.
        mCRC = Calc_CRC()
        mDataByteArray(52) = gf_GetHighByte(mCRC)
        mDataByteArray(53) = gf_GetLowByte(mCRC)

        ' The checksum is the plain sum of 54 bytes, at most 54*255 = 13770, so it always fits in
        ' the two bytes 54 and 55.
        mChkSum = Calc_ChkSum()
        mDataByteArray(54) = gf_GetHighByte(mChkSum)
        mDataByteArray(USER_RECORD_SIZE) = gf_GetLowByte(mChkSum)

    End Sub

    ''' <summary>
    ''' Packs the two flags into bits 0 and 1 and mMultiKeyCt into bits 2 and up. For example,
    ''' disabled True, keypad False and count 3 give 1 Or (3 &lt;&lt; 2) = 13.
    ''' </summary>
    Public Sub PackLongData()
        Dim TempLong As Long

        TempLong = 0
        If mUserDisabledFlag Then TempLong = TempLong Or &H1
        If mManualKeyPadDisableFlag Then TempLong = TempLong Or &H2
        Dim tempINt As Long = mMultiKeyCt << 2
        TempLong = (TempLong Or tempINt)

        mPackedData = TempLong

    End Sub

    ''' <summary>
    ''' Reverses PackLongData: 13 gives disabled True, leaves the keypad flag untouched and gives
    ''' count (13 And &amp;H3C) &gt;&gt; 2 = 3. Flags are only ever set to True here, so a flag that
    ''' is already True stays True when its bit is clear.
    ''' </summary>
    Public Sub UnpackLongData()

        If mPackedData And &H1 Then mUserDisabledFlag = True
        If mPackedData And &H2 Then mManualKeyPadDisableFlag = True
        Dim tempINt As Long = mPackedData And &H3C
        tempINt = tempINt >> 2
        mMultiKeyCt = tempINt
    End Sub
    ''' <summary>
    ''' Sums bytes 0 to 53 and, as it goes, appends the same bytes as characters to mDataByteString,
    ''' which Calc_CRC has just reset when called from FreezeDry.
    ''' </summary>
    Private Function Calc_ChkSum() As Integer
        Dim ChkSmt As Integer
        Dim ct As Integer

        For ct = 0 To 53
            ChkSmt += mDataByteArray(ct)
            mDataByteString &= Chr(mDataByteArray(ct))
        Next ct

        Calc_ChkSum = ChkSmt
    End Function

    ''' <summary>
    ''' Computes a 16-bit CRC over bytes 0 to 51 with a 16-entry table, starting from &amp;HFFFF.
    ''' Each byte is fed in two 4-bit steps, low nibble first and then high nibble. Each step shifts
    ''' the running value right by four and XORs in the table entry selected by the nibble combined
    ''' with the running value.
    ''' </summary>
    Private Function Calc_CRC() As Integer
        'Declare and Init Array for CRC Algorithm.

        Dim RTest As Integer, RVal As Integer
        Dim CRCTemp As Integer
        Dim CRCTableArray(15) As Integer
        Dim MTest As Integer
        Dim CT As Integer

        CRCTableArray(0) = &H0
        CRCTableArray(1) = &HCC01
        CRCTableArray(2) = &HD801
        CRCTableArray(3) = &H1400
        CRCTableArray(4) = &HF001
        CRCTableArray(5) = &H3C00
        CRCTableArray(6) = &H2800
        CRCTableArray(7) = &HE401
        CRCTableArray(8) = &HA001
        CRCTableArray(9) = &H6C00
        CRCTableArray(10) = &H7800
        CRCTableArray(11) = &HB401
        CRCTableArray(12) = &H5000
        CRCTableArray(13) = &H9C01
        CRCTableArray(14) = &H8801
        CRCTableArray(15) = &H4400
        'Now Use Table
        ' First create Data String
        mDataByteString = ""
        For CT = 0 To 51
            mDataByteString &= Chr(mDataByteArray(CT))
        Next CT
        ' begin algorithmfor CRC
        CRCTemp = &HFFFF
        For CT = 1 To Len(mDataByteString)
            If CRCTemp < 0 Then
                RTest = (Not CRCTemp) Or &H1
                RTest = (Not ((RTest And &HFFF0) / 16)) And &HFFF
            Else
                ' Dividing the masked value by 16 and then masking with &HFFF is a right shift by
                ' four bits, e.g. &HFFFF gives &HFFF.
                RTest = ((CRCTemp And &HFFF0) / 16) And &HFFF
            End If

            MTest = (Asc(Mid(mDataByteString, CT, 1))) Xor (CRCTemp)
            RVal = CRCTableArray((MTest) And &HF)


            RVal = RVal Xor RTest
            If RVal < 0 Then
                RTest = (Not RVal) Or &H1
                RTest = (Not ((RTest And &HFFF0) / 16)) And &HFFF
            Else
                RTest = ((RVal And &HFFF0) / 16) And &HFFF
            End If

            MTest = ((Asc(Mid(mDataByteString, CT, 1)) And &HF0) / 16) And &HF
            MTest = MTest Xor RVal
            CRCTemp = CRCTableArray(MTest And &HF) Xor RTest
        Next CT
        Calc_CRC = CRCTemp

    End Function
    ''' <summary>
    ''' Packs each date into 16 bits, high byte first: year minus 2000 in bits 9 to 15, month in
    ''' bits 5 to 8 and day in bits 0 to 4. For example, year offset 24, month 3 and day 15 give
    ''' ((24 &lt;&lt; 4) Or 3) &lt;&lt; 5 Or 15 = 12399 = &amp;H306F, stored as &amp;H30 then
    ''' &amp;H6F. Years before 2000 are written as two zero bytes.
    ''' </summary>
    Private Sub InjectStartEndDates()
        Dim tempInt As Integer = 0

        If mUserStartDate.Year < 2000 Then
            'use all zeros;
            mDataByteArray(48) = 0
            mDataByteArray(49) = 0
        Else
            tempInt = CInt(mUserStartDate.Year - 2000)  'year before 2000 are not supported
            tempInt = tempInt << 4
            tempInt = (tempInt Or mUserStartDate.Month)
            tempInt = tempInt << 5
            tempInt = (tempInt Or mUserStartDate.Day)

            mDataByteArray(48) = gf_GetHighByte(tempInt)
            mDataByteArray(49) = gf_GetLowByte(tempInt)
        End If

        If mUserEndDate.Year < 2000 Then
            'Use All Zeros
            mDataByteArray(50) = 0
            mDataByteArray(51) = 0
        Else
            tempInt = 0
            tempInt = CInt(mUserEndDate.Year - 2000)  'year before 2000 are not supported
            tempInt = tempInt << 4
            tempInt = tempInt Or mUserEndDate.Month
            tempInt = tempInt << 5
            tempInt = tempInt Or mUserEndDate.Day

            mDataByteArray(50) = gf_GetHighByte(tempInt)
            mDataByteArray(51) = gf_GetLowByte(tempInt)
        End If

    End Sub
    ''' <summary>
    ''' Reverses the packing from message bytes 49 to 52. For &amp;H30 and &amp;H6F, the day is
    ''' &amp;H6F And &amp;H1F = 15, the month is (0 &lt;&lt; 3) Or 3 = 3, and the year is &amp;H30
    ''' &gt;&gt; 1 = 24, added to 2000. A zero day, as written for pre-2000 dates, yields 1/1/1900.
    ''' </summary>
    Private Sub ExtractStartEndDates(ByVal RawDataMsg As KWMsg)
        Dim tempYr, tempMt, tempDay As Integer

        Try

            tempMt = 0
            tempDay = 0
            tempYr = 0
            'start time check
            'first the day
            tempDay = (RawDataMsg.DKeyDataArray(50) And &H1F)
            'then the month high bytes
            tempMt = ((RawDataMsg.DKeyDataArray(49) And &H1) << 3)
            tempMt = tempMt Or ((RawDataMsg.DKeyDataArray(50) And &HE0) >> 5)
            'then the year
            tempYr = (RawDataMsg.DKeyDataArray(49) And &HFE) >> 1
            If tempDay = 0 Then
                mUserStartDate = DateTime.Parse("1/1/1900 00:00:00")
            Else
                mUserStartDate = New DateTime(CInt(tempYr + 2000), _
                                        tempMt, tempDay)
            End If


            'endtime check
            tempMt = 0
            tempDay = 0
            tempYr = 0
            ' extract end date 
            tempDay = (RawDataMsg.DKeyDataArray(52) And &H1F)
            tempMt = (RawDataMsg.DKeyDataArray(51) And &H1) << 3
            tempMt = tempMt Or ((RawDataMsg.DKeyDataArray(52) And &HE0) >> 5)
            tempYr = (RawDataMsg.DKeyDataArray(51) And &HFE) >> 1
            If tempDay = 0 Then
                mUserEndDate = DateTime.Parse("1/1/1900 00:00:00")
            Else
                mUserEndDate = New DateTime(CInt(tempYr + 2000), _
                       tempMt, tempDay)
            End If
        Catch ex As Exception
            'if any problem then load date with an earlier date
            mUserStartDate = DateTime.Parse("1/1/1900 00:00:00")
            mUserEndDate = DateTime.Parse("1/1/1900 00:00:00")
        End Try


    End Sub

#End Region
#Region "CopyRTN"

    ''' <summary>
    ''' Copies the user fields of another record one by one, with the card array copied element by
    ''' element so the two records do not share it. mCRC, mChkSum, mDataByteArray, mModType and
    ''' UserInfo are not copied.
    ''' </summary>
    Public Sub mClone(ByVal User As DB_User_Record)
        Dim Ct As Integer

        mUserID = User.mUserID
        mUserPIN = User.mUserPIN
        mUserAccessLevel = User.mUserAccessLevel
        mUserFName = User.mUserFName
        mUserLName = User.mUserLName
        mRestKeyFlag = User.mRestKeyFlag
        mSingleKeyAccFlag = User.mSingleKeyAccFlag
        mCardAccessFlag = User.mCardAccessFlag
        mBiometricAccessFlag = User.mBiometricAccessFlag
        mBiometric_PC_AccessFlag = User.mBiometric_PC_AccessFlag
        mEmerRelFlag = User.mEmerRelFlag
        mOneTimeAccFlag = User.mOneTimeAccFlag
        mBiometricModFlag = User.mBiometricModFlag
        mReservedBitFlag = User.mReservedBitFlag
        For Ct = 0 To 7
            mUserCardData(Ct) = User.mUserCardData(Ct)
        Next Ct
        mDeptID = User.mDeptID
        mUserStartDate = User.mUserStartDate
        mUserEndDate = User.mUserEndDate
        mInstantKeyRel = User.mInstantKeyRel
        mManualKeyPadDisableFlag = User.mManualKeyPadDisableFlag  '12/22/05
        mUserDisabledFlag = User.mUserDisabledFlag
        mPackedData = User.mPackedData
        mMultiKeyCt = User.mMultiKeyCt
    End Sub
#End Region

End Class
