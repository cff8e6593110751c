' Decodes raw KWMsg event messages from a key cabinet into a flat record of public fields, then
' renders that record as text. ReHydrate calls ReHydrateHdr for the event code, transaction number
' and packed date and time, then reads body fields at byte offsets chosen by the event code. For
' database-edit events it calls BuildDBChangeInfo and parks the edit type and change text in the
' third-user fields, which BuildEventDescriptor reads back to build a one-line summary.
' BuildEMailAlertDescriptor lays the same fields out as a framed, column-aligned alert with help
' from CenterDescriptor and PadKeyNo_4_Char. ReHydrate overwrites only the fields its case reads,
' so values from an earlier message stay unless Reset runs first.
Option Strict Off
Option Explicit On
Public Class DB_Transaction

    Private Const NULL_USER As Integer = &HFFFF
    'One time writable variables
    Public mKWTransactionID As Integer 'Unique ID number for the Keywatcher transaction number.
    ''' <summary>
    ''' Raw event code copied from byte 1 by ReHydrateHdr; each Select in this class compares it
    ''' with KW3_T values, and the body layout ReHydrate uses depends on it.
    ''' </summary>
    Public mEventCode As Integer
    ''' <summary>
    ''' Set by ReHydrateHdr through ToShortDateString, so its format follows the current culture;
    ''' the alert text joins it with mTime under each heading.
    ''' </summary>
    Public mDate As String
    ''' <summary>
    ''' Long time string, seconds included, built from the same Date value as mDate.
    ''' </summary>
    Public mTime As String
    ''' <summary>
    ''' Set from bit 7 of message byte 9; mDate and mTime are still built from the packed fields
    ''' when this is True.
    ''' </summary>
    Public mInvalidTimeFlag As Boolean 'Used to indicate that the time included is NOT valid
    ''' <summary>
    ''' For most event groups this is the low 14 bits of the word at offset 10; for database-edit
    ''' events it comes from odd offset 11.
    ''' </summary>
    Public mUser_1_ID As Integer 'ID Number of first user
    Public mUser_1_FN As String 'First name of first user 
    Public mUser_1_LN As String 'Last name of first user
    ''' <summary>
    ''' Filled only by the second-part messages of dual and triple key events, from the offsets the
    ''' first part uses for the first user.
    ''' </summary>
    Public mUser_2_ID As Integer 'ID Number of second user
    Public mUser_2_FN As String 'First name of second user
    Public mUser_2_LN As String 'Last name of second user
    ''' <summary>
    ''' For database-edit events ReHydrate stores the KW3_DB_Edit_Type byte here instead of a user
    ''' ID, and BuildEventDescriptor casts it back to pick the change text.
    ''' </summary>
    Public mUser_3_ID As Integer 'ID Number of third user
    ''' <summary>
    ''' For database-edit events this holds the old&gt;new text from BuildDBChangeInfo, which
    ''' BuildEventDescriptor appends after a colon.
    ''' </summary>
    Public mUser_3_FN As String 'First name of third user
    Public mUser_3_LN As String 'Last name of third user
    ''' <summary>
    ''' The user acted on in user events and in user or restriction database edits;
    ''' BuildEventDescriptor appends it after '-&gt;' for codes 2, 3, 4 and 6.
    ''' </summary>
    Public mEffectedUserID As Integer
    ''' <summary>
    ''' ReHydrate never sets this; mClone copies it and Reset clears it.
    ''' </summary>
    Public mEffectedUserIDFlag As Boolean
    ''' <summary>
    ''' The alert text adds its notes block for key removals and returns only when this is True;
    ''' ReHydrate never sets it.
    ''' </summary>
    Public mNoteEnabled As Boolean 'Used to indicate that this transaction has or can have a note associated with it.
    ''' <summary>
    ''' Low 12 bits of a message word: offset 14 for key and misc events, offset 10 for system
    ''' events.
    ''' </summary>
    Public mNoteID As Integer
    ''' <summary>
    ''' Set to String.Empty by the constructor and by Reset; alerts print it only when it is
    ''' non-empty.
    ''' </summary>
    Public mWorkOrderNum As String
    ''' <summary>
    ''' mNote1 is a 40-character field of EVENT_NOTE messages and mComment the 16-character field
    ''' after it; ReHydrate does not set mNote2.
    ''' </summary>
    Public mNote1 As String
    Public mNote2 As String
    Public mComment As String
    ''' <summary>
    ''' Low 14 bits of the word at offset 12 for key events; for key database edits, the whole word
    ''' at offset 13.
    ''' </summary>
    Public mKeyNo As Integer
    Public mKeyName As String
    ''' <summary>
    ''' Read from an 8-character field of EVENT_KEY_NAME_2 messages; mClone and Reset leave it
    ''' untouched.
    ''' </summary>
    Public mKeyName2 As String
    ''' <summary>
    ''' Low 12 bits of a message word; the illegal-removal summary and alert print it as the slot.
    ''' </summary>
    Public mLocation As Integer 'Slot No.
    ''' <summary>
    ''' Usually the low 6 bits of a message byte, so 0 to 63; illegal-removal and system events take
    ''' the whole byte.
    ''' </summary>
    Public mBoxNo As Integer
    ''' <summary>
    ''' Upper nibble of byte 14 in key events, so 0 to 15; mClone and Reset leave it as is.
    ''' </summary>
    Public mSKR_ErrorCode As Integer
    Public mTZNo As Integer
    Public mGrpNo As Integer
    ''' <summary>
    ''' Low 5 bits (0 to 31) of byte 53 for user alarm cancels or of byte 17 for system cancels;
    ''' both descriptors pass it to gf_GetAlmDescriptor.
    ''' </summary>
    Public mAlarmNo As Integer
    ''' <summary>
    ''' mAlarmSlotNo, mAlarmKeyNo and mAlarmUserNo are copied by mClone and cleared by Reset but
    ''' never set by ReHydrate.
    ''' </summary>
    Public mAlarmSlotNo As Integer
    Public mAlarmKeyNo As Integer
    Public mAlarmUserNo As Integer
    ''' <summary>
    ''' True only when byte 10 of a boot event is exactly 1.
    ''' </summary>
    Public mPOR_Flag As Boolean
    ''' <summary>
    ''' This flag and the multi-database fields below fall outside mClone and Reset, so they keep
    ''' whatever a caller assigns.
    ''' </summary>
    Public mPCChangeFlag As Boolean
    'The following variables are used in multi-db configuration.
    Public mKWDBName As String
    Public mEventFilterIndex As Integer
    ' mAlarmEvent added for Archive viewer to seprate alarm violations from override.
    Public mAlarmEvent As Integer

    ''' <summary>
    ''' Rehydrates the transaction structure from the raw msg structure.
    ''' </summary>
    ''' <param name="RawDataMsg">KWMsg - the raw msg</param>
    ''' <remarks></remarks>
    Public Sub ReHydrate(ByVal RawDataMsg As KWMsg)

        'This function will populate this Transaction from the raw KW message
        'Get the standard header items
        ReHydrateHdr(RawDataMsg)

        'Put the users in.
        Select Case mEventCode
            ' User events share one layout: acting user word at 10, affected user word at 12, then
            ' 16-character first and last names at 14 and 30. The &H3FFF mask keeps 14 bits, so a
            ' word of &H4005 yields ID 5.
            Case KW3_T.EVENT_USER_LOGON, KW3_T.EVENT_USER_DELETE, KW3_T.EVENT_USER_ADD, KW3_T.EVENT_USER_EDIT, KW3_T.EVENT_USER_LOGON_DURESS, KW3_T.EVENT_USER_RESTRICTION_EDIT
                'got the user, get the effected user.
                mUser_1_ID = CInt(RawDataMsg.GetInteger(10) And &H3FFFS)
                mEffectedUserID = CInt(RawDataMsg.GetInteger(12) And &H3FFFS)
                mUser_1_FN = RawDataMsg.GetString(14, 16)
                mUser_1_LN = RawDataMsg.GetString(30, 16)

            ' Ordinary key events share the key layout: user word at 10, key word at 12, note and
            ' error data at 14, box byte at 16, names at 18 and 34 and the key name at 50, each 16
            ' characters.
            Case KW3_T.EVENT_KEY_ADD, KW3_T.EVENT_KEY_RETURN, KW3_T.EVENT_KEY_REMOVE, KW3_T.EVENT_KEY_REMOVE_REL_LOC, KW3_T.EVENT_KEY_EDIT, KW3_T.EVENT_KEY_REPLACE, KW3_T.EVENT_KEY_ALM_OVERDUE, KW3_T.EVENT_KEY_ALM_NOT_TAKEN, KW3_T.EVENT_KEY_DELETE, KW3_T.EVENT_KEY_REMOVE_EMERGENCY_REL, KW3_T.EVENT_KEY_ALM_NOT_RETURNED, KW3_T.EVENT_KEY_ALM_ILLGL_RETURN_NR, KW3_T.EVENT_KEY_ALM_RETURN_VIOLATION, KW3_T.EVENT_KEY_ALM_RSVRD_KEY_OUT, KW3_T.EVENT_KEY_DUAL_USER_REMOVE, KW3_T.EVENT_KEY_TRIP_USER_REMOVE, KW3_T.EVENT_KEY_DUAL_USER_RETURN, KW3_T.EVENT_KEY_TRIP_USER_RETURN
                mUser_1_ID = CInt(RawDataMsg.GetInteger(10) And &H3FFFS)
                mKeyNo = CInt(RawDataMsg.GetInteger(12) And &H3FFFS)
                mNoteID = CInt(RawDataMsg.GetInteger(14))
                ' Masking again keeps only the low 12 bits, so note IDs range from 0 to 4095.
                mNoteID = mNoteID And &HFFFS
                ' The error code is the high nibble of byte 14 shifted down 4 bits; a byte 14 of
                ' &H5A gives 5.
                mSKR_ErrorCode = ((RawDataMsg.Item(14) And &HF0S) >> 4)
                ' &H3F keeps 6 bits, so a byte of &HC5 (197) becomes box 5.
                mBoxNo = RawDataMsg.Item(16) And &H3FS

                mUser_1_FN = RawDataMsg.GetString(18, 16)
                mUser_1_LN = RawDataMsg.GetString(34, 16)
                mKeyName = RawDataMsg.GetString(50, 16)

            ' Illegal removal keeps the key-layout offsets but reads the slot from the word at 14
            ' in place of note and error data, and takes the box byte unmasked.
            Case KW3_T.EVENT_KEY_ALARM_ILLGL_REMOVAL
                mUser_1_ID = CInt(RawDataMsg.GetInteger(10) And &H3FFFS)
                mKeyNo = CInt(RawDataMsg.GetInteger(12) And &H3FFFS)
                mLocation = CInt(RawDataMsg.GetInteger(14) And &HFFFS)
                mBoxNo = RawDataMsg.Item(16)

                mUser_1_FN = RawDataMsg.GetString(18, 16)
                mUser_1_LN = RawDataMsg.GetString(34, 16)
                mKeyName = RawDataMsg.GetString(50, 16)

            ' Second-part messages of dual and triple key events write only the second user's
            ' names and ID. ReHydrateHdr has already replaced the event code, date and time with
            ' this part's values, and every other body field keeps what this instance held before
            ' the call.
            Case KW3_T.EVENT_KEY_DUAL_USER_REMOVE_P2, KW3_T.EVENT_KEY_TRIP_USER_REMOVE_P2, KW3_T.EVENT_KEY_DUAL_USER_RETURN_P2, KW3_T.EVENT_KEY_TRIP_USER_RETURN_P2
                mUser_2_FN = RawDataMsg.GetString(18, 16)
                mUser_2_LN = RawDataMsg.GetString(34, 16)
                mUser_2_ID = CInt(RawDataMsg.GetInteger(10) And &H3FFFS)

            ' Third-part messages do the same for the third-user fields alone.
            Case KW3_T.EVENT_KEY_TRIP_USER_REMOVE_P3, KW3_T.EVENT_KEY_TRIP_USER_RETURN_P3
                mUser_3_FN = RawDataMsg.GetString(18, 16)
                mUser_3_LN = RawDataMsg.GetString(34, 16)
                mUser_3_ID = CInt(RawDataMsg.GetInteger(10) And &H3FFFS)

            ' Misc events put time-zone and group numbers in bytes 16 and 17 and the masked box in
            ' byte 18, which moves the names two bytes later than in key events, to 20 and 36.
            Case KW3_T.EVENT_MISC_TIME_SET, KW3_T.EVENT_MISC_DATE_SET, KW3_T.EVENT_MISC_DATABASE_DL, KW3_T.EVENT_MISC_SHORTED_LOCATION, KW3_T.EVENT_MISC_SHORTED_REMOVAL, KW3_T.EVENT_MISC_ILLEGAL_ACCESS, KW3_T.EVENT_MISC_ILLEGAL_KEY_REMOVAL, KW3_T.EVENT_MISC_INVALID_KEY_RETURN, KW3_T.EVENT_MISC_ALARM_DOOR_LEFT_OPEN, KW3_T.EVENT_MISC_ALARM_ILLEGAL_ENTRY, KW3_T.EVENT_MISC_TZ_ADD, KW3_T.EVENT_MISC_TZ_EDIT, KW3_T.EVENT_MISC_TZ_DEL, KW3_T.EVENT_MISC_GROUP_ADD, KW3_T.EVENT_MISC_GROUP_EDIT, KW3_T.EVENT_MISC_GROUP_DEL
                mUser_1_ID = CInt(RawDataMsg.GetInteger(10) And &H3FFFS)
                mLocation = CInt(RawDataMsg.GetInteger(12) And &HFFFS)
                mNoteID = CInt(RawDataMsg.GetInteger(14) And &HFFFS)
                mTZNo = CInt(RawDataMsg.Item(16))
                mGrpNo = CInt(RawDataMsg.Item(17))
                mBoxNo = RawDataMsg.Item(18) And &H3FS
                mUser_1_FN = RawDataMsg.GetString(20, 16)
                mUser_1_LN = RawDataMsg.GetString(36, 16)

            Case KW3_T.EVENT_BOOT_WBOOT, KW3_T.EVENT_BOOT_CBOOT
                ' Boot events carry one flag byte at offset 10; any value other than 1 clears
                ' mPOR_Flag.
                If (RawDataMsg.Item(10) = 1) Then
                    mPOR_Flag = True
                Else
                    mPOR_Flag = False
                End If
            ' System events carry no user: note ID word at 10, location word at 12, then
            ' time-zone, group and box bytes at 14, 15 and 16, all three unmasked.
            Case KW3_T.EVENT_SYS_AC_POWER_LOSS, KW3_T.EVENT_SYS_RAM_BATTERY_LOSS, KW3_T.EVENT_SYS_AC_SLAVE_POWER_LOSS, KW3_T.EVENT_SYS_SLAVE_BATTERY_FAIL, KW3_T.EVENT_SYS_SLAVE_BATTERY_LOW, KW3_T.EVENT_SYS_ARCHIVE_WARNING, KW3_T.EVENT_SYS_ALARM_PRINTER, KW3_T.EVENT_SYS_ALARM_COMM_LOST
                mNoteID = CInt(RawDataMsg.GetInteger(10) And &HFFFS)
                mLocation = CInt(RawDataMsg.GetInteger(12) And &HFFFS)
                mTZNo = CInt(RawDataMsg.Item(14))
                mGrpNo = CInt(RawDataMsg.Item(15))
                mBoxNo = CInt(RawDataMsg.Item(16))

            ' User alarm cancels reuse the user-event offsets for IDs and names, then take the
            ' alarm number from byte 53.
            Case KW3_T.EVENT_ALARM_CANCEL_USER
                mUser_1_ID = CInt(RawDataMsg.GetInteger(10) And &H3FFFS)
                mEffectedUserID = CInt(RawDataMsg.GetInteger(12) And &H3FFFS)
                mUser_1_FN = RawDataMsg.GetString(14, 16)
                mUser_1_LN = RawDataMsg.GetString(30, 16)
                'Get the Alarm no for migration
                mAlarmNo = CInt(RawDataMsg.Item(53)) And 31
            ' System cancels set only the alarm number, from byte 17; the user and name fields
            ' keep their earlier values.
            Case KW3_T.EVENT_ALARM_CANCEL_SYSTEM
                mAlarmNo = CInt(RawDataMsg.Item(17)) And 31
            ' The two text-only events each set just their string fields and change nothing else
            ' in the body.
            Case KW3_T.EVENT_KEY_NAME_2
                mKeyName2 = RawDataMsg.GetString(10, 8)
            Case KW3_T.EVENT_NOTE
                mNote1 = RawDataMsg.GetString(10, 40)
                mComment = RawDataMsg.GetString(50, 16)
            ' Database edits: byte 10 holds the edit type, the editing user sits at odd offset 11,
            ' the edited item's number at 13, and the change payload starts at 15, or at 14 for
            ' time-zone times.
            Case KW3_T.EVENT_DB_EDIT_USER, KW3_T.EVENT_DB_EDIT_KEY, KW3_T.EVENT_DB_EDIT_GROUP, KW3_T.EVENT_DB_EDIT_TZ, KW3_T.EVENT_DB_EDIT_RESTRICTION
                Dim DBChangeType As Integer
                DBChangeType = CInt(RawDataMsg.Item(10))
                ' Because the type is parked here, BuildEventDescriptor can rebuild the text
                ' later, and mClone carries it along with the rest of the record.
                mUser_3_ID = DBChangeType 'We need to pass this along some how and stack overflow strikes again
                mUser_1_ID = CInt(RawDataMsg.GetInteger(11) And &H3FFFS)
                ' CType to the enum does not check the value, so a byte outside KW3_DB_Edit_Type
                ' reaches Case Else and yields an empty description.
                mUser_3_FN = BuildDBChangeInfo(CType(DBChangeType, KW3_DB_Edit_Type), RawDataMsg)

                ' Unlike the 14-bit IDs elsewhere, the word at 13 is read unmasked and goes into
                ' the field that matches the edit target.
                Select Case mEventCode
                    Case KW3_T.EVENT_DB_EDIT_USER, KW3_T.EVENT_DB_EDIT_RESTRICTION
                        mEffectedUserID = CInt(RawDataMsg.GetInteger(13))
                    Case KW3_T.EVENT_DB_EDIT_KEY
                        mKeyNo = CInt(RawDataMsg.GetInteger(13))
                    Case KW3_T.EVENT_DB_EDIT_GROUP
                        mGrpNo = CInt(RawDataMsg.GetInteger(13))
                    Case KW3_T.EVENT_DB_EDIT_TZ
                        mTZNo = CInt(RawDataMsg.GetInteger(13))
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Clones the reference Trans record into this instance
    ''' </summary>
    ''' <param name="Trans">DB_Transaction - the DB_Trans record to copy from</param>
    ''' <remarks></remarks>
    Public Sub mClone(ByVal Trans As DB_Transaction)

        ' Copies field by field, so later assignments to Trans do not show up here. mKeyName2,
        ' mSKR_ErrorCode, mPOR_Flag, mPCChangeFlag and the multi-database fields are not copied
        ' and keep this instance's values. A Nothing argument throws a NullReferenceException at
        ' the first line.
        mKWTransactionID = Trans.mKWTransactionID
        mEventCode = Trans.mEventCode
        mDate = Trans.mDate
        mTime = Trans.mTime
        mInvalidTimeFlag = Trans.mInvalidTimeFlag
        mUser_1_ID = Trans.mUser_1_ID
        mUser_1_FN = Trans.mUser_1_FN
        mUser_1_LN = Trans.mUser_1_LN
        mUser_2_ID = Trans.mUser_2_ID
        mUser_2_FN = Trans.mUser_2_FN
        mUser_2_LN = Trans.mUser_2_LN
        mUser_3_ID = Trans.mUser_3_ID
        mUser_3_FN = Trans.mUser_3_FN
        mUser_3_LN = Trans.mUser_3_LN
        mEffectedUserID = Trans.mEffectedUserID
        mEffectedUserIDFlag = Trans.mEffectedUserIDFlag
        mNoteEnabled = Trans.mNoteEnabled
        mNoteID = Trans.mNoteID
        mWorkOrderNum = Trans.mWorkOrderNum
        mNote1 = Trans.mNote1
        mNote2 = Trans.mNote2
        mComment = Trans.mComment
        mKeyNo = Trans.mKeyNo
        mKeyName = Trans.mKeyName
        mLocation = Trans.mLocation
        mBoxNo = Trans.mBoxNo
        mTZNo = Trans.mTZNo
        mGrpNo = Trans.mGrpNo
        mAlarmNo = Trans.mAlarmNo
        mAlarmSlotNo = Trans.mAlarmSlotNo
        mAlarmKeyNo = Trans.mAlarmKeyNo
        mAlarmUserNo = Trans.mAlarmUserNo

    End Sub

    ''' <summary>
    ''' Resets all the DB_Trans members to thier default values
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Reset()
        ' Clears the same fields mClone copies. Strings become String.Empty rather than Nothing,
        ' as the constructor does for mWorkOrderNum. mKeyName2, mSKR_ErrorCode, mPOR_Flag and the
        ' multi-database fields are left as they were.
        mKWTransactionID = 0
        mEventCode = 0
        mDate = String.Empty
        mTime = String.Empty
        mInvalidTimeFlag = False
        mUser_1_ID = 0
        mUser_1_FN = String.Empty
        mUser_1_LN = String.Empty
        mUser_2_ID = 0
        mUser_2_FN = String.Empty
        mUser_2_LN = String.Empty
        mUser_3_ID = 0
        mUser_3_FN = String.Empty
        mUser_3_LN = String.Empty
        mEffectedUserID = 0
        mEffectedUserIDFlag = False
        mNoteEnabled = False
        mNoteID = 0
        mWorkOrderNum = String.Empty
        mNote1 = String.Empty
        mNote2 = String.Empty
        mComment = String.Empty
        mKeyNo = 0
        mKeyName = String.Empty
        mLocation = 0
        mBoxNo = 0
        mTZNo = 0
        mGrpNo = 0
        mAlarmNo = 0
        mAlarmSlotNo = 0
        mAlarmKeyNo = 0
        mAlarmUserNo = 0

    End Sub

    ''' <summary>
    ''' Rehydrates the tranaction structure for the header section from the raw msg structure.
    ''' </summary>
    ''' <param name="RawDataMsg">KWMsg - the RawMSG</param>
    ''' <remarks></remarks>
    Private Sub ReHydrateHdr(ByRef RawDataMsg As KWMsg)

        Dim tmpMInteger As Integer
        Dim theDate As Date
        Dim newDate As Date
        Dim mYear As Integer
        Dim mMonth As Integer
        Dim mDay As Integer
        Dim mHour As Integer
        Dim mMinute As Integer
        Dim mSec As Integer
        Dim OG_Time As Integer

        ' Header layout: byte 1 event code, word at 2 transaction number, packed date word at 5,
        ' packed time word at 7, seconds byte at 9; ReHydrate reads body fields from offset 10 on.
        mEventCode = RawDataMsg.Item(1)
        mKWTransactionID = RawDataMsg.GetInteger(2)
        OG_Time = RawDataMsg.GetInteger(5)
        mDay = (OG_Time) And &H1FS 'Most significant bit is invalid flag
        ' The date word packs the day in bits 0-4, the month in bits 5-8 and a year offset in bits
        ' 9-15; &H2C6F yields day 15, month 3 and year field 22.
        mMonth = (OG_Time And &H1E0S) >> 5
        mYear = (OG_Time And &HFE00) >> 9
        OG_Time = RawDataMsg.GetInteger(7)
        mHour = (OG_Time) And &H1FS 'Most significant bit is invalid flag
        ' The time word packs the hour in bits 0-4 and the minute in bits 5-10; &H032E gives hour
        ' 14 and minute 25.
        mMinute = (OG_Time And &H7E0S) >> 5
        ' The seconds byte uses 6 bits for the value and bit 7 for the invalid-time flag; &H9E
        ' gives 30 seconds with the flag set.
        tmpMInteger = RawDataMsg.Item(9)
        mSec = (tmpMInteger) And &H3FS 'Most significant bit is invalid flag

        'Check the with count flag in the message.
        If (tmpMInteger And &H80S) Then
            ' Reached when the masked value is nonzero; Option Strict Off lets an Integer act as
            ' the If condition.
            mInvalidTimeFlag = True
        Else
            mInvalidTimeFlag = False
        End If
        ' The 7-bit year field is an offset added to 2000.
        mYear = mYear + 2000
        ' The Date constructor throws ArgumentOutOfRangeException for out-of-range fields, such as
        ' month 0 or 13, a day past the month's end, an hour above 23 or minutes or seconds above
        ' 59. ReHydrate does not catch it, so the exception reaches its caller.
        newDate = New Date(mYear, mMonth, mDay, mHour, mMinute, mSec)
        theDate = newDate
        ' Both strings use the current culture's short date and long time patterns, so their text
        ' depends on machine settings.
        Me.mDate = theDate.ToShortDateString
        Me.mTime = theDate.ToLongTimeString

    End Sub

    ''' <summary>
    ''' Edit-type codes from byte 10 of database-edit messages, grouped by target: keys from 1, time
    ''' zones from 20, groups from 30, users from 40 and restrictions from 80. BuildDBChangeInfo
    ''' chooses its payload layout from them.
    ''' </summary>
    Public Enum KW3_DB_Edit_Type
        ' ****************Keys******************
        EK_ACCESS = 1
        EK_KEYNAME = 4
        EK_KEYNAME2 = 5
        EK_NOTE_ON = 6
        EK_NOTE_OFF = 7
        EK_SKR = 8
        ' ****************TZ******************
        ETZ_NAME = 20
        ETZ_TIME = 21
        ' ****************Group***************
        EG_NAME = 30
        EG_KEYS = 31
        EG_TYPE = 32
        ' ****************Users***************
        EU_FNAME = 40
        EU_LNAME = 41
        EU_ACCESS = 42
        EU_PIN = 43
        EU_MULTIKEY = 44
        EU_STARTDATE = 45
        EU_ENDDATE = 46
        EU_DEPT = 47
        ' old entries based on masks
        EU_RESTRICTION_ENABLE = 50
        EU_RESTRICTION_DISABLE = 51
        EU_CARDACCESS_ENABLE = 52
        EU_CARDACCESS_DISABLE = 53
        EU_BIO_ENABLE = 54
        EU_BIO_DISABLE = 55
        EU_EMERREL_ENABLE = 56
        EU_EMERREL_DISABLE = 57
        EU_ONETIME_ENABLE = 58
        EU_ONETIME_DISABLE = 59
        EU_INSTANTKEY_ENABLE = 60
        EU_INSTANTKEY_DISABLE = 61
        EU_PCBIO_ENABLE = 62
        EU_PCBIO_DISABLE = 63
        EU_DEACTIVATE_ENABLE = 64
        EU_DEAVTIVATE_DISABLE = 65
        EU_KEYPADLOGON_ENABLE = 66
        EU_KEYPADLOGON_DISABLE = 67
        EU_BIOMOD = 70
        EU_CARDMOD = 71
        ' ******************Restrictions****************
        ER_REST_ADD = 80
        ER_REST_DEL = 81
        ER_REST_EDIT = 82
    End Enum

    ''' <summary>
    ''' This is the raw event code table used to send events to the client.
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum KW3_T
        ''' <summary>
        ''' Codes come in blocks by category: user from 1, key from 16, multi-user key from 32, misc
        ''' from 48, boot from 96, system from 112, alarm cancel from 128, text-only from 144 and
        ''' database edit from 152. ReHydrate's cases follow these blocks.
        ''' </summary>
        EVENT_NULL_EVENT = 0
        EVENT_USER_LOGON = 1
        EVENT_USER_DELETE = 2
        EVENT_USER_ADD = 3
        EVENT_USER_EDIT = 4
        EVENT_USER_LOGON_DURESS = 5
        EVENT_USER_RESTRICTION_EDIT = 6

        EVENT_KEY_ADD = 16
        EVENT_KEY_RETURN = 17
        EVENT_KEY_REMOVE = 18
        EVENT_KEY_ALARM_ILLGL_REMOVAL = 19
        EVENT_KEY_REMOVE_REL_LOC = 20
        EVENT_KEY_EDIT = 21
        EVENT_KEY_REPLACE = 22
        EVENT_KEY_ALM_OVERDUE = 23
        EVENT_KEY_ALM_NOT_TAKEN = 24
        EVENT_KEY_DELETE = 25
        EVENT_KEY_REMOVE_EMERGENCY_REL = 26
        EVENT_KEY_ALM_NOT_RETURNED = 27
        EVENT_KEY_ALM_ILLGL_RETURN_NR = 28 'in this event location=0
        EVENT_KEY_ALM_RETURN_VIOLATION = 29 ' location = location of removal
        EVENT_KEY_ALM_RSVRD_KEY_OUT = 30

        EVENT_KEY_DUAL_USER_REMOVE = 32
        ''' <summary>
        ''' The _P2 and _P3 codes mark follow-up messages that carry the second and third user of a
        ''' dual or triple operation.
        ''' </summary>
        EVENT_KEY_DUAL_USER_REMOVE_P2 = 33
        EVENT_KEY_TRIP_USER_REMOVE = 34
        EVENT_KEY_TRIP_USER_REMOVE_P2 = 35
        EVENT_KEY_TRIP_USER_REMOVE_P3 = 36

        EVENT_KEY_DUAL_USER_RETURN = 37
        EVENT_KEY_DUAL_USER_RETURN_P2 = 38
        EVENT_KEY_TRIP_USER_RETURN = 39
        EVENT_KEY_TRIP_USER_RETURN_P2 = 40
        EVENT_KEY_TRIP_USER_RETURN_P3 = 41


        EVENT_MISC_TIME_SET = 48
        EVENT_MISC_DATE_SET = 49
        EVENT_MISC_DATABASE_DL = 51
        EVENT_MISC_SHORTED_LOCATION = 52
        EVENT_MISC_SHORTED_REMOVAL = 53
        EVENT_MISC_ILLEGAL_ACCESS = 54
        EVENT_MISC_ILLEGAL_KEY_REMOVAL = 55
        EVENT_MISC_INVALID_KEY_RETURN = 57
        EVENT_MISC_ALARM_DOOR_LEFT_OPEN = 58
        EVENT_MISC_ALARM_ILLEGAL_ENTRY = 59

        EVENT_MISC_TZ_ADD = 64
        EVENT_MISC_TZ_EDIT = 65
        EVENT_MISC_TZ_DEL = 66
        EVENT_MISC_GROUP_ADD = 67
        EVENT_MISC_GROUP_EDIT = 68
        EVENT_MISC_GROUP_DEL = 69


        EVENT_BOOT_WBOOT = 96
        EVENT_BOOT_CBOOT = 97

        EVENT_SYS_AC_POWER_LOSS = 112
        EVENT_SYS_RAM_BATTERY_LOSS = 113
        EVENT_SYS_AC_SLAVE_POWER_LOSS = 114
        EVENT_SYS_SLAVE_BATTERY_FAIL = 115
        EVENT_SYS_SLAVE_BATTERY_LOW = 116
        EVENT_SYS_ARCHIVE_WARNING = 117
        EVENT_SYS_ALARM_PRINTER = 118
        EVENT_SYS_ALARM_COMM_LOST = 119

        EVENT_ALARM_CANCEL_USER = 128
        EVENT_ALARM_CANCEL_SYSTEM = 129

        EVENT_NOTE = 144
        EVENT_KEY_NAME_2 = 145

        EVENT_DB_EDIT_USER = 152
        EVENT_DB_EDIT_KEY = 153
        EVENT_DB_EDIT_GROUP = 154
        EVENT_DB_EDIT_TZ = 155
        EVENT_DB_EDIT_RESTRICTION = 156

    End Enum

    ''' <summary>
    ''' The events an e-mail alert is sent for, by the cabinet's event codes; the same events
    ''' BuildEMailAlertDescriptor writes a message for.
    ''' </summary>
    Public Enum EventCodeList
        ''' <summary>
        ''' Each member takes its value from KW3_T, so a raw mEventCode can be compared with or cast
        ''' to this enum directly.
        ''' </summary>
        AccessGrantedKey = KW3_T.EVENT_KEY_REMOVE
        ReRmvWithLOut = KW3_T.EVENT_KEY_DUAL_USER_REMOVE
        ReRmvMultiWithLOut = KW3_T.EVENT_KEY_TRIP_USER_REMOVE
        RetKeyOverMaxAllowableOut = KW3_T.EVENT_KEY_RETURN
        ReRtnWithLOutCodeOne = KW3_T.EVENT_KEY_DUAL_USER_RETURN
        ReRtnMulkeyWithLoutCodeOne = KW3_T.EVENT_KEY_TRIP_USER_RETURN
        KeyOverDue = KW3_T.EVENT_KEY_ALM_OVERDUE
        KeyNotTaken = KW3_T.EVENT_KEY_ALM_NOT_TAKEN
        DoorLeftOpen = KW3_T.EVENT_MISC_ALARM_DOOR_LEFT_OPEN
        IllegalEntry = KW3_T.EVENT_MISC_ALARM_ILLEGAL_ENTRY
        IllegalAccess = KW3_T.EVENT_MISC_ILLEGAL_ACCESS
        IllegalKeyReturn = KW3_T.EVENT_KEY_ALM_ILLGL_RETURN_NR
        ProblemKey = KW3_T.EVENT_KEY_ALARM_ILLGL_REMOVAL
        CancelAlarm = KW3_T.EVENT_ALARM_CANCEL_USER
        AcPowerLoss = KW3_T.EVENT_SYS_AC_POWER_LOSS
        AcPowerDown = KW3_T.EVENT_SYS_AC_SLAVE_POWER_LOSS
        ReRtnMulKeyWithoutRmvCodeTwo = KW3_T.EVENT_KEY_ALM_RETURN_VIOLATION
    End Enum

    ''' <summary>
    ''' Returns old&gt;new text for a database edit, read from the payload of RawDataMsg, with
    ''' localized labels from gf_Get_GlobalString. The byte layout depends on the edit type, and
    ''' unlisted types return an empty string.
    ''' </summary>
    Private Function BuildDBChangeInfo(ByVal DBEditType As KW3_DB_Edit_Type, ByVal RawDataMsg As KWMsg) As String

        Dim tmpM1Integer As Integer
        Dim tmpM2Integer As Integer
        Dim tmpM3Integer As Integer

        Dim OldDesc As String
        Dim NewDesc As String
        Dim FullDesc As String
        Dim tmpS1String As String
        Dim tmpS2String As String
        Dim tmpS3String As String
        Dim aDateTime As Date
        Dim time1 As Date
        Dim TZ1 As DB_TZ_Record
        'Build a string that indicates the variable that was changed, its old value, and its new value.
        Select Case DBEditType

            Case KW3_DB_Edit_Type.EG_TYPE
                tmpM1Integer = RawDataMsg.Item(15) And &H3S
                ' Byte 15 packs the old group type in bits 0-1 and the new one in bits 2-3; &H06
                ' gives old 2 and new 1. A value of 3 matches no case, leaves that side unset, and
                ' & prints it as empty.
                tmpM2Integer = (RawDataMsg.Item(15) And &HCS) >> 2

                Select Case tmpM1Integer
                    Case 0
                        OldDesc = gf_Get_GlobalString("3100")
                    Case 1
                        OldDesc = gf_Get_GlobalString("3101")
                    Case 2
                        OldDesc = gf_Get_GlobalString("3102")
                End Select

                Select Case tmpM2Integer
                    Case 0
                        NewDesc = gf_Get_GlobalString("3100")
                    Case 1
                        NewDesc = gf_Get_GlobalString("3101")
                    Case 2
                        NewDesc = gf_Get_GlobalString("3102")
                End Select

                FullDesc = OldDesc & ">" & NewDesc

                'The following items are simply string format changes.
            Case KW3_DB_Edit_Type.EK_KEYNAME, KW3_DB_Edit_Type.EK_KEYNAME2, KW3_DB_Edit_Type.ETZ_NAME, KW3_DB_Edit_Type.EG_NAME, KW3_DB_Edit_Type.EU_FNAME, KW3_DB_Edit_Type.EU_LNAME
                ' Names are fixed 16-character fields, the old one at 15 and the new one at 31.
                ' FullDesc starts unset, so the result is just old>new.
                OldDesc = RawDataMsg.GetString(15, 16)
                NewDesc = RawDataMsg.GetString(15 + 16, 16)
                FullDesc = FullDesc & OldDesc.ToString & ">" & NewDesc.ToString

                'The following items require no value change.
            Case KW3_DB_Edit_Type.EK_SKR, KW3_DB_Edit_Type.EU_ACCESS, KW3_DB_Edit_Type.EU_DEPT
                ' The old value is byte 15 and the new value byte 16, printed as plain numbers; an
                ' access change from 2 to 5 gives L2>L5.
                tmpM1Integer = RawDataMsg.Item(15)
                tmpM2Integer = RawDataMsg.Item(16)
                Select Case DBEditType
                    Case KW3_DB_Edit_Type.EU_ACCESS
                        FullDesc = "L" & tmpM1Integer.ToString & ">" & "L" & tmpM2Integer.ToString
                    Case KW3_DB_Edit_Type.EU_DEPT
                        FullDesc = "Dept." & tmpM1Integer.ToString & ">" & "Dept." & tmpM2Integer.ToString
                    Case KW3_DB_Edit_Type.EK_SKR
                        ' gf_GetSKRDescriptor turns both SKR codes into text.
                        FullDesc = gf_GetSKRDescriptor(tmpM1Integer) & ">" & gf_GetSKRDescriptor(tmpM2Integer)
                End Select

            Case KW3_DB_Edit_Type.EK_ACCESS
                ' Only the low 2 bits of each byte count, and values 0 to 2 map to text; a byte 15
                ' of &H05 gives 1.
                tmpM1Integer = RawDataMsg.Item(15) And &H3S
                tmpM2Integer = RawDataMsg.Item(16) And &H3S
                Select Case tmpM1Integer
                    Case 0
                        OldDesc = gf_Get_GlobalString("3104")
                    Case 1
                        OldDesc = gf_Get_GlobalString("3105")
                    Case 2
                        OldDesc = gf_Get_GlobalString("3106")
                End Select

                Select Case tmpM2Integer
                    Case 0
                        NewDesc = gf_Get_GlobalString("3104")
                    Case 1
                        NewDesc = gf_Get_GlobalString("3105")
                    Case 2
                        NewDesc = gf_Get_GlobalString("3106")
                End Select

                FullDesc = OldDesc & ">" & NewDesc

            Case KW3_DB_Edit_Type.ETZ_TIME
                ' One DB_TZ_Record serves both sides. The old zone is formatted into OldDesc
                ' before bytes 21-26 overwrite it, so the two halves must stay in this order.
                ' mTZ_No is set once and shared.
                TZ1 = New DB_TZ_Record

                TZ1.mTZ_No = RawDataMsg.Item(14)
                TZ1.mStartHr = RawDataMsg.Item(15)
                TZ1.mEndHr = RawDataMsg.Item(16)
                TZ1.mStartMin = RawDataMsg.Item(17)
                TZ1.mEndMin = RawDataMsg.Item(18)
                TZ1.mTypeTimeDuration = CBool(RawDataMsg.Item(19) And &H1S)
                ' Byte 19 holds the duration flag in bit 0 and sub-duration hours in bits 3-7, so
                ' &H29 gives flag True and 5 hours; byte 20 keeps 6 bits of minutes.
                TZ1.mTZ_SubDuration_Hr = (RawDataMsg.Item(19) And &HF8S) >> 3
                TZ1.mTZ_SubDuration_Mn = RawDataMsg.Item(20) And &H3FS
                OldDesc = TZ1.BuildFormatedString

                ' The new values repeat the same 6-byte layout, six bytes later.
                TZ1.mStartHr = RawDataMsg.Item(21)
                TZ1.mEndHr = RawDataMsg.Item(22)
                TZ1.mStartMin = RawDataMsg.Item(23)
                TZ1.mEndMin = RawDataMsg.Item(24)
                TZ1.mTypeTimeDuration = CBool(RawDataMsg.Item(25) And &H1S)
                TZ1.mTZ_SubDuration_Hr = (RawDataMsg.Item(25) And &HF8S) >> 3
                TZ1.mTZ_SubDuration_Mn = RawDataMsg.Item(26) And &H3FS
                NewDesc = TZ1.BuildFormatedString

                FullDesc = OldDesc & ">" & NewDesc
            Case KW3_DB_Edit_Type.EG_KEYS
                ' Reads up to eight 3-byte entries from offset 15, each a key-number word then an
                ' action byte where 1 prints '+' and anything else '-'. Entries with key 0 are
                ' skipped, so key 12 added and key 7 removed give '+12 -7 ' with a trailing space.
                Dim count As Integer = 0
                Do
                    tmpM1Integer = RawDataMsg.GetInteger(((count) * 3) + 15)
                    tmpM2Integer = RawDataMsg.Item(((count) * 3) + 17)
                    If tmpM1Integer > 0 Then
                        If tmpM2Integer = 1 Then
                            tmpS2String = "+"
                        Else : tmpS2String = "-"
                        End If
                        OldDesc = OldDesc & tmpS2String & tmpM1Integer.ToString & " "
                    End If
                    count += 1
                Loop Until count > 7
                ' When no entry has a nonzero key, OldDesc was never assigned and Nothing is
                ' returned; the & in BuildEventDescriptor treats it as empty.
                FullDesc = OldDesc

            Case KW3_DB_Edit_Type.EU_STARTDATE, KW3_DB_Edit_Type.EU_ENDDATE
                ' Dates use the header's date packing. A day of 0 marks an unset date and prints
                ' the 3107 string instead of building a Date.
                tmpM1Integer = RawDataMsg.GetInteger(15) And &H1FS
                If tmpM1Integer > 0 Then
                    tmpM3Integer = ((RawDataMsg.GetInteger(15) And &HFE00) >> 9) + 2000
                    tmpM2Integer = (RawDataMsg.GetInteger(15) And &H1E0S) >> 5
                    aDateTime = New Date(tmpM3Integer, tmpM2Integer, tmpM1Integer, 0, 0, 0)
                    OldDesc = aDateTime.ToShortDateString
                Else : OldDesc = gf_Get_GlobalString("3107")
                End If
                ' The new date comes from the word at 17 by the same rule; a nonzero day with an
                ' out-of-range month makes New Date throw.
                tmpM1Integer = RawDataMsg.GetInteger(17) And &H1FS
                If tmpM1Integer > 0 Then
                    tmpM3Integer = ((RawDataMsg.GetInteger(17) And &HFE00) >> 9) + 2000
                    tmpM2Integer = (RawDataMsg.GetInteger(17) And &H1E0S) >> 5
                    time1 = New Date(tmpM3Integer, tmpM2Integer, tmpM1Integer, 0, 0, 0)
                    NewDesc = time1.ToShortDateString
                Else : NewDesc = gf_Get_GlobalString("3107")
                End If
                FullDesc = OldDesc & ">" & NewDesc


            Case KW3_DB_Edit_Type.EU_PIN
                FullDesc = ""

            Case KW3_DB_Edit_Type.EU_MULTIKEY
                ' Bit 4 (&H10) of bytes 15 and 16 flags the old and new sides. When both flags are
                ' set the 3553 text is used; when only the old one is set, FullDesc stays unset.
                If RawDataMsg.Item(15) And &H10S Then
                    ' first byte says delete, then make sure we are deleting from both places.
                    If RawDataMsg.Item(16) And &H10S Then
                        FullDesc = gf_Get_GlobalString("3553") ' Users is not  associated with multiple keys.
                    End If
                Else
                    If RawDataMsg.Item(16) And &H10S Then ' Deleting from the wrong actual place
                        FullDesc = gf_Get_GlobalString("3554") ' Error in format
                    Else
                        ' With neither flag set, the low nibble of each byte is the count and 0
                        ' prints the 2605 text; bytes &H03 and &H05 give 3>5.
                        tmpM1Integer = RawDataMsg.Item(15) And &HFS
                        If tmpM1Integer > 0 Then
                            OldDesc = tmpM1Integer.ToString
                        Else : OldDesc = gf_Get_GlobalString("2605")
                        End If
                        tmpM2Integer = RawDataMsg.Item(16) And &HFS
                        If tmpM2Integer > 0 Then
                            NewDesc = tmpM2Integer.ToString
                        Else : NewDesc = gf_Get_GlobalString("2605")
                        End If
                        FullDesc = OldDesc & ">" & NewDesc
                    End If

                End If

            Case KW3_DB_Edit_Type.EU_CARDMOD
                FullDesc = gf_Get_GlobalString("3108") 'Card  Modified
            Case KW3_DB_Edit_Type.ER_REST_ADD, KW3_DB_Edit_Type.ER_REST_DEL, KW3_DB_Edit_Type.ER_REST_EDIT

                ' Each restriction block is 4 bytes, old at 15 and new at 19. Bit 7 of the first
                ' byte picks the enable or disable label, the word's low 12 bits give the number,
                ' the third byte's low 7 bits the start time, and the fourth byte is a day mask
                ' for GetDowString.
                If RawDataMsg.Item(15) And &H80S Then
                    tmpS1String = gf_Get_GlobalString("3255") & ":" ' Enable
                Else
                    tmpS1String = gf_Get_GlobalString("3256") & ":" ' Disable
                End If

                tmpM1Integer = RawDataMsg.GetInteger(15) And &HFFFS
                tmpM2Integer = RawDataMsg.Item(17) And &H7FS
                tmpS3String = gf_Get_GlobalString("1059") & ":" ' Start Time
                OldDesc = tmpS1String & tmpM1Integer.ToString & " " & tmpS3String & tmpM2Integer.ToString
                tmpM2Integer = RawDataMsg.Item(18)
                tmpS3String = gf_Get_GlobalString("1060") & ":"
                tmpS2String = tmpS3String & GetDowString(tmpM2Integer)
                OldDesc = OldDesc & " " & tmpS2String
                If RawDataMsg.Item(19) And &H80S Then
                    tmpS1String = gf_Get_GlobalString("3255") & ":" ' Enable
                Else
                    tmpS1String = gf_Get_GlobalString("3256") & ":" ' Disable
                End If
                tmpM1Integer = RawDataMsg.GetInteger(19) And &HFFFS
                tmpM2Integer = RawDataMsg.Item(21) And &H7FS
                tmpS3String = gf_Get_GlobalString("1059") & ":" ' Start Time
                NewDesc = tmpS1String & tmpM1Integer.ToString & " " & tmpS3String & tmpM2Integer.ToString
                tmpM2Integer = RawDataMsg.Item(22)
                tmpS3String = gf_Get_GlobalString("1060") & ":"
                tmpS2String = tmpS3String & GetDowString(tmpM2Integer)
                NewDesc = NewDesc & " " & tmpS2String
                ' An add shows only the new block, a delete only the old block, and an edit shows
                ' both as old>new.
                Select Case DBEditType
                    Case KW3_DB_Edit_Type.ER_REST_ADD
                        FullDesc = NewDesc
                    Case KW3_DB_Edit_Type.ER_REST_DEL
                        FullDesc = OldDesc
                    Case KW3_DB_Edit_Type.ER_REST_EDIT
                        FullDesc = OldDesc & ">" & NewDesc
                End Select

            ' These flag-style edits, EU_BIOMOD and every unlisted type, including
            ' EU_PCBIO_DISABLE and both deactivate values, give an empty description.
            Case KW3_DB_Edit_Type.EK_NOTE_ON, KW3_DB_Edit_Type.EK_NOTE_OFF, KW3_DB_Edit_Type.EU_RESTRICTION_ENABLE, KW3_DB_Edit_Type.EU_RESTRICTION_DISABLE, KW3_DB_Edit_Type.EU_CARDACCESS_ENABLE, KW3_DB_Edit_Type.EU_CARDACCESS_DISABLE, KW3_DB_Edit_Type.EU_BIO_ENABLE, KW3_DB_Edit_Type.EU_BIO_DISABLE, KW3_DB_Edit_Type.EU_EMERREL_ENABLE, KW3_DB_Edit_Type.EU_EMERREL_DISABLE, KW3_DB_Edit_Type.EU_ONETIME_ENABLE, KW3_DB_Edit_Type.EU_ONETIME_DISABLE, _
                KW3_DB_Edit_Type.EU_INSTANTKEY_ENABLE, KW3_DB_Edit_Type.EU_INSTANTKEY_DISABLE, KW3_DB_Edit_Type.EU_PCBIO_ENABLE, KW3_DB_Edit_Type.EU_KEYPADLOGON_ENABLE, KW3_DB_Edit_Type.EU_KEYPADLOGON_DISABLE
                FullDesc = ""
            Case KW3_DB_Edit_Type.EU_BIOMOD
                FullDesc = ""
            Case Else : FullDesc = ""

        End Select
        Return FullDesc
    End Function


    ''' <summary>
    ''' Builds a one-line summary: the event text from gf_GetEventDescriptor plus a suffix chosen by
    ''' mEventCode. It reads fields set by ReHydrate or mClone; a time-zone edit for zone 4 gives
    ''' the preamble followed by '-&gt;4'.
    ''' </summary>
    Public Function BuildEventDescriptor() As String


        Dim tmpDescriptor As String

        'First build the preamble.
        tmpDescriptor = gf_GetEventDescriptor(mEventCode)

        ' Now give other detail:
        Select Case mEventCode
            ' For those events that may have an effected user id, add that Item(here
            Case 2, 3, 4, 6 ' events with an effected User IE Delete adds, edits and user login result
                ' The literals 2, 3, 4 and 6 equal USER_DELETE, USER_ADD, USER_EDIT and
                ' USER_RESTRICTION_EDIT in KW3_T; logon codes 1 and 5 get no suffix.
                tmpDescriptor = tmpDescriptor & "->" & CStr(mEffectedUserID)
                ' For events caused by the DB editing conditions.
            Case KW3_T.EVENT_MISC_TZ_ADD, KW3_T.EVENT_MISC_TZ_EDIT, KW3_T.EVENT_MISC_TZ_DEL
                tmpDescriptor = tmpDescriptor & "->" & CStr(mTZNo)
            Case KW3_T.EVENT_MISC_GROUP_ADD, KW3_T.EVENT_MISC_GROUP_EDIT, KW3_T.EVENT_MISC_GROUP_DEL
                tmpDescriptor = tmpDescriptor & "->" & CStr(mGrpNo)
            Case KW3_T.EVENT_ALARM_CANCEL_USER, KW3_T.EVENT_ALARM_CANCEL_SYSTEM
                ' gf_GetAlmDescriptor, called with 0 as its second argument, turns the alarm
                ' number into text, which is wrapped in angle brackets.
                tmpDescriptor = tmpDescriptor & "<" & gf_GetAlmDescriptor(mAlarmNo, 0) & ">"
            ' This empty case leaves the preamble unchanged, the same result as an unmatched code.
            Case KW3_T.EVENT_KEY_DUAL_USER_REMOVE, KW3_T.EVENT_KEY_TRIP_USER_REMOVE

            Case KW3_T.EVENT_KEY_ALARM_ILLGL_REMOVAL
                ' Box and slot come from mBoxNo and mLocation, for example ' Box->2 Slot->15'.
                tmpDescriptor = tmpDescriptor & " Box->" & mBoxNo.ToString & " Slot->" & mLocation.ToString
            Case KW3_T.EVENT_DB_EDIT_USER, KW3_T.EVENT_DB_EDIT_KEY, KW3_T.EVENT_DB_EDIT_RESTRICTION, KW3_T.EVENT_DB_EDIT_GROUP, KW3_T.EVENT_DB_EDIT_TZ
                ' Database edits replace the preamble outright. The edit type ReHydrate stored in
                ' mUser_3_ID picks the text, and the change text from mUser_3_FN follows a colon.
                tmpDescriptor = gf_GetDBChangeDecriptor(CType(mUser_3_ID, KW3_DB_Edit_Type))
                ' Append the change info.
                tmpDescriptor = tmpDescriptor & ":" & mUser_3_FN
        End Select

        Return tmpDescriptor

    End Function

    ''' <summary>
    ''' Only mWorkOrderNum is set here; other string fields stay Nothing until ReHydrate, mClone or
    ''' Reset assigns them, and VB's &amp; and &lt;&gt; treat Nothing as an empty string.
    ''' </summary>
    Public Sub New()
        mWorkOrderNum = String.Empty
    End Sub


    ''' <summary>
    ''' Builds a d-o-w string for case changes that indicate restriction edits.
    ''' </summary>
    ''' <param name="iDOW"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetDowString(ByVal iDOW As Integer) As String

        ' Starts from seven dashes and overwrites position 1 for bit 6 (&H40) through position 7
        ' for bit 0; &H41 replaces only the first and last positions.
        Dim tmpDescriptor As String
        'M F W T F S S
        tmpDescriptor = "-------"
        If (iDOW And &H40S) Then
            ' The Mid statement replaces exactly one character, so only the first character of
            ' each looked-up string is used.
            Mid(tmpDescriptor, 1, 1) = gf_Get_GlobalString("1040")
        End If
        If (iDOW And &H20S) Then
            Mid(tmpDescriptor, 2, 1) = gf_Get_GlobalString("1041")
        End If
        If (iDOW And &H10S) Then
            Mid(tmpDescriptor, 3, 1) = gf_Get_GlobalString("1042")
        End If
        If (iDOW And &H8S) Then
            Mid(tmpDescriptor, 4, 1) = gf_Get_GlobalString("1043")
        End If
        If (iDOW And &H4S) Then
            Mid(tmpDescriptor, 5, 1) = gf_Get_GlobalString("1044")
        End If
        If (iDOW And &H2S) Then
            Mid(tmpDescriptor, 6, 1) = gf_Get_GlobalString("1045")
        End If
        If (iDOW And &H1S) Then
            Mid(tmpDescriptor, 7, 1) = gf_Get_GlobalString("1046")
        End If
        GetDowString = tmpDescriptor

    End Function

    ''' <summary>
    ''' Builds a multi-line alert: 39-asterisk rules frame a centered upper-case title and the date
    ''' and time, followed by label rows padded to 20 characters, a colon and a value. Codes without
    ''' a case leave tmpKey unassigned, so the function returns Nothing; the handled codes are the
    ''' EventCodeList set.
    ''' </summary>
    Public Function BuildEMailAlertDescriptor() As String

        Dim tmpDescriptor As String
        Dim tmpBoxString As String
        Dim tmpD1String As String
        Dim tmpD2String As String
        Dim tmpD3String As String
        Dim tmpSLONGString As String
        Dim tmpSString As String
        Dim tmpUsersString As String
        Dim tmpKey As String

        'First build the preamble.

        Select Case mEventCode

            Case KW3_T.EVENT_KEY_REMOVE, KW3_T.EVENT_KEY_DUAL_USER_REMOVE, KW3_T.EVENT_KEY_TRIP_USER_REMOVE
                ' Date and time arrive already formatted by ReHydrateHdr.
                tmpSLONGString = mDate & " " & mTime
                Select Case mEventCode
                    Case KW3_T.EVENT_KEY_REMOVE
                        tmpUsersString = mUser_1_FN & " " & mUser_1_LN
                    Case KW3_T.EVENT_KEY_DUAL_USER_REMOVE
                        ' Dual and triple removals put the users on one line separated by commas
                        ' and end it with a newline, so a blank line follows the Users row; a
                        ' single removal adds no newline.
                        tmpUsersString = mUser_1_FN & " " & mUser_1_LN & ","
                        tmpUsersString = tmpUsersString & mUser_2_FN & " " & mUser_2_LN & vbNewLine
                    Case KW3_T.EVENT_KEY_TRIP_USER_REMOVE
                        tmpUsersString = mUser_1_FN & " " & mUser_1_LN & ","
                        tmpUsersString = tmpUsersString & mUser_2_FN & " " & mUser_2_LN & ","
                        tmpUsersString = tmpUsersString & mUser_3_FN & " " & mUser_3_LN & vbNewLine
                End Select


                tmpKey = "***************************************" & vbNewLine

                tmpSString = gf_Get_GlobalString("1338") 'KEY RETURNED
                tmpSString = tmpSString.ToUpper

                tmpD1String = CenterDescriptor(tmpSString) & vbNewLine

                tmpKey = tmpKey & tmpD1String
                tmpD1String = CenterDescriptor(tmpSLONGString) & vbNewLine
                tmpKey = tmpKey & tmpD1String

                tmpKey = tmpKey & "***************************************" & vbNewLine


                tmpSString = gf_Get_GlobalString("1173") 'Key Number
                tmpSString = tmpSString.PadRight(20)

                ' PadKeyNo_4_Char zero-pads key numbers to four digits, so 7 prints as 0007.
                tmpKey = tmpKey & tmpSString & ":" & PadKeyNo_4_Char(mKeyNo.ToString) & vbNewLine
                tmpSString = gf_Get_GlobalString("1260") ' Key Name
                tmpSString = tmpSString.PadRight(20)
                tmpKey = tmpKey & tmpSString & ":" & mKeyName & vbNewLine

                tmpSString = gf_Get_GlobalString("3250") ' Users
                tmpSString = tmpSString.PadRight(20)
                tmpKey = tmpKey & tmpSString & ":" & tmpUsersString & vbNewLine

                ' The notes block appears only when mNoteEnabled is True, and each line in it only
                ' when its field is non-empty; a Nothing field compares equal to an empty string
                ' in VB and is skipped too.
                If mNoteEnabled Then
                    tmpKey = tmpKey & vbNewLine
                    tmpKey = tmpKey & "***************************************" & vbNewLine
                    tmpSString = gf_Get_GlobalString("2210") 'Notes:
                    tmpKey = tmpKey & CenterDescriptor(tmpSString) & vbNewLine
                    tmpKey = tmpKey & "***************************************" & vbNewLine
                    If mWorkOrderNum <> "" Then
                        tmpD2String = gf_Get_GlobalString("2063") ' Work Ord. No
                        tmpD2String = tmpD2String.PadRight(20)
                        tmpD2String = tmpD2String & ":" & mWorkOrderNum & vbNewLine
                        tmpKey = tmpKey & tmpD2String
                    End If

                    If mNote1 <> "" Then
                        tmpD2String = gf_Get_GlobalString("2062") ' Note 1
                        tmpD2String = tmpD2String.PadRight(20)
                        tmpD2String = tmpD2String & ":" & mNote1 & vbNewLine
                        tmpKey = tmpKey & tmpD2String
                    End If

                    If mNote2 <> "" Then
                        tmpD2String = gf_Get_GlobalString("0624") 'Note 2
                        tmpD2String = tmpD2String.PadRight(20)
                        tmpD2String = tmpD2String & ":" & mNote2 & vbNewLine
                        tmpKey = tmpKey & tmpD2String
                    End If

                    If (mComment <> "") Then
                        tmpD2String = gf_Get_GlobalString("3251") 'Comment
                        tmpD2String = tmpD2String.PadRight(20)
                        tmpD2String = tmpD2String & ":" & mComment & vbNewLine
                        tmpKey = tmpKey & tmpD2String
                    End If
                End If

            Case KW3_T.EVENT_KEY_RETURN, KW3_T.EVENT_KEY_DUAL_USER_RETURN, KW3_T.EVENT_KEY_TRIP_USER_RETURN
                tmpSLONGString = mDate & " " & mTime
                Select Case mEventCode
                    Case KW3_T.EVENT_KEY_RETURN
                        tmpUsersString = mUser_1_FN & " " & mUser_1_LN
                    Case KW3_T.EVENT_KEY_DUAL_USER_RETURN
                        ' Returns put each user on its own line, unlike the comma-separated
                        ' removal list.
                        tmpUsersString = mUser_1_FN & " " & mUser_1_LN & vbNewLine
                        tmpUsersString = tmpUsersString & mUser_2_FN & " " & mUser_2_LN & vbNewLine
                    Case KW3_T.EVENT_KEY_TRIP_USER_RETURN
                        tmpUsersString = mUser_1_FN & " " & mUser_1_LN & vbNewLine
                        tmpUsersString = tmpUsersString & mUser_2_FN & " " & mUser_2_LN & vbNewLine
                        tmpUsersString = tmpUsersString & mUser_3_FN & " " & mUser_3_LN & vbNewLine
                End Select


                tmpKey = "***************************************" & vbNewLine

                tmpSString = gf_Get_GlobalString("1342") 'KEY RTN VIOLATION
                tmpSString = tmpSString.ToUpper

                tmpD1String = CenterDescriptor(tmpSString) & vbNewLine

                tmpKey = tmpKey & tmpD1String

                tmpD1String = CenterDescriptor(tmpSLONGString) & vbNewLine

                tmpKey = tmpKey & tmpD1String

                tmpKey = tmpKey & "***************************************" & vbNewLine


                tmpSString = gf_Get_GlobalString("1173") 'Key Number
                tmpSString = tmpSString.PadRight(20)

                tmpKey = tmpKey & tmpSString & ":" & PadKeyNo_4_Char(mKeyNo.ToString) & vbNewLine
                tmpSString = gf_Get_GlobalString("1260") ' Key Name
                tmpSString = tmpSString.PadRight(20)
                tmpKey = tmpKey & tmpSString & ":" & mKeyName & vbNewLine

                tmpSString = gf_Get_GlobalString("3250") ' Users
                tmpSString = tmpSString.PadRight(20)
                tmpKey = tmpKey & tmpSString & ":" & tmpUsersString & vbNewLine

                ' Same conditional notes block as for removals.
                If mNoteEnabled Then
                    tmpKey = tmpKey & vbNewLine
                    tmpKey = tmpKey & "***************************************" & vbNewLine
                    tmpSString = gf_Get_GlobalString("2210") 'Notes:
                    tmpKey = tmpKey & CenterDescriptor(tmpSString) & vbNewLine
                    tmpKey = tmpKey & "***************************************" & vbNewLine
                    If mWorkOrderNum <> "" Then
                        tmpD2String = gf_Get_GlobalString("2063") ' Work Ord. No
                        tmpD2String = tmpD2String.PadRight(20)
                        tmpD2String = tmpD2String & ":" & mWorkOrderNum & vbNewLine
                        tmpKey = tmpKey & tmpD2String
                    End If

                    If mNote1 <> "" Then
                        tmpD2String = gf_Get_GlobalString("2062") ' Note 1
                        tmpD2String = tmpD2String.PadRight(20)
                        tmpD2String = tmpD2String & ":" & mNote1 & vbNewLine
                        tmpKey = tmpKey & tmpD2String
                    End If

                    If mNote2 <> "" Then
                        tmpD2String = gf_Get_GlobalString("0624") 'Note 2
                        tmpD2String = tmpD2String.PadRight(20)
                        tmpD2String = tmpD2String & ":" & mNote2 & vbNewLine
                        tmpKey = tmpKey & tmpD2String
                    End If

                    If (mComment <> "") Then
                        tmpD2String = gf_Get_GlobalString("3251") 'Comment
                        tmpD2String = tmpD2String.PadRight(20)
                        tmpD2String = tmpD2String & ":" & mComment & vbNewLine
                        tmpKey = tmpKey & tmpD2String
                    End If
                End If


            ' Overdue and not-taken alerts each show one user with the key number and key name.
            Case KW3_T.EVENT_KEY_ALM_OVERDUE
                tmpSLONGString = mDate & " " & mTime
                tmpUsersString = mUser_1_FN & " " & mUser_1_LN & vbNewLine
                tmpD1String = mKeyName & "(" & PadKeyNo_4_Char(mKeyNo.ToString) & ")"
                tmpKey = "***************************************" & vbNewLine

                tmpSString = gf_Get_GlobalString("3252") '"Alarm" Cancelled
                tmpSString = tmpSString.ToUpper

                tmpD1String = CenterDescriptor(tmpSString) & vbNewLine

                tmpKey = tmpKey & tmpD1String

                tmpD1String = CenterDescriptor(tmpSLONGString) & vbNewLine

                tmpKey = tmpKey & tmpD1String

                tmpKey = tmpKey & "***************************************" & vbNewLine

                tmpSString = gf_Get_GlobalString("1173") 'Key Number
                tmpSString = tmpSString.PadRight(20)
                tmpKey = tmpKey & tmpSString & ":" & PadKeyNo_4_Char(mKeyNo.ToString) & vbNewLine
                tmpSString = gf_Get_GlobalString("1260") ' Key Name
                tmpSString = tmpSString.PadRight(20)
                tmpKey = tmpKey & tmpSString & ":" & mKeyName & vbNewLine

                tmpSString = gf_Get_GlobalString("3250") 'Users
                tmpSString = tmpSString.PadRight(20)
                tmpKey = tmpKey & tmpSString & ":" & tmpUsersString & vbNewLine


            Case KW3_T.EVENT_KEY_ALM_NOT_TAKEN
                tmpSLONGString = mDate & " " & mTime
                tmpUsersString = mUser_1_FN & " " & mUser_1_LN & vbNewLine
                tmpD1String = mKeyName & "(" & PadKeyNo_4_Char(mKeyNo.ToString) & ")"
                tmpKey = "***************************************" & vbNewLine

                tmpSString = gf_Get_GlobalString("1303") 'Key Not Taken
                tmpSString = tmpSString.ToUpper

                tmpD1String = CenterDescriptor(tmpSString) & vbNewLine

                tmpKey = tmpKey & tmpD1String

                tmpD1String = CenterDescriptor(tmpSLONGString) & vbNewLine

                tmpKey = tmpKey & tmpD1String

                tmpKey = tmpKey & "***************************************" & vbNewLine

                tmpSString = gf_Get_GlobalString("1173") 'Key Number
                tmpSString = tmpSString.PadRight(20)
                tmpKey = tmpKey & tmpSString & ":" & PadKeyNo_4_Char(mKeyNo.ToString) & vbNewLine
                tmpSString = gf_Get_GlobalString("1260") ' Key Name
                tmpSString = tmpSString.PadRight(20)
                tmpKey = tmpKey & tmpSString & ":" & mKeyName & vbNewLine

                tmpSString = gf_Get_GlobalString("3250") 'Users
                tmpSString = tmpSString.PadRight(20)
                tmpKey = tmpKey & tmpSString & ":" & tmpUsersString & vbNewLine

            ' Door alerts show the box number and a single user row.
            Case KW3_T.EVENT_MISC_ALARM_DOOR_LEFT_OPEN
                tmpSLONGString = mDate & " " & mTime
                tmpUsersString = mUser_1_FN & " " & mUser_1_LN & vbNewLine
                tmpBoxString = mBoxNo.ToString
                tmpKey = "***************************************" & vbNewLine

                tmpSString = gf_Get_GlobalString("1306") 'Reservoir Key Out
                tmpSString = tmpSString.ToUpper

                tmpD1String = CenterDescriptor(tmpSString) & vbNewLine

                tmpKey = tmpKey & tmpD1String

                tmpD1String = CenterDescriptor(tmpSLONGString) & vbNewLine

                tmpKey = tmpKey & tmpD1String

                tmpKey = tmpKey & "***************************************" & vbNewLine

                tmpSString = gf_Get_GlobalString("0579") 'Box Number
                tmpSString = tmpSString.PadRight(20)

                tmpKey = tmpKey & tmpSString & ":" & tmpBoxString & vbNewLine

                tmpSString = gf_Get_GlobalString("3250") 'Users
                tmpSString = tmpSString.PadRight(20)

                tmpKey = tmpKey & tmpSString & ":" & tmpUsersString & vbNewLine

            ' This alert shows only the framed heading and the box number, with no user row.
            Case KW3_T.EVENT_MISC_ALARM_ILLEGAL_ENTRY
                tmpSLONGString = mDate & " " & mTime
                tmpBoxString = mBoxNo.ToString

                tmpKey = "***************************************" & vbNewLine

                tmpSString = gf_Get_GlobalString("1305") 'Reservoir Key Returned
                tmpSString = tmpSString.ToUpper

                tmpD1String = CenterDescriptor(tmpSString) & vbNewLine

                tmpKey = tmpKey & tmpD1String

                tmpD1String = CenterDescriptor(tmpSLONGString) & vbNewLine

                tmpKey = tmpKey & tmpD1String

                tmpKey = tmpKey & "***************************************" & vbNewLine

                tmpSString = gf_Get_GlobalString("0579") 'Box Number
                tmpSString = tmpSString.PadRight(20)

                tmpKey = tmpKey & tmpSString & ":" & tmpBoxString & vbNewLine


            ' This alert has only the title, date and time inside the frame, with no detail rows.
            Case KW3_T.EVENT_MISC_ILLEGAL_ACCESS
                tmpSLONGString = mDate & " " & mTime

                tmpKey = "***************************************" & vbNewLine

                tmpSString = gf_Get_GlobalString("1316") 'Illegal Return Attempt
                tmpSString = tmpSString.ToUpper

                tmpD1String = CenterDescriptor(tmpSString) & vbNewLine

                tmpKey = tmpKey & tmpD1String

                tmpD1String = CenterDescriptor(tmpSLONGString) & vbNewLine

                tmpKey = tmpKey & tmpD1String

                tmpKey = tmpKey & "***************************************" & vbNewLine

            ' Shows the key number, key name and a single user row below the frame.
            Case KW3_T.EVENT_KEY_ALM_ILLGL_RETURN_NR
                tmpSLONGString = mDate & " " & mTime
                tmpBoxString = mBoxNo.ToString
                tmpUsersString = mUser_1_FN & " " & mUser_1_LN & vbNewLine
                tmpD2String = mKeyName & "(" & PadKeyNo_4_Char(mKeyNo.ToString) & ")"

                tmpKey = "***************************************" & vbNewLine

                tmpSString = gf_Get_GlobalString("1313") 'Reservoir Key OverDue
                tmpSString = tmpSString.ToUpper

                tmpD1String = CenterDescriptor(tmpSString) & vbNewLine

                tmpKey = tmpKey & tmpD1String

                tmpD1String = CenterDescriptor(tmpSLONGString) & vbNewLine

                tmpKey = tmpKey & tmpD1String

                tmpKey = tmpKey & "***************************************" & vbNewLine

                tmpSString = gf_Get_GlobalString("1173") 'Key Number
                tmpSString = tmpSString.PadRight(20)

                tmpKey = tmpKey & tmpSString & ":" & PadKeyNo_4_Char(mKeyNo.ToString) & vbNewLine
                tmpSString = gf_Get_GlobalString("1260") ' Key Name
                tmpSString = tmpSString.PadRight(20)
                tmpKey = tmpKey & tmpSString & ":" & mKeyName & vbNewLine

                tmpSString = gf_Get_GlobalString("3250") 'Users
                tmpSString = tmpSString.PadRight(20)
                tmpKey = tmpKey & tmpSString & ":" & tmpUsersString & vbNewLine

            ' The only alert with both box and slot rows, taken from mBoxNo and mLocation.
            Case KW3_T.EVENT_KEY_ALARM_ILLGL_REMOVAL
                tmpSLONGString = mDate & " " & mTime
                tmpBoxString = mBoxNo.ToString
                tmpUsersString = mUser_1_FN & " " & mUser_1_LN & vbNewLine
                tmpD2String = mKeyName & "(" & PadKeyNo_4_Char(mKeyNo.ToString) & ")"
                tmpD3String = mLocation.ToString

                tmpKey = "***************************************" & vbNewLine

                tmpSString = gf_Get_GlobalString("1301") 'Key Removed From Relay Location
                tmpSString = tmpSString.ToUpper

                tmpD1String = CenterDescriptor(tmpSString) & vbNewLine

                tmpKey = tmpKey & tmpD1String

                tmpD1String = CenterDescriptor(tmpSLONGString) & vbNewLine

                tmpKey = tmpKey & tmpD1String

                tmpKey = tmpKey & "***************************************" & vbNewLine

                tmpSString = gf_Get_GlobalString("1173") 'Key Number
                tmpSString = tmpSString.PadRight(20)

                tmpKey = tmpKey & tmpSString & ":" & PadKeyNo_4_Char(mKeyNo.ToString) & vbNewLine
                tmpSString = gf_Get_GlobalString("1260") ' Key Name
                tmpSString = tmpSString.PadRight(20)
                tmpKey = tmpKey & tmpSString & ":" & mKeyName & vbNewLine

                tmpSString = gf_Get_GlobalString("0579") 'Box Number
                tmpSString = tmpSString.PadRight(20)
                tmpKey = tmpKey & tmpSString & ":" & tmpBoxString & vbNewLine

                tmpSString = gf_Get_GlobalString("0605") 'Slot Number
                tmpSString = tmpSString.PadRight(20)
                tmpKey = tmpKey & tmpSString & ":" & tmpD3String & vbNewLine

            Case KW3_T.EVENT_ALARM_CANCEL_USER
                tmpSLONGString = mDate & " " & mTime
                tmpUsersString = mUser_1_FN & " " & mUser_1_LN & vbNewLine

                tmpKey = "***************************************" & vbNewLine

                tmpSString = gf_Get_GlobalString("1321") 'System Cancel
                tmpSString = tmpSString.ToUpper

                tmpD1String = CenterDescriptor(tmpSString) & vbNewLine
                ' The alarm text is centered between the title and the date line, all three inside
                ' one frame.
                tmpD2String = CenterDescriptor(gf_GetAlmDescriptor(mAlarmNo, 0)) & vbNewLine
                tmpD3String = CenterDescriptor(tmpSLONGString) & vbNewLine

                tmpKey = tmpKey & tmpD1String & tmpD2String & tmpD3String & "***************************************" & vbNewLine

                tmpSString = gf_Get_GlobalString("3250") 'Users
                tmpSString = tmpSString.PadRight(20)

                tmpKey = tmpKey & tmpSString & ":" & tmpUsersString & vbNewLine

            ' Slave power-loss alerts add a box row; the plain power-loss case below shows only
            ' the framed heading.
            Case KW3_T.EVENT_SYS_AC_SLAVE_POWER_LOSS
                tmpSLONGString = mDate & " " & mTime
                tmpBoxString = mBoxNo.ToString
                tmpKey = "***************************************" & vbNewLine

                tmpSString = gf_Get_GlobalString("1307") 'Shorted Location
                tmpSString = tmpSString.ToUpper

                tmpD1String = CenterDescriptor(tmpSString) & vbNewLine

                tmpKey = tmpKey & tmpD1String

                tmpD1String = CenterDescriptor(tmpSLONGString) & vbNewLine

                tmpKey = tmpKey & tmpD1String

                tmpKey = tmpKey & "***************************************" & vbNewLine

                tmpSString = gf_Get_GlobalString("0579") 'Box Number
                tmpSString = tmpSString.PadRight(20)

                tmpKey = tmpKey & tmpSString & ":" & tmpBoxString & vbNewLine

            Case KW3_T.EVENT_SYS_AC_POWER_LOSS
                tmpSLONGString = mDate & " " & mTime

                tmpKey = "***************************************" & vbNewLine

                tmpSString = gf_Get_GlobalString("1307") 'Shorted Location
                tmpSString = tmpSString.ToUpper

                tmpD1String = CenterDescriptor(tmpSString) & vbNewLine

                tmpKey = tmpKey & tmpD1String

                tmpD1String = CenterDescriptor(tmpSLONGString) & vbNewLine

                tmpKey = tmpKey & tmpD1String

                tmpKey = tmpKey & "***************************************" & vbNewLine

            ' Return-violation alerts use the key rows with one user row.
            Case KW3_T.EVENT_KEY_ALM_RETURN_VIOLATION
                tmpSLONGString = mDate & " " & mTime
                tmpUsersString = mUser_1_FN & " " & mUser_1_LN & vbNewLine
                tmpD1String = mKeyName & "(" & PadKeyNo_4_Char(mKeyNo.ToString) & ")"

                tmpKey = "***************************************" & vbNewLine

                tmpSString = gf_Get_GlobalString("1320") 'Emergency Key Release
                tmpSString = tmpSString.ToUpper

                tmpD1String = CenterDescriptor(tmpSString) & vbNewLine

                tmpKey = tmpKey & tmpD1String

                tmpD1String = CenterDescriptor(tmpSLONGString) & vbNewLine

                tmpKey = tmpKey & tmpD1String

                tmpKey = tmpKey & "***************************************" & vbNewLine

                tmpSString = gf_Get_GlobalString("1173") 'Key Number
                tmpSString = tmpSString.PadRight(20)

                tmpKey = tmpKey & tmpSString & ":" & PadKeyNo_4_Char(mKeyNo.ToString) & vbNewLine
                tmpSString = gf_Get_GlobalString("1260") ' Key Name
                tmpSString = tmpSString.PadRight(20)
                tmpKey = tmpKey & tmpSString & ":" & mKeyName & vbNewLine

                tmpSString = gf_Get_GlobalString("3250") 'Users
                tmpSString = tmpSString.PadRight(20)
                tmpKey = tmpKey & tmpSString & ":" & tmpUsersString & vbNewLine

        End Select


        Return tmpKey
    End Function


    Private Function CenterDescriptor(ByVal D As String) As String
        Dim N1 As Integer

        Dim C_String As String

        ' Pads each side by half the shortfall from 40. CInt rounds halves to even, so a
        ' 3-character title gets 18.5 rounded to 18 spaces per side, 39 characters in all (the
        ' width of the asterisk rules), and a 13-character title gets 14.
        N1 = CInt((40 - D.Length) / 2)
        ' Strings of 39 characters or more give N1 of 0 or less and come back unpadded.
        If N1 > 0 Then
            C_String = D.PadLeft(N1 + D.Length, CChar(" "))
            C_String = C_String.PadRight(C_String.Length + N1, CChar(" "))
            Return (C_String)
        End If
        Return D

    End Function

    Private Function PadKeyNo_4_Char(ByVal S As String) As String
        ' Pads with leading zeros to four characters; longer strings pass through unchanged.
        S = S.PadLeft(4, "0"c)

        Return S
    End Function
End Class
