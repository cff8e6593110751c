Imports MWSched

''' <summary>
''' KWSched as SCM_ControlMgr uses it: QueKW for each task, Enabled to run, Task_KWStart per due task.
''' The minute timer is driven by calling its Tick handler, so no test waits for a real minute.
''' </summary>
Public Class KWSchedTests
    ''' <summary>
    ''' Names received from Task_KWStart, in firing order. xUnit builds a new instance of the class
    ''' for each test, so every test starts with an empty list.
    ''' </summary>
    Private mFired As New List(Of String)

    ''' <summary>
    ''' Handler that NewSched attaches. It records each due task's name, so a test can assert which
    ''' tasks a tick fired and in what order.
    ''' </summary>
    Private Sub OnTask(ByVal KW As String)
        mFired.Add(KW)
    End Sub

    ''' <summary>
    ''' Every test starts from its own scheduler with the recorder attached, then queues tasks with
    ''' QueKW before any tick.
    ''' </summary>
    Private Function NewSched() As KWSched
        Dim oSched As New KWSched
        AddHandler oSched.Task_KWStart, AddressOf OnTask
        Return oSched
    End Function

    ''' <summary>
    ''' Runs one pass of the minute timer synchronously by invoking the private MainTmr_Tick handler
    ''' with a null sender. If the handler's name changes, GetMethod returns Nothing and Invoke
    ''' throws.
    ''' </summary>
    Private Shared Sub Tick(ByVal oSched As KWSched)
        GetType(KWSched).GetMethod("MainTmr_Tick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oSched, New Object() {Nothing, EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' Reads the non-public MainTmr property by reflection, so a test can see whether the
    ''' scheduler's timer is running.
    ''' </summary>
    Private Shared Function MainTmr(ByVal oSched As KWSched) As Timer
        Return CType(GetType(KWSched).GetProperty("MainTmr", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(oSched), Timer)
    End Function

    <Fact>
    Public Sub QueKW_OneSlotPerName_ReplacesInPlace_Refuses251st()
        Dim oSched As KWSched = NewSched()
        Dim PERIODIC As Integer = KWSched.KW_QuedObj.IntervalType.PERIODIC
        ' QueKW takes, in the order this file uses: name, interval type, period, day of month, day
        ' of week, hour, minute, enabled. It returns True when the task is accepted.
        Assert.True(oSched.QueKW("A", PERIODIC, 5, 0, 0, 0, 0, True))
        Assert.True(oSched.QueKW("B", PERIODIC, 1, 0, 0, 0, 0, True))
        ' A is re-registered in its own slot (still first) with the new interval, not added again.
        Assert.True(oSched.QueKW("A", PERIODIC, 1, 0, 0, 0, 0, True))
        ' Both tasks now have a period of 1, so a single tick fires both. A comes first because
        ' re-queuing kept it in its original slot.
        Tick(oSched)
        Assert.Equal(New String() {"A", "B"}, mFired.ToArray())

        ' T3 to T250 bring the total to 250 names with A and B. NONE tasks take a slot but are
        ' never due.
        For i As Integer = 3 To 250
            Assert.True(oSched.QueKW("T" & i, KWSched.KW_QuedObj.IntervalType.NONE, 0, 0, 0, 0, 0, True))
        Next
        ' A new 251st name is refused, while the existing B is still accepted because it reuses
        ' its own slot.
        Assert.False(oSched.QueKW("T251", PERIODIC, 1, 0, 0, 0, 0, True))
        Assert.True(oSched.QueKW("B", PERIODIC, 1, 0, 0, 0, 0, True))
    End Sub

    <Fact>
    Public Sub PeriodicAndOnline_FireOnNthTickThenEveryNth()
        Dim oSched As KWSched = NewSched()
        oSched.QueKW("P", KWSched.KW_QuedObj.IntervalType.PERIODIC, 3, 0, 0, 0, 0, True)
        oSched.QueKW("O", KWSched.KW_QuedObj.IntervalType.ONLINE, 2, 0, 0, 0, 0, True)
        Dim aTicks As New List(Of String)
        ' The recorder is cleared before each tick, so each entry holds only that tick's tasks.
        For i As Integer = 1 To 6
            mFired.Clear()
            Tick(oSched)
            aTicks.Add(i & ":" & String.Join(",", mFired))
        Next
        ' P (period 3) fires on ticks 3 and 6, and O (period 2) on ticks 2, 4 and 6. On tick 6
        ' both are due, and they appear in queue order, P first.
        Assert.Equal(New String() {"1:", "2:O", "3:P", "4:O", "5:", "6:P,O"}, aTicks.ToArray())
    End Sub

    <Fact>
    Public Sub DailyWeeklyMonthly_FireOnlyInTheirMinute()
        ' Keep the whole check inside one minute.
        While Now.Second >= 58
            Threading.Thread.Sleep(200)
        End While
        Dim td As Date = Now
        ' Both values wrap, so the other hour and the other minute always differ from the current
        ' ones; for example, hour 23 gives 0.
        Dim nOtherHour As Integer = (td.Hour + 1) Mod 24
        Dim nOtherMin As Integer = (td.Minute + 1) Mod 60
        Dim oSched As KWSched = NewSched()
        oSched.QueKW("D", KWSched.KW_QuedObj.IntervalType.DAILY, 0, 0, 0, td.Hour, td.Minute, True)
        oSched.QueKW("Dh", KWSched.KW_QuedObj.IntervalType.DAILY, 0, 0, 0, nOtherHour, td.Minute, True)
        oSched.QueKW("Dm", KWSched.KW_QuedObj.IntervalType.DAILY, 0, 0, 0, td.Hour, nOtherMin, True)
        oSched.QueKW("W", KWSched.KW_QuedObj.IntervalType.WEEKLY, 0, 0, td.DayOfWeek, td.Hour, td.Minute, True)
        ' (DayOfWeek + 1) Mod 7 is always another weekday; Saturday (6) gives Sunday (0).
        oSched.QueKW("Wd", KWSched.KW_QuedObj.IntervalType.WEEKLY, 0, 0, (td.DayOfWeek + 1) Mod 7, td.Hour, td.Minute, True)
        oSched.QueKW("M", KWSched.KW_QuedObj.IntervalType.MONTHLY, 0, td.Day, 0, td.Hour, td.Minute, True)
        ' Day Mod 28 + 1 never equals Day: 5 gives 6, 28 gives 1 and 31 gives 4.
        oSched.QueKW("Md", KWSched.KW_QuedObj.IntervalType.MONTHLY, 0, td.Day Mod 28 + 1, 0, td.Hour, td.Minute, True)
        oSched.QueKW("Off", KWSched.KW_QuedObj.IntervalType.DAILY, 0, 0, 0, td.Hour, td.Minute, False)
        Tick(oSched)
        ' Only tasks whose hour, minute and, where set, weekday or day of month match now fire.
        ' Off matches but is disabled.
        Assert.Equal(New String() {"D", "W", "M"}, mFired.ToArray())
    End Sub

    <Fact>
    Public Sub EnabledFalse_FromHandler_StopsTimer()
        Dim oSched As KWSched = NewSched()
        oSched.QueKW("P", KWSched.KW_QuedObj.IntervalType.PERIODIC, 1, 0, 0, 0, 0, True)
        ' The timer is started first, so the tick shows that a handler which leaves Enabled alone
        ' keeps it running.
        oSched.Enabled(True)
        Tick(oSched)
        Assert.True(MainTmr(oSched).Enabled)

        ' A second handler turns the scheduler off from inside Task_KWStart. After the tick the
        ' timer has stopped.
        AddHandler oSched.Task_KWStart, Sub(KW As String) oSched.Enabled(False)
        Tick(oSched)
        Assert.False(MainTmr(oSched).Enabled)
    End Sub
End Class
