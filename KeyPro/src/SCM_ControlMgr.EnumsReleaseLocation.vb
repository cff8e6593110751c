' Declares the numeric codes shared by the device-control bots, plus a nested bot that releases a
' box and slot on the device through a login form and a release form. The form events send
' requests through oSCMptr, then WaitOnMsg pumps the Windows message loop until a reply, a timeout
' or a cancel arrives, sets oBotStateControl.mActiveState, and the handler calls BotStateControler
' to act on it. mInWait, mWaitCancelled, mMsgTimeOutFlag and oSCMptr.mValidMsgFlag are the state
' shared by the wait loop and the event handlers. A module at the end supplies kernel32
' serial-port declarations and the byte and word helpers that pack the outgoing data.
Option Strict Off
Option Explicit On

Imports KeyPro.KW_ADO_DB
Imports System.io
Imports KP_DeviceManager.SCM_KeyWatcher

'
' Note to programmers: when adding a function to the SCM, the programmer is responsible for select an appropriate Endian order for the data structures and make sure that the LoginSCM program is compiled with the same Endian order. You can do this in the KW_Comp_Constansts.vb module.
'
Partial Public Class SCM_ControlMgr
    ' **** Delegates and Event Declarations ****

    Public Enum KW_BotEventType
        ''' <summary>
        ''' Values are explicit and have gaps, so a new member needs its own number;
        ''' frm_KWLogin_Cancel stores UserCancel (20) in mBotExitCode.
        ''' </summary>
        SystemBusy = 1
        KWNotResponding = 2
        Invalid_Logon = 10
        UserCancel = 20
        KW_LockedOut = 21
        Grp_DoesNotExist = 22
        IncorrectKWSN = 23
        NoAccess = 24
        ColdBootKW = 25
        ABSwitchError = 26
        Comm_Error = 201
        FunctionComplete = 255
    End Enum

    ''' <summary>
    ''' Only the first member is numbered, so each later one is one more than the previous:
    ''' RELEASE_LOCATION is 16 and SYNC_ALL_KWS is 17, and inserting a member mid-list renumbers
    ''' everything after it.
    ''' </summary>
    Public Enum KW_FunctionType
        UPLOAD_DB = 1
        DOWNLOAD_DB
        SYSNC_DB
        REMOVE_KEY
        REMOVE_GROUP
        RETURN_KEY
        SETUP
        DOWNLOAD_TRANSACTIONS
        DOWNLOAD_TRANSACTIONS_SCHED
        ALARM
        IDENTIFY
        LIVEKEY_INUSE_REPORT
        LIVEKEY_INVENTORY_REPORT
        LIVEKEY_AND_ALARM_REPORT
        RETURN_KEY_W_NOTES
        RELEASE_LOCATION
        SYNC_ALL_KWS

    End Enum

    ''' <summary>
    ''' INVENTORY has no initializer and so is 0, which leaves 1 unused between it and INUSE.
    ''' </summary>
    Public Enum LiveKeyReport_Types
        INVENTORY
        INUSE = 2
        KEY_ALARM_STATUS = 3
    End Enum
    ''' <summary>
    ''' The first five members are implicitly 0 to 4 and the rest are explicit; ParseRelLocReply
    ''' compares the first reply byte with AUX_BOX_OR_SLOT_DOESNOTEXIST (71).
    ''' </summary>
    Public Enum KWStatusReply
        AUX_NO_ERROR
        AUX_UNKNOWN_COMMAND
        AUX_NOACCESS
        AUX_DB_ERROR
        AUX_LOCKED_OUT
        AUX_DB_ERROR_LOCKED = 11
        AUX_DB_REC_NOT_VALID = 32
        AUX_DB_REC_NOTUPDATED = 42
        AUX_DB_REC_NOTADDED = 43
        AUX_DB_REC_NOTDELETED = 44
        AUX_DB_REC_DBFULL = 45
        AUX_DB_REC_OUTOFRANGE = 46
        AUX_DB_USER_INVALID = 47
        AUX_DB_RECORD_INVALID = 48
        AUX_DB_REC_NOTDELETED_KEYS_OUT = 49
        AUX_DB_REC_UNKNOWN_REQ_TYPE = 64
        AUX_COMM_SEQUENCE_ERROR = 65
        AUX_DATA_OUTOFRANGE = 66
        AUX_COMM_FUNCT_SEQUENCE_ERROR = 67
        AUX_TRANSACTION_DB_EMPTY = 68
        AUX_ALARM_DB_EMPTY = 69
        AUX_DOOR_NOT_OPENED = 70
        AUX_BOX_OR_SLOT_DOESNOTEXIST = 71
        AUX_USER_CANT_GET_ALL_KEYS = 72
        AUX_BIOMETRIC_ERROR = 80
        AUX_BIOTEMPLATE_NOT_VALID = 81
    End Enum

    ''' <summary>
    ''' State1 to State4 take 0 to 3, and StateComplete stands apart at 100.
    ''' </summary>
    Public Enum SystemSyncState
        State1
        State2
        State3
        State4
        StateComplete = 100


    End Enum

    Public Delegate Sub KWFunctionCompleteEventHandler(ByVal KWFunction As KW_FunctionType)
    Public Delegate Sub LiveKeyDataEventHandler(ByVal LiveKeyCol As Collection)

    Public Delegate Sub CommStatusEventHandler(ByVal N As SCM.ConnStats, ByVal S As String)

    Partial Private Class SCM_Release_LocationBot
        Implements IDisposable

        ''' <summary>
        ''' True only while the WaitOnMsg loop runs; the cancel handlers read it to choose between
        ''' ending the wait and calling BotStateControler directly.
        ''' </summary>
        Private mInWait As Boolean
        Private mWaitCancelled As Boolean

        ''' <summary>
        ''' The request must already be sent when this is called; the reply's command picks
        ''' mNextState or mErrorState, and the OptProc value can then override that choice.
        ''' </summary>
        Public Sub WaitOnMsg(ByVal WaitCmd As KWMsg.Cmds, ByVal NextState As FuncSt, ByVal ErrorState As FuncSt, ByVal OP As OptProc)
            SetBotNextState(WaitCmd, NextState, ErrorState, OP)
            ' Spins on DoEvents until a valid reply arrives, BotMsgTimeout sets the timeout
            ' flag or a form's Cancel ends the wait. Form events can run while this call is
            ' still on the stack.
            mWaitCancelled = False
            mInWait = True
            Do Until (oSCMptr.mValidMsgFlag Or mMsgTimeOutFlag Or mWaitCancelled)
                System.Windows.Forms.Application.DoEvents()
            Loop
            mInWait = False

            ' A cancel keeps the state the Cancel handler set. When both flags are set, the
            ' timeout wins and the received message is ignored.
            If mWaitCancelled Then
            ElseIf mMsgTimeOutFlag Then
                oBotStateControl.mActiveState = FuncSt.Msg_TimeOut
            Else
                ' A reply whose command differs from the expected one is logged and sends the bot
                ' to the error state, with no optional parsing.
                If oSCMptr.mRx_Msg.mCommand = oBotStateControl.mWaitOnCmd Then
                    oBotStateControl.mActiveState = oBotStateControl.mNextState
                    If oBotStateControl.mOptionalProccess <> OptProc.NoOp Then
                        Select Case oBotStateControl.mOptionalProccess
                            Case Is = OptProc.NoOp

                            Case Is = OptProc.ParseLogonResponce
                                ' A nonzero first data byte means the device rejected the logon,
                                ' so InvalidLogon replaces UserValidated.
                                If oSCMptr.mRx_Msg.mData.mbytes(0) <> 0 Then
                                    oBotStateControl.mActiveState = FuncSt.InvalidLogon
                                End If
                            Case Is = OptProc.ParseStartResponce
                                ' A nonzero status gives NoAccess; otherwise data byte 1 is kept
                                ' in mMaxVBox and handed to the release form through SetMaxVbox.
                                If oSCMptr.mRx_Msg.mData.mbytes(0) <> 0 Then
                                    oBotStateControl.mActiveState = FuncSt.NoAccess
                                Else
                                    mMaxVBox = oSCMptr.mRx_Msg.mData.mbytes(1)
                                    mfrmRel_Loc.SetMaxVbox(mMaxVBox)
                                End If
                            Case Is = OptProc.ParseRelLocReply
                                ' Only this status shows a message, and the state stays at the
                                ' next state passed in (NormalExit from the release handler), so
                                ' other nonzero statuses pass without notice.
                                If oSCMptr.mRx_Msg.mData.mbytes(0) = KWStatusReply.AUX_BOX_OR_SLOT_DOESNOTEXIST Then
                                    mMsgString = gf_Get_GlobalString("2559")
                                    MsgBox(mMsgString, MsgBoxStyle.OkOnly + MsgBoxStyle.Information)
                                End If
                        End Select
                    End If
                Else
                    ' The log line joins the expected command, the received command and the
                    ' current state with no separators between the values.
                    oLogger.AddLogEntry("*SCM Err* Ex>" & WaitCmd & "Rx>" & oSCMptr.mRx_Msg.mCommand & "St>" & oBotStateControl.mActiveState)
                    oBotStateControl.mActiveState = oBotStateControl.mErrorState
                End If
            End If
            ' Both flags are cleared here and nowhere else in this code, so a reply or timeout
            ' left over from this wait cannot end the next one.
            oSCMptr.mValidMsgFlag = False
            mMsgTimeOutFlag = False
        End Sub

        Public Delegate Sub BotEventEventHandler(ByVal BotEvent As KW_BotEventType)

        ''' <summary>
        ''' Values of 100 and above are the exit, cancel and error states; 254 is set by WaitOnMsg
        ''' on timeout.
        ''' </summary>
        Public Enum FuncSt
            Init = 0
            UserValidated = 5
            ShowGUI = 6
            Wait_n_Hold = 7
            NeedUpdate = 8
            LogOff = 10
            NormalExit = 100
            UserCancel = 101
            NoAccess = 102
            NoAccessMsg = 103
            BotExit = 200
            Terminate = 250
            LogonResponceError = 251
            InvalidLogon = 253
            Msg_TimeOut = 254
            CommError = 255
        End Enum

        ''' <summary>
        ''' Chooses which reply check WaitOnMsg runs after a command match; NoOp skips the Select
        ''' entirely.
        ''' </summary>
        Public Enum OptProc
            NoOp = 0
            ParseLogonResponce = 1
            ParseStartResponce = 2
            ParseRelLocReply = 3
        End Enum

#Region "IDisposable Support"
        ' IDisposable
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
#End Region

        ''' <summary>
        ''' Each form that exists is hidden and has mParentShutdownRequest set before Close, so the
        ''' form can tell this close apart from a user close.
        ''' </summary>
        Private Sub Bot_CleanExit()
            If Not frm_KWLogin Is Nothing Then
                frm_KWLogin.Visible = False
                frm_KWLogin.mParentShutdownRequest = True
                frm_KWLogin.Close()
            End If
            If Not mfrmRel_Loc Is Nothing Then
                mfrmRel_Loc.Visible = False
                mfrmRel_Loc.mParentShutdownRequest = True
                mfrmRel_Loc.Close()
            End If
        End Sub

        ''' <summary>
        ''' A negative PIN selects the fingerprint path; either way the reply is awaited, the form
        ''' is hidden and BotStateControler acts on the state WaitOnMsg left.
        ''' </summary>
        Private Sub frm_KWLogin_Login(ByVal UID As Integer, ByVal PIN As Integer) Handles frm_KWLogin.Login
            Dim FPUID As Integer

            ' Val turns the configured serial into a number, reading 0 when it does not start with
            ' digits.
            If PIN < 0 Then
                'User has been validated in the FP DB. Do external Login with negative PIN set to User ID. This is done so the admin user ID is passed along not the FP ID. 
                FPUID = oFP_Mgr.DoFingerPrintLogon(UID, CLng(Val(oKWConfigMgr.KW_Info.mSerial)))
                ' A negative result skips contacting the device and goes straight to InvalidLogon;
                ' otherwise the fingerprint result is sent as the PIN.
                If FPUID >= 0 Then
                    oSCMptr.LogOn(UID, FPUID)
                    WaitOnMsg(KWMsg.Cmds.AUX_LOGON_REPLY, FuncSt.UserValidated, FuncSt.LogonResponceError, OptProc.ParseLogonResponce)
                    frm_KWLogin.Visible = False
                    ' Lets the hidden form repaint before the state handling runs.
                    System.Windows.Forms.Application.DoEvents()
                    BotStateControler()
                Else
                    oBotStateControl.mActiveState = FuncSt.InvalidLogon
                    BotStateControler()
                End If
            Else
                oSCMptr.LogOn(UID, PIN)
                WaitOnMsg(KWMsg.Cmds.AUX_LOGON_REPLY, FuncSt.UserValidated, FuncSt.LogonResponceError, OptProc.ParseLogonResponce)
                frm_KWLogin.Visible = False
                System.Windows.Forms.Application.DoEvents()
                BotStateControler()
            End If
        End Sub

        ''' <summary>
        ''' During a wait this only ends the loop, keeping BotExit; the suspended login handler then
        ''' calls BotStateControler itself, which stops it from running twice.
        ''' </summary>
        Private Sub frm_KWLogin_Cancel() Handles frm_KWLogin.Cancel
            oBotStateControl.mActiveState = FuncSt.BotExit
            mBotExitCode = KW_BotEventType.UserCancel
            If mInWait Then
                mWaitCancelled = True
                Exit Sub
            End If
            BotStateControler()
        End Sub

        ''' <summary>
        ''' Only sets the flag that WaitOnMsg polls; because the flag is not cleared when a wait
        ''' starts, one set between waits ends the next wait as a timeout at once.
        ''' </summary>
        Public Sub BotMsgTimeout()
            mMsgTimeOutFlag = True
        End Sub

        ''' <summary>
        ''' Packs the box into one byte and the slot high byte first: BoxNo 3 and SlotNo 300
        ''' (&amp;H12C) give bytes 3, 1, 44, and a box above 255 keeps only its low eight bits.
        ''' </summary>
        Private Sub mfrmRel_Loc_ReleaseLocation(ByVal BoxNo As Integer, ByVal SlotNo As Integer) Handles mfrmRel_Loc.ReleaseLocation
            ComPacket.mCommand = KWMsg.Cmds.AUX_REL_LOCATION_DATA
            ComPacket.mData.mbytes(0) = gf_GetLowByte(BoxNo)
            ComPacket.mData.mbytes(1) = gf_GetHighByte(SlotNo)
            ComPacket.mData.mbytes(2) = gf_GetLowByte(SlotNo)
            ComPacket.mMsgSize = 3
            oSCMptr.Send_KW_Msg(ComPacket, True)
            WaitOnMsg(KWMsg.Cmds.AUX_REL_LOCATION_DATA_REPLY, FuncSt.NormalExit, FuncSt.CommError, OptProc.ParseRelLocReply)
            System.Windows.Forms.Application.DoEvents()
            BotStateControler()
        End Sub

        ''' <summary>
        ''' Mirrors the login cancel but uses UserCancel and leaves mBotExitCode unchanged.
        ''' </summary>
        Private Sub mfrmRel_Loc_Cancel() Handles mfrmRel_Loc.Cancel
            oBotStateControl.mActiveState = FuncSt.UserCancel
            If mInWait Then
                mWaitCancelled = True
                Exit Sub
            End If
            BotStateControler()
        End Sub


    End Class

End Class

Friend Module SCM_Glbl

    ' Non Helper funtions and subs
#Region "CommHelper.vb"

    ''' <summary>
    ''' &amp;H80000000 is a negative Integer in VB, but its bit pattern is the one CreateFile
    ''' receives.
    ''' </summary>
    Public Const GENERIC_READ As Integer = &H80000000
    Public Const GENERIC_WRITE As Integer = &H40000000
    Public Const OPEN_EXISTING As Integer = 3
    Public Const FILE_ATTRIBUTE_NORMAL As Integer = &H80
    Public Const NOPARITY As Integer = &H0
    Public Const ONESTOPBIT As Integer = &H0


    ''' <summary>
    ''' Sequential layout makes the fields marshal in declared order, so their order and sizes must
    ''' not change; fBitFields holds the DCB flag bits packed into one Integer.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential)> Public Structure DCB
        Dim DCBlength As Integer        '/* sizeof(DCB)                   */
        Dim BaudRate As Integer         '/* Baudrate at which running     */
        Dim fBitFields As Integer       '/* See Below                     */
        Dim wReserved As Short        '/* Not currently used            */
        Dim XonLim As Short           '/* Transmit XON threshold        */
        Dim XoffLim As Short          '/* Transmit XOFF threshold       */
        Dim ByteSize As Byte         '/* Number of bits/byte, 4-8      */
        Dim Parity As Byte           '/* 0-4=None,Odd,Even,Mark,Space  */
        Dim StopBits As Byte         '/* 0,1,2 = 1, 1.5, 2             */
        Dim XonChar As Byte          '/* Tx and Rx XON character       */
        Dim XoffChar As Byte         '/* Tx and Rx XOFF character      */
        Dim ErrorChar As Byte        '/* Error replacement char        */
        Dim EofChar As Byte          '/* End of Input character        */
        Dim EvtChar As Byte          '/* Received Event character      */
        Dim wReserved1 As Short       '/* Fill for now.                 */
    End Structure
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential)> Public Structure COMMTIMEOUTS
        Dim ReadIntervalTimeout As Integer
        Dim ReadTotalTimeoutMultiplier As Integer
        Dim ReadTotalTimeoutConstant As Integer
        Dim WriteTotalTimeoutMultiplier As Integer
        Dim WriteTotalTimeoutConstant As Integer
    End Structure


    Public Class CommException
        Inherits ApplicationException

        Public Sub New(ByVal Reason As String)
            MyBase.New(Reason)
        End Sub
    End Class

    ''' <summary>
    ''' Auto lets the runtime choose the ANSI or Unicode CreateFile export and marshal lpFileName to
    ''' match.
    ''' </summary>
    Declare Auto Function CreateFile Lib "kernel32.dll" (ByVal lpFileName As String, ByVal dwDesiredAccess As Integer, ByVal dwShareMode As Integer, ByVal lpSecurityAttributes As IntPtr, ByVal dwCreationDisposition As Integer, ByVal dwFlagsAndAttributes As Integer, ByVal hTemplateFile As IntPtr) As IntPtr
    Declare Auto Function GetCommState Lib "kernel32.dll" (ByVal nCid As IntPtr, ByRef lpDCB As DCB) As Boolean
    Declare Auto Function SetCommState Lib "kernel32.dll" (ByVal nCid As IntPtr, ByRef lpDCB As DCB) As Boolean
    Declare Auto Function GetCommTimeouts Lib "kernel32.dll" (ByVal hFile As IntPtr, ByRef lpCommTimeouts As COMMTIMEOUTS) As Boolean
    Declare Auto Function SetCommTimeouts Lib "kernel32.dll" (ByVal hFile As IntPtr, ByRef lpCommTimeouts As COMMTIMEOUTS) As Boolean
    Declare Auto Function WriteFile Lib "kernel32.dll" (ByVal hFile As IntPtr, ByVal lpBuffer() As Byte, ByVal nNumberOfBytesToWrite As Integer, ByRef lpNumberOfBytesWritten As Integer, ByVal lpOverlapped As IntPtr) As Boolean
    Declare Auto Function ReadFile Lib "kernel32.dll" (ByVal hFile As IntPtr, ByVal lpBuffer() As Byte, ByVal nNumberOfBytesToRead As Integer, ByRef lpNumberOfBytesRead As Integer, ByVal lpOverlapped As IntPtr) As Boolean
    Declare Auto Function CloseHandle Lib "kernel32.dll" (ByVal hObject As IntPtr) As Boolean

#End Region

    ' Byte/Word Converters

#Region "ByteToWord.vb"
    ' Build high and low bytes
    ' High byte - byte 1 LOBYTE    byte 0

    Public glHEADER_FRONTDOOR As Long = &HA55A
    ''' <summary>
    ''' The two header values are byte-swapped versions of each other.
    ''' </summary>
    Public glHEADER_BACKDOOR As Long = &H5AA5
    Public glMASK_BYTE_HIGH As Long = &HFF00
    Public glMASK_BYTE_LOW As Long = &HFF

    ''' <summary>
    ''' Values 0 to &amp;H7FFF divide by 256, so 300 gives 1; any value with bit 15 or higher set,
    ''' negatives included, keeps bits 8 to 14 and forces bit 7 on: &amp;H812C gives &amp;H81 and -1
    ''' gives 255.
    ''' </summary>
    Public Function gf_GetHighByte(ByVal iInt As Integer) As Byte
        ' Get the upper byte (MSB) from the least significant 16 bits of an integer (full 32 bits)
        If (iInt And &HFFFF8000) = 0 Then
            ' Normal way
            gf_GetHighByte = CByte(Int(iInt / 256))
        Else
            ' High bit of High bit in WORD is on
            gf_GetHighByte = CByte(((iInt And &H7F00) \ 256) Or &H80)
        End If
        Return gf_GetHighByte
    End Function

    ''' <summary>
    ''' Masking to the low eight bits keeps CByte in range for any input, so 300 gives 44 and -1
    ''' gives 255.
    ''' </summary>
    Public Function gf_GetLowByte(ByVal iInt As Integer) As Byte
        ' Get the lower byte ( LSB ) from the least significant 16 bits of an integer ( full 32 bits )
        gf_GetLowByte = CByte(iInt And glMASK_BYTE_LOW)
        Return gf_GetLowByte

    End Function

#End Region

#Region "FCGeneral.vb"
    ''' <summary>
    ''' Sign-extends the low 16 bits: when bit 15 is set, the negative mask sets every higher bit,
    ''' so &amp;H18001 gives -32767; otherwise the result is 0 to 32767.
    ''' </summary>
    Public Function LoWord(ByVal DWord As Long) As Integer
        If DWord And &H8000 Then
            LoWord = DWord Or &HFFFF0000
        Else
            LoWord = DWord And &HFFFF&
        End If
        Return LoWord
    End Function
    ''' <summary>
    ''' &amp;HFFFF0000 is a negative Integer that widens to a Long keeping every bit above 15, so
    ''' &amp;H12345678 gives &amp;H1234 (4660).
    ''' </summary>
    Public Function HiWord(ByVal DWord As Long) As Integer
        HiWord = ((DWord And &HFFFF0000) \ &H10000)
        Return HiWord
    End Function

    ''' <summary>
    ''' Pos is 1-based, so Pos 2 of "AB" returns 66; a Pos past the end returns 0, and Pos of 0 or
    ''' less returns Nothing, which is also 0 for a Byte.
    ''' </summary>
    Public Function gf_GetChar(ByVal Pos As Integer, ByVal s As String) As Byte
        Dim s_Left As String
        If Pos > 0 Then
            If Pos <= Len(s) Then
                s_Left = Left(s, Pos)
                s_Left = Right(s_Left, 1)
                Return Asc(s_Left)
            Else
                Return 0
            End If
        End If
        Return Nothing
    End Function

#End Region

End Module
