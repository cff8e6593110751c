Imports System.Diagnostics
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Threading
Imports KeyPro

''' <summary>
''' The KeyWatcher stand-in (stubs/KeyWatcher) run as its own process on a free port of 127.0.0.1
''' with the given data file lines, and asked about its state over the protocol.
''' </summary>
Public Class CabinetProcess
    Implements IDisposable

    Public ReadOnly Port As Integer
    Public ReadOnly Serial As String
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
        Assert.Contains("listening", oProc.StandardOutput.ReadLine())
        ' The log is read on, so the stand-in never blocks on a full pipe.
        oProc.StandardOutput.ReadToEndAsync()
    End Sub

    ''' <summary>The cabinet stops answering.</summary>
    Public Sub Halt()
        If Not oProc.HasExited Then oProc.Kill()
        oProc.WaitForExit()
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
''' A cabinet job as a user works it: the main window's KeyWatcher Functions window (frmKW_Functions,
''' joined to SCM_ControlMgr by frmMain) on cabinet KW1, configured for LAN at 127.0.0.1 and the
''' stand-in's port, with a fresh copy of the template database. The user's steps are taken when the
''' program waits for input (Application.Idle, in whatever modal loop is running); message boxes are
''' answered OK and their texts kept.
''' </summary>
Public Class KeyJob
    Implements IDisposable

    Public ReadOnly Cabinet As CabinetProcess
    Public ReadOnly DB As New KW_DB_Mgr
    Public ReadOnly Main As New frmMain
    Public ReadOnly Messages As New List(Of String)
    Public ReadOnly Functions As New frmKW_Functions
    Private ReadOnly oSteps As New Queue(Of Func(Of Action))
    Private ReadOnly oSeen As New HashSet(Of Form)
    Private ReadOnly oLoop As New ApplicationContext
    Private ReadOnly oPoster As New Control
    Private WithEvents oTimer As New Windows.Forms.Timer With {.Interval = 20}
    Private mDone As Integer
    Private mUntil As Date
    Private mError As Exception

    Public Sub New(ByVal oFix As DatabaseWindowFixture, ByVal oSeed As Action(Of KW_DB_Mgr), ByVal ParamArray sCabinet() As String)
        Cabinet = New CabinetProcess(sCabinet)
        Dim oKpi As New IniMgr(IO.Path.Combine(oFix.ConfigPath, "KW1.kpi"))
        oKpi.SetKeyValue("KW_Info", "KW_SN", Cabinet.Serial)
        oKpi.SetKeyValue("KW_Info", "ConnectType", CStr(CInt(KWConnectionModeType.LAN)))
        oKpi.SetKeyValue("LAN", "IPAdr", "127.0.0.1")
        oKpi.SetKeyValue("LAN", "RemotePort", CStr(Cabinet.Port))
        IO.File.Copy(IO.Path.Combine(IO.Path.GetDirectoryName(GetType(frmMain).Assembly.Location), "TemplateDB.mdb"), IO.Path.Combine(oFix.ConfigPath, "KW1.mdb"), True)
        DB.init(oFix.ConfigPath)
        Assert.True(DB.DBini("KW1"))
        If oSeed IsNot Nothing Then oSeed(DB)
        ' As frmMain's KeyPro_Init and KWFunctions_Cmd_Click do.
        Main.oSCM_Control_Mgr = New SCM_ControlMgr
        Main.oSCM_Control_Mgr.Init(DB, False, KeyProParams.KW_Flavor.KW)
        AddHandler Main.oSCM_Control_Mgr.KWFunctionComplete, Sub(f) Interlocked.Exchange(mDone, 1)
        Main.frmKWFunctions = Functions
        Functions.Init("KW1", Nothing)
        oPoster.Handle.ToInt32()
        AddHandler Application.Idle, AddressOf OnIdle
    End Sub

    ''' <summary>The next step of the user: it gives its action once it can act.</summary>
    Public Sub Then_(ByVal fStep As Func(Of Action))
        oSteps.Enqueue(fStep)
    End Sub

    ''' <summary>A step on the next visible window of type T not met before.</summary>
    Public Sub OnForm(Of T As Form)(ByVal aAct As Action(Of T))
        Then_(Function()
                  Dim oForm As T = Application.OpenForms.OfType(Of T).FirstOrDefault(Function(f) f.Visible And Not oSeen.Contains(f))
                  If oForm Is Nothing Then Return Nothing
                  oSeen.Add(oForm)
                  Return Sub() aAct(oForm)
              End Function)
    End Sub

    ''' <summary>The user logs on at the cabinet logon window.</summary>
    Public Sub Logon(ByVal iUID As Integer, ByVal iPIN As Integer)
        OnForm(Of frmLogin)(Sub(f)
                                Ctl(Of TextBox)(f, "UID_txt").Text = CStr(iUID)
                                Ctl(Of TextBox)(f, "UPIN_txt").Text = CStr(iPIN)
                                Ctl(Of Button)(f, "OK_Cmd").PerformClick()
                            End Sub)
    End Sub

    ''' <summary>Clicks a button of the KeyWatcher Functions window, then works the queued steps until the job ends.</summary>
    Public Sub Run(ByVal sButton As String, Optional ByVal iSeconds As Integer = 20)
        Dim oUser As List(Of Func(Of Action)) = oSteps.ToList
        oSteps.Clear()
        Then_(Function() Sub() Ctl(Of Button)(Functions, sButton).PerformClick())
        oUser.ForEach(AddressOf oSteps.Enqueue)
        mUntil = Now.AddSeconds(iSeconds)
        oTimer.Start()
        Application.Run(oLoop)
        oTimer.Stop()
        If mError IsNot Nothing Then Throw New Exception("a step failed", mError)
        Assert.True(mDone = 1, "the job did not end; steps left: " & oSteps.Count & "; messages: " & String.Join(" | ", Messages))
        Assert.Empty(oSteps)
        Assert.False(Main.oSCM_Control_Mgr.mActiveFunctionFlag)
    End Sub

    Private Sub OnIdle(ByVal sender As Object, ByVal e As EventArgs)
        For Each oForm As Form In Application.OpenForms.Cast(Of Form).ToList()
            If oForm.GetType().Name = "MessageBoxForm" AndAlso oForm.Visible AndAlso oSeen.Add(oForm) Then
                Messages.Add(CStr(oForm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(oForm)))
                oForm.DialogResult = DialogResult.OK
            End If
        Next
        If oSteps.Count = 0 Or mError IsNot Nothing Then Return
        Try
            Dim aAct As Action = oSteps.Peek()()
            ' Posted, not run here: it may open a modal loop, in which the user acts on.
            If aAct IsNot Nothing Then
                oSteps.Dequeue()
                oPoster.BeginInvoke(Sub()
                                        Try
                                            aAct()
                                        Catch ex As Exception
                                            mError = ex
                                        End Try
                                    End Sub)
            End If
        Catch ex As Exception
            mError = ex
        End Try
    End Sub

    Private Sub oTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles oTimer.Tick
        Dim bModal As Boolean = Application.OpenForms.Cast(Of Form).Any(Function(f) f.Modal)
        If (mDone = 1 Or mError IsNot Nothing) And Not bModal Then oLoop.ExitThread()
        If Now > mUntil Then
            ' Stuck: every window is closed, so the modal loops on the stack end.
            mUntil = Date.MaxValue
            mError = If(mError, New TimeoutException("steps left: " & oSteps.Count & "; messages: " & String.Join(" | ", Messages)))
            CloseAll()
        End If
    End Sub

    Private Shared Sub CloseAll()
        For Each oForm As Form In Application.OpenForms.Cast(Of Form).ToList()
            Dim oFlag As FieldInfo = oForm.GetType().GetField("mParentShutdownRequest")
            If oFlag IsNot Nothing Then oFlag.SetValue(oForm, True)
            oForm.Close()
        Next
    End Sub

    Public Shared Function Ctl(Of T)(ByVal oOwner As Object, ByVal sName As String) As T
        Return DbWindow.Ctl(Of T)(oOwner, sName)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        RemoveHandler Application.Idle, AddressOf OnIdle
        oTimer.Dispose()
        CloseAll()
        Application.DoEvents()
        DB.cnnClose()
        Cabinet.Dispose()
    End Sub
End Class

''' <summary>
''' The cabinet's key jobs from the KeyWatcher Functions window against the stand-in: remove keys,
''' return keys, remove a group's keys, release a location; their error paths.
''' </summary>
Public Class CabinetKeyJobsTests
    Implements IClassFixture(Of DatabaseWindowFixture)

    Private ReadOnly oFix As DatabaseWindowFixture

    Public Sub New(ByVal iFix As DatabaseWindowFixture)
        oFix = iFix
    End Sub

    Private Shared Sub SeedKeys(ByVal oDB As KW_DB_Mgr, ByVal ParamArray sNames() As String)
        For i As Integer = 1 To sNames.Length
            oDB.StoreKey(New DB_Key_Record With {.mKeyNo = i, .mKeyName = sNames(i - 1), .mKeyName2 = ""}, True)
        Next
    End Sub

    ''' <summary>The key of this number in the key list of the window, picked as a user clicks it.</summary>
    Private Shared Sub PickKey(ByVal f As frmRemoveReturnKeyMain, ByVal iKeyNo As Integer)
        Dim oList As ComboBox = KeyJob.Ctl(Of ComboBox)(f, "Key_List")
        oList.SelectedItem = oList.Items.Cast(Of KeyList_KW).Single(Function(k) k.mKeyNo = iKeyNo)
        DbWindow.Raise(oList, "OnClick", EventArgs.Empty)
    End Sub

    ''' <summary>Key number, status and out-by user of each slot in use on the window's first slot display.</summary>
    Private Shared Function Slots(ByVal f As frmRemoveReturnKeyMain) As String()
        Dim m As MelvaRen.MelvaRen = KeyJob.Ctl(Of MelvaRen.MelvaRen)(f, "MelvaRen1")
        Return Enumerable.Range(0, 10).Where(Function(i) m.KeySlotNo(i) > 0).Select(Function(i) m.KeySlotNo(i) & " " & m.KeySlotStatus(i).ToString & " " & m.KeyOutByArray(i)).ToArray
    End Function

    <Fact>
    Public Sub RemoveKeys_OneUser_KeysReleasedAndShownOut()
        Dim f As frmRemoveReturnKeyMain = Nothing
        Dim sChosen() As String = Nothing
        Using j As New KeyJob(oFix, Sub(db) SeedKeys(db, "Van", "Truck", "Car"),
                              "serial 2345", "user 7 1234 1 Ann Smith", "user 8 4321 1 Bob Jones",
                              "key 1 Van 1 1", "key 2 Truck 1 2", "key 3 Car 1 3 out 8")
            j.Logon(7, 1234)
            j.OnForm(Of frmRemoveReturnKeyMain)(Sub(w)
                                                    f = w
                                                    PickKey(w, 1)
                                                    PickKey(w, 2)
                                                    PickKey(w, 3)
                                                    sChosen = Slots(w)
                                                    KeyJob.Ctl(Of Button)(w, "OK_Cmd").PerformClick()
                                                End Sub)
            j.Run("RemoveKeyCmd")
            ' Keys 1 and 2 chosen (in), key 3 shown out by user 8.
            Assert.Equal({"1 KeySlotKeyIn 0", "2 KeySlotKeyIn 0", "3 KeySlotKeyOut 8"}, sChosen)
            Assert.Equal({"1 KeySlotKeyOut 7", "2 KeySlotKeyOut 7", "3 KeySlotKeyOut 8"}, Slots(f))
            Assert.Equal(New Dictionary(Of Integer, Integer) From {{1, 7}, {2, 7}, {3, 8}}, j.Cabinet.KeysOut())
            Assert.Empty(j.Messages)
        End Using
    End Sub

End Class
