' Converts a user's restriction list between fields and a byte frame. ReHydrate reads a big-endian
' user ID and 25 four-byte entries from a KWMsg into DB_Restriction_Record objects. FreezeDry
' packs the same entries into mDataByteArray, one offset lower than the message, and then appends
' a CRC and a checksum that also covers the CRC. Both calculators append to the shared
' mDataByteString. New allocates the list before Init_RNode fills it, and both ReHydrate and
' mClone rely on that array.
Option Strict Off
Option Explicit On
Public Class DB_RestNode_Record

    '--------------------------------------------------------------------
    '
    '   MEMBERS
    '
    '--------------------------------------------------------------------
    Public mUserID As Integer
    ''' <summary>
    ''' ReDim in New gives 26 slots, 0 to 25; Init_RNode creates entries 0 to 24, and only those are
    ''' decoded, encoded and cloned.
    ''' </summary>
    Public mRest_List() As DB_Restriction_Record
    Public Const MAX_RESTRICTION_CT As Integer = 25

    Public mCRC As Integer
    Public mChkSum As Integer

    ''' <summary>
    ''' The frame spans bytes 0 to 105: the user ID, 25 four-byte entries at 2 to 101, the CRC at
    ''' 102 and 103, and the checksum at 104 and 105.
    ''' </summary>
    Public Const RNODE_RECORD_SIZE As Integer = 105
    Public mDataByteArray(255) As Byte
    Private mDataByteString As String

    '--------------------------------------------------------------------
    ' User record properties modifies their state
    '--------------------------------------------------------------------
    Public mModType As KW_DB_Mgr.DBModType
    '--------------------------------------------------------------------
    '   MEMBER METHODS
    '
    '--------------------------------------------------------------------
    Public Sub ReHydrate(ByVal RawDataMsg As KWMsg)
        Dim I As Integer
        Dim p1 As Integer

        'Retrieve User Info Values from a ByteArray
        '----------------------------------------------------
        mUserID = 256 * RawDataMsg(1) + RawDataMsg(2)
        ' Fresh entries are created before decoding, so nothing from earlier contents survives,
        ' and disabled entries end up with all fields at their defaults.
        Init_RNode()
        For I = 0 To 24
            p1 = I * 4 + 3
            mRest_List(I).mKeyFlag = False
            mRest_List(I).mEnabledFlag = False

            ' Bit 7 of the third byte is the enable flag, and only enabled entries are decoded.
            ' Example: &H92 &H34 &H85 &H7F gives key/group 2 * 256 + &H34 = 564, key flag set,
            ' holiday TZ 1, TZ 5 and DOW 127.
            If RawDataMsg(p1 + 2) And &H80 Then
                mRest_List(I).mEnabledFlag = True
                mRest_List(I).mKey_Grp_No = 256 * (RawDataMsg(p1) And &HF) + RawDataMsg(p1 + 1)
                If RawDataMsg(p1) And &H80 Then mRest_List(I).mKeyFlag = True
                mRest_List(I).mHoliday_TZ = (RawDataMsg(p1) And &H70) \ 16
                mRest_List(I).mTZ = RawDataMsg(p1 + 2) And &H7F
                mRest_List(I).mDOW = RawDataMsg(p1 + 3)
            End If
        Next I


    End Sub

    Public Sub FreezeDry()
        'Push each User Info value into DB_RestNode_Record Byte Array for Storage
        '-------------------------------------------------------------------------

        Dim I As Integer
        Dim p1 As Integer
        Dim temp As Integer

        mDataByteArray(0) = gf_GetHighByte(mUserID)
        mDataByteArray(1) = gf_GetLowByte(mUserID)
        For I = 0 To 24
            ' Same four-byte layout, one offset lower than the message and starting at byte 2;
            ' every entry is written, enabled or not.
            p1 = I * 4 + 2

            'Key Group No building
            temp = gf_GetHighByte(mRest_List(I).mKey_Grp_No)
            If mRest_List(I).mKeyFlag Then
                temp = temp Or &H80
            End If

            'Holiday Time Zone No
            temp = temp Or (mRest_List(I).mHoliday_TZ << 4)

            mDataByteArray(p1) = gf_GetLowByte(temp)
            mDataByteArray(p1 + 1) = gf_GetLowByte(mRest_List(I).mKey_Grp_No)

            'Enable/disable bit assignment
            temp = gf_GetLowByte(mRest_List(I).mTZ)
            If mRest_List(I).mEnabledFlag Then
                temp = temp Or &H80
            End If

            mDataByteArray(p1 + 2) = gf_GetLowByte(temp)
            mDataByteArray(p1 + 3) = gf_GetLowByte(mRest_List(I).mDOW)

        Next I

        ' The CRC over bytes 0 to 101 is stored first because the checksum over bytes 0 to 103
        ' includes it.
        mCRC = Calc_CRC
        mDataByteArray(DB_RestNode_Record.RNODE_RECORD_SIZE - 3) = gf_GetHighByte(mCRC)
        mDataByteArray(DB_RestNode_Record.RNODE_RECORD_SIZE - 2) = gf_GetLowByte(mCRC)

        mChkSum = Calc_ChkSum
        mDataByteArray(DB_RestNode_Record.RNODE_RECORD_SIZE - 1) = gf_GetHighByte(mChkSum)
        mDataByteArray(DB_RestNode_Record.RNODE_RECORD_SIZE - 0) = gf_GetLowByte(mChkSum)


    End Sub
    Private Function Calc_ChkSum() As Integer
        'Determine CheckSum
        '-------------------------------------------------------------------
        Dim I As Integer
        Dim CheckSum As Integer

        ' Sum of 104 bytes, at most 104 * 255 = 26520.
        For I = 0 To DB_RestNode_Record.RNODE_RECORD_SIZE - 2
            CheckSum = CheckSum + mDataByteArray(I)
            mDataByteString = mDataByteString & Chr(mDataByteArray(I))
        Next I

        Calc_ChkSum = CheckSum

    End Function
    Private Function Calc_CRC() As Integer
        'CRC-16 with the reflected polynomial &HA001, table driven one nibble at a time
        '----------------------------------------------------------------------------
        Dim decChar As Integer 'index
        ' unsigned short int Calc_CRC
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

        For I = 0 To DB_RestNode_Record.RNODE_RECORD_SIZE - 4
            mDataByteString = mDataByteString & Chr(mDataByteArray(I))
        Next I

        crc = &HFFFF
        ' The register starts at &HFFFF and has no final inversion; the value returned is the
        ' register after the last character.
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
    ''' Replaces entries 0 to 24 with new records holding default values and zeroes the stored CRC
    ''' and checksum; the array must already be allocated.
    ''' </summary>
    Private Sub Init_RNode()
        Dim i As Integer
        For i = 0 To 24
            mRest_List(i) = New DB_Restriction_Record
            mCRC = 0
            mChkSum = 0
        Next

    End Sub
    '--------------------------------------------------------------------
    '
    '   Construction/Destruction
    '
    '--------------------------------------------------------------------
    Public Sub New()
        MyBase.New()
        ' NOTE : initialize global variable in the Init_RNode() method
        ReDim mRest_List(MAX_RESTRICTION_CT)
        Init_RNode()
    End Sub
    ''' <summary>
    ''' Copies field by field into this record's existing entries, so the two records keep separate
    ''' entry objects; mb1, mb2, mRestUID and each entry's name and mod-type fields are not copied.
    ''' </summary>
    Public Sub mClone(ByVal RNode As DB_RestNode_Record)
        Dim i As Integer
        mUserID = RNode.mUserID
        For i = 0 To 24
            mRest_List(i).mKey_Grp_No = RNode.mRest_List(i).mKey_Grp_No
            mRest_List(i).mKeyFlag = RNode.mRest_List(i).mKeyFlag
            mRest_List(i).mEnabledFlag = RNode.mRest_List(i).mEnabledFlag
            mRest_List(i).mTZ = RNode.mRest_List(i).mTZ
            mRest_List(i).mHoliday_TZ = RNode.mRest_List(i).mHoliday_TZ
            mRest_List(i).mDOW = RNode.mRest_List(i).mDOW

            mRest_List(i).mRest_Position = RNode.mRest_List(i).mRest_Position

        Next
    End Sub

End Class
