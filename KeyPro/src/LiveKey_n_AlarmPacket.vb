''' <summary>
''' Decodes one live key status or alarm record from a KWMsg payload and renders it as fixed-width
''' report lines. Rehydrate runs first: it unpacks IDs, location numbers, packed date/time words and
''' a flag byte into the fields, then calls InjectEventStringTitles for the descriptor strings.
''' FormatRptLiveKeyStatusLine later reads those fields plus the key name, stock number and user
''' names, which Rehydrate never sets, and appends a row for each AlarmCollection item. The private
''' date parts are scratch values shared by the event time and the due time.
''' </summary>
Public Class LiveKey_n_AlarmPacket

    Public mAlarmRecordFlag As Boolean
    Public mTransactionID As Int32
    Public mAlarmID As Int32

    ''' <summary>
    ''' High nibble of payload byte 4; it is passed with the alarm ID to the alarm descriptor
    ''' lookup.
    ''' </summary>
    Private mAlarmIDSubError As Int32

    Public mKeyOverDueStatus As OverDueAlarmTypes   'this is the type of alarm
    ''' <summary>
    ''' Values match the low two bits of flag byte 21, so Rehydrate yields only 0 to 3; NA (4) never
    ''' comes from it.
    ''' </summary>
    Public Enum OverDueAlarmTypes
        NOT_OVERDUE = 0
        OVERDUE_W_ALARM_CANCELED = 2
        OVERDUE_W_ALARM_ACTIVE = 3
        NA = 4
    End Enum

    Public mKeyIN_Flag As Boolean
    Public mBoxNo As Int32
    Public mSlotNo As Int32
    Public mKeyNo As Int32
    Public mKeyName As String      'WILL need to be hydrated if Billing Reference is needed 
    Public mStockNo As String      'WILL need to be hydrated if Stock Ref is needed 
    Public mDateTimeObj As DateTime
    Public mDate As String
    Public mTime As String
    Public mDueDateTimeObj As DateTime
    Public mDueDate As String
    Public mDueTime As String
    Private mOverDueAlarmFlag As Boolean    'reserved
    Private mStickyOverdueFlag As Boolean
    Public mUserID_1 As Int32
    Public mUserID_2 As Int32
    Public mUserID_3 As Int32
    Public mUserName1 As String
    Public mUserName2 As String
    Public mUserName3 As String
    Public mDueInTImeFlag As Boolean
    Public mAlarmDescriptorString As String
    Public mTransDescriptorString As String

    Private mHr As Int32
    Private mMin As Int32
    Private mSec As Int32
    Private mMonth As Int32
    Private mDay As Int32
    Private mYr As Int32
    ''' <summary>
    ''' Read late-bound by FormatRptLiveKeyStatusLine, one row per item; Nothing means no alarm
    ''' rows.
    ''' </summary>
    Public AlarmCollection As Collection


    Public Sub Rehydrate(ByVal SCMMsg As KWMsg)
        mTransactionID = SCMMsg.Data(2)
        mAlarmID = SCMMsg.Data(3)

        ' Byte 4 carries two nibbles: e.g. &H32 gives sub-error 3 and status 2, and a status of 0
        ' or 2 marks the key as out.
        mAlarmIDSubError = (SCMMsg.Data(4) And &HF0) >> 4

        If (SCMMsg.Data(4) And &HF) = 0 Or (SCMMsg.Data(4) And &HF) = 2 Then
            mKeyIN_Flag = False
        Else
            mKeyIN_Flag = True
        End If

        If (Me.mAlarmID > 0) Then
            Me.mAlarmRecordFlag = True
        Else
            Me.mAlarmRecordFlag = False
        End If
        mBoxNo = SCMMsg.Data(5)
        mSlotNo = CInt(SCMMsg.getInteger(6))
        mKeyNo = CInt(SCMMsg.getInteger(8))


        Dim Temp As Int32
        ' Date word: day in bits 0-4, month in bits 5-8, year since 2000 in bits 9-15; e.g. 12015
        ' splits into day 15, month 7 and year field 23.
        Temp = SCMMsg.getInteger(10)
        Me.mDay = Temp And &H1FS
        Me.mMonth = (Temp And &H1E0S) >> 5

        Me.mYr = (Temp And &HFE00) >> 9

        ' Hour sits in bits 0-4 and minute in bits 5-10; seconds come from the low six bits of
        ' byte 14.
        Temp = SCMMsg.getInteger(12)
        Me.mHr = Temp And &H1FS
        Me.mMin = (Temp And &H7E0S) >> 5

        Temp = SCMMsg.Data(14)
        Me.mSec = Temp And &H3FS

        Me.mYr = Me.mYr + 2000

        ' A zero or out-of-range part, such as month 0, makes the DateTime constructor throw; the
        ' catch substitutes noon on the first day of 2000 so the date and time strings are always
        ' filled.
        Try
            Me.mDateTimeObj = New DateTime(Me.mYr, Me.mMonth, Me.mDay, Me.mHr, Me.mMin, Me.mSec)

            Me.mDate = Me.mDateTimeObj.ToShortDateString
            Me.mTime = Me.mDateTimeObj.ToLongTimeString
        Catch
            Me.mDateTimeObj = New DateTime(2000, 1, 1, 12, 0, 0)
            Me.mDate = Me.mDateTimeObj.ToShortDateString
            Me.mTime = Me.mDateTimeObj.ToLongTimeString
        End Try

        Me.mUserID_1 = SCMMsg.getInteger(15)
        Me.mUserID_2 = SCMMsg.getInteger(17)
        Me.mUserID_3 = SCMMsg.getInteger(19)

        ' Byte 21 flags: bit 0 overdue, bit 1 sticky overdue, bit 2 due time present; each
        ' non-zero mask converts to True.
        Me.mOverDueAlarmFlag = SCMMsg.Data(21) And &H1
        Me.mDueInTImeFlag = SCMMsg.Data(21) And &H4
        'this flag is being used to indicate that there is an OverDueTime in the packet
        Me.mStickyOverdueFlag = SCMMsg.Data(21) And &H2
        'above byte is stacked with overdue flag and sticky overdue flag
        Me.mKeyOverDueStatus = CType((SCMMsg.Data(21) And &H3), OverDueAlarmTypes)

        ' The due block at offsets 22-26 uses the same packing as the event time; when the
        ' condition fails, the due fields keep their previous values.
        If Not (mKeyIN_Flag) And Me.mTransactionID > 0 And mStickyOverdueFlag Then
            Temp = SCMMsg.getInteger(22)
            Me.mDay = Temp And &H1FS
            Me.mMonth = (Temp And &H1E0S) >> 5
            Me.mYr = (Temp And &HFE00) >> 9

            Temp = SCMMsg.getInteger(24)
            Me.mHr = Temp And &H1FS
            Me.mMin = (Temp And &H7E0S) >> 5

            Temp = SCMMsg.Data(26)
            Me.mSec = Temp And &H3FS

            Me.mYr = Me.mYr + 2000

            Try
                Me.mDueDateTimeObj = New DateTime(Me.mYr, Me.mMonth, Me.mDay, Me.mHr, Me.mMin, Me.mSec)

                Me.mDueDate = Me.mDueDateTimeObj.ToShortDateString
                Me.mDueTime = Me.mDueDateTimeObj.ToLongTimeString
            Catch
                Me.mDueDateTimeObj = New DateTime(2000, 1, 1, 12, 0, 0)
                Me.mDueDate = Me.mDueDateTimeObj.ToShortDateString
                Me.mDueTime = Me.mDueDateTimeObj.ToLongTimeString
            End Try
        End If

        ' Runs after the due-date check, which therefore sees the original ID, and before
        ' InjectEventStringTitles, so the descriptor uses the rewritten ID.
        If Not (mKeyIN_Flag) And Me.mTransactionID = 16 Then
            Me.mTransactionID = 18
            Me.mUserID_2 = 4092
            Me.mUserID_3 = 4092
        End If

        InjectEventStringTitles()

    End Sub
    ''' <summary>
    ''' A zero ID leaves the previous descriptor string in place.
    ''' </summary>
    Private Sub InjectEventStringTitles()
        If Me.mAlarmID > 0 Then
            Me.mAlarmDescriptorString = gf_getAlmDescriptor(Me.mAlarmID, Me.mAlarmIDSubError)
        End If
        If Me.mTransactionID > 0 Then
            Me.mTransDescriptorString = gf_GetEventDescriptor(Me.mTransactionID)
        End If
    End Sub

#Region "genericAudit Report Formatting"
    ''' <summary>
    ''' Returns a String array as Object: element 0 is the key row, elements 1 and 2 hold extra user
    ''' names, and alarm rows follow. Count + 3 slots cover both name rows plus every alarm; slots
    ''' not written stay Nothing.
    ''' </summary>
    Public Function FormatRptLiveKeyStatusLine(ByVal iAutoFlag As Boolean)
        Dim m As Int32
        Dim Ln As Int32
        Dim Blanks As Int32
        Dim rStr() As String
        Dim tempStr As String

        If Me.AlarmCollection Is Nothing Then
            ReDim rStr(2)
        Else
            ReDim rStr(Me.AlarmCollection.Count + 2)
        End If


        rStr(0) = Space(1) & GetFormattedString(String.Format("{0:D4}", Me.mKeyNo), 5, StringPosition.StrLeft)

        If Me.mKeyIN_Flag Then
            rStr(0) = rStr(0) & GetFormattedString(CStr(Me.mBoxNo), 5, StringPosition.StrLeft)
            rStr(0) = rStr(0) & GetFormattedString(CStr(Me.mSlotNo), 5, StringPosition.StrLeft)
        Else
            ' An out key has no box or slot, so one looked-up string fills both columns.
            Dim tStr As String
            tStr = gf_Get_GlobalString("2619")
            rStr(0) = rStr(0) & GetFormattedString(tStr, 5, StringPosition.StrLeft)
            rStr(0) = rStr(0) & GetFormattedString(tStr, 5, StringPosition.StrLeft)
        End If

        If Not iAutoFlag Then
            rStr(0) = rStr(0) & GetFormattedString(Me.mKeyName, 20, StringPosition.StrLeft)
        Else
            rStr(0) = rStr(0) & GetFormattedString(Me.mStockNo, 20, StringPosition.StrLeft)
        End If

        Ln = 1
        If Me.mKeyIN_Flag = False Then
            rStr(0) = rStr(0) & GetFormattedString(Me.mTime, 12, StringPosition.StrLeft)
            rStr(0) = rStr(0) & GetFormattedString(Me.mDate, 12, StringPosition.StrLeft)

            rStr(0) = rStr(0) & GetFormattedString(Me.mUserName1, 22, StringPosition.StrLeft)

            rStr(0) = rStr(0) & GetFormattedString(Me.ConvertLiveOverDue(Me.mKeyOverDueStatus), 10, StringPosition.StrLeft) & vbCrLf

            If Not Me.mUserName2 = "" Then
                ' The 60-space indent equals the widths before the user column (1+5+5+5+20+12+12),
                ' so extra names line up under the first one.
                rStr(1) = Space(60) & GetFormattedString(Me.mUserName2, 22, StringPosition.StrLeft) & vbCrLf
                Ln = 2
            End If
            If Not Me.mUserName3 = "" Then
                rStr(2) = Space(60) & GetFormattedString(Me.mUserName3, 22, StringPosition.StrLeft) & vbCrLf
                Ln = 3
            End If



        Else
            rStr(0) = rStr(0) & vbCrLf
        End If

        If AlarmCollection Is Nothing Then
            Return rStr
        End If

        For m = 1 To AlarmCollection.Count
            'the acctual  Alarmcodes are sent with the _alm_push event. The ID code vs Event code have to match (the list is defined
            'in clsNotifyconfig.vb under the public function GetAssociatedStoreCodeAndDescriptor( )
            If AlarmCollection(m).mUserName1 = "" Then
                tempStr = AlarmCollection(m).mAlarmDescriptorString
            Else
                tempStr = AlarmCollection(m).mAlarmDescriptorString & " (" & AlarmCollection(m).mUserName1 & ")"
            End If

            ' Ln is 1, 2 or 3 here, so with Count alarms the last row index is at most Count + 2.
            rStr(Ln) = Space(1) & GetFormattedString(tempStr, 43, StringPosition.StrLeft)
            rStr(Ln) = rStr(Ln) & GetFormattedString(AlarmCollection(m).mDate, 11, StringPosition.StrLeft)
            rStr(Ln) = rStr(Ln) & GetFormattedString(AlarmCollection(m).mTime, 13, StringPosition.StrLeft)

            ' Overdue alarms blank the box column; zero slot or key numbers blank their own
            ' columns.
            If (AlarmCollection(m).mAlarmID = KWAlarm.AlarmType.ALM_KEY_OVERDUE) Then
                rStr(Ln) = rStr(Ln) & GetFormattedString("", 4, StringPosition.StrLeft)
            Else
                rStr(Ln) = rStr(Ln) & GetFormattedString(AlarmCollection(m).mBoxNo, 4, StringPosition.StrLeft)
            End If

            If AlarmCollection(m).mSlotNo <> 0 Then
                rStr(Ln) = rStr(Ln) & GetFormattedString(AlarmCollection(m).mSlotNo, 4, StringPosition.StrLeft)
            Else
                rStr(Ln) = rStr(Ln) & GetFormattedString("", 4, StringPosition.StrLeft)
            End If

            If AlarmCollection(m).mKeyNo <> 0 Then
                rStr(Ln) = rStr(Ln) & GetFormattedString(String.Format("{0:D4}", AlarmCollection(m).mKeyNo), 6, StringPosition.StrLeft) & vbCrLf
            Else
                rStr(Ln) = rStr(Ln) & vbCrLf
            End If
            Ln = Ln + 1
        Next


        Return rStr

    End Function

    ''' <summary>
    ''' N means not overdue, Y means overdue with the alarm canceled, Y* means overdue with the
    ''' alarm active, and NA gives empty text; any other value returns Nothing.
    ''' </summary>
    Private Function ConvertLiveOverDue(ByVal iStatus As OverDueAlarmTypes) As String
        Select Case iStatus
            Case OverDueAlarmTypes.NA
                Return ""
            Case OverDueAlarmTypes.NOT_OVERDUE
                Return "N"
            Case OverDueAlarmTypes.OVERDUE_W_ALARM_ACTIVE
                Return "Y*"
            Case OverDueAlarmTypes.OVERDUE_W_ALARM_CANCELED
                Return "Y"
        End Select
    End Function
#End Region

End Class
