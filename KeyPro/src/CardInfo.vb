''' <summary>
''' A user's access card: its type, raw number and facility code, and the nine card-data bytes the
''' cabinet stores for it. mCardData1 holds the highest byte of the card's bit frame and mCardData8
''' the lowest; mCardData9 holds the frame's length in bits. The card type last chosen is kept in
''' Key-Pro.ini ([LastConfig_Info] CardType).
''' </summary>
Public Class CardInfo

    ''' <summary>
    ''' Card formats. 0 to 4 are the list entries; 1 is the 64-bit raw card typed as eight hex bytes.
    ''' </summary>
    Public Enum UserCardType
        Unselected
        Standard_64Bit_Raw
        Standard_26BitWeigand
        HID_Corporate_1000
        GE_40BitFormat_4002
        USC_Type1
        GE_CardInfor_Type
    End Enum

    Public mUserID As Integer
    Public mUserFName As String = ""
    Public mUserLName As String = ""
    Public mRawData As Decimal
    Public mFacilityCode As Integer
    Public mCardData1 As Integer
    Public mCardData2 As Integer
    Public mCardData3 As Integer
    Public mCardData4 As Integer
    Public mCardData5 As Integer
    Public mCardData6 As Integer
    Public mCardData7 As Integer
    Public mCardData8 As Integer
    Public mCardData9 As Integer
    Public mDefaultCardType As UserCardType

    Sub New()
        Dim oConfigMgr As New KeyPro_ConfigMgr
        oConfigMgr.Init()
        mDefaultCardType = CType(oConfigMgr.GetCardSelectionType(), UserCardType)
    End Sub

    ''' <summary>
    ''' The name shown in the card type lists.
    ''' </summary>
    Public Function GetCardDescriptor(ByVal CardType As UserCardType) As String
        Select Case CardType
            Case UserCardType.Standard_64Bit_Raw
                Return "64-Bit Raw Card Data"
            Case UserCardType.Standard_26BitWeigand
                Return "Standard 26-Bit Wiegand"
            Case UserCardType.HID_Corporate_1000
                Return "HID Corporate 1000 (35-Bit)"
            Case UserCardType.GE_40BitFormat_4002
                Return "GE 40-Bit Format 4002"
            Case UserCardType.USC_Type1, UserCardType.GE_CardInfor_Type
                Return "USC Type 1"
            Case Else
                Return "Unselected"
        End Select
    End Function

    ''' <summary>
    ''' Keeps the chosen card type as the default for the next card entered on this PC.
    ''' </summary>
    Public Sub SetDefaultCardType(ByVal CardType As Integer)
        Dim oConfigMgr As New KeyPro_ConfigMgr
        oConfigMgr.Init()
        oConfigMgr.SetCardSelectionType(CardType)
        mDefaultCardType = CType(CardType, UserCardType)
    End Sub

    ''' <summary>
    ''' Builds the card's bit frame from mRawData and mFacilityCode for the given type and splits it
    ''' into mCardData1..8 (highest byte first), with the frame length in mCardData9. For the 64-bit
    ''' raw card mCardData1..8 are already set from the eight hex bytes; only mCardData9 is set.
    ''' </summary>
    Public Sub ExplodeInfo(ByVal CardType As Integer)
        Dim Frame As Decimal
        Dim BitCount As Integer
        Dim CardNo As Decimal = Decimal.Truncate(mRawData)
        Dim i As Integer
        Dim bParity As Integer

        Select Case CardType
            Case UserCardType.Standard_64Bit_Raw
                mCardData9 = 64
                Exit Sub

            Case UserCardType.Standard_26BitWeigand
                ' P + 8-bit facility + 16-bit card number + P: even parity over the first 12 data
                ' bits, odd parity over the last 12.
                Frame = (mFacilityCode And &HFF) * 65536D + (CardNo Mod 65536D)
                Frame = Frame * 2D
                bParity = BitsSet(Frame, 13, 12) Mod 2
                Frame = Frame + bParity * 2D ^ 25
                Frame = Frame + (1 - BitsSet(Frame, 1, 12) Mod 2)
                BitCount = 26

            Case UserCardType.HID_Corporate_1000
                ' P1 + P2 + 12-bit company code + 20-bit card number + P35. P2 is even parity over
                ' bits 3-4, 6-7 ... 33-34, P35 odd parity over bits 2-3, 5-6 ... 32-33 and P1 odd
                ' parity over the whole frame (bit 1 being the first bit sent).
                Frame = ((mFacilityCode And &HFFF) * 1048576D + (CardNo Mod 1048576D)) * 2D
                bParity = 0
                For i = 3 To 34
                    If (i Mod 3) <> 2 AndAlso BitAt(Frame, 35 - i) Then bParity += 1
                Next
                Frame = Frame + (bParity Mod 2) * 2D ^ 33
                bParity = 0
                For i = 2 To 33
                    If (i Mod 3) <> 1 AndAlso BitAt(Frame, 35 - i) Then bParity += 1
                Next
                Frame = Frame + (1 - bParity Mod 2)
                Frame = Frame + (1 - BitsSet(Frame, 0, 34) Mod 2) * 2D ^ 34
                BitCount = 35

            Case UserCardType.Unselected
                Frame = 0
                BitCount = 0

            Case Else
                ' GE 40-bit 4002, USC Type 1 and the special types: 8-bit facility code above a
                ' 32-bit card number.
                Frame = (mFacilityCode And &HFF) * 4294967296D + (CardNo Mod 4294967296D)
                BitCount = 40
        End Select

        mCardData8 = ByteAt(Frame, 0)
        mCardData7 = ByteAt(Frame, 1)
        mCardData6 = ByteAt(Frame, 2)
        mCardData5 = ByteAt(Frame, 3)
        mCardData4 = ByteAt(Frame, 4)
        mCardData3 = ByteAt(Frame, 5)
        mCardData2 = ByteAt(Frame, 6)
        mCardData1 = ByteAt(Frame, 7)
        mCardData9 = BitCount
    End Sub

    Private Function ByteAt(ByVal Frame As Decimal, ByVal n As Integer) As Integer
        Return CInt(Decimal.Truncate(Frame / CDec(2D ^ (8 * n))) Mod 256D)
    End Function

    Private Function BitAt(ByVal Frame As Decimal, ByVal n As Integer) As Boolean
        Return (Decimal.Truncate(Frame / CDec(2D ^ n)) Mod 2D) = 1D
    End Function

    ''' <summary>
    ''' Number of set bits among Count bits starting at bit From (bit 0 the lowest).
    ''' </summary>
    Private Function BitsSet(ByVal Frame As Decimal, ByVal From As Integer, ByVal Count As Integer) As Integer
        Dim i As Integer
        Dim n As Integer
        For i = From To From + Count - 1
            If BitAt(Frame, i) Then n += 1
        Next
        Return n
    End Function

End Class
