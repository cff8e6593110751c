' Builds SQL WHERE and AND fragments for the report form from the selection lists and time
' settings held in rptPackPtr, runs two group queries through oRptDBMgr, and filters rows one at a
' time by note type and time. Each list is read from index 0 and then from index 1 up to 100,
' stopping at the first zero or empty entry. Text values are quoted with single quotes doubled,
' and numbers are joined in directly. BuildSQLTranDateTimeSQL sets TestTimeFlag, and the SQL
' Server branch of GetValidDTFlag reads it, so the builder must run before rows are checked. Date
' literals use month/day/year form, delimited by # for the non-SQL Server database and by quotes
' for SQL Server.
Option Strict Off
Option Explicit On 
Imports KeyControl.Ini
Partial Public Class frmReportMain
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
#End Region 

    ''' <summary>
    ''' Scans the 1-based TimeZoneCollection for the first pack whose DBTZNo matches and returns it.
    ''' If nothing matches, the return value is never assigned, so the caller gets the function
    ''' type's default value.
    ''' </summary>
    Private Function GetTimeZonePack(ByVal iTZNo As Integer) As rptDBTimeZonePackect
        Dim i As Integer
        Dim oPackPtr As rptDBTimeZonePackect

        For i = 1 To TimeZoneCollection.Count
            If TimeZoneCollection.Item(i).DBTZNo = iTZNo Then
                oPackPtr = TimeZoneCollection.Item(i)
                GetTimeZonePack = oPackPtr
                Exit For
            End If
        Next

    End Function

    ''' <summary>
    ''' Matches on mTZ_No, not on DBTZNo as GetTimeZonePack does, and returns the first match's
    ''' formatted string, or an empty string if nothing matches.
    ''' </summary>
    Private Function GetRestTZString(ByVal iTZno As Integer) As String
        Dim i As Integer

        For i = 1 To TimeZoneCollection.Count
            If TimeZoneCollection.Item(i).mTZ_No = iTZno Then
                Return TimeZoneCollection.Item(i).BuildFormatedString
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' The rows are read by position, oDr(0) to oDr(4), so the SELECT column order must stay
    ''' RestUID, first name, last name, TZNo, DOW. Restrictions reach the key through its group
    ''' (KeyGrpNo to GrpNo), and only restrictions with KeyFlag = 0 are returned.
    ''' </summary>
    Private Function GetGroupUserCollection(ByVal iKeyNo As Integer) As Collection
        Dim cGroupUserCol As New Collection
        Dim i As Integer = 1
        Dim sSQLStr As String = "SELECT DISTINCT Restrictions.RestUID, Users.UserFName, Users.UserLName, "
        Dim oDr As DataRow
        Dim odt As DataTable
        Dim oRestRestPackPtr As rptRestPack

        sSQLStr = sSQLStr & "Restrictions.TZNo, Restrictions.DOW "
        sSQLStr = sSQLStr & " FROM (Restrictions INNER JOIN GroupKeyLists ON Restrictions.KeyGrpNo"
        sSQLStr = sSQLStr & "=GroupKeyLists.GrpNo) INNER JOIN Users ON Restrictions.RestUID = Users.UserID"
        sSQLStr = sSQLStr & " WHERE Restrictions.KeyFlag = 0"
        sSQLStr = sSQLStr & " And GroupKeyLists.KeyNo=" & iKeyNo
        odt = oRptDBMgr.GetReportData(sSQLStr)

        For Each oDr In odt.Rows
            oRestRestPackPtr = New rptRestPack
            oRestRestPackPtr.RestUID = oDr(0)
            oRestRestPackPtr.RestUserFname = oDr(1)
            oRestRestPackPtr.RestUserLName = oDr(2)
            oRestRestPackPtr.RestTZNo = oDr(3)
            oRestRestPackPtr.RestDOW = oDr(4)
            ' Collection keys must be unique, so a running counter supplies the keys "1", "2", and
            ' so on, in row order.
            cGroupUserCol.Add(oRestRestPackPtr, CStr(i))
            i = i + 1
        Next
        Return cGroupUserCol
    End Function

    ''' <summary>
    ''' Returns one display string per key in the group, ordered by key number, with counter keys
    ''' "1", "2", and so on.
    ''' </summary>
    Private Function GetGroupKeyCollection(ByVal iGrpNo As Integer) As Collection
        Dim cGroupKeyCol As New Collection
        Dim i As Integer = 1
        Dim sSQLStr As String = "SELECT Keys.KeyNo, Keys.KeyName "
        Dim oDr As DataRow
        Dim odt As DataTable
        Dim sKeyPart As String

        sSQLStr = sSQLStr & "FROM (GroupKeyLists INNER JOIN Groups ON GroupKeyLists.GrpNo = Groups.GrpNo) "
        sSQLStr = sSQLStr & "INNER JOIN Keys ON GroupKeyLists.KeyNo = Keys.KeyNo"

        sSQLStr = sSQLStr & " WHERE Groups.GrpNo=" & iGrpNo
        sSQLStr = sSQLStr & " Order By  GroupKeyLists.KeyNo"

        odt = oRptDBMgr.GetReportData(sSQLStr)

        For Each oDr In odt.Rows
            ' Key number 7 named Front gives "0007---Front". The number is padded to four digits,
            ' and larger numbers keep all their digits.
            sKeyPart = Format(oDr(0), "0000") & "---" & oDr(1)
            cGroupKeyCol.Add(sKeyPart, CStr(i))
            i = i + 1

        Next
        Return cGroupKeyCol
    End Function

    ''' <summary>
    ''' Produces a parenthesised OR list of time zone numbers. For RParaTZs = {3, 5, 0, ...} the
    ''' result is "(Restrictions.TZNo=3 OR Restrictions.TZNo=5)".
    ''' </summary>
    Private Function GetTZSubString() As String

        Dim iItem, iTZNo As Integer
        Dim sSubString As String

        ' Only the first entry is checked against 99. A value such as 150 is replaced by 0, while
        ' later entries are used as they are.
        If rptPackPtr.RParaTZs(0) > 99 Then
            iTZNo = 0
        Else
            iTZNo = rptPackPtr.RParaTZs(0)
        End If
        sSubString = "(Restrictions.TZNo=" & iTZNo
        ' Reads up to index 100, so the array must reach that index unless a zero entry ends the
        ' list earlier.
        For iItem = 1 To 100
            iTZNo = rptPackPtr.RParaTZs(iItem)
            If iTZNo = 0 Then
                Exit For
            End If
            sSubString = sSubString & " OR Restrictions.TZNo=" & iTZNo
        Next

        sSubString = sSubString & ")"
        GetTZSubString = sSubString

    End Function

    ''' <summary>
    ''' Chooses the fragment by report type, and each type brings its own lead word. Types 3, 4, 5,
    ''' 19 and 1, 2 start with WHERE, type 6 starts with AND because it is appended to an existing
    ''' WHERE, and type 20 has no lead word, so the caller must supply one. Any other type returns
    ''' an unassigned string.
    ''' </summary>
    Private Function GetReportSubString(ByVal iRptType As Integer) As String
        Dim iKeyNo As Integer
        Dim sSubString As String
        Dim sKeyRingName As String
        Dim iUserFName As String
        Dim i As Integer

        Select Case iRptType
            Case 3, 4
                iKeyNo = rptPackPtr.RParaKeys(0)
                sSubString = " WHERE (Keys.KeyNo=" & iKeyNo
                For i = 1 To 100
                    iKeyNo = rptPackPtr.RParaKeys(i)
                    If iKeyNo = 0 Then Exit For
                    sSubString = sSubString & " OR Keys.KeyNo=" & iKeyNo

                Next
                sSubString = sSubString & ")"
            Case 19
                iKeyNo = rptPackPtr.RParaKeys(0)
                ' Type 19 uses the unqualified KeyNo column, unlike types 3 and 4, which name
                ' Keys.KeyNo.
                sSubString = " WHERE (KeyNo=" & iKeyNo
                For i = 1 To 100
                    iKeyNo = rptPackPtr.RParaKeys(i)
                    If iKeyNo = 0 Then Exit For
                    sSubString = sSubString & " OR KeyNo=" & iKeyNo

                Next
                sSubString = sSubString & ")"
            Case 20
                sKeyRingName = rptPackPtr.RParaKeyRing(0)
                ' Key ring names are text, so single quotes are doubled, and the list ends at the
                ' first empty name.
                sSubString = " (KRKeyName='" & Replace(sKeyRingName, "'", "''") & "'"
                For i = 1 To 100
                    sKeyRingName = rptPackPtr.RParaKeyRing(i)
                    If sKeyRingName = "" Then Exit For
                    sSubString = sSubString & " OR KRKeyName='" & Replace(sKeyRingName, "'", "''") & "'"
                Next
                sSubString = sSubString & ")"
            Case 6
                iKeyNo = rptPackPtr.RParaGrps(0)
                sSubString = " AND (Groups.GrpNo=" & iKeyNo
                For i = 1 To 100
                    iKeyNo = rptPackPtr.RParaGrps(i)
                    If iKeyNo = 0 Then Exit For
                    sSubString = sSubString & " OR Groups.GrpNo=" & iKeyNo
                Next
                sSubString = sSubString & ")"
            Case 5
                iKeyNo = rptPackPtr.RParaGrps(0)
                sSubString = " WHERE (Groups.GrpNo=" & iKeyNo
                For i = 1 To 100
                    iKeyNo = rptPackPtr.RParaGrps(i)
                    If iKeyNo = 0 Then Exit For
                    sSubString = sSubString & " OR Groups.GrpNo=" & iKeyNo
                Next
                sSubString = sSubString & ")"

            Case 1, 2
                iUserFName = rptPackPtr.RParaUsers(0)
                ' User entries are strings turned into numbers with Val, which reads leading
                ' digits only: "12abc" gives 12, and non-numeric text gives 0.
                sSubString = " WHERE (Users.UserID=" & Val(iUserFName)
                For i = 1 To 100
                    iUserFName = rptPackPtr.RParaUsers(i)
                    ' In VB, comparing a String with Nothing is also true for "", so either an
                    ' empty or a missing entry ends the list.
                    If iUserFName = Nothing Then Exit For
                    sSubString = sSubString & " OR Users.UserID=" & Val(iUserFName)

                Next
                sSubString = sSubString & ")"

        End Select

        Return sSubString
    End Function

    ''' <summary>
    ''' Returns "" when the first user entry is missing or empty. Otherwise it returns an AND group
    ''' that matches a user in any of the three user slots of a transaction.
    ''' </summary>
    Private Function BuildTransUserSQL() As String
        Dim i As Integer

        Dim sSubString As String

        Dim iUserNo As Integer

        If rptPackPtr.RParaUsers(0) = Nothing Then Return ""

        iUserNo = CInt(rptPackPtr.RParaUsers(0))
        ' User number 0 matches only a slot whose first-name column is not empty, so unused slots
        ' holding 0 are not counted. Later entries in the list do not get this guard.
        If iUserNo = 0 Then
            sSubString = " AND ((Transactions.User1ID=" & iUserNo & " And Transactions.User1FN <> '') OR "
            sSubString = sSubString & "(Transactions.User2ID = " & iUserNo & " And Transactions.User2FN <> '') OR "
            sSubString = sSubString & "(Transactions.User3ID=" & iUserNo & " And Transactions.User3FN <> '')"
        Else
            ' Opens with "((" and the closing ")" is added after the loop. For users "5" and "8"
            ' the result is " AND ((Transactions.User1ID=5 OR ...User3ID=5) OR
            ' (Transactions.User1ID=8 OR ...User3ID=8))".
            sSubString = " AND ((Transactions.User1ID=" & iUserNo & " OR Transactions.User2ID=" & iUserNo
            sSubString = sSubString & " OR Transactions.User3ID=" & iUserNo & ")"
        End If
        For i = 1 To 100
            If rptPackPtr.RParaUsers(i) = Nothing Then Exit For
            ' CInt raises an error if the entry is not numeric, unlike the Val used in
            ' GetReportSubString.
            iUserNo = CInt(rptPackPtr.RParaUsers(i))
            sSubString = sSubString & " OR (Transactions.User1ID=" & iUserNo & " OR Transactions.User2ID=" & iUserNo
            sSubString = sSubString & " OR Transactions.User3ID=" & iUserNo & ")"
        Next

        sSubString = sSubString & ")"

        Return sSubString
    End Function

    ''' <summary>
    ''' Builds the user filter for a single user number, and its parentheses are complete, unlike
    ''' BuildTransUserSQL, which closes its group after a loop.
    ''' </summary>
    Private Function BuildAuditUserSQL(ByVal iNo As Integer) As String
        Dim sSubString As String

        ' For user 0, two extra alternatives also accept a transaction whose User1ID is 0 when
        ' User3FN is not empty or User3ID is positive.
        If iNo = 0 Then
            sSubString = " AND ((Transactions.User1ID=" & iNo & " And Transactions.User1FN <> '') OR "
            sSubString = sSubString & "(Transactions.User2ID = " & iNo & " And Transactions.User2FN <> '') OR "
            sSubString = sSubString & "(Transactions.User3ID=" & iNo & " And Transactions.User3FN <> '') OR "
            sSubString = sSubString & "(Transactions.User1ID=" & iNo & " And Transactions.User3FN <> '') OR "
            sSubString = sSubString & "(Transactions.User1ID=" & iNo & " And Transactions.User3ID >0)) "
        Else
            sSubString = " AND (Transactions.User1ID=" & iNo & " OR Transactions.User2ID=" & iNo
            sSubString = sSubString & " OR Transactions.User3ID=" & iNo & ")"
        End If

        Return sSubString


    End Function

    Private Function BuildTransKeySQL() As String
        Dim i As Integer

        Dim sSubString As String
        Dim iKeyNo As Integer

        ' A first entry equal to Nothing, which is 0 for a numeric element, means no key filter
        ' and gives "".
        If rptPackPtr.RParaKeys(0) = Nothing Then Return ""

        iKeyNo = rptPackPtr.RParaKeys(0)
        sSubString = " AND (Transactions.KeyNo=" & iKeyNo
        For i = 1 To 100
            iKeyNo = rptPackPtr.RParaKeys(i)
            If iKeyNo = 0 Then Exit For
            sSubString = sSubString & " OR Transactions.KeyNo=" & iKeyNo

        Next
        sSubString = sSubString & ")"
        Return sSubString
    End Function

    ''' <summary>
    ''' Notes and comments are separate filters, each ANDed in its own parenthesised OR list. The
    ''' comment part is added even when there is no note filter, and the result is "" only when both
    ''' lists are empty.
    ''' </summary>
    Private Function BuildTransNoteSQL() As String
        Dim i As Integer
        Dim sSubString As String
        Dim sFilterValue As String

        If rptPackPtr.RParaNotes(0) = Nothing Then
            sSubString = ""
        Else
            sFilterValue = rptPackPtr.RParaNotes(0)
            sSubString = " AND (Transactions.Note1='" & Replace(sFilterValue, "'", "''") & "'"

            For i = 1 To 100
                sFilterValue = rptPackPtr.RParaNotes(i)

                If sFilterValue = "" Then
                    Exit For
                End If
                sSubString = sSubString & " OR Transactions.Note1='" & Replace(sFilterValue, "'", "''") & "'"
            Next
            sSubString = sSubString & ")"
        End If

        ' The empty Then branch means a missing first comment adds nothing.
        If rptPackPtr.RParaComment(0) = Nothing Then
        Else
            sFilterValue = rptPackPtr.RParaComment(0)
            sSubString = sSubString & " AND (Transactions.Comment='" & Replace(sFilterValue, "'", "''") & "'"

            For i = 1 To 100
                sFilterValue = rptPackPtr.RParaComment(i)

                If sFilterValue = "" Then
                    Exit For
                End If
                sSubString = sSubString & " OR Transactions.Comment='" & Replace(sFilterValue, "'", "''") & "'"
            Next
            sSubString = sSubString & ")"
        End If

        BuildTransNoteSQL = sSubString

    End Function

    Private Function BuildTransWorkOrderSQL() As String
        Dim i As Integer

        Dim sSubString As String
        ' Work order numbers are text, so this variable holds strings and each value is quoted
        ' with single quotes doubled.
        Dim iKeyNo As String

        If rptPackPtr.RParaWorkOrders(0) = Nothing Then Return ""

        iKeyNo = rptPackPtr.RParaWorkOrders(0)
        sSubString = " AND (Transactions.WorkOrderNum='" & Replace(iKeyNo, "'", "''") & "'"
        For i = 1 To 100
            iKeyNo = rptPackPtr.RParaWorkOrders(i)
            ' The list ends at the first empty entry.
            If iKeyNo = "" Then Exit For
            sSubString = sSubString & " OR Transactions.WorkOrderNum='" & Replace(iKeyNo, "'", "''") & "'"

        Next
        sSubString = sSubString & ")"
        Return sSubString
    End Function

    ''' <summary>
    ''' Builds the transaction date and time WHERE clause from the form's date pickers together with
    ''' the start and end times in rptPackPtr. The date is built by hand as month/day/year without
    ''' zero padding, for example 3/7/ followed by the year.
    ''' </summary>
    Private Function BuildTransInconKeyDateTimeSQL() As String

        Dim sTempStr As String

        Dim sTranDevDayTimeSQL As String

        Dim sStartDate As String
        Dim sEndDate As String

        Dim iDay As Integer
        Dim iMonth As Integer

        iDay = DateAndTime.Day(Me.dtpRStartDate.Value)
        iMonth = Month(Me.dtpRStartDate.Value)
        sStartDate = iMonth & "/" & iDay & "/" & Year(Me.dtpRStartDate.Value)

        iDay = DateAndTime.Day(Me.dtpREndDate.Value)
        iMonth = Month(Me.dtpREndDate.Value)
        sEndDate = iMonth & "/" & iDay & "/" & Year(Me.dtpREndDate.Value)

        If Not SQLServerFlag Then
            ' A start time equal to Nothing (midnight) with an end time of 11:59:59 PM means whole
            ' days, so a plain BETWEEN on the date is enough and no time test is needed.
            If rptPackPtr.RStartTime = Nothing And rptPackPtr.REndTime = #11:59:59 PM# Then
                sTempStr = " WHERE (Transactions.TrDate Between #" & sStartDate & "# AND #"
                sTempStr = sTempStr & sEndDate & "#) "
                sTranDevDayTimeSQL = ""
            Else
                ' Otherwise three parts are ORed: start-date rows at or after the start time,
                ' end-date rows at or before the end time, and any row on a date strictly between.
                ' From day 1 08:00 to day 3 17:00, that gives day 1 from 08:00, all of day 2, and
                ' day 3 until 17:00.
                sTempStr = " WHERE (((TrDate=#" & sStartDate & "# AND "
                sTempStr = sTempStr & "TrTime>=#" & rptPackPtr.RStartTime.ToLongTimeString
                sTempStr = sTempStr & "#) OR (TrDate=#" & sEndDate & "# AND "
                sTempStr = sTempStr & "TrTime<=#" & rptPackPtr.REndTime.ToLongTimeString
                sTempStr = sTempStr & "#))"
                ' This fragment closes the outer parenthesis opened by " WHERE (((", so it must
                ' always follow sTempStr.
                sTranDevDayTimeSQL = " OR (TrDate>#" & sStartDate & "# AND "
                sTranDevDayTimeSQL = sTranDevDayTimeSQL & "TrDate<#" & sEndDate & "#))"

            End If
        Else

            If rptPackPtr.RStartTime = Nothing And rptPackPtr.REndTime = #11:59:59 PM# Then
                sTempStr = " WHERE (Transactions.TrDate Between '" & sStartDate & "' AND '"
                sTempStr = sTempStr & sEndDate & "') "
                sTranDevDayTimeSQL = ""
            Else
                sTempStr = " WHERE (((TrDate='" & sStartDate & "' AND "
                ' SQL Server compares TrTime against the date followed by the time, not against
                ' the time alone as the # form does.
                sTempStr = sTempStr & "TrTime>='" & sStartDate & " " & rptPackPtr.RStartTime.ToLongTimeString
                sTempStr = sTempStr & "') OR (TrDate='" & sEndDate & "' AND "
                sTempStr = sTempStr & "TrTime<='" & sEndDate & " " & rptPackPtr.REndTime.ToLongTimeString
                sTempStr = sTempStr & "'))"
                sTranDevDayTimeSQL = " OR (TrDate>'" & sStartDate & "' AND "
                sTranDevDayTimeSQL = sTranDevDayTimeSQL & "TrDate<'" & sEndDate & "'))"
            End If
        End If

        BuildTransInconKeyDateTimeSQL = sTempStr & sTranDevDayTimeSQL
    End Function

    ''' <summary>
    ''' RNoteType 0 accepts every event. Type 1 accepts only events whose GetKeyOutEventFlag result
    ''' is 0, and type 2 only those whose result is 1. Any other type leaves the Boolean result at
    ''' its default of False.
    ''' </summary>
    Private Function getValidNoteFlag(ByVal iEventCode As Integer) As Boolean

        Dim iKeyOutEventFlag As Integer

        '0:all,
        '1:real key event
        '2:Tool Access
        If rptPackPtr.RNoteType = 0 Then
            getValidNoteFlag = True
            Exit Function
        End If

        iKeyOutEventFlag = GetKeyOutEventFlag(iEventCode)

        If rptPackPtr.RNoteType = 1 Then
            If iKeyOutEventFlag = 0 Then
                getValidNoteFlag = True
            Else
                getValidNoteFlag = False
            End If
        Else
            If rptPackPtr.RNoteType = 2 Then
                If iKeyOutEventFlag = 1 Then
                    getValidNoteFlag = True
                Else
                    getValidNoteFlag = False
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Decides for one transaction row whether its date and time fall within the report range. On
    ''' SQL Server it tests only when TestTimeFlag is set by BuildSQLTranDateTimeSQL. The other path
    ''' ignores that flag and uses the report start and end times.
    ''' </summary>
    Private Function GetValidDTFlag(ByVal iDate As Date, ByVal iTime As Date) As Boolean
        Dim bGetRecord As Boolean

        bGetRecord = False
        If SQLServerFlag Then
            If TestTimeFlag = True Then
                'in these cases will need to check iTime to see if between
                'two parts, start time and midnight, midnight and end filter time
                If rptPackPtr.RStartTime = Nothing And rptPackPtr.REndTime = #11:59:59 PM# Then ''only need to check
                    'the Device Time Filter if time range is
                    'All day

                    If rptPackPtr.RStartFilterTime < rptPackPtr.REndFilterTime Then
                        ' Normal window: for a filter of 08:00 to 17:00, a row at 12:00 passes and
                        ' a row at 20:00 fails.
                        If iTime >= rptPackPtr.RStartFilterTime And iTime <= rptPackPtr.REndFilterTime Then
                            bGetRecord = True
                        End If

                    End If

                    ' Window that crosses midnight: for a filter of 22:00 to 06:00, rows at 23:00
                    ' or 05:00 pass and a row at 12:00 fails. When the filter start equals the
                    ' filter end, neither branch runs and the row is rejected.
                    If rptPackPtr.RStartFilterTime > rptPackPtr.REndFilterTime Then
                        If iTime >= rptPackPtr.RStartFilterTime Or iTime <= rptPackPtr.REndFilterTime Then
                            bGetRecord = True
                        End If
                    End If

                Else 'user time range is not 24 hours

                    ' On the start date, a row must also be at or after the report start time, in
                    ' addition to the device filter window.
                    If iDate = rptPackPtr.RStartDate Then

                        If rptPackPtr.RStartFilterTime < rptPackPtr.REndFilterTime Then
                            If iTime >= rptPackPtr.RStartTime And iTime >= rptPackPtr.RStartFilterTime And iTime <= rptPackPtr.REndFilterTime Then
                                bGetRecord = True
                            End If

                        End If

                        If rptPackPtr.RStartFilterTime > rptPackPtr.REndFilterTime Then
                            If (iTime >= rptPackPtr.RStartFilterTime Or iTime <= rptPackPtr.REndFilterTime) And iTime >= rptPackPtr.RStartTime Then
                                bGetRecord = True
                            End If
                        End If

                    Else

                        ' On the end date, a row must also be at or before the report end time.
                        If iDate = rptPackPtr.REndDate Then


                            If rptPackPtr.RStartFilterTime < rptPackPtr.REndFilterTime Then

                                If iTime <= rptPackPtr.REndTime And iTime >= rptPackPtr.RStartFilterTime And iTime <= rptPackPtr.REndFilterTime Then
                                    bGetRecord = True
                                End If
                            End If

                            If rptPackPtr.RStartFilterTime > rptPackPtr.REndFilterTime Then
                                If (iTime >= rptPackPtr.RStartFilterTime Or iTime <= rptPackPtr.REndFilterTime) And iTime <= rptPackPtr.REndTime Then
                                    bGetRecord = True
                                End If
                            End If

                        Else

                            'days between the start date and the end date
                            If rptPackPtr.RStartFilterTime < rptPackPtr.REndFilterTime Then
                                ' Dates strictly between the start and end dates are checked only
                                ' against the device filter window.
                                If iTime >= rptPackPtr.RStartFilterTime And iTime <= rptPackPtr.REndFilterTime Then
                                    bGetRecord = True
                                End If
                            End If

                            If rptPackPtr.RStartFilterTime > rptPackPtr.REndFilterTime Then
                                If iTime >= rptPackPtr.RStartFilterTime Or iTime <= rptPackPtr.REndFilterTime Then
                                    bGetRecord = True
                                End If
                            End If


                        End If
                    End If

                End If


            Else
                'TestTimeFlag is set to false, no need to check the time

                bGetRecord = True
            End If

        Else
            ' Non-SQL Server path: a whole-day report range or a whole-day filter window accepts
            ' the row without looking at its time.
            If rptPackPtr.RStartTime = Nothing And rptPackPtr.REndTime = #11:59:59 PM# Then
                bGetRecord = True
            Else

                If rptPackPtr.RStartFilterTime = Nothing And rptPackPtr.REndFilterTime = #11:59:59 PM# Then

                    bGetRecord = True
                Else

                    ' When the range starts and ends on the same date, the row must lie between
                    ' the start and end times.
                    If iDate = rptPackPtr.RStartDate And iDate = rptPackPtr.REndDate Then
                        If iTime >= rptPackPtr.RStartTime And iTime <= rptPackPtr.REndTime Then
                            bGetRecord = True
                        End If
                    Else

                        ' Across several dates, only the first date tests the start time and only
                        ' the last date tests the end time. Dates in between always pass.
                        If iDate = rptPackPtr.RStartDate Then
                            If iTime >= rptPackPtr.RStartTime Then
                                bGetRecord = True
                            End If
                        ElseIf iDate = rptPackPtr.REndDate Then
                            If iTime <= rptPackPtr.REndTime Then
                                bGetRecord = True
                            End If

                        Else
                            bGetRecord = True
                        End If
                    End If

                End If
            End If
        End If

        GetValidDTFlag = bGetRecord
    End Function

    ''' <summary>
    ''' Builds the SQL Server WHERE clause on date and time, followed by the day-of-week fragment
    ''' from GetDOWSQL. It also sets TestTimeFlag, which tells GetValidDTFlag whether each row still
    ''' needs a device time check.
    ''' </summary>
    Private Function BuildSQLTranDateTimeSQL() As String

        Dim sTempStr As String

        Dim sTranDevDayTimeSQL As String

        Dim sStartDate As String
        Dim sEndDate As String

        Dim iDay As Integer
        Dim iMonth As Integer
        Dim sDOWSQL As String


        iDay = DateAndTime.Day(Me.dtpRStartDate.Value)
        iMonth = Month(Me.dtpRStartDate.Value)
        sStartDate = iMonth & "/" & iDay & "/" & Year(Me.dtpRStartDate.Value)

        iDay = DateAndTime.Day(Me.dtpREndDate.Value)
        iMonth = Month(Me.dtpREndDate.Value)
        sEndDate = iMonth & "/" & iDay & "/" & Year(Me.dtpREndDate.Value)

        ' For whole-day report times the query filters by date only. A row-by-row time test is
        ' then needed only if the device filter window is narrower than a full day.
        If rptPackPtr.RStartTime = Nothing And rptPackPtr.REndTime = #11:59:59 PM# Then
            sTempStr = " WHERE (Transactions.TrDate Between '" & sStartDate & "' AND '"
            sTempStr = sTempStr & sEndDate & "') "
            sTranDevDayTimeSQL = ""
            If rptPackPtr.RStartFilterTime = Nothing And rptPackPtr.REndFilterTime = #11:59:59 PM# Then

                TestTimeFlag = False
            Else


                TestTimeFlag = True

            End If
        Else
            If rptPackPtr.RStartFilterTime = Nothing And rptPackPtr.REndFilterTime = #11:59:59 PM# Then
                TestTimeFlag = False
                ' A range spanning more than one day uses the three-part start-day, end-day and
                ' between-days form, the same one BuildTransInconKeyDateTimeSQL uses.
                If DateDiff(DateInterval.Day, rptPackPtr.RStartDate, rptPackPtr.REndDate) > 0 Then
                    sTempStr = " WHERE (((TrDate='" & sStartDate & "' AND "
                    sTempStr = sTempStr & "TrTime>='" & sStartDate & " " & rptPackPtr.RStartTime.ToLongTimeString
                    sTempStr = sTempStr & "') OR (TrDate='" & sEndDate & "' AND "
                    sTempStr = sTempStr & "TrTime<='" & sEndDate & " " & rptPackPtr.REndTime.ToLongTimeString
                    sTempStr = sTempStr & "'))"
                    sTranDevDayTimeSQL = " OR (TrDate>'" & sStartDate & "' AND "
                    sTranDevDayTimeSQL = sTranDevDayTimeSQL & "TrDate<'" & sEndDate & "'))"
                Else
                    ' On a single day, both times apply to the same date, and the lone ")" below
                    ' closes the "(" opened here.
                    sTempStr = " WHERE (TrDate='" & sStartDate & "' AND "
                    sTempStr = sTempStr & "TrTime>='" & sStartDate & " " & rptPackPtr.RStartTime.ToLongTimeString
                    sTempStr = sTempStr & "' AND "
                    sTempStr = sTempStr & "TrTime<='" & sStartDate & " " & rptPackPtr.REndTime.ToLongTimeString
                    sTempStr = sTempStr & "'"
                    sTranDevDayTimeSQL = ")"
                End If
            Else
                '	Here is the main part which gets the record not by the user selected StartTime, EndTime,
                'which will be used to search All possible records in the transaction table,
                'Then check record by record of the DB, If test date and time is in the time range
                'Same as the way the time zone used to be.
                If rptPackPtr.RStartFilterTime < rptPackPtr.REndFilterTime Then
                    ' When a device filter window is set, the query selects every row in the date
                    ' range, and GetValidDTFlag later applies both the report times and the window
                    ' row by row.
                    sTempStr = " WHERE (Transactions.TrDate Between '" & sStartDate & "' AND '"
                    sTempStr = sTempStr & sEndDate & "') "
                    sTranDevDayTimeSQL = ""
                    TestTimeFlag = True
                End If

                ' A window that crosses midnight builds the same date-only query, because the wrap
                ' is handled in GetValidDTFlag.
                If rptPackPtr.RStartFilterTime > rptPackPtr.REndFilterTime Then
                    sTempStr = " WHERE (Transactions.TrDate Between '" & sStartDate & "' AND '"
                    sTempStr = sTempStr & sEndDate & "') "
                    sTranDevDayTimeSQL = ""
                    TestTimeFlag = True
                End If
            End If
        End If
        ' The day-of-week fragment is appended after the date clause and any closing parenthesis.
        sDOWSQL = GetDOWSQL()

        BuildSQLTranDateTimeSQL = sTempStr & sTranDevDayTimeSQL & sDOWSQL
    End Function

End Class
