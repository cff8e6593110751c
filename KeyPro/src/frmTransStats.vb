''' <summary>
''' Shows progress through a batch of transactions as a bar and a remaining-count label, with
''' localized captions set on load. The caller calls InitStatusBar with the total, which shows the
''' form, then calls PingStatus once per processed transaction.
''' </summary>
Public Class frmTransStats
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

#End Region

    Public Sub PingStatus()
        ' Extra pings after the bar is full are ignored, because setting Value above Maximum would
        ' throw.
        If (ProgressBar.Value < ProgressBar.Maximum) Then
            ProgressBar.Value += 1
            ' Shows how many remain, e.g. Maximum 10 and Value 3 give "7".
            NTransLBL.Text = CType(ProgressBar.Maximum - ProgressBar.Value, String)
        End If
    End Sub

    Public Sub InitStatusBar(ByVal N As Integer)
        ProgressBar.Maximum = N
        ProgressBar.Value = 0
        NTransLBL.Text = CType(N, String)
        Me.Show()
    End Sub

    Private Sub Globalize()
        Dim rm As New Resources.ResourceManager("KeyPro.KeyPro", GetType(frmTransStats).Module.Assembly)

        Me.Text = rm.GetString("0870", System.Globalization.CultureInfo.CurrentCulture)
        Label2.Text = rm.GetString("0871", System.Globalization.CultureInfo.CurrentCulture)
    End Sub

    Private Sub frmTransStats_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Globalize()
    End Sub
End Class
