<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRelLocation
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

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents OK_Cmd As System.Windows.Forms.Button
    Friend WithEvents Cancel_Cmd As System.Windows.Forms.Button
    Friend WithEvents Slot_txt As System.Windows.Forms.TextBox
    Friend WithEvents MaxVboxCmbo As System.Windows.Forms.ComboBox
    'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmRelLocation))
        Me.MaxVboxCmbo = New System.Windows.Forms.ComboBox
        Me.Slot_txt = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.OK_Cmd = New System.Windows.Forms.Button
        Me.Cancel_Cmd = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'MaxVboxCmbo
        '
        Me.MaxVboxCmbo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaxVboxCmbo.Location = New System.Drawing.Point(224, 24)
        Me.MaxVboxCmbo.Name = "MaxVboxCmbo"
        Me.MaxVboxCmbo.Size = New System.Drawing.Size(128, 24)
        Me.MaxVboxCmbo.TabIndex = 0
        '
        'Slot_txt
        '
        Me.Slot_txt.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Slot_txt.Location = New System.Drawing.Point(224, 48)
        Me.Slot_txt.MaxLength = 3
        Me.Slot_txt.Name = "Slot_txt"
        Me.Slot_txt.Size = New System.Drawing.Size(128, 22)
        Me.Slot_txt.TabIndex = 1
        Me.Slot_txt.Text = ""
        Me.Slot_txt.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(24, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(200, 24)
        Me.Label1.TabIndex = 2
        Me.Label1.Tag = "2556"
        Me.Label1.Text = "*Select Box"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(24, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(200, 24)
        Me.Label2.TabIndex = 3
        Me.Label2.Tag = "2557"
        Me.Label2.Text = "*Select Slot"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'OK_Cmd
        '
        Me.OK_Cmd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.OK_Cmd.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OK_Cmd.Location = New System.Drawing.Point(24, 96)
        Me.OK_Cmd.Name = "OK_Cmd"
        Me.OK_Cmd.Size = New System.Drawing.Size(136, 48)
        Me.OK_Cmd.TabIndex = 4
        Me.OK_Cmd.Tag = "0822"
        Me.OK_Cmd.Text = "*OK"
        '
        'Cancel_Cmd
        '
        Me.Cancel_Cmd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cancel_Cmd.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cancel_Cmd.Location = New System.Drawing.Point(200, 96)
        Me.Cancel_Cmd.Name = "Cancel_Cmd"
        Me.Cancel_Cmd.Size = New System.Drawing.Size(136, 48)
        Me.Cancel_Cmd.TabIndex = 5
        Me.Cancel_Cmd.Tag = "0823"
        Me.Cancel_Cmd.Text = "*Cancel"
        '
        'frmRelLocation
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(368, 158)
        Me.Controls.Add(Me.Cancel_Cmd)
        Me.Controls.Add(Me.OK_Cmd)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Slot_txt)
        Me.Controls.Add(Me.MaxVboxCmbo)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRelLocation"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "2555"
        Me.Text = "*Release Location"
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
