''' <summary>
''' Sync progress window that shows an animated icon pair, the current name, a status line and a
''' list of connection failures. Start shows the window and runs a timer that steps IconAnimate. The
''' timer is reset by SetActiveKW, frozen by ComReset, and stopped by EndDisplay, which then closes
''' the window. The timer's SynchronizingObject delivers each tick on the form's thread, so the
''' handler can touch controls directly. Disposal detaches and frees the timer.
''' </summary>
Public Class frmSyncAllStats

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        oAnimationTmr = New Timers.Timer
        ' One animation frame every 150 ms.
        oAnimationTmr.Interval = 150
        oAnimationTmr.SynchronizingObject = Me      ' frames drawn on this window's thread (Mono)
        oAnimationTmr.Enabled = False
        AddHandler oAnimationTmr.Elapsed, AddressOf oAnimationTmr_OnTimer
    End Sub

    Private FrameCtr As Integer
    Private oAnimationTmr As Timers.Timer
    Private bAnimating As Boolean

    ''' <summary>
    ''' SS_SyncConectionFail takes the value 6 implicitly, while SS_SyncError jumps to 100.
    ''' </summary>
    Public Enum SyncStatus
        SS_SyncPending = 0              ' 0
        SS_EstablishConnection         ' 1
        SS_Connected                ' 2
        SS_SyncInProgress        ' 3
        SS_SyncComplete              ' 4
        SS_SyncCancel                 ' 5
        SS_SyncConectionFail
        SS_SyncError = 100
    End Enum
    Private Sub IconAnimate()
        ' Frames 0 to 2 animate the second box, and frames 3 to 24 animate the first box. The
        ' image list must therefore hold at least 29 images.
        Select Case FrameCtr
            Case 0, 1, 2
                PictureBox1.Image = SncImageList.Images(26)
                PictureBox1.Refresh()
                PictureBox2.Image = SncImageList.Images(FrameCtr)
                PictureBox2.Refresh()
            Case 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, _
                18, 19, 20, 21, 22, 23
                PictureBox1.Image = SncImageList.Images(FrameCtr)
                PictureBox1.Refresh()
                PictureBox2.Image = SncImageList.Images(27)
                PictureBox2.Refresh()
            Case 24
                PictureBox1.Image = SncImageList.Images(FrameCtr)
                PictureBox1.Refresh()
                PictureBox2.Image = SncImageList.Images(28)
                PictureBox2.Refresh()
            Case 25
                PictureBox1.Image = SncImageList.Images(FrameCtr)
                PictureBox1.Refresh()
                PictureBox2.Image = SncImageList.Images(26)
                PictureBox2.Refresh()
            Case Else
                FrameCtr = 0
        End Select

        FrameCtr += 1
        ' Frame 24 increments to 25 and wraps to 0, so a cycle is 25 frames, about 3.75 seconds.
        If FrameCtr >= 25 Then
            FrameCtr = 0
        End If
    End Sub
    Public Sub Add_KW(ByVal Slot As Integer, ByVal KWName As String, ByVal Status As SyncStatus)
        Refresh()
    End Sub
    Public Sub UpdateKWStatus(ByVal Slot As Integer, ByVal Status As SyncStatus)
    End Sub
    Private Function SetStatusMsg(ByVal Status As SyncStatus) As String
    End Function
    ''' <summary>
    ''' Clearing bAnimating first makes any tick already in progress leave the timer off. The
    ''' counter is then zeroed and the first frame is drawn, so FrameCtr ends at 1.
    ''' </summary>
    Public Sub ComReset()
        bAnimating = False
        oAnimationTmr.Enabled = False
        FrameCtr = 0
        IconAnimate()
    End Sub


    Private Sub frmSyncAllStats_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


    End Sub

    ''' <summary>
    ''' Detaching the handler before disposal keeps a late tick from drawing on a disposed form.
    ''' </summary>
    Private Sub frmSyncAllStats_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        bAnimating = False
        RemoveHandler oAnimationTmr.Elapsed, AddressOf oAnimationTmr_OnTimer
        oAnimationTmr.Dispose()
    End Sub

    Private Sub oAnimationTmr_OnTimer(ByVal source As Object, ByVal e As System.Timers.ElapsedEventArgs)

        'Disable timer:
        oAnimationTmr.Enabled = False
        ' A stop request made while the timer was off is honoured here.
        If Not bAnimating Then Exit Sub

        'do something on timer
        IconAnimate()

        'Enable timer:
        If bAnimating Then oAnimationTmr.Enabled = True

    End Sub

    Public Sub Start()
        bAnimating = True
        oAnimationTmr.Enabled = True
        ' Show is non-modal, so the caller keeps running the sync while the window animates.
        Show()
    End Sub

    Public Sub EndDisplay()

        bAnimating = False
        oAnimationTmr.Enabled = False
        Me.Close()


    End Sub

    Public Sub SetActiveKW(ByVal KW As String)
        Me.KW_Txt.Text = KW
        ' Each new name restarts the animation from frame 0 on the next tick.
        Me.FrameCtr = 0
    End Sub

    Public Sub AddKWFailureList(ByVal KW As String)
        ' Every entry is prefixed with the failure label and ends in a CR-LF pair.
        Me.ListBox1.Items.Add("Connection Failure>" + KW + vbCrLf)

    End Sub

    Public Sub SetSyncStatus(ByVal KWSyncMsg As String)

        Me.KW_SyncStat_txt.Text = KWSyncMsg

    End Sub
    Public Sub ResizeLargeError()

        ' The window is resized to a fixed 424 by 224 pixels.
        Me.Size = New System.Drawing.Size(424, 224)

    End Sub

End Class
