Partial Class frmIdentify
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

    Friend WithEvents SN_txt As System.Windows.Forms.TextBox
    Friend WithEvents SoftRevtxt As System.Windows.Forms.TextBox
    Friend WithEvents CPRevtxt As System.Windows.Forms.TextBox
    Friend WithEvents LangTypetxt As System.Windows.Forms.TextBox
    Friend WithEvents LangRevtxt As System.Windows.Forms.TextBox
    Friend WithEvents Close_Cmd As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents SN_Lbl As System.Windows.Forms.Label
    Friend WithEvents SRev_lbl As System.Windows.Forms.Label
    Friend WithEvents CPRev_lbl As System.Windows.Forms.Label
    Friend WithEvents Language_lbl As System.Windows.Forms.Label
    Friend WithEvents KW_Option_LB As System.Windows.Forms.ListBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmIdentify))
        Me.SN_txt = New System.Windows.Forms.TextBox
        Me.SN_Lbl = New System.Windows.Forms.Label
        Me.SRev_lbl = New System.Windows.Forms.Label
        Me.SoftRevtxt = New System.Windows.Forms.TextBox
        Me.CPRev_lbl = New System.Windows.Forms.Label
        Me.CPRevtxt = New System.Windows.Forms.TextBox
        Me.LangTypetxt = New System.Windows.Forms.TextBox
        Me.Language_lbl = New System.Windows.Forms.Label
        Me.LangRevtxt = New System.Windows.Forms.TextBox
        Me.Close_Cmd = New System.Windows.Forms.Button
        Me.KW_Option_LB = New System.Windows.Forms.ListBox
        Me.SuspendLayout()
        '
        'SN_txt
        '
        Me.SN_txt.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.SN_txt.Location = New System.Drawing.Point(184, 16)
        Me.SN_txt.Name = "SN_txt"
        Me.SN_txt.ReadOnly = True
        Me.SN_txt.Size = New System.Drawing.Size(120, 22)
        Me.SN_txt.TabIndex = 0
        Me.SN_txt.Tag = ""
        Me.SN_txt.Text = ""
        '
        'SN_Lbl
        '
        Me.SN_Lbl.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SN_Lbl.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SN_Lbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.SN_Lbl.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.SN_Lbl.Location = New System.Drawing.Point(16, 16)
        Me.SN_Lbl.Name = "SN_Lbl"
        Me.SN_Lbl.Size = New System.Drawing.Size(168, 24)
        Me.SN_Lbl.TabIndex = 1
        Me.SN_Lbl.Tag = "0502"
        Me.SN_Lbl.Text = "*KW SN#"
        Me.SN_Lbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'SRev_lbl
        '
        Me.SRev_lbl.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SRev_lbl.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SRev_lbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.SRev_lbl.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.SRev_lbl.Location = New System.Drawing.Point(16, 48)
        Me.SRev_lbl.Name = "SRev_lbl"
        Me.SRev_lbl.Size = New System.Drawing.Size(168, 24)
        Me.SRev_lbl.TabIndex = 2
        Me.SRev_lbl.Tag = "0503"
        Me.SRev_lbl.Text = "*Software Rev."
        Me.SRev_lbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'SoftRevtxt
        '
        Me.SoftRevtxt.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.SoftRevtxt.Location = New System.Drawing.Point(184, 48)
        Me.SoftRevtxt.Name = "SoftRevtxt"
        Me.SoftRevtxt.ReadOnly = True
        Me.SoftRevtxt.Size = New System.Drawing.Size(120, 22)
        Me.SoftRevtxt.TabIndex = 3
        Me.SoftRevtxt.Tag = ""
        Me.SoftRevtxt.Text = ""
        '
        'CPRev_lbl
        '
        Me.CPRev_lbl.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.CPRev_lbl.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CPRev_lbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.CPRev_lbl.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CPRev_lbl.Location = New System.Drawing.Point(16, 104)
        Me.CPRev_lbl.Name = "CPRev_lbl"
        Me.CPRev_lbl.Size = New System.Drawing.Size(168, 24)
        Me.CPRev_lbl.TabIndex = 4
        Me.CPRev_lbl.Tag = "0504"
        Me.CPRev_lbl.Text = "*CodePlug Rev."
        Me.CPRev_lbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CPRevtxt
        '
        Me.CPRevtxt.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.CPRevtxt.Location = New System.Drawing.Point(184, 104)
        Me.CPRevtxt.Name = "CPRevtxt"
        Me.CPRevtxt.ReadOnly = True
        Me.CPRevtxt.Size = New System.Drawing.Size(120, 22)
        Me.CPRevtxt.TabIndex = 5
        Me.CPRevtxt.Tag = ""
        Me.CPRevtxt.Text = ""
        '
        'LangTypetxt
        '
        Me.LangTypetxt.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.LangTypetxt.Location = New System.Drawing.Point(144, 256)
        Me.LangTypetxt.Name = "LangTypetxt"
        Me.LangTypetxt.ReadOnly = True
        Me.LangTypetxt.Size = New System.Drawing.Size(80, 22)
        Me.LangTypetxt.TabIndex = 6
        Me.LangTypetxt.Text = ""
        '
        'Language_lbl
        '
        Me.Language_lbl.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Language_lbl.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Language_lbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.Language_lbl.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Language_lbl.Location = New System.Drawing.Point(16, 256)
        Me.Language_lbl.Name = "Language_lbl"
        Me.Language_lbl.Size = New System.Drawing.Size(120, 24)
        Me.Language_lbl.TabIndex = 7
        Me.Language_lbl.Tag = "0505"
        Me.Language_lbl.Text = "*Language "
        Me.Language_lbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LangRevtxt
        '
        Me.LangRevtxt.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.LangRevtxt.Location = New System.Drawing.Point(232, 256)
        Me.LangRevtxt.Name = "LangRevtxt"
        Me.LangRevtxt.ReadOnly = True
        Me.LangRevtxt.Size = New System.Drawing.Size(80, 22)
        Me.LangRevtxt.TabIndex = 8
        Me.LangRevtxt.Text = ""
        '
        'Close_Cmd
        '
        Me.Close_Cmd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Close_Cmd.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.Close_Cmd.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Close_Cmd.Location = New System.Drawing.Point(16, 296)
        Me.Close_Cmd.Name = "Close_Cmd"
        Me.Close_Cmd.Size = New System.Drawing.Size(304, 40)
        Me.Close_Cmd.TabIndex = 9
        Me.Close_Cmd.Tag = "0506"
        Me.Close_Cmd.Text = "*Close"
        '
        'KW_Option_LB
        '
        Me.KW_Option_LB.Location = New System.Drawing.Point(136, 136)
        Me.KW_Option_LB.Name = "KW_Option_LB"
        Me.KW_Option_LB.Size = New System.Drawing.Size(168, 108)
        Me.KW_Option_LB.TabIndex = 10
        '
        'frmIdentify
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(328, 342)
        Me.Controls.Add(Me.KW_Option_LB)
        Me.Controls.Add(Me.LangRevtxt)
        Me.Controls.Add(Me.LangTypetxt)
        Me.Controls.Add(Me.CPRevtxt)
        Me.Controls.Add(Me.SoftRevtxt)
        Me.Controls.Add(Me.SN_txt)
        Me.Controls.Add(Me.Close_Cmd)
        Me.Controls.Add(Me.Language_lbl)
        Me.Controls.Add(Me.CPRev_lbl)
        Me.Controls.Add(Me.SRev_lbl)
        Me.Controls.Add(Me.SN_Lbl)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmIdentify"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "0501"
        Me.Text = "*KeyWatcher Identify"
        Me.ResumeLayout(False)

    End Sub

End Class
