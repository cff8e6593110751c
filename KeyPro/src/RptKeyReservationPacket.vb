Public Class RptKeyReservationPacket
    Public ResvID As Int32
    Public ResvKeyNo As Int32
    Public ResvUserNo As Int32
    Public ResvKeyName As String
    Public ResvUserFName As String
    Public ResvUserLName As String
    Public ResvDateout As DateTime    'both are MS Standard Base reference dates is (12:00:00AM; Jan 1, 1900)
    Public ResvTimeOut As DateTime    'both are MS Standard Base reference dates is (12:00:00AM; Jan 1, 1900)
    Public ResvTimeIn As DateTime    'both are MS Standard Base reference dates is (12:00:00AM; Jan 1, 1900)

    ''' <summary>
    ''' Returns a two-slot array; only slot 0 is filled and slot 1 stays Nothing. Key and user
    ''' numbers pad to four digits, so 7 gives "0007".
    ''' </summary>
    Public Function FormatResvkeyLine()
        Dim tst(1) As String

        tst(0) = Space(1) & GetFormattedString(Format(ResvKeyNo, "0000") & "---" & ResvKeyName, 27, StringPosition.StrLeft) & Space(1)
        tst(0) = tst(0) & GetFormattedString(Format(ResvUserNo, "0000") & "---" & GetFormattedName(ResvUserFName, ResvUserLName), 27, StringPosition.StrLeft) & Space(1)
        tst(0) = tst(0) & GetFormattedString(ResvDateout, 10, StringPosition.StrLeft) & "- "
        ' Only the clock part of each time field is shown, as 12-hour time with AM/PM, so their
        ' base reference date never appears.
        tst(0) = tst(0) & Format(ResvTimeOut, "hh:mm tt") & "-" & Format(ResvTimeIn, "hh:mm tt") & vbCrLf
        Return tst

    End Function

End Class
