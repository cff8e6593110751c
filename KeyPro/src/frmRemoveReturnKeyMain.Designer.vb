Partial Class frmRemoveReturnKeyMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents OK_Cmd As System.Windows.Forms.Button
    Friend WithEvents Cancel_Cmd As System.Windows.Forms.Button
    Friend WithEvents MelvaRen1 As MelvaRen.MelvaRen
    Friend WithEvents MelvaRen2 As MelvaRen.MelvaRen
    Friend WithEvents CmdBox As System.Windows.Forms.GroupBox
    Friend WithEvents Key_List As System.Windows.Forms.ComboBox
    Friend WithEvents SortRad_1 As System.Windows.Forms.RadioButton
    Friend WithEvents SortRad_2 As System.Windows.Forms.RadioButton
    Friend WithEvents SortRad_3 As System.Windows.Forms.RadioButton

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmRemoveReturnKeyMain))
        Me.CmdBox = New System.Windows.Forms.GroupBox
        Me.SortRad_3 = New System.Windows.Forms.RadioButton
        Me.SortRad_2 = New System.Windows.Forms.RadioButton
        Me.SortRad_1 = New System.Windows.Forms.RadioButton
        Me.Cancel_Cmd = New System.Windows.Forms.Button
        Me.OK_Cmd = New System.Windows.Forms.Button
        Me.MelvaRen1 = New MelvaRen.MelvaRen
        Me.MelvaRen2 = New MelvaRen.MelvaRen
        Me.Key_List = New System.Windows.Forms.ComboBox
        Me.CmdBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'CmdBox
        '
        Me.CmdBox.Controls.AddRange(New System.Windows.Forms.Control() {Me.SortRad_3, Me.SortRad_2, Me.SortRad_1, Me.Cancel_Cmd, Me.OK_Cmd})
        Me.CmdBox.Location = New System.Drawing.Point(160, 280)
        Me.CmdBox.Name = "CmdBox"
        Me.CmdBox.Size = New System.Drawing.Size(576, 112)
        Me.CmdBox.TabIndex = 0
        Me.CmdBox.TabStop = False
        '
        'SortRad_3
        '
        Me.SortRad_3.Location = New System.Drawing.Point(16, 72)
        Me.SortRad_3.Name = "SortRad_3"
        Me.SortRad_3.Size = New System.Drawing.Size(176, 24)
        Me.SortRad_3.TabIndex = 4
        Me.SortRad_3.Tag = "2654"
        Me.SortRad_3.Text = "*Sort By StockNo"
        '
        'SortRad_2
        '
        Me.SortRad_2.Location = New System.Drawing.Point(16, 48)
        Me.SortRad_2.Name = "SortRad_2"
        Me.SortRad_2.Size = New System.Drawing.Size(176, 24)
        Me.SortRad_2.TabIndex = 3
        Me.SortRad_2.Tag = "2653"
        Me.SortRad_2.Text = "*Sort by Key No."
        '
        'SortRad_1
        '
        Me.SortRad_1.Location = New System.Drawing.Point(16, 24)
        Me.SortRad_1.Name = "SortRad_1"
        Me.SortRad_1.Size = New System.Drawing.Size(176, 24)
        Me.SortRad_1.TabIndex = 2
        Me.SortRad_1.Tag = "2652"
        Me.SortRad_1.Text = "*Sort by Description"
        '
        'Cancel_Cmd
        '
        Me.Cancel_Cmd.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cancel_Cmd.Location = New System.Drawing.Point(424, 40)
        Me.Cancel_Cmd.Name = "Cancel_Cmd"
        Me.Cancel_Cmd.Size = New System.Drawing.Size(136, 48)
        Me.Cancel_Cmd.TabIndex = 1
        Me.Cancel_Cmd.Tag = "0842"
        Me.Cancel_Cmd.Text = "*Cancel"
        '
        'OK_Cmd
        '
        Me.OK_Cmd.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OK_Cmd.Location = New System.Drawing.Point(208, 40)
        Me.OK_Cmd.Name = "OK_Cmd"
        Me.OK_Cmd.Size = New System.Drawing.Size(208, 48)
        Me.OK_Cmd.TabIndex = 0
        Me.OK_Cmd.Tag = "841"
        Me.OK_Cmd.Text = "*OK"
        '
        'MelvaRen1
        '
        Me.MelvaRen1.BackColor = System.Drawing.SystemColors.Control
        Me.MelvaRen1.Location = New System.Drawing.Point(160, 8)
        Me.MelvaRen1.Name = "MelvaRen1"
        Me.MelvaRen1.Size = New System.Drawing.Size(584, 128)
        Me.MelvaRen1.TabIndex = 1
        '
        'MelvaRen2
        '
        Me.MelvaRen2.BackColor = System.Drawing.SystemColors.Control
        Me.MelvaRen2.Location = New System.Drawing.Point(160, 136)
        Me.MelvaRen2.Name = "MelvaRen2"
        Me.MelvaRen2.Size = New System.Drawing.Size(576, 136)
        Me.MelvaRen2.TabIndex = 4
        '
        'Key_List
        '
        Me.Key_List.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.Key_List.Location = New System.Drawing.Point(8, 16)
        Me.Key_List.Name = "Key_List"
        Me.Key_List.Size = New System.Drawing.Size(144, 376)
        Me.Key_List.TabIndex = 5
        '
        'frmRemoveReturnKeyMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(744, 406)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Key_List, Me.MelvaRen2, Me.MelvaRen1, Me.CmdBox})
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmRemoveReturnKeyMain"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "0840"
        Me.Text = "*Key-Pro Remove Key"
        Me.CmdBox.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
