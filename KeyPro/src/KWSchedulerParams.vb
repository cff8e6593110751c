' Holds a transaction-gathering schedule as plain public fields with no validation or logic; the
' enums count from zero, so a new instance starts at NONE and Min_3.
Option Strict On
Option Explicit On

Public Class KWSchedulerParams
    Public Enum TransGatheringFreq
        NONE
        PERIODIC
        ONLINE
        DAILY
        WEEKLY
        MONTHLY
    End Enum

    Public Enum PeriodicTypes
        Min_3
        Min_5
        Min_10
        Min_15
        Min_30
        Hour_1
        Hour_2
        Hour_4
        Hour_8
        Hour_12
    End Enum

    Public mFreq As TransGatheringFreq
    Public mPeriodicType As PeriodicTypes
    Public mPeriodicMinRate As Integer
    Public mMonthDay As Integer
    Public mWeekDay As Integer
    Public mHour As Integer
    Public mMin As Integer
    Public mActivated As Boolean
End Class
