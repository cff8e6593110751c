''' <summary>
''' Builds the line array for one note report. Element 0 is a header whose content depends on the
''' report kind (key, user, note text or work order). The remaining elements are the lines that each
''' rptTransDetailPackect in NoteDetails returns from FormatRptNoteLine. NoteDetails is read
''' late-bound and must offer a count and 1-based indexing; the four methods differ only in the
''' header and in how they treat a Nothing line.
''' </summary>
Public Class rptNotesPackect
    Public KeyNo As Int32
    Public KeyName As String
    Public StockNo As String
    Public UserID As Int32
    Public UserName As String

    Public Note As String
    Public WorkOrder As String

    ''' <summary>
    ''' Late-bound list of rptTransDetailPackect items; every format method reads its count, so it
    ''' must be set before any call.
    ''' </summary>
    Public NoteDetails As Object

    Public Function FormatKeyNoteReport(ByVal iAutoFlag As Boolean)
        Dim Tvar As Int32
        Dim Ln As Int32
        Dim m As Int32
        Dim strLn As Int32
        Dim tstr() As String

        Tvar = NoteDetails.count
        ' An upper bound of Tvar*7 gives one header slot plus seven per detail, e.g. 3 details
        ' give 22 slots; with no details only the header is filled.
        ReDim tstr(Tvar * 7)

        Dim v As Object
        Dim detpkt As rptTransDetailPackect
        Dim tst As String

        ' With iAutoFlag set, the label and the value pair the key name with the stock number,
        ' joined by a slash, in the same 30-character column.
        If iAutoFlag = False Then
            tst = gf_Get_GlobalString("0621")
            tstr(0) = tst & ": " & GetFormattedString(KeyNo, 20, StringPosition.StrLeft)
            tst = gf_Get_GlobalString("1203")
            tstr(0) = tstr(0) & tst & ": " & _
            GetFormattedString(mTrim(KeyName), 30, StringPosition.StrLeft) & vbCrLf
        Else
            tst = gf_Get_GlobalString("0621")
            tstr(0) = tst & ": " & GetFormattedString(KeyNo, 20, StringPosition.StrLeft)
            tst = gf_Get_GlobalString("1203") & "/"
            tst = tst & gf_Get_GlobalString("1104")
            tstr(0) = tstr(0) & tst & ": " & _
            GetFormattedString(mTrim(KeyName) & "/" & mTrim(StockNo), 30, StringPosition.StrLeft) & vbCrLf
        End If

        Ln = 1

        For m = 1 To NoteDetails.count
            detpkt = NoteDetails(m)
            v = detpkt.FormatRptNoteLine(iAutoFlag)
            ' Copies elements 0 to UBound-1 of the detail's array, so its last element is never
            ' taken; here the first Nothing ends that detail's lines.
            For strLn = 0 To UBound(v) - 1
                If Not v(strLn) Is Nothing Then
                    tstr(Ln) = v(strLn)
                    Ln += 1
                Else
                    Exit For
                End If
            Next

        Next

        Return tstr

    End Function


    ''' <summary>
    ''' The header shows the user ID and name instead of key details; iAutoFlag only reaches the
    ''' detail lines.
    ''' </summary>
    Public Function FormatUserNoteReport(ByVal iAutoFlag As Boolean)
        Dim Tvar As Int32
        Dim Ln As Int32
        Dim m As Int32
        Dim strLn As Int32
        Dim tstr() As String

        Tvar = NoteDetails.count
        ReDim tstr(Tvar * 7)

        Dim v As Object
        Dim detpkt As rptTransDetailPackect

        Dim tst As String

        tst = gf_Get_GlobalString("2197")
        tstr(0) = tst & ": " & GetFormattedString(UserID, 20, StringPosition.StrLeft)
        tst = gf_Get_GlobalString("2138")
        tstr(0) = tstr(0) & tst & ": " & _
        GetFormattedString(UserName, 30, StringPosition.StrLeft) & vbCrLf

        Ln = 1
        For m = 1 To NoteDetails.count
            detpkt = NoteDetails(m)

            v = detpkt.FormatRptNoteLine(iAutoFlag)
            ' Unlike the key report, a Nothing line is skipped and later lines of the same detail
            ' are still copied.
            For strLn = 0 To UBound(v) - 1
                If Not v(strLn) Is Nothing Then
                    tstr(Ln) = v(strLn)
                    Ln += 1
                Else

                End If
            Next
        Next

        Return tstr

    End Function
    Public Function FormatNoteNoteReport(ByVal iAutoFlag As Boolean)
        Dim Tvar As Int32
        Dim Ln As Int32
        Dim m As Int32
        Dim strLn As Int32
        Dim tstr() As String

        Tvar = NoteDetails.count
        ReDim tstr(Tvar * 7)

        Dim v As Object
        Dim detpkt As rptTransDetailPackect

        Dim tst As String

        tst = gf_Get_GlobalString("2210")
        tstr(0) = tst & ": " & GetFormattedString(Note, 70, StringPosition.StrLeft) & vbCrLf

        Ln = 1
        For m = 1 To NoteDetails.count
            detpkt = NoteDetails(m)

            v = detpkt.FormatRptNoteLine(iAutoFlag)
            For strLn = 0 To UBound(v) - 1
                If Not v(strLn) Is Nothing Then
                    tstr(Ln) = v(strLn)
                    Ln += 1
                Else

                End If
            Next
        Next

        Return tstr

    End Function

    ''' <summary>
    ''' Same body as FormatNoteNoteReport, with the work order as the header value.
    ''' </summary>
    Public Function FormatWorkOrderNoteReport(ByVal iAutoFlag As Boolean)
        Dim Tvar As Int32
        Dim Ln As Int32
        Dim m As Int32
        Dim strLn As Int32
        Dim tstr() As String

        Tvar = NoteDetails.count
        ReDim tstr(Tvar * 7)

        Dim v As Object
        Dim detpkt As rptTransDetailPackect

        Dim tst As String

        tst = gf_Get_GlobalString("2211")
        tstr(0) = tst & ": " & GetFormattedString(WorkOrder, 70, StringPosition.StrLeft) & vbCrLf

        Ln = 1
        For m = 1 To NoteDetails.count
            detpkt = NoteDetails(m)

            v = detpkt.FormatRptNoteLine(iAutoFlag)
            For strLn = 0 To UBound(v) - 1
                If Not v(strLn) Is Nothing Then
                    tstr(Ln) = v(strLn)
                    Ln += 1
                Else

                End If
            Next
        Next

        Return tstr

    End Function


End Class
