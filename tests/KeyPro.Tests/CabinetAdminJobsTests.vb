Imports System.Data
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports KeyPro

''' <summary>
''' The cabinet's administration and data jobs run as the program runs them: SCM_ControlMgr (set up
''' as frmMain sets it up) starts each job for cabinet KW1, pointed at a KeyWatcher stand-in started
''' for each test, so each test has a fresh cabinet. The windows the jobs open are answered as a
''' user would (DialogAnswerer).
''' </summary>
Public Class CabinetAdminJobsTests
    Implements IDisposable

    ''' <summary>
    ''' The serial the cabinet's data reports. Tests that expect a serial mismatch write a different
    ''' KW_SN into KW1.kpi instead of changing this.
    ''' </summary>
    Private Const SERIAL As String = "654321"
    Private ReadOnly sConfigPath As String
    Private ReadOnly sIniFile As String
    ''' <summary>
    ''' Stays Nothing when no Key-Pro.ini existed before the test; Dispose uses that to choose
    ''' between deleting the file and writing these bytes back.
    ''' </summary>
    Private ReadOnly yOldIni As Byte()
    ''' <summary>
    ''' KW1's process, the one tests pause, halt and read the port of; other cabinets are reached
    ''' only through oCabinets.
    ''' </summary>
    Private oCabinet As CabinetProcess
    Private ReadOnly oCabinets As New Dictionary(Of String, CabinetProcess)
    Private oMgr As SCM_ControlMgr
    Private oDB As KW_DB_Mgr
    ''' <summary>
    ''' Functions the controller reported complete. Run clears it, and WaitDone waits until it holds
    ''' an entry.
    ''' </summary>
    Private ReadOnly oDone As New List(Of SCM_ControlMgr.KW_FunctionType)
    ''' <summary>
    ''' Only the latest collection from LiveKeyData is kept, so each live-key assertion reads the
    ''' report just run.
    ''' </summary>
    Private oLiveKeyCol As Collection
    Private ReadOnly oDialogs As New DialogAnswerer

    ''' <summary>The cabinet's data (stubs/KeyWatcher data file lines).</summary>
    Private ReadOnly aCabinet As String() = {
        "serial " & SERIAL,
        "user 7 1234 1 Ann Smith",
        "user 8 5678 2 Bob Jones",
        "key 1 Van 1 1",
        "key 2 Truck 1 2 out 8",
        "key 3 Boat 2 1",
        "group 1 Fleet 1 2",
        "tz 1 Day 8 17",
        "alarm 7 2 1 2",
        "alarm 3 3 2 1",
        "alarm 14 0 2 0"}

    ''' <summary>
    ''' Each test gets its own temporary folder, named with a GUID in "N" form (32 hex digits), so
    ''' cabinet .kpi and .mdb files never carry over between tests. The program's Key-Pro.ini beside
    ''' the executable is shared by all tests, so its bytes are saved here and put back in Dispose.
    ''' </summary>
    Public Sub New()
        sConfigPath = IO.Path.Combine(IO.Path.GetTempPath(), "kpadm" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(sConfigPath)
        sIniFile = IO.Path.Combine(Application.StartupPath, "Key-Pro.ini")
        If IO.File.Exists(sIniFile) Then
            yOldIni = IO.File.ReadAllBytes(sIniFile)
            ' Deleting the old ini means the IniMgr below starts a file that holds only the keys
            ' set here.
            IO.File.Delete(sIniFile)
        End If
        Dim oIni As New IniMgr(sIniFile)
        ' The main config, backup and archive paths all point at the test folder, so everything
        ' the jobs write lands where Dispose removes it.
        oIni.SetKeyValue("Key-Pro", "MainConfigPath", sConfigPath)
        oIni.SetKeyValue("Key-Pro", "DBBackupPath", sConfigPath)
        oIni.SetKeyValue("Key-Pro", "DBArchivePath", sConfigPath)
        oIni.SetKeyValue("Key-Pro", "PCID", "4711")
        ' KW1.kpi names the cabinet KW1, and the database copied below is named after that same
        ' name.
        Kpi("KW_Info", "KW_Name", "KW1")
        Kpi("KW_Info", "MaxCommErrCt", "10")
        ' TemplateDB.mdb is taken from the folder of the assembly holding SCM_ControlMgr.
        ' File.Copy throws if it is missing, which fails every test at construction.
        IO.File.Copy(IO.Path.Combine(IO.Path.GetDirectoryName(GetType(SCM_ControlMgr).Assembly.Location), "TemplateDB.mdb"),
                     IO.Path.Combine(sConfigPath, "KW1.mdb"))
    End Sub

    ''' <summary>
    ''' Each call opens the cabinet's .kpi afresh and writes a single key. sKW picks the file, so
    ''' Kpi("KW_Info", "KW_Name", "KW2", "KW2") writes KW2.kpi.
    ''' </summary>
    Private Sub Kpi(ByVal sSection As String, ByVal sKey As String, ByVal sValue As String, Optional ByVal sKW As String = "KW1")
        Dim oKpi As New IniMgr(IO.Path.Combine(sConfigPath, sKW & ".kpi"))
        oKpi.SetKeyValue(sSection, sKey, sValue)
    End Sub

    ''' <summary>
    ''' Reads back from KW1.kpi what the jobs stored there. A missing key comes back as "".
    ''' </summary>
    Private Function KpiValue(ByVal sSection As String, ByVal sKey As String) As String
        Return New IniMgr(IO.Path.Combine(sConfigPath, "KW1.kpi")).GetKeyValue(sSection, sKey, "")
    End Function

    ''' <summary>Starts a stand-in with the cabinet's data and points the cabinet (KW1) at it.</summary>
    Private Sub StartCabinet(Optional ByVal aData As String() = Nothing, Optional ByVal sKW As String = "KW1")
        ' If(aData, aCabinet) uses the default data when none is given. The dictionary indexer
        ' replaces an existing entry of the same name without disposing it, so a caller restarting
        ' a cabinet disposes the old one first.
        oCabinets(sKW) = New CabinetProcess(If(aData, aCabinet))
        ' The process is handed the cabinet's .kpi path, the same file Kpi writes and the
        ' controller reads.
        oCabinets(sKW).PointAt(IO.Path.Combine(sConfigPath, sKW & ".kpi"))
        If sKW = "KW1" Then oCabinet = oCabinets(sKW)
    End Sub

    ''' <summary>The commands the cabinets answered, each led by its cabinet's name.</summary>
    Private Function CabinetLog() As String
        ' A command "FD LOGOFF(0)" answered by KW1 becomes "KW1 FD LOGOFF(0)". Lines are joined
        ' with line feeds, cabinet by cabinet in dictionary order, so Contains and Regex counts
        ' see every cabinet at once.
        Return String.Join(vbLf, oCabinets.SelectMany(Function(c) c.Value.Commands().Select(Function(l) c.Key & " " & l)))
    End Function

    ''' <summary>The controller as frmMain sets it up: the database manager on the cabinet folder, then Init.</summary>
    Private Sub NewMgr()
        ' The database manager is initialised on the test folder before the controller is made,
        ' because Init takes it.
        oDB = New KW_DB_Mgr
        oDB.init(sConfigPath)
        oMgr = New SCM_ControlMgr
        ' Each completed function lands in oDone; this is the event WaitDone waits on.
        AddHandler oMgr.KWFunctionComplete, Sub(F As SCM_ControlMgr.KW_FunctionType) oDone.Add(F)
        AddHandler oMgr.LiveKeyData, Sub(C As Collection) oLiveKeyCol = C
        oMgr.Init(oDB, False, 0)
    End Sub

#Region "The user's side"
    ''' <summary>When Cond holds, Act runs (see DialogAnswerer).</summary>
    Private Sub WhenThen(ByVal Cond As Func(Of Boolean), ByVal Act As Action)
        ' Conditions registered here are checked by DialogAnswerer while a job runs. That is why
        ' tests queue their answers before Run starts the job.
        oDialogs.WhenThen(Cond, Act)
    End Sub

    Private Shared Function Shown(Of T As Form)() As T
        ' Only visible forms count. A form that is hidden rather than closed is still in OpenForms
        ' but gives Nothing here.
        Return Application.OpenForms.OfType(Of T).FirstOrDefault(Function(f) f.Visible)
    End Function

    Private Shared Function Ctl(Of T)(ByVal oOwner As Object, ByVal sName As String) As T
        ' Controls and private fields are looked up by their name as a string. Renaming one in a
        ' form or in the controller breaks these tests at run time, not at compile time.
        Return DbWindow.Ctl(Of T)(oOwner, sName)
    End Function

    ''' <summary>Clicks a button, first showing the tab page it is on.</summary>
    Private Shared Sub Click(ByVal oForm As Form, ByVal sButton As String)
        Dim oButton As Button = Ctl(Of Button)(oForm, sButton)
        Dim oParent As Control = oButton.Parent
        Do Until oParent Is Nothing
            ' For a button on a tab page nested inside another tab page, the walk up the parents
            ' selects the inner page in its TabControl, then the outer page in its own. The button
            ' is then on screen when it is clicked.
            If TypeOf oParent Is TabPage Then CType(oParent.Parent, TabControl).SelectedTab = CType(oParent, TabPage)
            oParent = oParent.Parent
        Loop
        ' Button.PerformClick raises Click only when the button can be selected, which is why the
        ' enclosing tab pages are selected first.
        oButton.PerformClick()
    End Sub

    ''' <summary>The cabinet logon window: user ID and PIN typed, OK.</summary>
    Private Sub LogOn(ByVal UID As Integer, ByVal PIN As Integer)
        ' The fields are filled and OK is pressed on the logon window DialogAnswerer hands over.
        ' Tests call LogOn again before each job that asks for a logon.
        oDialogs.OnForm(Of frmLogin)(Sub(F)
                                         Ctl(Of TextBox)(F, "UID_txt").Text = CStr(UID)
                                         Ctl(Of TextBox)(F, "UPIN_txt").Text = CStr(PIN)
                                         Click(F, "OK_Cmd")
                                     End Sub)
    End Sub

    ''' <summary>Starts the job as its window does and waits until the controller reports it complete.</summary>
    Private Sub Run(ByVal KWFunction As SCM_ControlMgr.KW_FunctionType)
        ' Clearing first means a completion left over from an earlier job cannot end this wait.
        oDone.Clear()
        ' The start goes through DialogAnswerer, so the windows the job opens are answered while
        ' the test waits.
        WaitDone(Sub() oMgr.SCM_FunctionStart("KW1", KWFunction))
    End Sub

    Private Sub WaitDone(Optional ByVal aStart As Action = Nothing)
        ' Runs aStart when one is given, then answers windows until a completion has been
        ' reported.
        oDialogs.Run(aStart, Function() oDone.Count > 0)
        ' After every job the controller must have dropped its active-function flag, so a job that
        ' completes but stays marked active fails here.
        Assert.False(oMgr.mActiveFunctionFlag)
    End Sub
#End Region

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The controller's scheduler and retry timer stop with the test.
        If oMgr IsNot Nothing Then
            ' Both are private fields of the controller, reached by name. Stopping them keeps
            ' their ticks from reaching a controller whose files are deleted just below.
            Ctl(Of Object)(oMgr, "oKW_Scheduler").Enabled(False)
            Ctl(Of Timers.Timer)(oMgr, "oQueTimer").Enabled = False
        End If
        For Each oProcess As CabinetProcess In oCabinets.Values
            oProcess.Dispose()
        Next
        ' With no ini before the test, the one it wrote is deleted; otherwise the saved bytes are
        ' restored.
        If yOldIni Is Nothing Then IO.File.Delete(sIniFile) Else IO.File.WriteAllBytes(sIniFile, yOldIni)
        ' An IOException here, such as a file still open, leaves the folder behind rather than
        ' failing the test.
        Try
            IO.Directory.Delete(sConfigPath, True)
        Catch ex As IO.IOException
        End Try
        oDialogs.Dispose()
    End Sub

    <Fact>
    Public Sub Identify_ShowsSerialAndRevisions_CloseLogsOffTheBackDoor()
        StartCabinet()
        NewMgr()
        Dim aShown As String() = Nothing
        WhenThen(Function() Shown(Of frmIdentify)() IsNot Nothing,
                 Sub()
                     Dim F As frmIdentify = Shown(Of frmIdentify)()
                     ' The five boxes are read inside the answer, while the window is still shown,
                     ' before Close_Cmd is clicked.
                     aShown = {"SN_txt", "SoftRevtxt", "CPRevtxt", "LangRevtxt", "LangTypetxt"}.Select(Function(s) Ctl(Of TextBox)(F, s).Text).ToArray
                     Click(F, "Close_Cmd")
                 End Sub)
        Run(SCM_ControlMgr.KW_FunctionType.IDENTIFY)
        Assert.Equal({SERIAL, "SIM 1.0", "1:0", "01.00", "ENG "}, aShown)
        ' Closing the identify window must end the back-door session, and the cabinet's log holds
        ' that logoff.
        Assert.Contains("KW1 BD BD_LOGOFF(0)", CabinetLog())
        Assert.Empty(oDialogs.Messages)
    End Sub

    Private Shared Function Rows(ByVal oList As ListView) As String()
        ' A ListView's SubItems(0) is the item's own text, so each row reads as its ID followed by
        ' the other columns, all joined by "|".
        Return oList.Items.Cast(Of ListViewItem).Select(Function(i) String.Join("|", i.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(x) x.Text))).ToArray
    End Function

    <Fact>
    Public Sub Alarms_ListedCancelledListedAgain()
        StartCabinet()
        NewMgr()
        Dim aBefore, aAfter As String() : aBefore = Nothing : aAfter = Nothing
        Dim iFilters As Integer
        LogOn(7, 1234)
        WhenThen(Function() Shown(Of frmAlarmView)() IsNot Nothing,
                 Sub()
                     Dim oList As ListView = Ctl(Of ListView)(Shown(Of frmAlarmView)(), "AlmListView")
                     aBefore = Rows(oList)
                     iFilters = Ctl(Of ComboBox)(Shown(Of frmAlarmView)(), "ddwnAlarmFilter").Items.Count
                     For Each oItem As ListViewItem In oList.Items
                         ' Every alarm except ID 2 is selected, so the cancel leaves exactly one
                         ' row.
                         oItem.Selected = (oItem.Text <> "2")
                     Next
                     Click(Shown(Of frmAlarmView)(), "CancelAlmCmd")
                 End Sub)
        ' This second answer fires only once the alarm list shows a single row, after the cancel
        ' has gone through.
        WhenThen(Function() Shown(Of frmAlarmView)() IsNot Nothing AndAlso Ctl(Of ListView)(Shown(Of frmAlarmView)(), "AlmListView").Items.Count = 1,
                 Sub()
                     aAfter = Rows(Ctl(Of ListView)(Shown(Of frmAlarmView)(), "AlmListView"))
                     Click(Shown(Of frmAlarmView)(), "CloseCmd")
                 End Sub)
        Run(SCM_ControlMgr.KW_FunctionType.ALARM)
        ' ID, alarm, date and time (this year), box, slot, key; by alarm type.
        Assert.Equal({"2|Key Not Taken", "1|AC Power Loss", "3|Slave Battery Test Failed"}, aBefore.Select(Function(r) String.Join("|", r.Split("|"c).Take(2))).ToArray)
        ' Split with a count of 4 leaves everything after the third bar in the last part. A row of
        ' ID, alarm, date, then "1|2|2|" gives "1|2|2|".
        Assert.Equal("1|2|2|", aBefore(1).Split({"|"c}, 4)(3))
        ' The third column of every row must parse as a date in the current year.
        Assert.All(aBefore, Sub(r) Assert.Equal(Now.Year, CDate(r.Split("|"c)(2)).Year))
        ' Only the unselected alarm is left, with the same row text as before.
        Assert.Equal({aBefore(0)}, aAfter)
        ' The filter offers all alarms and each of the three types (7, 3 and 14).
        Assert.Equal(4, iFilters)
        Assert.Contains("KW1 FD LOGOFF(0)", CabinetLog())
        Assert.Empty(oDialogs.Messages)
    End Sub

    ''' <summary>What the setup window shows: serial, date, line 1, card reader type, door sensor list.</summary>
    Private Shared Function SetupShows(ByVal F As frmSetup) As String
        ' FirstOrDefault gives Nothing when no card reader type is checked, and "False" & Nothing
        ' is just "False". With the box ticked and CR_T3 checked, this part reads "TrueCR_T3".
        Dim sType As String = {"CR_T0", "CR_T1", "CR_T2", "CR_T3", "CR_T4", "CR_T5", "CR_T6", "CR_T7"}.FirstOrDefault(Function(c) Ctl(Of RadioButton)(F, c).Checked)
        Return String.Join("|", Ctl(Of Label)(F, "KWSN_lbl").Text, Ctl(Of MonthCalendar)(F, "KWDayCalander").SelectionStart.ToString("yyyy-MM-dd"),
                           Ctl(Of TextBox)(F, "Line1").Text.Trim(ChrW(0), " "c), Ctl(Of CheckBox)(F, "CardReader_CB").Checked & sType,
                           String.Join(",", Ctl(Of ListBox)(F, "SlaveSettings_LB").Items.Cast(Of Object).Select(Function(o) o.ToString)))
    End Function

    <Fact>
    Public Sub Setup_ReadsClockAndOptions_SetsTimeDateCardReaderDoorSensorOptions_CloseEndsSession()
        StartCabinet()
        NewMgr()
        Dim sFirst As String = Nothing, sSecond As String = Nothing
        LogOn(7, 1234)
        WhenThen(Function() Shown(Of frmSetup)() IsNot Nothing,
                 Sub()
                     Dim F As frmSetup = Shown(Of frmSetup)()
                     sFirst = SetupShows(F)
                     Click(F, "SyncWithPC_Cmd")
                     ' The calendar and time picker are set before UpdateTimeDateCmd, which sends
                     ' them to the cabinet.
                     Ctl(Of MonthCalendar)(F, "KWDayCalander").SetDate(New Date(2027, 3, 4))
                     Ctl(Of DateTimePicker)(F, "KW_Time").Value = New Date(2027, 3, 4, 10, 20, 30)
                     ' Each click returns once the cabinet has answered.
                     Click(F, "UpdateTimeDateCmd")
                     Ctl(Of CheckBox)(F, "CardReader_CB").Checked = True
                     Ctl(Of RadioButton)(F, "CR_T3").Checked = True
                     Click(F, "UpdateCR_Cmd")
                     ' Box 2's door sensor is enabled. The second read shows this as "Box
                     ' #2<Enabled>" while box 1 stays disabled.
                     Ctl(Of TextBox)(F, "BoxIDTXT").Text = "2"
                     Ctl(Of RadioButton)(F, "Door_Enable_Rad").Checked = True
                     Click(F, "UpdateDoorSensorCmd")
                     ' The cabinet is slow to take the card reader again: the door change's status
                     ' poll comes due while the bot waits for that answer.
                     oCabinet.Pause(2500)
                     Click(F, "UpdateCR_Cmd")
                 End Sub)
        ' The door sensor list is read again once the cabinet reports the change done.
        WhenThen(Function() Ctl(Of Button)(Shown(Of frmSetup)(), "UpdateDoorSensorCmd").Enabled,
                 Sub()
                     Dim F As frmSetup = Shown(Of frmSetup)()
                     Ctl(Of TextBox)(F, "Line1").Text = "HELLO"
                     Ctl(Of CheckBox)(F, "CardReader_CB").Checked = True
                     Click(F, "UpdateCmd")
                 End Sub)
        ' The window is closed last, which ends the SETUP job that Run waits on.
        WhenThen(Function() Shown(Of frmSetup)() IsNot Nothing, Sub() Click(Shown(Of frmSetup)(), "CloseCmd"))
        Run(SCM_ControlMgr.KW_FunctionType.SETUP)
        ' Closing ended the job, and the window is gone from OpenForms, not merely hidden.
        Assert.Empty(Application.OpenForms.OfType(Of frmSetup))

        ' A second SETUP session reads the window afresh, so sSecond shows what the cabinet kept
        ' from the first session.
        LogOn(7, 1234)
        WhenThen(Function() Shown(Of frmSetup)() IsNot Nothing,
                 Sub()
                     sSecond = SetupShows(Shown(Of frmSetup)())
                     Click(Shown(Of frmSetup)(), "CloseCmd")
                 End Sub)
        Run(SCM_ControlMgr.KW_FunctionType.SETUP)
        Assert.Equal(SERIAL & "|" & Today.ToString("yyyy-MM-dd") & "|KEYWATCHER|False|Box #1<Disabled>,Box #2<Disabled>", sFirst)
        Assert.Equal(SERIAL & "|2027-03-04|HELLO|TrueCR_T3|Box #1<Disabled>,Box #2<Enabled>", sSecond)
        Assert.Empty(oDialogs.Messages)
    End Sub


    <Fact>
    Public Sub LiveKeyReports_InUseInventoryKeyAndAlarmStatus_HandedOnAsCollections()
        StartCabinet()
        NewMgr()
        ' Key 2 is the only key out in the data, taken by user 8. The in-use report therefore
        ' holds one entry: key number, box and user.
        Run(SCM_ControlMgr.KW_FunctionType.LIVEKEY_INUSE_REPORT)
        Assert.Equal({"2 1 8"}, oLiveKeyCol.Cast(Of LiveKeyInfo).Select(Function(k) k.mKeyNo & " " & k.mBoxNo & " " & k.mUserID_1).ToArray)
        Run(SCM_ControlMgr.KW_FunctionType.LIVEKEY_INVENTORY_REPORT)
        ' Keys 1 and 3 are in, and each entry reads key, box and slot.
        Assert.Equal({"1 1 1", "3 2 1"}, oLiveKeyCol.Cast(Of LiveKeyInfo).Select(Function(k) k.mKeyNo & " " & k.mBoxNo & " " & k.mSlotNo).ToArray)
        Run(SCM_ControlMgr.KW_FunctionType.LIVEKEY_AND_ALARM_REPORT)
        ' Each key (in, or out and by whom) then each alarm.
        Assert.Equal({"1 in 0", "2 out 8", "3 in 0", "alarm 7 key 2", "alarm 3 key 3", "alarm 14 key 0"},
                     oLiveKeyCol.Cast(Of LiveKey_n_AlarmPacket).Select(Function(k) If(k.mAlarmRecordFlag, "alarm " & k.mAlarmID & " key " & k.mKeyNo,
                                                                                      k.mKeyNo & If(k.mKeyIN_Flag, " in ", " out ") & k.mUserID_1)).ToArray)
        ' The wait window must be closed once the reports are complete.
        Assert.Empty(Application.OpenForms.OfType(Of frmLiveKeyPleaseWait))
        Assert.Empty(oDialogs.Messages)
    End Sub


    ''' <summary>A session of the test's own with the cabinet, as the cabinet's keypad user or the PC would have one.</summary>
    Private Sub CabinetSession(ByVal Session As Action(Of SCM, Func(Of KWMsg)))
        ' A connection of its own, over LAN to the process's port on the loopback address,
        ' separate from the controller's.
        Dim oSCM As New SCM
        Dim KW As New KWParams With {.mSerial = SERIAL, .mConnectionType = KWConnectionModeType.LAN, .mIpAddress = "127.0.0.1", .mIPRemotePort = oCabinet.Port}
        ' ConnectKW must return 1, or the test fails before the session runs.
        Assert.Equal(1, oSCM.ConnectKW(KW, New KeyProParams))
        Session(oSCM, Function()
                          ' The reply function polls every 2 ms, for up to 5 s, until a valid
                          ' message arrives. It then clears the flag so the next call waits for a
                          ' new message, and returns mRx_Msg. On a timeout it returns whatever was
                          ' last received.
                          Dim Until As Date = Now.AddSeconds(5)
                          Do Until oSCM.mValidMsgFlag Or Now > Until
                              Threading.Thread.Sleep(2)
                          Loop
                          oSCM.mValidMsgFlag = False
                          Return oSCM.mRx_Msg
                      End Function)
        ' The connection is closed after the session so the cabinet is free for the controller's
        ' job.
        oSCM.Disconnect()
    End Sub

    Private Function DBRows(ByVal sSQL As String) As String()
        Dim oRead As New KW_DB_Mgr
        ' A fresh manager opened on KW1 reads the database, independent of the controller's oDB
        ' and whatever it holds open.
        Assert.True(oRead.DBini(sConfigPath, "KW1"))
        ' A row holding 1, 1 and 7 becomes "1|1|7".
        Return oRead.GetReportData(sSQL, True).Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)).ToArray
    End Function

    <Fact>
    Public Sub CollectTransactions_ByHand_RowsStored_LastIndexKept_AlarmMailed()
        StartCabinet()
        ' At the cabinet: user 7 logs on and cancels alarm 1.
        CabinetSession(Sub(oSCM, Reply)
                           ' Each request is followed by Reply(), so a command is sent only after
                           ' the previous one has been answered.
                           oSCM.LogOn(7, 1234)
                           Reply()
                           Dim Msg As New KWMsg With {.mCommand = KWMsg.Cmds.AUX_CANCEL_ALARM_LIST_REQ, .mMsgSize = 2}
                           Msg(1) = 1
                           oSCM.Send_KW_Msg(Msg, True)
                           Reply()
                           oSCM.LogOff()
                           Reply()
                       End Sub)
        Using oSink As New SmtpSink
            ' Alert mail is switched on for all alarms, sent through the sink's host to one
            ' recipient. The sender goes into the shared ini, not the .kpi.
            Kpi("AutomatedAlert", "EmailAlert", "TRUE")
            Kpi("AutomatedAlert", "AllAlarmMode", "TRUE")
            Kpi("AutomatedAlert", "SMTPServer", oSink.Host)
            Kpi("AutomatedAlert", "Notify_1", "guard@site.test")
            Call New IniMgr(sIniFile).SetKeyValue("AutomatedAlert", "SenderID", "keypro@site.test")
            ' The controller is created after these settings, so it starts with them.
            NewMgr()
            Run(SCM_ControlMgr.KW_FunctionType.DOWNLOAD_TRANSACTIONS)
            ' The session at the cabinet left two transactions, numbered 1 and 2, both by user 7.
            Assert.Equal({"1|1|7", "2|128|7"}, DBRows("SELECT KWTransactionNo, EventCode, User1ID FROM Transactions ORDER BY KWTransactionNo"))
            ' LastIndex holds the highest transaction number collected, and it governs where the
            ' next collection starts.
            Assert.Equal("2", KpiValue("Transaction", "LastIndex"))
            Assert.Empty(oDialogs.Messages)
            Dim Until As Date = Now.AddSeconds(5)
            ' The mail is sent in the background. Application.DoEvents keeps the UI thread pumping
            ' while the test waits up to 5 s.
            Do Until oSink.Mails.Count > 0 Or Now > Until
                Application.DoEvents()
            Loop
            Assert.Single(oSink.Mails)
            ' (?i) makes the match case-insensitive, and " ?" allows either spacing after the
            ' colon.
            Assert.Matches("(?i)RCPT TO: ?<guard@site.test>", oSink.Mails(0))
            Assert.Contains(SERIAL, oSink.Mails(0))
        End Using

        ' Nothing new: the user is told, the rows and the last index stay.
        Run(SCM_ControlMgr.KW_FunctionType.DOWNLOAD_TRANSACTIONS)
        ' With no new transactions, the job shows exactly one message and stores nothing.
        Assert.Equal({Text("2546")}, oDialogs.Messages)
        Assert.Equal(2, DBRows("SELECT KWTransactionNo FROM Transactions").Length)
        Assert.Equal("2", KpiValue("Transaction", "LastIndex"))
    End Sub


    <Fact>
    Public Sub CollectTransactions_CabinetOfAnotherSerial_FailsKeepingTheLastIndex()
        StartCabinet()
        ' The serial recorded for KW1 differs from the one the cabinet reports.
        Kpi("KW_Info", "KW_SN", "111111")
        ' LastIndex starts at 5, so the assertion below can see that it was kept.
        Kpi("Transaction", "LastIndex", "5")
        NewMgr()
        Run(SCM_ControlMgr.KW_FunctionType.DOWNLOAD_TRANSACTIONS)
        Assert.Equal({Text("0954")}, oDialogs.Messages)
        Assert.Equal("5", KpiValue("Transaction", "LastIndex"))
        Assert.Empty(DBRows("SELECT KWTransactionNo FROM Transactions"))
    End Sub


    ''' <summary>A minute of the scheduler's timer (its Tick handler called, as the timer calls it).</summary>
    Private Sub SchedulerMinute()
        Dim oSched As Object = Ctl(Of Object)(oMgr, "oKW_Scheduler")
        ' MainTmr_Tick is private and is invoked by reflection with no sender. The minute
        ' therefore runs synchronously on the test thread, and the database can be read right
        ' after it.
        oSched.GetType.GetMethod("MainTmr_Tick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oSched, New Object() {Nothing, EventArgs.Empty})
    End Sub

    Private Sub CabinetLogOn()
        CabinetSession(Sub(oSCM, Reply)
                           oSCM.LogOn(7, 1234)
                           Reply()
                           oSCM.LogOff()
                           Reply()
                       End Sub)
    End Sub

    <Fact>
    Public Sub CollectTransactions_ByTheScheduler_NotWhileTheMainWindowsBoxPausesIt()
        StartCabinet()
        ' This PC polls KW1 online (every minute).
        Kpi("KW_Info", "PollingPCID", "4711")
        Kpi("SCHEDULER", "Enabled", "TRUE")
        Kpi("SCHEDULER", "Interval", "2,0,0,0,0,0,1")
        NewMgr()
        ' Each CabinetLogOn leaves one new transaction on the cabinet for the scheduler to
        ' collect.
        CabinetLogOn()
        SchedulerMinute()
        Assert.Equal({"1|1"}, DBRows("SELECT KWTransactionNo, EventCode FROM Transactions"))
        Assert.Equal("1", KpiValue("Transaction", "LastIndex"))

        ' While collecting is disabled, the tick takes nothing, and the new transaction stays on
        ' the cabinet.
        oMgr.DisableTransactionCollecting(True)
        CabinetLogOn()
        SchedulerMinute()
        Assert.Single(DBRows("SELECT KWTransactionNo FROM Transactions"))
        oMgr.DisableTransactionCollecting(False)
        ' Once collecting is enabled again, the next tick takes the waiting transaction as number
        ' 2 and moves LastIndex on.
        SchedulerMinute()
        Assert.Equal({"1|1", "2|1"}, DBRows("SELECT KWTransactionNo, EventCode FROM Transactions ORDER BY KWTransactionNo"))
        Assert.Equal("2", KpiValue("Transaction", "LastIndex"))
        Assert.Empty(oDialogs.Messages)
        ' Scheduled collection leaves no transaction statistics window open.
        Assert.Empty(Application.OpenForms.OfType(Of frmTransStats))
    End Sub


    ''' <summary>The stand-in's data as PCDatabase lists it.</summary>
    Private ReadOnly aCabinetDB As String() = {"7|Ann|Smith|1", "8|Bob|Jones|2", "1|Van|1|1", "2|Truck|1|2", "3|Boat|2|1", "1|Fleet", "1|1", "1|2", "1|Day|8|17"}

    ''' <summary>
    ''' Five queries are concatenated in a fixed order: users, keys, groups, group key lists, then
    ''' time zones, each sorted, matching the layout of aCabinetDB. An empty database gives an empty
    ''' array.
    ''' </summary>
    Private Function PCDatabase() As String()
        Return DBRows("SELECT UserID, UserFName, UserLName, UserAccessLevel FROM Users ORDER BY UserID").Concat(
               DBRows("SELECT KeyNo, KeyName, SlaveID, SlotID FROM Keys ORDER BY KeyNo")).Concat(
               DBRows("SELECT GrpNo, GrpName FROM Groups ORDER BY GrpNo")).Concat(
               DBRows("SELECT GrpNo, KeyNo FROM GroupKeyLists ORDER BY GrpNo, KeyNo")).Concat(
               DBRows("SELECT TZNo, TZName, StartHr, EndHr FROM TimeZones ORDER BY TZNo")).ToArray
    End Function

    <Fact>
    Public Sub UploadDB_TheCabinetsDatabaseIntoThePC()
        StartCabinet()
        NewMgr()
        LogOn(7, 1234)
        Run(SCM_ControlMgr.KW_FunctionType.UPLOAD_DB)
        Assert.Equal(aCabinetDB, PCDatabase())
        Assert.Empty(oDialogs.Messages)
    End Sub


    ''' <summary>Key 3 renamed and key 4 added on the PC, as the database window's key editor saves them.</summary>
    Private Sub EditKeysOnThePC()
        ' Each tuple holds the key number, name, slot and kind of change. Both keys go to slave 2,
        ' so they read back as "3|Ship|2|1" and "4|Cart|2|2".
        For Each K In {Tuple.Create(3, "Ship", 1, KW_DB_Mgr.DBModType.Update), Tuple.Create(4, "Cart", 2, KW_DB_Mgr.DBModType.AddNew)}
            Dim oKey As New DB_Key_Record With {.mKeyNo = K.Item1, .mKeyName = K.Item2, .mKeyName2 = ""}
            oKey.oLearnedKeyInfoBU.SlaveID = 2
            oKey.oLearnedKeyInfoBU.SlotID = K.Item3
            ' The change is saved through oDB, the controller's own manager, so the next job works
            ' from the edited records.
            oDB.KeyModifyRecord(oKey, K.Item4)
        Next
    End Sub

    ''' <summary>Record number, CRC and checksum of each record of a cabinet table (1 keys, 3 groups), as a sync asks for them.</summary>
    Private Function CabinetChecksums(ByVal iTable As Byte) As String()
        Dim aRows As New List(Of String)
        CabinetSession(Sub(oSCM, Reply)
                           oSCM.LogOn(7, 1234)
                           Reply()
                           ' Byte 0 carries the table number, the only byte the test sets.
                           Dim Msg As New KWMsg With {.mCommand = KWMsg.Cmds.AUX_REQ_CRC_DATA, .mMsgSize = 3}
                           Msg(0) = iTable
                           oSCM.Send_KW_Msg(Msg, True)
                           Dim R As KWMsg = Reply()
                           ' Each record fills 6 bytes, holding three integers at offsets 0, 2 and
                           ' 4. A reply with mMsgSize 12 gives two rows, read at p = 0 and p = 6.
                           For p As Integer = 0 To R.mMsgSize - 1 Step 6
                               aRows.Add(R.GetInteger(p) & "|" & R.GetInteger(p + 2) & "|" & R.GetInteger(p + 4))
                           Next
                           oSCM.LogOff()
                           Reply()
                       End Sub)
        Return aRows.ToArray
    End Function

    ''' <summary>The same of the PC's records, packed as the sync packs them to compare.</summary>
    Private Function PCChecksums(ByVal eTable As KW_DB_Mgr.KWDBType) As String()
        Dim aRows As New List(Of String)
        ' The array is indexed by record number, with Nothing where no record exists. The index i
        ' is the record number compared with the cabinet's.
        Dim aList As Object() = oDB.BuildSyncList(eTable, False)
        For i As Integer = 0 To aList.Length - 1
            If aList(i) IsNot Nothing Then
                ' FreezeDry runs before mCRC and mChkSum are read, so both belong to the packed
                ' record.
                aList(i).FreezeDry()
                aRows.Add(i & "|" & aList(i).mCRC & "|" & aList(i).mChkSum)
            End If
        Next
        Return aRows.ToArray
    End Function

    <Fact>
    Public Sub DownloadDB_ThePCsDatabaseIntoTheCabinet()
        StartCabinet()
        NewMgr()
        LogOn(7, 1234)
        ' The PC is first filled from the cabinet, so the download carries the cabinet's own data
        ' plus the PC's edits.
        Run(SCM_ControlMgr.KW_FunctionType.UPLOAD_DB)
        EditKeysOnThePC()
        LogOn(7, 1234)
        Run(SCM_ControlMgr.KW_FunctionType.DOWNLOAD_DB)
        Assert.Empty(oDialogs.Messages)
        ' Each key and group record arrived whole: its CRC and checksum, as a sync asks for them, are the PC's.
        Assert.Equal(PCChecksums(KW_DB_Mgr.KWDBType.Keys), CabinetChecksums(1))
        Assert.Equal(PCChecksums(KW_DB_Mgr.KWDBType.Groups), CabinetChecksums(3))
        ' What the cabinet holds now, read back.
        LogOn(7, 1234)
        Run(SCM_ControlMgr.KW_FunctionType.UPLOAD_DB)
        ' Take(4) keeps the users and keys 1 and 2, and Skip(5) drops the old key 3 row. The
        ' renamed key 3 and the new key 4 come in between.
        Assert.Equal(aCabinetDB.Take(4).Concat({"3|Ship|2|1", "4|Cart|2|2"}).Concat(aCabinetDB.Skip(5)), PCDatabase())
    End Sub


#Region "Error paths"
    <Fact>
    Public Sub Alarms_KeypadInUse_CabinetBusy()
        ' The extra "keypad 8" line gives the cabinet a keypad in use.
        StartCabinet(aCabinet.Concat({"keypad 8"}).ToArray)
        NewMgr()
        LogOn(7, 1234)
        Run(SCM_ControlMgr.KW_FunctionType.ALARM)
        Assert.Equal({Text("0955")}, oDialogs.Messages)
        ' The alarm window must not be left visible after the refusal.
        Assert.Empty(Application.OpenForms.OfType(Of frmAlarmView).Where(Function(f) f.Visible))
    End Sub

    <Fact>
    Public Sub UploadDB_CabinetOfAnotherSerial_NothingStored()
        StartCabinet()
        Kpi("KW_Info", "KW_SN", "111111")
        NewMgr()
        LogOn(7, 1234)
        Run(SCM_ControlMgr.KW_FunctionType.UPLOAD_DB)
        Assert.Equal({Text("0961")}, oDialogs.Messages)
        ' The mismatched serial stops the upload before anything is written, so all five tables
        ' stay empty.
        Assert.Empty(PCDatabase())
    End Sub

    <Fact>
    Public Sub DownloadDB_NoL1UserOnThePC_Refused_LinkClosed()
        StartCabinet()
        NewMgr()
        Dim oStats As New List(Of SCM.ConnStats)
        AddHandler oMgr.CommStatus, Sub(N As SCM.ConnStats, S As String) oStats.Add(N)
        oDone.Clear()
        ' The job is started directly rather than through Run. No logon is answered, and the
        ' assertions follow straight after the call, so the refusal and its message come before
        ' SCM_FunctionStart returns.
        oMgr.SCM_FunctionStart("KW1", SCM_ControlMgr.KW_FunctionType.DOWNLOAD_DB)
        Assert.Equal({Text("2525")}, oDialogs.Messages)
        ' The last connection status reported must be NotConnected.
        Assert.Equal(SCM.ConnStats.NotConnected, oStats.Last)
        Assert.False(oMgr.mActiveFunctionFlag)
    End Sub

    <Fact>
    Public Sub DownloadDB_CabinetStopsAnswering_EndsAtTheFirstRecordNotTaken()
        ' Enough keys that the download is still sending them when the cabinet stops.
        StartCabinet(aCabinet.Concat(Enumerable.Range(10, 40).Select(Function(k) "key " & k & " K" & k & " 3 " & k)).ToArray)
        NewMgr()
        LogOn(7, 1234)
        Run(SCM_ControlMgr.KW_FunctionType.UPLOAD_DB)
        ' A background task watches the cabinet log and halts the cabinet as soon as the first key
        ' record update appears, while the download is still sending keys.
        Dim Watcher As Threading.Tasks.Task = Threading.Tasks.Task.Run(
            Sub()
                Do Until CabinetLog().Contains("UPD_KEY_DB_RECORD")
                    Threading.Thread.Sleep(1)
                Loop
                oCabinet.Halt()
            End Sub)
        LogOn(7, 1234)
        Dim Started As Date = Now
        Run(SCM_ControlMgr.KW_FunctionType.DOWNLOAD_DB)
        Assert.Equal({Text("0954")}, oDialogs.Messages)
        ' One reply timeout (4 s), not one for each key left.
        Assert.InRange((Now - Started).TotalSeconds, 3, 10)
        ' The download status window must not stay visible after the failure.
        Assert.Empty(Application.OpenForms.OfType(Of frmSCM_DBStatus).Where(Function(f) f.Visible))
    End Sub
#End Region


    ''' <summary>
    ''' At the cabinet: key 1 renamed Bus (its record's CRC no longer the PC's), and the database
    ''' signatures changed with it, as an edit at the cabinet leaves them.
    ''' </summary>
    Private Sub EditKeyAtTheCabinet()
        CabinetSession(Sub(oSCM, Reply)
                           oSCM.LogOn(7, 1234)
                           Reply()
                           Dim Msg As New KWMsg With {.mCommand = KWMsg.Cmds.AUX_UPD_KEY_DB_RECORD, .mMsgSize = 48}
                           ' The record bytes are copied into the message from index 0, within its
                           ' 48 bytes.
                           Dim Rec As Byte() = {1, 0, 1, 0, 1, AscW("B"c), AscW("u"c), AscW("s"c)}
                           For i As Integer = 0 To Rec.Length - 1
                               Msg(i) = Rec(i)
                           Next
                           Msg(3 + 36) = 1 : Msg(3 + 37) = 1 : Msg(3 + 40) = &H12 : Msg(3 + 41) = &H34
                           oSCM.Send_KW_Msg(Msg, True)
                           Reply()
                           ' Bytes 1 to 10 get the values 1 to 10, and byte 0 stays as the new
                           ' message has it.
                           Msg = New KWMsg With {.mCommand = KWMsg.Cmds.AUX_SET_DB_FLAG_SIGS, .mMsgSize = 11}
                           For i As Integer = 1 To 10
                               Msg(i) = CByte(i)
                           Next
                           oSCM.Send_KW_Msg(Msg, True)
                           Reply()
                           oSCM.LogOff()
                           Reply()
                       End Sub)
    End Sub

    <Fact>
    Public Sub SyncDB_BothWaysByChecksums()
        StartCabinet()
        NewMgr()
        LogOn(7, 1234)
        Run(SCM_ControlMgr.KW_FunctionType.UPLOAD_DB)
        EditKeysOnThePC()
        EditKeyAtTheCabinet()
        LogOn(7, 1234)
        Run(SCM_ControlMgr.KW_FunctionType.SYSNC_DB)
        Assert.Empty(oDialogs.Messages)
        ' Take(2) keeps the users. The keys carry the cabinet's edit to key 1 and the PC's edits
        ' to keys 3 and 4. Skip(5) adds groups, group key lists and time zones.
        Dim aSynced As String() = aCabinetDB.Take(2).Concat({"1|Bus|1|1", "2|Truck|1|2", "3|Ship|2|1", "4|Cart|2|2"}).Concat(aCabinetDB.Skip(5)).ToArray
        Assert.Equal(aSynced, PCDatabase())
        ' The cabinet holds the same, read back.
        LogOn(7, 1234)
        Run(SCM_ControlMgr.KW_FunctionType.UPLOAD_DB)
        ' The upload shows the cabinet now holds the same data as the PC, so each side's change
        ' reached the other.
        Assert.Equal(aSynced, PCDatabase())
    End Sub


    <Fact>
    Public Sub SyncAllCabinets_OneSynced_ABusyOneTriedThreeTimes()
        StartCabinet()
        NewMgr()
        LogOn(7, 1234)
        Run(SCM_ControlMgr.KW_FunctionType.UPLOAD_DB)
        EditKeysOnThePC()
        ' KW2: another cabinet, its keypad in use the whole time.
        IO.File.Copy(IO.Path.Combine(sConfigPath, "KW1.mdb"), IO.Path.Combine(sConfigPath, "KW2.mdb"))
        Kpi("KW_Info", "KW_Name", "KW2", "KW2")
        StartCabinet({"serial 222222", "user 7 1234 1 Ann Smith", "keypad 8"}, "KW2")

        oDone.Clear()
        ' The sync of every cabinet is started directly, and a single logon is answered after the
        ' start.
        oMgr.SCM_SyncKWSystem()
        LogOn(7, 1234)
        WaitDone()
        Assert.Empty(oDialogs.Messages)
        ' Exactly two key record updates reached KW1, one each for keys 3 and 4 edited on the PC.
        Assert.Equal(2, Regex.Matches(CabinetLog(), "KW1 FD UPD_KEY_DB_RECORD").Count)
        Assert.Equal(aCabinetDB.Take(4).Concat({"3|Ship|2|1", "4|Cart|2|2"}).Concat(aCabinetDB.Skip(5)), PCDatabase())
        ' KW2's logon was refused three times, and no further attempt was made.
        Assert.Equal(3, Regex.Matches(CabinetLog(), "KW2 FD LOGON\(4\) -> ERR").Count)
        ' Seen keeps the forms DialogAnswerer met, so the statistics form can still be read after
        ' it is hidden.
        Dim oStats As frmSyncAllStats = oDialogs.Seen.OfType(Of frmSyncAllStats).Single
        Assert.False(oStats.Visible)
        ' Each list line is split at its first '>', and the text before it is dropped.
        Assert.Equal({"KW2>1st", "KW2>2nd", "KW2>3rd"}, Ctl(Of ListBox)(oStats, "ListBox1").Items.Cast(Of String).Select(Function(t) t.Split({">"c}, 2)(1).Trim).ToArray)
        ' KW2's keypad free again: both cabinets answer, and each is synced once.
        oCabinets("KW2").Dispose()
        StartCabinet({"serial 222222", "user 7 1234 1 Ann Smith"}, "KW2")
        oDone.Clear()
        oMgr.SCM_SyncKWSystem()
        LogOn(7, 1234)
        WaitDone()
        ' Counts run over the whole log: KW1's one sync start per round makes two, while KW2
        ' answered only in this round.
        Assert.Equal(2, Regex.Matches(CabinetLog(), "KW1 FD SYNC_START_REQ").Count)
        Assert.Equal(1, Regex.Matches(CabinetLog(), "KW2 FD SYNC_START_REQ").Count)
        ' Started by name as the other functions are: the sync runs after the logon.
        oDone.Clear()
        ' SYNC_ALL_KWS is started by name through SCM_FunctionStart, and it proceeds with the
        ' logon answered next.
        oMgr.SCM_FunctionStart("KW1", SCM_ControlMgr.KW_FunctionType.SYNC_ALL_KWS)
        LogOn(7, 1234)
        WaitDone()
        ' This third start on KW1 comes from the sync started by name.
        Assert.Equal(3, Regex.Matches(CabinetLog(), "KW1 FD SYNC_START_REQ").Count)
        Assert.Empty(oDialogs.Messages)
    End Sub


    <Fact>
    Public Sub SyncAllCabinets_WhileSetupRuns_RefusedAndSetupKeepsTheCabinet()
        StartCabinet()
        NewMgr()
        LogOn(7, 1234)
        Dim bSetupActive As Boolean
        ' Once the setup window is up, the sync of all cabinets is started from inside the answer,
        ' while SETUP is still the active function.
        WhenThen(Function() Shown(Of frmSetup)() IsNot Nothing, Sub() oMgr.SCM_SyncKWSystem())
        LogOn(7, 1234)
        WhenThen(Function() oDialogs.Messages.Count > 0,
                 Sub()
                     ' The active flag is read as the refusal message arrives, before the setup
                     ' window is closed.
                     bSetupActive = oMgr.mActiveFunctionFlag
                     Click(Shown(Of frmSetup)(), "CloseCmd")
                 End Sub)
        Run(SCM_ControlMgr.KW_FunctionType.SETUP)
        Assert.Equal({Text("0952")}, oDialogs.Messages)
        ' The setup job still held the controller when the sync was refused.
        Assert.True(bSetupActive)
    End Sub

    <Fact>
    Public Sub Setup_CabinetStopsAnsweringWhilePolled_NotResponding()
        StartCabinet()
        NewMgr()
        LogOn(7, 1234)
        WhenThen(Function() Shown(Of frmSetup)() IsNot Nothing,
                 Sub()
                     Dim F As frmSetup = Shown(Of frmSetup)()
                     ' Box 1's door sensor is enabled, so the cabinet takes the change and is then
                     ' polled for its status.
                     Ctl(Of TextBox)(F, "BoxIDTXT").Text = "1"
                     Ctl(Of RadioButton)(F, "Door_Enable_Rad").Checked = True
                     Click(F, "UpdateDoorSensorCmd")
                     ' The cabinet has taken the change and stops before the status poll.
                     oCabinet.Halt()
                 End Sub)
        Run(SCM_ControlMgr.KW_FunctionType.SETUP)
        Assert.Equal({Text("0956")}, oDialogs.Messages)
        ' After the failure, the setup window is closed, not left open.
        Assert.Empty(Application.OpenForms.OfType(Of frmSetup))
    End Sub

End Class
