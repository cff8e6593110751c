''' <summary>
''' Collects a user name and password, passes them to the KP_SecurityMgr given to Init, and reports
''' the outcome through the Done event. Init must run first, because it stores the manager that
''' DoOKCmd calls. The Enter button and the Enter key in the password box both go through DoOKCmd.
''' Any close of the form raises Done with no result, CancelFlag True and an empty name.
''' </summary>
Public Class frm_KP_Logon
    Inherits System.Windows.Forms.Form

#Region "Logon Events"

    Public Event Done(ByVal iP As KP_SecurityMgr.KP_UserSecurityCP, ByVal CancelFlag As Boolean, ByVal UserName As String)
#End Region

#Region "Private Variable Declarations"
    Private oScurMgr As KP_SecurityMgr

    ''' <summary>
    ''' Keeps the caller's manager for every later login attempt; Show returns at once, so the
    ''' result reaches the owner only through Done.
    ''' </summary>
    Public Sub Init(ByRef oSecurityMgrPtr As KP_SecurityMgr)
        oScurMgr = oSecurityMgrPtr

        Me.Show()

    End Sub

    Private Sub ButEnter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButEnter.Click

        DoOKCmd()

        Exit Sub

    End Sub

    Private Sub DoOKCmd()
        Dim myDoneResponsePtr As KP_SecurityMgr.KP_UserSecurityCP
        Dim myUserNameStr As String
        Dim myPasswordStr As String
        Dim myErrMsgStr As String

        ' Both fields are trimmed and upper-cased, so " admin " and "ADMIN" send the same name to
        ' UserKP_Login.
        myUserNameStr = UCase(Trim(txtUserName.Text))
        myPasswordStr = UCase(Trim(txtPassword.Text))

        ' If either field is empty after trimming, message 0975 is shown, Done is not raised and
        ' the form stays open; a login attempt does not close the form either.
        If myUserNameStr <> "" And myPasswordStr <> "" Then
            myDoneResponsePtr = oScurMgr.UserKP_Login(myUserNameStr, myPasswordStr)
            RaiseEvent Done(myDoneResponsePtr, False, myUserNameStr)
        Else
            myErrMsgStr = gf_Get_GlobalString("0975")
            MsgBox(myErrMsgStr)
        End If

    End Sub

    Private Sub ButCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButCancel.Click

        ' Closing reports the cancel.
        Me.Close()

    End Sub

    Private Sub frm_KP_Logon_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        RaiseEvent Done(Nothing, True, "")
    End Sub

#End Region

#Region "Globalization"
    Private Sub Globalize()
        ' Texts come from the KeyPro.KeyPro resources in the assembly that holds frmLogin, looked
        ' up for CurrentCulture; Load runs this before the form first appears.
        Dim myResourceManager = New Resources.ResourceManager("KeyPro.KeyPro", GetType(frmLogin).Module.Assembly)
        'Labels 
        Me.Text = myResourceManager.GetString("0970", System.Globalization.CultureInfo.CurrentCulture)
        Me.Label1.Text = myResourceManager.GetString("0971", System.Globalization.CultureInfo.CurrentCulture)
        Me.Label2.Text = myResourceManager.GetString("0972", System.Globalization.CultureInfo.CurrentCulture)
        'command buttons
        Me.ButEnter.Text = myResourceManager.GetString("0973", System.Globalization.CultureInfo.CurrentCulture)
        Me.ButCancel.Text = myResourceManager.GetString("0974", System.Globalization.CultureInfo.CurrentCulture)
    End Sub

    Private Sub frm_KP_Logon_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Globalize()
    End Sub
#End Region

    Private Sub txtPassword_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPassword.KeyPress
        If e.KeyChar = Chr(13) Then
            ' Marking the key handled keeps the carriage return from reaching the text box, so
            ' Enter here acts like the Enter button.
            e.Handled = True
            DoOKCmd()
        End If
    End Sub

    Private Sub txtPassword_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPassword.TextChanged

    End Sub
End Class
