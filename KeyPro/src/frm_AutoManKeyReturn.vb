Public Class frm_AutoManKeyReturn
    '************************************************************************************************
    'Name:      frm_AutoKeyReturn
    'Date-Time: 6/22/00-1100
    'Function:  Allows the user to manually or automatically add a key to the system
    '           from outside a key box.
    '************************************************************************************************
    'Global declarations

    Public Event BoxNo(ByVal BoxID As Integer)
    Public Event KeyCount(ByVal N_Keys As Integer)
    Public Event Cancel()

    'Global variables
    Public mParentShutdownRequest As Boolean = False
    Public mAutoReturnMode As Boolean 'False = Manual key return, True=Auto Key return

    ''' <summary>
    ''' These captions are replaced by Globalize when the form loads, and SetMaxBox and
    ''' SetKeyInStatus replace them again from global strings.
    ''' </summary>
    Private mBoxString As String = "Box#"
    Private mKeyString As String = "Key#"
    Private mReturnedBox As String = "Returned Box>"
    Private mClose As Boolean = False 'used to test for user invoked operating shutdown

    Public Sub New(ByVal AutoReturnMode As Boolean)
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call

        mAutoReturnMode = AutoReturnMode
        'Set the form up to look correct for the mode.
        If mAutoReturnMode Then
            ' Both group boxes sit at the same location, so exactly one must be visible.
            MKR_Gb.Visible = False
            AKR_Gb.Visible = True
        Else
            AKR_Gb.Visible = False
            MKR_Gb.Visible = True
        End If
    End Sub
    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call
        'Set the form up to look correct for the mode.
        If mAutoReturnMode Then
            MKR_Gb.Visible = False
            AKR_Gb.Visible = True
        Else
            AKR_Gb.Visible = False
            MKR_Gb.Visible = True
        End If
    End Sub

    Public Sub SetKeyInStatus(ByVal KeyNo As Integer, ByVal UID As Integer, ByVal BoxNo As Integer)
        mKeyString = gf_Get_GlobalString("2569") + ">"
        ' With KeyNo 5 and BoxNo 3 this adds the key caption, "5", a space, the returned-box
        ' caption and "3".
        KeyReturnListView.Items.Add(mKeyString & KeyNo.ToString & " " & mReturnedBox & BoxNo.ToString)
    End Sub

    Public Sub SetMaxBox(ByVal MaxVbox As Integer)
        mBoxString = gf_Get_GlobalString("2558") + ">"
        'Add the Vbox #'s as defined by the UBX rows in the USERBOX TABLE
        Dim nBox As Integer
        ' Items are appended, so each call adds another full list; MaxVbox of 0 or less adds none.
        For nBox = 1 To MaxVbox
            VBox_cbo.Items.Add(mBoxString & nBox.ToString())
        Next
    End Sub

    Private Sub frm_AutoKeyReturn_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Load runs at first Show, so any SetMaxBox call made earlier has already built its items
        ' with the global string.
        Globalize()

        'Check for the auto-key return mode
        If mAutoReturnMode Then

            'Set up the combo to be 1 to 20
            Dim lIterator As Integer
            Const lMax_As_Integer As Integer = 20
            For lIterator = 1 To lMax_As_Integer
                KeyCt_Cbo.Items.Add(lIterator.ToString)
            Next
            ' Preselecting the first entry means OK sends 1 key unless the user changes it.
            KeyCt_Cbo.SelectedIndex = 0
        End If
    End Sub

    Private Sub OK_Cmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Cmd.Click
        'Disable the buttons
        OK_Cmd.Enabled = False
        Cancel_Cmd.Enabled = False

        'Return value - the number of keys to add
        If mAutoReturnMode Then
            ' Items run 1 to 20 in order, so index 0 means 1 key.
            RaiseEvent KeyCount(KeyCt_Cbo.SelectedIndex + 1) 'A base 1 selection
        Else
            ' Index 0 is box 1; with no box selected SelectedIndex is -1 and 0 is raised.
            RaiseEvent BoxNo(VBox_cbo.SelectedIndex + 1)
        End If
    End Sub

    Private Sub Cancel_Cmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Cmd.Click
        OK_Cmd.Enabled = False
        Cancel_Cmd.Enabled = False
        'Return value - a cancel
        RaiseEvent Cancel()
    End Sub

    Private Sub frm_AutoKeyReturn_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        'Check for user-initiated close.
        If Not mParentShutdownRequest Then
            RaiseEvent Cancel()
        End If
        mClose = True

    End Sub

    Private Sub Globalize()
        Dim rm As New System.Resources.ResourceManager("KeyPro.KeyPro", GetType(frm_AutoManKeyReturn).Module.Assembly)

        ' The resource keys match the designer Tag values.
        Me.Text = rm.GetString("0575", System.Globalization.CultureInfo.CurrentCulture)
        AKR_Gb.Text = rm.GetString("0576", System.Globalization.CultureInfo.CurrentCulture)
        MKR_Gb.Text = rm.GetString("0577", System.Globalization.CultureInfo.CurrentCulture)
        NK_lbl.Text = rm.GetString("0578", System.Globalization.CultureInfo.CurrentCulture)
        BN_lbl.Text = rm.GetString("0579", System.Globalization.CultureInfo.CurrentCulture)
        OK_Cmd.Text = rm.GetString("0580", System.Globalization.CultureInfo.CurrentCulture)
        Cancel_Cmd.Text = rm.GetString("0581", System.Globalization.CultureInfo.CurrentCulture)


        mBoxString = rm.GetString("0582", System.Globalization.CultureInfo.CurrentCulture)
        mKeyString = rm.GetString("0583", System.Globalization.CultureInfo.CurrentCulture)
        mReturnedBox = rm.GetString("0584", System.Globalization.CultureInfo.CurrentCulture)

    End Sub
End Class
