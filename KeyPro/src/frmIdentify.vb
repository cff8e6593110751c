''' <summary>
''' Shows a device's identification reply in a form. It takes characters from fixed byte positions
''' of a KWMsg and writes them into text boxes for serial number, software revision, a colon-joined
''' revision pair, language revision and language type. When the message is long enough, a block of
''' option codes is turned into names and added to a list box. UserClose is raised once whether the
''' form is closed by its button or another way, with mClosed keeping the Closing handler from
''' raising it a second time. Captions are loaded from resources when the form loads.
''' </summary>
Public Class frmIdentify

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Public Sub PopulateData(ByVal KW_Msg As KWMsg)

        Dim i As Integer
        Dim temp As String
        Dim Option_Num_Array(50) As Char


        temp = ""

        ' Bytes 2 through 7 give six serial-number characters, each turned into a character with
        ' Chr and appended in order.
        For i = 2 To 7
            temp = temp & Chr(KW_Msg.Item(i))
        Next

        Me.SN_txt.Text = temp

        temp = ""

        For i = 8 To 14
            temp = temp & Chr(KW_Msg.Item(i))
        Next

        Me.SoftRevtxt.Text = temp

        ' Bytes 15 and 16 are joined with a colon, so bytes giving "1" and "4" show as "1:4".
        temp = Chr(KW_Msg.Item(15)) & ":" & Chr(KW_Msg.Item(16))

        Me.CPRevtxt.Text = temp

        temp = ""

        ' Bytes 23 to 26 form the language revision with a dot after the second character, so
        ' "0102" shows as "01.02".
        For i = 23 To 24
            temp = temp & Chr(KW_Msg.Item(i))
        Next
        temp = temp & "."
        For i = 25 To 26
            temp = temp & Chr(KW_Msg.Item(i))
        Next

        Me.LangRevtxt.Text = temp

        temp = ""

        For i = 27 To 30
            temp = temp & Chr(KW_Msg.Item(i))
        Next
        Me.LangTypetxt.Text = temp

        ' Positions 31 through 63 (33 characters) are copied into array slots 0 to 32. Slots 33 to
        ' 50 keep the default Char value, which matches no option code.
        If KW_Msg.mMsgSize >= 31 Then
            temp = ""
            For i = 31 To 63
                temp = temp & Chr(KW_Msg.Item(i))
                Option_Num_Array(i - 31) = Chr(KW_Msg.Item(i))

            Next
            temp = temp & vbCrLf

            Call BuildOptionsListBox(Option_Num_Array)

        End If

        Me.Refresh()
    End Sub

    Private Sub BuildOptionsListBox(ByVal Options() As Char)

        Dim i As Integer
        Dim OptionChar As String
        Dim OptionIdentifier As String

        ' Every array slot is looked up, including unfilled ones, and only codes that have a name
        ' add a list entry.
        For i = 0 To Options.Length - 1
            OptionChar = Options(i)
            OptionIdentifier = GetOptionIdentifier(OptionChar)
            If OptionIdentifier <> "" Then
                KW_Option_LB.Items.Add(OptionIdentifier)
            End If
        Next

    End Sub

    Private Function GetOptionIdentifier(ByVal OptionChar As String) As String
        ' Codes 5, 7, 8, 9 and any unmatched character leave the result unset, which the caller's
        ' check treats as empty. Lowercase letters become a build entry, so "k" gives "Build
        ' ID>k".
        Select Case OptionChar

            Case "1"
                GetOptionIdentifier = "Non-Random Return"
            Case "2"
                GetOptionIdentifier = "Dual / Triple User Access"
            Case "3"
                GetOptionIdentifier = "Department Key Access"
            Case "4"
                GetOptionIdentifier = "No-Door System"
            Case "5"

            Case "6"
                GetOptionIdentifier = "Secure Key Return"
            Case "7"

            Case "8"

            Case "9"

            Case "A"
                GetOptionIdentifier = "Single Door Strike"
            Case "B"
                GetOptionIdentifier = "Card Reader"
            Case "C"
                GetOptionIdentifier = "Custom Card"
            Case "D"
                GetOptionIdentifier = "Relay Input"
            Case "E"
                GetOptionIdentifier = "Key Press Chirp"
            Case "F"
                GetOptionIdentifier = "Durress Relay"
            Case "G"
                GetOptionIdentifier = "Dual LCD & KeyPad"
            Case "a" To "z"
                GetOptionIdentifier = "Build ID>" & OptionChar
            Case Else

        End Select
    End Function

    Public Event UserClose()
    ''' <summary>
    ''' Set only by the close button, before it calls Close.
    ''' </summary>
    Private mClosed As Boolean = False

    Private Sub frmIdentify_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call Globalize()
    End Sub

    ''' <summary>
    ''' UserClose is raised before the flag is set and Close is called, so the Closing handler that
    ''' Close triggers sees mClosed as True and does not raise it again.
    ''' </summary>
    Private Sub Close_Cmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Close_Cmd.Click
        RaiseEvent UserClose()
        mClosed = True
        Close()
    End Sub

    ''' <summary>
    ''' Handles closing by any route other than the close button, such as the window's close box.
    ''' </summary>
    Private Sub frmIdentify_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If Not mClosed Then
            RaiseEvent UserClose()
        End If
    End Sub

    Private Sub Globalize()
        ' The caption, labels and button text come from the "KeyPro.KeyPro" resources in this
        ' assembly, using the current culture.
        Dim MyResources As New System.Resources.ResourceManager("KeyPro.KeyPro", GetType(frmIdentify).Module.Assembly)

        Me.Text = MyResources.GetString("0501", System.Globalization.CultureInfo.CurrentCulture)
        SN_Lbl.Text = MyResources.GetString("0502", System.Globalization.CultureInfo.CurrentCulture)
        SRev_lbl.Text = MyResources.GetString("0503", System.Globalization.CultureInfo.CurrentCulture)
        CPRev_lbl.Text = MyResources.GetString("0504", System.Globalization.CultureInfo.CurrentCulture)
        Language_lbl.Text = MyResources.GetString("0505", System.Globalization.CultureInfo.CurrentCulture)
        Close_Cmd.Text = MyResources.GetString("0506", System.Globalization.CultureInfo.CurrentCulture)

    End Sub

End Class
