' Converts a group record between its fields and a 223-byte frame. ReHydrate decodes the group
' number, name, 100 key numbers and release type from a KWMsg, whose offsets lie one above the
' frame's. FreezeDry writes the same fields into mDataByteArray, then a CRC, then a checksum. The
' checksum covers the CRC bytes, so Calc_CRC has to run first, and both calculators append to the
' mDataByteString field. mClone copies the fields from another record.
Option Strict Off
Option Explicit On
Public Class DB_Group_Record

    '--------------------------------------------------------------------
    '
    '   MEMBERS
    '
    '--------------------------------------------------------------------
    Public mGrpNo As Integer
    Public mGrpName As String
    ''' <summary>
    ''' Has 101 slots, 0 to 100, but ReHydrate, FreezeDry and mClone read and write only slots 0 to
    ''' 99, so slot 100 is never stored.
    ''' </summary>
    Public mGrpKeyList(100) As Integer
    Public mCRC As Integer
    Public mChkSum As Integer

    Public Const MAX_GRP_SZ As Integer = 100
    ''' <summary>
    ''' Also used as the index of the last frame byte: FreezeDry writes bytes 0 to 222, with the
    ''' checksum at 221 and 222, inside the 256-byte mDataByteArray.
    ''' </summary>
    Public Const GRP_RECORD_SIZE As Integer = 222 'THIS MUST BE DIVISIBLE BY 2
    Public mDataByteArray(255) As Byte
    Enum GrpReleaseType
        GROUP_RELEASE_GLOBAL = 0
        GROUP_RELEASE_ALL_KEYS = 1
        GROUP_RELEASE_NEXT_AVAILABLE_KEY = 2
        GROUP_RELEASE_UNUSED = 3
    End Enum

    Public mGrpRelType As GrpReleaseType

    '--------------------------------------------------------------------
    ' User record properties modifies their state
    '--------------------------------------------------------------------
    Public mModType As KW_DB_Mgr.DBModType

    ''' <summary>
    ''' Work string that Calc_CRC and Calc_ChkSum append frame bytes to as characters; the CRC is
    ''' taken over its whole length.
    ''' </summary>
    Private mDataByteString As String

    '--------------------------------------------------------------------
    Public Sub New()
        MyBase.New()
    End Sub

    '####################################################################
    '
    '   MEMBERS METHODS
    '
    '####################################################################
    Public Sub ReHydrate(ByVal RawDataMsg As KWMsg)
        Dim i As Integer
        Dim p1 As Integer

        'Retrieve KeyInfo Values from a ByteArray
        '----------------------------------------------------
        mGrpNo = RawDataMsg(1)
        mGrpName = RawDataMsg.GetString(2, 16)


        ' Each key number is two bytes, high byte first: key i starts at message offset 18 + 2i,
        ' so key 0 uses 18 and 19 and key 99 uses 216 and 217.
        For i = 0 To 99
            p1 = i * 2 + 18
            mGrpKeyList(i) = RawDataMsg(p1) * 256 + RawDataMsg(p1 + 1)
        Next i
        ' Only the low two bits are kept, giving 0 to 3, one value per GrpReleaseType member.
        mGrpRelType = RawDataMsg(218) And &H3
    End Sub
    Public Sub FreezeDry()
        'Push each KeyInfo value into DB_Group_Record Byte Array for Storage
        '-------------------------------------------------------------------------

        Dim I As Integer
        Dim p1 As Integer

        mDataByteArray(0) = gf_GetLowByte(mGrpNo)

        ' Trailing spaces are removed before the name is copied with 1-based positions 1 to 16
        ' into bytes 1 to 16.
        mGrpName = mGrpName.TrimEnd()

        For I = 0 To 15
            mDataByteArray(I + 1) = gf_GetChar((I + 1), mGrpName)
        Next

        For I = 0 To 99
            ' Same high-then-low layout as ReHydrate, one offset lower: key 0 goes to bytes 17 and
            ' 18, key 99 to 215 and 216.
            p1 = I * 2 + 17
            mDataByteArray(p1) = gf_GetHighByte(mGrpKeyList(I))
            mDataByteArray(p1 + 1) = gf_GetLowByte(mGrpKeyList(I))
        Next

        mDataByteArray(217) = mGrpRelType
        mDataByteArray(218) = 0 'padding

        ' The CRC is stored first because the checksum that follows sums bytes 0 to 220, which
        ' includes the CRC bytes at 219 and 220.
        mCRC = Calc_CRC()
        mDataByteArray(DB_Group_Record.GRP_RECORD_SIZE - 3) = gf_GetHighByte(mCRC)
        mDataByteArray(DB_Group_Record.GRP_RECORD_SIZE - 2) = gf_GetLowByte(mCRC)

        mChkSum = Calc_ChkSum()
        mDataByteArray(DB_Group_Record.GRP_RECORD_SIZE - 1) = gf_GetHighByte(mChkSum)
        mDataByteArray(DB_Group_Record.GRP_RECORD_SIZE - 0) = gf_GetLowByte(mChkSum)
    End Sub
    Private Function Calc_ChkSum() As Integer
        'Determine CheckSum
        '-------------------------------------------------------------------
        Dim I As Integer
        Dim CheckSum As Integer

        ' Plain byte sum; at most 221 * 255 = 56355, so it fits the Integer and the two stored
        ' bytes.
        For I = 0 To DB_Group_Record.GRP_RECORD_SIZE - 2
            CheckSum = CheckSum + mDataByteArray(I)
            mDataByteString = mDataByteString & Chr(mDataByteArray(I))
        Next I

        Calc_ChkSum = CheckSum

    End Function
    Private Function Calc_CRC() As Integer
        'CRC-16 with the reflected polynomial &HA001, table driven one nibble at a time
        '----------------------------------------------------------------------------

        '   unsigned short int Calc_CRC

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

        ' Bytes 0 to 218, the data ahead of the CRC slot, are appended as characters.
        For I = 0 To DB_Group_Record.GRP_RECORD_SIZE - 4
            mDataByteString = mDataByteString & Chr(mDataByteArray(I))
        Next I

        crc = &HFFFF
        ' Each character updates the register twice, low nibble first and then high nibble: the
        ' nibble Xor the register picks a QuickTab entry, which is Xored with the register shifted
        ' right four bits (wValue). Example: byte 0 with crc &HFFFF gives index 15 and temp =
        ' &H4400 Xor &HFFF = &H4BFF, then index 15 again and crc = &H4400 Xor &H4BF = &H40BF.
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
    ''' Copies number, name, release type and the 100 keys. mCRC, mChkSum, mModType and the frame
    ''' are not copied.
    ''' </summary>
    Public Sub mClone(ByVal Grp As DB_Group_Record)
        Dim i As Integer
        mGrpNo = Grp.mGrpNo
        mGrpName = Grp.mGrpName
        mGrpRelType = Grp.mGrpRelType
        For i = 0 To 99
            mGrpKeyList(i) = Grp.mGrpKeyList(i)
        Next
    End Sub


End Class
