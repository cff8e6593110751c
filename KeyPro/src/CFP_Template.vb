' Holds one fingerprint template as a byte buffer in the newer layout, given by
' FPTemplateDataPointers. The buffer is filled either from a received message by Re_Hydratye or by
' ConvertTemplate_KP2KP3, which copies fields from an import buffer in the older layout, given by
' OLD_TemplateDataPointers. Before conversion, the caller must fill mBinaryImportArray and set
' mUID. FreezeDry then copies the template bytes into mDataByteArray. Four-byte values are read
' most significant byte first from the import buffer and written back through SetFP_LongData,
' whose pairing with GetFP_LongData puts the least significant byte first.
Option Explicit On

Class CFP_Template

#Region " Constant Values "
  Public Const USER_FP_TEMPLATESIZE As Integer = 348
  Public Const IMPORT_TEMPLATESIZE As Integer = 2048

#End Region

#Region " Property Variables "

  Public mUID As Long
  Public mTemplateIndexID As Integer
  Public mDigitID As Integer
  Public mKWSN As Long
  ''' <summary>
  ''' The bound is an upper index, so each of these arrays has one more element than its constant,
  ''' for example indices 0 to 348 here.
  ''' </summary>
  Public mUserFPTemplate(USER_FP_TEMPLATESIZE) As Byte
  Public mDataByteArray(USER_FP_TEMPLATESIZE) As Byte
  Public mBinaryImportArray(IMPORT_TEMPLATESIZE) As Byte
  Public mModType As KW_DB_Mgr.DBModType

#End Region

#Region "Enumeration Values"
  Enum FPTemplateDataPointers
    TemplateID_Ptr = 0
    EmployeeID_Ptr = 4
    Password_Ptr = 8
    SensorVersion_Ptr = 12
    TemplateVersion_Ptr = 13
    Name_Ptr = 14
    FingerType_Ptr = 30
    AdminLevel_Ptr = 31
    Schedule_Ptr = 32
    SecurityThresh_Ptr = 33
    NoiseLevel_Ptr = 34
    CoreStatus_Ptr = 52
    IHCore_Ptr = 55
    IVCore_Ptr = 58
    XOffset_Ptr = 61
    YOffset_Ptr = 62
    Index_Ptr = 63
    FingerData_Ptr = 64
  End Enum
#End Region

#Region "Old Template Enumerations"
  Enum OLD_TemplateDataPointers
    TemplateID_Ptr = 0
    EmployeeID_Ptr = 4
    Password_Ptr = 8
    SensorVersion_Ptr = 12
    TemplateVersion_Ptr = 13
    Name_Ptr = 20
    FingerType_Ptr = 40
    AdminLevel_Ptr = 41
    Schedule_Ptr = 42
    SecurityThresh_Ptr = 43
    NoiseLevel_Ptr = 50
    CoreStatus_Ptr = 70
    IHCore_Ptr = 80
    IVCore_Ptr = 90
    XOffset_Ptr = 100
    YOffset_Ptr = 101
    Index_Ptr = 102
    FingerData_Ptr = 1000
  End Enum
#End Region

#Region " Method to Re-hydrate the FP templates "
  ''' <summary>
  ''' Message items 4 onward map one to one onto template offsets 0 to 347, so template byte k comes
  ''' from item k + 4.
  ''' </summary>
  Public Sub Re_Hydratye(ByVal SCMMsg As KWMsg)
    ' *** Data Offsets are taken from QuadByte Data Format Diagram ***
    Dim i As Integer

    ' *** Re - Hydrate the FP Template from the Rcvd Message ***

    mUID = CLng(SCMMsg.GetInteger(1))

    '* Retrieves the IndexID
    mTemplateIndexID = SCMMsg.Item(3)

    '* Retrieves the USer FP Template Data (348 Bytes)
    For i = 0 To 347
      mUserFPTemplate(i) = SCMMsg.Item(i + 4)
    Next

  End Sub

#End Region

#Region " Method to freeze Quadbyte data "
  ''' <summary>
  ''' Copies indices 0 through USER_FP_TEMPLATESIZE, which is 349 bytes and the whole array, and
  ''' does nothing when KWFlag is False.
  ''' </summary>
  Public Sub FreezeDry(ByVal KWFlag As Boolean)

    Dim i As Integer

    If KWFlag = True Then
      For i = 0 To USER_FP_TEMPLATESIZE
        mDataByteArray(i) = Me.mUserFPTemplate(i)
      Next
    Else
    End If

  End Sub
#End Region

#Region "Property Accessors"

  ''' <summary>
  ''' The enum value is used directly as the array index, so any pointer plus an offset must stay
  ''' within 0 to 348.
  ''' </summary>
  Public Sub SetFPTemplateData(ByVal DataPtr As FPTemplateDataPointers, ByVal Data As Byte)
    mUserFPTemplate(DataPtr) = Data
  End Sub

  Public Function GetFPTemplateData(ByVal i As FPTemplateDataPointers) As Byte
    Return mUserFPTemplate(i)
  End Function

  ''' <summary>
  ''' Writes four consecutive bytes starting at DataPtr, so the field after it must begin at least
  ''' four bytes later, as EmployeeID_Ptr does at 4 after TemplateID_Ptr at 0.
  ''' </summary>
  Public Sub SetFP_LongData(ByVal DataPtr As FPTemplateDataPointers, ByVal LongData As Long)
    '*** Desc : Sets the Long Data By Shifting the 32 bit data to respective places,
    '            Low word first (LSB To MSB)

    mUserFPTemplate(DataPtr) = gf_GetLowByte(LoWord(LongData))
    mUserFPTemplate(DataPtr + 1) = gf_GetHighByte(LoWord(LongData))
    mUserFPTemplate(DataPtr + 2) = gf_GetLowByte(HiWord(LongData))
    mUserFPTemplate(DataPtr + 3) = gf_GetHighByte(HiWord(LongData))
  End Sub

  Public Function GetFP_LongData(ByVal DataPtr As FPTemplateDataPointers) As Long
    '*** Desc : Gets the Long Data By Shifting to respective positions
    '           Low word first (LSB To MSB), as SetFP_LongData stores it
    Dim buInv As Long
    Dim muInv As Long
    Dim luInv As Long
    Dim uuInv As Long

    buInv = CInt(mUserFPTemplate(DataPtr))
    muInv = CInt(mUserFPTemplate(DataPtr + 1))
    luInv = CInt(mUserFPTemplate(DataPtr + 2))
    uuInv = CInt(mUserFPTemplate(DataPtr + 3))

    ' The byte at DataPtr is the least significant, so bytes 04 03 02 01 give &H01020304. Long
    ' arithmetic keeps the result in 0 to &HFFFFFFFF without overflow.
    Return ((uuInv * &H1000000) + (luInv * &H10000) + (muInv * &H100) + buInv)
  End Function

  ''' <summary>
  ''' Reads the import buffer with the byte at DataPtr as most significant, so bytes 01 02 03 04
  ''' give &amp;H01020304, the reverse of GetFP_LongData.
  ''' </summary>
  Private Function GetKW2_LongData(ByVal DataPtr As OLD_TemplateDataPointers) As Long
    '*** Desc : Gets the Long Data By Shifting to respective positions
    '           (MSB To LSB)
    Dim buInv As Long
    Dim muInv As Long
    Dim luInv As Long
    Dim uuInv As Long

    buInv = CInt(mBinaryImportArray(DataPtr))
    muInv = CInt(mBinaryImportArray(DataPtr + 1))
    luInv = CInt(mBinaryImportArray(DataPtr + 2))
    uuInv = CInt(mBinaryImportArray(DataPtr + 3))

    Return ((buInv * &H1000000) + (muInv * &H10000) + (luInv * &H100) + uuInv)
  End Function

  Private Function GetKW2_FPTemplateData(ByVal i As OLD_TemplateDataPointers) As Byte
    Return mBinaryImportArray(i)
  End Function
#End Region

#Region "Convert Template KP2 to KP3"
  ''' <summary>
  ''' The import buffer and mUID must already be set, because every new field is taken from them and
  ''' nothing is checked first.
  ''' </summary>
  Public Sub ConvertTemplate_KP2KP3()
    Dim tByte As Byte
    Dim i As Integer
    ' New Version
    Dim tLong As Long

    tLong = mUID
    ' Sets bit 14 on the ID, so mUID 5 becomes &H4005, which is 16389, and any higher bits of mUID
    ' pass through unchanged.
    tLong = tLong Or &H4000&
    SetFP_LongData(FPTemplateDataPointers.TemplateID_Ptr, tLong)

    ' The value is decoded from the old byte order and re-encoded in the new one, so old bytes 00
    ' 00 01 02 become new bytes 02 01 00 00.
    tLong = GetKW2_LongData(OLD_TemplateDataPointers.EmployeeID_Ptr)
    SetFP_LongData(FPTemplateDataPointers.EmployeeID_Ptr, tLong)

    tLong = GetKW2_LongData(OLD_TemplateDataPointers.Password_Ptr)
    SetFP_LongData(FPTemplateDataPointers.Password_Ptr, tLong)

    tByte = GetKW2_FPTemplateData(OLD_TemplateDataPointers.SensorVersion_Ptr)
    SetFPTemplateData(FPTemplateDataPointers.SensorVersion_Ptr, tByte)

    tByte = GetKW2_FPTemplateData(OLD_TemplateDataPointers.TemplateVersion_Ptr)
    SetFPTemplateData(FPTemplateDataPointers.TemplateVersion_Ptr, tByte)

    ' New Version
    For i = 0 To 16
      tByte = GetKW2_FPTemplateData(OLD_TemplateDataPointers.Name_Ptr + i)
      SetFPTemplateData(FPTemplateDataPointers.Name_Ptr + i, tByte)
    Next


    tByte = GetKW2_FPTemplateData(OLD_TemplateDataPointers.FingerType_Ptr)
    SetFPTemplateData(FPTemplateDataPointers.FingerType_Ptr, tByte)

    tByte = GetKW2_FPTemplateData(OLD_TemplateDataPointers.AdminLevel_Ptr)
    SetFPTemplateData(FPTemplateDataPointers.AdminLevel_Ptr, tByte)

    tByte = GetKW2_FPTemplateData(OLD_TemplateDataPointers.Schedule_Ptr)
    SetFPTemplateData(FPTemplateDataPointers.Schedule_Ptr, tByte)

    tByte = GetKW2_FPTemplateData(OLD_TemplateDataPointers.SecurityThresh_Ptr)
    SetFPTemplateData(FPTemplateDataPointers.SecurityThresh_Ptr, tByte)

    ' Noise Level
    For i = 0 To 17
      tByte = GetKW2_FPTemplateData(OLD_TemplateDataPointers.NoiseLevel_Ptr + i)
      SetFPTemplateData(FPTemplateDataPointers.NoiseLevel_Ptr + i, tByte)
    Next

    ' Core A Status
    For i = 0 To 2
      tByte = GetKW2_FPTemplateData(OLD_TemplateDataPointers.CoreStatus_Ptr + i)
      SetFPTemplateData(FPTemplateDataPointers.CoreStatus_Ptr + i, tByte)
    Next

    ' IH, IV
    For i = 0 To 2
      tByte = GetKW2_FPTemplateData(OLD_TemplateDataPointers.IHCore_Ptr + i)
      SetFPTemplateData(FPTemplateDataPointers.IHCore_Ptr + i, tByte)
    Next
    For i = 0 To 2
      tByte = GetKW2_FPTemplateData(OLD_TemplateDataPointers.IVCore_Ptr + i)
      SetFPTemplateData(FPTemplateDataPointers.IVCore_Ptr + i, tByte)
    Next

    tByte = GetKW2_FPTemplateData(OLD_TemplateDataPointers.XOffset_Ptr)
    SetFPTemplateData(FPTemplateDataPointers.XOffset_Ptr, tByte)

    tByte = GetKW2_FPTemplateData(OLD_TemplateDataPointers.YOffset_Ptr)
    SetFPTemplateData(FPTemplateDataPointers.YOffset_Ptr, tByte)

    tByte = GetKW2_FPTemplateData(OLD_TemplateDataPointers.Index_Ptr)
    ' Also keeps the index in mTemplateIndexID, matching where Re_Hydratye stores it, so the field
    ' and buffer agree after conversion.
    mTemplateIndexID = tByte
    SetFPTemplateData(FPTemplateDataPointers.Index_Ptr, tByte)

    ' New Version
    For i = 0 To 283
      tByte = GetKW2_FPTemplateData(OLD_TemplateDataPointers.FingerData_Ptr + i)
      SetFPTemplateData(FPTemplateDataPointers.FingerData_Ptr + i, tByte)
    Next

  End Sub
#End Region

End Class
