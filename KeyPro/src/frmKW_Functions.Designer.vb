Partial Class frmKW_Functions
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ReturnKeyCmd As System.Windows.Forms.Button
    Friend WithEvents RemoveGrpCmd As System.Windows.Forms.Button
    Friend WithEvents StatusBarPanel1 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents StatusBarPanel2 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents IndentifyCmd As System.Windows.Forms.Button
    Friend WithEvents AlmCmd As System.Windows.Forms.Button
    Friend WithEvents KWSetupCmd As System.Windows.Forms.Button
    Friend WithEvents RemoveKeyCmd As System.Windows.Forms.Button
    Friend WithEvents KWSelector_Combo As System.Windows.Forms.ComboBox
    Friend WithEvents KWFunct_StatusBar As System.Windows.Forms.StatusBar
    Friend WithEvents Notes_CB As System.Windows.Forms.CheckBox
    Friend WithEvents Rel_Loc_Cmd As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmKW_Functions))
        Me.ReturnKeyCmd = New System.Windows.Forms.Button()
        Me.RemoveGrpCmd = New System.Windows.Forms.Button()
        Me.IndentifyCmd = New System.Windows.Forms.Button()
        Me.AlmCmd = New System.Windows.Forms.Button()
        Me.KWSetupCmd = New System.Windows.Forms.Button()
        Me.KWSelector_Combo = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.RemoveKeyCmd = New System.Windows.Forms.Button()
        Me.KWFunct_StatusBar = New System.Windows.Forms.StatusBar()
        Me.StatusBarPanel1 = New System.Windows.Forms.StatusBarPanel()
        Me.StatusBarPanel2 = New System.Windows.Forms.StatusBarPanel()
        Me.Notes_CB = New System.Windows.Forms.CheckBox()
        Me.Rel_Loc_Cmd = New System.Windows.Forms.Button()
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ReturnKeyCmd
        '
        Me.ReturnKeyCmd.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ReturnKeyCmd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ReturnKeyCmd.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ReturnKeyCmd.Location = New System.Drawing.Point(32, 184)
        Me.ReturnKeyCmd.Name = "ReturnKeyCmd"
        Me.ReturnKeyCmd.Size = New System.Drawing.Size(328, 48)
        Me.ReturnKeyCmd.TabIndex = 1
        Me.ReturnKeyCmd.Tag = "0784"
        Me.ReturnKeyCmd.Text = "*Return Keys"
        '
        'RemoveGrpCmd
        '
        Me.RemoveGrpCmd.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RemoveGrpCmd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RemoveGrpCmd.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RemoveGrpCmd.Location = New System.Drawing.Point(32, 128)
        Me.RemoveGrpCmd.Name = "RemoveGrpCmd"
        Me.RemoveGrpCmd.Size = New System.Drawing.Size(328, 48)
        Me.RemoveGrpCmd.TabIndex = 2
        Me.RemoveGrpCmd.Tag = "0783"
        Me.RemoveGrpCmd.Text = "*Remove Group"
        '
        'IndentifyCmd
        '
        Me.IndentifyCmd.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.IndentifyCmd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.IndentifyCmd.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IndentifyCmd.Location = New System.Drawing.Point(32, 320)
        Me.IndentifyCmd.Name = "IndentifyCmd"
        Me.IndentifyCmd.Size = New System.Drawing.Size(328, 48)
        Me.IndentifyCmd.TabIndex = 3
        Me.IndentifyCmd.Tag = "0786"
        Me.IndentifyCmd.Text = "*KW Identify"
        '
        'AlmCmd
        '
        Me.AlmCmd.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AlmCmd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.AlmCmd.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AlmCmd.Location = New System.Drawing.Point(32, 264)
        Me.AlmCmd.Name = "AlmCmd"
        Me.AlmCmd.Size = New System.Drawing.Size(328, 48)
        Me.AlmCmd.TabIndex = 4
        Me.AlmCmd.Tag = "0785"
        Me.AlmCmd.Text = "*View / Cancel Alarms"
        '
        'KWSetupCmd
        '
        Me.KWSetupCmd.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.KWSetupCmd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.KWSetupCmd.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KWSetupCmd.Location = New System.Drawing.Point(32, 376)
        Me.KWSetupCmd.Name = "KWSetupCmd"
        Me.KWSetupCmd.Size = New System.Drawing.Size(328, 48)
        Me.KWSetupCmd.TabIndex = 5
        Me.KWSetupCmd.Tag = "0787"
        Me.KWSetupCmd.Text = "*KW Setup"
        '
        'KWSelector_Combo
        '
        Me.KWSelector_Combo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.KWSelector_Combo.Location = New System.Drawing.Point(32, 40)
        Me.KWSelector_Combo.Name = "KWSelector_Combo"
        Me.KWSelector_Combo.Size = New System.Drawing.Size(328, 21)
        Me.KWSelector_Combo.TabIndex = 6
        Me.KWSelector_Combo.Text = "ComboBox1"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Blue
        Me.Label1.Location = New System.Drawing.Point(32, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(328, 24)
        Me.Label1.TabIndex = 7
        Me.Label1.Tag = "781"
        Me.Label1.Text = "*Select KeyWatcher"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'RemoveKeyCmd
        '
        Me.RemoveKeyCmd.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RemoveKeyCmd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RemoveKeyCmd.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RemoveKeyCmd.Location = New System.Drawing.Point(32, 72)
        Me.RemoveKeyCmd.Name = "RemoveKeyCmd"
        Me.RemoveKeyCmd.Size = New System.Drawing.Size(328, 48)
        Me.RemoveKeyCmd.TabIndex = 8
        Me.RemoveKeyCmd.Tag = "0782"
        Me.RemoveKeyCmd.Text = "*Remove Keys"
        '
        'KWFunct_StatusBar
        '
        Me.KWFunct_StatusBar.Location = New System.Drawing.Point(0, 494)
        Me.KWFunct_StatusBar.Name = "KWFunct_StatusBar"
        Me.KWFunct_StatusBar.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.StatusBarPanel1, Me.StatusBarPanel2})
        Me.KWFunct_StatusBar.ShowPanels = True
        Me.KWFunct_StatusBar.Size = New System.Drawing.Size(392, 24)
        Me.KWFunct_StatusBar.TabIndex = 9
        Me.KWFunct_StatusBar.Text = "StatusBar1"
        '
        'StatusBarPanel1
        '
        Me.StatusBarPanel1.Width = 250
        '
        'Notes_CB
        '
        Me.Notes_CB.BackColor = System.Drawing.SystemColors.Control
        Me.Notes_CB.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Notes_CB.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Notes_CB.Location = New System.Drawing.Point(128, 232)
        Me.Notes_CB.Name = "Notes_CB"
        Me.Notes_CB.Size = New System.Drawing.Size(232, 16)
        Me.Notes_CB.TabIndex = 12
        Me.Notes_CB.Tag = "2511"
        Me.Notes_CB.Text = "*Return Keys with Notes"
        Me.Notes_CB.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Rel_Loc_Cmd
        '
        Me.Rel_Loc_Cmd.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Rel_Loc_Cmd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Rel_Loc_Cmd.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Rel_Loc_Cmd.Location = New System.Drawing.Point(32, 432)
        Me.Rel_Loc_Cmd.Name = "Rel_Loc_Cmd"
        Me.Rel_Loc_Cmd.Size = New System.Drawing.Size(328, 48)
        Me.Rel_Loc_Cmd.TabIndex = 13
        Me.Rel_Loc_Cmd.Tag = "2555"
        Me.Rel_Loc_Cmd.Text = "*KW Release Location"
        '
        'frmKW_Functions
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(392, 518)
        Me.Controls.Add(Me.Rel_Loc_Cmd)
        Me.Controls.Add(Me.Notes_CB)
        Me.Controls.Add(Me.KWFunct_StatusBar)
        Me.Controls.Add(Me.RemoveKeyCmd)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.KWSelector_Combo)
        Me.Controls.Add(Me.KWSetupCmd)
        Me.Controls.Add(Me.AlmCmd)
        Me.Controls.Add(Me.IndentifyCmd)
        Me.Controls.Add(Me.RemoveGrpCmd)
        Me.Controls.Add(Me.ReturnKeyCmd)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmKW_Functions"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "0780"
        Me.Text = "*KeyWatcher Functions"
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
