Option Strict On
Option Explicit On 

Public Class popfrm
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub popfrm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub AutoCloseTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AutoCloseTimer.Tick
        ' Stop the timer first so it cannot tick again while the form closes.
        AutoCloseTimer.Enabled = False
        Me.Close()
    End Sub



    Public Sub ShowKeyOutBy(ByVal UID As Integer)

        ' The pop-up closes itself 3000 ms (three seconds) after this call.
        AutoCloseTimer.Interval = 3000
        AutoCloseTimer.Enabled = True
        UID_txt.Text = UID.ToString
        Me.Show()
    End Sub

End Class
