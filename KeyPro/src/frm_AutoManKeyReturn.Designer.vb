Partial Class frm_AutoManKeyReturn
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

    ' Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the Windows Form Designer
    ' It can be modified using the Windows Form Designer.  
    ' Do not modify it using the code editor.
    Friend WithEvents Cancel_Cmd As System.Windows.Forms.Button
    Friend WithEvents OK_Cmd As System.Windows.Forms.Button
    Friend WithEvents KeyReturnListView As System.Windows.Forms.ListView
    Friend WithEvents AKR_Gb As System.Windows.Forms.GroupBox
    Friend WithEvents MKR_Gb As System.Windows.Forms.GroupBox
    Friend WithEvents KeyCt_Cbo As System.Windows.Forms.ComboBox
    Friend WithEvents VBox_cbo As System.Windows.Forms.ComboBox
    Friend WithEvents NK_lbl As System.Windows.Forms.Label
    Friend WithEvents BN_lbl As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frm_AutoManKeyReturn))
        Me.Cancel_Cmd = New System.Windows.Forms.Button
        Me.OK_Cmd = New System.Windows.Forms.Button
        Me.KeyReturnListView = New System.Windows.Forms.ListView
        Me.AKR_Gb = New System.Windows.Forms.GroupBox
        Me.NK_lbl = New System.Windows.Forms.Label
        Me.KeyCt_Cbo = New System.Windows.Forms.ComboBox
        Me.MKR_Gb = New System.Windows.Forms.GroupBox
        Me.VBox_cbo = New System.Windows.Forms.ComboBox
        Me.BN_lbl = New System.Windows.Forms.Label
        Me.AKR_Gb.SuspendLayout()
        Me.MKR_Gb.SuspendLayout()
        Me.SuspendLayout()
        '
        'Cancel_Cmd
        '
        Me.Cancel_Cmd.Location = New System.Drawing.Point(176, 216)
        Me.Cancel_Cmd.Name = "Cancel_Cmd"
        Me.Cancel_Cmd.Size = New System.Drawing.Size(112, 56)
        Me.Cancel_Cmd.TabIndex = 3
        Me.Cancel_Cmd.Tag = "0581"
        Me.Cancel_Cmd.Text = "*Cancel"
        '
        'OK_Cmd
        '
        Me.OK_Cmd.Location = New System.Drawing.Point(32, 216)
        Me.OK_Cmd.Name = "OK_Cmd"
        Me.OK_Cmd.Size = New System.Drawing.Size(112, 56)
        Me.OK_Cmd.TabIndex = 4
        Me.OK_Cmd.Tag = "0580"
        Me.OK_Cmd.Text = "*OK"
        '
        'KeyReturnListView
        '
        Me.KeyReturnListView.Location = New System.Drawing.Point(32, 88)
        Me.KeyReturnListView.Name = "KeyReturnListView"
        Me.KeyReturnListView.Size = New System.Drawing.Size(256, 104)
        Me.KeyReturnListView.TabIndex = 6
        Me.KeyReturnListView.View = System.Windows.Forms.View.Details
        Me.KeyReturnListView.Columns.Add("", 250)
        '
        'AKR_Gb
        '
        Me.AKR_Gb.Controls.Add(Me.NK_lbl)
        Me.AKR_Gb.Controls.Add(Me.KeyCt_Cbo)
        Me.AKR_Gb.Location = New System.Drawing.Point(32, 8)
        Me.AKR_Gb.Name = "AKR_Gb"
        Me.AKR_Gb.Size = New System.Drawing.Size(256, 72)
        Me.AKR_Gb.TabIndex = 7
        Me.AKR_Gb.TabStop = False
        Me.AKR_Gb.Tag = "0576"
        Me.AKR_Gb.Text = "*Auto-Key Return"
        '
        'NK_lbl
        '
        Me.NK_lbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NK_lbl.Location = New System.Drawing.Point(112, 32)
        Me.NK_lbl.Name = "NK_lbl"
        Me.NK_lbl.Size = New System.Drawing.Size(128, 32)
        Me.NK_lbl.TabIndex = 6
        Me.NK_lbl.Tag = "0578"
        Me.NK_lbl.Text = "*Number of Keys"
        '
        'KeyCt_Cbo
        '
        Me.KeyCt_Cbo.Location = New System.Drawing.Point(16, 32)
        Me.KeyCt_Cbo.Name = "KeyCt_Cbo"
        Me.KeyCt_Cbo.Size = New System.Drawing.Size(88, 21)
        Me.KeyCt_Cbo.TabIndex = 3
        '
        'MKR_Gb
        '
        Me.MKR_Gb.Controls.Add(Me.VBox_cbo)
        Me.MKR_Gb.Controls.Add(Me.BN_lbl)
        Me.MKR_Gb.Location = New System.Drawing.Point(32, 8)
        Me.MKR_Gb.Name = "MKR_Gb"
        Me.MKR_Gb.Size = New System.Drawing.Size(256, 72)
        Me.MKR_Gb.TabIndex = 8
        Me.MKR_Gb.TabStop = False
        Me.MKR_Gb.Tag = "0577"
        Me.MKR_Gb.Text = "*Manual Key Return"
        '
        'VBox_cbo
        '
        Me.VBox_cbo.Location = New System.Drawing.Point(16, 32)
        Me.VBox_cbo.Name = "VBox_cbo"
        Me.VBox_cbo.Size = New System.Drawing.Size(88, 21)
        Me.VBox_cbo.TabIndex = 8
        '
        'BN_lbl
        '
        Me.BN_lbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BN_lbl.Location = New System.Drawing.Point(112, 32)
        Me.BN_lbl.Name = "BN_lbl"
        Me.BN_lbl.Size = New System.Drawing.Size(128, 32)
        Me.BN_lbl.TabIndex = 7
        Me.BN_lbl.Tag = "0579"
        Me.BN_lbl.Text = "*Box Number"
        '
        'frm_AutoManKeyReturn
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(320, 282)
        Me.Controls.Add(Me.MKR_Gb)
        Me.Controls.Add(Me.AKR_Gb)
        Me.Controls.Add(Me.KeyReturnListView)
        Me.Controls.Add(Me.OK_Cmd)
        Me.Controls.Add(Me.Cancel_Cmd)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frm_AutoManKeyReturn"
        Me.Tag = "0575"
        Me.Text = " *Key Return"
        Me.AKR_Gb.ResumeLayout(False)
        Me.MKR_Gb.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
