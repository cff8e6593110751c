' Converts a key record between its fields and a 44-byte frame followed by four zero bytes.
' ReHydrate decodes a KWMsg, whose offsets run one above the frame's, into the key number and SKR
' mode, two names, access and note flags, the oDallas bytes and the slave and slot. FreezeDry
' packs the same fields into mDataByteArray, then adds a CRC and a checksum. Calc_CRC must run
' before Calc_ChkSum because the checksum sums the CRC bytes, and both append to the shared
' mDataByteString. mClone copies the fields from another record.
Option Strict Off
Option Explicit On

Public Class DB_Key_Record
    '*******************************************************************************
    ' Module:           CT_KeyRecord
    ' File Name:        CT_KeyRecord.cls
    ' Creation Date:    11/22/99
    '
    ' Description:
    '    Nested Collection Class module for better managing a Key Record collections
    '******************************************************************************
    Public Const KEY_RECORD_SIZE As Integer = 44
    Public mKeyNo As Integer
    Public mKeyName As String
    Public mKeyName2 As String
    Public mKeyAccess As KeyAccessType 'eSingleUserAccess'  '0=Single User Access 1=Dual User Access
    Public mSKR_Enable As Boolean
    Public mSKR_Mode As SKRType 'eDeactivated   '0=deactivated 1=Full Secured Mode 2=Dept Secured Mode 3= Dept Mode 4= Unsecured Mode
    Public mNoteRequiredFlag As Boolean
    ''' <summary>
    ''' Family code, serial bytes and CRC byte, each read from and written to the frame as a single
    ''' byte; SN has 7 slots, 0 to 6.
    ''' </summary>
    Public Class typeDallasNo
        Public FamilalyCode As Integer
        Public SN(6) As Integer
        Public CRC As Integer
    End Class
    Public oDallas As New typeDallasNo
    Public mCRC As Integer
    Public mChkSum As Integer
    ''' <summary>
    ''' Slave and slot pair; ReHydrate keeps only the low six bits of the slave byte, 0 to 63.
    ''' </summary>
    Class typeKeyLoc
        Public SlaveID As Integer
        Public SlotID As Integer
    End Class
    Public oLearnedKeyInfoBU As New typeKeyLoc

    Public mDataByteArray(255) As Byte
    Private mDataByteString As String
    Public mModType As KW_DB_Mgr.DBModType


    Public ReservationRecords As Collection
    Public ReservUserRecords As Collection

    Enum KeyAccessType
        SingleUserAccess
        DualUserAccess
        TripleUserAccess
    End Enum

    Enum SKRType
        Deactivated   '0=deactivated 
        Full_SecureMode ' = 1
        Dept_SecureMode ' = 2,
        Dept_Mode       ' = 3,
        Unsecure_Mode   ' = 4
    End Enum

    ''' <summary>
    ''' Key number as at least four digits: key 7 named Front gives 0007---Front.
    ''' </summary>
    Public Overrides Function toString() As String
        toString = Format((mKeyNo), "0000") & "---" & mKeyName
    End Function

    Public Sub ReHydrate(ByVal RawDataMsg As KWMsg)
        'BuildText Lines of KeyInfo
        Try

            Dim I As Integer

            'Retrieve KeyInfo Values from a ByteArray
            '----------------------------------------------------
            mKeyAccess = KeyAccessType.SingleUserAccess

            ' The key number is 12 bits, the low nibble of byte 1 above byte 2, so 0 to 4095.
            ' Example: bytes &H32 and &H05 give 2 * 256 + 5 = 517.
            mKeyNo = 256 * (RawDataMsg(1) And 15) + RawDataMsg(2)

            'SKR Settings
            mSKR_Mode = ((RawDataMsg(1) And &HF0) >> 4)
            If mSKR_Mode > 0 Then
                mSKR_Enable = True
            Else
                mSKR_Enable = False
            End If

            mKeyName = RawDataMsg.GetString(3, 16)

            mKeyName2 = RawDataMsg.GetString(19, 8)

            ' Bit 1 is tested after bit 0, so a byte with both bits set yields TripleUserAccess;
            ' with neither bit set, the SingleUserAccess default set above stays.
            If RawDataMsg(28) And &H1 Then mKeyAccess = KeyAccessType.DualUserAccess
            If RawDataMsg(28) And &H2 Then mKeyAccess = KeyAccessType.TripleUserAccess

            If RawDataMsg(28) And &H4 Then
                mNoteRequiredFlag = True
            Else
                mNoteRequiredFlag = False

            End If
            oDallas.FamilalyCode = RawDataMsg(29)
            For I = 0 To 6
                oDallas.SN(I) = RawDataMsg(I + 30)
            Next
            oDallas.CRC = RawDataMsg(36)

            ' Only the low six bits of the slave byte are kept, 0 to 63.
            oLearnedKeyInfoBU.SlaveID = RawDataMsg(37) And &H3F
            oLearnedKeyInfoBU.SlotID = RawDataMsg(38)
        Catch ex As Exception
            MsgBox("ReHydrate Key " & ex.Message)
        End Try

    End Sub

    Public Sub FreezeDry()
        'Push each KeyInfo value into DB_KeyRecord Byte Array for Storage
        '-------------------------------------------------------------------------

        Dim I As Integer

        ' The mode is stored only while mSKR_Enable is True; with it False the high nibble is 0,
        ' so ReHydrate reads the mode back as Deactivated. Example: key 517 with mode 3 gives (2
        ' And &HF) + 48 = 50, which is &H32.
        If mSKR_Enable Then
            mDataByteArray(0) = (gf_GetHighByte(mKeyNo) And &HF) + 16 * mSKR_Mode     'Store Key No and Set the mSKR_Enable Status Bit and mSKR_Mode value
        Else
            mDataByteArray(0) = gf_GetHighByte(mKeyNo) And &HF
        End If

        mDataByteArray(1) = gf_GetLowByte(mKeyNo)

        mKeyName = mKeyName.TrimEnd()

        For I = 0 To 15
            mDataByteArray(I + 2) = gf_GetChar((I + 1), mKeyName)
        Next

        mKeyName2 = mKeyName2.TrimEnd()
        ' The second name is written to bytes 18 to 26, nine positions.
        For I = 0 To 8
            mDataByteArray(I + 18) = gf_GetChar((I + 1), mKeyName2)
        Next
        I = 0
        ' Access goes in the low bits and the note flag in bit 2: TripleUserAccess with a note
        ' gives 2 Or 4 = 6.
        Select Case mKeyAccess
            Case KeyAccessType.SingleUserAccess
                I = 0
            Case KeyAccessType.DualUserAccess
                I = 1
            Case KeyAccessType.TripleUserAccess
                I = 2
            Case Else
                I = 0
        End Select

        If mNoteRequiredFlag Then
            I = I Or &H4
        End If

        mDataByteArray(27) = I

        ' The oDallas bytes follow at 28 to 35 and the slave and slot at 36 and 37, each passed
        ' through gf_GetLowByte.
        mDataByteArray(28) = gf_GetLowByte(oDallas.FamilalyCode)
        For I = 0 To 5
            mDataByteArray(I + 29) = gf_GetLowByte(oDallas.SN(I))
        Next
        mDataByteArray(35) = gf_GetLowByte(oDallas.CRC)

        mDataByteArray(36) = gf_GetLowByte(oLearnedKeyInfoBU.SlaveID)
        mDataByteArray(37) = gf_GetLowByte(oLearnedKeyInfoBU.SlotID)
        mDataByteArray(38) = 0
        mDataByteArray(39) = 0

        ' The CRC covers bytes 0 to 39 and goes in 40 and 41; the checksum then sums bytes 0 to
        ' 41, CRC included, into 42 and 43.
        mCRC = Calc_CRC()
        mDataByteArray(40) = gf_GetHighByte(mCRC)
        mDataByteArray(41) = gf_GetLowByte(mCRC)

        mChkSum = Calc_ChkSum()
        mDataByteArray(42) = gf_GetHighByte(mChkSum)
        mDataByteArray(43) = gf_GetLowByte(mChkSum)

        mDataByteArray(KeyPro.DB_Key_Record.KEY_RECORD_SIZE) = 0
        mDataByteArray(45) = 0
        mDataByteArray(46) = 0
        mDataByteArray(47) = 0
    End Sub
    Private Function Calc_ChkSum() As Integer
        'Determine CheckSum
        '-------------------------------------------------------------------
        Dim I As Integer
        Dim CheckSum As Integer

        ' Sum of 42 bytes, at most 42 * 255 = 10710.
        For I = 0 To 41
            CheckSum = CheckSum + mDataByteArray(I)
            mDataByteString = mDataByteString & Chr(mDataByteArray(I))
        Next I

        Calc_ChkSum = CheckSum

    End Function
    Private Function Calc_CRC() As Integer
        'CRC-16 with the reflected polynomial &HA001, table driven one nibble at a time
        '----------------------------------------------------------------------------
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


        For I = 0 To 39
            mDataByteString = mDataByteString & Chr(mDataByteArray(I))
        Next I

        crc = &HFFFF

        ' Same nibble-at-a-time update as the other record types: each character's low nibble and
        ' then its high nibble index QuickTab, and the entry is Xored with the running value
        ' shifted right four bits.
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

    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Copies into this record's own oDallas and oLearnedKeyInfoBU objects, but the SN assignment
    ''' copies the array reference, so afterwards both records share one serial array. mCRC,
    ''' mChkSum, mModType, the frame and the two collections are not copied.
    ''' </summary>
    Public Sub mClone(ByVal Key As DB_Key_Record)

        mKeyNo = Key.mKeyNo
        mKeyName = Key.mKeyName
        mKeyName2 = Key.mKeyName2
        mKeyAccess = Key.mKeyAccess

        oDallas.CRC = Key.oDallas.CRC
        oDallas.FamilalyCode = Key.oDallas.FamilalyCode
        oDallas.SN = Key.oDallas.SN

        oLearnedKeyInfoBU.SlaveID = Key.oLearnedKeyInfoBU.SlaveID
        oLearnedKeyInfoBU.SlotID = Key.oLearnedKeyInfoBU.SlotID

        mNoteRequiredFlag = Key.mNoteRequiredFlag
        mSKR_Enable = Key.mSKR_Enable
        mSKR_Mode = Key.mSKR_Mode


    End Sub
End Class
