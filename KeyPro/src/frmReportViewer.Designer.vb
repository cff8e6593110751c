Partial Class frmReportViewer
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

    Friend WithEvents rtfReport As System.Windows.Forms.RichTextBox
    Friend WithEvents PrintDialog As System.Windows.Forms.PrintDialog
    Friend WithEvents RptViewerToolBar As System.Windows.Forms.ToolBar
    Friend WithEvents ToolBarBtnSave As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarBtnEmail As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarBtnPrint As System.Windows.Forms.ToolBarButton
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents RptImageList As System.Windows.Forms.ImageList
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents CmdCancel As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmReportViewer))
        Me.rtfReport = New System.Windows.Forms.RichTextBox()
        Me.PrintDialog = New System.Windows.Forms.PrintDialog()
        Me.RptViewerToolBar = New System.Windows.Forms.ToolBar()
        Me.ToolBarBtnSave = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarBtnEmail = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarBtnPrint = New System.Windows.Forms.ToolBarButton()
        Me.RptImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.PrintPreviewDialog1 = New System.Windows.Forms.PrintPreviewDialog()
        Me.CmdCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'rtfReport
        '
        Me.rtfReport.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.rtfReport.AutoSize = True
        Me.rtfReport.Location = New System.Drawing.Point(8, 32)
        Me.rtfReport.Name = "rtfReport"
        Me.rtfReport.ReadOnly = True
        Me.rtfReport.Size = New System.Drawing.Size(728, 408)
        Me.rtfReport.TabIndex = 6
        Me.rtfReport.Text = ""
        '
        'RptViewerToolBar
        '
        Me.RptViewerToolBar.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.ToolBarBtnSave, Me.ToolBarBtnEmail, Me.ToolBarBtnPrint})
        Me.RptViewerToolBar.DropDownArrows = True
        Me.RptViewerToolBar.ImageList = Me.RptImageList
        Me.RptViewerToolBar.Location = New System.Drawing.Point(0, 0)
        Me.RptViewerToolBar.Name = "RptViewerToolBar"
        Me.RptViewerToolBar.ShowToolTips = True
        Me.RptViewerToolBar.Size = New System.Drawing.Size(744, 32)
        Me.RptViewerToolBar.TabIndex = 7
        '
        'ToolBarBtnSave
        '
        Me.ToolBarBtnSave.ImageIndex = 0
        Me.ToolBarBtnSave.ToolTipText = "Save to File"
        '
        'ToolBarBtnEmail
        '
        Me.ToolBarBtnEmail.ImageIndex = 2
        Me.ToolBarBtnEmail.ToolTipText = "Email"
        '
        'ToolBarBtnPrint
        '
        Me.ToolBarBtnPrint.ImageIndex = 1
        Me.ToolBarBtnPrint.ToolTipText = "Print"
        '
        'RptImageList
        '
        Me.RptImageList.ImageSize = New System.Drawing.Size(20, 20)
        Me.RptImageList.ImageStream = CType(resources.GetObject("RptImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.RptImageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'PrintPreviewDialog1
        '
        Me.PrintPreviewDialog1.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.ClientSize = New System.Drawing.Size(400, 300)
        Me.PrintPreviewDialog1.Enabled = True
        Me.PrintPreviewDialog1.Icon = CType(resources.GetObject("PrintPreviewDialog1.Icon"), System.Drawing.Icon)
        Me.PrintPreviewDialog1.Location = New System.Drawing.Point(110, 110)
        Me.PrintPreviewDialog1.MinimumSize = New System.Drawing.Size(375, 250)
        Me.PrintPreviewDialog1.Name = "PrintPreviewDialog1"
        Me.PrintPreviewDialog1.TransparencyKey = System.Drawing.Color.Empty
        Me.PrintPreviewDialog1.Visible = False
        '
        'CmdCancel
        '
        Me.CmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CmdCancel.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.CmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdCancel.Location = New System.Drawing.Point(576, 448)
        Me.CmdCancel.Name = "CmdCancel"
        Me.CmdCancel.Size = New System.Drawing.Size(160, 24)
        Me.CmdCancel.TabIndex = 8
        Me.CmdCancel.Tag = "0803"
        Me.CmdCancel.Text = "*Cancel"
        '
        'frmReportViewer
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(744, 477)
        Me.Controls.Add(Me.CmdCancel)
        Me.Controls.Add(Me.RptViewerToolBar)
        Me.Controls.Add(Me.rtfReport)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmReportViewer"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "2078"
        Me.Text = "*Report"
        Me.ResumeLayout(False)

    End Sub

End Class
