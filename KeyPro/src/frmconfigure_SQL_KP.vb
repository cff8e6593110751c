' Runs a modal dialog for editing the SQL Server connection, config folder, biometric port,
' feature switches and the PC user list, then writes them through the config manager and security
' manager. Init loads the config, fills the controls through InitGUI and shows the dialog. If the
' config manager reports anything other than NoErrors or NoKWIni, the form starts in
' connection-check mode: Test_Cmd, or leaving the first tab, must pass a server check before users
' load. User edits either go straight to the security manager or stay in the list view until save,
' depending on whether mIniDBPath is empty. Saving runs ValidateSettings, stores the params and
' closes the form, and the Closing handler raises Done with a flag telling the caller whether to
' reinitialise.
Option Strict Off
Option Explicit On

Imports System.IO
Imports VB = Microsoft.VisualBasic
Imports System.Text
Imports System.Resources
Imports System.Globalization
Public Class frmConfigure_SQL_KP
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Folder picker used by ChangePathCmd1 to choose the main config path.
	''' </summary>
	Private odlgFileFolderSelector As dlgFileFolderSeletor
	''' <summary>
	''' Raised from the Closing handler. It carries True when the close follows a successful save,
	''' and False when changes were discarded or nothing was saved.
	''' </summary>
	Public Event Done(ByVal ReInitFlag As Boolean)
	Private oKPConfigMgr As KeyPro_ConfigMgr
	Private oKP_FP_Mgr As New CFP_Mgr
	' Security Class
	Private oKPSecurMgr As KP_SecurityMgr
	''' <summary>
	''' Declared WithEvents so oSQL_SA_Login_Done receives the SA login dialog's Done event.
	''' </summary>
	Private WithEvents oSQL_SA_Login As frmSQL_SA_Login
	
	''' <summary>
	''' Set by any edit. InitGUI clears it at the end because filling the text boxes fires
	''' ServerFields_TextChanged, which is not guarded by initLoadFlag.
	''' </summary>
	Private mChangeDetectFlag As Boolean
	''' <summary>
	''' Set only by a successful SaveSettings just before it closes the form, so the Closing handler
	''' skips the unsaved-changes prompt.
	''' </summary>
	Private mUserCloseFlag As Boolean = False
	''' <summary>
	''' True only while InitGUI fills controls, so CkPWPretect_CheckedChanged does not count the
	''' load as a user change.
	''' </summary>
	Private initLoadFlag As Boolean
	Private mInitSetupFlag As Boolean
	''' <summary>
	''' An empty value means list-view mode: users are edited in LvwPCUsers and stored on save. Any
	''' other value means each add or delete goes directly to the security manager.
	''' RootDBConnectiond switches between these modes.
	''' </summary>
	Private mIniDBPath As String
	''' <summary>
	''' True when Init found the config unusable. Cleared by RootDBConnectiond once a server check
	''' passes; while it is set, tab changes and saves demand a connection test.
	''' </summary>
	Dim CheckconnectionFlag As Boolean
	''' <summary>
	''' Whether the root database is reachable. ValidateSettings refuses to save, or offers to
	''' create the database, while it is False.
	''' </summary>
	Dim ServerRootDBExist As Boolean
	
	Public Sub New()
		MyBase.New()
		InitializeComponent()
		oKPConfigMgr = New KeyPro_ConfigMgr
		odlgFileFolderSelector = New dlgFileFolderSeletor
	End Sub
	
	Private Sub frmSQLConfigureKP_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
		Dim ErrMsg As String
		Dim response As MsgBoxResult
		Dim ReInitFlag As Boolean = True
		
		' Prompts only for unsaved edits on a close the user started. A close that comes from
		' SaveSettings already has mUserCloseFlag set.
		If (mChangeDetectFlag) And (Not mUserCloseFlag) Then
			ErrMsg = gf_Get_GlobalString("0687")
			response = MsgBox(ErrMsg, MsgBoxStyle.YesNo + MsgBoxStyle.Critical + MsgBoxStyle.DefaultButton2, gsAPPLICATION_NAME)
			If response = MsgBoxResult.Yes Then
				ReInitFlag = True
				Call SaveSettings()
				' SaveSettings sets mUserCloseFlag only when validation passed. If it is still
				' False, the save failed, so the close is cancelled and the dialog stays open.
				If Not mUserCloseFlag Then
					e.Cancel = True
					Exit Sub
				End If
			Else
				ReInitFlag = False
			End If
		Else
			' A plain cancel with no changes reports False, so the caller does not reinitialise.
			If Not mUserCloseFlag Then ReInitFlag = False
		End If
		RaiseEvent Done(ReInitFlag)
	End Sub
	
	Public Sub Init(ByRef oScuriPtr As KP_SecurityMgr, ByVal InitSetupFlag As Boolean)
		Dim retVal As KeyPro_ConfigMgr.InitStatus
		
		mInitSetupFlag = InitSetupFlag
		' Init must run before KeyPro_Info is read. mIniDBPath copies the stored main config path,
		' which decides the list-view or direct user mode.
		retVal = oKPConfigMgr.Init
		mIniDBPath = oKPConfigMgr.KeyPro_Info.mMainConfigPath
		oKPSecurMgr = oScuriPtr
		' A usable config loads the user list at once and hides the test button. Any other status
		' shows Test_Cmd and leaves the list empty until a connection check passes.
		If (retVal = KeyPro_ConfigMgr.InitStatus.NoErrors) Or (retVal = KeyPro_ConfigMgr.InitStatus.NoKWIni) Then
			InitGUI(oKPConfigMgr.KeyPro_Info)
			Call LoadPCUserList()
			ServerRootDBExist = True
			Test_Cmd.Visible = False
			' ShowDialog blocks, so Init returns only after the form has closed and Done has been
			' raised.
			Me.ShowDialog()
		Else
			CheckconnectionFlag = True
			ServerRootDBExist = False
			Test_Cmd.Visible = True
			InitGUI(oKPConfigMgr.KeyPro_Info)
			Me.ShowDialog()
		End If
	End Sub
	
	Private Sub InitGUI(ByVal KP_Info As KeyProParams)
		
		Dim UserDataPath As String
		Dim UserBasePath As String
		Dim sPath As String
		Dim BFlag As Boolean = True
		
		' Keeps CkPWPretect_CheckedChanged from flagging the programmatic check-state changes
		' below.
		initLoadFlag = True
		sPath = Application.StartupPath
		MainConfigPathTxt.Text = KP_Info.mMainConfigPath
		SQL_Server_txt.Text = KP_Info.mSQLServerName
		SA_Login_txt.Text = KP_Info.mSQLRoot_ID
		SA_PW_txt.Text = KP_Info.mSQLRoot_PW
		' With no stored path, the default is the startup folder plus KW_Config, created if
		' missing. BFlag is always True, so a trailing backslash is added first: a startup path of
		' C:\App becomes C:\App\KW_Config. The SA fields are blanked as well.
		If KP_Info.mMainConfigPath = "" Then
			If BFlag Then
				If Not sPath.EndsWith("\") Then
					sPath = sPath & "\"
				End If
			Else
				If sPath.EndsWith("\") Then
					sPath = Strings.Left(sPath, Len(sPath) - 1)
				End If
			End If
			UserBasePath = sPath
			UserDataPath = UserBasePath & "KW_Config"
			
			If Not System.IO.Directory.Exists(UserDataPath) Then
				MkDir(UserDataPath)
			End If
			MainConfigPathTxt.Text = UserDataPath
			SA_Login_txt.Text = ""
			SA_PW_txt.Text = ""
		End If
		If KP_Info.mPCBioMetricEnabled Then
			BioEnabledKP_CB.Checked = True
			KP_BiometricPort_Txt.Text = KP_Info.mPCBiometricPort.ToString
		Else
			KP_BiometricPort_Txt.Text = ""
			KP_BiometricPort_Txt.Enabled = False
			BioEnabledKP_CB.Checked = False
		End If
		Select Case KP_Info.mKWType
			Case KeyProParams.KW_Flavor.KW
				KP_Rad.Checked = True
			Case KeyProParams.KW_Flavor.AB
				AU_Rad.Checked = True
		End Select
		' Cleared after the text assignments above, because those fired ServerFields_TextChanged.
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
		' Removes the fourth tab page. Globalize labels only pages 0 to 2.
		TabControl1.TabPages.Remove(TabControl1.TabPages.Item(3))
		initLoadFlag = False
	End Sub
	
	Private Sub SaveSettings()
		Dim oKP_Info As KeyProParams
		
		oKP_Info = New KeyProParams
		' On validation failure nothing is saved, and mUserCloseFlag stays False, which the
		' Closing handler reads as a failed save.
		If ValidateSettings Then
			'Either valid SQL Server or Local Root DB
			oKP_Info.mMainConfigPath = MainConfigPathTxt.Text
			oKP_Info.mSQLServerName = SQL_Server_txt.Text
			oKP_Info.mSQLRoot_ID = SA_Login_txt.Text
			oKP_Info.mSQLRoot_PW = SA_PW_txt.Text
			If BioEnabledKP_CB.Checked Then
				oKP_Info.mPCBioMetricEnabled = True
				' Val returns 0 for empty or non-numeric text, so a blank port is saved as 0.
				oKP_Info.mPCBiometricPort = CInt(Val(KP_BiometricPort_Txt.Text))
			Else
				oKP_Info.mPCBioMetricEnabled = False
				oKP_Info.mPCBiometricPort = 0
			End If
			If KP_Rad.Checked Then
				oKP_Info.mKWType = KeyProParams.KW_Flavor.KW
			ElseIf AU_Rad.Checked Then
				oKP_Info.mKWType = KeyProParams.KW_Flavor.AB
			Else
				oKP_Info.mKWType = KeyProParams.KW_Flavor.KW
			End If
			' These params have no controls on this form, so they are copied from the loaded
			' config to keep them through the save.
			oKP_Info.mPageBreak = oKPConfigMgr.KeyPro_Info.mPageBreak
			oKP_Info.mModemPort = oKPConfigMgr.KeyPro_Info.mModemPort
			oKP_Info.mPollingCt = oKPConfigMgr.KeyPro_Info.mPollingCt
			oKP_Info.mBaudRate = oKPConfigMgr.KeyPro_Info.mBaudRate
			oKP_Info.mDebug = oKPConfigMgr.KeyPro_Info.mDebug
			oKP_Info.mPCID = oKPConfigMgr.KeyPro_Info.mPCID
			If CkPWPretect.CheckState = CheckState.Checked Then
				oKP_Info.mPWSystem = True
				' Also pushes the password-protection switch into the security manager right away,
				' not only into the saved params.
				oKPSecurMgr.KWPrectionSystem = True
			Else
				oKP_Info.mPWSystem = False
				oKPSecurMgr.KWPrectionSystem = False
			End If
			If Reservation_CB.CheckState = CheckState.Checked Then
				oKP_Info.mReservation_Feature = True
			Else
				oKP_Info.mReservation_Feature = False
			End If
			If Note_CB.CheckState = CheckState.Checked Then
				oKP_Info.mNote_Feature = True
			Else
				oKP_Info.mNote_Feature = False
			End If
			If UserInfo_CB.CheckState = CheckState.Checked Then
				oKP_Info.mHideUserInfoTab = True
			Else
				oKP_Info.mHideUserInfoTab = False
			End If
			oKPConfigMgr.SaveKeyPro_Params(oKP_Info)
			' Stores users only in list-view mode. In direct mode each change was already written.
			Call SavePCUsers()
			' Must be set before Close so the Closing handler neither prompts nor cancels, and
			' reports True.
			mUserCloseFlag = True
			Me.Close()
		End If
	End Sub
	
	Private Function ValidateSettings() As Boolean
		Dim iMsg As String
		
		' Checks run in order: server name, login, password, root database, then the level-one
		' user rule. The first failure shows a message, selects the first tab and returns False.
		ValidateSettings = False
		If SQL_Server_txt.Text = "" Then
			iMsg = "Please enter the SQL Server name."
			MsgBox(iMsg, MsgBoxStyle.Information)
			TabControl1.SelectedIndex = 0
			TabControl1.SelectedTab.Show()
			SQL_Server_txt.Select()
			ValidateSettings = False
			Exit Function
		End If
		If SA_Login_txt.Text = "" Then
			iMsg = "Please enter the SQL Login Name."
			MsgBox(iMsg, MsgBoxStyle.Information)
			TabControl1.SelectedIndex = 0
			TabControl1.SelectedTab.Show()
			SA_Login_txt.Select()
			ValidateSettings = False
			Exit Function
		End If
		If SA_PW_txt.Text = "" Then
			iMsg = "Please enter the SQL Login PW."
			MsgBox(iMsg, MsgBoxStyle.Information)
			TabControl1.SelectedIndex = 0
			TabControl1.SelectedTab.Show()
			SA_PW_txt.Select()
			ValidateSettings = False
			Exit Function
		End If
		' With an unchecked connection, saving is refused outright. Otherwise the root database is
		' missing: the modal SA login dialog lets oSQL_SA_Login_Done try to create it, and the
		' result is then re-read from the security manager. This path returns without the
		' level-one check below.
		If Not ServerRootDBExist Then
			If CheckconnectionFlag Then
				MsgBox("Please test the Server connection before saving.",  ,  )
				ValidateSettings = False
				Exit Function
			End If
			MsgBox("The Velvevel SQL instance does not exist on the SQL server. Please Enter SA name and PW to Create root DB.",  ,  )
			oSQL_SA_Login = New frmSQL_SA_Login
			oSQL_SA_Login.ShowDialog()
			ServerRootDBExist = oKPSecurMgr.RootDBCNN
			If ServerRootDBExist Then
				ValidateSettings = True
				Exit Function
			Else
				ValidateSettings = False
				Exit Function
			End If
		End If
		' With password protection on, the list must hold at least one user whose level is 1.
		If CkPWPretect.CheckState = CheckState.Checked Then
			ValidateSettings = CheckLevelOneUserExist
			If Not ValidateSettings Then
				iMsg = gf_Get_GlobalString("0686")
				MsgBox(iMsg, MsgBoxStyle.Information)
				Exit Function
			End If
		Else
			ValidateSettings = True
			Exit Function
		End If
		
	End Function
	
	Private Sub LoadPCUserList()
		Dim UserDt As DataTable
		Dim oRow As DataRow
		Dim sTmp As String
		Dim oItem As ListViewItem
		
		' Row columns 1, 2 and 3 become the item text and the first two subitems. Column 0 is kept
		' as subitem 3, which LvwPCUsers_Click reads back as the ID in direct mode.
		UserDt = oKPSecurMgr.PCUsers()
		With LvwPCUsers
			.BeginUpdate()
			.Items.Clear()
			For Each oRow In UserDt.Rows
				sTmp = CStr(oRow.Item(1))
				oItem = New ListViewItem(sTmp)
				.Items.Add(oItem)
				
				sTmp = CStr(oRow.Item(2))
				oItem.SubItems.Add(sTmp)
				
				sTmp = CStr(oRow.Item(3))
				oItem.SubItems.Add(sTmp)
				'UserID is last field
				sTmp = CStr(oRow.Item(0))
				oItem.SubItems.Add(sTmp)
			Next oRow
			.EndUpdate()
		End With
	End Sub
	
	Private Sub LvwPCUsers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LvwPCUsers.Click
		
		' Fills the edit group from the clicked row. LbUID becomes non-empty, which switches
		' ButPCUpdate to edit instead of add.
		Call clearPCUsers()
		GrpDeleteUser.Visible = False
		If LvwPCUsers.SelectedItems.Count > 0 Then
			GrpPCUsers.Visible = True
			GrpPCUsers.Text = gf_Get_GlobalString("0680")
			
			txtPCUser.Text = LvwPCUsers.SelectedItems(0).Text()
			TxtPW.Text = LvwPCUsers.SelectedItems(0).SubItems(1).Text
			CombPCUserLevel.Text = LvwPCUsers.SelectedItems(0).SubItems(2).Text
			'Get ID
			If mIniDBPath <> "" Then
				LbUID.Text = LvwPCUsers.SelectedItems(0).SubItems(3).Text
			Else
				LbUID.Text = CStr(LvwPCUsers.SelectedItems(0).Index)
			End If
		Else
			GrpPCUsers.Visible = False
			Exit Sub
			
		End If
		
	End Sub
	
	Private Sub LvwPCUsers_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LvwPCUsers.SelectedIndexChanged
		' Acts only when the selection is cleared, hiding both groups. A new selection is handled
		' by the Click handler.
		If LvwPCUsers.SelectedItems.Count > 0 Then Exit Sub
		Call clearPCUsers()
		GrpPCUsers.Visible = False
		GrpDeleteUser.Visible = False
	End Sub
	
	Private Sub clearPCUsers()
		
		txtPCUser.Text = ""
		TxtPW.Text = ""
		CombPCUserLevel.SelectedIndex = -1
		LbUID.Text = ""
	End Sub
	
	Private Sub ButPCAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButPCAdd.Click
		' Clearing LbUID puts the update handlers in add mode.
		Call clearPCUsers()
		GrpPCUsers.Visible = True
		GrpPCUsers.Text = "Add User"
		GrpDeleteUser.Visible = False
		LvwPCUsers.Visible = True
		txtPCUser.Focus()
	End Sub
	
	Private Sub ButPCUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButPCUpdate.Click
		Dim ErrMsg As String
		Dim sUser As String
		Dim sPW As String
		Dim lUID As Integer
		Dim sAccessLevel As String
		Dim User_Exist As Boolean
		
		
		' List-view mode edits only the list. Nothing is written until save.
		If mIniDBPath = "" Then
			Call UpdateLvwUsers()
			Exit Sub
		End If
		
		' Add and New
		If Trim(txtPCUser.Text) <> "" Then 'User Name check
			' An empty LbUID means a new user, checked by name against the list. An existing user
			' is checked by the security manager with its ID, so its own name is not counted as a
			' duplicate.
			If LbUID.Text = "" Then 'New User
				User_Exist = NewUserExist(Trim(txtPCUser.Text))
			Else 'Old user
				User_Exist = oKPSecurMgr.UserExist(CLng(LbUID.Text), Trim(txtPCUser.Text))
			End If
			If User_Exist Then
				ErrMsg = gf_Get_GlobalString("0679")
				MsgBox(ErrMsg, MsgBoxStyle.Information)
				Exit Sub
			Else
				If Trim(TxtPW.Text) <> "" Then 'PW Check
					If CombPCUserLevel.SelectedIndex > -1 Then ' User Access Level Check
						' Val of an empty label gives 0, so a new user is passed to Add_User with
						' ID 0. The level combo text must convert with CInt.
						lUID = CInt(Val(LbUID.Text))
						sUser = Trim(txtPCUser.Text)
						sPW = Trim(TxtPW.Text)
						sAccessLevel = CombPCUserLevel.Text
						Call oKPSecurMgr.Add_User(lUID, sUser, sPW, CInt(sAccessLevel))
						
						' Reloads from the security manager so the list and its stored IDs match
						' what was written.
						Call LoadPCUserList()
						'New User Add
						
						GrpPCUsers.Visible = False
						GrpDeleteUser.Visible = False
					Else
						ErrMsg = gf_Get_GlobalString("0678")
						MsgBox(ErrMsg, MsgBoxStyle.Information)
					End If
				Else
					' No PW entered
					ErrMsg = gf_Get_GlobalString("0677")
					MsgBox(ErrMsg, MsgBoxStyle.Information)
				End If
			End If
		Else
			'User Name not entered or invalid
			ErrMsg = gf_Get_GlobalString("0676")
			MsgBox(ErrMsg, MsgBoxStyle.Information)
		End If
	End Sub
	
	Private Sub UpdateLvwUsers()
		Dim iMsg As String
		Dim iUser As String
		Dim iPw As String
		Dim i As Integer
		Dim oItem As ListViewItem
		
		iUser = Trim(txtPCUser.Text)
		iPw = Trim(TxtPW.Text)
		If iUser = "" Then
			iMsg = gf_Get_GlobalString("0676")
			MsgBox(iMsg, MsgBoxStyle.Information)
			Exit Sub
		End If
		If iPw = "" Then
			iMsg = gf_Get_GlobalString("0677")
			MsgBox(iMsg, MsgBoxStyle.Information)
			Exit Sub
		End If
		If CombPCUserLevel.SelectedIndex < 0 Then
			iMsg = gf_Get_GlobalString("0678")
			MsgBox(iMsg, MsgBoxStyle.Information)
			Exit Sub
		End If
		' Check for Invalid UserName
		If CheckinValidUser(iUser) Then
			iMsg = gf_Get_GlobalString("0679")
			MsgBox(iMsg, MsgBoxStyle.Information)
			Exit Sub
		End If
		' Add appends a row whose fourth subitem is the item count after the add. For example,
		' with two rows, the new third row gets "3".
		If LbUID.Text = "" Then 'Add
			With LvwPCUsers
				.BeginUpdate()
				oItem = New ListViewItem(iUser)
				.Items.Add(oItem)
				oItem.SubItems.Add(iPw)
				oItem.SubItems.Add(CombPCUserLevel.Text)
				oItem.SubItems.Add(CStr(.Items.Count))
				.EndUpdate()
			End With
		Else
			' Edit rewrites the row whose index was put in LbUID by LvwPCUsers_Click.
			i = CInt(Val(LbUID.Text))
			With LvwPCUsers
				.Items.Item(i).SubItems.Item(0).Text = iUser
				.Items.Item(i).SubItems.Item(1).Text = iPw
				.Items.Item(i).SubItems.Item(2).Text = CombPCUserLevel.Text
			End With
		End If
		' Marks the list as changed so closing without saving prompts.
		mChangeDetectFlag = True
		
		GrpPCUsers.Visible = False
		GrpDeleteUser.Visible = False
		
	End Sub
	
	''' <summary>
	''' Case-insensitive duplicate-name check. In add mode any match counts. In edit mode only a
	''' match on a row other than the one in LbUID counts: editing row 1 to the name of row 0
	''' returns True. With no match the result stays False.
	''' </summary>
	Private Function CheckinValidUser(ByVal iUser As String) As Boolean
		Dim i As Integer
		Dim bNewUserExist As Boolean
		
		If LbUID.Text = "" Then
			bNewUserExist = NewUserExist(Trim(txtPCUser.Text))
			CheckinValidUser = bNewUserExist
		Else
			For i = 0 To LvwPCUsers.Items.Count - 1
				If UCase(iUser) = UCase(Trim(LvwPCUsers.Items.Item(i).Text)) And i <> CDbl(LbUID.Text) Then
					CheckinValidUser = True
					Exit For
				End If
			Next
		End If
	End Function
	
	''' <summary>
	''' Compares case-insensitively against trimmed row text and returns False when no row matches
	''' or the list is empty. Callers trim the name they pass in.
	''' </summary>
	Private Function NewUserExist(ByVal iName As String) As Boolean
		Dim i As Integer
		With LvwPCUsers
			For i = 0 To .Items.Count - 1
				If UCase(iName) = UCase(Trim(.Items.Item(i).Text)) Then
					NewUserExist = True
					Exit Function
				End If
			Next
		End With
	End Function
	
	
	Private Sub ButPCDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButPCDelete.Click
		GrpPCUsers.Visible = False
		GrpDeleteUser.Visible = True
		LvwPCUsers.Visible = True
		txtUserName.Text = ""
		txtUserName.Focus()
	End Sub
	
	Private Sub ButDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButDel.Click
		' In direct mode the user is deleted by name through the security manager and the list is
		' reloaded. An empty name does nothing.
		If mIniDBPath = "" Then
			Call DeleteLvwUser()
			Exit Sub
		End If
		
		If Trim(txtUserName.Text) <> "" Then 'Name check
			Call oKPSecurMgr.Del_User(Trim(txtUserName.Text))
			Call LoadPCUserList()
			GrpPCUsers.Visible = False
			GrpDeleteUser.Visible = False
		End If
	End Sub
	
	Private Sub ServerFields_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SQL_Server_txt.TextChanged, SA_Login_txt.TextChanged, SA_PW_txt.TextChanged
		mChangeDetectFlag = True
	End Sub
	
	Private Sub CkPWPretect_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CkPWPretect.CheckedChanged
		If Not initLoadFlag Then
			mChangeDetectFlag = True
		End If
	End Sub
	
	Private Sub DeleteLvwUser()
		Dim iUser As String
		Dim i As Integer
		
		iUser = Trim(txtUserName.Text)
		If iUser = "" Then Exit Sub
		With LvwPCUsers
			For i = 0 To .Items.Count - 1
				' Removes only the first case-insensitive match. Unlike NewUserExist, the row text
				' is not trimmed here. When no row matches, the list and change flag are
				' unchanged.
				If UCase(iUser) = UCase(.Items.Item(i).Text) Then
					.Items.Item(i).Remove()
					mChangeDetectFlag = True
					Exit For
				End If
				
			Next
		End With
		GrpPCUsers.Visible = False
		GrpDeleteUser.Visible = False
	End Sub
	
	Private Sub SavePCUsers()
		
		' Only list-view mode stores users here. An empty list skips StorePCUsers, but
		' clearSAAccount still runs.
		If mIniDBPath = "" Then
			If LvwPCUsers.Items.Count > 0 Then
				Call StorePCUsers()
			End If
			Call clearSAAccount()
		End If
		
	End Sub
	
	Private Sub StorePCUsers()
		Dim i As Integer
		Dim oUsers As Collection
		Dim UserText(2) As String
		
		oUsers = New Collection
		With LvwPCUsers
			For i = 0 To .Items.Count - 1
				'Add Array of PCUserName and PCPw And Level
				ReDim UserText(2)
				UserText(0) = .Items.Item(i).SubItems.Item(0).Text
				UserText(1) = .Items.Item(i).SubItems.Item(1).Text
				UserText(2) = .Items.Item(i).SubItems.Item(2).Text
				oUsers.Add(UserText)
			Next 'Nxt LvwPCUsers
			'We now have the list of all PC User Access Rights
			oKPSecurMgr.StorePCUsers(oUsers)
		End With
	End Sub
	
	Private Function CheckLevelOneUserExist() As Boolean
		Dim i As Integer
		
		CheckLevelOneUserExist = False
		With LvwPCUsers
			For i = 0 To .Items.Count - 1
				' Levels are compared as numbers, so "1" and "1.0" both count as level one.
				If CDbl(.Items.Item(i).SubItems.Item(2).Text) = 1 Then
					CheckLevelOneUserExist = True
					Exit Function
				End If
			Next 'Nxt LvwPCUsers
		End With
	End Function
	
	Private Sub SaveCmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveCmd.Click
		Call SaveSettings()
	End Sub
	
	Private Sub CancelCmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelCmd.Click
		Me.Close()
	End Sub
	
	Private Sub Globalize()
		' Strings come from the KeyPro.KeyPro resources in the assembly holding frmConfigureKP,
		' looked up for the current culture.
		Dim rm As ResourceManager = New ResourceManager("KeyPro.KeyPro", GetType(frmConfigureKP).Module.Assembly)
		
		Me.Text = rm.GetString("0650", System.Globalization.CultureInfo.CurrentCulture)
		
		TabControl1.TabPages(0).Text = rm.GetString("0651", System.Globalization.CultureInfo.CurrentCulture)
		TabControl1.TabPages(1).Text = rm.GetString("0652", System.Globalization.CultureInfo.CurrentCulture)
		TabControl1.TabPages(2).Text = rm.GetString("3744", System.Globalization.CultureInfo.CurrentCulture)
		
		GroupBox1.Text = rm.GetString("0654", System.Globalization.CultureInfo.CurrentCulture)
		Me.KP_Rad.Text = rm.GetString("0655", System.Globalization.CultureInfo.CurrentCulture)
		Me.AU_Rad.Text = rm.GetString("0656", System.Globalization.CultureInfo.CurrentCulture)
		Me.ChangePathCmd1.Text = rm.GetString("0662", System.Globalization.CultureInfo.CurrentCulture)
		Me.CkPWPretect.Text = rm.GetString("0663", System.Globalization.CultureInfo.CurrentCulture)
		Me.UserName_lbl.Text = rm.GetString("0664", System.Globalization.CultureInfo.CurrentCulture)
		Me.Access_lbl.Text = rm.GetString("0665", System.Globalization.CultureInfo.CurrentCulture)
		GrpDeleteUser.Text = rm.GetString("0666", System.Globalization.CultureInfo.CurrentCulture)
		' Reuses the user-name string from UserName_lbl.
		Me.Label6.Text = rm.GetString("0664", System.Globalization.CultureInfo.CurrentCulture)
		Me.ButPCAdd.Text = rm.GetString("0667", System.Globalization.CultureInfo.CurrentCulture)
		Me.ButPCDelete.Text = rm.GetString("0668", System.Globalization.CultureInfo.CurrentCulture)
		Me.ButDel.Text = rm.GetString("0669", System.Globalization.CultureInfo.CurrentCulture)
		
		Bio_gb.Text = rm.GetString("0670", System.Globalization.CultureInfo.CurrentCulture)
		
		Me.BioEnabledKP_CB.Text = rm.GetString("0671", System.Globalization.CultureInfo.CurrentCulture)
		Me.Label2.Text = rm.GetString("0672", System.Globalization.CultureInfo.CurrentCulture)
		Me.TestBio.Text = rm.GetString("0673", System.Globalization.CultureInfo.CurrentCulture)
		Me.SaveCmd.Text = rm.GetString("0674", System.Globalization.CultureInfo.CurrentCulture)
		Me.CancelCmd.Text = rm.GetString("0675", System.Globalization.CultureInfo.CurrentCulture)
		
		Me.Reservation_CB.Text = rm.GetString("3745", System.Globalization.CultureInfo.CurrentCulture)
		Me.Note_CB.Text = rm.GetString("3746", System.Globalization.CultureInfo.CurrentCulture)
		Me.UserInfo_CB.Text = rm.GetString("3750", System.Globalization.CultureInfo.CurrentCulture)
		
	End Sub
	
	Private Sub ChangePathCmd1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePathCmd1.Click
		Dim sUserPath As String
		
		' An empty result is treated as a cancelled selection and keeps the old path. The change
		' flag is set either way.
		sUserPath = odlgFileFolderSelector.SelectFolderItem(MainConfigPathTxt.Text)
		If sUserPath <> "" Then
			MainConfigPathTxt.Text = sUserPath
		End If
		mChangeDetectFlag = True
	End Sub
	
	Private Sub frmConfigure_SQL_KP_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		
		Call Globalize()
	End Sub
	
	Private Sub BioEnabledKP_CB_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BioEnabledKP_CB.CheckedChanged
		' The port box is editable only while biometrics are enabled. InitGUI sets the initial
		' state.
		If BioEnabledKP_CB.Checked Then
			KP_BiometricPort_Txt.Enabled = True
		Else
			KP_BiometricPort_Txt.Enabled = False
		End If
		mChangeDetectFlag = True
	End Sub
	
	Private Sub TestBio_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TestBio.Click
		Dim ErrMsg As String
		
		' Val turns an empty or non-numeric port into 0 before the test.
		If oKP_FP_Mgr.m_Test_CommPort_Comm(CInt(Val(KP_BiometricPort_Txt.Text))) Then
			ErrMsg = gf_Get_GlobalString("0681")
			MsgBox(ErrMsg, MsgBoxStyle.Information)
		Else
			'Not working
			ErrMsg = gf_Get_GlobalString("0682")
			MsgBox(ErrMsg, MsgBoxStyle.Information)
		End If
	End Sub
	
	Private Sub KP_BiometricPort_Txt_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KP_BiometricPort_Txt.TextChanged
		
		Dim sValue As String
		
		
		sValue = Trim(KP_BiometricPort_Txt.Text)
		If sValue.Length > 0 Then
			' A non-numeric entry clears the whole box. That assignment fires this handler again
			' with an empty value, which stops at the length check.
			If Not IsNumeric(sValue) Then KP_BiometricPort_Txt.Text = ""
			
		End If
	End Sub
	
	Private Sub TabControl1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
		' While the connection is unchecked, leaving the first tab runs the server check. A
		' failure forces the first tab back, which re-enters this handler with index 0 and does
		' nothing.
		If (CheckconnectionFlag) And (TabControl1.SelectedIndex <> 0) Then
			If CheckConnection Then
				Call RootDBConnectiond()
			Else
				TabControl1.SelectedIndex = 0
			End If
		End If
	End Sub
	
	
	Private Function CheckConnection() As Boolean
		Dim sSQLServer As String
		Dim sUser_ID As String
		Dim sUser_PW As String
		Dim bFlag As Boolean
		
		sSQLServer = Trim(SQL_Server_txt.Text)
		If sSQLServer = "" Then
			MsgBox("Please Enter SQL SERVER Name")
			Return False
		End If
		
		sUser_ID = Trim(SA_Login_txt.Text)
		If sUser_ID = "" Then
			MsgBox("Please Enter UID.")
			Return False
		End If
		sUser_PW = Trim(SA_PW_txt.Text)
		' The security manager is initialised with an empty path before the server login is tried.
		' An empty password is passed through as is.
		oKPSecurMgr.Init("")
		bFlag = oKPSecurMgr.ServerConnection(sSQLServer, sUser_ID, sUser_PW)
		Return bFlag
	End Function
	
	Private Sub Test_Cmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Test_Cmd.Click
		' After a check has passed, the button only confirms that the server was found.
		If CheckconnectionFlag Then
			If CheckConnection Then
				Call RootDBConnectiond()
			End If
		Else
			MsgBox("SQL-SERVER Located.", MsgBoxStyle.Information)
		End If
	End Sub
	
	Private Sub oSQL_SA_Login_Done(ByVal UID As String, ByVal PW As String, ByVal CancelFlag As Boolean) Handles oSQL_SA_Login.Done
		Dim SQLServerName As String
		
		' On OK, with a server name and UID, the security manager is initialised with the chosen
		' config path and asked to create the database. ServerRootDBExist becomes True only if
		' that succeeds. Cancel returns to the first tab.
		If Not CancelFlag Then
			SQLServerName = Trim(SQL_Server_txt.Text)
			If (SQLServerName <> "") And (UID <> "") Then
				oKPSecurMgr.Init(MainConfigPathTxt.Text)
				If oKPSecurMgr.NewSQLServerPCBioDB(SQLServerName, UID, PW) Then
					ServerRootDBExist = True
				End If
			End If
		Else
			ServerRootDBExist = False
			TabControl1.SelectedIndex = 0
		End If
		
		' The dialog is closed and dropped, so each later ValidateSettings creates a fresh one.
		oSQL_SA_Login.Close()
		oSQL_SA_Login = Nothing
	End Sub
	
	Private Sub RootDBConnectiond()
		
		' Cleared first so tab changes and Test_Cmd stop repeating the check, even when the root
		' database is not found.
		CheckconnectionFlag = False
		ServerRootDBExist = oKPSecurMgr.RootDBCNN
		If ServerRootDBExist Then
			
			' A single space is non-empty, so user edits switch to direct mode and the list loads
			' from the server.
			mIniDBPath = " "
			Call LoadPCUserList()
			MsgBox("SQL-SERVER Located.", MsgBoxStyle.Information)
			
		Else
			' An empty value keeps list-view mode, and ValidateSettings will offer to create the
			' root database.
			mIniDBPath = ""
		End If
		
	End Sub
End Class
