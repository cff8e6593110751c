' Helpers for the KW_DB_Mgr partial class that set ModType flags on main table rows, run ad hoc
' SQL over the shared OleDb connection, read and delete note text kept in the static variables
' table, stage a rest node deletion, build keyed Collections for lists, and route sync list builds
' by table type. Most methods rely on cnnOpen, cnn and LoadTable from elsewhere in the class.
' Failures are written to oLogger with a numbered DBErr code instead of being rethrown, so callers
' of the functions get Nothing back after an error.
Option Strict Off
Option Explicit On

Imports ADODB
Imports System.web.mail
Imports System.Data.OleDb
Imports System.Data.Common

Partial Public Class KW_DB_Mgr

    ''' <summary>
    ''' Each table keys its rows by a different column (UserID, KeyNo, GrpNo, TZNo, UID), so IDNo
    ''' must be that table's own identifier. Only the one matching row is flagged as
    ''' MainDataChanged, which the blends leave out while its _Mod row is pending.
    ''' </summary>
    Private Sub MarkMainAsChanged(ByVal Index As KWDBType, ByVal IDNo As Integer)
        ' If Index is none of the five handled types, SQL stays Nothing and ActionExcute gets no
        ' command text, so ExecuteNonQuery throws and the failure is only logged as DBErr31.
        Dim SQL As String
        Select Case Index
            Case KWDBType.Users
                SQL = "Update Users SET ModType=" & DBModType.MainDataChanged
                SQL = SQL & " WHERE UserID=" & IDNo
            Case KWDBType.Keys
                SQL = "Update Keys SET ModType=" & DBModType.MainDataChanged
                SQL = SQL & " WHERE KeyNo=" & IDNo
            Case KWDBType.Groups
                SQL = "Update Groups SET ModType=" & DBModType.MainDataChanged
                SQL = SQL & " WHERE GrpNo=" & IDNo
            Case KWDBType.TZs
                SQL = "Update TimeZones SET ModType=" & DBModType.MainDataChanged
                SQL = SQL & " WHERE TZNo=" & IDNo
            Case KWDBType.RestNodes
                SQL = "Update RestNodes SET ModType=" & DBModType.MainDataChanged
                SQL = SQL & " WHERE UID=" & IDNo
        End Select

        Call ActionExcute(SQL)
    End Sub
    ''' <summary>
    ''' iFilter is a raw SQL condition without the WHERE keyword, for example "KeyNo=5", which gives
    ''' "Update Keys SET ModType=&lt;UnChanged&gt; WHERE KeyNo=5". An empty filter resets ModType on
    ''' every row of the chosen table.
    ''' </summary>
    Private Sub MarkMainAsUnChanged(ByVal Index As KWDBType, ByVal iFilter As String)
        Dim SQL As String
        If iFilter <> "" Then iFilter = " WHERE " & iFilter
        Select Case Index
            Case KWDBType.Users
                SQL = "Update Users SET ModType=" & DBModType.UnChanged & iFilter
            Case KWDBType.Keys
                SQL = "Update Keys SET ModType=" & DBModType.UnChanged & iFilter
            Case KWDBType.Groups
                SQL = "Update Groups SET ModType=" & DBModType.UnChanged & iFilter
            Case KWDBType.TZs
                SQL = "Update TimeZones SET ModType=" & DBModType.UnChanged & iFilter
            Case KWDBType.RestNodes
                SQL = "Update RestNodes SET ModType=" & DBModType.UnChanged & iFilter
        End Select
        Call ActionExcute(SQL)
    End Sub

    ''' <summary>
    ''' Runs a statement on the shared connection. When cnnOpen returns False nothing runs and
    ''' nothing is logged, and the affected row count never reaches the caller, so callers cannot
    ''' tell whether any row changed.
    ''' </summary>
    Private Sub ActionExcute(ByVal iSQL As String)
        Dim cmd As New OleDbCommand
        Dim iCount As Integer

        Try
            If cnnOpen() = True Then
                cmd.Connection = cnn
                cmd.CommandText = iSQL
                iCount = cmd.ExecuteNonQuery 'returns number of updates rows
            End If
        Catch ex As Exception
            ' Err.Number and Err.Description are filled from the caught exception by the Visual
            ' Basic runtime, so they describe ex.
            oLogger.AddLogEntry("DBErr31: " & CStr(Err.Number) & ">" & Err.Description)
        End Try
    End Sub
    ''' <summary>
    ''' With vbSunday as the first day, the result runs from 1 for Sunday to 7 for Saturday, so a
    ''' Wednesday gives 4.
    ''' </summary>
    Private Function ConvertDOW(ByVal iDate As DateTime) As Integer
        ConvertDOW = Weekday(iDate, vbSunday)
    End Function
    ''' <summary>
    ''' Maps an event code to 1 when it is in the fixed set below and to 0 otherwise. For example,
    ''' 128 gives 1 and 130 gives 0.
    ''' </summary>
    Private Function GetEventType(ByVal iEvent As Integer) As Integer
        If iEvent = 129 Or iEvent = 128 Or iEvent = 19 Or iEvent = 28 _
            Or iEvent = 27 Or iEvent = 24 Or iEvent = 23 _
            Or iEvent = 58 Or iEvent = 59 Or iEvent = 54 Or iEvent = 55 Or iEvent = 57 Or iEvent = 52 _
            Or iEvent = 112 Or iEvent = 114 Or iEvent = 118 Or iEvent = 117 _
            Or iEvent = 113 Or iEvent = 115 _
            Or iEvent = 97 Or iEvent = 29 _
            Or iEvent = 119 Or iEvent = 116 Then
            Return 1
        Else
            Return 0
        End If
    End Function

#Region "    Note Functions"
    ''' <summary>
    ''' process key vault info to obtain note 5 information
    ''' </summary>
    ''' <param name="iTP">the key vault info record</param>
    ''' <returns>text of notes</returns>
    ''' <remarks></remarks>
    Private Function ProcessNoteInfo(ByVal iTP) As Object
        ' iTP is late bound (Option Strict Off), so each element must expose mNoteID and the note
        ' fields at run time. The same array comes back with the note fields filled in. If
        ' anything throws, the function returns Nothing rather than a partly filled array.
        Dim i As Integer
        Dim iNoteInfo As Object
        Try
            'reads each text element,if note 5, then get notes stored else skip
            For i = 0 To UBound(iTP)
                If iTP(i) IsNot Nothing Then
                    If iTP(i).mNoteID <> 0 Then
                        'if note5 is on
                        iNoteInfo = GetNoteInfo(iTP(i).mNoteID)
                        ' GetNoteInfo returns four strings, in order the row's columns 2 to 5:
                        ' Note1, Note2, Comment and WorkOrderNum.
                        iTP(i).mNote1 = iNoteInfo(0)
                        iTP(i).mNote2 = iNoteInfo(1)
                        iTP(i).mComment = iNoteInfo(2)
                        iTP(i).mWorkOrderNum = iNoteInfo(3)
                        ' Only records with a nonzero note ID are marked as enabled. The others
                        ' keep whatever flag they already had.
                        iTP(i).mNoteEnabled = True
                    End If
                End If
            Next i
            ProcessNoteInfo = iTP
        Catch ex As Exception
            oLogger.AddLogEntry("DBErr32: " & CStr(Err.Number) & ">" & Err.Description)
        End Try
    End Function

    ''' <summary>
    ''' Deletes the static rows tagged UnresolvedKWNote for each nonzero note ID. There is no Try
    ''' here, so a failure in DeleteTableData goes back to the caller.
    ''' </summary>
    Private Sub ProcessDeleteNoteID(ByVal iTP)
        Dim i As Integer
        Dim iSQL As String
        For i = 0 To UBound(iTP)
            If iTP(i) IsNot Nothing Then
                If iTP(i).mNoteID <> 0 Then
                    ' Removes the note rows for this note ID once GetNoteInfo has read them.
                    iSQL = "N5=" & iTP(i).mNoteID & " AND StaticVarID=" & DB_StaticVar.StaticVarTypes.UnresolvedKWNote
                    DeleteTableData(KWDBType.StaticDB, iSQL)
                End If
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Looks up static rows tagged KWNote for the note ID. When several rows match, the last one
    ''' read wins. When none match, all four entries stay Nothing.
    ''' </summary>
    Private Function GetNoteInfo(ByVal iNoteID As Long)
        Dim mRec As DataRow
        Dim iSQL As String
        Dim iNotes(3) As String
        iSQL = " N5=" & iNoteID & " AND StaticVarID=" & DB_StaticVar.StaticVarTypes.KWNote
        Dim mkwTable As DataTable = Me.LoadTable(KWDBType.StaticDB, iSQL)

        For Each mRec In (mkwTable.Rows)
            ' Appending "" turns a Nothing result into an empty string. CStr on a DBNull column
            ' throws instead, and that error reaches the caller.
            iNotes(0) = mTrim(CStr(mRec(2))) & ""
            iNotes(1) = mTrim(CStr(mRec(3))) & ""
            iNotes(2) = mTrim(CStr(mRec(4))) & ""
            iNotes(3) = mTrim(CStr(mRec(5))) & ""
        Next
        GetNoteInfo = iNotes
    End Function
#End Region


#Region "    Delete Rest node"
    ''' <summary>
    ''' Builds a delete record for one rest node from its RestNodes row and all its Restrictions
    ''' rows, then passes it to RestModifyRecord with ModType Delete. An unknown UID returns early
    ''' and changes nothing.
    ''' </summary>
    Private Sub ProcessRestDeleteMainToMod(ByVal iRUID As Integer)
        Dim iMRec As DataRow
        Dim mtRec As DB_RestNode_Record = New DB_RestNode_Record
        Dim i As Integer = 0
        Dim mTable As DataTable
        Dim mRestRec As DataRow

        Dim mSQL As String
        Try

            If Me.cnnOpen() Then
                mSQL = "SELECT * FROM RestNodes Where UID=" & iRUID

                Dim da As New OleDb.OleDbDataAdapter(mSQL, cnn)
                Dim ds As New DataSet
                da.Fill(ds, "RestNodes")
                Dim cmd As New OleDbCommandBuilder(da)
                mTable = ds.Tables("RestNodes")
                ' Exit Sub here leaves before RestModifyRecord, so nothing is staged for a missing
                ' node.
                If mTable.Rows.Count = 0 Then Exit Sub
                iMRec = mTable.Rows(0)
                ' The node's UID is stored in mUserID, which is where the rest node record carries
                ' its identifier.
                mtRec.mUserID = CInt(iMRec.Item("UID"))
                mtRec.mCRC = CInt(iMRec.Item("RestCRC"))
                mtRec.mChkSum = CInt(iMRec.Item("RestchkSum"))
                mtRec.mModType = DBModType.Delete
                mTable = Nothing

                ' Restrictions point back to their rest node through RestUID.
                mSQL = "RestUID=" & iRUID
                mTable = LoadTable(KWDBType.Restrictions, mSQL)

                ' Columns are read by position, so this depends on the Restrictions column order.
                ' Each row fills the next slot i. If mRest_List has no slot i, the assignment
                ' throws, the error is logged as DBErr33, and RestModifyRecord is not called.
                For Each mRestRec In (mTable.Rows)
                    mtRec.mRest_List(i) = New DB_Restriction_Record
                    mtRec.mRest_List(i).mKey_Grp_No = CInt(mRestRec(0))
                    mtRec.mRest_List(i).mb1 = CBool(mRestRec(2)) 'List or Prof
                    mtRec.mRest_List(i).mb2 = CBool(mRestRec(3)) 'pid flag
                    mtRec.mRest_List(i).mKeyFlag = CBool(mRestRec(4)) 'Row type
                    mtRec.mRest_List(i).mEnabledFlag = CBool(mRestRec(5)) 'Enable/Disabled flag
                    mtRec.mRest_List(i).mTZ = CInt(mRestRec(6))
                    mtRec.mRest_List(i).mDOW = CInt(mRestRec(7))
                    mtRec.mRest_List(i).mRest_Position = CInt(mRestRec(8))
                    mtRec.mModType = DBModType.Delete
                    i += 1
                Next mRestRec

                RestModifyRecord(mtRec, DBModType.Delete)
            End If
        Catch ex As Exception
            oLogger.AddLogEntry("DBErr33: " & CStr(Err.Number) & ">" & Err.Description)
        End Try
    End Sub

#End Region


#Region "    Load Collections"

    ''' <summary>
    ''' Entries are keyed by CStr of the key number, so callers can look up by key number text. A
    ''' repeated key number makes Collection.Add throw, and the function then returns Nothing.
    ''' Columns 0, 1 and 16 are read by position.
    ''' </summary>
    Public Function GetKeyNoNameCollection() As Collection
        Dim i As Collection = New Collection
        Dim mRec As DataRow
        Try
            Dim iTable As DataTable = LoadTable(KWDBType.Keys, "")
            For Each mRec In (iTable.Rows)
                Dim iItem = New KeyList_KW
                iItem.mKeyNo = CInt(mRec(0))
                iItem.mKeyName = CStr(mRec(1))
                iItem.mKeyName2 = CStr(mRec(16))
                i.Add(iItem, CStr(iItem.mKeyNo))
            Next
            Return i
        Catch ex As Exception
            oLogger.AddLogEntry("DBErr41: " & CStr(Err.Number) & ">" & Err.Description)
        End Try
    End Function

    ''' <summary>
    ''' Keyed by CStr of the user number. A repeated number or a DBNull name column ends the loop,
    ''' and the function returns Nothing.
    ''' </summary>
    Public Function GetUserNoNameCollection() As Collection
        Dim i As Collection = New Collection
        Dim mRec As DataRow
        Try
            Dim iTable As DataTable = LoadTable(KW_DB_Mgr.KWDBType.Users, "")
            For Each mRec In (iTable.Rows)
                Dim iItem = New UserList_KW
                iItem.mUserNo = CLng(mRec(0))
                iItem.mUserFirstName = CStr(mRec(1))
                iItem.mUserLastName = CStr(mRec(2))
                i.Add(iItem, CStr(iItem.mUserNo))
            Next
            Return i
        Catch ex As Exception
            oLogger.AddLogEntry("DBErr42: " & CStr(Err.Number) & ">" & Err.Description)
        End Try
    End Function

    ''' <summary>
    ''' Same as GetKeyNoNameCollection, but each item also carries the display mode.
    ''' GetKeyNameDescriptor is called only after mode, number and names are set, and its result is
    ''' stored on the item.
    ''' </summary>
    Public Function GetKeyNameCollection(ByVal iKeyNameMode As KeyList_KW.KeyListComboTypes) As Collection
        Dim i As Collection = New Collection
        Dim mRec As DataRow
        Try
            Dim iTable As DataTable = LoadTable(KWDBType.Keys, "")
            For Each mRec In (iTable.Rows)
                Dim iItem = New KeyList_KW
                iItem.mDisplaymode = iKeyNameMode
                iItem.mKeyNo = CInt(mRec(0))
                iItem.mKeyName = CStr(mRec(1))
                iItem.mKeyName2 = CStr(mRec(16))
                iItem.mKeyNameDescriptor = iItem.GetKeyNameDescriptor()
                i.Add(iItem, CStr(iItem.mKeyNo))
            Next
            Return i
        Catch ex As Exception
            oLogger.AddLogEntry("DBErr43: " & CStr(Err.Number) & ">" & Err.Description)
        End Try

    End Function
    Public Function GetKeyRemoveReturnReasons() As Collection
        Dim i As Collection = New Collection
        Dim mRec As DataRow
        Dim iSQL As String
        Try
            ' KeyReturnReasons rows supply their text from column 2. The entries have no key, so
            ' duplicate texts are kept in table order.
            iSQL = "StaticVarID =" & CStr(DB_StaticVar.StaticVarTypes.KeyReturnReasons)
            Dim iTable As DataTable = LoadTable(KWDBType.StaticDB, iSQL)
            For Each mRec In (iTable.Rows)
                Dim iItem As String = CStr(mRec(2))
                i.Add(iItem)
            Next
            Return i
        Catch ex As Exception
            oLogger.AddLogEntry("DBErr44: " & CStr(Err.Number) & ">" & Err.Description)
        End Try
    End Function

    'Trims keys for display
    Public Function GetKeyAuthorizedUsers(ByVal iKeyNo As Integer) As Collection
        ' Each entry is a three-string array taken from columns 1 to 3 of one KeyAuthorization row
        ' for the key. The entries have no key, so only position or enumeration reaches them.
        Dim i As Collection = New Collection
        Dim mRec As DataRow
        Dim iSQL As String
        Try
            iSQL = " KeyID=" & iKeyNo
            Dim iTable As DataTable = LoadTable(KWDBType.KeyAuthorization, iSQL)
            For Each mRec In (iTable.Rows)
                Dim iItem(2) As String
                iItem(0) = Trim(CStr(mRec(1)))
                iItem(1) = Trim(CStr(mRec(2)))
                iItem(2) = Trim(CStr(mRec(3)))
                i.Add(iItem)
            Next
            Return i
        Catch ex As Exception
            oLogger.AddLogEntry("DBErr45: " & CStr(Err.Number) & ">" & Err.Description)
        End Try
    End Function

    ''' <summary>
    ''' Groups are keyed by CStr of the group number. As with the key list, a repeated number makes
    ''' the function log DBErr46 and return Nothing.
    ''' </summary>
    Public Function GetGrpListCollection() As Collection
        Dim i As Collection = New Collection
        Dim mRec As DataRow

        Try
            Dim iTable As DataTable = LoadTable(KW_DB_Mgr.KWDBType.Groups, "")
            For Each mRec In (iTable.Rows)
                Dim iItem = New GrpList_KW
                iItem.mGrpNo = CInt(mRec(0))
                iItem.mGrpName = CStr(mRec(1))
                i.Add(iItem, CStr(iItem.mGrpNo))
            Next
            Return i
        Catch ex As Exception
            oLogger.AddLogEntry("DBErr46: " & CStr(Err.Number) & ">" & Err.Description)
        End Try
    End Function
#End Region

#Region "    Synchronize Lists"
    ''' <summary>
    ''' Main tables and their _Mod tables share one builder per kind, and the table type is passed
    ''' through so the builder can tell which table to read. CompactFlag is passed on unchanged. A
    ''' type not listed leaves the untyped result as Nothing.
    ''' </summary>
    Public Function BuildSyncList(ByVal TableDesc As KWDBType, ByVal CompactFlag As Boolean)
        Select Case TableDesc
            Case KWDBType.Users
                BuildSyncList = GetSycUserList(KWDBType.Users, CompactFlag)
            Case KWDBType.Keys
                BuildSyncList = GetSycKeyList(KWDBType.Keys, CompactFlag)
            Case KWDBType.Groups
                BuildSyncList = GetSycGrpList(KWDBType.Groups, CompactFlag)
            Case KWDBType.TZs
                BuildSyncList = GetSycTZList(KWDBType.TZs, CompactFlag)
            Case KWDBType.RestNodes
                BuildSyncList = GetSycRestList(KWDBType.RestNodes, CompactFlag)
            Case KWDBType.Users_Mod
                BuildSyncList = GetSycUserList(KWDBType.Users_Mod, CompactFlag)
            Case KWDBType.Key_Mod
                BuildSyncList = GetSycKeyList(KWDBType.Key_Mod, CompactFlag)
            Case KWDBType.Groups_Mod
                BuildSyncList = GetSycGrpList(KWDBType.Groups_Mod, CompactFlag)
            Case KWDBType.TZs_Mod
                BuildSyncList = GetSycTZList(KWDBType.TZs_Mod, CompactFlag)
            Case KWDBType.RestNodes_Mod
                BuildSyncList = GetSycRestList(KWDBType.RestNodes_Mod, CompactFlag)
            ' Both Bio table types go to a single builder, which gets TableDesc itself to tell
            ' them apart.
            Case KWDBType.BioKWUsers, KWDBType.BioKWUsersMod
                'used to synchronize KW users from UserLinx to BioKW
                BuildSyncList = GetSycBioList(TableDesc, CompactFlag)
        End Select
    End Function
#End Region

End Class
