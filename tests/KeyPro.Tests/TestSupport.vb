Imports System.Diagnostics
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Threading
Imports KeyPro

''' <summary>
''' The user at the screen, from a timer on the test's thread (whose message loop, or a modal
''' window's, runs it): answers each message box Yes, keeping its text, and takes the queued steps
''' in order, one at a time; the next step waits until the one running returns or waits in a modal
''' window it opened. The windows it saw are disposed with it: Mono lets a form left to the finalizer
''' lay out its owner (or owned form), whose font may be finalized already, and that ends the process.
''' </summary>
Public Class DialogAnswerer
    Implements IDisposable

    ''' <summary>Texts of the message boxes shown, in order.</summary>
    Public ReadOnly Messages As New List(Of String)
    ''' <summary>Every window open while it ran.</summary>
    Public ReadOnly Seen As New HashSet(Of Form)
    Private ReadOnly oSteps As New Queue(Of Func(Of Action))
    Private ReadOnly oMet As New HashSet(Of Form)
    ''' <summary>For each step running (the innermost on top), the modal windows open when it began.</summary>
    Private ReadOnly oActing As New Stack(Of Form())
    Private ReadOnly oPoster As New Control
    Private WithEvents oTimer As New Windows.Forms.Timer With {.Interval = 20}
    Private mUntil As Date = Date.MaxValue
    Private mError As Exception

    Public Sub New()
        oPoster.Handle.ToInt32()
        oTimer.Start()
    End Sub

    ''' <summary>A step: fStep gives the user's action once the user can act, Nothing until then.</summary>
    Public Sub Then_(ByVal fStep As Func(Of Action))
        oSteps.Enqueue(fStep)
    End Sub

    ''' <summary>A step: aAct once fCond holds.</summary>
    Public Sub WhenThen(ByVal fCond As Func(Of Boolean), ByVal aAct As Action)
        Then_(Function() If(fCond(), aAct, Nothing))
    End Sub

    ''' <summary>
    ''' A step on the next shown window of type T not met yet (for T = Form, the next modal one), once
    ''' it has been up iWait ms: a window's Load may pump messages before it takes input.
    ''' </summary>
    Public Sub OnForm(Of T As Form)(ByVal aAct As Action(Of T), Optional ByVal iWait As Integer = 200)
        Dim dSeen As Date = Date.MaxValue
        Then_(Function()
                  Dim oForm As T = Application.OpenForms.OfType(Of T).FirstOrDefault(Function(f) f.Visible And Not oMet.Contains(f) And (f.Modal Or GetType(T) IsNot GetType(Form)))
                  If oForm Is Nothing Then Return Nothing
                  If dSeen > Now Then dSeen = Now
                  If (Now - dSeen).TotalMilliseconds < iWait Then Return Nothing
                  oMet.Add(oForm)
                  ' Shown again (a dialog's form is reused), it is met anew.
                  AddHandler oForm.VisibleChanged, Sub() If Not oForm.Visible Then oMet.Remove(oForm)
                  Return Sub() aAct(oForm)
              End Function)
    End Sub

    ''' <summary>
    ''' Starts a job (aStart may be Nothing) and works the message loop until fDone holds, every step
    ''' is taken and no window is modal; past iSeconds the windows are closed and the test fails.
    ''' </summary>
    Public Sub Run(ByVal aStart As Action, ByVal fDone As Func(Of Boolean), Optional ByVal iSeconds As Integer = 20)
        mUntil = Now.AddSeconds(iSeconds)
        aStart?.Invoke()
        Do Until mError IsNot Nothing OrElse (fDone() And oSteps.Count = 0 And oActing.Count = 0 And Not Application.OpenForms.Cast(Of Form).Any(Function(f) f.Modal))
            Application.DoEvents()
            Thread.Sleep(5)
        Loop
        mUntil = Date.MaxValue
        Check()
    End Sub

    Private Function Modals() As Form()
        Return Application.OpenForms.Cast(Of Form).Where(Function(f) f.Modal And f.Visible).ToArray()
    End Function

    Private Sub oTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles oTimer.Tick
        Seen.UnionWith(Application.OpenForms.Cast(Of Form))
        For Each oForm As Form In Modals()
            If oForm.GetType().Name = "MessageBoxForm" AndAlso oMet.Add(oForm) Then
                Messages.Add(CStr(oForm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(oForm)))
                oForm.DialogResult = DialogResult.Yes
            End If
        Next
        If Now > mUntil Then Fail(New TimeoutException("the job did not end"))
        If oSteps.Count = 0 OrElse mError IsNot Nothing OrElse (oActing.Count > 0 AndAlso Modals().All(Function(f) oActing.Peek().Contains(f))) Then Return
        Try
            Dim aAct As Action = oSteps.Peek()()
            If aAct Is Nothing Then Return
            oSteps.Dequeue()
            oActing.Push(Modals())
            ' Posted, not run in the tick: Mono does not tick a timer again inside its own tick, and
            ' the step may open a modal window in which the next steps are taken.
            oPoster.BeginInvoke(New MethodInvoker(Sub()
                                                      Try
                                                          aAct()
                                                      Catch ex As Exception
                                                          Fail(ex)
                                                      End Try
                                                      oActing.Pop()
                                                  End Sub))
        Catch ex As Exception
            Fail(ex)
        End Try
    End Sub

    ''' <summary>The test fails: every window is closed, so that the modal loops on the stack end.</summary>
    Private Sub Fail(ByVal ex As Exception)
        mUntil = Date.MaxValue
        If mError Is Nothing Then mError = ex
        TestGuard.CloseForms(False)
    End Sub

    Private Sub Check()
        Dim ex As Exception = mError
        mError = Nothing
        If ex IsNot Nothing Then Throw New Exception("steps left: " & oSteps.Count & "; messages: " & String.Join(" | ", Messages), ex)
    End Sub

    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        oTimer.Dispose()
        For Each oForm As Form In Seen
            oForm.Dispose()
        Next
        oPoster.Dispose()
        Check()
    End Sub
End Class

''' <summary>
''' The KeyWatcher stand-in (stubs/KeyWatcher) run as its own process on a free port of 127.0.0.1
''' with the given data file lines, ready once it listens, and asked about its state over the
''' protocol. Log holds the lines it writes: each command it answered with the reply's command and
''' first bytes ("FD LOGOFF(0) -> 4 [0]").
''' </summary>
Public Class CabinetProcess
    Implements IDisposable

    Public ReadOnly Port As Integer
    Public ReadOnly Serial As String
    Private ReadOnly Log As New List(Of String)
    Private ReadOnly oProc As Process
    Private ReadOnly sDataFile As String = IO.Path.GetTempFileName()

    Public Sub New(ByVal ParamArray sLines() As String)
        Dim L As New TcpListener(IPAddress.Loopback, 0)
        L.Start()
        Port = CType(L.LocalEndpoint, IPEndPoint).Port
        L.Stop()
        Serial = sLines.First(Function(s) s.StartsWith("serial ")).Substring(7)
        IO.File.WriteAllLines(sDataFile, sLines)
        Dim sExe As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(CabinetProcess).Assembly.Location), "KeyWatcher.exe")
        oProc = Process.Start(New ProcessStartInfo(Process.GetCurrentProcess().MainModule.FileName, """" & sExe & """ " & Port & " """ & sDataFile & """") With
                              {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim oListening As New ManualResetEvent(False)
        AddHandler oProc.OutputDataReceived, Sub(o, e)
                                                 If e.Data Is Nothing Then Return
                                                 SyncLock Log
                                                     Log.Add(e.Data)
                                                 End SyncLock
                                                 If e.Data.Contains("listening") Then oListening.Set()
                                             End Sub
        oProc.BeginOutputReadLine()
        Assert.True(oListening.WaitOne(10000), "the stand-in did not start")
    End Sub

    ''' <summary>Points a cabinet's .kpi at it: its serial number, LAN, 127.0.0.1 and its port.</summary>
    Public Sub PointAt(ByVal sKpi As String)
        Dim oKpi As New IniMgr(sKpi)
        oKpi.SetKeyValue("KW_Info", "KW_SN", Serial)
        oKpi.SetKeyValue("KW_Info", "ConnectType", CStr(CInt(KWConnectionModeType.LAN)))
        oKpi.SetKeyValue("LAN", "IPAdr", "127.0.0.1")
        oKpi.SetKeyValue("LAN", "RemotePort", CStr(Port))
    End Sub

    ''' <summary>The commands it answered (the log's lines with " -> ").</summary>
    Public Function Commands() As String()
        SyncLock Log
            Return Log.Where(Function(l) l.Contains(" -> ")).ToArray
        End SyncLock
    End Function

    ''' <summary>The cabinet stops answering.</summary>
    Public Sub Halt()
        If Not oProc.HasExited Then oProc.Kill()
        oProc.WaitForExit()
    End Sub

    ''' <summary>The cabinet stops for iMs milliseconds, then answers what came meanwhile.</summary>
    Public Sub Pause(ByVal iMs As Integer)
        Process.Start("kill", "-STOP " & oProc.Id).WaitForExit()
        Call New Thread(Sub()
                            Thread.Sleep(iMs)
                            Process.Start("kill", "-CONT " & oProc.Id).WaitForExit()
                        End Sub).Start()
    End Sub

    ''' <summary>Back-door replies to the requests, in one session.</summary>
    Private Function Ask(ByVal oRequests As IEnumerable(Of KWMsg)) As List(Of KWMsg)
        Dim oSCM As New SCM
        Dim oReplies As New List(Of KWMsg)
        Assert.NotEqual(0, oSCM.ConnectKW(New KWParams With {.mSerial = Serial, .mConnectionType = KWConnectionModeType.LAN, .mIpAddress = "127.0.0.1", .mIPRemotePort = Port}, New KeyProParams))
        oSCM.BackDoor_LogOn()
        For Each oMsg As KWMsg In {Nothing}.Concat(oRequests)
            If oMsg IsNot Nothing Then oSCM.Send_KW_Msg(oMsg, True)
            Dim Until As Date = Now.AddSeconds(5)
            Do Until oSCM.mValidMsgFlag Or Now > Until
                Thread.Sleep(2)
            Loop
            Assert.True(oSCM.mValidMsgFlag, "no reply from the stand-in")
            oSCM.mValidMsgFlag = False
            oReplies.Add(oSCM.mRx_Msg)
        Next
        oSCM.Disconnect()
        Return oReplies.Skip(1).ToList
    End Function

    Private Shared Function Msg(ByVal eCmd As KWMsg.Cmds, ByVal ParamArray yData() As Byte) As KWMsg
        Dim oMsg As New KWMsg With {.mCommand = eCmd, .mMsgSize = yData.Length}
        For i As Integer = 0 To yData.Length - 1
            oMsg(i) = yData(i)
        Next
        Return oMsg
    End Function

    ''' <summary>The keys out of the cabinet and who took each (the live in-use list).</summary>
    Public Function KeysOut() As Dictionary(Of Integer, Integer)
        Dim oOut As New Dictionary(Of Integer, Integer)
        Dim oReplies As List(Of KWMsg) = Ask({Msg(KWMsg.Cmds.AUX_LIVE_KEY_START)}.Concat(Enumerable.Range(0, 5).Select(Function(i) Msg(KWMsg.Cmds.AUX_KEY_KEY_IN_USE_GET))))
        For Each oReply As KWMsg In oReplies.Skip(1).TakeWhile(Function(r) r(0) = 0)
            For i As Integer = 0 To oReply(1) - 1
                oOut(oReply(4 + 21 * i) * 256 + oReply(5 + 21 * i)) = oReply(11 + 21 * i) * 256 + oReply(12 + 21 * i)
            Next
        Next
        Return oOut
    End Function

    ''' <summary>The cabinet's transaction log: event code, user, key and note ID of each record.</summary>
    Public Function Transactions() As List(Of Integer())
        Dim iSN As Long = CLng(Serial)
        Dim oReplies As List(Of KWMsg) = Ask({Msg(KWMsg.Cmds.AUX_REQ_TRANSACTION_DL_START, CByte(iSN >> 24), CByte((iSN >> 16) And 255), CByte((iSN >> 8) And 255), CByte(iSN And 255))}.Concat(Enumerable.Range(0, 40).Select(Function(i) Msg(KWMsg.Cmds.AUX_GET_TRANSACTION))))
        Return oReplies.Skip(1).TakeWhile(Function(r) r(0) = 0).Select(Function(r) New Integer() {r(1), r(10) * 256 + r(11), r(12) * 256 + r(13), r(14) * 256 + r(15)}).ToList
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Halt()
        IO.File.Delete(sDataFile)
    End Sub
End Class

''' <summary>
''' A small SMTP server on port 25 (the port System.Web.Mail uses) of a loopback address of its own,
''' Host; it keeps each message with its envelope in Mails.
''' </summary>
Public Class SmtpSink
    Implements IDisposable

    Public ReadOnly Host As String
    Public ReadOnly Mails As New List(Of String)
    Private ReadOnly oListener As TcpListener

    Public Sub New()
        Dim oRandom As New Random()
        Host = "127.0." & oRandom.Next(1, 250) & "." & oRandom.Next(2, 250)
        oListener = New TcpListener(IPAddress.Parse(Host), 25)
        oListener.Start()
        Call New Thread(AddressOf Serve) With {.IsBackground = True}.Start()
    End Sub

    Private Sub Serve()
        Try
            Do
                Using c As TcpClient = oListener.AcceptTcpClient()
                    Dim r As New IO.StreamReader(c.GetStream())
                    Dim w As New IO.StreamWriter(c.GetStream()) With {.AutoFlush = True, .NewLine = vbCrLf}
                    Dim sb As New Text.StringBuilder
                    w.WriteLine("220 sink")
                    Do
                        Dim sLine As String = r.ReadLine()
                        If sLine Is Nothing Then Exit Do
                        sb.AppendLine(sLine)
                        If sLine.ToUpper().StartsWith("DATA") Then
                            w.WriteLine("354 go on")
                            Do
                                sLine = r.ReadLine()
                                If sLine Is Nothing OrElse sLine = "." Then Exit Do
                                sb.AppendLine(sLine)
                            Loop
                            SyncLock Mails
                                Mails.Add(sb.ToString())
                            End SyncLock
                            w.WriteLine("250 queued")
                        ElseIf sLine.ToUpper().StartsWith("QUIT") Then
                            w.WriteLine("221 bye")
                            Exit Do
                        Else
                            w.WriteLine("250 ok")
                        End If
                    Loop
                End Using
            Loop
        Catch
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        oListener.Stop()
    End Sub
End Class

Public Module TestTexts
    ''' <summary>A text of the program's string table, as its message boxes show it.</summary>
    Public Function Text(ByVal sTag As String) As String
        Return New Resources.ResourceManager("KeyPro.KeyPro", GetType(frmMain).Assembly).GetString(sTag)
    End Function
End Module
