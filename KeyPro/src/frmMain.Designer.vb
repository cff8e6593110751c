Partial Class frmMain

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
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents KWDB_Cmd As System.Windows.Forms.Button
    Friend WithEvents KWFunctions_Cmd As System.Windows.Forms.Button
    Friend WithEvents KWReports_Cmd As System.Windows.Forms.Button
    Friend WithEvents KWTransactions_Cmd As System.Windows.Forms.Button
    Friend WithEvents KPConfig_Cmd As System.Windows.Forms.Button
    Friend WithEvents LogOn_Off_Cmd As System.Windows.Forms.Button
    Friend WithEvents KWConfig_Cmd As System.Windows.Forms.Button
    Friend WithEvents KWSelectorCmbo As System.Windows.Forms.ComboBox
    Friend WithEvents StatusBarPanel1 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents StatusBarPanel2 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents Scheduler_Cb As System.Windows.Forms.CheckBox
    Friend WithEvents KeyPro_StatusBar As System.Windows.Forms.StatusBar
    Friend WithEvents RevNo As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMain))
        Me.KPConfig_Cmd = New System.Windows.Forms.Button
        Me.KWConfig_Cmd = New System.Windows.Forms.Button
        Me.KWDB_Cmd = New System.Windows.Forms.Button
        Me.KWFunctions_Cmd = New System.Windows.Forms.Button
        Me.KWReports_Cmd = New System.Windows.Forms.Button
        Me.KWTransactions_Cmd = New System.Windows.Forms.Button
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.KWSelectorCmbo = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.LogOn_Off_Cmd = New System.Windows.Forms.Button
        Me.Scheduler_Cb = New System.Windows.Forms.CheckBox
        Me.KeyPro_StatusBar = New System.Windows.Forms.StatusBar
        Me.StatusBarPanel1 = New System.Windows.Forms.StatusBarPanel
        Me.StatusBarPanel2 = New System.Windows.Forms.StatusBarPanel
        Me.RevNo = New System.Windows.Forms.Label
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'KPConfig_Cmd
        '
        Me.KPConfig_Cmd.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.KPConfig_Cmd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.KPConfig_Cmd.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KPConfig_Cmd.Location = New System.Drawing.Point(344, 296)
        Me.KPConfig_Cmd.Name = "KPConfig_Cmd"
        Me.KPConfig_Cmd.Size = New System.Drawing.Size(176, 40)
        Me.KPConfig_Cmd.TabIndex = 0
        Me.KPConfig_Cmd.Tag = "1005"
        Me.KPConfig_Cmd.Text = "*Key-Pro Configuration"
        '
        'KWConfig_Cmd
        '
        Me.KWConfig_Cmd.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.KWConfig_Cmd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.KWConfig_Cmd.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KWConfig_Cmd.Location = New System.Drawing.Point(344, 344)
        Me.KWConfig_Cmd.Name = "KWConfig_Cmd"
        Me.KWConfig_Cmd.Size = New System.Drawing.Size(176, 40)
        Me.KWConfig_Cmd.TabIndex = 1
        Me.KWConfig_Cmd.Tag = "1006"
        Me.KWConfig_Cmd.Text = "*KeyWatcher Configuration"
        '
        'KWDB_Cmd
        '
        Me.KWDB_Cmd.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.KWDB_Cmd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.KWDB_Cmd.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KWDB_Cmd.Location = New System.Drawing.Point(24, 64)
        Me.KWDB_Cmd.Name = "KWDB_Cmd"
        Me.KWDB_Cmd.Size = New System.Drawing.Size(264, 48)
        Me.KWDB_Cmd.TabIndex = 2
        Me.KWDB_Cmd.Tag = "1000"
        Me.KWDB_Cmd.Text = "*Database"
        '
        'KWFunctions_Cmd
        '
        Me.KWFunctions_Cmd.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.KWFunctions_Cmd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.KWFunctions_Cmd.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KWFunctions_Cmd.Location = New System.Drawing.Point(24, 128)
        Me.KWFunctions_Cmd.Name = "KWFunctions_Cmd"
        Me.KWFunctions_Cmd.Size = New System.Drawing.Size(264, 48)
        Me.KWFunctions_Cmd.TabIndex = 3
        Me.KWFunctions_Cmd.Tag = "1001"
        Me.KWFunctions_Cmd.Text = "*Functions"
        '
        'KWReports_Cmd
        '
        Me.KWReports_Cmd.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.KWReports_Cmd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.KWReports_Cmd.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KWReports_Cmd.Location = New System.Drawing.Point(24, 192)
        Me.KWReports_Cmd.Name = "KWReports_Cmd"
        Me.KWReports_Cmd.Size = New System.Drawing.Size(264, 48)
        Me.KWReports_Cmd.TabIndex = 4
        Me.KWReports_Cmd.Tag = "1002"
        Me.KWReports_Cmd.Text = "*Reports"
        '
        'KWTransactions_Cmd
        '
        Me.KWTransactions_Cmd.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.KWTransactions_Cmd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.KWTransactions_Cmd.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KWTransactions_Cmd.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.KWTransactions_Cmd.Location = New System.Drawing.Point(24, 256)
        Me.KWTransactions_Cmd.Name = "KWTransactions_Cmd"
        Me.KWTransactions_Cmd.Size = New System.Drawing.Size(264, 48)
        Me.KWTransactions_Cmd.TabIndex = 5
        Me.KWTransactions_Cmd.Tag = "1003"
        Me.KWTransactions_Cmd.Text = "*Transactions"
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(344, 112)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(176, 176)
        Me.PictureBox1.TabIndex = 6
        Me.PictureBox1.TabStop = False
        '
        'Label1
        '
        Me.Label1.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label1.Font = New System.Drawing.Font("Palatino Linotype", 21.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Maroon
        Me.Label1.Location = New System.Drawing.Point(24, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(496, 48)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Example Systems Co. Key-Pro III"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'KWSelectorCmbo
        '
        Me.KWSelectorCmbo.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.KWSelectorCmbo.Location = New System.Drawing.Point(344, 80)
        Me.KWSelectorCmbo.Name = "KWSelectorCmbo"
        Me.KWSelectorCmbo.Size = New System.Drawing.Size(176, 21)
        Me.KWSelectorCmbo.TabIndex = 8
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Blue
        Me.Label2.Location = New System.Drawing.Point(344, 64)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(176, 16)
        Me.Label2.TabIndex = 9
        Me.Label2.Tag = "1007"
        Me.Label2.Text = "*Select KeyWatcher"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LogOn_Off_Cmd
        '
        Me.LogOn_Off_Cmd.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.LogOn_Off_Cmd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LogOn_Off_Cmd.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LogOn_Off_Cmd.Location = New System.Drawing.Point(24, 344)
        Me.LogOn_Off_Cmd.Name = "LogOn_Off_Cmd"
        Me.LogOn_Off_Cmd.Size = New System.Drawing.Size(264, 24)
        Me.LogOn_Off_Cmd.TabIndex = 11
        Me.LogOn_Off_Cmd.Tag = "1004"
        Me.LogOn_Off_Cmd.Text = "*Logon / Logoff"
        '
        'Scheduler_Cb
        '
        Me.Scheduler_Cb.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Scheduler_Cb.Location = New System.Drawing.Point(24, 384)
        Me.Scheduler_Cb.Name = "Scheduler_Cb"
        Me.Scheduler_Cb.Size = New System.Drawing.Size(272, 16)
        Me.Scheduler_Cb.TabIndex = 12
        Me.Scheduler_Cb.Tag = "1008"
        Me.Scheduler_Cb.Text = "*Disable Transaction Collection"
        '
        'KeyPro_StatusBar
        '
        Me.KeyPro_StatusBar.Anchor = (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)
        Me.KeyPro_StatusBar.Dock = System.Windows.Forms.DockStyle.None
        Me.KeyPro_StatusBar.Location = New System.Drawing.Point(0, 400)
        Me.KeyPro_StatusBar.Name = "KeyPro_StatusBar"
        Me.KeyPro_StatusBar.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.StatusBarPanel1, Me.StatusBarPanel2})
        Me.KeyPro_StatusBar.ShowPanels = True
        Me.KeyPro_StatusBar.Size = New System.Drawing.Size(544, 24)
        Me.KeyPro_StatusBar.TabIndex = 13
        Me.KeyPro_StatusBar.Text = "StatusBar1"
        '
        'StatusBarPanel1
        '
        Me.StatusBarPanel1.Width = 250
        '
        'RevNo
        '
        Me.RevNo.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.RevNo.ForeColor = System.Drawing.Color.Red
        Me.RevNo.Location = New System.Drawing.Point(480, 40)
        Me.RevNo.Name = "RevNo"
        Me.RevNo.Size = New System.Drawing.Size(48, 16)
        Me.RevNo.TabIndex = 14
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(544, 426)
        Me.Controls.Add(Me.RevNo)
        Me.Controls.Add(Me.KeyPro_StatusBar)
        Me.Controls.Add(Me.Scheduler_Cb)
        Me.Controls.Add(Me.LogOn_Off_Cmd)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.KWSelectorCmbo)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.KWTransactions_Cmd)
        Me.Controls.Add(Me.KWReports_Cmd)
        Me.Controls.Add(Me.KWFunctions_Cmd)
        Me.Controls.Add(Me.KWDB_Cmd)
        Me.Controls.Add(Me.KWConfig_Cmd)
        Me.Controls.Add(Me.KPConfig_Cmd)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Key-Pro 2004"
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
