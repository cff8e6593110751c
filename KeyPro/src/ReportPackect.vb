' Builds the plain-text pieces of a printed report: a title, creation and database sub-headers,
' filter sub-title lines, column headings, one formatted detail line per record, and closing
' lines. Callers fill the public fields first, above all CurrentReportType and the RPara* filter
' arrays, because every builder branches on CurrentReportType and reads those fields.
' LoadSubTitles must run before RptSubTitlePack is read, since it replaces that collection with
' freshly keyed lines. ReportDetailsLine takes one record from RptDetailPack and passes it to that
' record's own packet class for formatting. All label text comes from gf_Get_GlobalString by
' numeric id, and Option Strict Off lets the late-bound RptDetailPack indexing and the implicit
' conversions compile.
Option Strict Off
Option Explicit On

Public Class ReportPackect
    ''' <summary>
    ''' Picks the branch taken by ReportTitle, LoadSubTitles, ReportHeader and ReportDetailsLine, so
    ''' set it before calling any of them. Its default of 0 matches no enum member: ReportTitle then
    ''' returns only a line break, ReportHeader and ReportDetailsLine return Nothing, and
    ''' LoadSubTitles leaves the collection empty.
    ''' </summary>
    Public CurrentReportType As ReportType
    ''' <summary>
    ''' Members are numbered explicitly from 1 to 23, and no member has the value 0, so an unset
    ''' CurrentReportType falls through every Select Case.
    ''' </summary>
    Public Enum ReportType
        DBUserSummary = 1
        DBUserDetail = 2
        DBKeyList = 3
        DBKeyDetail = 4
        DBGroups = 5
        DBGroupUsers = 6
        DBTimeZones = 7
        TransTrans = 8
        TransUsers = 9
        TransKeys = 10
        TransInconsistKeys = 11
        TransAlarms = 12
        LiveKeyInventory = 13
        LiveKeyInUse = 14
        TransNoteUsers = 15
        TransNoteKeys = 16
        TransNoteWorkOrder = 17
        TransNoteNote = 18
        IndividualKey = 19
        IndividualKeyRing = 20
        LiveKeySystemStatus = 21
        DBKeyReasons = 22
        DBKeyReservation = 23
    End Enum

    'Report Header Info
    Public Createby As String
    ''' <summary>
    ''' Joined to its label with the default Date-to-String conversion in ReportSubHeader1, so the
    ''' printed format follows that conversion and not a fixed pattern.
    ''' </summary>
    Public CreateTime As System.DateTime
    ''' <summary>
    ''' ReportSubHeader2 prints this value and ReportDBSN back to back with no separator between
    ''' them.
    ''' </summary>
    Public ReportDBName As String
    Public ReportDBSN As String

    'Report SubTitle for DBTransQueryFormControl
    Public RptSubTitlePack As Collection
    'Report Detail Management
    Public RptDetailPack As Object
    Public ReportCompany As String = "Example Security Systems Inc."
    'Reporty Subtitle or detail
    Public RParaGrps(100) As Integer
    ''' <summary>
    ''' User filter values start at index 0. LoadSubTitles treats an empty or Nothing entry as the
    ''' end of the list and reads only indexes 0 to 100, so entries above 100 never reach a
    ''' sub-title line even though the array has 2001 slots.
    ''' </summary>
    Public RParaUsers(2000) As String
    ''' <summary>
    ''' Key filter values are zero-terminated: a 0 at index 0 prints the "any" text, and a 0 at a
    ''' later index ends the list. Example: {12, 7, 0, 5} prints "12, 7", and the 5 is never shown.
    ''' </summary>
    Public RParaKeys(100) As Integer
    ''' <summary>
    ''' Time-zone filter values follow the same zero-terminated rule. A first value above 99 is
    ''' printed as 0 by LoadSubTitles, and later values are printed as stored.
    ''' </summary>
    Public RParaTZs(100) As Integer
    ''' <summary>
    ''' Each row pairs a value in column 0 with display text in column 1. GetEventSubTitle converts
    ''' column 0 with CDbl and stops at the first row that gives 0, so column 0 must hold numeric
    ''' text or the conversion throws InvalidCastException. All 21 rows can be read.
    ''' </summary>
    Public RParaEvents(20, 1) As String
    ''' <summary>
    ''' RParaKeyRing, RParaWorkOrders, RParaNotes and RParaComment are string lists read the same
    ''' way: an empty or Nothing first entry prints the "any" text, and the first empty entry after
    ''' that ends the list.
    ''' </summary>
    Public RParaKeyRing(100) As String
    Public RParaWorkOrders(100) As String
    Public RParaNotes(100) As String
    ''' <summary>
    ''' Read only for the TransNoteNote report, where it becomes the sixth sub-title line.
    ''' </summary>
    Public RParaComment(100) As String
    ''' <summary>
    ''' Seven day flags at indexes 0 to 6. GetTransDOW adds the label for each index whose value is
    ''' above zero and joins the labels in index order.
    ''' </summary>
    Public RParaDOW(6) As Integer
    ''' <summary>
    ''' Printed as a "start-end" range in the transaction date line. For DBKeyReservation, a default
    ''' (Nothing) RStartDate prints the "any" text instead, and REndDate is then not shown at all.
    ''' </summary>
    Public RStartDate, REndDate As System.DateTime
    ''' <summary>
    ''' Printed as "start-end" in the transaction time line with the default Date-to-String
    ''' conversion. An unset value prints the default DateTime.
    ''' </summary>
    Public RStartTime, REndTime As System.DateTime
    ''' <summary>
    ''' When the start is the default DateTime and the end equals the literal #11:59:59 PM#, the
    ''' daily filter line shows text 2118 instead of the range.
    ''' </summary>
    Public RStartFilterTime, REndFilterTime As System.DateTime
    ''' <summary>
    ''' GetKeyAccLevel maps RDBKeyAccLevel 0, 1 and 2 to fixed labels. GetUserAccLevel prints "any"
    ''' for 0 and otherwise a label followed by the number.
    ''' </summary>
    Public RDBKeyAccLevel, RDBUserAccLevel As Integer
    ''' <summary>
    ''' Printed minus one by GetUserDept, so a stored 5 appears as 4. A value of 0 prints the "any"
    ''' text.
    ''' </summary>
    Public RDBDeptID As Integer
    Public RDBDeactiveDate As System.DateTime
    ''' <summary>
    ''' Text placed before RDBDeactiveDate in the deactivation sub-title. When it is empty or
    ''' Nothing, the date is ignored and text 2118 is shown instead.
    ''' </summary>
    Public RDBDeactiveEquel As String
    ''' <summary>
    ''' RDBDisableUserFlag adds a fifth user sub-title line and moves the DBUserDetail time-zone
    ''' line from key "5" to key "6".
    ''' </summary>
    Public RDBDisableUserFlag, LiveKeySortFlag As Boolean
    Public RNoteType As Integer
    Public colReportDetailLine As Collection
    ''' <summary>
    ''' Appended to the first closing line by ReportEndHeader1.
    ''' </summary>
    Public RecordCount As Integer
    ''' <summary>
    ''' Switches the second-name column heading between texts 2148/2157 and 2149 in several report
    ''' headers. It is also passed on to most of the detail-line formatters.
    ''' </summary>
    Public AutoFlag As Boolean
    ''' <summary>
    ''' Used only for LiveKeySystemStatus, where it replaces the normal column headings with the
    ''' ones built by GetLiveKeyAlarmHeader.
    ''' </summary>
    Public LiveKeyAlarmHeaderFlag As Boolean
    Public RKeyRestrctionFlag As Boolean
    Public RKeySecondUserFlag As Boolean
    Public RUserInfoFlag As Boolean


    Private UserS1 As String

    ''' <summary>
    ''' Maps CurrentReportType to a single title string. The four note types share text 2101 and add
    ''' "-" plus a second label, and both individual types do the same with text 2105. Example:
    ''' TransNoteKeys gives text(2101) &amp; "-" &amp; text(2043) &amp; vbCrLf. The result always
    ''' ends in vbCrLf, even when no case matches and the title part is empty.
    ''' </summary>
    Public Function ReportTitle() As String
        Dim TitleStr As String = ""
        Dim TmpStr1, tmpstr2, tmpstr3, tmpstr4, tmpstr5 As String
        Select Case CurrentReportType
            Case ReportType.DBGroups
                TitleStr = gf_Get_GlobalString(CStr(2090))
            Case ReportType.DBGroupUsers
                TitleStr = gf_Get_GlobalString(CStr(2091))
            Case ReportType.DBKeyDetail
                TitleStr = gf_Get_GlobalString(CStr(2092))
            Case ReportType.DBKeyList
                TitleStr = gf_Get_GlobalString(CStr(2093))
            Case ReportType.DBTimeZones
                TitleStr = gf_Get_GlobalString(CStr(2094))
            Case ReportType.DBUserDetail
                TitleStr = gf_Get_GlobalString(CStr(2095))
            Case ReportType.DBUserSummary
                TitleStr = gf_Get_GlobalString(CStr(2096))
            Case ReportType.LiveKeyInUse
                TitleStr = gf_Get_GlobalString(CStr(2097))
            Case ReportType.LiveKeyInventory
                TitleStr = gf_Get_GlobalString(CStr(2098))
            Case ReportType.TransInconsistKeys
                TitleStr = gf_Get_GlobalString(CStr(2099))
            Case ReportType.TransKeys
                TitleStr = gf_Get_GlobalString(CStr(2100))
            Case ReportType.TransNoteKeys
                TmpStr1 = gf_Get_GlobalString(CStr(2043))
                TitleStr = gf_Get_GlobalString(CStr(2101))
                TitleStr = System.Convert.ToString(TitleStr & "-" & TmpStr1)
            Case ReportType.TransNoteNote
                tmpstr2 = gf_Get_GlobalString(CStr(2046))
                TitleStr = gf_Get_GlobalString(CStr(2101))
                TitleStr = System.Convert.ToString(TitleStr & "-" & tmpstr2)
            Case ReportType.TransNoteUsers
                tmpstr3 = gf_Get_GlobalString(CStr(2044))
                TitleStr = gf_Get_GlobalString(CStr(2101))
                TitleStr = System.Convert.ToString(TitleStr & "-" & tmpstr3)
            Case ReportType.TransNoteWorkOrder
                tmpstr4 = gf_Get_GlobalString(CStr(2045))
                TitleStr = gf_Get_GlobalString(CStr(2101))
                TitleStr = System.Convert.ToString(TitleStr & "-" & tmpstr4)
            Case ReportType.TransTrans
                TitleStr = gf_Get_GlobalString(CStr(2102))
            Case ReportType.TransUsers
                TitleStr = gf_Get_GlobalString(CStr(2103))
            Case ReportType.TransAlarms
                TitleStr = gf_Get_GlobalString(CStr(2104))
            Case ReportType.IndividualKey
                tmpstr5 = gf_Get_GlobalString(CStr(2614))
                TitleStr = gf_Get_GlobalString(CStr(2105))
                TitleStr = TitleStr & "-" & tmpstr5
            Case ReportType.IndividualKeyRing
                tmpstr5 = gf_Get_GlobalString(CStr(2615))
                TitleStr = gf_Get_GlobalString(CStr(2105))
                TitleStr = TitleStr & "-" & tmpstr5
            Case ReportType.LiveKeySystemStatus
                TitleStr = gf_Get_GlobalString(CStr(2610))
            Case ReportType.DBKeyReasons
                TitleStr = gf_Get_GlobalString(CStr(2752))
            Case ReportType.DBKeyReservation
                TitleStr = gf_Get_GlobalString(CStr(3702))
        End Select
        ' Added after the Select so every title, including an empty one, ends its line.
        ReportTitle = TitleStr & vbCrLf
    End Function
    ''' <summary>
    ''' Returns two lines, each indented with 50 spaces and written as "label: value" followed by
    ''' vbCrLf. The first line shows Createby and the second shows CreateTime.
    ''' </summary>
    Public Function ReportSubHeader1() As String
        Dim Str1 As String
        Dim tmpstr As String
        tmpstr = gf_Get_GlobalString(CStr(2106))
        Str1 = Space(50) & tmpstr & ": " & Me.Createby & vbCrLf
        tmpstr = gf_Get_GlobalString(CStr(2107))
        Str1 = Str1 & Space(50) & tmpstr & ": " & Me.CreateTime & vbCrLf
        ReportSubHeader1 = Str1
    End Function
    ''' <summary>
    ''' Returns one "label: value" line whose value is ReportDBName and ReportDBSN joined directly.
    ''' Example: "A" and "B" print as "label: AB".
    ''' </summary>
    Public Function ReportSubHeader2() As String
        Dim tmpStr As String
        tmpStr = gf_Get_GlobalString(CStr(2108))
        ReportSubHeader2 = tmpStr & ": " & Me.ReportDBName & Me.ReportDBSN & vbCrLf
    End Function

    ''' <summary>
    ''' Rebuilds RptSubTitlePack on every call, adding one "label: value" line per shown filter
    ''' under string keys "1", "2" and so on, in display order. Collection.Add throws if a key
    ''' repeats, so each branch must keep its keys distinct. The transaction branches start at "5"
    ''' because LoadTransDateTimeSubTitle has already used "1" to "4". Types with no case here, such
    ''' as DBTimeZones, DBKeyReasons or the live-key types, leave the collection empty.
    ''' </summary>
    Public Sub LoadSubTitles()

        ' A fresh collection drops the previous report's lines and frees the keys, so the Add
        ' calls below cannot clash with keys from an earlier call.
        Me.RptSubTitlePack = New Collection

        Dim tmpstring, CurrentString, AnyString As String
        Dim i As Integer

        ' Fetched once and used for every list whose first entry is zero or empty, and for an
        ' unset reservation start date.
        AnyString = gf_Get_GlobalString(CStr(2119))
        Select Case Me.CurrentReportType
            ' Key-list reports get a key filter line under key "1" and a key access-level line
            ' under key "2".
            Case ReportType.DBKeyDetail, ReportType.DBKeyList
                tmpstring = SubTitleKeys()
                ' A zero at index 0 means no keys were chosen. Otherwise the first key is printed,
                ' and the loop adds ", " and each following key up to the first zero.
                If Me.RParaKeys(0) = 0 Then
                    tmpstring = tmpstring & ": " & AnyString
                Else
                    tmpstring = tmpstring & ": " & Me.RParaKeys(0)
                    ' Counting 1 To 100 covers every remaining slot of the 101-element array, so
                    ' the loop cannot run past index 100 even when no terminating zero exists.
                    For i = 1 To 100
                        If Me.RParaKeys(i) = 0 Then Exit For
                        tmpstring = tmpstring & ", " & Me.RParaKeys(i)
                    Next i
                End If
                Me.RptSubTitlePack.Add(tmpstring, "1")

                tmpstring = SubTitleKeyAccLevel()
                CurrentString = Me.GetKeyAccLevel
                tmpstring = tmpstring & ": " & CurrentString
                RptSubTitlePack.Add(tmpstring, "2")
            ' Same key list as above, but this report adds no access-level line.
            Case ReportType.IndividualKey
                tmpstring = SubTitleKeys()
                If Me.RParaKeys(0) = 0 Then
                    tmpstring = tmpstring & ": " & AnyString
                Else
                    tmpstring = tmpstring & ": " & Me.RParaKeys(0)
                    For i = 1 To 100
                        If Me.RParaKeys(i) = 0 Then Exit For
                        tmpstring = tmpstring & ", " & Me.RParaKeys(i)
                    Next i
                End If
                Me.RptSubTitlePack.Add(tmpstring, "1")
            ' String counterpart of the key list: an empty RParaKeyRing(0) prints the "any" text,
            ' and the first empty entry ends the list.
            Case ReportType.IndividualKeyRing
                tmpstring = SubTitleKeyRings()
                If RParaKeyRing(0) = "" Then
                    tmpstring = tmpstring & ": " & AnyString
                Else
                    tmpstring = tmpstring & ": " & Me.RParaKeyRing(0)
                    For i = 1 To 100
                        If Me.RParaKeyRing(i) = "" Then Exit For
                        tmpstring = tmpstring & ", " & Me.RParaKeyRing(i)
                    Next i
                End If
                Me.RptSubTitlePack.Add(tmpstring, "1")
            ' Group reports show only the zero-terminated group list, under key "1".
            Case ReportType.DBGroupUsers, ReportType.DBGroups
                tmpstring = SubTitleGrps()
                If Me.RParaGrps(0) = 0 Then
                    tmpstring = tmpstring & ": " & AnyString
                Else
                    tmpstring = tmpstring & ": " & Me.RParaGrps(0)
                    For i = 1 To 100
                        If Me.RParaGrps(i) = 0 Then Exit For
                        tmpstring = tmpstring & ", " & Me.RParaGrps(i)
                    Next i
                End If
                Me.RptSubTitlePack.Add(tmpstring, "1")
            ' User reports always add keys "1" to "4" (users, access level, department,
            ' deactivation). Key "5" is added only when the disable flag is set. DBUserDetail then
            ' adds the time-zone line under the next free key.
            Case ReportType.DBUserDetail, ReportType.DBUserSummary
                tmpstring = SubTitleUsers()
                ' Comparing a String to Nothing with = is true for both Nothing and "", so either
                ' one means no user filter.
                If Me.RParaUsers(0) = Nothing Then
                    tmpstring = tmpstring & ": " & AnyString
                Else
                    tmpstring = tmpstring & ": " & Me.RParaUsers(0)
                    ' Stops at index 100 even though RParaUsers has 2001 slots.
                    For i = 1 To 100
                        If Me.RParaUsers(i) = Nothing Then Exit For
                        tmpstring = tmpstring & ", " & Me.RParaUsers(i)
                    Next i
                End If
                Me.RptSubTitlePack.Add(tmpstring, "1")

                tmpstring = SubTitleUserAccLevel()
                CurrentString = Me.GetUserAccLevel
                tmpstring = tmpstring & " : " & CurrentString
                Me.RptSubTitlePack.Add(tmpstring, "2")

                tmpstring = SubtitleUserDeptID()
                CurrentString = Me.GetUserDept()
                tmpstring = tmpstring & " : " & CurrentString
                Me.RptSubTitlePack.Add(tmpstring, "3")

                tmpstring = SubtitleUserDeactive()
                CurrentString = Me.GetUserDecative
                tmpstring = tmpstring & ": " & CurrentString
                Me.RptSubTitlePack.Add(tmpstring, "4")

                ' The disabled-user line is added only when the flag is set. In that case
                ' GetDisAbleUser always returns text 2502.
                If Me.RDBDisableUserFlag Then
                    tmpstring = SubtitleUserDisAbled()
                    CurrentString = Me.GetDisAbleUser
                    tmpstring = tmpstring & ": " & CurrentString
                    Me.RptSubTitlePack.Add(tmpstring, "5")
                End If

                ' Only the detail report lists time zones; the summary stops after the user lines.
                If Me.CurrentReportType = ReportType.DBUserDetail Then
                    tmpstring = SubTitleTZs()
                    If Me.RParaTZs(0) = 0 Then
                        tmpstring = tmpstring & ": " & AnyString
                    Else
                        ' A first time-zone value above 99 prints as 0. Example: 120 gives ": 0",
                        ' while 5 gives ": 5".
                        If Me.RParaTZs(0) > 99 Then
                            tmpstring = tmpstring & ": " & 0
                        Else
                            tmpstring = tmpstring & ": " & Me.RParaTZs(0)
                        End If
                        For i = 1 To 100
                            If Me.RParaTZs(i) = 0 Then Exit For
                            tmpstring = tmpstring & ", " & Me.RParaTZs(i)
                        Next i
                    End If
                    ' Takes key "6" when "5" already holds the disabled-user line, and "5"
                    ' otherwise, so Collection.Add never meets a duplicate key.
                    If Me.RDBDisableUserFlag Then
                        Me.RptSubTitlePack.Add(tmpstring, "6")
                    Else
                        RptSubTitlePack.Add(tmpstring, "5")
                    End If
                End If
            ' Adds the date, time, day and daily-filter lines (keys "1" to "4"), then the event
            ' list under key "5".
            Case ReportType.TransTrans
                LoadTransDateTimeSubTitle()

                tmpstring = SubTitleReportType()
                CurrentString = Me.GetEventSubTitle
                tmpstring = tmpstring & ": " & CurrentString
                RptSubTitlePack.Add(tmpstring, "5")

                tmpstring = SubTitleTranType()
            ' After the four date/time lines, the user filter goes under "5" and the event list
            ' under "6".
            Case ReportType.TransUsers
                LoadTransDateTimeSubTitle()

                tmpstring = SubTitleUsers()
                If Me.RParaUsers(0) = Nothing Then
                    tmpstring = tmpstring & ": " & AnyString
                Else
                    tmpstring = tmpstring & ": " & Me.RParaUsers(0)
                    For i = 1 To 100
                        If Me.RParaUsers(i) = Nothing Then Exit For
                        tmpstring = tmpstring & ", " & Me.RParaUsers(i)
                    Next i
                End If
                Me.RptSubTitlePack.Add(tmpstring, "5")

                tmpstring = SubTitleReportType()
                CurrentString = Me.GetEventSubTitle
                tmpstring = tmpstring & ": " & CurrentString
                Me.RptSubTitlePack.Add(tmpstring, "6")

                tmpstring = SubTitleTranType()

            ' Same layout as TransTrans: four date/time lines, then the event list under "5".
            Case ReportType.TransAlarms
                LoadTransDateTimeSubTitle()

                tmpstring = SubTitleReportType()
                CurrentString = Me.GetEventSubTitle
                tmpstring = tmpstring & ": " & CurrentString
                Me.RptSubTitlePack.Add(tmpstring, "5")

                tmpstring = SubTitleTranType()
            ' After the date/time lines, the user filter goes under "5" and the key filter under
            ' "6". No event line is added.
            Case ReportType.TransKeys
                Me.LoadTransDateTimeSubTitle()

                tmpstring = SubTitleUsers()
                If Me.RParaUsers(0) = Nothing Then
                    tmpstring = tmpstring & ": " & AnyString
                Else
                    tmpstring = tmpstring & ": " & Me.RParaUsers(0)
                    For i = 1 To 100
                        If Me.RParaUsers(i) = Nothing Then Exit For
                        tmpstring = tmpstring & ", " & Me.RParaUsers(i)
                    Next i
                End If
                Me.RptSubTitlePack.Add(tmpstring, "5")

                tmpstring = SubTitleKeys()
                If RParaKeys(0) = 0 Then
                    tmpstring = tmpstring & ": " & AnyString
                Else
                    tmpstring = tmpstring & ": " & Me.RParaKeys(0)
                    For i = 1 To 100
                        If Me.RParaKeys(i) = 0 Then Exit For
                        tmpstring = tmpstring & ", " & Me.RParaKeys(i)
                    Next i
                End If
                Me.RptSubTitlePack.Add(tmpstring, "6")

                tmpstring = SubTitleTranType()
            Case ReportType.TransInconsistKeys
                ' With DOWFlag False only the date and time lines (keys "1" and "2") are added,
                ' and this branch adds nothing more.
                LoadTransDateTimeSubTitle(False)
                tmpstring = SubTitleTranType()
            ' The four note reports share the date/time lines, put their own filter list under
            ' "5", and end with the note-type line from GetNoteType.
            Case ReportType.TransNoteKeys
                LoadTransDateTimeSubTitle()
                tmpstring = SubTitleKeys()
                If Me.RParaKeys(0) = 0 Then
                    tmpstring = tmpstring & ": " & AnyString
                Else
                    tmpstring = tmpstring & ": " & Me.RParaKeys(0)
                    For i = 1 To 100
                        If Me.RParaKeys(i) = 0 Then Exit For
                        tmpstring = tmpstring & ", " & Me.RParaKeys(i)
                    Next i
                End If
                Me.RptSubTitlePack.Add(tmpstring, "5")

                ' GetNoteType turns RNoteType into text. For values other than 0, 1 or 2 it
                ' returns Nothing, and the line then ends after ": ".
                tmpstring = SubTitleTranType() & ": " & GetNoteType()
                Me.RptSubTitlePack.Add(tmpstring, "6")
            Case ReportType.TransNoteUsers
                LoadTransDateTimeSubTitle()
                tmpstring = SubTitleUsers()
                If Me.RParaUsers(0) = Nothing Then
                    tmpstring = tmpstring & ": " & AnyString
                Else
                    tmpstring = tmpstring & ": " & Me.RParaUsers(0)
                    For i = 1 To 100
                        If Me.RParaUsers(i) = Nothing Then Exit For
                        tmpstring = tmpstring & ", " & Me.RParaUsers(i)
                    Next i
                End If
                Me.RptSubTitlePack.Add(tmpstring, "5")

                tmpstring = SubTitleTranType() & ": " & GetNoteType()
                Me.RptSubTitlePack.Add(tmpstring, "6")

            ' This is the only note report with three extra lines: notes under "5", comments under
            ' "6" and note type under "7".
            Case ReportType.TransNoteNote

                LoadTransDateTimeSubTitle()
                tmpstring = SubTitleNotes()
                If Me.RParaNotes(0) = Nothing Then
                    tmpstring = tmpstring & ": " & AnyString
                Else
                    tmpstring = tmpstring & ": " & Me.RParaNotes(0)
                    For i = 1 To 100
                        If Me.RParaNotes(i) = Nothing Then Exit For
                        tmpstring = tmpstring & ", " & Me.RParaNotes(i)
                    Next i
                End If
                Me.RptSubTitlePack.Add(tmpstring, "5")

                ' The comment label is fetched directly by id here instead of through a SubTitle
                ' helper.
                tmpstring = gf_Get_GlobalString(CStr(2758))
                If Me.RParaComment(0) = Nothing Then
                    tmpstring = tmpstring & ": " & AnyString
                Else
                    tmpstring = tmpstring & ": " & Me.RParaComment(0)
                    For i = 1 To 100
                        If Me.RParaComment(i) = Nothing Then Exit For
                        tmpstring = tmpstring & ", " & Me.RParaComment(i)
                    Next i
                End If
                Me.RptSubTitlePack.Add(tmpstring, "6")

                tmpstring = SubTitleTranType() & ": " & GetNoteType()
                Me.RptSubTitlePack.Add(tmpstring, "7")
            ' Work-order filter under "5", then the note type under "6".
            Case ReportType.TransNoteWorkOrder
                LoadTransDateTimeSubTitle()
                tmpstring = SubTitleWorkOrders()
                If Me.RParaWorkOrders(0) = Nothing Then
                    tmpstring = tmpstring & ": " & AnyString
                Else
                    tmpstring = tmpstring & ": " & Me.RParaWorkOrders(0)
                    For i = 1 To 100
                        If Me.RParaWorkOrders(i) = Nothing Then Exit For
                        tmpstring = tmpstring & ", " & Me.RParaWorkOrders(i)
                    Next i
                End If
                Me.RptSubTitlePack.Add(tmpstring, "5")

                tmpstring = SubTitleTranType() & ": " & GetNoteType()
                Me.RptSubTitlePack.Add(tmpstring, "6")
            ' Reservation reports skip the transaction date/time lines and number their own lines
            ' "1" to "3": keys, users, then the reservation date range.
            Case ReportType.DBKeyReservation
                tmpstring = SubTitleKeys()
                If Me.RParaKeys(0) = 0 Then
                    tmpstring = tmpstring & ": " & AnyString
                Else
                    tmpstring = tmpstring & ": " & Me.RParaKeys(0)
                    For i = 1 To 100
                        If Me.RParaKeys(i) = 0 Then Exit For
                        tmpstring = tmpstring & ", " & Me.RParaKeys(i)
                    Next i
                End If
                Me.RptSubTitlePack.Add(tmpstring, "1")

                tmpstring = SubTitleUsers()
                If Me.RParaUsers(0) = Nothing Then
                    tmpstring = tmpstring & ": " & AnyString
                Else
                    tmpstring = tmpstring & ": " & Me.RParaUsers(0)
                    For i = 1 To 100
                        If Me.RParaUsers(i) = Nothing Then Exit For
                        tmpstring = tmpstring & ", " & Me.RParaUsers(i)
                    Next i
                End If
                Me.RptSubTitlePack.Add(tmpstring, "2")

                tmpstring = SubTitleResvDate()
                ' A DateTime compared with Nothing is compared with its default value (midnight, 1
                ' January 0001), so an unset start date prints the "any" text. Otherwise the start
                ' and end dates are joined by six dashes.
                If Me.RStartDate = Nothing Then
                    tmpstring = tmpstring & ": " & AnyString
                Else
                    tmpstring = tmpstring & ": " & Me.RStartDate
                    tmpstring = tmpstring & "------" & Me.REndDate
                End If
                Me.RptSubTitlePack.Add(tmpstring, "3")
        End Select
    End Sub
    ''' <summary>
    ''' Maps RNoteType to text: 0 gives text 2119 (the same "any" text LoadSubTitles uses), 1 gives
    ''' 1338, and 2 looks up the id string "0575" as written, leading zero included. Any other value
    ''' leaves the result as Nothing, which joins as empty text.
    ''' </summary>
    Private Function GetNoteType() As String
        If Me.RNoteType = 0 Then
            GetNoteType = gf_Get_GlobalString(CStr(2119))
        End If
        If Me.RNoteType = 1 Then
            GetNoteType = gf_Get_GlobalString(CStr(1338))
        End If
        If Me.RNoteType = 2 Then
            GetNoteType = gf_Get_GlobalString("0575")
        End If
    End Function
    ''' <summary>
    ''' Adds the date-range line under key "1" and the time-range line under key "2". With DOWFlag
    ''' True (the default) it also adds the day-of-week line under "3" and the daily time filter
    ''' under "4". It adds to RptSubTitlePack, so it must run only after LoadSubTitles has created
    ''' that collection, and callers number their own lines after the keys used here.
    ''' </summary>
    Private Sub LoadTransDateTimeSubTitle(Optional ByVal DOWFlag As Boolean = True)

        Dim tmpstring As String
        tmpstring = SubTitleTranDate()
        ' Dates are joined with "-" through the default Date-to-String conversion. Unset dates
        ' print the default DateTime rather than the "any" text.
        tmpstring = tmpstring & ": " & Me.RStartDate & "-" & Me.REndDate
        Me.RptSubTitlePack.Add(tmpstring, "1")

        tmpstring = SubTitleTranTime()
        tmpstring = tmpstring & ": " & Me.RStartTime & "-" & Me.REndTime
        Me.RptSubTitlePack.Add(tmpstring, "2")

        If DOWFlag Then
            tmpstring = SubTitleTranDOW()
            tmpstring = tmpstring & ": " & Me.GetTransDOW()
            Me.RptSubTitlePack.Add(tmpstring, "3")

            tmpstring = SubTimeFDailyFilter()
            ' The 2118 text is shown only when both conditions hold: a default start and an end
            ' equal to the date literal, whose date part is also the default. Any other pair, such
            ' as a start of 08:00, prints the actual range.
            If Me.RStartFilterTime = Nothing And Me.REndFilterTime = #11:59:59 PM# Then
                tmpstring = tmpstring & ": " & gf_Get_GlobalString(CStr(2118))
            Else
                tmpstring = tmpstring & ": " & Me.RStartFilterTime & "-" & Me.REndFilterTime
            End If
            Me.RptSubTitlePack.Add(tmpstring, "4")
        End If

    End Sub
    ''' <summary>
    ''' Builds a comma-separated list of the display texts in column 1, wrapped so that no visual
    ''' line reaches 75 characters. TmpStr tracks only the current visual line. When adding ", " and
    ''' the next entry would make it 75 or longer, the entry starts a new line indented with 13
    ''' spaces. Example: with TmpStr at 70 characters and a 5-character entry, 70+2+5 = 77 is not
    ''' below 75, so it wraps. If no row has a nonzero column 0, text 2119 is returned.
    ''' </summary>
    Private Function GetEventSubTitle() As String
        Dim CurrentTitleLen As Integer
        Dim i As Integer
        Dim Str As String
        Dim TmpStr As String
        Dim AppendStr As String
        Str = ""
        CurrentTitleLen = 75
        ' 0 To 20 matches the first dimension of RParaEvents, so all 21 rows can be read without
        ' going out of bounds.
        For i = 0 To 20
            AppendStr = Me.RParaEvents(i, 0)
            ' AppendStr first holds the column-0 value, and the loop ends at the first row that
            ' converts to 0. Rows after that are ignored even if they are filled.
            If CDbl(AppendStr) = 0 Then
                Exit For
            Else
                If Str = "" Then
                    Str = Me.RParaEvents(i, 1)
                    TmpStr = Me.RParaEvents(i, 1)
                Else
                    ' Trial string used only to measure the length; Str itself is built in the
                    ' branches below.
                    AppendStr = TmpStr & ", " & Me.RParaEvents(i, 1)
                    If Len(AppendStr) < CurrentTitleLen Then
                        Str = Str & ", " & Me.RParaEvents(i, 1)
                        TmpStr = TmpStr & ", " & Me.RParaEvents(i, 1)
                    Else
                        ' The 13-space indent is not stored in TmpStr, so the 75-character test
                        ' measures only the text after the indent.
                        Str = Str & ", " & vbCrLf & Space(13) & Me.RParaEvents(i, 1)
                        TmpStr = Me.RParaEvents(i, 1)
                    End If
                End If
            End If
        Next i
        ' An empty result means no events were chosen, so the same "any" text used elsewhere is
        ' shown.
        If Str = "" Then Str = gf_Get_GlobalString(CStr(2119))
        GetEventSubTitle = Str
    End Function
    ''' <summary>
    ''' Builds the column heading line or lines for the current type by passing each label, with a
    ''' width and an alignment, to ReportPublicFunc.GetFormattedString and joining the results. The
    ''' widths set where each heading column falls. Most branches end with vbCrLf, but
    ''' IndividualKey, IndividualKeyRing, DBKeyReasons and DBKeyReservation return without one, and
    ''' types with no case return Nothing.
    ''' </summary>
    Public Function ReportHeader() As String
        Dim HeaderStr As String
        Dim TmpStr As String
        Select Case Me.CurrentReportType
            Case ReportType.DBGroups
                TmpStr = gf_Get_GlobalString(CStr(2120))
                ' Groups: a centred 7-wide first column, the second label followed by 15 literal
                ' spaces, then the third label. The second and third labels are not padded to a
                ' width.
                HeaderStr = ReportPublicFunc.GetFormattedString(TmpStr, 7, ReportPublicFunc.StringPosition.StrCenter)
                TmpStr = gf_Get_GlobalString(CStr(2121))
                HeaderStr = HeaderStr & TmpStr & Space(15)
                TmpStr = gf_Get_GlobalString(CStr(2122))
                HeaderStr = HeaderStr & TmpStr & vbCrLf
            Case ReportType.DBGroupUsers
                TmpStr = gf_Get_GlobalString(CStr(2120))
                HeaderStr = ReportPublicFunc.GetFormattedString(TmpStr, 7, ReportPublicFunc.StringPosition.StrCenter)
                TmpStr = gf_Get_GlobalString(CStr(2121))
                HeaderStr = HeaderStr & TmpStr & Space(15)
                TmpStr = gf_Get_GlobalString(CStr(2123))
                HeaderStr = HeaderStr & TmpStr & vbCrLf
            ' Six headings with widths 10, 30, 12, 12, 12 and 10, for 86 requested characters in
            ' total.
            Case ReportType.DBTimeZones
                TmpStr = gf_Get_GlobalString(CStr(2124))
                HeaderStr = ReportPublicFunc.GetFormattedString(TmpStr, 10, ReportPublicFunc.StringPosition.StrCenter)
                TmpStr = gf_Get_GlobalString(CStr(2125))
                HeaderStr = HeaderStr & ReportPublicFunc.GetFormattedString(TmpStr, 30, ReportPublicFunc.StringPosition.StrLeft)
                TmpStr = gf_Get_GlobalString(CStr(2126))
                HeaderStr = HeaderStr & ReportPublicFunc.GetFormattedString(TmpStr, 12, ReportPublicFunc.StringPosition.StrLeft)
                TmpStr = gf_Get_GlobalString(CStr(2127))
                HeaderStr = HeaderStr & ReportPublicFunc.GetFormattedString(TmpStr, 12, ReportPublicFunc.StringPosition.StrLeft)
                TmpStr = gf_Get_GlobalString(CStr(2611))
                HeaderStr = HeaderStr & ReportPublicFunc.GetFormattedString(TmpStr, 12, ReportPublicFunc.StringPosition.StrLeft)
                TmpStr = gf_Get_GlobalString(CStr(2128))
                HeaderStr = HeaderStr & ReportPublicFunc.GetFormattedString(TmpStr, 10, ReportPublicFunc.StringPosition.StrLeft)
                HeaderStr = HeaderStr & vbCrLf
            ' Five headings with widths 10, 19, 15, 14 and 15, for 73 requested characters.
            Case ReportType.DBUserDetail
                TmpStr = gf_Get_GlobalString(CStr(2129))
                HeaderStr = ReportPublicFunc.GetFormattedString(TmpStr, 10, ReportPublicFunc.StringPosition.StrCenter)
                TmpStr = gf_Get_GlobalString(CStr(2195))
                HeaderStr = HeaderStr & ReportPublicFunc.GetFormattedString(TmpStr, 19, ReportPublicFunc.StringPosition.StrLeft)
                TmpStr = gf_Get_GlobalString(CStr(2130))
                HeaderStr = HeaderStr & ReportPublicFunc.GetFormattedString(TmpStr, 15, ReportPublicFunc.StringPosition.StrLeft)
                TmpStr = gf_Get_GlobalString(CStr(2663))
                HeaderStr = HeaderStr & ReportPublicFunc.GetFormattedString(TmpStr, 14, ReportPublicFunc.StringPosition.StrLeft)
                TmpStr = gf_Get_GlobalString(CStr(2131))
                HeaderStr = HeaderStr & ReportPublicFunc.GetFormattedString(TmpStr, 15, ReportPublicFunc.StringPosition.StrLeft)
                HeaderStr = HeaderStr & vbCrLf
            ' Two heading lines. Given the requested widths, both lines total 84 characters: the
            ' first is 1+48+5×7 and the second is 1+6+28+7×7. The first line's five 7-wide blocks
            ' start at offset 49, where the last five of the second line's seven 7-wide blocks
            ' also start, so each block of the first line sits over a block of the second.
            Case ReportType.DBUserSummary
                TmpStr = gf_Get_GlobalString(CStr(2132))
                HeaderStr = Space(1) & ReportPublicFunc.GetFormattedString(TmpStr, 48, ReportPublicFunc.StringPosition.StrLeft)
                TmpStr = gf_Get_GlobalString(CStr(2133))
                HeaderStr = HeaderStr & ReportPublicFunc.GetFormattedString(TmpStr, 7, ReportPublicFunc.StringPosition.StrLeft)
                TmpStr = gf_Get_GlobalString(CStr(2134))
                HeaderStr = HeaderStr & ReportPublicFunc.GetFormattedString(TmpStr, 7, ReportPublicFunc.StringPosition.StrLeft)
                TmpStr = gf_Get_GlobalString(CStr(2135))
                HeaderStr = HeaderStr & ReportPublicFunc.GetFormattedString(TmpStr, 7, ReportPublicFunc.StringPosition.StrLeft)
                TmpStr = gf_Get_GlobalString(CStr(2136))
                HeaderStr = HeaderStr & ReportPublicFunc.GetFormattedString(TmpStr, 7, ReportPublicFunc.StringPosition.StrLeft)
                TmpStr = gf_Get_GlobalString(CStr(2137))
                HeaderStr = HeaderStr & ReportPublicFunc.GetFormattedString(TmpStr, 7, ReportPublicFunc.StringPosition.StrLeft) & vbCrLf
                TmpStr = gf_Get_GlobalString(CStr(2120))
                HeaderStr = HeaderStr & Space(1) & ReportPublicFunc.GetFormattedString(TmpStr, 6, ReportPublicFunc.StringPosition.StrLeft)
                TmpStr = gf_Get_GlobalString(CStr(2138))
                HeaderStr = HeaderStr & ReportPublicFunc.GetFormattedString(TmpStr, 28, ReportPublicFunc.StringPosition.StrLeft)
                TmpStr = gf_Get_GlobalString(CStr(2139))
                HeaderStr = HeaderStr & ReportPublicFunc.GetFormattedString(TmpStr, 7, ReportPublicFunc.StringPosition.StrLeft)
                TmpStr = gf_Get_GlobalString(CStr(2140))
                HeaderStr = HeaderStr & ReportPublicFunc.GetFormattedString(TmpStr, 7, ReportPublicFunc.StringPosition.StrLeft)
                TmpStr = gf_Get_GlobalString(CStr(2141))
                HeaderStr = HeaderStr & ReportPublicFunc.GetFormattedString(TmpStr, 7, ReportPublicFunc.StringPosition.StrLeft)
                TmpStr = gf_Get_GlobalString(CStr(2141))
                HeaderStr = HeaderStr & ReportPublicFunc.GetFormattedString(TmpStr, 7, ReportPublicFunc.StringPosition.StrLeft)
                TmpStr = gf_Get_GlobalString(CStr(2142))
                HeaderStr = HeaderStr & ReportPublicFunc.GetFormattedString(TmpStr, 7, ReportPublicFunc.StringPosition.StrLeft)
                TmpStr = gf_Get_GlobalString(CStr(2141))
                HeaderStr = HeaderStr & ReportPublicFunc.GetFormattedString(TmpStr, 7, ReportPublicFunc.StringPosition.StrLeft)
                TmpStr = gf_Get_GlobalString(CStr(2143))
                HeaderStr = HeaderStr & ReportPublicFunc.GetFormattedString(TmpStr, 7, ReportPublicFunc.StringPosition.StrLeft) & vbCrLf
            ' Four left-aligned headings of width 10, 36, 22 and 20.
            Case ReportType.DBKeyDetail
                TmpStr = gf_Get_GlobalString(CStr(2144))
                HeaderStr = ReportPublicFunc.GetFormattedString(TmpStr, 10, ReportPublicFunc.StringPosition.StrLeft)
                TmpStr = gf_Get_GlobalString(CStr(2138))
                HeaderStr = HeaderStr & ReportPublicFunc.GetFormattedString(TmpStr, 36, ReportPublicFunc.StringPosition.StrLeft)
                TmpStr = gf_Get_GlobalString(CStr(2145))
                HeaderStr = HeaderStr & ReportPublicFunc.GetFormattedString(TmpStr, 22, ReportPublicFunc.StringPosition.StrLeft)
                TmpStr = gf_Get_GlobalString(CStr(2146))
                HeaderStr = HeaderStr & ReportPublicFunc.GetFormattedString(TmpStr, 20, ReportPublicFunc.StringPosition.StrLeft)
                HeaderStr = HeaderStr & vbCrLf
            ' The first heading is right-aligned in 6 characters and followed by one space.
            ' AutoFlag then chooses text 2148 or 2149 for the 26-wide second column.
            Case ReportType.DBKeyList
                TmpStr = gf_Get_GlobalString(CStr(2147))
                HeaderStr = ReportPublicFunc.GetFormattedString(TmpStr, 6, ReportPublicFunc.StringPosition.StrRight) & Space(1)
                If Me.AutoFlag Then
                    TmpStr = gf_Get_GlobalString(CStr(2148))
                    HeaderStr = HeaderStr & ReportPublicFunc.GetFormattedString(TmpStr, 26, ReportPublicFunc.StringPosition.StrLeft)
                Else
                    TmpStr = gf_Get_GlobalString(CStr(2149))
                    HeaderStr = HeaderStr & ReportPublicFunc.GetFormattedString(TmpStr, 26, ReportPublicFunc.StringPosition.StrLeft)
                End If
                TmpStr = gf_Get_GlobalString(CStr(2141))
                HeaderStr = HeaderStr & ReportPublicFunc.GetFormattedString(TmpStr, 10, ReportPublicFunc.StringPosition.StrLeft)
                TmpStr = gf_Get_GlobalString(CStr(2150))
                HeaderStr = HeaderStr & ReportPublicFunc.GetFormattedString(TmpStr, 15, ReportPublicFunc.StringPosition.StrLeft)
                TmpStr = gf_Get_GlobalString(CStr(2151))
                HeaderStr = HeaderStr & ReportPublicFunc.GetFormattedString(TmpStr, 10, ReportPublicFunc.StringPosition.StrLeft)
                HeaderStr = HeaderStr & vbCrLf
            ' The first heading is right-aligned in 6 with a space, followed by two 26-wide
            ' headings. No line break is added.
            Case ReportType.IndividualKey
                TmpStr = gf_Get_GlobalString(CStr(2147))
                HeaderStr = ReportPublicFunc.GetFormattedString(TmpStr, 6, ReportPublicFunc.StringPosition.StrRight) & Space(1)
                TmpStr = gf_Get_GlobalString(CStr(2152))
                HeaderStr = HeaderStr & ReportPublicFunc.GetFormattedString(TmpStr, 26, ReportPublicFunc.StringPosition.StrLeft)
                TmpStr = gf_Get_GlobalString(CStr(2153))
                HeaderStr = HeaderStr & ReportPublicFunc.GetFormattedString(TmpStr, 26, ReportPublicFunc.StringPosition.StrLeft)
            ' The order differs from IndividualKey: text 2153 comes first, right-aligned in 26 and
            ' followed by five spaces, then the 6-wide heading and the 16-wide and 26-wide
            ' columns.
            Case ReportType.IndividualKeyRing
                TmpStr = gf_Get_GlobalString(CStr(2153))
                HeaderStr = ReportPublicFunc.GetFormattedString(TmpStr, 26, ReportPublicFunc.StringPosition.StrRight) & Space(5)
                TmpStr = gf_Get_GlobalString(CStr(2147))
                HeaderStr = HeaderStr & ReportPublicFunc.GetFormattedString(TmpStr, 6, ReportPublicFunc.StringPosition.StrRight) & Space(1)
                TmpStr = gf_Get_GlobalString(CStr(2149))
                HeaderStr = HeaderStr & ReportPublicFunc.GetFormattedString(TmpStr, 16, ReportPublicFunc.StringPosition.StrLeft)
                TmpStr = gf_Get_GlobalString(CStr(2152))
                HeaderStr = HeaderStr & ReportPublicFunc.GetFormattedString(TmpStr, 26, ReportPublicFunc.StringPosition.StrLeft)
            ' All seven transaction and note types share one heading row with "|" separators.
            ' AutoFlag changes only the 14-wide fifth column (2157 when set, 2149 when not). The
            ' 4-wide 2147 heading is the same in both branches.
            Case ReportType.TransAlarms, ReportType.TransNoteKeys, ReportType.TransNoteNote, ReportType.TransNoteWorkOrder, ReportType.TransNoteUsers, ReportType.TransTrans, ReportType.TransUsers
                TmpStr = gf_Get_GlobalString(CStr(2154))
                HeaderStr = Space(2) & ReportPublicFunc.GetFormattedString(TmpStr, 14, ReportPublicFunc.StringPosition.StrLeft) & "|" & Space(2)
                TmpStr = gf_Get_GlobalString(CStr(2155))
                HeaderStr = HeaderStr & ReportPublicFunc.GetFormattedString(TmpStr, 26, ReportPublicFunc.StringPosition.StrLeft)
                TmpStr = gf_Get_GlobalString(CStr(2156))
                HeaderStr = HeaderStr & "|" & ReportPublicFunc.GetFormattedString(TmpStr, 3, ReportPublicFunc.StringPosition.StrLeft) & "|"
                If Me.AutoFlag Then
                    TmpStr = gf_Get_GlobalString(CStr(2147))
                    HeaderStr = HeaderStr & ReportPublicFunc.GetFormattedString(TmpStr, 4, ReportPublicFunc.StringPosition.StrLeft)
                    TmpStr = gf_Get_GlobalString(CStr(2157))
                    HeaderStr = HeaderStr & "|" & ReportPublicFunc.GetFormattedString(TmpStr, 14, ReportPublicFunc.StringPosition.StrLeft)
                Else
                    TmpStr = gf_Get_GlobalString(CStr(2147))
                    HeaderStr = HeaderStr & ReportPublicFunc.GetFormattedString(TmpStr, 4, ReportPublicFunc.StringPosition.StrLeft)
                    TmpStr = gf_Get_GlobalString(CStr(2149))
                    HeaderStr = HeaderStr & "|" & ReportPublicFunc.GetFormattedString(TmpStr, 14, ReportPublicFunc.StringPosition.StrLeft)
                End If
                TmpStr = gf_Get_GlobalString(CStr(2158))
                HeaderStr = HeaderStr & "| " & ReportPublicFunc.GetFormattedString(TmpStr, 14, ReportPublicFunc.StringPosition.StrLeft)
                HeaderStr = HeaderStr & vbCrLf
            ' Four columns with widths 17, 23, 16 and 24. Text 2158 is used for both centred
            ' columns, on either side of the 2160 column.
            Case ReportType.TransKeys, ReportType.TransInconsistKeys
                TmpStr = gf_Get_GlobalString(CStr(2159))
                HeaderStr = Space(2) & ReportPublicFunc.GetFormattedString(TmpStr, 17, ReportPublicFunc.StringPosition.StrLeft) & "|"
                TmpStr = gf_Get_GlobalString(CStr(2158))
                HeaderStr = HeaderStr & ReportPublicFunc.GetFormattedString(TmpStr, 23, ReportPublicFunc.StringPosition.StrCenter) & "|"
                TmpStr = gf_Get_GlobalString(CStr(2160))
                HeaderStr = HeaderStr & Space(1) & ReportPublicFunc.GetFormattedString(TmpStr, 16, ReportPublicFunc.StringPosition.StrLeft) & "|"
                TmpStr = gf_Get_GlobalString(CStr(2158))
                HeaderStr = HeaderStr & ReportPublicFunc.GetFormattedString(TmpStr, 24, ReportPublicFunc.StringPosition.StrCenter)
                HeaderStr = HeaderStr & vbCrLf
            ' AutoFlag False uses text 2149 for the 40-wide column, and True uses 2148.
            Case ReportType.LiveKeyInventory
                TmpStr = gf_Get_GlobalString(CStr(2147))
                HeaderStr = Space(2) & ReportPublicFunc.GetFormattedString(TmpStr, 17, ReportPublicFunc.StringPosition.StrLeft)
                If Me.AutoFlag = False Then
                    TmpStr = gf_Get_GlobalString(CStr(2149))
                    HeaderStr = HeaderStr & ReportPublicFunc.GetFormattedString(TmpStr, 40, ReportPublicFunc.StringPosition.StrLeft)
                Else
                    TmpStr = gf_Get_GlobalString(CStr(2148))
                    HeaderStr = HeaderStr & ReportPublicFunc.GetFormattedString(TmpStr, 40, ReportPublicFunc.StringPosition.StrLeft)
                End If

                TmpStr = gf_Get_GlobalString(CStr(2161))
                HeaderStr = HeaderStr & ReportPublicFunc.GetFormattedString(TmpStr, 15, ReportPublicFunc.StringPosition.StrLeft)
                TmpStr = gf_Get_GlobalString(CStr(2162))
                HeaderStr = HeaderStr & ReportPublicFunc.GetFormattedString(TmpStr, 15, ReportPublicFunc.StringPosition.StrLeft) & vbCrLf
            ' Unlike LiveKeyInventory, AutoFlag True here picks text 2157, not 2148, for the
            ' 20-wide column.
            Case ReportType.LiveKeyInUse
                TmpStr = gf_Get_GlobalString(CStr(2161))
                HeaderStr = Space(2) & ReportPublicFunc.GetFormattedString(TmpStr, 5, ReportPublicFunc.StringPosition.StrLeft)
                TmpStr = gf_Get_GlobalString(CStr(2147))
                HeaderStr = HeaderStr & ReportPublicFunc.GetFormattedString(TmpStr, 5, ReportPublicFunc.StringPosition.StrLeft)
                If Me.AutoFlag = False Then
                    TmpStr = gf_Get_GlobalString(CStr(2149))
                    HeaderStr = HeaderStr & ReportPublicFunc.GetFormattedString(TmpStr, 20, ReportPublicFunc.StringPosition.StrLeft)
                Else
                    TmpStr = gf_Get_GlobalString(CStr(2157))
                    HeaderStr = HeaderStr & ReportPublicFunc.GetFormattedString(TmpStr, 20, ReportPublicFunc.StringPosition.StrLeft)
                End If

                TmpStr = gf_Get_GlobalString(CStr(2126))
                HeaderStr = HeaderStr & ReportPublicFunc.GetFormattedString(TmpStr, 12, ReportPublicFunc.StringPosition.StrLeft)
                TmpStr = gf_Get_GlobalString(CStr(2163))
                HeaderStr = HeaderStr & ReportPublicFunc.GetFormattedString(TmpStr, 12, ReportPublicFunc.StringPosition.StrLeft)
                TmpStr = gf_Get_GlobalString(CStr(2164))
                HeaderStr = HeaderStr & ReportPublicFunc.GetFormattedString(TmpStr, 22, ReportPublicFunc.StringPosition.StrLeft)
                TmpStr = gf_Get_GlobalString(CStr(2165))
                HeaderStr = HeaderStr & ReportPublicFunc.GetFormattedString(TmpStr, 10, ReportPublicFunc.StringPosition.StrLeft) & vbCrLf
            ' With LiveKeyAlarmHeaderFlag set, the whole heading comes from GetLiveKeyAlarmHeader.
            ' Otherwise the layout follows LiveKeyInUse, but it starts with one space, adds a
            ' third 5-wide column and narrows the 2164 column to 18.
            Case ReportType.LiveKeySystemStatus
                If LiveKeyAlarmHeaderFlag Then
                    HeaderStr = GetLiveKeyAlarmHeader()
                Else
                    TmpStr = gf_Get_GlobalString(CStr(2147))
                    HeaderStr = Space(1) & ReportPublicFunc.GetFormattedString(TmpStr, 5, ReportPublicFunc.StringPosition.StrLeft)
                    TmpStr = gf_Get_GlobalString(CStr(2161))
                    HeaderStr = HeaderStr & ReportPublicFunc.GetFormattedString(TmpStr, 5, ReportPublicFunc.StringPosition.StrLeft)
                    TmpStr = gf_Get_GlobalString(CStr(2162))
                    HeaderStr = HeaderStr & ReportPublicFunc.GetFormattedString(TmpStr, 5, ReportPublicFunc.StringPosition.StrLeft)
                    If Me.AutoFlag = False Then
                        TmpStr = gf_Get_GlobalString(CStr(2149))
                        HeaderStr = HeaderStr & ReportPublicFunc.GetFormattedString(TmpStr, 20, ReportPublicFunc.StringPosition.StrLeft)
                    Else
                        TmpStr = gf_Get_GlobalString(CStr(2157))
                        HeaderStr = HeaderStr & ReportPublicFunc.GetFormattedString(TmpStr, 20, ReportPublicFunc.StringPosition.StrLeft)
                    End If

                    TmpStr = gf_Get_GlobalString(CStr(2126))
                    HeaderStr = HeaderStr & ReportPublicFunc.GetFormattedString(TmpStr, 12, ReportPublicFunc.StringPosition.StrLeft)
                    TmpStr = gf_Get_GlobalString(CStr(2163))
                    HeaderStr = HeaderStr & ReportPublicFunc.GetFormattedString(TmpStr, 12, ReportPublicFunc.StringPosition.StrLeft)
                    TmpStr = gf_Get_GlobalString(CStr(2164))
                    HeaderStr = HeaderStr & ReportPublicFunc.GetFormattedString(TmpStr, 18, ReportPublicFunc.StringPosition.StrLeft)
                    TmpStr = gf_Get_GlobalString(CStr(2165))
                    HeaderStr = HeaderStr & ReportPublicFunc.GetFormattedString(TmpStr, 10, ReportPublicFunc.StringPosition.StrLeft) & vbCrLf
                End If
            ' Two headings of width 17 and 40 after two spaces, with no line break.
            Case ReportType.DBKeyReasons
                TmpStr = gf_Get_GlobalString(CStr(1056))
                HeaderStr = Space(2) & ReportPublicFunc.GetFormattedString(TmpStr, 17, ReportPublicFunc.StringPosition.StrLeft)
                TmpStr = gf_Get_GlobalString(CStr(2210))
                HeaderStr = HeaderStr & ReportPublicFunc.GetFormattedString(TmpStr, 40, ReportPublicFunc.StringPosition.StrLeft)
            Case ReportType.DBKeyReservation
                TmpStr = gf_Get_GlobalString(CStr(2147))
                ' HeaderStr has not been assigned yet, and a Nothing string joins as empty text,
                ' so the line simply starts with two spaces.
                HeaderStr = Space(2) & HeaderStr & ReportPublicFunc.GetFormattedString(TmpStr, 6, ReportPublicFunc.StringPosition.StrLeft)
                TmpStr = gf_Get_GlobalString(CStr(2149))
                ' The remaining reservation headings are centred and separated by "|", with widths
                ' 20, 6, 20 and 26.
                HeaderStr = HeaderStr & "|" & ReportPublicFunc.GetFormattedString(TmpStr, 20, ReportPublicFunc.StringPosition.StrCenter)
                TmpStr = gf_Get_GlobalString(CStr(3743))
                HeaderStr = HeaderStr & "|" & ReportPublicFunc.GetFormattedString(TmpStr, 6, ReportPublicFunc.StringPosition.StrCenter)
                TmpStr = gf_Get_GlobalString(CStr(2138))
                HeaderStr = HeaderStr & "|" & ReportPublicFunc.GetFormattedString(TmpStr, 20, ReportPublicFunc.StringPosition.StrCenter)
                TmpStr = gf_Get_GlobalString(CStr(3705))
                HeaderStr = HeaderStr & "|" & ReportPublicFunc.GetFormattedString(TmpStr, 26, ReportPublicFunc.StringPosition.StrCenter)
        End Select
        Return HeaderStr
    End Function

    ''' <summary>
    ''' Builds the alternate LiveKeySystemStatus heading by using the function name as the
    ''' accumulator: a centred 44-wide title followed by columns of 23, 4, 5 and 5, for 81 requested
    ''' characters, ending in vbCrLf.
    ''' </summary>
    Private Function GetLiveKeyAlarmHeader() As String
        Dim temstr As String
        temstr = gf_Get_GlobalString(CStr(2612))
        GetLiveKeyAlarmHeader = ReportPublicFunc.GetFormattedString(temstr, 44, ReportPublicFunc.StringPosition.StrCenter)
        temstr = gf_Get_GlobalString(CStr(2154))
        GetLiveKeyAlarmHeader = GetLiveKeyAlarmHeader & ReportPublicFunc.GetFormattedString(temstr, 23, ReportPublicFunc.StringPosition.StrLeft)
        temstr = gf_Get_GlobalString(CStr(2161))
        GetLiveKeyAlarmHeader = GetLiveKeyAlarmHeader & ReportPublicFunc.GetFormattedString(temstr, 4, ReportPublicFunc.StringPosition.StrLeft)
        temstr = gf_Get_GlobalString(CStr(2162))
        GetLiveKeyAlarmHeader = GetLiveKeyAlarmHeader & ReportPublicFunc.GetFormattedString(temstr, 5, ReportPublicFunc.StringPosition.StrLeft)
        temstr = gf_Get_GlobalString(CStr(2147))
        GetLiveKeyAlarmHeader = GetLiveKeyAlarmHeader & ReportPublicFunc.GetFormattedString(temstr, 5, ReportPublicFunc.StringPosition.StrLeft) & vbCrLf
    End Function
    ''' <summary>
    ''' Returns Object (no As clause) holding the formatted text for one record. iCount indexes
    ''' RptDetailPack late-bound, so its base follows whatever was stored there. The element is
    ''' assigned to the packet type its case expects, and under Option Strict Off an element of
    ''' another type throws InvalidCastException. Types that share a packet class use different
    ''' formatters, and types with no case return Nothing.
    ''' </summary>
    Public Function ReportDetailsLine(ByVal iCount As Integer)
        Select Case CurrentReportType
            ' Both group reports use the same formatter and ignore AutoFlag.
            Case ReportType.DBGroups, ReportType.DBGroupUsers
                Dim tmpGrpPackect As New rptDBGroupPackect
                tmpGrpPackect = RptDetailPack(iCount)
                ReportDetailsLine = tmpGrpPackect.FormatRptDBGrpLine
            Case ReportType.DBTimeZones
                Dim tmpTzPackect As New rptDBTimeZonePackect
                tmpTzPackect = RptDetailPack(iCount)
                ReportDetailsLine = tmpTzPackect.FormatRptDBTzLine()
            ' The two user reports share rptDBUserListPackect but call different formatters.
            Case ReportType.DBUserDetail
                Dim tmpUserPackect As New rptDBUserListPackect
                tmpUserPackect = RptDetailPack(iCount)
                ReportDetailsLine = tmpUserPackect.FormatRptDBUserDetailLine()
            Case ReportType.DBUserSummary
                Dim tmpUserPackect As New rptDBUserListPackect
                tmpUserPackect = RptDetailPack(iCount)
                ReportDetailsLine = tmpUserPackect.FormatRptDBUserLine()
            ' The key reports share rptDBKeyListPacket. Only the detail and list formatters
            ' receive AutoFlag.
            Case ReportType.DBKeyDetail
                Dim KeyPacket As New rptDBKeyListPacket
                KeyPacket = RptDetailPack(iCount)
                If KeyPacket Is Nothing Then
                    ReportDetailsLine = ""
                End If
                ReportDetailsLine = KeyPacket.FormatRptDBKeyDetailLine(AutoFlag)
            Case ReportType.DBKeyList
                Dim Keypacket As New rptDBKeyListPacket
                Keypacket = RptDetailPack(iCount)
                If Keypacket Is Nothing Then
                    ReportDetailsLine = ""
                End If
                ReportDetailsLine = Keypacket.FormatRptDBKeyLine(AutoFlag)
            Case ReportType.IndividualKey
                Dim Keypacket As New rptDBKeyListPacket
                Keypacket = RptDetailPack(iCount)
                If Keypacket Is Nothing Then
                    ReportDetailsLine = ""
                End If
                ReportDetailsLine = Keypacket.FormatRptDBKeyRingLine
            Case ReportType.IndividualKeyRing
                Dim Keypacket As New rptDBKeyListPacket
                Keypacket = RptDetailPack(iCount)
                If Keypacket Is Nothing Then
                    ReportDetailsLine = ""
                End If
                ReportDetailsLine = Keypacket.FormatRptDBKeyRingDetailLine
            ' Transactions and alarms are formatted by the same call, with AutoFlag passed
            ' through.
            Case ReportType.TransTrans, ReportType.TransAlarms
                Dim TransPacket As New rptTransDetailPackect
                TransPacket = RptDetailPack(iCount)
                If TransPacket Is Nothing Then
                    ReportDetailsLine = ""
                End If
                ReportDetailsLine = TransPacket.FormatRptTransLine(AutoFlag)
            ' The key-transaction and inconsistent-key reports share rptTransKeyPackect but use
            ' different formatters.
            Case ReportType.TransKeys
                Dim TransPacket As New rptTransKeyPackect
                TransPacket = RptDetailPack(iCount)
                If TransPacket Is Nothing Then
                    ReportDetailsLine = ""
                End If
                ReportDetailsLine = TransPacket.FormatRptTransKeyLine(AutoFlag)
            Case ReportType.TransInconsistKeys
                Dim TransPacket As New rptTransKeyPackect
                TransPacket = RptDetailPack(iCount)
                If TransPacket Is Nothing Then
                    ReportDetailsLine = ""
                End If
                ReportDetailsLine = TransPacket.FormatRptTransInconsKeyLine(AutoFlag)
            Case ReportType.TransUsers
                Dim TransPacket As New rptTransUserPackect
                TransPacket = RptDetailPack(iCount)
                If TransPacket Is Nothing Then
                    ReportDetailsLine = ""
                End If
                ReportDetailsLine = TransPacket.FormatRptTransUserLine(AutoFlag)
            ' Both live-key reports hold LiveKeyInfo records and differ only in the formatter
            ' called.
            Case ReportType.LiveKeyInUse
                Dim InUsePacket As New LiveKeyInfo
                InUsePacket = RptDetailPack(iCount)
                If InUsePacket Is Nothing Then
                    ReportDetailsLine = ""
                End If
                ReportDetailsLine = InUsePacket.FormatRptLiveKeyinUseLine(AutoFlag)
            Case ReportType.LiveKeyInventory
                Dim TransPacket As New LiveKeyInfo
                TransPacket = RptDetailPack(iCount)
                If TransPacket Is Nothing Then
                    ReportDetailsLine = ""
                End If
                ReportDetailsLine = TransPacket.FormatRptLiveKeyInvenLine(AutoFlag)
            Case ReportType.LiveKeySystemStatus
                Dim LiveKeyStatusPacket As New LiveKey_n_AlarmPacket
                LiveKeyStatusPacket = RptDetailPack(iCount)
                If LiveKeyStatusPacket Is Nothing Then
                    ReportDetailsLine = ""
                End If
                ReportDetailsLine = LiveKeyStatusPacket.FormatRptLiveKeyStatusLine(AutoFlag)
            ' The four note reports share rptNotesPackect. The report type selects which of its
            ' formatters runs.
            Case ReportType.TransNoteKeys
                Dim TransPacket As New rptNotesPackect
                TransPacket = RptDetailPack(iCount)
                If TransPacket Is Nothing Then
                    ReportDetailsLine = ""
                End If
                ReportDetailsLine = TransPacket.FormatKeyNoteReport(AutoFlag)
            Case ReportType.TransNoteNote
                Dim TransPacket As New rptNotesPackect
                TransPacket = RptDetailPack(iCount)
                If TransPacket Is Nothing Then
                    ReportDetailsLine = ""
                End If
                ReportDetailsLine = TransPacket.FormatNoteNoteReport(AutoFlag)
            Case ReportType.TransNoteUsers
                Dim TransPacket As New rptNotesPackect
                TransPacket = RptDetailPack(iCount)
                If TransPacket Is Nothing Then
                    ReportDetailsLine = ""
                End If
                ReportDetailsLine = TransPacket.FormatUserNoteReport(AutoFlag)
            Case ReportType.TransNoteWorkOrder
                Dim TransPacket As New rptNotesPackect
                TransPacket = RptDetailPack(iCount)
                If TransPacket Is Nothing Then
                    ReportDetailsLine = ""
                End If
                ReportDetailsLine = TransPacket.FormatWorkOrderNoteReport(AutoFlag)
            ' The key-reasons report reuses rptDBKeyListPacket with its own formatter and no
            ' AutoFlag.
            Case ReportType.DBKeyReasons
                Dim Keypacket As New rptDBKeyListPacket
                Keypacket = RptDetailPack(iCount)
                ReportDetailsLine = Keypacket.FormatRptDBKeyReasonLine
            Case ReportType.DBKeyReservation
                Dim KeyResvPacket As New RptKeyReservationPacket
                KeyResvPacket = RptDetailPack(iCount)
                ReportDetailsLine = KeyResvPacket.FormatResvkeyLine
        End Select
    End Function

    ''' <summary>
    ''' Label, a colon and the record count with no space. Example: 42 gives text(2166) &amp; ":42".
    ''' </summary>
    Public Function ReportEndHeader1() As String
        ReportEndHeader1 = gf_Get_GlobalString(CStr(2166))
        ReportEndHeader1 = ReportEndHeader1 & ":" & CStr(RecordCount)
    End Function
    ''' <summary>
    ''' Returns the label followed by ":  " (colon and two spaces) with no value after it.
    ''' </summary>
    Public Function ReportEndHeader2() As String
        ReportEndHeader2 = gf_Get_GlobalString(CStr(2167))
        ReportEndHeader2 = ReportEndHeader2 & ":  "
    End Function
    Public Function ReportEndHeader3() As String
        ReportEndHeader3 = gf_Get_GlobalString(CStr(2168))
    End Function
    ''' <summary>
    ''' Each SubTitle* helper below returns one fixed label by id, and LoadSubTitles adds ": " and
    ''' the value after it.
    ''' </summary>
    Private Function SubTitleKeys() As String
        SubTitleKeys = gf_Get_GlobalString(CStr(2169))
    End Function
    Private Function SubTitleKeyRings() As String
        SubTitleKeyRings = gf_Get_GlobalString(CStr(2613))
    End Function
    Private Function SubTitleGrps() As String
        SubTitleGrps = gf_Get_GlobalString(CStr(2170))
    End Function
    Private Function SubTitleUsers() As String
        SubTitleUsers = gf_Get_GlobalString(CStr(2171))
    End Function
    Private Function SubTitleNotes() As String
        SubTitleNotes = gf_Get_GlobalString(CStr(2172))
    End Function
    Private Function SubTitleWorkOrders() As String
        SubTitleWorkOrders = gf_Get_GlobalString(CStr(2173))
    End Function
    Private Function SubTitleTZs() As String
        SubTitleTZs = gf_Get_GlobalString(CStr(2174))
    End Function
    Private Function SubTitleKeyAccLevel() As String
        SubTitleKeyAccLevel = gf_Get_GlobalString(CStr(2175))
    End Function
    Private Function SubTitleUserAccLevel() As String
        SubTitleUserAccLevel = gf_Get_GlobalString(CStr(2176))
    End Function
    Private Function SubtitleUserDeptID() As String
        SubtitleUserDeptID = gf_Get_GlobalString(CStr(2661))
    End Function
    Private Function SubtitleUserDeactive() As String
        SubtitleUserDeactive = gf_Get_GlobalString(CStr(2177))
    End Function
    Private Function SubtitleUserDisAbled() As String
        SubtitleUserDisAbled = gf_Get_GlobalString(CStr(2662))
    End Function
    Private Function SubTitleTranDate() As String
        SubTitleTranDate = gf_Get_GlobalString(CStr(2178))
    End Function
    Private Function SubTitleTranTime() As String
        SubTitleTranTime = gf_Get_GlobalString(CStr(2179))
    End Function
    ''' <summary>
    ''' Declared As Object but returns the looked-up string, and the &amp; joins in
    ''' LoadTransDateTimeSubTitle still treat it as text.
    ''' </summary>
    Private Function SubTimeFDailyFilter() As Object
        SubTimeFDailyFilter = gf_Get_GlobalString(CStr(2180))
    End Function
    Private Function SubTitleTranDOW() As String
        SubTitleTranDOW = gf_Get_GlobalString(CStr(2181))
    End Function
    Private Function SubTitleTranType() As String
        SubTitleTranType = gf_Get_GlobalString(CStr(2182))
    End Function
    Private Function SubTitleReportType() As String
        SubTitleReportType = gf_Get_GlobalString(CStr(2183))
    End Function
    ''' <summary>
    ''' 0 gives the "any" text, and 1 and 2 give texts 2184 and 2185. For any other value TmpStr is
    ''' never assigned, so Nothing is returned and the access-level line ends after ": ".
    ''' </summary>
    Private Function GetKeyAccLevel() As String
        Dim TmpStr As String
        Select Case Me.RDBKeyAccLevel
            Case 0
                TmpStr = gf_Get_GlobalString(CStr(2119))
            Case 1
                TmpStr = gf_Get_GlobalString(CStr(2184))
            Case 2
                TmpStr = gf_Get_GlobalString(CStr(2185))
        End Select
        GetKeyAccLevel = TmpStr
    End Function
    ''' <summary>
    ''' 0 gives the "any" text. Any other value, negative ones included, gives text 2186, a space
    ''' and the number. Example: 3 gives text(2186) &amp; " 3".
    ''' </summary>
    Private Function GetUserAccLevel() As String
        Select Case Me.RDBUserAccLevel
            Case 0
                GetUserAccLevel = gf_Get_GlobalString(CStr(2119))
            Case Else
                GetUserAccLevel = gf_Get_GlobalString(CStr(2186)) & " " & CStr(Me.RDBUserAccLevel)
        End Select
    End Function
    ''' <summary>
    ''' An empty or Nothing RDBDeactiveEquel gives text 2118 and ignores the date. Otherwise the
    ''' text, a space and the date are returned, using the default Date-to-String conversion.
    ''' </summary>
    Private Function GetUserDecative() As String
        Dim tmpstr As String
        tmpstr = Me.RDBDeactiveEquel
        If tmpstr = "" Then
            GetUserDecative = gf_Get_GlobalString(CStr(2118))
        Else
            GetUserDecative = Me.RDBDeactiveEquel & " " & Me.RDBDeactiveDate
        End If
    End Function
    ''' <summary>
    ''' Returns text 2502 when RDBDisableUserFlag is set and the "any" text otherwise. LoadSubTitles
    ''' calls it only when the flag is set.
    ''' </summary>
    Private Function GetDisAbleUser() As String
        If Me.RDBDisableUserFlag Then
            GetDisAbleUser = gf_Get_GlobalString(CStr(2502))
        Else
            GetDisAbleUser = gf_Get_GlobalString(CStr(2119))
        End If
    End Function
    ''' <summary>
    ''' 0 gives the "any" text. Other values are printed one lower: 5 gives "4", and -1 gives "-2".
    ''' </summary>
    Private Function GetUserDept() As String
        Select Case Me.RDBDeptID
            Case 0
                GetUserDept = gf_Get_GlobalString(CStr(2119))
            Case Else
                GetUserDept = CStr(Me.RDBDeptID - 1)
        End Select
    End Function
    ''' <summary>
    ''' Joins the labels (texts 2188 to 2194) of the flagged days with ", ", in index order.
    ''' Example: RParaDOW(1) = 1 and RParaDOW(3) = 1 give text(2189) &amp; ", " &amp; text(2191).
    ''' With no day flagged the result is "", so the sub-title line ends after ": ".
    ''' </summary>
    Private Function GetTransDOW() As String
        Dim TmpStr As String
        Dim AppendStr As String
        TmpStr = ""
        ' Index 0 is checked first, so its label never needs a leading comma. Each later index
        ' adds ", " only when TmpStr already holds text.
        If Me.RParaDOW(0) > 0 Then
            TmpStr = gf_Get_GlobalString(CStr(2188))
        End If
        If Me.RParaDOW(1) > 0 Then
            AppendStr = gf_Get_GlobalString(CStr(2189))
            If TmpStr = "" Then
                TmpStr = AppendStr
            Else
                TmpStr = TmpStr & ", " & AppendStr
            End If
        End If
        If Me.RParaDOW(2) > 0 Then
            AppendStr = gf_Get_GlobalString(CStr(2190))
            If TmpStr = "" Then
                TmpStr = AppendStr
            Else
                TmpStr = TmpStr & ", " & AppendStr
            End If
        End If
        If Me.RParaDOW(3) > 0 Then
            AppendStr = gf_Get_GlobalString(CStr(2191))
            If TmpStr = "" Then
                TmpStr = AppendStr
            Else
                TmpStr = TmpStr & ", " & AppendStr
            End If
        End If
        If Me.RParaDOW(4) > 0 Then
            AppendStr = gf_Get_GlobalString(CStr(2192))
            If TmpStr = "" Then
                TmpStr = AppendStr
            Else
                TmpStr = TmpStr & ", " & AppendStr
            End If
        End If
        If Me.RParaDOW(5) > 0 Then
            AppendStr = gf_Get_GlobalString(CStr(2193))
            If TmpStr = "" Then
                TmpStr = AppendStr
            Else
                TmpStr = TmpStr & ", " & AppendStr
            End If
        End If
        If Me.RParaDOW(6) > 0 Then
            AppendStr = gf_Get_GlobalString(CStr(2194))
            If TmpStr = "" Then
                TmpStr = AppendStr
            Else
                TmpStr = TmpStr & ", " & AppendStr
            End If
        End If
        GetTransDOW = TmpStr
    End Function
    ''' <summary>
    ''' Label for the reservation date line, to which LoadSubTitles adds either the "any" text or
    ''' the six-dash date range.
    ''' </summary>
    Private Function SubTitleResvDate() As String
        SubTitleResvDate = gf_Get_GlobalString(CStr(3706))
    End Function
End Class
