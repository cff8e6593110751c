' Checks a reservation's weekday and times against a time-zone record, and keeps the reservation
' panel of frmMainDB in step with its pickers, combos and menu. The pickers and date controls copy
' their values into labels (LbROut, LbRIn, LbRStartDate, LbREndDate). CheckValidTZ later parses
' those labels with CDate, so the labels are the state that the event handlers and the validation
' share. CheckValidTZ runs CheckValidDOW first and then tests the time span against either a
' maximum length or a daily window. CkUserSelect swaps between the user-first and key-first combo
' pairs and resets the labels for a new entry.
Option Strict Off
Option Explicit On 

Partial Public Class frmMainDB
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Returns True when the reservation fits time zone iTZ and day mask iDOW. Every rejection
	''' first shows a localized message, and any runtime error, such as CDate on an empty label, is
	''' logged and gives False.
	''' </summary>
	Private Function CheckValidTZ(ByVal iTZ As Integer, ByVal iDOW As Integer, ByVal iUserID As String) As Boolean
		
		Dim iMsg As String
		Dim strEndRenamed As Date
		Dim iTZInMin As Integer
		Dim strBegin As Date
		Dim sNarr As String
		Dim iDurMin As Integer
		Dim stzStart As Date
		Dim stzEndRenamed As Date
		Dim iStartMin As Integer
		Dim iEndMin As Integer
		Dim tTZ As DB_TZ_Record
		Dim stztm As Date
		Dim iTS As System.TimeSpan
		
		Dim iTZDuration As Integer
		Dim bFlag As Boolean
		
		Dim stzZeroTm As Date
		
		On Error GoTo CheckValidTZ_Err
		
		' 127 is the sum of all seven day bits tested in CheckValidDOW (64+32+16+8+4+2+1), so the
		' weekday check runs only when some day is excluded. The date tested comes from
		' LbRStartDate.
		If (iDOW < 127) Then
			If CheckValidDOW(iDOW, CDate(Me.LbRStartDate.Text)) = False Then
				CheckValidTZ = False
				Exit Function
			End If
		End If
		
		' An iTZ of 0 or less skips every time check and falls through to the True at the end.
		If (iTZ > 0) Then
			tTZ = oDBMgrPtr.GetTimeZonePacket(iTZ)
			If tTZ Is Nothing Then
				iMsg = modPublic.gf_Get_GlobalString("3735")
				MsgBox(iMsg)
				CheckValidTZ = False
				Exit Function
			End If
			
			With tTZ
				' Reservation duration
				stztm = CDate(Me.LbROut.Text)
				stzStart = CDate(Me.LbRIn.Text)
				' Minutes from the out time to the in time, taking both as times of day. When in
				' is not after out, the span crosses midnight: with Out 22:00 and In 06:00, 1440 -
				' 1320 = 120, plus 360 gives 480. Equal times give a full 1440.
				If stzStart > stztm Then
					iTS = stzStart.Subtract(stztm)
					iDurMin = CInt(iTS.TotalMinutes)
				Else
					stzZeroTm = New Date
					iTS = stzZeroTm.Subtract(stztm)
					iDurMin = CInt(1440 + iTS.TotalMinutes)
					iTS = stzStart.Subtract(stzZeroTm)
					iDurMin = CInt(iTS.TotalMinutes + iDurMin)
				End If
				
				' In duration mode, mEndHr and mEndMin hold a maximum length rather than a clock
				' time, so 2 and 30 allow up to 150 minutes. A longer reservation is rejected; an
				' equal or shorter one is accepted.
				If .mTypeTimeDuration = True Then
					iTZDuration = .mEndHr * 60 + .mEndMin
					If iTZDuration < iDurMin Then
						iMsg = modPublic.gf_Get_GlobalString("3736")
						sNarr = modPublic.gf_Get_GlobalString("3737")
						MsgBox(iMsg & ": " & iTZDuration & " " & sNarr)
						CheckValidTZ = False
						Exit Function
					Else
						CheckValidTZ = True
						Exit Function
					End If
				Else
					' In window mode, the record's start and end become times of day to compare
					' with the out and in times. mTZDTotalMin is an optional cap on the
					' reservation length, where 0 or less means no cap.
					strBegin = CDate(CStr(.mStartHr) & ":" & CStr(.mStartMin))
					strEndRenamed = CDate(CStr(.mEndHr) & ":" & CStr(.mEndMin))
					
					iTZInMin = .mTZDTotalMin
					
					bFlag = False
					' bFlag marks a window that wraps past midnight, such as 22:00-06:00. Equal
					' start and end also count as wrapping.
					If strBegin >= strEndRenamed Then
						bFlag = True
					End If
					
					' Plain window: the reservation may not cross midnight, and both out and in
					' must lie strictly inside begin-end, so a time exactly on a boundary is
					' rejected.
					If bFlag = False Then
						If stztm > stzStart Then
							iMsg = modPublic.gf_Get_GlobalString("3739")
							MsgBox(iMsg & " >" & strBegin & "-" & strEndRenamed)
							CheckValidTZ = False
							Exit Function
						ElseIf (stztm > strBegin) And (stztm < strEndRenamed) Then
							If (stzStart > strBegin) And (stzStart < strEndRenamed) Then
								If iTZInMin > 0 And iTZInMin < iDurMin Then
									iMsg = modPublic.gf_Get_GlobalString("3738")
									sNarr = modPublic.gf_Get_GlobalString("3737")
									MsgBox(iMsg & ": " & iTZInMin & sNarr)
									CheckValidTZ = False
									Exit Function
								Else
									CheckValidTZ = True
									Exit Function
								End If
							Else
								iMsg = modPublic.gf_Get_GlobalString("3739")
								MsgBox(iMsg & " >" & strBegin & "-" & strEndRenamed)
								CheckValidTZ = False
								Exit Function
							End If
						Else
							iMsg = modPublic.gf_Get_GlobalString("3739")
							
							MsgBox(iMsg & " >" & strBegin & "-" & strEndRenamed)
							CheckValidTZ = False
							Exit Function
						End If
					Else
						' Wrapping window with an overnight reservation: out must be after begin
						' and in before end, so a 22:00-06:00 window accepts 23:00 to 05:00.
						If stztm > stzStart Then
							If (stztm > strBegin) And (stzStart < strEndRenamed) Then
								If iTZInMin > 0 And iTZInMin < iDurMin Then
									iMsg = modPublic.gf_Get_GlobalString("3738")
									sNarr = modPublic.gf_Get_GlobalString("3737")
									MsgBox(iMsg & ": " & iTZInMin & sNarr)
									CheckValidTZ = False
									Exit Function
								Else
									CheckValidTZ = True
									Exit Function
								End If
							Else
								iMsg = modPublic.gf_Get_GlobalString("3739")
								MsgBox(iMsg & " >" & strBegin & "-" & strEndRenamed)
								CheckValidTZ = False
								Exit Function
							End If
						ElseIf stzStart < strEndRenamed Then 
							If iTZInMin > 0 And iTZInMin < iDurMin Then
								iMsg = modPublic.gf_Get_GlobalString("3738")
								sNarr = modPublic.gf_Get_GlobalString("3737")
								MsgBox(iMsg & ": " & iTZInMin & sNarr)
								CheckValidTZ = False
								Exit Function
							Else
								CheckValidTZ = True
								Exit Function
							End If
						ElseIf stztm > strBegin Then 
							If iTZInMin > 0 And iTZInMin < iDurMin Then
								iMsg = modPublic.gf_Get_GlobalString("3738")
								sNarr = modPublic.gf_Get_GlobalString("3737")
								MsgBox(iMsg & ": " & iTZInMin & sNarr)
								CheckValidTZ = False
								Exit Function
							Else
								CheckValidTZ = True
								Exit Function
							End If
						Else
							iMsg = modPublic.gf_Get_GlobalString("3739")
							MsgBox(iMsg & " >" & strBegin & "-" & strEndRenamed)
							CheckValidTZ = False
							Exit Function
						End If
					End If
				End If
			End With
		End If
		CheckValidTZ = True
		
CheckValidTZ_Exit: 
		Exit Function
		
' Logs with tag MainRes11 and rejects; CDate failures on the labels end up here.
CheckValidTZ_Err: 
		Call oLogger.AddLogEntry("MainRes11: " & CStr(Err.Number) & ">" & Err.Description)
		CheckValidTZ = False
		GoTo CheckValidTZ_Exit
	End Function
	
	''' <summary>
	''' Returns True when iDate's weekday has its bit set in iDOW, from bit 64 for Sunday down to
	''' bit 1 for Saturday. Both parameters are late-bound Objects, so iDate must expose DayOfWeek.
	''' </summary>
	Private Function CheckValidDOW(ByVal iDOW As Object, ByVal iDate As Object) As Boolean
		
		Dim iMsg As String
		Dim strDow As String
		Dim iWD As Integer
		
		On Error GoTo ErrorHandler
		
		' strDow holds one slot per day, and each set bit writes its localized day character
		' before its weekday is tested. On failure every bit has therefore been processed, and the
		' message shows the full allowed mask; for iDOW 65, only slots 1 and 7 are filled.
		strDow = "-------"
		
		iWD = iDate.DayOfWeek
		
		If CBool(iDOW And 64) = True Then
			Mid(strDow, 1, 1) = modPublic.gf_Get_GlobalString("1040")
			If iWD = DayOfWeek.Sunday Then
				CheckValidDOW = True
				Exit Function
			End If
		End If
		
		If CBool(iDOW And 32) = True Then
			Mid(strDow, 2, 1) = modPublic.gf_Get_GlobalString("1041")
			If iWD = DayOfWeek.Monday Then
				CheckValidDOW = True
				Exit Function
			End If
		End If
		
		If CBool(iDOW And 16) = True Then
			Mid(strDow, 3, 1) = modPublic.gf_Get_GlobalString("1042")
			If iWD = DayOfWeek.Tuesday Then
				CheckValidDOW = True
				Exit Function
			End If
		End If
		
		If CBool(iDOW And 8) = True Then
			Mid(strDow, 4, 1) = modPublic.gf_Get_GlobalString("1043")
			If iWD = DayOfWeek.Wednesday Then
				CheckValidDOW = True
				Exit Function
			End If
		End If
		
		If CBool(iDOW And 4) = True Then
			Mid(strDow, 5, 1) = modPublic.gf_Get_GlobalString("1044")
			If iWD = DayOfWeek.Thursday Then
				CheckValidDOW = True
				Exit Function
			End If
		End If
		
		If CBool(iDOW And 2) = True Then
			Mid(strDow, 6, 1) = modPublic.gf_Get_GlobalString("1045")
			If iWD = DayOfWeek.Friday Then
				CheckValidDOW = True
				Exit Function
			End If
		End If
		
		If CBool(iDOW And 1) = True Then
			Mid(strDow, 7, 1) = modPublic.gf_Get_GlobalString("1046")
			If iWD = DayOfWeek.Saturday Then
				CheckValidDOW = True
				Exit Function
			End If
		End If
		
		iMsg = modPublic.gf_Get_GlobalString("3740")
		MsgBox(iMsg & ":>" & strDow)
		CheckValidDOW = False
		Exit Function
		
' Logs with tag MainRes12 and returns False.
ErrorHandler: 
		Call oLogger.AddLogEntry("MainRes12: " & CStr(Err.Number) & ">" & Err.Description)
		CheckValidDOW = False
	End Function
	
	''' <summary>
	''' The out time is copied into LbROut, which CheckValidTZ parses.
	''' </summary>
	Private Sub TimeOutPicker_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TimeOutPicker.ValueChanged
		
		Me.LbROut.Text = TimeOutPicker.Text
	End Sub
	
	''' <summary>
	''' The in time is copied into LbRIn, which CheckValidTZ parses.
	''' </summary>
	Private Sub TimeInPicker_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TimeInPicker.ValueChanged
		
		Me.LbRIn.Text = TimeInPicker.Text
	End Sub
	
	
	Private Sub CkRSelect_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CkRSelect.Click
		CkUserSelect()
	End Sub
	
	''' <summary>
	''' Shows the user-first group when CkRSelect is checked and the key-first group otherwise. It
	''' then carries the chosen user and key IDs across to the other pair of combos and clears the
	''' reservation fields. Each ID is the Val of the first four characters of its combo's text.
	''' </summary>
	Private Sub CkUserSelect()
		Dim iIndex, iKey, iUser As Integer
		
		Try
			If Me.CkRSelect.CheckState = CheckState.Checked Then
				UserSelectFlag = True
				Me.GrpBoxRKey.Visible = False
				Me.grpBoxRUser.Visible = True
				iUser = Val(Strings.Left(CombRUser.Text, 4))
				iKey = Val(Strings.Left(CombRKey.Text, 4))
			Else
				UserSelectFlag = False
				Me.GrpBoxRKey.Visible = True
				Me.grpBoxRUser.Visible = False
				iUser = Val(Strings.Left(CombRUser1.Text, 4))
				iKey = Val(Strings.Left(CombRKey1.Text, 4))
			End If
			
			' Both IDs must be positive. Each loop steps SelectedIndex through the target combo
			' until its ID matches, and stays on the last item if none does.
			If iUser > 0 And iKey > 0 Then
				If UserSelectFlag = True Then
					If iUser <> Val(Strings.Left(CombRUser1.Text, 4)) Then
						For iIndex = 0 To CombRUser1.Items.Count - 1
							Me.CombRUser1.SelectedIndex = iIndex
							If iUser = Val(Strings.Left(CombRUser1.Text, 4)) Then
								Exit For
							End If
						Next 
					End If
					
					If iKey <> Val(Strings.Left(CombRKey1.Text, 4)) Then
						For iIndex = 0 To CombRKey1.Items.Count - 1
							Me.CombRKey1.SelectedIndex = iIndex
							If iKey = Val(Strings.Left(CombRKey1.Text, 4)) Then
								Exit For
							End If
						Next 
					End If
				Else
					If iKey <> Val(Strings.Left(CombRKey.Text, 4)) Then
						For iIndex = 0 To CombRKey.Items.Count - 1
							Me.CombRKey.SelectedIndex = iIndex
							If iKey = Val(Strings.Left(CombRKey.Text, 4)) Then
								Exit For
							End If
						Next 
					End If
					If iUser <> Val(Strings.Left(CombRUser.Text, 4)) Then
						For iIndex = 0 To Me.CombRUser.Items.Count - 1
							Me.CombRUser.SelectedIndex = iIndex
							If iUser = Val(Strings.Left(CombRUser.Text, 4)) Then
								Exit For
							End If
						Next 
					End If
				End If
			End If
			Me.LbRKey.Text = ""
			Me.lbRUser.Text = ""
			Me.LbRStartDate.Text = ""
			Me.LbREndDate.Text = ""
			Me.lbRResv.Text = ""
			Me.LbROut.Text = ""
			Me.LbRIn.Text = ""
			' Setting the picker text may raise ValueChanged, whose handlers copy the picker text
			' back into LbROut and LbRIn.
			TimeOutPicker.Text = "00:00"
			TimeInPicker.Text = "00:00"
			Me.LbGrpFlag.Text = ""
			Me.ButRSave.Text = modPublic.gf_Get_GlobalString("1197")
			
		Catch excep As Exception
			Call oLogger.AddLogEntry("MainRes13: " & CStr(Err.Number) & ">" & Err.Description)
		End Try
	End Sub

    Private Sub dtReservStart_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles dtReservStart.ValueChanged
        ' ChangeFlag gates both date handlers. A start date before today is ignored, and
        ' LbRStartDate keeps its previous value.
        If ChangeFlag = True Then
            If CDate(dtReservStart.Text) >= Today Then
                Me.LbRStartDate.Text = dtReservStart.Value.ToShortDateString
            End If
        End If
    End Sub

    Private Sub dtReservEnd_valueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles dtReservEnd.ValueChanged
        If ChangeFlag = True Then
            ' A non-empty start label is required because LbREndDate_TextChanged parses it with
            ' CDate.
            If Me.LbRStartDate.Text > "" Then
                Me.LbREndDate.Text = dtReservEnd.Value.ToShortDateString
            Else
                MsgBox("select the start date first.")
            End If
        End If
    End Sub

    Private Sub LbREndDate_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles LbREndDate.TextChanged
        Dim bValid As Boolean
        Dim dtmReservStrt, dtmReservEnd As DateTime

        ' The end date must be on or after the start and less than 11 days later, or the label is
        ' cleared. A start on the 1st keeps an end on the 11th (1st + 11 = 12th) but clears the
        ' 12th. Clearing raises TextChanged again, and this empty check stops it there.
        If Me.LbREndDate.Text > "" Then
            dtmReservStrt = CDate(Me.LbRStartDate.Text)
            dtmReservEnd = CDate(Me.LbREndDate.Text)
            bValid = True

            If dtmReservStrt <= dtmReservEnd Then
                If dtmReservStrt.AddDays(11) > dtmReservEnd Then
                Else
                    Me.LbREndDate.Text = ""
                    bValid = False
                End If
            Else
                Me.LbREndDate.Text = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' Puts a new CFP_Mgr in the shared oFP_Mgr field. The database connection and the restore run,
    ''' in that order, only if m_Init_FPMgr returns True.
    ''' </summary>
    Private Sub MenuBioRestore_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuBioRestore.Click
        oFP_Mgr = New CFP_Mgr
        If oFP_Mgr.m_Init_FPMgr() Then
            oFP_Mgr.mInitBioDBConnection(oDBMgrPtr)
            System.Diagnostics.Debug.Write("OK")
            oFP_Mgr.PCBioDB_Restore()
        End If

    End Sub
End Class
