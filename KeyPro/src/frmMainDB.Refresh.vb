' Sets up the main database window and refills its list views from tables loaded through the
' shared database manager `oDBMgrPtr`. Init reads the configuration (flavour, tabs, database list)
' and then opens the named database through MainDBini. MainDBini calls RefreshDBScreens, which
' reloads users, keys, groups, time zones and durations, reasons and, when enabled, reservations.
' Each grid colours its rows from the row's modification-type column. Picking another database in
' CombDBList reopens it through MainDBini unless RefreshFlag is off, which InitKW_PullDownCombo
' uses to set the combo text without a reload. Closing raises Done, and the get/send buttons raise
' ReqKWFunctStart after a Yes/No confirmation.
Option Strict Off
Option Explicit On 

Imports System
Imports System.Diagnostics
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports Microsoft.VisualBasic

Partial Public Class frmMainDB
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Held WithEvents so the form can handle its events; the Closing handler closes it and clears
    ''' the reference.
    ''' </summary>
    Private WithEvents frmUserEdit As frmDBUserInt
    Private WithEvents frmUserImportCard As KPImportMain

    'Functions used by OTHER modules to initially setup the frmMainDB frm and go through setup process
    '===================================================================================================

    Overloads Sub Init(ByRef KWDB_Ptr As KW_DB_Mgr, ByVal iNameS As String)


        ' The splash screen is created first but shown only after MainDBini succeeds, so a failed
        ' open closes the form without ever displaying it.
        Dim SplashScreen As frmSplashScreen = New frmSplashScreen
        oDBMgrPtr = KWDB_Ptr

        ' Must run before MainDBini, because RefreshDBScreens branches on KWFlavor and
        ' ReservationFlag, which this call sets, and uses the tab layout it trims.
        Call LoadKWCombFlovor()
        Call loadGlobStrings()
        ' MainDBini returns False both when the manager refuses the database and when it throws,
        ' since the function's return value is then left at its default.
        If Not MainDBini(iNameS) Then
            Close()
            Exit Sub ' quit if DB not initialized correctly
        End If
        SplashScreen.Show()

        Call SplashScreen.Refresh()

        Call Load_SKR_Combo()
        Call LoadGrpComb()
        Call Load_GRT_Combo()

        ' Runs after the combo has been filled and GUIDBName set; RefreshFlag is off while the
        ' text is assigned, so the combo's change handler does not open the database a second
        ' time.
        Call InitKW_PullDownCombo()

        Me.Show()
        DBMainTab.SelectedTab = tbgUsers
        SplashScreen.Close()
    End Sub

    Public Sub RefreshDBScreens(ByVal iDb As String)
        ' Both values are Date-to-String conversions, so the loop spins until the formatted time
        ' text changes, which is up to about one second of busy waiting before any refresh.
        Dim StartTime As String = Now
        Dim EndTime As String = Now
        Do Until EndTime <> StartTime
            EndTime = Now
        Loop
        ' Nothing is refreshed, not even initControls, unless the requested name matches the
        ' database currently open in the GUI.
        If iDb = GUIDBName Then
            ' If the user table cannot be loaded, keys, groups, time zones, reasons and
            ' reservations are all skipped, but initControls below still runs.
            If RefreshUserGrid() Then
                If KWFlavor = KeyProParams.KW_Flavor.AB Then
                    RefreshAutoKeyGrid()
                Else
                    Call RefreshKeyGrid()
                End If


                Call RefreshGroups()
                Call RefreshTZs()
                LoadReasonListView()
                ' Reservations load only when the feature is configured and the database manager
                ' also reports reservation support; otherwise the GrpNoReservation panel is shown
                ' instead.
                If ReservationFlag Then
                    DBReservationFlag = oDBMgrPtr.DBTestReservationFlag
                    If DBReservationFlag Then
                        InitReservations()
                        GrpNoReservation.Visible = False
                    Else
                        GrpNoReservation.Visible = True
                    End If
                End If
            End If
            Call initControls()

        End If
    End Sub

    ''' <summary>
    ''' Returns False and leaves lvwUser untouched when the blended user table is Nothing. Otherwise
    ''' it rebuilds every row: column 0 zero-padded to four digits (7 becomes "0007"), 1 and 2
    ''' trimmed, 4 raw, 5 to 11 as yes/no, 23 and 24 as dates, 25 raw, 29 as yes/no, then the
    ''' modification-type code.
    ''' </summary>
    Private Function RefreshUserGrid() As Boolean
        Dim dr As System.Data.DataRow
        Dim RowCount As Integer = 0
        Dim iRtnBool As Boolean
        Dim ListItm As System.Windows.Forms.ListViewItem
        Dim ColumnNo As Integer
        Dim iStr As String
        ColumnNo = gf_GetModTypeColNumber(KW_DB_Mgr.KWDBType.Users)
        UserTable = oDBMgrPtr.LoadTable(KW_DB_Mgr.KWDBType.UsersBlend, "")
        ' The selected-row marker is reset before the load, so it is -1 even if loading fails.
        UserRowN = -1
        If UserTable Is Nothing Then
            Return False
        End If
        lvwUser.BeginUpdate()
        lvwUser.Items.Clear()
        For Each dr In UserTable.Rows

            iStr = Format(dr(0), "0000")
            ListItm = New System.Windows.Forms.ListViewItem(iStr, RowCount)
            lvwUser.Items.Add(ListItm)

            iStr = mTrim(dr(1))
            ListItm.SubItems.Add(iStr)
            iStr = mTrim(dr(2))
            ListItm.SubItems.Add(iStr)
            iStr = dr(4)
            ListItm.SubItems.Add(iStr)
            ' Columns 5 to 11 give seven sub-items. Column 6 goes through ConvertSingleMultiKey,
            ' whose mapping is inverted, so True shows as the No string.
            For RowCount = 5 To 11
                If RowCount = 6 Then
                    iStr = ConvertSingleMultiKey(dr(RowCount))
                Else
                    iStr = ConvertBoolean(dr(RowCount))
                End If
                ListItm.SubItems.Add(iStr)
            Next
            ' A date in the year 1900 is treated as empty and shown as "-".
            If Year(dr(23)) = 1900 Then
                iStr = "-"
            Else
                iStr = dr(23)
            End If
            ListItm.SubItems.Add(iStr)
            If Year(dr(24)) = 1900 Then
                iStr = "-"
            Else
                iStr = dr(24)
            End If
            ListItm.SubItems.Add(iStr)
            iStr = dr(25)
            ListItm.SubItems.Add(iStr)
            iStr = ConvertBoolean(dr(29))
            ListItm.SubItems.Add(iStr)
            iStr = dr(ColumnNo)
            ListItm.SubItems.Add(iStr)

            ' Update rows are painted yellow, Delete gray and AddNew light green. Any other code
            ' keeps the default colour but is still shown in the last column.
            If dr(ColumnNo) = KW_DB_Mgr.DBModType.Update Then
                Call paintRowBackColor(lvwUser, ListItm.Index, System.Drawing.Color.Yellow)
            ElseIf dr(ColumnNo) = KW_DB_Mgr.DBModType.Delete Then
                Call paintRowBackColor(lvwUser, ListItm.Index, System.Drawing.Color.Gray)
            ElseIf dr(ColumnNo) = KW_DB_Mgr.DBModType.AddNew Then
                Call paintRowBackColor(lvwUser, ListItm.Index, System.Drawing.Color.LightGreen)
            End If
            RowCount += 1
        Next
        lvwUser.EndUpdate()
        Call lvwUser.Refresh()
        Return True
    End Function
    ''' <summary>
    ''' Key layout for every flavour except AB: key number first, zero-padded to four digits.
    ''' Columns 2 and 3 appear both raw and as descriptor text, followed by trimmed column 16 and
    ''' yes/no column 22. It shows txtKeyNo and hides txtStockNo.
    ''' </summary>
    Private Sub RefreshKeyGrid()
        Dim dr As System.Data.DataRow
        Dim ColNo As Integer
        Dim ListItm As System.Windows.Forms.ListViewItem
        Dim Str1 As String
        Dim iCnt As Integer

        txtKeyNo.Visible = True
        txtStockNo.Visible = False
        KeyTable = oDBMgrPtr.LoadTable(KW_DB_Mgr.KWDBType.KeysBlend, "")
        
        LvwKeys.BeginUpdate()
        LvwKeys.Items.Clear()

        ColNo = gf_GetModTypeColNumber(KW_DB_Mgr.KWDBType.Keys)
        For Each dr In KeyTable.Rows
            Str1 = Format(dr(0), "0000")
            ListItm = New System.Windows.Forms.ListViewItem(Str1)
            LvwKeys.Items.Add(ListItm)

            Str1 = mTrim(dr(1))
            ListItm.SubItems.Add(Str1)
            Str1 = dr(2)
            ListItm.SubItems.Add(Str1)
            Str1 = dr(3)
            ListItm.SubItems.Add(Str1)

            Str1 = GetKeyAccessDescriptor(dr(2))
            ListItm.SubItems.Add(Str1)
            Str1 = GetSKRDescriptor(dr(3))
            ListItm.SubItems.Add(Str1)

            Str1 = mTrim(dr(16)) & ""
            ListItm.SubItems.Add(Str1)
            Str1 = ConvertBoolean(dr(22))
            ListItm.SubItems.Add(Str1)
            Str1 = dr(ColNo)
            ListItm.SubItems.Add(Str1)

            If dr(ColNo) = KW_DB_Mgr.DBModType.Update Then
                Call paintRowBackColor(LvwKeys, ListItm.Index, System.Drawing.Color.Yellow)
            ElseIf dr(ColNo) = KW_DB_Mgr.DBModType.AddNew Then
                Call paintRowBackColor(LvwKeys, ListItm.Index, System.Drawing.Color.LightGreen)
            ElseIf dr(ColNo) = KW_DB_Mgr.DBModType.Delete Then
                Call paintRowBackColor(LvwKeys, ListItm.Index, System.Drawing.Color.Gray)
            End If

        Next
        LvwKeys.EndUpdate()

    End Sub
    ''' <summary>
    ''' AB-flavour layout of the same KeyTable and LvwKeys: trimmed column 16 becomes the first
    ''' column, and the key number from column 0 moves, unpadded, to the seventh position. It also
    ''' swaps which of txtKeyNo and txtStockNo is visible.
    ''' </summary>
    Private Sub RefreshAutoKeyGrid()
        Dim dr As System.Data.DataRow
        Dim ColNo As Integer
        Dim ListItm As System.Windows.Forms.ListViewItem
        Dim Str1 As String

        Dim iCnt As Integer
        txtKeyNo.Visible = False
        txtStockNo.Visible = True
        KeyTable = oDBMgrPtr.LoadTable(KW_DB_Mgr.KWDBType.KeysBlend, "")

        LvwKeys.BeginUpdate()
        LvwKeys.Items.Clear()

        ColNo = gf_GetModTypeColNumber(KW_DB_Mgr.KWDBType.Keys)
        For Each dr In KeyTable.Rows
            Str1 = mTrim(dr(16))
            ListItm = New System.Windows.Forms.ListViewItem(Str1)
            LvwKeys.Items.Add(ListItm)

            Str1 = mTrim(dr(1))
            ListItm.SubItems.Add(Str1)
            Str1 = dr(2)
            ListItm.SubItems.Add(Str1)
            Str1 = dr(3)
            ListItm.SubItems.Add(Str1)

            Str1 = GetKeyAccessDescriptor(dr(2))
            ListItm.SubItems.Add(Str1)
            Str1 = GetSKRDescriptor(dr(3))
            ListItm.SubItems.Add(Str1)

            Str1 = dr(0)
            ListItm.SubItems.Add(Str1)

            Str1 = ConvertBoolean(dr(22))
            ListItm.SubItems.Add(Str1)
            Str1 = dr(ColNo)
            ListItm.SubItems.Add(Str1)

            If dr(ColNo) = KW_DB_Mgr.DBModType.Update Then
                Call paintRowBackColor(LvwKeys, ListItm.Index, System.Drawing.Color.Yellow)
            ElseIf dr(ColNo) = KW_DB_Mgr.DBModType.AddNew Then
                Call paintRowBackColor(LvwKeys, ListItm.Index, System.Drawing.Color.LightGreen)
            ElseIf dr(ColNo) = KW_DB_Mgr.DBModType.Delete Then
                Call paintRowBackColor(LvwKeys, ListItm.Index, System.Drawing.Color.Gray)
            End If

        Next
        LvwKeys.EndUpdate()

    End Sub

    ''' <summary>
    ''' Group rows show column 0 padded to three digits, the trimmed name, the modification-type
    ''' code and column 6.
    ''' </summary>
    Private Sub RefreshGroups()
        Dim dr As System.Data.DataRow
        Dim ColNo As Integer
        Dim ListItm As System.Windows.Forms.ListViewItem
        Dim Str1 As String
        Dim iCnt As Integer

        GrpTable = oDBMgrPtr.LoadTable(KW_DB_Mgr.KWDBType.GroupsBlend, "")

        Me.lvwGroups.BeginUpdate()
        Me.lvwGroups.Items.Clear()

        ColNo = gf_GetModTypeColNumber(KW_DB_Mgr.KWDBType.Groups)
        For Each dr In GrpTable.Rows
            Str1 = Format(dr(0), "000")
            ListItm = New System.Windows.Forms.ListViewItem(Str1)
            lvwGroups.Items.Add(ListItm)

            Str1 = mTrim(dr(1))
            ListItm.SubItems.Add(Str1)

            Str1 = dr(ColNo)
            ListItm.SubItems.Add(Str1)

            ' Appending "" turns a DBNull into an empty string, and Val of that gives 0, so a
            ' missing value shows as 0 rather than throwing.
            Str1 = Val(dr(6) & "")
            ListItm.SubItems.Add(Str1)

            If dr(ColNo) = KW_DB_Mgr.DBModType.Update Then
                Call paintRowBackColor(lvwGroups, ListItm.Index, System.Drawing.Color.Yellow)
            ElseIf dr(ColNo) = KW_DB_Mgr.DBModType.Delete Then
                Call paintRowBackColor(lvwGroups, ListItm.Index, System.Drawing.Color.Gray)
            ElseIf dr(ColNo) = KW_DB_Mgr.DBModType.AddNew Then
                Call paintRowBackColor(lvwGroups, ListItm.Index, System.Drawing.Color.LightGreen)
            End If

        Next
        Me.lvwGroups.EndUpdate()
    End Sub

    ''' <summary>
    ''' Fills two lists from the same blended time-zone table: rows with TypeTimeDuration=0 go to
    ''' lvwTZs, all others to lvwTDs. The modification-type column number found once is used for
    ''' both loops.
    ''' </summary>
    Private Sub RefreshTZs()
        Dim dr As System.Data.DataRow
        Dim ColNo As Integer
        Dim ListItm As System.Windows.Forms.ListViewItem
        Dim Str1 As String
        ' Declared as Object, so its members are bound late under Option Strict Off; one instance
        ' is reused for every row.
        Dim TZrec As Object = New DB_TZ_Record
        Dim iCnt As Integer

        'Refresh TZ List
        Me.lvwTZs.BeginUpdate()
        Me.lvwTZs.Items.Clear()

        ColNo = gf_GetModTypeColNumber(KW_DB_Mgr.KWDBType.TZs)

        TZTable = oDBMgrPtr.LoadTable(KW_DB_Mgr.KWDBType.TZsBlend, "TypeTimeDuration=0")
        For Each dr In TZTable.Rows
            Str1 = Format(dr(0), "00")
            ListItm = New System.Windows.Forms.ListViewItem(Str1)
            lvwTZs.Items.Add(ListItm)

            Str1 = mTrim(dr(1))
            ListItm.SubItems.Add(Str1)
            ' Start time is hour column 2 and minute column 4, end time is hour column 3 and
            ' minute column 5, each padded so that 8 and 5 give "08:05".
            Str1 = Format(dr(2), "00") & ":" & Format(dr(4), "00")
            ListItm.SubItems.Add(Str1)
            Str1 = Format(dr(3), "00") & ":" & Format(dr(5), "00")
            ListItm.SubItems.Add(Str1)


            Str1 = dr(7)
            ListItm.SubItems.Add(Str1)
            Str1 = dr(8)
            ListItm.SubItems.Add(Str1)

            ' Column 11 holds a total in minutes. UnPackTZDurationMin splits it into the hour and
            ' minute fields that are formatted as hh:mm.
            Str1 = Val(dr(11).ToString)
            TZrec.mTZDTotalMin = Str1
            TZrec.UnPackTZDurationMin()
            Str1 = Format(TZrec.mTZ_SubDuration_Hr, "00") & ":" & Format(TZrec.mTZ_SubDuration_Mn, "00")

            ListItm.SubItems.Add(Str1)

            If dr(ColNo) = KW_DB_Mgr.DBModType.Update Then
                Call paintRowBackColor(lvwTZs, ListItm.Index, System.Drawing.Color.Yellow)
            ElseIf dr(ColNo) = KW_DB_Mgr.DBModType.Delete Then
                Call paintRowBackColor(lvwTZs, ListItm.Index, System.Drawing.Color.Gray)
            ElseIf dr(ColNo) = KW_DB_Mgr.DBModType.AddNew Then
                Call paintRowBackColor(lvwTZs, ListItm.Index, System.Drawing.Color.LightGreen)
            End If

        Next
        Me.lvwTZs.EndUpdate()

        'Refresh TD List
        Me.lvwTDs.BeginUpdate()
        Me.lvwTDs.Items.Clear()
        ' Duration rows show only the end hour and minute (columns 3 and 5), and have no
        ' sub-duration column.
        TDTable = oDBMgrPtr.LoadTable(KW_DB_Mgr.KWDBType.TZsBlend, "TypeTimeDuration<>0")
        For Each dr In TDTable.Rows
            Str1 = Format(dr(0), "00")
            ListItm = New System.Windows.Forms.ListViewItem(Str1)
            lvwTDs.Items.Add(ListItm)

            Str1 = mTrim(dr(1))
            ListItm.SubItems.Add(Str1)
            Str1 = Format(dr(3), "00") & ":" & Format(dr(5), "00")
            ListItm.SubItems.Add(Str1)
            Str1 = dr(7)
            ListItm.SubItems.Add(Str1)
            Str1 = dr(8)
            ListItm.SubItems.Add(Str1)

            If dr(ColNo) = KW_DB_Mgr.DBModType.Update Then
                Call paintRowBackColor(lvwTDs, ListItm.Index, System.Drawing.Color.Yellow)
            ElseIf dr(ColNo) = KW_DB_Mgr.DBModType.Delete Then
                Call paintRowBackColor(lvwTDs, ListItm.Index, System.Drawing.Color.Gray)
            ElseIf dr(ColNo) = KW_DB_Mgr.DBModType.AddNew Then
                Call paintRowBackColor(lvwTDs, ListItm.Index, System.Drawing.Color.LightGreen)
            End If

        Next
        Me.lvwTDs.EndUpdate()
    End Sub
    ''' <summary>
    ''' Reads the configuration, sets KWFlavor, mDBPath and ReservationFlag, fills CombDBList and
    ''' removes tabs by position. It must run only once per form, because a second run would remove
    ''' whatever tabs had shifted into those positions.
    ''' </summary>
    Private Sub LoadKWCombFlovor()


        Dim KpConfig As New KeyPro_ConfigMgr
        KpConfig.Init()
        KWFlavor = KpConfig.KeyPro_Info.mKWType

        ' The KW and APT flavours keep every key-info tab; only AB drops the third one (index 2).
        Select Case KWFlavor
            Case KeyProParams.KW_Flavor.KW
            Case KeyProParams.KW_Flavor.APT

            Case KeyProParams.KW_Flavor.AB
                KeyInfo_TabCtrl.TabPages.Remove(KeyInfo_TabCtrl.TabPages.Item(2))

        End Select

        mDBPath = KpConfig.KeyPro_Info.mMainConfigPath


        'Load the DB List Combo
        For kIdx As Integer = 0 To KpConfig.mTotalKWCount - 1
            Call CombDBList.Items.Add(KpConfig.mKW_List(kIdx))
        Next

        KeyInfo_TabCtrl.SelectedTab = KeyInfo_TabCtrl.TabPages.Item(0)

        'Remove "Notes" Tab from TabCtrl if KpConfig.mNote_Feature is FALSE'
        If KpConfig.KeyPro_Info.mNote_Feature = False Then
            DBMainTab.TabPages.RemoveAt(4)

            If KpConfig.KeyPro_Info.mReservation_Feature = False Then
                DBMainTab.TabPages.RemoveAt(4)
                ReservationFlag = False
            Else
                ReservationFlag = True
            End If
        Else
            If KpConfig.KeyPro_Info.mReservation_Feature = False Then
                DBMainTab.TabPages.RemoveAt(5)
                ReservationFlag = False
            Else
                ReservationFlag = True
            End If
        End If

        KpConfig = Nothing

        ' When running against SQL Server, the first top-level menu item is hidden.
        If SQLServerFlag Then
            Menu.MenuItems.Item(0).Visible = False
        End If
    End Sub
    ''' <summary>
    ''' GUIDBName and mActiveKW are set before RefreshDBScreens because that method refreshes only
    ''' when its argument equals GUIDBName. On refusal, global string 1103 is shown as a warning; on
    ''' an exception the error is logged with the prefix MainDB03.
    ''' </summary>
    Private Function MainDBini(ByVal databaseName As String) As Boolean
        Dim sres As String
        Try
            If oDBMgrPtr.DBini(databaseName) Then
                GUIDBName = databaseName
                mActiveKW = GUIDBName
                Call Me.RefreshDBScreens(GUIDBName)
                MainDBini = True
            Else
                sres = gf_Get_GlobalString("1103")
                MessageBox.Show(sres, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                MainDBini = False
            End If
        Catch Ex As Exception
            oLogger.AddLogEntry("MainDB03: " & CStr(Err.Number) & ">" & Err.Description)
        End Try
    End Function

    ''' <summary>
    ''' Reopens the database chosen by the user. If the open fails here, the form stays open and
    ''' GUIDBName keeps the previous name.
    ''' </summary>
    Private Sub CombDBList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CombDBList.SelectedIndexChanged
        If RefreshFlag Then
            Call MainDBini(CombDBList.Text)
        End If
    End Sub

    ''' <summary>
    ''' Puts the title (global string 1100, "&gt; ", database name) in place and returns the
    ''' time-zone and group editors to their hidden, non-editing state after each refresh.
    ''' </summary>
    Private Sub initControls()
        Dim sres As String

        sres = gf_Get_GlobalString("1100") & "> " & GUIDBName
        Me.Text = sres

        lbStartTime.Text = gf_Get_GlobalString("1101")
        lbEndTime.Text = gf_Get_GlobalString("1102")
        UpDwHour.Visible = False
        UpDwMin.Visible = False
        DTStart.Visible = True
        DTEnd.Visible = True

        cobTZNo.Items.Clear()
        grpBoxTZ.Visible = False
        CmdTZDel.Visible = False
        cmdTZSave.Visible = False
        CmdCancel.Visible = False

        'Paint groups
        GrpBoxKeyEditor.Visible = False
        BtnGrpCancel.Visible = False
        CmdGrpSave.Visible = False
        cmdGrpDelete.Visible = False
        GrpBoxGrp.Visible = False
    End Sub

    Private Sub InitKW_PullDownCombo()
        RefreshFlag = False
        CombDBList.Text = GUIDBName
        RefreshFlag = True
    End Sub

    ''' <summary>
    ''' Finds the item by scanning for the matching index, then copies its back colour onto every
    ''' sub-item so the whole row is tinted.
    ''' </summary>
    Private Sub paintRowBackColor(ByVal lv As System.Windows.Forms.ListView, ByVal RowN As Integer, ByVal color1 As System.Drawing.Color)
        For Each itm As System.Windows.Forms.ListViewItem In lv.Items
            If itm.Index = RowN Then
                itm.BackColor = color1
                For Each itm1 As System.Windows.Forms.ListViewItem.ListViewSubItem In itm.SubItems
                    itm1.BackColor = itm.BackColor
                Next
            End If
        Next
    End Sub


    Private Function ConvertBoolean(ByVal iCode As Boolean) As String

        If iCode Then
            Return Me.YesString
        Else
            Return Me.NoString
        End If

    End Function
    ''' <summary>
    ''' Returns the opposite of ConvertBoolean: True gives the No string and False gives Yes.
    ''' </summary>
    Private Function ConvertSingleMultiKey(ByVal iCode As Boolean) As String

        If iCode Then
            Return Me.NoString
        Else
            Return Me.YesString
        End If

    End Function

    ''' <summary>
    ''' Maps the five SKRType codes to their display strings. Any other code matches no case, and
    ''' the function returns Nothing.
    ''' </summary>
    Function GetSKRDescriptor(ByVal SKRID As Integer) As String
        Select Case SKRID
            Case DB_Key_Record.SKRType.Deactivated
                Return Me.SKRstring1
            Case DB_Key_Record.SKRType.Full_SecureMode
                Return Me.SKRstring2
            Case DB_Key_Record.SKRType.Dept_SecureMode
                Return Me.SKRstring3
            Case DB_Key_Record.SKRType.Dept_Mode
                Return Me.SKRstring4
            Case DB_Key_Record.SKRType.Unsecure_Mode
                Return Me.SKRstring5
        End Select

    End Function

    ''' <summary>
    ''' Maps the single, dual and triple access codes to text. Any other code returns Nothing.
    ''' </summary>
    Function GetKeyAccessDescriptor(ByVal KeyAccID As Integer) As String
        Select Case KeyAccID
            Case DB_Key_Record.KeyAccessType.SingleUserAccess
                Return Me.KeySingle
            Case DB_Key_Record.KeyAccessType.DualUserAccess
                Return Me.KeyDuel
            Case DB_Key_Record.KeyAccessType.TripleUserAccess
                Return Me.KeyTriple
        End Select

    End Function

    '======================================================================
    Private Sub frmMainDB_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Done is raised before the user-edit window is closed, so listeners are notified while
        ' that child form still exists.
        RaiseEvent Done()


        If Not frmUserEdit Is Nothing Then
            frmUserEdit.Close()
            frmUserEdit = Nothing
        End If

    End Sub
    ''' <summary>
    ''' Builds the prompt from global strings 2505 and 2506. On Yes it asks the listener to run
    ''' UploadDB for the open database.
    ''' </summary>
    Private Sub cmdGetDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGetDB.Click
        Dim response As MsgBoxResult
        Dim msg As String
        msg = gf_Get_GlobalString("2505")
        msg &= gf_Get_GlobalString("2506")
        response = MessageBox.Show(msg, gsAPPLICATION_NAME, MessageBoxButtons.YesNo)
        ' MessageBox.Show returns a DialogResult, which is compared with MsgBoxResult.Yes. Both
        ' enums give Yes the value 6, so the test works under Option Strict Off.
        If (response = MsgBoxResult.Yes) Then             ' User chose Yes.
            RaiseEvent ReqKWFunctStart(frmDB_FunctionsReq.UploadDB, GUIDBName)
        End If
       
    End Sub

    ''' <summary>
    ''' Same confirmation pattern as cmdGetDB, with global string 2504 as the prompt, but it
    ''' requests DownLoadDB for the open database.
    ''' </summary>
    Private Sub cmdSendDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSendDB.Click
        Dim response As MsgBoxResult
        Dim msg As String
        msg = gf_Get_GlobalString("2504")
        msg &= gf_Get_GlobalString("2506")
        response = MessageBox.Show(msg, gsAPPLICATION_NAME, MessageBoxButtons.YesNo)
        If (response = MsgBoxResult.Yes) Then             ' User chose Yes.
            RaiseEvent ReqKWFunctStart(frmDB_FunctionsReq.DownLoadDB, GUIDBName)
        End If

        
    End Sub

End Class
