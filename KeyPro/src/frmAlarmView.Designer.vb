Partial Public Class frmAlarmView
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents AlmListView As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ddwnAlarmFilter As System.Windows.Forms.ComboBox
    Friend WithEvents AlmCancelID As System.Windows.Forms.ColumnHeader
    Friend WithEvents SelectCmd As System.Windows.Forms.Button
    Friend WithEvents DeSelectCmd As System.Windows.Forms.Button
    Friend WithEvents CloseCmd As System.Windows.Forms.Button
    Friend WithEvents CancelAlmCmd As System.Windows.Forms.Button
    Friend WithEvents AF_lbl As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmAlarmView))
        Me.AlmListView = New System.Windows.Forms.ListView
        Me.AlmCancelID = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader6 = New System.Windows.Forms.ColumnHeader
        Me.ddwnAlarmFilter = New System.Windows.Forms.ComboBox
        Me.SelectCmd = New System.Windows.Forms.Button
        Me.DeSelectCmd = New System.Windows.Forms.Button
        Me.CloseCmd = New System.Windows.Forms.Button
        Me.CancelAlmCmd = New System.Windows.Forms.Button
        Me.AF_lbl = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'AlmListView
        '
        Me.AlmListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.AlmCancelID, Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4, Me.ColumnHeader5, Me.ColumnHeader6})
        Me.AlmListView.FullRowSelect = True
        Me.AlmListView.GridLines = True
        Me.AlmListView.Location = New System.Drawing.Point(16, 56)
        Me.AlmListView.Name = "AlmListView"
        Me.AlmListView.Size = New System.Drawing.Size(544, 192)
        Me.AlmListView.TabIndex = 0
        Me.AlmListView.View = System.Windows.Forms.View.Details
        '
        'AlmCancelID
        '
        Me.AlmCancelID.Text = "AlmCancelID"
        Me.AlmCancelID.Width = 0
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "*Alarm"
        Me.ColumnHeader1.Width = 150
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "*Date / Time"
        Me.ColumnHeader2.Width = 150
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "*Box"
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "*Slot"
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "*Key No."
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "*User No."
        '
        'ddwnAlarmFilter
        '
        Me.ddwnAlarmFilter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ddwnAlarmFilter.Location = New System.Drawing.Point(16, 24)
        Me.ddwnAlarmFilter.Name = "ddwnAlarmFilter"
        Me.ddwnAlarmFilter.Size = New System.Drawing.Size(128, 21)
        Me.ddwnAlarmFilter.TabIndex = 1
        '
        'SelectCmd
        '
        Me.SelectCmd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SelectCmd.Location = New System.Drawing.Point(16, 264)
        Me.SelectCmd.Name = "SelectCmd"
        Me.SelectCmd.Size = New System.Drawing.Size(80, 24)
        Me.SelectCmd.TabIndex = 2
        Me.SelectCmd.Tag = "0608"
        Me.SelectCmd.Text = "*Select all"
        '
        'DeSelectCmd
        '
        Me.DeSelectCmd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.DeSelectCmd.Location = New System.Drawing.Point(16, 288)
        Me.DeSelectCmd.Name = "DeSelectCmd"
        Me.DeSelectCmd.Size = New System.Drawing.Size(80, 24)
        Me.DeSelectCmd.TabIndex = 3
        Me.DeSelectCmd.Tag = "0609"
        Me.DeSelectCmd.Text = "*De-select all"
        '
        'CloseCmd
        '
        Me.CloseCmd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CloseCmd.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CloseCmd.Location = New System.Drawing.Point(456, 264)
        Me.CloseCmd.Name = "CloseCmd"
        Me.CloseCmd.Size = New System.Drawing.Size(104, 48)
        Me.CloseCmd.TabIndex = 4
        Me.CloseCmd.Tag = "0611"
        Me.CloseCmd.Text = "*Close"
        '
        'CancelAlmCmd
        '
        Me.CancelAlmCmd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CancelAlmCmd.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CancelAlmCmd.Location = New System.Drawing.Point(112, 264)
        Me.CancelAlmCmd.Name = "CancelAlmCmd"
        Me.CancelAlmCmd.Size = New System.Drawing.Size(328, 48)
        Me.CancelAlmCmd.TabIndex = 5
        Me.CancelAlmCmd.Tag = "0610"
        Me.CancelAlmCmd.Text = "*Cancel Alarm"
        '
        'AF_lbl
        '
        Me.AF_lbl.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.AF_lbl.Location = New System.Drawing.Point(16, 8)
        Me.AF_lbl.Name = "AF_lbl"
        Me.AF_lbl.Size = New System.Drawing.Size(128, 16)
        Me.AF_lbl.TabIndex = 6
        Me.AF_lbl.Tag = "0601"
        Me.AF_lbl.Text = "*Alarm Filter"
        Me.AF_lbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmAlarmView
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(576, 322)
        Me.Controls.Add(Me.AF_lbl)
        Me.Controls.Add(Me.CancelAlmCmd)
        Me.Controls.Add(Me.CloseCmd)
        Me.Controls.Add(Me.DeSelectCmd)
        Me.Controls.Add(Me.SelectCmd)
        Me.Controls.Add(Me.ddwnAlarmFilter)
        Me.Controls.Add(Me.AlmListView)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAlarmView"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "0600"
        Me.Text = "*KeyWatcher Alarm"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
