' Keeps biometric templates (UserBios and UserBios_Mod) and user records (Users and Users_Mod) in
' an OLE DB database, either a Jet .mdb file or an SQL Server connection chosen by SQLServerFlag.
' The outer class builds a connection string in initKWBio or initKPBio and hands it to one private
' BioUserDB, which does every query and so must be initialised before any other call. A change
' made for one database is spread to the others by rebinding BioDB to each configured name in turn
' and writing into its _Mod tables. Rows there get ModType Update and the matching main rows get
' Sync. GetAllBioUserResetBioMOD later merges the _Mod rows into UserBios and clears the _Mod
' table.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Data.SqlClient.SqlConnection
Imports ADOX
Imports System.Web.Mail
Imports System.IO


''' <summary>
''' Public front end that holds the path, password and database names, and forwards each call to the
''' BioUserDB bound to the current connection string.
''' </summary>
Public Class Bio_DB_Mgr

    ''' <summary>
    ''' Owns one OleDbConnection and runs every read and write. Each public method opens the
    ''' connection through cnnOpen and most close it again before returning, so no state beyond
    ''' cnnString survives between calls.
    ''' </summary>
    Private Class BioUserDB

        ''' <summary>
        ''' Set by init, and replaced by SQLKPBioDBExist with the master connection string, which
        ''' stays in force until init runs again.
        ''' </summary>
        Dim cnnString As String
        ''' <summary>
        ''' Shared by all methods. OleDbDataAdapter.Fill and Update open and close it themselves
        ''' when it is closed, so adapter calls still work after ActionExeute has closed it.
        ''' </summary>
        Dim Biocnn As New OleDbConnection
        Dim ModTable As DataTable
        Sub init(ByVal iCNNString As String)
            cnnString = iCNNString
        End Sub
        ''' <summary>
        ''' Opens the connection only when it is not already open, so nested calls reuse it. Any
        ''' exception shows a message box and yields False, and callers then skip their work.
        ''' </summary>
        Private Function cnnOpen() As Boolean
            Dim Result As Boolean = False

            Try
                ' The connection string may only be assigned while the connection is closed, which
                ' is why it is set inside this test.
                If Biocnn.State <> ConnectionState.Open Then
                    Biocnn.ConnectionString = cnnString
                    Biocnn.Open()
                End If
                If Biocnn.State = ConnectionState.Open Then
                    Return True
                Else
                    Return False
                End If

            Catch ex As Exception
                MessageBox.Show("Error in OpenConnection: " + ex.Message)
                Return False
            End Try

        End Function
        ''' <summary>
        ''' Returns a CFP_Template array for one UID, or for every row ordered by UID and BioIndex
        ''' when allFlag is set. It returns Nothing if the connection cannot open, and False after
        ''' an exception, so callers must check the type.
        ''' </summary>
        Public Function GetBioTmplate(ByVal UID As Integer, ByVal iBioType As KW_DB_Mgr.KWDBType, ByVal allFlag As Boolean)
            Dim iInt As Integer = 0
            Dim isql As String
            Dim irowcount As Integer = 0
            Try
                If cnnOpen() Then
                    ' Only BioKWUsers reads UserBios; every other type reads UserBios_Mod.
                    If iBioType = KW_DB_Mgr.KWDBType.BioKWUsers Then
                        If Not allFlag Then
                            isql = "SELECT * FROM UserBios WHERE UID=" & UID
                        Else
                            isql = "SELECT * FROM UserBios ORDER BY UID, BioIndex"
                        End If
                    Else
                        If Not allFlag Then
                            isql = "SELECT * FROM UserBios_Mod WHERE UID=" & UID
                        Else
                            isql = "SELECT * FROM UserBios_Mod ORDER BY UID, BioIndex"
                        End If
                    End If
                    Dim ds As New DataSet
                    Dim dt As New DataTable
                    Dim aRow As DataRow
                    Dim da3 As New OleDbDataAdapter(isql, Biocnn)
                    da3.Fill(ds)
                    dt = ds.Tables(0)
                    irowcount = dt.Rows.Count
                    ' VB array bounds are inclusive, so three rows give aTmp(0..3): four slots,
                    ' the last left Nothing. StoreBioUserTmplate skips Nothing entries when this
                    ' array is passed back.
                    Dim aTmp(irowcount) As CFP_Template

                    If irowcount > 0 Then
                        For Each aRow In dt.Rows

                            aTmp(iInt) = New CFP_Template
                            ' Columns are read by position, matching the order NewBioDatabase
                            ' creates: UID, BioIndex, BioTemplate, KWSN.
                            aTmp(iInt).mUID = aRow(0)
                            aTmp(iInt).mTemplateIndexID = aRow(1)
                            aTmp(iInt).mUserFPTemplate = aRow(2)
                            aTmp(iInt).mKWSN = aRow(3)
                            iInt += 1
                        Next
                    End If


                    Biocnn.Close()
                    Return aTmp
                End If
            Catch ex As Exception
                MessageBox.Show("Error in OpenConnection: " + ex.Message)
                Return False
            End Try
        End Function
        ''' <summary>
        ''' Appends every non-Nothing element of the Tmplate array as a new row with ModType
        ''' FromSystem. Existing rows for the UID are not removed, so storing the same index twice
        ''' gives two rows.
        ''' </summary>
        Public Sub StoreBioUserTmplate(ByVal Uid As Integer, ByVal Tmplate As Object, ByVal BioType As KW_DB_Mgr.KWDBType)
            If cnnOpen() Then
                Dim aTemplate As CFP_Template
                Dim intCount As Integer
                Dim isql As String
                If BioType = KW_DB_Mgr.KWDBType.BioKWUsers Then
                    isql = "SELECT * FROM UserBios WHERE UID=" & Uid
                Else
                    isql = "SELECT * FROM UserBios_Mod WHERE UID=" & Uid
                End If
                ' The SELECT only gives the adapter a schema and a source table for
                ' OleDbCommandBuilder. The loaded rows are left unchanged and only the added rows
                ' are inserted by Update.
                Dim da = New OleDbDataAdapter(isql, Biocnn)
                Dim ds = New DataSet()
                da.Fill(ds, "Users")

                Dim dt As DataTable
                Dim nrow As DataRow
                Dim cb = New OleDbCommandBuilder(da)
                da.InsertCommand = cb.GetInsertCommand()

                ' Tmplate is late-bound, so it must be an array of CFP_Template or objects with
                ' the same members; UBound fails on anything else.
                For intCount = 0 To UBound(Tmplate)

                    aTemplate = Tmplate(intCount)
                    If Not aTemplate Is Nothing Then

                        dt = ds.Tables("Users")
                        nrow = dt.NewRow()
                        dt.Rows.Add(nrow)
                        nrow.Item("UID") = aTemplate.mUID
                        nrow.Item("BioIndex") = aTemplate.mTemplateIndexID
                        nrow.Item("BioTemplate") = aTemplate.mUserFPTemplate
                        nrow.Item("KWSN") = aTemplate.mKWSN
                        nrow.Item("ModType") = KW_DB_Mgr.DBModType.FromSystem
                        dt = Nothing
                    End If
                Next
                ' Writes only the rows added above, through the generated INSERT command.
                da.Update(ds, "Users")
                Biocnn.Close()
            End If

        End Sub
        ''' <summary>
        ''' Replaces all UserBios_Mod rows of a UID with the given templates marked Update, then
        ''' marks the matching UserBios rows Sync. GetAllBioUserResetBioMOD later deletes the Sync
        ''' rows from UserBios and copies the Mod rows in their place.
        ''' </summary>
        Public Sub StoreBioUserTmplateMOD(ByVal Uid As Integer, ByVal Tmplate As Object)
            If cnnOpen() Then

                Dim aTemplate As CFP_Template
                Dim intCount As Integer
                Dim isql As String

                ' Deleting first makes repeated calls for the same UID leave one set of rows
                ' rather than accumulating them. ActionExeute closes the connection, and the
                ' adapter below reopens it for its own calls.
                isql = "DELETE FROM UserBios_Mod WHERE UID=" & Uid
                ActionExeute(isql)

                ' After the delete this returns no rows and serves only to give the command
                ' builder the table schema.
                isql = "SELECT * FROM UserBios_Mod WHERE UID=" & Uid

                Dim da = New OleDbDataAdapter(isql, Biocnn)
                Dim ds = New DataSet()
                da.Fill(ds, "Users")

                Dim dt As DataTable
                Dim nrow As DataRow
                Dim cb = New OleDbCommandBuilder(da)
                da.InsertCommand = cb.GetInsertCommand()

                For intCount = 0 To UBound(Tmplate)

                    aTemplate = Tmplate(intCount)
                    If Not aTemplate Is Nothing Then

                        dt = ds.Tables("Users")
                        nrow = dt.NewRow()
                        dt.Rows.Add(nrow)
                        nrow.Item("UID") = aTemplate.mUID
                        nrow.Item("BioIndex") = aTemplate.mTemplateIndexID
                        nrow.Item("BioTemplate") = aTemplate.mUserFPTemplate
                        nrow.Item("KWSN") = aTemplate.mKWSN
                        nrow.Item("ModType") = KW_DB_Mgr.DBModType.Update
                        dt = Nothing
                    End If
                Next

                da.Update(ds, "Users")

                ' The Sync marks are keyed by each template's own mUID and BioIndex, not by the
                ' Uid argument. Each UPDATE goes through ActionExeute, which reopens and closes
                ' the connection every time.
                For intCount = 0 To UBound(Tmplate)

                    aTemplate = Tmplate(intCount)

                    If Not aTemplate Is Nothing Then
                        isql = "Update UserBios " & "SET ModType=" & KW_DB_Mgr.DBModType.Sync
                        isql = isql & " WHERE UID=" & aTemplate.mUID & " AND BioIndex=" & _
                        aTemplate.mTemplateIndexID
                        ActionExeute(isql)

                    End If
                Next

                Biocnn.Close()
            End If

        End Sub
        ''' <summary>
        ''' Bulk-appends a 1-based Collection of templates to UserBios with ModType FromSystem,
        ''' without DigitID.
        ''' </summary>
        Public Sub StoreKWBioUserCollection(ByVal iCol As Collection)
            If cnnOpen() Then

                Dim aTemplate As CFP_Template
                Dim intCount As Integer
                Dim isql As String

                ' The whole table is loaded just to obtain the schema; only the appended rows are
                ' written back.
                isql = "SELECT * FROM UserBios"

                Dim da = New OleDbDataAdapter(isql, Biocnn)
                Dim ds = New DataSet()
                da.Fill(ds, "Users")
                Dim dt As DataTable
                Dim nrow As DataRow
                Dim cb = New OleDbCommandBuilder(da)
                da.InsertCommand = cb.GetInsertCommand()

                For intCount = 1 To iCol.Count

                    aTemplate = iCol.Item(intCount)
                    If Not aTemplate Is Nothing Then

                        dt = ds.Tables("Users")
                        nrow = dt.NewRow()
                        dt.Rows.Add(nrow)
                        nrow.Item("UID") = aTemplate.mUID
                        nrow.Item("BioIndex") = aTemplate.mTemplateIndexID
                        nrow.Item("BioTemplate") = aTemplate.mUserFPTemplate
                        nrow.Item("KWSN") = aTemplate.mKWSN
                        nrow.Item("ModType") = KW_DB_Mgr.DBModType.FromSystem
                        dt = Nothing
                    End If
                Next

                da.Update(ds, "Users")
                Biocnn.Close()
            End If

        End Sub
        ''' <summary>
        ''' Same as StoreKWBioUserCollection but also writes mDigitID, so the target table needs a
        ''' DigitID column such as the one NewBioDatabase creates.
        ''' </summary>
        Public Sub StoreBioUserCollection(ByVal iCol As Collection)
            If cnnOpen() Then

                Dim aTemplate As CFP_Template
                Dim intCount As Integer
                Dim isql As String

                isql = "SELECT * FROM UserBios"

                Dim da = New OleDbDataAdapter(isql, Biocnn)
                Dim ds = New DataSet()
                da.Fill(ds, "Users")
                Dim dt As DataTable
                Dim nrow As DataRow
                Dim cb = New OleDbCommandBuilder(da)
                da.InsertCommand = cb.GetInsertCommand()

                For intCount = 1 To iCol.Count

                    aTemplate = iCol.Item(intCount)
                    If Not aTemplate Is Nothing Then

                        dt = ds.Tables("Users")
                        nrow = dt.NewRow()
                        dt.Rows.Add(nrow)
                        nrow.Item("UID") = aTemplate.mUID
                        nrow.Item("BioIndex") = aTemplate.mTemplateIndexID
                        nrow.Item("BioTemplate") = aTemplate.mUserFPTemplate
                        nrow.Item("KWSN") = aTemplate.mKWSN
                        nrow.Item("DigitID") = aTemplate.mDigitID
                        nrow.Item("ModType") = KW_DB_Mgr.DBModType.FromSystem
                        dt = Nothing
                    End If
                Next

                da.Update(ds, "Users")
                Biocnn.Close()
            End If

        End Sub
        ''' <summary>
        ''' Returns a DB_User_Record with UserID and trimmed first and last names, or Nothing when
        ''' no row matches or the connection cannot open. The cross-database loops use this to
        ''' decide whether a user exists elsewhere.
        ''' </summary>
        Public Function GetUserIDName(ByVal iUID As Integer)
            Dim sql = "SELECT UserID,UserFName,UserLName FROM Users WHERE UserID=" & iUID
            If cnnOpen() Then
                Dim cmd As New OleDbCommand(sql, Biocnn)
                Dim dr As OleDbDataReader
                Dim aUser As DB_User_Record

                dr = cmd.ExecuteReader()
                ' If several rows matched, the loop overwrites the same record and the last row
                ' wins.
                If dr.HasRows Then
                    aUser = New DB_User_Record
                    While dr.Read()
                        aUser.mUserID = dr.Item("UserID")
                        aUser.mUserFName = mTrim(dr.Item("UserFName"))
                        aUser.mUserLName = mTrim(dr.Item("UserLName"))
                    End While
                End If
                dr.Close()
                Biocnn.Close()
                Return aUser
            Else

            End If
        End Function

        ''' <summary>
        ''' Merges pending changes into UserBios and returns its full contents. Nothing is returned
        ''' if the connection cannot open.
        ''' </summary>
        Public Function GetAllBioUserResetBioMOD() As Collection
            If cnnOpen() Then
                Dim aCol As Collection
                Dim i As Integer
                Dim sql As String
                ' ALLUserCollection closes the connection on return, so each later step reopens it
                ' through its own cnnOpen or the adapter.
                Dim iCol = ALLUserCollection(KW_DB_Mgr.KWDBType.BioKWUsersMod)
                If iCol.Count > 0 Then
                    ' Old rows superseded by StoreBioUserTmplateMOD carry ModType Sync; they are
                    ' removed before their replacements are inserted. With an empty Mod table this
                    ' and the insert are skipped.
                    sql = "DELETE FROM UserBios WHERE ModType=" & KW_DB_Mgr.DBModType.Sync
                    ActionExeute(sql)
                    UpdateMainBioUserTable(iCol)
                End If
                ' The result is read after the merge, so it already includes the copied Mod rows.
                aCol = ALLUserCollection(KW_DB_Mgr.KWDBType.BioKWUsers)
                ' Clearing the Mod table last means a failure before this point leaves the pending
                ' rows in place for the next call.
                sql = "DELETE FROM UserBios_Mod"
                ActionExeute(sql)
                Return aCol

            Else

            End If
        End Function
        ''' <summary>
        ''' Inserts every Mod-table template into UserBios as FromSystem. It leaves the connection
        ''' open, and the next ALLUserCollection call reuses and closes it.
        ''' </summary>
        Private Sub UpdateMainBioUserTable(ByVal iColMod As Collection)
            Dim i As Integer
            If cnnOpen() Then
                Dim sql As String
                Dim nrow As DataRow
                ' The sort order has no effect on the insert; the query only supplies the schema.
                sql = "SELECT * FROM UserBios Order by KWSN, UID, BioIndex"
                Dim dt As DataTable
                Dim ds = New DataSet()
                Dim da As New OleDbDataAdapter(sql, Biocnn)
                da.Fill(ds, "BioUsers")
                Dim cb = New OleDbCommandBuilder(da)
                da.InsertCommand = cb.GetInsertCommand()
                dt = ds.Tables(0)
                For i = 1 To iColMod.Count
                    nrow = dt.NewRow
                    dt.Rows.Add(nrow)
                    nrow.Item("UID") = iColMod.Item(i).mUID
                    nrow.Item("BioIndex") = iColMod.Item(i).mTemplateIndexID
                    nrow.Item("BioTemplate") = iColMod.Item(i).mUserFPTemplate
                    nrow.Item("KWSN") = iColMod.Item(i).mKWSN
                    nrow.Item("ModType") = KW_DB_Mgr.DBModType.FromSystem
                Next
                da.Update(ds, "BioUsers")
            End If
        End Sub
        ''' <summary>
        ''' Reads UserBios or UserBios_Mod, depending on Biotype, into a 1-based Collection ordered
        ''' by KWSN, UID, BioIndex. The result is empty when the connection cannot open or the table
        ''' has no rows.
        ''' </summary>
        Public Function ALLUserCollection(ByVal Biotype As KW_DB_Mgr.KWDBType) As Collection
            Dim isql As String
            Dim iCol As New Collection
            Dim sql As String
            Dim aCFR As CFP_Template
            Dim dt As DataTable
            Dim iCount As Integer
            Dim aRow As DataRow
            Dim da As OleDbDataAdapter
            Dim ds As DataSet
            If cnnOpen() Then
                If Biotype = KW_DB_Mgr.KWDBType.BioKWUsers Then
                    isql = "SELECT * FROM UserBios Order by KWSN, UID, BioIndex"
                End If
                If Biotype = KW_DB_Mgr.KWDBType.BioKWUsersMod Then
                    isql = "SELECT * FROM UserBios_Mod Order by KWSN, UID, BioIndex"
                End If
                ds = New DataSet()
                da = New OleDbDataAdapter(isql, Biocnn)
                da.Fill(ds)
                dt = ds.Tables(0)
                iCount = dt.Rows.Count
                If iCount > 0 Then
                    For Each aRow In dt.Rows
                        aCFR = New CFP_Template

                        aCFR.mUID = aRow(0)
                        aCFR.mTemplateIndexID = aRow(1)
                        aCFR.mUserFPTemplate = aRow(2)
                        aCFR.mKWSN = aRow(3)
                        iCol.Add(aCFR)

                    Next
                End If
            End If
            ' Runs even when cnnOpen failed, so the connection is always closed on return.
            Biocnn.Close()
            Return iCol
        End Function
        ''' <summary>
        ''' Same as ALLUserCollection but also fills mDigitID from the fifth column, so the table
        ''' must have DigitID in that position.
        ''' </summary>
        Public Function ALLKPUserCollection(ByVal Biotype As KW_DB_Mgr.KWDBType) As Collection
            Dim isql As String
            Dim iCol As New Collection
            Dim sql As String
            Dim aCFR As CFP_Template
            Dim dt As DataTable
            Dim iCount As Integer
            Dim aRow As DataRow
            Dim da As OleDbDataAdapter
            Dim ds As DataSet
            If cnnOpen() Then
                If Biotype = KW_DB_Mgr.KWDBType.BioKWUsers Then
                    isql = "SELECT * FROM UserBios Order by KWSN, UID, BioIndex"
                End If
                If Biotype = KW_DB_Mgr.KWDBType.BioKWUsersMod Then
                    isql = "SELECT * FROM UserBios_Mod Order by KWSN, UID, BioIndex"
                End If
                ds = New DataSet()
                da = New OleDbDataAdapter(isql, Biocnn)
                da.Fill(ds)
                dt = ds.Tables(0)
                iCount = dt.Rows.Count
                If iCount > 0 Then
                    For Each aRow In dt.Rows
                        aCFR = New CFP_Template

                        aCFR.mUID = aRow(0)
                        aCFR.mTemplateIndexID = aRow(1)
                        aCFR.mUserFPTemplate = aRow(2)
                        aCFR.mKWSN = aRow(3)
                        aCFR.mDigitID = aRow(4)

                        iCol.Add(aCFR)

                    Next
                End If
            End If
            Biocnn.Close()
            Return iCol
        End Function

        ''' <summary>
        ''' Returns the DigitID of the row matching UID and BioIndex, or 0 when there is no match or
        ''' the connection cannot open, because an Integer function that returns nothing yields 0.
        ''' </summary>
        Public Function GetBioDigit(ByVal UID As Long, ByVal TmpID As Integer) As Integer
            Dim iSQL = "SELECT * FROM UserBios WHERE UID=" & UID & " AND BioIndex=" & _
            TmpID
            Dim iDigitID As Integer
            If cnnOpen() Then
                Dim cmd As New OleDbCommand(iSQL, Biocnn)
                Dim dr As OleDbDataReader

                dr = cmd.ExecuteReader()
                If dr.HasRows Then
                    While dr.Read()
                        ' If more than one row matches, the last one read wins.
                        iDigitID = dr.Item("DigitID")
                    End While
                End If
                dr.Close()
                Biocnn.Close()
                Return iDigitID
            Else

            End If


        End Function
        ''' <summary>
        ''' Runs one non-query statement and closes the connection afterwards. Callers that need it
        ''' open again rely on cnnOpen or on the adapter reopening it.
        ''' </summary>
        Public Sub ActionExeute(ByVal iSQL As String)
            Dim i As Integer
            Dim icmd As New OleDbCommand
            If cnnOpen() Then
                icmd.Connection = Biocnn
                icmd.CommandText = iSQL
                i = icmd.ExecuteNonQuery()
                Biocnn.Close()
            End If
        End Sub
        Public Sub ProcessUserBioResult()
            Dim UserMod = New Collection
            Dim KWUser = New Collection
            Dim BioMod = New Collection
            Dim i As Integer
            Dim furthersql As String
            Dim iCount As Integer
        End Sub
        ''' <summary>
        ''' Upserts one user: the row with the same UserID is updated, or a new one is added. Users
        ''' gets ModType FromSystem, and any other type writes to Users_Mod with ModType Update.
        ''' </summary>
        Public Sub StoreUser(ByVal UR As DB_User_Record, ByVal itype As KW_DB_Mgr.KWDBType)
            Try
                If cnnOpen() Then
                    Dim isql As String
                    ' Only KWDBType.Users targets the main table; every other value targets
                    ' Users_Mod.
                    If itype = KW_DB_Mgr.KWDBType.Users Then
                        isql = "SELECT * FROM Users WHERE UserID=" & UR.mUserID
                    Else
                        isql = "SELECT * FROM Users_Mod WHERE UserID = " & UR.mUserID
                    End If

                    Dim da = New OleDbDataAdapter(isql, Biocnn)
                    Dim ds = New DataSet()
                    da.Fill(ds, "Users")

                    Dim cb = New OleDbCommandBuilder(da)
                    da.InsertCommand = cb.GetInsertCommand
                    da.UpdateCommand = cb.GetUpdateCommand
                    Dim dt As DataTable = ds.Tables("Users")
                    Dim nrow As DataRow
                    ' With no existing row a new one goes through the InsertCommand; otherwise the
                    ' first row is changed in place and saved through the UpdateCommand.
                    If dt.Rows.Count = 0 Then
                        nrow = dt.NewRow
                        dt.Rows.Add(nrow)
                    Else
                        nrow = dt.Rows(0)
                    End If
                    nrow.Item("UserID") = UR.mUserID
                    nrow.Item("UserFName") = UR.mUserFName
                    ' An empty last name is stored as a single space rather than an empty string.
                    If UR.mUserLName <> "" Then
                        nrow.Item("UserLName") = UR.mUserLName
                    Else
                        nrow.Item("UserLName") = " "
                    End If
                    nrow.Item("UserPIN") = UR.mUserPIN
                    nrow.Item("UserAccessLevel") = UR.mUserAccessLevel
                    nrow.Item("RestKeyFlag") = UR.mRestKeyFlag
                    nrow.Item("SingleKeyAccFlag") = UR.mSingleKeyAccFlag
                    nrow.Item("CardAccessFlag") = UR.mCardAccessFlag
                    nrow.Item("BiometricAccessFlag") = UR.mBiometricAccessFlag
                    nrow.Item("EmerRelFlag") = UR.mEmerRelFlag
                    nrow.Item("OneTimeAccFlag") = UR.mOneTimeAccFlag
                    nrow.Item("InstantRelFlag") = UR.mInstantKeyRel
                    nrow.Item("BiometricModFlag") = UR.mBiometricModFlag
                    nrow.Item("ReservedBitFlag") = UR.mReservedBitFlag
                    nrow.Item("UserCardData1") = UR.mUserCardData(0)
                    nrow.Item("UserCardData2") = UR.mUserCardData(1)
                    nrow.Item("UserCardData3") = UR.mUserCardData(2)
                    nrow.Item("UserCardData4") = UR.mUserCardData(3)
                    nrow.Item("UserCardData5") = UR.mUserCardData(4)
                    nrow.Item("UserCardData6") = UR.mUserCardData(5)
                    nrow.Item("UserCardData7") = UR.mUserCardData(6)
                    nrow.Item("UserCardData8") = UR.mUserCardData(7)
                    nrow.Item("UserCardData9") = UR.mUserCardData(8)
                    nrow.Item("StartDate") = UR.mUserStartDate
                    nrow.Item("EndDate") = UR.mUserEndDate
                    nrow.Item("DeptID") = UR.mDeptID
                    nrow.Item("UserCRC") = UR.mCRC
                    nrow.Item("UserChkSum") = UR.mChkSum
                    If itype = KW_DB_Mgr.KWDBType.Users Then
                        nrow.Item("ModType") = KW_DB_Mgr.DBModType.FromSystem

                    Else
                        nrow.Item("ModType") = KW_DB_Mgr.DBModType.Update
                    End If
                    nrow.Item("BioPCAccessFlag") = UR.mBiometric_PC_AccessFlag
                    ' PackLongData must run before mPackedData is read, because it fills that
                    ' field for the Reserved2 column.
                    UR.PackLongData()
                    nrow.Item("Reserved2") = UR.mPackedData
                    dt = Nothing
                    da.Update(ds, "Users")
                    ' A Users_Mod write also marks the main Users row Sync, the same pairing
                    ' StoreBioUserTmplateMOD uses for templates. ActionExeute closes the
                    ' connection in that branch.
                    If itype = KW_DB_Mgr.KWDBType.Users_Mod Then
                        isql = "Update Users SET ModType=" & KW_DB_Mgr.DBModType.Sync
                        isql = isql & " WHERE UserID=" & UR.mUserID
                        ActionExeute(isql)
                    Else
                        Biocnn.Close()
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try

        End Sub


        ''' <summary>
        ''' Reports whether the named database is listed in Sysdatabases on the server. A failed
        ''' connection yields False, the Boolean default.
        ''' </summary>
        Public Function SQLKPBioDBExist() As Boolean
            ' This replaces the stored connection string, so later calls on this instance use the
            ' master database until init runs again.
            cnnString = GetSQLParameters("Master")
            Dim isql As String = "SELECT * FROM Sysdatabases WHERE Name='Velvevel'"
            Dim cmd As New OleDbCommand()
            Dim iInt As String
            If cnnOpen() Then
                cmd.Connection = Biocnn
                cmd.CommandText = isql
                ' ExecuteScalar returns Nothing when no row matches, and concatenating with an
                ' empty string turns that into "", which the test below reads as not found.
                iInt = cmd.ExecuteScalar & ""
                Biocnn.Close()
                If iInt = "" Then
                    Return False
                Else
                    Return True
                End If
            Else


            End If
        End Function
    End Class
    ''' <summary>
    ''' BioDB is the single worker every public method delegates to. BioKWDbName is changed by the
    ''' cross-database loops, because they call initKWBio for each target.
    ''' </summary>
    Private BioDB As BioUserDB, BioDBpath, BioPW, BioKWDbName, BioKPDBName As String
    Dim BioRootCnnString, BioKWCNNString As String

    ''' <summary>
    ''' File name of the biometric database that initKPBio creates or opens in file mode.
    ''' </summary>
    Private Const KPBioDBName As String = "KPBioUsers.mdb"
    Private Const KPBioDBPW As String = "YOUR_DB_PASSWORD"

    ''' <summary>
    ''' Binds BioDB to one database by name. The path and password are kept for later rebinding. In
    ''' SQL mode the server parameters load first, because GetConnectionString returns
    ''' BioKWCNNString then.
    ''' </summary>
    Public Sub initKWBio(ByVal iPath As String, ByVal iName As String, ByVal iPw As String)
        BioDB = New BioUserDB
        BioDBpath = iPath
        BioPW = iPw
        BioKWDbName = iName
        If SQLServerFlag Then
            LoadSQLParaters(BioKWDbName)
        End If
        Dim iCNNString = GetConnectionString(iName)
        BioDB.init(iCNNString)
    End Sub
    ''' <summary>
    ''' Reads configuration for the named database and builds two connection strings: BioKWCNNString
    ''' for that database and BioRootCnnString for the database used by initKPBio.
    ''' </summary>
    Private Sub LoadSQLParaters(ByVal BioKWDbName)
        Dim aKP_ConfigMgr As New KeyPro_ConfigMgr
        With aKP_ConfigMgr
            .Init()
            .LoadKW_Config_Params(BioKWDbName)
            ' With Windows authentication the string comes from GetSQLParameters; otherwise the
            ' stored connection string from configuration is used as given.
            If WindowAuthenticateFlag Then
                BioKWCNNString = GetSQLParameters(BioKWDbName)
            Else
                BioKWCNNString = .KW_Info.mSQLConnection
            End If
            BioRootCnnString = GetCreateRootSQLParameters(.KeyPro_Info.mSQLServerName, .KW_Info.mSQLKW_ID, .KW_Info.mSQLKW_PW, "Velvevel")
        End With
        aKP_ConfigMgr = Nothing
    End Sub
    ''' <summary>
    ''' Rebinds the existing BioDB to another name without changing the stored path, password or SQL
    ''' parameters.
    ''' </summary>
    Private Sub initKWBio(ByVal iName As String)
        Dim iCNNString = GetConnectionString(iName)
        BioDB.init(iCNNString)
    End Sub
    ''' <summary>
    ''' Binds BioDB to the biometric database. In file mode the .mdb is created on first use; in SQL
    ''' mode the root connection string from LoadSQLParaters is used.
    ''' </summary>
    Public Sub initKPBio(ByVal iDBPath As String, ByVal iDBName As String)
        BioDB = New BioUserDB
        Dim iKPCNNString As String, aPath As String
        ' Mid with the string length as start takes the last character, so a path of Data becomes
        ' Data\ before the file name is appended.
        Dim iSlash As String = Mid(iDBPath, Len(iDBPath))
        If iSlash <> "\" Then
            iDBPath = iDBPath & "\"
        End If
        If Not SQLServerFlag Then
            aPath = iDBPath & KPBioDBName
            iKPCNNString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" + aPath & ";Mode=ReadWrite;Jet OLEDB:Database Password=" & KPBioDBPW
            Dim test As String
            ' Dir returns an empty string when the file does not exist, which triggers creating
            ' it.
            test = Dir(aPath)
            If test = "" Then
                NewBioDatabase(iKPCNNString)
            End If
        Else
            LoadSQLParaters(iDBName)
            iKPCNNString = BioRootCnnString
        End If
        ' BioDB is new, so it starts with a closed connection and no leftover connection string.
        BioDB.init(iKPCNNString)

    End Sub
    ''' <summary>
    ''' Creates the database file and two tables, UserBios and UserBios_Mod, with the same columns.
    ''' The readers depend on this column order, because they index rows by position: 0 UID, 1
    ''' BioIndex, 2 BioTemplate, 3 KWSN, 4 DigitID.
    ''' </summary>
    Private Sub NewBioDatabase(ByVal iCNNS As String)
        Dim UserTable As ADOX.Table
        Dim UserModTable As ADOX.Table
        Dim test As String
        Dim cat As ADOX.Catalog

        cat = New ADOX.Catalog
        UserTable = New ADOX.Table
        UserModTable = New ADOX.Table

        ' Catalog.Create makes the file described by the connection string, including its
        ' password, and opens the catalog on it.
        cat.Create(iCNNS)
        ' create Table
        ' append fields

        With UserTable
            .Name = "UserBios"
            .ParentCatalog = cat
            .Columns.Append("UID", ADOX.DataTypeEnum.adInteger)
            .Columns.Append("BioIndex", ADOX.DataTypeEnum.adSmallInt)
            .Columns.Append("BioTemplate", ADOX.DataTypeEnum.adLongVarBinary)
            .Columns.Append("KWSN", ADOX.DataTypeEnum.adInteger)
            .Columns.Append("DigitID", ADOX.DataTypeEnum.adSmallInt)
            .Columns.Append("ModType", ADOX.DataTypeEnum.adSmallInt)
        End With

        cat.Tables.Append(UserTable)

        With UserModTable
            .Name = "UserBios_Mod"
            .ParentCatalog = cat
            .Columns.Append("UID", ADOX.DataTypeEnum.adInteger)
            .Columns.Append("BioIndex", ADOX.DataTypeEnum.adSmallInt)
            .Columns.Append("BioTemplate", ADOX.DataTypeEnum.adLongVarBinary)
            .Columns.Append("KWSN", ADOX.DataTypeEnum.adInteger)
            .Columns.Append("DigitID", ADOX.DataTypeEnum.adSmallInt)
            .Columns.Append("ModType", ADOX.DataTypeEnum.adSmallInt)
        End With


        cat.Tables.Append(UserModTable)
        cat.Tables.Refresh()
        UserTable = Nothing
        UserModTable = Nothing
        cat.ActiveConnection = Nothing
        cat = Nothing
    End Sub
    ''' <summary>
    ''' File mode gives a Jet OLE DB string from the stored path, the given name and the stored
    ''' password. SQL mode ignores strDbName and returns BioKWCNNString, which LoadSQLParaters must
    ''' have set.
    ''' </summary>
    Private Function GetConnectionString(ByVal strDbName As String) As String
        If Not SQLServerFlag Then
            Return "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" + BioDBpath & strDbName & ";Mode=ReadWrite;Jet OLEDB:Database Password=" & BioPW
        Else
            Return BioKWCNNString
        End If
    End Function

    ''' <summary>
    ''' Passes the mixed return of GetBioTmplate through unchanged: an array, False, or Nothing.
    ''' </summary>
    Public Function GetUserBioTmplate(ByVal UID As Integer, ByVal ibioType As KW_DB_Mgr.KWDBType, ByVal iflag As Boolean)
        Dim aRes = BioDB.GetBioTmplate(UID, ibioType, iflag)
        Return aRes
    End Function
    Public Function GetUserALLBioTmplateCollection(ByVal iType As KW_DB_Mgr.KWDBType) As Collection
        Dim iCol = BioDB.ALLUserCollection(iType)
        Return iCol

    End Function
    ''' <summary>
    ''' Merges the Mod table into UserBios and clears it; the result reflects the table after the
    ''' merge.
    ''' </summary>
    Public Function GetUserALLBioTmplateCollectionReset() As Collection
        Dim iCol = BioDB.GetAllBioUserResetBioMOD()
        Return iCol

    End Function
    Public Function GetKPUserALLBioTmplateCollection(ByVal iType As KW_DB_Mgr.KWDBType) As Collection
        Dim iCol = BioDB.ALLKPUserCollection(iType)
        Return iCol

    End Function
    ''' <summary>
    ''' Appends the templates to the current database's UserBios. With iFlag set it also copies them
    ''' into UserBios_Mod of every other configured database where the same UserID has the same
    ''' first and last name.
    ''' </summary>
    Public Sub StoreBioTmplate(ByVal UID As Integer, ByVal Tmplate As Object, ByVal iFlag As Boolean)
        BioDB.StoreBioUserTmplate(UID, Tmplate, KW_DB_Mgr.KWDBType.BioKWUsers)
        If iFlag Then


            Dim aUser As DB_User_Record = BioDB.GetUserIDName(UID)
            Dim iKWName, SvrKWname As String
            ' In file mode each listed name gets .mdb appended before it is compared and opened.
            Dim mDBList = GetDBNameArray()
            Dim i As Integer
            ' The current name is captured before the loop, because initKWBio overwrites
            ' BioKWDbName on each pass. After the loop, BioDB and BioKWDbName stay bound to the
            ' last database visited.
            SvrKWname = BioKWDbName
            For i = 0 To UBound(mDBList)
                If SQLServerFlag Then
                    iKWName = mDBList(i)
                Else
                    iKWName = mDBList(i) & ".mdb"
                End If
                ' The comparison ignores case, so the current database is skipped even when its
                ' name is stored with different casing.
                If UCase(iKWName) <> UCase(SvrKWname) Then

                    initKWBio(BioDBpath, iKWName, BioPW)
                    Dim aUser2 As DB_User_Record = BioDB.GetUserIDName(UID)
                    If Not aUser2 Is Nothing Then
                        ' Both names come from GetUserIDName, so both are already trimmed and
                        ' compare directly.
                        If aUser2.mUserID = aUser.mUserID And _
                        aUser2.mUserFName = aUser.mUserFName And _
                        aUser2.mUserLName = aUser.mUserLName Then
                            BioDB.StoreBioUserTmplateMOD(UID, Tmplate)
                        End If
                    End If
                End If

            Next
        End If
    End Sub
    Public Sub StoreBioTmplateMOD(ByVal UID As Integer, ByVal Tmplate As Object)
        BioDB.StoreBioUserTmplateMOD(UID, Tmplate)
    End Sub
    ''' <summary>
    ''' Saves the user to the current database's Users table. With iFlag set it also writes the
    ''' record into Users_Mod of every other configured database holding the same UserID and names,
    ''' and that marks the main row there Sync.
    ''' </summary>
    Public Sub StoreMultiUser(ByVal iUserP As DB_User_Record, ByVal iFlag As Boolean)
        Dim iKWName, SvrKWname As String
        Dim mDBList As Object
        Dim i, iUID As Integer
        BioDB.StoreUser(iUserP, KW_DB_Mgr.KWDBType.Users)
        If iFlag Then
            iUID = iUserP.mUserID
            Dim aUser As DB_User_Record = iUserP
            mDBList = GetDBNameArray()
            SvrKWname = BioKWDbName
            For i = 0 To UBound(mDBList)
                If SQLServerFlag Then
                    iKWName = mDBList(i)
                Else
                    iKWName = mDBList(i) & ".mdb"
                End If
                If UCase(iKWName) <> UCase(SvrKWname) Then
                    ' Rebinding replaces BioDB with a new instance, so later calls in this loop
                    ' and after it use the database just opened.
                    initKWBio(BioDBpath, iKWName, BioPW)
                    Dim aUser2 As DB_User_Record = BioDB.GetUserIDName(iUID)

                    If Not aUser2 Is Nothing Then
                        ' The stored names come back trimmed from GetUserIDName, so the given
                        ' record's names are trimmed before comparing.
                        If aUser2.mUserID = aUser.mUserID And _
                        aUser2.mUserFName = mTrim(aUser.mUserFName) And aUser2.mUserLName = mTrim(aUser.mUserLName) Then
                            BioDB.StoreUser(aUser, KW_DB_Mgr.KWDBType.Users_Mod)
                        End If
                    End If
                End If

            Next
        End If

    End Sub
    Public Sub ProcessBioSyncReulst(ByVal iColResult)

    End Sub
    Public Sub StoreKWBioUserCollection(ByVal ColTmp As Collection)
        BioDB.StoreKWBioUserCollection(ColTmp)

    End Sub

    Public Sub StoreKPBioTmplate(ByVal ColTmp As Collection)
        BioDB.StoreBioUserCollection(ColTmp)

    End Sub
    ''' <summary>
    ''' Deletes all templates of one UID; any type other than BioKWUsers targets UserBios_Mod.
    ''' </summary>
    Public Sub DeleteTmplate(ByVal iUID As Integer, ByVal iType As KW_DB_Mgr.KWDBType)
        Dim iSQL As String
        If iType = KW_DB_Mgr.KWDBType.BioKWUsers Then
            iSQL = "DELETE From UserBios WHERE UID=" & iUID
        Else
            iSQL = "DELETE From UserBios_Mod WHERE UID=" & iUID
        End If
        BioDB.ActionExeute(iSQL)

    End Sub
    ''' <summary>
    ''' Empties the whole table selected by type, with the same table rule as DeleteTmplate.
    ''' </summary>
    Public Sub DeleteAllTmplate(ByVal iType As KW_DB_Mgr.KWDBType)
        Dim iSQL As String
        If iType = KW_DB_Mgr.KWDBType.BioKWUsers Then
            iSQL = "DELETE From UserBios "
        Else
            iSQL = "DELETE From UserBios_Mod "
        End If
        BioDB.ActionExeute(iSQL)

    End Sub

    ''' <summary>
    ''' Returns 0 when no template matches the UID and index.
    ''' </summary>
    Public Function GetKPBioUserDigitID(ByVal iUID As Long, ByVal iTemplateID As Integer) As Integer
        Return BioDB.GetBioDigit(iUID, iTemplateID)
    End Function
    ''' <summary>
    ''' Copies the configured database names into a 0-based string array of mTotalKWCount entries.
    ''' </summary>
    Private Function GetDBNameArray()

        Dim i As Integer
        Dim aKP_ConfigMgr As New KeyPro_ConfigMgr
        With aKP_ConfigMgr
            .LoadKeyPro_Prarams()
            .Build_KW_List()
            ' With a count of zero the bound is -1, which gives an empty array; UBound is then -1
            ' and the callers' loops run no passes.
            Dim mDBList(.mTotalKWCount - 1) As String
            For i = 0 To .mTotalKWCount - 1
                mDBList(i) = .mKW_List(i)
            Next
            Return mDBList
        End With
    End Function

End Class
