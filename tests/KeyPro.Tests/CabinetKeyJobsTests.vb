Imports KeyPro
Imports KS = MelvaRen.MelvaRen.KPKeyStatus

''' <summary>
''' A cabinet job as a user works it: the main window's KeyWatcher Functions window (frmKW_Functions,
''' joined to SCM_ControlMgr by frmMain) on cabinet KW1, pointed at a KeyWatcher stand-in, with a
''' fresh copy of the template database; the user's steps and message boxes as DialogAnswerer takes them.
''' </summary>
Public Class KeyJob
    Inherits DialogAnswerer

    ''' <summary>
    ''' Built from the spec lines passed to the constructor; the tests later read its Commands,
    ''' KeysOut and Transactions.
    ''' </summary>
    Public ReadOnly Cabinet As CabinetProcess
    Public ReadOnly DB As New KW_DB_Mgr
    ''' <summary>
    ''' Neither window is shown. The constructor wires them together the way frmMain does, and the
    ''' buttons are clicked in code.
    ''' </summary>
    Public ReadOnly Main As New frmMain
    Public ReadOnly Functions As New frmKW_Functions
    ''' <summary>
    ''' Set only by the KWFunctionComplete handler. Run and Collect clear it before starting a job
    ''' and wait until it turns true.
    ''' </summary>
    Private mDone As Boolean

    Public Sub New(ByVal oFix As DatabaseWindowFixture, ByVal oSeed As Action(Of KW_DB_Mgr), ByVal ParamArray sCabinet() As String)
        Cabinet = New CabinetProcess(sCabinet)
        ' KW1 is the cabinet name that DBini, Functions.Init and SCM_FunctionStart use below.
        Cabinet.PointAt(IO.Path.Combine(oFix.ConfigPath, "KW1.kpi"))
        ' Copies TemplateDB.mdb from the folder of frmMain's assembly over any KW1.mdb left by an
        ' earlier test, so every job starts from the template.
        IO.File.Copy(IO.Path.Combine(IO.Path.GetDirectoryName(GetType(frmMain).Assembly.Location), "TemplateDB.mdb"), IO.Path.Combine(oFix.ConfigPath, "KW1.mdb"), True)
        DB.init(oFix.ConfigPath)
        ' DBini must succeed before the seed writes to the database.
        Assert.True(DB.DBini("KW1"))
        ' Seeding happens after the database opens but before the manager and window are set up,
        ' so both see the seeded keys and groups. Nothing skips seeding.
        If oSeed IsNot Nothing Then oSeed(DB)
        ' As frmMain's KeyPro_Init and KWFunctions_Cmd_Click do.
        Main.oSCM_Control_Mgr = New SCM_ControlMgr
        Main.oSCM_Control_Mgr.Init(DB, False, KeyProParams.KW_Flavor.KW)
        ' Added once per job. A test may add a second handler of its own to count how many times
        ' jobs end.
        AddHandler Main.oSCM_Control_Mgr.KWFunctionComplete, Sub(f) mDone = True
        Main.frmKWFunctions = Functions
        Functions.Init("KW1", Nothing)
    End Sub

    ''' <summary>The user logs on at the cabinet logon window.</summary>
    Public Sub Logon(ByVal iUID As Integer, ByVal iPIN As Integer)
        ' Logon is called before Run, so these steps are registered for a frmLogin that opens
        ' later. The ID and PIN are typed as text, and OK is clicked.
        OnForm(Of frmLogin)(Sub(f)
                                Ctl(Of TextBox)(f, "UID_txt").Text = CStr(iUID)
                                Ctl(Of TextBox)(f, "UPIN_txt").Text = CStr(iPIN)
                                Ctl(Of Button)(f, "OK_Cmd").PerformClick()
                            End Sub)
    End Sub

    ''' <summary>Clicks a button of the KeyWatcher Functions window and works the queued steps until the job ends.</summary>
    Public Overloads Sub Run(ByVal sButton As String)
        ' Cleared so that a completion left over from an earlier job on the same KeyJob does not
        ' end this wait.
        mDone = False
        Run(Sub() Ctl(Of Button)(Functions, sButton).PerformClick(), Function() mDone)
        ' Once the job completes, the manager must no longer flag an active function; otherwise
        ' the next job in the same test could not start.
        Assert.False(Main.oSCM_Control_Mgr.mActiveFunctionFlag)
        ' The job's windows are gone and the KeyWatcher Functions window takes input again.
        Assert.Empty(Application.OpenForms.Cast(Of Form).Where(Function(f) f IsNot Functions))
        Assert.True(Functions.Enabled)
    End Sub

    ''' <summary>Collects the cabinet's transactions as frmMain does for the Transactions window's Collect Transactions, and works the steps until the job ends.</summary>
    Public Sub Collect()
        mDone = False
        ' Starts the download directly, with no button, and makes none of the after-job checks
        ' that Run makes.
        Run(Sub() Main.oSCM_Control_Mgr.SCM_FunctionStart("KW1", SCM_ControlMgr.KW_FunctionType.DOWNLOAD_TRANSACTIONS), Function() mDone)
    End Sub

    Public Shared Function Ctl(Of T)(ByVal oOwner As Object, ByVal sName As String) As T
        Return DbWindow.Ctl(Of T)(oOwner, sName)
    End Function

    ''' <summary>
    ''' The Finally closes the database and disposes the cabinet even if the base Dispose throws.
    ''' </summary>
    Public Overrides Sub Dispose()
        Try
            MyBase.Dispose()
        Finally
            DB.cnnClose()
            Cabinet.Dispose()
        End Try
    End Sub
End Class

''' <summary>
''' The cabinet's key jobs from the KeyWatcher Functions window against the stand-in: remove keys,
''' return keys, remove a group's keys, release a location; their error paths.
''' </summary>
Public Class CabinetKeyJobsTests
    Implements IClassFixture(Of DatabaseWindowFixture)

    ''' <summary>
    ''' One fixture serves every test of this class. Each KeyJob copies the template into the
    ''' fixture's ConfigPath, so the tests reuse one folder.
    ''' </summary>
    Private ReadOnly oFix As DatabaseWindowFixture

    Public Sub New(ByVal iFix As DatabaseWindowFixture)
        oFix = iFix
    End Sub

    ''' <summary>
    ''' Key numbers are the 1-based positions of the names: SeedKeys(db, "Van", "Truck") stores key
    ''' 1 Van and key 2 Truck, each with an empty second name, matching the cabinet's key lines.
    ''' </summary>
    Private Shared Sub SeedKeys(ByVal oDB As KW_DB_Mgr, ByVal ParamArray sNames() As String)
        For i As Integer = 1 To sNames.Length
            oDB.StoreKey(New DB_Key_Record With {.mKeyNo = i, .mKeyName = sNames(i - 1), .mKeyName2 = ""}, True)
        Next
    End Sub

    ''' <summary>The key of this number in the key list of the window, picked as a user clicks it.</summary>
    Private Shared Sub PickKey(ByVal f As frmRemoveReturnKeyMain, ByVal iKeyNo As Integer)
        Dim oList As ComboBox = KeyJob.Ctl(Of ComboBox)(f, "Key_List")
        ' Single throws if the list holds no key with this number or more than one, so a key
        ' missing from the window fails the test here.
        oList.SelectedItem = oList.Items.Cast(Of KeyList_KW).Single(Function(k) k.mKeyNo = iKeyNo)
        ' In WinForms, setting SelectedItem in code does not raise SelectionChangeCommitted, so
        ' the handler is raised by hand as a user's click would raise it.
        DbWindow.Raise(oList, "OnSelectionChangeCommitted", EventArgs.Empty)
    End Sub

    ''' <summary>Key number, status and out-by user of each slot in use on the window's first slot display.</summary>
    Private Shared Function Slots(ByVal f As frmRemoveReturnKeyMain) As String()
        Dim m As MelvaRen.MelvaRen = KeyJob.Ctl(Of MelvaRen.MelvaRen)(f, "MelvaRen1")
        ' Reads only the first 10 positions of the slot display. A position whose key number is 0
        ' or less is unused and is dropped.
        Return Enumerable.Range(0, 10).Where(Function(i) m.KeySlotNo(i) > 0).Select(Function(i) Slot(m.KeySlotNo(i), m.KeySlotStatus(i), m.KeyOutByArray(i))).ToArray
    End Function

    Private Shared Function Slot(ByVal iKeyNo As Integer, ByVal eStatus As MelvaRen.MelvaRen.KPKeyStatus, ByVal iOutBy As Integer) As String
        ' For example, Slot(3, KeySlotKeyOut, 8) gives "3 ", then the status as an integer, then "
        ' 8", the form that Slots returns for comparison.
        Return iKeyNo & " " & CInt(eStatus) & " " & iOutBy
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
            ' The last command the cabinet received is a front-door logoff, logged with 0 in its
            ' brackets.
            Assert.StartsWith("FD LOGOFF(0) -> ", j.Cabinet.Commands().Last)
            ' Keys 1 and 2 chosen (in), key 3 shown out by user 8.
            Assert.Equal({Slot(1, KS.KeySlotKeyIn, 0), Slot(2, KS.KeySlotKeyIn, 0), Slot(3, KS.KeySlotKeyOut, 8)}, sChosen)
            ' After the job, keys 1 and 2 show as out by user 7, while key 3 keeps its earlier
            ' out-by user 8.
            Assert.Equal({Slot(1, KS.KeySlotKeyOut, 7), Slot(2, KS.KeySlotKeyOut, 7), Slot(3, KS.KeySlotKeyOut, 8)}, Slots(f))
            Assert.Equal(New Dictionary(Of Integer, Integer) From {{1, 7}, {2, 7}, {3, 8}}, j.Cabinet.KeysOut())
            ' No message box was answered during the job.
            Assert.Empty(j.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub RemoveKeys_KeyNumberTypedAndEnter_ThatKeyReleased()
        Using j As New KeyJob(oFix, Sub(db) SeedKeys(db, "Van", "Truck"),
                              "serial 2345", "user 7 1234 1 Ann Smith", "key 1 Van 1 1", "key 2 Truck 1 2")
            j.Logon(7, 1234)
            j.OnForm(Of frmRemoveReturnKeyMain)(Sub(w)
                                                    Dim oList As ComboBox = KeyJob.Ctl(Of ComboBox)(w, "Key_List")
                                                    ' Typing "2" with the caret after it and then
                                                    ' pressing Enter (character 13) picks key 2 the way
                                                    ' a user keys the number instead of clicking it.
                                                    oList.Text = "2"
                                                    oList.SelectionStart = 1
                                                    DbWindow.Raise(oList, "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
                                                    KeyJob.Ctl(Of Button)(w, "OK_Cmd").PerformClick()
                                                End Sub)
            j.Run("RemoveKeyCmd")
            Assert.Equal(New Dictionary(Of Integer, Integer) From {{2, 7}}, j.Cabinet.KeysOut())
        End Using
    End Sub

    <Fact>
    Public Sub RemoveAndReturnKeys_DualAndTripleKeys_SecondAndThirdUserLogOn_AllThreeCollected()
        Dim f As frmRemoveReturnKeyMain = Nothing
        Using j As New KeyJob(oFix, Sub(db) SeedKeys(db, "Safe", "Vault"),
                              "serial 1234", "user 7 1234 1 Ann Smith", "user 8 4321 1 Bob Jones", "user 9 5555 1 Cy Brown", "option 3 2",
                              "key 1 Safe 1 1 dual", "key 2 Vault 1 2 trip")
            j.Logon(7, 1234)
            j.OnForm(Of frmRemoveReturnKeyMain)(Sub(w)
                                                    f = w
                                                    PickKey(w, 1)
                                                    PickKey(w, 2)
                                                    KeyJob.Ctl(Of Button)(w, "OK_Cmd").PerformClick()
                                                End Sub)
            ' These two logons are registered after the key window's steps; the test expects them
            ' to answer the extra logons that the dual and triple keys need.
            j.Logon(8, 4321)
            j.Logon(9, 5555)
            j.Run("RemoveKeyCmd")
            Assert.Equal({Slot(1, KS.KeySlotKeyOut, 7), Slot(2, KS.KeySlotKeyOut, 7)}, Slots(f))
            Assert.Equal(New Dictionary(Of Integer, Integer) From {{1, 7}, {2, 7}}, j.Cabinet.KeysOut())
            ' Logged as dual (32, 33) and triple (34, 35, 36) removals by users 7, 8 and 9.
            Assert.Equal({"32 7 1", "33 8 1", "34 7 2", "35 8 2", "36 9 2"}, j.Cabinet.Transactions().Where(Function(t) t(0) >= 32).Select(Function(t) t(0) & " " & t(1) & " " & t(2)).ToArray)
            ' User 7 puts the triple key back with users 8 and 9; the collected return names all three.
            j.Logon(7, 1234)
            j.OnForm(Of frmRemoveReturnKeyMain)(Sub(w)
                                                    PickKey(w, 2)
                                                    KeyJob.Ctl(Of Button)(w, "OK_Cmd").PerformClick()
                                                End Sub)
            j.Logon(8, 4321)
            j.Logon(9, 5555)
            j.Run("ReturnKeyCmd")
            ' The return is logged in the database only after Collect downloads the cabinet's
            ' transactions.
            j.Collect()
            ' Key 2's rows, in cabinet transaction order: the removal (34) and then the return
            ' (39), each naming users 7, 8 and 9.
            Assert.Equal({"34|7|8|9", "39|7|8|9"}, j.DB.GetReportData("SELECT EventCode, User1ID, User2ID, User3ID FROM Transactions WHERE KeyNo=2 ORDER BY KWTransactionNo", True).Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)).ToArray)
        End Using
    End Sub

    ''' <summary>Picks the row of the list in the auto/manual return window (key count or box) and clicks OK.</summary>
    Private Shared Sub AutoManOK(ByVal f As frm_AutoManKeyReturn, ByVal sCombo As String, ByVal iIndex As Integer)
        ' Selects the row by its index in the combo's list rather than by its text.
        KeyJob.Ctl(Of ComboBox)(f, sCombo).SelectedIndex = iIndex
        KeyJob.Ctl(Of Button)(f, "OK_Cmd").PerformClick()
    End Sub

    Private Shared Function Returned(ByVal f As frm_AutoManKeyReturn) As String()
        Return KeyJob.Ctl(Of ListView)(f, "KeyReturnListView").Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray
    End Function

    <Fact>
    Public Sub ReturnKeys_AutoMode_TheCountOfKeysGoesBack()
        Dim f As frm_AutoManKeyReturn = Nothing
        Using j As New KeyJob(oFix, Sub(db) SeedKeys(db, "Van", "Truck", "Car"),
                              "serial 2345", "user 7 1234 1 Ann Smith", "option 3 1",
                              "key 1 Van 1 1 out 7", "key 2 Truck 1 2 out 7", "key 3 Car 2 1 out 7")
            j.Logon(7, 1234)
            j.OnForm(Of frm_AutoManKeyReturn)(Sub(w)
                                                  f = w
                                                  ' Row 1 of the key count list sends back two keys,
                                                  ' both listed from box 1. Key 3, in box 2, stays
                                                  ' out.
                                                  AutoManOK(w, "KeyCt_Cbo", 1)
                                              End Sub)
            j.Run("ReturnKeyCmd")
            ' Each key put back is listed with its box.
            Assert.Equal({Text("2569") & ">1 " & Text("0584") & "1", Text("2569") & ">2 " & Text("0584") & "1"}, Returned(f))
            Assert.Equal(New Dictionary(Of Integer, Integer) From {{3, 7}}, j.Cabinet.KeysOut())
            Assert.Empty(j.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub ReturnKeys_ManualMode_TheKeysOfTheBoxGoBack()
        Dim f As frm_AutoManKeyReturn = Nothing
        Using j As New KeyJob(oFix, Sub(db) SeedKeys(db, "Van", "Truck", "Car"),
                              "serial 2345", "user 7 1234 1 Ann Smith", "option 3 0",
                              "key 1 Van 1 1 out 7", "key 2 Truck 2 1 out 7", "key 3 Car 2 2 out 7")
            j.Logon(7, 1234)
            j.OnForm(Of frm_AutoManKeyReturn)(Sub(w)
                                                  f = w
                                                  ' Keys out sit in boxes 1 and 2, so the box list has
                                                  ' two rows. Index 1, the second box, sends back its
                                                  ' keys 2 and 3, leaving key 1 out.
                                                  Assert.Equal(2, KeyJob.Ctl(Of ComboBox)(w, "VBox_cbo").Items.Count)
                                                  AutoManOK(w, "VBox_cbo", 1)
                                              End Sub)
            j.Run("ReturnKeyCmd")
            Assert.Equal(2, Returned(f).Length)
            Assert.Equal(New Dictionary(Of Integer, Integer) From {{1, 7}}, j.Cabinet.KeysOut())
        End Using
    End Sub

    <Fact>
    Public Sub ReturnKeys_NonRandomMode_TheChosenKeysGoBack()
        Dim f As frmRemoveReturnKeyMain = Nothing
        Dim sChosen() As String = Nothing
        Using j As New KeyJob(oFix, Sub(db) SeedKeys(db, "Van", "Truck", "Car"),
                              "serial 2345", "user 7 1234 1 Ann Smith", "option 3 2",
                              "key 1 Van 1 1 out 7", "key 2 Truck 1 2 out 7", "key 3 Car 1 3")
            j.Logon(7, 1234)
            j.OnForm(Of frmRemoveReturnKeyMain)(Sub(w)
                                                    f = w
                                                    PickKey(w, 1)
                                                    PickKey(w, 3)
                                                    sChosen = Slots(w)
                                                    KeyJob.Ctl(Of Button)(w, "OK_Cmd").PerformClick()
                                                End Sub)
            j.Run("ReturnKeyCmd")
            ' Key 1 may go back, key 3 is in.
            Assert.Equal({Slot(1, KS.KeySlotOut_OKReturn, 0), Slot(3, KS.KeySlotKeyIn, 0)}, sChosen)
            ' Key 1 now shows as in. Key 2 was never picked, so it stays out by user 7.
            Assert.Equal(Slot(1, KS.KeySlotKeyIn, 0), Slots(f)(0))
            Assert.Equal(New Dictionary(Of Integer, Integer) From {{2, 7}}, j.Cabinet.KeysOut())
        End Using
    End Sub

    <Fact>
    Public Sub ReturnKeysWithNotes_ViolationShown_NoteWithReasonAndUserStoredAndSent()
        Dim sChosen() As String = Nothing
        Dim sReasons() As String = Nothing, sUsers() As String = Nothing
        Using j As New KeyJob(oFix, Sub(db)
                                        SeedKeys(db, "Van", "Truck")
                                        ' Seeds one return reason and one authorized person. The
                                        ' note window lists each of them at index 1, as the
                                        ' asserts below show.
                                        db.AddStaticPack(New DB_StaticVar With {.mStaticVarID = DB_StaticVar.StaticVarTypes.KeyReturnReasons, .mS1 = "Late shift", .mN5 = 1})
                                        db.UpdateKeyAuthorization(New Object() {1, "Dan", "Boss", "555", 2})
                                    End Sub,
                              "serial 2345", "user 7 1234 1 Ann Smith",
                              "key 1 Van 1 1 out 7", "key 2 Truck 1 2 out 7 due -30")
            j.Logon(7, 1234)
            j.OnForm(Of frmRemoveReturnKeyMain)(Sub(w)
                                                    PickKey(w, 2)
                                                    sChosen = Slots(w)
                                                    ' The note button sits on the window's slot display
                                                    ' control, not on the window itself.
                                                    KeyJob.Ctl(Of Button)(KeyJob.Ctl(Of MelvaRen.MelvaRen)(w, "MelvaRen1"), "Note_Cmd1").PerformClick()
                                                End Sub)
            j.OnForm(Of frmApt_Note)(Sub(n)
                                         sReasons = KeyJob.Ctl(Of ComboBox)(n, "KeyRemovalReason_Cbo").Items.Cast(Of Object).Select(Function(i) CStr(i)).ToArray
                                         sUsers = KeyJob.Ctl(Of ComboBox)(n, "AptUser_lb").Items.Cast(Of Object).Select(Function(i) CStr(i)).ToArray
                                         KeyJob.Ctl(Of ComboBox)(n, "KeyRemovalReason_Cbo").SelectedIndex = 1
                                         KeyJob.Ctl(Of ComboBox)(n, "AptUser_lb").SelectedIndex = 1
                                         KeyJob.Ctl(Of RichTextBox)(n, "Comment_rt").Text = "Traffic"
                                         KeyJob.Ctl(Of Button)(n, "OK_Cmd").PerformClick()
                                     End Sub)
            ' Clicks OK on the key window after the note steps. The window is found through
            ' Application.OpenForms because this test does not capture it.
            j.Then_(Function() Sub() KeyJob.Ctl(Of Button)(Application.OpenForms.OfType(Of frmRemoveReturnKeyMain).Single, "OK_Cmd").PerformClick())
            ' Notes are switched on before the job starts, so the return opens the note window.
            KeyJob.Ctl(Of CheckBox)(j.Functions, "Notes_CB").Checked = True
            j.Run("ReturnKeyCmd")
            ' Key 2 comes back past due: the return violation is shown.
            Assert.Equal({Slot(2, KS.KeySlotOut_OKReturn_RVWarning, 0)}, sChosen)
            Assert.Equal("Late shift", sReasons(1))
            Assert.Equal("Dan Boss 555", sUsers(1))
            ' The note is read from KW_Static: reason, person and comment in S1 to S3, and its ID
            ' in N5.
            Dim oNote As DataRow = j.DB.GetReportData("SELECT * FROM KW_Static WHERE StaticVarID=1", True).Rows(0)
            Assert.Equal({"Late shift", "Dan Boss 555", "Traffic"}, {oNote("S1"), oNote("S2"), oNote("S3")})
            ' The note's ID goes to the cabinet with the key and into its log.
            Assert.Equal({17, 7, 2, CInt(oNote("N5"))}, j.Cabinet.Transactions().Last)
            Assert.Equal(New Dictionary(Of Integer, Integer) From {{1, 7}}, j.Cabinet.KeysOut())
        End Using
    End Sub

    <Fact>
    Public Sub RemoveGroup_TheGroupsKeysReleasedAndListed_OneLogoff()
        Dim f As frmRemoveGrp = Nothing
        Using j As New KeyJob(oFix, Sub(db)
                                        SeedKeys(db, "Van", "Truck", "Car")
                                        Dim oGrp As New DB_Group_Record With {.mGrpNo = 3, .mGrpName = "Night"}
                                        oGrp.mGrpKeyList(0) = 1
                                        oGrp.mGrpKeyList(1) = 2
                                        ' In the database, group 3 holds keys 1 and 2, while the
                                        ' cabinet's group line lists keys 1, 2 and 3, with key 3
                                        ' marked dual.
                                        db.StoreGroup(oGrp, True)
                                    End Sub,
                              "serial 2345", "user 7 1234 1 Ann Smith",
                              "key 1 Van 1 1", "key 2 Truck 1 2", "key 3 Car 1 3 dual", "group 3 Night 1 2 3")
            j.Logon(7, 1234)
            j.OnForm(Of frmRemoveGrp)(Sub(w)
                                          f = w
                                          ' Night is the only group seeded, so it is row 0.
                                          KeyJob.Ctl(Of ComboBox)(w, "GrpListCombo").SelectedIndex = 0
                                          KeyJob.Ctl(Of Button)(w, "OK_Cmd").PerformClick()
                                      End Sub)
            j.Run("RemoveGrpCmd")
            ' The group's keys are released within one front-door session: only one logoff reaches
            ' the cabinet.
            Assert.Equal(1, j.Cabinet.Commands().Count(Function(c) c.StartsWith("FD LOGOFF")))
            ' Two keys are listed as removed; the dual key is not among them.
            Assert.Equal(2, KeyJob.Ctl(Of ListBox)(f, "KeyRemovalList").Items.Count)
            Assert.Equal(New Dictionary(Of Integer, Integer) From {{1, 7}, {2, 7}}, j.Cabinet.KeysOut())
            ' The dual key 3 needs a second user: the message names it.
            Assert.Equal({Text("2666") & " <3> " & Text("2667")}, j.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub ReleaseLocation_TheKeyInTheBoxAndSlotIsReleased()
        Using j As New KeyJob(oFix, Nothing,
                              "serial 2345", "user 7 1234 1 Ann Smith", "key 1 Van 1 1", "key 2 Truck 2 5")
            j.Logon(7, 1234)
            j.OnForm(Of frmRelLocation)(Sub(w)
                                            ' Index 1 of the box list and slot 5 pick the location
                                            ' that the assert below finds released: key 2, now out
                                            ' by user 7.
                                            KeyJob.Ctl(Of ComboBox)(w, "MaxVboxCmbo").SelectedIndex = 1
                                            KeyJob.Ctl(Of TextBox)(w, "Slot_txt").Text = "5"
                                            KeyJob.Ctl(Of Button)(w, "OK_Cmd").PerformClick()
                                        End Sub)
            j.Run("Rel_Loc_Cmd")
            Assert.Equal(New Dictionary(Of Integer, Integer) From {{2, 7}}, j.Cabinet.KeysOut())
            Assert.Empty(j.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub ReleaseLocation_CancelledWhileTheCabinetAnswers_TheJobEndsOnce()
        Using j As New KeyJob(oFix, Nothing, "serial 2345", "user 7 1234 1 Ann Smith", "key 2 Truck 2 5")
            Dim iEnded As Integer
            ' Run's own handler only sets a flag, so a second completion would go unseen; this
            ' counter shows how many times the job ended.
            AddHandler j.Main.oSCM_Control_Mgr.KWFunctionComplete, Sub(f) iEnded += 1
            j.Logon(7, 1234)
            j.OnForm(Of frmRelLocation)(Sub(w)
                                            KeyJob.Ctl(Of ComboBox)(w, "MaxVboxCmbo").SelectedIndex = 1
                                            KeyJob.Ctl(Of TextBox)(w, "Slot_txt").Text = "5"
                                            ' Cancel is clicked while the release waits for the cabinet's reply.
                                            w.BeginInvoke(New MethodInvoker(Sub() KeyJob.Ctl(Of Button)(w, "Cancel_Cmd").PerformClick()))
                                            KeyJob.Ctl(Of Button)(w, "OK_Cmd").PerformClick()
                                        End Sub)
            j.Run("Rel_Loc_Cmd")
            Assert.Equal(1, iEnded)
        End Using
    End Sub

    <Fact>
    Public Sub WrongLogon_EachJobEndsWithInvalidLogon()
        Using j As New KeyJob(oFix, Sub(db) SeedKeys(db, "Van"), "serial 2345", "user 7 1234 1 Ann Smith", "key 1 Van 1 1")
            ' One KeyJob runs four jobs in turn. Each starts with a logon that uses the wrong PIN
            ' 9999.
            For Each sButton As String In {"RemoveKeyCmd", "ReturnKeyCmd", "RemoveGrpCmd", "Rel_Loc_Cmd"}
                j.Logon(7, 9999)
                j.Run(sButton)
            Next
            ' Each of the four jobs ends with one message, the same text each time, and no key
            ' leaves the cabinet.
            Assert.Equal(Enumerable.Repeat(Text("0957"), 4), j.Messages)
            Assert.Empty(j.Cabinet.KeysOut())
        End Using
    End Sub

    <Fact>
    Public Sub CabinetBusy_EachJobEndsWithSystemBusy()
        ' The cabinet is started with a keypad line in its spec; all four jobs then end with the
        ' same single message.
        Using j As New KeyJob(oFix, Sub(db) SeedKeys(db, "Van"), "serial 2345", "user 7 1234 1 Ann Smith", "key 1 Van 1 1", "keypad 5")
            For Each sButton As String In {"RemoveKeyCmd", "ReturnKeyCmd", "RemoveGrpCmd", "Rel_Loc_Cmd"}
                j.Logon(7, 1234)
                j.Run(sButton)
            Next
            Assert.Equal(Enumerable.Repeat(Text("0955"), 4), j.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub CabinetStopsAnswering_RemoveKeysOrGroupWhileReleasing_PollingEndsNotResponding()
        Using j As New KeyJob(oFix, Sub(db) SeedKeys(db, "Van"), "serial 2345", "user 7 1234 1 Ann Smith", "key 1 Van 1 1")
            j.Logon(7, 1234)
            j.OnForm(Of frmRemoveReturnKeyMain)(Sub(w)
                                                    PickKey(w, 1)
                                                    KeyJob.Ctl(Of Button)(w, "OK_Cmd").PerformClick()
                                                    ' The cabinet halts after OK is clicked, so it stops
                                                    ' answering while the picked key is being released.
                                                    j.Cabinet.Halt()
                                                End Sub)
            j.Run("RemoveKeyCmd")
            Assert.Equal({Text("0956")}, j.Messages)
        End Using
        Using j As New KeyJob(oFix, Sub(db)
                                        SeedKeys(db, "Van")
                                        Dim oGrp As New DB_Group_Record With {.mGrpNo = 3, .mGrpName = "Night"}
                                        oGrp.mGrpKeyList(0) = 1
                                        db.StoreGroup(oGrp, True)
                                    End Sub,
                              "serial 2345", "user 7 1234 1 Ann Smith", "key 1 Van 1 1", "group 3 Night 1")
            j.Logon(7, 1234)
            j.OnForm(Of frmRemoveGrp)(Sub(w)
                                          KeyJob.Ctl(Of ComboBox)(w, "GrpListCombo").SelectedIndex = 0
                                          KeyJob.Ctl(Of Button)(w, "OK_Cmd").PerformClick()
                                          j.Cabinet.Halt()
                                      End Sub)
            j.Run("RemoveGrpCmd")
            Assert.Equal({Text("0956")}, j.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub CabinetStopsAnswering_ReturnKeysWithNotes_TimeoutReachesTheBot()
        Using j As New KeyJob(oFix, Sub(db) SeedKeys(db, "Van"), "serial 2345", "user 7 1234 1 Ann Smith", "key 1 Van 1 1 out 7")
            j.Logon(7, 1234)
            j.OnForm(Of frmRemoveReturnKeyMain)(Sub(w)
                                                    PickKey(w, 1)
                                                    ' Unlike the two cases above, the cabinet halts
                                                    ' before OK. With notes on, the job ends with a
                                                    ' single message that differs from theirs.
                                                    j.Cabinet.Halt()
                                                    KeyJob.Ctl(Of Button)(w, "OK_Cmd").PerformClick()
                                                End Sub)
            KeyJob.Ctl(Of CheckBox)(j.Functions, "Notes_CB").Checked = True
            j.Run("ReturnKeyCmd")
            Assert.Equal({Text("0954")}, j.Messages)
        End Using
    End Sub

End Class
