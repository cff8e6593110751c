' Stand-in for Microsoft Outlook's COM interop (Microsoft.Office.Interop.Outlook), which cannot be
' had here. Only the members frmReportViewer.RptEmailFile calls. A mail item is "displayed" the way
' Outlook opens a new message: a window with its recipients, subject and body, which the user can
' edit and save as an .eml message file for any mail program.
Namespace Global.Microsoft.Office.Interop.Outlook

    Public Enum OlItemType
        olMailItem = 0
    End Enum

    Public Enum OlMailRecipientType
        olTo = 1
    End Enum

    Public Class Application
        Public Function GetNamespace(ByVal Type As String) As [NameSpace]
            Return New [NameSpace]
        End Function

        Public Function CreateItem(ByVal ItemType As OlItemType) As Object
            Return New MailItem
        End Function
    End Class

    Public Class [NameSpace]
    End Class

    Public Class Recipient
        Public Address As String
        Public Type As OlMailRecipientType = OlMailRecipientType.olTo

        ''' <summary>
        ''' True when the address has the form name@domain.
        ''' </summary>
        Public Function Resolve() As Boolean
            Dim i As Integer = Address.IndexOf("@")
            Return i > 0 AndAlso i < Address.Length - 1 AndAlso Address.IndexOf(" ") < 0
        End Function
    End Class

    Public Class Recipients
        Inherits System.Collections.Generic.List(Of Recipient)
        Public Overloads Function Add(ByVal Name As String) As Recipient
            Dim r As New Recipient
            r.Address = Name
            MyBase.Add(r)
            Return r
        End Function
    End Class

    Public Class MailItem
        Public Subject As String = ""
        Public Body As String = ""
        Public ReadOnly Recipients As New Recipients

        ''' <summary>
        ''' Opens the message in a window; Save writes it as an .eml file.
        ''' </summary>
        Public Sub Display()
            Dim frm As New System.Windows.Forms.Form
            Dim txtTo As New System.Windows.Forms.TextBox
            Dim txtSubject As New System.Windows.Forms.TextBox
            Dim txtBody As New System.Windows.Forms.TextBox
            Dim cmdSave As New System.Windows.Forms.Button
            Dim sTo As New System.Collections.Generic.List(Of String)
            For Each r As Recipient In Recipients
                If r.Type = OlMailRecipientType.olTo Then sTo.Add(r.Address)
            Next
            frm.Text = "Message"
            frm.ClientSize = New System.Drawing.Size(600, 440)
            txtTo.SetBounds(8, 8, 584, 20)
            txtTo.Text = String.Join("; ", sTo.ToArray())
            txtSubject.SetBounds(8, 34, 584, 20)
            txtSubject.Text = Subject.TrimEnd(ControlChars.Cr, ControlChars.Lf)
            txtBody.Multiline = True
            txtBody.WordWrap = False
            txtBody.ScrollBars = System.Windows.Forms.ScrollBars.Both
            txtBody.Font = New System.Drawing.Font(System.Drawing.FontFamily.GenericMonospace, 9)
            txtBody.SetBounds(8, 60, 584, 340)
            txtBody.Text = Body
            cmdSave.Text = "Save..."
            cmdSave.SetBounds(512, 408, 80, 24)
            AddHandler cmdSave.Click, Sub()
                                          Dim dlg As New System.Windows.Forms.SaveFileDialog
                                          dlg.Filter = "Mail message (*.eml)|*.eml"
                                          If dlg.ShowDialog(frm) = System.Windows.Forms.DialogResult.OK Then
                                              Subject = txtSubject.Text
                                              Body = txtBody.Text
                                              SaveAs(dlg.FileName, txtTo.Text)
                                          End If
                                      End Sub
            frm.Controls.AddRange(New System.Windows.Forms.Control() {txtTo, txtSubject, txtBody, cmdSave})
            frm.Show()
        End Sub

        ''' <summary>
        ''' Writes the message as an RFC 822 text file.
        ''' </summary>
        Public Sub SaveAs(ByVal Path As String, ByVal sTo As String)
            Dim sb As New System.Text.StringBuilder
            sb.Append("To: " & sTo & vbCrLf)
            sb.Append("Subject: " & Subject.Replace(vbCr, "").Replace(vbLf, " ").Trim() & vbCrLf)
            sb.Append("Date: " & DateTime.Now.ToString("r") & vbCrLf)
            sb.Append("Content-Type: text/plain; charset=utf-8" & vbCrLf & vbCrLf)
            sb.Append(Body.Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf))
            System.IO.File.WriteAllText(Path, sb.ToString(), New System.Text.UTF8Encoding(False))
        End Sub
    End Class

End Namespace
