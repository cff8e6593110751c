''' <summary>
''' Asks the user to place a finger on the reader and shows the reader's prompts and results.
''' CFP_Mgr shows it while enrolling (SetLoginMode False) or verifying (SetLoginMode True) and hides
''' it again through its pop-down timer.
''' </summary>
Public Class frmPlaceFinger
    Inherits System.Windows.Forms.Form

    Public Enum FPMsg
        PlaceFinger
        FingerDetected
        NoFingerDetected
        UserValid
        UserInvalid
    End Enum

    Friend WithEvents Msg_lbl As System.Windows.Forms.Label
    Friend WithEvents Result_lbl As System.Windows.Forms.Label
    Private mLoginMode As Boolean

    Public Sub New()
        MyBase.New()
        Msg_lbl = New System.Windows.Forms.Label
        Result_lbl = New System.Windows.Forms.Label
        Msg_lbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
        Msg_lbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Msg_lbl.SetBounds(8, 8, 304, 56)
        Result_lbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Result_lbl.SetBounds(8, 68, 304, 24)
        Me.Controls.Add(Msg_lbl)
        Me.Controls.Add(Result_lbl)
        Me.ClientSize = New System.Drawing.Size(320, 100)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.ControlBox = False
        Me.ShowInTaskbar = False
        Me.TopMost = True
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        SetLoginMode(False)
    End Sub

    ''' <summary>
    ''' True: the finger is checked against the user's stored template. False: a new finger is enrolled.
    ''' </summary>
    Public Sub SetLoginMode(ByVal LoginFlag As Boolean)
        mLoginMode = LoginFlag
        If LoginFlag Then
            Me.Text = "Fingerprint Verification"
        Else
            Me.Text = "Fingerprint Enrollment"
        End If
        Result_lbl.Text = ""
    End Sub

    Public Sub ShowMsg(ByVal Msg As FPMsg)
        Select Case Msg
            Case FPMsg.PlaceFinger
                Msg_lbl.Text = "Place your finger on the reader"
                Result_lbl.Text = ""
            Case FPMsg.FingerDetected
                Msg_lbl.Text = "Finger detected"
            Case FPMsg.NoFingerDetected
                Msg_lbl.Text = "No finger detected"
            Case FPMsg.UserValid
                Msg_lbl.Text = "User verified"
            Case FPMsg.UserInvalid
                Msg_lbl.Text = "User not recognized"
        End Select
        If Not Me.Visible Then Me.Show()
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Shows the template and finger the reader stored for the enrolled finger.
    ''' </summary>
    Public Sub ShowFingerResults(ByVal TemplateID As Long, ByVal FingerID As Long)
        Msg_lbl.Text = "Finger enrolled"
        Result_lbl.Text = "Template " & CStr(TemplateID) & ", Finger " & CStr(FingerID)
        Me.Refresh()
    End Sub

End Class
