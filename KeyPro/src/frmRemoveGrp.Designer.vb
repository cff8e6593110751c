Partial Class frmRemoveGrp
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents OK_Cmd As System.Windows.Forms.Button
    Friend WithEvents Cancel_Cmd As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GrpNotxt As System.Windows.Forms.TextBox
    Friend WithEvents KeyRemovalList As System.Windows.Forms.ListBox
    Friend WithEvents GrpListCombo As System.Windows.Forms.ComboBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmRemoveGrp))
        Me.GrpNotxt = New System.Windows.Forms.TextBox
        Me.OK_Cmd = New System.Windows.Forms.Button
        Me.Cancel_Cmd = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.KeyRemovalList = New System.Windows.Forms.ListBox
        Me.GrpListCombo = New System.Windows.Forms.ComboBox
        Me.SuspendLayout()
        '
        'GrpNotxt
        '
        Me.GrpNotxt.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GrpNotxt.Location = New System.Drawing.Point(184, 24)
        Me.GrpNotxt.MaxLength = 3
        Me.GrpNotxt.Name = "GrpNotxt"
        Me.GrpNotxt.Size = New System.Drawing.Size(80, 26)
        Me.GrpNotxt.TabIndex = 0
        Me.GrpNotxt.Text = ""
        Me.GrpNotxt.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'OK_Cmd
        '
        Me.OK_Cmd.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OK_Cmd.Location = New System.Drawing.Point(16, 280)
        Me.OK_Cmd.Name = "OK_Cmd"
        Me.OK_Cmd.Size = New System.Drawing.Size(120, 40)
        Me.OK_Cmd.TabIndex = 1
        Me.OK_Cmd.Tag = "0822"
        Me.OK_Cmd.Text = "*OK"
        '
        'Cancel_Cmd
        '
        Me.Cancel_Cmd.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cancel_Cmd.Location = New System.Drawing.Point(152, 280)
        Me.Cancel_Cmd.Name = "Cancel_Cmd"
        Me.Cancel_Cmd.Size = New System.Drawing.Size(120, 40)
        Me.Cancel_Cmd.TabIndex = 2
        Me.Cancel_Cmd.Tag = "0823"
        Me.Cancel_Cmd.Text = "*Cancel"
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(24, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(144, 24)
        Me.Label1.TabIndex = 3
        Me.Label1.Tag = "0821"
        Me.Label1.Text = "*Select Group>"
        '
        'KeyRemovalList
        '
        Me.KeyRemovalList.Location = New System.Drawing.Point(16, 88)
        Me.KeyRemovalList.Name = "KeyRemovalList"
        Me.KeyRemovalList.Size = New System.Drawing.Size(256, 173)
        Me.KeyRemovalList.TabIndex = 4
        '
        'GrpListCombo
        '
        Me.GrpListCombo.Location = New System.Drawing.Point(24, 56)
        Me.GrpListCombo.Name = "GrpListCombo"
        Me.GrpListCombo.Size = New System.Drawing.Size(240, 21)
        Me.GrpListCombo.TabIndex = 5
        '
        'frmRemoveGrp
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(288, 334)
        Me.Controls.Add(Me.GrpListCombo)
        Me.Controls.Add(Me.KeyRemovalList)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Cancel_Cmd)
        Me.Controls.Add(Me.OK_Cmd)
        Me.Controls.Add(Me.GrpNotxt)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRemoveGrp"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "0820"
        Me.Text = "*Remove Key Group"
        Me.ResumeLayout(False)

    End Sub
End Class
