Imports System.IO
Imports System.Threading
Imports KeyPro

''' <summary>
''' Start-up, configuration and PC logon, run through KeyPro's own windows as a user fills them.
''' The program keeps Key-Pro.ini, TemplateDB.mdb and the Database/Backup/Archive folders beside
''' itself (Application.StartupPath); each test starts from that folder with no configuration.
''' </summary>
Public Class StartupTests
    Implements IDisposable

    Private ReadOnly mApp As String = Application.StartupPath
    Private ReadOnly mDB As String = Path.Combine(Application.StartupPath, "Database")

    ''' <summary>
    ''' xUnit builds a new instance of this class for each test, so each test starts with
    ''' Key-Pro.ini and the three folders removed and the first-run windows appear again.
    ''' </summary>
    Public Sub New()
        ClearConfig()
    End Sub

    ''' <summary>
    ''' Clears the same files again after the test, so its configuration cannot reach whichever test
    ''' runs next.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ClearConfig()
    End Sub

    ''' <summary>
    ''' Directory.Delete throws on a missing folder, hence the Exists check; File.Delete does not
    ''' throw for a missing file in an existing folder. TemplateDB.mdb is left in place because the
    ''' program builds from it.
    ''' </summary>
    Private Sub ClearConfig()
        File.Delete(Path.Combine(mApp, "Key-Pro.ini"))
        For Each d As String In New String() {"Database", "Backup", "Archive"}
            If Directory.Exists(Path.Combine(mApp, d)) Then Directory.Delete(Path.Combine(mApp, d), True)
        Next
    End Sub

    ''' <summary>
    ''' The first run as a user makes it: Key-Pro Configuration saved as offered, then the first
    ''' cabinet entered in KeyWatcher Configuration. Returns the script's record.
    ''' </summary>
    Private Function FirstRun(ByVal KWName As String, Optional ByVal PCUsers As String()() = Nothing) As UiScript
        ' Steps run in queue order, so Key-Pro Configuration must be shown before KeyWatcher
        ' Configuration. Each PCUsers row is name, password and level text. Password protection is
        ' ticked only when users are given; with Nothing the configuration is saved exactly as
        ' offered.
        Dim s As New UiScript
        s.Add("frmConfigureKP", Sub(f)
                                    If PCUsers IsNot Nothing Then
                                        For Each u As String() In PCUsers
                                            Click(f, "ButPCAdd")
                                            Ctl(f, "txtPCUser").Text = u(0)
                                            Ctl(f, "TxtPW").Text = u(1)
                                            CType(Ctl(f, "CombPCUserLevel"), ComboBox).SelectedItem = u(2)
                                            Click(f, "ButPCUpdate")
                                        Next
                                        CType(Ctl(f, "CkPWPretect"), CheckBox).Checked = True
                                    End If
                                    Click(f, "SaveCmd")
                                End Sub)
        ' Serial 4711 is what CabinetSettings_SavedInKpi_AreReadBack_BadIPAddressRefused later
        ' expects to read back from the .kpi file.
        s.Add("frmConfigureKW", Sub(f) FillCabinet(f, KWName, "4711"))
        s.Run()
        Return s
    End Function

    Private Shared Sub FillCabinet(ByVal f As Form, ByVal KWName As String, ByVal SN As String)
        Ctl(f, "txtName").Text = KWName
        Ctl(f, "txtSerialNumber").Text = SN
        CType(Ctl(f, "radNetwork"), RadioButton).Checked = True
        Ctl(f, "txtIPAddress1").Text = "127"
        Ctl(f, "txtIPAddress2").Text = "0"
        Ctl(f, "txtIPAddress3").Text = "0"
        Ctl(f, "txtIPAddress4").Text = "1"
        Click(f, "btnOK")
    End Sub

    <Fact>
    Public Sub FirstRun_OnEmptyFolder_EndsInMainWindowWithTheCabinet()
        Dim s As UiScript = FirstRun("Lobby")

        ' Both texts come from the string table, and the order in which the two boxes appear
        ' during the first run is part of the check.
        Assert.Equal(New String() {Msg("1012"), Msg("1011")}, s.Messages.ToArray())
        Assert.Equal(New String() {"frmConfigureKP", "frmConfigureKW", "frmMain"}, s.FormsSeen.ToArray())
        Assert.Equal("Lobby", s.MainState("KWSelectorCmbo"))
        Assert.True(Directory.Exists(Path.Combine(mApp, "Backup")) And Directory.Exists(Path.Combine(mApp, "Archive")))
        For Each f As String In New String() {"PCUsers.mdb", "Lobby.kpi", "Lobby.mdb"}
            Assert.True(File.Exists(Path.Combine(mDB, f)), f)
        Next
        Dim oCfg As New KeyPro_ConfigMgr
        Assert.Equal(KeyPro_ConfigMgr.InitStatus.NoErrors, oCfg.Init())
        ' These are the defaults the configuration window offers, because FirstRun saves it
        ' without editing any field but users.
        Assert.Equal(40, oCfg.KeyPro_Info.mPageBreak)
        Assert.Equal("ATDT", oCfg.KeyPro_Info.mModemDialCmd)
        Assert.True(oCfg.KeyPro_Info.mPCID > 0)

        ' A second start goes straight to the main window.
        s = New UiScript
        ' With no steps queued, the run ends as soon as the main window has loaded and is the only
        ' window, so any extra window or message box shows up in the asserts below.
        s.Run()
        Assert.Empty(s.Messages)
        Assert.Equal(New String() {"frmMain"}, s.FormsSeen.ToArray())
        Assert.Equal("Lobby", s.MainState("KWSelectorCmbo"))
    End Sub

    ''' <summary>
    ''' Steps are queued in pairs: a main-window click, then the step for the window it opens. The
    ''' third field names the cancel button, or is empty when the window is simply closed.
    ''' </summary>
    <Fact>
    Public Sub MainWindowButtons_EachOpensItsWindow()
        FirstRun("Lobby")
        Dim s As New UiScript
        Dim sOpened As New List(Of String)
        For Each p As String() In New String()() {
                New String() {"KWDB_Cmd", "frmMainDB", ""}, New String() {"KWFunctions_Cmd", "frmKW_Functions", ""},
                New String() {"KWReports_Cmd", "frmReportMain", ""}, New String() {"KWTransactions_Cmd", "frmTrans", ""},
                New String() {"KPConfig_Cmd", "frmConfigureKP", "CancelCmd"}, New String() {"KWConfig_Cmd", "frmConfigureKW", "btnCancel"}}
            ' These are declared inside the loop, so each pair of lambdas captures its own button
            ' and close names rather than the last iteration's.
            Dim sButton As String = p(0), sClose As String = p(2)
            s.Add("frmMain", Sub(f) Click(f, sButton))
            s.Add(p(1), Sub(f)
                            sOpened.Add(f.GetType().Name)
                            If sClose = "" Then f.Close() Else Click(f, sClose)
                        End Sub)
        Next
        s.Run()
        Assert.Equal(New String() {"frmMainDB", "frmKW_Functions", "frmReportMain", "frmTrans", "frmConfigureKP", "frmConfigureKW"}, sOpened.ToArray())
        Assert.Equal("Lobby", s.MainState("KWSelectorCmbo"))
    End Sub

    ''' <summary>
    ''' Cancelling the first window means frmMain's Load never completes, so frmMain is never
    ''' recorded, and no Key-Pro.ini is written.
    ''' </summary>
    <Fact>
    Public Sub FirstRun_Cancelled_EndsTheProgramWithoutConfiguration()
        Dim s As New UiScript
        s.Add("frmConfigureKP", Sub(f) Click(f, "CancelCmd"))
        s.Run()
        Assert.Equal(New String() {"frmConfigureKP"}, s.FormsSeen.ToArray())
        Assert.Equal(KeyPro_ConfigMgr.InitStatus.NoKeyProIni, New KeyPro_ConfigMgr().Init())
    End Sub

    ''' <summary>
    ''' Key-Pro.ini alone is not enough: with the Database folder gone, Init reports that no cabinet
    ''' is configured.
    ''' </summary>
    <Fact>
    Public Sub Start_CabinetFolderGone_NoCabinetConfigured()
        FirstRun("Lobby")
        Directory.Delete(mDB, True)
        Assert.Equal(KeyPro_ConfigMgr.InitStatus.NoKWIni, New KeyPro_ConfigMgr().Init())
    End Sub

    ''' <summary>
    ''' The users' levels are 1, 4 and 3. Names and passwords are typed in a different case from how
    ''' they were stored and are still accepted, while the wrong password produces message 0941, the
    ''' only message expected.
    ''' </summary>
    <Fact>
    Public Sub Logon_EnablesTheButtonsOfTheUsersLevel_LogoffDisablesThem()
        FirstRun("Lobby", New String()() {New String() {"Admin", "secret", "1"}, New String() {"Clerk", "pw4", "4"}, New String() {"Keyman", "pw3", "3"}})
        Dim sButtons As String() = {"KPConfig_Cmd", "KWConfig_Cmd", "KWDB_Cmd", "KWFunctions_Cmd", "KWReports_Cmd", "KWTransactions_Cmd", "Scheduler_Cb"}
        Dim s As New UiScript
        Dim oLogoff As Dictionary(Of String, Boolean) = Nothing
        Dim oStates As New List(Of Dictionary(Of String, Boolean))
        ' The snapshot is taken before anyone logs on; the click then opens the logon window,
        ' which the next two steps answer.
        s.Add("frmMain", Sub(f)
                             oStates.Add(Enabled(f, sButtons))
                             Click(f, "LogOn_Off_Cmd")
                         End Sub)
        ' A wrong password is refused and the logon window stays open for another try.
        s.Add("frm_KP_Logon", Sub(f) Logon(f, "clerk", "wrong"))
        s.Add("frm_KP_Logon", Sub(f) Logon(f, "clerk", "PW4"))
        ' The state is recorded after the Clerk logs on, the same button then logs off and a
        ' second snapshot is taken, and the second click opens the logon window again. That modal
        ' window is answered by later ticks while this step is still running.
        s.Add("frmMain", Sub(f)
                             oStates.Add(Enabled(f, sButtons))
                             Click(f, "LogOn_Off_Cmd")
                             oStates.Add(Enabled(f, sButtons))
                             Click(f, "LogOn_Off_Cmd")
                         End Sub)
        s.Add("frm_KP_Logon", Sub(f) Logon(f, "Keyman", "pw3"))
        ' Nothing is recorded after this log-off; the state checks go straight from Keyman to
        ' Admin.
        s.Add("frmMain", Sub(f)
                             oStates.Add(Enabled(f, sButtons))
                             Click(f, "LogOn_Off_Cmd")
                             Click(f, "LogOn_Off_Cmd")
                         End Sub)
        s.Add("frm_KP_Logon", Sub(f) Logon(f, "ADMIN", "Secret"))
        s.Add("frmMain", Sub(f) oStates.Add(Enabled(f, sButtons)))
        s.Run()

        Assert.Equal(New String() {Msg("0941")}, s.Messages.ToArray())
        ' The expected states, in order: nobody logged on, Clerk at level 4, logged off, Keyman at
        ' level 3, Admin at level 1 with all seven buttons.
        Assert.Equal("", OnOf(oStates(0)))
        Assert.Equal("KWReports_Cmd KWTransactions_Cmd", OnOf(oStates(1)))
        Assert.Equal("", OnOf(oStates(2)))
        Assert.Equal("KWFunctions_Cmd", OnOf(oStates(3)))
        Assert.Equal(String.Join(" ", sButtons), OnOf(oStates(4)))
    End Sub

    ''' <summary>
    ''' The first OK with x in the last address box is refused with 0752 and the window stays open,
    ''' so the second step works on that same window. The corrected save then shows 0750.
    ''' </summary>
    <Fact>
    Public Sub CabinetSettings_SavedInKpi_AreReadBack_BadIPAddressRefused()
        FirstRun("Lobby")
        Dim s As New UiScript
        s.Add("frmMain", Sub(f) Click(f, "KWConfig_Cmd"))
        s.Add("frmConfigureKW", Sub(f)
                                    Ctl(f, "txtIPAddress4").Text = "x"
                                    Click(f, "btnOK")
                                End Sub)
        s.Add("frmConfigureKW", Sub(f)
                                    Ctl(f, "txtIPAddress3").Text = "1"
                                    Ctl(f, "txtIPAddress4").Text = "2"
                                    CType(Ctl(f, "EnrollStationCB"), CheckBox).Checked = True
                                    CType(Ctl(f, "chkEnableTransactionScheduler"), CheckBox).Checked = True
                                    CType(Ctl(f, "radWeekly"), RadioButton).Checked = True
                                    ' Index 3 of the weekday list is read back as mWeekDay 3.
                                    CType(Ctl(f, "ddwnDayofWeek"), ComboBox).SelectedIndex = 3
                                    CType(Ctl(f, "EmailAlert_CB"), CheckBox).Checked = True
                                    Ctl(f, "SMTP_Mail_txt").Text = "localhost"
                                    Click(f, "btnOK")
                                End Sub)
        ' An empty step that still requires the main window to return; if it never does, Run
        ' throws with this step's window name.
        s.Add("frmMain", Sub(f) Return)
        s.Run()

        Assert.Equal(New String() {Msg("0752"), Msg("0750")}, s.Messages.ToArray())
        Dim oCfg As New KeyPro_ConfigMgr
        oCfg.Init()
        Assert.True(oCfg.LoadKW_Config_Params("Lobby"))
        With oCfg.KW_Info
            Assert.Equal("4711", .mSerial)
            Assert.Equal(KWConnectionModeType.LAN, CType(.mConnectionType, KWConnectionModeType))
            Assert.Equal("127.0.1.2", .mIpAddress)
            ' The remote port is never entered here, so 3001 is what the window saves unchanged.
            Assert.Equal(3001, CInt(.mIPRemotePort))
            Assert.True(.mEnrollmentStation)
            Assert.True(.mTransDownload)
            Assert.Equal(KWSchedulerParams.TransGatheringFreq.WEEKLY, .oTransSchedulerInfo.mFreq)
            Assert.Equal(3, CInt(.oTransSchedulerInfo.mWeekDay))
            Assert.True(.mEmailAlarmConfigFlag)
            Assert.Equal("localhost", .mSMTPServer)
            Assert.Equal(oCfg.KeyPro_Info.mPCID, CLng(.mPollingPC_ID))
        End With
    End Sub

    ''' <summary>
    ''' A cabinet this PC polls, renamed and set to collect every 2 hours: the renamed .kpi keeps
    ''' this PC as its poller, and the scheduler gets the 120-minute rate at once.
    ''' </summary>
    <Fact>
    Public Sub CabinetRenamedAndRescheduled_KeepsThisPCPolling_AtThePeriodsRate()
        ' The enum value Hour_2 is used directly as the list index, so the test relies on the list
        ' order matching PeriodicTypes.
        FirstRun("Garage")
        Dim s As New UiScript
        Dim iRate As Integer = -1
        s.Add("frmMain", Sub(f) Click(f, "KWConfig_Cmd"))
        s.Add("frmConfigureKW", Sub(f)
                                    Ctl(f, "txtName").Text = "Carport"
                                    CType(Ctl(f, "chkEnableTransactionScheduler"), CheckBox).Checked = True
                                    CType(Ctl(f, "radPeriodically"), RadioButton).Checked = True
                                    CType(Ctl(f, "ddwnPeriod"), ComboBox).SelectedIndex = KWSchedulerParams.PeriodicTypes.Hour_2
                                    Click(f, "btnOK")
                                End Sub)
        s.Add("frmMain", Sub(f)
                             Dim oFlags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
                             ' Both fields are private, so they are read by reflection. A missing
                             ' field makes GetField return Nothing, and the resulting exception
                             ' becomes the step's error.
                             Dim oSched As Object = GetType(SCM_ControlMgr).GetField("_oKW_Scheduler", oFlags).GetValue(CType(f, frmMain).oSCM_Control_Mgr)
                             Dim aTable As MWSched.KWSched.KW_QuedObj() = GetType(MWSched.KWSched).GetField("Sched_Table", oFlags).GetValue(oSched)
                             ' Unused slots of the table are Nothing and are skipped before the
                             ' renamed cabinet is matched; its interval counts minutes, 120 for
                             ' two hours.
                             iRate = aTable.First(Function(q) q IsNot Nothing AndAlso q.mKW = "Carport").mOnlineInterval
                         End Sub)
        s.Run()

        Assert.Equal(120, iRate)
        ' The rename moves the settings file rather than copying it, so only Carport's file is
        ' expected.
        Assert.False(File.Exists(Path.Combine(mDB, "Garage.kpi")))
        Dim oCfg As New KeyPro_ConfigMgr
        oCfg.Init()
        Assert.True(oCfg.LoadKW_Config_Params("Carport"))
        Assert.Equal(oCfg.KeyPro_Info.mPCID, CLng(oCfg.KW_Info.mPollingPC_ID))
    End Sub

    ''' <summary>
    ''' Attic and Garage are written straight through the configuration manager with serial 1; only
    ''' Garage is an enrollment station.
    ''' </summary>
    <Fact>
    Public Sub CabinetList_LeavesOutAnExcludedCabinet_EnrollmentStationFirst()
        FirstRun("Lobby")
        Dim oCfg As New KeyPro_ConfigMgr
        oCfg.Init()
        For Each sKW As String In New String() {"Attic", "Garage"}
            Dim oKW As New KWParams
            oKW.mKWName = sKW
            oKW.mSerial = "1"
            oKW.mEnrollmentStation = (sKW = "Garage")
            oCfg.SaveKW_Config_Params(oKW)
        Next
        Dim s As New UiScript
        Dim sList As String() = Nothing
        s.Add("frmMain", Sub(f) Click(f, "KPConfig_Cmd"))
        s.Add("frmConfigureKP", Sub(f)
                                    ' Lobby is moved out of the include list and the configuration
                                    ' saved; the main window's selector then lists Garage before
                                    ' Attic and leaves Lobby out.
                                    Dim lb As ListBox = CType(Ctl(f, "KP_Include_LB"), ListBox)
                                    lb.SelectedItem = "Lobby"
                                    Click(f, "Exclude_Cmd")
                                    Click(f, "SaveCmd")
                                End Sub)
        s.Add("frmMain", Sub(f)
                             Dim cb As ComboBox = CType(Ctl(f, "KWSelectorCmbo"), ComboBox)
                             sList = cb.Items.Cast(Of Object).Select(Function(o) CStr(o)).ToArray()
                         End Sub)
        s.Run()

        Assert.Equal(New String() {"Garage", "Attic"}, sList)
        ' Init is called again to reread what the window saved. The total still counts 3, so
        ' exclusion hides a cabinet from the list without removing its configuration.
        oCfg.Init()
        oCfg.Build_Total_KW_List()
        Assert.Equal(3, oCfg.mTotalKWCount)
    End Sub

    ''' <summary>
    ''' A text of KeyPro's string table.
    ''' </summary>
    Private Shared Function Msg(ByVal sKey As String) As String
        ' A new ResourceManager is built on each call over the resources named KeyPro.KeyPro in
        ' the program's assembly; GetString gives Nothing for an unknown key.
        Return New Resources.ResourceManager("KeyPro.KeyPro", GetType(frmMain).Assembly).GetString(sKey)
    End Function

    Private Shared Sub Logon(ByVal f As Form, ByVal sName As String, ByVal sPW As String)
        Ctl(f, "txtUserName").Text = sName
        Ctl(f, "txtPassword").Text = sPW
        Click(f, "ButEnter")
    End Sub

    ''' <summary>
    ''' Takes a snapshot of Enabled per name, so later clicks cannot change the recorded state; an
    ''' unknown name throws from Ctl.
    ''' </summary>
    Private Shared Function Enabled(ByVal f As Form, ByVal sNames As String()) As Dictionary(Of String, Boolean)
        Dim d As New Dictionary(Of String, Boolean)
        For Each n As String In sNames
            d(n) = Ctl(f, n).Enabled
        Next
        Return d
    End Function

    ''' <summary>
    ''' Joins the names whose value is True with single spaces, giving an empty string when none are
    ''' enabled.
    ''' </summary>
    Private Shared Function OnOf(ByVal d As Dictionary(Of String, Boolean)) As String
        Return String.Join(" ", d.Where(Function(p) p.Value).Select(Function(p) p.Key))
    End Function

    ''' <summary>
    ''' Searching all children finds controls inside tab pages and group boxes. A missing name
    ''' throws with the form's name, so a renamed control fails the test clearly instead of with a
    ''' null reference.
    ''' </summary>
    Friend Shared Function Ctl(ByVal f As Form, ByVal sName As String) As Control
        Dim c As Control() = f.Controls.Find(sName, True)
        If c.Length = 0 Then Throw New ArgumentException(f.Name & " has no " & sName)
        Return c(0)
    End Function

    ''' <summary>
    ''' Clicks a button as a user does, on its tab page brought to the front first.
    ''' </summary>
    Friend Shared Sub Click(ByVal f As Form, ByVal sName As String)
        ' A control on a tab page that is not selected reports Visible as False, so every
        ' enclosing tab page is selected first; otherwise the check below would refuse the button.
        Dim b As Button = CType(Ctl(f, sName), Button)
        Dim c As Control = b
        Do While c IsNot Nothing
            If TypeOf c Is TabPage Then CType(c.Parent, TabControl).SelectedTab = CType(c, TabPage)
            c = c.Parent
        Loop
        ' A hidden or disabled button throws rather than being clicked, so a test cannot press
        ' what a user could not.
        If Not (b.Visible And b.Enabled) Then Throw New InvalidOperationException(sName & " cannot be clicked")
        b.PerformClick()
    End Sub

End Class

''' <summary>
''' Runs KeyPro's main window on its own UI thread and plays a user's part: each step waits for a
''' window of the named class to be shown and then fills and clicks it; message boxes are read and
''' answered with their first button. When the steps are done and the main window is up, the main
''' window's state is read and it is closed.
''' </summary>
Friend Class UiScript
    ''' <summary>
    ''' The pending steps as pairs of window class name and action, taken strictly in order; a step
    ''' is started only when the top window has that class.
    ''' </summary>
    Private ReadOnly mSteps As New Queue(Of KeyValuePair(Of String, Action(Of Form)))
    ''' <summary>
    ''' Windows already recorded, and message boxes already answered, so each window instance is
    ''' counted or clicked only once.
    ''' </summary>
    Private ReadOnly mHandled As New HashSet(Of Form)
    ''' <summary>
    ''' Windows whose step is still running. This stops the next step for the same class from
    ''' starting on the same window, and holds off the final close.
    ''' </summary>
    Private ReadOnly mBusy As New List(Of Form)
    ''' <summary>
    ''' Message texts in the order the boxes appeared.
    ''' </summary>
    Public ReadOnly Messages As New List(Of String)
    ''' <summary>
    ''' Window class names as they came to the top, with an immediate repeat of the same class left
    ''' out.
    ''' </summary>
    Public ReadOnly FormsSeen As New List(Of String)
    Public ReadOnly MainState As New Dictionary(Of String, String)
    ''' <summary>
    ''' Only the first failure is kept, whether from a step, the timer or an unhandled UI exception.
    ''' </summary>
    Private mError As Exception
    Private mMain As frmMain
    ''' <summary>Set once the main window's Load (the start-up, with its first-run windows) is over.</summary>
    Private mMainLoaded As Boolean

    Public Sub Add(ByVal sFormClass As String, ByVal oAction As Action(Of Form))
        mSteps.Enqueue(New KeyValuePair(Of String, Action(Of Form))(sFormClass, oAction))
    End Sub

    Public Sub Run()
        Dim t As New Thread(AddressOf RunUI)
        ' Windows Forms needs a single-threaded apartment; as a background thread it cannot keep
        ' the test process alive.
        t.SetApartmentState(ApartmentState.STA)
        t.IsBackground = True
        t.Start()
        ' Forty-five seconds is more than the tick's 30-second limit, so normally the tick's
        ' message with the open windows is what gets reported.
        If Not t.Join(45000) Then
            ' Its windows are closed, so that the thread ends and leaves nothing to the next test.
            If mMain IsNot Nothing Then mMain.BeginInvoke(New MethodInvoker(AddressOf Application.ExitThread))
            t.Join(5000)
            Throw New TimeoutException("KeyPro's windows did not finish")
        End If
        ' A failure is reported before leftover steps, since a failure usually leaves steps unrun.
        If mError IsNot Nothing Then Throw New Exception("KeyPro failed: " & mError.ToString(), mError)
        If mSteps.Count > 0 Then Throw New Exception("Window never shown: " & mSteps.Peek().Key)
    End Sub

    ''' <summary>
    ''' The Forms timer ticks on this thread's message loop, so OnTick may touch the windows
    ''' directly. It starts before frmMain is built, so windows opened during frmMain's Load are
    ''' answered as well.
    ''' </summary>
    Private Sub RunUI()
        Dim oTimer As New Windows.Forms.Timer
        Dim oWatch As Stopwatch = Stopwatch.StartNew()
        ' Unhandled exceptions in the program's event handlers come here instead of ending the
        ' thread unseen.
        AddHandler Application.ThreadException, AddressOf OnError
        oTimer.Interval = 50
        AddHandler oTimer.Tick, Sub()
                                    ' The limit is counted from the start of this thread, not from
                                    ' the last step.
                                    If oWatch.Elapsed.TotalSeconds > 30 Then
                                        oTimer.Stop()
                                        mError = New TimeoutException("stuck at " & String.Join(", ", OpenForms().Select(Function(f) f.GetType().Name)))
                                        Application.ExitThread()
                                        Return
                                    End If
                                    Try
                                        OnTick()
                                    Catch ex As Exception
                                        oTimer.Stop()
                                        mError = ex
                                        Application.ExitThread()
                                    End Try
                                End Sub
        oTimer.Start()
        Try
            mMain = New frmMain
            ' Added after frmMain's own Load handler, so it runs when that is done.
            AddHandler mMain.Load, Sub() mMainLoaded = True
            Application.Run(mMain)
        Catch ex As Exception
            If mError Is Nothing Then mError = ex
        Finally
            oTimer.Stop()
            RemoveHandler Application.ThreadException, AddressOf OnError
            ' Whatever windows of this thread remain are disposed, so nothing is left to the next
            ' test.
            For Each f As Form In OpenForms()
                f.Dispose()
            Next
        End Try
    End Sub

    Private Sub OnError(ByVal sender As Object, ByVal e As ThreadExceptionEventArgs)
        If mError Is Nothing Then mError = e.Exception
        Application.ExitThread()
    End Sub

    ''' <summary>The open windows of this UI thread (Application.OpenForms holds those of every thread).</summary>
    Private Shared Function OpenForms() As Form()
        Return Application.OpenForms.Cast(Of Form).Where(Function(f) Not f.InvokeRequired).ToArray()
    End Function

    Private Sub OnTick()
        ' Works from the most recently opened window back, so the window on top is met first.
        For Each f As Form In OpenForms().Reverse()
            ' The main window is ignored until its Load has finished, so first-run windows shown
            ' during Load are handled first.
            If Not f.Visible OrElse (f Is mMain And Not mMainLoaded) Then Continue For
            ' An open message box is the only thing worked while it is up; the Return also stops
            ' steps for windows behind it.
            If f.GetType().Name = "MessageBoxForm" Then
                If mHandled.Add(f) Then
                    Messages.Add(MessageText(f))
                    ' The click is posted so it runs after this tick returns; mHandled keeps the
                    ' box from being clicked again while it closes.
                    f.BeginInvoke(New MethodInvoker(Sub() FirstButton(f).PerformClick()))
                End If
                Return
            End If
            ' A class is recorded when it is new or different from the last one recorded, and only
            ' for the first sighting of that instance.
            If Not FormsSeen.Contains(f.GetType().Name) OrElse FormsSeen(FormsSeen.Count - 1) <> f.GetType().Name Then
                If mHandled.Add(f) Then FormsSeen.Add(f.GetType().Name)
            End If
            If mSteps.Count > 0 AndAlso mSteps.Peek().Key = f.GetType().Name AndAlso Not mBusy.Contains(f) Then
                ' Run outside the timer's tick (Mono does not tick a timer again inside its own
                ' tick), so the dialogs a step opens are answered by later ticks.
                Dim oAction As Action(Of Form) = mSteps.Dequeue().Value
                ' Marked busy before the action is posted, so the ticks in between do not start it
                ' twice; Finally clears the mark even when the action fails.
                mBusy.Add(f)
                f.BeginInvoke(New MethodInvoker(Sub()
                                                    Try
                                                        oAction.Invoke(f)
                                                    Catch ex As Exception
                                                        If mError Is Nothing Then mError = ex
                                                        Application.ExitThread()
                                                    Finally
                                                        mBusy.Remove(f)
                                                    End Try
                                                End Sub))
                Return
            End If
            ' Only the window on top is worked.
            If f.Modal OrElse Not TypeOf f Is frmMain Then Return
        Next
        ' The run ends only when all steps are done, none is running, and the loaded main window
        ' is visible, not minimized and the only window open.
        If mSteps.Count = 0 AndAlso mBusy.Count = 0 AndAlso mMainLoaded AndAlso mMain.Visible AndAlso mMain.WindowState = FormWindowState.Normal AndAlso OpenForms().Length = 1 Then
            For Each sName As String In New String() {"KWSelectorCmbo", "LogOn_Off_Cmd"}
                ' Records the selected cabinet's text and the logon button's caption before
                ' closing; closing the main window ends Application.Run.
                MainState(sName) = mMain.Controls.Find(sName, True)(0).Text
            Next
            mMain.Close()
        End If
    End Sub

    Private Shared Function FirstButton(ByVal f As Form) As Button
        ' Buttons are ordered by their left edge, so the leftmost is chosen whatever order they
        ' were added in.
        Return f.Controls.OfType(Of Button).OrderBy(Function(b) b.Left).First()
    End Function

    ''' <summary>
    ''' Mono's message box keeps its text in a private field.
    ''' </summary>
    Private Shared Function MessageText(ByVal f As Form) As String
        ' Returns the first non-public String field whose name contains text; when none matches,
        ' the box's title is used instead.
        For Each fi As Reflection.FieldInfo In f.GetType().GetFields(Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            If fi.FieldType Is GetType(String) AndAlso fi.Name.ToLower().Contains("text") Then Return CStr(fi.GetValue(f))
        Next
        Return f.Text
    End Function
End Class
