' Drives the key-return dialogue with the key controller for the return-key bot, plus the start of
' a remove-group bot. Each exchange fills ComPacket, sends it with oSCMptr.Send_KW_Msg, then
' blocks in WaitOnMsg until a reply or timeout flag is raised. WaitOnMsg picks the next FuncSt
' from the expectation stored by SetBotNextState and may run an OptProc parser that feeds the
' forms or overrides that state; the caller then runs BotStateControler to act on it. Form events
' (key picks, OK, cancel, login) set oBotStateControl.mActiveState and call BotStateControler the
' same way. The polling timer repeats a status request until the controller reports completion,
' and the user IDs, PINs and key lists in the fields are shared by all these handlers.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Threading
Imports System.Diagnostics
Imports System.Data.SqlClient
Imports KeyControl.clsReportEngine

Partial Public Class SCM_ControlMgr

    Partial Private Class SCM_ReturnKeyBot
        Implements IDisposable
        ''' <summary>
        ''' Key list filled from frm_ReturnKey.GetTotalKeyList (indexes 0 to 100). Entries come in
        ''' pairs: even indexes hold key numbers, and the odd entry after each holds the value
        ''' BuildReturnKeyComPacket sends as its second word. A handler's Array.Copy into one of
        ''' these lists throws if the form passes more than 101 entries.
        ''' </summary>
        Private mKeyList As Integer() = New Integer(100) {}
        Private mMultiKeyList As Integer() = New Integer(100) {}
        Private mTripKeyList As Integer() = New Integer(100) {}
        ''' <summary>
        ''' 65535 marks a user whose login has not been stored yet;
        ''' Get_ReturnViolationStatusComPacket sends all three UIDs, so a user who never logged in
        ''' goes out as bytes FF FF.
        ''' </summary>
        Private mUID_1 As Integer = &HFFFF
        Private mPIN_1 As Integer = &HFFFF
        Private mUID_2 As Integer = &HFFFF
        Private mPIN_2 As Integer = &HFFFF
        Private mUID_3 As Integer = &HFFFF
        Private mPIN_3 As Integer = &HFFFF

        Private mDisposed As Boolean = False

        Public Delegate Sub BotEventEventHandler(ByVal BotEvent As KW_BotEventType)

        ''' <summary>
        ''' Bot states. The second group of names reuses the values of the first, so the pair
        ''' InvalidLogon and BadLogon1ResponceBD, for example, is one state (15).
        ''' Ext_LocalSystemBusy alone has its own number, 249.
        ''' </summary>
        Enum FuncSt
            Init = 0

            '*** Back Door Login and Non-Auto-Key Codes
            User1BD_LogonStart = 1
            QueryReturnMethod = 2
            BackDoorLogOut_GoFrontDoor = 3
            BackDoorLogOut_Exit = 4
            DetermineReturnMethod = 5
            User1Validated = 6
            User2Validated = 7
            User3Validated = 8

            '*** Get Key Status button codes - This button selects which keys to return
            DualUserLoginStart = 10
            TripUserLoginStart = 11

            'State 15 - Optional State (See enum zone) 
            BadLogon1ResponceBD = 15
            'State 20 - Optional State (See enum zone) -
            InvalidLogonBD_L1 = 20

            '*** Update the return violation status
            UpdateReturnViolationStatus = 30
            QueryKeyReturnAvailability = 31


            '*** AutoKey Return key sequence start
            ReturnKey_Auto_Start_DataEntry = 50
            ReturnKey_Man_Start_DataEntry = 51
            ReturnKey_Auto_Start = 60
            QuerryFor_Auto_MultipleLogin = 61
            ReturnKey_Auto_Start_2 = 62
            ReturnKey_Auto_WatchProgress = 63

            '*** Manual Key Return Start Sequence
            ReturnKey_Man_Start = 70
            QuerryFor_Man_MultipleLogin = 71
            ReturnKey_Man_Start_2 = 72
            ReturnKey_Man_WatchProgress = 73

            '*** Non-Return key access -this mode allows login without moving any keys and exits with no return checking
            ReturnKey_NR_Start = 80
            QuerryFor_NR_MultipleLogin = 81
            ReturnKey_NR_Start_2 = 82
            ReturnKey_NR_WatchProgress = 83

            Wait_and_Hold = 100

            '*** Polling for return violation codes
            StartKeyReturn = 101
            PollingForStatus = 199
            KeyReturnActionComplete = 200

            'FrontDoor user login state
            LogOff_FD = 201

            KW_Lockout = 250
            BotExit = 251
            User_Cancel = 252
            Terminate = 253
            Msg_TimeOut = 254
            CommError = 255

            '*** The names BotStateControler (SCM_ControlMgr.ReturnKeyBot.vb) uses for the same states
            BotStart = Init                                 ' Start sets mNextState only, so the first state must be 0
            LoadReturnKeyForm = User1Validated
            Addition_BD_LogonProc = User2Validated
            ReturnKeyForm_Continue = User3Validated
            Addition_BD_LogonProc_2 = DualUserLoginStart
            Addition_BD_LogonProc_3 = TripUserLoginStart
            InvalidLogon = BadLogon1ResponceBD
            InvalidLogon_BD_LogOff = InvalidLogonBD_L1
            QueryReturnViolationStatus = UpdateReturnViolationStatus
            BD_LogOff_StartKeyReturn = BackDoorLogOut_GoFrontDoor
            WaitFor_UserInput = Wait_and_Hold
            WaitFor_PingTimer = PollingForStatus
            vb_DistributionComplete = KeyReturnActionComplete
            FD_LogOff_Exit = LogOff_FD
            vb_SilentTimeoutOccurance = KW_Lockout
            Ext_CancelProcess = User_Cancel
            Ext_ExitCommError_Operation = Msg_TimeOut
            Ext_LocalSystemBusy = 249
        End Enum

        ''' <summary>
        ''' Selects which reply parser WaitOnMsg runs once the expected reply arrives; NoOp only
        ''' takes the next state.
        ''' </summary>
        Enum OptProc
            NoOp = 0
            ReadSettings = 1
            ParseBD_UID_PIN_Query = 2

            CaptureKeyStatusResponce = 10
            User2_ParseKeyListAccess = 11
            User3_ParseKeyListAccess = 12
            ProccessReturnViolationStats = 15
            Parse_SM_Status = 20
        End Enum

        ''' <summary>
        ''' Numbered from 1; frm_KWLogin_Login acts only on BD_L1 to BD_L3, so the FD modes store no
        ''' credentials and send nothing.
        ''' </summary>
        Enum LoginModes
            BD_L1 = 1
            BD_L2
            BD_L3
            FD_L1
            FD_L2
            FD_L3
        End Enum

        ''' <summary>
        ''' Records what reply is expected, then spins with Application.DoEvents so forms and timers
        ''' keep running until a valid message or a timeout is flagged. The flags are not cleared on
        ''' entry, so a reply that lands between Send_KW_Msg and this call is still seen; they are
        ''' cleared on exit so the next wait starts fresh.
        ''' </summary>
        Public Sub WaitOnMsg(ByVal WaitCmd As KWMsg.Cmds, ByVal NextState As FuncSt, ByVal ErrorState As FuncSt, ByVal OP As OptProc)
            SetBotNextState(WaitCmd, NextState, ErrorState, OP)

            Do While (oSCMptr.mValidMsgFlag = False And mMsgTimeOutFlag = False)
                Application.DoEvents()
            Loop


            ' A timeout wins even if a reply flag was also set, and no parser runs.
            If mMsgTimeOutFlag Then
                'Error: Comm error ABORT - Current state or end state - log event and continue
                oBotStateControl.mActiveState = FuncSt.Msg_TimeOut

            Else
                If oSCMptr.mRx_Msg.mCommand = oBotStateControl.mWaitOnCmd Then
                    ' The next state is set before the parser runs so that any parser can override
                    ' it, as the login parsers do on failure.
                    oBotStateControl.mActiveState = oBotStateControl.mNextState

                    Select Case oBotStateControl.mOptionalProccess
                        Case OptProc.NoOp
                        Case OptProc.ReadSettings
                            ' Byte 0 is the return mode that Parse_SM_Status switches on (1 and 2
                            ' go to frm_AutoManKey, 3 to frm_ReturnKey). Byte 2 is masked with 13
                            ' (bits 0, 2 and 3), so 4 gives True and 2 gives False.
                            mKW_ReturnKeyMode = oSCMptr.mRx_Msg.Data(0)
                            mKW_MaxVBox = oSCMptr.mRx_Msg.Data(1)
                            mKW_SKR_Flag = (oSCMptr.mRx_Msg.Data(2) And 13) <> 0

                        Case OptProc.CaptureKeyStatusResponce
                            Dim XX As Integer
                            Dim KeyStatus As Integer
                            ' Key number is big-endian in bytes 2-3, e.g. 01 2C gives 300; the
                            ' node number is built the same way from bytes 5-6.
                            XX = (oSCMptr.mRx_Msg.Data(2) * 256) + oSCMptr.mRx_Msg.Data(3)
                            KeyStatus = oSCMptr.mRx_Msg.Data(4)
                            Dim KeyNode As Integer
                            KeyNode = (oSCMptr.mRx_Msg.Data(5) * 256) + oSCMptr.mRx_Msg.Data(6)
                            frm_ReturnKey.SetKeyStatus(XX, KeyStatus, KeyNode)

                        Case OptProc.User2_ParseKeyListAccess
                            'Param = User2_ParseKeyListAccess
                            Dim i As Short
                            Dim KeyNo As Integer
                            Dim KeyStatus As Integer
                            'AUX_GET_SKR_STATUS_CONT
                            If oSCMptr.mRx_Msg.Data(0) = KWMsg.ParamType.Success Then
                                ' Records of 3 bytes start at byte 5: key word, then status. With
                                ' mMsgSize 11 the loop runs i = 5 and 8, reading bytes 5-7 and
                                ' 8-10. A status of 1 marks the key allowed, any other value
                                ' refused, and key 0 is skipped.
                                For i = 5 To oSCMptr.mRx_Msg.mMsgSize - 3 Step 3
                                    KeyNo = oSCMptr.mRx_Msg.DataInt(i)
                                    KeyStatus = oSCMptr.mRx_Msg.Data(i + 2)
                                    Debug.WriteLine("KeyNo>" & KeyNo & " KeyStatus>" & KeyStatus)
                                    If KeyNo > 0 Then
                                        If KeyStatus = 1 Then 'IfElse
                                            frm_ReturnKey.SetMultiUserKeyStatus(KeyNo, True)
                                        Else
                                            frm_ReturnKey.SetMultiUserKeyStatus(KeyNo, False)
                                        End If
                                    End If
                                Next
                            Else
                                If oSCMptr.mRx_Msg.Data(0) = KWMsg.ParamType.Error_Invalid_Logon Then
                                    Debug.WriteLine("Invalid logon - No access")
                                Else
                                    Debug.WriteLine("Error - no admin cmd access")
                                End If
                                ' Overrides the User2Validated state set above so the bot repeats
                                ' the second login.
                                oBotStateControl.mActiveState = FuncSt.DualUserLoginStart    '***Cycle back to the start and allow user to re-try.
                            End If

                        Case OptProc.User3_ParseKeyListAccess
                            'Param = User3_ParseKeyListAccess
                            Dim i As Short
                            Dim KeyNo As Integer
                            Dim KeyStatus As Integer
                            'AUX_GET_SKR_STATUS_CONT
                            If oSCMptr.mRx_Msg.Data(0) = KWMsg.ParamType.Success Then
                                ' Same 3-byte record layout as the user 2 parser; on failure it
                                ' returns to the third login without logging.
                                For i = 5 To oSCMptr.mRx_Msg.mMsgSize - 3 Step 3
                                    KeyNo = oSCMptr.mRx_Msg.DataInt(i)
                                    KeyStatus = oSCMptr.mRx_Msg.Data(i + 2)
                                    Debug.WriteLine("KeyNo>" & KeyNo & " KeyStatus>" & KeyStatus)
                                    If KeyNo > 0 Then
                                        If KeyStatus = 1 Then 'IfElse
                                            frm_ReturnKey.SetTripUserKeyStatus(KeyNo, True)
                                        Else
                                            frm_ReturnKey.SetTripUserKeyStatus(KeyNo, False)
                                        End If
                                    End If
                                Next
                            Else
                                oBotStateControl.mActiveState = FuncSt.TripUserLoginStart
                            End If

                        Case OptProc.ParseBD_UID_PIN_Query
                            ' Success and VERIFY keep the next state passed to WaitOnMsg; any
                            ' other status turns it into the bad-logon state.
                            Select Case oSCMptr.mRx_Msg.Data(0)
                                Case KWMsg.ParamType.Success
                                    ' User successfully logged in and granted access to run the NK key query.
                                Case KWMsg.ParamType.VERIFY
                                    'The key controller is requesting to verify the back door password for an invalid logon
                                Case Else
                                    'Bad logon
                                    oBotStateControl.mActiveState = FuncSt.BadLogon1ResponceBD
                            End Select

                        Case OptProc.ProccessReturnViolationStats
                            If oSCMptr.mRx_Msg.Data(0) = KWMsg.ParamType.Success Then
                                Dim i As Integer
                                Dim KeyNo As Integer
                                Dim KeyStatus As Integer
                                ' Records start at byte 3 here, not 5; with mMsgSize 9 the loop
                                ' reads keys at 3-5 and 6-8 and hands each status to the form
                                ' unchanged.
                                For i = 3 To oSCMptr.mRx_Msg.mMsgSize - 3 Step 3
                                    KeyNo = oSCMptr.mRx_Msg.DataInt(i)
                                    KeyStatus = oSCMptr.mRx_Msg.Data(i + 2)
                                    Debug.WriteLine("KeyNo>" & KeyNo & " KeyStatus>" & KeyStatus)
                                    If KeyNo > 0 Then
                                        frm_ReturnKey.SetReturnViolationStatus(KeyNo, KeyStatus)
                                    End If
                                Next
                            End If
                        Case OptProc.Parse_SM_Status
                            ' Bit 1 (value 2) of byte 0 means a key was detected, and bit 0 (value
                            ' 1) ends polling; both are tested, so Data(0) = 3 records the key and
                            ' finishes. Only the KEY_ACCESS_GRANTED message type in byte 1 updates
                            ' a form.
                            If (oSCMptr.mRx_Msg.Data(0) And 2) <> 0 Then
                                ' Key online & detected in holding bin. Return key and update display. 1=User exited polling loop - needs to return to the last "select keys" menu so the return key selection process can continue.
                                Dim mMsgType As Byte = oSCMptr.mRx_Msg.Data(1)
                                Select Case mMsgType 'Parse type
                                    Case KWMsg.MsgMode.KEY_ACCESS_GRANTED
                                        Beep()
                                        Dim mKeyNumber As Integer
                                        mKeyNumber = oSCMptr.mRx_Msg.GetInteger(2)
                                        Dim mGroupAccess As Integer = oSCMptr.mRx_Msg.Data(4)
                                        ' With the SKR flag set, frm_ReturnKey always gets the
                                        ' key; otherwise the return mode chooses the form, and
                                        ' modes other than 1 to 3 update nothing.
                                        If mKW_SKR_Flag Then
                                            frm_ReturnKey.SetKeyInStatus(mKeyNumber, mUID_1)
                                        Else
                                            Select Case mKW_ReturnKeyMode
                                                Case 1
                                                    frm_AutoManKey.SetKeyInStatus(mKeyNumber, mUID_1, mGroupAccess)
                                                Case 2
                                                    frm_AutoManKey.SetKeyInStatus(mKeyNumber, mUID_1, mGroupAccess)
                                                Case 3
                                                    frm_ReturnKey.SetKeyInStatus(mKeyNumber, mUID_1)
                                            End Select
                                        End If
                                End Select
                            End If
                            ' Without the done bit the timer is re-armed at 333 ms, and
                            ' ReturnKeyTmr_OnTimer sends the next status request; on a timeout or
                            ' wrong reply this parser does not run, so the timer stays off.
                            If (oSCMptr.mRx_Msg.Data(0) And 1) <> 0 Then 'IfElse
                                oBotStateControl.mActiveState = FuncSt.KeyReturnActionComplete

                                oPollingTimer.Enabled = False
                            Else
                                oPollingTimer.Interval = 333 ' Now we need to ask right away!
                                oPollingTimer.Enabled = True
                            End If
                    End Select
                Else
                    'Error: Expected a different cmd 
                    oLogger.AddLogEntry("*SCM Err* Ex>" & WaitCmd & "Rx>" & oSCMptr.mRx_Msg.mCommand & "St>" & oBotStateControl.mActiveState)
                    ' The error state is the one passed to WaitOnMsg, CommError for every call
                    ' here.
                    oBotStateControl.mActiveState = oBotStateControl.mErrorState
                End If
            End If
            oSCMptr.mValidMsgFlag = False
            mMsgTimeOutFlag = False
        End Sub

        ''' <summary>
        ''' Only sets the next state and leaves running BotStateControler to the caller. Any
        ''' positive entry in the trip list asks for the three-user login; a list with no positive
        ''' entries, or no list at all, goes straight to the return-violation query.
        ''' </summary>
        Private Sub Bot_DetermineMultiUserKeyAction()
            Dim KeyNo As Integer
            Dim keys As Boolean = False
            ' Replaces the array reference, so whatever frm_ReturnKey_OK_Trip copied into
            ' mTripKeyList is dropped in favour of the form's current list.
            mTripKeyList = frm_ReturnKey.GetTripUserKeyList
            If mTripKeyList IsNot Nothing Then
                For KeyNo = 0 To UBound(mTripKeyList)
                    If mTripKeyList(KeyNo) > 0 Then
                        keys = True
                        Exit For
                    End If
                Next

                If keys Then
                    'Request key status using 3 user login credentials
                    oBotStateControl.mActiveState = FuncSt.TripUserLoginStart
                Else
                    oBotStateControl.mActiveState = FuncSt.UpdateReturnViolationStatus
                End If

            Else
                oBotStateControl.mActiveState = FuncSt.UpdateReturnViolationStatus
            End If
        End Sub

        ''' <summary>
        ''' The polling timer starts disabled; it first fires once something enables it, and every
        ''' later cycle uses 333 ms.
        ''' </summary>
        Public Sub New()
            oBotStateControl = New BotState_Control
            oPollingTimer = New System.Timers.Timer()
            oPollingTimer.Interval = 250
            oPollingTimer.Enabled = False
            AddHandler oPollingTimer.Elapsed, AddressOf ReturnKeyTmr_OnTimer
        End Sub

        ''' <summary>
        ''' WaitOnMsg compares the reply command with mWaitOnCmd and chooses mNextState or
        ''' mErrorState from what is stored here.
        ''' </summary>
        Private Sub SetBotNextState(ByVal WaitCmd As KWMsg.Cmds, ByVal NextState As FuncSt, ByVal ErrorState As FuncSt, ByVal OP As OptProc)
            oBotStateControl.mWaitOnCmd = WaitCmd
            oBotStateControl.mNextState = NextState
            oBotStateControl.mErrorState = ErrorState
            oBotStateControl.mOptionalProccess = OP
        End Sub

        ''' <summary>
        ''' Called from outside to end a WaitOnMsg loop, which then moves to Msg_TimeOut.
        ''' </summary>
        Public Sub BotMsgTimeout()
            mMsgTimeOutFlag = True
        End Sub

        ''' <summary>
        ''' Polling is stopped first so no status request goes out while the forms close. Each form
        ''' gets mParentShutdownRequest before Close, and DoEvents then lets the closes be
        ''' processed.
        ''' </summary>
        Private Sub Bot_CleanExit()
            oPollingTimer.Enabled = False
            If frm_KWLogin IsNot Nothing Then
                frm_KWLogin.mParentShutdownRequest = True
                frm_KWLogin.Visible = False
                frm_KWLogin.Close()
            End If

            If frm_ReturnKey IsNot Nothing Then
                frm_ReturnKey.ActivatePingTmr(False)
                frm_ReturnKey.Visible = False
                frm_ReturnKey.mParentShutdownRequest = True
                frm_ReturnKey.Close()
            End If

            If frm_AutoManKey IsNot Nothing Then
                frm_AutoManKey.Visible = False
                frm_AutoManKey.mParentShutdownRequest = True
                frm_AutoManKey.Close()
            End If
            Application.DoEvents()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub


        ''' <summary>
        ''' Asks whether user 1 may take this key: 4 data bytes, UID then key number, each high byte
        ''' first. The reply goes to CaptureKeyStatusResponce, and the bot then holds for user
        ''' input.
        ''' </summary>
        Private Sub GetKeyAvailibility(ByVal UID As Integer, ByVal KeyNo As Integer)
            ComPacket.Reset()
            ComPacket.mCommand = KWMsg.Cmds.AUX_GET_SKR_STATUS

            ComPacket.Data(0) = gf_GetHighByte(UID)
            ComPacket.Data(1) = gf_GetLowByte(UID)

            ComPacket.Data(2) = gf_GetHighByte(KeyNo)
            ComPacket.Data(3) = gf_GetLowByte(KeyNo)

            ComPacket.mMsgSize = 4
            oSCMptr.Send_KW_Msg(ComPacket, True)
            WaitOnMsg(KWMsg.Cmds.AUX_GET_SKR_STATUS_REPLY, FuncSt.Wait_and_Hold, FuncSt.CommError, OptProc.CaptureKeyStatusResponce)
            BotStateControler()
        End Sub

        'Return a word CRC using the key controller algorithim
        Private Function Encryptor_CRC(ByVal mDataByteString As String) As Integer
            Dim I As Integer
            Dim K As Integer
            Dim KeyTbl(15) As Integer
            Dim CRC As Integer
            Dim tmpacc As Integer
            Dim tmpdata As Integer
            Dim tmpCRC As Integer

            KeyTbl(0) = &H0
            KeyTbl(1) = &HCC01
            KeyTbl(2) = &HD801
            KeyTbl(3) = &H1400
            KeyTbl(4) = &HF001
            KeyTbl(5) = &H3C00
            KeyTbl(6) = &H2800
            KeyTbl(7) = &HE401
            KeyTbl(8) = &HA001
            KeyTbl(9) = &H6C00
            KeyTbl(10) = &H7800
            KeyTbl(11) = &HB401
            KeyTbl(12) = &H5000
            KeyTbl(13) = &H9C01
            KeyTbl(14) = &H8801
            KeyTbl(15) = &H4400

            tmpacc = &HAAAA
            For K = 1 To Len(mDataByteString)
                '//Save top 12 bits
                If tmpacc < 0 Then
                    tmpCRC = Not (tmpacc) Or 1 'To make it appear like odd postive number
                    tmpCRC = Not ((tmpCRC And &HFFF0) / &H10) And &HFFF
                Else
                    tmpCRC = ((tmpacc And &HFFF0) / &H10) And &HFFF
                End If

                tmpdata = Asc(Mid(mDataByteString, K, 1))

                'Do low nibble
                CRC = KeyTbl((tmpdata Xor tmpacc) And &HF) Xor tmpCRC

                'Save top 12 bits
                If CRC < 0 Then
                    tmpCRC = Not (CRC) Or 1
                    tmpCRC = Not ((tmpCRC And &HFFF0) / &H10) And &HFFF
                Else
                    tmpCRC = ((CRC And &HFFF0) / &H10) And &HFFF
                End If
                'Do high nibble
                I = (((tmpdata And &HF0) / &H10) And &HF) Xor CRC

                ' The accumulator is carried into the next character, so the result depends on
                ' character order.
                tmpacc = KeyTbl(I And &HF) Xor tmpCRC
            Next K
            Encryptor_CRC = tmpacc

        End Function

        ''' <summary>
        ''' Layout: bytes 0-5 the three UIDs, byte 6 the key count, then one word per key from byte
        ''' 7. For a list {12, x, 0, x, 40, x} the packet carries keys 12 and 40, count 2 and size
        ''' 11. False when no key is chosen, in which case byte 6 and the size are not set.
        ''' </summary>
        Private Function Get_ReturnViolationStatusComPacket() As Boolean
            Dim I As Integer
            Dim J As Integer
            mKeyList = frm_ReturnKey.GetTotalKeyList
            ComPacket.Reset()
            ComPacket.mCommand = KWMsg.Cmds.AUX_GET_SKR23_STATUS
            ComPacket.mComMode = KWMsg.ComModeType.BackDoor
            ComPacket.Data(0) = gf_GetHighByte(mUID_1)
            ComPacket.Data(1) = gf_GetLowByte(mUID_1)
            ComPacket.Data(2) = gf_GetHighByte(mUID_2)
            ComPacket.Data(3) = gf_GetLowByte(mUID_2)
            ComPacket.Data(4) = gf_GetHighByte(mUID_3)
            ComPacket.Data(5) = gf_GetLowByte(mUID_3)
            J = 7
            Dim mKeyCount As Integer
            ' Only even indexes hold key numbers; the odd partner of each is not sent here.
            For I = 0 To UBound(mKeyList) Step 2 'Increment by 2 because the checklist list is one based not zero based
                If mKeyList(I) > 0 Then

                    ComPacket.Data(J) = gf_GetHighByte(mKeyList(I))
                    ComPacket.Data(J + 1) = gf_GetLowByte(mKeyList(I))
                    J += 2
                    mKeyCount += 1
                End If
            Next
            If mKeyCount > 0 Then
                ComPacket.Data(6) = gf_GetLowByte(mKeyCount)
                ComPacket.mMsgSize = (mKeyCount * 2) + 7
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' True when any even-index entry is positive; it also refreshes mKeyList from the form as
        ''' a side effect.
        ''' </summary>
        Private Function GetKeyReturnList() As Boolean
            Dim I As Integer
            Dim mKeyCount As Integer = 0
            mKeyList = frm_ReturnKey.GetTotalKeyList
            For I = 0 To UBound(mKeyList) Step 2 'Increment by 2 because the checklist list is one based not zero based
                'NOTE ******* Check list needs to be zero based to be compatible with firmware *******
                If mKeyList(I) > 0 Then
                    mKeyCount += 1
                End If
            Next
            If mKeyCount > 0 Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Counts positive key numbers at even indexes, the same test as GetKeyReturnList, and also
        ''' refreshes mKeyList.
        ''' </summary>
        Private Function GetKeyReturnCount() As Integer
            Dim I As Integer
            Dim mKeyCount As Integer = 0
            mKeyList = frm_ReturnKey.GetTotalKeyList
            For I = 0 To UBound(mKeyList) Step 2 'Increment by 2 because the checklist list is one based not zero based
                'NOTE ******* Check list needs to be zero based to be compatible with firmware *******
                If mKeyList(I) > 0 Then
                    mKeyCount += 1
                End If
            Next
            Return mKeyCount
        End Function

        ''' <summary>
        ''' 8-byte login for users 2 and 3: UID, then PIN, each replaced by Encryptor_CRC of its two
        ''' bytes and written high byte first, the same encoding PutCRCWord uses. It works through
        ''' the shared mHB, mLB, mTempString and mtempInt fields.
        ''' </summary>
        Private Function BuilMultipleLoginPacket()
            ComPacket.Reset()
            ComPacket.mCommand = KWMsg.Cmds.AUX_MULTI_USER_LOGIN

            mHB = gf_GetHighByte(mUID_2)
            mLB = gf_GetLowByte(mUID_2)
            mTempString = Chr(mHB) & Chr(mLB)

            mtempInt = Encryptor_CRC(mTempString)

            'Build packet with the user 2 UID
            ComPacket.Data(0) = gf_GetHighByte(mtempInt)
            ComPacket.Data(1) = gf_GetLowByte(mtempInt)

            mHB = gf_GetHighByte(mPIN_2)
            mLB = gf_GetLowByte(mPIN_2)
            mTempString = Chr(mHB) & Chr(mLB)
            mtempInt = Encryptor_CRC(mTempString)

            'Build packet with the user 2 PIN
            ComPacket.Data(2) = gf_GetHighByte(mtempInt)
            ComPacket.Data(3) = gf_GetLowByte(mtempInt)

            mHB = gf_GetHighByte(mUID_3)
            mLB = gf_GetLowByte(mUID_3)
            mTempString = Chr(mHB) & Chr(mLB)
            mtempInt = Encryptor_CRC(mTempString)

            'Build packet with the user 3 UID
            ComPacket.Data(4) = gf_GetHighByte(mtempInt)
            ComPacket.Data(5) = gf_GetLowByte(mtempInt)

            mHB = gf_GetHighByte(mPIN_3)
            mLB = gf_GetLowByte(mPIN_3)
            mTempString = Chr(mHB) & Chr(mLB)
            mtempInt = Encryptor_CRC(mTempString)

            'Build packet with the user 3 PIN
            ComPacket.Data(6) = gf_GetHighByte(mtempInt)
            ComPacket.Data(7) = gf_GetLowByte(mtempInt)

            ComPacket.mMsgSize = 8
        End Function

        ''' <summary>
        ''' Disabled first so no second request overlaps the wait below; Parse_SM_Status enables the
        ''' timer again until the controller sets the done bit.
        ''' </summary>
        Private Sub ReturnKeyTmr_OnTimer(ByVal source As Object, ByVal e As System.Timers.ElapsedEventArgs)
            oPollingTimer.Enabled = False
            oPollingTimer.Interval = 333 ' Now we need to ask right away!
            ComPacket.Reset()
            ComPacket.mCommand = KWMsg.Cmds.AUX_GET_SM_STATUS_SLASH_CONT
            ComPacket.mMsgSize = 0
            oSCMptr.Send_KW_Msg(ComPacket, True)
            WaitOnMsg(KWMsg.Cmds.AUX_GET_SM_STATUS_SLASH_CONT_REPLY, FuncSt.PollingForStatus, FuncSt.CommError, OptProc.Parse_SM_Status)
            BotStateControler()
        End Sub

        ''' <summary>
        ''' Each key the user picks is checked at once against user 1's credentials.
        ''' </summary>
        Private Sub frm_ReturnKey_UserSelectKey(ByVal KeyNo As Integer) Handles frm_ReturnKey.UserSelectKey
            GetKeyAvailibility(mUID_1, KeyNo)
        End Sub

        ''' <summary>
        ''' The form's list is kept, then the bot moves straight to the return-violation query.
        ''' </summary>
        Private Sub frm_ReturnKey_OK_Continue(ByVal KeyList() As Integer) Handles frm_ReturnKey.OK_Continue
            Array.Copy(KeyList, mKeyList, KeyList.Length)
            oBotStateControl.mActiveState = FuncSt.UpdateReturnViolationStatus
            BotStateControler()
        End Sub

        ''' <summary>
        ''' Keeps the chosen keys for the second user and opens the login modally; frm_KWLogin_Login
        ''' sends mMultiKeyList once BD_L2 is set.
        ''' </summary>
        Private Sub frm_ReturnKey_OK_Multi(ByVal KeyList() As Integer) Handles frm_ReturnKey.OK_Multi
            Array.Copy(KeyList, mMultiKeyList, KeyList.Length)
            mLoginMode = LoginModes.BD_L2
            frm_KWLogin = New frmLogin(mSCM_KPBioModeFlag)
            frm_KWLogin.ShowDialog()
        End Sub

        ''' <summary>
        ''' Same as the multi path, but for the third user with mTripKeyList and BD_L3.
        ''' </summary>
        Private Sub frm_ReturnKey_OK_Trip(ByVal KeyList() As Integer) Handles frm_ReturnKey.OK_Trip
            Array.Copy(KeyList, mTripKeyList, KeyList.Length)
            mLoginMode = LoginModes.BD_L3
            frm_KWLogin = New frmLogin(mSCM_KPBioModeFlag)
            frm_KWLogin.ShowDialog()

        End Sub

        Private Sub frm_ReturnKey_Cancel() Handles frm_ReturnKey.Cancel
            ' The buttons are disabled before cancelling so a second click cannot start the cancel
            ' again.
            frm_ReturnKey.Disable_OK_CANCEL_Cmd()
            oBotStateControl.mActiveState = FuncSt.User_Cancel
            BotStateControler()
        End Sub

        Private Sub frm_ReturnKey_PingPlease() Handles frm_ReturnKey.PingPlease
            oSCMptr.BD_Ping_NoReply()
        End Sub

        Private Sub frm_ReturnKey_SetDefaultSort(ByVal SortType As KeyList_KW.KeyListComboTypes) Handles frm_ReturnKey.SetDefaultSort
            oKWConfigMgr.SetLastSortType(SortType)
        End Sub


        Private Sub frm_AutoKey_Cancel() Handles frm_AutoManKey.Cancel
            oBotStateControl.mActiveState = FuncSt.User_Cancel
            BotStateControler()
        End Sub

        Private Sub frm_AutoKey_KeyCount(ByVal N_Keys As Integer) Handles frm_AutoManKey.KeyCount
            ' The key count is stored before the auto-return states run.
            mAutoKeyCount = N_Keys
            oBotStateControl.mActiveState = FuncSt.ReturnKey_Auto_Start
            BotStateControler()
        End Sub

        Private Sub frm_AutoManKey_BoxNo(ByVal BoxID As Integer) Handles frm_AutoManKey.BoxNo
            ' The box number is stored before the manual-return states run.
            mBoxNo = BoxID
            oBotStateControl.mActiveState = FuncSt.ReturnKey_Man_Start
            BotStateControler()
        End Sub


        Private Sub frm_KWLogin_Cancel() Handles frm_KWLogin.Cancel
            oBotStateControl.mActiveState = FuncSt.User_Cancel
            BotStateControler()
        End Sub

        ''' <summary>
        ''' Stores the ID and PIN for user 1, 2 or 3 by mLoginMode (a negative PIN asks for the
        ''' fingerprint logon) and asks the cabinet, still in back door, whether this user may go on.
        ''' </summary>
        Private Sub frm_KWLogin_Login(ByVal UID As Integer, ByVal PIN As Integer) Handles frm_KWLogin.Login
            ' The serial is parsed with Val, so a non-numeric serial passes 0. A PIN still
            ' negative after the fingerprint logon means the logon failed.
            If PIN < 0 Then PIN = oFP_Mgr.DoFingerPrintLogon(UID, CLng(Val(oKWConfigMgr.KW_Info.mSerial)))
            ' The login form is hidden and repainted before the blocking wait below.
            frm_KWLogin.Visible = False
            Application.DoEvents()
            If PIN < 0 Then
                oBotStateControl.mActiveState = FuncSt.InvalidLogon
            Else
                ' Each branch stores the credentials for later packets and sends the query, with
                ' user 1 getting no key list. In any other mode nothing is sent, and
                ' BotStateControler runs on the unchanged state.
                Select Case mLoginMode
                    Case LoginModes.BD_L1
                        mUID_1 = UID
                        mPIN_1 = PIN
                        BuildUserQueryPacket(KWMsg.Cmds.AUX_CONFIRM_USER_PIN, 1, UID, PIN, Nothing)
                        oSCMptr.Send_KW_Msg(ComPacket, True)
                        WaitOnMsg(KWMsg.Cmds.AUX_CONFIRM_USER_PIN_REPLY, FuncSt.User1Validated, FuncSt.CommError, OptProc.ParseBD_UID_PIN_Query)
                    Case LoginModes.BD_L2
                        mUID_2 = UID
                        mPIN_2 = PIN
                        BuildUserQueryPacket(KWMsg.Cmds.AUX_QUERY_MU_LOGIN_4_KEYLIST, 2, UID, PIN, mMultiKeyList)
                        oSCMptr.Send_KW_Msg(ComPacket, True)
                        WaitOnMsg(KWMsg.Cmds.AUX_QUERY_MU_LOGIN_4_KEYLIST_REPLY, FuncSt.User2Validated, FuncSt.CommError, OptProc.User2_ParseKeyListAccess)
                    Case LoginModes.BD_L3
                        mUID_3 = UID
                        mPIN_3 = PIN
                        BuildUserQueryPacket(KWMsg.Cmds.AUX_QUERY_MU_LOGIN_4_KEYLIST, 3, UID, PIN, mTripKeyList)
                        oSCMptr.Send_KW_Msg(ComPacket, True)
                        WaitOnMsg(KWMsg.Cmds.AUX_QUERY_MU_LOGIN_4_KEYLIST_REPLY, FuncSt.User3Validated, FuncSt.CommError, OptProc.User3_ParseKeyListAccess)
                End Select
            End If
            BotStateControler()
        End Sub

        ''' <summary>
        ''' Back-door user query: byte 0 the login number (1-3), 1-2 the UID and 3-4 the PIN (each sent as
        ''' Encryptor_CRC of its two bytes), 5 the key count, then the keys, high byte first. The reply
        ''' has the status in byte 0 and from byte 5 one record per key: key (2) and status (1 = allowed).
        ''' </summary>
        Private Sub BuildUserQueryPacket(ByVal Cmd As KWMsg.Cmds, ByVal LoginNo As Integer, ByVal UID As Integer, ByVal PIN As Integer, ByVal KeyList() As Integer)
            ' Every positive entry of KeyList is sent, not only even indexes. With KeyList {7, 0,
            ' 300}, bytes 6-9 are 00 07 01 2C, the count is 2 and the size is 10; a Nothing list
            ' gives count 0 and size 6.
            Dim i As Integer
            Dim mKeyCount As Integer = 0
            ComPacket.Reset()
            ComPacket.mCommand = Cmd
            ComPacket.mComMode = KWMsg.ComModeType.BackDoor
            ComPacket.mData(0) = CByte(LoginNo)
            PutCRCWord(1, UID)
            PutCRCWord(3, PIN)
            If KeyList IsNot Nothing Then
                For i = 0 To UBound(KeyList)
                    If KeyList(i) > 0 Then
                        ComPacket.mData(6 + mKeyCount * 2) = gf_GetHighByte(KeyList(i))
                        ComPacket.mData(7 + mKeyCount * 2) = gf_GetLowByte(KeyList(i))
                        mKeyCount += 1
                    End If
                Next
            End If
            ' Only the low byte of the count is sent, so the count must stay below 256.
            ComPacket.mData(5) = gf_GetLowByte(mKeyCount)
            ComPacket.mMsgSize = (mKeyCount * 2) + 6
        End Sub

        ''' <summary>
        ''' Writes the checksum of Value's two bytes, high byte first, at Pos and Pos+1.
        ''' </summary>
        Private Sub PutCRCWord(ByVal Pos As Integer, ByVal Value As Integer)
            Dim mCRC As Integer = Encryptor_CRC(Chr(gf_GetHighByte(Value)) & Chr(gf_GetLowByte(Value)))
            ComPacket.mData(Pos) = gf_GetHighByte(mCRC)
            ComPacket.mData(Pos + 1) = gf_GetLowByte(mCRC)
        End Sub

        ''' <summary>
        ''' AUX_RETURN_KEY_LIST: byte 0 the key count, then for each key chosen on the list form its
        ''' number and note ID (2 bytes each, high byte first). The auto and manual paths send the same
        ''' packet with byte 0 replaced by the key count or the box number. False when no key is chosen.
        ''' </summary>
        Private Function BuildReturnKeyComPacket() As Boolean
            Dim I As Integer
            Dim J As Integer = 1
            mKeyList = frm_ReturnKey.GetTotalKeyList
            ComPacket.Reset()
            ComPacket.mCommand = KWMsg.Cmds.AUX_RETURN_KEY_LIST
            ' Stopping one short of UBound keeps I + 1 inside the array. For {12, 5, 0, 0, 40, 9},
            ' J goes 1, 5, 9, so byte 0 is (9 - 1) \ 4 = 2 and the size is 9.
            For I = 0 To UBound(mKeyList) - 1 Step 2
                If mKeyList(I) > 0 Then
                    ComPacket.Data(J) = gf_GetHighByte(mKeyList(I))
                    ComPacket.Data(J + 1) = gf_GetLowByte(mKeyList(I))
                    ComPacket.Data(J + 2) = gf_GetHighByte(mKeyList(I + 1))
                    ComPacket.Data(J + 3) = gf_GetLowByte(mKeyList(I + 1))
                    J += 4
                End If
            Next
            ComPacket.Data(0) = gf_GetLowByte((J - 1) \ 4)
            ComPacket.mMsgSize = J
            Return J > 1
        End Function

    End Class


    Partial Private Class SCM_RemoveGrp
        Implements IDisposable
        Public Event BotEvent As BotEventEventHandler
        Public WithEvents frm_KWLogin As frmLogin
        Public WithEvents frm_RemoveGrp As frmRemoveGrp
        Private oSCMptr As SCM
        Private oDBMgrPtr As KW_DB_Mgr
        Private mActiveState As FuncSt
        Private mContinueFlag As Boolean
        Private mMsgTimeOutFlag As Boolean
        Private mBotExitCode As KW_BotEventType
        Private mAlarmCt As Integer
        Private mMsgString As String

        ''' <summary>
        ''' Keeps the SCM and database pointers and gives this bot a new ComPacket. ShowDialog
        ''' blocks, so Start returns only after the login form closes.
        ''' </summary>
        Public Sub Start(ByRef SCMptr As SCM, ByRef DBMgrPtr As KW_DB_Mgr)
            oSCMptr = SCMptr
            oDBMgrPtr = DBMgrPtr
            oSCMptr = SCMptr

            ComPacket = New KWMsg
            frm_KWLogin = New frmLogin(mSCM_KPBioModeFlag)
            frm_KWLogin.ShowDialog()
        End Sub

    End Class
End Class
