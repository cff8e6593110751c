Imports System.Text.RegularExpressions
Imports KeyPro

''' <summary>
''' Skips a test when no printer is set up (CUPS not running).
''' </summary>
Public Class PrinterFactAttribute
    Inherits FactAttribute
    Public Sub New()
        ' The Skip text is set in the constructor, so xUnit reports the test as skipped rather
        ' than failed when no printer is installed.
        If Drawing.Printing.PrinterSettings.InstalledPrinters.Count = 0 Then Skip = "no printer (CUPS with cups-pdf not running)"
    End Sub
End Class

''' <summary>
''' Reports, the report viewer, the transaction monitor and e-mail alarms, each through its window
''' as frmMain opens it, on a cabinet database (a copy of TemplateDB.mdb) with known rows.
''' </summary>
Public Class ReportTests
    Implements IDisposable

    ''' <summary>
    ''' Day of the first four stored transactions. The last two fall on the next day, and
    ''' OpenReports sets the date range to cover exactly these two days.
    ''' </summary>
    Private Shared ReadOnly mDay As Date = #3/4/2025#
    ''' <summary>
    ''' Temporary cabinet folder for the current test. NewCabinet sets it and Dispose deletes it.
    ''' </summary>
    Private mFolder As String
    ''' <summary>
    ''' Answers modal windows and collects message-box texts. Tests assert that its Messages list is
    ''' empty to show that a run raised no message.
    ''' </summary>
    Private ReadOnly oDialogs As New DialogAnswerer

    ''' <summary>
    ''' xUnit calls this after each test. The working directory is restored because some tests
    ''' change it, and every open form is disposed. A failed folder delete is ignored, so cleanup
    ''' never fails a test.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.CurrentDirectory = Application.StartupPath
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
            f.Dispose()
        Next
        Try
            IO.Directory.Delete(mFolder, True)
        Catch
        End Try
        oDialogs.Dispose()
    End Sub

#Region "A cabinet with known rows"
    ''' <summary>
    ''' Key-Pro.ini beside the program points at a new folder holding KW1.kpi and KW1.mdb.
    ''' </summary>
    Private Function NewCabinet() As KW_DB_Mgr
        ' A random eight-character suffix gives each test its own folder under the temp path.
        mFolder = IO.Path.Combine(IO.Path.GetTempPath(), "kprpt" & Guid.NewGuid.ToString("N").Substring(0, 8))
        IO.Directory.CreateDirectory(IO.Path.Combine(mFolder, "Archive"))
        Dim sIni As String = IO.Path.Combine(Application.StartupPath, "Key-Pro.ini")
        ' The ini beside the program is deleted first, so no key written by an earlier test
        ' carries over; IniMgr then writes only the keys below.
        IO.File.Delete(sIni)
        Dim oIni As New IniMgr(sIni)
        oIni.SetKeyValue("Key-Pro", "MainConfigPath", mFolder)
        oIni.SetKeyValue("Key-Pro", "DBArchivePath", IO.Path.Combine(mFolder, "Archive"))
        oIni.SetKeyValue("Key-Pro", "PCID", "77")
        oIni.SetKeyValue("Features", "Reservations", "TRUE")
        ' The cabinet's .kpi gives its name and serial. Reports show them together as KW1(4321).
        oIni = New IniMgr(IO.Path.Combine(mFolder, "KW1.kpi"))
        oIni.SetKeyValue("KW_Info", "KW_Name", "KW1")
        oIni.SetKeyValue("KW_Info", "KW_SN", "4321")
        IO.File.Copy(IO.Path.Combine(Application.StartupPath, "TemplateDB.mdb"), IO.Path.Combine(mFolder, "KW1.mdb"))
        Dim oDB As New KW_DB_Mgr
        ' init takes the folder holding the .kpi and .mdb files, and DBini must succeed for
        ' cabinet KW1 before any record is stored.
        oDB.init(mFolder)
        Assert.True(oDB.DBini("KW1"))
        Return oDB
    End Function

    ''' <summary>Runs Jet SQL on the cabinet database through the program's OleDb (the Jet stand-in).</summary>
    Private Sub Sql(ByVal sSQL As String, ParamArray aValues() As Object)
        ' The OleDb connection and command types are taken by name from the program's own assembly
        ' and used late-bound, so the test writes with the same provider the program reads with.
        Dim oAsm As Reflection.Assembly = GetType(KW_DB_Mgr).Assembly
        Dim cnn As Object = Activator.CreateInstance(oAsm.GetType("System.Data.OleDb.OleDbConnection"))
        cnn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & IO.Path.Combine(mFolder, "KW1.mdb")
        cnn.Open()
        Dim cmd As Object = Activator.CreateInstance(oAsm.GetType("System.Data.OleDb.OleDbCommand"), sSQL, cnn)
        For Each v As Object In aValues
            ' Parameters are positional: each "?" in the SQL takes the next value in aValues.
            cmd.Parameters.AddWithValue("?", v)
        Next
        cmd.ExecuteNonQuery()
        ' The connection is opened and closed within each call, so no connection outlives the
        ' statement.
        cnn.Close()
    End Sub

    ''' <summary>
    ''' Users get PIN 1000 plus their ID and access level 1. Only the end date varies, and the
    ''' deactivation-date report filters on it.
    ''' </summary>
    Private Shared Sub AddUser(ByVal oDB As KW_DB_Mgr, ByVal iID As Integer, ByVal sFN As String, ByVal sLN As String, ByVal dEnd As Date)
        Dim oUser As New DB_User_Record
        oUser.mUserID = iID : oUser.mUserFName = sFN : oUser.mUserLName = sLN
        oUser.mUserPIN = 1000 + iID : oUser.mUserAccessLevel = 1
        oUser.mUserStartDate = #1/1/2020# : oUser.mUserEndDate = dEnd
        oDB.StoreUser(oUser, True)
    End Sub

    Private Shared Sub AddKey(ByVal oDB As KW_DB_Mgr, ByVal iNo As Integer, ByVal sName As String, ByVal sStock As String)
        Dim oKey As New DB_Key_Record
        oKey.mKeyNo = iNo : oKey.mKeyName = sName : oKey.mKeyName2 = sStock
        oDB.StoreKey(oKey, True)
    End Sub

    ''' <summary>
    ''' First and last name by user ID. Trans reads it, so only IDs 1 to 3 work there; any other ID
    ''' throws KeyNotFoundException.
    ''' </summary>
    Private Shared ReadOnly mNames As New Dictionary(Of Integer, String()) From {{1, {"Ann", "Lee"}}, {2, {"Bob", "Ray"}}, {3, {"Cid", "Fox"}}}

    ''' <summary>
    ''' The date is written as M/d/yyyy and the time in invariant 12-hour form. For example,
    ''' mDay.AddHours(18) gives the time "6:00:00 PM".
    ''' </summary>
    Private Shared Function Trans(ByVal iNo As Integer, ByVal iEvent As Integer, ByVal dWhen As Date, ByVal iUser As Integer, ByVal iKey As Integer, ByVal sKey As String) As DB_Transaction
        Dim T As New DB_Transaction
        T.mKWTransactionID = iNo : T.mEventCode = iEvent
        T.mDate = dWhen.ToString("M/d/yyyy") : T.mTime = dWhen.ToString("h:mm:ss tt", Globalization.CultureInfo.InvariantCulture)
        T.mUser_1_ID = iUser : T.mUser_1_FN = mNames(iUser)(0) : T.mUser_1_LN = mNames(iUser)(1)
        ' The second and third user names start empty. Callers fill them when a transaction
        ' involves those users.
        T.mUser_2_FN = "" : T.mUser_2_LN = "" : T.mUser_3_FN = "" : T.mUser_3_LN = ""
        T.mKeyNo = iKey : T.mKeyName = sKey : T.mKeyName2 = ""
        Return T
    End Function

    ''' <summary>
    ''' Three users (Bob leaves on 6/30/2030), keys 5, 7, 9, group 1 of keys 5 and 7, a time zone,
    ''' restrictions (Bob on key 9 in zone 1, Cid on group 1), a key reason, a key ring, a
    ''' reservation and six transactions over 3/4 and 3/5/2025, two with notes.
    ''' </summary>
    Private Function FillCabinet() As KW_DB_Mgr
        Dim oDB As KW_DB_Mgr = NewCabinet()
        ' Users 1 and 3 get an end date long past, so the "after" filter in
        ' DatabaseReports_EachKind keeps only user 2.
        AddUser(oDB, 1, "Ann", "Lee", #1/1/1900#)
        AddUser(oDB, 2, "Bob", "Ray", #6/30/2030#)
        AddUser(oDB, 3, "Cid", "Fox", #1/1/1900#)
        AddKey(oDB, 5, "Front door", "S-30")
        AddKey(oDB, 7, "Van", "S-10")
        AddKey(oDB, 9, "Safe", "S-20")
        ' Group 1 holds key 5 at position 0 and key 7 at position 1. The group reports list these
        ' keys.
        Sql("INSERT INTO Groups (GrpNo, GrpName, GrpCRC, GrpChkSum, ModType) VALUES (1, 'Doors', 0, 0, 0)")
        Sql("INSERT INTO GroupKeyLists (KeyNo, GrpNo, GrpKeyPosition, ModType) VALUES (5, 1, 0, 0)")
        Sql("INSERT INTO GroupKeyLists (KeyNo, GrpNo, GrpKeyPosition, ModType) VALUES (7, 1, 1, 0)")
        Sql("INSERT INTO TimeZones (TZNo, TZName, StartHr, EndHr, StartMin, EndMin, TypeTimeDuration, TZCRC, TZChkSum, ModType) VALUES (1, 'Day shift', 8, 17, 0, 0, 0, 0, 0, 0)")
        ' The first restriction has KeyFlag -1 (Jet's True), so KeyGrpNo 9 is key 9, for user 2 in
        ' time zone 1. The second has KeyFlag 0, so KeyGrpNo 1 is group 1, for user 3.
        Sql("INSERT INTO Restrictions (KeyGrpNo, RestUID, b1, b2, KeyFlag, EnabledFlag, TZNo, DOW, RestPosition, ModType) VALUES (9, 2, 0, 0, -1, -1, 1, 127, 0, 0)")
        Sql("INSERT INTO Restrictions (KeyGrpNo, RestUID, b1, b2, KeyFlag, EnabledFlag, TZNo, DOW, RestPosition, ModType) VALUES (1, 3, 0, 0, 0, -1, 0, 127, 1, 0)")
        ' StaticVarID 2 holds the key reason text "Repair" that the key-reason report prints.
        Sql("INSERT INTO KW_Static (StaticVarID, S1, S2, S3, S4, N1, N2, N3, N4, N5, B1, B2) VALUES (2, 'Repair', '', '', '', 0, 0, 0, 0, 1, 0, 0)")
        Sql("INSERT INTO KeyRingKeys (KeyNo, KRKeyName, KeyRingName) VALUES (5, 'Lobby', 'Ring A')")
        Sql("INSERT INTO KeyRingKeys (KeyNo, KRKeyName, KeyRingName) VALUES (7, 'Garage', 'Ring B')")
        ' The two date parameters are two days after today, so the reservation stays in the future
        ' whenever the test runs. The reservation report lists it with key Safe.
        Sql("INSERT INTO Reservations VALUES (1, 9, 1, ?, 9, 30, ?, 17, 0, 0, '')", Today.AddDays(2), Today.AddDays(2))
        ' The array has seven elements and the seventh stays Nothing, as in every
        ' StoreTransactions call in this file.
        Dim aT(6) As DB_Transaction
        aT(0) = Trans(1, 18, mDay.AddHours(9), 1, 5, "Front door")
        aT(1) = Trans(2, 17, mDay.AddHours(10), 2, 5, "Front door")
        ' Transaction 3 has key 0, so it names no key. It is the single row the alarm report (tab
        ' 3) lists.
        aT(2) = Trans(3, 58, mDay.AddHours(11), 3, 0, "")
        aT(3) = Trans(4, 32, mDay.AddHours(12), 1, 7, "Van")
        ' Transaction 4 also carries user 2 as second user, so the user report for user 2 counts
        ' it.
        aT(3).mUser_2_ID = 2 : aT(3).mUser_2_FN = "Bob" : aT(3).mUser_2_LN = "Ray"
        aT(3).mNoteEnabled = True : aT(3).mNote1 = "Tyres" : aT(3).mWorkOrderNum = "WO-12"
        aT(4) = Trans(5, 17, mDay.AddDays(1).AddHours(8), 1, 7, "Van")
        aT(4).mUser_3_ID = 3 : aT(4).mUser_3_FN = "Cid" : aT(4).mUser_3_LN = "Fox"
        aT(4).mNoteEnabled = True : aT(4).mNote1 = "Fuel" : aT(4).mWorkOrderNum = "WO-7" : aT(4).mComment = "Full tank"
        aT(5) = Trans(6, 1, mDay.AddDays(1).AddHours(18), 2, 0, "")
        ' The rows are stored, then cnnClose is called before any report runs on the database.
        oDB.StoreTransactions(aT)
        oDB.cnnClose()
        Return oDB
    End Function
#End Region

#Region "The report window"
    ''' <summary>
    ''' Searches the form's whole control tree by name and casts the first match. It throws if no
    ''' control has that name.
    ''' </summary>
    Private Shared Function Ctl(Of T As Control)(ByVal oForm As Form, ByVal sName As String) As T
        Return CType(oForm.Controls.Find(sName, True)(0), T)
    End Function

    ''' <summary>The report window as frmMain opens it, dates set to the two days of transactions.</summary>
    Private Function OpenReports() As frmReportMain
        ' Init receives the cabinet name and an operator name. The two date pickers then cover
        ' mDay and the day after.
        Dim frm As New frmReportMain
        frm.Init("KW1", "tester")
        Ctl(Of DateTimePicker)(frm, "dtpRStartDate").Value = mDay
        Ctl(Of DateTimePicker)(frm, "dtpREndDate").Value = mDay.AddDays(1)
        Return frm
    End Function

    Private Shared Function Viewer() As frmReportViewer
        ' Returns the report viewer among the open forms, or Nothing when none is open.
        Return Application.OpenForms.OfType(Of frmReportViewer)().FirstOrDefault()
    End Function

    ''' <summary>Picks the tab and radio buttons, presses Run and returns the viewer's text.</summary>
    Private Function Run(ByVal frm As frmReportMain, ByVal iTab As Integer, ParamArray aRadios() As String) As String
        ' Tab indexes as this file uses them: 0 by user, 1 by key, 2 all transactions, 3 alarms, 4
        ' database, 5 notes.
        Ctl(Of TabControl)(frm, "TabReport").SelectedIndex = iTab
        For Each s As String In aRadios
            Ctl(Of RadioButton)(frm, s).Checked = True
        Next
        ' Messages are cleared first, so anything collected afterwards comes from this run.
        oDialogs.Messages.Clear()
        Ctl(Of Button)(frm, "ButRptRun").PerformClick()
        ' The viewer must be open after Run is pressed; otherwise Ctl is given Nothing and throws.
        Return Ctl(Of RichTextBox)(Viewer(), "rtfReport").Text
    End Function

    ''' <summary>Ticks the items of a picker list whose text is one of the given.</summary>
    Private Shared Sub Tick(ByVal frm As Form, ByVal sList As String, ParamArray aTexts() As String)
        ' Every item is set to checked or unchecked, so items ticked by an earlier call are
        ' cleared.
        For Each oItem As ListViewItem In Ctl(Of ListView)(frm, sList).Items
            oItem.Checked = aTexts.Contains(oItem.Text)
        Next
    End Sub

    ''' <summary>The transaction lines of a report: those starting with their date and time.</summary>
    Private Shared Function Rows(ByVal sText As String) As Integer
        ' With Multiline, ^ matches at each line start. A row counts when a two-digit month and
        ' day, a four-digit year and an hh:mm time are followed directly by "|".
        Return Regex.Matches(sText, "^\d\d/\d\d/\d{4} \d\d:\d\d\|", RegexOptions.Multiline).Count
    End Function

#End Region

    <Fact>
    Public Sub TransactionReports_ListAlarmsByUserByKeyInconsistent()
        Dim oDB As KW_DB_Mgr = FillCabinet()
        ' Started from another folder: Key-Pro.ini beside the program still gives the serial.
        Environment.CurrentDirectory = mFolder
        Dim frm As frmReportMain = OpenReports()

        Dim s As String = Run(frm, 2)
        ' All six transactions fall in the two-day range, including the 18:00 row on the last day.
        Assert.Equal(6, Rows(s))
        Assert.Contains("03/05/2025 18:00", s)
        Assert.Contains("KW1(4321)", s)

        s = Run(frm, 3)
        Assert.Contains("03/04/2025 11:00", s)
        Assert.Equal(1, Rows(s))

        ' User IDs appear as four digits in the picker. User 2 is first user on transactions 2 and
        ' 6 and second user on 4, which gives three rows.
        Tick(frm, "LvwRptUsersUser", "0002")
        s = Run(frm, 0)
        Assert.Contains("Ray, Bob", s)
        Assert.DoesNotContain("Fox, Cid", s)
        Assert.Equal(3, Rows(s))

        ' Key 5: out by Ann at 9, in by Bob at 10; key 7: out and back by Ann.
        s = Run(frm, 1, "RadRKey")
        Assert.Matches("03/04/2025 09:00 +Lee, Ann +03/04/2025 10:00 +Ray, Bob", s)
        Assert.Matches("03/04/2025 12:00 +Lee, Ann +03/05/2025 08:00 +Lee, Ann", s)

        ' Key 5 went out with one user and came back with another, while key 7 left and returned
        ' with the same user. Only key 5 is listed.
        s = Run(frm, 1, "RadRInconKey")
        Assert.Contains("Front door", s)
        Assert.DoesNotContain("Van", s)

        ' Key 9 returned by Ann at 7 and by Bob at 7:30, then taken by Cid at 8: each keeps its row.
        oDB.StoreTransactions({Trans(7, 17, mDay.AddHours(7), 1, 9, "Safe"), Trans(8, 17, mDay.AddHours(7.5), 2, 9, "Safe"), Trans(9, 18, mDay.AddHours(8), 3, 9, "Safe"), Nothing})
        ' The connection is closed before the next report reads the database.
        oDB.cnnClose()
        s = Run(frm, 1, "RadRKey")
        Assert.Matches("03/04/2025 07:30 +Ray, Bob", s)
        Assert.Matches("03/04/2025 08:00 +Fox, Cid", s)
        Assert.Empty(oDialogs.Messages)
    End Sub

    <Fact>
    Public Sub NoteReports_ByKeyUserNoteAndWorkOrders()
        Dim oDB As KW_DB_Mgr = FillCabinet()
        Dim frm As frmReportMain = OpenReports()

        ' Transaction 5 has a third user and no second: its note and comment lines still show.
        Dim s As String = Run(frm, 5, "RadRNoteKey")
        Assert.Contains("Fox, Cid", s)
        Assert.Contains("Fuel", s)
        Assert.Contains("Full tank", s)
        Assert.Contains("Tyres", s)

        ' Only transaction 4 involves user 2 and has a note, so "Tyres" shows and "Fuel" does not.
        Tick(frm, "LvwNoteUser", "0002")
        s = Run(frm, 5, "RadRNoteUser")
        Assert.Contains("Tyres", s)
        Assert.DoesNotContain("Fuel", s)

        ' The note picker lists note texts. Ticking "Fuel" keeps only transaction 5.
        Tick(frm, "lvwRNote", "Fuel")
        s = Run(frm, 5, "RadBtnRNote")
        Assert.Contains("Fuel", s)
        Assert.DoesNotContain("Tyres", s)

        ' Two work orders picked (not all), neither a number.
        Dim T As DB_Transaction = Trans(7, 18, mDay.AddHours(7), 3, 9, "Safe")
        T.mNoteEnabled = True : T.mNote1 = "Oil" : T.mWorkOrderNum = "WO-99"
        oDB.StoreTransactions({T, Nothing})
        oDB.cnnClose()
        frm.Close()
        frm = OpenReports()
        Tick(frm, "lvwRWorkOrder", "WO-12", "WO-7")
        s = Run(frm, 5, "RadBtnRWork")
        Assert.Contains("Tyres", s)
        Assert.Contains("Fuel", s)
        Assert.DoesNotContain("Oil", s)
        Assert.Empty(oDialogs.Messages)
    End Sub

    <Fact>
    Public Sub DatabaseReports_EachKind()
        FillCabinet()
        Dim frm As frmReportMain = OpenReports()

        ' Users whose deactivation date is after 1/1/2030: only Bob.
        Ctl(Of ComboBox)(frm, "CombRDeactiveEquel").Text = ">"
        Ctl(Of DateTimePicker)(frm, "dtRDeactive").Value = #1/1/2030#
        Dim s As String = Run(frm, 4, "RadBtnDBUser")
        Assert.Contains("Ray, Bob", s)
        Assert.DoesNotContain("Lee, Ann", s)
        ' Bob's personal information: three fields, the last on a line of its own.
        Sql("INSERT INTO UsersInfo VALUES (2, 'E-2', 'Clerk', '555-0102', '', '', '', '', '', '', '', '')")
        ' With CkUserInfo on, the detail report adds user 2's info fields, including the phone
        ' number, and also lists key Safe, which user 2's restriction names.
        Ctl(Of CheckBox)(frm, "CkUserInfo").Checked = True
        s = Run(frm, 4, "RadBtnDBUserDetail")
        Assert.Contains("Ray, Bob", s)
        Assert.Contains("Safe", s)
        Assert.Contains("555-0102", s)
        Assert.DoesNotContain("Fox, Cid", s)
        ' The info box and the comparison are reset, so the later database reports are not
        ' filtered by them.
        Ctl(Of CheckBox)(frm, "CkUserInfo").Checked = False
        Ctl(Of ComboBox)(frm, "CombRDeactiveEquel").Text = ""

        ' Keys sorted by the third column, the stock number: Van S-10, Safe S-20, Front door S-30.
        Dim lvKeys As ListView = Ctl(Of ListView)(frm, "LvwRptDBKey")
        ' Invokes the ListView's protected OnColumnClick to raise ColumnClick for column index 2,
        ' as a click on that header would.
        GetType(ListView).GetMethod("OnColumnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(lvKeys, {New ColumnClickEventArgs(2)})
        s = Run(frm, 4, "RadBtnDBKey")
        Assert.Matches("(?s)Van.*Safe.*Front door", s)
        ' With CkRestriction on, the key details list each key's restricted users. Van (key 7, in
        ' group 1) shows user 3, and Safe shows user 2.
        Ctl(Of CheckBox)(frm, "CkRestriction").Checked = True
        s = Run(frm, 4, "RadBtnDBKeyDetail")
        Assert.Matches("(?s)Van.*Fox, Cid.*Safe.*Ray, Bob.*Front door", s)

        ' The group report writes each member key as its four-digit number, three dashes and its
        ' name.
        s = Run(frm, 4, "RadBtnDBGrp")
        Assert.Contains("0005---Front door", s)
        s = Run(frm, 4, "RadBtnDBGrpUser")
        Assert.Contains("0003---Fox, Cid", s)
        s = Run(frm, 4, "RadBtnDBTZs")
        Assert.Matches("Day shift +08:00 +17:00", s)
        s = Run(frm, 4, "RadButDBKeyReason")
        Assert.Contains("Repair", s)
        ' Only key 0007 is ticked. RadIndKey then lists its ring, while RadIndKeyRing lists ring
        ' keys with their key number and name.
        Tick(frm, "lvwIndKey", "0007")
        s = Run(frm, 4, "RadBtnDBIndKey", "RadIndKey")
        Assert.Contains("Ring B", s)
        Assert.DoesNotContain("Ring A", s)
        s = Run(frm, 4, "RadBtnDBIndKey", "RadIndKeyRing")
        Assert.Matches("Lobby +0005 Front door +Ring A", s)
        s = Run(frm, 4, "RadBtnDBKeyReserv")
        Assert.Matches("Safe.*Lee", s)
        Assert.Empty(oDialogs.Messages)
    End Sub

    <Fact>
    Public Sub ArchiveReport_ReadsTheChosenRptFile()
        FillCabinet()
        ' The archive copy sits in a subfolder named after the cabinet. The live Transactions
        ' table is then emptied, so all six rows must come from the .rpt file.
        IO.Directory.CreateDirectory(IO.Path.Combine(mFolder, "Archive", "KW1"))
        IO.File.Copy(IO.Path.Combine(mFolder, "KW1.mdb"), IO.Path.Combine(mFolder, "Archive", "KW1", "03062501.rpt"))
        Sql("DELETE FROM Transactions")
        Dim frm As frmReportMain = OpenReports()
        Ctl(Of CheckBox)(frm, "CkArchiveRpt").Checked = True
        Dim cb As ComboBox = Ctl(Of ComboBox)(frm, "CombArchDB")
        ' The archive combo lists the .rpt files by name, without the extension.
        Assert.Equal({"03062501"}, cb.Items.Cast(Of Object).Select(Function(o) CStr(o)).ToArray())
        cb.SelectedIndex = 0
        Dim s As String = Run(frm, 2)
        ' For an archive, the header shows the archive name where the serial would otherwise be.
        Assert.Contains("KW1(03062501)", s)
        Assert.Equal(6, Rows(s))
    End Sub

    <Fact>
    Public Sub LiveKeyReport_ShowsWhatTheCabinetSends()
        FillCabinet()
        Dim frm As frmReportMain = OpenReports()
        Dim iAsked As ReportPackect.ReportType
        ' As frmMain does: the cabinet function runs, and its data comes back through
        ' LoadLiveKeyReportDetail before the request returns.
        AddHandler frm.LiveKeyRequest, Sub(sKW As String, iType As ReportPackect.ReportType)
                                           iAsked = iType
                                           Dim col As New Collection
                                           ' Key 7 with user 1 as first user, so the report shows
                                           ' key Van with user 1's name. The other two user fields
                                           ' carry 4092 as given.
                                           col.Add(New LiveKeyInfo With {.mKeyNo = 7, .mBoxNo = 1, .mSlotNo = 3, .mMonth = 3, .mDay = 4, .mYr = 25, .mHr = 9, .mUserID_1 = 1, .mUserID_2 = 4092, .mUserID_3 = 4092})
                                           frm.LoadLiveKeyReportDetail(col)
                                       End Sub
        Dim s As String = Run(frm, 1, "RadRLiveKey", "RadButInUse")
        Assert.Equal(ReportPackect.ReportType.LiveKeyInUse, iAsked)
        Assert.Contains("Van", s)
        Assert.Contains("Lee, Ann", s)
    End Sub

    <Fact>
    Public Sub DateTimeAndEventFilters()
        FillCabinet()
        Dim frm As frmReportMain = OpenReports()
        ' From 3/4 11:30 to 3/5 12:00: transactions 4 and 5, not 6 at 18:00 on the last day.
        Ctl(Of DateTimePicker)(frm, "dtpRStartTime").Value = #1/1/2004 11:30:00 AM#
        Ctl(Of DateTimePicker)(frm, "dtpREndTime").Value = #1/1/2004 12:00:00 PM#
        Dim s As String = Run(frm, 2)
        Assert.Contains("03/04/2025 12:00", s)
        Assert.Contains("03/05/2025 08:00", s)
        Assert.Equal(2, Rows(s))
        ' The same with a daily window of 7:00 to 19:00 kept the 18:00 row on the last day.
        Ctl(Of DateTimePicker)(frm, "dtpRDailyStartTime").Value = #1/1/2004 7:00:00 AM#
        Ctl(Of DateTimePicker)(frm, "dtpRDailyEndTime").Value = #1/1/2004 7:00:00 PM#
        s = Run(frm, 2)
        Assert.Equal(2, Rows(s))
        ' A daily window alone over both days: 9:30 to 11:30 gives transactions 2 and 3.
        Ctl(Of DateTimePicker)(frm, "dtpRStartTime").Value = #1/1/2004#
        Ctl(Of DateTimePicker)(frm, "dtpREndTime").Value = #1/1/2004 11:59:59 PM#
        Ctl(Of DateTimePicker)(frm, "dtpRDailyStartTime").Value = #1/1/2004 9:30:00 AM#
        Ctl(Of DateTimePicker)(frm, "dtpRDailyEndTime").Value = #1/1/2004 11:30:00 AM#
        s = Run(frm, 2)
        Assert.Equal(2, Rows(s))
        Assert.Contains("03/04/2025 10:00", s)
        ' Weekdays: Wednesday only (3/5/2025) leaves transactions 5 and 6.
        Ctl(Of DateTimePicker)(frm, "dtpRDailyStartTime").Value = #1/1/2004#
        Ctl(Of DateTimePicker)(frm, "dtpRDailyEndTime").Value = #1/1/2004 11:59:59 PM#
        ' Box index 3 is the only one ticked; as the comment above states, that leaves only the
        ' second day's transactions.
        For i As Integer = 0 To 6
            Ctl(Of CheckBox)(frm, {"CkDow0", "CkDOW1", "CkDOW2", "CkDow3", "CkDOW4", "CkDOW5", "ckDOW6"}(i)).Checked = (i = 3)
        Next
        s = Run(frm, 2)
        Assert.Equal(2, Rows(s))
        ' Only the text from the first "|" on is checked, so a start date printed before the first
        ' row is not counted.
        Assert.DoesNotContain("03/04/2025", s.Substring(s.IndexOf("|")))
        ' All weekday boxes are ticked again, so the event filter that follows is the only one in
        ' force.
        For Each sBox As String In {"CkDow0", "CkDOW1", "CkDOW2", "CkDow3", "CkDOW4", "CkDOW5", "ckDOW6"}
            Ctl(Of CheckBox)(frm, sBox).Checked = True
        Next
        ' Event picked in the list: key removals (18) only.
        Ctl(Of CheckBox)(frm, "CkRTrans").Checked = False
        For Each oItem As ListViewItem In Ctl(Of ListView)(frm, "LvwRTrans").Items
            oItem.Checked = (oItem.SubItems(1).Text = "18")
        Next
        s = Run(frm, 2)
        Assert.Contains("03/04/2025 09:00", s)
        Assert.DoesNotContain("03/04/2025 11:00", s)
        Assert.Empty(oDialogs.Messages)
    End Sub

#Region "The report viewer"
    ''' <summary>Presses a button of the viewer's toolbar: 0 save, 1 e-mail, 2 print.</summary>
    Private Shared Sub Toolbar(ByVal iButton As Integer)
        ' Invokes the toolbar's protected OnButtonClick, which raises ButtonClick for the chosen
        ' button as a click would.
        Dim tb As ToolBar = Ctl(Of ToolBar)(Viewer(), "RptViewerToolBar")
        GetType(ToolBar).GetMethod("OnButtonClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(tb, {New ToolBarButtonClickEventArgs(tb.Buttons(iButton))})
    End Sub

    ''' <summary>
    ''' Answers the save dialog: its home folder first (the folder it remembers from an earlier use
    ''' may be gone), then the file type and full name, then Save. The dialog lists a folder on a
    ''' thread of its own: each answer waits for it.
    ''' </summary>
    Private Sub SaveAs(ByVal sPath As String, ByVal iType As Integer)
        ' The handler is registered before the dialog opens. When the next form appears, the
        ' answerer runs this code, passing the 700 shown here.
        oDialogs.OnForm(Of Form)(Sub(f)
                                     ' The button captioned "Personal" is found one level down in
                                     ' the dialog's controls and clicked through its protected
                                     ' OnClick.
                                     Dim oHome As Control = f.Controls.Cast(Of Control).SelectMany(Function(c) c.Controls.Cast(Of Control)).First(Function(c) c.Text = "Personal")
                                     oHome.GetType().GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oHome, {EventArgs.Empty})
                                     ' Window messages are pumped for 700 ms while the folder is
                                     ' listed, before the file type and name are set.
                                     Dim dListed As Date = Now.AddMilliseconds(700)
                                     Do While Now < dListed
                                         Application.DoEvents()
                                     Loop
                                     ' Only controls whose exact type is ComboBox are kept, which
                                     ' leaves out subclasses. The one whose first item starts with
                                     ' "TEXT" is the file-type list, and the other holds the file
                                     ' name.
                                     Dim aCombos() As ComboBox = f.Controls.OfType(Of ComboBox)().Where(Function(c) c.GetType() Is GetType(ComboBox)).ToArray()
                                     Dim cbType As ComboBox = aCombos.First(Function(c) c.Items.Count > 0 AndAlso CStr(c.Items(0)).StartsWith("TEXT"))
                                     cbType.SelectedIndex = iType
                                     aCombos.First(Function(c) c IsNot cbType).Text = sPath
                                     f.Controls.OfType(Of Button)().First(Function(b) b.Text = "Save").PerformClick()
                                 End Sub, 700)
    End Sub

    <Fact>
    Public Sub Viewer_SavesTextAndRtf()
        FillCabinet()
        Dim frm As frmReportMain = OpenReports()
        Run(frm, 2)
        Dim sTxt As String = IO.Path.Combine(mFolder, "report.txt")
        Dim sRtf As String = IO.Path.Combine(mFolder, "report.rtf")
        ' The answer must be set up before the toolbar press, because the save dialog is modal and
        ' blocks until it closes.
        SaveAs(sTxt, 0)
        Toolbar(0)
        SaveAs(sRtf, 1)
        Toolbar(0)
        Assert.Contains("03/05/2025 18:00", IO.File.ReadAllText(sTxt))
        ' The text save holds plain report text, while the rtf save starts with the RTF header.
        Assert.False(IO.File.ReadAllText(sTxt).StartsWith("{\rtf"))
        Assert.StartsWith("{\rtf", IO.File.ReadAllText(sRtf))
        Assert.Contains("03/05/2025 18:00", IO.File.ReadAllText(sRtf))
    End Sub

    <Fact>
    Public Sub Viewer_EmailsTheReportAsAnOutlookDraft()
        FillCabinet()
        Dim frm As frmReportMain = OpenReports()
        Run(frm, 3)
        Toolbar(1)
        ' The e-mail draft is found among the open forms by its caption, "Message". One of its
        ' text boxes must hold the alarm row with user 3's name.
        Dim fDraft As Form = Application.OpenForms.Cast(Of Form).First(Function(f) f.Text = "Message")
        Dim aBoxes() As String = fDraft.Controls.OfType(Of TextBox)().Select(Function(t) t.Text).ToArray()
        Assert.Contains(aBoxes, Function(t) t.Contains("03/04/2025 11:00") And t.Contains("Fox, Cid"))
    End Sub

    <Fact>
    Public Sub Viewer_CancelClosesTheViewerAndTheNextRunIsWhole()
        FillCabinet()
        Dim frm As frmReportMain = OpenReports()
        Run(frm, 2)
        ' With CancelFlag set, the next Run press closes the viewer. DoEvents lets the close
        ' finish before the assert.
        Viewer().CancelFlag = True
        Ctl(Of Button)(frm, "ButRptRun").PerformClick()
        Application.DoEvents()
        Assert.Null(Viewer())
        ' The run after the cancel must still produce all six rows.
        Assert.Equal(6, Rows(Run(frm, 2)))
    End Sub

    ''' <summary>The PDF files cups-pdf wrote so far.</summary>
    Private Shared Function Pdfs() As String()
        ' Folder under HOME where the PDF printer writes its files. It yields an empty list until
        ' the folder exists.
        Dim sDir As String = IO.Path.Combine(Environment.GetEnvironmentVariable("HOME"), "PDF")
        If Not IO.Directory.Exists(sDir) Then Return {}
        Return IO.Directory.GetFiles(sDir, "*.pdf")
    End Function

    ''' <summary>Waits for the next PDF and returns its text.</summary>
    Private Shared Function PdfText(ByVal aBefore() As String) As String
        Dim sNew As String = Nothing
        ' Polls up to 300 times at 100 ms, about 30 seconds, for a new non-empty PDF. It then
        ' waits 300 ms more, in case the file is still being written.
        For i As Integer = 1 To 300
            sNew = Pdfs().Except(aBefore).FirstOrDefault()
            If sNew IsNot Nothing AndAlso New IO.FileInfo(sNew).Length > 0 Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.NotNull(sNew)
        Threading.Thread.Sleep(300)
        ' pdftotext with -layout writes the text to standard output ("-"), which is read to the
        ' end before waiting for the process to exit.
        Dim p As Process = Process.Start(New ProcessStartInfo("pdftotext", "-layout """ & sNew & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim sText As String = p.StandardOutput.ReadToEnd()
        p.WaitForExit()
        Return sText
    End Function

    <PrinterFact>
    Public Sub Viewer_PrintsOnThePrinter_PagesFromOneEachTime()
        FillCabinet()
        ' Short pages, so the report takes two.
        Call New IniMgr(IO.Path.Combine(Application.StartupPath, "Key-Pro.ini")).SetKeyValue("KeyPro_Config", "RPT_PageBreak", "30")
        Dim frm As frmReportMain = OpenReports()
        Run(frm, 0)
        Dim aTexts As New List(Of String)
        For i As Integer = 1 To 2
            Dim aBefore() As String = Pdfs()
            ' The print dialog is answered with OK before each press, and each print's PDF is
            ' collected.
            oDialogs.OnForm(Of Form)(Sub(f) f.DialogResult = DialogResult.OK)
            Toolbar(2)
            aTexts.Add(PdfText(aBefore))
        Next
        Assert.Contains("Lee, Ann", aTexts(0))
        Assert.Contains("03/05/2025 18:00", aTexts(0))
        ' The form feed between pages shows the first print holds both pages. The second print
        ' matches it, so printing starts from page one each time.
        Assert.Contains(vbFormFeed, aTexts(0))
        Assert.Equal(aTexts(0), aTexts(1))
    End Sub
#End Region

#Region "The transaction monitor and e-mail alarms"
    ''' <summary>New rows stored by a collection, with the .kpi's last index moved on as SCM's bot does.</summary>
    Private Shared Sub Collected(ByVal oDB As KW_DB_Mgr, ByVal ParamArray aT() As DB_Transaction)
        ' A Nothing element is appended, as every stored array in this file ends.
        oDB.StoreTransactions(aT.Concat({Nothing}).ToArray())
        oDB.cnnClose()
        ' The last transaction ID in the configuration is set to the highest ID just stored. The
        ' monitor's RefreshTrans is then expected to list those rows.
        Dim oCfg As New KeyPro_ConfigMgr
        oCfg.Init()
        oCfg.SetLastKWTransactionID("KW1", aT.Max(Function(T) T.mKWTransactionID))
    End Sub

    <Fact>
    Public Sub TransactionMonitor_NewRowsByTheSavedFilter_AlertAcknowledgeCollectClear()
        Dim oDB As KW_DB_Mgr = FillCabinet()
        ' Removals of key 5 are an alert for this cabinet.
        Sql("INSERT INTO KW_Static (StaticVarID, S1, S2, S3, S4, N1, N2, N3, N4, N5, B1, B2) VALUES (10, '', '', '', '', 5, 0, 0, 0, 0, 0, 0)")
        Dim frm As New frmTrans
        Dim sAsked As String = ""
        ' The handler records which function the monitor asks for and for which cabinet, as "type
        ' cabinet".
        AddHandler frm.ReqKWFunctStart, Sub(iType As frmTrans.frmTrans_FunctionsReq, sKW As String) sAsked = iType.ToString() & " " & sKW
        frm.Init("KW1")
        Dim lv As ListView = Ctl(Of ListView)(frm, "lvwTransactions")
        ' Rows stored before Init are not listed; only later collections appear.
        Assert.Equal(0, lv.Items.Count)

        ' The filter window drops the door alarms (frame 3, second box).
        Ctl(Of Button)(frm, "Trans_Filter").PerformClick()
        Dim fFilter As TransactionConfig = Application.OpenForms.OfType(Of TransactionConfig)().First()
        ' The door-alarm box starts ticked. Clearing it and saving with Button1 drops event 58
        ' rows from the list.
        Assert.True(Ctl(Of CheckBox)(fFilter, "F3CB_b").Checked)
        Ctl(Of CheckBox)(fFilter, "F3CB_b").Checked = False
        Ctl(Of Button)(fFilter, "Button1").PerformClick()

        Collected(oDB, Trans(8, 18, Now, 1, 5, "Front door"), Trans(9, 58, Now, 3, 0, ""), Trans(10, 17, Now, 2, 7, "Van"))
        frm.RefreshTrans(False)
        ' Column 6 holds the key name. Transaction 9 (event 58) is missing, and the removal of key
        ' 5 and the return of key 7 remain, with the values shown in column 8.
        Assert.Equal({"Front door|9", "Van|0"}, lv.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(6).Text & "|" & i.SubItems(8).Text).ToArray())

        ' The next poll sounds the alert and offers to acknowledge it.
        Dim cmdAck As Button = Ctl(Of Button)(frm, "CancelSound_Cmd")
        ' The acknowledge button is disabled first, so enabling it can only come from the tick.
        cmdAck.Enabled = False
        GetType(frmTrans).GetMethod("TransTimer_Tick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frm, {Nothing, EventArgs.Empty})
        Assert.True(cmdAck.Enabled)
        cmdAck.PerformClick()
        Assert.False(cmdAck.Enabled)
        ' A second tick after acknowledging does not enable the button again.
        GetType(frmTrans).GetMethod("TransTimer_Tick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frm, {Nothing, EventArgs.Empty})
        Assert.False(cmdAck.Enabled)

        Ctl(Of Button)(frm, "Button1").PerformClick()
        Assert.Equal("DOWNLOAD_TRANSACTIONS KW1", sAsked)
        ' Clear empties the list. The next collection shows only its own row.
        Ctl(Of Button)(frm, "Clear_Cmd").PerformClick()
        Assert.Equal(0, lv.Items.Count)
        Collected(oDB, Trans(11, 18, Now, 2, 9, "Safe"))
        frm.RefreshTrans(False)
        Assert.Equal({"Safe|0"}, lv.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(6).Text & "|" & i.SubItems(8).Text).ToArray())
        frm.Close()
    End Sub

    <Fact>
    Public Sub TransactionMonitor_PastFiveThousandRows_TheListGoesOn()
        Dim oDB As KW_DB_Mgr = FillCabinet()
        Dim frm As New frmTrans
        frm.Init("KW1")
        Dim lv As ListView = Ctl(Of ListView)(frm, "lvwTransactions")
        ' One collection of 5002 rows: the monitor holds 5000 and starts a new collection for the rest.
        Collected(oDB, Enumerable.Range(101, 5002).Select(Function(n) Trans(n, 17, Now, 2, 7, "Van")).ToArray())
        frm.RefreshTrans(False)
        Assert.Equal(5002, lv.Items.Count)
        Collected(oDB, Trans(5103, 17, Now, 2, 9, "Safe"))
        frm.RefreshTrans(False)
        Assert.Equal("Safe", lv.Items(lv.Items.Count - 1).SubItems(6).Text)
        frm.Close()
    End Sub

    <Fact>
    Public Sub AlarmMail_AfterACollection_ToTheCabinetsSmtpServer()
        Dim oDB As KW_DB_Mgr = FillCabinet()
        ' SmtpSink takes the mail locally. Its host is written to the .kpi as the cabinet's SMTP
        ' server.
        Using oSink As New SmtpSink
            Dim oKpi As New IniMgr(IO.Path.Combine(mFolder, "KW1.kpi"))
            oKpi.SetKeyValue("AutomatedAlert", "EmailAlert", "TRUE")
            oKpi.SetKeyValue("AutomatedAlert", "SMTPServer", oSink.Host)

            ' The e-mail window: removals of key 5, a recipient and the sender.
            Dim fMail As New frm_EMail_Config
            fMail.Show()
            ' The window is shown before Init and given a new database manager, the cabinet and
            ' its folder.
            fMail.Init(New KW_DB_Mgr, "KW1", mFolder)
            Ctl(Of CheckBox)(fMail, "RemoveKeyCB").Checked = True
            Dim clb As CheckedListBox = Ctl(Of CheckedListBox)(fMail, "CheckedListBox1")
            For i As Integer = 0 To clb.Items.Count - 1
                ' Only items whose text contains "Front door" are ticked. The choice is saved with
                ' SaveIt_CMD1 before switching to the address tab.
                clb.SetItemChecked(i, clb.Items(i).ToString().Contains("Front door"))
            Next
            Ctl(Of Button)(fMail, "SaveIt_CMD1").PerformClick()
            Dim tpAddresses As TabPage = Ctl(Of TabPage)(fMail, "TabPage2")
            CType(tpAddresses.Parent, TabControl).SelectedTab = tpAddresses
            Ctl(Of TextBox)(fMail, "EM_User1").Text = "guard@site.test"
            Ctl(Of TextBox)(fMail, "SenderNametxt").Text = "keypro@site.test"
            ' The recipient and sender are saved with their own button. Closing the window
            ' afterwards must not lose the saved values.
            Ctl(Of Button)(fMail, "SaveEmailUsers_Cmd").PerformClick()
            fMail.Close()

            ' What SCM's collection does with the records it brought in, KeyPro started from
            ' another folder.
            Environment.CurrentDirectory = mFolder
            Dim oMgr As New Email_Alm_Mgr
            oMgr.mInit(oDB, "KW1")
            For Each T As DB_Transaction In {Trans(8, 18, Now, 1, 5, "Front door"), Trans(9, 18, Now, 1, 7, "Van")}
                ' Both transactions are removals, but only key 5's is ticked for alerts, so
                ' exactly one mail must arrive.
                oMgr.Test_For_AlertNotification(T, "KW1", True)
            Next
            Assert.Single(oSink.Mails)
            ' The patterns are case-insensitive and allow an optional space after the colon.
            Assert.Matches("(?i)MAIL FROM: ?<keypro@site.test>", oSink.Mails(0))
            Assert.Matches("(?i)RCPT TO: ?<guard@site.test>", oSink.Mails(0))
            Assert.Contains("KW1", oSink.Mails(0))
            Assert.Contains("4321", oSink.Mails(0))
            Assert.Contains("Front door", oSink.Mails(0))
        End Using
    End Sub
#End Region
End Class
