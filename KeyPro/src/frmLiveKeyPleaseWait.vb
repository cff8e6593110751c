Public Class frmLiveKeyPleaseWait

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call

	End Sub

    ''' <summary>
    ''' Replaces the designer captions with localized text. Keys 2651 and 2650 match the form and
    ''' label Tag values.
    ''' </summary>
    Private Sub Globalize()
        Dim rm As New System.Resources.ResourceManager("KeyPro.KeyPro", GetType(frmRemoveGrp).Module.Assembly)
        Me.Text = rm.GetString("2651", CType(System.Globalization.CultureInfo.CurrentCulture, System.Globalization.CultureInfo))
        Me.Label1.Text = rm.GetString("2650", System.Globalization.CultureInfo.CurrentCulture)

    End Sub
    Private Sub frmLiveKeyPleaseWait_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Globalize()

    End Sub
End Class
