' Builds the WHERE-clause text for the transaction reports from the form's date pickers and the
' rptPackPtr parameter object, and runs the user, header and configuration lookups that go with
' it. BuildTranDateTimeSQL returns text that starts with " WHERE" and ends with GetDOWSQL's
' weekday filter. BuildTransEventSQL returns text that starts with " AND", so callers put the
' date/time part first and the event part after it, as GetAllTransUsers expects. GetAllTransUsers
' writes a list ended by Nothing into rptPackPtr.RParaUsers, and GetUserCount counts the entries
' before that end marker. SQLServerFlag decides whether literals are wrapped in # (Access) or
' single quotes (SQL Server). initScreen and the config helpers reset controls and fill form-level
' fields.
Option Strict Off
Option Explicit On 
Imports VB = Microsoft.VisualBasic
Imports System.Data.OleDb
Partial Public Class frmReportMain
    Inherits System.Windows.Forms.Form



#Region "Private Function"
    ''' <summary>
    ''' Returns a WHERE clause for the Transactions table built from the two date pickers,
    ''' rptPackPtr's report times (RStartTime/REndTime), its filter times
    ''' (RStartFilterTime/REndFilterTime) and the selected weekdays. The two SQLServerFlag branches
    ''' build the same logic and differ only in literal delimiters.
    ''' </summary>
    Private Function BuildTranDateTimeSQL() As String
        Dim startDate As String
        Dim EndDate As String
        '***** BuildDateSQL
        Dim DOWSQL As String
        Dim DateTimeSQL As String
        Dim WeekDaySQL As String

        '*** Start Date ***
        Dim RDay As Integer = DateAndTime.Day(dtpRStartDate.Value)
        Dim RMonth As Integer = Month(dtpRStartDate.Value)
        Dim RYear As Integer = Year(dtpRStartDate.Value)

        ' Dates are written month/day/year with no zero padding, so day 5 of month 3 gives "3/5/"
        ' followed by the year.
        startDate = RMonth & "/" & RDay & "/" & RYear
        '--- End Date ---
        RDay = DateAndTime.Day(dtpREndDate.Value)
        RMonth = Month(dtpREndDate.Value)
        RYear = Year(dtpREndDate.Value)

        EndDate = RMonth & "/" & RDay & "/" & RYear

        ' Access needs dates wrapped in #; the Else branch further down builds the same text with
        ' single-quoted literals for SQL Server.
        If Not SQLServerFlag Then
            '*** Build Full Date SQL String
            If rptPackPtr.RStartTime = #12:00:00 AM# And rptPackPtr.REndTime = #11:59:59 PM# Then
                ' Report times covering the whole day mean the date range alone limits rows, and
                ' Between includes both end dates.
                DateTimeSQL = " WHERE (Transactions.TrDate Between #" & startDate & "# AND #"
                DateTimeSQL = DateTimeSQL & EndDate & "#) "

                ' A full-day filter window adds no time condition, so DOWSQL is left empty.
                If rptPackPtr.RStartFilterTime = #12:00:00 AM# And rptPackPtr.REndFilterTime = #11:59:59 PM# Then
                    DOWSQL = ""
                    'Transactions.TrTime Between #1/1/2000 12:00:00 AM# Transactions.TrTime Between #1/1/2000 8:00:00 AM# AND #11/30/2002 5:00:00 PM#
                ElseIf rptPackPtr.RStartFilterTime < rptPackPtr.REndFilterTime Then
                    ' When the filter start is before the filter end, the window lies inside one
                    ' day, so a plain Between on TrTime works.
                    DOWSQL = " AND (Transactions.TrTime Between #"
                    DOWSQL = DOWSQL & rptPackPtr.RStartFilterTime.ToLongTimeString() & "#  AND #"
                    DOWSQL = DOWSQL & rptPackPtr.REndFilterTime.ToLongTimeString() & "#)"
                    '(Transactions.TrTime Between #3:30:00 AM# OR Transactions.TrTime <= #4:00:00 PM#)
                Else
                    ' When the filter start is after the filter end, the window crosses midnight
                    ' and needs OR. For example, with start 10 PM and end 2 AM, 11 PM matches the
                    ' first test and 1 AM matches the second.
                    DOWSQL = " AND (TrTime>=#" & rptPackPtr.RStartFilterTime.ToLongTimeString()
                    DOWSQL = DOWSQL & "# OR TrTime<=#" & rptPackPtr.REndFilterTime.ToLongTimeString() & "#)"
                End If

                ' The weekday filter always comes last; it is empty when every day is selected.
                WeekDaySQL = GetDOWSQL()

                BuildTranDateTimeSQL = DateTimeSQL & DOWSQL & WeekDaySQL

            Else
                '-----------Begin --------------
                If rptPackPtr.RStartFilterTime = #12:00:00 AM# And rptPackPtr.REndFilterTime = #11:59:59 PM# Then
                    ' Here the report times are partial and the filter is the full day. A span
                    ' longer than one day is split into three parts: the first date from
                    ' RStartTime on, the last date up to REndTime, and every date strictly between
                    ' with no time limit.
                    If DateDiff(DateInterval.Day, rptPackPtr.RStartDate, rptPackPtr.REndDate, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) > 0 Then
                        DateTimeSQL = " WHERE (((TrDate=#" & startDate & "# AND "
                        DateTimeSQL = DateTimeSQL & "TrTime>=#" & rptPackPtr.RStartTime.ToLongTimeString()
                        DateTimeSQL = DateTimeSQL & "#) OR (TrDate=#" & EndDate & "# AND "
                        DateTimeSQL = DateTimeSQL & "TrTime<=#" & rptPackPtr.REndTime.ToLongTimeString()
                        DateTimeSQL = DateTimeSQL & "#))"
                        ' This OR term also supplies the final closing parenthesis for the four
                        ' opened in DateTimeSQL, which itself closes only three.
                        DOWSQL = " OR (TrDate>#" & startDate & "# AND "
                        DOWSQL = DOWSQL & "TrDate<#" & EndDate & "#))"
                    Else
                        ' On a single date, both time bounds apply to that date. DateTimeSQL
                        ' leaves one parenthesis open, and DOWSQL closes it.
                        DateTimeSQL = " WHERE (TrDate=#" & startDate & "# AND "
                        DateTimeSQL = DateTimeSQL & "TrTime>=#" & rptPackPtr.RStartTime.ToLongTimeString()
                        DateTimeSQL = DateTimeSQL & "# AND "
                        DateTimeSQL = DateTimeSQL & "TrTime<=#" & rptPackPtr.REndTime.ToLongTimeString()
                        DateTimeSQL = DateTimeSQL & "#"
                        DOWSQL = ")"
                    End If
                Else
                    ' When a filter window is set, rows are limited by the date range plus the
                    ' TrTime window, and RStartTime/REndTime are not used. DOWSQL's "))" closes
                    ' the extra parenthesis opened before TrDate.
                    If rptPackPtr.RStartFilterTime < rptPackPtr.REndFilterTime Then
                        DateTimeSQL = " WHERE ((Transactions.TrDate Between #" & startDate & "# AND #"
                        DateTimeSQL = DateTimeSQL & EndDate & "#) "
                        DOWSQL = " AND (TrTime Between#" & CStr(rptPackPtr.RStartFilterTime) & "# AND "
                        DOWSQL = DOWSQL & "#" & CStr(rptPackPtr.REndFilterTime) & "#))"
                        '(Transactions.TrTime Between #3:30:00 AM# OR Transactions.TrTime <= #4:00:00 PM#)
                    End If

                    ' This is the wrap-around form of the block above; it uses the same OR
                    ' reasoning as the plain branch.
                    If rptPackPtr.RStartFilterTime > rptPackPtr.REndFilterTime Then
                        DateTimeSQL = " WHERE ((Transactions.TrDate Between #" & startDate & "# AND #"
                        DateTimeSQL = DateTimeSQL & EndDate & "#) "
                        DOWSQL = " AND (TrTime>=#" & CStr(rptPackPtr.RStartFilterTime) & "# OR "
                        DOWSQL = DOWSQL & "TrTime<=#" & CStr(rptPackPtr.REndFilterTime) & "#))"
                    End If
                End If


                '----------- End -------------

                WeekDaySQL = GetDOWSQL()

                ' Every case joins the parts in the same order: date part, then time part, then
                ' weekday part.
                BuildTranDateTimeSQL = DateTimeSQL & DOWSQL & WeekDaySQL
            End If
        Else
            '*** Build Full Date SQL String
            If rptPackPtr.RStartTime = #12:00:00 AM# And rptPackPtr.REndTime = #11:59:59 PM# Then
                ' Mirrors the Access branch, with quoted string literals that SQL Server converts
                ' to dates and times.
                DateTimeSQL = " WHERE (Transactions.TrDate Between '" & startDate & "' AND '"
                DateTimeSQL = DateTimeSQL & EndDate & "') "

                If rptPackPtr.RStartFilterTime = #12:00:00 AM# And rptPackPtr.REndFilterTime = #11:59:59 PM# Then
                    DOWSQL = ""
                    'Transactions.TrTime Between #1/1/2000 12:00:00 AM# Transactions.TrTime Between #1/1/2000 8:00:00 AM# AND #11/30/2002 5:00:00 PM#
                ElseIf rptPackPtr.RStartFilterTime < rptPackPtr.REndFilterTime Then
                    DOWSQL = " AND (Transactions.TrTime Between '"
                    DOWSQL = DOWSQL & rptPackPtr.RStartFilterTime.ToLongTimeString() & "'  AND '"
                    DOWSQL = DOWSQL & rptPackPtr.REndFilterTime.ToLongTimeString() & "')"
                    '(Transactions.TrTime Between #3:30:00 AM# OR Transactions.TrTime <= #4:00:00 PM#)
                Else
                    DOWSQL = " AND (TrTime>='" & rptPackPtr.RStartFilterTime.ToLongTimeString()
                    DOWSQL = DOWSQL & "' OR TrTime<='" & rptPackPtr.REndFilterTime.ToLongTimeString() & "')"
                End If

                WeekDaySQL = GetDOWSQL()

                BuildTranDateTimeSQL = DateTimeSQL & DOWSQL & WeekDaySQL
            Else
                '-----------Begin --------------
                If rptPackPtr.RStartFilterTime = #12:00:00 AM# And rptPackPtr.REndFilterTime = #11:59:59 PM# Then
                    ' Same first-day / last-day / middle-days split as the Access branch, with the
                    ' same parenthesis balance.
                    If DateDiff(DateInterval.Day, rptPackPtr.RStartDate, rptPackPtr.REndDate, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) > 0 Then
                        DateTimeSQL = " WHERE (((TrDate='" & startDate & "' AND "
                        DateTimeSQL = DateTimeSQL & "TrTime>='" & rptPackPtr.RStartTime.ToLongTimeString()
                        DateTimeSQL = DateTimeSQL & "') OR (TrDate='" & EndDate & "' AND "
                        DateTimeSQL = DateTimeSQL & "TrTime<='" & rptPackPtr.REndTime.ToLongTimeString()
                        DateTimeSQL = DateTimeSQL & "'))"
                        DOWSQL = " OR (TrDate>'" & startDate & "' AND "
                        DOWSQL = DOWSQL & "TrDate<'" & EndDate & "'))"
                    Else
                        DateTimeSQL = " WHERE (TrDate='" & startDate & "' AND "
                        DateTimeSQL = DateTimeSQL & "TrTime>='" & rptPackPtr.RStartTime.ToLongTimeString()
                        DateTimeSQL = DateTimeSQL & "' AND "
                        DateTimeSQL = DateTimeSQL & "TrTime<='" & rptPackPtr.REndTime.ToLongTimeString()
                        DateTimeSQL = DateTimeSQL & "'"
                        DOWSQL = ")"
                    End If
                Else
                    ' Same filter-window logic as the Access branch, with quoted literals.
                    If rptPackPtr.RStartFilterTime < rptPackPtr.REndFilterTime Then
                        DateTimeSQL = " WHERE ((Transactions.TrDate Between '" & startDate & "' AND '"
                        DateTimeSQL = DateTimeSQL & EndDate & "') "
                        DOWSQL = " AND (TrTime Between '" & CStr(rptPackPtr.RStartFilterTime) & "' AND "
                        DOWSQL = DOWSQL & "'" & CStr(rptPackPtr.REndFilterTime) & "'))"
                        '(Transactions.TrTime Between #3:30:00 AM# OR Transactions.TrTime <= #4:00:00 PM#)
                    End If

                    If rptPackPtr.RStartFilterTime > rptPackPtr.REndFilterTime Then
                        DateTimeSQL = " WHERE ((Transactions.TrDate Between '" & startDate & "' AND '"
                        DateTimeSQL = DateTimeSQL & EndDate & "') "
                        DOWSQL = " AND (TrTime>='" & CStr(rptPackPtr.RStartFilterTime) & "' OR "
                        DOWSQL = DOWSQL & "TrTime<='" & CStr(rptPackPtr.REndFilterTime) & "'))"
                    End If
                End If


                '----------- End -------------

                WeekDaySQL = GetDOWSQL()

                BuildTranDateTimeSQL = DateTimeSQL & DOWSQL & WeekDaySQL
            End If
        End If

        'TrDate Between #12/06/2002# And #12/05/2003# 
        '(TrInTime Between #04:30:00 AM# And #05:30:00 AM# OR TrOutTime Between #4:30:00 AM# And #5:30:00 AM#
    End Function
    ''' <summary>
    ''' Reads up to 21 selected event codes from column 0 of rptPackPtr.RParaEvents and turns them
    ''' into " AND (Transactions.EventCode=a OR ...)". Some selected codes also pull in fixed
    ''' related codes. If nothing is selected and iFlag is True, it returns a filter on EventType =
    ''' 1; if nothing is selected and iFlag is False, it returns an empty string.
    ''' </summary>
    Private Function BuildTransEventSQL(ByVal iFlag As Boolean) As String
        Dim i As Integer
        Dim RetEventSQL As String
        Dim TempEventStr As String
        Dim KeyOutFlag As Boolean
        Dim DenyFlag As Boolean
        Dim OpenFlag As Boolean
        Dim ADAddFlag As Boolean
        Dim ADRemoveFlag As Boolean
        Dim OpenAttemptFlag As Boolean
        Dim BypassFlag As Boolean
        Dim StartBypassFlag As Boolean

        '*** Initialization ***
        RetEventSQL = ""
        OpenFlag = False
        DenyFlag = False
        ADAddFlag = False
        ADRemoveFlag = False
        OpenAttemptFlag = False
        BypassFlag = False
        StartBypassFlag = False
        KeyOutFlag = False
        i = 0

        ' The loop stops at the first zero entry or after index 20, so any codes stored after a
        ' zero are ignored.
        Do
            '*** Build Comb String ***
            If rptPackPtr.RParaEvents(i, 0) <> 0 Then
                ' The code is kept as text so it can be appended straight into the SQL; CDbl
                ' converts it for the numeric checks below.
                TempEventStr = rptPackPtr.RParaEvents(i, 0)
                '*** Set DenyFlag ***
                If CDbl(TempEventStr) = 17 Then DenyFlag = True
                '*** Set OpenFlag ***    
                If CDbl(TempEventStr) = 18 Then OpenFlag = True
                '*** Set OpenAttemptFlag ***    
                If CDbl(TempEventStr) = 4 Then OpenAttemptFlag = True
                '*** Set AddUserFlag ***  
                If CDbl(TempEventStr) = 21 Then ADAddFlag = True
                '*** Set RemoveUserFlag ***  
                If CDbl(TempEventStr) = 68 Then ADRemoveFlag = True
                '*** Set Bypass Flag ***  
                If CDbl(TempEventStr) = 65 Then BypassFlag = True
                '*** Set Start Bypass Flag ***  
                If CDbl(TempEventStr) = 6 Then StartBypassFlag = True


                '*** Set Events SQL ***
                If CDbl(TempEventStr) = 128 Then
                    '*** only do this for trans reports
                    If rptPackPtr.CurrentReportType = ReportPackect.ReportType.TransTrans Then KeyOutFlag = True
                End If

                ' The first code opens the parenthesis and later codes are joined with OR; the
                ' closing parenthesis is added once at the end.
                If RetEventSQL = "" Then
                    RetEventSQL = " AND (Transactions.EventCode=" & TempEventStr
                Else
                    RetEventSQL = RetEventSQL & " OR Transactions.EventCode=" & TempEventStr
                End If

            Else
                Exit Do
            End If

            i = i + 1
        Loop Until i > 20

        ' A flag can only be set by a code that is already in the list, so RetEventSQL is never
        ' empty here, and these OR terms always follow the opening parenthesis.
        If KeyOutFlag Then
            TempEventStr = CStr(129)
            RetEventSQL = RetEventSQL & " OR Transactions.EventCode=" & TempEventStr
        End If

        '*** Add additional Events SQL ***
        If DenyFlag Then
            ' For example, selecting only 17 gives " AND (Transactions.EventCode=17 OR
            ' Transactions.EventCode=39 OR Transactions.EventCode=37 OR Transactions.EventCode=22
            ' OR Transactions.EventCode=16)".
            TempEventStr = CStr(39)
            RetEventSQL = RetEventSQL & " OR Transactions.EventCode=" & TempEventStr
            TempEventStr = CStr(37)
            RetEventSQL = RetEventSQL & " OR Transactions.EventCode=" & TempEventStr
            TempEventStr = CStr(22)
            RetEventSQL = RetEventSQL & " OR Transactions.EventCode=" & TempEventStr
            TempEventStr = CStr(16)
            RetEventSQL = RetEventSQL & " OR Transactions.EventCode=" & TempEventStr
        End If

        '*** Add additional Events SQL ***
        If OpenFlag Then
            ' Selecting 18 adds these six codes; they are the same group that GetKeyOutEventFlag
            ' maps to 0.
            TempEventStr = CStr(32)
            RetEventSQL = RetEventSQL & " OR Transactions.EventCode=" & TempEventStr
            TempEventStr = CStr(34)
            RetEventSQL = RetEventSQL & " OR Transactions.EventCode=" & TempEventStr
            TempEventStr = CStr(26)
            RetEventSQL = RetEventSQL & " OR Transactions.EventCode=" & TempEventStr
            TempEventStr = CStr(25)
            RetEventSQL = RetEventSQL & " OR Transactions.EventCode=" & TempEventStr
            TempEventStr = CStr(19)
            RetEventSQL = RetEventSQL & " OR Transactions.EventCode=" & TempEventStr
            TempEventStr = CStr(20)
            RetEventSQL = RetEventSQL & " OR Transactions.EventCode=" & TempEventStr
        End If

        If OpenAttemptFlag Then
            TempEventStr = CStr(152)
            RetEventSQL = RetEventSQL & " OR Transactions.EventCode=" & TempEventStr
        End If

        If ADAddFlag Then
            TempEventStr = CStr(153)
            RetEventSQL = RetEventSQL & " OR Transactions.EventCode=" & TempEventStr
        End If

        If ADRemoveFlag Then
            TempEventStr = CStr(154)
            RetEventSQL = RetEventSQL & " OR Transactions.EventCode=" & TempEventStr
        End If

        If BypassFlag Then
            TempEventStr = CStr(155)
            RetEventSQL = RetEventSQL & " OR Transactions.EventCode=" & TempEventStr
        End If

        If StartBypassFlag Then
            TempEventStr = CStr(156)
            RetEventSQL = RetEventSQL & " OR Transactions.EventCode=" & TempEventStr
        End If

        '*** Close the Event String ***
        If RetEventSQL <> "" Then
            ' The parenthesis is closed only when at least one code was written.
            RetEventSQL = RetEventSQL & ")"
        ElseIf iFlag Then
            ' With no selected codes, iFlag switches from "no event filter" to a filter on
            ' EventType only.
            RetEventSQL = " AND Transactions.EventType = 1 "    'user events for notes 
        End If

        BuildTransEventSQL = RetEventSQL
    End Function
    'Purpose       : Builds DOW(day of the week for the trans report)SQL statement
    Private Function GetDOWSQL() As String
        ' Treats rptPackPtr.RParaDOW as seven entries, index 0 to 6, where 1 means the day is
        ' selected.
        Dim i As Integer
        Dim RetDOWSQL As String
        Dim CheckFlag As Boolean
        '*** In Date Array ***
        RetDOWSQL = ""
        CheckFlag = False
        i = 0

        ' The first pass looks for any entry equal to 0. If none is found, every day counts as
        ' selected and no weekday filter is added.
        Do
            If rptPackPtr.RParaDOW(i) = 0 Then
                CheckFlag = True
                Exit Do
            End If
            i = i + 1
        Loop Until i > 6

        If CheckFlag Then
            i = 0
            Do
                '*** Build Comb String ***
                If rptPackPtr.RParaDOW(i) = 1 Then
                    If RetDOWSQL = "" Then
                        ' Index i is written as TrDOW value i + 1. For example, entries equal to 1
                        ' at indexes 1 and 5 give " AND (TrDOW=2 OR TrDOW=6)".
                        RetDOWSQL = " AND (TrDOW=" & i + 1
                    Else
                        RetDOWSQL = RetDOWSQL & " OR TrDOW=" & i + 1
                    End If
                End If
                i = i + 1
            Loop Until i > 6
            RetDOWSQL = RetDOWSQL & ")"
        Else
            RetDOWSQL = ""
        End If

        GetDOWSQL = RetDOWSQL
    End Function
    ''' <summary>
    ''' Collects the distinct user IDs that appear in transactions matching iDateTime (which must
    ''' start with WHERE) and iEvent (which must start with AND). The results are stored in
    ''' rptPackPtr.RParaUsers.
    ''' </summary>
    Private Function GetAllTransUsers(ByVal iDateTime As String, ByVal iEvent As String) As Boolean
        Dim i As Integer
        Dim SQLCmd As String
        Dim oRsCP As DataTable

        Dim RDR As DataRow

        '*** Initialization ***
        i = 0
        '*** Get User 1 ***
        SQLCmd = "SELECT Distinct Transactions.User1ID as UID FROM Transactions "
        ' User1ID and User2ID are taken only below 16380. User3ID is taken only from rows with
        ' event code 34 or 39. UNION removes IDs that appear in more than one column.
        SQLCmd = SQLCmd & iDateTime & iEvent & " AND Transactions.User1ID<16380"
        SQLCmd = SQLCmd & " UNION "
        '*** Get User 2 ***
        SQLCmd = SQLCmd & " SELECT Distinct Transactions.User2ID as UID FROM Transactions "
        SQLCmd = SQLCmd & iDateTime & iEvent & " AND Transactions.User2ID<16380"
        SQLCmd = SQLCmd & " UNION "
        '*** Get User 3 ***
        SQLCmd = SQLCmd & " SELECT Distinct Transactions.User3ID as UID FROM Transactions "
        SQLCmd = SQLCmd & iDateTime & iEvent & " AND (Transactions.EventCode=" & CStr(34)
        SQLCmd = SQLCmd & " OR Transactions.EventCode=" & CStr(39) & ")"

        ' All three SELECTs come back as one column, UID, so RDR(0) below reads the ID whatever
        ' column it came from.
        oRsCP = oRptDBMgr.GetReportData(SQLCmd)

        ' No rows, or more than 2000 rows, stores an empty list (Nothing at index 0) and returns
        ' False, so the caller can tell this apart from success.
        If oRsCP.Rows.Count = 0 Or oRsCP.Rows.Count > 2000 Then
            rptPackPtr.RParaUsers(0) = Nothing
            GetAllTransUsers = False
            Exit Function
        End If

        For Each RDR In oRsCP.Rows

            ' Entries are written from index 0, so RParaUsers needs at least one more slot than
            ' the number of rows returned.
            rptPackPtr.RParaUsers(i) = CStr(RDR(0))
            i = i + 1
        Next
        ' The Nothing after the last ID is the end marker that GetUserCount looks for.
        rptPackPtr.RParaUsers(i) = Nothing

        GetAllTransUsers = True

    End Function
    ' to build the UserNo() for Trans Report
    Private Function GetUserCount() As Integer
        Dim i As Integer

        i = 0
        ' Stops at the first empty entry, because Nothing compares equal to vbNullString. For
        ' example, "5", "9", Nothing gives 2. If no entry is empty, the loop ends at UBound + 1,
        ' which is the array's length.
        For i = 0 To UBound(rptPackPtr.RParaUsers)
            If rptPackPtr.RParaUsers(i) = vbNullString Then Exit For
        Next i

        GetUserCount = i
    End Function
    ''' <summary>
    ''' Returns an rptTransUserPackect for user iNo; with no As clause the result type is Object. If
    ''' no Users row matches, only TrUserNo is set and the name fields keep their defaults. If
    ''' several rows match, the last one read wins.
    ''' </summary>
    Private Function LoadHeaderUserInfo(ByVal iNo As Integer)
        Dim oRsUser As DataTable
        Dim mSQLCmd As String
        Dim rd As DataRow
        Dim mpTransUserinfo As New rptTransUserPackect
        '*** build Condition String ***
        mSQLCmd = "SELECT Users.UserID, Users.UserFName, Users.UserLName "
        mSQLCmd = mSQLCmd & " FROM Users "
        mSQLCmd = mSQLCmd & " WHERE Users.UserID=" & iNo
        '*** Get Records ***
        oRsUser = oRptDBMgr.GetReportData(mSQLCmd)
        '*** Get Data #1 ***
        If oRsUser.Rows.Count = 0 Then
            mpTransUserinfo.TrUserNo = iNo
        End If

        For Each rd In oRsUser.Rows
            mpTransUserinfo.TrUserNo = rd(0)
            mpTransUserinfo.TrUserFName = mTrim(rd(1))
            mpTransUserinfo.TrUserLName = mTrim(rd(2))
        Next
        LoadHeaderUserInfo = mpTransUserinfo
    End Function

   
    ''' <summary>
    ''' Returns 1 for 17, 22, 16, 37 and 39, 0 for 18, 26, 25, 19, 32, 20 and 34, and 99 for any
    ''' other code. The first two groups are the codes BuildTransEventSQL adds for 17 and for 18.
    ''' </summary>
    Private Function GetKeyOutEventFlag(ByVal iCode As Integer) As Integer
        If iCode = 17 Or iCode = 22 Or _
            iCode = 16 Or iCode = 37 Or iCode = 39 Then
            Return 1
        ElseIf iCode = 18 Or iCode = 26 Or _
              iCode = 25 Or iCode = 19 Or iCode = 32 Or _
           iCode = 20 Or iCode = 34 Then
            Return 0
        End If
        Return 99
    End Function

    ''' <summary>
    ''' Puts every report control into its starting state. The combo boxes are added to without
    ''' being cleared first, so their lists grow each time this runs.
    ''' </summary>
    Private Sub initScreen()
        CkArchiveRpt.Checked = False
        lbArch.Visible = False
        CombArchDB.Visible = False
        dtpRStartDate.Value = VB.DateAndTime.Today
        dtpREndDate.Value = VB.DateAndTime.Today
        CkRUsers.Checked = True
        CkRUserEventsAll.Checked = True
        LoadLvwEvents(Me.lvwRUserEvents, 9)

        RadRKey.Checked = True
        CkRAlarm.Checked = True
        LoadLvwEvents(Me.LvwRAlarms, 12)

        CkRTrans.Checked = True
        LoadLvwEvents(Me.LvwRTrans, 8)

        RadBtnDBUser.Checked = True
        RadRNoteUser.Checked = True

        RadNoteAll.Checked = True

        Dim AllUser As String
        ' The global string is only the first item of each combo; the numbered items follow it.
        AllUser = gf_Get_GlobalString("2032")

        CombRDBAccess.Items.Add(AllUser)
        CombRDBAccess.Items.Add("1")
        CombRDBAccess.Items.Add("2")
        CombRDBAccess.Items.Add("3")
        CombRDBAccess.Items.Add("4")
        CombRDBAccess.Items.Add("5")

        ' An index of -1 leaves the combo showing nothing instead of its first item.
        CombRDBAccess.SelectedIndex = -1

        AllUser = gf_Get_GlobalString("2032")
        CombRDept.Items.Add(AllUser)
        Dim i As Integer
        For i = 0 To 15
            CombRDept.Items.Add(i)
        Next
        Me.CombRDept.SelectedIndex = -1
        CkRGrps.Checked = True

        ' The archive controls are hidden when SQLServerFlag is set, whatever state the earlier
        ' lines gave them.
        If SQLServerFlag Then
            CkArchiveRpt.Visible = False
            lbArch.Visible = False
            CombArchDB.Visible = False
        End If


        RadIndKeyRing.Checked = True
        UserSortI = 0
        KeySortI = 0
        GrpSortI = 0
        CkUserDisabled.Checked = False
        CkLiveKeySort.Checked = False
        ChangFlag = True
        CkResvDate.Checked = True
        CkresvUser.Checked = True
        CkRevKey.Checked = True
        dtpRsvDateto.Enabled = False
        dtpRsvDateFrom.Enabled = False
    End Sub
    ''' <summary>
    ''' CheckedChanged fires both on the radio button being cleared and on the one being set, so
    ''' only the button that becomes checked changes visibility.
    ''' </summary>
    Private Sub RadIndKeyRing_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadIndKeyRing.CheckedChanged
        If Me.RadIndKeyRing.Checked Then
            CkIndKeyRing.Visible = True
            lvwKeyRing.Visible = True
            CkIndKey.Visible = False
            lvwIndKey.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' This is the counterpart of RadIndKeyRing_CheckedChanged; between them, only one of the two
    ''' lists is visible at a time.
    ''' </summary>
    Private Sub RadIndKey_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadIndKey.CheckedChanged
        If Me.RadIndKey.Checked Then
            CkIndKeyRing.Visible = False
            lvwKeyRing.Visible = False
            CkIndKey.Visible = True
            lvwIndKey.Visible = True
        End If
    End Sub

    Private Sub LoadKWFlavor()
        Dim cfgPtr As KeyPro_ConfigMgr
        ' Init must run before KeyPro_Info is read; the two values are copied into form-level
        ' fields.
        cfgPtr = New KeyPro_ConfigMgr
        cfgPtr.Init()
        KWFlavor = cfgPtr.KeyPro_Info.mKWType
        ReservationFlag = cfgPtr.KeyPro_Info.mReservation_Feature

    End Sub
	
	
    '*** Get List of DBs in the main configuration 
    'Purpose       : LoadDBNameComb gets the list of databases and adds them to a combo box
    ' object used  : CombTransDB (local object)
    ' parameters   : iCurrDB (type string)which stands for current database name 

    Private Sub LoadDBNameComb(ByVal iCurrDB As String)
        ' Loading the names also sets MainRptDBPath and ArchiveDBPath from the same configuration.
        Dim i As Integer
        Dim TempCurrDBName As String
        Dim CurrDBIndex As Integer
        Dim KWList As KeyPro_ConfigMgr
        KWList = New KeyPro_ConfigMgr

        CurrDBIndex = 0

        Call KWList.Init()

        MainRptDBPath = KWList.KeyPro_Info.mMainConfigPath

        ArchiveDBPath = KWList.KeyPro_Info.mMainDBArchivePath

        ' Fills CombTransDB with mKW_List entries 0 to mTotalKWCount - 1. At least one entry is
        ' expected, because index 0 is selected when no name matches iCurrDB.
        For i = 0 To (KWList.mTotalKWCount - 1)
            TempCurrDBName = KWList.mKW_List(i)
            Me.CombTransDB.Items.Add(TempCurrDBName)
            ' If a name appears more than once, the last match sets the index.
            If TempCurrDBName = iCurrDB Then CurrDBIndex = i
        Next i

        CombTransDB.SelectedIndex = CurrDBIndex
    End Sub
    ''' <summary>
    ''' Loads the general settings first and then the settings for iDBName, and returns the serial
    ''' from the second load.
    ''' </summary>
    Private Function GetKWSN(ByVal iDBName As String) As String
        Dim kwMgr As KeyPro_ConfigMgr
        kwMgr = New KeyPro_ConfigMgr

        Call kwMgr.LoadKeyPro_Prarams()
        Call kwMgr.LoadKW_Config_Params(iDBName)

        Dim sn As String
        sn = kwMgr.KW_Info.mSerial
        Return sn
    End Function

#End Region


End Class
