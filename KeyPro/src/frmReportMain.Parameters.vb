' Copies the report options chosen on the main report form into the shared report packet
' rptPackPtr, choosing which controls to read by the packet's current report type.
' LoadReportParameter does the per-report work and calls LoadRDateTimePara for every transaction
' report, so the date range is checked before any list is read. Each checked list view becomes an
' array on the packet that is filled from index 0. Both functions return False after a validation
' failure, and most failures first show a warning box. The packet's CurrentReportType must be set
' before the call, because it alone selects which fields are written.
Imports System.Data.SqlClient
Imports System.Math
Imports VB = Microsoft.VisualBasic

Partial Public Class frmReportMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True once the fields for the current report type are written to rptPackPtr, or False
    ''' when a selection limit or a date check fails. Most failure paths show a warning first. When
    ''' a list has nothing checked, or every item checked, most branches write a single sentinel (0,
    ''' "" or Nothing) into slot 0 instead of a list, so both cases reach the packet the same way.
    ''' Fields that a branch does not touch keep whatever values they held before.
    ''' </summary>
    Private Function LoadReportParameter() As Boolean
        ' i walks the list view items. j is the next free slot in the packet array being filled,
        ' and it is set back to 0 before a second list in the same branch is copied.
        Dim i As Integer = 0
        Dim j As Integer = 0
        ' Holds the warning text, which is looked up by a numeric string id through
        ' gf_Get_GlobalString.
        Dim nMsg As String
        ' Result of LoadRDateTimePara, which is False when the date range or the daily time window
        ' does not pass its checks.
        Dim lFDFlag As Boolean


        ' Each case reads only the controls for its own report, and a Case with no statements
        ' loads nothing and still succeeds.
        Select Case rptPackPtr.CurrentReportType

            Case ReportPackect.ReportType.DBGroups, ReportPackect.ReportType.DBGroupUsers
                ' The "all groups" check box, an empty selection and a full selection all reduce
                ' to the 0 sentinel. Because the test uses Or, all three counts are read even when
                ' the box is ticked.
                If CkRGrps.Checked = True Or lvwRGroups.CheckedItems.Count = 0 Or lvwRGroups.CheckedItems.Count = lvwRGroups.Items.Count Then
                    rptPackPtr.RParaGrps(0) = 0
                Else
                    ' The limit of 100 applies only to a partial selection. For example, 150
                    ' groups that are all checked take the sentinel path and raise no warning.
                    If lvwRGroups.CheckedItems.Count > 100 Then
                        nMsg = gf_Get_GlobalString("2072")                'There is a limit for running report, Max selection is 100.
                        MessageBox.Show(nMsg, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return False

                    End If
                    ' Copies the visible text of each checked group in list order, so the array
                    ' holds exactly CheckedItems.Count entries from slot 0 up.
                    For i = 0 To lvwRGroups.Items.Count - 1
                        If lvwRGroups.Items.Item(i).Checked = True Then
                            rptPackPtr.RParaGrps(j) = lvwRGroups.Items.Item(i).Text
                            j = j + 1
                        End If
                    Next i
                End If

            Case ReportPackect.ReportType.DBKeyList, ReportPackect.ReportType.DBKeyDetail
                ' This limit runs before the all-checked test. Unlike the group case, 150 of 150
                ' keys checked still fails here with the warning.
                If LvwRptDBKey.CheckedItems.Count > 100 Then
                    nMsg = gf_Get_GlobalString("2072")                'There is a limit for running report, Max selection is 100.
                    MessageBox.Show(nMsg, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False

                End If
                ' Dual access wins if both boxes are ticked. The result is 1 for dual, 2 for the
                ' other box and 0 when neither is ticked.
                If CkDualAcc.Checked = True Then
                    rptPackPtr.RDBKeyAccLevel = 1
                ElseIf CkTrpAcc.Checked = True Then
                    rptPackPtr.RDBKeyAccLevel = 2
                Else
                    rptPackPtr.RDBKeyAccLevel = 0
                End If
                If LvwRptDBKey.CheckedItems.Count = 0 Or LvwRptDBKey.CheckedItems.Count = LvwRptDBKey.Items.Count Then
                    rptPackPtr.RParaKeys(0) = 0
                Else
                    If LvwRptDBKey.CheckedItems.Count > 100 Then
                        Return False
                    End If
                    ' The AB flavor sends the third column (SubItems(2)) of each checked row as
                    ' the key value, while other flavors send the row's first-column text.
                    If KWFlavor = KeyProParams.KW_Flavor.AB Then
                        For i = 0 To LvwRptDBKey.Items.Count - 1
                            If LvwRptDBKey.Items.Item(i).Checked = True Then
                                rptPackPtr.RParaKeys(j) = LvwRptDBKey.Items.Item(i).SubItems(2).Text
                                j = j + 1
                            End If
                        Next i
                    Else
                        For i = 0 To LvwRptDBKey.Items.Count - 1
                            If LvwRptDBKey.Items.Item(i).Checked = True Then
                                rptPackPtr.RParaKeys(j) = LvwRptDBKey.Items.Item(i).Text
                                j = j + 1
                            End If
                        Next i
                    End If
                End If

                ' The restriction and second-user flags are written only for the detail report.
                ' For the key list report these packet fields keep their earlier values.
                If rptPackPtr.CurrentReportType = ReportPackect.ReportType.DBKeyDetail Then
                    rptPackPtr.RKeyRestrctionFlag = CkRestriction.Checked
                    rptPackPtr.RKeySecondUserFlag = CkSecondUser.Checked
                End If

            Case ReportPackect.ReportType.IndividualKey
                If lvwIndKey.CheckedItems.Count > 100 Then
                    nMsg = gf_Get_GlobalString("2072")                'There is a limit for running report, Max selection is 100.
                    MessageBox.Show(nMsg, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False

                End If
                ' Individual keys follow the same none-or-all sentinel rule, writing 0 into
                ' RParaKeys(0).
                If lvwIndKey.CheckedItems.Count = 0 Or lvwIndKey.CheckedItems.Count = lvwIndKey.Items.Count Then
                    rptPackPtr.RParaKeys(0) = 0
                Else
                    ' With the limit checked just above, a count over 100 cannot reach this test.
                    If lvwIndKey.CheckedItems.Count > 100 Then
                        Return False
                    End If
                    For i = 0 To lvwIndKey.Items.Count - 1
                        If lvwIndKey.Items.Item(i).Checked = True Then
                            rptPackPtr.RParaKeys(j) = lvwIndKey.Items.Item(i).Text
                            j = j + 1
                        End If
                    Next i
                End If

            Case ReportPackect.ReportType.IndividualKeyRing
                If lvwKeyRing.CheckedItems.Count > 100 Then
                    nMsg = gf_Get_GlobalString("2072")                'There is a limit for running report, Max selection is 100.
                    MessageBox.Show(nMsg, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False

                End If
                If lvwKeyRing.CheckedItems.Count = 0 Or lvwKeyRing.CheckedItems.Count = lvwKeyRing.Items.Count Then
                    ' The key ring array uses an empty string as its sentinel rather than 0.
                    rptPackPtr.RParaKeyRing(0) = ""
                Else
                    If lvwKeyRing.CheckedItems.Count > 100 Then
                        Return False
                    End If
                    ' Copies the first-column text of each checked key ring row, in list order.
                    For i = 0 To lvwKeyRing.Items.Count - 1
                        If lvwKeyRing.Items.Item(i).Checked = True Then
                            rptPackPtr.RParaKeyRing(j) = lvwKeyRing.Items.Item(i).Text
                            j = j + 1
                        End If
                    Next i
                End If


            Case ReportPackect.ReportType.DBUserSummary, ReportPackect.ReportType.DBUserDetail
                ' Stores the combo box position, not its text, so no selection gives -1. The
                ' department value on the next line is also a position, not an ID read from the
                ' item.
                rptPackPtr.RDBUserAccLevel = CombRDBAccess.SelectedIndex

                rptPackPtr.RDBDeptID = CombRDept.SelectedIndex

                ' The deactivation date is passed as the picker's DateTime value, together with
                ' the comparison operator text chosen in the combo box.
                rptPackPtr.RDBDeactiveDate = dtRDeactive.Value
                rptPackPtr.RDBDeactiveEquel = CombRDeactiveEquel.Text
                rptPackPtr.RDBDisableUserFlag = CkUserDisabled.Checked
                ' For users the sentinel is Nothing in RParaUsers(0). The limit of 100 is checked
                ' only for partial selections.
                If LvwRptDBUser.CheckedItems.Count = 0 Or LvwRptDBUser.CheckedItems.Count = LvwRptDBUser.Items.Count Then
                    rptPackPtr.RParaUsers(0) = Nothing
                Else
                    If LvwRptDBUser.CheckedItems.Count > 100 Then
                        nMsg = gf_Get_GlobalString("2072")                'There is a limit for running report, Max selection is 100.
                        MessageBox.Show(nMsg, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return False

                    End If
                    For i = 0 To LvwRptDBUser.Items.Count - 1
                        If LvwRptDBUser.Items.Item(i).Checked = True Then
                            rptPackPtr.RParaUsers(j) = LvwRptDBUser.Items.Item(i).Text
                            j = j + 1
                        End If
                    Next i
                End If
                ' Reset so the time zone array starts filling at slot 0, independent of how many
                ' users were just copied.
                j = 0
                ' With the time zone box unticked no zone filter is sent (sentinel 0). Ticking it
                ' makes at least one checked zone mandatory.
                If CkRTZs.Checked = False Then
                    rptPackPtr.RParaTZs(0) = 0
                Else
                    If lvwRTZ.CheckedItems.Count = 0 Then
                        nMsg = gf_Get_GlobalString("2059")              'No time zone was selected. Please select a time zone for your choice.
                        MessageBox.Show(nMsg, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return False

                    End If
                    For i = 0 To lvwRTZ.Items.Count - 1
                        If lvwRTZ.Items.Item(i).Checked = True Then
                            ' A zone shown as "00" is stored as 1000, so it can never equal the 0
                            ' sentinel in slot 0. Other zone texts are assigned as they appear,
                            ' for example "05" goes into the array as its text.
                            If lvwRTZ.Items.Item(i).Text = "00" Then
                                rptPackPtr.RParaTZs(j) = 1000
                            Else
                                rptPackPtr.RParaTZs(j) = lvwRTZ.Items.Item(i).Text
                            End If
                            j = j + 1
                        End If
                    Next i
                End If

                ' The user-info flag is forced to False for the summary report, so a stale True
                ' from an earlier detail run cannot carry over.
                If rptPackPtr.CurrentReportType = ReportPackect.ReportType.DBUserDetail Then
                    rptPackPtr.RUserInfoFlag = CkUserInfo.Checked
                Else
                    rptPackPtr.RUserInfoFlag = False
                End If


            Case ReportPackect.ReportType.TransAlarms
                ' True asks LoadRDateTimePara to also load the daily time window and the
                ' day-of-week flags. A False result means the dates failed their checks and the
                ' report is refused.
                lFDFlag = LoadRDateTimePara(True)
                If lFDFlag = False Then
                    nMsg = gf_Get_GlobalString("2073")              'No date/time was specified. Please type a start date and to date or time for your report.
                    MessageBox.Show(nMsg, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False

                End If
                ' Ticking "all alarms" or checking none both send the 0 sentinel in RParaEvents(0,
                ' 0). When every item is checked, the full list is still copied.
                If CkRAlarm.Checked = True Or LvwRAlarms.CheckedItems.Count = 0 Then
                    rptPackPtr.RParaEvents(0, 0) = 0
                Else

                    For i = 0 To LvwRAlarms.Items.Count - 1
                        If LvwRAlarms.Items.Item(i).Checked = True Then
                            ' Each event row fills two columns with the item's columns swapped. A
                            ' row whose first column is "A" and second column is "B" becomes
                            ' (j,0)="B" and (j,1)="A".
                            rptPackPtr.RParaEvents(j, 0) = LvwRAlarms.Items.Item(i).SubItems(1).Text
                            rptPackPtr.RParaEvents(j, 1) = LvwRAlarms.Items.Item(i).SubItems(0).Text
                            j = j + 1
                        End If
                    Next i
                End If


            Case ReportPackect.ReportType.TransTrans
                lFDFlag = LoadRDateTimePara(True)
                If lFDFlag = False Then
                    nMsg = gf_Get_GlobalString("2073")              'No date/time was specified. Please type a start date and to date or time for your report.
                    MessageBox.Show(nMsg, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False

                End If
                ' Transactions use the same two-column event layout as alarms.
                If CkRTrans.Checked = True Or LvwRTrans.CheckedItems.Count = 0 Then
                    rptPackPtr.RParaEvents(0, 0) = 0
                Else
                    ' Transactions allow at most 20 events, and this warning text is a literal
                    ' rather than a lookup through gf_Get_GlobalString.
                    If LvwRTrans.CheckedItems.Count > 20 Then
                        nMsg = "There is a limit for running report, Max selection is 20."
                        MessageBox.Show(nMsg, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return False

                    End If
                    For i = 0 To LvwRTrans.Items.Count - 1
                        If LvwRTrans.Items.Item(i).Checked = True Then
                            rptPackPtr.RParaEvents(j, 0) = LvwRTrans.Items.Item(i).SubItems(1).Text
                            rptPackPtr.RParaEvents(j, 1) = LvwRTrans.Items.Item(i).SubItems(0).Text
                            j = j + 1
                        End If
                    Next i
                End If


            Case ReportPackect.ReportType.TransInconsistKeys
                ' False loads only the date range and the start and end times. The daily filter
                ' times and the day-of-week flags keep their previous values for this report.
                lFDFlag = LoadRDateTimePara(False)
                If lFDFlag = False Then
                    nMsg = gf_Get_GlobalString("2073")              'No date/time was specified. Please type a start date and to date or time for your report.
                    MessageBox.Show(nMsg, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False

                End If
                ' Inconsistent-key reports take their keys from the same list view as the
                ' transaction key report.
                If LvwRptTransKey.CheckedItems.Count = 0 Or LvwRptTransKey.CheckedItems.Count = LvwRptTransKey.Items.Count Then
                    rptPackPtr.RParaKeys(0) = 0
                Else
                    ' A partial selection of more than 100 keys returns False here without showing
                    ' a message box.
                    If LvwRptTransKey.CheckedItems.Count > 100 Then
                        Return False
                    End If
                    ' As in the key list report, the AB flavor uses the third column as the key
                    ' value.
                    If KWFlavor = KeyProParams.KW_Flavor.AB Then
                        For i = 0 To LvwRptTransKey.Items.Count - 1
                            If LvwRptTransKey.Items.Item(i).Checked = True Then
                                rptPackPtr.RParaKeys(j) = LvwRptTransKey.Items.Item(i).SubItems(2).Text
                                j = j + 1
                            End If
                        Next i
                    Else
                        For i = 0 To LvwRptTransKey.Items.Count - 1
                            If LvwRptTransKey.Items.Item(i).Checked = True Then
                                rptPackPtr.RParaKeys(j) = LvwRptTransKey.Items.Item(i).Text
                                j = j + 1
                            End If
                        Next i
                    End If
                End If


            Case ReportPackect.ReportType.TransKeys
                lFDFlag = LoadRDateTimePara(True)
                If lFDFlag = False Then
                    nMsg = gf_Get_GlobalString("2073")              'No date/time was specified. Please type a start date and to date or time for your report.
                    MessageBox.Show(nMsg, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False

                End If
                ' The transaction key report builds two filters, first keys and then users, and
                ' each has its own none-or-all sentinel.
                If LvwRptTransKey.CheckedItems.Count = 0 Or LvwRptTransKey.CheckedItems.Count = LvwRptTransKey.Items.Count Then
                    rptPackPtr.RParaKeys(0) = 0
                Else
                    If LvwRptTransKey.CheckedItems.Count > 100 Then
                        nMsg = gf_Get_GlobalString("2072")                'There is a limit for running report, Max selection is 100.
                        MessageBox.Show(nMsg, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return False

                    End If
                    If KWFlavor = KeyProParams.KW_Flavor.AB Then
                        For i = 0 To LvwRptTransKey.Items.Count - 1
                            If LvwRptTransKey.Items.Item(i).Checked = True Then
                                rptPackPtr.RParaKeys(j) = LvwRptTransKey.Items.Item(i).SubItems(2).Text
                                j = j + 1
                            End If
                        Next i
                    Else
                        For i = 0 To LvwRptTransKey.Items.Count - 1
                            If LvwRptTransKey.Items.Item(i).Checked = True Then
                                rptPackPtr.RParaKeys(j) = LvwRptTransKey.Items.Item(i).Text
                                j = j + 1
                            End If
                        Next i
                    End If
                End If
                ' Reset so the user list starts at RParaUsers(0) instead of after the keys' count.
                j = 0
                If LvwRptKeysUser.CheckedItems.Count = 0 Or LvwRptKeysUser.CheckedItems.Count = LvwRptKeysUser.Items.Count Then
                    rptPackPtr.RParaUsers(0) = Nothing
                Else
                    If LvwRptKeysUser.CheckedItems.Count > 100 Then
                        nMsg = gf_Get_GlobalString("2072")                'There is a limit for running report, Max selection is 100.
                        MessageBox.Show(nMsg, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return False

                    End If
                    For i = 0 To LvwRptKeysUser.Items.Count - 1
                        If LvwRptKeysUser.Items.Item(i).Checked = True Then
                            rptPackPtr.RParaUsers(j) = LvwRptKeysUser.Items.Item(i).Text
                            j = j + 1
                        End If
                    Next i
                End If

            ' The transaction user report pairs a user list with an event list, both loaded after
            ' the date checks pass.
            Case ReportPackect.ReportType.TransUsers
                lFDFlag = LoadRDateTimePara(True)
                If lFDFlag = False Then
                    nMsg = gf_Get_GlobalString("2073")              'No date/time was specified. Please type a start date and to date or time for your report.
                    MessageBox.Show(nMsg, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False

                End If
                If LvwRptUsersUser.CheckedItems.Count = 0 Or LvwRptUsersUser.CheckedItems.Count = LvwRptUsersUser.Items.Count Then
                    rptPackPtr.RParaUsers(0) = Nothing
                Else
                    If LvwRptUsersUser.CheckedItems.Count > 100 Then
                        nMsg = gf_Get_GlobalString("2072")                'There is a limit for running report, Max selection is 100.
                        MessageBox.Show(nMsg, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return False

                    End If
                    For i = 0 To LvwRptUsersUser.Items.Count - 1
                        If LvwRptUsersUser.Items.Item(i).Checked = True Then
                            rptPackPtr.RParaUsers(j) = LvwRptUsersUser.Items.Item(i).Text
                            j = j + 1
                        End If
                    Next i
                End If
                ' Reset so the events fill RParaEvents from row 0.
                j = 0
                ' Only an empty selection gives the sentinel here, so checking every event still
                ' sends the full list, which the 20 limit then caps.
                If lvwRUserEvents.CheckedItems.Count = 0 Then
                    rptPackPtr.RParaEvents(0, 0) = 0
                Else
                    If lvwRUserEvents.CheckedItems.Count > 20 Then
                        nMsg = "There is a limit for running report, Max selection is 20."
                        MessageBox.Show(nMsg, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return False

                    End If
                    For i = 0 To lvwRUserEvents.Items.Count - 1
                        If lvwRUserEvents.Items.Item(i).Checked = True Then
                            rptPackPtr.RParaEvents(j, 0) = lvwRUserEvents.Items.Item(i).SubItems(1).Text
                            rptPackPtr.RParaEvents(j, 1) = lvwRUserEvents.Items.Item(i).SubItems(0).Text
                            j = j + 1
                        End If
                    Next i
                End If


            Case ReportPackect.ReportType.TransNoteUsers
                lFDFlag = LoadRDateTimePara(True)
                If lFDFlag = False Then
                    nMsg = gf_Get_GlobalString("2073")              'No date/time was specified. Please type a start date and to date or time for your report.
                    MessageBox.Show(nMsg, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False

                End If
                ' Note reports keyed by user use the usual user sentinel and the limit of 100.
                If LvwNoteUser.CheckedItems.Count = 0 Or LvwNoteUser.CheckedItems.Count = LvwNoteUser.Items.Count Then
                    rptPackPtr.RParaUsers(0) = Nothing
                Else
                    If LvwNoteUser.CheckedItems.Count > 100 Then
                        nMsg = gf_Get_GlobalString("2072")                'There is a limit for running report, Max selection is 100.
                        MessageBox.Show(nMsg, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return False

                    End If
                    For i = 0 To LvwNoteUser.Items.Count - 1
                        If LvwNoteUser.Items.Item(i).Checked = True Then
                            rptPackPtr.RParaUsers(j) = LvwNoteUser.Items.Item(i).Text
                            j = j + 1
                        End If
                    Next i
                End If
                ' The radio buttons are tested in order, so the last checked one sets the note
                ' type: 0 for all, 1 for key removal and 2 for return. If none is checked,
                ' RNoteType keeps its earlier value.
                If RadNoteAll.Checked = True Then
                    rptPackPtr.RNoteType = 0
                End If
                If RadNoteKeyRemove.Checked = True Then
                    rptPackPtr.RNoteType = 1
                End If
                If RadNoteReturn.Checked = True Then
                    rptPackPtr.RNoteType = 2
                End If

            Case ReportPackect.ReportType.TransNoteKeys
                lFDFlag = LoadRDateTimePara(True)
                If lFDFlag = False Then
                    nMsg = gf_Get_GlobalString("2073")              'No date/time was specified. Please type a start date and to date or time for your report.
                    MessageBox.Show(nMsg, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False

                End If
                ' Keys for the note report follow the same flavor rule, with the AB flavor reading
                ' the third column.
                If LvwNoteKey.CheckedItems.Count = 0 Or LvwNoteKey.CheckedItems.Count = LvwNoteKey.Items.Count Then
                    rptPackPtr.RParaKeys(0) = 0
                Else
                    If LvwNoteKey.CheckedItems.Count > 100 Then
                        nMsg = gf_Get_GlobalString("2072")                'There is a limit for running report, Max selection is 100.
                        MessageBox.Show(nMsg, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return False

                    End If
                    If KWFlavor = KeyProParams.KW_Flavor.AB Then
                        For i = 0 To LvwNoteKey.Items.Count - 1
                            If LvwNoteKey.Items.Item(i).Checked = True Then
                                rptPackPtr.RParaKeys(j) = LvwNoteKey.Items.Item(i).SubItems(2).Text
                                j = j + 1
                            End If
                        Next i
                    Else
                        For i = 0 To LvwNoteKey.Items.Count - 1
                            If LvwNoteKey.Items.Item(i).Checked = True Then
                                rptPackPtr.RParaKeys(j) = LvwNoteKey.Items.Item(i).Text
                                j = j + 1
                            End If
                        Next i
                    End If
                End If

                ' Sets the note type from the same three radio buttons used by the other note
                ' reports.
                If RadNoteAll.Checked = True Then
                    rptPackPtr.RNoteType = 0
                End If
                If RadNoteKeyRemove.Checked = True Then
                    rptPackPtr.RNoteType = 1
                End If
                If RadNoteReturn.Checked = True Then
                    rptPackPtr.RNoteType = 2
                End If

            Case ReportPackect.ReportType.TransNoteWorkOrder
                lFDFlag = LoadRDateTimePara(True)
                If lFDFlag = False Then
                    nMsg = gf_Get_GlobalString("2073")              'No date/time was specified. Please type a start date and to date or time for your report.
                    MessageBox.Show(nMsg, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False

                End If
                ' Work orders use Nothing in slot 0 as their sentinel, and each checked row's
                ' first-column text becomes one entry.
                If lvwRWorkOrder.CheckedItems.Count = 0 Or lvwRWorkOrder.CheckedItems.Count = lvwRWorkOrder.Items.Count Then
                    rptPackPtr.RParaWorkOrders(0) = Nothing
                Else
                    If lvwRWorkOrder.CheckedItems.Count > 100 Then
                        nMsg = gf_Get_GlobalString("2072")                'There is a limit for running report, Max selection is 100.
                        MessageBox.Show(nMsg, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return False

                    End If
                    For i = 0 To lvwRWorkOrder.Items.Count - 1
                        If lvwRWorkOrder.Items.Item(i).Checked = True Then
                            rptPackPtr.RParaWorkOrders(j) = lvwRWorkOrder.Items.Item(i).Text
                            j = j + 1
                        End If
                    Next i
                End If
                ' Sets the note type from the same three radio buttons.
                If RadNoteAll.Checked = True Then
                    rptPackPtr.RNoteType = 0
                End If
                If RadNoteKeyRemove.Checked = True Then
                    rptPackPtr.RNoteType = 1
                End If
                If RadNoteReturn.Checked = True Then
                    rptPackPtr.RNoteType = 2
                End If

            Case ReportPackect.ReportType.TransNoteNote
                lFDFlag = LoadRDateTimePara(True)
                If lFDFlag = False Then
                    nMsg = gf_Get_GlobalString("2073")              'No date/time was specified. Please type a start date and to date or time for your report.
                    MessageBox.Show(nMsg, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False

                End If
                ' Notes fall back to the sentinel only when nothing is checked. A full selection
                ' is copied item by item.
                If lvwRNote.CheckedItems.Count = 0 Then
                    rptPackPtr.RParaNotes(0) = Nothing
                Else
                    If lvwRNote.CheckedItems.Count > 100 Then
                        nMsg = gf_Get_GlobalString("2072")                'There is a limit for running report, Max selection is 100.
                        MessageBox.Show(nMsg, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return False

                    End If
                    For i = 0 To lvwRNote.Items.Count - 1
                        If lvwRNote.Items.Item(i).Checked = True Then
                            rptPackPtr.RParaNotes(j) = lvwRNote.Items.Item(i).Text
                            j = j + 1
                        End If
                    Next i

                End If
                ' Reset before the comments so they fill RParaComment from slot 0, independent of
                ' the note count.
                j = 0
                ' Comments follow the same rule as notes: Nothing when none is checked, otherwise
                ' every checked row up to 100.
                If LvwRComment.CheckedItems.Count = 0 Then
                    rptPackPtr.RParaComment(0) = Nothing
                Else
                    If LvwRComment.CheckedItems.Count > 100 Then
                        nMsg = gf_Get_GlobalString("2072")                'There is a limit for running report, Max selection is 100.
                        MessageBox.Show(nMsg, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return False

                    End If
                    For i = 0 To LvwRComment.Items.Count - 1
                        If LvwRComment.Items.Item(i).Checked = True Then
                            rptPackPtr.RParaComment(j) = LvwRComment.Items.Item(i).Text
                            j = j + 1
                        End If
                    Next i

                End If
                ' Sets the note type from the same three radio buttons.
                If RadNoteAll.Checked = True Then
                    rptPackPtr.RNoteType = 0
                End If
                If RadNoteKeyRemove.Checked = True Then
                    rptPackPtr.RNoteType = 1
                End If
                If RadNoteReturn.Checked = True Then
                    rptPackPtr.RNoteType = 2
                End If

            Case ReportPackect.ReportType.LiveKeyInventory, ReportPackect.ReportType.LiveKeyInUse, ReportPackect.ReportType.LiveKeySystemStatus
                ' The sort flag simply mirrors the check box for all three live key reports.
                If CkLiveKeySort.Checked = True Then
                    rptPackPtr.LiveKeySortFlag = True
                Else
                    rptPackPtr.LiveKeySortFlag = False
                End If

            ' These two reports need no parameters, so the branch writes nothing and the function
            ' returns True.
            Case ReportPackect.ReportType.DBTimeZones, ReportPackect.ReportType.DBKeyReasons
                'do nothing

            Case ReportPackect.ReportType.DBKeyReservation
                ' Reservation dates are set only while the date box is unticked, and they are
                ' taken from the pickers' formatted Text. When the box is ticked, RStartDate and
                ' REndDate keep their previous contents.
                If CkResvDate.CheckState = CheckState.Unchecked Then
                    rptPackPtr.RStartDate = dtpRsvDateFrom.Text
                    rptPackPtr.REndDate = dtpRsvDateto.Text
                End If

                ' Only the "all keys" box selects the 0 sentinel. With it unticked and nothing
                ' checked, the loop writes no entry at all.
                If CkRevKey.CheckState = CheckState.Checked Then
                    rptPackPtr.RParaKeys(0) = 0
                Else
                    ' The limit of 100 is checked before copying the first-column text of each
                    ' checked reservation key.
                    If LvwResvKey.CheckedItems.Count > 100 Then
                        nMsg = gf_Get_GlobalString("2072")                'There is a limit for running report, Max selection is 100.
                        MessageBox.Show(nMsg, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return False

                    End If
                    For i = 0 To LvwResvKey.Items.Count - 1
                        If LvwResvKey.Items.Item(i).Checked = True Then
                            rptPackPtr.RParaKeys(j) = LvwResvKey.Items.Item(i).Text
                            j = j + 1
                        End If
                    Next i
                End If
                ' Reset so the reservation users start at RParaUsers(0).
                j = 0
                ' The "all users" box sends Nothing in slot 0, and otherwise each checked user row
                ' is copied, up to 100.
                If CkresvUser.CheckState = CheckState.Checked Then
                    rptPackPtr.RParaUsers(0) = Nothing
                Else
                    If LvwResvUser.CheckedItems.Count > 100 Then
                        nMsg = gf_Get_GlobalString("2072")                'There is a limit for running report, Max selection is 100.
                        MessageBox.Show(nMsg, gsAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return False

                    End If
                    For i = 0 To LvwResvUser.Items.Count - 1
                        If LvwResvUser.Items.Item(i).Checked = True Then
                            rptPackPtr.RParaUsers(j) = LvwResvUser.Items.Item(i).Text
                            j = j + 1
                        End If
                    Next i
                End If

            ' Any other report type loads no parameters and still reports success.
            Case Else

        End Select
        Return True

    End Function


    ''' <summary>
    ''' Validates the report date pickers and copies them into rptPackPtr, returning False without
    ''' writing anything when a check fails. When ifilterFlag is True it also copies the daily time
    ''' window and the seven day-of-week flags. When ifilterFlag is False those fields are left as
    ''' they were.
    ''' </summary>
    Private Function LoadRDateTimePara(ByVal ifilterFlag As Boolean) As Boolean

        ' Compares the full DateTime values of the pickers, so a start later than the end on the
        ' same day still fails.
        If dtpRStartDate.Value > dtpREndDate.Value Then
            Return False
        End If
        ' A daily window whose start equals its end is refused. For example, 08:00 to 08:00
        ' returns False, and the caller then shows warning 2073.
        If dtpRDailyStartTime.Value = dtpRDailyEndTime.Value Then
            Return False
        End If

        ' The dates are stored as DateTime values, while the start and end times are stored as
        ' each picker's display text.
        rptPackPtr.RStartDate = dtpRStartDate.Value
        rptPackPtr.REndDate = dtpREndDate.Value
        rptPackPtr.RStartTime = dtpRStartTime.Text
        rptPackPtr.REndTime = dtpREndTime.Text

        If ifilterFlag Then
            ' ToLongTimeString formats the daily bounds with the current culture's long time
            ' pattern, so the stored strings follow the machine's regional settings.
            rptPackPtr.RStartFilterTime = dtpRDailyStartTime.Value.ToLongTimeString
            rptPackPtr.REndFilterTime = dtpRDailyEndTime.Value.ToLongTimeString

            ' Each day check box sets its own slot of RParaDOW to 1 when ticked or 0 when not,
            ' filling slots 0 through 6 from CkDow0 through ckDOW6.
            If CkDow0.Checked Then
                rptPackPtr.RParaDOW(0) = 1
            Else
                rptPackPtr.RParaDOW(0) = 0
            End If

            ' Slot 1 comes from CkDOW1.
            If CkDOW1.Checked Then
                rptPackPtr.RParaDOW(1) = 1
            Else
                rptPackPtr.RParaDOW(1) = 0
            End If

            ' Slot 2 comes from CkDOW2.
            If CkDOW2.Checked Then
                rptPackPtr.RParaDOW(2) = 1
            Else
                rptPackPtr.RParaDOW(2) = 0
            End If

            ' Slot 3 comes from CkDow3.
            If CkDow3.Checked Then
                rptPackPtr.RParaDOW(3) = 1
            Else
                rptPackPtr.RParaDOW(3) = 0
            End If

            ' Slot 4 comes from CkDOW4.
            If CkDOW4.Checked Then
                rptPackPtr.RParaDOW(4) = 1
            Else
                rptPackPtr.RParaDOW(4) = 0
            End If

            ' Slot 5 comes from CkDOW5.
            If CkDOW5.Checked Then
                rptPackPtr.RParaDOW(5) = 1

            Else
                rptPackPtr.RParaDOW(5) = 0
            End If

            ' Slot 6 comes from ckDOW6. With every box unticked, all seven slots hold 0.
            If ckDOW6.Checked Then
                rptPackPtr.RParaDOW(6) = 1
            Else
                rptPackPtr.RParaDOW(6) = 0

            End If
        End If
        ' Reached only after both date checks pass, with the filter fields written whenever
        ' ifilterFlag was True.
        Return True

    End Function

End Class
