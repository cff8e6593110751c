Partial Class frmTrans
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
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents lvwTransactions As System.Windows.Forms.ListView
    Friend WithEvents colKWName As System.Windows.Forms.ColumnHeader
    Friend WithEvents colDate As System.Windows.Forms.ColumnHeader
    Friend WithEvents colTime As System.Windows.Forms.ColumnHeader
    Friend WithEvents colEvent As System.Windows.Forms.ColumnHeader
    Friend WithEvents colBox As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColKeyNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColKeyName As System.Windows.Forms.ColumnHeader
    Friend WithEvents colUserName As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColAlarmEvent As System.Windows.Forms.ColumnHeader
    Friend WithEvents TransTimer As System.Windows.Forms.Timer
    Friend WithEvents KWSelector_Combo As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Clear_Cmd As System.Windows.Forms.Button
    Friend WithEvents CancelSound_Cmd As System.Windows.Forms.Button
    Friend WithEvents Trans_Filter As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmTrans))
        Me.Button1 = New System.Windows.Forms.Button
        Me.lvwTransactions = New System.Windows.Forms.ListView
        Me.colKWName = New System.Windows.Forms.ColumnHeader
        Me.colDate = New System.Windows.Forms.ColumnHeader
        Me.colTime = New System.Windows.Forms.ColumnHeader
        Me.colEvent = New System.Windows.Forms.ColumnHeader
        Me.colBox = New System.Windows.Forms.ColumnHeader
        Me.ColKeyNo = New System.Windows.Forms.ColumnHeader
        Me.ColKeyName = New System.Windows.Forms.ColumnHeader
        Me.colUserName = New System.Windows.Forms.ColumnHeader
        Me.ColAlarmEvent = New System.Windows.Forms.ColumnHeader
        Me.TransTimer = New System.Windows.Forms.Timer(Me.components)
        Me.KWSelector_Combo = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Clear_Cmd = New System.Windows.Forms.Button
        Me.CancelSound_Cmd = New System.Windows.Forms.Button
        Me.Trans_Filter = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button1.Location = New System.Drawing.Point(192, 456)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(440, 48)
        Me.Button1.TabIndex = 0
        Me.Button1.Tag = "1252"
        Me.Button1.Text = "*Collect Transactions"
        '
        'lvwTransactions
        '
        Me.lvwTransactions.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lvwTransactions.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colKWName, Me.colDate, Me.colTime, Me.colEvent, Me.colBox, Me.ColKeyNo, Me.ColKeyName, Me.colUserName, Me.ColAlarmEvent})
        Me.lvwTransactions.FullRowSelect = True
        Me.lvwTransactions.GridLines = True
        Me.lvwTransactions.Location = New System.Drawing.Point(8, 48)
        Me.lvwTransactions.Name = "lvwTransactions"
        Me.lvwTransactions.Size = New System.Drawing.Size(824, 396)
        Me.lvwTransactions.TabIndex = 3
        Me.lvwTransactions.View = System.Windows.Forms.View.Details
        '
        'colKWName
        '
        Me.colKWName.Text = "Key Watcher"
        Me.colKWName.Width = 120
        '
        'colDate
        '
        Me.colDate.Text = "Date"
        Me.colDate.Width = 70
        '
        'colTime
        '
        Me.colTime.Text = "Time"
        Me.colTime.Width = 70
        '
        'colEvent
        '
        Me.colEvent.Text = "Transaction"
        Me.colEvent.Width = 200
        '
        'colBox
        '
        Me.colBox.Text = "Box"
        Me.colBox.Width = 35
        '
        'ColKeyNo
        '
        Me.ColKeyNo.Text = "Key No."
        Me.ColKeyNo.Width = 55
        '
        'ColKeyName
        '
        Me.ColKeyName.Text = "Key Name"
        Me.ColKeyName.Width = 100
        '
        'colUserName
        '
        Me.colUserName.Text = "By User"
        Me.colUserName.Width = 150
        '
        'ColAlarmEvent
        '
        Me.ColAlarmEvent.Text = ""
        Me.ColAlarmEvent.Width = 0
        '
        'TransTimer
        '
        Me.TransTimer.Interval = 15000
        '
        'KWSelector_Combo
        '
        Me.KWSelector_Combo.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.KWSelector_Combo.Location = New System.Drawing.Point(656, 476)
        Me.KWSelector_Combo.Name = "KWSelector_Combo"
        Me.KWSelector_Combo.Size = New System.Drawing.Size(168, 21)
        Me.KWSelector_Combo.TabIndex = 6
        Me.KWSelector_Combo.Text = "ComboBox1"
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(664, 452)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(160, 16)
        Me.Label2.TabIndex = 8
        Me.Label2.Tag = "1253"
        Me.Label2.Text = "*Select KeyWatcher"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Clear_Cmd
        '
        Me.Clear_Cmd.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Clear_Cmd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Clear_Cmd.Location = New System.Drawing.Point(16, 456)
        Me.Clear_Cmd.Name = "Clear_Cmd"
        Me.Clear_Cmd.Size = New System.Drawing.Size(152, 24)
        Me.Clear_Cmd.TabIndex = 9
        Me.Clear_Cmd.Tag = "2550"
        Me.Clear_Cmd.Text = "*Clear Window"
        '
        'CancelSound_Cmd
        '
        Me.CancelSound_Cmd.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.CancelSound_Cmd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CancelSound_Cmd.Location = New System.Drawing.Point(16, 480)
        Me.CancelSound_Cmd.Name = "CancelSound_Cmd"
        Me.CancelSound_Cmd.Size = New System.Drawing.Size(152, 24)
        Me.CancelSound_Cmd.TabIndex = 10
        Me.CancelSound_Cmd.Tag = "2551"
        Me.CancelSound_Cmd.Text = "*Acknowledge Alarm(s)"
        '
        'Trans_Filter
        '
        Me.Trans_Filter.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Trans_Filter.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Trans_Filter.Location = New System.Drawing.Point(8, 16)
        Me.Trans_Filter.Name = "Trans_Filter"
        Me.Trans_Filter.Size = New System.Drawing.Size(824, 24)
        Me.Trans_Filter.TabIndex = 11
        Me.Trans_Filter.Tag = "1251"
        Me.Trans_Filter.Text = "*Modify Transaction Filter"
        '
        'frmTrans
        '
        Me.AllowDrop = True
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(840, 510)
        Me.Controls.Add(Me.Trans_Filter)
        Me.Controls.Add(Me.CancelSound_Cmd)
        Me.Controls.Add(Me.Clear_Cmd)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.KWSelector_Combo)
        Me.Controls.Add(Me.lvwTransactions)
        Me.Controls.Add(Me.Button1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmTrans"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "1250"
        Me.Text = "*Transactions"
        Me.ResumeLayout(False)

    End Sub

End Class
