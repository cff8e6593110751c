Imports System.Threading
Imports KeyPro

''' <summary>
''' SCM, KeyPro's communicator, against the KeyWatcher stand-in (stubs/KeyWatcher) over LAN on a free
''' port of 127.0.0.1.
''' </summary>
Public Class CabinetCommTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit creates a new instance of this class for each test, so each test gets its own cabinet
    ''' process and port, with one user (ID 7, PIN 1234) and one key. Dispose releases the process
    ''' when the test ends.
    ''' </summary>
    Private ReadOnly oCabinet As New CabinetProcess("serial 654321", "user 7 1234 1 Ann Smith", "key 1 Van 1 1")
    ''' <summary>
    ''' Records every ConnectionStatus value raised by any communicator this instance connects, in
    ''' the order raised. The first test expects exactly AtemptingConnection and then Connected
    ''' after a single ConnectKW.
    ''' </summary>
    Private mStats As New List(Of SCM.ConnStats)
    ''' <summary>
    ''' The MsgResponseTimeOut handler may run on a thread other than the test's, so the count is
    ''' raised with Interlocked. Once it is above zero, Reply stops waiting at once, so any later
    ''' Reply with no reply already flagged returns Nothing.
    ''' </summary>
    Private mTimeOuts As Integer

    Public Sub Dispose() Implements IDisposable.Dispose
        oCabinet.Dispose()
    End Sub

    ''' <summary>A communicator connected to the stand-in as the cabinet with the given serial number.</summary>
    Private Function Connect(ByVal Serial As String) As SCM
        Dim oSCM As New SCM
        AddHandler oSCM.ConnectionStatus, Sub(N As SCM.ConnStats, S As String) mStats.Add(N)
        AddHandler oSCM.MsgResponseTimeOut, Sub() Interlocked.Increment(mTimeOuts)
        Dim KW As New KWParams
        KW.mSerial = Serial
        KW.mConnectionType = KWConnectionModeType.LAN
        KW.mIpAddress = "127.0.0.1"
        KW.mIPRemotePort = oCabinet.Port
        ' ConnectKW must return 1, or the test fails here before any message is sent. The
        ' KeyProParams passed is a fresh one with its default values.
        Assert.Equal(1, oSCM.ConnectKW(KW, New KeyProParams))
        Return oSCM
    End Function

    ''' <summary>Waits as a bot's WaitOnMsg does and returns the reply, or Nothing on MsgResponseTimeOut.</summary>
    Private Function Reply(ByVal oSCM As SCM) As KWMsg
        ' Polls every 5 ms. The wait ends on a flagged reply, on any timeout counted so far, or
        ' after 10 seconds.
        Dim Until As Date = Now.AddSeconds(10)
        Do Until oSCM.mValidMsgFlag Or mTimeOuts > 0 Or Now > Until
            Thread.Sleep(5)
        Loop
        If Not oSCM.mValidMsgFlag Then Return Nothing
        ' Clearing the flag before returning makes the next Reply wait for a new message instead
        ' of returning this one again.
        oSCM.mValidMsgFlag = False
        Return oSCM.mRx_Msg
    End Function

    <Fact>
    Public Sub FrontDoorLogOn_AcceptsUsersPIN_RefusesOther()
        Dim oSCM As SCM = Connect("654321")
        Assert.Equal(New SCM.ConnStats() {SCM.ConnStats.AtemptingConnection, SCM.ConnStats.Connected}, mStats.ToArray)

        oSCM.LogOn(7, 1234)
        Dim Msg As KWMsg = Reply(oSCM)
        Assert.Equal(KWMsg.Cmds.AUX_LOGON_REPLY, Msg.mCommand)
        ' Byte 0 of the logon reply holds its status: 0 for user 7's PIN 1234, and nonzero for
        ' 4321.
        Assert.Equal(0, CInt(Msg(0)))
        oSCM.LogOff()
        Assert.Equal(KWMsg.Cmds.AUX_LOGOFF_REPLY, Reply(oSCM).mCommand)

        oSCM.LogOn(7, 4321)
        Msg = Reply(oSCM)
        Assert.Equal(KWMsg.Cmds.AUX_LOGON_REPLY, Msg.mCommand)
        Assert.NotEqual(0, CInt(Msg(0)))
        oSCM.Disconnect()
    End Sub

    <Fact>
    Public Sub BackDoorLogOn_AcceptsCabinetsSerial_RefusesOther()
        Dim oSCM As SCM = Connect("654321")
        oSCM.BackDoor_LogOn()
        Dim Msg As KWMsg = Reply(oSCM)
        Assert.Equal(KWMsg.Cmds.AUX_BD_LOGON_REPLY, Msg.mCommand)
        Assert.Equal(KWMsg.ComModeType.BackDoor, Msg.mComMode)
        Assert.Equal(0, CInt(Msg(0)))
        ' The back-door session: a back-door command is answered, the bots' pings are not.
        oSCM.Send_KW_Msg(New KWMsg With {.mCommand = KWMsg.Cmds.AUX_REQ_UNREPORTED_TRANS_CNT}, True)
        Assert.Equal(KWMsg.Cmds.AUX_REQ_UNREPORTED_TRANS_CNT_REPLY, Reply(oSCM).mCommand)
        oSCM.BackDoor_LogOff()
        Assert.Equal(KWMsg.Cmds.AUX_BD_LOGOFF_REPLY, Reply(oSCM).mCommand)
        oSCM.Disconnect()

        ' The communicator now gives serial 111111, while the cabinet's serial is 654321.
        oSCM = Connect("111111")
        oSCM.BackDoor_LogOn()
        Msg = Reply(oSCM)
        Assert.Equal(KWMsg.Cmds.AUX_BD_LOGON_REPLY, Msg.mCommand)
        Assert.Equal(CInt(KWMsg.MsgStatus.SSN_Invalid), CInt(Msg(0)))
        oSCM.Disconnect()
    End Sub

    <Fact>
    Public Sub NoReply_RaisesMsgResponseTimeOut_Disconnect_RaisesNotConnected()
        Dim oSCM As SCM = Connect("654321")
        ' The cabinet never answers a ping, so a ping sent expecting a reply times out.
        oSCM.BackDoor_LogOn()
        Reply(oSCM)
        Dim Ping As New KWMsg
        Ping.mCommand = KWMsg.Cmds.AUX_BACKDOOR_PING_NORESPONCE
        oSCM.Send_KW_Msg(Ping, True)
        ' No reply comes, so Reply returns Nothing because the timeout count has turned positive.
        ' Exactly one MsgResponseTimeOut was raised.
        Assert.Null(Reply(oSCM))
        Assert.Equal(1, mTimeOuts)

        oSCM.Disconnect()
        Assert.Equal(SCM.ConnStats.NotConnected, mStats.Last)
    End Sub

    <Fact>
    Public Sub Frame_RoundTrip_CarriesEveryByteAndCRC()
        Dim oSCM As SCM = Connect("654321")
        oSCM.LogOn(7, 1234)
        Reply(oSCM)
        ' The setup options are written and read back: 51 bytes each way, values up to 255.
        Dim Opt As New KWMsg
        Opt.mCommand = KWMsg.Cmds.AUX_GETSET_SETUP_OPTIONS
        Opt(0) = 1
        For i As Integer = 1 To 51
            ' The values run 5, 10, … up to 51 × 5 = 255, the largest byte, so CByte never
            ' overflows.
            Opt(i) = CByte(i * 5)
        Next
        ' Size 52 counts byte 0 (set to 1 here) plus the 51 option bytes. The second request has
        ' size 1 and byte 0 unset, and it gets the options back.
        Opt.mMsgSize = 52
        oSCM.Send_KW_Msg(Opt, True)
        ' After Send_KW_Msg the message's mCRC equals its own recomputed CRC, so sending fills in
        ' the CRC over the bytes set here.
        Assert.Equal(CInt(Opt.flCalculateCRC()), Opt.mCRC)
        Assert.Equal(KWMsg.Cmds.AUX_GETSET_SETUP_OPTIONS_REPLY, Reply(oSCM).mCommand)

        Opt = New KWMsg
        Opt.mCommand = KWMsg.Cmds.AUX_GETSET_SETUP_OPTIONS
        Opt.mMsgSize = 1
        oSCM.Send_KW_Msg(Opt, True)
        Dim Msg As KWMsg = Reply(oSCM)
        Assert.Equal(52, Msg.mMsgSize)
        ' The received CRC must match a CRC recomputed over the received bytes, and each option
        ' byte must come back unchanged.
        Assert.Equal(CInt(Msg.flCalculateCRC()), Msg.mCRC)
        For i As Integer = 1 To 51
            Assert.Equal(i * 5, CInt(Msg(i)))
        Next
        oSCM.Disconnect()
    End Sub

End Class
