''' <summary>
''' Keeps a table of named schedule entries and, once switched on, checks them on a timer tick about
''' once a minute, raising Task_KWStart with an entry's name whenever it is due. QueKW hands its
''' arguments to SetKWSchedule, which uses TestForExistingKW to overwrite an entry of the same name
''' or else fill the first empty slot. Enabled sets the switch and starts or stops MainTmr, and
''' nothing fires until it has been called with True. Each tick stores the current time in
''' oDateTime, which the Get helpers read, so every entry in one pass is compared against the same
''' moment.
''' </summary>
Public Class KWSched

    Public Event Task_KWStart(ByVal KW As String)

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        mOnOff_Switch = False
        ' The timer stays off until Enabled(True) is called; the first tick then comes a full
        ' minute later, and after that the tick handler sets its own interval.
        MainTmr.Enabled = False
        MainTmr.Interval = 60000

    End Sub

    Public Class KW_QuedObj
        ''' <summary>
        ''' Values run from Sunday = 0 to Saturday = 6, the same numbering as the Date.DayOfWeek
        ''' value that mWeekDay is compared with in the tick handler.
        ''' </summary>
        Public Enum DayOfWeek
            Sunday
            Monday
            Tuesday
            Wendsday
            Thursday
            Friday
            Saturday
        End Enum
        ''' <summary>
        ''' Values run from NONE = 0 to MONTHLY = 5, and the QueType integer passed to QueKW is
        ''' stored as this type, so 3 means DAILY.
        ''' </summary>
        Public Enum IntervalType
            NONE
            PERIODIC
            ONLINE
            DAILY
            WEEKLY
            MONTHLY
        End Enum

        Public mKW As String
        Public mQueType As IntervalType
        ''' <summary>
        ''' Matched against the day of the month, 1 to 31, so a value such as 31 never fires in a
        ''' shorter month.
        ''' </summary>
        Public mMonthDay As Integer
        Public mWeekDay As DayOfWeek
        Public mHour As Integer
        Public mMinute As Integer
        Public mOnlineInterval As Integer
        ''' <summary>
        ''' Running counter for PERIODIC and ONLINE entries, loaded from mOnlineInterval and lowered
        ''' by one on each tick.
        ''' </summary>
        Public mCountDownInterval As Integer
        Public mEnabled As Boolean
    End Class

    Private Const MAX_KW_CT As Integer = 250
    Private Sched_Table(MAX_KW_CT) As KW_QuedObj
    Private mOnOff_Switch As Boolean
    Private oDateTime As Date
    Public Function GetRevisionNumber() As String
        Return "1.00"
    End Function
    Public Function QueKW(ByVal KWName As String, ByVal QueType As Integer, ByVal OnLine As Integer, ByVal MonthDay As Integer, ByVal WeekDay As Integer, ByVal Hour As Integer, ByVal Min As Integer, ByVal OnOffSwitch As Boolean) As Boolean
        Return SetKWSchedule(KWName, QueType, OnLine, MonthDay, WeekDay, Hour, Min, OnOffSwitch)
    End Function

    Public Sub Enabled(ByVal OnOffFlag As Boolean)
        ' The switch is kept apart from the timer because the tick handler turns the timer off
        ' while it works and restores it from this value, so a call made from within a
        ' Task_KWStart handler still takes effect.
        mOnOff_Switch = OnOffFlag
        MainTmr.Enabled = mOnOff_Switch
    End Sub

#Region "Sched Functions"

    Private Function SetKWSchedule(ByVal KWName As String, ByVal QueType As Integer, ByVal OnLineInterval As Integer, ByVal MonthDay As Integer, ByVal WeekDay As Integer, ByVal Hour As Integer, ByVal Min As Integer, ByVal OnOffSwitch As Boolean) As Boolean
        Dim oIndex As Integer
        Dim RetVal As Boolean

        oIndex = TestForExistingKW(KWName)

        ' A name already in the table gets a fresh entry in its slot, so its countdown restarts
        ' from OnLineInterval.
        If oIndex >= 0 Then
            Sched_Table(oIndex) = New KW_QuedObj
            Sched_Table(oIndex).mKW = KWName
            Sched_Table(oIndex).mQueType = QueType
            Sched_Table(oIndex).mOnlineInterval = OnLineInterval
            Sched_Table(oIndex).mCountDownInterval = OnLineInterval
            Sched_Table(oIndex).mMonthDay = MonthDay
            Sched_Table(oIndex).mWeekDay = WeekDay
            Sched_Table(oIndex).mHour = Hour
            Sched_Table(oIndex).mMinute = Min
            Sched_Table(oIndex).mEnabled = OnOffSwitch
            RetVal = True
        Else
            RetVal = False
            ' Slots are filled first-free; when every slot from 0 to MAX_KW_CT - 1 is taken, the
            ' entry is dropped and False is returned.
            For oIndex = 0 To MAX_KW_CT - 1
                If Sched_Table(oIndex) Is Nothing Then
                    Sched_Table(oIndex) = New KW_QuedObj
                    Sched_Table(oIndex).mKW = KWName
                    Sched_Table(oIndex).mQueType = QueType
                    Sched_Table(oIndex).mOnlineInterval = OnLineInterval
                    Sched_Table(oIndex).mCountDownInterval = OnLineInterval
                    Sched_Table(oIndex).mMonthDay = MonthDay
                    Sched_Table(oIndex).mWeekDay = WeekDay
                    Sched_Table(oIndex).mHour = Hour
                    Sched_Table(oIndex).mMinute = Min
                    Sched_Table(oIndex).mEnabled = OnOffSwitch
                    RetVal = True
                    Exit For
                End If
            Next
        End If

        Return RetVal
    End Function

    Private Function TestForExistingKW(ByVal KW As String) As Integer
        Dim oIndex As Integer
        Dim RetVal As Integer = -1

        For oIndex = 0 To MAX_KW_CT - 1
            If Not Sched_Table(oIndex) Is Nothing Then
                ' The index of the first slot holding the name is returned, or -1 when no slot
                ' holds it.
                If Sched_Table(oIndex).mKW = KW Then
                    RetVal = oIndex
                    Exit For
                End If
            End If
        Next
        Return RetVal
    End Function

    Private Function GetDayOfWeek() As Integer
        ' Reads the snapshot stored by the last tick, not the live clock; the same holds for the
        ' three helpers below.
        Return oDateTime.DayOfWeek
    End Function

    Private Function GetDayOfMonth() As Integer
        Return oDateTime.Day
    End Function

    Private Function GetHourNow() As Integer
        Return oDateTime.Hour
    End Function

    Private Function GetMinNow() As Integer
        Return oDateTime.Minute
    End Function
#End Region

    Private Sub MainTmr_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainTmr.Tick
        Dim oIndex As Integer
        Dim td As Date
        td = Now()

        oDateTime = td

        ' The timer is off while entries are scanned and events raised, and it is turned back on
        ' at the end only if the switch is still set.
        MainTmr.Enabled = False

        For oIndex = 0 To MAX_KW_CT - 1
            If Not Sched_Table(oIndex) Is Nothing Then
                If Sched_Table(oIndex).mEnabled Then
                    Select Case Sched_Table(oIndex).mQueType
                        Case KW_QuedObj.IntervalType.PERIODIC, KW_QuedObj.IntervalType.ONLINE
                            Sched_Table(oIndex).mCountDownInterval -= 1
                            ' With mOnlineInterval 5 the entry fires on the fifth tick and is
                            ' reloaded to 5; a value of 0 or less fires on every tick.
                            If Sched_Table(oIndex).mCountDownInterval <= 0 Then
                                RaiseEvent Task_KWStart(Sched_Table(oIndex).mKW)   'Raise Event We've Ticked
                                Sched_Table(oIndex).mCountDownInterval = Sched_Table(oIndex).mOnlineInterval
                            End If

                        Case KW_QuedObj.IntervalType.DAILY
                            ' With one tick per minute, a DAILY entry for 14:30 fires once, on the
                            ' tick that falls within 14:30.
                            If GetHourNow() = Sched_Table(oIndex).mHour Then
                                If GetMinNow() = Sched_Table(oIndex).mMinute Then
                                    RaiseEvent Task_KWStart(Sched_Table(oIndex).mKW)   'Raise Event We've Ticked
                                End If
                            End If

                        Case KW_QuedObj.IntervalType.WEEKLY
                            If GetDayOfWeek() = Sched_Table(oIndex).mWeekDay Then
                                If GetHourNow() = Sched_Table(oIndex).mHour Then
                                    If GetMinNow() = Sched_Table(oIndex).mMinute Then
                                        RaiseEvent Task_KWStart(Sched_Table(oIndex).mKW)   'Raise Event We've Ticked
                                    End If
                                End If
                            End If

                        Case KW_QuedObj.IntervalType.MONTHLY
                            If GetDayOfMonth() = Sched_Table(oIndex).mMonthDay Then
                                If GetHourNow() = Sched_Table(oIndex).mHour Then
                                    If GetMinNow() = Sched_Table(oIndex).mMinute Then
                                        RaiseEvent Task_KWStart(Sched_Table(oIndex).mKW)   'Raise Event We've Ticked
                                    End If
                                End If
                            End If
                        ' NONE and any value outside the enum land here and never raise the event.
                        Case Else
                    End Select
                End If
            End If
        Next
        ' The next tick is placed half way into the minute after this tick's minute, or at once when
        ' a slow handler ran past that point, so every minute gets one tick even when ticks arrive
        ' somewhat early or late.
        MainTmr.Interval = Math.Max(1, 90000 - (td.Second * 1000 + td.Millisecond) - CInt((Now() - td).TotalMilliseconds))
        MainTmr.Enabled = mOnOff_Switch
    End Sub
End Class
