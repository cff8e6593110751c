<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMultipleKWSelector
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub

    Friend WithEvents OK_Cmd As System.Windows.Forms.Button
    Friend WithEvents lvwDatabaseName As System.Windows.Forms.ListView
    Friend WithEvents ColDatabaseName As System.Windows.Forms.ColumnHeader
    Friend WithEvents Cancel_Cmd As System.Windows.Forms.Button
    'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMultipleKWSelector))
        Me.OK_Cmd = New System.Windows.Forms.Button
        Me.Cancel_Cmd = New System.Windows.Forms.Button
        Me.lvwDatabaseName = New System.Windows.Forms.ListView
        Me.ColDatabaseName = New System.Windows.Forms.ColumnHeader
        Me.SuspendLayout()
        '
        'OK_Cmd
        '
        Me.OK_Cmd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OK_Cmd.Location = New System.Drawing.Point(16, 216)
        Me.OK_Cmd.Name = "OK_Cmd"
        Me.OK_Cmd.Size = New System.Drawing.Size(216, 40)
        Me.OK_Cmd.TabIndex = 0
        Me.OK_Cmd.Tag = "0802"
        Me.OK_Cmd.Text = "*OK"
        '
        'Cancel_Cmd
        '
        Me.Cancel_Cmd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cancel_Cmd.Location = New System.Drawing.Point(256, 216)
        Me.Cancel_Cmd.Name = "Cancel_Cmd"
        Me.Cancel_Cmd.Size = New System.Drawing.Size(104, 40)
        Me.Cancel_Cmd.TabIndex = 1
        Me.Cancel_Cmd.Tag = "0803"
        Me.Cancel_Cmd.Text = "*Cancel"
        '
        'lvwDatabaseName
        '
        Me.lvwDatabaseName.CheckBoxes = True
        Me.lvwDatabaseName.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColDatabaseName})
        Me.lvwDatabaseName.FullRowSelect = True
        Me.lvwDatabaseName.GridLines = True
        Me.lvwDatabaseName.Location = New System.Drawing.Point(16, 16)
        Me.lvwDatabaseName.Name = "lvwDatabaseName"
        Me.lvwDatabaseName.Size = New System.Drawing.Size(336, 184)
        Me.lvwDatabaseName.TabIndex = 2
        Me.lvwDatabaseName.View = System.Windows.Forms.View.Details
        '
        'ColDatabaseName
        '
        Me.ColDatabaseName.Text = "Available Database Name(s)"
        Me.ColDatabaseName.Width = 330
        '
        'frmMultipleKWSelector
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(368, 262)
        Me.Controls.Add(Me.lvwDatabaseName)
        Me.Controls.Add(Me.Cancel_Cmd)
        Me.Controls.Add(Me.OK_Cmd)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMultipleKWSelector"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Tag = "0800"
        Me.Text = "*Multiple KW User Edit"
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
