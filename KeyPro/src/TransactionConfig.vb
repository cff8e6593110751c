' Shows the transaction filter settings as five groups of check boxes and saves the user's
' choices. On load it initializes the config manager, reads the stored parameters, sets localized
' captions from the resource table, then ticks boxes from the loaded filter flags. On Button1 each
' group's boxes are packed into an integer bit mask, passed to the manager with the group number,
' and FilterUpdateRequest is raised before the form closes. Button2 closes without passing
' anything to the manager.
Imports System.Globalization
Imports System.Resources
Imports System.Reflection

Public Class TransactionConfig

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Created with the form; KeyPro_Info can only be read after Init and LoadKeyPro_Prarams have
    ''' run, which the Load handler does first.
    ''' </summary>
    Private KeyProConfigMgr As New KeyPro_ConfigMgr

    ''''' ''''' ''''' ''''' 
    ' Name:		TransactionConfig_Load
    ' Inputs:	sender - the originating object 
    '           e - 
    ' Returns:	None
    ' Abstract:	Initializes the form
    ' 
    ''''' ''''' ''''' ''''' 
    Private Sub TransactionConfig_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The order matters: the manager is initialized before parameters are loaded, and both
        ' happen before DisplayGUIInfo reads KeyPro_Info.
        KeyProConfigMgr.Init()
        KeyProConfigMgr.LoadKeyPro_Prarams()

        Globalize()
        DisplayGUIInfo()

    End Sub

    ''''' ''''' ''''' ''''' 
    ' Name:		DisplayGUIInfo
    ' Inputs:	None
    ' Returns:	None
    ' Abstract:	Updates GUI from loaded data
    ' 
    ''''' ''''' ''''' ''''' 
    Private Sub DisplayGUIInfo()
        ' Each test only sets Checked to True, so a False flag leaves the box in its designer
        ' default state rather than clearing it.
        If KeyProConfigMgr.KeyPro_Info.oTransFilter.F1.mOption1 Then
            F1CB_a.Checked = True
        End If
        If KeyProConfigMgr.KeyPro_Info.oTransFilter.F2.mOption1 Then
            F2CB_a.Checked = True
        End If
        If KeyProConfigMgr.KeyPro_Info.oTransFilter.F2.mOption2 Then
            F2CB_b.Checked = True
        End If
        If KeyProConfigMgr.KeyPro_Info.oTransFilter.F3.mOption1 Then
            F3CB_a.Checked = True
        End If
        If KeyProConfigMgr.KeyPro_Info.oTransFilter.F3.mOption2 Then
            F3CB_b.Checked = True
        End If
        If KeyProConfigMgr.KeyPro_Info.oTransFilter.F3.mOption3 Then
            F3CB_c.Checked = True
        End If
        If KeyProConfigMgr.KeyPro_Info.oTransFilter.F4.mOption1 Then
            F4CB_a.Checked = True
        End If
        If KeyProConfigMgr.KeyPro_Info.oTransFilter.F4.mOption2 Then
            F4CB_b.Checked = True
        End If
        If KeyProConfigMgr.KeyPro_Info.oTransFilter.F4.mOption3 Then
            F4CB_c.Checked = True
        End If
        If KeyProConfigMgr.KeyPro_Info.oTransFilter.F4.mOption4 Then
            F4CB_d.Checked = True
        End If
        If KeyProConfigMgr.KeyPro_Info.oTransFilter.F4.mOption5 Then
            F4CB_e.Checked = True
        End If
        If KeyProConfigMgr.KeyPro_Info.oTransFilter.F5.mOption1 Then
            F5CB_a.Checked = True
        End If
        If KeyProConfigMgr.KeyPro_Info.oTransFilter.F5.mOption2 Then
            F5CB_b.Checked = True
        End If
        If KeyProConfigMgr.KeyPro_Info.oTransFilter.F5.mOption3 Then
            F5CB_c.Checked = True
        End If
    End Sub

    ''''' ''''' ''''' ''''' 
    ' Name:     SaveGUIInfo
    ' Inputs:	None
    ' Returns:	None
    ' Abstract:	Saves GUI data
    ' 
    ''''' ''''' ''''' ''''' 
    Private Sub SaveGUIInfo()
        ' Reused for every group and reset to zero before each one.
        Dim rtnval As Integer

        ' Each checked box adds its own power of two, so box a is bit 0, b is bit 1, c is bit 2
        ' and so on, and the boxes can be told apart from the sum.
        rtnval = 0
        If F1CB_a.Checked Then
            rtnval = rtnval + 1
        End If
        ' The first argument is the group number, 1 to 5, matching the F1 to F5 frames.
        KeyProConfigMgr.SaveTransFrameSettings(1, rtnval)

        rtnval = 0
        If F2CB_a.Checked Then
            rtnval = rtnval + 1
        End If
        If F2CB_b.Checked Then
            rtnval = rtnval + 2
        End If
        KeyProConfigMgr.SaveTransFrameSettings(2, rtnval)

        rtnval = 0
        If F3CB_a.Checked Then
            rtnval = rtnval + 1
        End If
        If F3CB_b.Checked Then
            rtnval = rtnval + 2
        End If
        If F3CB_c.Checked Then
            rtnval = rtnval + 4
        End If
        KeyProConfigMgr.SaveTransFrameSettings(3, rtnval)

        ' With five boxes this mask ranges from 0 to 31, for example a, c and e checked gives 1 +
        ' 4 + 16 = 21, while F3 and F5 range from 0 to 7, F2 from 0 to 3 and F1 is 0 or 1.
        rtnval = 0
        If F4CB_a.Checked Then
            rtnval = rtnval + 1
        End If
        If F4CB_b.Checked Then
            rtnval = rtnval + 2
        End If
        If F4CB_c.Checked Then
            rtnval = rtnval + 4
        End If
        If F4CB_d.Checked Then
            rtnval = rtnval + 8
        End If
        If F4CB_e.Checked Then
            rtnval = rtnval + 16
        End If
        KeyProConfigMgr.SaveTransFrameSettings(4, rtnval)

        rtnval = 0
        If F5CB_a.Checked Then
            rtnval = rtnval + 1
        End If
        If F5CB_b.Checked Then
            rtnval = rtnval + 2
        End If
        If F5CB_c.Checked Then
            rtnval = rtnval + 4
        End If
        KeyProConfigMgr.SaveTransFrameSettings(5, rtnval)
    End Sub

    ''''' ''''' ''''' ''''' 
    ' Name:     Button1_Click
    ' Inputs:	sender - object
    '           e - event
    ' Returns:	None
    ' Abstract:	Exits the form after saveing the changes
    ' 
    ''''' ''''' ''''' ''''' 
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Settings are saved before the event is raised, so they have already been passed to the
        ' manager when any handler of FilterUpdateRequest runs.
        SaveGUIInfo()
        RaiseEvent FilterUpdateRequest()
        Me.Close()
    End Sub

    ''''' ''''' ''''' ''''' 
    ' Name:     Button2_Click
    ' Inputs:	sender - object
    '           e - event
    ' Returns:	None
    ' Abstract:	Closes the form without saving

    ''''' ''''' ''''' ''''' 
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Any check box changes made on the form are dropped when it closes.
        Me.Close()
    End Sub

    ''''' ''''' ''''' ''''' 
    ' Name:     Globalize
    ' Inputs:	None
    ' Returns:	None
    ' Abstract:	Sets the labels for the current language
    ' 
    ''''' ''''' ''''' ''''' 
    Private Sub Globalize()
        ' Instantiate the ResourceManager.
        Dim rm As New ResourceManager("KeyPro.KeyPro", GetType(TransactionConfig).Module.Assembly)

        ' Every caption is looked up by key in the current culture; F1 and its single box F1CB_a
        ' share the key 2701, so they show the same text.
        Me.Text = rm.GetString("2700", CultureInfo.CurrentCulture)

        F1.Text = rm.GetString("2701", CultureInfo.CurrentCulture)
        F1CB_a.Text = rm.GetString("2701", CultureInfo.CurrentCulture)

        F2.Text = rm.GetString("2702", CultureInfo.CurrentCulture)
        F2CB_a.Text = rm.GetString("2710", CultureInfo.CurrentCulture)
        F2CB_b.Text = rm.GetString("2711", CultureInfo.CurrentCulture)

        F3.Text = rm.GetString("2703", CultureInfo.CurrentCulture)
        F3CB_a.Text = rm.GetString("2712", CultureInfo.CurrentCulture)
        F3CB_b.Text = rm.GetString("2713", CultureInfo.CurrentCulture)
        F3CB_c.Text = rm.GetString("2714", CultureInfo.CurrentCulture)

        F4.Text = rm.GetString("2704", CultureInfo.CurrentCulture)
        F4CB_a.Text = rm.GetString("2715", CultureInfo.CurrentCulture)
        F4CB_b.Text = rm.GetString("2716", CultureInfo.CurrentCulture)
        F4CB_c.Text = rm.GetString("2717", CultureInfo.CurrentCulture)
        F4CB_d.Text = rm.GetString("2718", CultureInfo.CurrentCulture)
        F4CB_e.Text = rm.GetString("2719", CultureInfo.CurrentCulture)

        F5.Text = rm.GetString("2705", CultureInfo.CurrentCulture)
        F5CB_a.Text = rm.GetString("2720", CultureInfo.CurrentCulture)
        F5CB_b.Text = rm.GetString("2721", CultureInfo.CurrentCulture)
        F5CB_c.Text = rm.GetString("2722", CultureInfo.CurrentCulture)

        Button1.Text = rm.GetString("2730", CultureInfo.CurrentCulture)
        Button2.Text = rm.GetString("2731", CultureInfo.CurrentCulture)
    End Sub

    ''' <summary>
    ''' Raised only from Button1_Click, after saving, and carries no arguments.
    ''' </summary>
    Public Event FilterUpdateRequest()

End Class
