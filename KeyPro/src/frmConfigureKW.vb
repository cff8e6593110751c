' Modal dialog that creates, edits, renames or deletes a KW entry: its name, serial number,
' connection method, transaction-gathering schedule, polling lock and email alert settings.
' Callers open it through NewKW or InitKW. Both fill the dropdowns and call StartKWConfigEdit,
' which either loads an existing entry into the controls through InitGUI or clears them for a new
' one. On OK, SaveChanges validates the tabs in a fixed order, copies the controls into a
' KWParams, raises KWSchedChange and passes the result to the shared KeyPro_ConfigMgr. btnOK_Click
' then claims polling for this PC and either creates the database for a new entry (with an
' optional SQL login and data import) or moves files for a renamed one. The Done event tells the
' caller whether to reload: True after a save or delete, False when the form closes any other way.
Imports System.Drawing.Printing.PrintDocument
Imports System.IO
Imports KeyControl.UserObjects

Public Class frmConfigureKW

    ''' <summary>
    ''' True while the form is building a new entry rather than editing a loaded one. It decides
    ''' which name check ValidateDatabaseName runs, whether OK creates a database, and whether the
    ''' SQL SA login is requested.
    ''' </summary>
    Private mNewKWFlag As Boolean
    ''' <summary>
    ''' Set by OK and by delete, so the Closing handler does not raise Done(False) on top of the
    ''' Done(True) those paths raise.
    ''' </summary>
    Private mUserCloseFlag As Boolean = False
    ''' <summary>
    ''' Name as loaded by InitGUI. ValidateDatabaseName compares against it to tell a rename from an
    ''' unchanged name.
    ''' </summary>
    Private originalKW As String
    ''' <summary>
    ''' Polling-lock state worked out in InitGUI from the loaded polling PC and lock flag.
    ''' SaveChanges and btnOK_Click read it to decide whether to write the lock flag and whether
    ''' this PC becomes the polling PC.
    ''' </summary>
    Private mKW_LockState As LockState

    ''' <summary>
    ''' Source file chosen through ImportCmd. It stays empty unless the user confirms an import, and
    ''' btnOK_Click imports only when it is non-empty and a new entry is being created.
    ''' </summary>
    Private mImportDBPath As String = ""
    ''' <summary>
    ''' Written only by oSQL_SA_Login_Done. SaveChanges refuses to save a new entry under SQL Server
    ''' while it is False.
    ''' </summary>
    Private SaAccountReady As Boolean

    ''' <summary>
    ''' Declared WithEvents so oSQL_SA_Login_Done receives the login dialog's Done event; that
    ''' handler also closes the dialog and clears this reference.
    ''' </summary>
    Private WithEvents oSQL_SA_Login As frmSQL_SA_Login

    ''' <summary>
    ''' ReInitFlag is True after a successful save or a delete, and False when the form closes
    ''' without either.
    ''' </summary>
    Public Event Done(ByVal ReInitFlag As Boolean)
    Public Event KWSchedChange(ByVal KW_Params As KWParams)

	''' <summary>
	''' Shared, so each construction of this form replaces the single manager that every instance
	''' reads and writes.
	''' </summary>
	Private Shared oKWConfigMgr As KeyPro_ConfigMgr
	''' <summary>
	''' Database manager handed in by NewKW or InitKW. It is used to create the database, add the
	''' SQL user, import data, load the SA account and open the email configuration form.
	''' </summary>
	Private oSCM_DBMgrPtr As KW_DB_Mgr

	Const mlFORM_CLOSE_TIMEOUT As Long = 120000		' 2 minutes
	Private WithEvents mtmrFormCloseTimer As System.Timers.Timer

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		' The manager is created before any load, so StartKWConfigEdit can call Init on it. Under
		' SQL Server the import button is hidden and the SQL account group is shown; otherwise
		' that group is hidden.
		oKWConfigMgr = New KeyPro_ConfigMgr
        If SQLServerFlag Then
            ImportCmd.Visible = False
            SQL_ACCOUNT_gb.Visible = True
        Else
            SQL_ACCOUNT_gb.Visible = False
        End If
	End Sub

	Private Sub txtSerialNumber_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtSerialNumber.Validating
		' Cancelling the Validating event keeps focus in the serial field until
		' ValidateSerialNumber passes, and the user sees its message box each time it fails.
		e.Cancel = Not (Me.ValidateSerialNumber)
	End Sub

	Private Sub txtName_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtName.Validating
		' Cancelling keeps focus in the name field until a non-blank name is entered.
		e.Cancel = Not (Me.ValidateName)
	End Sub

	Private Sub radDirect_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radDirect.CheckedChanged
		' Each connection radio first disables every connection input through
		' ResetCommunicationControls and then enables only its own, so only the selected method's
		' fields can be edited.
		Call ResetCommunicationControls()
		lblCommPort.Enabled = True
		txtCommPort.Enabled = True
	End Sub

	Private Sub radModem_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radModem.CheckedChanged
		Call ResetCommunicationControls()
		lblPhoneNumber.Enabled = True
		txtPhoneNumber.Enabled = True
		lblModemPort.Enabled = True
		txtModemPort.Enabled = True
	End Sub

	Private Sub radNetwork_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radNetwork.CheckedChanged
		Call ResetCommunicationControls()
		lblIPAddress.Enabled = True
		txtIPAddress1.Enabled = True
		txtIPAddress2.Enabled = True
		txtIPAddress3.Enabled = True
		txtIPAddress4.Enabled = True
	End Sub

	Private Sub radRealtime_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radRealtime.CheckedChanged
		' Real-time gathering needs no extra inputs, so clearing the frequency-specific controls
		' is all this handler does.
		Call ResetSchedulerControls()
	End Sub

	Private Sub chkEnableTransactionScheduler_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEnableTransactionScheduler.CheckedChanged
        grpTransactionScheduler.Visible = chkEnableTransactionScheduler.Checked
        Locked_CB.Visible = chkEnableTransactionScheduler.Checked
        ' Unchecking and then checking forces radRealtime's CheckedChanged to fire even when it
        ' was already checked. That clears the frequency controls and makes real-time the default
        ' each time the scheduler is toggled.
        radRealtime.Checked = False
		radRealtime.Checked = True
	End Sub


	Private Sub radPeriodically_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radPeriodically.CheckedChanged
        ' Periodic gathering shows only the period dropdown; its selected index is what
        ' SaveChanges stores.
        Call ResetSchedulerControls()
        lblPeriodically.Visible = True
        ddwnPeriod.Visible = True
	End Sub


    Private Sub radDaily_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radDaily.CheckedChanged
        Call ResetSchedulerControls()
        lblDaily.Visible = True
        ' dtpTime is shared by the daily, weekly and monthly modes. ResetSchedulerControls hides
        ' it first, and each of these handlers shows it again together with its own extra
        ' controls.
        dtpTime.Visible = True
    End Sub


    Private Sub radWeekly_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radWeekly.CheckedChanged
        Call ResetSchedulerControls()
        lblWeekly.Visible = True
        dtpTime.Visible = True
        lblOn.Visible = True
        ddwnDayofWeek.Visible = True
    End Sub


    Private Sub radMonthly_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radMonthly.CheckedChanged
        Call ResetSchedulerControls()
        lblMonthly.Visible = True
        dtpTime.Visible = True
        lblOnThe.Visible = True
        ddwnDayOfMonth.Visible = True
        lblDayOfMonth.Visible = True
    End Sub


    ''' <summary>
    ''' Returns True when the typed name may be used. A new entry checks for a clashing .mdb through
    ''' TestExistDB, which may delete that file after the user confirms. A renamed entry checks for
    ''' a clashing .kpi through TestCurrentExistKW. An unchanged name passes without touching the
    ''' disk.
    ''' </summary>
    Private Function ValidateDatabaseName(ByVal iKWName As String) As Boolean
        If mNewKWFlag Then
            Return TestExistDB(iKWName)
        ElseIf originalKW <> iKWName Then
            Return TestCurrentExistKW(iKWName)
        Else
            Return True
        End If
    End Function


    ''' <summary>
    ''' Accepts the trimmed text only when it is non-empty and IsNumeric accepts it; both failures
    ''' show the same message. For example, "  1234 " passes, while "" and "12a" fail.
    ''' </summary>
    Private Function ValidateSerialNumber() As Boolean
        Dim ErrMsg As String
        Dim SerialNumber As String
        ErrMsg = gf_Get_GlobalString("0757")
        SerialNumber = Trim(Me.txtSerialNumber.Text)
        If SerialNumber.Length > 0 Then
            If Not (IsNumeric(SerialNumber)) Then
            MessageBox.Show(ErrMsg, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
            Else
                Return True
            End If
        Else
            MessageBox.Show(ErrMsg, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If
    End Function


    ''' <summary>
    ''' Checks only that the trimmed name is non-empty; dots and spaces are already blocked as they
    ''' are typed by txtName_KeyPress.
    ''' </summary>
    Private Function ValidateName() As Boolean
        Dim sName As String
        sName = Trim(txtName.Text)
        If sName.Length = 0 Then
            Dim ErrMsg As String
            ErrMsg = gf_Get_GlobalString("0756")
            MessageBox.Show(ErrMsg, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If
        Return True
    End Function


    Private Function ValidateCommPort() As Boolean
        Dim bValidPort As Boolean = True
        Dim sTemp As String

        sTemp = Trim(txtCommPort.Text)
        If sTemp.Length = 0 Then
            bValidPort = False
        End If

        If Not (IsNumeric(sTemp)) Then
            bValidPort = False
        End If

        If Not (bValidPort) Then
            Dim ErrMsg As String
            ErrMsg = gf_Get_GlobalString("0755")
            MessageBox.Show(ErrMsg, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

        Return bValidPort
    End Function


    ''' <summary>
    ''' Requires only non-blank text; the number's format is not examined.
    ''' </summary>
    Private Function ValidatePhoneNumber() As Boolean
        Dim sTemp As String
        Dim ErrMsg As String
        ErrMsg = gf_Get_GlobalString("0754")

        sTemp = Trim(txtPhoneNumber.Text)

        If sTemp.Length = 0 Then
            MessageBox.Show(ErrMsg, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        Else
            Return True
        End If
    End Function


    ''' <summary>
    ''' The modem port must be non-empty and numeric, and the same message is shown for either
    ''' failure.
    ''' </summary>
    Private Function ValidateModemPort() As Boolean
		Dim sTemp As String
		Dim ErrMsg As String
		sTemp = Trim(txtModemPort.Text)
		ErrMsg = gf_Get_GlobalString("0753")

		If sTemp.Length = 0 Then
			MessageBox.Show(ErrMsg, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
			Return False
		End If

		If Not (IsNumeric(sTemp)) Then
			MessageBox.Show(ErrMsg, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
			Return False
		End If
		Return True
	End Function


	''' <summary>
	''' Every octet field is checked before anything is reported, so a single message covers any
	''' number of bad fields. Each field is tested only for being non-empty and numeric.
	''' </summary>
	Private Function ValidateIPAddress() As Boolean
		Dim bValidIPAddress As Boolean = True
		Dim ErrMsg As String


		Dim sTemp1 As String = Trim(txtIPAddress1.Text)
		If sTemp1.Length = 0 Then
			bValidIPAddress = False
		End If
		If Not (IsNumeric(sTemp1)) Then
			bValidIPAddress = False
		End If


		Dim sTemp2 As String = Trim(txtIPAddress2.Text)
		If sTemp2.Length = 0 Then
			bValidIPAddress = False
		End If
		If Not (IsNumeric(sTemp2)) Then
			bValidIPAddress = False
		End If


		Dim sTemp3 As String = Trim(txtIPAddress3.Text)
		If sTemp3.Length = 0 Then
			bValidIPAddress = False
		End If
		If Not (IsNumeric(sTemp3)) Then
			bValidIPAddress = False
		End If


		Dim sTemp4 As String = Trim(txtIPAddress4.Text)
		If sTemp4.Length = 0 Then
			bValidIPAddress = False
		End If
		If Not (IsNumeric(sTemp4)) Then
			bValidIPAddress = False
		End If

		If Not (bValidIPAddress) Then
			ErrMsg = gf_Get_GlobalString("0752")
			MessageBox.Show(ErrMsg, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
		End If
		Return bValidIPAddress

	End Function

    ''' <summary>
    ''' Runs the save, then the steps that follow it. SaveChanges must succeed before polling is
    ''' claimed or any file or database work is done.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim SQLUser As String
        Dim SQLUserpw As String

        Dim iKWConfig As New KWParams
        ' For a new entry under SQL Server, the SA login dialog runs modally first. Its Done
        ' handler sets SaAccountReady, which SaveChanges reads after ShowDialog returns.
        If SQLServerFlag And mNewKWFlag Then
            oSQL_SA_Login = New frmSQL_SA_Login
            oSQL_SA_Login.ShowDialog()
        End If
        mUserCloseFlag = True
        ' The remote port and polling lock are carried over from the loaded entry, because
        ' SaveChanges sets them only for some cases: a new entry, LAN with port 0, or certain lock
        ' states.
        iKWConfig.mIPRemotePort = oKWConfigMgr.KW_Info.mIPRemotePort
        iKWConfig.mPollingLock = oKWConfigMgr.KW_Info.mPollingLock

		Dim bSaveOK As Boolean
		bSaveOK = Me.SaveChanges(iKWConfig)

		' On failure the form stays open, on the tab and field that SaveChanges selected.
		If Not bSaveOK Then
			Exit Sub
		End If

        If chkEnableTransactionScheduler.Checked Then
            ' This PC becomes the polling PC when it already holds the lock or polls, or when no
            ' PC polls. When another PC polls without a lock, this PC takes over only if the lock
            ' box is checked. LOCKED_BY_OTHER_PC never leads to a claim.
            If mKW_LockState = LockState.LOCKED_BY_THIS_PC  Or mKW_LockState = LockState.UNLOCKED_NOT_POLLED  Or mKW_LockState = LockState.UNLOCKED_NOT_POLLED  Or mKW_LockState = LockState.UNLOCKED_NOT_POLLED  Or mKW_LockState = LockState.UNLOCKED_POLLED_BY_THIS_PC Then
                oKWConfigMgr.SetPollingPCID(iKWConfig.mKWName, oKWConfigMgr.KeyPro_Info.mPCID)
            ElseIf mKW_LockState = LockState.UNLOCKED_POLLED_BY_OTHER_PC And (Locked_CB.Checked) Then
                oKWConfigMgr.SetPollingPCID(iKWConfig.mKWName, oKWConfigMgr.KeyPro_Info.mPCID)
            End If
        End If

		' bSaveOK is always True by this point, so this branch depends only on new-entry mode. It
		' creates the database, optionally adds the SQL login and imports, then returns before the
		' rename step.
		If bSaveOK And mNewKWFlag Then
			oSCM_DBMgrPtr.NewDatabase(oKWConfigMgr.KeyPro_Info.mMainConfigPath, iKWConfig.mKWName)
            If SQLServerFlag Then
                SQLUser = oKWConfigMgr.SimpleCrypt(iKWConfig.mSQLKW_ID, False)
                SQLUserpw = oKWConfigMgr.SimpleCrypt(iKWConfig.mSQLKW_PW, False)
                oSCM_DBMgrPtr.ExcuteSQLADDUser(SQLUser, SQLUserpw, iKWConfig.mKWName)
            End If
            If mImportDBPath <> "" Then
                ' DBini is given the same path and name that NewDatabase just used, and it runs
                ' before ImportMDBData reads the chosen file.
                oSCM_DBMgrPtr.DBini(oKWConfigMgr.KeyPro_Info.mMainConfigPath, iKWConfig.mKWName)
                ' A True result shows string 2510 with a warning icon and False shows string 2514
                ' with an error icon; the entry is kept either way.
                If oSCM_DBMgrPtr.ImportMDBData(mImportDBPath) Then
                    Dim ErrMsg As String
                    ErrMsg = gf_Get_GlobalString("2510")
                    MessageBox.Show(ErrMsg, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Else
                    Dim ErrMsg As String
                    ErrMsg = gf_Get_GlobalString("2514")
                    MessageBox.Show(ErrMsg, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End If

			RaiseEvent Done(True)
			Me.Close()
			Exit Sub
		End If

        ' KPIII KW mdb file needed to be removed and rename if KW name changes
        If (iKWConfig.mKWName <> oKWConfigMgr.KW_Info.mKWName) And (Not mNewKWFlag) Then
            ' For a renamed entry, SaveChanges has already saved the configuration under the new
            ' name; these steps delete the old .kpi and move the old .mdb. Example: renaming North
            ' to South under path P deletes P\North.kpi and renames P\North.mdb to P\South.mdb.
            Dim Path As String = oKWConfigMgr.KeyPro_Info.mMainConfigPath + "\"
            Dim oldKW As String
            Dim oldMDB As String
            Dim newMDB As String
            oldKW = Path + oKWConfigMgr.KW_Info.mKWName + ".kpi"

            ' delete KW kpi file
            Kill(oldKW)

            ' rename and kw mdb file
            oldMDB = Path + oKWConfigMgr.KW_Info.mKWName + ".mdb"
            newMDB = Path + iKWConfig.mKWName + ".mdb"
            Rename(oldMDB, newMDB)

        End If

        RaiseEvent Done(True)
		Me.Close()
    End Sub

	''' <summary>
	''' Validates the tabs in order (name, SQL login, name clash, serial, connection) and then fills
	''' in the schedule, lock, SA and email settings. Each early Exit Function returns False,
	''' because the function's return value has not been set before the final Return. Data is saved
	''' and KWSchedChange raised only when every check passed.
	''' </summary>
	Private Function SaveChanges(ByVal KWConfig As KWParams) As Boolean
		Dim bSuccessFlag As Boolean = True
        Dim bValidated As Boolean
		Dim ComStr As String
		Dim bSaveOK As Boolean = True

		If mNewKWFlag Then
			' New entries start with remote port 3001; an edit keeps the value btnOK_Click copied
			' from the loaded entry.
			KWConfig.mIPRemotePort = 3001
		End If

		' First Test Name
		bValidated = Me.ValidateName()
		If bValidated Then
			KWConfig.mKWName = Me.txtName.Text
		Else
			' Failures switch to the tab holding the bad field and put the cursor in it, so the
			' user lands where the correction is needed.
			TabControl1.SelectedIndex = 0
			TabControl1.SelectedTab.Show()
			Call txtName.Select()
            bSaveOK = False
            Exit Function
        End If
        ' Under SQL Server both login fields are required, and they are copied into the
        ' configuration as typed.
        If SQLServerFlag Then
            If SA_Login_txt.Text = "" Or SA_PW_txt.Text = "" Then
                MsgBox("Please enter a SQL Login and Password for this system")
                bSaveOK = False
                Exit Function
            End If
            KWConfig.mSQLKW_ID = SA_Login_txt.Text
            KWConfig.mSQLKW_PW = SA_PW_txt.Text
        End If


        ' A failure here returns without switching tabs; the check functions have already shown
        ' their own message or prompt.
        bValidated = Me.ValidateDatabaseName(KWConfig.mKWName)
		If bValidated = False Then
			Exit Function
		End If

		' Second SerialNumber
		bValidated = Me.ValidateSerialNumber()
		If bValidated Then
			KWConfig.mSerial = Me.txtSerialNumber.Text
		Else
			TabControl1.SelectedIndex = 0
			TabControl1.SelectedTab.Show()
			Call txtSerialNumber.Select()
			bSaveOK = False
            Exit Function

		End If

		' Third Enrollment Station Parameter
		If Me.EnrollStationCB.Checked Then
			KWConfig.mEnrollmentStation = True
		Else
			KWConfig.mEnrollmentStation = False
		End If


		' Communication Parameters
        If radDirect.Checked Then
            If txtCommPort.Text = "" Then
                ComStr = gf_Get_GlobalString("0747")
                MsgBox(ComStr, MsgBoxStyle.Information)
                TabControl1.SelectedIndex = 1
                TabControl1.SelectedTab.Show()
                Call txtCommPort.Select()
                bSaveOK = False
                Exit Function
            Else
                KWConfig.mConnectionType = KWConnectionModeType.Direct
                ' This branch checks only for empty text. Val reads the leading numeric part, so
                ' "4" and "4x" both give port 4.
                KWConfig.mCommPort = CInt(Val(txtCommPort.Text))
            End If
        ElseIf radModem.Checked Then
			KWConfig.mConnectionType = KWConnectionModeType.Modem
			bValidated = Me.ValidatePhoneNumber
			If bValidated Then
				KWConfig.mModemDial = Trim(txtPhoneNumber.Text)
			Else
				ComStr = gf_Get_GlobalString("0748")
				MsgBox(ComStr, MsgBoxStyle.Information)
				TabControl1.SelectedIndex = 1
				TabControl1.SelectedTab.Show()
				Call txtPhoneNumber.Select()
				bSaveOK = False
				Exit Function
			End If

			bValidated = Me.ValidateModemPort
			If bValidated Then
				' The modem port is saved through SavePCModemPort rather than in KWConfig; InitGUI
				' reads it back from KeyProParams.mModemPort.
				oKWConfigMgr.SavePCModemPort(CInt(Val(txtModemPort.Text)))
			Else
				ComStr = gf_Get_GlobalString("0749")
				MsgBox(ComStr, MsgBoxStyle.Information)
				TabControl1.SelectedIndex = 1
				TabControl1.SelectedTab.Show()
				Call txtModemPort.Select()
				bSaveOK = False
				Exit Function
			End If
		ElseIf radNetwork.Checked Then
			bValidated = Me.ValidateIPAddress
			If bValidated Then
				KWConfig.mConnectionType = KWConnectionModeType.LAN

				Dim ipString As String

                ipString = Trim(txtIPAddress1.Text) & "." & Trim(txtIPAddress2.Text) & "." & Trim(txtIPAddress3.Text) & "." & Trim(txtIPAddress4.Text)
                KWConfig.mIpAddress = Trim(ipString)

				' A zero port carried over from the loaded entry is replaced by 3001.
				If KWConfig.mIPRemotePort = 0 Then
					KWConfig.mIPRemotePort = 3001
				End If

			Else
				ComStr = gf_Get_GlobalString("0750")
				MsgBox(ComStr, MsgBoxStyle.Information)
				TabControl1.SelectedIndex = 1
				TabControl1.SelectedTab.Show()
				Call txtIPAddress1.Select()
				bSaveOK = False
                Exit Function
			End If
		Else
			ComStr = gf_Get_GlobalString("0751")
			MsgBox(ComStr, MsgBoxStyle.Information)
			TabControl1.SelectedIndex = 1
			TabControl1.SelectedTab.Show()
			bSaveOK = False
            Exit Function
        End If

        ' Each frequency writes only the fields it uses; the others keep whatever values the
        ' loaded entry had.
        If chkEnableTransactionScheduler.Checked Then
            KWConfig.mTransDownload = True

            KWConfig.oTransSchedulerInfo.mActivated = True

            If radRealtime.Checked Then
                KWConfig.oTransSchedulerInfo.mFreq = KWSchedulerParams.TransGatheringFreq.ONLINE
                KWConfig.oTransSchedulerInfo.mPeriodicMinRate = 1
            ElseIf radPeriodically.Checked Then
                KWConfig.oTransSchedulerInfo.mFreq = KWSchedulerParams.TransGatheringFreq.PERIODIC
                ' The dropdown index is stored, not the item text, so the item order in
                ' InitializeDropdowns defines what each saved value means.
                KWConfig.oTransSchedulerInfo.mPeriodicType = ddwnPeriod.SelectedIndex
                KWConfig.oTransSchedulerInfo.mPeriodicMinRate = KWConfig.GetPeriodidRate()
            ElseIf radDaily.Checked Then
                KWConfig.oTransSchedulerInfo.mFreq = KWSchedulerParams.TransGatheringFreq.DAILY
                ' Only the hour and minute of the picker are stored, so its date part never
                ' matters.
                KWConfig.oTransSchedulerInfo.mHour = dtpTime.Value.Hour
                KWConfig.oTransSchedulerInfo.mMin = dtpTime.Value.Minute
            ElseIf radWeekly.Checked Then
                KWConfig.oTransSchedulerInfo.mFreq = KWSchedulerParams.TransGatheringFreq.WEEKLY
                KWConfig.oTransSchedulerInfo.mWeekDay = ddwnDayofWeek.SelectedIndex
                KWConfig.oTransSchedulerInfo.mHour = dtpTime.Value.Hour
                KWConfig.oTransSchedulerInfo.mMin = dtpTime.Value.Minute
            ElseIf radMonthly.Checked Then
                KWConfig.oTransSchedulerInfo.mFreq = KWSchedulerParams.TransGatheringFreq.MONTHLY
                ' The index is zero-based: day 1 is stored as 0 and day 31 as 30, and InitGUI
                ' restores it through SelectedIndex.
                KWConfig.oTransSchedulerInfo.mMonthDay = ddwnDayOfMonth.SelectedIndex
                KWConfig.oTransSchedulerInfo.mHour = dtpTime.Value.Hour
                KWConfig.oTransSchedulerInfo.mMin = dtpTime.Value.Minute
            End If
        Else
            KWConfig.mTransDownload = False
            KWConfig.oTransSchedulerInfo.mActivated = False
        End If


        ' The lock flag is written only in these three states. In UNLOCKED_NOT_POLLED or
        ' LOCKED_BY_OTHER_PC, mPollingLock keeps the value btnOK_Click copied from the loaded
        ' entry.
        If mKW_LockState = LockState.LOCKED_BY_THIS_PC Or mKW_LockState = LockState.UNLOCKED_POLLED_BY_THIS_PC Or mKW_LockState = LockState.UNLOCKED_POLLED_BY_OTHER_PC Then
            If Locked_CB.Checked Then
                KWConfig.mPollingLock = True
            Else
                KWConfig.mPollingLock = False

            End If
        End If

        ' Mod: 10906 - KPIII SP5 - return to last screen when check for missing AT requirements such as SQL account and when exiting wizard from New KW cmd.
        If SQLServerFlag And mNewKWFlag Then
            If Not (SaAccountReady) Then
                bSaveOK = False
                MsgBox("Please Enter SA account name and PW to create database.")
            End If
        End If


        ' An SMTP server is required only while email alerts are enabled.
        If EmailAlert_CB.Checked And SMTP_Mail_txt.Text = "" Then
            MsgBox("Please Enter SMTP Mail Server ")
            bSaveOK = False
        End If
        If bSaveOK Then

            ' The server text is saved in both branches, so it survives turning alerts off and on
            ' again.
            If EmailAlert_CB.Checked Then
                KWConfig.mEmailAlarmConfigFlag = True
                KWConfig.mSMTPServer = SMTP_Mail_txt.Text
            Else
                KWConfig.mEmailAlarmConfigFlag = False
                KWConfig.mSMTPServer = SMTP_Mail_txt.Text
            End If

            ' Listeners receive the full configuration before SaveKW_Config_Params writes it.
            RaiseEvent KWSchedChange(KWConfig)

            oKWConfigMgr.SaveKW_Config_Params(KWConfig)
        End If

        Return bSaveOK
    End Function

    ''' <summary>
    ''' Puts the form into new-entry mode, fills the dropdowns and clears the controls through
    ''' StartKWConfigEdit with no name, then shows the dialog modally. The name length limit here
    ''' depends on SQLServerFlag: 12 without SQL Server, 20 with it.
    ''' </summary>
    Public Function NewKW(ByVal DBMgrPtr As KW_DB_Mgr) As Boolean
        mNewKWFlag = True
        oSCM_DBMgrPtr = DBMgrPtr
        InitializeDropdowns()
        StartKWConfigEdit()

        If Not (SQLServerFlag) Then
            ImportCmd.Visible = True
            ImportCmd.Enabled = True
            txtName.MaxLength = 12
        Else
            ImportCmd.Visible = False
            ImportCmd.Enabled = False
            txtName.MaxLength = 20
        End If
        Me.ShowDialog()

    End Function


    ''' <summary>
    ''' Asks for confirmation with a message built from strings 0744 and 0745 around the entry name.
    ''' On Yes it deletes the entry's .kpi, reinitialises the manager, closes the form and raises
    ''' Done(True); the shown code leaves the .mdb in place.
    ''' </summary>
    Private Sub DelKW_Cmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DelKW_Cmd.Click
        Dim sKWName As String
        Dim ErrMsg, ErrMsg1 As String
        Dim oMsgBox As System.Windows.Forms.DialogResult
        sKWName = oKWConfigMgr.KW_Info.mKWName
        ErrMsg = gf_Get_GlobalString("0744")
        ErrMsg1 = gf_Get_GlobalString("0745")

        oMsgBox = MessageBox.Show(ErrMsg & sKWName & " " & ErrMsg1, gf_Get_GlobalString("0746"), MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
        If oMsgBox = Windows.Forms.DialogResult.Yes Then
            Dim iFullPath As String

            ' The separator here is "/", while the other paths in this form use "\"; Windows file
            ' calls accept either.
            iFullPath = oKWConfigMgr.KeyPro_Info.mMainConfigPath & "/" & oKWConfigMgr.KW_Info.mKWName & ".kpi"
            Kill(iFullPath)
            oKWConfigMgr.Init()
            mUserCloseFlag = True
            Me.Close()
            RaiseEvent Done(True)
        End If

    End Sub


    ''' <summary>
    ''' Switches an open form into new-entry mode without refilling the dropdowns, disables delete
    ''' so the cleared form cannot delete anything, and returns to the first tab.
    ''' </summary>
    Private Sub NewKW_Cmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewKW_Cmd.Click
        mNewKWFlag = True
        StartKWConfigEdit()
        DelKW_Cmd.Enabled = False
        EnrollStationCB.Checked = False
        If Not (SQLServerFlag) Then
            ImportCmd.Visible = True
            ImportCmd.Enabled = True
        End If
        TabControl1.SelectedIndex = 0
        TabControl1.SelectedTab.Show()
    End Sub

    ''' <summary>
    ''' Returns True when no database file with this name exists, or when one exists and the user
    ''' agrees to delete it; it returns False when the user declines. The name gets ".mdb" appended
    ''' unless it already ends with that extension, ignoring case.
    ''' </summary>
    Private Function TestExistDB(ByVal iKWName As String) As Boolean

        Dim ErrMsg, ErrMsg1 As String
        Dim iFileName, iPath, filespec As String
        Dim file As String
        Dim mReply As Microsoft.VisualBasic.MsgBoxResult
        ErrMsg = gf_Get_GlobalString("0742")
        ErrMsg1 = gf_Get_GlobalString("0743")

        iPath = oKWConfigMgr.KeyPro_Info.mMainConfigPath
        iFileName = iKWName

        ' Mid with only a start position returns the last character; a trailing backslash is added
        ' only when it is missing, so both path forms give the same file spec.
        If Mid(iPath, Len(iPath)) <> "\" Then
            iPath = iPath & "\"
        End If

        ' Names shorter than four characters cannot already end in ".mdb", so they always get it.
        ' For example, "abc" becomes "abc.mdb", "Site.MDB" stays unchanged and "Site1" becomes
        ' "Site1.mdb".
        If Len(iFileName) < 4 Then
            iFileName = iFileName & ".mdb"
        Else
            If UCase$(Mid$(iFileName, Len(iFileName) - 3)) <> ".MDB" Then
                iFileName = iFileName & ".mdb"
            End If
        End If

        filespec = iPath & iFileName

        ' Returns filename specified by filespec.
        file = Dir$(filespec, FileAttribute.Normal)


        If file <> "" Then
            ' The prompt offers to replace the existing file: Yes deletes it and accepts the name.
            ' DialogResult.Yes and MsgBoxResult.Yes share the value 6, so comparing the two works.
            mReply = MessageBox.Show(ErrMsg & iKWName, ErrMsg1, MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
            If mReply = MsgBoxResult.Yes Then
                Kill(PathName:=filespec)
                Return True
            Else
                Return False
            End If
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Used when an existing entry is renamed: the new name is rejected, with message 0741, if a
    ''' .kpi file of that name already exists. The extension handling matches TestExistDB, but uses
    ''' ".kpi".
    ''' </summary>
    Private Function TestCurrentExistKW(ByVal iName As String) As Boolean

        Dim ErrMsg As String
        Dim filespec, iPath As String
        Dim file As String
        iPath = oKWConfigMgr.KeyPro_Info.mMainConfigPath
        If Mid(iPath, Len(iPath)) <> "\" Then
            iPath = iPath & "\"
        End If

        If Len(iName) < 4 Then
            iName = iName & ".kpi"
        Else
            If UCase$(Mid$(iName, Len(iName) - 3)) <> ".KPI" Then
                iName = iName & ".kpi"
            End If
        End If

        filespec = iPath & iName
        ' Returns filename specified by filespec.
        file = Dir$(filespec, FileAttribute.Normal)

        If file = "" Then
            Return True
        Else
            ErrMsg = gf_Get_GlobalString("0741")
            MessageBox.Show(ErrMsg, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If


    End Function

    ''' <summary>
    ''' Rebuilds all three schedule dropdowns and selects the first item of each. Because
    ''' SaveChanges stores indexes rather than text, the order of the items here defines what every
    ''' saved schedule value means.
    ''' </summary>
    Private Sub InitializeDropdowns()
        Dim sDay As String, sHours As String, sMinutes As String
        Dim sTime As String
        sHours = gf_Get_GlobalString("0738")
        sMinutes = gf_Get_GlobalString("0739")
        sDay = gf_Get_GlobalString("0740")

        ' Each period label is a number followed by one of the resource strings 0738, 0739 or
        ' 0740; the index of the selected label is what is saved as mPeriodicType.
        With ddwnPeriod
            .Items.Clear()
            .Items.Add("3 " & sHours)
            .Items.Add("5 " & sHours)
            .Items.Add("10 " & sHours)
            .Items.Add("15 " & sHours)
            .Items.Add("30 " & sHours)
            .Items.Add("1 " & sDay)
            .Items.Add("2 " & sMinutes)
            .Items.Add("4 " & sMinutes)
            .Items.Add("8 " & sMinutes)
            .Items.Add("12 " & sMinutes)
            .SelectedIndex = 0
        End With
        ' Indexes 0 to 6 are saved as mWeekDay, in the order of resource keys 2562 to 2568.
        With ddwnDayofWeek
            .Items.Clear()
            sTime = gf_Get_GlobalString("2562")
            .Items.Add(sTime)		' Sun
            sTime = gf_Get_GlobalString("2563")
            .Items.Add(sTime)		' Mon
            sTime = gf_Get_GlobalString("2564")
            .Items.Add(sTime)		' Tue
            sTime = gf_Get_GlobalString("2565")
            .Items.Add(sTime)
            sTime = gf_Get_GlobalString("2566")
            .Items.Add(sTime)
            sTime = gf_Get_GlobalString("2567")
            .Items.Add(sTime)
            sTime = gf_Get_GlobalString("2568")
            .Items.Add(sTime)

            .SelectedIndex = 0
        End With

        With ddwnDayOfMonth
            Dim lDay As Long
            .Items.Clear()
            ' Days 1 to 31 sit at indexes 0 to 30.
            For lDay = 1 To 31
                .Items.Add(lDay)
            Next
            .SelectedIndex = 0
        End With
    End Sub

	''' <summary>
	''' Disables every connection input; the radio handlers call this first and then re-enable only
	''' their own group.
	''' </summary>
	Private Sub ResetCommunicationControls()
        lblCommPort.Enabled = False
        txtCommPort.Enabled = False

		lblPhoneNumber.Enabled = False
		txtPhoneNumber.Enabled = False

		lblModemPort.Enabled = False
		txtModemPort.Enabled = False

		lblIPAddress.Enabled = False
		txtIPAddress1.Enabled = False
		txtIPAddress2.Enabled = False
		txtIPAddress3.Enabled = False
		txtIPAddress4.Enabled = False
	End Sub

	''' <summary>
	''' Hides every frequency-specific control; each frequency radio handler calls this and then
	''' shows its own set.
	''' </summary>
	Private Sub ResetSchedulerControls()
        lblPeriodically.Visible = False
        ddwnPeriod.Visible = False

		lblDaily.Visible = False
        dtpTime.Visible = False

        lblWeekly.Visible = False
        dtpTime.Visible = False
        lblOn.Visible = False
        ddwnDayofWeek.Visible = False

        lblMonthly.Visible = False
        dtpTime.Visible = False
        lblOnThe.Visible = False
        ddwnDayOfMonth.Visible = False
        lblDayOfMonth.Visible = False
    End Sub

    ''' <summary>
    ''' Does the same hiding as ResetSchedulerControls, and also unchecks the scheduler. If it was
    ''' checked, its CheckedChanged handler then hides the group and re-selects real-time.
    ''' </summary>
    Private Sub ZeroSchedulerControls()
        chkEnableTransactionScheduler.Checked = False
        lblPeriodically.Visible = False
        ddwnPeriod.Visible = False

        lblDaily.Visible = False
        dtpTime.Visible = False

        lblWeekly.Visible = False
        dtpTime.Visible = False
        lblOn.Visible = False
        ddwnDayofWeek.Visible = False

        lblMonthly.Visible = False
        dtpTime.Visible = False
        lblOnThe.Visible = False
        ddwnDayOfMonth.Visible = False
        lblDayOfMonth.Visible = False
    End Sub

    ''' <summary>
    ''' Opens the form modally to edit the named entry; StartKWConfigEdit decides whether the load
    ''' succeeded or whether the form falls back to new-entry mode.
    ''' </summary>
    Public Sub InitKW(ByVal KW As String, ByVal DBMgrPtr As KW_DB_Mgr)
        oSCM_DBMgrPtr = DBMgrPtr
        InitializeDropdowns()
        StartKWConfigEdit(KW)
        Me.ShowDialog()
    End Sub

    ''' <summary>
    ''' When LoadKW_Config_Params succeeds for the name, the form enters edit mode and InitGUI fills
    ''' the controls. Otherwise it enters new-entry mode, and both the controls and the manager's
    ''' KW_Info fields are cleared.
    ''' </summary>
    Public Sub StartKWConfigEdit(Optional ByVal KWName As String = "")
        oKWConfigMgr.Init()
        Me.Text = gf_Get_GlobalString("0700")

        If oKWConfigMgr.LoadKW_Config_Params(KWName) Then
            mNewKWFlag = False

            '' Mod: 10830A KPIII SP5 - Changing KW name is only recommended for NW versions.
            '' Comments: Unlike SPC counting through NW, renaming a KW is not recommendable for SPC
            ''			  unless it is a stand alone software.
            '' Conclusion: For SP5, only allow renaming KW name in KP12 software
            ''				  (which is a stand alone version).
            If SQLServerFlag Then
                ' Under SQL Server the name of an existing entry cannot be changed, so the rename
                ' path in btnOK_Click is reached only without SQL Server.
                txtName.Enabled = False
            Else
                txtName.Enabled = True
            End If

            Call InitGUI(oKWConfigMgr.KW_Info, oKWConfigMgr.KeyPro_Info)
            Me.Text = Me.Text & "   <" & KWName & ">"
        Else
            ' for new KW site
            If TabControl1.TabPages.Count = 3 Then
                TabControl1.TabPages.Remove(TabControl1.TabPages.Item(3))
            End If
            mNewKWFlag = True
            ' Clearing mTransDownload means a new entry starts with the scheduler off.
            oKWConfigMgr.KW_Info.mTransDownload = False

            Call InitializeDropdowns()
            Me.radDirect.Checked = False
            Me.radModem.Checked = False
            Me.radNetwork.Checked = False

            Call ResetCommunicationControls()
            Call ZeroSchedulerControls()

            Me.txtName.Text = ""
            Me.txtSerialNumber.Text = ""
            Me.txtCommPort.Text = ""
            Me.SA_Login_txt.Text = ""
            Me.SA_PW_txt.Text = ""
            Me.txtIPAddress1.Text = ""
            Me.txtIPAddress2.Text = ""
            Me.txtIPAddress3.Text = ""
            Me.txtIPAddress4.Text = ""

            ' Clear the KeyInfo val
            oKWConfigMgr.KW_Info.mKWName = ""
            oKWConfigMgr.KW_Info.mSerial = ""
            oKWConfigMgr.KW_Info.mCommPort = 0
            ' New entries default to remote port 3001, the same value SaveChanges uses.
            oKWConfigMgr.KW_Info.mIPRemotePort = 3001

            txtName.Enabled = True

            If Not (SQLServerFlag) Then
                ImportCmd.Visible = True
                ImportCmd.Enabled = True
            Else
                ImportCmd.Visible = False
                ImportCmd.Enabled = False
            End If
        End If
    End Sub


    ''' <summary>
    ''' Copies a loaded configuration into the controls and derives mKW_LockState from the polling
    ''' PC and lock flag. The connection and scheduler radios are set here, so their CheckedChanged
    ''' handlers also run.
    ''' </summary>
    Private Sub InitGUI(ByVal KWConfig As KWParams, ByVal KPConfig As KeyProParams)
        If SQLServerFlag Then
            txtName.MaxLength = 12
        Else
            txtName.MaxLength = 20
        End If

        txtName.Text = KWConfig.mKWName
        ' Recorded so ValidateDatabaseName can tell whether the name was changed.
        originalKW = KWConfig.mKWName


        EnrollStationCB.Checked = KWConfig.mEnrollmentStation
        If mNewKWFlag Then
            txtName.Select()
            If Not (SQLServerFlag) Then
                ImportCmd.Visible = True
                ImportCmd.Enabled = True
            End If
        Else
            ImportCmd.Visible = False
            ImportCmd.Enabled = False
        End If
        txtSerialNumber.Text = KWConfig.mSerial

        If SQLServerFlag Then
            SA_Login_txt.Text = KWConfig.mSQLKW_ID
            SA_PW_txt.Text = KWConfig.mSQLKW_PW
        End If

        Select Case KWConfig.mConnectionType
            Case KWConnectionModeType.Direct
                radDirect.Checked = True
                ' The comm port is not stored in KWParams; it is looked up through
                ' GetPCDirectConectCommport, keyed on the serial number converted by Val and CLng.
                txtCommPort.Text = oKWConfigMgr.GetPCDirectConectCommport(CLng(Val(KWConfig.mSerial)))
            Case KWConnectionModeType.Modem
                radModem.Checked = True
                txtPhoneNumber.Text = KWConfig.mModemDial
                ' The modem port comes from the KeyPro settings, where SavePCModemPort writes it.
                txtModemPort.Text = KPConfig.mModemPort
            Case KWConnectionModeType.LAN
                radNetwork.Checked = True
                txtIPAddress1.Text = 0
                txtIPAddress2.Text = 0
                txtIPAddress3.Text = 0
                txtIPAddress4.Text = 0
                Dim ipString As String
                Dim ipArray As String()
                ipString = KWConfig.mIpAddress
                ipArray = Split(ipString, ".", 4, CompareMethod.Text)
                txtIPAddress1.Text = ipArray(0)
                txtIPAddress2.Text = ipArray(1)
                txtIPAddress3.Text = ipArray(2)
                txtIPAddress4.Text = ipArray(3)
        End Select

        If KWConfig.mTransDownload Then
            Me.chkEnableTransactionScheduler.Checked = True

            Select Case KWConfig.oTransSchedulerInfo.mFreq
                Case KWSchedulerParams.TransGatheringFreq.ONLINE
                    radRealtime.Checked = True

                Case KWSchedulerParams.TransGatheringFreq.PERIODIC
                    radPeriodically.Checked = True
                    ddwnPeriod.SelectedIndex = KWConfig.oTransSchedulerInfo.mPeriodicType

                Case KWSchedulerParams.TransGatheringFreq.DAILY
                    radDaily.Checked = True
                    ' Only the hour and minute matter, because SaveChanges reads back only
                    ' dtpTime.Value.Hour and Minute; the fixed calendar day is arbitrary.
                    dtpTime.Value = New Date(2003, 11, 8, KWConfig.oTransSchedulerInfo.mHour, KWConfig.oTransSchedulerInfo.mMin, 0)

                Case KWSchedulerParams.TransGatheringFreq.WEEKLY
                    radWeekly.Checked = True
                    ddwnDayofWeek.SelectedIndex = KWConfig.oTransSchedulerInfo.mWeekDay
                    dtpTime.Value = New Date(2003, 11, 8, KWConfig.oTransSchedulerInfo.mHour, KWConfig.oTransSchedulerInfo.mMin, 0)

                Case KWSchedulerParams.TransGatheringFreq.MONTHLY
                    radMonthly.Checked = True
                    ddwnDayOfMonth.SelectedIndex = KWConfig.oTransSchedulerInfo.mMonthDay
                    dtpTime.Value = New Date(2003, 11, 8, KWConfig.oTransSchedulerInfo.mHour, KWConfig.oTransSchedulerInfo.mMin, 0)

            End Select

            ' Same polling PC as this PC: LOCKED_BY_THIS_PC or UNLOCKED_POLLED_BY_THIS_PC, with
            ' the controls enabled. Another PC with the lock set: the scheduler controls are
            ' disabled and the state is LOCKED_BY_OTHER_PC. Another PC without the lock:
            ' UNLOCKED_POLLED_BY_OTHER_PC. Transaction download off: UNLOCKED_NOT_POLLED.
            If KWConfig.mPollingPC_ID = KPConfig.mPCID Then
                chkEnableTransactionScheduler.Enabled = True
                Locked_CB.Enabled = True
                If KWConfig.mPollingLock Then
                    mKW_LockState = LockState.LOCKED_BY_THIS_PC
                    Me.Locked_CB.Checked = True
                    Lock_lbl.Text = gf_Get_GlobalString("0734")
                Else
                    mKW_LockState = LockState.UNLOCKED_POLLED_BY_THIS_PC
                    Me.Locked_CB.Checked = False
                    Lock_lbl.Text = gf_Get_GlobalString("0735")
                End If
            Else
                If KWConfig.mPollingLock Then
                    chkEnableTransactionScheduler.Enabled = False
                    grpTransactionScheduler.Enabled = False
                    Locked_CB.Enabled = False
                    Lock_lbl.Text = gf_Get_GlobalString("0736")
                    mKW_LockState = LockState.LOCKED_BY_OTHER_PC
                Else
                    Lock_lbl.Text = gf_Get_GlobalString("0737")
                    mKW_LockState = LockState.UNLOCKED_POLLED_BY_OTHER_PC
                End If
            End If
        Else
            mKW_LockState = LockState.UNLOCKED_NOT_POLLED
        End If

		' The SMTP server text is loaded only when alerts are on; when they are off, the email
		' controls are just disabled.
		Me.EmailAlert_CB.Checked = (KWConfig.mEmailAlarmConfigFlag)
		If Me.EmailAlert_CB.Checked = False Then
			Me.SMTP_Mail_txt.Enabled = False
			Me.ConfigureEMail_Cmd.Enabled = False

		Else
			Me.SMTP_Mail_txt.Text = KWConfig.mSMTPServer
			Me.ConfigureEMail_Cmd.Enabled = True
		End If

    End Sub

    ''' <summary>
    ''' Raises Done(False) only when neither OK nor delete set mUserCloseFlag, so the caller learns
    ''' that nothing changed.
    ''' </summary>
    Private Sub frmConfigureKW_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If Not (mUserCloseFlag) Then
            RaiseEvent Done(False)

        End If
    End Sub

    ''' <summary>
    ''' When mTotalKWCount is zero, cancelling closes the form and also ends the application.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        If oKWConfigMgr.mTotalKWCount > 0 Then
            Close()
        Else
            Me.Close()
            Application.Exit()
        End If

    End Sub

    ''' <summary>
    ''' The new-entry button is usable only while the first tab is selected.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        If TabControl1.SelectedIndex = 0 Then
            NewKW_Cmd.Enabled = True
        Else
            NewKW_Cmd.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Dots and spaces are rejected as they are typed; the name becomes the base of the file names
    ''' &lt;name&gt;.kpi and &lt;name&gt;.mdb.
    ''' </summary>
    Private Sub txtName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtName.KeyPress
        If e.KeyChar = "." Or e.KeyChar = " " Then
            e.Handled = True
        Else
            e.Handled = False
        End If
    End Sub

    ''' <summary>
    ''' Loads captions from the "KeyPro.KeyPro" resources for the current culture. The fourth tab is
    ''' captioned only when it exists, and the form is returned to the first tab. This runs from the
    ''' Load handler, after any earlier changes to the tabs.
    ''' </summary>
    Private Sub Globalize()
		Dim rm As New System.Resources.ResourceManager("KeyPro.KeyPro", GetType(frmConfigureKW).Module.Assembly)

        TabControl1.TabPages(0).Text = rm.GetString("0701", System.Globalization.CultureInfo.CurrentCulture)
        TabControl1.TabPages(1).Text = rm.GetString("0702", System.Globalization.CultureInfo.CurrentCulture)
        TabControl1.TabPages(2).Text = rm.GetString("0703", System.Globalization.CultureInfo.CurrentCulture)
		If TabControl1.TabPages.Count > 3 Then
			TabControl1.TabPages(3).Text = rm.GetString("3150", System.Globalization.CultureInfo.CurrentCulture)
		End If

		Label1.Text = rm.GetString("0704", System.Globalization.CultureInfo.CurrentCulture)
		KWName_lbl.Text = rm.GetString("0705", System.Globalization.CultureInfo.CurrentCulture)			' *KeyWatcher Name:
		SN_lbl.Text = rm.GetString("0706", System.Globalization.CultureInfo.CurrentCulture)				' *Serial Number:
		EnrollStationCB.Text = rm.GetString("0707", System.Globalization.CultureInfo.CurrentCulture)		' *Enrollment Station
		Label2.Text = rm.GetString("0708", System.Globalization.CultureInfo.CurrentCulture)				'  *Choose the method Key-Pro will use to connect with the KeyWatcher.

		radDirect.Text = rm.GetString("0709", System.Globalization.CultureInfo.CurrentCulture)			' *Direct (Comm Port)
		lblCommPort.Text = rm.GetString("0710", System.Globalization.CultureInfo.CurrentCulture)			' *Comm Port #:
		radModem.Text = rm.GetString("0711", System.Globalization.CultureInfo.CurrentCulture)				' *Modem
		lblPhoneNumber.Text = rm.GetString("0712", System.Globalization.CultureInfo.CurrentCulture)			' *Phone Number
		lblModemPort.Text = rm.GetString("0713", System.Globalization.CultureInfo.CurrentCulture)			' *Modem Port#
		radNetwork.Text = rm.GetString("0714", System.Globalization.CultureInfo.CurrentCulture)			' *Network (LAN)
		lblIPAddress.Text = rm.GetString("0715", System.Globalization.CultureInfo.CurrentCulture)			' *IP Address


		lblHeader.Text = rm.GetString("0716", System.Globalization.CultureInfo.CurrentCulture)
		chkEnableTransactionScheduler.Text = rm.GetString("0717", System.Globalization.CultureInfo.CurrentCulture)	' *Auto Transaction Gathering
		Locked_CB.Text = rm.GetString("0718", System.Globalization.CultureInfo.CurrentCulture)					'  *Lock to this PC
		radRealtime.Text = rm.GetString("0719", System.Globalization.CultureInfo.CurrentCulture)			' *Real-time transaction collection
		radPeriodically.Text = rm.GetString("0720", System.Globalization.CultureInfo.CurrentCulture)		' *Periodically
		radDaily.Text = rm.GetString("0721", System.Globalization.CultureInfo.CurrentCulture)				' *Daily
		radWeekly.Text = rm.GetString("0722", System.Globalization.CultureInfo.CurrentCulture)
		radMonthly.Text = rm.GetString("0723", System.Globalization.CultureInfo.CurrentCulture)

		lblMonthly.Text = rm.GetString("0724", System.Globalization.CultureInfo.CurrentCulture)
		lblOnThe.Text = rm.GetString("0725", System.Globalization.CultureInfo.CurrentCulture)
		lblDayOfMonth.Text = rm.GetString("0726", System.Globalization.CultureInfo.CurrentCulture)
		lblOn.Text = rm.GetString("0727", System.Globalization.CultureInfo.CurrentCulture)
		NewKW_Cmd.Text = rm.GetString("0728", System.Globalization.CultureInfo.CurrentCulture)				' *Add New KW
		DelKW_Cmd.Text = rm.GetString("0729", System.Globalization.CultureInfo.CurrentCulture)				' *Delete KW
		btnCancel.Text = rm.GetString("0730", System.Globalization.CultureInfo.CurrentCulture)				'*Cancel
		btnOK.Text = rm.GetString("0731", System.Globalization.CultureInfo.CurrentCulture)
		lblWeekly.Text = rm.GetString("0732", System.Globalization.CultureInfo.CurrentCulture)
		lblDaily.Text = rm.GetString("0733", System.Globalization.CultureInfo.CurrentCulture)
		ImportCmd.Text = rm.GetString("2515", System.Globalization.CultureInfo.CurrentCulture)
		EmailAlert_CB.Text = rm.GetString("3151", System.Globalization.CultureInfo.CurrentCulture)
		Label8.Text = rm.GetString("3152", System.Globalization.CultureInfo.CurrentCulture)
		ConfigureEMail_Cmd.Text = rm.GetString("3153", System.Globalization.CultureInfo.CurrentCulture)
		lblPeriodically.Text = rm.GetString("0758", System.Globalization.CultureInfo.CurrentCulture)
		TabControl1.SelectedIndex = 0
		TabControl1.SelectedTab.Show()

	End Sub

    Private Sub frmConfigureKW_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call Globalize()
    End Sub

    ''' <summary>
    ''' The import is only recorded here, after confirmation and file selection; btnOK_Click
    ''' performs it once the new database has been created. The caption change shows that an import
    ''' is pending.
    ''' </summary>
    Private Sub ImportCmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportCmd.Click
        Dim iSelectorForm As New dlgFileFolderSeletor
        Dim sPath As String
        Dim ImportConfirm As Boolean
        ImportConfirm = ConfirmImportDB()
        If ImportConfirm Then
            sPath = iSelectorForm.SelectMDBFileItem
            mImportDBPath = sPath
            ImportCmd.Text = "Import Pending"
        End If
    End Sub

    ''' <summary>
    ''' Joins the two confirmation strings into one prompt and returns True only for Yes.
    ''' </summary>
    Private Function ConfirmImportDB() As Boolean
        Dim DBConfirm1 As String
        Dim DBConfirm2 As String
        Dim DBConfirm As String
        DBConfirm1 = gf_Get_GlobalString("2507")
        DBConfirm2 = gf_Get_GlobalString("2508")
        DBConfirm = DBConfirm1 & DBConfirm2


        Dim Reply As MsgBoxResult
        Reply = MessageBox.Show(DBConfirm, gsAPPLICATION_NAME, MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
        If Reply = MsgBoxResult.Yes Then
            Return True
        Else
            Return False
        End If
    End Function
	''' <summary>
	''' The SA account counts as ready only when the dialog was not cancelled and both fields are
	''' non-empty; LoadSaAccount then receives them along with the configured SQL server name. The
	''' dialog is closed and released, so the next OK creates a fresh one.
	''' </summary>
	Private Sub oSQL_SA_Login_Done(ByVal UID As String, ByVal PW As String, ByVal CancelFlag As Boolean) Handles oSQL_SA_Login.Done
        If Not (CancelFlag) Then
            If Not (UID = "") And Not (PW = "") Then
                SaAccountReady = True
                oSCM_DBMgrPtr.LoadSaAccount(oKWConfigMgr.KeyPro_Info.mSQLServerName, UID, PW)
            Else
                SaAccountReady = False
            End If
        Else
            SaAccountReady = False
        End If
        oSQL_SA_Login.Close()
        oSQL_SA_Login = Nothing
    End Sub

	''' <summary>
	''' The SMTP field and the email configuration button are enabled only while alerts are checked.
	''' </summary>
	Private Sub EmailAlert_CB_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EmailAlert_CB.CheckedChanged
		If EmailAlert_CB.Checked = True Then
			SMTP_Mail_txt.Enabled = True
			ConfigureEMail_Cmd.Enabled = True

		Else
			SMTP_Mail_txt.Enabled = False
			ConfigureEMail_Cmd.Enabled = False

		End If
	End Sub

	''' <summary>
	''' Opens the email settings modelessly, for the name currently typed rather than the saved
	''' name.
	''' </summary>
	Private Sub ConfigureEMail_Cmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConfigureEMail_Cmd.Click
		Dim oConfigEmailForm As New frm_EMail_Config
		oConfigEmailForm.Init(oSCM_DBMgrPtr, txtName.Text, oKWConfigMgr.KeyPro_Info.mMainConfigPath)
		oConfigEmailForm.Show()
	End Sub

	''' <summary>
	''' Only digits and backspace (ChrW(8)) reach the box. A typed "." is suppressed but moves focus
	''' to the next octet, so an address can be typed straight through; the last field moves focus
	''' to OK.
	''' </summary>
	Private Sub txtIPAddress1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtIPAddress1.KeyPress
		If Char.IsNumber(e.KeyChar) Or e.KeyChar = ChrW(8) Then
			e.Handled = False
		Else
			e.Handled = True
		End If
		If CStr(e.KeyChar) = "." Then
			txtIPAddress2.Focus()
		End If
	End Sub

	Private Sub txtIPAddress2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtIPAddress2.KeyPress
		If Char.IsNumber(e.KeyChar) Or e.KeyChar = ChrW(8) Then
			e.Handled = False
		Else
			e.Handled = True
		End If
		If CStr(e.KeyChar) = "." Then
			txtIPAddress3.Focus()
		End If
	End Sub

	Private Sub txtIPAddress3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtIPAddress3.KeyPress
		If Char.IsNumber(e.KeyChar) Or e.KeyChar = ChrW(8) Then
			e.Handled = False
		Else
			e.Handled = True
		End If
		If CStr(e.KeyChar) = "." Then
			txtIPAddress4.Focus()
		End If
	End Sub

	Private Sub txtIPAddress4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtIPAddress4.KeyPress
		If Char.IsNumber(e.KeyChar) Or e.KeyChar = ChrW(8) Then
			e.Handled = False
		Else
			e.Handled = True
		End If
		If CStr(e.KeyChar) = "." Then
			btnOK.Focus()
		End If
	End Sub
End Class
