''' <summary>
''' Shows alarms that the caller passes in through AddAlarm, once InitDisplay is called, sorted by
''' alarm type and narrowed by a type picked in a drop-down. Selected rows become a CancelAlarms
''' event that carries their cancel IDs. Closing the form, pressing Close, or cancelling with
''' nothing selected raises Cancel instead. While the ping timer runs, each 5-second tick raises
''' PingKW. Using the filter or the select buttons resets an idle count; when the count reaches
''' MAX_IDLE_CT the form raises Cancel. Every redraw rebuilds the list view from oAlmCollection,
''' which is keyed by cancel ID.
''' </summary>
Public Class frmAlarmView
    ''' <summary>
    ''' Counted in 5-second ticks. The count starts at 0, so the 24th tick without activity hits the
    ''' limit, about 120 seconds after the last reset.
    ''' </summary>
    Private Const MAX_IDLE_CT As Integer = 24
    Private mIdleCt As Integer
    '----------------------------------------------------------------------------------------

    Private Class KWAlarmFilter
        ''' <summary>
        ''' Zero is used for the "all alarms" entry, which RefreshDisplayAlarms treats as no filter.
        ''' </summary>
        Public mAlarmID As Integer
        Public mAlarmDescriptor As String 'Description only needed to be displayed for the user.
        Public Overrides Function ToString() As String
            Return mAlarmDescriptor
        End Function
        Public Sub New() 'default constructor needed, no-arg constructor
        End Sub
        Public Sub New(ByVal AlmID As Integer, ByVal AlmDes As String) 'explicit value constructor
            mAlarmID = AlmID
            mAlarmDescriptor = AlmDes
        End Sub
    End Class

    ''' <summary>
    ''' Keyed by the alarm's cancel ID as a string, so adding a second alarm with the same cancel ID
    ''' makes Collection.Add throw.
    ''' </summary>
    Dim oAlmCollection As New Collection
    Dim AlmFilterArray As New Collection
    ''' <summary>
    ''' 0 shows every alarm; any other value shows only alarms whose mAlarmID equals it.
    ''' </summary>
    Public mAlmFilterType As Integer
    ''' <summary>
    ''' Once true, closing the form raises no further Cancel, so Cancel is raised at most once from
    ''' Closing.
    ''' </summary>
    Public mCloseFlag As Boolean

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        mAlmFilterType = 0
        mCloseFlag = False

    End Sub


    Public Sub AddAlarm(ByVal Alarm As KWAlarm)

        oAlmCollection.Add(Alarm, CStr(Alarm.mAlarmCancelID))

    End Sub

    ''' <summary>
    ''' Setting SelectedIndex inside InitAlarmFilterDropDown fires the filter handler, which resets
    ''' the filter to 0 and redraws a second time.
    ''' </summary>
    Public Sub InitDisplay()

        RefreshDisplayAlarms()
        InitAlarmFilterDropDown()
        Me.Show()

    End Sub

    Public Sub ActivatePingTimer(ByVal On_OFF_Flag As Boolean)
        If On_OFF_Flag = True Then
            ' Assigning a new timer to the WithEvents field moves the Elapsed handler to it. The
            ' idle count restarts at 0.
            mtmrFormCloseTimer = New System.Timers.Timer
            ' Marshals Elapsed onto the form's thread, so the handler may touch controls and raise
            ' events there.
            mtmrFormCloseTimer.SynchronizingObject = Me     ' Mono's forms need their own thread
            mIdleCt = 0 'Reset timeout counter
            mtmrFormCloseTimer.Interval = 5000 '5sec interval
            mtmrFormCloseTimer.Enabled = True
        Else
            mtmrFormCloseTimer.Enabled = False
        End If

    End Sub
    Public Sub ResetDisplay()

        Dim iIndex As Integer
        ' The upper bound is read once, so each pass removes the current first item until the
        ' collection is empty.
        For iIndex = 1 To oAlmCollection.Count
            oAlmCollection.Remove(1)
        Next
        ' The drop-down is not refilled here, so InitDisplay is needed to rebuild it after new
        ' alarms are added.
        ddwnAlarmFilter.Items.Clear()

        RefreshDisplayAlarms()

    End Sub

    Private Sub InitAlarmFilterDropDown()

        Dim Alarm As New KWAlarm
        ' With no alarms the upper bound is -1, giving an empty array, and the loops below do
        ' nothing.
        Dim Alarms(oAlmCollection.Count - 1) As Long
        Dim k As Long
        Dim sDescription As String
        Dim StartAt As Integer

        'Initialize the drop down box with alarms list with the alarm filter all option. 
        'In the drop down box  only one item is displayed in drop down for the alarm type that may repeat

        'Alarms(), list the unique alarm numbers 
        'ddwnAlarmFilter to display description 
        For k = 1L To oAlmCollection.Count
            Alarm = CType(oAlmCollection(CLng(k)), KeyPro.KWAlarm)
            'To avoid the repeat of same alarm type in the alarm drop down
            Alarms(k - 1) = Alarm.mAlarmID
        Next

        ' Sorting puts equal IDs next to each other, so the loop below can drop repeats by
        ' comparing with the last ID added.
        Array.Sort(Alarms)

        StartAt = 0
        ' When there are no alarms, Alarm is still the fresh instance created above, so this call
        ' has an object to run on.
        sDescription = Alarm.getAlarmDescriptor(KWAlarm.AlarmType.ALM_NULL)

        ddwnAlarmFilter.Items.Add(New KWAlarmFilter(0, sDescription))
        For k = 0L To CLng(Alarms.GetLength(0) - 1)
            ' For example, IDs {3,1,3,5} sort to {1,3,3,5} and add entries 1, 3 and 5 once each.
            ' IDs of zero or less never pass this test.
            If Alarms(CInt(k)) > StartAt Then
                StartAt = CInt(Alarms(CInt(k)))
                sDescription = Alarm.getAlarmDescriptor(CType(StartAt, KWAlarm.AlarmType))
                ddwnAlarmFilter.Items.Add(New KWAlarmFilter(StartAt, sDescription))
            End If
        Next

        ddwnAlarmFilter.SelectedIndex = 0

    End Sub

    Private Sub RefreshDisplayAlarms()

        Dim Alarm As KWAlarm
        Dim listitem As System.Windows.Forms.ListViewItem
        Dim sTemp As String
        Dim colAlarms As Collection

        ' BeginUpdate and EndUpdate hold off repainting while the whole list is rebuilt.
        AlmListView.BeginUpdate()

        AlmListView.Items.Clear()

        'display new ones
        If Not oAlmCollection Is Nothing Then

            'First create a sorted array
            'Then display that list

            colAlarms = SortAlarms(oAlmCollection)

            For Each Alarm In colAlarms

                If (mAlmFilterType = 0) Or (Alarm.mAlarmID = mAlmFilterType) Then

                    ' The first column holds the cancel ID; CancelAlmCmd_Click reads it back with
                    ' Val.
                    listitem = New System.Windows.Forms.ListViewItem(CStr(Alarm.mAlarmCancelID))

                    sTemp = Alarm.mAlarmDescriptior
                    listitem.SubItems.Add(sTemp)

                    sTemp = CStr(Alarm.mDate_n_Time)
                    If Alarm.mInacTimeFlag = True Then
                        ' Replaces the last character of the date/time text with "*". For example,
                        ' "10:15:42" becomes "10:15:4*".
                        sTemp = Mid(sTemp, 1, sTemp.Length - 1) & "*"
                    End If
                    listitem.SubItems.Add(sTemp)

                    ' Out-of-range or absent values still add an empty subitem, so every row keeps
                    ' the same column layout.
                    If Alarm.mBoxID > 0 Then
                        listitem.SubItems.Add(CStr(Alarm.mBoxID))
                    Else
                        listitem.SubItems.Add("")
                    End If

                    If Alarm.mSlotID > 0 Then
                        listitem.SubItems.Add(CStr(Alarm.mSlotID))
                    Else
                        listitem.SubItems.Add("")
                    End If

                    ' Key numbers appear only in the range 1 to 2000; user numbers appear only in
                    ' the range 0 to 1999.
                    If ((Alarm.mKeyNo > 0) And (Alarm.mKeyNo <= 2000)) Then
                        listitem.SubItems.Add(CStr(Alarm.mKeyNo))
                    Else
                        listitem.SubItems.Add("")
                    End If

                    If ((Alarm.mUserNo >= 0) And (Alarm.mUserNo < 2000)) Then
                        listitem.SubItems.Add(CStr(Alarm.mUserNo))
                    Else
                        listitem.SubItems.Add("")
                    End If

                    AlmListView.Items.Add(listitem)

                End If
            Next
        End If

        AlmListView.EndUpdate()
        AlmListView.Refresh()

    End Sub

    '
    ' FUNCTION: SortAlarms()
    '
    ' PURPOSE: Sort the alarms based on the type of alarms.  
    '

    Private Function SortAlarms(ByVal colAlarms As Collection) As Collection

        Dim alarm As KWAlarm

        ' The two parallel arrays let Array.Sort reorder the alarms by using the IDs as keys.
        Dim lAlarmNos(colAlarms.Count - 1) As Long

        Dim sortedList(colAlarms.Count - 1) As KWAlarm
        Dim lCount As Long = -1

        For Each alarm In colAlarms
            lCount = lCount + 1

            lAlarmNos(lCount) = alarm.mAlarmID
            sortedList(lCount) = alarm
        Next

        ' Array.Sort is not stable, so alarms that share an ID can come out in any relative order.
        Array.Sort(lAlarmNos, sortedList)

        Dim newCol As Collection = New Collection()

        For Each alarm In sortedList
            ' The new collection uses the same cancel-ID keys as oAlmCollection.
            newCol.Add(alarm, CStr(alarm.mAlarmCancelID))
        Next

        Return newCol
    End Function


    Public Event Cancel()
    ''' <summary>
    ''' The array has a fixed length of 101; slots past the selected count stay 0.
    ''' </summary>
    Public Event CancelAlarms(ByVal AlmCancelList() As Integer)
    Public Event PingKW()

    Private Sub ddwnAlarmFilter_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddwnAlarmFilter.SelectedIndexChanged

        'Reset the display based on a filter
        Dim selectedItem As KWAlarmFilter
        selectedItem = CType(ddwnAlarmFilter.Items(ddwnAlarmFilter.SelectedIndex), KWAlarmFilter)
        mAlmFilterType = selectedItem.mAlarmID
        RefreshDisplayAlarms()
        ' A filter change counts as user activity and postpones the idle timeout.
        ResetIdleTimer()

    End Sub

    Private Sub SelectCmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectCmd.Click

        'Select all the listed items
        Dim olistitem As System.Windows.Forms.ListViewItem
        AlmListView.BeginUpdate()

        For Each olistitem In AlmListView.Items
            olistitem.Selected = True
        Next
        AlmListView.EndUpdate()
        AlmListView.Refresh()
        AlmListView.Focus()
        ResetIdleTimer()

    End Sub

    Private Sub DeSelectCmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeSelectCmd.Click

        'DeSelect all the listed items
        Dim olistitem As System.Windows.Forms.ListViewItem
        AlmListView.BeginUpdate()

        For Each olistitem In AlmListView.Items
            olistitem.Selected = False
        Next
        AlmListView.EndUpdate()
        AlmListView.Refresh()
        AlmListView.Focus()
        ResetIdleTimer()

    End Sub

    Private Sub CancelAlmCmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelAlmCmd.Click

        ' Indexes 0 to 100 exist, but the loop below fills at most 100 of them.
        Dim AlmCancelList(100) As Integer
        Dim selitems As System.Windows.Forms.ListView.SelectedListViewItemCollection
        Dim ItemCount As Integer
        Dim olistitem As System.Windows.Forms.ListViewItem
        Dim Index As Integer


        selitems = AlmListView.SelectedItems
        ItemCount = selitems.Count



        ' Any selections past the first 100 are dropped.
        If ItemCount > 100 Then
            ItemCount = 100
        End If

        For Index = 0 To (ItemCount - 1)
            olistitem = selitems.Item(Index)
            AlmCancelList(Index) = CInt(Val(olistitem.Text))
        Next

        ' Stops the timer before raising either event, so a tick cannot raise another Cancel while
        ' the caller handles this one.
        mtmrFormCloseTimer.Enabled = False 'Deactivate the Form close functionality 
        If ItemCount > 0 Then ' The list of alarms selected for cancel

            RaiseEvent CancelAlarms(AlmCancelList)

        Else
            RaiseEvent Cancel()  'NOP and close the form, Nothing selected

        End If

    End Sub

    Private Sub CloseCmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseCmd.Click

        mtmrFormCloseTimer.Enabled = False ' deactivate the form close functionality

        RaiseEvent Cancel() 'NOP and close the form

    End Sub

    Private Sub ResetIdleTimer()

        mIdleCt = 0  'Reset timeout counter
    End Sub

    ''' <summary>
    ''' The initial instance lets the handlers disable the timer even if ActivatePingTimer was never
    ''' called.
    ''' </summary>
    Private WithEvents mtmrFormCloseTimer As New System.Timers.Timer
    ''' <summary>
    ''' Runs on this window's thread (ActivatePingTimer sets the SynchronizingObject), and so do the
    ''' PingKW and Cancel handlers.
    ''' </summary>
    Private Sub mtmrFormCloseTimer_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles mtmrFormCloseTimer.Elapsed

        ' Disabling first means ticks cannot pile up while PingKW handlers run; the timer is
        ' re-enabled only while the count is below the limit.
        mtmrFormCloseTimer.Enabled = False
        mIdleCt = mIdleCt + 1
        If mIdleCt < MAX_IDLE_CT Then
            RaiseEvent PingKW()
            mtmrFormCloseTimer.Enabled = True
        Else
            mtmrFormCloseTimer.Enabled = False
            RaiseEvent Cancel() 'Cancel the form due to time out
        End If
    End Sub

    Private Sub frmAlarmView_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        If mtmrFormCloseTimer.Enabled = True Then mtmrFormCloseTimer.Enabled = False
        If mCloseFlag = False Then
            mCloseFlag = True
            RaiseEvent Cancel()
        End If
    End Sub

    Private Sub Globalize()
        ' Captions are looked up by numeric resource names for the current UI culture.
        Dim Rm As System.Resources.ResourceManager = New System.Resources.ResourceManager("KeyPro.KeyPro", GetType(frmAlarmView).Module.Assembly)

        Dim sTmp As String

        'set up form caption and controls
        Me.Text = Rm.GetString("0600", System.Globalization.CultureInfo.CurrentCulture)

        Me.AF_lbl.Text = Rm.GetString("0601", System.Globalization.CultureInfo.CurrentCulture)

        sTmp = Trim(Rm.GetString("0602", System.Globalization.CultureInfo.CurrentCulture))
        sTmp = sTmp.TrimEnd
        ' Column 0, the cancel-ID column, keeps its designer caption.
        Me.AlmListView.Columns(1).Text = sTmp

        sTmp = Trim(Rm.GetString("0603", System.Globalization.CultureInfo.CurrentCulture))
        sTmp = sTmp.TrimEnd
        Me.AlmListView.Columns(2).Text = sTmp

        sTmp = Trim(Rm.GetString("0604", System.Globalization.CultureInfo.CurrentCulture))
        sTmp = sTmp.TrimEnd
        Me.AlmListView.Columns(3).Text = sTmp

        sTmp = Trim(Rm.GetString("0605", System.Globalization.CultureInfo.CurrentCulture))
        sTmp = sTmp.TrimEnd
        Me.AlmListView.Columns(4).Text = sTmp

        sTmp = Trim(Rm.GetString("0606", System.Globalization.CultureInfo.CurrentCulture))
        sTmp = sTmp.TrimEnd
        Me.AlmListView.Columns(5).Text = sTmp

        sTmp = Trim(Rm.GetString("0607", System.Globalization.CultureInfo.CurrentCulture))
        sTmp = sTmp.TrimEnd
        Me.AlmListView.Columns(6).Text = sTmp

        Me.SelectCmd.Text = Rm.GetString("0608", System.Globalization.CultureInfo.CurrentCulture)
        Me.DeSelectCmd.Text = Rm.GetString("0609", System.Globalization.CultureInfo.CurrentCulture)
        Me.CancelAlmCmd.Text = Rm.GetString("0610", System.Globalization.CultureInfo.CurrentCulture)
        Me.CloseCmd.Text = Rm.GetString("0611", System.Globalization.CultureInfo.CurrentCulture)

    End Sub

    Private Sub frmAlarmView_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Runs on first display, which happens through Show in InitDisplay, so captions are set
        ' before the user sees the form.
        Globalize()
    End Sub
End Class
