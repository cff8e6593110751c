' Drives the report form's filter controls: choosing a transaction database or one of its archives
' repoints oRptDBMgr and reloads the lists, and the remaining handlers show, hide, enable or reset
' controls to match the chosen report type and tab. oRptDBMgr.init has to run before
' LoadLvwsfromDB or LoadTable so their queries reach the selected database. The user filter combos
' share LoadFlag, which Clearcontrols lowers while it resets them so their handlers skip the
' reload, and the time-zone list shares ChangFlag with its all box in the same way. Most lists
' with an all box follow one rule: checking the box clears the item checks, and checking the first
' item clears the box. Column clicks flip a per-list direction field and sort once with a
' temporary comparer.
Option Strict Off
Option Explicit On


Partial Public Class frmReportMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles a new transaction database choice. The archive combo is emptied and deselected
    ''' first; its own handler ignores index -1, so deselecting it loads nothing from a stale
    ''' archive. The archive report box is cleared, the manager is pointed at MainRptDBPath, the
    ''' lists load, the archive combo is refilled from this database's archive folder and the live
    ''' key report is allowed again.
    ''' </summary>
    Private Sub CombTransDB_SelectedIndexChanged(ByVal sender As Object, _
ByVal e As System.EventArgs) Handles CombTransDB.SelectedIndexChanged

        If CombTransDB.SelectedIndex > -1 Then
            CombArchDB.Items.Clear()
            CombArchDB.SelectedIndex = -1
            CkArchiveRpt.CheckState = System.Windows.Forms.CheckState.Unchecked
            With CombTransDB
                Dim iTransDB As String = .Text
                ' init must come before LoadLvwsfromDB; in the other order the lists would be
                ' filled from whatever database the manager held before, such as an archive chosen
                ' earlier.
                oRptDBMgr.init(MainRptDBPath)
                LoadLvwsfromDB(iTransDB, False)
                ' Refills CombArchDB from the folder named after this database; the combo keeps no
                ' selection until the user picks an archive.
                LoadArchiveDB(iTransDB)
                LivekeyEnable(True)
                ' Runs last, after the lists are loaded, and resets the user filter combos with
                ' LoadFlag lowered so the reset itself starts no user query.
                Clearcontrols()
            End With
        End If

    End Sub
    ''' <summary>
    ''' Switches the report source to one archive of the selected transaction database. The manager
    ''' is initialised on ArchiveDBPath\&lt;transaction database name&gt;, the archive name shown in
    ''' the combo is passed to LoadLvwsfromDB with True, and the live key radio is disabled while an
    ''' archive is the source.
    ''' </summary>
    Private Sub CombArchDB_SelectedIndexChanged(ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles CombArchDB.SelectedIndexChanged

        If CombArchDB.SelectedIndex > -1 Then
            With CombArchDB
                Dim iArchDB As String = .Text
                oRptDBMgr.init(ArchiveDBPath & "\" & CombTransDB.Text)
                LoadLvwsfromDB(iArchDB, True)
                LivekeyEnable(False)
                Clearcontrols()
            End With
        End If
    End Sub

    ''' <summary>
    ''' Enables or disables the live key report choice. When disabling while that radio is selected,
    ''' RadRKey is checked first so no disabled radio stays selected; its CheckedChanged handler
    ''' then rebuilds the key report layout.
    ''' </summary>
    Private Sub LivekeyEnable(ByVal iFlag As Boolean)
        If Not iFlag AndAlso RadRLiveKey.Checked Then
            RadRKey.Checked = True
        End If
        RadRLiveKey.Enabled = iFlag
    End Sub
    ''' <summary>
    ''' Returns the deactivation, department and access-level combos to their first entry. LoadFlag
    ''' is False during the resets so the CombRDept and CombRDBAccess handlers, which test it, don't
    ''' query for each change; it is raised again so later user edits do reload the list.
    ''' </summary>
    Private Sub Clearcontrols()
        LoadFlag = False
        CombRDeactiveEquel.SelectedIndex = 0
        CombRDept.SelectedIndex = 0
        CombRDBAccess.SelectedIndex = 0
        LoadFlag = True
    End Sub
    ''' <summary>
    ''' Fills CombArchDB with the archives stored in ArchiveDBPath\iDBName. Dir with vbDirectory
    ''' returns a non-empty name when that path exists, and the combo stays empty otherwise.
    ''' </summary>
    Private Sub LoadArchiveDB(ByVal iDBName As String)


        CombArchDB.Items.Clear()
        Dim sFile, sArchDB As String
        Dim tDBPath As String = ArchiveDBPath & "\" & iDBName
        sFile = FileSystem.Dir(tDBPath, vbDirectory)
        If sFile <> "" Then
            ' Dir with a pattern starts an enumeration of *.rpt files, and each Dir() without
            ' arguments returns the next match until an empty string ends the loop. The runtime
            ' keeps this enumeration state, so a Dir call with arguments inside the loop would
            ' restart it.
            sArchDB = FileSystem.Dir(tDBPath + "\*.rpt", vbNormal)
            While sArchDB <> ""
                Dim tArchDB As String
                ' Only the first eight characters of the file name are kept: ABCDEFGH.rpt becomes
                ' ABCDEFGH, while a name shorter than eight characters, such as AB.rpt, stays
                ' AB.rpt with its extension.
                tArchDB = Strings.Left(sArchDB, 8)
                CombArchDB.Items.Add(tArchDB)
                sArchDB = FileSystem.Dir()
            End While
        End If
    End Sub
#Region "Lock Special Report Filters"
    ''' <summary>
    ''' Restricts the key list to KeyAccess=1 rows and keeps the two access boxes exclusive.
    ''' Unchecking CkTrpAcc here raises its handler, which finds CkDualAcc already checked and loads
    ''' nothing, so only one query runs. When this box is cleared while CkTrpAcc is also clear, the
    ''' whole key table is loaded with an empty filter.
    ''' </summary>
    Private Sub CkDualAcc_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CkDualAcc.CheckedChanged
        Dim tKeyTbl As New DataTable
        If CkDualAcc.Checked = True Then
            CkTrpAcc.Checked = False
            tKeyTbl = oRptDBMgr.LoadTable(KW_DB_Mgr.KWDBType.Keys, "KeyAccess=1")
            LoadKeyLvws(LvwRptDBKey, tKeyTbl)
        ElseIf CkTrpAcc.Checked = False Then
            tKeyTbl = oRptDBMgr.LoadTable(KW_DB_Mgr.KWDBType.Keys, "")
            LoadKeyLvws(LvwRptDBKey, tKeyTbl)
        End If
    End Sub

    ''' <summary>
    ''' Mirror of CkDualAcc_CheckedChanged with filter KeyAccess=2. The ElseIf prevents a reload of
    ''' the full list when this box was cleared because CkDualAcc was just checked.
    ''' </summary>
    Private Sub CkTrpAcc_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CkTrpAcc.CheckedChanged
        Dim tKeyTbl As New DataTable
        If CkTrpAcc.Checked = True Then
            CkDualAcc.Checked = False
            tKeyTbl = oRptDBMgr.LoadTable(KW_DB_Mgr.KWDBType.Keys, "KeyAccess=2")
            LoadKeyLvws(LvwRptDBKey, tKeyTbl)
        ElseIf CkDualAcc.Checked = False Then
            tKeyTbl = oRptDBMgr.LoadTable(KW_DB_Mgr.KWDBType.Keys, "")
            LoadKeyLvws(LvwRptDBKey, tKeyTbl)
        End If

    End Sub
    ''' <summary>
    ''' Rebuilds the user list from both combos. Department index 0 means no department filter and
    ''' index n selects DeptID=n-1; access index 0 means no level filter and index n selects
    ''' UserAccessLevel=n. Example: department index 3 and access index 2 give DeptID=2 AND
    ''' UserAccessLevel=2. Nothing runs while LoadFlag is False.
    ''' </summary>
    Private Sub CombRDBAccess_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CombRDBAccess.SelectedIndexChanged
        Dim tDeptSql As String
        Dim tUserTbl As DataTable
        If LoadFlag Then
            With CombRDBAccess
                If CombRDept.SelectedIndex = 0 Then
                    tDeptSql = ""
                Else
                    tDeptSql = "DeptID=" & CStr(CombRDept.SelectedIndex - 1)
                End If
                If .SelectedIndex = 0 Then
                    tUserTbl = oRptDBMgr.LoadTable(KW_DB_Mgr.KWDBType.Users, tDeptSql)
                Else
                    ' AND is added only when a department clause already exists, so the access
                    ' level alone gives just UserAccessLevel=n.
                    If tDeptSql <> "" Then tDeptSql &= " AND "
                    tDeptSql &= "UserAccessLevel=" & CStr(.SelectedIndex)
                    tUserTbl = oRptDBMgr.LoadTable(KW_DB_Mgr.KWDBType.Users, tDeptSql)
                End If
                LoadUserLvws(LvwRptDBUser, tUserTbl)
            End With
        End If
    End Sub
    ''' <summary>
    ''' Same filter as CombRDBAccess_SelectedIndexChanged, built in the opposite order: access index
    ''' 2 and department index 3 give UserAccessLevel=2 AND DeptID=2, which selects the same rows.
    ''' </summary>
    Private Sub CombRDept_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CombRDept.SelectedIndexChanged
        Dim tAccessSQL As String
        Dim tUserTbl As DataTable
        If LoadFlag Then
            With CombRDept
                ' With no access selection (index -1) neither branch assigns, and tAccessSQL stays
                ' Nothing, which VB compares equal to an empty string in the test below.
                If CombRDBAccess.SelectedIndex = 0 Then
                    tAccessSQL = ""
                ElseIf CombRDBAccess.SelectedIndex > 0 Then
                    tAccessSQL = "UserAccessLevel=" & CStr(CombRDBAccess.SelectedIndex)
                End If
                If .SelectedIndex = 0 Then
                    tUserTbl = oRptDBMgr.LoadTable(KW_DB_Mgr.KWDBType.Users, tAccessSQL)
                Else
                    If tAccessSQL <> "" Then tAccessSQL &= " AND "
                    tAccessSQL &= "DeptID=" & CStr(.SelectedIndex - 1)
                    tUserTbl = oRptDBMgr.LoadTable(KW_DB_Mgr.KWDBType.Users, tAccessSQL)
                End If
                LoadUserLvws(LvwRptDBUser, tUserTbl)
            End With
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Sets the date/time filter for the selected tab: tab 4 hides it, tab 1 follows the key report
    ''' radios, and tabs 0, 2, 3 and 5 show it with the filter enabled. Tabs other than 1 leave
    ''' GrpLiveKey as it was.
    ''' </summary>
    Private Sub TabReport_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TabReport.SelectedIndexChanged
        With TabReport
            Select Case .SelectedIndex
                Case 0
                    GrpRDateTime.Visible = True
                    GrpDateTimeFilter.Enabled = True

                ' Repeats the layouts set by the RadRKey, RadRInconKey and RadRLiveKey handlers,
                ' so returning to this tab shows the state matching the checked radio; the Else
                ' covers the live key radio.
                Case 1
                    If RadRKey.Checked Then
                        GrpRDateTime.Visible = True
                        GrpDateTimeFilter.Enabled = True
                        GrpLiveKey.Visible = False
                    ElseIf RadRInconKey.Checked Then
                        GrpRDateTime.Visible = True
                        GrpDateTimeFilter.Enabled = False
                        GrpLiveKey.Visible = False
                    Else
                        GrpRDateTime.Visible = False
                        GrpLiveKey.Visible = True
                    End If

                Case 2
                    GrpRDateTime.Visible = True
                    GrpDateTimeFilter.Enabled = True

                Case 3
                    GrpRDateTime.Visible = True
                    GrpDateTimeFilter.Enabled = True

                Case 4
                    GrpRDateTime.Visible = False
                Case 5
                    GrpRDateTime.Visible = True
                    GrpDateTimeFilter.Enabled = True
            End Select
        End With
    End Sub
    ''' <summary>
    ''' Layout for the key transaction report: date/time filter enabled, and both the key and user
    ''' lists shown with their all boxes. Checked is not tested, so this also runs when the radio is
    ''' unchecked; whichever handler runs last decides the layout.
    ''' </summary>
    Private Sub RadRKey_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadRKey.CheckedChanged
        GrpRDateTime.Visible = True
        GrpDateTimeFilter.Enabled = True
        LvwRptKeysUser.Visible = True
        LvwRptTransKey.Visible = True
        CkRKeyKey.Visible = True
        CkRKeyUser.Visible = True
        GrpLiveKey.Visible = False
    End Sub
    ''' <summary>
    ''' Same layout, but the date/time filter is shown disabled and the user list and its all box
    ''' are hidden, leaving only the key list.
    ''' </summary>
    Private Sub RadRInconKey_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadRInconKey.CheckedChanged
        GrpRDateTime.Visible = True
        GrpDateTimeFilter.Enabled = False
        LvwRptKeysUser.Visible = False
        LvwRptTransKey.Visible = True
        CkRKeyKey.Visible = True
        CkRKeyUser.Visible = False
        GrpLiveKey.Visible = False
    End Sub

    ''' <summary>
    ''' Inventory layout hides the date filter and both lists, and re-enables CkLiveKeySort, which
    ''' RadButInUse_CheckedChanged disables.
    ''' </summary>
    Private Sub RadBtnInven_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadBtnInven.CheckedChanged
        GrpRDateTime.Visible = False
        LvwRptKeysUser.Visible = False
        LvwRptTransKey.Visible = False
        CkRKeyKey.Visible = False
        CkRKeyUser.Visible = False
        CkLiveKeySort.Enabled = True
    End Sub
    ''' <summary>
    ''' CkLiveKeySort is cleared before it is disabled, so a checked value can't carry into this
    ''' report while the user has no way to change it.
    ''' </summary>
    Private Sub RadButInUse_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadButInUse.CheckedChanged
        GrpRDateTime.Visible = False
        LvwRptKeysUser.Visible = False
        LvwRptTransKey.Visible = False
        CkRKeyKey.Visible = False
        CkRKeyUser.Visible = False
        CkLiveKeySort.Checked = False
        CkLiveKeySort.Enabled = False
    End Sub
    ''' <summary>
    ''' Re-enables the sort option, which only the in-use choice turns off.
    ''' </summary>
    Private Sub RadLiveStatus_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadLiveStatus.CheckedChanged
        CkLiveKeySort.Enabled = True
    End Sub
    'Live Key location
    Private Sub RadRLiveKey_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadRLiveKey.CheckedChanged
        ' Hides the time filter and the key and user lists and shows GrpLiveKey; checking
        ' RadLiveStatus selects a default sub-option, and its handler enables CkLiveKeySort.
        GrpRDateTime.Visible = False
        LvwRptKeysUser.Visible = False
        LvwRptTransKey.Visible = False
        CkRKeyKey.Visible = False
        CkRKeyUser.Visible = False
        GrpLiveKey.Visible = True
        RadLiveStatus.Checked = True
    End Sub
    ''' <summary>
    ''' Each database report radio acts only when it becomes checked, so unchecking the previous
    ''' radio does not rebuild the layout; ResetRDBInterface receives the matching report type.
    ''' </summary>
    Private Sub RadBtnDBUser_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadBtnDBUser.CheckedChanged
        If RadBtnDBUser.Checked = True Then
            ResetRDBInterface(ReportPackect.ReportType.DBUserSummary)
        End If
    End Sub
    Private Sub RadBtnDBUserDetail_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadBtnDBUserDetail.CheckedChanged
        If RadBtnDBUserDetail.Checked = True Then
            ResetRDBInterface(ReportPackect.ReportType.DBUserDetail)

        End If
    End Sub
    Private Sub RadBtnDBKey_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadBtnDBKey.CheckedChanged
        If RadBtnDBKey.Checked = True Then
            ResetRDBInterface(ReportPackect.ReportType.DBKeyList)
        End If

    End Sub
    Private Sub RadBtnDBKeyDetail_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadBtnDBKeyDetail.CheckedChanged
        If RadBtnDBKeyDetail.Checked = True Then
            ResetRDBInterface(ReportPackect.ReportType.DBKeyDetail)
        End If

    End Sub
    ''' <summary>
    ''' Shows the filter groups a database report needs: GrpRDBUser for user and group reports,
    ''' GrpKey for key lists, GrpIndKey for individual keys, GrpRptKeyResv for reservations, and
    ''' none for time zones and key reasons. Each case sets all four group visibilities, so
    ''' switching report types leaves no group from the previous type visible.
    ''' </summary>
    Private Sub ResetRDBInterface(ByVal iType As ReportPackect.ReportType)
        Select Case iType

            Case ReportPackect.ReportType.DBUserSummary, ReportPackect.ReportType.DBUserDetail
                ' Must come before the summary branch below: it shows CkUserInfo, lvwRTZ and
                ' CkRTZs, and the summary case then hides those three again.
                SetRptUserGrpInterface(True)
                GrpKey.Visible = False
                GrpIndKey.Visible = False
                GrpRDBUser.Visible = True
                GrpRptKeyResv.Visible = False
                If iType = ReportPackect.ReportType.DBUserSummary Then
                    CkUserInfo.Visible = False
                    lvwRTZ.Visible = False
                    CkRTZs.Visible = False
                Else
                    CkUserInfo.Visible = True
                    lvwRTZ.Visible = True
                    CkRTZs.Visible = True

                End If
            Case ReportPackect.ReportType.DBKeyList, ReportPackect.ReportType.DBKeyDetail
                GrpKey.Visible = True
                GrpIndKey.Visible = False
                GrpRDBUser.Visible = False
                GrpRptKeyResv.Visible = False
                ' Key detail reports show the second-user and restriction options, with
                ' restriction checked by default; the plain key list hides both but leaves their
                ' checked state untouched.
                If iType = ReportPackect.ReportType.DBKeyDetail Then
                    CkSecondUser.Visible = True
                    CkRestriction.Visible = True
                    CkRestriction.Checked = True
                Else
                    CkSecondUser.Visible = False
                    CkRestriction.Visible = False
                End If

            Case ReportPackect.ReportType.IndividualKey, ReportPackect.ReportType.IndividualKeyRing
                GrpKey.Visible = False
                GrpIndKey.Visible = True
                GrpRDBUser.Visible = False
                GrpRptKeyResv.Visible = False

            Case ReportPackect.ReportType.DBGroups, ReportPackect.ReportType.DBGroupUsers
                GrpKey.Visible = False
                GrpIndKey.Visible = False
                GrpRDBUser.Visible = True
                ' False hides the user filter controls inside GrpRDBUser and shows the group list
                ' and its all box in their place.
                SetRptUserGrpInterface(False)
                GrpRptKeyResv.Visible = False
            Case ReportPackect.ReportType.DBTimeZones, ReportPackect.ReportType.DBKeyReasons
                GrpKey.Visible = False
                GrpIndKey.Visible = False
                GrpRDBUser.Visible = False
                GrpRptKeyResv.Visible = False
            Case ReportPackect.ReportType.DBKeyReservation
                GrpKey.Visible = False
                GrpIndKey.Visible = False
                GrpRDBUser.Visible = False
                GrpRptKeyResv.Visible = True
        End Select

    End Sub

    ''' <summary>
    ''' Switches GrpRDBUser between its user filter controls (iFlag True) and its group list (iFlag
    ''' False); the two sets are never visible together. dtRDeactive is reset to today's date on
    ''' every call, whichever way the flag goes.
    ''' </summary>
    Private Sub SetRptUserGrpInterface(ByVal iFlag As Boolean)
        LvwRptDBUser.Visible = iFlag
        CombRDBAccess.Visible = iFlag
        LbUserAccLevel.Visible = iFlag
        LbUserDept.Visible = iFlag
        CombRDept.Visible = iFlag
        LbDeactive.Visible = iFlag
        CombRDeactiveEquel.Visible = iFlag
        dtRDeactive.Visible = iFlag
        dtRDeactive.Value = Today()
        lvwRTZ.Visible = iFlag
        CkRTZs.Visible = iFlag
        CkUserDisabled.Visible = iFlag
        CkUserInfo.Visible = iFlag
        lvwRGroups.Visible = Not iFlag
        CkRGrps.Visible = Not iFlag


    End Sub
    Private Sub RadBtnDBGrp_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadBtnDBGrp.CheckedChanged
        If RadBtnDBGrp.Checked = True Then
            ResetRDBInterface(ReportPackect.ReportType.DBGroups)
        End If
    End Sub
    Private Sub RadBtnDBGrpUser_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadBtnDBGrpUser.CheckedChanged
        If RadBtnDBGrpUser.Checked = True Then
            ResetRDBInterface(ReportPackect.ReportType.DBGroupUsers)
        End If
    End Sub
    Private Sub RadBtnDBTZs_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadBtnDBTZs.CheckedChanged
        If RadBtnDBTZs.Checked = True Then
            ResetRDBInterface(ReportPackect.ReportType.DBTimeZones)
        End If
    End Sub
    Private Sub RadButDBKeyReason_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadButDBKeyReason.CheckedChanged
        If RadButDBKeyReason.Checked = True Then
            ResetRDBInterface(ReportPackect.ReportType.DBKeyReasons)
        End If
    End Sub

    Private Sub RadBtnDBIndKey_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadBtnDBIndKey.CheckedChanged
        If RadBtnDBIndKey.Checked = True Then
            ResetRDBInterface(ReportPackect.ReportType.IndividualKey)
        End If
    End Sub

    ''' <summary>
    ''' Each note report radio shows only its own list and all box and hides the other three pairs;
    ''' GrpRNote is shown only for the note report, by RadBtnRNote_CheckedChanged.
    ''' </summary>
    Private Sub RadRNoteKey_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadRNoteKey.CheckedChanged
        If RadRNoteKey.Checked = True Then
            ckAllNoteKeys.Visible = True
            LvwNoteKey.Visible = True
            ckAllNote.Visible = False
            lvwRNote.Visible = False
            ckAllNoteUser.Visible = False
            LvwNoteUser.Visible = False
            ckAllWorkOrder.Visible = False
            lvwRWorkOrder.Visible = False
            GrpRNote.Visible = False
        End If
    End Sub
    Private Sub RadRNoteUser_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadRNoteUser.CheckedChanged

        If RadRNoteUser.Checked = True Then
            ckAllNoteUser.Visible = True
            LvwNoteUser.Visible = True
            ckAllNoteKeys.Visible = False
            LvwNoteKey.Visible = False
            ckAllNote.Visible = False
            lvwRNote.Visible = False
            ckAllWorkOrder.Visible = False
            lvwRWorkOrder.Visible = False
            GrpRNote.Visible = False

        End If
    End Sub
    Private Sub RadBtnRWork_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadBtnRWork.CheckedChanged
        If RadBtnRWork.Checked = True Then
            ckAllWorkOrder.Visible = True
            lvwRWorkOrder.Visible = True
            ckAllNoteKeys.Visible = False
            LvwNoteKey.Visible = False
            ckAllNote.Visible = False
            lvwRNote.Visible = False
            ckAllNoteUser.Visible = False
            LvwNoteUser.Visible = False
            GrpRNote.Visible = False
        End If
    End Sub
    Private Sub RadBtnRNote_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadBtnRNote.CheckedChanged
        If RadBtnRNote.Checked = True Then
            ckAllNote.Visible = True
            lvwRNote.Visible = True
            GrpRNote.Visible = True
            ckAllNoteKeys.Visible = False
            LvwNoteKey.Visible = False
            ckAllNoteUser.Visible = False
            LvwNoteUser.Visible = False
            ckAllWorkOrder.Visible = False
            lvwRWorkOrder.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Checking an all box means every item, so individual item checks are cleared; unchecking the
    ''' box leaves the items as they are. Each cleared item raises ItemCheck, but the count there is
    ''' read before the change and is at least one for a checked item, so the box stays checked.
    ''' </summary>
    Private Sub CkRUsers_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CkRUsers.CheckedChanged
        Dim i As Integer = 0
        If CkRUsers.Checked = True Then
            With LvwRptUsersUser
                For i = 0 To .Items.Count - 1
                    .Items(i).Checked = False
                Next i
            End With
        End If
    End Sub

    ''' <summary>
    ''' Same all-box rule for the user list of the key report.
    ''' </summary>
    Private Sub CkRKeyUser_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CkRKeyUser.CheckedChanged
        Dim i As Integer = 0
        If CkRKeyUser.Checked = True Then
            With LvwRptKeysUser
                For i = 0 To .Items.Count - 1
                    .Items(i).Checked = False
                Next i
            End With
        End If
    End Sub
    ''' <summary>
    ''' Same all-box rule for the key list of the key report.
    ''' </summary>
    Private Sub CkRKeyKey_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CkRKeyKey.CheckedChanged
        Dim i As Integer = 0
        If CkRKeyKey.Checked = True Then
            With LvwRptTransKey

                For i = 0 To .Items.Count - 1
                    .Items(i).Checked = False
                Next i

            End With
        End If
    End Sub
    ''' <summary>
    ''' ItemCheck fires before the item's state changes, so a count of zero means an item is being
    ''' checked while none was; the all box is then cleared, and the first specific choice replaces
    ''' all items.
    ''' </summary>
    Private Sub LvwRptUsersUser_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles LvwRptUsersUser.ItemCheck
        If LvwRptUsersUser.CheckedItems.Count = 0 Then
            CkRUsers.Checked = False
        End If
    End Sub
    ''' <summary>
    ''' Same all-box rule for the user event list.
    ''' </summary>
    Private Sub CkRUserEventsAll_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CkRUserEventsAll.CheckedChanged
        Dim i As Integer
        If CkRUserEventsAll.Checked = True Then
            With lvwRUserEvents
                For i = 0 To .Items.Count - 1
                    .Items(i).Checked = False
                Next i
            End With
        End If
    End Sub
    ''' <summary>
    ''' Same first-item rule for the key list; CkRKeyKey is cleared when its first item is checked.
    ''' </summary>
    Private Sub LvwRptTransKey_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles LvwRptTransKey.ItemCheck
        If LvwRptTransKey.CheckedItems.Count = 0 Then
            CkRKeyKey.Checked = False
        End If
    End Sub
    Private Sub LvwRptKeysUser_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles LvwRptKeysUser.ItemCheck
        If LvwRptKeysUser.CheckedItems.Count = 0 Then
            CkRKeyUser.Checked = False
        End If
    End Sub
    Private Sub lvwRUserEvents_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lvwRUserEvents.ItemCheck
        If lvwRUserEvents.CheckedItems.Count = 0 Then
            CkRUserEventsAll.Checked = False
        End If
    End Sub
    ''' <summary>
    ''' Same all-box rule for the alarm list.
    ''' </summary>
    Private Sub CkRAlarm_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CkRAlarm.CheckedChanged
        Dim i As Integer
        If CkRAlarm.Checked = True Then
            With LvwRAlarms
                For i = 0 To .Items.Count - 1
                    .Items(i).Checked = False
                Next i
            End With
        End If
    End Sub
    Private Sub LvwRAlarms_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles LvwRAlarms.ItemCheck
        If LvwRAlarms.CheckedItems.Count = 0 Then
            CkRAlarm.Checked = False
        End If
    End Sub
    ''' <summary>
    ''' Same all-box rule for the transaction list.
    ''' </summary>
    Private Sub CkRTrans_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CkRTrans.CheckedChanged
        Dim i As Integer
        If CkRTrans.Checked = True Then
            With LvwRTrans
                For i = 0 To .Items.Count - 1
                    .Items(i).Checked = False
                Next i
            End With
        End If
    End Sub
    Private Sub LvwRTrans_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles LvwRTrans.ItemCheck
        If LvwRTrans.CheckedItems.Count = 0 Then
            CkRTrans.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' CkRTZs works the other way round: unchecking it clears every time-zone item. ChangFlag is
    ''' lowered during the loop so lvwRTZ_ItemCheck doesn't check CkRTZs again for each cleared
    ''' item, then raised so user clicks are handled again.
    ''' </summary>
    Private Sub CkRTZs_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CkRTZs.CheckedChanged
        Dim i As Integer
        If CkRTZs.Checked = False Then
            ChangFlag = False
            With lvwRTZ
                For i = 0 To .Items.Count - 1
                    .Items(i).Checked = False
                Next i
            End With
            ChangFlag = True
        End If

    End Sub
    ''' <summary>
    ''' While ChangFlag is True, any item check in lvwRTZ leaves CkRTZs checked, whatever the count
    ''' before the change.
    ''' </summary>
    Private Sub lvwRTZ_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lvwRTZ.ItemCheck
        If ChangFlag Then
            If lvwRTZ.CheckedItems.Count = 0 Then
                CkRTZs.Checked = True
                Return
            Else
                If lvwRTZ.CheckedItems.Count > 0 Then
                    CkRTZs.Checked = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same all-box rule for the group list.
    ''' </summary>
    Private Sub CkRGrps_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CkRGrps.CheckedChanged
        Dim i As Integer
        If CkRGrps.Checked = True Then
            With lvwRGroups
                For i = 0 To .Items.Count - 1
                    .Items(i).Checked = False
                Next i
            End With
        End If
    End Sub
    Private Sub lvwRGroups_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lvwRGroups.ItemCheck
        If lvwRGroups.CheckedItems.Count = 0 Then
            CkRGrps.Checked = False
        End If
    End Sub
    ' Sort direction toggles of the report lists: 1 ascending, 2 descending.
    Dim sOrder, OrderQuser, OrderQkey, OrderNkey, OrderNuser, OrderDBUser, OrderDBKey, OrderDBGrp As Integer
    ''' <summary>
    ''' Each click flips this list's direction field: the first click finds the default 0 and moves
    ''' to 1 with QC True, and the next moves to 2 with QC False. The field belongs to the list, not
    ''' the column, so clicking a different column also flips direction. The sorter is set, used
    ''' once and removed, so the list holds no comparer afterwards.
    ''' </summary>
    Private Sub LvwRptUsersUser_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles LvwRptUsersUser.ColumnClick
        Dim QC As Boolean
        If sOrder = 1 Then
            sOrder = 2
            QC = False
        Else
            sOrder = 1
            QC = True
        End If
        Me.LvwRptUsersUser.ListViewItemSorter = New ListViewItemComparer(e.Column, QC)
        Me.LvwRptUsersUser.Sort()
        Me.LvwRptUsersUser.ListViewItemSorter = Nothing
    End Sub
    ''' <summary>
    ''' Same toggle, kept in OrderQuser.
    ''' </summary>
    Private Sub LvwRptKeysUser_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles LvwRptKeysUser.ColumnClick
        Dim QC As Boolean
        If OrderQuser = 1 Then
            OrderQuser = 2
            QC = False
        Else
            OrderQuser = 1
            QC = True
        End If
        Me.LvwRptKeysUser.ListViewItemSorter = New ListViewItemComparer(e.Column, QC)
        Me.LvwRptKeysUser.Sort()
        Me.LvwRptKeysUser.ListViewItemSorter = Nothing
    End Sub
    ''' <summary>
    ''' Same toggle, kept in OrderQkey.
    ''' </summary>
    Private Sub LvwRptTransKey_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles LvwRptTransKey.ColumnClick
        Dim QC As Boolean
        If OrderQkey = 1 Then
            OrderQkey = 2
            QC = False
        Else
            OrderQkey = 1
            QC = True
        End If
        Me.LvwRptTransKey.ListViewItemSorter = New ListViewItemComparer(e.Column, QC)
        Me.LvwRptTransKey.Sort()
        Me.LvwRptTransKey.ListViewItemSorter = Nothing

    End Sub

    ''' <summary>
    ''' Same toggle, kept in OrderNkey.
    ''' </summary>
    Private Sub LvwNoteKey_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles LvwNoteKey.ColumnClick
        Dim QC As Boolean
        If OrderNkey = 1 Then
            OrderNkey = 2
            QC = False
        Else
            OrderNkey = 1
            QC = True
        End If
        Me.LvwNoteKey.ListViewItemSorter = New ListViewItemComparer(e.Column, QC)
        Me.LvwNoteKey.Sort()
        Me.LvwNoteKey.ListViewItemSorter = Nothing

    End Sub

    ''' <summary>
    ''' Same toggle, kept in OrderNuser.
    ''' </summary>
    Private Sub LvwNoteUser_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles LvwNoteUser.ColumnClick
        Dim QC As Boolean
        If OrderNuser = 1 Then
            OrderNuser = 2
            QC = False
        Else
            OrderNuser = 1
            QC = True
        End If
        Me.LvwNoteUser.ListViewItemSorter = New ListViewItemComparer(e.Column, QC)
        Me.LvwNoteUser.Sort()
        Me.LvwNoteUser.ListViewItemSorter = Nothing
    End Sub

    Private Sub LvwRptDBUser_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles LvwRptDBUser.ColumnClick
        Dim QC As Boolean
        If OrderDBUser = 1 Then
            OrderDBUser = 2
            QC = False
        Else
            OrderDBUser = 1
            QC = True
        End If
        ' Stores column and direction in one number: clicking column 3 when OrderDBUser becomes 2
        ' gives 3*10+2 = 32.
        UserSortI = e.Column * 10 + OrderDBUser
        Me.LvwRptDBUser.ListViewItemSorter = New ListViewItemComparer(e.Column, QC)
        Me.LvwRptDBUser.Sort()
        Me.LvwRptDBUser.ListViewItemSorter = Nothing
    End Sub

    Private Sub LvwRptDBKey_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles LvwRptDBKey.ColumnClick
        Dim QC As Boolean
        If OrderDBKey = 1 Then
            OrderDBKey = 2
            QC = False
        Else
            OrderDBKey = 1
            QC = True
        End If
        ' Same encoding for the key list: column 1 with OrderDBKey 1 gives 11.
        KeySortI = e.Column * 10 + OrderDBKey
        Me.LvwRptDBKey.ListViewItemSorter = New ListViewItemComparer(e.Column, QC)
        Me.LvwRptDBKey.Sort()
        Me.LvwRptDBKey.ListViewItemSorter = Nothing
    End Sub

    ''' <summary>
    ''' Same toggle, kept in OrderDBGrp.
    ''' </summary>
    Private Sub lvwRGroups_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvwRGroups.ColumnClick
        Dim QC As Boolean
        If OrderDBGrp = 1 Then
            OrderDBGrp = 2
            QC = False
        Else
            OrderDBGrp = 1
            QC = True
        End If
        Me.lvwRGroups.ListViewItemSorter = New ListViewItemComparer(e.Column, QC)
        Me.lvwRGroups.Sort()
        Me.lvwRGroups.ListViewItemSorter = Nothing
    End Sub
    ''' <summary>
    ''' Keeps at least one weekday selected: when the last checked day box is cleared, all seven are
    ''' checked again. Those re-checks raise the day handlers with Checked True, which do nothing,
    ''' so no recursion follows.
    ''' </summary>
    Private Sub CkDow0_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CkDow0.CheckedChanged
        If CkDow0.Checked = False Then
            If CkDOW1.Checked = False And CkDOW2.Checked = False And CkDow3.Checked = False And _
            CkDOW4.Checked = False And CkDOW5.Checked = False And ckDOW6.Checked = False Then
                CkDow0.Checked = True
                CkDOW1.Checked = True
                CkDOW2.Checked = True
                CkDow3.Checked = True
                CkDOW4.Checked = True
                CkDOW5.Checked = True
                ckDOW6.Checked = True

            End If
        End If
    End Sub
    ''' <summary>
    ''' Same rule for the second day box, with CkDow0 taking its place in the all-clear test.
    ''' </summary>
    Private Sub CkDow1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CkDOW1.CheckedChanged
        If CkDOW1.Checked = False Then
            If CkDow0.Checked = False And CkDOW2.Checked = False And CkDow3.Checked = False And _
            CkDOW4.Checked = False And CkDOW5.Checked = False And ckDOW6.Checked = False Then
                CkDow0.Checked = True
                CkDOW1.Checked = True
                CkDOW2.Checked = True
                CkDow3.Checked = True
                CkDOW4.Checked = True
                CkDOW5.Checked = True
                ckDOW6.Checked = True

            End If
        End If
    End Sub


End Class
