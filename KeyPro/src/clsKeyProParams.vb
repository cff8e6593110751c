''' <summary>
''' KeyProParams holds application-wide settings as public fields and owns one
''' KeyProTransFilterParams. That class turns bit-packed filter frames into a lookup table of
''' transaction codes. A caller sets mFrameData on F1 through F10. BuildFilterList then has each of
''' F1 to F5 turn its bits into option flags and marks, in Trans, the transaction code indexes that
''' each set option covers. Code that filters transactions can then test Trans(code) directly.
''' FrameInfo.ParseFrameOptions maps bit n of mFrameData to mOption(n+1), for the low 16 bits.
''' </summary>
Public Class KeyProParams

#Region " Declarations "

Public Enum KW_Flavor
     KW = 0
     APT = 1
     AB = 2
End Enum


   Public mKWType As KW_Flavor
	Public mMainConfigPath As String      ' base path for Main.MDB
	Public mMainDBBackupPath As String    ' path where the SQL2K copies the DB to be safe
	Public mMainDBArchivePath As String    ' path where the SQL2K copies the DB to be safe
	Public mKPLogPtr As Int32
	Public mPCID As Long   'PC unique ID in DB table (auto_inc)
	Public mModemPort As String
	Public mModemDialCmd As String
    Public mModemInit As String
    Public mModemInitTimeOut As Integer
    Public mPCBioMetricEnabled As Boolean
    Public mPCBiometricPort As Int32

   'KeyPro 2
   Public mSQLServerName As String
   Public mSQLRoot_ID As String
   Public mSQLRoot_PW As String

   'App groups and properties
    Public mLastKWSelected As String
	Public mLastKWSys As String
    Public mCardImportType As Int32
   'Default Filter params. 
   Public mLastSortType As KeyList_KW.KeyListComboTypes  ' sort (filter) type stored for forms
   Public mPageBreak As Integer
   
    'email section
    Public mEmailUserName As String
	Public mPollingCt As Int32
	Public mBaudRate As Int32
    Public mPWSystem As Boolean
    Public mReservation_Feature As Boolean
    Public mHideUserInfoTab As Boolean
    Public mNote_Feature As Boolean

    Public mReserved_Op As Int32

    Public oTransFilter As KeyProTransFilterParams

    Public mDebug As String
   
#End Region

#Region " Instantiation "
   Public Sub New()
        ' oTransFilter is created with the params object, so its frames exist as soon as
        ' KeyProParams does.
        oTransFilter = New KeyProTransFilterParams()
    End Sub

#End Region
End Class

Public Class KeyProTransFilterParams

#Region " Transaction Filter Declarations "
  
    Public F1 As FrameInfo
    Public F2 As FrameInfo
    Public F3 As FrameInfo
    Public F4 As FrameInfo
    Public F5 As FrameInfo
    Public F6 As FrameInfo
    Public F7 As FrameInfo
    Public F8 As FrameInfo
    Public F9 As FrameInfo
    Public F10 As FrameInfo

	'Transaction list for KW
    Public Trans(255) As Boolean

    ''' <summary>
    ''' Rebuilds Trans, indexes 0 to 255, from the current mFrameData of F1 to F5. Each frame is
    ''' parsed again here, so callers only need to set mFrameData. Example: F2.mFrameData = 3 sets
    ''' mOption1 and mOption2, which marks 17, 18, 20, 26, 32, 34, 37 and 39. Every index that no
    ''' set option names stays False.
    ''' </summary>
    Public Sub BuildFilterList()

		' reset any sets
		Array.Clear(Trans, 0, Trans.Length)

		' Fields
		F1.ParseFrameOptions()
		' Bit 0 of F1 selects the two codes below.
		If F1.mOption1 Then
			Trans(1) = True ' AES
			Trans(5) = True ' Denied
		End If

		F2.ParseFrameOptions()
		If F2.mOption1 Then ' Door Accessed
			Trans(18) = True
			Trans(26) = True
			Trans(20) = True
			Trans(32) = True
			Trans(34) = True
		End If
		If F2.mOption2 Then ' REX
			Trans(17) = True
			Trans(37) = True
			Trans(39) = True
		End If
        
		' F3 uses three bits. Each bit adds its own group of codes, and the groups can be
		' combined.
		F3.ParseFrameOptions()
		If F3.mOption1 Then
			Trans(19) = True
			Trans(23) = True
			Trans(24) = True
			Trans(27) = True
			Trans(28) = True
			Trans(29) = True
			Trans(30) = True
			Trans(55) = True '//!! open exceeded (2.2)
			Trans(57) = True '//!! mask exceeded (2.2)
		End If
		If F3.mOption2 Then
			Trans(52) = True
			Trans(54) = True
			Trans(58) = True
			Trans(59) = True
			Trans(112) = True
			Trans(113) = True
			Trans(114) = True
			Trans(115) = True
			Trans(116) = True
			Trans(117) = True
			Trans(118) = True '//!! not used for now (CardNo Nu
			Trans(119) = True '//!! Key check sum failure
		End If
		If F3.mOption3 Then
			Trans(53) = True '// instead of opened long, 
			Trans(128) = True '//!! when reload occurred,
			Trans(129) = True '//!! when reload occurred,
		End If

		' F4 uses five bits, one group of codes for each.
		F4.ParseFrameOptions()
		If F4.mOption1 Then
			Trans(2) = True
			Trans(3) = True
			Trans(4) = True
			Trans(6) = True
			Trans(152) = True
			Trans(156) = True
		End If
		If F4.mOption2 Then
			Trans(16) = True
			Trans(21) = True
			Trans(22) = True
			Trans(25) = True
			Trans(153) = True
		End If
		If F4.mOption3 Then
			Trans(67) = True
			Trans(68) = True
			Trans(69) = True
			Trans(154) = True
		End If
		If F4.mOption4 Then
			Trans(64) = True
			Trans(65) = True
			Trans(66) = True
			Trans(155) = True
		End If
        
		If F4.mOption5 Then
			Trans(51) = True ' Configuration Change
		End If

		' F5 uses two bits, each adding a pair of codes.
		F5.ParseFrameOptions()
		If F5.mOption1 Then
			Trans(48) = True
			Trans(49) = True ' turnaround
		End If
		If F5.mOption2 Then
			Trans(96) = True
			Trans(97) = True ' turnaround
		End If

	End Sub


    Public Sub New()

        ' Every frame is created here, so callers can set mFrameData on any of them without a null
        ' check.
        F1 = New FrameInfo()
        F2 = New FrameInfo()
        F3 = New FrameInfo()
        F4 = New FrameInfo()
        F5 = New FrameInfo()
        F6 = New FrameInfo()
        F7 = New FrameInfo()
        F8 = New FrameInfo()
        F9 = New FrameInfo()
        F10 = New FrameInfo()

    End Sub

    ''' <summary>
    ''' Holds one filter frame. mFrameData is the packed value, and the sixteen mOption flags are
    ''' filled from its low 16 bits only when ParseFrameOptions runs.
    ''' </summary>
    Public Class FrameInfo
        Public mFrameData As Integer
        Public mOption1 As Boolean = False
        Public mOption2 As Boolean = False
        Public mOption3 As Boolean = False
        Public mOption4 As Boolean = False
        Public mOption5 As Boolean = False
        Public mOption6 As Boolean = False
        Public mOption7 As Boolean = False
        Public mOption8 As Boolean = False
        Public mOption9 As Boolean = False
        Public mOption10 As Boolean = False
        Public mOption11 As Boolean = False
        Public mOption12 As Boolean = False
        Public mOption13 As Boolean = False
        Public mOption14 As Boolean = False
        Public mOption15 As Boolean = False
        Public mOption16 As Boolean = False

		''' <summary>
		''' Clears every flag first, so a bit that is now off also clears its flag. Bit value
		''' 2^(n-1) sets mOptionn. Example: mFrameData = 5 (1 + 4) sets mOption1 and mOption3. Bits
		''' above 32768 are ignored.
		''' </summary>
		Public Sub ParseFrameOptions()
			mOption1 = False
			mOption2 = False
			mOption3 = False
			mOption4 = False
			mOption5 = False
			mOption6 = False
			mOption7 = False
			mOption8 = False
			mOption9 = False
			mOption10 = False
			mOption11 = False
			mOption12 = False
			mOption13 = False
			mOption14 = False
			mOption15 = False
			mOption16 = False

			' A nonzero And result converts to True, so each test is true exactly when that bit is
			' set.
			If (mFrameData And 1) Then mOption1 = True
            If (mFrameData And 2) Then mOption2 = True
            If (mFrameData And 4) Then mOption3 = True
            If (mFrameData And 8) Then mOption4 = True
            If (mFrameData And 16) Then mOption5 = True
            If (mFrameData And 32) Then mOption6 = True
            If (mFrameData And 64) Then mOption7 = True
            If (mFrameData And 128) Then mOption8 = True
            If (mFrameData And 256) Then mOption9 = True
            If (mFrameData And 512) Then mOption10 = True
            If (mFrameData And 1024) Then mOption11 = True
            If (mFrameData And 2048) Then mOption12 = True
            If (mFrameData And 4096) Then mOption13 = True
            If (mFrameData And 8192) Then mOption14 = True
            If (mFrameData And 16384) Then mOption15 = True
            If (mFrameData And 32768) Then mOption16 = True
        End Sub

        Public Sub New()
        End Sub
    End Class

#End Region

End Class
