''' <summary>
''' Shown by frmMainDB.Init while the database editor fills its lists.
''' </summary>
Public Class frmSplashScreen
    Inherits System.Windows.Forms.Form

    Friend WithEvents Msg_lbl As System.Windows.Forms.Label

    Public Sub New()
        MyBase.New()
        Msg_lbl = New System.Windows.Forms.Label
        Msg_lbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Bold)
        Msg_lbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Msg_lbl.Dock = System.Windows.Forms.DockStyle.Fill
        ' The caption is read from gsAPPLICATION_NAME once, here, so later changes to that field
        ' don't reach an existing splash; vbCrLf splits it into two centred lines.
        Msg_lbl.Text = gsAPPLICATION_NAME & vbCrLf & "Loading database..."
        Me.Controls.Add(Msg_lbl)
        Me.ClientSize = New System.Drawing.Size(320, 120)
        ' No border means no title bar or close box, so only code can close it.
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.ShowInTaskbar = False
        Me.TopMost = True
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    End Sub

End Class
