' Formats one key-transaction record as fixed-width text rows for a report. The caller fills the
' public fields, then calls FormatRptTransLine or FormatRptNoteLine. Both build the same main row
' of columns: date, time-valid marker, time, event text, box, key number, key name or stock
' number, and first user. BuildEventDescriptor supplies the event column for both, turning
' EventCode into text and adding detail that depends on the code. Each method returns a string
' array in which unfilled slots stay Nothing; FormatRptNoteLine also adds extra-user rows and
' labeled note, work order, secondary user and comment rows.
Option Strict Off
Option Explicit On 
Public Class rptTransDetailPackect
    ''' <summary>
    ''' These fields are filled by the caller before formatting, because nothing in this class
    ''' assigns them. For events 152 to 156, User3ID and User3FName feed the event text instead of a
    ''' third user's name.
    ''' </summary>
    Public TrTime As Date
    Public TrDate As Date
    Public TrValidTime As Boolean
    Public EventCode As String
    Public User1ID As Integer
    Public User1LName As String
    Public User1FName As String
    Public User2ID As Integer
    Public User2LName As String
    Public User2FName As String
    Public User3ID As Integer
    Public User3LName As String
    Public User3FName As String
    Public TrKeyNo As Integer
    Public TrKeyName As String
    Public TrBox As Integer
    Public TrSlot As Integer
    Public TrAdditionID As Integer
    Public TrAlarmID As Integer
    Public TrStockNo As String
    Public Note As String
    Public WorkOrder As String
    Public Comment As String
    Public SecondaryUser As String

    ''' <summary>
    ''' Returns Object, since there is no As clause, holding a four-slot string array. Slot 0 is the
    ''' main row, and slots 1 and 2 are filled only for certain event codes. EventCode must be
    ''' numeric text, because CDbl throws on anything else. When iAutoFlag is set, the key column
    ''' shows the stock number instead of the key name.
    ''' </summary>
    Public Function FormatRptTransLine(ByVal iAutoFlag As Boolean)
        Dim i As Integer
        Dim FirstStr(3) As String
        Dim StrLine As String
        FirstStr(0) = ReportPublicFunc.GetFormattedString(CStr(TrDate), 10, ReportPublicFunc.StringPosition.StrRight)
        ' An asterisk right after the date marks TrValidTime records; otherwise a blank keeps the
        ' later columns aligned.
        If (TrValidTime) Then
            StrLine = "*"
        Else
            StrLine = Space(1)
        End If
        FirstStr(0) = FirstStr(0) & ReportPublicFunc.GetFormattedString(StrLine, 1, ReportPublicFunc.StringPosition.StrLeft)
        FirstStr(0) = FirstStr(0) & ReportPublicFunc.GetFormattedString(String.Format("{0:HH:mm}", TrTime), 5, ReportPublicFunc.StringPosition.StrLeft)
        FirstStr(0) = FirstStr(0) & "|"
        StrLine = BuildEventDescriptor()
        ' For database-change events the descriptor has the form text:name. If a name follows the
        ' colon, the main row keeps the text up to and including the colon, and the name moves to
        ' slot 1. It is indented 17 spaces (10 date + 1 marker + 5 time + 1 bar) so it sits under
        ' the event column, and this slot 1 line gets no CRLF.
        If CDbl(EventCode) = 156 Or CDbl(EventCode) = 152 Or CDbl(EventCode) = 154 Or CDbl(EventCode) = 155 Or CDbl(EventCode) = 153 Then
            Dim StrIndex As Integer
            Dim StrTmp As String
            StrIndex = InStr(StrLine, ":")
            If StrIndex > 0 Then
                StrTmp = Mid(StrLine, StrIndex + 1)
                If StrTmp = "" Then
                    FirstStr(0) = FirstStr(0) & ReportPublicFunc.GetFormattedString(StrLine, 28, ReportPublicFunc.StringPosition.StrLeft)
                Else
                    FirstStr(0) = FirstStr(0) & ReportPublicFunc.GetFormattedString(Left(StrLine, StrIndex), 28, ReportPublicFunc.StringPosition.StrLeft)
                    FirstStr(1) = Space(17) & StrTmp
                End If
            Else
                FirstStr(0) = FirstStr(0) & ReportPublicFunc.GetFormattedString(StrLine, 28, ReportPublicFunc.StringPosition.StrLeft)
            End If
        Else
            FirstStr(0) = FirstStr(0) & ReportPublicFunc.GetFormattedString(StrLine, 28, ReportPublicFunc.StringPosition.StrLeft)
        End If
        If (TrBox > 0) Then
            StrLine = CStr(TrBox)
        Else
            StrLine = Space(1)
        End If
        FirstStr(0) = FirstStr(0) & ReportPublicFunc.GetFormattedString(StrLine, 5, ReportPublicFunc.StringPosition.StrCenter)
        If (TrKeyNo > 0) Then
            ' D4 pads to at least four digits, so key 7 prints as 0007 and 12345 stays 12345. A
            ' key number of zero or less shows as a blank.
            StrLine = String.Format("{0:D4}", TrKeyNo)
        Else
            StrLine = Space(1)
        End If
        FirstStr(0) = FirstStr(0) & ReportPublicFunc.GetFormattedString(StrLine, 5, ReportPublicFunc.StringPosition.StrLeft)

        ' Unlike FormatRptNoteLine, the chosen text is trimmed with mTrim before it is fitted to
        ' 15 columns.
        If (Not iAutoFlag) Then
            If TrKeyName <> "" Then
                StrLine = ReportPublicFunc.mTrim(TrKeyName)
            Else
                StrLine = Space(1)
            End If
        Else
            If TrStockNo <> "" Then
                StrLine = ReportPublicFunc.mTrim(TrStockNo)
            Else
                StrLine = Space(1)
            End If
        End If
        FirstStr(0) = FirstStr(0) & ReportPublicFunc.GetFormattedString(StrLine, 15, ReportPublicFunc.StringPosition.StrLeft)
        StrLine = ReportPublicFunc.GetFormattedName(User1FName, User1LName)
        FirstStr(0) = FirstStr(0) & ReportPublicFunc.GetFormattedString(StrLine, 17, ReportPublicFunc.StringPosition.StrLeft) & vbCrLf
        ' The blank prefix of 70 equals the widths before the user column (10+1+5+1+28+5+5+15), so
        ' the second user's name lines up under the first. These codes are outside the 152 to 156
        ' range, so a slot 1 set above is not overwritten.
        If CDbl(EventCode) = 32 Or CDbl(EventCode) = 37 Then
            FirstStr(1) = ReportPublicFunc.GetFormattedString("", 70, ReportPublicFunc.StringPosition.StrLeft)
            StrLine = ReportPublicFunc.GetFormattedName(User2FName, User2LName)
            FirstStr(1) = FirstStr(1) & ReportPublicFunc.GetFormattedString(StrLine, 17, ReportPublicFunc.StringPosition.StrLeft) & vbCrLf
        End If
        ' Codes 34 and 39 add both a second-user row and a third-user row, each aligned the same
        ' way.
        If CDbl(EventCode) = 34 Or CDbl(EventCode) = 39 Then
            FirstStr(1) = ReportPublicFunc.GetFormattedString("", 70, ReportPublicFunc.StringPosition.StrLeft)
            StrLine = ReportPublicFunc.GetFormattedName(User2FName, User2LName)
            FirstStr(1) = FirstStr(1) & ReportPublicFunc.GetFormattedString(StrLine, 17, ReportPublicFunc.StringPosition.StrLeft) & vbCrLf
            FirstStr(2) = ReportPublicFunc.GetFormattedString("", 70, ReportPublicFunc.StringPosition.StrLeft)
            StrLine = ReportPublicFunc.GetFormattedName(User3FName, User3LName)
            FirstStr(2) = FirstStr(2) & ReportPublicFunc.GetFormattedString(StrLine, 17, ReportPublicFunc.StringPosition.StrLeft) & vbCrLf
        End If

        Return FirstStr

    End Function
    ''' <summary>
    ''' Returns Object holding an 11-slot array. Slot 0 is built as in FormatRptTransLine, but with
    ''' a 14-wide key column, no trimming and no colon split. Count holds the index of the last
    ''' filled slot, so rows stay packed: at most slots 0 to 6 are used and the rest remain Nothing.
    ''' </summary>
    Public Function FormatRptNoteLine(ByVal iAutoFlag As Boolean)
        Dim StrArray(10) As String
        Dim Count As Integer
        Dim StrLine As String

        Count = 0
        StrArray(0) = ReportPublicFunc.GetFormattedString(CStr(TrDate), 10, ReportPublicFunc.StringPosition.StrRight)
        If (TrValidTime) Then
            StrLine = "*"
        Else
            StrLine = Space(1)
        End If
        StrArray(0) += ReportPublicFunc.GetFormattedString(StrLine, 1, ReportPublicFunc.StringPosition.StrLeft)
        StrArray(0) += ReportPublicFunc.GetFormattedString(String.Format("{0:HH:mm}", TrTime), 5, ReportPublicFunc.StringPosition.StrLeft)
        StrArray(0) += "|"
        StrLine = BuildEventDescriptor()
        StrArray(0) += ReportPublicFunc.GetFormattedString(StrLine, 28, ReportPublicFunc.StringPosition.StrLeft)
        If (TrBox > 0) Then
            StrLine = CStr(TrBox)
        Else
            StrLine = Space(1)
        End If
        StrArray(0) += ReportPublicFunc.GetFormattedString(StrLine, 5, ReportPublicFunc.StringPosition.StrCenter)
        If (TrKeyNo > 0) Then
            StrLine = String.Format("{0:D4}", TrKeyNo)
        Else
            StrLine = Space(1)
        End If
        StrArray(0) += ReportPublicFunc.GetFormattedString(StrLine, 5, ReportPublicFunc.StringPosition.StrLeft)

        If (Not iAutoFlag) Then
            If TrKeyName <> "" Then
                StrLine = TrKeyName
            Else
                StrLine = Space(1)
            End If
        Else
            If TrStockNo <> "" Then
                StrLine = TrStockNo
            Else
                StrLine = Space(1)
            End If
        End If
        StrArray(0) += ReportPublicFunc.GetFormattedString(StrLine, 14, ReportPublicFunc.StringPosition.StrLeft)
        StrLine = ReportPublicFunc.GetFormattedName(User1FName, User1LName)
        StrArray(0) += ReportPublicFunc.GetFormattedString(StrLine, 17, ReportPublicFunc.StringPosition.StrLeft) & vbCrLf

        ' A second-user row is added when its ID or either name is set; in VB, comparing Nothing
        ' with "" is true, so unset names count as empty. The 69-blank prefix is the 70 from
        ' FormatRptTransLine less one, because the key column here is one narrower.
        If User2ID <> 0 Or User2FName <> "" Or User2LName <> "" Then
            StrArray(1) = ReportPublicFunc.GetFormattedString("", 69, ReportPublicFunc.StringPosition.StrLeft)
            StrLine = ReportPublicFunc.GetFormattedName(User2FName, User2LName)
            StrArray(1) &= ReportPublicFunc.GetFormattedString(StrLine, 17, ReportPublicFunc.StringPosition.StrLeft) & vbCrLf
            Count += 1
        End If

        ' This row goes to Count+1, so without a second user it lands in slot 1 rather than slot
        ' 2.
        If User3ID <> 0 Or User3FName <> "" Or User3LName <> "" Then
            StrArray(Count + 1) = ReportPublicFunc.GetFormattedString("", 69, ReportPublicFunc.StringPosition.StrLeft)
            StrLine = ReportPublicFunc.GetFormattedName(User3FName, User3LName)
            StrArray(Count + 1) &= ReportPublicFunc.GetFormattedString(StrLine, 17, ReportPublicFunc.StringPosition.StrLeft) & vbCrLf
            Count += 1
        End If

        ' Note and comment rows are always written, while work order and secondary user rows
        ' appear only when non-empty. Each row is 5 spaces, a 20-wide label looked up by code,
        ' then ": ", then the value fitted to 80. Example: with second and third users set and no
        ' work order or secondary user, the note goes in slot 3 and the comment in slot 4.
        Count += 1
        StrLine = gf_Get_GlobalString("2210")
        StrArray(Count) = Space(5) & ReportPublicFunc.GetFormattedString(StrLine, 20, ReportPublicFunc.StringPosition.StrLeft) & ": "
        StrLine = Note
        StrArray(Count) &= ReportPublicFunc.GetFormattedString(StrLine, 80, ReportPublicFunc.StringPosition.StrLeft) & vbCrLf

        If WorkOrder <> "" Then
            Count += 1
            StrLine = gf_Get_GlobalString("2211")
            StrArray(Count) = Space(5) & ReportPublicFunc.GetFormattedString(StrLine, 20, ReportPublicFunc.StringPosition.StrLeft) & ": "
            StrLine = WorkOrder
            StrArray(Count) &= ReportPublicFunc.GetFormattedString(StrLine, 80, ReportPublicFunc.StringPosition.StrLeft) & vbCrLf
        End If

        If SecondaryUser <> "" Then
            Count += 1
            StrLine = gf_Get_GlobalString("2212")
            StrArray(Count) = Space(5) & ReportPublicFunc.GetFormattedString(StrLine, 20, ReportPublicFunc.StringPosition.StrLeft) & ": "
            StrLine = SecondaryUser
            StrArray(Count) &= ReportPublicFunc.GetFormattedString(StrLine, 80, ReportPublicFunc.StringPosition.StrLeft) & vbCrLf
        End If

        Count += 1
        StrLine = gf_Get_GlobalString("2213")
        StrArray(Count) = Space(5) & ReportPublicFunc.GetFormattedString(StrLine, 20, ReportPublicFunc.StringPosition.StrLeft) & ": "
        StrLine = Comment
        StrArray(Count) &= ReportPublicFunc.GetFormattedString(StrLine, 80, ReportPublicFunc.StringPosition.StrLeft) & vbCrLf

        Return StrArray

    End Function

    ''' <summary>
    ''' Starts from the descriptor for the numeric code, then Select Case matches EventCode as text,
    ''' so only exact spellings such as "64" match. Addition codes append "-&gt;" and TrAdditionID,
    ''' for example "-&gt;5". Codes 128 and 129 append the alarm descriptor in angle brackets, and
    ''' 34, 32, 19 and any unlisted code keep the base text.
    ''' </summary>
    Private Function BuildEventDescriptor() As String

        Dim StrResult As String

        StrResult = gf_GetEventDescriptor(CInt(EventCode))
        Select Case EventCode
            Case "3", "2", "4", "6"
                StrResult &= "->" & TrAdditionID
            Case "64", "66", "65"
                StrResult &= "->" & TrAdditionID
            Case "67", "69", "68"
                StrResult &= "->" & TrAdditionID
            Case "128", "129"
                StrResult = StrResult & "<" & gf_GetAlmDescriptor(TrAlarmID, 0) & ">"
            Case "34"
            Case "32"
            Case "19"
            ' Database-change codes discard the base text and use the descriptor for User3ID,
            ' followed by a colon and User3FName; FormatRptTransLine later splits the row on that
            ' colon.
            Case "152", "153", "156", "154", "155"
                StrResult = gf_GetDBChangeDecriptor(User3ID)
                StrResult &= ":" & User3FName
        End Select

        Return StrResult

    End Function

End Class
