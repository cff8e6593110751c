''' <summary>
''' Dialog that collects an ID and password and reports the outcome through the Done event. OK,
''' Cancel and any other way of closing each lead to a single Done call. Mutual exclusion comes from
''' mUserCloseFlag: the buttons set it before closing, so the Closing handler does not raise Done a
''' second time.
''' </summary>
Public Class frmSQL_SA_Login

    Public Event Done(ByVal UID As String, ByVal PW As String, ByVal CancelFlag As Boolean)
    Private mUserCloseFlag As Boolean = False

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub OK_Cmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Cmd.Click

        ' Both boxes must be non-empty before Done fires with CancelFlag False; otherwise the
        ' dialog stays open.
        If SA_Login_ID.Text <> "" And SA_Login_PW.Text <> "" Then
            mUserCloseFlag = True
            RaiseEvent Done(Me.SA_Login_ID.Text, Me.SA_Login_PW.Text, False)
            Me.Close()
        Else
            MsgBox("Please Enter Both UID and PW.")
        End If

    End Sub

    Private Sub Cancel_Cmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Cmd.Click
        mUserCloseFlag = True
        ' The zeros convert to the String parameters, so listeners should check CancelFlag instead
        ' of the ID or password.
        RaiseEvent Done(0, 0, True)
        Me.Close()
    End Sub

    Private Sub frmSQL_SA_Login_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Flag still False means the window was closed without a button, which is reported as a
        ' cancel.
        If mUserCloseFlag = False Then
            RaiseEvent Done(0, 0, True)
        End If
    End Sub
End Class
