Imports System.IO
Imports System.IO.Ports
Imports System.Net.Sockets
Imports System.Threading

''' <summary>
''' The communicator between KeyPro and one KeyWatcher cabinet: the bots of SCM_ControlMgr send their
''' KWMsg frames through it and poll mValidMsgFlag / mRx_Msg for the reply.
''' Transport by KWParams.mConnectionType: Direct and USB over the cabinet's COM port, LAN over TCP to
''' mIpAddress:mIPRemotePort, Modem through the PC's modem port (init string, dial command, phone number).
''' Frame on the wire, every 16-bit field high byte first (as the payloads and the CRC input are):
'''   header(2: A55A front door, 5AA5 back door) size(2) command(2) data(size) CRC(2)
''' CRC = KWMsg.flCalculateCRC_II (over size, command and data). A frame with a bad CRC is dropped.
''' </summary>
Public Class SCM

    Public Enum ConnStats
        AtemptingConnection
        Connected
        NotConnected
    End Enum

    Public Event MsgResponseTimeOut()
    Public Event ConnectionStatus(ByVal N As ConnStats, ByVal S As String)

    ''' <summary>The last valid message received from the cabinet.</summary>
    Public mRx_Msg As New KWMsg
    ''' <summary>Set True when a whole valid message is in mRx_Msg; the bots clear it.</summary>
    Public mValidMsgFlag As Boolean

    Private Const MSG_TIMEOUT As Integer = 4000         ' ms to wait for a reply
    Private Const CONNECT_TIMEOUT As Integer = 5000     ' ms for a TCP connect
    Private Const MAX_MSG_SIZE As Integer = 512

    Private mBaudRate As Integer = 38400
    Private mSerialNo As Long                           ' cabinet serial, sent with the back-door logon
    Private mBackDoorFlag As Boolean                    ' back-door session: frames get the back-door header
    Private oLink As Stream
    Private oTcp As TcpClient
    Private oPort As SerialPort
    Private oRxThread As Thread
    Private oReplyTimer As Threading.Timer
    Private ReadOnly oTxLock As New Object

    Public Sub New()
        oReplyTimer = New Threading.Timer(AddressOf ReplyTimer_Elapsed, Nothing, Timeout.Infinite, Timeout.Infinite)
    End Sub

    Public Sub Init_BaudRate(ByVal BaudRate As Integer)
        mBaudRate = BaudRate
    End Sub

    ''' <summary>
    ''' Opens the link the cabinet's settings name. Returns 1 when connected, 0 when not.
    ''' </summary>
    Public Function ConnectKW(ByVal KW_Info As KWParams, ByVal KeyPro_Info As KeyProParams) As Integer
        Dim sWhere As String = ""
        If Not oLink Is Nothing Then Disconnect()
        mSerialNo = CLng(Val(KW_Info.mSerial))
        mBackDoorFlag = False
        Try
            Select Case KW_Info.mConnectionType
                Case KWConnectionModeType.Direct, KWConnectionModeType.USB
                    sWhere = SysPortName(CStr(KW_Info.mCommPort))
                    RaiseEvent ConnectionStatus(ConnStats.AtemptingConnection, sWhere)
                    OpenPort(sWhere)
                Case KWConnectionModeType.LAN
                    sWhere = KW_Info.mIpAddress & ":" & KW_Info.mIPRemotePort
                    RaiseEvent ConnectionStatus(ConnStats.AtemptingConnection, sWhere)
                    oTcp = New TcpClient
                    If Not oTcp.ConnectAsync(KW_Info.mIpAddress, CInt(KW_Info.mIPRemotePort)).Wait(CONNECT_TIMEOUT) Then
                        Throw New IOException("no answer from " & sWhere)
                    End If
                    oTcp.NoDelay = True
                    oLink = oTcp.GetStream
                Case KWConnectionModeType.Modem
                    sWhere = SysPortName(KeyPro_Info.mModemPort) & " " & KW_Info.mModemDial
                    RaiseEvent ConnectionStatus(ConnStats.AtemptingConnection, sWhere)
                    OpenPort(SysPortName(KeyPro_Info.mModemPort))
                    ModemCommand(KeyPro_Info.mModemInit, "OK", KeyPro_Info.mModemInitTimeOut)
                    ModemCommand(KeyPro_Info.mModemDialCmd & KW_Info.mModemDial, "CONNECT", KeyPro_Info.mModemInitTimeOut)
                Case Else
                    Return 0
            End Select
        Catch ex As Exception
            Debug.WriteLine("ConnectKW " & sWhere & ": " & ex.Message)
            CloseLink()
            Return 0
        End Try

        mValidMsgFlag = False
        oRxThread = New Thread(AddressOf RxLoop)
        oRxThread.IsBackground = True
        oRxThread.Start(oLink)
        RaiseEvent ConnectionStatus(ConnStats.Connected, sWhere)
        Return 1
    End Function

    Public Sub Disconnect()
        oReplyTimer.Change(Timeout.Infinite, Timeout.Infinite)
        CloseLink()
        mBackDoorFlag = False
        RaiseEvent ConnectionStatus(ConnStats.NotConnected, "")
    End Sub

    ''' <summary>
    ''' Sends one message. With ReplyExpected the reply timer runs: no valid reply within MSG_TIMEOUT
    ''' raises MsgResponseTimeOut.
    ''' </summary>
    Public Sub Send_KW_Msg(ByVal Msg As KWMsg, ByVal ReplyExpected As Boolean)
        Dim Frame() As Byte
        Dim i As Integer

        ' Between BackDoor_LogOn and BackDoor_LogOff every message goes through the back door.
        If mBackDoorFlag Or Msg.mComMode = KWMsg.ComModeType.BackDoor Then
            Msg.mHeader = CInt(SCM_Glbl.glHEADER_BACKDOOR)
        Else
            Msg.mHeader = CInt(SCM_Glbl.glHEADER_FRONTDOOR)
        End If
        Msg.mCRC = CInt(Msg.flCalculateCRC_II())

        ReDim Frame(Msg.mMsgSize + 7)
        Frame(0) = gf_GetHighByte(Msg.mHeader)
        Frame(1) = gf_GetLowByte(Msg.mHeader)
        Frame(2) = gf_GetHighByte(Msg.mMsgSize)
        Frame(3) = gf_GetLowByte(Msg.mMsgSize)
        Frame(4) = gf_GetHighByte(Msg.mCommand)
        Frame(5) = gf_GetLowByte(Msg.mCommand)
        For i = 0 To Msg.mMsgSize - 1
            Frame(6 + i) = Msg(i)
        Next
        Frame(Msg.mMsgSize + 6) = gf_GetHighByte(Msg.mCRC)
        Frame(Msg.mMsgSize + 7) = gf_GetLowByte(Msg.mCRC)

        ' A reply still on its way for an earlier message must not answer this one.
        mValidMsgFlag = False
        If ReplyExpected Then
            oReplyTimer.Change(MSG_TIMEOUT, Timeout.Infinite)
        End If
        Try
            SyncLock oTxLock
                oLink.Write(Frame, 0, Frame.Length)
                oLink.Flush()
            End SyncLock
        Catch ex As Exception
            ' No link: the reply timer reports it to the bot.
            Debug.WriteLine("Send_KW_Msg: " & ex.Message)
        End Try
    End Sub

    ''' <summary>Front-door logon of a cabinet user: UID and PIN, 2 bytes each.</summary>
    Public Sub LogOn(ByVal UID As Integer, ByVal PIN As Integer)
        mBackDoorFlag = False
        Send_KW_Msg(NewMsg(KWMsg.Cmds.AUX_LOGON, UID, PIN), True)
    End Sub

    Public Sub LogOff()
        Send_KW_Msg(NewMsg(KWMsg.Cmds.AUX_LOGOFF), True)
    End Sub

    ''' <summary>Back-door (PC) logon: the cabinet's serial number, 4 bytes.</summary>
    Public Sub BackDoor_LogOn()
        mBackDoorFlag = True
        Send_KW_Msg(NewMsg(KWMsg.Cmds.AUX_BD_LOGON, HiWord(mSerialNo), LoWord(mSerialNo)), True)
    End Sub

    Public Sub BackDoor_LogOff()
        Send_KW_Msg(NewMsg(KWMsg.Cmds.AUX_BD_LOGOFF), True)
        mBackDoorFlag = False
    End Sub

    Public Sub BD_Ping_NoReply()
        Send_KW_Msg(NewMsg(KWMsg.Cmds.AUX_BACKDOOR_PING_NORESPONCE), False)
    End Sub

    Public Sub Ping_NoReply()
        Send_KW_Msg(NewMsg(KWMsg.Cmds.AUX_FRONTDOOR_PING_NO_REPLY), False)
    End Sub

#Region "Helpers"

    ''' <summary>A message with the given 16-bit words as data, high byte first.</summary>
    Private Function NewMsg(ByVal Cmd As KWMsg.Cmds, ByVal ParamArray Words() As Integer) As KWMsg
        Dim Msg As New KWMsg
        Dim i As Integer
        Msg.mCommand = Cmd
        For i = 0 To Words.Length - 1
            Msg(2 * i) = gf_GetHighByte(Words(i))
            Msg(2 * i + 1) = gf_GetLowByte(Words(i))
        Next
        Msg.mMsgSize = 2 * Words.Length
        Return Msg
    End Function

    ''' <summary>
    ''' A port number or COM name as the system names it: COMn is /dev/ttyS(n-1) where there are no
    ''' COM names (Linux under Mono).
    ''' </summary>
    Private Function SysPortName(ByVal Port As String) As String
        Port = Trim(Port)
        If IsNumeric(Port) Then Port = "COM" & CInt(Port)
        If Path.DirectorySeparatorChar = "/"c And UCase(Port).StartsWith("COM") Then
            Port = "/dev/ttyS" & (CInt(Val(Mid(Port, 4))) - 1)
        End If
        Return Port
    End Function

    Private Sub OpenPort(ByVal Name As String)
        oPort = New SerialPort(Name, mBaudRate, Parity.None, 8, StopBits.One)
        Try
            oPort.Open()
            oLink = oPort.BaseStream
        Catch ex As IOException When File.Exists(Name)
            ' Mono cannot set the modem lines of a pseudo terminal (a line made by socat): it is read
            ' and written as a file.
            oPort = Nothing
            oLink = New FileStream(Name, FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite, 1)
        End Try
    End Sub

    ''' <summary>Sends an AT command to the modem and waits up to TimeOutSec for the expected answer.</summary>
    Private Sub ModemCommand(ByVal Cmd As String, ByVal Answer As String, ByVal TimeOutSec As Integer)
        Dim sRx As String = ""
        Dim Until As Date = Now.AddSeconds(IIf(TimeOutSec > 0, TimeOutSec, 30))
        oPort.DiscardInBuffer()
        oPort.Write(Cmd & vbCr)
        oPort.ReadTimeout = 500
        Do While InStr(sRx, Answer) = 0
            If Now > Until Then Throw New IOException("modem: no " & Answer & " to " & Cmd)
            Try
                sRx = sRx & Chr(oPort.ReadByte())
            Catch ex As TimeoutException
            End Try
            If InStr(sRx, "NO CARRIER") > 0 Or InStr(sRx, "BUSY") > 0 Or InStr(sRx, "ERROR") > 0 Then
                Throw New IOException("modem: " & sRx)
            End If
        Loop
        oPort.ReadTimeout = SerialPort.InfiniteTimeout
    End Sub

    Private Sub CloseLink()
        Try
            If Not oTcp Is Nothing Then oTcp.Close()
            If Not oPort Is Nothing Then oPort.Close()
        Catch ex As Exception
        End Try
        oTcp = Nothing
        oPort = Nothing
        oLink = Nothing
        If Not oRxThread Is Nothing Then oRxThread.Join(1000)
        oRxThread = Nothing
    End Sub

    Private Sub ReplyTimer_Elapsed(ByVal State As Object)
        RaiseEvent MsgResponseTimeOut()
    End Sub

    ''' <summary>
    ''' Reads frames until the link closes. Each frame whose CRC checks becomes mRx_Msg and sets
    ''' mValidMsgFlag; bytes that do not start a frame are skipped.
    ''' </summary>
    Private Sub RxLoop(ByVal LinkObj As Object)
        Dim Link As Stream = CType(LinkObj, Stream)
        Dim Hdr(5) As Byte
        Dim Body() As Byte
        Dim Header, Size, i As Integer
        Dim Msg As KWMsg
        Try
            Do
                ' Header: slide one byte at a time until A55A or 5AA5.
                ReadFully(Link, Hdr, 0, 2)
                Header = Hdr(0) * 256 + Hdr(1)
                Do While Header <> SCM_Glbl.glHEADER_FRONTDOOR And Header <> SCM_Glbl.glHEADER_BACKDOOR
                    Hdr(0) = Hdr(1)
                    ReadFully(Link, Hdr, 1, 1)
                    Header = Hdr(0) * 256 + Hdr(1)
                Loop
                ReadFully(Link, Hdr, 2, 4)
                Size = Hdr(2) * 256 + Hdr(3)
                If Size > MAX_MSG_SIZE Then Continue Do
                ReDim Body(Size + 1)
                ReadFully(Link, Body, 0, Size + 2)

                Msg = New KWMsg
                Msg.mHeader = Header
                If Header = SCM_Glbl.glHEADER_BACKDOOR Then Msg.mComMode = KWMsg.ComModeType.BackDoor
                Msg.mMsgSize = Size
                Msg.mCommand = CType(Hdr(4) * 256 + Hdr(5), KWMsg.Cmds)
                For i = 0 To Size - 1
                    Msg(i) = Body(i)
                Next
                Msg.mCRC = Body(Size) * 256 + Body(Size + 1)
                If Msg.flCalculateCRC_II() = Msg.mCRC Then
                    oReplyTimer.Change(Timeout.Infinite, Timeout.Infinite)
                    mRx_Msg = Msg
                    mValidMsgFlag = True
                Else
                    Debug.WriteLine("SCM: CRC error, command " & Msg.mCommand)
                End If
            Loop
        Catch ex As Exception
            ' Link closed (Disconnect or the cabinet hung up).
        End Try
    End Sub

    Private Sub ReadFully(ByVal Link As Stream, ByVal Buf() As Byte, ByVal Offset As Integer, ByVal Count As Integer)
        Dim n As Integer
        Do While Count > 0
            n = Link.Read(Buf, Offset, Count)
            If n <= 0 Then Throw New EndOfStreamException
            Offset += n
            Count -= n
        Loop
    End Sub

#End Region

End Class
