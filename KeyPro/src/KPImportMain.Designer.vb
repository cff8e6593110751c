Partial Public Class KPImportMain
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

    Friend WithEvents Continue_Cmd As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents UID_txt As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents FN_txt As System.Windows.Forms.TextBox
    Friend WithEvents LN_txt As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Frame1b As System.Windows.Forms.GroupBox
    Friend WithEvents Frame2b As System.Windows.Forms.GroupBox
    Friend WithEvents Frame2a As System.Windows.Forms.GroupBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Cancel_Cmd As System.Windows.Forms.Button
    Friend WithEvents Skip_cmd As System.Windows.Forms.Button
    Friend WithEvents Confirm_Cmd As System.Windows.Forms.Button
    Friend WithEvents ConfirmAll_CB As System.Windows.Forms.CheckBox
    Friend WithEvents RawCardID_txt As System.Windows.Forms.TextBox
    Friend WithEvents Facility_txt As System.Windows.Forms.TextBox
    Friend WithEvents FC_lbl As System.Windows.Forms.Label
    Friend WithEvents Frame1a As System.Windows.Forms.GroupBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents CardTypeCombo As System.Windows.Forms.ComboBox
    Friend WithEvents KW_Combo As System.Windows.Forms.ListBox
    Friend WithEvents Search_cmd As System.Windows.Forms.Button
    Friend WithEvents SourcePath_txt As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Frame1b = New System.Windows.Forms.GroupBox
        Me.Continue_Cmd = New System.Windows.Forms.Button
        Me.Frame2b = New System.Windows.Forms.GroupBox
        Me.Cancel_Cmd = New System.Windows.Forms.Button
        Me.Skip_cmd = New System.Windows.Forms.Button
        Me.ConfirmAll_CB = New System.Windows.Forms.CheckBox
        Me.Confirm_Cmd = New System.Windows.Forms.Button
        Me.Frame2a = New System.Windows.Forms.GroupBox
        Me.FC_lbl = New System.Windows.Forms.Label
        Me.Facility_txt = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.RawCardID_txt = New System.Windows.Forms.TextBox
        Me.LN_txt = New System.Windows.Forms.TextBox
        Me.FN_txt = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.UID_txt = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Frame1a = New System.Windows.Forms.GroupBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.CardTypeCombo = New System.Windows.Forms.ComboBox
        Me.KW_Combo = New System.Windows.Forms.ListBox
        Me.Search_cmd = New System.Windows.Forms.Button
        Me.SourcePath_txt = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Frame1b.SuspendLayout()
        Me.Frame2b.SuspendLayout()
        Me.Frame2a.SuspendLayout()
        Me.Frame1a.SuspendLayout()
        Me.SuspendLayout()
        '
        'Frame1b
        '
        Me.Frame1b.Controls.Add(Me.Continue_Cmd)
        Me.Frame1b.Location = New System.Drawing.Point(32, 304)
        Me.Frame1b.Name = "Frame1b"
        Me.Frame1b.Size = New System.Drawing.Size(576, 96)
        Me.Frame1b.TabIndex = 3
        Me.Frame1b.TabStop = False
        '
        'Continue_Cmd
        '
        Me.Continue_Cmd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Continue_Cmd.Location = New System.Drawing.Point(168, 32)
        Me.Continue_Cmd.Name = "Continue_Cmd"
        Me.Continue_Cmd.Size = New System.Drawing.Size(256, 40)
        Me.Continue_Cmd.TabIndex = 0
        Me.Continue_Cmd.Tag = "3017"
        Me.Continue_Cmd.Text = "*Continue"
        '
        'Frame2b
        '
        Me.Frame2b.Controls.Add(Me.Cancel_Cmd)
        Me.Frame2b.Controls.Add(Me.Skip_cmd)
        Me.Frame2b.Controls.Add(Me.ConfirmAll_CB)
        Me.Frame2b.Controls.Add(Me.Confirm_Cmd)
        Me.Frame2b.Location = New System.Drawing.Point(32, 304)
        Me.Frame2b.Name = "Frame2b"
        Me.Frame2b.Size = New System.Drawing.Size(576, 96)
        Me.Frame2b.TabIndex = 4
        Me.Frame2b.TabStop = False
        '
        'Cancel_Cmd
        '
        Me.Cancel_Cmd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cancel_Cmd.Location = New System.Drawing.Point(464, 16)
        Me.Cancel_Cmd.Name = "Cancel_Cmd"
        Me.Cancel_Cmd.Size = New System.Drawing.Size(88, 72)
        Me.Cancel_Cmd.TabIndex = 3
        Me.Cancel_Cmd.Tag = "0581"
        Me.Cancel_Cmd.Text = "*Cancel"
        '
        'Skip_cmd
        '
        Me.Skip_cmd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Skip_cmd.Location = New System.Drawing.Point(192, 64)
        Me.Skip_cmd.Name = "Skip_cmd"
        Me.Skip_cmd.Size = New System.Drawing.Size(184, 24)
        Me.Skip_cmd.TabIndex = 2
        Me.Skip_cmd.Tag = "3018"
        Me.Skip_cmd.Text = "*Skip"
        '
        'ConfirmAll_CB
        '
        Me.ConfirmAll_CB.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ConfirmAll_CB.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ConfirmAll_CB.Location = New System.Drawing.Point(16, 16)
        Me.ConfirmAll_CB.Name = "ConfirmAll_CB"
        Me.ConfirmAll_CB.Size = New System.Drawing.Size(160, 16)
        Me.ConfirmAll_CB.TabIndex = 1
        Me.ConfirmAll_CB.Tag = "3019"
        Me.ConfirmAll_CB.Text = "*Confirm All"
        Me.ConfirmAll_CB.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Confirm_Cmd
        '
        Me.Confirm_Cmd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Confirm_Cmd.Location = New System.Drawing.Point(192, 16)
        Me.Confirm_Cmd.Name = "Confirm_Cmd"
        Me.Confirm_Cmd.Size = New System.Drawing.Size(184, 48)
        Me.Confirm_Cmd.TabIndex = 0
        Me.Confirm_Cmd.Tag = "1136"
        Me.Confirm_Cmd.Text = "*Confirm"
        '
        'Frame2a
        '
        Me.Frame2a.Controls.Add(Me.FC_lbl)
        Me.Frame2a.Controls.Add(Me.Facility_txt)
        Me.Frame2a.Controls.Add(Me.Label6)
        Me.Frame2a.Controls.Add(Me.Label5)
        Me.Frame2a.Controls.Add(Me.Label4)
        Me.Frame2a.Controls.Add(Me.RawCardID_txt)
        Me.Frame2a.Controls.Add(Me.LN_txt)
        Me.Frame2a.Controls.Add(Me.FN_txt)
        Me.Frame2a.Controls.Add(Me.Label3)
        Me.Frame2a.Controls.Add(Me.Label2)
        Me.Frame2a.Controls.Add(Me.UID_txt)
        Me.Frame2a.Controls.Add(Me.Label1)
        Me.Frame2a.Location = New System.Drawing.Point(32, 32)
        Me.Frame2a.Name = "Frame2a"
        Me.Frame2a.Size = New System.Drawing.Size(576, 224)
        Me.Frame2a.TabIndex = 5
        Me.Frame2a.TabStop = False
        Me.Frame2a.Tag = "3013"
        Me.Frame2a.Text = "*User Info"
        '
        'FC_lbl
        '
        Me.FC_lbl.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.FC_lbl.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.FC_lbl.ForeColor = System.Drawing.Color.Blue
        Me.FC_lbl.Location = New System.Drawing.Point(336, 128)
        Me.FC_lbl.Name = "FC_lbl"
        Me.FC_lbl.Size = New System.Drawing.Size(208, 24)
        Me.FC_lbl.TabIndex = 11
        Me.FC_lbl.Tag = "3016"
        Me.FC_lbl.Text = "*Facility Code"
        Me.FC_lbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Facility_txt
        '
        Me.Facility_txt.ForeColor = System.Drawing.Color.Blue
        Me.Facility_txt.Location = New System.Drawing.Point(336, 152)
        Me.Facility_txt.Name = "Facility_txt"
        Me.Facility_txt.Size = New System.Drawing.Size(208, 20)
        Me.Facility_txt.TabIndex = 10
        Me.Facility_txt.Text = ""
        '
        'Label6
        '
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label6.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(288, 24)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(248, 24)
        Me.Label6.TabIndex = 9
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label5
        '
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(40, 24)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(248, 24)
        Me.Label5.TabIndex = 8
        Me.Label5.Tag = "3014"
        Me.Label5.Text = "*Key Watcher Sysytem> "
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label4.ForeColor = System.Drawing.Color.Blue
        Me.Label4.Location = New System.Drawing.Point(336, 72)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(208, 24)
        Me.Label4.TabIndex = 7
        Me.Label4.Tag = "3015"
        Me.Label4.Text = "*Imported Card Data"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'RawCardID_txt
        '
        Me.RawCardID_txt.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RawCardID_txt.ForeColor = System.Drawing.Color.Blue
        Me.RawCardID_txt.Location = New System.Drawing.Point(336, 96)
        Me.RawCardID_txt.Name = "RawCardID_txt"
        Me.RawCardID_txt.Size = New System.Drawing.Size(208, 22)
        Me.RawCardID_txt.TabIndex = 6
        Me.RawCardID_txt.Text = ""
        '
        'LN_txt
        '
        Me.LN_txt.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LN_txt.ForeColor = System.Drawing.Color.Blue
        Me.LN_txt.Location = New System.Drawing.Point(128, 152)
        Me.LN_txt.Name = "LN_txt"
        Me.LN_txt.Size = New System.Drawing.Size(168, 22)
        Me.LN_txt.TabIndex = 5
        Me.LN_txt.Text = ""
        '
        'FN_txt
        '
        Me.FN_txt.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FN_txt.ForeColor = System.Drawing.Color.Blue
        Me.FN_txt.Location = New System.Drawing.Point(128, 112)
        Me.FN_txt.Name = "FN_txt"
        Me.FN_txt.Size = New System.Drawing.Size(168, 22)
        Me.FN_txt.TabIndex = 4
        Me.FN_txt.Text = ""
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label3.ForeColor = System.Drawing.Color.Blue
        Me.Label3.Location = New System.Drawing.Point(24, 152)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(104, 24)
        Me.Label3.TabIndex = 3
        Me.Label3.Tag = "1151"
        Me.Label3.Text = "*Last Name"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label2.ForeColor = System.Drawing.Color.Blue
        Me.Label2.Location = New System.Drawing.Point(24, 112)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(104, 24)
        Me.Label2.TabIndex = 2
        Me.Label2.Tag = "1150"
        Me.Label2.Text = "*First Name"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'UID_txt
        '
        Me.UID_txt.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UID_txt.ForeColor = System.Drawing.Color.Blue
        Me.UID_txt.Location = New System.Drawing.Point(128, 72)
        Me.UID_txt.Name = "UID_txt"
        Me.UID_txt.Size = New System.Drawing.Size(88, 22)
        Me.UID_txt.TabIndex = 1
        Me.UID_txt.Text = ""
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label1.ForeColor = System.Drawing.Color.Blue
        Me.Label1.Location = New System.Drawing.Point(24, 72)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(104, 24)
        Me.Label1.TabIndex = 0
        Me.Label1.Tag = "1021"
        Me.Label1.Text = "*User ID"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Frame1a
        '
        Me.Frame1a.Controls.Add(Me.Label10)
        Me.Frame1a.Controls.Add(Me.CardTypeCombo)
        Me.Frame1a.Controls.Add(Me.KW_Combo)
        Me.Frame1a.Controls.Add(Me.Search_cmd)
        Me.Frame1a.Controls.Add(Me.SourcePath_txt)
        Me.Frame1a.Controls.Add(Me.Label8)
        Me.Frame1a.Controls.Add(Me.Label7)
        Me.Frame1a.Location = New System.Drawing.Point(32, 24)
        Me.Frame1a.Name = "Frame1a"
        Me.Frame1a.Size = New System.Drawing.Size(576, 264)
        Me.Frame1a.TabIndex = 6
        Me.Frame1a.TabStop = False
        '
        'Label10
        '
        Me.Label10.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label10.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label10.Location = New System.Drawing.Point(352, 16)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(200, 24)
        Me.Label10.TabIndex = 8
        Me.Label10.Tag = "3011"
        Me.Label10.Text = "*Select Card Data Type"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CardTypeCombo
        '
        Me.CardTypeCombo.Location = New System.Drawing.Point(352, 48)
        Me.CardTypeCombo.Name = "CardTypeCombo"
        Me.CardTypeCombo.Size = New System.Drawing.Size(200, 21)
        Me.CardTypeCombo.TabIndex = 7
        '
        'KW_Combo
        '
        Me.KW_Combo.Location = New System.Drawing.Point(24, 48)
        Me.KW_Combo.Name = "KW_Combo"
        Me.KW_Combo.Size = New System.Drawing.Size(280, 69)
        Me.KW_Combo.TabIndex = 6
        '
        'Search_cmd
        '
        Me.Search_cmd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Search_cmd.Location = New System.Drawing.Point(24, 184)
        Me.Search_cmd.Name = "Search_cmd"
        Me.Search_cmd.Size = New System.Drawing.Size(280, 32)
        Me.Search_cmd.TabIndex = 5
        Me.Search_cmd.Tag = "3012"
        Me.Search_cmd.Text = "*Search"
        '
        'SourcePath_txt
        '
        Me.SourcePath_txt.Location = New System.Drawing.Point(24, 160)
        Me.SourcePath_txt.Name = "SourcePath_txt"
        Me.SourcePath_txt.Size = New System.Drawing.Size(280, 20)
        Me.SourcePath_txt.TabIndex = 4
        Me.SourcePath_txt.Text = ""
        '
        'Label8
        '
        Me.Label8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label8.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label8.Location = New System.Drawing.Point(24, 136)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(280, 24)
        Me.Label8.TabIndex = 3
        Me.Label8.Tag = "3010"
        Me.Label8.Text = "*Select Source Import (CSV file)"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label7
        '
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label7.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label7.Location = New System.Drawing.Point(24, 16)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(280, 24)
        Me.Label7.TabIndex = 2
        Me.Label7.Tag = "3009"
        Me.Label7.Text = "*Select Destination KW system"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'KPImportMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(642, 432)
        Me.Controls.Add(Me.Frame1a)
        Me.Controls.Add(Me.Frame2b)
        Me.Controls.Add(Me.Frame1b)
        Me.Controls.Add(Me.Frame2a)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "KPImportMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "3008"
        Me.Text = "*KeyPro Card Data Import Utility"
        Me.Frame1b.ResumeLayout(False)
        Me.Frame2b.ResumeLayout(False)
        Me.Frame2a.ResumeLayout(False)
        Me.Frame1a.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
