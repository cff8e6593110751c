' Saves, clears and deletes reservations on the main form's reservation tab. The save handler
' first calls ValidationBeforeSave. That function checks that the key, user, date and time labels
' are filled and consistent, that the key's per-user restrictions allow the booking, and that the
' booking does not overlap the key's existing reservations, allowing a 30-minute buffer after
' return. Only then is a DB_Resv_Record built from the same labels and passed to oDBMgrPtr, with
' an edit flag chosen by looking up active reservations. Save and delete reload the screen through
' LoadReservationScreen when they succeed, while New and Cancel only reset fields. Exceptions are
' written to oLogger under MainRes codes.
Imports System.Runtime.InteropServices.Marshal
Imports System.Data.OleDb
Partial Public Class frmMainDB
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "
#End Region

    ''' <summary>
    ''' Resets every reservation field, including the group selection controls that ButRNew_Click
    ''' leaves alone. It also shows the key group box again and hides the user one. ChangeFlag stays
    ''' False for the whole reset, so any handler that checks it sees False while these controls
    ''' change.
    ''' </summary>
    Private Sub ButRCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButRCancel.Click
        ChangeFlag = False
        LbRKey.Text = ""
        lbRUser.Text = ""
        LbRStartDate.Text = ""
        LbREndDate.Text = ""
        ' Both date pickers go back to today and both time pickers to midnight, so the form starts
        ' from a known state.
        dtReservStart.Text = Today()
        dtReservEnd.Text = Today()
        lbRResv.Text = ""
        LbROut.Text = ""
        LbRIn.Text = ""
        CombRKey.SelectedIndex = -1
        CombRUser.SelectedIndex = -1
        TimeOutPicker.Text = "00:00"
        TimeInPicker.Text = "00:00"
        CombRKey1.SelectedIndex = -1
        CombRUser1.SelectedIndex = -1
        CkRSelect.CheckState = 0
        GrpBoxRKey.Visible = True
        grpBoxRUser.Visible = False
        LbGrpFlag.Text = ""
        ButRSave.Text = gf_Get_GlobalString("1197") ' "New Reservation"

        ' ChangeFlag is restored only after the last control is set.
        ChangeFlag = True

    End Sub

    ''' <summary>
    ''' Builds the record from the labels rather than from the pickers, so whatever the screen last
    ''' copied into those labels is what gets saved.
    ''' </summary>
    Private Sub ButRSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButRSave.Click
        Try
            Dim iGroupFlag As Boolean = False
            Dim ResvRecord As DB_Resv_Record
            ' iGroupFlag is always False here. When validation fails or the user declines the
            ' change prompt, nothing is written.
            Dim mFlag As Boolean = ValidationBeforeSave(iGroupFlag)
            If mFlag = True Then
                ResvRecord = New DB_Resv_Record
                With ResvRecord
                    ' Val of an empty label gives 0, which marks a reservation that has no number
                    ' yet.
                    .mReservationNo = Val(lbRResv.Text)
                    .mResvKeyNo = CStr(LbRKey.Text)
                    .mResvUserNo = CInt(lbRUser.Text)
                    .mResvDateOut = LbRStartDate.Text
                    .mResvDateIn = LbREndDate.Text
                    ' Hours and minutes are split out of the picker text. For example, 09:45
                    ' stores 9 and 45.
                    .mResvHrOut = Hour(TimeOutPicker.Text)
                    .mResvMinOut = Minute(TimeOutPicker.Text)
                    .mResvHrIn = Hour(TimeInPicker.Text)
                    .mResvMinIn = Minute(TimeInPicker.Text)
                End With

                Dim mEditFlag As Boolean
                ' A zero number sets the edit flag directly. Otherwise the flag depends on whether
                ' an Active reservation with that number still exists.
                If ResvRecord.mReservationNo = 0 Then
                    mEditFlag = True
                Else
                    Dim mSql As String
                    Dim mResult As String

                    mSql = "SELECT * FROM Reservations WHERE ReservationNo=" & ResvRecord.mReservationNo
                    mSql = mSql & " AND RStatus=" & CInt(gDBReservationRecordStatus.Active)

                    ' ExcuteScalar is treated as returning an empty string when no row matches.
                    ' Any non-empty result counts as an existing record.
                    mResult = oDBMgrPtr.ExcuteScalar(mSql)
                    If mResult <> "" Then ' the ID already exist
                        mEditFlag = True
                    Else
                        mEditFlag = False
                    End If
                End If

                ' The same record goes to UpdateReservation in both cases; only mEditFlag differs.
                mFlag = oDBMgrPtr.UpdateReservation(ResvRecord, mEditFlag)
                If mFlag = True Then
                    Dim mString As String = gf_Get_GlobalString("3724") 'saved
                    MessageBox.Show(mString)
                    LoadReservationScreen()
                End If
            End If

        Catch ex As Exception
            ' Failures are only logged, so the user sees no message when saving throws.
            oLogger.AddLogEntry("MainRes08: " & CStr(Err.Number) & ">" & Err.Description)
        End Try
    End Sub


    ''' <summary>
    ''' Does the same reset as Cancel but keeps the group combos, the select check box and the group
    ''' box visibility as they are.
    ''' </summary>
    Private Sub ButRNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButRNew.Click
        ChangeFlag = False
        LbRKey.Text = ""
        lbRUser.Text = ""
        LbRStartDate.Text = ""
        LbREndDate.Text = ""
        dtReservStart.Text = Today()
        dtReservEnd.Text = Today()
        LbROut.Text = ""
        LbRIn.Text = ""
        lbRResv.Text = ""
        CombRKey.SelectedIndex = -1
        CombRUser.SelectedIndex = -1
        TimeOutPicker.Text = "00:00"
        TimeInPicker.Text = "00:00"
        LbGrpFlag.Text = ""
        ButRSave.Text = gf_Get_GlobalString("1197") ' "New Reservation"
        ChangeFlag = True
    End Sub
    ''' <summary>
    ''' Deletes the reservation whose number is shown in lbRResv, after a Yes/No confirmation that
    ''' includes the number.
    ''' </summary>
    Private Sub ButRDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButRDel.Click
        Try

            Dim res As Integer
            Dim Mstring As String
            Dim mResvNo As Long
            ' Val turns an empty or non-numeric label into 0, so the prompt below only appears for
            ' a positive number.
            mResvNo = Val(lbRResv.Text)
            If mResvNo > 0 Then ''delete

                Mstring = gf_Get_GlobalString("3725") 'Do you want to delete Reservation ?
                res = MsgBox(Mstring & "->" & mResvNo, MsgBoxStyle.YesNo)
                If res = MsgBoxResult.Yes Then
                    ' The screen is reloaded only when DeleteResv reports success. Otherwise the
                    ' form keeps its current values.
                    If oDBMgrPtr.DeleteResv(mResvNo) Then
                        LoadReservationScreen()
                    End If
                End If
            Else
                Mstring = gf_Get_GlobalString("3726") 'Sorry, no Reservation Number on this screen
                MsgBox(Mstring, MsgBoxStyle.OkOnly)
            End If
        Catch ex As Exception
            oLogger.AddLogEntry("MainRes09: " & CStr(Err.Number) & ">" & Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the checks in a fixed order and stops at the first failure, showing one message. It
    ''' returns True only when the final assignment is reached. Declining the change prompt leaves
    ''' through Exit Function without setting the result, so False is returned. An exception is
    ''' logged and also yields False.
    ''' </summary>
    Private Function ValidationBeforeSave(ByVal iGroupFlag As Boolean) As Boolean
        Try

            ' A filled reservation number means an existing booking is being changed, so the user
            ' is asked before anything else is checked.
            If lbRResv.Text <> "" Then
                Dim mString As String = gf_Get_GlobalString("3727") 'Do you want to change Reservation
                Dim res As MsgBoxResult = MsgBox(mString & "->" & lbRResv.Text, MsgBoxStyle.YesNo)
                If res = MsgBoxResult.No Then
                    Exit Function
                End If
            End If
            If LbRKey.Text = "" Then
                Dim mString As String = gf_Get_GlobalString("3728") 'Key information is missing
                MsgBox(mString)
                Return False
            End If
            If lbRUser.Text = "" Then
                Dim mString As String = gf_Get_GlobalString("3729") 'User information is missing
                MsgBox(mString)
                Return False
            End If
            ' The end date check below reuses the start date's message string.
            If LbRStartDate.Text = "" Then
                Dim mString As String = gf_Get_GlobalString("3730") 'Date (start) information is missing
                MsgBox(mString)
                Return False
            End If
            If LbREndDate.Text = "" Then
                Dim mString As String = gf_Get_GlobalString("3730") 'Date (end) information is missing
                MsgBox(mString)
                Return False

            End If
            ' Start after end is rejected before any time checks run. Equal dates pass here and
            ' are handled by the same-day rule further down.
            If CDate(LbRStartDate.Text) > CDate(LbREndDate.Text) Then
                Dim mString As String = gf_Get_GlobalString("3733") 'Date information is wrong
                MsgBox(mString)
                Return False

            End If
            If LbROut.Text = "" Then
                Dim mString As String = gf_Get_GlobalString("3731") 'Out Time information is missing
                MsgBox(mString)
                Return False

            End If
            If LbRIn.Text = "" Then
                Dim mString As String = gf_Get_GlobalString("3732") 'In Time information is missing
                MsgBox(mString)
                Return False

            End If

            Dim mTimeOut, mTimeIn As Date

            mTimeOut = LbROut.Text
            mTimeIn = LbRIn.Text
            ' For a booking that starts today, the out time must be later than the current clock
            ' time. At 14:30, an out time of 14:30 or earlier is rejected.
            If LbRStartDate.Text = Today() Then
                If mTimeOut <= CDate(Now.ToShortTimeString) Then
                    Dim mString As String = gf_Get_GlobalString("3733") 'Date or time information is wrong
                    MsgBox(mString)
                    Return False
                End If
            End If

            ' On a single day, the key must go out before it comes back. 10:00 out and 10:00 in is
            ' rejected.
            If LbRStartDate.Text = LbREndDate.Text Then

                If mTimeOut >= mTimeIn Then
                    MsgBox("Invalid time selection.")
                    Return False
                End If
            End If

            Dim mStartDate, mEndDate As Date
            mStartDate = LbRStartDate.Text
            mEndDate = LbREndDate.Text
            ' Only an end exactly ten days after the start is checked here. Day 1 to day 11 with
            ' out 09:00 and in 17:00 is rejected, while out 17:00 and in 09:00 passes.
            If mStartDate.AddDays(10) = mEndDate Then
                If mTimeOut < mTimeIn Then
                    MsgBox("Max reservation days is 10 days")
                    Return False
                End If
            End If


            ''check if there is key restriction(Key HOliday, Day of Week)
            Dim i, j, k As Integer
            Dim KeyReservPack As DB_Key_Record

            ' The key record comes from the selected combo item when the screen is in key mode.
            ' Otherwise it is looked up in KeyResvCollection by the key number in LbRKey.
            If UserSelectFlag = False Then
                KeyReservPack = CombRKey.Items(CombRKey.SelectedIndex)
            Else
                KeyReservPack = GetKeyReservationPack(LbRKey.Text)
            End If

            With KeyReservPack 'check the restriction in key record 
                For i = 1 To .ReservUserRecords.Count
                    ' User numbers are compared as four-digit text. A restriction for user 42
                    ' matches only when the label reads 0042.
                    If lbRUser.Text = Format(.ReservUserRecords(i).mRestUID, "0000") Then
                        'only apply the restiction if th user is enabled.
                        If .ReservUserRecords(i).mEnabledFlag Then
                            Dim mHoliday_TZ As Integer
                            Dim mDOW As Integer
                            Dim mValidFlag As Boolean
                            mHoliday_TZ = CInt(.ReservUserRecords(i).mHoliday_TZ)
                            mDOW = CInt(.ReservUserRecords(i).mDOW)

                            ' A one-day booking is tested against the time zone and day-of-week
                            ' rules. A multi-day booking is refused outright if any time zone is
                            ' set, and otherwise only its days of the week are checked.
                            If mStartDate = mEndDate Then ''one day. check restriction to time zone(
                                mValidFlag = CheckValidTZ(mHoliday_TZ, mDOW, lbRUser.Text)
                            Else
                                If mHoliday_TZ > 0 Then
                                    MsgBox("There is a time zone restriction in the key. Invalid selection.")
                                    Return False
                                End If
                                mValidFlag = CheckMultiDaysRestriction(mDOW)
                            End If
                            If mValidFlag = False Then
                                Return False
                            End If
                        End If
                    End If
                Next

            End With
            With KeyReservPack
                ' The overlap scan runs only when the key record actually belongs to the key on
                ' screen.
                If .mKeyNo = CDbl(LbRKey.Text) Then
                    If .ReservationRecords.Count > 0 Then ' there is a reservation in key record already 
                        ' The new booking's return time plus the 30-minute buffer.
                        mTimeIn = mTimeIn.AddMinutes(30)
                        For j = 1 To .ReservationRecords.Count

                            Dim ResvRecord As DB_Resv_Record = .ReservationRecords(j)
                            ' Skips the reservation being edited so it cannot conflict with
                            ' itself.
                            If ResvRecord.mReservationNo = Val(lbRResv.Text) Then
                                Continue For
                            End If

                            '[DBVer1.1]Change the logic to check to make sure it's not OverLap. 12/07/2008
                            ' -check one day boundary
                            ' -check multiple days boundary
                            '1-day, both on the same date
                            If ResvRecord.mResvDateOut = ResvRecord.mResvDateIn And LbRStartDate.Text = LbREndDate.Text And _
                               ResvRecord.mResvDateOut = CDate(LbRStartDate.Text) Then
                                'Apply minutes buffer time after return
                                Dim CheckOut As Date
                                Dim CheckIn As Date
                                Dim temp As Boolean
                                'Apply minutes buffer time before return
                                CheckOut = CDate(ResvRecord.mResvHrIn & ":" & ResvRecord.mResvMinIn)
                                CheckIn = CDate(ResvRecord.mResvHrOut & ":" & ResvRecord.mResvMinOut)
                                ' temp is True when the existing booking's out time is not earlier
                                ' than its in time.
                                If CheckIn >= CheckOut Then
                                    temp = True
                                Else
                                    temp = False
                                End If

                                ' The existing return time gets the same 30-minute buffer as the
                                ' new one.
                                CheckOut = CheckOut.AddMinutes(30)

                                ' This branch is taken when the existing out time is earlier than
                                ' its in time. Against an existing 08:00–12:00 booking, a new
                                ' 12:15–14:00 is rejected, 12:45–14:00 passes, and 06:00–07:15
                                ' passes because 07:45 is before 08:00.
                                If temp = False Then 'over night
                                    If mTimeIn < CheckIn Then
                                        Continue For
                                    End If

                                    If mTimeOut > CheckOut Then
                                        Continue For
                                    End If
                                    Dim mString As String = gf_Get_GlobalString("3734") 'Key is reserved
                                    MsgBox(mString)
                                    Return False

                                Else
                                    ' When the existing out time is not earlier than its in time,
                                    ' the new booking passes only if both its buffered return time
                                    ' and its out time fall between the existing return time plus
                                    ' 30 minutes and the existing out time. With an existing out
                                    ' 20:00 and in 06:00, a new 08:00–12:00 passes, but
                                    ' 19:00–20:00 fails because 20:30 is past 20:00.
                                    If mTimeIn >= CheckOut And mTimeIn <= CheckIn Then
                                        If mTimeOut >= CheckOut And mTimeOut <= CheckIn Then
                                            Continue For
                                        End If
                                        Dim mString As String = gf_Get_GlobalString("3734") 'Key is reserved
                                        MsgBox(mString)
                                        Return False
                                    Else
                                        Dim mString As String = gf_Get_GlobalString("3734") 'Key is reserved
                                        MsgBox(mString)
                                        Return False
                                    End If
                                End If


                            Else  ' multi days

                                ' A one-day new booking is compared day by day with an existing
                                ' multi-day booking. Existing one-day bookings on other dates
                                ' reach this branch and are never flagged.
                                If LbRStartDate.Text = LbREndDate.Text Then ''1 out 1 in 
                                    ''reserv DateOut <> reserv DateIn -->  -> <- 
                                    If ResvRecord.mResvDateOut <> ResvRecord.mResvDateIn Then
                                        Dim mSpan As System.TimeSpan
                                        mSpan = ResvRecord.mResvDateIn.Subtract(ResvRecord.mResvDateOut)
                                        Dim mDays As Integer = mSpan.Days  'reserv DateIn - reserv DateOut 

                                        Dim Chkdate As Date
                                        ' Walks from the existing out date up to, but not
                                        ' including, its return date. For existing day 3 to day 5,
                                        ' only days 3 and 4 are checked, so a new booking on day 5
                                        ' is not caught here.
                                        For k = 0 To mDays - 1
                                            If k = 0 Then
                                                Chkdate = ResvRecord.mResvDateOut
                                            Else
                                                Chkdate = Chkdate.AddDays(1)
                                            End If
                                            If CDate(LbRStartDate.Text) = Chkdate Then '' error!! reserv out <<ChkDate >>reserv in
                                                Dim mString As String = gf_Get_GlobalString("3734") 'Key is reserved
                                                MsgBox(mString)
                                                Return False
                                            End If
                                        Next
                                    End If
                                Else
                                    Dim StartDate As Date
                                    Dim EndDate As Date
                                    Dim Chkdate As Date
                                    StartDate = CDate(LbRStartDate.Text)
                                    EndDate = CDate(LbREndDate.Text)

                                    Dim mSpan As System.TimeSpan
                                    ' The new range is also walked excluding its end date. Day 1
                                    ' to day 4 checks days 1, 2 and 3.
                                    mSpan = EndDate.Subtract(StartDate)
                                    Dim mDays As Integer = mSpan.Days
                                    ''reserv DateOut = reserv DateIn -->  |     | <-> |     |_ <-> _|
                                    If ResvRecord.mResvDateOut = ResvRecord.mResvDateIn Then
                                        ' An existing one-day booking conflicts when its date
                                        ' falls on any of those new days.
                                        For k = 0 To mDays - 1
                                            If k = 0 Then
                                                Chkdate = StartDate
                                            Else
                                                Chkdate = Chkdate.AddDays(1)
                                            End If
                                            If ResvRecord.mResvDateOut = Chkdate Then '' error!! reserv out <<ChkDate >>reserv in
                                                Dim mString As String = gf_Get_GlobalString("3734") 'Key is reserved
                                                MsgBox(mString)
                                                Return False
                                            End If
                                        Next
                                    Else '' |     |  <-> |     |_<->_|   or 
                                        '->|_<->_|         |   <->| |
                                        Dim mSpan1 As System.TimeSpan
                                        Dim mDays1 As Integer
                                        mSpan1 = ResvRecord.mResvDateIn.Subtract(ResvRecord.mResvDateOut)
                                        mDays1 = mSpan1.Days

                                        ' Compares every new day with every existing day, both
                                        ' ranges excluding their end dates. New day 1 to day 4
                                        ' against existing day 3 to day 5 meets on day 3 and is
                                        ' rejected. Against existing day 4 to day 6 it passes.
                                        For k = 0 To mDays - 1
                                            If k = 0 Then
                                                Chkdate = StartDate
                                            Else
                                                Chkdate = Chkdate.AddDays(1)
                                            End If
                                            ''mResvDateIn - mResvDateOut
                                            ''(-,+,+) CHK(+,-,-) CHK(+,+,-)CHK 
                                            For m As Integer = 0 To mDays1 - 1
                                                Dim ChkDate2 As Date
                                                If m = 0 Then
                                                    ChkDate2 = ResvRecord.mResvDateOut
                                                Else
                                                    ChkDate2 = ChkDate2.AddDays(1)
                                                End If
                                                If ChkDate2 = Chkdate Then '' error!! reserv out <<ChkDate >>reserv in
                                                    Dim mString As String = gf_Get_GlobalString("3734") 'Key is reserved
                                                    MsgBox(mString)
                                                    Return False
                                                End If
                                            Next
                                        Next
                                    End If
                                End If


                            End If

                        Next

                    End If
                End If
            End With

            ' Reached only when every check above passed.
            ValidationBeforeSave = True

        Catch ex As Exception
            oLogger.AddLogEntry("MainRes10: " & CStr(Err.Number) & ">" & Err.Description)
            ValidationBeforeSave = False
        End Try
    End Function

    ''' <summary>
    ''' Does a linear search of the 1-based KeyResvCollection, comparing key numbers as numbers, and
    ''' returns the first match. If nothing matches, the loop ends without a Return, so the caller
    ''' gets the type's default value.
    ''' </summary>
    Private Function GetKeyReservationPack(ByVal iKeyNo As String) As DB_Key_Record
        Dim mKeyRecord As New DB_Key_Record
        Dim i As Integer
        For i = 1 To KeyResvCollection.Count
            mKeyRecord = KeyResvCollection(i)
            If mKeyRecord.mKeyNo = CDbl(iKeyNo) Then
                Return mKeyRecord
            End If
        Next
    End Function
    ''' <summary>
    ''' Values of 127 or more skip the check and return True. Smaller values have each day of the
    ''' range tested with CheckValidDOW, and the first day it refuses makes the result False.
    ''' </summary>
    Private Function CheckMultiDaysRestriction(ByVal iDOW As Integer) As Boolean
        Dim mDays As Integer
        Dim StartDate, EndDate, ChkDate As Date
        Dim ChkDow As Object
        If iDOW < 127 Then ''weekend not allowed
            StartDate = CDate(LbRStartDate.Text)
            EndDate = CDate(LbREndDate.Text)

            Dim mSpan As System.TimeSpan
            mSpan = EndDate.Subtract(StartDate)
            mDays = mSpan.Days

            ' The end date is excluded. A range of day 1 to day 3 checks days 1 and 2, and equal
            ' start and end dates check no day at all.
            For i As Integer = 0 To mDays - 1
                If i = 0 Then
                    ChkDate = StartDate
                Else
                    ChkDate = ChkDate.AddDays(1)
                End If
                ' ChkDow is reloaded from iDOW before every call, so each day is tested against
                ' the original value.
                ChkDow = iDOW
                If CheckValidDOW(ChkDow, ChkDate) = False Then
                    Return (False)
                End If
            Next
        End If
        Return True
    End Function

End Class
