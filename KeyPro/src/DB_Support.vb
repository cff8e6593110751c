' Holds record types for stored settings and notes, and converts a key reservation between its
' fields and a fixed byte message. DB_StaticVar and KWSetupOptions are plain public-field holders.
' DB_Resv_Record reads the reservation, key and user numbers from a KWMsg in ReHydrate. FreezeDry
' writes those numbers, the packed out-date, times and durations into mDataByteArray with a
' checksum. The duration bytes come from mLoadResevDuration's results, so that method runs before
' FreezeDry when they are wanted.
Option Strict On
Option Explicit On 
Public Class DB_StaticVar
    Public mStaticVarID As StaticVarTypes
    Public mS1 As String
    Public mS2 As String
    Public mS3 As String
    Public mS4 As String
    Public mN1 As Long
    Public mN2 As Long
    Public mN3 As Long
    Public mN4 As Long
    Public mN5 As Long
    Public mB1 As Boolean
    Public mB2 As Boolean
    ''' <summary>
    ''' IDs 0 to 2 come from implicit numbering and alarm and event IDs start at 10. KWNote and
    ''' KeyReturnReasons share values 1 and 2 with the names above them, so each pair of names
    ''' compares equal.
    ''' </summary>
    Public Enum StaticVarTypes As Integer
        DB_Sig
        UnresolvedKWNote
        UserDefinedNotes

        EMA_RemoveKey = 10
        EMA_ReturnKey = 11

        EMA_Alarm_KeyOverDue = 12
        EMA_Alarm_KeyNotTaken = 13
        EMA_Alarm_DoorLeftOpen = 14
        EMA_Alarm_IllegalEntry = 15
        EMA_Alarm_IllegalAccess = 16
        EMA_Alarm_KeyIllegalReturn = 17
        EMA_Alarm_ProblemKey = 18
        EMA_Alarm_Cancel = 19
        'added on 01/20/05
        EMA_Alarm_ACPower = 20
        'added on 04/2005
        EMA_Alarm_SecureKeyReturn = 21

        KWNote = UnresolvedKWNote
        KeyReturnReasons = UserDefinedNotes


    End Enum
End Class


''' <summary>
''' Plain holder for setup values; nothing in this class reads or checks them, so any ranges are
''' enforced where the fields are filled.
''' </summary>
Public Class KWSetupOptions
    Public mKWName As String
    Public mSN As Long
    Public mDate As String
    Public mTime As String
    Public mDateFormat As Integer
    Public mAccEnable As Boolean
    Public mDeptAccess As Boolean
    Public mReturnMethod As Integer
    Public mGrpRel As Boolean
    Public mRemoveByKeyName As Boolean

    Public mAlmSound As Integer
    Public mKWRelayInputOp As Boolean
    Public mKWCardReaderOp As Boolean '08/24/2003
    Public mKWArchiveWarning As Boolean '10/29/03
    Public mKWAlmRelayLatch As Boolean '02/09/04
    Public mSKREnable As Boolean  'Added 9/30/04
    Public mKeyNotTakenAlm As Boolean '10/01/04
    Public mKWBioEnable As Boolean
    Public mKWLine1 As String
    Public mKWLine2 As String
    Public mBaudH As Integer
    Public mBaudFlag As Boolean

    Public mCardLoginPINEnable As Boolean

#Region "Imported from Access 97 Version"
    Public mRemoveKeyNoteConfig As Integer
    Public mReturnKeyNoteConfig As Integer
#End Region

End Class

Public Class DB_Resv_Record

    ''' <summary>
    ''' Only the first 14 bytes of the 256-byte buffer form a message, and the checksum covers
    ''' exactly these.
    ''' </summary>
    Public Const RSV_RECORD_SIZE As Integer = 14

    Public mReservationNo As Long
    Public mResvKeyNo As Integer
    Public mResvUserNo As Integer
    Public mStartDate_Month As Integer
    Public mStartDate_Day As Integer
    Public mStartDate_Year As Integer
    Public mResvDateOut As Date
    Public mResvDateIn As Date
    Public mResvHrOut As Integer
    Public mResvMinOut As Integer
    Public mResvHrIn As Integer
    Public mResvMinIn As Integer
    Public mResvStatus As Integer
    Public mResvDurationHr As Integer
    Public mResvDurationMin As Integer
    Public mResvTotalMins As Long
    '-----------------------------------
    Public mCRC As Integer
    Public mChkSum As Integer
    Public mDataByteArray() As Byte = New Byte(255) {}
    Private mDataByteString As String

    Public Sub ReHydrate(ByVal RawDataMsg As KWMsg)
        Dim indx As Integer

        ' And &HEF clears bit 4 of the first byte, so 0xFF gives 239. The key and user numbers are
        ' read at offsets 1 and 3, the same positions where FreezeDry writes them high byte first.
        mReservationNo = (RawDataMsg.Item(0) And &HEF)
        mResvKeyNo = CInt(RawDataMsg.GetInteger(1))
        mResvUserNo = CInt(RawDataMsg.GetInteger(3))

    End Sub
    Public Sub FreezeDry()
        Dim indx, aByte As Integer
        mDataByteArray(0) = gf_GetLowByte(CInt(mReservationNo))
        mDataByteArray(1) = gf_GetHighByte(mResvKeyNo)
        mDataByteArray(2) = gf_GetLowByte(mResvKeyNo)
        mDataByteArray(3) = gf_GetHighByte(mResvUserNo)
        mDataByteArray(4) = gf_GetLowByte(mResvUserNo)
        aByte = 0
        ' Byte 5 holds the month in the high nibble and the day shifted right one bit in the low
        ' nibble. Byte 6 holds year minus 2000 in its low bits and the day's lowest bit in bit 7.
        ' For 25 Dec 2005, 12<<4 Or 25>>1 = 192 Or 12 = 204, and 5 Or (1<<7) = 133.
        aByte = CByte(gf_GetLowByte(mResvDateOut.Month) << 4) 'set the most significant nibble
        aByte = CByte((aByte Or (gf_GetLowByte(mResvDateOut.Day) >> 1)))
        mDataByteArray(5) = CByte(aByte)
        aByte = 0
        aByte = gf_GetLowByte(mResvDateOut.Year - 2000) 'we had two bits to spare
        aByte = CByte(aByte Or ((gf_GetLowByte(mResvDateOut.Day) And &H1) << 7))
        mDataByteArray(6) = CByte(aByte)
        mDataByteArray(7) = gf_GetLowByte(mResvHrOut)
        mDataByteArray(8) = gf_GetLowByte(mResvMinOut)
        '-------------------------------------------
        'Note: duration is totally ignored by the KC.  However to work around a big in the 
        '      firmware this value must be in the range 0 - 59 minutes and should NEVER 
        '      approach 24 hours.
        '-------------------------------------------
        mDataByteArray(9) = gf_GetLowByte(mResvDurationHr)
        mDataByteArray(10) = gf_GetLowByte(mResvDurationMin)
        '-------------------------------------------
        mDataByteArray(11) = 0
        mDataByteArray(12) = 0
        mChkSum = Calc_ChkSum()
        mDataByteArray(11) = gf_GetHighByte(mChkSum) 'One and the same all messages are 14 bytes
        mDataByteArray(12) = gf_GetLowByte(mChkSum)
    End Sub
    '--------------------------------------
    Private Function Calc_ChkSum() As Integer
        Dim indx, checkSum As Integer
        '-----------------------------------------------------------------
        'the 14th byte is reserved for an integer check sum
        '-----------------------------------------------------------------

        For indx = 0 To DB_Resv_Record.RSV_RECORD_SIZE - 1
            checkSum += mDataByteArray(indx)
            'Build the string
            mDataByteString = mDataByteString & Chr(mDataByteArray(indx))
        Next
        Return checkSum
    End Function
    Public Sub mLoadResevDuration()

        ' Comparing a Date with Nothing tests for the default value, midnight of 1 January year 1,
        ' so an unset return date gives zero duration. In that case mResvTotalMins keeps its
        ' previous value.
        If mResvDateIn = Nothing Then
            mResvDurationHr = 0
            mResvDurationMin = 0
        Else
            Dim dtln_OutTime, dtln_InTime As Date
            Dim tspn_Duration As TimeSpan
            ' The date and time parts are joined into text and parsed back with CDate, which
            ' follows the current culture's date format.
            dtln_OutTime = CDate(Me.mResvDateOut & " " & Me.mResvHrOut & ":" & Me.mResvMinOut)
            dtln_InTime = CDate(Me.mResvDateIn & " " & Me.mResvHrIn & ":" & Me.mResvMinIn)
            tspn_Duration = CDate(dtln_InTime).Subtract(dtln_OutTime)
            ' Int floors the total hours and Minutes takes only the minute part, so out 08:15 and
            ' in 10:05 give 1 hour, 50 minutes and 110 total minutes.
            Me.mResvDurationHr = CInt((Int(tspn_Duration.TotalHours)))
            Me.mResvDurationMin = tspn_Duration.Minutes
            Me.mResvTotalMins = CLng(tspn_Duration.TotalMinutes)

        End If
    End Sub

    ''' <summary>
    ''' Nothing to set up, because the byte buffer is allocated by its field initializer.
    ''' </summary>
    Public Sub New()
    End Sub

End Class
