' Lets the user pick a virtual box and a slot number, and raises ReleaseLocation with both when
' they are valid, or Cancel when the user backs out. SetMaxVbox must run first to fill the box
' combo, whose selection handler keeps mVBoxSelected current; OK_Cmd_Click then parses and checks
' the slot text. The form refuses to close unless the parent has set mParentShutdownRequest.
Option Strict Off
Option Explicit On
Public Class frmRelLocation
    Inherits System.Windows.Forms.Form

    Public Delegate Sub CancelEventHandler()
    Public Event Cancel As CancelEventHandler

    Public Delegate Sub ReleaseLocationEventHandler(ByVal BoxNo As Integer, ByVal SlotNo As Integer)
    Public Event ReleaseLocation As ReleaseLocationEventHandler

    Public mParentShutdownRequest As Boolean

    Private mVBoxSelected As Integer
    Private mSlotSelected As Integer

    ''' <summary>
    ''' Combo item that shows mDataString in the list while carrying the 1-based box number in
    ''' mIndex.
    ''' </summary>
    Private Class Combo_Packet
        Public mDataString As String
        Public mIndex As Integer
        Public Overrides Function ToString() As String
            Return mDataString
        End Function
    End Class

    Private Sub frmRelLocation_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Call Globalize()
    End Sub

    Private Sub Cancel_Cmd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cancel_Cmd.Click
        ' Both buttons stay disabled after cancelling, so no release can be started while the
        ' parent handles the Cancel event.
        OK_Cmd.Enabled = False
        Cancel_Cmd.Enabled = False
        RaiseEvent Cancel()
    End Sub

    Private Sub frmRelLocation_Closing(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Closing from the window frame is blocked until the parent sets this flag, so the parent
        ' decides when the form goes away.
        If mParentShutdownRequest = False Then
            eventArgs.Cancel = True
        End If
    End Sub
    Private Sub Globalize()

        Dim Loader As New Resources.ResourceManager("KeyPro.KeyPro", GetType(frmRemoveGrp).Module.Assembly)

        Me.Text = Loader.GetString("2555", System.Globalization.CultureInfo.CurrentCulture)
        Label1.Text = Loader.GetString("2556", System.Globalization.CultureInfo.CurrentCulture)
        Label2.Text = Loader.GetString("2557", System.Globalization.CultureInfo.CurrentCulture)
        OK_Cmd.Text = Loader.GetString("0822", System.Globalization.CultureInfo.CurrentCulture)
        Cancel_Cmd.Text = Loader.GetString("0823", System.Globalization.CultureInfo.CurrentCulture)

    End Sub

    Private Sub OK_Cmd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OK_Cmd.Click

        ' Val reads only the leading number, so "12abc" gives 12 and an empty box gives 0.
        mSlotSelected = CInt(Val(Slot_txt.Text))

        If mSlotSelected <= 256 Then '' MAX 256 SLOTS
            ' A slot of 0 or less, or no chosen box, is ignored without any message.
            If mSlotSelected > 0 And mVBoxSelected > 0 Then
                RaiseEvent ReleaseLocation(mVBoxSelected, mSlotSelected)
            End If
        Else
            ' Example: 257 lands here, shows the message and clears the text, while 256 is
            ' accepted.
            Dim tmpStr As String
            tmpStr = gf_Get_GlobalString("2560")
            MsgBox(tmpStr, MsgBoxStyle.Information)
            Slot_txt.Text = ""
        End If
    End Sub

    Public Sub SetMaxVbox(ByVal MaxVBox As Integer)
        Dim i As Integer
        Dim TmpStr As String
        Dim ComboP As Combo_Packet

        MaxVboxCmbo.Items.Clear()
        TmpStr = gf_Get_GlobalString("2558")

        ' Example: MaxVBox 3 gives three entries made of the prefix string followed by 1, 2 and 3,
        ' with mIndex 1 to 3; a value below 1 leaves the combo empty.
        For i = 1 To MaxVBox
            ComboP = New Combo_Packet
            ComboP.mDataString = TmpStr & i.ToString
            ComboP.mIndex = i
            MaxVboxCmbo.Items.Add(ComboP)
        Next i

        If MaxVboxCmbo.Items.Count > 0 Then
            ' Setting the index raises SelectedIndexChanged, which sets mVBoxSelected to the first
            ' box.
            MaxVboxCmbo.SelectedIndex = 0
        End If
    End Sub

    Private Sub MaxVboxCmbo_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MaxVboxCmbo.SelectedIndexChanged
        Dim cPack As New Combo_Packet
        cPack = MaxVboxCmbo.Items.Item(MaxVboxCmbo.SelectedIndex)
        mVBoxSelected = cPack.mIndex
    End Sub
End Class
