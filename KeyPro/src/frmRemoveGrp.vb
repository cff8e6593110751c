' A dialog for picking a group to remove. InitGroupList fills the combo from the database
' manager's group collection, and choosing an entry copies its group number into the text box. OK
' checks that number and raises RemoveGrp, while Cancel raises Cancel; both leave the work to
' whoever handles the event. AddKeyRemoval lets that handler add localized progress lines to the
' list. The form refuses to close until its owner sets mParentShutdownRequest.
Option Strict Off
Option Explicit On
Public Class frmRemoveGrp
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        KeyRemovalList.Items.Clear()
    End Sub

    Public Event RemoveGrp(ByVal GrpNo As Integer)
    Public Event Cancel()

    ''' <summary>
    ''' The owner must set this to True before closing the form; otherwise the Closing handler
    ''' cancels the close.
    ''' </summary>
    Public mParentShutdownRequest As Boolean

    Private Sub OK_Cmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Cmd.Click
        If GrpNotxt.Text <> "" Then
            ' Val reads only leading digits, so "12x" counts as 12. Numbers above 250 clear the
            ' box and raise nothing.
            If Val(GrpNotxt.Text) > 250 Then
                GrpNotxt.Text = ""
                Exit Sub
            End If
            ' Both buttons are disabled before raising, so one dialog raises at most one RemoveGrp
            ' or Cancel.
            OK_Cmd.Enabled = False
            Cancel_Cmd.Enabled = False
            RaiseEvent RemoveGrp(CInt(Val(GrpNotxt.Text)))
        End If
    End Sub
    Private Sub Cancel_Cmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Cmd.Click
        OK_Cmd.Enabled = False
        Cancel_Cmd.Enabled = False
        RaiseEvent Cancel()
    End Sub

    Private Sub frmRemoveGrp_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If mParentShutdownRequest = False Then
            e.Cancel = True
        End If
    End Sub
    Public Sub AddKeyRemoval(ByVal KeyNo As Integer)
        Dim strKeyStr As String
        Dim strRemovedStr As String
        strKeyStr = gf_Get_GlobalString("0824")
        strRemovedStr = gf_Get_GlobalString("0825")
        ' For KeyNo 7, this adds the key text, then "7", a space, then the removed text.
        Me.KeyRemovalList.Items.Add(strKeyStr & CStr(KeyNo) & " " & strRemovedStr)
    End Sub
    Public Sub InitGroupList(ByVal DBMgrPtr As KW_DB_Mgr)
        Dim TempCol As Collection
        Dim i As Integer
        TempCol = DBMgrPtr.GetGrpListCollection()
        ' A VB Collection is 1-based, so the loop runs from 1 to Count.
        For i = 1 To TempCol.Count
            Me.GrpListCombo.Items.Add(TempCol.Item(i))
        Next
        Me.GrpListCombo.Select()
    End Sub
    Private Sub Globalize()
        Dim rh As New System.Resources.ResourceManager("KeyPro.KeyPro", GetType(frmRemoveGrp).Module.Assembly)
        Me.Text = rh.GetString("0820", Globalization.CultureInfo.CurrentCulture)
        Me.Label1.Text = rh.GetString("0821", Globalization.CultureInfo.CurrentCulture)
        Me.OK_Cmd.Text = rh.GetString("0822", Globalization.CultureInfo.CurrentCulture)
        Me.Cancel_Cmd.Text = rh.GetString("0823", Globalization.CultureInfo.CurrentCulture)
    End Sub

    Private Sub frmRemoveGrp_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'added for intl
        ' Initialize ResouceManager object and get localized string
        Globalize()
        ' End added for intl
    End Sub

    Private Sub GrpListCombo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GrpListCombo.SelectedIndexChanged
        If GrpListCombo.SelectedIndex >= 0 Then
            Try
                Dim c As GrpList_KW
                ' Any entry that is not GrpList_KW throws here, and the error is ignored, leaving
                ' the text box unchanged.
                c = CType(GrpListCombo.Items.Item(GrpListCombo.SelectedIndex), GrpList_KW)
                Me.GrpNotxt.Text = CStr(c.mGrpNo)
            Catch excep As Exception
            End Try
        End If
    End Sub
End Class
