' Edits one keyholder record and its key-group restriction list. init resets the form for either
' add or modify mode. LoadUserPacket then fills the controls from UserRecord, and LoadRestList
' fills lvwRest and RestNodeP. On save, LoadUserP copies the controls back into UserRecord.
' UpdateUser writes the restrictions first through ProcessUserRest, then the user row, all through
' oUserDBMgr. State is shared through UserRecord, RestNodeP, saveType, mRestChangeFlag and
' oUserDBMgr, so init must run before any load or save. When MultipleKW_UpdateCb is checked, the
' save and delete buttons only open MultipleKWSelector and write nothing here.
Option Strict Off
Option Explicit On

Imports KeyControl
Imports KeyControl.clsKeyRestNode
Imports System.Web.HttpUtility

Partial Public Class frmDBUserInt
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' UserNo decides the mode: non-empty means modify, empty means add. Because this calls
    ''' clearForm, LoadUserPacket has to run after init or its values are wiped.
    ''' </summary>
    Public Sub init(ByVal UserNo As String, ByVal lType As KW_DB_Mgr.DBModType, ByRef DBPtr As KW_DB_Mgr, ByVal ActiveKW As String, ByVal pathS As String)
        Dim oConfig As New KeyPro_ConfigMgr
        oConfig.LoadKeyPro_Prarams()

        mActiveKW = ActiveKW
        ' Besides returning the serial, GetActiveKWSN sets mBioAccessFlag, which the tab-removal
        ' block below reads, so this call must stay ahead of it.
        mKWSN = GetActiveKWSN()
        mDBPath = pathS
        saveType = lType
        If Me.Visible = False Then Me.Show()
        oUserDBMgr = DBPtr
        clearForm()
        MultipleKWSelector = New frmMultipleKWSelector
        If UserNo <> "" Then
            'User modify
            Dim sTitle As String = gf_Get_GlobalString("1087")
            Me.Text = sTitle & " " & UserNo
            Me.BtnDel.Enabled = True
            ' clearForm has just set the combo index to -1, so the argument passed here is 0.
            SetupUserLevel(CmbUserLevel.SelectedIndex + 1)
            Me.CmdUpdate.Text = gf_Get_GlobalString("1182")   'Update
        Else
            'Add new
            Me.Text = gf_Get_GlobalString("1164")
            BtnDel.Enabled = False
            ckRest.CheckState = System.Windows.Forms.CheckState.Checked
            GrpBoxGrpKey.Visible = True
            CkMultiKey.CheckState = System.Windows.Forms.CheckState.Checked
            InitMultiKeyCombo(0)
            Me.CmdUpdate.Text = gf_Get_GlobalString("1197")  'Add user
        End If
        ' Runs only once per form instance, because removal is by index and indexes shift. Without
        ' biometrics, page 1 goes first and RemoveAt(1) then drops the page that was index 2. With
        ' biometrics, only the original index 2 is removed.
        If mFirstLoad_Flag Then
            If mBioAccessFlag = False Then
                Me.UserTab.TabPages.Remove(UserTab.TabPages.Item(1))
                If oConfig.KeyPro_Info.mHideUserInfoTab Then
                    UserTab.TabPages.RemoveAt(1)
                End If
            ElseIf oConfig.KeyPro_Info.mHideUserInfoTab Then
                UserTab.TabPages.RemoveAt(2)
            End If
            mFirstLoad_Flag = False
        End If
        ckBioAcc.Enabled = True
        ' A modify rewrites the restriction list only if something sets this flag after loading;
        ' UpdateUser checks and resets it.
        mRestChangeFlag = False
        BringToFront()
        'default focus
        Me.txtPIN.Focus()
    End Sub


    ''' <summary>
    ''' Loads program parameters for the PC biometric setting, then the active unit's configuration
    ''' for its serial.
    ''' </summary>
    Private Function GetActiveKWSN() As String
        Dim sSN As String, oConfig As New KeyPro_ConfigMgr
        oConfig.LoadKeyPro_Prarams()
        mBioAccessFlag = oConfig.KeyPro_Info.mPCBioMetricEnabled
        oConfig.LoadKW_Config_Params(mActiveKW)
        sSN = oConfig.KW_Info.mSerial
        oConfig = Nothing
        GetActiveKWSN = sSN
    End Function


    ''' <summary>
    ''' Done is also raised when CmdUpdate or BtnDel close the form, so listeners hear about every
    ''' close path.
    ''' </summary>
    Private Sub frmDBUserInt_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        RaiseEvent Done()
    End Sub


    ''' <summary>
    ''' User ID and PIN are zero-padded to four digits, so 7 shows as "0007". The ID box is locked
    ''' because it identifies the record being modified.
    ''' </summary>
    Public Sub LoadUserPacket()
        Dim oRecord As DB_User_Record
        oRecord = UserRecord
        With oRecord
            txtUserID.Text = Format(.mUserID, "0000")
            txtUserID.Enabled = False
            txtLastName.Text = .mUserLName
            txtFName.Text = .mUserFName
            CmbUserLevel.Text = .mUserAccessLevel
            txtDeptID.Text = .mDeptID
            txtPIN.Text = Format(.mUserPIN, "0000")
            ckBioAcc.Checked = .mBiometricAccessFlag
            ckCardAcc.Checked = .mCardAccessFlag
            ckEmerg.Checked = .mEmerRelFlag
            ckOneTime.Checked = .mOneTimeAccFlag
            ckRest.Checked = .mRestKeyFlag
            If ckRest.Checked Then
                KeyRestFlag.Checked = False
                GrpRestFlag.Checked = False
                GrpBoxGrpKey.Visible = True
            End If
            ' The record stores single-key access, the checkbox shows multi-key, so the value is
            ' inverted here and inverted back in LoadUserP.
            If .mSingleKeyAccFlag = False Then
                CkMultiKey.CheckState = System.Windows.Forms.CheckState.Checked
            Else
                CkMultiKey.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If
            ckInstant.Checked = .mInstantKeyRel
            ckPCBioAcc.Checked = .mBiometric_PC_AccessFlag
            If ckPCBioAcc.Checked Then
                Edit_UserBioCmd.Enabled = True
            Else
                Edit_UserBioCmd.Enabled = False
            End If
            ' 1/1/1900 means no date window, and LoadUserP writes that same value when ckstartTime
            ' is off. Any other start date switches the window on and loads both pickers.
            If .mUserStartDate <> #1/1/1900# Then
                ckstartTime.Checked = True
                DTStart.Value = .mUserStartDate
                DTEnd.Value = .mUserEndDate
            Else
                ckstartTime.Checked = False
            End If
            CkUserdisable.Checked = .mUserDisabledFlag
            CkKeyPaddisable.Checked = .mManualKeyPadDisableFlag
            InitMultiKeyCombo(.mMultiKeyCt)
            ' For unrestricted users, lvwRest and RestNodeP are left untouched here.
            If .mRestKeyFlag Then LoadRestList()
            '--load user info
            LoadInfo(.mUserID)
        End With
    End Sub


    ''' <summary>
    ''' Reads the user's restrictions from RestKeyList_Mod and falls back to RestKeyList only when
    ''' that returns no rows. It then rebuilds lvwRest and RestNodeP row for row in the same order.
    ''' </summary>
    Private Sub LoadRestList()
        Dim oRecord As DataRow, oTable As New DataTable
        Dim i As Integer, sWhere As String, oitem As ListViewItem, sText As String
        i = 0
        sWhere = "RestUID = " & UserRecord.mUserID
        oTable = oUserDBMgr.LoadTable(KW_DB_Mgr.KWDBType.RestKeyList_Mod, sWhere)
        If oTable.Rows.Count = 0 Then
            oTable = oUserDBMgr.LoadTable(KW_DB_Mgr.KWDBType.RestKeyList, sWhere)
        End If
        lvwRest.BeginUpdate()
        lvwRest.Items.Clear()
        ' The last column holds the modification type; with 7 columns this is index 6. It feeds
        ' the last subitem, the row colour and mModType.
        Dim iColumnCount As Integer = oTable.Columns.Count - 1
        RestNodeP = New DB_RestNode_Record
        RestNodeP.mUserID = UserRecord.mUserID


        For Each oRecord In oTable.Rows
            ' Column 2 is the grant flag. When it is true the number is padded to four digits,
            ' otherwise to three, so 12 becomes "0012" or "012". ProcessUserRest reads this text
            ' back with CInt, so the padding does not change the number.
            If oRecord.Item(2) Then
                'Is Key Group_grant full access
                sText = Format(oRecord.Item(0), "0000")
            Else
                sText = Format(oRecord.Item(0), "000")
            End If
            oitem = New ListViewItem(sText)
            lvwRest.Items.Add(oitem)
            sText = ReportPublicFunc.mTrim(oRecord.Item(1))
            oitem.SubItems.Add(sText)  'KGnname
            sText = ConvertUBoolean(oRecord.Item(2))
            oitem.SubItems.Add(sText)  'KGgrantFlag
            sText = oRecord.Item(3)
            oitem.SubItems.Add(sText) 'TZno
            sText = oRecord.Item(4)
            oitem.SubItems.Add(sText) 'DowNo
            sText = GetDowString(oRecord.Item(4))
            oitem.SubItems.Add(sText) 'DowString
            sText = oRecord.Item(iColumnCount)
            oitem.SubItems.Add(sText)
            ' Rows with pending changes are coloured: yellow for update, light green for add, gray
            ' for delete. Other types keep the default colour.
            If oRecord.Item(iColumnCount) = KW_DB_Mgr.DBModType.Update Then
                paintRowBackColor(Me.lvwRest, oitem.Index, System.Drawing.Color.Yellow)
            ElseIf oRecord.Item(iColumnCount) = KW_DB_Mgr.DBModType.AddNew Then
                paintRowBackColor(Me.lvwRest, oitem.Index, System.Drawing.Color.LightGreen)
            ElseIf oRecord.Item(iColumnCount) = KW_DB_Mgr.DBModType.Delete Then
                paintRowBackColor(Me.lvwRest, oitem.Index, System.Drawing.Color.Gray)
            End If
            ' Entry i matches list row i and records i as its position, so node order follows the
            ' displayed order.
            RestNodeP.mRest_List(i) = New DB_Restriction_Record
            RestNodeP.mRest_List(i).mKey_Grp_No = oRecord.Item(0)
            RestNodeP.mRest_List(i).mKeyFlag = oRecord.Item(2)
            RestNodeP.mRest_List(i).mTZ = oRecord.Item(3)
            RestNodeP.mRest_List(i).mDOW = oRecord.Item(4)
            RestNodeP.mRest_List(i).mRest_Position = i
            RestNodeP.mRest_List(i).mModType = oRecord.Item(iColumnCount)
            i = i + 1
        Next
        lvwRest.EndUpdate()
        LoadRestrictionLabel()
    End Sub


    ''' <summary>
    ''' Resets the controls to new-user defaults: restricted, multi-key, all seven days checked,
    ''' both dates today and the date window off. The time-zone combo is filled only while it is
    ''' empty. mCardAccessFlag is the only UserRecord field reset here.
    ''' </summary>
    Private Sub clearForm()
        txtDeptID.Text = ""
        txtUserID.Text = ""
        txtLastName.Text = ""
        txtFName.Text = ""
        CmbUserLevel.SelectedIndex = -1
        txtDeptID.SelectedIndex = -1
        txtPIN.Text = ""
        ckRest.Checked = True
        GrpBoxGrpKey.Visible = True
        CkMultiKey.Checked = True
        ckBioAcc.Checked = False
        ckOneTime.Checked = False
        ckCardAcc.Checked = False
        ckEmerg.Checked = False
        ckInstant.Checked = False
        txtUserID.Enabled = True
        ckstartTime.Checked = False
        GrpBoxStart.Visible = False
        DTEnd.Value = Today
        DTStart.Value = Today
        Dow0.Checked = True
        Dow1.Checked = True
        Dow2.Checked = True
        Dow3.Checked = True
        Dow4.Checked = True
        Dow5.Checked = True
        Dow6.Checked = True
        If CombTZ.Items.Count = 0 Then LoadTZCombo()
        lvwRest.Items.Clear()
        If MultiKey_Combo.Items.Count > 0 Then MultiKey_Combo.SelectedIndex = 0
        CkUserdisable.Checked = False
        CkKeyPaddisable.Checked = False
        ClearUserInfo()
        UserTab.SelectedIndex = 0
        UserRecord.mCardAccessFlag = False
        CardID_txt.Text = ""
        FC_txt.Text = ""

    End Sub


    ''' <summary>
    ''' Restores the background taken from txtFName, undoing the gray that DelUserInfo applies.
    ''' </summary>
    Private Sub ClearUserInfo()
        txt1.Text = ""
        txt2.Text = ""
        txt3.Text = ""
        txt4.Text = ""
        txt5.Text = ""
        txt6.Text = ""
        txt7.Text = ""
        txt8.Text = ""
        txt9.Text = ""
        txt10.Text = ""
        txtComment.Text = ""
        txt1.BackColor = txtFName.BackColor
        txt2.BackColor = txtFName.BackColor
        txt3.BackColor = txtFName.BackColor
        txt4.BackColor = txtFName.BackColor
        txt5.BackColor = txtFName.BackColor
        txt6.BackColor = txtFName.BackColor
        txt7.BackColor = txtFName.BackColor
        txt8.BackColor = txtFName.BackColor
        txt9.BackColor = txtFName.BackColor
        txt10.BackColor = txtFName.BackColor
        txtComment.BackColor = txtFName.BackColor
    End Sub


    ''' <summary>
    ''' In add mode the form stays open with DialogResult None, and NextNewUserID lets the next user
    ''' be entered. In modify mode the form closes with OK.
    ''' </summary>
    Private Sub CmdUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdUpdate.Click
        Dim ua As Integer, validate As Boolean = True
        validate = UserValidation()
        'save USER DB only
        If Me.MultipleKW_UpdateCb.Checked And validate Then
            MultipleKWSelector.Init(mActiveKW)
        ElseIf validate Then
            UpdateUser()
            ' AfterUserSave is raised before clearForm, so handlers still see the card flag that
            ' clearForm resets on UserRecord.
            RaiseEvent AfterUserSave(UserRecord)
            clearForm()
            If saveType = KW_DB_Mgr.DBModType.AddNew Then
                Me.DialogResult = Windows.Forms.DialogResult.None
                RaiseEvent NextNewUserID()
                txtPIN.Focus()
            Else
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
            End If
        Else

        End If
    End Sub


    ''' <summary>
    ''' Validates again and then loads the controls into UserRecord. Restrictions are written before
    ''' the user row.
    ''' </summary>
    Private Sub UpdateUser()
        Dim validate As Boolean = True
        validate = UserValidation()
        If validate Then
            LoadUserP()
            Dim o As DB_User_Record
            o = UserRecord
            'case 1
            If saveType = KW_DB_Mgr.DBModType.AddNew Then
                If o.mRestKeyFlag = False Then
                Else
                    ProcessUserRest(o.mUserID, KW_DB_Mgr.DBModType.AddNew)
                End If
                'case 2
            Else
                'modify
                If o.mRestKeyFlag = False Then
                    ProcessUserRest(o.mUserID, KW_DB_Mgr.DBModType.Delete)
                Else
                    If mRestChangeFlag Then
                        ProcessUserRest(o.mUserID, KW_DB_Mgr.DBModType.Update)
                        mRestChangeFlag = False
                    End If
                End If
            End If
            Dim sSQL As String, oitem As String
            sSQL = "SELECT * FROM Users WHERE UserID=" & o.mUserID
            oitem = oUserDBMgr.ExcuteScalar(sSQL)
            ' Whether the user row is added or updated depends on what the database holds, not on
            ' saveType. An empty scalar result means no Users row exists yet, so AddNew is used.
            If oitem = "" Then
                oUserDBMgr.UserModifyRecord(UserRecord, KW_DB_Mgr.DBModType.AddNew)
                o.mModType = KW_DB_Mgr.DBModType.AddNew
            Else
                oUserDBMgr.UserModifyRecord(UserRecord, KW_DB_Mgr.DBModType.Update)
                o.mModType = KW_DB_Mgr.DBModType.Update
            End If
        End If
    End Sub


    ''' <summary>
    ''' Writes UserRecord into another database manager that is passed in. If that database already
    ''' holds the same ID, a Yes/No prompt appears: No returns False with nothing written, Yes
    ''' updates. A missing user is added. Restrictions are not written here.
    ''' </summary>
    Private Function UpdateUser(ByRef oTmpUserDB As KW_DB_Mgr) As Boolean
        LoadUserP()
        Dim iRes As Microsoft.VisualBasic.MsgBoxResult, sMsg As String, sTitle As String, oUserRecord As DB_User_Record
        oUserRecord = oTmpUserDB.GetUserRecord(UserRecord.mUserID)

        'modify
        If Not oUserRecord Is Nothing Then
            If oUserRecord.mUserID = UserRecord.mUserID Then
                sTitle = gf_Get_GlobalString("1389")
                sMsg = gf_Get_GlobalString("1390")
                iRes = MessageBox.Show(sTitle & "->" & UserRecord.mUserID & " " & sMsg, gsAPPLICATION_NAME, MessageBoxButtons.YesNo)
                If iRes = vbYes Then
                Else : Return False
                End If
            End If
        End If
        With UserRecord
            'regenerate
            If oUserRecord Is Nothing Then
                oTmpUserDB.UserModifyRecord(UserRecord, KW_DB_Mgr.DBModType.AddNew)
            Else
                oTmpUserDB.UserModifyRecord(UserRecord, KW_DB_Mgr.DBModType.Update)
            End If
        End With
        Return True
    End Function


    ''' <summary>
    ''' mModType is set to Delete so that AfterUserSave handlers see it. The restriction delete uses
    ''' RestNodeP, which LoadRestList filled for this user.
    ''' </summary>
    Private Sub DeleteUser()
        oUserDBMgr.UserModifyRecord(UserRecord, KW_DB_Mgr.DBModType.Delete)
        UserRecord.mModType = KW_DB_Mgr.DBModType.Delete
        If UserRecord.mRestKeyFlag = True Then
            oUserDBMgr.RestModifyRecord(RestNodeP, KW_DB_Mgr.DBModType.Delete)
        End If
        DelUserInfo()
    End Sub


    'Delete user also
    Private Sub DeleteUser(ByRef oTmpUserDB As KW_DB_Mgr)
        ' Looks the user up in the other database, falling back to its modified-record lookup; if
        ' neither finds it, nothing happens. That database's own record is the one deleted, after
        ' its restrictions are marked, and its UserInfo rows for the UID are removed last.
        Dim oRec As DB_User_Record, sRestSQL As String
        oRec = oTmpUserDB.GetUserRecord(UserRecord.mUserID)
        If oRec Is Nothing Then oRec = oTmpUserDB.GetModUserRecord(UserRecord.mUserID)
        If oRec Is Nothing Then
            Exit Sub
        End If
        ' mark restList as deleted to delete restriction
        If oRec.mRestKeyFlag = True Then
            oTmpUserDB.RestMarkasDelete(UserRecord.mUserID)
        End If
        oTmpUserDB.UserModifyRecord(oRec, KW_DB_Mgr.DBModType.Delete)
        'Delete
        sRestSQL = "UID=" & UserRecord.mUserID
        oTmpUserDB.DeleteTableData(KW_DB_Mgr.KWDBType.UserInfo, sRestSQL)
    End Sub

    'Load frmUserData to DBUserInt
    Private Sub LoadUserP()
        ' Val returns 0 for empty or non-numeric text and drops the padding, so "0042" becomes 42.
        Dim o As DB_User_Record
        o = UserRecord
        With o
            .mDeptID = Val(Trim(txtDeptID.Text))
            .mUserID = Val(Trim(txtUserID.Text))
            .mUserLName = Trim(txtLastName.Text)
            .mUserFName = Trim(txtFName.Text)
            .mUserAccessLevel = CmbUserLevel.Text
            .mUserPIN = Trim(txtPIN.Text)
            .mRestKeyFlag = ckRest.Checked
            .mBiometricAccessFlag = ckBioAcc.Checked
            .mOneTimeAccFlag = ckOneTime.Checked
            .mCardAccessFlag = ckCardAcc.Checked
            .mEmerRelFlag = ckEmerg.Checked
            ' Reverses the inversion done in LoadUserPacket.
            If CkMultiKey.CheckState = System.Windows.Forms.CheckState.Checked Then
                .mSingleKeyAccFlag = False
            Else
                .mSingleKeyAccFlag = True
            End If
            .mInstantKeyRel = ckInstant.Checked
            .mBiometric_PC_AccessFlag = ckPCBioAcc.Checked
            If ckstartTime.Checked Then
                .mUserStartDate = Me.DTStart.Value
                .mUserEndDate = Me.DTEnd.Value
            Else
                ' Writes the no-window marker that LoadUserPacket tests for.
                .mUserStartDate = #1/1/1900#
                .mUserEndDate = #1/1/1900#
            End If
            .mUserDisabledFlag = CkUserdisable.Checked
            .mManualKeyPadDisableFlag = CkKeyPaddisable.Checked
            ' Stores the selected index rather than the item text; it is -1 when nothing is
            ' selected.
            .mMultiKeyCt = MultiKey_Combo.SelectedIndex
        End With
    End Sub


    'Check data is false or true
    Private Function UserValidation() As Boolean
        ' Checks run in order: ID, trimmed first name, PIN, level, then the date window. The first
        ' failure shows a message and returns the default False. True is returned only when every
        ' check passes.
        Dim sMsg As String
        If txtUserID.Text = "" Then
            sMsg = gf_Get_GlobalString("1081")  '"Enter User ID "
            MessageBox.Show(sMsg, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtUserID.Focus()
            Exit Function
        End If
        If Trim(txtFName.Text) = "" Then
            sMsg = gf_Get_GlobalString("1082") ' "Enter User first Name "
            MessageBox.Show(sMsg, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtFName.Focus()
            Exit Function
        End If
        If txtPIN.Text = "" Then
            sMsg = gf_Get_GlobalString("1084")   ' "Enter User PIN "
            MessageBox.Show(sMsg, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtPIN.Focus()
            Exit Function
        End If
        If CmbUserLevel.Text = "" Then
            sMsg = gf_Get_GlobalString("1085")  '"Select Access level "
            MessageBox.Show(sMsg, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            CmbUserLevel.Focus()
            Exit Function
        End If
        If ckstartTime.Checked Then
            ' Start must be strictly before end. After clearForm both are Today, so an enabled
            ' window is rejected until one date changes.
            If DTStart.Value >= DTEnd.Value Then
                sMsg = gf_Get_GlobalString("1086") '"Entered start date later or same with end date "
                MessageBox.Show(sMsg, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Function
            End If
            Return True
        Else : Return True
        End If

    End Function


    Private Sub ckstartTime_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ckstartTime.CheckedChanged
        If Not ckstartTime.Checked Then
            Me.GrpBoxStart.Visible = False
        Else
            Me.GrpBoxStart.Visible = True
        End If
    End Sub


    ''' <summary>
    ''' saveType is set to Delete before either path is taken. The local path raises AfterUserSave,
    ''' then closes with OK, like a modify save.
    ''' </summary>
    Private Sub BtnDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDel.Click
        saveType = KW_DB_Mgr.DBModType.Delete
        If MultipleKW_UpdateCb.Checked Then
            MultipleKWSelector.Init(mActiveKW)
        Else
            DeleteUser()
            RaiseEvent AfterUserSave(UserRecord)
            clearForm()
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub


    Private Sub txtUserID_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtUserID.KeyPress
        ' Only digits and control keys such as Backspace get through; any other key is swallowed.
        If Not (Char.IsDigit(e.KeyChar) Or Char.IsControl(e.KeyChar)) Then
            e.Handled = True
        End If
    End Sub


    Private Sub txtPIN_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPIN.KeyPress
        If Not (Char.IsDigit(e.KeyChar) Or Char.IsControl(e.KeyChar)) Then
            e.Handled = True
        End If

    End Sub


    Private Sub txtDeptID_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If Not (Char.IsDigit(e.KeyChar) Or Char.IsControl(e.KeyChar)) Then
            e.Handled = True
        End If

    End Sub


    ''' <summary>
    ''' Applies only in add mode with text present. It rejects IDs above 1999, pads the ID so "12"
    ''' becomes "0012", then rejects IDs already in Users. Each rejection clears the box and
    ''' cancels, keeping focus here.
    ''' </summary>
    Private Sub txtUserID_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtUserID.Validating
        Dim sMsg As String, iTemp As Integer, eX As Double

        If Not txtUserID.Text = "" And saveType = KW_DB_Mgr.DBModType.AddNew Then
            eX = CType(txtUserID.Text, Double)
            ' Comparing as Double first means a very long digit string gets the range message
            ' before any Integer conversion is tried.
            If eX > 1999 Then
                sMsg = gf_Get_GlobalString("2531") 'Max keyholder ID is 1999
                MessageBox.Show(sMsg & "->" & txtUserID.Text, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                txtUserID.Text = ""
                e.Cancel = True
                Exit Sub
            End If
            iTemp = CType(txtUserID.Text, Integer)
            txtUserID.Text = Format(iTemp, "0000")
            If oUserDBMgr.ExitRecord(KW_DB_Mgr.KWDBType.Users, CType(txtUserID.Text, Integer)) Then
                sMsg = gf_Get_GlobalString("2532") 'User ID is already exist
                MessageBox.Show(sMsg & "->" & txtUserID.Text, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                txtUserID.Text = ""
                e.Cancel = True
                Exit Sub
            End If
        End If
    End Sub


    Private Sub BtnInfoDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnInfoDel.Click
        If Trim(txtUserID.Text) = "" Then Exit Sub
        DelUserInfo()
    End Sub


    ''' <summary>
    ''' The UserInfo rows are deleted at once. The text stays in the boxes, which turn gray as a
    ''' marker until ClearUserInfo restores them.
    ''' </summary>
    Private Sub DelUserInfo()
        Dim sWhere As String
        sWhere = "UID=" & Val(Trim(txtUserID.Text))
        oUserDBMgr.DeleteTableData(KW_DB_Mgr.KWDBType.UserInfo, sWhere)
        txt1.BackColor = Color.Gray
        txt2.BackColor = Color.Gray
        txt3.BackColor = Color.Gray
        txt4.BackColor = Color.Gray
        txt5.BackColor = Color.Gray
        txt6.BackColor = Color.Gray
        txt7.BackColor = Color.Gray
        txt8.BackColor = Color.Gray
        txt9.BackColor = Color.Gray
        txt10.BackColor = Color.Gray
        txtComment.BackColor = Color.Gray
    End Sub


    ''' <summary>
    ''' Rebuilds RestNodeP from the text of lvwRest: row text is the group or key number, subitem 2
    ''' the yes/no flag, 3 the time zone and 4 the day code. Each entry is marked enabled. An empty
    ''' list marks every restriction deleted, whatever iType is.
    ''' </summary>
    Private Sub ProcessUserRest(ByVal iUID As Integer, ByVal iType As KW_DB_Mgr.DBModType)
        Dim i As Integer, sMsg As String, sSQL As String, oitem As String
        Dim iCount As Integer, iColIndex As Integer
        With lvwRest
            If .Items.Count > 0 Then
                RestNodeP = New DB_RestNode_Record
                RestNodeP.mUserID = iUID
                'load from rest List to keyholder
                For i = 0 To .Items.Count - 1
                    ' At most 25 rows, indexes 0 to 24, are taken. At index 25 a message is shown
                    ' and the remaining rows are ignored.
                    If i > 24 Then
                        sMsg = gf_Get_GlobalString("1075")
                        MessageBox.Show(sMsg, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit For
                    End If
                    RestNodeP.mRest_List(i) = New DB_Restriction_Record

                    RestNodeP.mRest_List(i).mKey_Grp_No = CInt(.Items(i).Text)
                    RestNodeP.mRest_List(i).mKeyFlag = gf_ConvertYesNo(.Items(i).SubItems(2).Text)
                    RestNodeP.mRest_List(i).mTZ = CInt(.Items(i).SubItems(3).Text)
                    RestNodeP.mRest_List(i).mDOW = CInt(.Items(i).SubItems(4).Text)
                    RestNodeP.mRest_List(i).mRest_Position = i
                    RestNodeP.mRest_List(i).mEnabledFlag = True

                    iCount = .Columns.Count
                    ' Reads the subitem whose index equals the column count, which must be the
                    ' modification-type subitem that LoadRestList appends last.
                    RestNodeP.mRest_List(i).mModType = CInt(.Items(i).SubItems(iCount).Text)
                Next
                ' For Update, the result depends on whether RestNodes already has rows for this
                ' UID: empty means AddNew, otherwise Update. Add and delete are passed straight
                ' through.
                If iType = KW_DB_Mgr.DBModType.Update Then
                    'case 4
                    sSQL = "SELECT * FROM RestNodes WHERE UID=" & iUID
                    oitem = oUserDBMgr.ExcuteScalar(sSQL)

                    If oitem = "" Then
                        'case 1
                        oUserDBMgr.RestModifyRecord(RestNodeP, KW_DB_Mgr.DBModType.AddNew)
                    Else
                        oUserDBMgr.RestModifyRecord(RestNodeP, KW_DB_Mgr.DBModType.Update)
                    End If
                Else
                    'case 2,3
                    oUserDBMgr.RestModifyRecord(RestNodeP, iType)
                End If
            Else
                ' Runs even in add mode, whenever the list has no rows.
                oUserDBMgr.RestMarkasDelete(iUID)
            End If
        End With
    End Sub

End Class
