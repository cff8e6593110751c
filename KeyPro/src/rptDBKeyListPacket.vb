Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Public Class rptDBKeyListPacket

    Public DBKeyNo As Integer
    Public DBKeyName As String
    Public DBKeyRingName As String
    Public DBKRKeyName As String
    Public KeyAccess As Integer
    Public KeySKRType As Integer
    ''' <summary>
    ''' Group names are read from index 0 upward, and the first empty or unset entry ends the list
    ''' in FormatRptDBKeyLine.
    ''' </summary>
    Public DBKeyGrp(100) As String 'one key many groups
    ''' <summary>
    ''' FormatRptDBKeyRingLine passes each item through mTrim as text, while
    ''' FormatRptDBKeyRingDetailLine reads DBKeyNo, DBKeyName and DBKeyRingName from each item, so
    ''' its contents must fit the method that is called.
    ''' </summary>
    Public KeyRingKeys As Collection ' rptDBKRKeyPacket
    ''' <summary>
    ''' Late-bound collection of rptRestPack items, read with .Count and default indexing; Nothing
    ''' means the detail block has no restriction lines.
    ''' </summary>
    Public KeyRests 'rptRestPack
    Public KeyStockNumber As String
    Public KeyReason As String
    Public KeySecondarys 'rptSecondaryUserInfoPack
    ''' <summary>
    ''' Set by FormatRptDBKeyDetailLine to the number of header and secondary-user lines plus one
    ''' blank line, not counting restriction lines.
    ''' </summary>
    Public KeyLineCount As Integer
    Public KeyNoteRequired As Boolean
    ''' <summary>
    ''' Filled only by LoadGlobString; until then ConvertYesNo returns these unset values.
    ''' </summary>
    Dim YesString As String
    Dim NoString As String

    ''' <summary>
    ''' Returns a one-element array: two spaces, the key number left-aligned in 17 columns, then the
    ''' reason in 45 columns and a newline.
    ''' </summary>
    Public Function FormatRptDBKeyReasonLine()
        Dim i As Integer
        Dim FormattedStr(0) As String

        FormattedStr(0) = VB.Space(2) & GetFormattedString(DBKeyNo, 17, StringPosition.StrLeft)
        FormattedStr(0) = FormattedStr(0) & GetFormattedString(KeyReason, 45, StringPosition.StrLeft) & vbNewLine
        FormatRptDBKeyReasonLine = FormattedStr

    End Function
    Public Function FormatRptDBKeyRingLine()
        Dim i, j As Integer
        Dim FormattedStr() As String
        Dim tempStr As String

        ' Count + 1 elements is more than the (Count + 1) \ 2 lines the loop can fill, so trailing
        ' elements stay unset.
        ReDim FormattedStr(KeyRingKeys.Count)
        'Format rpt line
        FormattedStr(0) = GetFormattedString(String.Format("{0:D4}", DBKeyNo), 6, StringPosition.StrRight) & VB.Space(1)
        FormattedStr(0) = FormattedStr(0) & GetFormattedString(mTrim(DBKeyRingName), 26, StringPosition.StrLeft)
        j = 0 'line array index
        ' An item that is Nothing stops the layout at that point.
        For i = 1 To KeyRingKeys.Count
            If KeyRingKeys.Item(i) Is Nothing Then Exit For
            tempStr = GetFormattedString(mTrim(KeyRingKeys.Item(i)), 28, StringPosition.StrLeft)
            If i = 1 Or i = 2 Then '2 key in the same line of master group
                FormattedStr(j) = FormattedStr(j) & tempStr
            ElseIf (i - 1) Mod 2 = 0 Then
                ' Each odd-numbered key from 3 on closes the current line and starts a new one,
                ' indented 33 spaces so it sits under the first key column.
                FormattedStr(j) = FormattedStr(j) & vbNewLine
                j = j + 1
                FormattedStr(j) = FormattedStr(j) & VB.Space(33) & tempStr
            Else
                FormattedStr(j) = FormattedStr(j) & tempStr
            End If
        Next i
        ' The last line that was used gets two newlines, which leaves a blank line after the ring.
        FormattedStr(j) = FormattedStr(j) & vbNewLine & vbNewLine
        FormatRptDBKeyRingLine = FormattedStr
    End Function

    ''' <summary>
    ''' Gives each ring key its own element: 4-digit number in 5 columns, name in 16 and ring name
    ''' in 30. The first key follows the 33-column ring-key label, and later keys are indented 33
    ''' spaces.
    ''' </summary>
    Public Function FormatRptDBKeyRingDetailLine()
        Dim i, j As Integer
        Dim FormattedStr() As String
        Dim tempStr As String

        ' With no Nothing items, j ends at Count, so element Count gets only the closing newline;
        ' the earlier elements carry no newline of their own.
        ReDim FormattedStr(KeyRingKeys.Count)
        'Format rpt line
        FormattedStr(0) = VB.Space(2) & GetFormattedString(DBKRKeyName, 30, StringPosition.StrLeft) & VB.Space(1)
        j = 0 'line array index
        For i = 1 To KeyRingKeys.Count
            If KeyRingKeys.Item(i) Is Nothing Then Exit For
            tempStr = GetFormattedString(String.Format("{0:D4}", KeyRingKeys.Item(i).DBKeyNo), 5, StringPosition.StrLeft)
            tempStr = tempStr & GetFormattedString(KeyRingKeys.Item(i).DBKeyName, 16, StringPosition.StrLeft)
            tempStr = tempStr & GetFormattedString(KeyRingKeys.Item(i).DBKeyRingName, 30, StringPosition.StrLeft)
            If i = 1 Then
                FormattedStr(j) = FormattedStr(j) & tempStr
            Else
                ' Assigns rather than appends, because element j is still empty at this point.
                FormattedStr(j) = VB.Space(33) & tempStr
            End If
            j = j + 1
        Next i
        FormattedStr(j) = FormattedStr(j) & vbNewLine
        FormatRptDBKeyRingDetailLine = FormattedStr
    End Function
    ''' <summary>
    ''' Builds the key-list row: number, name (name/stock number when iAutoFlag is set), short
    ''' access text and SKR text, followed by group names four per line.
    ''' </summary>
    Public Function FormatRptDBKeyLine(ByVal iAutoFlag As Boolean)
        Dim i, j As Integer
        ' Fixed 101 elements, matching DBKeyGrp(100), so the at most 26 lines the groups can need
        ' always fit.
        Dim FormattedStr(100) As String
        Dim tempStr As String

        'Format rpt line
        FormattedStr(0) = GetFormattedString(String.Format("{0:D4}", DBKeyNo), 6, StringPosition.StrRight) & VB.Space(1)
        If Not iAutoFlag Then
            FormattedStr(0) = FormattedStr(0) & GetFormattedString(mTrim(DBKeyName), 26, StringPosition.StrLeft)
        Else
            tempStr = mTrim(DBKeyName) & "/" & mTrim(KeyStockNumber)
            FormattedStr(0) = FormattedStr(0) & GetFormattedString(tempStr, 26, StringPosition.StrLeft)
        End If
        ' False selects the short access wording, unlike the detail block, which passes True.
        FormattedStr(0) = FormattedStr(0) & GetFormattedString(ConvertKeyAcc(KeyAccess, False), 10, StringPosition.StrLeft)
        FormattedStr(0) = FormattedStr(0) & GetFormattedString(ConvertKeySKR(KeySKRType), 15, StringPosition.StrLeft)
        j = 0 'line array index
        ' The columns before the groups take 6 + 1 + 26 + 10 + 15 = 58 characters, and each group
        ' takes 6.
        For i = 0 To UBound(DBKeyGrp)
            ' In VB an unset string compares equal to "", so both empty and never-assigned entries
            ' end the list.
            If DBKeyGrp(i) = "" Then Exit For
            tempStr = GetFormattedString(mTrim(DBKeyGrp(i)), 6, StringPosition.StrLeft)
            If i = 0 Or i = 1 Or i = 2 Or i = 3 Then
                FormattedStr(j) = FormattedStr(j) & tempStr
            ElseIf i Mod 4 = 0 Then
                FormattedStr(j) = FormattedStr(j) & vbNewLine
                j = j + 1
                FormattedStr(j) = FormattedStr(j) & VB.Space(58) & tempStr
            ElseIf i Mod 4 = 0 Then
                FormattedStr(j) = FormattedStr(j) & tempStr
            Else
                FormattedStr(j) = FormattedStr(j) & tempStr
            End If
        Next i

        FormattedStr(j) = FormattedStr(j) & vbNewLine
        FormatRptDBKeyLine = FormattedStr

    End Function
    Public Function FormatRptDBKeyDetailLine(ByVal iAutoFlag As Boolean)
        Dim i As Integer
        Dim j As Integer
        Dim m As Integer
        Dim tempStr As String
        Dim StrHeader As String
        Dim FormattedStr() As String
        Dim OutputLines As Integer
        Dim LineNo As Integer
        Dim SecondaryRpt As rptSecondaryUserInfoPack
        Dim RestPack As rptRestPack
        Dim TmpHeader As String

        LoadGlobString()
        ' Initial size: 6 without restrictions, or restriction count + 6, plus one slot per
        ' secondary user.
        If KeyRests Is Nothing Then
            OutputLines = 6 'plus 1 for 1 user detail info
        Else
            'add 2 for total restriction no. line and restiction detail header; 2 for security/auto key header for single line; 2 for blank line 
            OutputLines = KeyRests.count + 5 + 1
        End If
        If Not KeySecondarys Is Nothing Then
            OutputLines = OutputLines + KeySecondarys.count
        End If
        ReDim FormattedStr(OutputLines)

        'Format rpt line
        tempStr = GetKeyDetailHeaderString(1)
        ' The header texts come from GetKeyDetailHeaderString indexes, and the key number is shown
        ' zero-padded to four digits.
        FormattedStr(0) = tempStr & ": " & String.Format("{0:D4}", DBKeyNo) & VB.Space(5)
        If Not iAutoFlag Then
            tempStr = GetKeyDetailHeaderString(2)
            FormattedStr(0) = FormattedStr(0) & tempStr & ": " & mTrim(DBKeyName) & vbNewLine
        Else
            tempStr = GetKeyDetailHeaderString(2) & "/" & GetKeyDetailHeaderString(3)
            FormattedStr(0) = FormattedStr(0) & tempStr & ": " & mTrim(DBKeyName) & "/" & mTrim(KeyStockNumber) & vbNewLine
        End If
        tempStr = GetFormattedString(GetKeyDetailHeaderString(4), 18, StringPosition.StrLeft)
        ' True selects the long access wording (header indexes 5, 7 or 9).
        FormattedStr(1) = tempStr & ": " & GetFormattedString(ConvertKeyAcc(KeyAccess, True), 25, StringPosition.StrLeft)
        tempStr = GetFormattedString(GetKeyDetailHeaderString(11), 18, StringPosition.StrLeft)
        FormattedStr(1) = FormattedStr(1) & tempStr & ": " & ConvertKeySKR(KeySKRType) & vbNewLine
        tempStr = GetFormattedString(GetKeyDetailHeaderString(17), 18, StringPosition.StrLeft)
        FormattedStr(2) = FormattedStr(2) & tempStr & ": " & ConvertYesNo(KeyNoteRequired) & vbNewLine
        LineNo = 2
        If Not KeySecondarys Is Nothing Then
            For i = 1 To KeySecondarys.count
                SecondaryRpt = KeySecondarys.item(i)
                TmpHeader = gf_Get_GlobalString("3313")
                tempStr = GetFormattedString(TmpHeader & i, 18, StringPosition.StrLeft) & ": "
                ' The phone label and number are added only when the first phone is not empty;
                ' otherwise the line ends after the name.
                If SecondaryRpt.sUserPhone1 <> "" Then
                    tempStr = tempStr & GetFormattedString(GetFormattedName(SecondaryRpt.sUserFName, SecondaryRpt.sUserLName), 22, StringPosition.StrLeft)
                    TmpHeader = gf_Get_GlobalString("3314")
                    tempStr = tempStr & GetFormattedString(TmpHeader, 6, StringPosition.StrRight) & ": " & SecondaryRpt.sUserPhone1 & vbNewLine
                Else
                    tempStr = tempStr & GetFormattedString(GetFormattedName(SecondaryRpt.sUserFName, SecondaryRpt.sUserLName), 22, StringPosition.StrLeft) & vbNewLine
                End If
                ' Secondary user i goes on line i + 2, right after the three header lines, so
                ' LineNo ends at 2 + count.
                LineNo = 1 + i + 1
                FormattedStr(LineNo) = tempStr
            Next i
        End If
        ' Example: with two secondary users LineNo is 4, so KeyLineCount is 5.
        KeyLineCount = LineNo + 1   'plus one for blank line
        'format key restriction information
        If KeyRests Is Nothing Then
            Return FormattedStr
        Else
            j = 0 'line array index
            ' Grows the array by restriction count + LineNo before appending. ReDim Preserve keeps
            ' the lines already built.
            OutputLines = OutputLines + KeyRests.Count + LineNo
            ReDim Preserve FormattedStr(OutputLines)

            For i = 1 To KeyRests.Count
                If KeyRests(i) Is Nothing Then Exit For
                RestPack = KeyRests(i)
                ' Restrictions with RestKeyFlag set get a 3-space margin. The others get
                ' user-detail header 15 plus "*", right-aligned in 3 columns.
                If RestPack.RestKeyFlag Then
                    tempStr = VB.Space(3)
                Else
                    StrHeader = GetUserDetailHeaderString(15) & "*"
                    tempStr = GetFormattedString(StrHeader, 3, StringPosition.StrRight)
                End If
                LineNo = LineNo + 1
                FormattedStr(LineNo) = tempStr
                ' Columns: user ID (4, zero-padded) plus 3 spaces, name 35+1, time zone 21+1, days
                ' of week 15+1.
                tempStr = GetFormattedString(String.Format("{0:D4}", RestPack.RestUID), 4, StringPosition.StrRight) & VB.Space(3)
                FormattedStr(LineNo) = FormattedStr(LineNo) & tempStr
                tempStr = GetFormattedName(RestPack.RestUserFname, RestPack.RestUserLName)
                tempStr = GetFormattedString(tempStr, 35, StringPosition.StrLeft) & VB.Space(1)
                FormattedStr(LineNo) = FormattedStr(LineNo) & tempStr
                tempStr = GetFormattedString(ConvertTZ(RestPack.RestTZNo), 21, StringPosition.StrLeft) & VB.Space(1)
                FormattedStr(LineNo) = FormattedStr(LineNo) & tempStr
                tempStr = GetFormattedString(ConvertDOW(RestPack.RestDOW), 15, StringPosition.StrLeft) & VB.Space(1)
                FormattedStr(LineNo) = FormattedStr(LineNo) & tempStr & vbNewLine
            Next i
            Return FormattedStr
        End If

    End Function
    ''' <summary>
    ''' Copies the global Yes/No texts into this instance for ConvertYesNo.
    ''' </summary>
    Private Sub LoadGlobString()
        YesString = gYesString
        NoString = gNoString
    End Sub
    Private Function ConvertYesNo(ByVal iNote As Boolean) As String
        If iNote Then
            ConvertYesNo = YesString
        Else
            ConvertYesNo = NoString
        End If
    End Function
    ''' <summary>
    ''' Maps access codes 0, 1 and 2 to header texts, long form (5, 7, 9) in detail view and short
    ''' form (6, 8, 10) in the list; any other code leaves the result Nothing.
    ''' </summary>
    Private Function ConvertKeyAcc(ByVal iAcc As Integer, ByVal DetaillListFlag As Boolean) As String
        Select Case iAcc
            Case 0
                If DetaillListFlag Then
                    ConvertKeyAcc = GetKeyDetailHeaderString(5)
                Else
                    ConvertKeyAcc = GetKeyDetailHeaderString(6)
                End If
            Case 1
                If DetaillListFlag Then
                    ConvertKeyAcc = GetKeyDetailHeaderString(7)
                Else
                    ConvertKeyAcc = GetKeyDetailHeaderString(8)
                End If
            Case 2
                If DetaillListFlag Then
                    ConvertKeyAcc = GetKeyDetailHeaderString(9)
                Else
                    ConvertKeyAcc = GetKeyDetailHeaderString(10)
                End If
        End Select
    End Function
    ''' <summary>
    ''' Maps SKR types 0 to 4 to header indexes 12 to 16; any other value leaves the result Nothing.
    ''' </summary>
    Private Function ConvertKeySKR(ByVal iSKRType As Integer) As String

        Select Case iSKRType
            Case 0
                ConvertKeySKR = GetKeyDetailHeaderString(12)
            Case 1
                ConvertKeySKR = GetKeyDetailHeaderString(13)
            Case 2
                ConvertKeySKR = GetKeyDetailHeaderString(14)
            Case 3
                ConvertKeySKR = GetKeyDetailHeaderString(15)
            Case 4
                ConvertKeySKR = GetKeyDetailHeaderString(16)
        End Select
    End Function

End Class
