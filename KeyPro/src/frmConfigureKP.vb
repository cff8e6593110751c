Imports KeyPro_ModBusComm.modBusComm
Imports System.IO
Imports Microsoft.Win32
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Data
Imports vb = Microsoft.VisualBasic
Imports System.Resources
Imports System.Data.OleDb


''' <summary>
''' Provides a graphical interface for manually configuring the
''' operational parameters of KeyWatcher Pro
''' </summary>
Public Class frmConfigureKP

#Region "Private data"

    ''' <summary>
    ''' Folder picker created in the constructor and shared by the three ChangePath handlers; each
    ''' call is seeded with the path currently shown in the matching text box.
    ''' </summary>
    Private odlgFileFolderSelector As dlgFileFolderSeletor
    ''' <summary>
    ''' Created in the constructor; its Init must run before InitGUI reads KeyPro_Info, the KW list
    ''' and the exclusion state that the include/exclude buttons update.
    ''' </summary>
    Private oKPConfigMgr As KeyPro_ConfigMgr
    Private oKP_FP_Mgr As New CFP_Mgr
    ''' <summary>
    ''' Supplied by the caller through Init and used for the PC user table, adding and deleting
    ''' users and the KWPrectionSystem flag; it must be assigned before any control event that
    ''' reaches it.
    ''' </summary>
    Private oKPSecurMgr As KP_SecurityMgr
    ''' <summary>
    ''' Set by edits in the form; the Closing handler asks whether to save only while it is True.
    ''' </summary>
    Private mChangeDetectFlag As Boolean
    ''' <summary>
    ''' Set by SaveSettings just before it closes the form, so the Closing handler neither prompts
    ''' again nor cancels and reports True through Done.
    ''' </summary>
    Private mUserCloseFlag As Boolean = False
    ''' <summary>
    ''' True only while InitGUI fills the controls, so the radio and password check handlers do not
    ''' count that loading as a user change.
    ''' </summary>
    Private initLoadFlag As Boolean
    Private mInitSetupFlag As Boolean
    ''' <summary>
    ''' Folder that holds PCUsers.mdb, or empty. When it is non-empty, user adds and deletes go
    ''' straight to the security manager. When it is empty, users are edited only in the list view
    ''' and written by SavePCUsers on save.
    ''' </summary>
    Private mIniDBPath As String
    ''' <summary>
    ''' True when no KW systems were listed and the include/exclude tab was removed; Globalize then
    ''' skips the caption of tab index 3.
    ''' </summary>
    Private mCold_Start As Boolean = False

#End Region

#Region "Init methods"

    Public Sub New()

        'Required for Windows Form Designer support
        InitializeComponent()

        'initialize instance data
        odlgFileFolderSelector = New dlgFileFolderSeletor
        oKPConfigMgr = New KeyPro_ConfigMgr

    End Sub

#End Region

#Region "Event declarations"

    ''' <summary>
    ''' Raised from the Closing handler: True after a successful save or an accepted save prompt,
    ''' False when the user declines to save or closes without changes.
    ''' </summary>
    Public Event Done(ByVal ReInitFlag As Boolean)

#End Region

#Region "GUI Events"
    ''' <summary>
    ''' The save prompt is shown only when something changed and the close did not come from
    ''' SaveSettings itself.
    ''' </summary>
    Private Sub frmConfigureKP_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        'only save on the close event
        Dim bSaveDirty As Boolean = True

        If mChangeDetectFlag And Not mUserCloseFlag Then

            Dim varResponse As MsgBoxResult
            Dim msg As String

            msg = modPublic.gf_Get_GlobalString("0687")
            varResponse = MsgBox(msg, MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.DefaultButton2, modPublic.gsAPPLICATION_NAME)

            ' On Yes the settings are saved through SaveSettings, which closes the form itself
            ' when validation passes.
            If varResponse = MsgBoxResult.Yes Then
                bSaveDirty = True
                SaveSettings()
                ' mUserCloseFlag still False means validation failed, so the close is cancelled
                ' and Done is not raised, leaving the user on the form to correct the entry.
                If Not mUserCloseFlag Then
                    e.Cancel = True
                    Exit Sub
                End If
            Else
                bSaveDirty = False
            End If
        Else
            ' Covers the Cancel button with no edits: nothing is saved and Done reports False.
            ' Example: open, then Cancel gives Done(False); Save with valid data gives Done(True).
            If Not mUserCloseFlag Then bSaveDirty = False

        End If

        RaiseEvent Done(bSaveDirty)

    End Sub
    ''' <summary>
    ''' Loads the configuration, keeps the security manager reference, fills the controls and then
    ''' shows the form modally, so this call returns only after the form has closed.
    ''' </summary>
    Public Sub Init(ByRef oScuriPtr As KP_SecurityMgr, ByVal InitSetupFlag As Boolean)

        Dim oInitStatus As KeyPro_ConfigMgr.InitStatus

        mInitSetupFlag = InitSetupFlag

        oInitStatus = oKPConfigMgr.Init()

        ' Starts in database mode on the saved config path; the MainConfigPathTxt TextChanged
        ' handler may later switch it to list mode if PCUsers.mdb is not found there.
        mIniDBPath = oKPConfigMgr.KeyPro_Info.mMainConfigPath

        ' Assigned before InitGUI, because setting MainConfigPathTxt.Text there can raise
        ' TextChanged, which calls into the security manager.
        oKPSecurMgr = oScuriPtr

        ' Both outcomes fill the controls and show the dialog, so a configuration that failed to
        ' load can still be edited.
        If oInitStatus = KeyPro_ConfigMgr.InitStatus.NoErrors Or oInitStatus = KeyPro_ConfigMgr.InitStatus.NoKWIni Then

            'initialize display

            InitGUI(oKPConfigMgr.KeyPro_Info)

            ShowDialog()
        Else
            'error some where. Maybe someone set read-only attribute on, or created a oKPConfigMgr.Keypro_Info file
            'of zero length or with bad info. 

            'If we halt here, the user might want to edit the configuration in order to get KeyPro up and running.
            'if we continue, the client computer might halt entirely
            InitGUI(oKPConfigMgr.KeyPro_Info)

            ShowDialog()

        End If


    End Sub

    ''' <summary>
    ''' Copies the loaded parameters into the controls, creates default folders on first use and
    ''' splits the KW systems into included and excluded lists. initLoadFlag brackets the work so
    ''' the loading is not recorded as user changes.
    ''' </summary>
    Private Sub InitGUI(ByVal KP_Info As KeyProParams)

        Dim RootCPath As String
        Dim RootEXEPath As String
        Dim RootIniPath As String
        Dim bNew As Boolean
        ' Always True here, so the deployment branch is the one taken.
        Dim bprodmode As Boolean = True
        Dim idx As Integer

        'set flag to suppress procesing of a unlock change lists
        initLoadFlag = True

        RootEXEPath = Application.StartupPath


        '****************************************************************
        'Tab 1 setting

        MainConfigPathTxt.Text = KP_Info.mMainConfigPath

        DBBUPathTxt.Text = KP_Info.mMainDBBackupPath
        DBArcPathTxt.Text = KP_Info.mMainDBArchivePath

        ' An empty config path means no saved settings. Database, Backup and Archive folders are
        ' then created under the application folder and shown as defaults.
        If KP_Info.mMainConfigPath = "" Then
            'first time use - wo/ to any registry loaded data - set the config path to the application path
            'adjust root path for deployement mode

            If bprodmode Then
                'deployment mode

                If Not RootEXEPath.EndsWith("\") Then RootEXEPath &= "\"

            Else

                If RootEXEPath.EndsWith("\") Then RootEXEPath = vb.Left(RootEXEPath, Len(RootEXEPath) - 1)

            End If

            'set up a default root config, backup, and archive paths
            RootCPath = RootEXEPath
            RootIniPath = RootCPath & "Database"
            ' bNew is True when the folder already exists, and MkDir runs only when it does not.
            bNew = Directory.Exists(RootIniPath)
            If Not bNew Then MkDir(RootIniPath)
            MainConfigPathTxt.Text = RootIniPath

            RootIniPath = RootCPath & "Backup"
            bNew = Directory.Exists(RootIniPath)
            If Not bNew Then MkDir(RootIniPath)
            DBBUPathTxt.Text = RootIniPath

            RootIniPath = RootCPath & "Archive"
            bNew = Directory.Exists(RootIniPath)
            If Not bNew Then MkDir(RootIniPath)
            DBArcPathTxt.Text = RootIniPath

        End If

        ' When biometrics are off, the port box is emptied and disabled; the checkbox handler
        ' re-enables it when the box is ticked.
        If KP_Info.mPCBioMetricEnabled Then
            BioEnabledKP_CB.Checked = True
            KP_BiometricPort_Txt.Text = KP_Info.mPCBiometricPort.ToString
        Else
            KP_BiometricPort_Txt.Text = ""
            KP_BiometricPort_Txt.Enabled = False
            BioEnabledKP_CB.Checked = False

        End If

        ' Any other flavor value leaves both radio buttons as set in the designer.
        Select Case KP_Info.mKWType
            Case KeyProParams.KW_Flavor.KW
                KP_Rad.Checked = True
            Case KeyProParams.KW_Flavor.AB
                AU_Rad.Checked = True
        End Select

        ' Cleared after the checkbox and radio assignments above, because the biometric checkbox
        ' handler sets the change flag without checking initLoadFlag.
        mChangeDetectFlag = False
        GrpPCUsers.Visible = False
        GrpDeleteUser.Visible = False


        If KP_Info.mPWSystem Then
            CkPWPretect.CheckState = CheckState.Checked
        Else
            CkPWPretect.CheckState = CheckState.Unchecked
        End If


        If KP_Info.mReservation_Feature Then
            Reservation_CB.CheckState = CheckState.Checked
        Else
            Reservation_CB.CheckState = CheckState.Unchecked

        End If

        If KP_Info.mNote_Feature Then
            Note_CB.CheckState = CheckState.Checked
        Else
            Note_CB.CheckState = CheckState.Unchecked

        End If


        If KP_Info.mHideUserInfoTab Then
            UserInfo_CB.CheckState = CheckState.Checked
        Else
            UserInfo_CB.CheckState = CheckState.Unchecked

        End If

        'loads list of KW and removed temporarily out of comission ones.
        oKPConfigMgr.Build_Total_KW_List()


        ' Tab index 4 is always removed. Once it is gone, index 3 is the KW include/exclude page,
        ' which is also removed below when no KW systems exist.
        TabControl1.TabPages.Remove(TabControl1.TabPages(4))
        If oKPConfigMgr.mTotalKWCount > 0 Then

            ' Each KW name goes to exactly one of the two list boxes, according to the exclusion
            ' state stored by the config manager.
            For idx = 0 To oKPConfigMgr.mTotalKWCount - 1

                If oKPConfigMgr.GetKWExclusion(oKPConfigMgr.mKW_All_List(idx)) Then
                    'KW is present but not going to be used by user.
                    'load up this one in the Exclude list
                    KP_Exclude_LB.Items.Add(oKPConfigMgr.mKW_All_List(idx))
                Else
                    KP_Include_LB.Items.Add(oKPConfigMgr.mKW_All_List(idx))

                End If
            Next

            'set flag to indicate that KW are loaded up and ready to be excluded or included.
            mCold_Start = False

        Else

            'oKPConfigMgr.mTotalKWCount is Zero if this is the first attempt to do setup or
            'when user factory resets the main.mdb
            'in this case, there is no need to allow the user to select a kw selection since there is no
            'list yet for the client computer, so get rid of the Tab page (4th tab item)
            'and set the current selection to the 1st tab.
            'Using count data to be used as an indication that main db edits have been made.

            TabControl1.TabPages.Remove(TabControl1.TabPages(3))
            TabControl1.SelectedIndex = 0
            ' Read by Globalize, which runs on Load inside ShowDialog, after this point.
            mCold_Start = True

        End If

        'allow input processing to continue
        initLoadFlag = False

    End Sub

    ''' <summary>
    ''' Runs only when ValidateSettings passes. It builds a new parameter object from the controls,
    ''' carries over the fields this form does not edit, saves it, stores the PC users and closes
    ''' the form. On failure nothing is written and the form stays open.
    ''' </summary>
    Private Sub SaveSettings()

        Dim oKPSelection As KeyProParams = New KeyProParams

        If ValidateSettings() Then

            'populate a keypro_params object with data for saving

            oKPSelection.mMainConfigPath = MainConfigPathTxt.Text
            oKPSelection.mMainDBBackupPath = DBBUPathTxt.Text
            oKPSelection.mMainDBArchivePath = DBArcPathTxt.Text

            '==========================================================================

            If BioEnabledKP_CB.Checked Then
                oKPSelection.mPCBioMetricEnabled = True
                ' Val reads the leading number, so an empty box stores port 0.
                oKPSelection.mPCBiometricPort = CInt(Val(KP_BiometricPort_Txt.Text))
            Else
                oKPSelection.mPCBioMetricEnabled = False
                oKPSelection.mPCBiometricPort = 0
            End If


            ''==========================================================================
            'set the KW flavor
            If KP_Rad.Checked = True Then
                oKPSelection.mKWType = KeyProParams.KW_Flavor.KW
            ElseIf AU_Rad.Checked = True Then
                oKPSelection.mKWType = KeyProParams.KW_Flavor.AB
            Else
                ' With neither radio button checked, the standard KW flavor is saved.
                oKPSelection.mKWType = KeyProParams.KW_Flavor.KW 'default - standard KW
            End If

            'this value is not allowed to change once set! 


            oKPSelection.mPageBreak = oKPConfigMgr.KeyPro_Info.mPageBreak
            ' These settings are not shown on the form, so they are copied from the loaded values
            ' so that saving does not reset them.
            oKPSelection.mModemPort = oKPConfigMgr.KeyPro_Info.mModemPort
            oKPSelection.mModemDialCmd = oKPConfigMgr.KeyPro_Info.mModemDialCmd
            oKPSelection.mModemInit = oKPConfigMgr.KeyPro_Info.mModemInit
            oKPSelection.mModemInitTimeOut = oKPConfigMgr.KeyPro_Info.mModemInitTimeOut
            oKPSelection.mPollingCt = oKPConfigMgr.KeyPro_Info.mPollingCt
            oKPSelection.mBaudRate = oKPConfigMgr.KeyPro_Info.mBaudRate
            oKPSelection.mDebug = oKPConfigMgr.KeyPro_Info.mDebug
            oKPSelection.mPCID = oKPConfigMgr.KeyPro_Info.mPCID
            oKPSelection.mReserved_Op = oKPConfigMgr.KeyPro_Info.mReserved_Op

            If Me.CkPWPretect.CheckState = CheckState.Checked Then
                oKPSelection.mPWSystem = True
                ' The security manager's flag changes at once, before the parameters are written
                ' below.
                oKPSecurMgr.KWPrectionSystem = True

            Else
                oKPSelection.mPWSystem = False
                oKPSecurMgr.KWPrectionSystem = False

            End If

            If Reservation_CB.CheckState = CheckState.Checked Then
                oKPSelection.mReservation_Feature = True
            Else
                oKPSelection.mReservation_Feature = False

            End If

            If Note_CB.CheckState = CheckState.Checked Then
                oKPSelection.mNote_Feature = True
            Else
                oKPSelection.mNote_Feature = False

            End If

            If UserInfo_CB.CheckState = CheckState.Checked Then
                oKPSelection.mHideUserInfoTab = True
            Else
                oKPSelection.mHideUserInfoTab = False

            End If

            ''***************************************************************
            '' save selected vaules


            oKPConfigMgr.SaveKeyPro_Params(oKPSelection)
            ' Runs after the parameters are saved. In list mode it reinitializes the security
            ' manager on the chosen config path and writes the list there.
            SavePCUsers()

            ' Must be set before Close so that the Closing handler skips its prompt and reports
            ' True.
            mUserCloseFlag = True
            Me.Close()


        End If


    End Sub


    Private Sub ChangePathCmd1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePathCmd1.Click

        'm_paramFileSpec:  databasepath\filename
        Dim NewParamPath As String

        ' An empty result, such as a cancelled picker, keeps the old path. A new path raises
        ' TextChanged, which can switch between database and list user modes and reload or clear
        ' the user list.
        NewParamPath = odlgFileFolderSelector.SelectFolderItem(Me.MainConfigPathTxt.Text)
        If NewParamPath <> "" Then MainConfigPathTxt.Text = NewParamPath
        ' The change flag is set even when the picker returned nothing.
        mChangeDetectFlag = True

    End Sub

    Private Sub ChangePathCmd2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePathCmd2.Click

        'm_paramFileSpec:  databasepath\filename

        Dim NewParamPath As String

        NewParamPath = odlgFileFolderSelector.SelectFolderItem(Me.DBBUPathTxt.Text)
        If NewParamPath <> "" Then DBBUPathTxt.Text = NewParamPath
        mChangeDetectFlag = True

    End Sub

    Private Sub ChangePathCmd3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePathCmd3.Click

        Dim NewParamPath As String

        NewParamPath = odlgFileFolderSelector.SelectFolderItem(Me.DBArcPathTxt.Text)
        If NewParamPath <> "" Then DBArcPathTxt.Text = NewParamPath
        mChangeDetectFlag = True

    End Sub
    Private Sub KP_Rad_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KP_Rad.CheckedChanged

        ' Changes made by InitGUI while it loads are ignored; only user clicks mark the form as
        ' changed.
        If Not initLoadFlag Then mChangeDetectFlag = True

    End Sub

    Private Sub AU_Rad_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AU_Rad.CheckedChanged

        If Not initLoadFlag Then mChangeDetectFlag = True

    End Sub

    Private Sub SaveCmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveCmd.Click

        SaveSettings()

    End Sub

    Private Sub CancelCmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelCmd.Click

        ' Only closes; the Closing handler decides whether to prompt and what Done reports.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Checks the three paths in order. On the first empty one it shows a message, switches to the
    ''' first tab and selects the field. Exit Function then returns the default False. With password
    ''' protection on, at least one level 1 user must exist in the list.
    ''' </summary>
    Private Function ValidateSettings() As Boolean
        Dim smsg As String
        Dim bStatus As Boolean = False

        ''***************************************************************
        'make default;  Main Config path
        If Me.MainConfigPathTxt.Text = "" Then
            smsg = modPublic.gf_Get_GlobalString("0683")
            Call MsgBox(smsg, MsgBoxStyle.Information)
            TabControl1.SelectedIndex = 0
            Call TabControl1.SelectedTab.Show()
            MainConfigPathTxt.Select()
            Exit Function
        End If

        ''***************************************************************
        ''make default;  DB Backup path
        If DBBUPathTxt.Text = "" Then
            smsg = modPublic.gf_Get_GlobalString("0684")
            Call MsgBox(smsg, MsgBoxStyle.Information)
            TabControl1.SelectedIndex = 0
            Call TabControl1.SelectedTab.Show()
            DBBUPathTxt.SelectAll()
            Exit Function
        End If

        ''***************************************************************
        ''make default;  DB Archive path
        If DBArcPathTxt.Text = "" Then
            smsg = modPublic.gf_Get_GlobalString("0685")
            Call MsgBox(smsg, MsgBoxStyle.Information)
            TabControl1.SelectedIndex = 0
            Call TabControl1.SelectedTab.Show()
            DBArcPathTxt.SelectAll()
            Exit Function
        End If

        If CkPWPretect.CheckState = CheckState.Checked Then
            ' Scans the list view, so list-mode users that are not yet stored still count.
            bStatus = CheckLevelOneUserExist()
            If Not bStatus Then
                smsg = modPublic.gf_Get_GlobalString("0686")
                Call MsgBox(smsg, MsgBoxStyle.Information)
            End If

            Return bStatus
        End If

        Return True

    End Function


    Private Sub BioEnabledKP_CB_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BioEnabledKP_CB.CheckedChanged

        ' The port box is usable only while biometrics are enabled.
        If BioEnabledKP_CB.Checked Then
            KP_BiometricPort_Txt.Enabled = True

        Else
            KP_BiometricPort_Txt.Enabled = False

        End If

        ' Set whether or not initLoadFlag is True, which is why InitGUI clears the flag after
        ' loading.
        mChangeDetectFlag = True

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TestBio.Click

        'attemnpt to open a comm port and talk to Bio Reader
        Dim smsg As String

        ' The port is parsed the same way as when saving, so an empty box tests port 0.
        If oKP_FP_Mgr.m_Test_CommPort_Comm(CInt(Val(KP_BiometricPort_Txt.Text))) Then
            smsg = modPublic.gf_Get_GlobalString("0681")
            MsgBox(smsg, MsgBoxStyle.Information, Nothing)
        Else
            smsg = modPublic.gf_Get_GlobalString("0682")
            MsgBox(smsg, MsgBoxStyle.Information, Nothing)
        End If


    End Sub

    ''' <summary>
    ''' Any non-numeric entry wipes the whole box rather than the last character. Setting the text
    ''' to empty raises this handler again, which then stops on the length check. IsNumeric accepts
    ''' 1.5, which CInt(Val(...)) later rounds to 2.
    ''' </summary>
    Private Sub KP_BiometricPort_Txt_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KP_BiometricPort_Txt.TextChanged

        'check for numeric entry only
        Dim tstring As String
        tstring = Trim(KP_BiometricPort_Txt.Text)
        If tstring.Length > 0 Then
            If Not IsNumeric(tstring) Then
                KP_BiometricPort_Txt.Text = ""
            End If
        End If

    End Sub

#End Region


#Region "Pc User management"

    ''' <summary>
    ''' Rebuilds the list view from the security manager's table. Each row maps table columns 1, 2,
    ''' 3 and 0 to the name, password, level and user ID columns, in that order. Other handlers rely
    ''' on sub-item 2 being the level and sub-item 3 the ID.
    ''' </summary>
    Private Sub LoadPCUserList()

        Dim datadump As DataTable
        Dim objListItem As ListViewItem = Nothing
        Dim arowdata As DataRow
        Dim itext As String

        datadump = oKPSecurMgr.PCUsers()

        With LvwPCUsers
            LvwPCUsers.BeginUpdate()
            LvwPCUsers.Items.Clear()

            For Each arowdata In datadump.Rows

                ''Create a ListItem object
                itext = CStr(arowdata(1))
                objListItem = New ListViewItem(itext)

                ''Add the item to the ListView
                LvwPCUsers.Items.Add(objListItem)
                itext = CStr(arowdata(2)) ' password
                objListItem.SubItems.Add(itext)

                itext = CStr(arowdata(3)) 'access level
                objListItem.SubItems.Add(itext)

                itext = CStr(arowdata(0)) 'user id
                objListItem.SubItems.Add(itext)

            Next

            LvwPCUsers.EndUpdate()

        End With

    End Sub

    ''' <summary>
    ''' Opens the edit group filled from the selected row. LbUID holds the stored user ID in
    ''' database mode, but the row index in list mode, which UpdateLvwUsers uses to find the row to
    ''' overwrite.
    ''' </summary>
    Private Sub LvwPCUsers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LvwPCUsers.Click

        Dim msg As String

        clearPCUsers()

        GrpDeleteUser.Visible = False

        If LvwPCUsers.SelectedItems.Count > 0 Then
            GrpPCUsers.Visible = True

            msg = modPublic.gf_Get_GlobalString("0680")
            GrpPCUsers.Text = msg

            Me.txtPCUser.Text = LvwPCUsers.SelectedItems(0).Text
            Me.TxtPW.Text = LvwPCUsers.SelectedItems(0).SubItems(1).Text
            Me.CombPCUserLevel.Text = LvwPCUsers.SelectedItems(0).SubItems(2).Text

            If mIniDBPath <> "" Then
                Me.LbUID.Text = LvwPCUsers.SelectedItems(0).SubItems(3).Text
            Else
                Me.LbUID.Text = CStr(LvwPCUsers.SelectedItems(0).Index)

            End If

        Else
            GrpPCUsers.Visible = False

        End If

    End Sub

    Private Sub LvwPCUsers_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LvwPCUsers.SelectedIndexChanged

        ' Losing the selection hides both edit groups and blanks the fields.
        If LvwPCUsers.SelectedItems.Count <= 0 Then

            clearPCUsers()

            GrpPCUsers.Visible = False
            GrpDeleteUser.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' An empty LbUID is what the update path treats as a new user.
    ''' </summary>
    Private Sub clearPCUsers()
        Me.txtPCUser.Text = ""
        Me.TxtPW.Text = ""
        Me.CombPCUserLevel.SelectedIndex = -1
        Me.LbUID.Text = ""

    End Sub

    ''' <summary>
    ''' Clears the fields, including LbUID, so the next Update adds a user instead of editing one.
    ''' </summary>
    Private Sub ButPCAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButPCAdd.Click

        Dim msg As String

        clearPCUsers()

        GrpPCUsers.Visible = True
        msg = modPublic.gf_Get_GlobalString("0667")
        GrpPCUsers.Text = msg

        GrpDeleteUser.Visible = False
        LvwPCUsers.Visible = True
        txtPCUser.Focus()

    End Sub

    ''' <summary>
    ''' In database mode the checks run in this order: name present, name not a duplicate, password
    ''' present, level chosen. The user is then written through the security manager and the list is
    ''' reloaded from it.
    ''' </summary>
    Private Sub ButPCUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButPCUpdate.Click

        'validate new user info entry

        If mIniDBPath = "" Then
            UpdateLvwUsers()

        Else

            Dim msg As String
            Dim iUser As String
            Dim iPW As String
            Dim blevel As Integer
            Dim iUID As Integer
            Dim bWrongUser As Boolean

            iUser = Trim(txtPCUser.Text)
            If iUser <> "" Then

                iPW = Trim(TxtPW.Text)
                ' New users are checked against every listed name; existing users are checked by
                ' the security manager using their ID and name.
                If LbUID.Text = "" Then
                    bWrongUser = NewUserExist(Trim(txtPCUser.Text))

                Else
                    bWrongUser = oKPSecurMgr.UserExist(CLng(Me.LbUID.Text), Trim(Me.txtPCUser.Text))

                End If

                If bWrongUser Then
                    msg = modPublic.gf_Get_GlobalString("0679")
                    MsgBox(msg, MsgBoxStyle.Information, Nothing)
                    Exit Sub

                End If

                If iPW <> "" Then
                    If Me.CombPCUserLevel.SelectedIndex > -1 Then
                        ' For a new user LbUID is empty and Val yields 0.
                        iUID = CInt(Val(Me.LbUID.Text))
                        iUser = Trim(txtPCUser.Text)
                        iPW = Trim(Me.TxtPW.Text)
                        ' The level combo text must be numeric for CInt.
                        blevel = CInt(Me.CombPCUserLevel.Text)

                        '****************************************************************************************
                        oKPSecurMgr.Add_User(iUID, iUser, iPW, blevel)
                        '****************************************************************************************
                        LoadPCUserList()
                        GrpPCUsers.Visible = False
                        GrpDeleteUser.Visible = False

                    Else
                        msg = modPublic.gf_Get_GlobalString("0678")
                        MsgBox(msg, MsgBoxStyle.Information, Nothing)

                    End If
                Else
                    msg = modPublic.gf_Get_GlobalString("0677")
                    MsgBox(msg, MsgBoxStyle.Information, Nothing)

                End If
            Else
                msg = modPublic.gf_Get_GlobalString("0676")
                MsgBox(msg, MsgBoxStyle.Information, Nothing)

            End If
        End If

    End Sub

    ''' <summary>
    ''' List-mode editing: nothing is stored until SaveSettings. Checks run in this order: name,
    ''' password, level, duplicate name. A new user is appended; an existing one is overwritten in
    ''' place at the row index held in LbUID.
    ''' </summary>
    Private Sub UpdateLvwUsers()

        Dim iUser As String
        Dim iPW As String
        Dim msg As String
        Dim litem As ListViewItem

        iUser = Trim(txtPCUser.Text)
        iPW = Trim(TxtPW.Text)

        If iUser = "" Then
            msg = modPublic.gf_Get_GlobalString("0676")
            MsgBox(msg, MsgBoxStyle.Information, Nothing)
            Exit Sub

        End If

        If iPW = "" Then
            msg = modPublic.gf_Get_GlobalString("0677")
            MsgBox(msg, MsgBoxStyle.Information, Nothing)
            Exit Sub

        End If

        If CombPCUserLevel.SelectedIndex < 0 Then
            msg = modPublic.gf_Get_GlobalString("0678")
            MsgBox(msg, MsgBoxStyle.Information, Nothing)
            Exit Sub

        End If

        If CheckinValidUser(iUser) Then
            msg = modPublic.gf_Get_GlobalString("0679")
            MsgBox(msg, MsgBoxStyle.Information, Nothing)
            Exit Sub

        End If

        With LvwPCUsers

            'update a new user
            If Me.LbUID.Text = "" Then
                'assumes fields are filled correctly
                .BeginUpdate()
                litem = New ListViewItem(iUser)
                .Items.Add(litem)
                litem.SubItems.Add(iPW)
                litem.SubItems.Add(CombPCUserLevel.Text)
                ' The ID column gets the new row count. Example: with two rows, the added user
                ' becomes row three with ID 3.
                litem.SubItems.Add(CStr(.Items.Count))
                .EndUpdate()

            Else
                Dim iUuserint As Integer
                iUuserint = CInt(Val(LbUID.Text))
                With LvwPCUsers
                    .Items(iUuserint).SubItems(0).Text = iUser
                    .Items(iUuserint).SubItems(1).Text = iPW
                    .Items(iUuserint).SubItems(2).Text = CombPCUserLevel.Text

                End With
            End If
            ' Marks the form changed so that closing prompts and the edited list is written on
            ' save.
            mChangeDetectFlag = True
            Me.GrpPCUsers.Visible = False
            Me.GrpDeleteUser.Visible = False

        End With


    End Sub

    ''' <summary>
    ''' Returns True when the name clashes. A new user clashes with any listed name. An edited user
    ''' clashes only with a row other than its own index in LbUID. Example: renaming row 1 to bob
    ''' while row 0 is Bob returns True.
    ''' </summary>
    Private Function CheckinValidUser(ByVal iUser As String) As Boolean

        'returns true user name/UID already exists 

        Dim u As Integer
        Dim ilastidx As Integer
        Dim txt As String

        If Me.LbUID.Text = "" Then
            Dim stat As Boolean
            stat = NewUserExist(Trim(txtPCUser.Text))
            Return stat
        End If

        With LvwPCUsers
            ilastidx = .Items.Count - 1
            For u = 0 To ilastidx
                txt = .Items(u).Text
                If UCase(iUser) = UCase(Trim(txt)) And Not u = CDbl(Me.LbUID.Text) Then

                    Return True
                End If
            Next
        End With

        'else
        Return False

    End Function

    ''' <summary>
    ''' Case-insensitive, and trims the listed names; an empty list returns False.
    ''' </summary>
    Private Function NewUserExist(ByVal iName As String) As Boolean

        'assumes fields are filled correctly
        Dim idx As Integer
        Dim ilastidx As Integer

        With LvwPCUsers
            ilastidx = .Items.Count - 1
            For idx = 0 To ilastidx
                If UCase(iName) = UCase(Trim(.Items(idx).Text)) Then
                    Return True
                End If
            Next

        End With
        Return False

    End Function


    ''' <summary>
    ''' Shows the delete-by-name group and hides the edit group; the user name is typed, not taken
    ''' from the selection.
    ''' </summary>
    Private Sub ButPCDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButPCDelete.Click
        Me.GrpPCUsers.Visible = False
        Me.GrpDeleteUser.Visible = True
        Me.LvwPCUsers.Visible = True
        txtUserName.Text = ""
        txtUserName.Focus()

    End Sub

    ''' <summary>
    ''' An empty name does nothing. In database mode the deletion is immediate through the security
    ''' manager, followed by a reload; in list mode the row is only removed from the view.
    ''' </summary>
    Private Sub ButDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButDel.Click

        Dim iUserName As String

        If mIniDBPath = "" Then
            Me.DeleteLvwUser()

        Else

            iUserName = Trim(txtUserName.Text)
            If iUserName <> "" Then
                oKPSecurMgr.Del_User(iUserName)
                LoadPCUserList()

                Me.GrpPCUsers.Visible = False
                Me.GrpDeleteUser.Visible = False
            End If

        End If

    End Sub

    Private Sub CkPWPretect_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CkPWPretect.CheckedChanged

        If Not initLoadFlag Then mChangeDetectFlag = True

    End Sub

    ''' <summary>
    ''' Removes only the first row whose name matches case-insensitively, and marks the form changed
    ''' only when a row was found. The edit groups are hidden either way.
    ''' </summary>
    Private Sub DeleteLvwUser()
        Dim iUserName As String
        Dim i As Integer

        iUserName = Trim(txtUserName.Text)
        If iUserName <> "" Then

            With LvwPCUsers

                'find the name of the user and remove it from the listview control.

                For i = 0 To .Items.Count - 1
                    If UCase(iUserName) = UCase(.Items(i).Text) Then
                        .Items(i).Remove()
                        mChangeDetectFlag = True
                        Exit For

                    End If
                Next

                GrpPCUsers.Visible = False
                GrpDeleteUser.Visible = False
            End With
        End If

    End Sub


    ''' <summary>
    ''' Only list-mode users need storing here, because database-mode changes were already written
    ''' as they were made. An empty list stores nothing.
    ''' </summary>
    Private Sub SavePCUsers()

        If mIniDBPath = "" Then


            oKPSecurMgr.Init(Me.MainConfigPathTxt.Text)

            If LvwPCUsers.Items.Count > 0 Then
                StorePCUsers()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Packs each row's first three columns (name, password, level) into a string array and hands
    ''' the whole collection to the security manager. The user ID column is not included.
    ''' </summary>
    Private Sub StorePCUsers()

        Dim aPCUserlst As Collection
        Dim uid_Name_Level() As String
        Dim idx As Integer

        aPCUserlst = New Collection

        With LvwPCUsers
            For idx = 0 To .Items.Count - 1
                ' A fresh array per row is required because the collection keeps array references;
                ' reusing one array would make every entry hold the last row.
                ReDim uid_Name_Level(2)

                uid_Name_Level(0) = .Items(idx).SubItems(0).Text
                uid_Name_Level(1) = .Items(idx).SubItems(1).Text
                uid_Name_Level(2) = .Items(idx).SubItems(2).Text

                aPCUserlst.Add(uid_Name_Level)

            Next

            oKPSecurMgr.StorePCUsers(aPCUserlst)

        End With

    End Sub

    ''' <summary>
    ''' Looks for any row whose level column equals 1. An empty list gives False. CDbl needs every
    ''' level text to be numeric.
    ''' </summary>
    Private Function CheckLevelOneUserExist() As Boolean
        Dim idx As Integer

        CheckLevelOneUserExist = False

        With LvwPCUsers
            For idx = 0 To .Items.Count - 1
                If CDbl(.Items(idx).SubItems(2).Text) = 1 Then
                    Return True
                End If
            Next

        End With

    End Function

    ''' <summary>
    ''' Decides the user mode from the chosen folder. If it contains PCUsers.mdb, the security
    ''' manager is initialized on it and the list is loaded from it. Otherwise the list is cleared
    ''' for list-mode editing. Blank or whitespace text leaves the mode unchanged.
    ''' </summary>
    Private Sub MainConfigPathTxt_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConfigPathTxt.TextChanged

        If Trim(Me.MainConfigPathTxt.Text) <> "" Then
            Dim databasepath As String
            databasepath = Me.MainConfigPathTxt.Text & "\PCUsers.mdb"

            If File.Exists(databasepath) Then ' 2nd config
                ''there is a valid main setup .mdb in this new folder
                mIniDBPath = Me.MainConfigPathTxt.Text
                oKPSecurMgr.Init(Me.MainConfigPathTxt.Text)
                LoadPCUserList()

            Else
                mIniDBPath = ""
                LvwPCUsers.Items.Clear()

            End If

        End If

    End Sub

#End Region

#Region "Resources"
    ''' <summary>
    ''' Sets captions from the assembly's resources for the current culture. Any failure ends the
    ''' Try silently, leaving the remaining captions as the designer set them.
    ''' </summary>
    Private Sub Globalize()

        Dim ci As System.Globalization.CultureInfo = System.Globalization.CultureInfo.CurrentCulture
        Dim rm As ResourceManager = New ResourceManager("KeyPro.KeyPro", GetType(frmConfigureKP).Module.Assembly)

        Try
            Me.Text = rm.GetString("0650", ci)
            TabControl1.TabPages(0).Text = rm.GetString("0651", ci)
            TabControl1.TabPages(1).Text = rm.GetString("0652", ci)
            TabControl1.TabPages(2).Text = rm.GetString("3744", ci)

            ' Tab 3 exists only when the KW tab was kept, and indexing a removed page would throw.
            If Not mCold_Start Then
                TabControl1.TabPages(3).Text = rm.GetString("3257", ci)
            End If

            GroupBox1.Text = rm.GetString("0654", ci)
            Me.KP_Rad.Text = rm.GetString("0655", ci)
            Me.AU_Rad.Text = rm.GetString("0656", ci)
            Me.GroupBox2.Text = rm.GetString("0657", ci)
            Me.ActivePath_lbl.Text = rm.GetString("0658", ci)

            GroupBox4.Text = rm.GetString("0659", ci)
            Me.Label4.Text = rm.GetString("0660", ci)
            Me.Label5.Text = rm.GetString("0661", ci)
            Me.ChangePathCmd1.Text = rm.GetString("0662", ci)
            Me.ChangePathCmd2.Text = rm.GetString("0662", ci)
            Me.ChangePathCmd3.Text = rm.GetString("0662", ci)

            'PC security user accounts
            Me.CkPWPretect.Text = rm.GetString("0663", ci)
            Me.UserName_lbl.Text = rm.GetString("0664", ci)
            Me.Access_lbl.Text = rm.GetString("0665", ci)
            GrpDeleteUser.Text = rm.GetString("0666", ci)
            Me.Label6.Text = rm.GetString("0664", ci)
            Me.ButPCAdd.Text = rm.GetString("0667", ci)
            Me.ButPCDelete.Text = rm.GetString("0668", ci)
            Me.ButDel.Text = rm.GetString("0669", ci)
            GrpPCUsers.Text = rm.GetString("2540", ci)

            Me.Label7.Text = rm.GetString("2541", ci)
            Me.Label8.Text = rm.GetString("2542", ci)
            Me.Label9.Text = rm.GetString("2543", ci)
            Me.ButPCUpdate.Text = rm.GetString("2544", ci)

            Bio_gb.Text = rm.GetString("0670", ci)
            Me.BioEnabledKP_CB.Text = rm.GetString("0671", ci)
            Me.Label2.Text = rm.GetString("0672", ci)
            Me.TestBio.Text = rm.GetString("0673", ci)

            Me.SaveCmd.Text = rm.GetString("0674", ci)
            Me.CancelCmd.Text = rm.GetString("0675", ci)
            Me.Label10.Text = rm.GetString("3258", ci)
            Me.Label1.Text = rm.GetString("3259", ci)
            Me.Label3.Text = rm.GetString("3260", ci)
            Me.Reservation_CB.Text = rm.GetString("3745", ci)
            Me.Note_CB.Text = rm.GetString("3746", ci)
            Me.UserInfo_CB.Text = rm.GetString("3750", ci)

        Catch
        End Try

    End Sub

#End Region

    Private Sub frmConfigureKP_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Load fires inside ShowDialog, after InitGUI has already removed tabs and set
        ' mCold_Start.
        Globalize()
    End Sub

    ''' <summary>
    ''' Moves the selected KW system to the excluded list and records it in the config manager at
    ''' once, not on Save. At least one system must stay included. Example: with a single included
    ''' entry selected, only the message is shown.
    ''' </summary>
    Private Sub Exclude_Cmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Exclude_Cmd.Click

        Dim kw_str As String

        kw_str = CStr(KP_Include_LB.SelectedItem)

        If (kw_str <> "") And (KP_Include_LB.Items.Count > 1) Then
            KP_Include_LB.Items.Remove(kw_str)
            KP_Exclude_LB.Items.Add(kw_str)
            oKPConfigMgr.SetKWExclusion(kw_str, True)
        ElseIf kw_str <> "" Then
            MsgBox("Can not remove last KW system!", MsgBoxStyle.Information)
        End If

    End Sub

    ''' <summary>
    ''' Moves the selected system back to the included list and records it immediately; doing
    ''' nothing when no item is selected.
    ''' </summary>
    Private Sub Include_Cmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Include_Cmd.Click

        Dim kw_str As String

        kw_str = CStr(KP_Exclude_LB.SelectedItem)

        If kw_str <> "" Then
            KP_Exclude_LB.Items.Remove(kw_str)
            KP_Include_LB.Items.Add(kw_str)
            oKPConfigMgr.SetKWExclusion(kw_str, False)

        End If

    End Sub

    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged

    End Sub
End Class
