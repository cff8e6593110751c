' Converts a time-zone record between its fields and a 27-byte frame, and formats it as a list
' line. ReHydrate decodes the number, name, start and end times and a flag byte with an optional
' sub-duration from a KWMsg. FreezeDry packs these into mDataByteArray, then appends a CRC and a
' checksum computed in that order on the shared mDataByteString. PackTZDuarationMin and
' UnPackTZDurationMin convert the sub-duration between hours plus minutes and a single minute
' count, and BuildFormatedString renders either a start-end line or a duration-mode line.
Option Strict Off
Option Explicit On
Public Class DB_TZ_Record
    '--------------------------------------------------------------------
    '
    '   MEMBERS
    '
    '--------------------------------------------------------------------

    Public Const TZ_RECORD_SIZE As Integer = 26
    Public mTZ_No As Integer
    Public mTZName As String
    Public mStartHr As Integer
    Public mEndHr As Integer
    Public mStartMin As Integer
    Public mEndMin As Integer
    Public mTypeTimeDuration As Boolean
    Public mTZ_SubDuration_Hr As Integer
    Public mTZ_SubDuration_Mn As Integer
    ''' <summary>
    ''' The sub-duration's hours and minutes folded into one count by PackTZDuarationMin and split
    ''' again by UnPackTZDurationMin.
    ''' </summary>
    Public mTZDTotalMin As Long
    Public mCRC As Integer
    Public mChkSum As Integer
    Public mDataByteArray(255) As Byte
    '--------------------------------------------------------------------
    ' User record properties modifies their state
    '--------------------------------------------------------------------
    Public mModType As KW_DB_Mgr.DBModType

    Private mDataByteString As String

    '--------------------------------------------------------------------

    '   MEMBERS METHODS
    '
    '--------------------------------------------------------------------
    Public Sub ReHydrate(ByVal RawDataMsg As KWMsg)

        'Retrieve TZInfo Values from a ByteArray
        '----------------------------------------------------

        mTypeTimeDuration = False

        mTZ_No = RawDataMsg(1)

        mTZName = RawDataMsg.GetString(2, 16)

        mStartHr = Val(RawDataMsg(18))
        mEndHr = Val(RawDataMsg(19))

        mStartMin = Val(RawDataMsg(20))
        mEndMin = Val(RawDataMsg(21))

        ' Byte 22 carries bit 0 for mTypeTimeDuration, bit 1 for a sub-duration being present, and
        ' the sub-duration hours in bits 3 to 7. Example: &H1B sets both flags and gives hours
        ' (&H1B And &HF8) \ 8 = 3; with byte 23 = 30 the minutes are 30.
        If RawDataMsg(22) And &H1& Then mTypeTimeDuration = True

        'Currently handles only 0 to 23 Hrs of duration
        If RawDataMsg(22) And &H2& Then

            mTZ_SubDuration_Hr = RawDataMsg(22) And &HF8
            mTZ_SubDuration_Hr = mTZ_SubDuration_Hr \ 8
            ' Only the low six bits, 0 to 63, are kept for minutes.
            mTZ_SubDuration_Mn = RawDataMsg(23) And &H3F
        Else
            ' Without bit 1 both parts are zeroed, even if byte 23 holds a value.
            mTZ_SubDuration_Hr = 0
            mTZ_SubDuration_Mn = 0
        End If

    End Sub

    Public Sub FreezeDry()
        'Push each TZ Info value into DB_TZ_Record Byte Array for Storage
        '-------------------------------------------------------------------------

        Dim I As Integer
        Dim temp As Integer

        ' Frame offsets are one below the message offsets: number at 0, name at 1 to 16, hours and
        ' minutes at 17 to 20, flags at 21 and sub-duration minutes at 22.
        mDataByteArray(0) = gf_GetLowByte(mTZ_No)

        mTZName = mTZName.TrimEnd()

        For I = 0 To 15
            mDataByteArray(I + 1) = gf_GetChar((I + 1), mTZName)
        Next

        mDataByteArray(17) = gf_GetLowByte(mStartHr)
        mDataByteArray(18) = gf_GetLowByte(mEndHr)

        mDataByteArray(19) = gf_GetLowByte(mStartMin)
        mDataByteArray(20) = gf_GetLowByte(mEndMin)

        If mTypeTimeDuration Then
            temp = &H1 'mTypeTimeDuration :  End, Continue
        Else
            temp = 0 'End at Time EndHr:EndMin'
        End If

        ' Bit 1 is set when either part is nonzero; Or on the two Integers is a bitwise Or, and a
        ' nonzero result counts as True.
        If mTZ_SubDuration_Hr Or mTZ_SubDuration_Mn Then
            temp = temp Or &H2 'mTZ_SubDuration_Hr and M
        End If
        If (mTZ_SubDuration_Hr > 0) Then
            ' The shift writes back into mTZ_SubDuration_Hr, so after FreezeDry the field holds
            ' the shifted value, 3 becoming 24; hours up to 31 fit in bits 3 to 7. Example: 3 h 30
            ' min in duration mode gives 1 Or 2 Or 24 = 27, which is &H1B.
            mTZ_SubDuration_Hr = mTZ_SubDuration_Hr << 3 '2^3 to make room for the time duration status bit
            temp = temp Or mTZ_SubDuration_Hr
        End If

        'E 0H HHM MMMM
        mDataByteArray(21) = gf_GetLowByte(temp)

        ' With zero minutes, byte 22 is left as it was, which is 0 on a new instance.
        If mTZ_SubDuration_Mn > 0 Then
            mDataByteArray(22) = gf_GetLowByte(mTZ_SubDuration_Mn)
        End If

        ' The CRC over bytes 0 to 22 is stored at 23 and 24, then the checksum over bytes 0 to 24,
        ' CRC included, at 25 and 26.
        mCRC = Calc_CRC()
        mDataByteArray(DB_TZ_Record.TZ_RECORD_SIZE - 3) = gf_GetHighByte(mCRC)
        mDataByteArray(DB_TZ_Record.TZ_RECORD_SIZE - 2) = gf_GetLowByte(mCRC)

        mChkSum = Calc_ChkSum()

        mDataByteArray(DB_TZ_Record.TZ_RECORD_SIZE - 1) = gf_GetHighByte(mChkSum)
        mDataByteArray(DB_TZ_Record.TZ_RECORD_SIZE - 0) = gf_GetLowByte(mChkSum)

    End Sub
    Private Function Calc_ChkSum() As Integer
        'Determine CheckSum
        '-------------------------------------------------------------------
        Dim I As Integer
        Dim CheckSum As Integer

        For I = 0 To DB_TZ_Record.TZ_RECORD_SIZE - 2
            CheckSum = CheckSum + mDataByteArray(I)
            mDataByteString = mDataByteString & Chr(mDataByteArray(I))
        Next I

        Calc_ChkSum = CheckSum

    End Function
    Private Function Calc_CRC() As Integer
        'CRC-16 with the reflected polynomial &HA001, table driven one nibble at a time
        '----------------------------------------------------------------------------

        '  Function unsigned short int Calc_CRC
        Dim decChar As Integer 'index
        Dim temp As Integer 'temporary local
        Dim crc As Integer ' CRC value
        Dim wValue As Integer
        Dim I As Integer
        Dim j As Integer

        Dim QuickTab(15) As Integer 'table of values for fast execution

        QuickTab(0) = &H0  '[Hex], ' = 0 decimal
        QuickTab(1) = &HCC01  ' = 52225
        QuickTab(2) = &HD801  ' = 55297
        QuickTab(3) = &H1400 ' = 5120
        QuickTab(4) = &HF001 ' = 61441
        QuickTab(5) = &H3C00 ' = 15360
        QuickTab(6) = &H2800 ' = 10240
        QuickTab(7) = &HE401 ' = 58369
        QuickTab(8) = &HA001 ' = 40961
        QuickTab(9) = &H6C00 ' = 27648
        QuickTab(10) = &H7800 ' = 30720
        QuickTab(11) = &HB401 ' = 46081
        QuickTab(12) = &H5000 ' = 20480
        QuickTab(13) = &H9C01 ' = 39937
        QuickTab(14) = &H8801 ' = 34817
        QuickTab(15) = &H4400  '[Hex], ' = 17408 decimal

        For I = 0 To DB_TZ_Record.TZ_RECORD_SIZE - 4
            mDataByteString = mDataByteString & Chr(mDataByteArray(I))
        Next I
        crc = &HFFFF
        For j = 1 To Len(mDataByteString)
            'preserve sign
            If crc < 0 Then
                'negative 
                wValue = (Not crc) Or 1

                'negative to remove bit 15
                wValue = (Not ((wValue And &HFFF0&) \ 16)) And &HFFF&
            Else
                'positive
                wValue = (((crc And &HFFF0&) \ 16) And &HFFF&)
            End If
            temp = QuickTab((Asc(Mid(mDataByteString, j, 1)) Xor crc) And &HF&) Xor wValue

            'preserve sign
            If temp < 0 Then 'OK VB TREATS ZERO as POSITIVE
                'negative
                wValue = (Not temp) Or 1
                'negative to remove bit 15
                wValue = (Not ((wValue And &HFFF0&) \ 16)) And &HFFF&
            Else
                'positive
                wValue = (((temp And &HFFF0&) \ 16) And &HFFF&)
            End If
            decChar = ((((Asc(Mid(mDataByteString, j, 1)) And 240) \ 16) And 15) Xor temp) And 15
            crc = QuickTab(decChar) Xor wValue
        Next j

        Calc_CRC = crc

    End Function

    ''' <summary>
    ''' Copies every field except mCRC, mChkSum, mModType and the frame; the sub-duration hours are
    ''' copied as they stand, so they arrive shifted if FreezeDry has already run on the source.
    ''' </summary>
    Public Sub mClone(ByVal TZ As DB_TZ_Record)
        mTZ_No = TZ.mTZ_No
        mTZName = TZ.mTZName
        mStartHr = TZ.mStartHr
        mEndHr = TZ.mEndHr
        mStartMin = TZ.mStartMin
        mEndMin = TZ.mEndMin
        mTypeTimeDuration = TZ.mTypeTimeDuration
        mTZ_SubDuration_Hr = TZ.mTZ_SubDuration_Hr
        mTZ_SubDuration_Mn = TZ.mTZ_SubDuration_Mn
        mTZDTotalMin = TZ.mTZDTotalMin
    End Sub
    Public Sub PackTZDuarationMin()
        ' Example: 3 h 30 min gives 3 * 60 + 30 = 210.
        mTZDTotalMin = mTZ_SubDuration_Hr * 60 + mTZ_SubDuration_Mn
    End Sub
    Public Sub UnPackTZDurationMin()
        'Split the single TotMin TZ value into HR and MIN
        Dim j, temp As Integer
        ' Zero and totals under an hour are handled directly; larger totals go through the two
        ' loops.
        If mTZDTotalMin = 0 Then
            mTZ_SubDuration_Hr = 0
            mTZ_SubDuration_Mn = 0
        ElseIf mTZDTotalMin < 60 Then
            mTZ_SubDuration_Hr = 0
            mTZ_SubDuration_Mn = mTZDTotalMin
        Else
            ' Finds the largest j with 60 * j not above the total, up to 24 hours. Example: 210
            ' passes 60, 120 and 180, stops at 240 > 210 and keeps 3. Totals over 1440 leave the
            ' hour field unassigned.
            For j = 1 To 24
                temp = 60 * j
                If temp = mTZDTotalMin Then
                    mTZ_SubDuration_Hr = j
                    Exit For
                ElseIf temp > mTZDTotalMin Then
                    mTZ_SubDuration_Hr = j - 1
                    Exit For
                End If
            Next

            'Get the Min value
            For j = 1 To 24
                temp = mTZDTotalMin - 60 * j
                If temp < 60 Then
                    mTZ_SubDuration_Mn = temp
                    Exit For
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Returns one list line, whose layout depends on mTypeTimeDuration.
    ''' </summary>
    Public Function BuildFormatedString() As String
        'Build the list text item
        Dim s_tznmumber_field, s_name_field, s_starttime_field, s_endtime_field, s_duration_field As String

        'Check what type of TZ to build the string

        If Not mTypeTimeDuration Then
            'Time Dural
            s_tznmumber_field = PadToTwoDigits(mTZ_No)
            ' Example: TZ 1 from 8:00 to 17:30 with no sub-duration gives 01 08:00-17:30 00:00.
            s_starttime_field = PadToTwoDigits(mStartHr) & ":" & PadToTwoDigits(mStartMin)
            s_endtime_field = PadToTwoDigits(mEndHr) & ":" & PadToTwoDigits(mEndMin)
            s_duration_field = PadToTwoDigits(mTZ_SubDuration_Hr) & ":" & PadToTwoDigits(mTZ_SubDuration_Mn)

            BuildFormatedString = s_tznmumber_field & " " & s_starttime_field & "-" & s_endtime_field & " " & s_duration_field
        Else
            ' Toggle Table Index  16 Character Toggle definition name  To End Time
            '    01. VACATION MODE  12:44


            s_tznmumber_field = PadToTwoDigits(mTZ_No)
            ' The label comes from gf_Get_GlobalString with key 2660, not from mTZName.
            s_name_field = gf_Get_GlobalString("2660")

            'Keep at most the first 11 characters of the definition name
            If s_name_field.Length > 11 Then
                s_name_field = s_name_field.Remove(11, s_name_field.Length - 11)
            Else
                ' Shorter labels are padded with spaces to 11 characters, so the end time starts
                ' in the same column on every line.
                s_name_field = s_name_field.PadRight(11)
            End If

            s_endtime_field = PadToTwoDigits(mEndHr) & ":" & PadToTwoDigits(mEndMin)


            BuildFormatedString = s_tznmumber_field & " " & s_name_field & " " & s_endtime_field
        End If

    End Function
    ''' <summary>
    ''' Adds a leading zero only when the text is a single character: 7 gives 07, 123 stays 123 and
    ''' -5 stays -5.
    ''' </summary>
    Private Function PadToTwoDigits(ByVal n As Integer) As String
        Dim s As String = n.ToString
        If s.Length < 2 Then s = "0" & s
        PadToTwoDigits = s
    End Function


End Class
