' Partial form code for editing a user record, centred on the card tab where a card is entered,
' encoded and saved. It also localizes captions, sorts two list views by a clicked column, builds
' the multi-key combo and enables options by user level. Changing tabs rebuilds the card-type
' combo and maps card-type IDs to combo positions through mCardType_ListBoxColl. Changing the card
' type repaints the input boxes. The update button validates the input, fills oCardInfo, copies
' the encoded bytes into UserRecord, then adds or updates the Users row and raises AfterUserSave.
Option Strict Off
Option Explicit On

Imports MWSched
Imports System.Data.OleDb
Imports VB = Microsoft.VisualBasic
Imports System.Globalization

Partial Public Class frmDBUserInt
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handler signature for the AfterUserSave event, which CardInfoUpdate_cmd_Click raises with
    ''' UserRecord once a card save has finished.
    ''' </summary>
    Public Delegate Sub AfterUserSaveEventHandler(ByVal iUP As DB_User_Record)
    Public Delegate Sub NextNewUserIDEventHandler()
    Public Delegate Sub doneEventHandler()

    ''' <summary>
    ''' Combo item holder. ToString returns mDataString, so a ComboBox showing this object displays
    ''' that text; mIndex is carried alongside it.
    ''' </summary>
    Private Class Combo_Packet
        Public mDataString As String
        Public mIndex As Integer
        Public Overrides Function ToString() As String
            Return mDataString
        End Function
    End Class

    ''' <summary>
    ''' Orders ListView items by the text of one subitem column. It is used by both column-click
    ''' handlers, which set it, call Sort and then remove it.
    ''' </summary>
    Public Class ListViewItemComparer
        Implements IComparer

        Private col As Integer
        ''' <summary>
        ''' False unless the three-argument constructor sets it, so the one- and no-argument
        ''' constructors give a descending sort.
        ''' </summary>
        Private AcendingSort As Boolean

        Public Sub New()
            col = 0
        End Sub

        Public Sub New(ByVal column As Integer)
            col = column
        End Sub

        Public Sub New(ByVal column As Integer, ByVal iFlag As Boolean)
            col = column
            AcendingSort = iFlag
        End Sub

        ''' <summary>
        ''' Both items must be ListViewItems with a subitem at index col. Descending order swaps the
        ''' arguments, not the sign: "B" against "A" returns positive when ascending and negative
        ''' when descending.
        ''' </summary>
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            If AcendingSort Then
                Return [String].Compare(CType(x, ListViewItem).SubItems(col).Text, CType(y, ListViewItem).SubItems(col).Text)
            Else
                Return [String].Compare(CType(y, ListViewItem).SubItems(col).Text, CType(x, ListViewItem).SubItems(col).Text)
            End If
        End Function
    End Class

    ''' <summary>
    ''' Resource keys come from the "KeyPro.KeyPro" resources in this assembly. UserTab needs at
    ''' least four tab pages and lvwRest at least six columns, or the index calls throw. lvwRest
    ''' column 4 keeps its designer text.
    ''' </summary>
    Private Sub Globalize()
        Dim ciResources As New System.Resources.ResourceManager("KeyPro.KeyPro", GetType(frmDBUserInt).Module.Assembly)
        With ciResources
            Me.Text = .GetString("1020", CultureInfo.CurrentCulture)

            Label1.Text = .GetString("1021", CultureInfo.CurrentCulture)
            Label4.Text = .GetString("1022", CultureInfo.CurrentCulture)
            Label2.Text = .GetString("1023", CultureInfo.CurrentCulture)
            Label3.Text = .GetString("1024", CultureInfo.CurrentCulture)
            Label5.Text = .GetString("1025", CultureInfo.CurrentCulture)
            Label6.Text = .GetString("1026", CultureInfo.CurrentCulture)

            ckRest.Text = .GetString("1027", CultureInfo.CurrentCulture)
            CkMultiKey.Text = .GetString("1028", CultureInfo.CurrentCulture)
            ckOneTime.Text = .GetString("1029", CultureInfo.CurrentCulture)
            ckEmerg.Text = .GetString("1030", CultureInfo.CurrentCulture)
            ckInstant.Text = .GetString("1031", CultureInfo.CurrentCulture)
            ckCardAcc.Text = .GetString("1032", CultureInfo.CurrentCulture)
            ckBioAcc.Text = .GetString("1033", CultureInfo.CurrentCulture)
            ckPCBioAcc.Text = .GetString("1034", CultureInfo.CurrentCulture)

            KeyRestFlag.Text = .GetString("1035", CultureInfo.CurrentCulture)
            GrpRestFlag.Text = .GetString("1036", CultureInfo.CurrentCulture)
            lbKeyGrpList.Text = .GetString("1037", CultureInfo.CurrentCulture)

            Label8.Text = .GetString("1038", CultureInfo.CurrentCulture)
            Label7.Text = .GetString("1039", CultureInfo.CurrentCulture)
            Dow6.Text = .GetString("1040", CultureInfo.CurrentCulture)
            Dow5.Text = .GetString("1041", CultureInfo.CurrentCulture)
            Dow4.Text = .GetString("1042", CultureInfo.CurrentCulture)
            Dow3.Text = .GetString("1043", CultureInfo.CurrentCulture)
            Dow2.Text = .GetString("1044", CultureInfo.CurrentCulture)
            Dow1.Text = .GetString("1045", CultureInfo.CurrentCulture)
            Dow0.Text = .GetString("1046", CultureInfo.CurrentCulture)

            ckstartTime.Text = .GetString("1047", CultureInfo.CurrentCulture)
            MultipleKW_UpdateCb.Text = .GetString("1048", CultureInfo.CurrentCulture)

            Label9.Text = .GetString("1049", CultureInfo.CurrentCulture)
            Label10.Text = .GetString("1050", CultureInfo.CurrentCulture)

            BtnDel.Text = .GetString("1051", CultureInfo.CurrentCulture)
            CmdUpdate.Text = .GetString("1052", CultureInfo.CurrentCulture)

            UserTab.TabPages(0).Text = .GetString("1053", CultureInfo.CurrentCulture)
            ' Tab page 1 takes key 1055 and page 2 takes key 1054, so each page keeps the caption
            ' for its own content.
            UserTab.TabPages(1).Text = .GetString("1055", CultureInfo.CurrentCulture)
            UserTab.TabPages(2).Text = .GetString("1054", CultureInfo.CurrentCulture)
            UserTab.TabPages(3).Text = .GetString("3200", CultureInfo.CurrentCulture)

            ' Trim followed by TrimEnd removes outer spaces that the resource text may carry, so
            ' the headers line up.
            lvwRest.Columns(0).Text = Trim(.GetString("1056", CultureInfo.CurrentCulture)).TrimEnd()
            lvwRest.Columns(1).Text = Trim(.GetString("1057", CultureInfo.CurrentCulture)).TrimEnd()
            lvwRest.Columns(2).Text = Trim(.GetString("1058", CultureInfo.CurrentCulture)).TrimEnd()
            lvwRest.Columns(3).Text = Trim(.GetString("1059", CultureInfo.CurrentCulture)).TrimEnd()
            lvwRest.Columns(5).Text = Trim(.GetString("1060", CultureInfo.CurrentCulture)).TrimEnd()

            LvwGrpKey.Columns(0).Text = Trim(.GetString("1056", CultureInfo.CurrentCulture)).TrimEnd()
            LvwGrpKey.Columns(1).Text = Trim(.GetString("1057", CultureInfo.CurrentCulture)).TrimEnd()

            lbField1.Text = .GetString("1061", CultureInfo.CurrentCulture)
            lbField2.Text = .GetString("1062", CultureInfo.CurrentCulture)
            lbField3.Text = .GetString("1063", CultureInfo.CurrentCulture)
            lbField4.Text = .GetString("1064", CultureInfo.CurrentCulture)
            lbField5.Text = .GetString("1065", CultureInfo.CurrentCulture)
            lbComment.Text = .GetString("1066", CultureInfo.CurrentCulture)
            lbField6.Text = .GetString("1067", CultureInfo.CurrentCulture)
            lbField7.Text = .GetString("1068", CultureInfo.CurrentCulture)
            lbField8.Text = .GetString("1069", CultureInfo.CurrentCulture)
            lbField9.Text = .GetString("1070", CultureInfo.CurrentCulture)
            lbField10.Text = .GetString("1071", CultureInfo.CurrentCulture)
            BtnInfoDel.Text = .GetString("1072", CultureInfo.CurrentCulture)
            BtnInfoUpdate.Text = .GetString("1073", CultureInfo.CurrentCulture)
            Edit_UserBioCmd.Text = .GetString("1074", CultureInfo.CurrentCulture)

            ' YesString and NoString come from the global table, not this resource set;
            ' ConvertYesNo and ConvertUBoolean read them, so Globalize must run before either is
            ' called.
            YesString = gf_Get_GlobalString("2502")
            NoString = gf_Get_GlobalString("2503")

            LbRest.Text = .GetString("2604", CultureInfo.CurrentCulture)
            CkUserdisable.Text = .GetString("2602", CultureInfo.CurrentCulture)
            CkKeyPaddisable.Text = .GetString("2603", CultureInfo.CurrentCulture)


            Label11.Text = .GetString("3201", CultureInfo.CurrentCulture)
            FC_lbl.Text = .GetString("3202", CultureInfo.CurrentCulture)
            CardID_lbl.Text = .GetString("3203", CultureInfo.CurrentCulture)
            CardInfoUpdate_cmd.Text = .GetString("3204", CultureInfo.CurrentCulture)

        End With
    End Sub
    ''' <summary>
    ''' Case-insensitive match against the localized Yes text. Any other input, including the No
    ''' text, gives False.
    ''' </summary>
    Private Function ConvertYesNo(ByVal iString As String) As Boolean
        Dim iUCase As String

        iUCase = UCase(YesString)
        If UCase(iString) = iUCase Then
            Return True
        Else
            Return False
        End If

    End Function
	''' <summary>
	''' Inverse of ConvertYesNo: turns a flag into the localized Yes or No text for display.
	''' </summary>
	Private Function ConvertUBoolean(ByVal iCode As Boolean) As String
		If iCode Then
			Return YesString
		Else
			Return NoString
		End If

	End Function


	''' <summary>
	''' Marks Enter (character 13) as handled, so the text box never receives it; every other key
	''' passes through.
	''' </summary>
	Private Sub txtFName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFName.KeyPress
		If e.KeyChar = Chr(13) Then
			e.Handled = True
		Else
			e.Handled = False
		End If
	End Sub

	Private Sub txtLastName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtLastName.KeyPress
		If e.KeyChar = Chr(13) Then
			e.Handled = True
		Else
			e.Handled = False
		End If
	End Sub

	''' <summary>
	''' Unchecking also puts the combo back on entry 0, so a disabled combo never keeps a higher
	''' count.
	''' </summary>
	Private Sub CkMultiKey_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CkMultiKey.CheckedChanged
		If CkMultiKey.Checked Then
			MultiKey_Combo.Enabled = True
		Else
            If MultiKey_Combo.Items.Count > 0 Then MultiKey_Combo.SelectedIndex = 0

			MultiKey_Combo.Enabled = False
		End If
	End Sub

	''' <summary>
	''' Always appends 16 entries with mGrpNo 0 to 15, without clearing the list first. Entry 0 uses
	''' string 2605 and entries 1 to 15 use a space plus string 2606. multiKeyCt must be from 0 to
	''' 15, or setting SelectedIndex throws.
	''' </summary>
	Private Sub InitMultiKeyCombo(ByVal multiKeyCt As Integer)
		Dim iGrpList_KW As GrpList_KW
		Dim mIndex As Integer
        Dim nString As String

        mIndex = 0
        Do
            iGrpList_KW = New GrpList_KW
            If mIndex = 0 Then
                ' nString is loaded with 2606 only after entry 0 is named, so the Else branch on
                ' later passes reuses that value.
                nString = gf_Get_GlobalString("2605")
                iGrpList_KW.mGrpName = nString
                nString = gf_Get_GlobalString("2606")
            Else
                iGrpList_KW.mGrpName = " " & nString
            End If
            iGrpList_KW.mGrpNo = mIndex
            MultiKey_Combo.Items.Add(iGrpList_KW)
            mIndex = mIndex + 1
        Loop While mIndex <= 15

        If MultiKey_Combo.Items.Count > 0 Then MultiKey_Combo.SelectedIndex = multiKeyCt
    End Sub
	Private Sub CmbUserLevel_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmbUserLevel.SelectedIndexChanged
        Dim u As Integer

        ' User levels are 1-based while the combo is 0-based. The first entry gives level 1, and
        ' no selection (-1) gives 0, which matches no Case and leaves every option enabled.
        u = CmbUserLevel.SelectedIndex + 1
        SetupUserLevel(u)
    End Sub

    ''' <summary>
    ''' Each call re-enables and unchecks the one-time, instant and keypad-disable boxes before
    ''' applying limits, so changing level always clears those three choices. Level 1 disables all
    ''' three; levels 2 and 5 disable only instant; levels 3 and 4 match empty Cases and keep all
    ''' three.
    ''' </summary>
    Private Sub SetupUserLevel(ByVal iUserLevel As Integer)

        ''Allow all options
        ckOneTime.Enabled = True
        ckInstant.Enabled = True
        CkKeyPaddisable.Enabled = True
        ckOneTime.Checked = False
        ckInstant.Checked = False
        CkKeyPaddisable.Checked = False

        Select Case iUserLevel
            Case 1
                ckOneTime.Enabled = False
                ckInstant.Enabled = False
                CkKeyPaddisable.Enabled = False

            Case 2
                ckInstant.Enabled = False

            Case 3
            Case 4
            Case 5
                ckInstant.Enabled = False
        End Select
    End Sub

	''' <summary>
	''' Runs on every tab change, not only for the card tab, so the card-type list is rebuilt and
	''' reloaded from configuration each time.
	''' </summary>
	Private Sub UserTab_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UserTab.SelectedIndexChanged
        InitCardImportTab()
	End Sub

	''' <summary>
	''' Builds the card-type combo and a lookup table, mCardType_ListBoxColl, from card-type ID to
	''' combo position. It then selects the position whose ID equals the default card type.
	''' </summary>
	Private Sub InitCardImportTab()
		Dim iCardInfo As CardInfo
		Dim mCard_ListBoxEx As GenericListObj

		Dim mDefault_ListPos As Integer
		Dim mCardList_Index As Integer
        Dim m As KeyPro_ConfigMgr

        iCardInfo = New CardInfo
        m = New KeyPro_ConfigMgr

        ' Init must precede LoadKeyPro_Prarams, and the loaded KeyPro_Info is read below to decide
        ' on the extra entry.
        m.Init()

        m.LoadKeyPro_Prarams()

        CardTypeCombo.Items.Clear()

		' The table is cleared and then filled with fresh objects in slots 0 to 100, so it must
		' hold at least 101 slots.
		Array.Clear(mCardType_ListBoxColl, 0, mCardType_ListBoxColl.Length)

		Init_CardTypeList()

        ' Types 0 to 4 take positions 0 to 4, so for these the ID and the combo position are
        ' equal.
        For mCardList_Index = 0 To 4
            mCard_ListBoxEx = New GenericListObj
            mCard_ListBoxEx.mDescriptor = iCardInfo.GetCardDescriptor(mCardList_Index)
            mCard_ListBoxEx.mID = mCardList_Index
            CardTypeCombo.Items.Add(mCard_ListBoxEx)
            mCardType_ListBoxColl(mCardList_Index).mID = mCardList_Index
            mCardType_ListBoxColl(mCardList_Index).mListPosition = mCardList_Index
        Next

        ' After the For loop mCardList_Index is 5, so the optional entry is stored in slot 5 with
        ' position 5. It shows the USC_Type1 descriptor but carries the GE_CardInfor_Type ID.
        If m.KeyPro_Info.mReserved_Op = 1344 Then

            mCard_ListBoxEx = New GenericListObj
            mCard_ListBoxEx.mDescriptor = iCardInfo.GetCardDescriptor(CardInfo.UserCardType.USC_Type1)
            mCard_ListBoxEx.mID = CardInfo.UserCardType.GE_CardInfor_Type
            CardTypeCombo.Items.Add(mCard_ListBoxEx)
            mCardType_ListBoxColl(mCardList_Index).mID = mCard_ListBoxEx.mID
            mCardType_ListBoxColl(mCardList_Index).mListPosition = 5
        End If


        If iCardInfo.mDefaultCardType = CardInfo.UserCardType.Unselected Then
            CardTypeCombo.SelectedIndex = -1
        Else
            ' The first slot whose ID matches wins. For example, a default of GE_CardInfor_Type
            ' finds slot 5 and selects position 5. Setting SelectedIndex raises
            ' CardTypeCombo_SelectedIndexChanged, which repaints the input boxes.
            For mDefault_ListPos = 0 To mCardType_ListBoxColl.Length - 1
                If mCardType_ListBoxColl(mDefault_ListPos).mID = iCardInfo.mDefaultCardType Then
                    CardTypeCombo.SelectedIndex = mCardType_ListBoxColl(mDefault_ListPos).mListPosition

                    '' criteria met
                    Exit For
                End If
            Next
        End If
    End Sub

	''' <summary>
	''' Masks the ID boxes with asterisks when the user already has card access and blanks them
	''' otherwise. It then shows the group that fits the type: the eight hex boxes for raw 64-bit
	''' cards, or the import group with facility code and card ID for the listed formats.
	''' </summary>
	Private Sub PaintCardImportBox(ByVal CardType As CardInfo.UserCardType)

		If UserRecord.mCardAccessFlag Then      'just hide card info
			CardID_txt.Text = "********"
			FC_txt.Text = "*********"
		Else
			CardID_txt.Text = ""
			FC_txt.Text = ""
		End If

		Select Case CardType

			Case CardInfo.UserCardType.Standard_64Bit_Raw
				CardImport_GB.Visible = False
				SixtyFourBit_GB.Visible = True
				FC_lbl.Visible = False
				FC_txt.Visible = False
				CardID_lbl.Visible = True
				CardID_txt.Visible = True

			Case CardInfo.UserCardType.GE_40BitFormat_4002, CardInfo.UserCardType.USC_Type1
				CardImport_GB.Visible = True
				SixtyFourBit_GB.Visible = False
				FC_lbl.Visible = True
				FC_txt.Visible = True
				CardID_lbl.Visible = True
				CardID_txt.Visible = True
			Case CardInfo.UserCardType.Standard_26BitWeigand
				CardImport_GB.Visible = True
				SixtyFourBit_GB.Visible = False
				FC_lbl.Visible = True
				FC_txt.Visible = True
				CardID_lbl.Visible = True
				CardID_txt.Visible = True

			Case CardInfo.UserCardType.HID_Corporate_1000
				CardImport_GB.Visible = True
				SixtyFourBit_GB.Visible = False
				FC_lbl.Visible = True
				FC_txt.Visible = True
				CardID_lbl.Visible = True
				CardID_txt.Visible = True

			' Any other type hides both groups, leaving no card input visible.
			Case Else
				CardImport_GB.Visible = False
				SixtyFourBit_GB.Visible = False
		End Select
	End Sub

	''' <summary>
	''' Reads the item's mID as the card type rather than using the index. The item's ID is passed
	''' last to SetDefaultCardType, so it is the value left in place.
	''' </summary>
	Private Sub CardTypeCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CardTypeCombo.SelectedIndexChanged
        Dim cbo_contents As Object = New GenericListObj
        Dim mCardType As Integer


        oCardInfo.SetDefaultCardType(CardTypeCombo.SelectedIndex)

        cbo_contents = CardTypeCombo.SelectedItem()
        mCardType = cbo_contents.mID

        oCardInfo.SetDefaultCardType(mCardType)
        PaintCardImportBox(mCardType)

    End Sub

	''' <summary>
	''' Saves the card for the current user. It checks the selection and UserValidation, loads
	''' oCardInfo from the boxes, encodes it with ExplodeInfo and copies nine bytes into UserRecord.
	''' It then chooses add or update by checking whether the user's row exists.
	''' </summary>
	Private Sub CardInfoUpdate_cmd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CardInfoUpdate_cmd.Click

        Dim iCardType As Integer
        Dim cbo_contents As Object = New GenericListObj
        Dim UserRecInst As New DB_User_Record
        Dim SQLString As String
        Dim mUserID As String
        Dim ExecCheck As String               'for result of execute scalar

        If CardTypeCombo.SelectedIndex < 0 Then
            MsgBox("Please select a Card Type", MsgBoxStyle.Information)
            Exit Sub
        End If


        If UserValidation() = False Then Exit Sub

        'Collect card type
        cbo_contents = CardTypeCombo.SelectedItem()
        iCardType = cbo_contents.mID

        ' The boxes map in reverse order: CD_7 feeds mCardData1 and CD_0 feeds mCardData8. An
        ' empty box counts as 0.
        If iCardType = CardInfo.UserCardType.Standard_64Bit_Raw Then
            oCardInfo.mCardData1 = HexBoxValue(CD_7.Text)
            oCardInfo.mCardData2 = HexBoxValue(CD_6.Text)
            oCardInfo.mCardData3 = HexBoxValue(CD_5.Text)
            oCardInfo.mCardData4 = HexBoxValue(CD_4.Text)
            oCardInfo.mCardData5 = HexBoxValue(CD_3.Text)
            oCardInfo.mCardData6 = HexBoxValue(CD_2.Text)
            oCardInfo.mCardData7 = HexBoxValue(CD_1.Text)
            oCardInfo.mCardData8 = HexBoxValue(CD_0.Text)

        Else
            ' Val reads only the leading number and gives 0 for empty text, so "123abc" gives 123.
            ' Masked "********" text is not read; new values must be entered.
            If InStr(FC_txt.Text, "*") > 0 Or InStr(CardID_txt.Text, "*") > 0 Then
                MsgBox("Please enter the card information", MsgBoxStyle.Information)
                Exit Sub
            End If
            ' Val then CInt rounds to the nearest integer, so "12.6" gives 13. The card ID is kept
            ' as Decimal so that long numbers fit.
            oCardInfo.mFacilityCode = CInt(Val(FC_txt.Text))
            oCardInfo.mRawData = CDec(Val(CardID_txt.Text))
        End If


        ' ExplodeInfo receives the selected type along with whichever fields were set above. The
        ' nine mCardData values copied below are read from oCardInfo after this call.
        oCardInfo.ExplodeInfo(iCardType)

        ' LoadUserP runs before the card fields are set, so the card flag and bytes written next
        ' are the last writes to UserRecord in this method.
        LoadUserP()

        With UserRecord
            .mCardAccessFlag = True
            .mUserCardData(0) = oCardInfo.mCardData1
            .mUserCardData(1) = oCardInfo.mCardData2
            .mUserCardData(2) = oCardInfo.mCardData3
            .mUserCardData(3) = oCardInfo.mCardData4
            .mUserCardData(4) = oCardInfo.mCardData5
            .mUserCardData(5) = oCardInfo.mCardData6
            .mUserCardData(6) = oCardInfo.mCardData7
            .mUserCardData(7) = oCardInfo.mCardData8
            .mUserCardData(8) = oCardInfo.mCardData9
        End With

        mUserID = CStr(UserRecord.mUserID)
        SQLString = "SELECT * FROM Users WHERE UserID=" & mUserID
        ExecCheck = oUserDBMgr.ExcuteScalar(SQLString)

        ' An empty scalar result is treated as "no such user row" and leads to AddNew. Any other
        ' result leads to Update, and mModType is set to match the mode passed.
        If ExecCheck = "" Then              ' use addnew if record does not currently exist - otherwise use update
            UserRecord.mModType = KW_DB_Mgr.DBModType.AddNew
            oUserDBMgr.UserModifyRecord(UserRecord, KW_DB_Mgr.DBModType.AddNew)
        Else
            UserRecord.mModType = KW_DB_Mgr.DBModType.Update
            oUserDBMgr.UserModifyRecord(UserRecord, KW_DB_Mgr.DBModType.Update)
        End If

        MsgBox("Card Information updated", MsgBoxStyle.Information)
        RaiseEvent AfterUserSave(UserRecord)

        ' Checking the card-access box keeps the form in step with mCardAccessFlag, which was set
        ' True above.
        ckCardAcc.CheckState = CheckState.Checked

        ' Masks the boxes again in the same way as PaintCardImportBox does for users who have card
        ' access. This is why the asterisk check above makes the user type the values anew.
        CardID_txt.Text = "********"
        FC_txt.Text = "*********"

    End Sub

	' Sort direction toggles of lvwRest and LvwGrpKey: 1 ascending, 2 descending.
	Dim mRestSortOrder, mGrpKeySortOrder As Integer

	''' <summary>
	''' Both list views share this scheme: the order field starts at 0, so the first click sorts
	''' ascending and each later click flips direction. The toggle is shared across columns, so
	''' clicking a new column may start descending.
	''' </summary>
	Private Sub lvwRest_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvwRest.ColumnClick
		Dim AcendingSort As Boolean

		If mRestSortOrder = 1 Then
			AcendingSort = False
			mRestSortOrder = 2
		Else
			AcendingSort = True
			mRestSortOrder = 1
		End If

		' Create an instance of the ListView column sorter and
		' assign it to the ListView control.
		Me.lvwRest.ListViewItemSorter = New ListViewItemComparer(e.Column, AcendingSort)
		' Call the sort method to manually sort.
		Me.lvwRest.Sort()
		' Clearing the sorter after a one-off Sort stops the ListView from keeping items ordered,
		' so items added later stay where they are inserted.
		Me.lvwRest.ListViewItemSorter = Nothing
	End Sub

	''' <summary>
	''' Same toggle-and-sort steps as lvwRest_ColumnClick, using its own mGrpKeySortOrder so that
	''' each list keeps its own direction.
	''' </summary>
	Private Sub LvwGrpKey_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles LvwGrpKey.ColumnClick
		Dim AcendingSort As Boolean

		If mGrpKeySortOrder = 1 Then
			AcendingSort = False
			mGrpKeySortOrder = 2
		Else
			AcendingSort = True
			mGrpKeySortOrder = 1
		End If

		' Create an instance of the ListView column sorter and
		' assign it to the ListView control.
		Me.LvwGrpKey.ListViewItemSorter = New ListViewItemComparer(e.Column, AcendingSort)
		' Call the sort method to manually sort.
		Me.LvwGrpKey.Sort()
		Me.LvwGrpKey.ListViewItemSorter = Nothing
	End Sub

	''' <summary>
	''' Fills slots 0 to 100 with new objects. InitCardImportTab writes into them by index, so it
	''' calls this right after Array.Clear.
	''' </summary>
	Private Sub Init_CardTypeList()
		Dim i As Integer

		For i = 0 To 100
			mCardType_ListBoxColl(i) = New GenericListObj
		Next
	End Sub

	''' <summary>
	''' CD_0 through CD_7 share ValidateHexInput, so each box takes only hex digits and backspace.
	''' </summary>
	Private Sub CD_0_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles CD_0.KeyPress
		ValidateHexInput(e)
	End Sub

	Private Sub CD_1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles CD_1.KeyPress
		ValidateHexInput(e)
	End Sub

	Private Sub CD_2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles CD_2.KeyPress
		ValidateHexInput(e)
	End Sub

	Private Sub CD_3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles CD_3.KeyPress
		ValidateHexInput(e)
	End Sub

	Private Sub CD_4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles CD_4.KeyPress
		ValidateHexInput(e)
	End Sub

	Private Sub CD_5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles CD_5.KeyPress
		ValidateHexInput(e)
	End Sub

	Private Sub CD_6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles CD_6.KeyPress
		ValidateHexInput(e)
	End Sub

	Private Sub CD_7_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles CD_7.KeyPress
		ValidateHexInput(e)
	End Sub

	''' <summary>
	''' Digits and backspace (character 8) pass. Letters pass only when ValidateHexChar accepts
	''' them, and every other key is blocked. This filters typed keys only.
	''' </summary>
	Private Sub ValidateHexInput(ByVal e As System.Windows.Forms.KeyPressEventArgs)
		If Char.IsNumber(e.KeyChar) Or e.KeyChar = Chr(8) Then
			e.Handled = False
		ElseIf Char.IsLetter(e.KeyChar) Then
			Char.ToUpper(e.KeyChar)
			If ValidateHexChar(e) = True Then
				e.Handled = False
			Else
				e.Handled = True
			End If
		Else
			e.Handled = True
		End If
	End Sub

	''' <summary>
	''' Prefixing "&amp;H" makes the VB conversion read the text as hexadecimal, so "1F" gives 31.
	''' Blank or space-only text returns 0 before any conversion is tried.
	''' </summary>
	Private Function HexBoxValue(ByVal iText As String) As Integer
		If Trim(iText) = "" Then Return 0
		Return Convert.ToInt32(CDec("&H" & Trim(iText)))
	End Function

	''' <summary>
	''' Accepts A to F in either case, which completes the hex set that ValidateHexInput begins with
	''' digits.
	''' </summary>
	Private Function ValidateHexChar(ByVal e As System.Windows.Forms.KeyPressEventArgs) As Boolean

        If e.KeyChar = "A" Or e.KeyChar = "B" Or e.KeyChar = "C" Or e.KeyChar = "D" Or e.KeyChar = "E" Or e.KeyChar = "F" Then
            Return True
        ElseIf e.KeyChar = "a" Or e.KeyChar = "b" Or e.KeyChar = "c" Or e.KeyChar = "d" Or e.KeyChar = "e" Or e.KeyChar = "f" Then
            Return True
        Else
            Return False
        End If

    End Function
End Class
