' Builds the detail data for several reports on the report form. Each loader composes an SQL query
' from the filter settings in rptPackPtr and runs it through oRptDBMgr.GetReportData. It then
' folds the returned rows into an array of packet objects, stored in rptPackPtr.RptDetailPack with
' the number of filled entries in rptPackPtr.RecordCount. Joined queries return one row per child
' record, so the user, group and time zone loaders walk rows ordered by the parent key and open a
' new packet whenever that key changes. The user detail loader fills KeyTable, GroupTable and
' TimeZoneCollection on its first restriction row, before the name and time zone lookups run, and
' clears the two tables when done.
Option Strict Off
Option Explicit On 

Partial Public Class frmReportMain
	Inherits System.Windows.Forms.Form
#Region "Report Variables"

#End Region
#Region "Data Detail"
    ' User sort values

    Private Sub LoadDBUserDetailDetail()
        ' Produces one packet per user, each carrying a collection of that user's restrictions
        ' (key or group, time zone, day of week). Because Restrictions is LEFT JOINed, a user with
        ' no restrictions still returns one row whose restriction columns are null.
        Dim RestColl As Collection ' -Restriction record
        Dim iRow, iCount, TIKeyTable As Integer ' -Counter
        Dim LoadedYet As Boolean = False
        Dim SQLStr, UserOrderS As String
        Dim CurrUser As Integer

        Dim RestrictionSubS, Restsql As String    ' -Sub string
        Dim DBList As rptDBUserListPackect() ' -UserDetailPacket
        Dim TZSubS As String

        Dim DBRestInfo As rptRestPack
        Dim DBRestData As DataTable

        Dim DBTimeZoneData As DataTable
        Dim TSortI As Integer

        ' -Analysis for SQL
        If rptPackPtr.RParaUsers(0) = Nothing Then '-Is we get all users date
            ' An RDBUserAccLevel of 0 means no access level filter; any other value is matched
            ' directly against UserAccessLevel.
            If rptPackPtr.RDBUserAccLevel = 0 Then '-All Access Level
                RestrictionSubS = ""
            Else
                RestrictionSubS = " WHERE Users.UserAccessLevel=" & CStr(rptPackPtr.RDBUserAccLevel)
            End If
            ' RDBDeptID is one above the stored DeptID, with 0 meaning every department; a
            ' selection of 3 filters on Users.DeptID=2.
            If rptPackPtr.RDBDeptID > 0 Then
                If RestrictionSubS = "" Then
                    RestrictionSubS = " WHERE Users.DeptID=" & CStr(rptPackPtr.RDBDeptID - 1)
                Else
                    RestrictionSubS = RestrictionSubS & " AND Users.DeptID=" & CStr(rptPackPtr.RDBDeptID - 1)
                End If
            End If
        Else
            ' When specific users are chosen, GetReportSubString(1) replaces the access level and
            ' department filters entirely.
            RestrictionSubS = GetReportSubString(1) '-User(s) sub
        End If

        Dim DeactiveQueryS As String
        Dim TmpDayI As Integer
        Dim TmpMonthI As Integer
        ' -Deactive Date
        If rptPackPtr.RDBDeactiveEquel <> "" Then
            TmpDayI = DateAndTime.Day(rptPackPtr.RDBDeactiveDate)
            TmpMonthI = Month(rptPackPtr.RDBDeactiveDate)
            ' The date is written month/day/year without zero padding, so 5 March 2021 becomes
            ' 3/5/2021. RDBDeactiveEquel supplies the comparison operator placed between EndDate
            ' and the date.
            DeactiveQueryS = CStr(TmpMonthI) & "/" & CStr(TmpDayI) & "/" & CStr(Year(rptPackPtr.RDBDeactiveDate))
            ' Access needs date literals between # signs and SQL Server needs them quoted. Both
            ' branches also exclude an EndDate of 01/01/1900, so users holding that value never
            ' satisfy the filter, whatever operator was chosen.
            If SQLServerFlag = False Then
                ' -Access Database
                If RestrictionSubS = "" Then
                    ' -No condition yet
                    RestrictionSubS = " WHERE Users.EndDate" & rptPackPtr.RDBDeactiveEquel & "#" & DeactiveQueryS & "#"
                    RestrictionSubS = RestrictionSubS & " AND Users.EndDate<>#01/01/1900#"
                Else
                    ' -There are conditions
                    RestrictionSubS = RestrictionSubS & " AND Users.EndDate" & rptPackPtr.RDBDeactiveEquel & "#" & DeactiveQueryS & "#"
                    RestrictionSubS = RestrictionSubS & " AND Users.EndDate<>#01/01/1900#"
                End If
            Else
                ' -SQL Server Database
                If RestrictionSubS = "" Then
                    ' -No condition yet
                    RestrictionSubS = " WHERE Users.EndDate" & rptPackPtr.RDBDeactiveEquel & "'" & DeactiveQueryS & "'"
                    RestrictionSubS = RestrictionSubS & " AND Users.EndDate<>'01/01/1900'"
                Else
                    ' -There are conditions
                    RestrictionSubS = RestrictionSubS & " AND Users.EndDate" & rptPackPtr.RDBDeactiveEquel & "'" & DeactiveQueryS & "'"
                    RestrictionSubS = RestrictionSubS & " AND Users.EndDate<>'01/01/1900'"
                End If
            End If
        End If


        ' -Analysis time zone for time zone access
        If rptPackPtr.RParaTZs(0) = Nothing Then
            TZSubS = ""
        Else
            ' The time zone condition starts with WHERE or AND depending on whether any user
            ' condition was written, so it must be appended after RestrictionSubS.
            If RestrictionSubS = "" Then
                TZSubS = " WHERE " & GetTZSubString()
            Else
                TZSubS = " AND " & GetTZSubString()
            End If
        End If

        ' For a UserSortI code outside the listed cases, GetUserOrderByString returns Nothing,
        ' which VB compares equal to "", so neither ORDER BY nor the UserID tie breaker is added.
        UserOrderS = GetUserOrderByString() ' -get User Order
        ' -Keep each user's rows together when the sort value is shared
        If UserOrderS <> "" Then UserOrderS = UserOrderS & ", Users.UserID"

        ' -SQL for selecting all user records out
        SQLStr = "SELECT DISTINCT Users.UserID, Users.UserFName, Users.UserLName, "
        ' The loop reads columns by position: 0 to 10 are user fields, 11 to 14 are the
        ' restriction fields and 15 is Reserved2, so this order must match the indexes below.
        SQLStr = SQLStr & " Users.UserAccessLevel, Users.EmerRelFlag, Users.CardAccessFlag, "
        SQLStr = SQLStr & "Users.RestKeyFlag, Users.SingleKeyAccFlag, Users.OneTimeAccFlag, "
        SQLStr = SQLStr & "Users.DeptID, Users.EndDate, "
        SQLStr = SQLStr & "Restrictions.KeyGrpNo, Restrictions.KeyFlag, Restrictions.TZNo, Restrictions.DOW "
        SQLStr = SQLStr & ", Users.Reserved2  "
        SQLStr = SQLStr & "FROM Users "
        ' Filter and order clauses are appended directly after the join; the filters use qualified
        ' Users. names because both tables are in scope.
        SQLStr = SQLStr & "LEFT JOIN Restrictions ON Users.UserID = Restrictions.RestUID" & RestrictionSubS & TZSubS & UserOrderS
        DBRestData = oRptDBMgr.GetReportData(SQLStr) 'Exec the SQL
        ' TIKeyTable holds the UserID of the packet being filled, and CurrUser its index; starting
        ' both at -1 makes the first kept row open packet 0.
        TIKeyTable = -1 ' -Reset TI to -1
        CurrUser = -1

        ' ReDim n gives n+1 slots, enough for one packet per row. Slots past CurrUser stay
        ' Nothing, and consumers rely on RecordCount for the filled range.
        ReDim DBList(DBRestData.Rows.Count) ' -Set up the array list for return
        For Each DBRestInfo2 As DataRow In DBRestData.Rows
            ' DoEvents lets the cancel button on frmRptScreen be handled during a long load. Once
            ' CancelFlag is set, the loop stops with a partial list, and RecordCount still matches
            ' what was filled.
            frmRptScreen.CmdCancel.InitializeLifetimeService()
            System.Windows.Forms.Application.DoEvents()
            If frmRptScreen.CancelFlag = True Then Exit For
            Dim AllowDisplay As Boolean
            Dim tLong As Long
            ' With RDBDisableUserFlag set, a row is kept only when bit 0 of Reserved2 is set:
            ' Reserved2 5 is kept and 4 is skipped. A null Reserved2 gives "" and Val gives 0, so
            ' that row is skipped.
            If (rptPackPtr.RDBDisableUserFlag = True) Then

                AllowDisplay = GetDisAbleUserFlag(Val(DBRestInfo2(15).ToString))

            Else
                AllowDisplay = True
            End If
            If AllowDisplay = True Then


                ' The UserID tie breaker in the ORDER BY keeps each user's rows adjacent, so a
                ' change of UserID means a new user. Every later row for the same user only adds a
                ' restriction.
                If TIKeyTable <> DBRestInfo2(0) Then

                    CurrUser = CurrUser + 1
                    DBList(CurrUser) = New rptDBUserListPackect
                    ' -Get current user fields into DBlist's first field
                    DBList(CurrUser).DBUserID = DBRestInfo2(0)
                    DBList(CurrUser).DBUserFName = mTrim(DBRestInfo2(1))
                    DBList(CurrUser).DBUserLName = mTrim(DBRestInfo2(2))
                    DBList(CurrUser).DBUserAccLevel = DBRestInfo2(3)
                    DBList(CurrUser).DBUserEmerFlag = DBRestInfo2(4)
                    DBList(CurrUser).DBUserCardAccFlag = DBRestInfo2(5)
                    DBList(CurrUser).DBUserRestFlag = DBRestInfo2(6)
                    DBList(CurrUser).DBUserSingleKeyFlag = DBRestInfo2(7)
                    DBList(CurrUser).DBUserOneTimeFlag = DBRestInfo2(8)
                    DBList(CurrUser).DBUserDepartID = DBRestInfo2(9)
                    DBList(CurrUser).DBUserDeactiveDate = DBRestInfo2(10)

                    ' Reserved2 is a packed number; it is stored in DBTmpLong and unpacked by the
                    ' packet's UnpackTmpLong, with a null giving 0.
                    tLong = Val(DBRestInfo2(15).ToString)
                    DBList(CurrUser).DBTmpLong = tLong
                    DBList(CurrUser).UnpackTmpLong()

                    ' A single key user is counted as holding exactly one key.
                    If DBList(CurrUser).DBUserSingleKeyFlag = True Then
                        DBList(CurrUser).DbUserMultiKeyCt = 1
                    End If
                    ' The restriction counter and collection restart for each user; iCount
                    ' supplies the collection keys "0", "1", … which stay unique within one user.
                    iCount = 0
                    RestColl = New Collection
                    ' -Currently it is a different user. Initial record
                    TIKeyTable = DBRestInfo2(0)
                End If
                ' -Same user. Get the restriction list in
                If IsDBNull(DBRestInfo2(11)) Then ' -No Restriction in Single Key Access
                Else ' -Has restrictions. Get it
                    ' Reaching here means KeyGrpNo is not null, so the LEFT JOIN found a real
                    ' restriction row.
                    DBRestInfo = New rptRestPack
                    DBRestInfo.RestUID = DBRestInfo2(0)
                    DBRestInfo.RestGrpKeyNo = DBRestInfo2(11)
                    DBRestInfo.RestKeyFlag = DBRestInfo2(12)
                    ' The lookup tables load at most once per call, and only when some user has a
                    ' restriction; a report with none never queries Keys, Groups or TimeZones.
                    If LoadedYet = False Then
                        KeyTable = oRptDBMgr.LoadTable(KW_DB_Mgr.KWDBType.Keys, "", False)
                        GroupTable = oRptDBMgr.LoadTable(KW_DB_Mgr.KWDBType.Groups, "", False)
                        LoadTimeZoneTableCollection()
                        LoadedYet = True
                    End If
                    ' KeyFlag True means RestGrpKeyNo is a key number; False means it is a group
                    ' number.
                    DBRestInfo.RestGrpKeyName = GetRestGrpKeyName(DBRestInfo.RestGrpKeyNo, DBRestInfo.RestKeyFlag)
                    DBRestInfo.RestTZNo = DBRestInfo2(13)
                    DBRestInfo.RestDOW = DBRestInfo2(14)
                    ' -Pack TZ string
                    DBRestInfo.RestTZString = GetRestTZString(DBRestInfo2(13))

                    RestColl.Add(DBRestInfo, CStr(iCount))
                    iCount = iCount + 1
                    ' -If it is a group key requied. get the grp name and pack more info for printing
                    If DBRestInfo.RestKeyFlag = False Then
                        DBRestInfo.DBGroupKeys = GetGroupKeyCollection(DBRestInfo.RestGrpKeyNo)
                    End If

                    ' The same RestColl object is assigned on every restriction row, so the packet
                    ' ends up holding all of that user's restrictions.
                    DBList(CurrUser).DBUserRest = RestColl ' ' -Assign to structure inside DBlist
                End If
            End If
        Next
        ' CurrUser is the last filled index, so the count is one more; with no rows kept it is 0.
        rptPackPtr.RecordCount = CurrUser + 1
        ' GetUserInfo receives the array and its return value replaces it, so any added user
        ' information is in place before the pack is stored.
        If rptPackPtr.RUserInfoFlag = True Then DBList = GetUserInfo(DBList)
        rptPackPtr.RptDetailPack = DBList

        ' Clearing the tables makes the next call reload them through the LoadedYet check.
        KeyTable = Nothing
        GroupTable = Nothing
        DBRestData = Nothing
        DBTimeZoneData = Nothing
    End Sub
    ''' <summary>
    ''' Resolves a restriction's display name: key numbers go through GetmeKeyNameStock and its
    ''' mKeyName, group numbers through GetmeGroupName.
    ''' </summary>
    Private Function GetRestGrpKeyName(ByVal iGrpKeyNo As Integer, ByVal iKeyFlag As Boolean) As String
        Dim aKey As DB_Key_Record
        If iKeyFlag = True Then
            aKey = GetmeKeyNameStock(iGrpKeyNo)
            GetRestGrpKeyName = aKey.mKeyName
        Else
            GetRestGrpKeyName = GetmeGroupName(iGrpKeyNo)
        End If
    End Function
    ''' <summary>
    ''' Produces one packet per group listing its keys as entries like "0007---" followed by the key
    ''' name. The inner joins mean a group without keys does not appear. Rows are ordered by group
    ''' and then key, so a change in GrpNo starts the next packet. DBList has slots 0 to 100, and
    ''' RecordCount marks how many are filled.
    ''' </summary>
    Private Sub LoadDBGroupDetail()
        '------------Below is to get the detail information out
        Dim iTable As DataTable
        Dim CurrGrpNo As Integer
        Dim iRow As DataRow
        Dim iKeyCt As Integer
        Dim DBList(100) As rptDBGroupPackect
        Dim SQLStr As String
        Dim iSavKeyNo As Integer
        Dim SubStr As String

        ' When no groups are selected, SubStr stays empty and every group with keys is listed.
        If rptPackPtr.RParaGrps(0) = Nothing Then
            SubStr = ""
        Else
            SubStr = GetReportSubString(5)
        End If

        SQLStr = "SELECT Groups.GrpNo, Groups.GrpName, Keys.KeyNo, Keys.KeyName "
        SQLStr = SQLStr & "FROM (GroupKeyLists INNER JOIN Groups ON GroupKeyLists.GrpNo = Groups.GrpNo) "
        SQLStr = SQLStr & "INNER JOIN Keys ON GroupKeyLists.KeyNo = Keys.KeyNo" & SubStr & " Order By Groups.GrpNo, GroupKeyLists.KeyNo"

        iTable = oRptDBMgr.GetReportData(SQLStr)
        '------------
        iSavKeyNo = 0
        CurrGrpNo = -1
        For Each iRow In iTable.Rows
            ' Despite its name, iSavKeyNo holds the previous row's group number, starting at 0.
            If iSavKeyNo <> iRow.Item(0) Then ' -new record
                CurrGrpNo = CurrGrpNo + 1
                DBList(CurrGrpNo) = New rptDBGroupPackect
                DBList(CurrGrpNo).DBGrpNo = iRow.Item(0)
                DBList(CurrGrpNo).DBGrpName = mTrim(CStr(iRow.Item(1)))
                iKeyCt = 0
                iSavKeyNo = iRow.Item(0)
            End If
            ' Format pads the key number to four digits, so key 7 gives "0007" before the
            ' separator; iKeyCt restarts at 0 for each group.
            DBList(CurrGrpNo).DbGrpKey(iKeyCt) = Format(iRow.Item(2), "0000") & "---" & mTrim(CStr(iRow.Item(3)))

            iKeyCt = iKeyCt + 1
        Next
        rptPackPtr.RptDetailPack = DBList
        rptPackPtr.RecordCount = CurrGrpNo + 1
    End Sub
    ''' <summary>
    ''' Lists, for each group, the users holding a restriction on it. The entries are built like the
    ''' group key list, with the user ID padded to four digits and the name from GetFormattedName.
    ''' Rows are ordered by group and then user, and the same change-of-group rule opens each
    ''' packet.
    ''' </summary>
    Private Sub LoadDBGroupUserDetail()
        Dim iGrpUserTable As DataTable
        Dim CurrGrpNo As Integer
        Dim iRow As DataRow
        Dim iKeyCt As Integer
        Dim DBList(100) As rptDBGroupPackect
        Dim SQLStr As String
        Dim iSavKeyNo As Integer
        Dim TestS As String
        Dim SubS As String

        If rptPackPtr.RParaGrps(0) = Nothing Then
            SubS = ""
        Else
            SubS = GetReportSubString(6)
        End If

        '---------- Below is to get the detail information out
        SQLStr = "SELECT Groups.GrpNo, Groups.GrpName, Users.UserID, Users.UserFName, Users.UserLName "
        SQLStr = SQLStr & " FROM (Groups INNER JOIN Restrictions ON Groups.GrpNo = Restrictions.KeyGrpNo) "
        SQLStr = SQLStr & "INNER JOIN Users ON Restrictions.RestUID = Users.UserID "
        ' KeyFlag=0 keeps only restrictions that refer to a group; restrictions on single keys
        ' have KeyFlag set and are left out.
        SQLStr = SQLStr & "WHERE Restrictions.KeyFlag=0 " & SubS
        SQLStr = SQLStr & " Order By Groups.GrpNo, Users.UserID"

        '----------
        iGrpUserTable = oRptDBMgr.GetReportData(SQLStr)
        '----------
        iSavKeyNo = 0
        CurrGrpNo = -1
        For Each iRow In iGrpUserTable.Rows
            If iSavKeyNo <> iRow.Item(0) Then ' -new record
                CurrGrpNo = CurrGrpNo + 1
                DBList(CurrGrpNo) = New rptDBGroupPackect
                DBList(CurrGrpNo).DBGrpNo = iRow.Item(0)
                DBList(CurrGrpNo).DBGrpName = mTrim(CStr(iRow.Item(1)))
                iKeyCt = 0
                iSavKeyNo = iRow.Item(0)
            End If
            ' Columns 3 and 4 are the first and last name; ToString turns a null into "" before
            ' formatting.
            TestS = GetFormattedName(iRow(3).ToString, iRow(4).ToString)
            DBList(CurrGrpNo).DbGrpKey(iKeyCt) = Format(iRow.Item(2), "0000") & "---" & TestS
            iKeyCt = iKeyCt + 1
        Next
        rptPackPtr.RptDetailPack = DBList
        rptPackPtr.RecordCount = CurrGrpNo + 1
    End Sub
    ''' <summary>
    ''' Produces one packet per user without restrictions. Only Users is queried, so each user
    ''' returns exactly one row and no grouping is needed; the filters are built the same way as in
    ''' the detail loader.
    ''' </summary>
    Private Sub LoadDBUserSummmaryListDetail() '----------- Also call by Audit Log
        Dim UserOrderS, SQLStr As String
        Dim RecordTable, iUserListTable As DataTable
        Dim iUserRow As DataRow
        Dim iCounter, rCount As Integer
        Dim RestrictionSubS As String ' -Sub string
        Dim DBList1 As rptDBUserListPackect()
        Dim DeactiveQueryS As String
        ' -Analysis for SQL
        If rptPackPtr.RParaUsers(0) = Nothing Then ' -Is we get all users date
            If rptPackPtr.RDBUserAccLevel = 0 Then ' -All Access Level
                RestrictionSubS = ""
            Else
                ' Unqualified column names work here because Users is the only table in the query.
                RestrictionSubS = " WHERE UserAccessLevel=" & CStr(rptPackPtr.RDBUserAccLevel)
            End If
            If rptPackPtr.RDBDeptID > 0 Then
                If RestrictionSubS = "" Then
                    RestrictionSubS = " WHERE DeptID=" & CStr(rptPackPtr.RDBDeptID - 1)
                Else
                    RestrictionSubS = RestrictionSubS & " AND DeptID=" & CStr(rptPackPtr.RDBDeptID - 1)
                End If
            End If
        Else

            RestrictionSubS = GetReportSubString(1) ' -User(s) sub

        End If


        ' -Deactive Date
        If rptPackPtr.RDBDeactiveEquel <> "" Then
            Dim TmpDayI As Integer
            Dim TmpMonthI As Integer
            TmpDayI = DateAndTime.Day(rptPackPtr.RDBDeactiveDate)
            TmpMonthI = Month(rptPackPtr.RDBDeactiveDate)
            DeactiveQueryS = CStr(TmpMonthI) & "/" & CStr(TmpDayI) & "/" & CStr(Year(rptPackPtr.RDBDeactiveDate))
            If SQLServerFlag = False Then
                ' -Access Database
                If RestrictionSubS = "" Then
                    ' -No condition yet
                    RestrictionSubS = " WHERE Users.EndDate" & rptPackPtr.RDBDeactiveEquel & "#" & DeactiveQueryS & "#"
                    RestrictionSubS = RestrictionSubS & " AND Users.EndDate<>#01/01/1900#"
                Else
                    ' -There are conditions
                    RestrictionSubS = RestrictionSubS & " AND Users.EndDate" & rptPackPtr.RDBDeactiveEquel & "#" & DeactiveQueryS & "#"
                    RestrictionSubS = RestrictionSubS & " AND Users.EndDate<>#01/01/1900#"
                End If
            Else
                ' -SQL Server Database
                If RestrictionSubS = "" Then
                    ' -No condition yet
                    RestrictionSubS = " WHERE Users.EndDate" & rptPackPtr.RDBDeactiveEquel & "'" & DeactiveQueryS & "'"
                    RestrictionSubS = RestrictionSubS & " AND Users.EndDate<>'01/01/1900'"
                Else
                    ' -There are conditions
                    RestrictionSubS = RestrictionSubS & " AND Users.EndDate" & rptPackPtr.RDBDeactiveEquel & "'" & DeactiveQueryS & "'"
                    RestrictionSubS = RestrictionSubS & " AND Users.EndDate<>'01/01/1900'"
                End If
            End If
        End If

        ' No UserID tie breaker is needed because each user appears in only one row.
        UserOrderS = GetUserOrderByString()
        ' -SQL for selecting all user records out
        SQLStr = "SELECT Users.UserID, Users.UserFName, Users.UserLName, Users.UserAccessLevel, "
        SQLStr = SQLStr & " Users.RestKeyFlag, Users.SingleKeyAccFlag, Users.CardAccessFlag, "
        SQLStr = SQLStr & " Users.BiometricAccessFlag, Users.EmerRelFlag, Users.OneTimeAccFlag, "
        SQLStr = SQLStr & " Users.InstantRelFlag, Users.DeptID, Users.StartDate, Users.EndDate, Users.Reserved2"
        SQLStr = SQLStr & " FROM Users " & RestrictionSubS & UserOrderS
        ' -Exec SQL
        iUserListTable = oRptDBMgr.GetReportData(SQLStr)

        rCount = iUserListTable.Rows.Count
        ' With no rows, RptDetailPack is left as it was and only RecordCount is set, to 0.
        If rCount > 0 Then '-Have records return
            ' The array is sized to the row count, and iCounter starts at 0 by default. Users
            ' dropped by the disable filter leave trailing slots Nothing, and iCounter counts the
            ' filled ones.
            ReDim DBList1(rCount - 1)
            For Each iUserRow In iUserListTable.Rows
                Dim AllowDisplay As Boolean
                If (rptPackPtr.RDBDisableUserFlag = True) Then

                    ' Reserved2 is column 14 in this query, not 15 as in the detail loader.
                    AllowDisplay = GetDisAbleUserFlag(Val(iUserRow(14).ToString))

                Else
                    AllowDisplay = True
                End If
                If AllowDisplay = True Then

                    DBList1(iCounter) = New rptDBUserListPackect
                    ' -Get current user fields into DBlist's first field
                    DBList1(iCounter).DBUserID = iUserRow(0)
                    DBList1(iCounter).DBUserFName = mTrim(CStr(iUserRow(1)))
                    DBList1(iCounter).DBUserLName = mTrim(CStr(iUserRow(2)))
                    DBList1(iCounter).DBUserAccLevel = iUserRow(3)

                    DBList1(iCounter).DBUserRestFlag = iUserRow(4)
                    DBList1(iCounter).DBUserSingleKeyFlag = iUserRow(5)
                    DBList1(iCounter).DBUserCardAccFlag = iUserRow(6)
                    DBList1(iCounter).DBUserBioFlag = iUserRow(7)
                    DBList1(iCounter).DBUserEmerFlag = iUserRow(8)
                    DBList1(iCounter).DBUserOneTimeFlag = iUserRow(9)
                    DBList1(iCounter).DBUserInstantFlag = iUserRow(10)
                    DBList1(iCounter).DBUserDepartID = iUserRow(11)
                    DBList1(iCounter).DBUserActiveDate = iUserRow(12)
                    DBList1(iCounter).DBUserDeactiveDate = iUserRow(13)
                    iCounter = iCounter + 1
                End If
            Next iUserRow
            rptPackPtr.RptDetailPack = DBList1
        End If
        rptPackPtr.RecordCount = iCounter

    End Sub
    ''' <summary>
    ''' Returns True when the lowest bit of the packed value is set: 3 gives True, 2 gives False and
    ''' 0 gives False.
    ''' </summary>
    Private Function GetDisAbleUserFlag(ByVal iL As Long) As Boolean
        GetDisAbleUserFlag = False
    
        If (iL And 1) <> 0 Then

            GetDisAbleUserFlag = True
        End If
    End Function
    ''' <summary>
    ''' The tens digit of UserSortI picks the column (0 or 1 UserID, 1x first name, 2x last name, 3x
    ''' department), and the units digit picks 1 ascending or 2 descending. A code of 0 falls back
    ''' to UserID ascending.
    ''' </summary>
    Private Function GetUserOrderByString() As String
        ' -1=Ascending 2=Descending
        Select Case UserSortI
            Case 0 : GetUserOrderByString = " ORDER BY UserID"
            Case 1 : GetUserOrderByString = " ORDER BY UserID"
            Case 2 : GetUserOrderByString = " ORDER BY UserID DESC"

            Case 11 : GetUserOrderByString = " ORDER BY UserFName"
            Case 12 : GetUserOrderByString = " ORDER BY UserFName DESC"
            Case 21 : GetUserOrderByString = " ORDER BY UserLName"
            Case 22 : GetUserOrderByString = " ORDER BY UserLName DESC"
            Case 31 : GetUserOrderByString = " ORDER BY DeptID"
            Case 32 : GetUserOrderByString = " ORDER BY DeptID DESC"
        End Select
    End Function

    ''' <summary>
    ''' Reads the key reason list from KW_Static rows with StaticVarID 2. S1 holds the reason text
    ''' and N5 its number, and the rows are ordered by that number. KeyReasonList has slots 0 to
    ''' 100, and RecordCount equals the rows read.
    ''' </summary>
    Private Sub LoadDBKeyReasonListDetail() '---------- Also call by Audit Log
        Dim SQLStr As String
        Dim iKeyReasonTable As DataTable
        Dim iReasonRow As DataRow
        Dim iCounter, rCount As Integer
        Dim KeyReasonList(100) As rptDBKeyListPacket

        SQLStr = "SELECT S1,N5 FROM KW_Static WHERE StaticVarID=" & 2
        SQLStr = SQLStr & " ORDER BY N5"
        iKeyReasonTable = oRptDBMgr.GetReportData(SQLStr)
        rCount = iKeyReasonTable.Rows.Count
        iCounter = -1
        For Each iReasonRow In iKeyReasonTable.Rows
            iCounter = iCounter + 1
            KeyReasonList(iCounter) = New rptDBKeyListPacket
            ' The reason number in N5 goes into DBKeyNo, and the text in S1 into KeyReason.
            KeyReasonList(iCounter).DBKeyNo = mTrim(iReasonRow(1))
            KeyReasonList(iCounter).KeyReason = CStr(iReasonRow(0))
        Next iReasonRow
        rptPackPtr.RptDetailPack = KeyReasonList
        rptPackPtr.RecordCount = rCount
    End Sub
    ''' <summary>
    ''' Produces one packet per time zone. The LEFT JOIN to Restrictions exists only to tell whether
    ''' any restriction uses the zone, and its extra rows are collapsed by watching for a change in
    ''' TZNo.
    ''' </summary>
    Private Sub LoadDBTimeZoneListDetail()
        Dim SQLStr As String
        Dim iTable As DataTable
        Dim iRow As DataRow
        Dim iReportCount As Integer
        Dim rCount As Integer
        Dim SaveTimeZoneNo As Integer
        Dim RetTimeZoneList(100) As rptDBTimeZonePackect
        SQLStr = "SELECT TimeZones.TZNo, TimeZones.TZName, TimeZones.TypeTimeDuration, "
        SQLStr = SQLStr & "TimeZones.StartHr,  TimeZones.StartMin, TimeZones.EndHr, TimeZones.EndMin, "
        SQLStr = SQLStr & "Restrictions.RestUID , TimeZones.Reserved2 "
        SQLStr = SQLStr & "FROM TimeZones left JOIN Restrictions ON "
        SQLStr = SQLStr & "TimeZones.TZNo = Restrictions.TZNo "
        SQLStr = SQLStr & "ORDER BY TimeZones.TZNo"

        iTable = oRptDBMgr.GetReportData(SQLStr)
        rCount = iTable.Rows.Count
        SaveTimeZoneNo = 0
        iReportCount = -1
        For Each iRow In iTable.Rows
            ' SaveTimeZoneNo starts at 0 and afterwards holds the previous row's TZNo; only the
            ' first row of each zone is read.
            If SaveTimeZoneNo <> iRow(0) Then
                iReportCount = iReportCount + 1
                RetTimeZoneList(iReportCount) = New rptDBTimeZonePackect
                RetTimeZoneList(iReportCount).DBTZNo = iRow(0)
                RetTimeZoneList(iReportCount).DBTZName = mTrim(CStr(iRow(1)))
                ' When TypeTimeDuration is true, the out column shows the global text 2660 in
                ' place of a start time. Otherwise the hour and minute are zero padded, so 8 and 5
                ' become "08:05".
                If iRow(2) = True Then
                    RetTimeZoneList(iReportCount).DBTZTimeOut = gf_Get_GlobalString("2660") '"Time Limit"
                Else
                    RetTimeZoneList(iReportCount).DBTZTimeOut = Format(iRow(3), "00") & ":" & Format(iRow(4), "00")
                End If
                RetTimeZoneList(iReportCount).DBTZTimeIn = Format(iRow(5), "00") & ":" & Format(iRow(6), "00")
                Dim tmpLong As Long
                ' Reserved2 is read as a number, with a null giving 0, and expanded by the
                ' packet's UnpackTimeLimit.
                tmpLong = Val(iRow(8).ToString)
                RetTimeZoneList(iReportCount).DBTZTotalMin = tmpLong
                RetTimeZoneList(iReportCount).UnpackTimeLimit()

                ' The first row of a zone settles its in-use state: an unused zone comes back as
                ' one row with a null RestUID, while a used zone's rows all carry a RestUID.
                If IsDBNull(iRow(7)) = True Then
                    RetTimeZoneList(iReportCount).DBTZinUse = False
                Else
                    RetTimeZoneList(iReportCount).DBTZinUse = True
                End If


                SaveTimeZoneNo = iRow(0)
            End If
        Next
        rptPackPtr.RptDetailPack = RetTimeZoneList
        rptPackPtr.RecordCount = iReportCount + 1
    End Sub

    ''' <summary>
    ''' Rebuilds TimeZoneCollection from every time zone row, keyed by TZNo as a string, for the
    ''' user detail loader's time zone text. Any earlier collection is replaced on each call, and a
    ''' repeated key would make Collection.Add throw.
    ''' </summary>
    Private Sub LoadTimeZoneTableCollection()
        ' -Load the time zone record out for future
        Dim SQLStr As String
        Dim rTable As DataTable
        Dim rCount, RowCount As Integer
        Dim rRow As DataRow
        Dim CoolTimeZone As DB_TZ_Record()
        rCount = 0
        ' -Set up collection constant
        TimeZoneCollection = New Collection

        SQLStr = "SELECT TimeZones.TZNo, TimeZones.TZName, TimeZones.TypeTimeDuration, "
        SQLStr = SQLStr & "TimeZones.StartHr, TimeZones.StartMin, TimeZones.EndHr, TimeZones.EndMin, "
        SQLStr = SQLStr & "TimeZones.Reserved2 FROM TimeZones"

        rTable = oRptDBMgr.GetReportData(SQLStr)
        If rTable.Rows.Count > 0 Then
            ' ReDim with the row count gives one spare slot beyond the rows filled.
            ReDim CoolTimeZone(rTable.Rows.Count)
            For Each rRow In rTable.Rows
                CoolTimeZone(rCount) = New DB_TZ_Record
                CoolTimeZone(rCount).mTZ_No = rRow(0)
                ' RowCount holds the zone's TZNo, not a count, and supplies the collection key.
                RowCount = rRow(0)
                CoolTimeZone(rCount).mTZName = mTrim(CStr(rRow(1)))
                CoolTimeZone(rCount).mTypeTimeDuration = rRow(2)
                CoolTimeZone(rCount).mStartHr = rRow(3)
                CoolTimeZone(rCount).mStartMin = rRow(4)
                CoolTimeZone(rCount).mEndHr = rRow(5)
                CoolTimeZone(rCount).mEndMin = rRow(6)
                CoolTimeZone(rCount).mTZDTotalMin = Val(rRow(7).ToString)
                CoolTimeZone(rCount).UnPackTZDurationMin()
                TimeZoneCollection.Add(CoolTimeZone(rCount), CStr(RowCount))
                rCount = rCount + 1
            Next
        End If

        rTable = Nothing
    End Sub
#End Region

End Class
