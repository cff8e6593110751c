Partial Public Class MelvaRen
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox7 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox8 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox9 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox10 As System.Windows.Forms.PictureBox
    Friend WithEvents ImageList As System.Windows.Forms.ImageList
    Friend WithEvents Slot10KeyNo As System.Windows.Forms.TextBox
    Friend WithEvents Slot9KeyNo As System.Windows.Forms.TextBox
    Friend WithEvents Slot8KeyNo As System.Windows.Forms.TextBox
    Friend WithEvents Slot7KeyNo As System.Windows.Forms.TextBox
    Friend WithEvents Slot6KeyNo As System.Windows.Forms.TextBox
    Friend WithEvents Slot5KeyNo As System.Windows.Forms.TextBox
    Friend WithEvents Slot4KeyNo As System.Windows.Forms.TextBox
    Friend WithEvents Slot3KeyNo As System.Windows.Forms.TextBox
    Friend WithEvents Slot2KeyNo As System.Windows.Forms.TextBox
    Friend WithEvents Slot1KeyNo As System.Windows.Forms.TextBox
    Friend WithEvents Kill_Cmd1 As System.Windows.Forms.Button
    Friend WithEvents Kill_Cmd2 As System.Windows.Forms.Button
    Friend WithEvents Kill_Cmd3 As System.Windows.Forms.Button
    Friend WithEvents Kill_Cmd4 As System.Windows.Forms.Button
    Friend WithEvents Kill_Cmd5 As System.Windows.Forms.Button
    Friend WithEvents Kill_Cmd6 As System.Windows.Forms.Button
    Friend WithEvents Kill_Cmd7 As System.Windows.Forms.Button
    Friend WithEvents Kill_Cmd8 As System.Windows.Forms.Button
    Friend WithEvents Kill_Cmd9 As System.Windows.Forms.Button
    Friend WithEvents Kill_Cmd10 As System.Windows.Forms.Button
    Friend WithEvents Note_Cmd1 As System.Windows.Forms.Button
    Friend WithEvents Note_Cmd2 As System.Windows.Forms.Button
    Friend WithEvents Note_Cmd3 As System.Windows.Forms.Button
    Friend WithEvents Note_Cmd4 As System.Windows.Forms.Button
    Friend WithEvents Note_Cmd5 As System.Windows.Forms.Button
    Friend WithEvents Note_Cmd6 As System.Windows.Forms.Button
    Friend WithEvents Note_Cmd7 As System.Windows.Forms.Button
    Friend WithEvents Note_Cmd8 As System.Windows.Forms.Button
    Friend WithEvents Note_Cmd9 As System.Windows.Forms.Button
    Friend WithEvents Note_Cmd10 As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents Timer3 As System.Windows.Forms.Timer
    Friend WithEvents Timer4 As System.Windows.Forms.Timer
    Friend WithEvents Timer5 As System.Windows.Forms.Timer
    Friend WithEvents Timer6 As System.Windows.Forms.Timer
    Friend WithEvents Timer7 As System.Windows.Forms.Timer
    Friend WithEvents Timer8 As System.Windows.Forms.Timer
    Friend WithEvents Timer9 As System.Windows.Forms.Timer
    Friend WithEvents Timer10 As System.Windows.Forms.Timer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MelvaRen))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Kill_Cmd10 = New System.Windows.Forms.Button
        Me.Kill_Cmd9 = New System.Windows.Forms.Button
        Me.Kill_Cmd8 = New System.Windows.Forms.Button
        Me.Kill_Cmd7 = New System.Windows.Forms.Button
        Me.Kill_Cmd6 = New System.Windows.Forms.Button
        Me.Kill_Cmd5 = New System.Windows.Forms.Button
        Me.Kill_Cmd4 = New System.Windows.Forms.Button
        Me.Kill_Cmd3 = New System.Windows.Forms.Button
        Me.Kill_Cmd2 = New System.Windows.Forms.Button
        Me.Note_Cmd10 = New System.Windows.Forms.Button
        Me.Note_Cmd9 = New System.Windows.Forms.Button
        Me.Note_Cmd8 = New System.Windows.Forms.Button
        Me.Note_Cmd7 = New System.Windows.Forms.Button
        Me.Note_Cmd6 = New System.Windows.Forms.Button
        Me.Note_Cmd5 = New System.Windows.Forms.Button
        Me.Note_Cmd4 = New System.Windows.Forms.Button
        Me.Note_Cmd3 = New System.Windows.Forms.Button
        Me.Note_Cmd2 = New System.Windows.Forms.Button
        Me.Note_Cmd1 = New System.Windows.Forms.Button
        Me.Kill_Cmd1 = New System.Windows.Forms.Button
        Me.PictureBox10 = New System.Windows.Forms.PictureBox
        Me.PictureBox9 = New System.Windows.Forms.PictureBox
        Me.PictureBox8 = New System.Windows.Forms.PictureBox
        Me.PictureBox7 = New System.Windows.Forms.PictureBox
        Me.PictureBox6 = New System.Windows.Forms.PictureBox
        Me.PictureBox5 = New System.Windows.Forms.PictureBox
        Me.PictureBox4 = New System.Windows.Forms.PictureBox
        Me.PictureBox3 = New System.Windows.Forms.PictureBox
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.Slot10KeyNo = New System.Windows.Forms.TextBox
        Me.Slot9KeyNo = New System.Windows.Forms.TextBox
        Me.Slot8KeyNo = New System.Windows.Forms.TextBox
        Me.Slot7KeyNo = New System.Windows.Forms.TextBox
        Me.Slot6KeyNo = New System.Windows.Forms.TextBox
        Me.Slot5KeyNo = New System.Windows.Forms.TextBox
        Me.Slot4KeyNo = New System.Windows.Forms.TextBox
        Me.Slot3KeyNo = New System.Windows.Forms.TextBox
        Me.Slot2KeyNo = New System.Windows.Forms.TextBox
        Me.Slot1KeyNo = New System.Windows.Forms.TextBox
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.ImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer3 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer4 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer5 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer6 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer7 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer8 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer9 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer10 = New System.Windows.Forms.Timer(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Kill_Cmd10)
        Me.GroupBox1.Controls.Add(Me.Kill_Cmd9)
        Me.GroupBox1.Controls.Add(Me.Kill_Cmd8)
        Me.GroupBox1.Controls.Add(Me.Kill_Cmd7)
        Me.GroupBox1.Controls.Add(Me.Kill_Cmd6)
        Me.GroupBox1.Controls.Add(Me.Kill_Cmd5)
        Me.GroupBox1.Controls.Add(Me.Kill_Cmd4)
        Me.GroupBox1.Controls.Add(Me.Kill_Cmd3)
        Me.GroupBox1.Controls.Add(Me.Kill_Cmd2)
        Me.GroupBox1.Controls.Add(Me.Note_Cmd10)
        Me.GroupBox1.Controls.Add(Me.Note_Cmd9)
        Me.GroupBox1.Controls.Add(Me.Note_Cmd8)
        Me.GroupBox1.Controls.Add(Me.Note_Cmd7)
        Me.GroupBox1.Controls.Add(Me.Note_Cmd6)
        Me.GroupBox1.Controls.Add(Me.Note_Cmd5)
        Me.GroupBox1.Controls.Add(Me.Note_Cmd4)
        Me.GroupBox1.Controls.Add(Me.Note_Cmd3)
        Me.GroupBox1.Controls.Add(Me.Note_Cmd2)
        Me.GroupBox1.Controls.Add(Me.Note_Cmd1)
        Me.GroupBox1.Controls.Add(Me.Kill_Cmd1)
        Me.GroupBox1.Controls.Add(Me.PictureBox10)
        Me.GroupBox1.Controls.Add(Me.PictureBox9)
        Me.GroupBox1.Controls.Add(Me.PictureBox8)
        Me.GroupBox1.Controls.Add(Me.PictureBox7)
        Me.GroupBox1.Controls.Add(Me.PictureBox6)
        Me.GroupBox1.Controls.Add(Me.PictureBox5)
        Me.GroupBox1.Controls.Add(Me.PictureBox4)
        Me.GroupBox1.Controls.Add(Me.PictureBox3)
        Me.GroupBox1.Controls.Add(Me.PictureBox2)
        Me.GroupBox1.Controls.Add(Me.Slot10KeyNo)
        Me.GroupBox1.Controls.Add(Me.Slot9KeyNo)
        Me.GroupBox1.Controls.Add(Me.Slot8KeyNo)
        Me.GroupBox1.Controls.Add(Me.Slot7KeyNo)
        Me.GroupBox1.Controls.Add(Me.Slot6KeyNo)
        Me.GroupBox1.Controls.Add(Me.Slot5KeyNo)
        Me.GroupBox1.Controls.Add(Me.Slot4KeyNo)
        Me.GroupBox1.Controls.Add(Me.Slot3KeyNo)
        Me.GroupBox1.Controls.Add(Me.Slot2KeyNo)
        Me.GroupBox1.Controls.Add(Me.Slot1KeyNo)
        Me.GroupBox1.Controls.Add(Me.PictureBox1)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(576, 128)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'Kill_Cmd10
        '
        Me.Kill_Cmd10.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Kill_Cmd10.Image = CType(resources.GetObject("Kill_Cmd10.Image"), System.Drawing.Image)
        Me.Kill_Cmd10.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Kill_Cmd10.Location = New System.Drawing.Point(552, 104)
        Me.Kill_Cmd10.Name = "Kill_Cmd10"
        Me.Kill_Cmd10.Size = New System.Drawing.Size(16, 16)
        Me.Kill_Cmd10.TabIndex = 84
        Me.Kill_Cmd10.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Kill_Cmd9
        '
        Me.Kill_Cmd9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Kill_Cmd9.Image = CType(resources.GetObject("Kill_Cmd9.Image"), System.Drawing.Image)
        Me.Kill_Cmd9.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Kill_Cmd9.Location = New System.Drawing.Point(496, 104)
        Me.Kill_Cmd9.Name = "Kill_Cmd9"
        Me.Kill_Cmd9.Size = New System.Drawing.Size(16, 16)
        Me.Kill_Cmd9.TabIndex = 83
        Me.Kill_Cmd9.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Kill_Cmd8
        '
        Me.Kill_Cmd8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Kill_Cmd8.Image = CType(resources.GetObject("Kill_Cmd8.Image"), System.Drawing.Image)
        Me.Kill_Cmd8.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Kill_Cmd8.Location = New System.Drawing.Point(440, 104)
        Me.Kill_Cmd8.Name = "Kill_Cmd8"
        Me.Kill_Cmd8.Size = New System.Drawing.Size(16, 16)
        Me.Kill_Cmd8.TabIndex = 82
        Me.Kill_Cmd8.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Kill_Cmd7
        '
        Me.Kill_Cmd7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Kill_Cmd7.Image = CType(resources.GetObject("Kill_Cmd7.Image"), System.Drawing.Image)
        Me.Kill_Cmd7.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Kill_Cmd7.Location = New System.Drawing.Point(384, 104)
        Me.Kill_Cmd7.Name = "Kill_Cmd7"
        Me.Kill_Cmd7.Size = New System.Drawing.Size(16, 16)
        Me.Kill_Cmd7.TabIndex = 81
        Me.Kill_Cmd7.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Kill_Cmd6
        '
        Me.Kill_Cmd6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Kill_Cmd6.Image = CType(resources.GetObject("Kill_Cmd6.Image"), System.Drawing.Image)
        Me.Kill_Cmd6.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Kill_Cmd6.Location = New System.Drawing.Point(328, 104)
        Me.Kill_Cmd6.Name = "Kill_Cmd6"
        Me.Kill_Cmd6.Size = New System.Drawing.Size(16, 16)
        Me.Kill_Cmd6.TabIndex = 80
        Me.Kill_Cmd6.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Kill_Cmd5
        '
        Me.Kill_Cmd5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Kill_Cmd5.Image = CType(resources.GetObject("Kill_Cmd5.Image"), System.Drawing.Image)
        Me.Kill_Cmd5.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Kill_Cmd5.Location = New System.Drawing.Point(272, 104)
        Me.Kill_Cmd5.Name = "Kill_Cmd5"
        Me.Kill_Cmd5.Size = New System.Drawing.Size(16, 16)
        Me.Kill_Cmd5.TabIndex = 79
        Me.Kill_Cmd5.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Kill_Cmd4
        '
        Me.Kill_Cmd4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Kill_Cmd4.Image = CType(resources.GetObject("Kill_Cmd4.Image"), System.Drawing.Image)
        Me.Kill_Cmd4.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Kill_Cmd4.Location = New System.Drawing.Point(216, 104)
        Me.Kill_Cmd4.Name = "Kill_Cmd4"
        Me.Kill_Cmd4.Size = New System.Drawing.Size(16, 16)
        Me.Kill_Cmd4.TabIndex = 78
        Me.Kill_Cmd4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Kill_Cmd3
        '
        Me.Kill_Cmd3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Kill_Cmd3.Image = CType(resources.GetObject("Kill_Cmd3.Image"), System.Drawing.Image)
        Me.Kill_Cmd3.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Kill_Cmd3.Location = New System.Drawing.Point(160, 104)
        Me.Kill_Cmd3.Name = "Kill_Cmd3"
        Me.Kill_Cmd3.Size = New System.Drawing.Size(16, 16)
        Me.Kill_Cmd3.TabIndex = 77
        Me.Kill_Cmd3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Kill_Cmd2
        '
        Me.Kill_Cmd2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Kill_Cmd2.Image = CType(resources.GetObject("Kill_Cmd2.Image"), System.Drawing.Image)
        Me.Kill_Cmd2.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Kill_Cmd2.Location = New System.Drawing.Point(104, 104)
        Me.Kill_Cmd2.Name = "Kill_Cmd2"
        Me.Kill_Cmd2.Size = New System.Drawing.Size(16, 16)
        Me.Kill_Cmd2.TabIndex = 76
        Me.Kill_Cmd2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Note_Cmd10
        '
        Me.Note_Cmd10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Note_Cmd10.Image = CType(resources.GetObject("Note_Cmd10.Image"), System.Drawing.Image)
        Me.Note_Cmd10.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Note_Cmd10.Location = New System.Drawing.Point(512, 104)
        Me.Note_Cmd10.Name = "Note_Cmd10"
        Me.Note_Cmd10.Size = New System.Drawing.Size(16, 16)
        Me.Note_Cmd10.TabIndex = 74
        Me.Note_Cmd10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Note_Cmd9
        '
        Me.Note_Cmd9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Note_Cmd9.Image = CType(resources.GetObject("Note_Cmd9.Image"), System.Drawing.Image)
        Me.Note_Cmd9.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Note_Cmd9.Location = New System.Drawing.Point(456, 104)
        Me.Note_Cmd9.Name = "Note_Cmd9"
        Me.Note_Cmd9.Size = New System.Drawing.Size(16, 16)
        Me.Note_Cmd9.TabIndex = 72
        Me.Note_Cmd9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Note_Cmd8
        '
        Me.Note_Cmd8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Note_Cmd8.Image = CType(resources.GetObject("Note_Cmd8.Image"), System.Drawing.Image)
        Me.Note_Cmd8.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Note_Cmd8.Location = New System.Drawing.Point(400, 104)
        Me.Note_Cmd8.Name = "Note_Cmd8"
        Me.Note_Cmd8.Size = New System.Drawing.Size(16, 16)
        Me.Note_Cmd8.TabIndex = 70
        Me.Note_Cmd8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Note_Cmd7
        '
        Me.Note_Cmd7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Note_Cmd7.Image = CType(resources.GetObject("Note_Cmd7.Image"), System.Drawing.Image)
        Me.Note_Cmd7.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Note_Cmd7.Location = New System.Drawing.Point(344, 104)
        Me.Note_Cmd7.Name = "Note_Cmd7"
        Me.Note_Cmd7.Size = New System.Drawing.Size(16, 16)
        Me.Note_Cmd7.TabIndex = 68
        Me.Note_Cmd7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Note_Cmd6
        '
        Me.Note_Cmd6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Note_Cmd6.Image = CType(resources.GetObject("Note_Cmd6.Image"), System.Drawing.Image)
        Me.Note_Cmd6.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Note_Cmd6.Location = New System.Drawing.Point(288, 104)
        Me.Note_Cmd6.Name = "Note_Cmd6"
        Me.Note_Cmd6.Size = New System.Drawing.Size(16, 16)
        Me.Note_Cmd6.TabIndex = 66
        Me.Note_Cmd6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Note_Cmd5
        '
        Me.Note_Cmd5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Note_Cmd5.Image = CType(resources.GetObject("Note_Cmd5.Image"), System.Drawing.Image)
        Me.Note_Cmd5.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Note_Cmd5.Location = New System.Drawing.Point(232, 104)
        Me.Note_Cmd5.Name = "Note_Cmd5"
        Me.Note_Cmd5.Size = New System.Drawing.Size(16, 16)
        Me.Note_Cmd5.TabIndex = 64
        Me.Note_Cmd5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Note_Cmd4
        '
        Me.Note_Cmd4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Note_Cmd4.Image = CType(resources.GetObject("Note_Cmd4.Image"), System.Drawing.Image)
        Me.Note_Cmd4.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Note_Cmd4.Location = New System.Drawing.Point(176, 104)
        Me.Note_Cmd4.Name = "Note_Cmd4"
        Me.Note_Cmd4.Size = New System.Drawing.Size(16, 16)
        Me.Note_Cmd4.TabIndex = 62
        Me.Note_Cmd4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Note_Cmd3
        '
        Me.Note_Cmd3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Note_Cmd3.Image = CType(resources.GetObject("Note_Cmd3.Image"), System.Drawing.Image)
        Me.Note_Cmd3.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Note_Cmd3.Location = New System.Drawing.Point(120, 104)
        Me.Note_Cmd3.Name = "Note_Cmd3"
        Me.Note_Cmd3.Size = New System.Drawing.Size(16, 16)
        Me.Note_Cmd3.TabIndex = 60
        Me.Note_Cmd3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Note_Cmd2
        '
        Me.Note_Cmd2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Note_Cmd2.Image = CType(resources.GetObject("Note_Cmd2.Image"), System.Drawing.Image)
        Me.Note_Cmd2.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Note_Cmd2.Location = New System.Drawing.Point(64, 104)
        Me.Note_Cmd2.Name = "Note_Cmd2"
        Me.Note_Cmd2.Size = New System.Drawing.Size(16, 16)
        Me.Note_Cmd2.TabIndex = 58
        Me.Note_Cmd2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Note_Cmd1
        '
        Me.Note_Cmd1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Note_Cmd1.Image = CType(resources.GetObject("Note_Cmd1.Image"), System.Drawing.Image)
        Me.Note_Cmd1.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Note_Cmd1.Location = New System.Drawing.Point(8, 104)
        Me.Note_Cmd1.Name = "Note_Cmd1"
        Me.Note_Cmd1.Size = New System.Drawing.Size(16, 16)
        Me.Note_Cmd1.TabIndex = 41
        Me.Note_Cmd1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Kill_Cmd1
        '
        Me.Kill_Cmd1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Kill_Cmd1.Image = CType(resources.GetObject("Kill_Cmd1.Image"), System.Drawing.Image)
        Me.Kill_Cmd1.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Kill_Cmd1.Location = New System.Drawing.Point(48, 104)
        Me.Kill_Cmd1.Name = "Kill_Cmd1"
        Me.Kill_Cmd1.Size = New System.Drawing.Size(16, 16)
        Me.Kill_Cmd1.TabIndex = 31
        Me.Kill_Cmd1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'PictureBox10
        '
        Me.PictureBox10.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictureBox10.Location = New System.Drawing.Point(512, 40)
        Me.PictureBox10.Name = "PictureBox10"
        Me.PictureBox10.Size = New System.Drawing.Size(56, 64)
        Me.PictureBox10.TabIndex = 30
        Me.PictureBox10.TabStop = False
        '
        'PictureBox9
        '
        Me.PictureBox9.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictureBox9.Location = New System.Drawing.Point(456, 40)
        Me.PictureBox9.Name = "PictureBox9"
        Me.PictureBox9.Size = New System.Drawing.Size(56, 64)
        Me.PictureBox9.TabIndex = 19
        Me.PictureBox9.TabStop = False
        '
        'PictureBox8
        '
        Me.PictureBox8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictureBox8.Location = New System.Drawing.Point(400, 40)
        Me.PictureBox8.Name = "PictureBox8"
        Me.PictureBox8.Size = New System.Drawing.Size(56, 64)
        Me.PictureBox8.TabIndex = 18
        Me.PictureBox8.TabStop = False
        '
        'PictureBox7
        '
        Me.PictureBox7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictureBox7.Location = New System.Drawing.Point(344, 40)
        Me.PictureBox7.Name = "PictureBox7"
        Me.PictureBox7.Size = New System.Drawing.Size(56, 64)
        Me.PictureBox7.TabIndex = 17
        Me.PictureBox7.TabStop = False
        '
        'PictureBox6
        '
        Me.PictureBox6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictureBox6.Location = New System.Drawing.Point(288, 40)
        Me.PictureBox6.Name = "PictureBox6"
        Me.PictureBox6.Size = New System.Drawing.Size(56, 64)
        Me.PictureBox6.TabIndex = 16
        Me.PictureBox6.TabStop = False
        '
        'PictureBox5
        '
        Me.PictureBox5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictureBox5.Location = New System.Drawing.Point(232, 40)
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.Size = New System.Drawing.Size(56, 64)
        Me.PictureBox5.TabIndex = 15
        Me.PictureBox5.TabStop = False
        '
        'PictureBox4
        '
        Me.PictureBox4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictureBox4.Location = New System.Drawing.Point(176, 40)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(56, 64)
        Me.PictureBox4.TabIndex = 14
        Me.PictureBox4.TabStop = False
        '
        'PictureBox3
        '
        Me.PictureBox3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictureBox3.Location = New System.Drawing.Point(120, 40)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(56, 64)
        Me.PictureBox3.TabIndex = 13
        Me.PictureBox3.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictureBox2.Location = New System.Drawing.Point(64, 40)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(56, 64)
        Me.PictureBox2.TabIndex = 12
        Me.PictureBox2.TabStop = False
        '
        'Slot10KeyNo
        '
        Me.Slot10KeyNo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Slot10KeyNo.Location = New System.Drawing.Point(512, 16)
        Me.Slot10KeyNo.Name = "Slot10KeyNo"
        Me.Slot10KeyNo.Size = New System.Drawing.Size(56, 20)
        Me.Slot10KeyNo.TabIndex = 11
        Me.Slot10KeyNo.Text = ""
        Me.Slot10KeyNo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Slot9KeyNo
        '
        Me.Slot9KeyNo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Slot9KeyNo.Location = New System.Drawing.Point(456, 16)
        Me.Slot9KeyNo.Name = "Slot9KeyNo"
        Me.Slot9KeyNo.Size = New System.Drawing.Size(56, 20)
        Me.Slot9KeyNo.TabIndex = 10
        Me.Slot9KeyNo.Text = ""
        Me.Slot9KeyNo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Slot8KeyNo
        '
        Me.Slot8KeyNo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Slot8KeyNo.Location = New System.Drawing.Point(400, 16)
        Me.Slot8KeyNo.Name = "Slot8KeyNo"
        Me.Slot8KeyNo.Size = New System.Drawing.Size(56, 20)
        Me.Slot8KeyNo.TabIndex = 9
        Me.Slot8KeyNo.Text = ""
        Me.Slot8KeyNo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Slot7KeyNo
        '
        Me.Slot7KeyNo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Slot7KeyNo.Location = New System.Drawing.Point(344, 16)
        Me.Slot7KeyNo.Name = "Slot7KeyNo"
        Me.Slot7KeyNo.Size = New System.Drawing.Size(56, 20)
        Me.Slot7KeyNo.TabIndex = 8
        Me.Slot7KeyNo.Text = ""
        Me.Slot7KeyNo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Slot6KeyNo
        '
        Me.Slot6KeyNo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Slot6KeyNo.Location = New System.Drawing.Point(288, 16)
        Me.Slot6KeyNo.Name = "Slot6KeyNo"
        Me.Slot6KeyNo.Size = New System.Drawing.Size(56, 20)
        Me.Slot6KeyNo.TabIndex = 7
        Me.Slot6KeyNo.Text = ""
        Me.Slot6KeyNo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Slot5KeyNo
        '
        Me.Slot5KeyNo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Slot5KeyNo.Location = New System.Drawing.Point(232, 16)
        Me.Slot5KeyNo.Name = "Slot5KeyNo"
        Me.Slot5KeyNo.Size = New System.Drawing.Size(56, 20)
        Me.Slot5KeyNo.TabIndex = 6
        Me.Slot5KeyNo.Text = ""
        Me.Slot5KeyNo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Slot4KeyNo
        '
        Me.Slot4KeyNo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Slot4KeyNo.Location = New System.Drawing.Point(176, 16)
        Me.Slot4KeyNo.Name = "Slot4KeyNo"
        Me.Slot4KeyNo.Size = New System.Drawing.Size(56, 20)
        Me.Slot4KeyNo.TabIndex = 5
        Me.Slot4KeyNo.Text = ""
        Me.Slot4KeyNo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Slot3KeyNo
        '
        Me.Slot3KeyNo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Slot3KeyNo.Location = New System.Drawing.Point(120, 16)
        Me.Slot3KeyNo.Name = "Slot3KeyNo"
        Me.Slot3KeyNo.Size = New System.Drawing.Size(56, 20)
        Me.Slot3KeyNo.TabIndex = 4
        Me.Slot3KeyNo.Text = ""
        Me.Slot3KeyNo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Slot2KeyNo
        '
        Me.Slot2KeyNo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Slot2KeyNo.Location = New System.Drawing.Point(64, 16)
        Me.Slot2KeyNo.Name = "Slot2KeyNo"
        Me.Slot2KeyNo.Size = New System.Drawing.Size(56, 20)
        Me.Slot2KeyNo.TabIndex = 3
        Me.Slot2KeyNo.Text = ""
        Me.Slot2KeyNo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Slot1KeyNo
        '
        Me.Slot1KeyNo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Slot1KeyNo.Location = New System.Drawing.Point(8, 16)
        Me.Slot1KeyNo.Name = "Slot1KeyNo"
        Me.Slot1KeyNo.Size = New System.Drawing.Size(56, 20)
        Me.Slot1KeyNo.TabIndex = 2
        Me.Slot1KeyNo.Text = ""
        Me.Slot1KeyNo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'PictureBox1
        '
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictureBox1.Location = New System.Drawing.Point(8, 40)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(56, 64)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'ImageList
        '
        Me.ImageList.ImageSize = New System.Drawing.Size(48, 48)
        Me.ImageList.ImageStream = CType(resources.GetObject("ImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'MelvaRen
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "MelvaRen"
        Me.Size = New System.Drawing.Size(584, 160)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
