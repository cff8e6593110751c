Option Strict Off
Option Explicit On
Partial Public Class frmMainDB
    Inherits System.Windows.Forms.Form


#Region "User management"
    Private Sub CmdSyncDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSyncDB.Click
        If SyncAllCB.Checked Then
            ' A request for all systems passes no database name. A single sync passes the current
            ' GUIDBName.
            RaiseEvent ReqKWFunctStart(frmDB_FunctionsReq.SyncAllKWSystems, "")
        Else
            RaiseEvent ReqKWFunctStart(frmDB_FunctionsReq.SyncDB, GUIDBName)
        End If

    End Sub

    Private Sub frmUserEdit_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles frmUserEdit.Closing
        ' Setting a WithEvents variable to Nothing unhooks its handlers, and the next Add or list
        ' click creates a fresh form instead of reusing a closed one.
        frmUserEdit = Nothing 'on closing this line de-refernces the form
    End Sub

    Private Sub CmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdAdd.Click
        UserRowN = -1 'used to indicate a new row is added

        If frmUserEdit Is Nothing Then frmUserEdit = New frmDBUserInt
        frmUserEdit.init("", KW_DB_Mgr.DBModType.AddNew, oDBMgrPtr, mActiveKW, mDBPath)
        'assign the UserID to this  new user
        frmUserEdit.txtUserID.Text = GetNewUserID

    End Sub
    ''' <summary>
    ''' Returns the lowest free user ID, walking UserTable's rows in ascending ID order from 0. For
    ''' example, IDs 0,1,3 give 2, IDs 0,1,2 give 3, and an empty table gives 0.
    ''' </summary>
    Public Function GetNewUserID() As Integer
        Dim i As Integer
        Dim ID As Integer

        i = 0
        For Each oRecord As DataRow In UserTable.Select("", "UserID")
            ID = CInt(oRecord.Item(0)) 'user ID is the 1st field
            If ID <> i Then Return i 'missing ID num, return
            i = i + 1
        Next
        'all IDs are sequential, return nuw row User ID num
        Return i
    End Function
    'occurs when an item in the listview is clicked
    Private Sub lvwUser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvwUser.Click
        Dim i As Integer
        Dim iUserID As String

        If lvwUser.SelectedItems.Count = 0 Then
            Dim s As String
            s = gf_Get_GlobalString("1108")
            MessageBox.Show(s, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        ' Stays -1 if no selected row is found in the loop.
        UserRowN = -1 'used to indicate a new row is added

        'find the row in the grid
        For i = 0 To lvwUser.Items.Count - 1
            If lvwUser.Items(i).Selected Then
                UserRowN = i
                'starts a new form if one is not present.
                If frmUserEdit Is Nothing Then frmUserEdit = New frmDBUserInt

                iUserID = lvwUser.SelectedItems(0).Text
                frmUserEdit.init(iUserID, KW_DB_Mgr.DBModType.Update, oDBMgrPtr, mActiveKW, mDBPath)
                Dim oDataRow As DataRow
                oDataRow = GetUserRow(CInt(iUserID))
                With oDataRow
                    'loads the edit screen with current user info
                    frmUserEdit.UserRecord.mUserID = CInt(.Item(0))  ' user ID
                    frmUserEdit.UserRecord.mUserFName = mTrim(CStr(.Item(1))) ' First name                 
                    frmUserEdit.UserRecord.mUserLName = mTrim(CStr(.Item(2))) ' Last name
                    frmUserEdit.UserRecord.mUserPIN = CInt(.Item(3)) ' Access PIN
                    frmUserEdit.UserRecord.mUserAccessLevel = CInt(.Item(4)) ' User access level
                    frmUserEdit.UserRecord.mRestKeyFlag = CBool(.Item(5)) ' token key restricted flag
                    frmUserEdit.UserRecord.mSingleKeyAccFlag = CBool(.Item(6)) ' single key access flag
                    frmUserEdit.UserRecord.mCardAccessFlag = CBool(.Item(7)) ' card access enable flag
                    frmUserEdit.UserRecord.mBiometricAccessFlag = CBool(.Item(8)) 'biometric access enable flag
                    frmUserEdit.UserRecord.mEmerRelFlag = CBool(.Item(9)) 'emergency release enable flag
                    frmUserEdit.UserRecord.mOneTimeAccFlag = CBool(.Item(10)) 'one time access enable flag
                    frmUserEdit.UserRecord.mInstantKeyRel = CBool(.Item(11)) ' Instant Key Release
                    frmUserEdit.UserRecord.mBiometricModFlag = CBool(.Item(12)) 'user biometric modified
                    frmUserEdit.UserRecord.mReservedBitFlag = CBool(.Item(13)) 'reserved
                    frmUserEdit.UserRecord.mUserCardData(0) = CInt(.Item(14)) 'book in PC flag
                    frmUserEdit.UserRecord.mUserCardData(1) = CInt(.Item(15)) 'Interactive mode flag
                    frmUserEdit.UserRecord.mUserCardData(2) = CInt(.Item(16)) 'Key Holding Duration
                    frmUserEdit.UserRecord.mUserCardData(3) = CInt(.Item(17)) 'Two Man Key Flag
                    frmUserEdit.UserRecord.mUserCardData(4) = CInt(.Item(18)) 'Miscellaneous bit flags
                    frmUserEdit.UserRecord.mUserCardData(5) = CInt(.Item(19)) 'PIN Attemp Counter
                    frmUserEdit.UserRecord.mUserCardData(6) = CInt(.Item(20)) 'Custom PIN Flag
                    frmUserEdit.UserRecord.mUserCardData(7) = CInt(.Item(21)) 'Large Set Custom PIN Counter
                    frmUserEdit.UserRecord.mUserCardData(8) = CInt(.Item(22)) 'User Role ID
                    frmUserEdit.UserRecord.mUserStartDate = CDate(.Item(23)) ' start date
                    frmUserEdit.UserRecord.mUserEndDate = CDate(.Item(24)) ' end 
                    frmUserEdit.UserRecord.mDeptID = CInt(.Item(25))  ' department ID
                    frmUserEdit.UserRecord.mCRC = CInt(.Item(26)) ' CRC
                    frmUserEdit.UserRecord.mChkSum = CInt(.Item(27)) ' checksum
                    frmUserEdit.UserRecord.mBiometric_PC_AccessFlag = CBool(.Item(29)) ' Booking in a PC flag

                    '-- get the packed data set and unpack it in the right structures
                    frmUserEdit.UserRecord.mPackedData = CLng(Val(.Item(31).ToString)) 'imports packed data to the record

                    'updates the record data unpacking it from the imported packet
                    frmUserEdit.UserRecord.UnpackLongData()

                    'update the UI from the current record
                    frmUserEdit.LoadUserPacket()

                End With

                ' Deselecting lets a later click on the same row be handled again.
                lvwUser.Items(i).Selected = False
                Exit For
            End If
        Next i

    End Sub

    Private Function GetUserRow(ByVal iUID As Integer) As DataRow
        Dim i As Integer
        Dim oTable As DataTable
        oTable = UserTable

        For i = 0 To oTable.Rows.Count - 1
            ' With Option Strict Off this compares a late-bound cell value to the integer. If no
            ' row matches, the function returns Nothing.
            If oTable.Rows(i).Item(0) = iUID Then Return oTable.Rows(i)
        Next i

    End Function
    Private Function GetKeyRow(ByVal iKeyNo As Integer) As DataRow
        Dim i As Integer
        Dim oTable As DataTable
        oTable = KeyTable

        For i = 0 To oTable.Rows.Count - 1
            ' Same rule as GetUserRow: Nothing when no key row matches.
            If oTable.Rows(i).Item(0) = iKeyNo Then Return oTable.Rows(i)
        Next i

    End Function

    Private Sub lvwUser_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvwUser.ColumnClick
        Dim Order As Boolean
        ' Static keeps the value across clicks, so each click flips between ascending and
        ' descending, whichever column is clicked.
        Static iLastOrderCol As Integer
        If iLastOrderCol = 1 Then
            iLastOrderCol = 2

            Order = False

        Else
            iLastOrderCol = 1

            Order = True
        End If


        lvwUser.ListViewItemSorter = New ListViewItemComparer(e.Column, Order)
        lvwUser.Sort()
        ' Clearing the sorter stops the list from re-sorting itself when items are added or
        ' changed later.
        lvwUser.ListViewItemSorter = Nothing

    End Sub

    '******* Refresh table data from file
    Private Sub frmUserEdit_AfterUserSave(ByVal iP As DB_User_Record) Handles frmUserEdit.AfterUserSave
        Dim str As String
        Me.WindowState = FormWindowState.Normal

        ' UserRowN is the list index captured in lvwUser_Click. It has to still point at the
        ' edited row, so re-sorting the list while the edit form is open changes which row gets
        ' updated. -1 means a new user, and the whole grid is reloaded.
        If UserRowN = -1 Then
            RefreshUserGrid()
        Else
            With lvwUser.Items(UserRowN)
                .SubItems(1).Text = iP.mUserFName
                .SubItems(2).Text = iP.mUserLName
                .SubItems(3).Text = iP.mUserAccessLevel
                .SubItems(4).Text = ConvertBoolean(iP.mRestKeyFlag)
                .SubItems(5).Text = ConvertSingleMultiKey(iP.mSingleKeyAccFlag)
                .SubItems(6).Text = ConvertBoolean(iP.mCardAccessFlag)
                .SubItems(7).Text = ConvertBoolean(iP.mBiometricAccessFlag)
                .SubItems(8).Text = ConvertBoolean(iP.mEmerRelFlag)
                .SubItems(9).Text = ConvertBoolean(iP.mOneTimeAccFlag)
                .SubItems(10).Text = ConvertBoolean(iP.mInstantKeyRel)
                ' 1/1/1900 is treated as "no date set" and shown as "-".
                If iP.mUserStartDate = #1/1/1900# Then .SubItems(11).Text = "-" Else .SubItems(11).Text = iP.mUserStartDate
                If iP.mUserEndDate = #1/1/1900# Then .SubItems(12).Text = "-" Else .SubItems(12).Text = iP.mUserEndDate

                .SubItems(13).Text = iP.mDeptID
                .SubItems(14).Text = ConvertBoolean(iP.mBiometric_PC_AccessFlag)

            End With
        End If

        'selects the current record according to the ModType flag parameter
        If iP.mModType = KW_DB_Mgr.DBModType.Update Then
            paintRowBackColor(lvwUser, UserRowN, Color.Yellow)

        ElseIf iP.mModType = KW_DB_Mgr.DBModType.Delete Then
            paintRowBackColor(lvwUser, UserRowN, Color.Gray)

        ElseIf iP.mModType = KW_DB_Mgr.DBModType.AddNew Then
            paintRowBackColor(lvwUser, UserRowN, Color.LightGreen)
        End If

        '--- reload the user table in memory
        UserTable = oDBMgrPtr.LoadTable(KW_DB_Mgr.KWDBType.UsersBlend, "")

    End Sub

#End Region

#Region "Key Management"

    Private Sub LvwKeys_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LvwKeys.SelectedIndexChanged

        ' Cleared first because SelectedIndexChanged also fires on deselection, and a stale key
        ' must not remain on screen.
        clearKeys()
        clearKeyAuthorizations()

        If (LvwKeys.SelectedItems.Count > 0) Then
            GrpBoxKeyEditor.Visible = True
            ' Must run before KeyPack is read below.
            LoadKeyPack()  ' load the key data packet
            KeyRowN = LvwKeys.SelectedItems.Item(0).Index
            'retirieves the data from the selected grid row
            With KeyPack
                txtKeyNo.Text = .mKeyNo
                ' Only the AB flavor has a stock number, which is stored as mKeyName2.
                If KWFlavor = KeyProParams.KW_Flavor.AB Then txtStockNo.Text = .mKeyName2
                txtKeyName.Text = .mKeyName
                Set_KeyAccess(.mKeyAccess)
                Set_SKR_GUI(.mSKR_Mode)
                KeyNote_Cb.Checked = .mNoteRequiredFlag
            End With

            'now enables the KeyRing panel for the selected key
            BtnKeyUpdate.Enabled = True
            KeyInfo_TabCtrl.Visible = True
            Dim KeyNo As String
            ' The ring and authorization views are keyed by the number just shown, not by the list
            ' index.
            KeyNo = mTrim(txtKeyNo.Text)
            LoadKeyRingViews(KeyNo)
            LoadAuthorzatinInfo(KeyNo)
        Else
            GrpBoxKeyEditor.Visible = False
            KeyInfo_TabCtrl.Visible = False
            BtnKeyUpdate.Enabled = False
        End If


    End Sub

    Private Sub LoadKeyPack()
        Dim iKeyNo As Long
        ' On the AB flavor the first column shows the stock number (see RefreshAutoKeyAfterSave),
        ' so the key number is read from column 6 instead.
        If KWFlavor = KeyProParams.KW_Flavor.AB Then iKeyNo = LvwKeys.SelectedItems(0).SubItems(6).Text Else iKeyNo = LvwKeys.SelectedItems(0).Text

        Dim oTable As DataTable
        oTable = KeyTable
        KeyPack = New DB_Key_Record       'key dB packet record

        'find the record in the table
        For Each oRecord As DataRow In oTable.Rows
            ' If no row matches, KeyPack stays a new empty record.
            If iKeyNo = oRecord.Item(0) Then
                With KeyPack
                    .mKeyNo = CInt(oRecord.Item(0)) 'key no is the 1st field
                    .mKeyName = mTrim(CStr(oRecord.Item(1))) ' Name of the key
                    .mKeyAccess = CInt(oRecord.Item(2))  ' key Access type
                    .mSKR_Mode = CInt(oRecord.Item(3))     ' Secure key release mode

                    .mSKR_Enable = CBool(oRecord.Item(4)) 'Secure Key release enabled
                    .oDallas.FamilalyCode = CInt(oRecord.Item(5)) ' Dallas family code 
                    .oDallas.CRC = CInt(oRecord.Item(6)) ' Dallas CRC code 

                    .oDallas.SN(0) = CInt(oRecord.Item(7)) ' Dallas S/N Byte 1
                    .oDallas.SN(1) = CInt(oRecord.Item(8)) ' Dallas S/N Byte 2
                    .oDallas.SN(2) = CInt(oRecord.Item(9)) ' Dallas S/N Byte 3
                    .oDallas.SN(3) = CInt(oRecord.Item(10)) ' Dallas S/N Byte 4
                    .oDallas.SN(4) = CInt(oRecord.Item(11)) ' Dallas S/N Byte 5
                    .oDallas.SN(5) = CInt(oRecord.Item(12)) ' Dallas S/N  Byte 6
                    .oDallas.SN(6) = CInt(oRecord.Item(13)) ' Dallas S/N  Byte 7

                    'key slave ID
                    .oLearnedKeyInfoBU.SlaveID = CInt(oRecord.Item(14))
                    'key slot ID
                    .oLearnedKeyInfoBU.SlotID = CInt(oRecord.Item(15))
                    'key name 2
                    .mKeyName2 = mTrim(CStr(oRecord.Item(16)))
                    .mCRC = CInt(oRecord.Item(17)) ' key record CRC
                    .mChkSum = CInt(oRecord.Item(18)) ' key record checksum
                    .mNoteRequiredFlag = CBool(oRecord.Item(22)) 'mNoteRequiredFlag

                    Exit For
                End With
            End If
        Next
    End Sub

    '******* Key functions **********************************************





    '-- key and key ring -------------------------------------------------

    Private Sub LvwKeys_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles LvwKeys.ColumnClick
        Dim Order As Boolean
        ' Same toggle as the user list, kept separately for the key list.
        Static iLastOrderCol As Integer
        If iLastOrderCol = 1 Then
            iLastOrderCol = 2

            Order = False

        Else
            iLastOrderCol = 1

            Order = True
        End If


        LvwKeys.ListViewItemSorter = New ListViewItemComparer(e.Column, Order)
        LvwKeys.Sort()
        LvwKeys.ListViewItemSorter = Nothing


    End Sub

    '--------------------------------------------
    '******* Refresh table data from file
    Private Sub BtnKeyUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnKeyUpdate.Click

        If ValidKeyFlag() Then

            With KeyPack
                .mKeyName = Trim(txtKeyName.Text)
                .mKeyAccess = Get_KeyAccess()
                .mSKR_Mode = Get_SKR_GUI()
                .mSKR_Enable = SKR_Cb.Checked
                .mKeyName2 = Trim(txtStockNo.Text)
                ' Update makes the refreshed row paint yellow.
                .mModType = KW_DB_Mgr.DBModType.Update
                .mNoteRequiredFlag = KeyNote_Cb.Checked
            End With
            'updates the DB via engine
            oDBMgrPtr.KeyModifyRecord(KeyPack, KW_DB_Mgr.DBModType.Update)
            'resets the record in the grid and uses a new packet for future work

            clearKeys()
            If KWFlavor = KeyProParams.KW_Flavor.AB Then
                RefreshAutoKeyAfterSave(KeyPack)
            Else
                RefreshKeyAfterSave(KeyPack)
            End If

            GrpBoxKeyEditor.Visible = False
            KeyInfo_TabCtrl.Visible = False

        End If
    End Sub

    Private Function ValidKeyFlag() As Boolean
        ValidKeyFlag = True
        Dim s As String, i As Long
        If Trim(txtKeyName.Text) = "" Then
            s = gf_Get_GlobalString("1110")
            MessageBox.Show(s, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If

        ' On the AB flavor a key needs a stock number that no other key already has.
        If KWFlavor = KeyProParams.KW_Flavor.AB Then
            '-if the KW is a AutoBlock flavor, then the stock # must be verified to be uniquely provided
            Dim sStockNo As String
            sStockNo = Trim(txtStockNo.Text)
            If sStockNo = "" Then
                s = gf_Get_GlobalString("2607")
                MessageBox.Show(s, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ValidKeyFlag = False
                txtStockNo.Focus()
            Else
                '-- now check  in the DB that it is uniquely assigned
                i = Val(txtKeyNo.Text)
                ' A False result is treated as the stock number already being used by another key.
                ' The key's own number is passed with it.
                ValidKeyFlag = oDBMgrPtr.ExistStockNo(i, sStockNo)
                If Not ValidKeyFlag Then 'indicates that the stock no is already existing
                    s = gf_Get_GlobalString("2608")
                    MessageBox.Show(s, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    ' The duplicate value is cleared so the next save has to supply a new one.
                    txtStockNo.Text = ""
                    txtStockNo.Focus()
                End If
            End If
        End If

    End Function
    '------------------------------------------------------------------------
    '--   Update after saving

    Private Sub RefreshAutoKeyAfterSave(ByVal iP As DB_Key_Record)
        'Update the grid with the saved data
        Dim [oR] As ListViewItem
        ' KeyRowN was taken when the key was selected. The Text column holds the stock number on
        ' this flavor, and column 6, the key number, is left unchanged.
        [oR] = LvwKeys.Items(KeyRowN)
        [oR].Text = iP.mKeyName2
        [oR].SubItems(1).Text = iP.mKeyName
        [oR].SubItems(2).Text = iP.mKeyAccess
        [oR].SubItems(3).Text = iP.mSKR_Mode
        [oR].SubItems(4).Text = GetKeyAccessDescriptor(iP.mKeyAccess)
        [oR].SubItems(5).Text = GetSKRDescriptor(iP.mSKR_Mode)
        [oR].SubItems(7).Text = ConvertBoolean(iP.mNoteRequiredFlag)

        'selects the current record according to the ModType flag parameter
        If iP.mModType = KW_DB_Mgr.DBModType.Update Then
            paintRowBackColor(LvwKeys, KeyRowN, Color.Yellow)

        ElseIf iP.mModType = KW_DB_Mgr.DBModType.AddNew Then
            paintRowBackColor(LvwKeys, KeyRowN, Color.LightGreen)

        ElseIf iP.mModType = KW_DB_Mgr.DBModType.Delete Then
            paintRowBackColor(LvwKeys, KeyRowN, Color.Gray)
        End If

        [oR].Selected = False
        [oR] = Nothing
        txtKeyNo.Visible = False : txtStockNo.Visible = True


        '--- reload the key table in memory
        KeyTable = oDBMgrPtr.LoadTable(KW_DB_Mgr.KWDBType.KeysBlend, "")

    End Sub

    Private Sub RefreshKeyAfterSave(ByVal ip As DB_Key_Record)
        'Update the grid with the saved data
        Dim [oR] As ListViewItem

        [oR] = LvwKeys.Items(KeyRowN)
        [oR].SubItems(1).Text = ip.mKeyName
        [oR].SubItems(2).Text = ip.mKeyAccess
        [oR].SubItems(3).Text = ip.mSKR_Mode
        [oR].SubItems(4).Text = GetKeyAccessDescriptor(ip.mKeyAccess)
        [oR].SubItems(5).Text = GetSKRDescriptor(ip.mSKR_Mode)
        [oR].SubItems(7).Text = ConvertBoolean(ip.mNoteRequiredFlag)

        'selects the current record according to the ModType flag parameter
        If ip.mModType = KW_DB_Mgr.DBModType.Update Then
            paintRowBackColor(LvwKeys, KeyRowN, Color.Yellow)

        ElseIf ip.mModType = KW_DB_Mgr.DBModType.AddNew Then
            paintRowBackColor(LvwKeys, KeyRowN, Color.LightGreen)

        ElseIf ip.mModType = KW_DB_Mgr.DBModType.Delete Then
            paintRowBackColor(LvwKeys, KeyRowN, Color.Gray)
        End If

        [oR].Selected = False
        [oR] = Nothing
        ' Non-AB flavors show the key number and hide the stock number field, the reverse of
        ' RefreshAutoKeyAfterSave.
        txtKeyNo.Visible = True : txtStockNo.Visible = False


        '--- reload the key table in memory
        KeyTable = oDBMgrPtr.LoadTable(KW_DB_Mgr.KWDBType.KeysBlend, "")

    End Sub

    '-- clear the keys screen

    Private Sub clearKeys()
        txtKeyNo.Text = ""
        txtKeyName.Text = ""
        txtStockNo.Text = ""
        txtKeyRing.Text = ""
        'Clears the KR tree view
        trwKeyRing.Nodes.Clear()
        ' Cleared together with the tree so the key-ring buttons see no ring for the next key.
        RootNode = Nothing
        txtKRKeyName.Text = ""
        KeyNote_Cb.Checked = False
    End Sub

    'sub that clears the key functionality
    Private Sub BtnKeyCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnKeyCancel.Click

        clearKeys()
        GrpBoxKeyEditor.Visible = False
        KeyInfo_TabCtrl.Visible = False

        ReasonInterfaceSetting(False)

    End Sub

#End Region

#Region "Key Ring"
    Private Sub LoadKeyRingViews(ByVal iKeyNo As String)
        Dim iKeyRingLen As Integer
        Dim KeyRingName As String
        Dim KeyRing As Object

        iKeyRingLen = 0

        KeyRing = oDBMgrPtr.GetKeyRingArray(CInt(txtKeyNo.Text))

        ' With no ring assigned the tree stays empty; clearKeys has already cleared it.
        If KeyRing Is Nothing Then
        Else

            trwKeyRing.ImageList = DBImageList
            ' OK, there is a key ring assigned, populate the views
            KeyRingName = KeyRing(0, 1)
            txtKeyRing.Text = KeyRingName 'prints out the primarly key ring name
            'prints the key ring name in the tree
            Dim StartNode As Object
            ' Image index 0 is the ring icon and 1 is the key icon.
            StartNode = New TreeNode(KeyRingName, 0, 0)
            ' Add a root node.
            trwKeyRing.Nodes.Add(StartNode)

            RootNode = trwKeyRing.Nodes(0) : 'Add a child node
            'populates the tree with the KeyName entries
            For iKeyRingLen = 0 To UBound(KeyRing) 'goes thorough all entries in the table
                If KeyRing(iKeyRingLen, 0) <> "" Then
                    Dim KeyNode As TreeNode
                    KeyNode = New TreeNode(KeyRing(iKeyRingLen, 0), 1, 1)  ' key icons
                    RootNode.Nodes.Add(KeyNode)
                End If
            Next
            trwKeyRing.ExpandAll()               'shows nodes as expanded
            trwKeyRing.ShowPlusMinus = True   'shows collapse/expand on the left node
        End If


    End Sub

    Private Sub BtnAddKRKey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAddKRKey.Click
        ' Keys can only be added under an existing ring name.
        If RootNode Is Nothing Then Exit Sub

        If txtKRKeyName.Text = "" Then Exit Sub 'non existing name to be added

        Dim KeyNameNode As TreeNode

        KeyNameNode = New TreeNode(Trim(txtKRKeyName.Text), 1, 1)
        RootNode.Nodes.Add(KeyNameNode)
        trwKeyRing.ExpandAll()
        trwKeyRing.ShowPlusMinus = True
        txtKRKeyName.Text = ""
    End Sub

    Private Sub BtnRemoveKRKey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnRemoveKRKey.Click
        If trwKeyRing.SelectedNode Is Nothing Then Exit Sub
        ' Removing the root also removes all its keys, so RootNode is cleared to match.
        ' BtnAddKRKey refuses to add until a new root exists.
        If trwKeyRing.SelectedNode.Parent Is Nothing Then 'indicates that the root key is to be deleted
            RootNode = Nothing 'clears the root key
            txtKeyRing.Text = ""
        End If
        ' The node removes itself: a key node sits under the root, not in the tree's top-level
        ' collection, which under Mono removes only its own members.
        trwKeyRing.SelectedNode.Remove()
    End Sub

    Private Sub BtnUpdateKR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnUpdateKR.Click

        If Trim(txtKeyRing.Text) = "" Then Exit Sub 'nothing to update

        ' Creates the root node the first time. Later clicks only rename it. Nothing is stored
        ' until BtnKRSave is pressed.
        If RootNode Is Nothing Then 'this is the first key ring name
            trwKeyRing.ImageList = DBImageList
            Dim StartNode As Object
            StartNode = New TreeNode(Trim(txtKeyRing.Text), 0, 0)
            ' Add a root node.
            trwKeyRing.Nodes.Add(StartNode)
            RootNode = trwKeyRing.Nodes(0)
        Else 'a KR name is already assigned here. Update it
            RootNode.Text = Trim(txtKeyRing.Text)

        End If

    End Sub

    Private Sub BtnKRSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnKRSave.Click
        'updates the keyring with the information coming from the treeview
        UpdateKeyRingKeys()
    End Sub
    'creates a comma delimited table from the tree
    Private Sub UpdateKeyRingKeys()
        Dim EntriesN As Integer 'total number of entries
        Dim iKeyNo As Integer 'key no
        Dim i As Integer


        'fetches all the nodes
        EntriesN = trwKeyRing.GetNodeCount(True)
        ' GetNodeCount(True) counts the root and every nested node, so subtracting one leaves the
        ' number of keys on the ring. For example, a root with three keys gives 4, so EntriesN is
        ' 3. An empty tree gives -1. This count only matches the array below while keys sit
        ' directly under the root, which is the only place BtnAddKRKey puts them.
        EntriesN = EntriesN - 1 'removes the root key

        iKeyNo = CInt(txtKeyNo.Text)

        '-- comma delimited file with KR entries
        i = 0

        ' -1 means the root was removed and the tree is empty, so Nothing is sent to delete the
        ' ring. 0 means a named ring with no keys, sent as a single (name, "") row.
        If EntriesN > -1 Then
            Dim KeyRing(0, 1) As String
            Dim KeyName As String
            Dim KeyNode As TreeNode
            'Enters the root Key first
            KeyName = RootNode.Text
            KeyRing(0, 0) = KeyName : KeyRing(0, 1) = ""

            If EntriesN > 0 Then
                ' ReDim without Preserve throws away the root name stored above, so row 0 is
                ' written again below. With EntriesN = 3 the array holds rows 0..2: row 0 column 0
                ' is the ring name, and column 1 of each row holds a key name.
                ReDim KeyRing(EntriesN - 1, 1)

                KeyNode = trwKeyRing.Nodes(0).FirstNode
                KeyNode = trwKeyRing.Nodes(0).FirstNode
                KeyRing(0, 0) = KeyName : KeyRing(0, 1) = KeyNode.Text
                For i = 2 To EntriesN
                    KeyNode = KeyNode.NextNode
                    KeyRing(i - 1, 1) = KeyNode.Text
                Next
            End If

            'updates the def KeyRing with modified one
            oDBMgrPtr.KeyRingKeyNamesModify(KeyRing, iKeyNo)
        Else 'this is a case for deleting the key ring
            oDBMgrPtr.KeyRingKeyNamesModify(Nothing, iKeyNo)

        End If
    End Sub

#End Region

#Region "Key Access, Authorizations and Reasons"

    ''' <summary>
    ''' Single_rad, Dual_rad and Trip_rad stand for KeyAccessType 0, 1 and 2.
    ''' </summary>
    Private Sub Set_KeyAccess(ByVal KeyAccess As DB_Key_Record.KeyAccessType)
        Select Case KeyAccess
            Case DB_Key_Record.KeyAccessType.DualUserAccess
                Dual_rad.Checked = True
            Case DB_Key_Record.KeyAccessType.TripleUserAccess
                Trip_rad.Checked = True
            Case Else
                Single_rad.Checked = True
        End Select
    End Sub

    Private Function Get_KeyAccess() As DB_Key_Record.KeyAccessType
        If Dual_rad.Checked Then Return DB_Key_Record.KeyAccessType.DualUserAccess
        If Trip_rad.Checked Then Return DB_Key_Record.KeyAccessType.TripleUserAccess
        Return DB_Key_Record.KeyAccessType.SingleUserAccess
    End Function

    ''' <summary>
    ''' SKR_Combo lists the five SKR modes in SKRType order (strings 1378-1382).
    ''' </summary>
    Private Sub Load_SKR_Combo()
        SKR_Combo.Items.Clear()
        SKR_Combo.Items.Add(SKRstring1)
        SKR_Combo.Items.Add(SKRstring2)
        SKR_Combo.Items.Add(SKRstring3)
        SKR_Combo.Items.Add(SKRstring4)
        SKR_Combo.Items.Add(SKRstring5)
        SKR_Combo.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' A mode other than Deactivated ticks SKR_Cb (which shows SKR_Gb) and selects the mode.
    ''' </summary>
    Private Sub Set_SKR_GUI(ByVal SKR_Mode As DB_Key_Record.SKRType)
        If SKR_Mode > DB_Key_Record.SKRType.Deactivated And SKR_Mode < SKR_Combo.Items.Count Then
            SKR_Combo.SelectedIndex = CInt(SKR_Mode)
            SKR_Cb.Checked = True
        Else
            SKR_Combo.SelectedIndex = 0
            SKR_Cb.Checked = False
        End If
    End Sub

    Private Function Get_SKR_GUI() As DB_Key_Record.SKRType
        If SKR_Cb.Checked And SKR_Combo.SelectedIndex > 0 Then
            Return CType(SKR_Combo.SelectedIndex, DB_Key_Record.SKRType)
        End If
        Return DB_Key_Record.SKRType.Deactivated
    End Function

    Private Sub clearKeyAuthorizations()
        LvwAuthrization.Items.Clear()
        txtKeyAuthFName.Text = ""
        txtKeyAuthLName.Text = ""
        txtKeyAuthPhone.Text = ""
        LbID.Text = ""
    End Sub

    ''' <summary>
    ''' Lists the key's authorized persons (KeyAuthorizations: ID, FName, LName, Phone, KeyID).
    ''' </summary>
    Private Sub LoadAuthorzatinInfo(ByVal KeyNo As String)
        Dim oTable As DataTable
        Dim ListItm As System.Windows.Forms.ListViewItem
        clearKeyAuthorizations()
        If Val(KeyNo) = 0 Then Exit Sub
        oTable = oDBMgrPtr.LoadTable(KW_DB_Mgr.KWDBType.KeyAuthorization, "KeyID=" & CStr(CInt(Val(KeyNo))))
        If oTable Is Nothing Then Exit Sub
        For Each dr As DataRow In oTable.Rows
            ListItm = New System.Windows.Forms.ListViewItem(mTrim(CStr(dr(1))))
            ListItm.SubItems.Add(mTrim(CStr(dr(2))))
            ListItm.SubItems.Add(mTrim(CStr(dr(3))))
            ListItm.SubItems.Add(CStr(dr(0)))
            LvwAuthrization.Items.Add(ListItm)
        Next
    End Sub

    ''' <summary>
    ''' Lists the removal/return reasons (KW_Static rows with StaticVarID 2: N5 the number, S1 the
    ''' text) and leaves the reason editor without a selection.
    ''' </summary>
    Private Sub LoadReasonListView()
        Dim ListItm As System.Windows.Forms.ListViewItem
        LvwReason.Items.Clear()
        ReasonTable = oDBMgrPtr.LoadTable(KW_DB_Mgr.KWDBType.StaticDB, "StaticVarID=2 AND N5<100")
        If Not ReasonTable Is Nothing Then
            For Each dr As DataRow In ReasonTable.Rows
                ListItm = New System.Windows.Forms.ListViewItem(Format(dr("N5"), "00"))
                ListItm.SubItems.Add(mTrim(CStr(dr("S1") & "")))
                LvwReason.Items.Add(ListItm)
            Next
        End If
        ReasonInterfaceSetting(False)
    End Sub

    Private Sub LvwAuthrization_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LvwAuthrization.SelectedIndexChanged
        If LvwAuthrization.SelectedItems.Count = 0 Then Exit Sub
        With LvwAuthrization.SelectedItems(0)
            txtKeyAuthFName.Text = .Text
            txtKeyAuthLName.Text = .SubItems(1).Text
            txtKeyAuthPhone.Text = .SubItems(2).Text
            LbID.Text = .SubItems(3).Text
        End With
    End Sub

    'Empties the boxes (and LbID) for a new entry
    Private Sub ButKeyAuthNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButKeyAuthNew.Click
        LoadAuthorzatinInfo(mTrim(txtKeyNo.Text))
    End Sub

    Private Sub ButKeyAuthSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButKeyAuthSave.Click
        Dim iDr(4) As Object
        If LbID.Text = "" Then LbID.Text = CStr(Val(oDBMgrPtr.ExcuteScalar("SELECT Max(ID) FROM KeyAuthorizations")) + 1)
        iDr(0) = CInt(LbID.Text)
        iDr(1) = Trim(txtKeyAuthFName.Text)
        iDr(2) = Trim(txtKeyAuthLName.Text)
        iDr(3) = Trim(txtKeyAuthPhone.Text)
        iDr(4) = CInt(Val(txtKeyNo.Text))
        oDBMgrPtr.UpdateKeyAuthorization(iDr)
        LoadAuthorzatinInfo(mTrim(txtKeyNo.Text))
    End Sub

    Private Sub ButKeyAuthDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButKeyAuthDelete.Click
        If LbID.Text = "" Then Exit Sub
        oDBMgrPtr.DeleteTableData(KW_DB_Mgr.KWDBType.KeyAuthorization, "ID=" & CInt(LbID.Text))
        LoadAuthorzatinInfo(mTrim(txtKeyNo.Text))
    End Sub

    Private Sub LvwReason_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LvwReason.SelectedIndexChanged
        If LvwReason.SelectedItems.Count = 0 Then Exit Sub
        CmbReasonNo.Items.Clear()
        CmbReasonNo.Items.Add(LvwReason.SelectedItems(0).Text)
        CmbReasonNo.SelectedIndex = 0
        txtreason.Text = LvwReason.SelectedItems(0).SubItems(1).Text
        ReasonInterfaceSetting(True)
    End Sub

    Private Sub LvwReason_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles LvwReason.ColumnClick
        ' Each header click flips between ascending and descending, as in the key list.
        Static iLastOrderCol As Integer
        iLastOrderCol = If(iLastOrderCol = 1, 2, 1)
        LvwReason.ListViewItemSorter = New ListViewItemComparer(e.Column, iLastOrderCol = 1)
        LvwReason.Sort()
        LvwReason.ListViewItemSorter = Nothing
    End Sub

    Private Sub ButReasonAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButReasonAdd.Click
        SaveReason(oDBMgrPtr.GetStaticNextReasonID())
    End Sub

    Private Sub ButReasonUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButReasonUpdate.Click
        SaveReason(CInt(CmbReasonNo.Text))
    End Sub

    Private Sub ButReasonDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButReasonDelete.Click
        oDBMgrPtr.DeleteTableData(KW_DB_Mgr.KWDBType.StaticDB, "StaticVarID=2 AND N5=" & CInt(CmbReasonNo.Text))
        LoadReasonListView()
    End Sub

    'Stores the text as reason ReasonNo; UpdateStaticPack adds the row when the number is new
    Private Sub SaveReason(ByVal ReasonNo As Long)
        Dim oReason As New DB_StaticVar
        If Trim(txtreason.Text) = "" Then Exit Sub
        oReason.mStaticVarID = DB_StaticVar.StaticVarTypes.UserDefinedNotes
        oReason.mS1 = Trim(txtreason.Text)
        oReason.mN5 = ReasonNo
        oDBMgrPtr.UpdateStaticPack(oReason)
        LoadReasonListView()
    End Sub

    ''' <summary>
    ''' True while a reason is selected: its number and text can be changed or deleted.
    ''' </summary>
    Private Sub ReasonInterfaceSetting(ByVal EditFlag As Boolean)
        ButReasonUpdate.Enabled = EditFlag
        ButReasonDelete.Enabled = EditFlag
        If Not EditFlag Then
            CmbReasonNo.Items.Clear()
            txtreason.Text = ""
        End If
    End Sub

#End Region

#Region "Secure Key Release"

    Private Sub SKR_Cb_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SKR_Cb.CheckedChanged
        If SKR_Cb.Checked Then
            ' The secure-release options are shown only while the box is checked.
            SKR_Gb.Visible = True

        Else
            SKR_Gb.Visible = False
        End If

    End Sub

#End Region

End Class
