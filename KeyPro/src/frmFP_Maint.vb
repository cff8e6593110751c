''' <summary>
''' A Windows form for maintaining one user's fingerprint templates: it shows the user's ID and
''' name, the template count and limit, and the stored template list, and lets the operator pick one
''' of ten finger digits. Init must run first, because it stores the database manager that the
''' list-selection handler calls to find which digit a template belongs to. The ten radio handlers
''' record the chosen digit in mFingerDigit and update the two hand pictures. The Add and Delete
''' buttons only raise AddTemplate or DeleteTemplate, and the form does not change its own list
''' afterwards, so the host has to reload it with InitUserTemplateList and SetTemplateUsage.
''' </summary>
Public Class frmFP_Maint
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the last checked digit from 0 to 9. Only the radio handlers set it, and
    ''' ClearAllDigitRads does not reset it, so it can hold an old value while no radio is checked.
    ''' </summary>
    Dim mFingerDigit As Int32
    ''' <summary>
    ''' Key stored by Init and passed to both events and to the database digit lookup.
    ''' </summary>
    Dim mUID_KWSN As Int64
    ''' <summary>
    ''' Set only by Init. TemplateList_SelectedIndexChanged calls through it, so Init must run
    ''' before a populated list can be selected.
    ''' </summary>
    Dim mDBMgrPtr As KW_DB_Mgr
    Public Event DeleteTemplate(ByVal KP_UID As Integer, ByVal TemplateIndex As Integer)
    Public Event AddTemplate(ByVal KP_UID As Int64, ByVal Digit_ID As Integer)

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Digits 0 to 4 are shown in the left picture box and digits 5 to 9 in the right one, while
    ''' the other box gets a fixed image. For example, 7 puts Images(11) on the left and Images(7)
    ''' on the right, then unchecks radios 0 to 4. Values outside 0 to 9 change nothing. Unchecking
    ''' the other hand's radios does not loop back here, because each handler acts only when its
    ''' radio becomes checked.
    ''' </summary>
    Private Sub SetGUI_HandData(ByVal finger As Integer)
        Dim ind As Integer
        Select Case finger
            Case 0 To 4
                RightHandPicBox.Image = FP_ImageList.Images(10)
                LeftHandPicBox.Image = FP_ImageList.Images(finger)
                Finger_rad_5.Checked = False
                Finger_rad_6.Checked = False
                Finger_rad_7.Checked = False
                Finger_rad_8.Checked = False
                Finger_rad_9.Checked = False
            Case 5 To 9
                LeftHandPicBox.Image = FP_ImageList.Images(11)
                RightHandPicBox.Image = FP_ImageList.Images(finger)
                Finger_rad_0.Checked = False
                Finger_rad_1.Checked = False
                Finger_rad_2.Checked = False
                Finger_rad_3.Checked = False
                Finger_rad_4.Checked = False
        End Select
    End Sub

    ''' <summary>
    ''' Fills the user labels and stores the key and manager that the later handlers need.
    ''' </summary>
    Public Sub Init(ByVal User As DB_User_Record, ByVal KP_UIDSN As Int64, ByVal DBMgrPtr As KW_DB_Mgr)
        mDBMgrPtr = DBMgrPtr
        Me.UID_lbl.Text = User.mUserID
        Me.User_FN_lbl.Text = User.mUserFName
        Me.User_LN_lbl.Text = User.mUserLName
        mUID_KWSN = KP_UIDSN
    End Sub

    ''' <summary>
    ''' Only updates the display: Total goes to TemplateN_lbl and Max goes to Tot_TemplateLbl.
    ''' </summary>
    Public Sub SetTemplateUsage(ByVal Total As Int32, ByVal Max As Int32)
        Me.TemplateN_lbl.Text = Total.ToString
        Me.Tot_TemplateLbl.Text = Max.ToString
    End Sub

    ''' <summary>
    ''' A VB Collection is 1-based, so the loop runs from 1 to Count, and an empty collection leaves
    ''' the list empty. The delete and selection handlers cast each item to CFP_Mgr.BioTemplateInfo,
    ''' so the collection must hold that type.
    ''' </summary>
    Public Sub InitUserTemplateList(ByVal TemplateCol As Collection)
        Dim i As Int32
        Me.TemplateList.Items.Clear()
        For i = 1 To TemplateCol.Count
            TemplateList.Items.Add(TemplateCol.Item(i))
        Next
    End Sub

    ''' <summary>
    ''' CheckedChanged fires on both check and uncheck. The guard means only the radio being checked
    ''' updates the digit and the pictures, and the other nine handlers follow the same pattern.
    ''' </summary>
    Private Sub Finger_rad_0_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Finger_rad_0.CheckedChanged
        If Finger_rad_0.Checked = True Then
            mFingerDigit = 0
            SetGUI_HandData(mFingerDigit)
        End If
    End Sub

    Private Sub Finger_rad_1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Finger_rad_1.CheckedChanged
        If Finger_rad_1.Checked = True Then
            mFingerDigit = 1
            SetGUI_HandData(mFingerDigit)
        End If
    End Sub

    Private Sub Finger_rad_2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Finger_rad_2.CheckedChanged
        If Finger_rad_2.Checked = True Then
            mFingerDigit = 2
            SetGUI_HandData(mFingerDigit)
        End If
    End Sub

    Private Sub Finger_rad_3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Finger_rad_3.CheckedChanged
        If Finger_rad_3.Checked = True Then
            mFingerDigit = 3
            SetGUI_HandData(mFingerDigit)
        End If
    End Sub

    Private Sub Finger_rad_4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Finger_rad_4.CheckedChanged
        If Finger_rad_4.Checked = True Then
            mFingerDigit = 4
            SetGUI_HandData(mFingerDigit)
        End If
    End Sub

    Private Sub Finger_rad_5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Finger_rad_5.CheckedChanged
        If Finger_rad_5.Checked = True Then
            mFingerDigit = 5
            SetGUI_HandData(mFingerDigit)
        End If
    End Sub

    Private Sub Finger_rad_6_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Finger_rad_6.CheckedChanged
        If Finger_rad_6.Checked = True Then
            mFingerDigit = 6
            SetGUI_HandData(mFingerDigit)
        End If
    End Sub

    Private Sub Finger_rad_7_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Finger_rad_7.CheckedChanged
        If Finger_rad_7.Checked = True Then
            mFingerDigit = 7
            SetGUI_HandData(mFingerDigit)
        End If
    End Sub

    Private Sub Finger_rad_8_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Finger_rad_8.CheckedChanged
        If Finger_rad_8.Checked = True Then
            mFingerDigit = 8
            SetGUI_HandData(mFingerDigit)
        End If
    End Sub

    Private Sub Finger_rad_9_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Finger_rad_9.CheckedChanged
        If Finger_rad_9.Checked = True Then
            mFingerDigit = 9
            SetGUI_HandData(mFingerDigit)
        End If
    End Sub

    ''' <summary>
    ''' Reports whether any of the ten radios is checked. Add uses this instead of mFingerDigit,
    ''' which may still hold an earlier digit.
    ''' </summary>
    Private Function TestForFingerSelection() As Boolean
        Dim succ As Boolean = False

        If Finger_rad_0.Checked = True Then
            succ = True
        ElseIf Finger_rad_1.Checked = True Then
            succ = True
        ElseIf Finger_rad_2.Checked = True Then
            succ = True
        ElseIf Finger_rad_3.Checked = True Then
            succ = True
        ElseIf Finger_rad_4.Checked = True Then
            succ = True
        ElseIf Finger_rad_5.Checked = True Then
            succ = True
        ElseIf Finger_rad_6.Checked = True Then
            succ = True
        ElseIf Finger_rad_7.Checked = True Then
            succ = True
        ElseIf Finger_rad_8.Checked = True Then
            succ = True
        ElseIf Finger_rad_9.Checked = True Then
            succ = True
        Else
            succ = False
        End If

        TestForFingerSelection = succ
    End Function

    ''' <summary>
    ''' Each uncheck raises CheckedChanged, but the guarded handlers ignore it, so neither
    ''' mFingerDigit nor the pictures change.
    ''' </summary>
    Private Sub ClearAllDigitRads()
        Finger_rad_0.Checked = False
        Finger_rad_1.Checked = False
        Finger_rad_2.Checked = False
        Finger_rad_3.Checked = False
        Finger_rad_4.Checked = False
        Finger_rad_5.Checked = False
        Finger_rad_6.Checked = False
        Finger_rad_7.Checked = False
        Finger_rad_8.Checked = False
        Finger_rad_9.Checked = False
    End Sub

    ''' <summary>
    ''' With a digit selected, the host is asked to enroll that digit and the radios are cleared, so
    ''' the next add needs a new selection. Otherwise resource string 0910 is shown.
    ''' </summary>
    Private Sub AddTemplateCmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddTemplateCmd.Click
        If TestForFingerSelection() = True Then
            RaiseEvent AddTemplate(mUID_KWSN, mFingerDigit)
            ClearAllDigitRads()
        Else
            Dim mstr As String = gf_Get_GlobalString("0910")
            MsgBox(mstr)
        End If

    End Sub

    Private Sub Delete_Cmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Delete_Cmd.Click
        Dim ind As Int32

        ' SelectedIndex is -1 when nothing is selected, and in that case string 0909 is shown and
        ' no event is raised.
        If TemplateList.SelectedIndex < 0 Then
            Dim mstr As String = gf_Get_GlobalString("0909")
            MsgBox(mstr, MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        ' The event carries the template's own ID, not its position in the list.
        Dim templ As CFP_Mgr.BioTemplateInfo = TemplateList.Items(TemplateList.SelectedIndex)
        RaiseEvent DeleteTemplate(mUID_KWSN, templ.mTemplateID)
    End Sub

    Private Sub TemplateList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TemplateList.SelectedIndexChanged
        Dim ind As Int32
        ' Skips the lookup when the list is empty. Otherwise the digit stored for this template is
        ' fetched from the database and shown on the hand pictures.
        If TemplateList.Items.Count > 0 Then
            Dim templ As CFP_Mgr.BioTemplateInfo = TemplateList.Items(TemplateList.SelectedIndex)
            ind = mDBMgrPtr.GetPCBioUserDigitID(mUID_KWSN, templ.mTemplateID)
            SetGUI_HandData(ind)
        End If
    End Sub

    Private Sub Close_Cmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Close_Cmd.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Reads captions from the "KeyPro.KeyPro" resources in the assembly that contains
    ''' frmTransStats, using the current culture and replacing the designer text.
    ''' </summary>
    Private Sub Globalize()
        Dim rm As System.Resources.ResourceManager = New System.Resources.ResourceManager("KeyPro.KeyPro", GetType(frmTransStats).Module.Assembly)

        Me.Text = rm.GetString("0900", System.Globalization.CultureInfo.CurrentCulture)
        GroupBox4.Text = rm.GetString("0901", System.Globalization.CultureInfo.CurrentCulture)
        GroupBox1.Text = rm.GetString("0902", System.Globalization.CultureInfo.CurrentCulture)
        Me.LH_lbl.Text = rm.GetString("0903", System.Globalization.CultureInfo.CurrentCulture)
        Me.RH_lbl.Text = rm.GetString("0904", System.Globalization.CultureInfo.CurrentCulture)
        Me.Label5.Text = rm.GetString("0905", System.Globalization.CultureInfo.CurrentCulture)
        Me.AddTemplateCmd.Text = rm.GetString("0906", System.Globalization.CultureInfo.CurrentCulture)
        Me.Delete_Cmd.Text = rm.GetString("0907", System.Globalization.CultureInfo.CurrentCulture)
        Me.Close_Cmd.Text = rm.GetString("0908", System.Globalization.CultureInfo.CurrentCulture)
    End Sub

    ''' <summary>
    ''' Runs Globalize on Load, so the translated captions are in place before the form is first
    ''' shown.
    ''' </summary>
    Private Sub frmFP_Maint_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Globalize()
    End Sub
End Class
