' Holds one KW's settings as public fields, plus a KWSchedulerParams that describes how
' transactions are gathered. SetTransactionParams parses a comma string into that scheduler and
' then derives its minute rate through GetPeriodidRate. BuildTransactionParams writes the fields
' back in the same order. Option Compare Text makes string comparisons in this file ignore case.
Option Compare Text

Public Class KWParams

#Region " Declarations "

   'KW section data
   Public mKWName As String
    Public mSerial As String
    Public mPollingPC_ID As Long
    Public mPollingLock As Boolean
	Public mComLostErrCt As Long
	Public mMaxComLostErrCt As Long
    Public mConnectionType As KWConnectionModeType   '# of connection type
    Public mAutoDisconect As Boolean
    Public mCommPort As Int32 ' As Integer
    Public mModemDial As String
    Public mIpAddress As String
    Public mIPRemotePort As Long

    'scheduler data
    Public mTransDownload As Boolean = False
    Public mTransInterval As String
    Public oTransSchedulerInfo As KWSchedulerParams
	Public mTransLastDownload As String
	Public mLastTransID As Long

   'KW2 add here
   Public mEnrollmentStation As Boolean
   Public mSQLKW_ID As String
   Public mSQLKW_PW As String
   Public mSQLConnection As String

   'Email Notification info
   Public mSMTPServer As String
   Public mEmailAlarmConfigFlag As Boolean
   Public mAudibleEmailAlertFlag As Boolean
   Public mEmailAlarmAll As Boolean
   Public mNotifyUser_1 As String
   Public mNotifyUser_2 As String
   Public mNotifyUser_3 As String

#End Region

#Region " Methods "

    ''' <summary>
    ''' Expects "freq,periodicType,monthDay,weekDay,hour,min,activated". For example,
    ''' "1,6,0,0,8,30,1" sets mFreq to 1, mPeriodicType to 6, mHour to 8 and mMin to 30, and turns
    ''' activation on. Split with a limit of 7 puts any extra text into the seventh field. Fewer
    ''' than seven fields makes indexing values fail.
    ''' </summary>
    Public Sub SetTransactionParams(ByVal TransGathering As String)
        Dim values(7) As String


        TransGathering.Trim()
        values = Split(TransGathering, ",", 7)


        ' Val reads only the leading number of each field and gives 0 for text with no number.
        oTransSchedulerInfo.mFreq = CInt(Val(values(0)))
        oTransSchedulerInfo.mPeriodicType = CInt(Val(values(1)))
        oTransSchedulerInfo.mMonthDay = CInt(Val(values(2)))
        oTransSchedulerInfo.mWeekDay = CInt(Val(values(3)))
        oTransSchedulerInfo.mHour = CInt(Val(values(4)))
        oTransSchedulerInfo.mMin = CInt(Val(values(5)))
        ' Only a value of exactly 1 activates the schedule. Any other value, blank included,
        ' deactivates it.
        If Val(values(6)) = 1 Then
            oTransSchedulerInfo.mActivated = True
        Else
            oTransSchedulerInfo.mActivated = False
        End If
        ' Must come after mFreq and mPeriodicType are set, because the rate is derived from them.
        oTransSchedulerInfo.mPeriodicMinRate = GetPeriodidRate()

    End Sub

    ''' <summary>
    ''' Str puts a leading space before non-negative numbers and Trim removes it, so the output has
    ''' the same seven-field layout that SetTransactionParams reads.
    ''' </summary>
    Public Function BuildTransactionParams() As String
        Dim transcsdule As String


        transcsdule = Trim(Str(oTransSchedulerInfo.mFreq)) & "," & Trim(Str(oTransSchedulerInfo.mPeriodicType)) & "," & _
        Trim(Str(oTransSchedulerInfo.mMonthDay)) & "," & Trim(Str(oTransSchedulerInfo.mWeekDay)) & "," & _
        Trim(Str(oTransSchedulerInfo.mHour)) & "," & Trim(Str(oTransSchedulerInfo.mMin)) & ","

        If oTransSchedulerInfo.mActivated Then
            transcsdule = transcsdule & "1"
        Else
            transcsdule = transcsdule & "0"
        End If

        Return transcsdule


    End Function

	''' <summary>
	''' Gives the minutes between gatherings: 1 for ONLINE, the table value for PERIODIC (for
	''' example Hour_2 gives 120), and 0 for any other frequency or an unlisted periodic type.
	''' </summary>
	Function GetPeriodidRate() As Integer
		If oTransSchedulerInfo.mFreq = KWSchedulerParams.TransGatheringFreq.ONLINE Then
			GetPeriodidRate = 1
		ElseIf oTransSchedulerInfo.mFreq = KWSchedulerParams.TransGatheringFreq.PERIODIC Then
			Select Case oTransSchedulerInfo.mPeriodicType
				Case KWSchedulerParams.PeriodicTypes.Min_3
					GetPeriodidRate = 3
				Case KWSchedulerParams.PeriodicTypes.Min_5
					GetPeriodidRate = 5
				Case KWSchedulerParams.PeriodicTypes.Min_10
					GetPeriodidRate = 10
				Case KWSchedulerParams.PeriodicTypes.Min_15
					GetPeriodidRate = 15
				Case KWSchedulerParams.PeriodicTypes.Min_30
					GetPeriodidRate = 30
				Case KWSchedulerParams.PeriodicTypes.Hour_1
					GetPeriodidRate = 60
				Case KWSchedulerParams.PeriodicTypes.Hour_2
					GetPeriodidRate = 120
				Case KWSchedulerParams.PeriodicTypes.Hour_4
					GetPeriodidRate = 240
				Case KWSchedulerParams.PeriodicTypes.Hour_8
					GetPeriodidRate = 480
				Case KWSchedulerParams.PeriodicTypes.Hour_12
					GetPeriodidRate = 720
				Case Else
					GetPeriodidRate = 0
			End Select
		Else
			GetPeriodidRate = 0
		End If
	End Function

#End Region

#Region " Instantiaton "

   ''' <summary>
   ''' oTransSchedulerInfo is used without null checks by every method, so it is created here.
   ''' </summary>
   Public Sub New()
        oTransSchedulerInfo = New KWSchedulerParams()
   End Sub

#End Region

End Class
