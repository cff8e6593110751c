Partial Public Class frmApt_Note
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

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

    Friend WithEvents AptUser_lb As System.Windows.Forms.ComboBox
    Friend WithEvents WorkOrder_txt As System.Windows.Forms.TextBox
    Friend WithEvents OK_Cmd As System.Windows.Forms.Button
    Friend WithEvents KeyNo_lbl As System.Windows.Forms.Label
    Friend WithEvents Author_res_lbl As System.Windows.Forms.Label
    Friend WithEvents Name_lbl As System.Windows.Forms.Label
    Friend WithEvents WO_lbl As System.Windows.Forms.Label
    Friend WithEvents Reason_lbl As System.Windows.Forms.Label
    Friend WithEvents Comment_lbl As System.Windows.Forms.Label
    Friend WithEvents KeyNotxt As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents KeyRemovalReason_Cbo As System.Windows.Forms.ComboBox
    Friend WithEvents KeyNametxt As System.Windows.Forms.TextBox
    Friend WithEvents Cancel_Cmd As System.Windows.Forms.Button
    Friend WithEvents Comment_rt As System.Windows.Forms.RichTextBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmApt_Note))
        Me.KeyRemovalReason_Cbo = New System.Windows.Forms.ComboBox()
        Me.Comment_rt = New System.Windows.Forms.RichTextBox()
        Me.Reason_lbl = New System.Windows.Forms.Label()
        Me.Comment_lbl = New System.Windows.Forms.Label()
        Me.OK_Cmd = New System.Windows.Forms.Button()
        Me.Cancel_Cmd = New System.Windows.Forms.Button()
        Me.Author_res_lbl = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Name_lbl = New System.Windows.Forms.Label()
        Me.KeyNo_lbl = New System.Windows.Forms.Label()
        Me.KeyNametxt = New System.Windows.Forms.TextBox()
        Me.KeyNotxt = New System.Windows.Forms.TextBox()
        Me.WorkOrder_txt = New System.Windows.Forms.TextBox()
        Me.WO_lbl = New System.Windows.Forms.Label()
        Me.AptUser_lb = New System.Windows.Forms.ComboBox()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'KeyRemovalReason_Cbo
        '
        Me.KeyRemovalReason_Cbo.Location = New System.Drawing.Point(16, 152)
        Me.KeyRemovalReason_Cbo.MaxLength = 250
        Me.KeyRemovalReason_Cbo.Name = "KeyRemovalReason_Cbo"
        Me.KeyRemovalReason_Cbo.Size = New System.Drawing.Size(192, 21)
        Me.KeyRemovalReason_Cbo.TabIndex = 1
        '
        'Comment_rt
        '
        Me.Comment_rt.Location = New System.Drawing.Point(16, 224)
        Me.Comment_rt.MaxLength = 49
        Me.Comment_rt.Name = "Comment_rt"
        Me.Comment_rt.Size = New System.Drawing.Size(240, 120)
        Me.Comment_rt.TabIndex = 2
        Me.Comment_rt.Text = ""
        '
        'Reason_lbl
        '
        Me.Reason_lbl.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Reason_lbl.Location = New System.Drawing.Point(16, 136)
        Me.Reason_lbl.Name = "Reason_lbl"
        Me.Reason_lbl.Size = New System.Drawing.Size(184, 16)
        Me.Reason_lbl.TabIndex = 3
        Me.Reason_lbl.Tag = "0625"
        Me.Reason_lbl.Text = "*Note For Key Removal"
        Me.Reason_lbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Comment_lbl
        '
        Me.Comment_lbl.Location = New System.Drawing.Point(16, 208)
        Me.Comment_lbl.Name = "Comment_lbl"
        Me.Comment_lbl.Size = New System.Drawing.Size(240, 16)
        Me.Comment_lbl.TabIndex = 4
        Me.Comment_lbl.Tag = "0626"
        Me.Comment_lbl.Text = "*Additional Comments:"
        '
        'OK_Cmd
        '
        Me.OK_Cmd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.OK_Cmd.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OK_Cmd.Location = New System.Drawing.Point(16, 360)
        Me.OK_Cmd.Name = "OK_Cmd"
        Me.OK_Cmd.Size = New System.Drawing.Size(328, 32)
        Me.OK_Cmd.TabIndex = 5
        Me.OK_Cmd.Tag = "0627"
        Me.OK_Cmd.Text = "*OK"
        '
        'Cancel_Cmd
        '
        Me.Cancel_Cmd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cancel_Cmd.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cancel_Cmd.Location = New System.Drawing.Point(360, 360)
        Me.Cancel_Cmd.Name = "Cancel_Cmd"
        Me.Cancel_Cmd.Size = New System.Drawing.Size(96, 32)
        Me.Cancel_Cmd.TabIndex = 6
        Me.Cancel_Cmd.Tag = "0628"
        Me.Cancel_Cmd.Text = "*Cancel"
        '
        'Author_res_lbl
        '
        Me.Author_res_lbl.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Author_res_lbl.Location = New System.Drawing.Point(264, 80)
        Me.Author_res_lbl.Name = "Author_res_lbl"
        Me.Author_res_lbl.Size = New System.Drawing.Size(184, 16)
        Me.Author_res_lbl.TabIndex = 7
        Me.Author_res_lbl.Tag = "0624"
        Me.Author_res_lbl.Text = "*Authorized Personnel"
        Me.Author_res_lbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Name_lbl)
        Me.GroupBox1.Controls.Add(Me.KeyNo_lbl)
        Me.GroupBox1.Controls.Add(Me.KeyNametxt)
        Me.GroupBox1.Controls.Add(Me.KeyNotxt)
        Me.GroupBox1.Location = New System.Drawing.Point(24, 16)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(432, 56)
        Me.GroupBox1.TabIndex = 8
        Me.GroupBox1.TabStop = False
        '
        'Name_lbl
        '
        Me.Name_lbl.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Name_lbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name_lbl.ForeColor = System.Drawing.Color.Blue
        Me.Name_lbl.Location = New System.Drawing.Point(160, 16)
        Me.Name_lbl.Name = "Name_lbl"
        Me.Name_lbl.Size = New System.Drawing.Size(88, 16)
        Me.Name_lbl.TabIndex = 9
        Me.Name_lbl.Tag = "0622"
        Me.Name_lbl.Text = "*Name"
        Me.Name_lbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'KeyNo_lbl
        '
        Me.KeyNo_lbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyNo_lbl.ForeColor = System.Drawing.Color.Blue
        Me.KeyNo_lbl.Location = New System.Drawing.Point(8, 16)
        Me.KeyNo_lbl.Name = "KeyNo_lbl"
        Me.KeyNo_lbl.Size = New System.Drawing.Size(64, 16)
        Me.KeyNo_lbl.TabIndex = 8
        Me.KeyNo_lbl.Tag = "0621"
        Me.KeyNo_lbl.Text = "*Key No."
        Me.KeyNo_lbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'KeyNametxt
        '
        Me.KeyNametxt.Location = New System.Drawing.Point(264, 16)
        Me.KeyNametxt.Name = "KeyNametxt"
        Me.KeyNametxt.ReadOnly = True
        Me.KeyNametxt.Size = New System.Drawing.Size(144, 20)
        Me.KeyNametxt.TabIndex = 7
        Me.KeyNametxt.Text = ""
        '
        'KeyNotxt
        '
        Me.KeyNotxt.Location = New System.Drawing.Point(88, 16)
        Me.KeyNotxt.Name = "KeyNotxt"
        Me.KeyNotxt.ReadOnly = True
        Me.KeyNotxt.Size = New System.Drawing.Size(64, 20)
        Me.KeyNotxt.TabIndex = 6
        Me.KeyNotxt.Text = ""
        '
        'WorkOrder_txt
        '
        Me.WorkOrder_txt.Location = New System.Drawing.Point(16, 104)
        Me.WorkOrder_txt.MaxLength = 25
        Me.WorkOrder_txt.Name = "WorkOrder_txt"
        Me.WorkOrder_txt.Size = New System.Drawing.Size(192, 20)
        Me.WorkOrder_txt.TabIndex = 9
        Me.WorkOrder_txt.Text = ""
        Me.WorkOrder_txt.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'WO_lbl
        '
        Me.WO_lbl.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.WO_lbl.Location = New System.Drawing.Point(16, 80)
        Me.WO_lbl.Name = "WO_lbl"
        Me.WO_lbl.Size = New System.Drawing.Size(184, 16)
        Me.WO_lbl.TabIndex = 10
        Me.WO_lbl.Tag = "0623"
        Me.WO_lbl.Text = "*Work Order #"
        Me.WO_lbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'AptUser_lb
        '
        Me.AptUser_lb.Location = New System.Drawing.Point(264, 104)
        Me.AptUser_lb.MaxLength = 250
        Me.AptUser_lb.Name = "AptUser_lb"
        Me.AptUser_lb.Size = New System.Drawing.Size(192, 21)
        Me.AptUser_lb.TabIndex = 11
        '
        'frmApt_Note
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(472, 402)
        Me.Controls.Add(Me.AptUser_lb)
        Me.Controls.Add(Me.WO_lbl)
        Me.Controls.Add(Me.WorkOrder_txt)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Author_res_lbl)
        Me.Controls.Add(Me.Cancel_Cmd)
        Me.Controls.Add(Me.OK_Cmd)
        Me.Controls.Add(Me.Comment_lbl)
        Me.Controls.Add(Me.Reason_lbl)
        Me.Controls.Add(Me.Comment_rt)
        Me.Controls.Add(Me.KeyRemovalReason_Cbo)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmApt_Note"
        Me.Tag = "0620"
        Me.Text = "*Key Removal Info"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
