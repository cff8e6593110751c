' Handles the main form's editing of key groups and time zones, plus importing users from a
' comma-separated file and copying the database file to a backup folder. Groups and time zones
' follow the same pattern: a list click or a New button fills an editor panel and a record object
' (GrpPack or TZPack), and a flag (NewGrpFlag or NewTZFlag) records whether it is new. Save copies
' the editor back into the record and passes it to oDBMgrPtr as AddNew or Update, then refreshes
' the lists and hides the editor. Group and time-zone numbers are offered only from the free
' numbers found in the loaded tables (GrpTable, TZTable, TDTable).
Option Strict Off
Option Explicit On 
Imports ADODB
Imports System.IO.File
Imports System
Imports System.IO
Imports System.Data
Partial Public Class frmMainDB
	Inherits System.Windows.Forms.Form

    'Open New Group Windows
    Private Sub cmdGrpNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdGrpNew.Click
        ' The counter is only used to clear every selection in the group list, so no old group
        ' stays highlighted while a new one is typed.
        Dim i As Integer
        txtGrpNo.Enabled = True
        txtGrpNo.Text = ""
        txtGrpName.Text = ""
        ' The group's key list starts empty and LoadMainKeyList puts every key in the available
        ' list, so a new group begins with no keys.
        lvwKeyList.Items.Clear()
        'Load Key List
        Call LoadMainKeyList()
        'No Key Asign to New Group
        NewGrpFlag = True
        ' A fresh record replaces the one from any group opened earlier, so a later save cannot
        ' carry over that group's number or keys.
        GrpPack = New DB_Group_Record
        CmdGrpSave.Visible = True
        cmdGrpDelete.Visible = False
        BtnGrpCancel.Visible = True
        GrpBoxGrp.Visible = True
        For i = 0 To lvwGroups.Items.Count - 1
            If lvwGroups.Items(i).Selected = True Then
                lvwGroups.Items(i).Selected = False
            End If
        Next i
        'Load Group No Comb When New Group button pressed
        LoadGrpComb()
        'init Group Release Type
        Call Set_GRT_GUI(DB_Group_Record.GrpReleaseType.GROUP_RELEASE_GLOBAL)
        ' NewGrpFlag was set True above, so this handler always takes the first caption; the
        ' branch matches the caption logic in the other editors.
        If NewGrpFlag = True Then
            CmdGrpSave.Text = gf_Get_GlobalString("1197")
        Else
            CmdGrpSave.Text = gf_Get_GlobalString("1182")
        End If
    End Sub
    ''' <summary>
    ''' Builds the list of free group numbers by marking each number used in GrpTable and listing
    ''' the unmarked ones from 1 to 250. For example, with groups 1, 2 and 5 stored, the list offers
    ''' 3, 4 and 6 through 250.
    ''' </summary>
    Private Sub LoadGrpComb()
        Dim iTempGrpTable As DataTable
        Dim idx As Integer
        Dim GrpCompArray(250) As Integer
        Dim IGrpNo As Integer
        iTempGrpTable = GrpTable
        For idx = 0 To iTempGrpTable.Rows.Count - 1
            ' The array slot is filled with the number itself, so a slot left at 0 means "unused";
            ' index 0 is never listed because the second loop starts at 1.
            IGrpNo = iTempGrpTable.Rows(idx).Item(0)
            GrpCompArray(IGrpNo) = IGrpNo
        Next
        iTempGrpTable = Nothing
        txtGrpNo.Items.Clear()
        For idx = 1 To 250
            If GrpCompArray(idx) = 0 Then
                txtGrpNo.Items.Add(idx)
            End If
        Next
    End Sub
    'cancel the new group add or group edit windows
    Private Sub BtnGrpCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BtnGrpCancel.Click
        CmdGrpSave.Visible = False
        cmdGrpDelete.Visible = False
        GrpBoxGrp.Visible = False
        BtnGrpCancel.Visible = False
    End Sub
    ''' <summary>
    ''' Opens the clicked group for editing, the counterpart of cmdGrpNew_Click: its keys (from
    ''' GroupKeyLists_Mod while a change is pending, else GroupKeyLists) go to the group's list, the
    ''' other keys stay available.
    ''' </summary>
    Private Sub lvwGroups_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lvwGroups.Click
        Dim oTable As DataTable
        If lvwGroups.SelectedItems.Count = 0 Then Exit Sub
        GrpPack = New DB_Group_Record
        With lvwGroups.SelectedItems(0)
            GrpPack.mGrpNo = CInt(.Text)
            GrpPack.mGrpName = .SubItems(1).Text
            ' Sub-item 3 holds the release type, and Val turns empty or non-numeric text into 0.
            GrpPack.mGrpRelType = CInt(Val(.SubItems(3).Text))
            ' A positive value in sub-item 2 marks a pending change, so keys are read from the
            ' modified key-list table instead of the stored one.
            If Val(.SubItems(2).Text) > 0 Then
                oTable = oDBMgrPtr.LoadTable(KW_DB_Mgr.KWDBType.GrpKeyLists_Mod, "GrpNo=" & GrpPack.mGrpNo)
            Else
                oTable = oDBMgrPtr.LoadTable(KW_DB_Mgr.KWDBType.GrpKeyLists, "GrpNo=" & GrpPack.mGrpNo)
            End If
        End With
        ' The number list offers only free numbers, so it holds just this group's number here.
        txtGrpNo.Items.Clear()
        txtGrpNo.Items.Add(GrpPack.mGrpNo)
        txtGrpNo.SelectedIndex = 0
        ' The number cannot be changed while editing, and txtGrpNo_Validating uses this disabled
        ' state to skip its duplicate-number check.
        txtGrpNo.Enabled = False
        txtGrpName.Text = GrpPack.mGrpName
        Call Set_GRT_GUI(GrpPack.mGrpRelType)
        ' Every key is listed as available first, then each key of the group is moved out of that
        ' list below, so no key appears in both lists.
        Call LoadMainKeyList()
        lvwKeyList.Items.Clear()
        For Each dr As DataRow In oTable.Rows
            For Each ListItm As System.Windows.Forms.ListViewItem In lvwAvKeys.Items
                ' List texts are zero-padded by LoadMainKeyList (key 12 shows as "0012"), so both
                ' sides are compared as integers.
                If CInt(ListItm.Text) = CInt(dr(0)) Then
                    ListItm.Remove()
                    lvwKeyList.Items.Add(ListItm)
                    ' Stops at the first match, so each key row moves at most one item to the
                    ' group's list.
                    Exit For
                End If
            Next
        Next
        ' Clearing the flag makes CmdGrpSave_Click send an Update and lets cmdGrpDelete_Click act
        ' on the loaded GrpPack.
        NewGrpFlag = False
        CmdGrpSave.Visible = True
        cmdGrpDelete.Visible = True
        BtnGrpCancel.Visible = True
        GrpBoxGrp.Visible = True
        CmdGrpSave.Text = gf_Get_GlobalString("1182")
    End Sub
    Private Sub lvwGroups_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvwGroups.ColumnClick
        ' Each header click flips between ascending and descending, as in the key list.
        Static iLastOrderCol As Integer
        ' The Static value starts at 0, so the first click sets 1 and sorts ascending; each later
        ' click switches between 1 and 2.
        iLastOrderCol = If(iLastOrderCol = 1, 2, 1)
        lvwGroups.ListViewItemSorter = New ListViewItemComparer(e.Column, iLastOrderCol = 1)
        lvwGroups.Sort()
        ' The sorter is removed right after sorting, so items added later keep their insertion
        ' order instead of being re-sorted.
        lvwGroups.ListViewItemSorter = Nothing
    End Sub
    Private Sub CmdLeft_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdLeft.Click
        ' Moves the checked available keys into the group's key list; cmdRight_Click does the
        ' reverse.
        Call MoveCheckedKeys(lvwAvKeys, lvwKeyList)
    End Sub
    Private Sub cmdRight_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRight.Click
        Call MoveCheckedKeys(lvwKeyList, lvwAvKeys)
    End Sub
    ''' <summary>
    ''' Moves every checked item from one list to the other. Index 0 is read on each pass because
    ''' removing an item shrinks CheckedItems, and the loop ends when none is left checked.
    ''' </summary>
    Private Sub MoveCheckedKeys(ByVal oFrom As System.Windows.Forms.ListView, ByVal oTo As System.Windows.Forms.ListView)
        Dim ListItm As System.Windows.Forms.ListViewItem
        Do While oFrom.CheckedItems.Count > 0
            ListItm = oFrom.CheckedItems(0)
            ListItm.Remove()
            ' Unchecking before the move keeps the item from arriving checked, which would send it
            ' straight back on the next button press.
            ListItm.Checked = False
            oTo.Items.Add(ListItm)
        Loop
    End Sub
    ''' <summary>
    ''' Saves the group with up to DB_Group_Record.MAX_GRP_SZ keys, as a new group or as a change.
    ''' </summary>
    Private Sub CmdGrpSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdGrpSave.Click
        Dim i As Integer
        ' Both a number and a non-blank name are needed; a name of only spaces counts as empty
        ' after Trim.
        If txtGrpNo.Text = "" Or Trim(txtGrpName.Text) = "" Then
            MessageBox.Show(gf_Get_GlobalString("1128"), gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        ' The size limit is checked before any key is copied into the record, so at most
        ' MAX_GRP_SZ keys are written to mGrpKeyList.
        If lvwKeyList.Items.Count > DB_Group_Record.MAX_GRP_SZ Then
            MessageBox.Show(gf_Get_GlobalString("1129") & "->" & DB_Group_Record.MAX_GRP_SZ, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        GrpPack.mGrpNo = CInt(txtGrpNo.Text)
        GrpPack.mGrpName = Trim(txtGrpName.Text)
        ' The release type is the combo's selected index, in the order Load_GRT_Combo added the
        ' entries.
        GrpPack.mGrpRelType = Get_GRT_GUI()
        For i = 0 To lvwKeyList.Items.Count - 1
            ' Keys are written from position 0 in the order of lvwKeyList; the zero-padded text
            ' converts back to the key number, e.g. "0012" becomes 12.
            GrpPack.mGrpKeyList(i) = CInt(lvwKeyList.Items(i).Text)
        Next
        ' NewGrpFlag decides the operation: set by cmdGrpNew_Click for AddNew, cleared by
        ' lvwGroups_Click for Update.
        If NewGrpFlag Then
            oDBMgrPtr.GroupModifyRecord(GrpPack, KW_DB_Mgr.DBModType.AddNew)
        Else
            oDBMgrPtr.GroupModifyRecord(GrpPack, KW_DB_Mgr.DBModType.Update)
        End If
        Call RefreshGroups()
        Call LoadGrpComb()
        ' Reuses the cancel handler to hide the editor and its buttons once the save is done.
        Call BtnGrpCancel_Click(sender, e)
    End Sub
    Private Sub cmdGrpDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGrpDelete.Click
        ' Deletes the group that lvwGroups_Click loaded into GrpPack; the Delete button is only
        ' shown after such a click.
        oDBMgrPtr.GroupModifyRecord(GrpPack, KW_DB_Mgr.DBModType.Delete)
        Call RefreshGroups()
        Call LoadGrpComb()
        Call BtnGrpCancel_Click(sender, e)
    End Sub
    'Add new group only allow enter digit no
    Private Sub txtGrpNo_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtGrpNo.KeyPress
        ' Control characters are let through so keys such as Backspace still edit the text.
        If Char.IsDigit(eventArgs.KeyChar) = False And Char.IsControl(eventArgs.KeyChar) = False Then
            eventArgs.Handled = True
        End If
    End Sub
    'New Group Add or Copy Verification
    Private Sub txtGrpNo_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles txtGrpNo.Validating
        Dim iMsg As String
        Dim Cancel As Boolean = eventArgs.Cancel
        ' An empty box passes without checks, and CmdGrpSave_Click later rejects it.
        If txtGrpNo.Text <> "" Then
            ' Numbers above 250 are rejected, the same upper bound LoadGrpComb uses when it lists
            ' free numbers.
            If CDbl(txtGrpNo.Text) > 250 Then
                iMsg = gf_Get_GlobalString("1120") & "->" & txtGrpNo.Text
                MessageBox.Show(iMsg, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                txtGrpNo.Text = ""
                Cancel = True
            ElseIf txtGrpNo.Enabled = True Then
                'add new group
                If oDBMgrPtr.ExitRecord(KW_DB_Mgr.KWDBType.Groups, CInt(txtGrpNo.Text)) = True Then
                    iMsg = gf_Get_GlobalString("1121") & "->" & txtGrpNo.Text
                    MessageBox.Show(iMsg, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    txtGrpNo.Text = ""
                    Cancel = True
                End If
            End If
        End If
        ' Setting Cancel keeps the focus in the number box until a valid number is entered.
        eventArgs.Cancel = Cancel
    End Sub
    'Load Group Release Type
    ''' <summary>
    ''' Lists every key of the cabinet as available for the group being edited.
    ''' </summary>
    Private Sub LoadMainKeyList()
        Dim ListItm As System.Windows.Forms.ListViewItem
        lvwAvKeys.Items.Clear()
        ' Without a loaded key table the available list is simply left empty.
        If KeyTable Is Nothing Then Exit Sub
        For Each dr As DataRow In KeyTable.Rows
            ' Key numbers are padded to four digits, e.g. 7 shows as "0007", which keeps the
            ' list's text sorting in numeric order.
            ListItm = New System.Windows.Forms.ListViewItem(Format(dr(0), "0000"))
            ListItm.SubItems.Add(mTrim(CStr(dr(1))))
            lvwAvKeys.Items.Add(ListItm)
        Next
    End Sub

    ''' <summary>
    ''' Adds the three release-type captions in a fixed order; their positions are the values that
    ''' Set_GRT_GUI selects and Get_GRT_GUI returns.
    ''' </summary>
    Private Sub Load_GRT_Combo()
        Dim strReleaseType As String
        strReleaseType = gf_Get_GlobalString("3100")
        CombGrpReleaseType.Items.Add(strReleaseType)
        strReleaseType = gf_Get_GlobalString("3101")
        CombGrpReleaseType.Items.Add(strReleaseType)
        strReleaseType = gf_Get_GlobalString("3102")
        CombGrpReleaseType.Items.Add(strReleaseType)
        CombGrpReleaseType.SelectedIndex = 0
    End Sub
    'Set Group Release Type
    Private Sub Set_GRT_GUI(ByVal GrpRelease_Type As DB_Group_Record.GrpReleaseType)
        ' A release type beyond the combo's entries leaves the current selection as it is; with
        ' three entries, a value of 5 changes nothing.
        If GrpRelease_Type < CombGrpReleaseType.Items.Count Then
            CombGrpReleaseType.SelectedIndex = CType(GrpRelease_Type, Integer)
        End If
    End Sub
    'Get Group Release Type
    Private Function Get_GRT_GUI() As Integer
        Dim i As Integer

        ' Returns -1 when nothing is selected, since that is what the ComboBox reports.
        i = CombGrpReleaseType.SelectedIndex
        Return i
    End Function
    'Switch Time Duation or Time Start/ End 
    Private Sub ckTD_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ckTD.CheckedChanged
        ' Checked means duration mode: the hour and minute spinners replace the start and end
        ' pickers, and the limit frame is hidden. Unchecked means start/end mode with the limit
        ' picker shown.
        If ckTD.Checked = True Then
            lbStartTime.Text = gf_Get_GlobalString("1122")
            lbEndTime.Text = gf_Get_GlobalString("1123")
            ' Every switch resets the shown time to zero, so values typed in one mode never carry
            ' into the other.
            UpDwHour.Value = 0
            UpDwMin.Value = 0
            DTStart.Visible = False
            DTEnd.Visible = False
            UpDwHour.Visible = True
            UpDwMin.Visible = True
            TZDuationScreenSet(False)
        Else
            lbStartTime.Text = gf_Get_GlobalString("1124")
            lbEndTime.Text = gf_Get_GlobalString("1125")
            DTStart.Text = "00:00"
            DTEnd.Text = "00:00"
            UpDwHour.Visible = False
            UpDwMin.Visible = False
            DTStart.Visible = True
            DTEnd.Visible = True
            TZDuationScreenSet(True)
        End If
    End Sub
    Private Sub TZDuationScreenSet(ByVal iFlag As Boolean)
        TimeLimitFrame.Visible = iFlag
        ' The limit is reset to 00:00 on every mode change, whether it is shown or hidden.
        DTLimit.Text = "00:00"
        DTLimit.Visible = iFlag
    End Sub
    ''' <summary>
    ''' Loads a duration-type entry into the time-zone editor and TZPack. The number list holds only
    ''' this entry's number, so the number cannot be switched while editing.
    ''' </summary>
    Private Sub lvwTds_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lvwTDs.Click
        With lvwTDs
            If .SelectedItems.Count > 0 Then
                cobTZNo.Items.Clear()
                cobTZNo.Items.Add(.SelectedItems(0).Text)
                cobTZNo.Text = .SelectedItems(0).Text
                txtTZName.Text = .SelectedItems(0).SubItems(1).Text
                ' Setting the mode first matters: the mode handler zeroes the spinners, so the
                ' duration has to be written after it.
                ckTD.Checked = True
                ' Sub-item 2 holds the duration as "HH:MM", split into hours and minutes by
                ' ConvertHourMin.
                UpDwHour.Text = ConvertHourMin(.SelectedItems(0).SubItems(2).Text, True)
                UpDwMin.Text = ConvertHourMin(.SelectedItems(0).SubItems(2).Text, False)
                NewTZFlag = False
                TZPack = New DB_TZ_Record
                TZPack.mTZ_No = CInt(cobTZNo.Text)
                TZPack.mTZName = Trim(txtTZName.Text)
                TZPack.mTypeTimeDuration = True
                ' A duration entry keeps its start at 0:00 and stores the duration in the end hour
                ' and minute fields.
                TZPack.mStartHr = 0
                TZPack.mStartMin = 0
                TZPack.mEndHr = CInt(UpDwHour.Text)
                TZPack.mEndMin = CInt(UpDwMin.Text)
                ' The CRC and checksum shown in sub-items 3 and 4 are kept so the record can be
                ' written back with them.
                TZPack.mCRC = CInt(.SelectedItems(0).SubItems(3).Text)
                TZPack.mChkSum = CInt(.SelectedItems(0).SubItems(4).Text)
                grpBoxTZ.Visible = True
                CmdTZDel.Visible = True
                cmdTZSave.Visible = True
                CmdCancel.Visible = True
            Else
                cobTZNo.Text = ""
                txtTZName.Text = ""
                grpBoxTZ.Visible = False
                CmdTZDel.Visible = False
                cmdTZSave.Visible = False
                CmdCancel.Visible = False
            End If
            ' NewTZFlag was cleared in the selected branch, so the caption follows it; with no
            ' selection it keeps the earlier state.
            If NewTZFlag = True Then
                cmdTZSave.Text = gf_Get_GlobalString("1197")
            Else
                cmdTZSave.Text = gf_Get_GlobalString("1182")
            End If
        End With
    End Sub
    ''' <summary>
    ''' Loads a start/end-type entry into the editor and TZPack. Sub-items 2 and 3 hold start and
    ''' end, 4 and 5 the CRC and checksum, and 6 the limit time.
    ''' </summary>
    Private Sub lvwTZs_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lvwTZs.Click
        With lvwTZs
            If .SelectedItems.Count > 0 Then
                cobTZNo.Items.Clear()
                cobTZNo.Items.Add(.SelectedItems(0).Text)
                cobTZNo.Text = .SelectedItems(0).Text
                txtTZName.Text = .SelectedItems(0).SubItems(1).Text
                ' Unchecking switches to the pickers, and the mode handler resets them to 00:00,
                ' so the stored times are assigned after this line.
                ckTD.Checked = False
                DTStart.Text = .SelectedItems(0).SubItems(2).Text
                DTEnd.Text = .SelectedItems(0).SubItems(3).Text
                DTLimit.Text = .SelectedItems(0).SubItems(6).Text
                NewTZFlag = False
                TZPack = New DB_TZ_Record
                TZPack.mTZ_No = CInt(cobTZNo.Text)
                TZPack.mTZName = Trim(txtTZName.Text)
                TZPack.mTypeTimeDuration = False
                ' The record takes its times back from the pickers, so it holds what the pickers
                ' parsed from the list text.
                TZPack.mStartHr = DTStart.Value.Hour
                TZPack.mStartMin = DTStart.Value.Minute
                TZPack.mEndHr = DTEnd.Value.Hour
                TZPack.mEndMin = DTEnd.Value.Minute
                TZPack.mCRC = CInt(.SelectedItems(0).SubItems(4).Text)
                TZPack.mChkSum = CInt(.SelectedItems(0).SubItems(5).Text)
                TZPack.mTZ_SubDuration_Hr = DTLimit.Value.Hour
                TZPack.mTZ_SubDuration_Mn = DTLimit.Value.Minute
                grpBoxTZ.Visible = True
                CmdTZDel.Visible = True
                cmdTZSave.Visible = True
                CmdCancel.Visible = True
            Else
                cobTZNo.Text = ""
                txtTZName.Text = ""
                grpBoxTZ.Visible = False
                CmdTZDel.Visible = False
                cmdTZSave.Visible = False
                CmdCancel.Visible = False
            End If
            If NewTZFlag = True Then
                cmdTZSave.Text = gf_Get_GlobalString("1197")
            Else
                cmdTZSave.Text = gf_Get_GlobalString("1182")
            End If
        End With
    End Sub
    ''' <summary>
    ''' Splits "HH:MM" text: the first two characters give the hour and everything from the fourth
    ''' character on gives the minutes. For "02:30" this gives "02" and "30".
    ''' </summary>
    Private Function ConvertHourMin(ByVal HourMin As String, ByVal HourFlag As Boolean) As String
        If HourFlag Then
            ConvertHourMin = Strings.Left(HourMin, 2)
        Else
            ConvertHourMin = Mid(HourMin, 4)
        End If
    End Function
    'Open New TimeZone 
    Private Sub CmdTZNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdTZNew.Click
        Call newTZinit()
    End Sub
    ''' <summary>
    ''' Opens the time-zone editor for a new entry. Start/end zones (TZTable) and durations
    ''' (TDTable) share one number space, so numbers used in either table are marked. For example,
    ''' with zones 1 and 3 and duration 2 stored, the list offers 4 through 99.
    ''' </summary>
    Private Sub newTZinit()
        Dim iFor As Integer
        Dim iTZNo As Integer
        Dim TZCompArray(100) As Integer
        Dim iTempTable As DataTable
        iTempTable = TZTable
        For iFor = 0 To iTempTable.Rows.Count - 1
            iTZNo = CInt(iTempTable.Rows(iFor).Item(0))
            TZCompArray(iTZNo) = iTZNo
        Next
        iTempTable = Nothing
        iTempTable = TDTable
        For iFor = 0 To iTempTable.Rows.Count - 1
            iTZNo = iTempTable.Rows(iFor).Item(0)
            TZCompArray(iTZNo) = iTZNo
        Next
        iTempTable = Nothing
        cobTZNo.Items.Clear()
        For iFor = 1 To 99
            If TZCompArray(iFor) = 0 Then
                cobTZNo.Items.Add(iFor)
            End If
        Next
        'init TZ info GUI
        txtTZName.Text = ""
        ' Unchecking puts the editor in start/end mode; the pickers are then set to 00:00
        ' explicitly.
        ckTD.Checked = False
        DTStart.Text = "00:00"
        DTEnd.Text = "00:00"
        ' NewTZFlag is set True just above, so the caption check below always picks the first
        ' caption here.
        NewTZFlag = True
        DTLimit.Text = "00:00"
        TZPack = New DB_TZ_Record
        grpBoxTZ.Visible = True
        CmdTZDel.Visible = False
        cmdTZSave.Visible = True
        CmdCancel.Visible = True
        If NewTZFlag = True Then
            cmdTZSave.Text = gf_Get_GlobalString("1197")
        Else
            cmdTZSave.Text = gf_Get_GlobalString("1182")
        End If
    End Sub
    'Save TimeZone
    Private Sub cmdTZSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdTZSave.Click
        Dim iMsg As String
        Dim iTimeDuationFlag As Boolean
        ' A number and a non-blank name are both needed; otherwise the warning at the end is shown
        ' and nothing is saved.
        If cobTZNo.Text <> "" And Trim(txtTZName.Text) <> "" Then
            TZPack.mTZ_No = CInt(cobTZNo.Text)
            TZPack.mTZName = Trim(txtTZName.Text)
            If ckTD.Checked = True Then
                'Time Duration Sub Control
                If CDbl(UpDwHour.Text) = 0 And CDbl(UpDwMin.Text) = 0 Then
                    iTimeDuationFlag = False
                Else
                    iTimeDuationFlag = True
                End If
                If iTimeDuationFlag = True Then
                    TZPack.mTypeTimeDuration = True
                    TZPack.mStartHr = 0
                    TZPack.mStartMin = 0
                    TZPack.mEndHr = CInt(UpDwHour.Text)
                    TZPack.mEndMin = CInt(UpDwMin.Text)
                Else
                    iMsg = gf_Get_GlobalString("1126")
                    MessageBox.Show(iMsg, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
            Else
                TZPack.mTypeTimeDuration = False
                ' In start/end mode, equal start and end values are rejected; the limit time is
                ' only stored in this mode.
                If DateTime.Compare(DTStart.Value, DTEnd.Value) <> 0 Then
                    TZPack.mStartHr = DTStart.Value.Hour
                    TZPack.mStartMin = DTStart.Value.Minute
                    TZPack.mEndHr = DTEnd.Value.Hour
                    TZPack.mEndMin = DTEnd.Value.Minute
                    TZPack.mTZ_SubDuration_Hr = DTLimit.Value.Hour
                    TZPack.mTZ_SubDuration_Mn = DTLimit.Value.Minute
                Else
                    iMsg = gf_Get_GlobalString("1127")
                    MessageBox.Show(iMsg, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
            End If

            ' A new entry is added and the editor is reset by newTZinit, so the panel stays open
            ' for the next new entry with the free-number list rebuilt.
            If NewTZFlag = True Then
                oDBMgrPtr.TZModifyRecord(TZPack, KW_DB_Mgr.DBModType.AddNew)
                Call RefreshTZs()
                Call newTZinit()
            Else
                Dim iSQLStr As String
                Dim iTZPack As String
                iSQLStr = "SELECT * FROM TimeZones WHERE TZNo=" & CStr(TZPack.mTZ_No)
                ' The lookup returns "" when no TimeZones row has this number, and that case falls
                ' back to AddNew instead of Update.
                iTZPack = oDBMgrPtr.ExcuteScalar(iSQLStr)
                If iTZPack <> "" Then
                    oDBMgrPtr.TZModifyRecord(TZPack, KW_DB_Mgr.DBModType.Update)
                Else
                    oDBMgrPtr.TZModifyRecord(TZPack, KW_DB_Mgr.DBModType.AddNew)
                End If
                Call RefreshTZs()
                cobTZNo.Items.Clear()
                txtTZName.Text = ""
                ckTD.Checked = False
                DTStart.Text = "00:00"
                DTEnd.Text = "00:00"
                ' After an edit the editor is cleared and hidden, unlike a new entry, which leaves
                ' it open.
                grpBoxTZ.Visible = False
                CmdTZDel.Visible = False
                cmdTZSave.Visible = False
                CmdCancel.Visible = False
            End If
        Else
            iMsg = gf_Get_GlobalString("1128")
            MessageBox.Show(iMsg, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub
    'delete Time Zone
    Private Sub CmdTZDel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdTZDel.Click
        Dim iMsg As String
        ' Delete acts only on an entry opened from a list; a new, unsaved entry gets the warning
        ' instead.
        If NewTZFlag = False And cobTZNo.Text <> "" Then
            ' TZPack holds the entry loaded by lvwTds_Click or lvwTZs_Click, and that record is
            ' what gets deleted.
            oDBMgrPtr.TZModifyRecord(TZPack, KW_DB_Mgr.DBModType.Delete)
            Call RefreshTZs()
            cobTZNo.Items.Clear()
            txtTZName.Text = ""
            ckTD.Checked = False
            DTStart.Text = "00:00"
            DTEnd.Text = "00:00"
            grpBoxTZ.Visible = False
            CmdTZDel.Visible = False
            cmdTZSave.Visible = False
            CmdCancel.Visible = False
        Else
            iMsg = gf_Get_GlobalString("1126")
            MessageBox.Show(iMsg, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub
    'Cancel button click Event 
    Private Sub CmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCancel.Click
        grpBoxTZ.Visible = False
        CmdTZDel.Visible = False
        cmdTZSave.Visible = False
        CmdCancel.Visible = False
    End Sub
    ' Sort direction toggles of lvwTDs and lvwTZs: 1 ascending, 2 descending.
    Dim lbTDs, lbTZs As Integer
    'lvwTDs_ColumnClick function
    Private Sub lvwTDs_ColumnClick(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ColumnClickEventArgs) Handles lvwTDs.ColumnClick
        Dim iAscen As Boolean
        ' lbTDs starts at 0, so the first click sorts ascending and each later click switches
        ' direction.
        If lbTDs = 1 Then
            lbTDs = 2
            iAscen = False ' Sort the rows in the descending order.
        Else
            lbTDs = 1
            iAscen = True  ' Sort the rows in the ascending order.
        End If
        '' Sort the rows in the list view based on the clicked column.
        lvwTDs.ListViewItemSorter = New ListViewItemComparer(eventArgs.Column, iAscen)
        lvwTDs.Sort()
        ' Removing the sorter keeps the list from re-sorting when items are added later.
        lvwTDs.ListViewItemSorter = Nothing
    End Sub
    Private Sub lvwTZs_ColumnClick(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ColumnClickEventArgs) Handles lvwTZs.ColumnClick
        Dim iAscen As Boolean
        ' Same toggle as lvwTDs_ColumnClick, kept in a separate field so each list has its own
        ' sort direction.
        If lbTZs = 1 Then
            lbTZs = 2
            iAscen = False ' Sort the rows in the descending order.
        Else
            lbTZs = 1
            iAscen = True  ' Sort the rows in the ascending order.
        End If
        '' Sort the rows in the list view based on the clicked column.
        lvwTZs.ListViewItemSorter = New ListViewItemComparer(eventArgs.Column, iAscen)
        lvwTZs.Sort()
        lvwTZs.ListViewItemSorter = Nothing
    End Sub
    'Menu Importing User into User List
    Private Sub MenuImport_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuImport.Click
        Dim iMsg As String
        Dim iResult As DialogResult
        Dim iImportEDFile As String
        Dim UserPack As DB_User_Record
        Dim iOpenFileDlg As dlgFileFolderSeletor
        Dim iLine As String
        Dim sr As System.IO.StreamReader
        Dim iCount As Integer
        'Select File
        iOpenFileDlg = New dlgFileFolderSeletor
        iCount = 1
        iImportEDFile = iOpenFileDlg.SelectFileItem()
        If iImportEDFile <> "" Then
            iMsg = gf_Get_GlobalString("1130") & " " & iImportEDFile & " " & gf_Get_GlobalString("1131")
            iResult = MessageBox.Show(iMsg, gf_Get_GlobalString("1136"), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If iResult = DialogResult.Yes Then
                sr = New System.IO.StreamReader(iImportEDFile)
                Me.Cursor = Cursors.WaitCursor
                ' The first line is read and skipped before the loop, so only the following lines
                ' are imported.
                iLine = sr.ReadLine
                ' Peek returns -1 at end of file, so the loop reads until the file is exhausted.
                Do Until sr.Peek = -1
                    iLine = sr.ReadLine
                    UserPack = GetUserP(iLine, iCount)
                    ' Lines that GetUserP rejects come back as Nothing and are skipped; the
                    ' remaining lines are still imported.
                    If UserPack IsNot Nothing Then
                        Call UserRecordStore(UserPack)
                    End If
                    iCount = iCount + 1
                Loop
                Me.Cursor = Cursors.Default
                sr.Close()
                'Refresh Grid
                RefreshUserGrid()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Writes one imported user as an insert or an update. ExcuteScalar returns "" when no Users
    ''' row has this UserID, which selects AddNew; any other result selects Update.
    ''' </summary>
    Private Sub UserRecordStore(ByVal iUserPack As DB_User_Record)
        Dim iSQLStr As String
        Dim iUser As String
        iSQLStr = "SELECT * FROM Users WHERE UserID=" & CStr(iUserPack.mUserID)
        iUser = oDBMgrPtr.ExcuteScalar(iSQLStr)
        If iUser = "" Then
            oDBMgrPtr.UserModifyRecord(iUserPack, KW_DB_Mgr.DBModType.AddNew)
        Else
            oDBMgrPtr.UserModifyRecord(iUserPack, KW_DB_Mgr.DBModType.Update)
        End If
        ' The extra user information is written only when GetUserInfoArray found some in the line.
        If iUserPack.UserInfo IsNot Nothing Then
            oDBMgrPtr.UserInfoModify(iUserPack.UserInfo)
        End If
    End Sub
    ''' <summary>
    ''' Parses one comma-separated line into a user record, by fixed column position from 0 to 12.
    ''' It returns Nothing when the first character is not a digit, and also when any conversion or
    ''' missing column throws, e.g. a line such as "12,Ann,Lee" has no column 3.
    ''' </summary>
    Private Function GetUserP(ByVal iline As String, ByVal icount As Integer) As DB_User_Record
        'split Line
        Dim iLineDiv() As String
        Dim iUserP As DB_User_Record
        iUserP = New DB_User_Record
        iLineDiv = Split(iline, ",")
        Try
            ' Only the first character of column 0 is tested, so a header or text line is skipped
            ' without raising an error.
            If Char.IsNumber(CChar(iLineDiv(0))) Then
                'UserID
                iUserP.mUserID = CInt(iLineDiv(0))
                'UserFName
                iUserP.mUserFName = Trim(iLineDiv(1))
                iUserP.mUserLName = Trim(iLineDiv(2))
                ' An empty PIN column becomes 9999; any other text goes through Val, so
                ' non-numeric text gives 0.
                If iLineDiv(3) = "" Then
                    iLineDiv(3) = CStr(9999)
                End If
                iUserP.mUserPIN = CInt(Val(iLineDiv(3)))
                Dim icode As Integer
                If iLineDiv(4) = "" Then
                    icode = 4
                Else
                    icode = CInt(Val(iLineDiv(4)))
                End If
                ' The access level defaults to 4 when empty or above 5; for example, "7" becomes 4
                ' and "3" stays 3.
                If icode > 5 Then
                    icode = 4
                End If
                iUserP.mUserAccessLevel = icode
                ' Empty flag columns are treated as False; CBool accepts "True", "False" or
                ' numbers, where any non-zero number is True.
                If iLineDiv(5) = "" Then
                    iLineDiv(5) = CStr(False)
                End If
                iUserP.mRestKeyFlag = CBool(iLineDiv(5))
                'Single Key Access or Multi Key Access
                icode = CInt(Val(iLineDiv(6)))
                ' Column 6 above 15 becomes 0; a value of 1 also sets the single-key flag, and the
                ' value itself is stored as the multi-key count.
                If icode > 15 Then
                    icode = 0
                End If
                If icode = 1 Then
                    iUserP.mSingleKeyAccFlag = True
                Else
                    iUserP.mSingleKeyAccFlag = False
                End If
                iUserP.mMultiKeyCt = icode
                If iLineDiv(7) = "" Then
                    iLineDiv(7) = CStr(False)
                End If
                iUserP.mCardAccessFlag = CBool(iLineDiv(7))
                If iLineDiv(8) = "" Then
                    iLineDiv(8) = CStr(False)
                End If
                iUserP.mBiometricAccessFlag = CBool(iLineDiv(8))
                If iLineDiv(9) = "" Then
                    iLineDiv(9) = CStr(False)
                End If
                iUserP.mEmerRelFlag = CBool(iLineDiv(9))
                If iLineDiv(10) = "" Then
                    iLineDiv(10) = CStr(False)
                End If
                iUserP.mOneTimeAccFlag = CBool(iLineDiv(10))
                If iLineDiv(11) = "" Then
                    iLineDiv(11) = CStr(False)
                End If
                iUserP.mInstantKeyRel = CBool(iLineDiv(11))
                If iLineDiv(12) = "" Then
                    iLineDiv(12) = CStr(0)
                End If
                iUserP.mDeptID = CInt(iLineDiv(12))
                ' Imported users get the same fixed value for both start and end dates instead of
                ' a value from the file.
                iUserP.mUserStartDate = #1/1/1900#
                iUserP.mUserEndDate = #1/1/1900#
                'user info array from 13 to end
                iUserP.UserInfo = GetUserInfoArray(iline)
            Else
                iUserP = Nothing
            End If
            GetUserP = iUserP
        Catch ex As Exception
            ' The error number and text are logged with the MainDB01 tag, and Nothing makes the
            ' import skip this line.
            oLogger.AddLogEntry("MainDB01: " & CStr(Err.Number) & ">" & Err.Description)
            GetUserP = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Collects the optional user information from columns 13 onward. It returns a 13-element array
    ''' only when at least one of those columns is non-empty, and Nothing otherwise.
    ''' </summary>
    Private Function GetUserInfoArray(ByVal iline As String) As Object
        'user info array from 13 to end
        Dim iLineDiv() As String
        Dim iMaxSize As Integer
        Dim icount As Integer
        Dim iAssignFlag As Boolean
        iLineDiv = Split(iline, ",")
        Dim InfoArray(12) As String
        'check if info has user info
        iAssignFlag = False
        Try
            ' UBound gives the last column index, so a line of 16 fields gives 15 and only columns
            ' 13 to 15 are read.
            iMaxSize = UBound(iLineDiv)
            For icount = 13 To iMaxSize
                If iLineDiv(icount) <> "" Then
                    iAssignFlag = True
                    Exit For
                End If
            Next
            If iAssignFlag = True Then
                ' Every slot is set to "" first, so columns the line lacks come back as empty
                ' strings rather than Nothing.
                For icount = 0 To 12
                    InfoArray(icount) = ""
                Next
                If iMaxSize > 12 Then
                    ' Element 0 carries the user ID from column 0, and elements 1 to 11 take
                    ' columns 13 to 23; columns after 23 are ignored and element 12 stays "".
                    InfoArray(0) = iLineDiv(0)
                    InfoArray(1) = iLineDiv(13) & ""
                End If
                If iMaxSize > 13 Then
                    InfoArray(2) = iLineDiv(14) & ""
                End If
                If iMaxSize > 14 Then
                    InfoArray(3) = iLineDiv(15) & ""
                End If
                If iMaxSize > 15 Then
                    InfoArray(4) = iLineDiv(16) & ""
                End If
                If iMaxSize > 16 Then
                    InfoArray(5) = iLineDiv(17) & ""
                End If
                If iMaxSize > 17 Then
                    InfoArray(6) = iLineDiv(18) & ""
                End If
                If iMaxSize > 18 Then
                    InfoArray(7) = iLineDiv(19) & ""
                End If
                If iMaxSize > 19 Then
                    InfoArray(8) = iLineDiv(20) & ""
                End If
                If iMaxSize > 20 Then
                    InfoArray(9) = iLineDiv(21) & ""
                End If
                If iMaxSize > 21 Then
                    InfoArray(10) = iLineDiv(22) & ""
                End If
                If iMaxSize > 22 Then
                    InfoArray(11) = iLineDiv(23) & ""
                End If
                GetUserInfoArray = InfoArray
            Else
                GetUserInfoArray = Nothing
            End If
        Catch ex As Exception
            ' Errors are logged with the MainDB02 tag and the user is then stored without extra
            ' information.
            oLogger.AddLogEntry("MainDB02: " & CStr(Err.Number) & ">" & Err.Description)
            GetUserInfoArray = Nothing
        End Try
    End Function
    'Backup the database into the configured backup folder
    Private Sub MenuDBBackup_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuDBBackup.Click
        Dim iBackupFolder As String
        Dim iMsg As String
        Dim ixDBFileN As String
        Dim iDestFileN As String
        ' The backup folder is read from a freshly initialised configuration object rather than
        ' from state already held by the form.
        Dim oAppConfig As New KeyPro_ConfigMgr
        oAppConfig.Init()
        iBackupFolder = oAppConfig.KeyPro_Info.mMainDBBackupPath
        ' The database file is named after the active cabinet (mActiveKW) in mDBPath. The copy
        ' keeps that name with a .Bak extension, so every backup of the same cabinet goes to the
        ' same file.
        ixDBFileN = mDBPath & "\" & mActiveKW & ".mdb"
        iDestFileN = iBackupFolder & "\" & mActiveKW & ".Bak"
        FileCopy(ixDBFileN, iDestFileN)
        iMsg = gf_Get_GlobalString("1133")
        MessageBox.Show(iMsg, gsAPPLICATION_NAME)
    End Sub
End Class
