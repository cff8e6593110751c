' Decodes messages reported by a unit into the shared mKWOptions record and mCRType, shows them on
' the setup form, and sends the operator's edits back through events. LatchSN, TimeDateInfo,
' SetupInfo and SetupInfo_CR_Type fill the record, and TimeDateInfo also sets the format radios
' directly. DisplayGUI_Data then copies the record onto the controls, so it has to run after the
' handlers whose fields it reads. The click handlers read the controls back into KWOptions or into
' event arguments and raise UpdateSettings, UpdateTimeDate, UpdateCardReader or
' UpdateSlaveSettings. The slave list holds ComboObj entries whose box number and switch state
' drive the door-sensor controls, and the form refuses to close unless mParentShutdownRequest is
' set.
Option Strict Off
Option Explicit On
Imports System.ComponentModel
Partial Public Class frmSetup
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' One slave box entry in SlaveSettings_LB; the list box shows an item through its ToString, so
    ''' mMsgData is the visible text while the other two fields carry the data read back on
    ''' selection.
    ''' </summary>
    Private Class ComboObj

        ''' <summary>
        ''' Box number counted from 1, copied into BoxIDTXT when the entry is selected and sent back
        ''' as the box ID by UpdateDoorSensorCmd_Click.
        ''' </summary>
        Public mVbox As Integer
        Public mSwitchState As Boolean

        Public mMsgData As String

        Public Overrides Function ToString() As String            'Overridden to return the display text of the entry
            Return mMsgData
        End Function

    End Class
	''' <summary>
	''' Builds the serial number from the six message bytes at positions 2 through 7, each turned
	''' into a character with Chr, then parses the text as a number and stores it with the name in
	''' mKWOptions.
	''' </summary>
	Public Sub LatchSN(ByVal SCMMsg As KWMsg, ByVal KWName As String)
		
		Dim SerNumB As String
		Dim i As Integer
		
		i = 2
		' The test sits at the end of the loop, so the body runs once for each i from 2 to 7.
		Do 
			SerNumB = SerNumB & Chr(SCMMsg.Item(i))
			i = i + 1
		Loop While i <= 7
        mKWOptions.mKWName = KWName
		' Val reads only leading numeric text and ignores the rest, so "012345" becomes 12345 and
		' text with no leading digit becomes 0.
		mKWOptions.mSN = CLng(Val(SerNumB))
		
	End Sub
	''' <summary>
	''' Byte 0 nonzero disables the slave controls and leaves the list empty; otherwise byte 1 is
	''' the box count and byte i+1 holds the switch state of box i. Example: bytes 0,2,1,0 give box
	''' 1 with the switch on and box 2 with it off.
	''' </summary>
	Public Sub SlaveSettingInfo(ByVal SCMMsg As KWMsg)
		
		' Cleared first so each report replaces the list instead of adding to it, including the
		' disabled case that exits early.
		SlaveSettings_LB.Items.Clear()
		
		If SCMMsg.Item(0) Then
			
			GroupBox1.Enabled = False
			DoorLabel.Enabled = False
			SlaveSettings_LB.Enabled = False
			
			' Leaving here also leaves UpdateDoorSensorCmd in whatever state it had.
			Exit Sub
			
		Else
			
			GroupBox1.Enabled = True
			DoorLabel.Enabled = True
			SlaveSettings_LB.Enabled = True
			
			Dim mSwitchState As Boolean
			
			Dim mComboData As ComboObj
			Dim tmpString As String
			
            ' A count of 0 skips the loop, so the list stays empty while the controls are enabled.
            For i As Integer = 1 To SCMMsg.Item(1)

                mComboData = New ComboObj

                tmpString = gf_Get_GlobalString("1258")
                mComboData.mMsgData = tmpString & i.ToString
                mComboData.mVbox = i

                ' Only exactly 1 counts as on; any other value gives the off entry.
                If SCMMsg.Item(i + 1) = 1 Then

                    mComboData.mSwitchState = True
                    tmpString = gf_Get_GlobalString("2585")
                    mComboData.mMsgData = mComboData.mMsgData & "<" & tmpString & ">"

                    mSwitchState = True

                Else

                    mSwitchState = False
                    tmpString = gf_Get_GlobalString("2586")
                    mComboData.mMsgData = mComboData.mMsgData & "<" & tmpString & ">"
                    mComboData.mSwitchState = False

                End If

                SlaveSettings_LB.Items.Add(mComboData)

            Next i
			
			' UpdateDoorSensorCmd_Click disables this button when it sends, so the next slave
			' report is what allows another send.
			UpdateDoorSensorCmd.Enabled = True
			
		End If
	End Sub
	''' <summary>
	''' Unpacks date and time bit fields. The word at offset 0 holds day in bits 0 to 4, month in
	''' bits 5 to 8 and years after 2000 in bits 9 to 15; &amp;H3C8F gives day 15, month 4, year
	''' 2030. The word at offset 2 holds hour in bits 0 to 4 and minute in bits 5 to 10, byte 4
	''' holds seconds, and bytes 5 and 6 select the time and date formats.
	''' </summary>
	Public Sub TimeDateInfo(ByVal SCMMsg As KWMsg)
		
		Dim TimeDateWord As Integer
		Dim DateStr As String
		Dim TimeStr As String
		Dim MonthStr As String
		Dim YearStr As String
		Dim TempStr As String
		Dim SecondStr As String
		Dim TimeFormat As Integer
		Dim DateFormat As Integer
        Dim newDate As Date
		
		TimeDateWord = CInt(SCMMsg.GetInteger(0))
		
		DateStr = CStr(TimeDateWord And &H1FS)
		MonthStr = CStr((TimeDateWord And &H1E0S) \ &H20S)
		' Integer division by &H200 shifts the masked field right by nine bits.
		YearStr = CStr((TimeDateWord And &HFE00) \ &H200S)
		TimeDateWord = CInt(SCMMsg.GetInteger(2))
		
		TimeStr = CStr(TimeDateWord And &H1FS)
		' Masking with &H7E0 keeps bits 5 to 10 and dividing by &H20 shifts them down to give the
		' minute.
		TempStr = CStr((TimeDateWord And &H7E0S) \ &H20S)
		TimeDateWord = SCMMsg.Item(4)
		' 63 keeps the low six bits, which is enough for seconds 0 to 59.
		SecondStr = CStr(TimeDateWord And 63S)
		YearStr = CStr(Val(YearStr) + 2000)
		
        ' The Date constructor throws ArgumentOutOfRangeException for any field out of range, such
        ' as month 0, hour 24 or day 31 in April.
        newDate = New Date(CInt(YearStr), CInt(MonthStr), CInt(DateStr), CInt(TimeStr), CInt(TempStr), CInt(SecondStr))
        ' Both values are stored as current-culture text; DisplayGUI_Data parses mDate back with
        ' CDate and puts mTime into KW_Time as text.
        mKWOptions.mDate = newDate.ToShortDateString
        mKWOptions.mTime = newDate.ToLongTimeString
		
		TimeFormat = SCMMsg.Item(5)
		
		' 0 selects the 24-hour radio and any other value the 12-hour one, matching what
		' UpdateTimeDateCmd_Click sends back.
		If TimeFormat = 0 Then
			TwentyFourRad.Checked = True
		Else
			TwelveHrRad.Checked = True
		End If
		
		DateFormat = SCMMsg.Item(6)
		
		' Values outside 0 to 2 leave the date format radios as they were.
		Select Case DateFormat
			Case 0
				USRad.Checked = True
			Case 1
				Euro1Rad.Checked = True
			Case 2
				Euro2Rad.Checked = True
		End Select
		
		
	End Sub
	''' <summary>
	''' Reads the setup message byte by byte: bytes 1 to 14 are option values, bytes 15 to 30 and 31
	''' to 46 are the two 16-character display lines, and bytes 49 to 51 are read only when mMsgSize
	''' is large enough.
	''' </summary>
	Public Sub SetupInfo(ByVal SCMMsg As KWMsg)
		
		Dim i As Integer
		
		mKWOptions.mDateFormat = SCMMsg.Item(1)
		
		' This flag needs exactly 1; the flags below treat any nonzero byte as True.
		If SCMMsg.Item(2) = 1 Then
			mKWOptions.mAccEnable = True
		Else
			mKWOptions.mAccEnable = False
		End If
		
        mKWOptions.mReturnMethod = SCMMsg.Item(3)
        mKWOptions.mGrpRel = (SCMMsg.Item(4) <> 0)
		mKWOptions.mRemoveByKeyName = (SCMMsg.Item(5) <> 0)
		mKWOptions.mAlmSound = SCMMsg.Item(6)
        mKWOptions.mKWRelayInputOp = (SCMMsg.Item(7) <> 0)
        mKWOptions.mKWCardReaderOp = (SCMMsg.Item(8) <> 0)
        mKWOptions.mKWArchiveWarning = (SCMMsg.Item(9) <> 0)
        mKWOptions.mKWAlmRelayLatch = (SCMMsg.Item(10) <> 0)
        mKWOptions.mSKREnable = (SCMMsg.Item(11) <> 0)
        mKWOptions.mKeyNotTakenAlm = (SCMMsg.Item(12) <> 0)
        mKWOptions.mKWBioEnable = (SCMMsg.Item(13) <> 0)
        mKWOptions.mDeptAccess = (SCMMsg.Item(14) <> 0)
		
		' Each byte becomes one character through Chr and is appended to the text mKWLine1 already
		' holds.
		For i = 0 To 15
			mKWOptions.mKWLine1 = mKWOptions.mKWLine1 & Chr(SCMMsg.Item(i + 15))
		Next i
		
		For i = 0 To 15
			mKWOptions.mKWLine2 = mKWOptions.mKWLine2 & Chr(SCMMsg.Item(i + 31))
		Next i

        ' A message without the PIN byte leaves card login PIN turned off.
        If SCMMsg.mMsgSize >= 49 Then
            mKWOptions.mCardLoginPINEnable = (SCMMsg.Item(49) <> 0)
        Else
            mKWOptions.mCardLoginPINEnable = False
        End If

        'Do key note settings if options exist
        If SCMMsg.mMsgSize >= 51 Then

            ' Each value holds a note mode 0 to 2 in the low two bits plus a comment flag in bit
            ' &H4, which DisplayGUI_Data separates.
            mKWOptions.mRemoveKeyNoteConfig = SCMMsg.Item(50)
            mKWOptions.mReturnKeyNoteConfig = SCMMsg.Item(51)

        Else

            mKWOptions.mRemoveKeyNoteConfig = 0
            mKWOptions.mReturnKeyNoteConfig = 0
            ' Without the note bytes the note group box is disabled, so those settings cannot be
            ' edited from this form.
            Note_GB.Enabled = False

        End If

	End Sub
	''' <summary>
	''' Stores the reader type that DisplayGUI_Data and CardReader_CB_CheckedChanged use to choose
	''' which CR_T radio to check.
	''' </summary>
	Public Sub SetupInfo_CR_Type(ByVal CardReaderType As Integer)
		
		mCRType = CardReaderType
		
	End Sub
	''' <summary>
	''' Copies mKWOptions and mCRType onto the controls. The note masks below write back into
	''' mKWOptions, so after this call the comment flag is held only by the checkboxes and
	''' UpdateCmd_Click rebuilds it from them.
	''' </summary>
	Public Sub DisplayGUI_Data()
		
		KWName_lbl.Text = mKWOptions.mKWName
		KWSN_lbl.Text = CStr(mKWOptions.mSN)
		KWDayCalander.SetDate(CDate(mKWOptions.mDate))
		KW_Time.Text = mKWOptions.mTime

        AccessEnableAlmCB.Checked = mKWOptions.mAccEnable
        DeptAccessEnableCB.Checked = mKWOptions.mDeptAccess

		SKR_CB.Checked = mKWOptions.mSKREnable
        ' Return method 2 locks all three return radios; 0 or 1 disables only the third option.
        ' Any other value leaves the radios as they were.
        Select Case mKWOptions.mReturnMethod
            Case 0
                ManReturnRad.Checked = True
                NRReturnRad.Enabled = False
            Case 1
                AutoReturnRad.Checked = True
                NRReturnRad.Enabled = False
            Case 2
                NRReturnRad.Checked = True
                NRReturnRad.Enabled = False
                AutoReturnRad.Enabled = False
                ManReturnRad.Enabled = False
        End Select
		EnableAlarmRelayCB.Checked = mKWOptions.mKWAlmRelayLatch
        If mKWOptions.mRemoveByKeyName Then
            RemoveByName_Cmd.Checked = True
        Else
            RemoveByName_Cmd.Checked = False
        End If

        If mKWOptions.mGrpRel Then
            NextAvail_Rad.Checked = True
        Else
            AllAvail_Rad.Checked = True
        End If

        If mKWOptions.mCardLoginPINEnable Then
            CardLoginPINEnable.Checked = True
        Else
            CardLoginPINEnable.Checked = False
        End If

        ' 0 selects off, 2 the five-minute radio and 3 on; 1 and any other value select no radio.
        Select Case mKWOptions.mAlmSound
            Case 0
                Alm_Off_Rad.Checked = True
            Case 1
            Case 2
                Alm_5Min_Rad.Checked = True
            Case 3
                Alm_On_Rad.Checked = True
        End Select
		Line1.Text = mKWOptions.mKWLine1
		Line2.Text = mKWOptions.mKWLine2
		KeyNotTakenAlmCB.Checked = mKWOptions.mKeyNotTakenAlm
		ArchiveWarnAlmCB.Checked = mKWOptions.mKWArchiveWarning
        ' When the flag is False this selects the by-number radio.
        If mKWOptions.mRemoveByKeyName Then
            RemoveByName_Cmd.Checked = True
        Else
            RemoveByNo_Cmd.Checked = True
        End If
        ' With the reader off, the reader group and the PIN checkbox are disabled; types 0 to 7
        ' map one-to-one onto CR_T0 to CR_T7.
        If mKWOptions.mKWCardReaderOp Then
            CardReader_CB.Checked = True
            Select Case mCRType
                Case 0
                    CR_T0.Checked = True
                Case 1
                    CR_T1.Checked = True
                Case 2
                    CR_T2.Checked = True
                Case 3
                    CR_T3.Checked = True
                Case 4
                    CR_T4.Checked = True
                Case 5
                    CR_T5.Checked = True
                Case 6
                    CR_T6.Checked = True
                Case 7
                    CR_T7.Checked = True
            End Select
        Else
            CardReader_CB.Checked = False
            CardReaderGroupBox.Enabled = False
            CardLoginPINEnable.Enabled = False
        End If

        'Set note configuration checkboxes
        If mKWOptions.mRemoveKeyNoteConfig And &H4 Then
            RemoveComment.Checked = True
        Else
            RemoveComment.Checked = False
        End If

        'Mask out comment enable flag
        mKWOptions.mRemoveKeyNoteConfig = mKWOptions.mRemoveKeyNoteConfig And &H3

        ' After masking only 0, 1 or 2 select a radio; 3 leaves the group unchanged.
        Select Case mKWOptions.mRemoveKeyNoteConfig

            Case 0
                RemoveNoteDisable.Checked = True
            Case 1
                RemoveNumericRad.Checked = True
            Case 2
                RemoveAlphaRad.Checked = True

        End Select

        'Set note configuration checkboxes
        If mKWOptions.mReturnKeyNoteConfig And &H4 Then
            ReturnComment.Checked = True
        Else
            ReturnComment.Checked = False
        End If

        'Mask out comment enable flag
        mKWOptions.mReturnKeyNoteConfig = mKWOptions.mReturnKeyNoteConfig And &H3

        Select Case mKWOptions.mReturnKeyNoteConfig

            Case 0
                ReturnNoteDisable.Checked = True
            Case 1
                ReturnNumericRad.Checked = True
            Case 2
                ReturnAlphaRad.Checked = True

        End Select

		' Keeps the setup form above other windows once it has been filled.
		Me.TopMost = True
			
	End Sub
	
	
	Private Sub SyncWithPC_Cmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SyncWithPC_Cmd.Click
		
		Dim tmpStr As String
		
		' KW_Time takes the date and time as a value (Mono's picker parses Text only in its own
		' time format), and UpdateTimeDateCmd_Click reads its time back.
		tmpStr = CStr(Now())
		
		' The calendar and the time picker take the same snapshot, so date and time agree even
		' near midnight; going through CStr also drops fractions of a second.
		KWDayCalander.SetDate(CDate(tmpStr))
		
		KW_Time.Value = CDate(tmpStr)
		
		Me.Show()
		
	End Sub
	''' <summary>
	''' Reads the date from the calendar selection and the time from the picker text, turns the
	''' radios into format codes that mirror TimeDateInfo, and raises UpdateTimeDate with time and
	''' date as separate Date values.
	''' </summary>
	Private Sub UpdateTimeDateCmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpdateTimeDateCmd.Click
		
		Dim DateStr As String
		Dim TimeStr As String
		Dim mTime As Date
		Dim mDate As Date
		Dim DateFormat As Integer
		Dim TimeFormat As Integer
		
		' The date goes through text and back, so it is formatted and parsed in the same current
		' culture.
		DateStr = CStr(KWDayCalander.SelectionStart)
		
		TimeStr = KW_Time.Text
		
        mDate = Date.Parse(DateStr)
		
		' CDate on text holding only a time gives that time on the default date, so only its time
		' part is meaningful.
		mTime = CDate(TimeStr)
		
		If USRad.Checked Then
			DateFormat = 0
		ElseIf Euro1Rad.Checked Then 
			DateFormat = 1
		Else
			' Any state other than the first two radios gives format 2.
			DateFormat = 2
		End If
		
		If TwentyFourRad.Checked Then
			TimeFormat = 0
		Else
			TimeFormat = 1
		End If
		RaiseEvent UpdateTimeDate(mTime, mDate, DateFormat, TimeFormat)
        Me.Show()
	End Sub
    ''' <summary>
    ''' Only raises UserCloseForm; the Closing handler below cancels a close unless
    ''' mParentShutdownRequest is set.
    ''' </summary>
    Private Sub CloseCmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseCmd.Click

        RaiseEvent UserCloseForm()


    End Sub
	''' <summary>
	''' Copies each control into KWOptions, a record separate from mKWOptions, and raises
	''' UpdateSettings with it. Fields with no control on this form are taken from the last reported
	''' values in mKWOptions.
	''' </summary>
	Private Sub UpdateCmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpdateCmd.Click
		
		If DeptAccessEnableCB.Checked Then
            KWOptions.mDeptAccess = True
        Else
            KWOptions.mDeptAccess = False
		End If
		
		If AccessEnableAlmCB.Checked Then
			KWOptions.mAccEnable = True
		Else
			KWOptions.mAccEnable = False
		End If
		
		If SKR_CB.Checked Then
			KWOptions.mSKREnable = True
		Else
			KWOptions.mSKREnable = False
		End If
		
		If ManReturnRad.Checked Then
			KWOptions.mReturnMethod = 0
		ElseIf AutoReturnRad.Checked Then 
			KWOptions.mReturnMethod = 1
        Else
            ' Neither manual nor automatic checked gives method 2.
            KWOptions.mReturnMethod = 2
		End If
		
		If CardLoginPINEnable.Checked Then
			KWOptions.mCardLoginPINEnable = True
		Else
			KWOptions.mCardLoginPINEnable = False
		End If
		
		If EnableAlarmRelayCB.Checked Then
			KWOptions.mKWAlmRelayLatch = True
		Else
			KWOptions.mKWAlmRelayLatch = False
		End If
		
		If NextAvail_Rad.Checked Then
			KWOptions.mGrpRel = True
		Else
			KWOptions.mGrpRel = False
		End If
		
		If Alm_Off_Rad.Checked Then
			KWOptions.mAlmSound = 0
		ElseIf Alm_On_Rad.Checked Then
				KWOptions.mAlmSound = 3
		Else
			' Neither off nor on checked gives 2, so this form never sends alarm sound value 1.
			KWOptions.mAlmSound = 2
		End If
		
		KWOptions.mKWLine1 = Line1.Text
		KWOptions.mKWLine2 = Line2.Text
		
		If RemoveByName_Cmd.Checked Then
			KWOptions.mRemoveByKeyName = True
		Else
			KWOptions.mRemoveByKeyName = False
		End If
		
		If KeyNotTakenAlmCB.Checked Then
			KWOptions.mKeyNotTakenAlm = True
		Else
			KWOptions.mKeyNotTakenAlm = False
		End If
		
		If ArchiveWarnAlmCB.Checked Then
			KWOptions.mKWArchiveWarning = True
		Else
			KWOptions.mKWArchiveWarning = False
		End If
		
		If CardReader_CB.Checked Then
			KWOptions.mKWCardReaderOp = True
		Else
			KWOptions.mKWCardReaderOp = False
        End If

        'Set key note options
        If RemoveNumericRad.Checked Then
            KWOptions.mRemoveKeyNoteConfig = 1
        ElseIf RemoveAlphaRad.Checked Then
            KWOptions.mRemoveKeyNoteConfig = 2
        Else
            KWOptions.mRemoveKeyNoteConfig = 0
        End If

        If RemoveComment.Checked Then
            'Set mask to enable remove comment bit in config word
            KWOptions.mRemoveKeyNoteConfig = KWOptions.mRemoveKeyNoteConfig Or &H4
        End If

        If ReturnNumericRad.Checked Then
            KWOptions.mReturnKeyNoteConfig = 1
        ElseIf ReturnAlphaRad.Checked Then
            KWOptions.mReturnKeyNoteConfig = 2
        Else
            KWOptions.mReturnKeyNoteConfig = 0
        End If

        If ReturnComment.Checked Then
            'Set mask to enable return comment bit in config word
            KWOptions.mReturnKeyNoteConfig = KWOptions.mReturnKeyNoteConfig Or &H4
        End If

		'BIO Enable is set in KeyPro when entering kiosk configuratoin mode
		KWOptions.mKWBioEnable = mKWOptions.mKWBioEnable
		' Nor for the date format: it is set with the date, so the last reported one goes back.
		KWOptions.mDateFormat = mKWOptions.mDateFormat
		' No control edits relay input operation, so the reported value goes back unchanged.
		KWOptions.mKWRelayInputOp = mKWOptions.mKWRelayInputOp
		
		RaiseEvent UpdateSettings(KWOptions)
		
	End Sub
	
	''' <summary>
	''' Cancelling every close that is not a parent shutdown keeps the form alive between uses,
	''' including closes from the window frame.
	''' </summary>
	Private Sub frmSetup_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

		If mParentShutdownRequest = False Then
			e.Cancel = True
		End If
		
	End Sub
	
	
	Private Sub KWDayCalander_DateChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DateRangeEventArgs) Handles KWDayCalander.DateChanged
		'Assign the current selection to the start date.  Force back to original
		' Only when a range is selected: Mono raises DateChanged even for the same date.
        If KWDayCalander.SelectionEnd <> KWDayCalander.SelectionStart Then KWDayCalander.SetDate(KWDayCalander.SelectionStart)

    End Sub
    ''' <summary>
    ''' Sets the captions from the KeyPro.KeyPro resources in the assembly that holds frmIdentify,
    ''' using the current UI culture. TabControl1 needs at least seven pages or the TabPages
    ''' indexing throws. GetString returns Nothing for a missing key, which leaves an empty caption.
    ''' Several pairs of controls share one string ID.
    ''' </summary>
    Private Sub Globalize()

        Dim resources As New System.Resources.ResourceManager("KeyPro.KeyPro", GetType(frmIdentify).Module.Assembly)

        Me.Text = resources.GetString("0525", System.Globalization.CultureInfo.CurrentCulture)

        Me.TabControl1.TabPages(0).Text = resources.GetString("0526", System.Globalization.CultureInfo.CurrentCulture)
        Me.TabControl1.TabPages(1).Text = resources.GetString("0527", System.Globalization.CultureInfo.CurrentCulture)
        Me.TabControl1.TabPages(2).Text = resources.GetString("0528", System.Globalization.CultureInfo.CurrentCulture)
        Me.TabControl1.TabPages(3).Text = resources.GetString("0529", System.Globalization.CultureInfo.CurrentCulture)
        Me.TabControl1.TabPages(4).Text = resources.GetString("2553", System.Globalization.CultureInfo.CurrentCulture)
        Me.TabControl1.TabPages(5).Text = resources.GetString("2554", System.Globalization.CultureInfo.CurrentCulture)
        Me.TabControl1.TabPages(6).Text = resources.GetString("2740", System.Globalization.CultureInfo.CurrentCulture)

        Me.DateTimeGb.Text = resources.GetString("0530", System.Globalization.CultureInfo.CurrentCulture)
        Me.USRad.Text = resources.GetString("0531", System.Globalization.CultureInfo.CurrentCulture)
        Me.Euro1Rad.Text = resources.GetString("0532", System.Globalization.CultureInfo.CurrentCulture)
        Me.Euro2Rad.Text = resources.GetString("0533", System.Globalization.CultureInfo.CurrentCulture)
        Me.KWTime_gb.Text = resources.GetString("0534", System.Globalization.CultureInfo.CurrentCulture)
        Me.TwelveHrRad.Text = resources.GetString("0535", System.Globalization.CultureInfo.CurrentCulture)
        Me.TwentyFourRad.Text = resources.GetString("0536", System.Globalization.CultureInfo.CurrentCulture)
        Me.SyncWithPC_Cmd.Text = resources.GetString("0537", System.Globalization.CultureInfo.CurrentCulture)
        Me.UpdateTimeDateCmd.Text = resources.GetString("0538", System.Globalization.CultureInfo.CurrentCulture)
        Me.Comp_lbl.Text = resources.GetString("0539", System.Globalization.CultureInfo.CurrentCulture)
        Me.EnableAlarm_gb.Text = resources.GetString("0540", System.Globalization.CultureInfo.CurrentCulture)
        Me.KeyNotTakenAlmCB.Text = resources.GetString("0541", System.Globalization.CultureInfo.CurrentCulture)
        Me.ArchiveWarnAlmCB.Text = resources.GetString("0542", System.Globalization.CultureInfo.CurrentCulture)
        Me.AccessEnableAlmCB.Text = resources.GetString("0543", System.Globalization.CultureInfo.CurrentCulture)
        Me.Alm_Sound_GB.Text = resources.GetString("0544", System.Globalization.CultureInfo.CurrentCulture)
        Me.Alm_Off_Rad.Text = resources.GetString("0545", System.Globalization.CultureInfo.CurrentCulture)
        Me.Alm_On_Rad.Text = resources.GetString("0546", System.Globalization.CultureInfo.CurrentCulture)
        Me.Alm_5Min_Rad.Text = resources.GetString("0547", System.Globalization.CultureInfo.CurrentCulture)
        Me.EnableAlarmRelayCB.Text = resources.GetString("0548", System.Globalization.CultureInfo.CurrentCulture)
        Me.KR_gb.Text = resources.GetString("0549", System.Globalization.CultureInfo.CurrentCulture)
        Me.DeptAccessEnableCB.Text = resources.GetString("0550", System.Globalization.CultureInfo.CurrentCulture)
        Me.KeyRet_gb.Text = resources.GetString("0551", System.Globalization.CultureInfo.CurrentCulture)
        Me.SKR_CB.Text = resources.GetString("0552", System.Globalization.CultureInfo.CurrentCulture)
        Me.AutoReturnRad.Text = resources.GetString("0553", System.Globalization.CultureInfo.CurrentCulture)
        Me.ManReturnRad.Text = resources.GetString("0554", System.Globalization.CultureInfo.CurrentCulture)
        Me.NRReturnRad.Text = resources.GetString("0555", System.Globalization.CultureInfo.CurrentCulture)
        Me.GrpRel_gb.Text = resources.GetString("0556", System.Globalization.CultureInfo.CurrentCulture)
        Me.NextAvail_Rad.Text = resources.GetString("0557", System.Globalization.CultureInfo.CurrentCulture)
        Me.AllAvail_Rad.Text = resources.GetString("0558", System.Globalization.CultureInfo.CurrentCulture)
        Me.UpdateCmd.Text = resources.GetString("0559", System.Globalization.CultureInfo.CurrentCulture)
        Me.CloseCmd.Text = resources.GetString("0560", System.Globalization.CultureInfo.CurrentCulture)
        Me.CardLoginPINEnable.Text = resources.GetString("0561", System.Globalization.CultureInfo.CurrentCulture)
        Me.RemoveByNo_Cmd.Text = resources.GetString("2512", System.Globalization.CultureInfo.CurrentCulture)
        Me.RemoveByName_Cmd.Text = resources.GetString("2513", System.Globalization.CultureInfo.CurrentCulture)
        Me.DoorLabel.Text = resources.GetString("2590", System.Globalization.CultureInfo.CurrentCulture)
        Me.GroupBox1.Text = resources.GetString("2580", System.Globalization.CultureInfo.CurrentCulture)
        Me.Label1.Text = resources.GetString("2581", System.Globalization.CultureInfo.CurrentCulture)
        Me.Door_Enable_Rad.Text = resources.GetString("2582", System.Globalization.CultureInfo.CurrentCulture)
        Me.Door_Disable_Rad.Text = resources.GetString("2583", System.Globalization.CultureInfo.CurrentCulture)
        Me.UpdateDoorSensorCmd.Text = resources.GetString("2584", System.Globalization.CultureInfo.CurrentCulture)
        Me.CardReaderGroupBox.Text = resources.GetString("2589", System.Globalization.CultureInfo.CurrentCulture)
        Me.UpdateCR_Cmd.Text = resources.GetString("2588", System.Globalization.CultureInfo.CurrentCulture)
        Me.CardReader_CB.Text = resources.GetString("2665", System.Globalization.CultureInfo.CurrentCulture)
        Me.Note_GB.Text = resources.GetString("2740", System.Globalization.CultureInfo.CurrentCulture)
        Me.GroupBox3.Text = resources.GetString("2741", System.Globalization.CultureInfo.CurrentCulture)
        Me.GroupBox2.Text = resources.GetString("2742", System.Globalization.CultureInfo.CurrentCulture)
        Me.RemoveNoteDisable.Text = resources.GetString("2743", System.Globalization.CultureInfo.CurrentCulture)
        Me.ReturnNoteDisable.Text = resources.GetString("2743", System.Globalization.CultureInfo.CurrentCulture)
        Me.RemoveNumericRad.Text = resources.GetString("2744", System.Globalization.CultureInfo.CurrentCulture)
        Me.ReturnNumericRad.Text = resources.GetString("2744", System.Globalization.CultureInfo.CurrentCulture)
        Me.RemoveAlphaRad.Text = resources.GetString("2745", System.Globalization.CultureInfo.CurrentCulture)
        Me.ReturnAlphaRad.Text = resources.GetString("2745", System.Globalization.CultureInfo.CurrentCulture)
        Me.ReturnComment.Text = resources.GetString("2746", System.Globalization.CultureInfo.CurrentCulture)
        Me.RemoveComment.Text = resources.GetString("2746", System.Globalization.CultureInfo.CurrentCulture)

    End Sub

    Private Sub frmSetup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Runs once when the form first loads, before it is shown.
        Globalize()
    End Sub
	
	''' <summary>
	''' Maps the checked CR_T radio to its type number and raises UpdateCardReader. With no radio
	''' checked CRType keeps its default of 0. mCRType is not changed here.
	''' </summary>
	Private Sub UpdateCR_Cmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpdateCR_Cmd.Click
		
		Dim CRType As Integer
		
		If CR_T0.Checked Then
			CRType = 0
		ElseIf CR_T1.Checked Then 
			CRType = 1
		ElseIf CR_T2.Checked Then 
			CRType = 2
		ElseIf CR_T3.Checked Then 
			CRType = 3
		ElseIf CR_T4.Checked Then 
			CRType = 4
		ElseIf CR_T5.Checked Then 
			CRType = 5
		ElseIf CR_T6.Checked Then 
			CRType = 6
		ElseIf CR_T7.Checked Then 
			CRType = 7
		End If
		
		RaiseEvent UpdateCardReader(CRType)
		
	End Sub
	Private Sub UpdateDoorSensorCmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpdateDoorSensorCmd.Click
		
		' Stays disabled until SlaveSettingInfo enables it again after the next slave report.
		UpdateDoorSensorCmd.Enabled = False
		
		If Door_Enable_Rad.Checked Then
			
			' Val of non-numeric box text gives 0, so an empty or edited box sends box ID 0.
			RaiseEvent UpdateSlaveSettings(CInt(Val(BoxIDTXT.Text)), True)
			
		Else
			
			RaiseEvent UpdateSlaveSettings(CInt(Val(BoxIDTXT.Text)), False)
			
		End If
		
	End Sub
	
	
	''' <summary>
	''' Loads the door controls from the selected entry. Option Strict Off lets the list item be
	''' assigned to a ComboObj without a cast.
	''' </summary>
	Private Sub SlaveSettings_LB_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SlaveSettings_LB.SelectedIndexChanged

        Dim mComboData As New ComboObj

        ' SelectedIndex is -1 when nothing is selected, for example after the list is cleared, and
        ' indexing with it would throw.
        If SlaveSettings_LB.SelectedIndex >= 0 Then

            mComboData = SlaveSettings_LB.Items.Item(SlaveSettings_LB.SelectedIndex)
            BoxIDTXT.Text = CStr(mComboData.mVbox)

            If mComboData.mSwitchState Then

                Door_Enable_Rad.Checked = True
                Door_Disable_Rad.Checked = False

            Else

                Door_Disable_Rad.Checked = True
                Door_Enable_Rad.Checked = False

            End If

        End If
	End Sub
	
	''' <summary>
	''' Checking the box reselects the radio stored in mCRType, so an unsent radio choice is
	''' dropped; unchecking only disables the group.
	''' </summary>
	Private Sub CardReader_CB_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CardReader_CB.CheckedChanged
		If CardReader_CB.CheckState = CheckState.Checked Then
			CardReaderGroupBox.Enabled = True
			Select Case mCRType
				Case 0
					CR_T0.Checked = True
				Case 1
					CR_T1.Checked = True
				Case 2
					CR_T2.Checked = True
				Case 3
					CR_T3.Checked = True
				Case 4
					CR_T4.Checked = True
				Case 5
					CR_T5.Checked = True
                Case 6
                    CR_T6.Checked = True
                Case 7
                    CR_T7.Checked = True
            End Select
		Else
			CardReaderGroupBox.Enabled = False
		End If

    End Sub

    Private Sub ReturnNumericRad_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReturnNumericRad.CheckedChanged

    End Sub

    Private Sub RemoveNoteDisable_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveNoteDisable.CheckedChanged

        ' Only Enabled changes; the Checked state stays as it was, and UpdateCmd_Click reads
        ' Checked.
        If RemoveNoteDisable.Checked = True Then
            RemoveComment.Enabled = False
        Else
            RemoveComment.Enabled = True
        End If

    End Sub

    Private Sub ReturnNoteDisable_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReturnNoteDisable.CheckedChanged

        If ReturnNoteDisable.Checked = True Then
            ReturnComment.Enabled = False
        Else
            ReturnComment.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Signatures of the events this form raises: the reader type, the full options record, a box
    ''' ID with its enable flag, the time and date with their format codes, and a close request with
    ''' no data.
    ''' </summary>
    Public Delegate Sub UpdateCardReaderEventHandler(ByVal CardType As Integer)
    Public Delegate Sub UpdateSettingsEventHandler(ByVal mKWOptions As KWSetupOptions)
    Public Delegate Sub UpdateSlaveSettingsEventHandler(ByVal BoxID As Integer, ByVal EnableFlag As Boolean)
    Public Delegate Sub UpdateTimeDateEventHandler(ByVal mTime As Date, ByVal mDate As Date, ByVal DateFormat As Integer, ByVal TimeFormat As Integer)
    Public Delegate Sub UserCloseFormEventHandler()
End Class
