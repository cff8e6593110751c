' Keeps the report form's parameter controls consistent and loads reservation data for the key
' reservation report. The weekday boxes recheck all seven days when the last checked one is
' cleared. Each "all" checkbox clears the item checks in its list view, and each list view's
' ItemCheck handler clears that "all" box. LoadKeyUserResvLvw fills the reservation key and user
' pickers from the database. LoadReservationDetails runs the query built by GetReservationSQL from
' the keys, users and dates held in rptPackPtr, and stores the resulting packets back on
' rptPackPtr for the report viewer.
Imports System.Globalization.CultureInfo
Imports KeyControl


Partial Public Class frmReportMain
    Inherits System.Windows.Forms.Form


#Region "Report Parameter Input Events"

    Private Sub CkDow2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CkDOW2.CheckedChanged
        ' Only a clear is acted on, so the boxes set to True below raise their own CheckedChanged
        ' and return at once, with no recursion.
        If CkDOW2.Checked = False Then 'If unchecked, check the rest
            ' True only when no weekday box is left checked. Rechecking all of them means the day
            ' filter can never be empty.
            If (CkDOW1.Checked = False) And (CkDow0.Checked = False) And (CkDow3.Checked = False) And (CkDOW4.Checked = False) And (CkDOW5.Checked = False) And (ckDOW6.Checked = False) Then
                'Check All Weekday if all weekday are unchecked
                CkDow0.Checked = True
                CkDOW1.Checked = True
                ' Setting this handler's own box back to True raises CheckedChanged again, which
                ' exits because the box is now checked.
                CkDOW2.Checked = True
                CkDow3.Checked = True
                CkDOW4.Checked = True
                CkDOW5.Checked = True
                ckDOW6.Checked = True
            End If
        End If
    End Sub
    Private Sub CkDow3_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CkDow3.CheckedChanged
        ' Same rule as CkDow2_CheckedChanged, with CkDow3 as the box just cleared.
        If CkDow3.Checked = False Then 'If unchecked, check the rest
            If (CkDOW1.Checked = False) And (CkDOW2.Checked = False) And (CkDow0.Checked = False) And (CkDOW4.Checked = False) And (CkDOW5.Checked = False) And (ckDOW6.Checked = False) Then
                'Check All Weekday if all weekday are unchecked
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
    Private Sub CkDow4_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CkDOW4.CheckedChanged
        ' Same rule as CkDow2_CheckedChanged, with CkDOW4 as the box just cleared.
        If CkDOW4.Checked = False Then 'If unchecked, check the rest
            If (CkDOW1.Checked = False) And (CkDOW2.Checked = False) And (CkDow3.Checked = False) And (CkDow0.Checked = False) And (CkDOW5.Checked = False) And (ckDOW6.Checked = False) Then
                'Check All Weekday if all weekday are unchecked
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
    Private Sub CkDow5_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CkDOW5.CheckedChanged
        ' Same rule as CkDow2_CheckedChanged, with CkDOW5 as the box just cleared.
        If CkDOW5.Checked = False Then 'If unchecked, check the rest
            If (CkDOW1.Checked = False) And (CkDOW2.Checked = False) And (CkDow3.Checked = False) And (CkDOW4.Checked = False) And (CkDow0.Checked = False) And (ckDOW6.Checked = False) Then
                'Check All Weekday if all weekday are unchecked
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
    Private Sub CkDow6_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ckDOW6.CheckedChanged
        ' Same rule as CkDow2_CheckedChanged, with ckDOW6 as the box just cleared.
        If ckDOW6.Checked = False Then 'If unchecked, check the rest
            If (CkDOW1.Checked = False) And (CkDOW2.Checked = False) And (CkDow3.Checked = False) And (CkDOW4.Checked = False) And (CkDOW5.Checked = False) And (CkDow0.Checked = False) Then
                'Check All Weekday if all weekday are unchecked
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

    Private Sub CkIndKeyRing_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CkIndKeyRing.CheckedChanged
        Dim i As Integer = 0
        ' Checking the "all key rings" box removes every individual selection in lvwKeyRing, so
        ' the two kinds of choice are never combined. Clearing the box leaves the list alone.
        If CkIndKeyRing.Checked = True Then
            With lvwKeyRing
                For i = 0 To .Items.Count - 1
                    .Items(i).Checked = False
                Next
            End With
        End If
    End Sub

    Private Sub CkIndKey_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CkIndKey.CheckedChanged
        Dim i As Integer = 0
        ' Checking the "all keys" box removes every individual key selection in lvwIndKey.
        ' Clearing it changes nothing.
        If CkIndKey.Checked = True Then
            With lvwIndKey
                For i = 0 To .Items.Count - 1
                    .Items(i).Checked = False
                Next
            End With
        End If
    End Sub
    Private Sub ckAllNoteUser_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ckAllNoteUser.CheckedChanged
        Dim i As Integer
        ' Checking the "all users" box removes every individual user selection in LvwNoteUser.
        If ckAllNoteUser.Checked = True Then
            With LvwNoteUser
                For i = 0 To .Items.Count - 1
                    .Items(i).Checked = False
                Next
            End With
        End If
    End Sub
    Private Sub ckAllWorkOrder_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ckAllWorkOrder.CheckedChanged
        Dim i As Integer
        ' Checking the "all work orders" box clears every work order check in lvwRWorkOrder.
        If ckAllWorkOrder.Checked = True Then
            With lvwRWorkOrder
                For i = 0 To .Items.Count - 1
                    .Items(i).Checked = False
                Next
            End With
        End If
    End Sub
    Private Sub ckAllNoteKeys_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ckAllNoteKeys.CheckedChanged
        Dim i As Integer
        ' Checking the "all keys" box for notes clears every check in LvwNoteKey.
        If ckAllNoteKeys.Checked = True Then
            With LvwNoteKey
                For i = 0 To .Items.Count - 1
                    .Items(i).Checked = False
                Next
            End With
        End If
    End Sub
    Private Sub ckAllNote_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ckAllNote.CheckedChanged
        Dim i As Integer
        ' Checking the "all notes" box clears every check in lvwRNote.
        If ckAllNote.Checked = True Then
            With lvwRNote
                For i = 0 To .Items.Count - 1
                    .Items(i).Checked = False
                Next
            End With
        End If
    End Sub

    ''' <summary>
    ''' ItemCheck is raised before the item's new state is applied, so CheckedItems.Count here still
    ''' reflects the list before this change.
    ''' </summary>
    Private Sub lvwRWorkOrder_ItemCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lvwRWorkOrder.ItemCheck
        'The same checked event as Note
        If lvwRWorkOrder.CheckedItems.Count = 0 Then
            ' The count was zero, so this event is the first item being checked. An individual
            ' choice therefore turns off the "all" box.
            ckAllWorkOrder.Checked = False
        End If
    End Sub
    Private Sub lvwRNote_ItemCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lvwRNote.ItemCheck
        If lvwRNote.CheckedItems.Count = 0 Then
            ckAllNote.Checked = False
            ' Besides clearing ckAllNote, the comment list is emptied whenever a note check starts
            ' from an empty selection.
            LvwRComment.Items.Clear()
        End If
    End Sub
    Private Sub LvwNoteKey_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles LvwNoteKey.ItemCheck
        If LvwNoteKey.CheckedItems.Count = 0 Then
            ' Same pattern as lvwRWorkOrder_ItemCheck. The count is taken before the change, so
            ' checking a first key clears ckAllNoteKeys.
            ckAllNoteKeys.Checked = False
        End If
    End Sub
    Private Sub LvwNoteUser_ItemCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles LvwNoteUser.ItemCheck
        If LvwNoteUser.CheckedItems.Count = 0 Then
            ' Checking a first user in LvwNoteUser clears ckAllNoteUser. The count is taken before
            ' the change.
            ckAllNoteUser.Checked = False
        End If
    End Sub
    Private Sub lvwIndKey_ItemCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lvwIndKey.ItemCheck
        If lvwIndKey.CheckedItems.Count = 0 Then
            ' Checking a first individual key clears CkIndKey.
            CkIndKey.Checked = False
        End If
    End Sub
    Private Sub lvwKeyRing_ItemCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lvwKeyRing.ItemCheck
        If lvwKeyRing.CheckedItems.Count = 0 Then
            ' Checking a first key ring clears CkIndKeyRing.
            CkIndKeyRing.Checked = False
        End If
    End Sub

    Private Sub RadBtnDBKeyReserv_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadBtnDBKeyReserv.CheckedChanged
        ' CheckedChanged fires both when this radio button is selected and when it is deselected,
        ' so the interface is reset to the reservation report type in both cases.
        ResetRDBInterface(ReportPackect.ReportType.DBKeyReservation)
    End Sub
    Private Sub CkResvDate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CkResvDate.Click
        ' Handled on Click, so setting CheckState from code does not enable or disable the date
        ' pickers. A checked box disables both the from and to pickers.
        If CkResvDate.CheckState = CheckState.Checked Then
            dtpRsvDateFrom.Enabled = False
            dtpRsvDateto.Enabled = False
        Else
            dtpRsvDateFrom.Enabled = True
            dtpRsvDateto.Enabled = True
        End If
    End Sub
    Private Sub LoadKeyUserResvLvw()
        ' Today's date is assembled as month/day/year without zero padding. For example, month 3,
        ' day 5 gives "3/5/" followed by the four-digit year.
        Dim cDay As String = CStr(DateAndTime.Day(Today))
        Dim cMonth As String = CStr(DateAndTime.Month(Today))
        Dim FDate As String = cMonth & "/" & cDay & "/" & CStr(DateAndTime.Year(Today))
        Dim Key As String
        Dim ListItem As ListViewItem
        Dim SqlStr As String

        Dim rptView As DataTable

        'load reservation key
        SqlStr = " SELECT DISTINCT Keys.KeyNo, Keys.KeyName FROM Reservations "
        SqlStr = SqlStr & " INNER JOIN Keys ON Reservations.RKeyNo = Keys.KeyNo "
        ' The date literal follows the backend: Access style #...# when SQLServerFlag is False,
        ' and a quoted string for SQL Server.
        If SQLServerFlag = False Then
            SqlStr = SqlStr & " WHERE Reservations.RDateOut>=#" & FDate & "#"
        Else
            SqlStr = SqlStr & " WHERE Reservations.RDateOut>='" & FDate & "'"
        End If


        ' The key list is limited to reservations going out today or later. DISTINCT lists each
        ' key once, however many reservations it has.
        rptView = oRptDBMgr.GetReportData(SqlStr)

        With LvwResvKey
            .BeginUpdate()
            .Items.Clear()

            Dim DRow As DataRow
            For Each DRow In rptView.Rows
                ' The key number is padded to four digits for display, so 7 becomes "0007".
                Key = Format(DRow(0), "0000")
                ListItem = New ListViewItem(Key)
                .Items.Add(ListItem)
                ' The key name goes in the second column after trimming with mTrim.
                Key = ReportPublicFunc.mTrim(CStr(DRow(1)))
                ListItem.SubItems.Add(Key)
            Next
            .EndUpdate()
        End With

        'Load Resv User
        SqlStr = "SELECT DISTINCT Users.UserID, Users.UserFName, Users.UserLName FROM Reservations "
        ' Builds the same date filter as the key query, here over the users who hold current or
        ' future reservations.
        SqlStr = SqlStr & " INNER JOIN Users ON Reservations.RUserNo = Users.UserID"
        If SQLServerFlag = False Then
            SqlStr = SqlStr & " WHERE Reservations.RDateOut>=#" & FDate & "#"
        Else
            SqlStr = SqlStr & " WHERE Reservations.RDateOut>='" & FDate & "'"
        End If

        rptView = oRptDBMgr.GetReportData(SqlStr)

        With LvwResvUser
            .BeginUpdate()
            .Items.Clear()
            Dim dRow As DataRow
            For Each dRow In rptView.Rows
                ' The user ID is padded to four digits in the same way as the key numbers.
                Key = Format(dRow(0), "0000")
                Dim ListItem1 As ListViewItem = New ListViewItem(Key)
                .Items.Add(ListItem1)
                Key = ReportPublicFunc.mTrim(CStr(dRow(1)))
                ' The display name is the first name, plus ", " and the last name only when the
                ' trimmed last name is not blank. So "First" and "Last" give "First, Last", while
                ' a blank last name leaves just "First".
                If ReportPublicFunc.mTrim(CStr(dRow(2))) <> "" Then Key = Key & ", " & ReportPublicFunc.mTrim(CStr(dRow(2)))
                ListItem1.SubItems.Add(Key)
            Next
            .EndUpdate()
        End With
    End Sub
    Private Sub CkRevKey_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CkRevKey.Click
        Dim i As Integer
        ' Click rather than CheckedChanged: only a user click on the "all reserved keys" box
        ' clears the individual checks in LvwResvKey.
        If CkRevKey.Checked = True Then
            With LvwResvKey
                For i = 0 To .Items.Count - 1
                    .Items(i).Checked = False
                Next
            End With
        End If
    End Sub
    Private Sub CkRevKuser_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CkresvUser.Click
        Dim i As Integer
        ' Checking the "all reservation users" box by click clears every user check in
        ' LvwResvUser.
        If CkresvUser.Checked = True Then
            With LvwResvUser
                For i = 0 To .Items.Count - 1
                    .Items(i).Checked = False
                Next
            End With
        End If
    End Sub

    Private Sub LvwResvKey_ItemCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles LvwResvKey.ItemCheck
        ' The count is taken before this item's change is applied, so checking a first reserved
        ' key clears CkRevKey.
        If LvwResvKey.CheckedItems.Count = 0 Then
            CkRevKey.Checked = False
        End If
    End Sub
    Private Sub LvwResvUser_ItemCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles LvwResvUser.ItemCheck
        ' Checking a first reservation user clears CkresvUser.
        If LvwResvUser.CheckedItems.Count = 0 Then
            CkresvUser.Checked = False
        End If
    End Sub


#End Region


#Region "Report Data Load Routines"

    Private Sub LoadReservationDetails()
        Dim MyDrow As DataRow
        Dim myrow As Integer = 0
        ' GetReservationSQL has no declared return type, so its result is converted to a String
        ' here.
        Dim SqlString As String = CStr(GetReservationSQL())

        Dim rTable As DataTable = oRptDBMgr.GetReportData(SqlString)
        Dim MyArrayLen As Integer = rTable.Rows.Count
        ' The array is sized to the row count. With zero rows the upper bound is -1, which gives
        ' an empty array rather than an error.
        Dim tDetailPack(MyArrayLen - 1) As RptKeyReservationPacket
        If MyArrayLen > 0 Then
            For Each MyDrow In rTable.Rows
                frmRptScreen.CmdCancel.InitializeLifetimeService()
                ' Let a press on the Cancel button through
                Application.DoEvents()
                ' On cancel the loop stops early, and the slots past the last filled row stay
                ' Nothing.
                If frmRptScreen.CancelFlag Then Exit For

                tDetailPack(myrow) = New RptKeyReservationPacket
                ' Columns 0 to 10 come from Reservations.* in table order. KeyName, UserFName and
                ' UserLName follow as columns 11, 12 and 13.
                tDetailPack(myrow).ResvID = CInt(MyDrow.Item(0))
                tDetailPack(myrow).ResvKeyNo = CInt(MyDrow.Item(1))
                tDetailPack(myrow).ResvUserNo = CInt(MyDrow.Item(2))
                tDetailPack(myrow).ResvDateout = CDate(MyDrow.Item(3))
                ' The hour and minute columns are joined as "h:m" and parsed into a time. Columns
                ' 4 and 5 holding 9 and 30 give 9:30.
                tDetailPack(myrow).ResvTimeOut = CDate(MyDrow.Item(4) & ":" & MyDrow.Item(5))
                ' The return time uses columns 7 and 8. Columns 6, 9 and 10 are not read here.
                tDetailPack(myrow).ResvTimeIn = CDate(MyDrow.Item(7) & ":" & MyDrow.Item(8))
                tDetailPack(myrow).ResvKeyName = CStr(MyDrow.Item(11))
                tDetailPack(myrow).ResvUserFName = CStr(MyDrow.Item(12))
                tDetailPack(myrow).ResvUserLName = CStr(MyDrow.Item(13))
                myrow = myrow + 1
            Next
        End If
        ' Set report package ready for report viewer
        rptPackPtr.RptDetailPack = tDetailPack
        ' RecordCount is always the full row count from the query, even when the loop stopped
        ' early on cancel.
        rptPackPtr.RecordCount = MyArrayLen
    End Sub
    ''' <summary>
    ''' Builds the reservation query from rptPackPtr: an optional key filter, an optional user
    ''' filter, and an optional RDateOut range. Rows are ordered by key, date out and hour out.
    ''' </summary>
    Private Function GetReservationSQL()

        Dim SQLString As String
        Dim i As Integer
        Dim SqlStartDate As String
        Dim SqlEndDate As String
        Dim m_Day As String
        Dim m_Month As String
        Dim m_Year As String

        Dim WhereClaus As String = ""
        Dim KeyPara As String = ""
        Dim UserPara As String = ""

        ' Key string
        If rptPackPtr.RParaKeys(0) <> 0 Then
            For i = 0 To UBound(rptPackPtr.RParaKeys)
                ' Zero entries are skipped, so keys {5, 0, 9} give " (RKeyNo=5 OR RKeyNo=9)".
                If rptPackPtr.RParaKeys(i) <> 0 Then
                    If KeyPara = "" Then
                        KeyPara = " (RKeyNo=" & rptPackPtr.RParaKeys(i)
                    Else
                        KeyPara = KeyPara & " OR RKeyNo=" & rptPackPtr.RParaKeys(i)
                    End If
                End If
            Next
            If KeyPara <> "" Then KeyPara = KeyPara & ")"
        End If

        ' User string
        If rptPackPtr.RParaUsers(0) <> Nothing Then
            For i = 0 To UBound(rptPackPtr.RParaUsers)
                If rptPackPtr.RParaUsers(i) <> Nothing Then
                    If UserPara = "" Then
                        UserPara = " (RUserNo=" & rptPackPtr.RParaUsers(i)
                    Else
                        UserPara = UserPara & " OR RuserNo=" & rptPackPtr.RParaUsers(i)
                    End If
                End If
            Next
            If UserPara <> "" Then UserPara = UserPara & ")"
        End If
        'Combine Where Clause
        If KeyPara = "" And UserPara = "" Then
            WhereClaus = ""
        Else
            ' When only one filter is present, concatenation adds just that one, because the other
            ' is an empty string.
            If KeyPara = "" Or UserPara = "" Then
                WhereClaus = " WHERE " & KeyPara & UserPara
            Else
                WhereClaus = " WHERE " & KeyPara & " AND " & UserPara
            End If
        End If

        ' Date 
        Dim RngDate As String
        ' The date range is applied only when RStartDate differs from the default date. REndDate
        ' is then used as it stands.
        If rptPackPtr.RStartDate <> Nothing Then
            m_Day = CStr(DateAndTime.Day(rptPackPtr.RStartDate))
            m_Month = CStr(DateAndTime.Month(rptPackPtr.RStartDate))
            m_Year = CStr(DateAndTime.Year(rptPackPtr.RStartDate))
            SqlStartDate = m_Month + "/" + m_Day + "/" + m_Year
            m_Day = CStr(DateAndTime.Day(rptPackPtr.REndDate))
            m_Month = CStr(DateAndTime.Month(rptPackPtr.REndDate))
            m_Year = CStr(DateAndTime.Year(rptPackPtr.REndDate))
            SqlEndDate = m_Month + "/" + m_Day + "/" + m_Year
            ' The range opens with WHERE when there is no key or user filter, and with AND
            ' otherwise, so the clause always stays valid.
            If WhereClaus = "" Then
                If SQLServerFlag = False Then
                    RngDate = " WHERE RDateOut between #" + SqlStartDate + "# AND #" + SqlEndDate + "#"
                Else
                    ' BETWEEN includes both end dates. Dates are written month/day/year, matching
                    ' LoadKeyUserResvLvw.
                    RngDate = " WHERE RDateOut between '" + SqlStartDate + "' AND '" + SqlEndDate + "'"
                End If
            Else
                If SQLServerFlag = False Then
                    RngDate = " AND RDateOut between #" + SqlStartDate + "# AND #" + SqlEndDate + "#"
                Else
                    RngDate = " AND RDateOut between '" + SqlStartDate + "' AND '" + SqlEndDate + "'"
                End If
            End If
        Else
            RngDate = ""
        End If

        ' The selected columns fix the indexes read in LoadReservationDetails. Adding columns to
        ' Reservations would move KeyName and the user names to new positions.
        SQLString = "SELECT Reservations.*, Keys.KeyName, Users.UserFName, Users.UserLName "
        SQLString = SQLString & " FROM (Reservations INNER JOIN Keys ON Reservations.RKeyNo = Keys.KeyNo) "
        SQLString = SQLString & " INNER JOIN Users ON Reservations.RUserNo = Users.UserID"
        SQLString = SQLString & WhereClaus & RngDate
        SQLString = SQLString & " ORDER BY RKeyNo, RDateOut, RHrOut "

        Return SQLString
    End Function

#End Region

End Class
