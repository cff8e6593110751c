Public Class frmLogin

    ''' <summary>
    ''' When BioEnbledFlag is True the PIN row is hidden, only the user ID is required, and Login
    ''' receives -1 as the PIN.
    ''' </summary>
    Public Sub New(ByVal BioEnbledFlag As Boolean)
        MyBase.New()
        mBioLoginReq = BioEnbledFlag
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        If mBioLoginReq Then
            UserPIN_lbl.Visible = False
            UPIN_txt.Visible = False
        End If
        'Add any initialization after the InitializeComponent() call

    End Sub

    Public Event Login(ByVal UID As Integer, ByVal PIN As Integer)
    Private Sub frmLogin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Globalize()
        UID_txt.Text = ""
        UPIN_txt.Text = ""
        Me.ActiveControl = UID_txt
        Me.ActiveControl.Focus()
        Me.Focus()
        System.Windows.Forms.Application.DoEvents()

    End Sub

    Private mBioLoginReq As Boolean
    ''' <summary>
    ''' The owner must set this True before calling Close; until then every close, including the
    ''' title-bar button, is cancelled.
    ''' </summary>
    Public mParentShutdownRequest As Boolean = False
    Private Sub OK_Cmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Cmd.Click
        DoTheOK()

    End Sub
    Private Sub DoTheOK()
        If mBioLoginReq Then
            If Not UID_txt.Text = "" Then
                ' Disable and close before raising so a second click or Enter cannot raise Login
                ' twice; DoEvents lets the close paint before the handler runs. Closed, not only
                ' hidden: under Mono only a closed dialog gives back the windows it disabled.
                Me.OK_Cmd.Enabled = False
                mParentShutdownRequest = True
                Me.Close()
                System.Windows.Forms.Application.DoEvents()
                RaiseEvent Login(CInt(Val(UID_txt.Text)), -1)
            End If
        Else
            ' Both fields must be filled; otherwise nothing happens and the form stays open with
            ' no message.
            If Not (UID_txt.Text = "") And Not (UPIN_txt.Text = "") Then
                Me.OK_Cmd.Enabled = False
                mParentShutdownRequest = True
                Me.Close()
                System.Windows.Forms.Application.DoEvents()
                RaiseEvent Login(CInt(Val(UID_txt.Text)), CInt(Val(UPIN_txt.Text)))
            End If
        End If
    End Sub
    Public Event Cancel()
    Private Sub Cancel_cmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_cmd.Click
        RaiseEvent Cancel()

    End Sub
    Private Sub frmLogin_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' Let go of the window ShowDialog made the owner: under Mono a closed dialog left to the
        ' finalizer otherwise lays out that owner, perhaps long disposed, and the program dies.
        Me.Owner = Nothing
    End Sub

    Private Sub frmLogin_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If mParentShutdownRequest = False Then
            e.Cancel = True
        End If
    End Sub
    ''' <summary>
    ''' Clears both entries and returns focus to the user ID for another attempt.
    ''' </summary>
    Public Sub ResetLogon()
        UID_txt.Text = ""
        UPIN_txt.Text = ""
        Me.ActiveControl = UID_txt
        Me.ActiveControl.Focus()
        Me.Focus()
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Private Sub UPIN_txt_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UPIN_txt.TextChanged
        ' The fourth digit fills MaxLength, so focus moves to OK.
        If UPIN_txt.Text.Length = 4 Then
            OK_Cmd.Select()
        End If
    End Sub
    Private Sub Globalize()

        ' Each key matches the Tag that the designer set on the control.
        Dim rm As New System.Resources.ResourceManager("KeyPro.KeyPro", GetType(frmLogin).Module.Assembly)
        Me.Text = rm.GetString("0790", System.Globalization.CultureInfo.CurrentCulture)
        Me.UserID_lbl.Text = rm.GetString("0791", System.Globalization.CultureInfo.CurrentCulture)
        Me.UserPIN_lbl.Text = rm.GetString("0792", System.Globalization.CultureInfo.CurrentCulture)
        Me.OK_Cmd.Text = rm.GetString("0793", System.Globalization.CultureInfo.CurrentCulture)
        Me.Cancel_cmd.Text = rm.GetString("0794", System.Globalization.CultureInfo.CurrentCulture)
    End Sub

    Private Sub UID_txt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles UID_txt.KeyPress
        ' Backspace is let through so a typed digit can be corrected.
        If Char.IsNumber(e.KeyChar) Or e.KeyChar = Chr(CType(Keys.Back, Byte)) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub UPIN_txt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles UPIN_txt.KeyPress
        If Char.IsNumber(e.KeyChar) Or e.KeyChar = Chr(CType(Keys.Back, Byte)) Then
            e.Handled = False
        ElseIf e.KeyChar = Chr(CType(Keys.Return, Byte)) Then
            e.Handled = True
            DoTheOK()
        Else
            e.Handled = True
        End If

    End Sub
End Class
