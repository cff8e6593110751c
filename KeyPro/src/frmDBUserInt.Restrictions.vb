' Manages a user's access restrictions, extra info fields, saving or deleting across several KW
' databases, and biometric editing. ckRest, KeyRestFlag and GrpRestFlag decide whether LvwGrpKey
' is filled with keys or with groups. CmdRestAdd then copies the checked entries into lvwRest as
' seven-column rows, using the TZ chosen in CombTZ and the Dow mask from GetDow. CmdRestRemove
' deletes checked rows, and both buttons set mRestChangeFlag and refresh the row-count label. The
' MultipleKWSelector handlers apply the save or delete to the active KW first and then to every
' other KW in the returned list.
Option Strict Off
Option Explicit On

Imports KeyPro.KW_DB_Mgr
Imports KeyProBioMgr

Partial Public Class frmDBUserInt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills CombTZ with a leading entry whose mIndex is 0, then one Combo_Packet per TZsBlend row,
    ''' with mIndex set to that row's TZ number. CmdRestAdd stores the selected packet's mIndex in
    ''' the restriction row, so picking the leading entry yields TZ 0.
    ''' </summary>
    Private Sub LoadTZCombo()
        Dim oRS_TZs As New DataTable
        Dim oRow As DataRow
        Dim No As Integer
        Dim oTZRec As DB_TZ_Record
        No = 1
        oRS_TZs = oUserDBMgr.LoadTable(KW_DB_Mgr.KWDBType.TZsBlend, "")
        Dim oCombPacket As Combo_Packet


        CombTZ.Items.Clear()
        oCombPacket = New Combo_Packet
        Dim iDataString As String = gf_Get_GlobalString("2214")
        oCombPacket.mDataString = iDataString
        oCombPacket.mIndex = 0
        CombTZ.Items.Add(oCombPacket)
        For Each oRow In oRS_TZs.Rows
            oTZRec = New DB_TZ_Record

            With oTZRec
                ' Columns are read by position: 0 to 6 are fixed fields and column 11 holds the
                ' total minutes. Val on that column's text gives 0 for an empty or non-numeric
                ' value instead of throwing.
                .mTZ_No = CInt(oRow(0))
                .mTZName = CStr(oRow(1))
                .mStartHr = CInt(oRow(2))
                .mEndHr = CInt(oRow(3))
                .mStartMin = CInt(oRow(4))
                .mEndMin = CInt(oRow(5))
                .mTypeTimeDuration = CBool(oRow(6))
                .mTZDTotalMin = CLng(Val(oRow(11).ToString))
                .UnPackTZDurationMin()
                iDataString = .BuildFormatedString
            End With

            oCombPacket = New Combo_Packet
            oCombPacket.mDataString = iDataString
            oCombPacket.mIndex = oTZRec.mTZ_No
            CombTZ.Items.Add(oCombPacket)
        Next

        ' The leading entry was always added above, so the count is at least 1 and the first entry
        ' is always selected.
        If CombTZ.Items.Count > 0 Then _
            CombTZ.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' KeyFlag True loads the whole Keys table and pads the number to four digits. False loads
    ''' GroupsBlend without rows whose ModType is Delete and pads to three digits. For example,
    ''' number 7 shows as "0007" for a key and "007" for a group. The padded text and the trimmed
    ''' name in subitem 1 are the pair FindRow later matches on.
    ''' </summary>
    Private Sub LoadKeyGrpRestLists(ByVal KeyFlag As Boolean)
        Dim oItem As ListViewItem
        Dim oListView As ListView
        Dim oRS As New DataTable
        Dim oRow As DataRow
        Dim i, iMax As Integer, sS As String
        ' sFilter is used as the table filter for groups, then reused below as scratch text for
        ' each row's display values.
        Dim sFilter As String = "ModType<>" & CStr(DBModType.Delete)

        If KeyFlag Then
            oRS = oUserDBMgr.LoadTable(KeyPro.KW_DB_Mgr.KWDBType.Keys, "")
        Else
            oRS = oUserDBMgr.LoadTable(KWDBType.GroupsBlend, sFilter)
        End If

        oListView = LvwGrpKey
        With oListView
            .BeginUpdate()
            .Items.Clear()
            iMax = oRS.Columns.Count - 1

            For Each oRow In oRS.Rows
                If KeyFlag Then
                    sFilter = Format(oRow(0), "0000")
                Else
                    sFilter = Format(oRow(0), "000")
                End If

                oItem = New ListViewItem(sFilter)


                .Items.Add(oItem)

                sFilter = mTrim(CStr(oRow(1)))
                oItem.SubItems.Add(sFilter)


            Next
            .EndUpdate()
        End With
    End Sub

    ''' <summary>
    ''' Every item is scanned, so if no item has index RowN nothing changes. Each subitem is given
    ''' the item's colour separately because subitems carry their own BackColor.
    ''' </summary>
    Private Sub paintRowBackColor(ByVal lv As ListView, ByVal RowN As Integer, ByVal color1 As Color)
        'Sets the background color of the specified ListView's row, by row index (RowN)
        Dim li As ListViewItem, subI As ListViewItem.ListViewSubItem
        For Each li In lv.Items
            If li.Index = RowN Then
                'Now change background color
                li.BackColor = color1
                For Each subI In li.SubItems
                    subI.BackColor = li.BackColor
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Acts only when the box becomes checked; unchecking leaves the list and label as they are.
    ''' </summary>
    Private Sub KeyRestFlag_CheckedChanged(sender As Object, e As EventArgs) Handles KeyRestFlag.CheckedChanged
        If KeyRestFlag.Checked Then
            lbKeyGrpList.Text = gf_Get_GlobalString("1076")
            LoadKeyGrpRestLists(True)
            GrpBoxGrpKey.Visible = True

        End If
    End Sub

    Private Sub GrpRestFlag_CheckedChanged(sender As Object, e As EventArgs) Handles GrpRestFlag.CheckedChanged
        If GrpRestFlag.Checked Then
            lbKeyGrpList.Text = gf_Get_GlobalString("1077")
            LoadKeyGrpRestLists(False)
            GrpBoxGrpKey.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' For each checked entry in LvwGrpKey, FindRow looks for an lvwRest row with the same number
    ''' and name. A match is overwritten in place; otherwise a new row is added with number, name,
    ''' restriction flag, TZ, Dow mask, Dow text and the AddNew mod type. New rows stop once lvwRest
    ''' holds 25 items. The flag is True in key mode and False in group mode, as formatted by
    ''' gf_ConvertBoolean.
    ''' </summary>
    Private Sub CmdRestAdd_Click(sender As Object, e As EventArgs) Handles CmdRestAdd.Click
        Dim sRest As String, sFN As String, sFN_Name As String
        Dim iTZ As Integer, bFlag As Boolean = True

        Dim iIndex As Integer
        Dim sMessage As String
        Dim sText As String, sName As String, sS As String, iP As Integer
        Dim [iS] As Integer
        With lvwRest
            If LvwGrpKey.CheckedItems.Count > 0 Then
                mRestChangeFlag = True

                Dim oCombPacket As Combo_Packet

                ' With Option Strict Off the selected item is converted to Combo_Packet at run
                ' time; LoadTZCombo preselects index 0, so a selection normally exists.
                oCombPacket = CombTZ.SelectedItem
                iTZ = oCombPacket.mIndex

                ' GetDow checks all seven Dow boxes when none is checked, so the row then gets
                ' mask 127.
                Dim iDOW As Integer = GetDow()

                Dim sDow As String

                sDow = GetDowString(iDOW)

                If KeyRestFlag.Checked Then
                    sRest = gf_ConvertBoolean(True)
                Else
                    sRest = gf_ConvertBoolean(False)
                End If
                Dim oLItem As ListViewItem


                .BeginUpdate()

                For [iS] = 0 To LvwGrpKey.CheckedItems.Count - 1

                    sFN_Name = LvwGrpKey.CheckedItems([iS]).Text
                    sFN = LvwGrpKey.CheckedItems([iS]).SubItems(1).Text 'MOD 3/2/07 Added Rest Grp Name in Database
                    iIndex = FindRow(sFN_Name, sFN)

                    ' FindRow returns Items.Count when nothing matches, so an index past the last
                    ' row means the entry is new.
                    If iIndex > .Items.Count - 1 Then
                        ' Example: with 24 rows and three new checked entries, the first is added,
                        ' the second shows warning 1075, and the third is skipped silently because
                        ' bFlag is already False.
                        If .Items.Count < 25 Then
                            oLItem = New ListViewItem(sFN_Name)

                            .Items.Add(oLItem)
                            sText = LvwGrpKey.CheckedItems([iS]).SubItems(1).Text 'MOD 3/2/07

                            oLItem.SubItems.Add(sText)
                            oLItem.SubItems.Add(sRest)
                            oLItem.SubItems.Add(CStr(iTZ))
                            oLItem.SubItems.Add(CStr(iDOW))
                            oLItem.SubItems.Add(sDow)
                            oLItem.SubItems.Add(CStr(DBModType.AddNew))
                        Else

                            If bFlag Then
                                sMessage = gf_Get_GlobalString("1075")
                                MessageBox.Show(sMessage, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)

                                bFlag = False
                            End If
                        End If
                    Else
                        'Replace An Existing Item :: 3-4-2011 Fix Bug
                        sText = LvwGrpKey.CheckedItems([iS]).SubItems(1).Text 'MOD 3/2/07 'FIX DISPLAY :: 3/4/2011
                        .Items(iIndex).SubItems(1).Text = sText
                        .Items(iIndex).SubItems(2).Text = sRest
                        .Items(iIndex).SubItems(3).Text = CStr(iTZ)
                        .Items(iIndex).SubItems(4).Text = CStr(iDOW)
                        .Items(iIndex).SubItems(5).Text = sDow
                        sText = LvwGrpKey.CheckedItems([iS]).SubItems(1).Text 'MOD 3/2/07
                        ' A replaced row is marked AddNew again, the same as a freshly added one.
                        .Items(iIndex).SubItems(6).Text = CStr(DBModType.AddNew)
                    End If
                Next

                ' The source checks are cleared only after the loop above has finished reading
                ' CheckedItems, so the next add starts from an empty selection.
                With LvwGrpKey
                    .BeginUpdate()
                    For [iS] = 0 To .Items.Count - 1
                        If .Items([iS]).Checked Then _
                            .Items([iS]).Checked = False
                    Next
                    .EndUpdate()
                End With


                .EndUpdate()
                LoadRestrictionLabel()
            Else
                sMessage = gf_Get_GlobalString("1078")
                MessageBox.Show(sMessage, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End With

    End Sub
    ''' <summary>
    ''' The loop bound is the checked count taken once at the start. Each RemoveRestItem call
    ''' deletes only the first checked row it finds, so three checked rows need three calls.
    ''' </summary>
    Private Sub CmdRestRemove_Click(sender As Object, e As EventArgs) Handles CmdRestRemove.Click
        Dim i As Integer
        Dim sMessage As String
        With lvwRest
            If .CheckedItems.Count > 0 Then
                mRestChangeFlag = True
                .BeginUpdate()
                For i = 0 To .CheckedItems.Count - 1
                    RemoveRestItem()
                Next
                .EndUpdate()
                LoadRestrictionLabel()
            Else
                sMessage = gf_Get_GlobalString("1078")
                MessageBox.Show(sMessage, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End With

    End Sub
    ''' <summary>
    ''' Shows the current number of lvwRest rows; it is called after every add and remove.
    ''' </summary>
    Private Sub LoadRestrictionLabel()
        Dim iCount As Integer
        With lvwRest
            iCount = .Items.Count
        End With
        LbRestno.Text = CStr(iCount)
    End Sub
    ''' <summary>
    ''' Exit For is needed because removing a row shifts later indices and shrinks Items while the
    ''' loop bound stays at the old count.
    ''' </summary>
    Private Sub RemoveRestItem()
        Dim i As Integer
        For i = 0 To lvwRest.Items.Count - 1
            If lvwRest.Items(i).Checked Then

                lvwRest.Items(i).Remove()

                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Matches both the item text and subitem 1. With no match, the For loop ends with i equal to
    ''' Items.Count, which is 0 for an empty list, and callers treat that as not found. No return
    ''' type is declared, so under Option Strict Off the result is an Object.
    ''' </summary>
    Private Function FindRow(ByVal iFnS As String, ByVal iFnameS As String)
        'Finds the KG Group from list given its group number
        Dim i As Integer
        With lvwRest
            For i = 0 To .Items.Count - 1
                If .Items(i).Text = iFnS Then
                    If .Items(i).SubItems(1).Text = iFnameS Then
                        Return i
                    End If
                End If
            Next
        End With
        Return i
    End Function

    ''' <summary>
    ''' Starts from seven dashes, and each set bit replaces one position with a single character
    ''' from a global string; the Mid statement with length 1 keeps the length at seven. Bit
    ''' &amp;H40 maps to position 1 and bit &amp;H1 to position 7. Example: mask 65 (&amp;H41) sets
    ''' positions 1 and 7 and leaves five dashes between them.
    ''' </summary>
    Private Function GetDowString(ByVal iDow As Integer) As String
        Dim sS As String = "-------"

        If (iDow And &H40) <> 0 Then Mid(sS, 1, 1) = gf_Get_GlobalString("1040")
        If (iDow And &H20) <> 0 Then Mid(sS, 2, 1) = gf_Get_GlobalString("1041")
        If (iDow And &H10) <> 0 Then Mid(sS, 3, 1) = gf_Get_GlobalString("1042")
        If (iDow And &H8) <> 0 Then Mid(sS, 4, 1) = gf_Get_GlobalString("1043")
        If (iDow And &H4) <> 0 Then Mid(sS, 5, 1) = gf_Get_GlobalString("1044")
        If (iDow And &H2) <> 0 Then Mid(sS, 6, 1) = gf_Get_GlobalString("1045")
        If (iDow And &H1) <> 0 Then Mid(sS, 7, 1) = gf_Get_GlobalString("1046")

        Return sS

    End Function

    ''' <summary>
    ''' Returns the two characters after the first "#", trimmed, as an integer. Example: "TZ #5 x"
    ''' has "#" at 4, Left gives "TZ #5 ", Right gives "5 ", and the result is 5. Without a "#",
    ''' iPos is 0 and the first two characters are used, so CInt throws if they are not numeric.
    ''' </summary>
    Private Function GetTZNo(ByVal iTZString As String) As Integer
        Dim iPos As Integer
        Dim sS As String
        iPos = InStr(iTZString, "#")
        sS = Strings.Left(iTZString, iPos + 2)
        sS = Strings.Right(sS, 2)
        sS = Trim(sS)
        Return CInt(sS)
    End Function
    ''' <summary>
    ''' Adds 2^i for each checked box, so Dow0 contributes 1 and Dow6 contributes 64. The Double
    ''' from ^ is converted implicitly under Option Strict Off. Example: Dow0 and Dow6 checked gives
    ''' 65, which GetDowString shows in positions 7 and 1.
    ''' </summary>
    Private Function GetDow() As Integer 'MOD_3 SET DAY RESTRICTION
        Dim i, iDow As Integer
        If Dow0.Checked Then
            i = 0
            iDow = iDow + 2 ^ i
        End If
        If Dow1.Checked Then
            i = 1
            iDow = iDow + 2 ^ i
        End If
        If Dow2.Checked Then
            i = 2
            iDow = iDow + 2 ^ i
        End If
        If Dow3.Checked Then
            i = 3
            iDow = iDow + 2 ^ i
        End If
        If Dow4.Checked Then
            i = 4
            iDow = iDow + 2 ^ i
        End If
        If Dow5.Checked Then
            i = 5
            iDow = iDow + 2 ^ i
        End If
        If Dow6.Checked Then
            i = 6
            iDow = iDow + 2 ^ i

        End If

        ' An empty choice means all seven, and the boxes are checked so the form matches the
        ' stored mask.
        If iDow = 0 Then
            iDow = 127
            Dow0.Checked = True
            Dow1.Checked = True
            Dow2.Checked = True
            Dow3.Checked = True
            Dow4.Checked = True
            Dow5.Checked = True
            Dow6.Checked = True
        End If


        Return iDow

    End Function

    ''' <summary>
    ''' Both branches clear both flag boxes, and their handlers act only on becoming checked, so
    ''' nothing reloads here. Only the group box's visibility differs between the branches.
    ''' </summary>
    Private Sub ckRest_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckRest.CheckedChanged
        If ckRest.Checked = False Then
            KeyRestFlag.Checked = False
            GrpRestFlag.Checked = False
            GrpBoxGrpKey.Visible = False

        Else
            KeyRestFlag.Checked = False
            GrpRestFlag.Checked = False
            GrpBoxGrpKey.Visible = True
        End If


    End Sub

    ''' <summary>
    ''' Reads the UserInfo rows for UserRecord.mUserID and copies columns 1 to 11 into txt1 to txt10
    ''' and txtComment. Appending "" turns DBNull into an empty string. If several rows match, the
    ''' last row's values remain in the fields.
    ''' </summary>
    Private Sub LoadInfo(ByVal iUNo As String)

        Dim oRS As New DataTable
        Dim sFilter As String
        Dim oRow As DataRow
        sFilter = "UID = " & CStr(UserRecord.mUserID)

        oRS = oUserDBMgr.LoadTable(KWDBType.UserInfo, sFilter)
        If oRS.Rows.Count > 0 Then

            For Each oRow In oRS.Rows
                txt1.Text = oRow(1) & ""
                txt2.Text = oRow(2) & ""
                txt3.Text = oRow(3) & ""
                txt4.Text = oRow(4) & ""
                txt5.Text = oRow(5) & ""
                txt6.Text = oRow(6) & ""
                txt7.Text = oRow(7) & ""
                txt8.Text = oRow(8) & ""
                'PIN is shown with at least five digits
                If Len(oRow(9)) < 5 Then
                    ' Example: a stored PIN of 42 is shown as "00042".
                    txt9.Text = Format(Val(oRow(9)), "00000")
                Else
                    txt9.Text = oRow(9) & ""
                End If
                txt10.Text = oRow(10) & ""
                txtComment.Text = oRow(11) & ""
            Next

        End If


    End Sub

    ''' <summary>
    ''' Runs only when txtUserID is not blank. The 12-element array holds the user id at index 0,
    ''' followed by the fields in the same order LoadInfo reads columns 1 to 11. Every field turns
    ''' yellow after UserInfoModify is called.
    ''' </summary>
    Private Sub BtnInfoUpdate_Click(sender As Object, e As EventArgs) Handles BtnInfoUpdate.Click
        Dim sInfo(11) As String
        If Trim(txtUserID.Text) <> "" Then

            sInfo(0) = Trim(txtUserID.Text)
            sInfo(1) = Trim(txt1.Text) & ""
            sInfo(2) = Trim(txt2.Text) & ""
            sInfo(3) = Trim(txt3.Text) & ""
            sInfo(4) = Trim(txt4.Text) & ""
            sInfo(5) = Trim(txt5.Text) & ""
            sInfo(6) = Trim(txt6.Text) & ""
            sInfo(7) = Trim(txt7.Text) & ""
            sInfo(8) = Trim(txt8.Text) & ""
            sInfo(9) = Trim(txt9.Text) & ""
            sInfo(10) = Trim(txt10.Text) & ""
            sInfo(11) = Trim(txtComment.Text) & ""
            oUserDBMgr.UserInfoModify(sInfo)

            txt1.BackColor = Color.Yellow
            txt2.BackColor = Color.Yellow
            txt3.BackColor = Color.Yellow
            txt4.BackColor = Color.Yellow
            txt5.BackColor = Color.Yellow
            txt6.BackColor = Color.Yellow
            txt7.BackColor = Color.Yellow
            txt8.BackColor = Color.Yellow
            txt9.BackColor = Color.Yellow
            txt10.BackColor = Color.Yellow
            txtComment.BackColor = Color.Yellow

        End If
    End Sub

    Private Sub MultipleKWSelector_UserCancel_Cmd() Handles MultipleKWSelector.UserCancel_Cmd
        MultipleKW_UpdateCb.CheckState = CheckState.Unchecked
        MultipleKWSelector.Close()
    End Sub

    ''' <summary>
    ''' Each loop stops at the first empty entry or index 200, so KW_List must contain an empty
    ''' entry or have at least 201 elements. On save, the active KW is updated first. The biometric
    ''' template is then read from the active database, and each other KW gets its own KW_DB_Mgr
    ''' opened on mDBPath. On delete, the same active-first order is used, then the form clears and
    ''' closes with OK.
    ''' </summary>
    Private Sub MultipleKWSelector_UserOK_Cmd(ByVal KW_List() As String) Handles MultipleKWSelector.UserOK_Cmd
        Dim i As Integer

        Dim s As String
        Dim bAllowSave As Boolean = True
        Dim iUID As Integer, bioTemplate As Object
        If saveType = DBModType.AddNew Or saveType = DBModType.Update Then
            bAllowSave = UserValidation()
            If bAllowSave Then
                Cursor = Cursors.WaitCursor

                For i = 0 To 200
                    If KW_List(i) = "" Then Exit For
                    s = KW_List(i)

                    If s = mActiveKW Then
                        UpdateUser()
                    End If

                Next


                If UserRecord.mBiometricAccessFlag Then
                    iUID = UserRecord.mUserID 'Store UID Before Writing Biometric Code into WK[mActiveKW]
                    'Load UID's Bio-template from WK[mActiveKW]-Bio DB
                    bioTemplate = oUserDBMgr.GetUserBioTemplate(iUID, KW_DB_Mgr.KWDBType.BioKWUsers)

                End If


                ' bioTemplate stays Nothing when the biometric flag is off, so secondary KWs
                ' receive only the user update.
                For i = 0 To 200

                    If KW_List(i) = "" Then Exit For
                    s = KW_List(i)

                    If s <> mActiveKW Then
                        Dim oSecondaryDBMgr As New KW_DB_Mgr
                        oSecondaryDBMgr.DBini(mDBPath, s)

                        ' The template is stored only where UpdateUser on that secondary database
                        ' reports success.
                        If UpdateUser(oSecondaryDBMgr) Then

                            'Store UID's Bio-template into WK[s]-Bio DB
                            If bioTemplate IsNot Nothing Then

                                oSecondaryDBMgr.StoreUserBioTemplateMOD(iUID, bioTemplate, False)
                            End If

                        End If
                        oSecondaryDBMgr = Nothing
                    End If

                Next
                MultipleKWSelector.Close()
                AfterUserUpdate()

                Cursor = Cursors.Default
            End If
        ElseIf saveType = DBModType.Delete Then
            Cursor = Cursors.WaitCursor
            For i = 0 To 200
                If KW_List(i) = "" Then Exit For
                s = KW_List(i)

                If s = mActiveKW Then
                    DeleteUser()
                End If
            Next
            For i = 0 To 200

                If KW_List(i) = "" Then Exit For
                s = KW_List(i)

                If s <> mActiveKW Then
                    Dim oSecondaryDBMgr As New KW_DB_Mgr
                    oSecondaryDBMgr.DBini(mDBPath, s)
                    DeleteUser(oSecondaryDBMgr)
                    oSecondaryDBMgr = Nothing
                End If

            Next
            MultipleKWSelector.Close()

            RaiseEvent AfterUserSave(UserRecord)

            clearForm()
            DialogResult = Windows.Forms.DialogResult.OK
            Close()

        End If

    End Sub

    ''' <summary>
    ''' DoEvents lets queued window messages run after clearForm and before the next user id is
    ''' requested. For AddNew, DialogResult None keeps the dialog open for another entry; any other
    ''' save closes with OK.
    ''' </summary>
    Private Sub AfterUserUpdate()
        'Reset form with next new user id

        RaiseEvent AfterUserSave(UserRecord)

        clearForm()
        System.Windows.Forms.Application.DoEvents()

        If saveType = DBModType.AddNew Then
            'Get next available UserID from DB using the current updated database value and set all user controls to that
            DialogResult = Windows.Forms.DialogResult.None
            RaiseEvent NextNewUserID()
            txtPIN.Focus()
        Else
            DialogResult = Windows.Forms.DialogResult.OK
            Close()
        End If
    End Sub

    ''' <summary>
    ''' A new CFP_Mgr is created on every click. The bio GUI opens only if m_Init_FPMgr is True,
    ''' after connecting it to oUserDBMgr. mKWSN goes through Val, so non-numeric text becomes 0.
    ''' </summary>
    Private Sub Edit_UserBioCmd_Click(sender As Object, e As EventArgs) Handles Edit_UserBioCmd.Click

        oFP_Mgr = New CFP_Mgr()

        If oFP_Mgr.m_Init_FPMgr Then
            oFP_Mgr.mInitBioDBConnection(oUserDBMgr)
            Debug.Write("OK")
            Dim iKWSN As Long

            iKWSN = Val(mKWSN)

            oFP_Mgr.Activate_KP_BioGUI(Me.UserRecord, iKWSN)

        End If

    End Sub

    ''' <summary>
    ''' Globalize runs once, when the form loads.
    ''' </summary>
    Private Sub frmDBUserInt_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Globalize()
    End Sub

    ''' <summary>
    ''' The bio edit button is enabled exactly while ckPCBioAcc is checked.
    ''' </summary>
    Private Sub ckPCBioAcc_CheckedChanged(sender As Object, e As EventArgs) Handles ckPCBioAcc.CheckedChanged
        If ckPCBioAcc.Checked Then
            Edit_UserBioCmd.Enabled = True

        Else
            Edit_UserBioCmd.Enabled = False


        End If
    End Sub

End Class
