' Defines the items shown in selection lists and the alarm record decoded from cabinet messages.
' KeyList_KW, GrpList_KW and GenericListObj override ToString, so a list or combo box without a
' DisplayMember shows their built descriptor text. KWAlarm.Rehydrate unpacks a KWMsg into date,
' time, location, key, SKR code and user fields, then fetches the alarm text from
' gf_GetAlmDescriptor. KWEvent and the kwAlarm constants name the codes that the text lookups
' test.
Option Strict Off
Option Explicit On

Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports System.Threading.Thread

#Region "KeyList"

Public Class KeyList_KW
    Public mKeyNo As Integer
    Public mKeyName As String
    Public mKeyName2 As String
    ''' <summary>
    ''' Chooses the layout GetKeyNameDescriptor builds; its default 0 is none of the enum values.
    ''' </summary>
    Public mDisplaymode As KeyListComboTypes
    Public mKeyNameDescriptor As String
    Public mSlotNo As Integer       'Selected slot on Report Screen

    Public Enum KeyListComboTypes As Integer
        KeyNo_KeyName = 1
        KeyName_KeyNo = 2
        KeyName2_KeyNo = 3
    End Enum

    Public Overrides Function ToString() As String
        Return GetKeyNameDescriptor()
    End Function

    Public Function GetKeyNameDescriptor() As String
        ' The number and the name swap order by mode: key 12 named Lobby gives "12 (Lobby)" in
        ' mode 1 and "Lobby (12)" in mode 2, while mode 3 puts mKeyName2 first. A mode outside 1-3
        ' matches no case and returns Nothing.
        Select Case mDisplaymode
            Case KeyListComboTypes.KeyNo_KeyName
                Return (mKeyNo & " (" & ReportPublicFunc.mTrim(mKeyName) & ")")
            Case KeyListComboTypes.KeyName_KeyNo
                Return (ReportPublicFunc.mTrim(mKeyName) & " (" & mKeyNo & ")")
            Case KeyListComboTypes.KeyName2_KeyNo
                Return (ReportPublicFunc.mTrim(mKeyName2) & " (" & mKeyNo & ")")
        End Select

    End Function

End Class
#End Region

#Region "GrpList"

Public Class GrpList_KW
    Public mGrpNo As Integer
    Public mGrpName As String

    Public Overrides Function ToString() As String
        ' Group 5 named Admins shows as "<5>Admins".
        Return ("<" & mGrpNo.ToString & ">" & mGrpName)
    End Function

End Class
#End Region

#Region "User List"

Public Class UserList_KW
    Public mUserNo As Long
    Public mUserFirstName As String
    Public mUserLastName As String

End Class
#End Region

#Region "Generic List Obj - Used By Key List Selector Form"

Public Class GenericListObj
    Public mID As Integer
    Public mListPosition As Integer
    Public mDescriptor As String

    Public Overrides Function ToString() As String
        ' Only mDescriptor is shown; mID and mListPosition play no part in the text.
        Return (mDescriptor)
    End Function

End Class
#End Region

#Region "Alarm"
''' <summary>
''' The SKR error code an alarm carries; 0 is none.
''' </summary>
Public Enum KWViolation As Integer
    kwViolationNone = 0
End Enum

''' <summary>
''' Event names gf_GetEventDescriptor tests, joined to the cabinet's event codes
''' (DB_Transaction.KW3_T) where one means the same. The others name no event the cabinet sends
''' and take -1, which no event code has, so their texts are never shown.
''' </summary>
Public Enum KWEvent As Integer
    kwEvent_Nothing = DB_Transaction.KW3_T.EVENT_NULL_EVENT
    kwEvent_AccessGranted_Key_Card = DB_Transaction.KW3_T.EVENT_USER_LOGON
    kwEvent_KeyReturned = DB_Transaction.KW3_T.EVENT_KEY_RETURN
    kwEvent_KeyWasRemoved = DB_Transaction.KW3_T.EVENT_KEY_REMOVE
    kwEvent_EmergencyOpenOn = DB_Transaction.KW3_T.EVENT_KEY_REMOVE_EMERGENCY_REL
    kwEvent_SKRViolation = DB_Transaction.KW3_T.EVENT_KEY_ALM_RETURN_VIOLATION
    kwEvent_HostDownlineLoad = DB_Transaction.KW3_T.EVENT_MISC_DATABASE_DL
    kwEvent_UserValidationFailure = DB_Transaction.KW3_T.EVENT_MISC_ILLEGAL_ACCESS
    kwEvent_CommLost = DB_Transaction.KW3_T.EVENT_SYS_ALARM_COMM_LOST
    ''' <summary>
    ''' Many names share -1, so a test against any of them matches the same codes, and converting -1
    ''' back to a KWEvent name cannot tell them apart.
    ''' </summary>
    kwEvent_AccessGranted_Door_Card = -1
    kwEvent_KeyAccessModeRemoval = -1
    kwEvent_DoorAccessMode = -1
    kwEvent_Door_Opened_Closed = -1
    kwEvent_KeyDoor_Open_With_Keys = -1
    kwEvent_KeyDoor_Closed_Without_Key = -1
    kwEvent_DoorDidNotOpen = -1
    kwEvent_DoorClosed = -1
    kwEvent_SidedoorOpen = -1
    kwEvent_SidedoorLocked = -1
    kwEvent_RexOpen = -1
    kwEvent_EmergencyOpenOff = -1
    kwEvent_SupervisorOverride = -1
    kwEvent_SideDoorWithoutKey = -1
    kwEvent_CommunicationsStarted = -1
    kwEvent_LockDown_Lifted = -1
    kwEvent_Supervisor_Lockdown_Cleared = -1
    kwEvent_Supervisor_Lockdown_Placed = -1
    kwEvent_CommunicationsTerminated = -1
    kwEvent_Set_DoorErrorTimeout = -1
    kwEvent_SetExtLockTimer = -1
    kwEvent_SetPC_Biometrics = -1
    kwEvent_SetMoreUsersTimer = -1
    kwEvent_GroupKeyAccessModeEnable = -1
    kwEvent_GroupKeyAccessModeDisableGroup_Open = -1
    kwEvent_GroupKeyAccessModeDisableTZ = -1
    kwEvent_GroupKeyAccessModeDisableUser = -1
    kwEvent_KSVOverride_SKR = -1
    kwEvent_ExtraUserOverride_SKR = -1
    kwEvent_Bypass_SKR = -1
    kwEvent_ValidatedRemoval_Group = -1
    kwEvent_ValidatedRemoval_Key = -1
    kwEvent_ValidatedRemoval_KeyUser = -1
    kwEvent_EG_KAM = -1
    kwEvent_EK_KAM = -1
    kwEvent_ExitFromIdle = -1
    kwEvent_OutOfRestriction = -1
    kwEvent_BypassSkrFromRestriction = -1
    kwEvent_RestrictionViolation = -1
    kwEvent_NoneSelected = -1
    kwEvent_NetworkEthernet = -1
    kwEvent_NetworkModem = -1
    kwEvent_NetworkUSB = -1
    kwEvent_NetworkDirect = -1
    kwEvent_ModemUpload = -1
    kwEvent_Modem = -1
    kwEvent_Ethernet = -1
    kwEvent_Keypad_Logon_Data_Enable = -1
    kwEvent_Keypad_Logon_Data_Disable = -1
    kwEvent_Comm_Timeout = -1
    kwEvent_ExtendedRemoval_Key = -1
    kwEvent_ExtendedRemoval_Key_User = -1
    kwEvent_ExtendedRemoval_Key_Group = -1
    kwEvent_ExtendedRemoval_Key_KeyUser = -1
    kwEvent_ExtendedRemoval_Key_KeyGroup = -1
    kwEvent_ExtendedRemoval_Key_KeyKeyUser = -1
    kwEvent_Click_Rest = -1
End Enum

Public Class KWAlarm


    ''' <summary>
    ''' Members count up from ALM_NULL, so ALM_KEY_RESERVATION is 21; Rehydrate compares mAlarmID
    ''' against these values.
    ''' </summary>
    Public Enum AlarmType As Integer
        ALM_NULL = 0
        ALM_ILLEGAL_KEY_REMOVAL
        ALM_ILLEGAL_KEY_STOLEN
        ALM_KEY_NOT_TAKEN
        ALM_INVALID_KEY
        ALM_ILLEGAL_ENTRY
        ALM_DOOR_LEFT_OPEN
        ALM_AC_POWER_LOSS
        ALM_KEY_OVERDUE
        ALM_RAM_BATTERY
        ALM_PRINTER
        ALM_SLAVE_AC_POWER_LOSS
        ALM_KEY_SHORTED
        ALM_ILLEGAL_KEY_RETURN
        ALM_SLAVE_BATT_TEST_FAIL
        ALM_ARCHIVE_WARNING
        ALARM_ILLEGAL_ACCESS
        ALM_COLD_BOOT
        ALM_SLAVE_BATT_LOW
        ALM_SLAVE_COMM_LOST
        ALM_RETURN_VIOLATION
        ALM_KEY_RESERVATION
    End Enum

    ''' <summary>
    ''' The alarm names gf_GetAlmDescriptor tests, in its order, are the AlarmType values 0-21:
    ''' text 1300 + n describes alarm n (1300 is also the "None" text, 1320 the return violation
    ''' with its SKR code, and alarm 21 uses the reservation text 3700).
    ''' </summary>
    Public Const kwAlarm_LowBatTran As Integer = AlarmType.ALM_NULL
    Public Const kwAlarm_BiometricsFail As Integer = AlarmType.ALM_ILLEGAL_KEY_REMOVAL
    ''' <summary>
    ''' Each constant takes the AlarmType at its own position, so kwAlarm_DoorForced is 2, the same
    ''' as ALM_ILLEGAL_KEY_STOLEN; the value, not the name, picks the text.
    ''' </summary>
    Public Const kwAlarm_DoorForced As Integer = AlarmType.ALM_ILLEGAL_KEY_STOLEN
    Public Const kwAlarm_DoorNotOpen As Integer = AlarmType.ALM_KEY_NOT_TAKEN
    Public Const kwAlarm_InvalidCard As Integer = AlarmType.ALM_INVALID_KEY
    Public Const kwAlarm_InvalidKeyCode As Integer = AlarmType.ALM_ILLEGAL_ENTRY
    Public Const kwAlarm_InvalidNode As Integer = AlarmType.ALM_DOOR_LEFT_OPEN
    Public Const kwAlarm_InvalidPCCom As Integer = AlarmType.ALM_AC_POWER_LOSS
    Public Const kwAlarm_InvalidUserCode As Integer = AlarmType.ALM_KEY_OVERDUE
    Public Const kwAlarm_LowBatCritical As Integer = AlarmType.ALM_RAM_BATTERY
    Public Const kwAlarm_KeyOpenTooLong As Integer = AlarmType.ALM_PRINTER
    Public Const kwAlarm_KeyOpenTooLongClear As Integer = AlarmType.ALM_SLAVE_AC_POWER_LOSS
    Public Const kwAlarm_KeyOutOfHolster As Integer = AlarmType.ALM_KEY_SHORTED
    Public Const kwAlarm_KeyOutOfHolsterClear As Integer = AlarmType.ALM_ILLEGAL_KEY_RETURN
    Public Const kwAlarm_KeyReturnedLate As Integer = AlarmType.ALM_SLAVE_BATT_TEST_FAIL
    Public Const kwAlarm_MolexFail As Integer = AlarmType.ALM_ARCHIVE_WARNING
    Public Const kwAlarm_RemovalDuringFault As Integer = AlarmType.ALARM_ILLEGAL_ACCESS
    Public Const kwAlarm_ReservationAttemptFault As Integer = AlarmType.ALM_COLD_BOOT
    Public Const kwAlarm_ReservationAttemptFailed As Integer = AlarmType.ALM_SLAVE_BATT_LOW
    Public Const kwAlarm_UserAlreadyInside As Integer = AlarmType.ALM_SLAVE_COMM_LOST
    Public Const kwAlarm_KeyLocker As Integer = AlarmType.ALM_RETURN_VIOLATION
    Public Const kwAlarm_ReturnFailLimitExceeded As Integer = AlarmType.ALM_KEY_RESERVATION

    Public Enum AlarmCatagory As Integer
        All_Alarms = 0
        OverDueKey
        IllegalEntry
        ProblemKey
        DoorLeftOpen
        ACPowerLoss
        ShortedKey
        InvalidKey      'Invalid Key Error Box
        IllegalAccess
        BoxPowerLoss
        BoxBatteryProb
    End Enum

    Public mAlarmCancelID As Integer
    Public mDate_n_Time As DateTime
    Public mInacTimeFlag As Boolean
    Public mAlarmID As Integer
    ''' <summary>
    ''' Text for mAlarmID and mSKR_ErrCode, filled in by Rehydrate.
    ''' </summary>
    Public mAlarmDescriptior As String
    Public mBoxID As Integer
    Public mSlotID As Integer
    ''' <summary>
    ''' Virtual box and slot, unpacked from the word at message position 11.
    ''' </summary>
    Public mVBoxID As Integer
    Public mVSlotID As Integer
    Public mKeyNo As Integer
    Public mSKR_ErrCode As Integer
    Public mUserNo As Integer 'Used to store logon UserNo using UNSOL_PASSWORD_MSG

    ''' <summary>
    ''' Fields are read at fixed message positions: whole values through GetInteger at 1, 3, 5, 11,
    ''' 13 and 15, and single elements through the default indexer at 7 to 10 and 13.
    ''' </summary>
    Public Sub Rehydrate(ByVal SCMsg As KWMsg)
        Dim myAlarmData As Integer
        Dim mySecond As Integer
        Dim myMinute As Integer
        Dim myHour As Integer
        Dim myDay As Integer
        Dim myMonth As Integer
        Dim myYear As Integer
        Dim myInacFlag As Integer

        mAlarmCancelID = CInt(SCMsg.GetInteger(1))

        myAlarmData = CInt(SCMsg.GetInteger(3))
        ' Date word layout: bits 0-4 day, 5-8 month, 9-14 year since 2000. For example, &H2A6F
        ' gives day 15, month 3, year 2021.
        myDay = myAlarmData And &H1F             '0 - 4
        myMonth = (myAlarmData And &H1E0) \ 32   '5 - 8
        myYear = ((myAlarmData And &H7E00) >> 9) + 2000

        ' Time word layout: bits 0-4 second (0-31), bits 5-10 minute, bits 11-15 hour. For
        ' example, &H8A54 gives 17:18:20.
        myAlarmData = CInt(SCMsg.GetInteger(5))
        mySecond = myAlarmData And &H1F
        myMinute = (myAlarmData And &H7E0) \ 32
        myHour = ((myAlarmData And &HF800) >> 11)

        myInacFlag = SCMsg(7) And &H3F  'Bottom 6 bits contain inac time, Top bit = inacFlag
        ' Only bit 6 (&H40) of element 7 sets mInacTimeFlag; any nonzero result converts to True.
        If (SCMsg(7) And &H40) Then
            mInacTimeFlag = True
        Else
            mInacTimeFlag = False
        End If

        ' The DateTime constructor throws when a field is out of range, such as month 0 or 13-15,
        ' hour 24-31, minute 60-63 or day 31 in a 30-day month. The catch then stores 1 January
        ' 2000, 12:00:00.
        Try
            mDate_n_Time = New DateTime(myYear, myMonth, myDay, myHour, myMinute, mySecond)
        Catch
            'Invalid date - replace with default
            mDate_n_Time = New DateTime(2000, 1, 1, 12, 0, 0)
        End Try

        ' The 5-bit mask gives 0-31, which is wider than the 0-21 AlarmType range.
        mAlarmID = SCMsg(8) And &H1F
        mBoxID = SCMsg(9)
        mSlotID = SCMsg(10)

        myAlarmData = CInt(SCMsg.GetInteger(11))
        mVBoxID = myAlarmData And &H3F
        ' The &HFFC mask's bits 2-5 are shifted out, so the slot is bits 6-11 (0-63) and the box
        ' is bits 0-5: &H1C5 gives box 5, slot 7.
        mVSlotID = (myAlarmData And &HFFC) >> 6

        'These Values may be invalid according to the alarmID, check before using
        'SKR error code is zero unless alarm is due to error
        mKeyNo = CInt(SCMsg.GetInteger(13) And &HFFF)
        mSKR_ErrCode = (SCMsg(13) And &HF0) >> 4
        ' Runs after mSKR_ErrCode is set, because getAlarmDescriptor passes that field to
        ' gf_GetAlmDescriptor.
        mAlarmDescriptior = getAlarmDescriptor(mAlarmID)

        mUserNo = CInt(SCMsg.GetInteger(15))
        ' The nine listed cabinet-level alarms (power, battery, printer, archive, illegal access,
        ' cold boot) get 65535 in place of the user number read from position 15. Every other
        ' alarm, ALM_SLAVE_COMM_LOST included, keeps the value that was read.
        Select Case mAlarmID
            Case AlarmType.ALM_AC_POWER_LOSS, AlarmType.ALM_RAM_BATTERY, AlarmType.ALM_PRINTER, _
                AlarmType.ALM_SLAVE_AC_POWER_LOSS, AlarmType.ALM_SLAVE_BATT_TEST_FAIL, AlarmType.ALM_ARCHIVE_WARNING, _
                AlarmType.ALARM_ILLEGAL_ACCESS, AlarmType.ALM_COLD_BOOT, AlarmType.ALM_SLAVE_BATT_LOW
                mUserNo = 65535    'Empty the data here
        End Select

    End Sub

    Public Function getAlarmDescriptor(ByVal AlarmID As AlarmType) As String
        ' Uses this object's mSKR_ErrCode whatever AlarmID is passed, and CStr turns the returned
        ' value into text.
        Return CStr(gf_GetAlmDescriptor(CInt(AlarmID), mSKR_ErrCode))

    End Function

    Public Sub Reset()
        ' Assigning Nothing to these Integer fields stores 0.
        mAlarmCancelID = Nothing
        mDate_n_Time = CDate("#1/1/1#")
        mInacTimeFlag = False
        mAlarmID = Nothing
        mBoxID = Nothing
        mSlotID = Nothing
        mVBoxID = Nothing
        mVSlotID = Nothing

        mKeyNo = Nothing
        mUserNo = Nothing
    End Sub

    Public Const MaxAlarmCt As Integer = 18

End Class
#End Region
