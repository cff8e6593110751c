Imports System.Reflection
Imports KeyPro

''' <summary>
''' The cabinet folder the database window works on (Key-Pro.ini's MainConfigPath): cabinets KW1
''' and KW2 (.kpi files), backup and archive folders. Key-Pro.ini is written beside the program (here
''' the test runner); the one there before is put back at the end.
''' </summary>
Public Class DatabaseWindowFixture
    Implements IDisposable

    ''' <summary>
    ''' Cabinet folder unique to this fixture instance: a new GUID in "N" form (32 hex digits, no
    ''' hyphens) under the temp folder, so separate runs do not share databases or ini settings.
    ''' </summary>
    Public ReadOnly ConfigPath As String
    Public ReadOnly BackupPath As String
    Public ReadOnly ArchivePath As String
    Private ReadOnly sIniFile As String
    ''' <summary>
    ''' Bytes of the Key-Pro.ini found at start, or Nothing when there was none; Dispose uses this
    ''' to choose between writing it back and deleting the one the fixture made.
    ''' </summary>
    Private ReadOnly yOldIni As Byte()

    Public Sub New()
        ConfigPath = IO.Path.Combine(IO.Path.GetTempPath(), "kpdbw" & Guid.NewGuid().ToString("N"))
        BackupPath = IO.Path.Combine(ConfigPath, "Backup")
        ArchivePath = IO.Path.Combine(ConfigPath, "Archive")
        ' CreateDirectory also creates the missing parent ConfigPath, so these two calls build the
        ' whole folder tree.
        IO.Directory.CreateDirectory(BackupPath)
        IO.Directory.CreateDirectory(ArchivePath)
        sIniFile = IO.Path.Combine(Application.StartupPath, "Key-Pro.ini")
        ' The existing ini is saved and then deleted before the first SetIni, so every key the
        ' program reads during the tests is one written here and no setting from an installed copy
        ' is mixed in.
        If IO.File.Exists(sIniFile) Then
            yOldIni = IO.File.ReadAllBytes(sIniFile)
            IO.File.Delete(sIniFile)
        End If
        SetIni("Key-Pro", "MainConfigPath", ConfigPath)
        SetIni("Key-Pro", "DBBackupPath", BackupPath)
        SetIni("Key-Pro", "DBArchivePath", ArchivePath)
        SetIni("Key-Pro", "PCID", "4711")
        SetIni("Features", "Notes", "TRUE")
        SetIni("Features", "Reservations", "TRUE")
        ' Each cabinet gets a .kpi file with its name and serial number; the several-cabinet test
        ' expects its selector to list exactly KW1 and KW2.
        For Each sKW As String In {"KW1", "KW2"}
            Dim oKpi As New IniMgr(IO.Path.Combine(ConfigPath, sKW & ".kpi"))
            oKpi.SetKeyValue("KW_Info", "KW_Name", sKW)
            oKpi.SetKeyValue("KW_Info", "KW_SN", "1234")
        Next
    End Sub

    ''' <summary>
    ''' Each call opens the ini through a new IniMgr and writes one key, so a test can change a
    ''' setting between windows, as the AB flavour test does.
    ''' </summary>
    Public Sub SetIni(ByVal sSection As String, ByVal sKey As String, ByVal sValue As String)
        Dim oIni As New IniMgr(sIniFile)
        oIni.SetKeyValue(sSection, sKey, sValue)
    End Sub

    ''' <summary>
    ''' Puts the ini back as it was, then deletes the cabinet folder recursively, with the
    ''' databases, CSV files, backups and archives left by every test of the class.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If yOldIni Is Nothing Then IO.File.Delete(sIniFile) Else IO.File.WriteAllBytes(sIniFile, yOldIni)
        IO.Directory.Delete(ConfigPath, True)
    End Sub
End Class

''' <summary>
''' The database window as frmMain opens it (KW_DB_Mgr.init on the cabinet folder, frmMainDB.Init
''' with the cabinet's name) on fresh copies of TemplateDB.mdb for KW1 and KW2.
''' </summary>
Public Class DbWindow
    Implements IDisposable

    Public ReadOnly Fix As DatabaseWindowFixture
    Public ReadOnly DB As KW_DB_Mgr
    ''' <summary>
    ''' Created with the window and disposed first in Dispose; tests queue OnForm handlers on it
    ''' before the step that opens a dialog and read the shown texts from Messages.
    ''' </summary>
    Public ReadOnly Dialogs As New DialogAnswerer
    Public Form As frmMainDB

    ''' <summary>
    ''' The fixture and its folder are shared by every test of the class, so fresh KW1 and KW2
    ''' databases are copied over any an earlier test left (overwrite True); the optional seed
    ''' writes to KW1 before the form exists, so the window's first load already shows the seeded
    ''' rows.
    ''' </summary>
    Public Sub New(ByVal iFix As DatabaseWindowFixture, Optional ByVal iSeed As Action(Of KW_DB_Mgr) = Nothing)
        Fix = iFix
        ' The template is looked up beside the assembly that holds frmMainDB; File.Copy throws if
        ' it is not there.
        Dim sTemplate As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(frmMainDB).Assembly.Location), "TemplateDB.mdb")
        For Each sKW As String In {"KW1", "KW2"}
            IO.File.Copy(sTemplate, IO.Path.Combine(Fix.ConfigPath, sKW & ".mdb"), True)
        Next
        DB = New KW_DB_Mgr
        ' init takes only the folder; the seed path opens KW1 itself, and the assert stops the
        ' test at once if that fails instead of letting the seed write nowhere.
        DB.init(Fix.ConfigPath)
        If iSeed IsNot Nothing Then
            Assert.True(DB.DBini("KW1"))
            iSeed(DB)
        End If
        Form = New frmMainDB
        Form.Init(DB, "KW1")
        ' DoEvents runs the messages the form queued while loading, so lists filled from events
        ' are in place before the test reads them.
        Application.DoEvents()
    End Sub

    ''' <summary>A control, menu item or other WithEvents member of the form, by its name.</summary>
    Public Shared Function Ctl(Of T)(ByVal oOwner As Object, ByVal sName As String) As T
        ' The name is looked up as an instance property, public or not, on the owner's runtime
        ' type, then cast with CType; an unknown name makes GetProperty return Nothing so GetValue
        ' throws NullReferenceException, and a wrong T throws InvalidCastException.
        Return CType(oOwner.GetType().GetProperty(sName, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(oOwner), T)
    End Function

    Public Function Ctl(Of T)(ByVal sName As String) As T
        Return Ctl(Of T)(Form, sName)
    End Function

    ''' <summary>Raises an event a user raises, through the control's protected On... method.</summary>
    Public Shared Sub Raise(ByVal oControl As Control, ByVal sOnMethod As String, ByVal e As EventArgs)
        ' The method is matched by name and by one parameter of exactly e's runtime type, so
        ' OnValidating pairs with a CancelEventArgs and OnClick with EventArgs.Empty; the same e
        ' object is passed in, so a handler that sets e.Cancel is seen by the caller.
        oControl.GetType().GetMethod(sOnMethod, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, New Type() {e.GetType()}, Nothing).Invoke(oControl, New Object() {e})
    End Sub

    Public Sub Click(ByVal sName As String)
        ' PerformClick raises Click only when the button is enabled and visible; DoEvents then
        ' runs what the handler posted.
        Ctl(Of Button)(sName).PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>Shows a page of a tab control, as clicking its tab does.</summary>
    Public Sub Tab(ByVal sPage As String, Optional ByVal sTabControl As String = "DBMainTab")
        ' Setting SelectedTab raises the tab control's selection events, so anything the window
        ' loads on a page change runs as it would for a user.
        Ctl(Of TabControl)(sTabControl).SelectedTab = Ctl(Of TabPage)(sPage)
        Application.DoEvents()
    End Sub

    ''' <summary>Selects the row with this text in a list and clicks it.</summary>
    Public Shared Sub Pick(ByVal oList As ListView, ByVal sText As String)
        ' Single throws when no row or more than one row has this text, so a missing or duplicate
        ' entry fails the test instead of choosing a wrong row.
        Dim oItem As ListViewItem = oList.Items.Cast(Of ListViewItem).Single(Function(i) i.Text = sText)
        ' Clearing first leaves only this row in SelectedItems for a handler that reads it.
        oList.SelectedItems.Clear()
        oItem.Selected = True
        ' Selecting a row does not raise Click, so OnClick is raised through reflection to run the
        ' window's click handler, which the user tests expect to open the editor.
        Raise(oList, "OnClick", EventArgs.Empty)
        Application.DoEvents()
    End Sub

    Public Sub Pick(ByVal sList As String, ByVal sText As String)
        Pick(Ctl(Of ListView)(sList), sText)
    End Sub

    ''' <summary>Ticks the rows with these texts in a list with check boxes.</summary>
    Public Sub Tick(ByVal sList As String, ParamArray sTexts As String())
        ' Only sets ticks: rows already checked stay checked and unnamed rows are left alone, so
        ' several Tick calls add up.
        For Each oItem As ListViewItem In Ctl(Of ListView)(sList).Items
            If sTexts.Contains(oItem.Text) Then oItem.Checked = True
        Next
    End Sub

    Public Function Texts(ByVal sList As String) As String()
        ' Sorted with the default string order so assertions do not depend on the list's own
        ' order; rows "0004" and "0002" give {"0002", "0004"}.
        Return Ctl(Of ListView)(sList).Items.Cast(Of ListViewItem).Select(Function(i) i.Text).OrderBy(Function(t) t).ToArray()
    End Function

    ''' <summary>The open window of this type (the user editor, the card import ...).</summary>
    Public Shared Function Open(Of T As Form)() As T
        ' Single throws unless exactly one window of type T is open, which also catches an editor
        ' opened twice or already closed.
        Return Application.OpenForms.OfType(Of T)().Single()
    End Function

    Public Shared Function Txt(ByVal oForm As Form, ByVal sName As String) As TextBox
        Return Ctl(Of TextBox)(oForm, sName)
    End Function

    Public Shared Sub ClickOn(ByVal oForm As Form, ByVal sName As String)
        ' Same as Click, for a button on another form such as the user editor or the import
        ' window.
        Ctl(Of Button)(oForm, sName).PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>Rows of a query on the cabinet's database.</summary>
    Public Function Rows(ByVal sSQL As String, Optional ByVal sKW As String = "KW1") As DataRowCollection
        ' A separate KW_DB_Mgr opens the cabinet file on every call, so the rows are what reached
        ' the database rather than what the window holds; sKW reads the other cabinet.
        Dim oDB As New KW_DB_Mgr
        Assert.True(oDB.DBini(Fix.ConfigPath, sKW))
        Return oDB.GetReportData(sSQL, True).Rows
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Dialogs.Dispose()
        ' Every open form is closed, not only the window, so an editor or import window a test
        ' left open does not carry into the next test; ToList takes a copy because closing a form
        ' removes it from OpenForms during the loop.
        For Each oForm As Form In Application.OpenForms.Cast(Of Form).ToList()
            oForm.Close()
            oForm.Dispose()
        Next
        Application.DoEvents()
    End Sub
End Class

''' <summary>
''' The database window's jobs, each worked from the window with a user's input, checked by the
''' rows left in the cabinet's database.
''' </summary>
Public Class DatabaseWindowTests
    Implements IClassFixture(Of DatabaseWindowFixture)

    ''' <summary>
    ''' With IClassFixture, xUnit builds one DatabaseWindowFixture for the class and passes it to
    ''' each test's constructor, so tests share the ini and folder while DbWindow gives each new
    ''' databases.
    ''' </summary>
    Private ReadOnly oFix As DatabaseWindowFixture

    Public Sub New(ByVal iFix As DatabaseWindowFixture)
        oFix = iFix
    End Sub

    ''' <summary>
    ''' Keys 1 to n, named Key1 to Keyn with an empty second name; n of 0 adds none.
    ''' </summary>
    Private Shared Sub SeedKeys(ByVal oDB As KW_DB_Mgr, ByVal n As Integer)
        For i As Integer = 1 To n
            Dim oKey As New DB_Key_Record With {.mKeyNo = i, .mKeyName = "Key" & i, .mKeyName2 = ""}
            oDB.StoreKey(oKey, True)
        Next
    End Sub

    Private Shared Sub SeedUser(ByVal oDB As KW_DB_Mgr, ByVal iID As Integer, ByVal sFName As String)
        ' Seeded users differ only in ID and first name, so the first name tells them apart in
        ' assertions.
        Dim oUser As New DB_User_Record With {.mUserID = iID, .mUserFName = sFName, .mUserLName = "Cab", .mUserPIN = 1234, .mUserAccessLevel = 3,
            .mUserStartDate = #1/1/1900#, .mUserEndDate = #1/1/1900#}
        oDB.StoreUser(oUser, True)
    End Sub

    ''' <summary>
    ''' IDs 0, 1 and 3 are taken, so the editor proposes 2; once 2 is saved the lowest free ID is 4,
    ''' which the last check reads from the still open editor.
    ''' </summary>
    <Fact>
    Public Sub Users_AddWithKeyRestrictionAndPersonalInfo()
        Using w As New DbWindow(oFix, Sub(oDB)
                                          SeedKeys(oDB, 3)
                                          SeedUser(oDB, 0, "Zero")
                                          SeedUser(oDB, 1, "One")
                                          SeedUser(oDB, 3, "Three")
                                          oDB.StoreTZ(New DB_TZ_Record With {.mTZ_No = 4, .mTZName = "Day", .mStartHr = 8, .mEndHr = 17}, True)
                                      End Sub)
            w.Click("CmdAdd")
            Dim u As frmDBUserInt = DbWindow.Open(Of frmDBUserInt)()
            ' The new user gets the lowest free ID.
            Assert.Equal("2", DbWindow.Txt(u, "txtUserID").Text)
            DbWindow.Txt(u, "txtFName").Text = "Ada"
            DbWindow.Txt(u, "txtLastName").Text = "Lovelace"
            DbWindow.Txt(u, "txtPIN").Text = "4321"
            ' The level combo holds strings, so the item is "4", not the number 4.
            DbWindow.Ctl(Of ComboBox)(u, "CmbUserLevel").SelectedItem = "4"
            DbWindow.Ctl(Of RadioButton)(u, "KeyRestFlag").Checked = True
            ' Every seeded key is listed as a four-digit number; Items(1) is "0002", which is why
            ' the restriction row carries KeyGrpNo 2.
            Assert.Equal({"0001", "0002", "0003"}, DbWindow.Ctl(Of ListView)(u, "LvwGrpKey").Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray())
            DbWindow.Ctl(Of ListView)(u, "LvwGrpKey").Items(1).Checked = True
            Dim oTZ As ComboBox = DbWindow.Ctl(Of ComboBox)(u, "CombTZ")
            ' Index 1 is expected to give time zone 4, the only one seeded, as the TZNo check
            ' shows.
            oTZ.SelectedIndex = 1
            ' With Dow0 and Dow6 cleared, the stored DOW of 62 is bits 1 to 5 set: 2+4+8+16+32 =
            ' 62, or 127 less 1 and 64.
            DbWindow.Ctl(Of CheckBox)(u, "Dow0").Checked = False
            DbWindow.Ctl(Of CheckBox)(u, "Dow6").Checked = False
            ' The restriction is added and the info tab's values stored through BtnInfoUpdate
            ' before CmdUpdate saves the user itself.
            DbWindow.ClickOn(u, "CmdRestAdd")
            DbWindow.Ctl(Of TabControl)(u, "UserTab").SelectedTab = DbWindow.Ctl(Of TabPage)(u, "tbinfo")
            DbWindow.Ctl(Of TextBox)(u, "txt1").Text = "Lab 7"
            DbWindow.Ctl(Of TextBox)(u, "txtComment").Text = "Night shift"
            DbWindow.ClickOn(u, "BtnInfoUpdate")
            DbWindow.ClickOn(u, "CmdUpdate")

            Dim oRow As DataRow = w.Rows("SELECT * FROM Users_Mod WHERE UserID=2")(0)
            Assert.Equal("Ada", oRow("UserFName"))
            Assert.Equal(4321, CInt(oRow("UserPIN")))
            Assert.Equal(4, CInt(oRow("UserAccessLevel")))
            Assert.True(CBool(oRow("RestKeyFlag")))
            ' ModType records the save as an add.
            Assert.Equal(CInt(KW_DB_Mgr.DBModType.AddNew), CInt(oRow("ModType")))
            oRow = w.Rows("SELECT * FROM Restrictions_Mod WHERE RestUID=2")(0)
            Assert.Equal(2, CInt(oRow("KeyGrpNo")))
            Assert.True(CBool(oRow("KeyFlag")))
            Assert.Equal(4, CInt(oRow("TZNo")))
            Assert.Equal(62, CInt(oRow("DOW")))
            ' One RestNodes_Mod row for the single restriction added.
            Assert.Equal(1, w.Rows("SELECT * FROM RestNodes_Mod WHERE UID=2").Count)
            oRow = w.Rows("SELECT * FROM UsersInfo WHERE UID=2")(0)
            Assert.Equal("Lab 7", oRow("Field1"))
            ' txt1 fills Field1 and txtComment fills Field11.
            Assert.Equal("Night shift", oRow("Field11"))
            ' The window lists the new user; the editor stays open for the next one.
            Assert.Contains("0002", w.Texts("lvwUser"))
            Assert.Equal("4", DbWindow.Txt(u, "txtUserID").Text)
        End Using
    End Sub

    <Fact>
    Public Sub Users_EditAndDelete()
        ' User 5 also gets an info row, so the delete can be seen removing it.
        Using w As New DbWindow(oFix, Sub(oDB)
                                          SeedUser(oDB, 5, "Eve")
                                          ' UID first, then the eleven info field values; "Room 1"
                                          ' goes in the first.
                                          oDB.UserInfoModify(New String() {"5", "Room 1", "", "", "", "", "", "", "", "", "", ""})
                                      End Sub)
            w.Pick("lvwUser", "0005")
            Dim u As frmDBUserInt = DbWindow.Open(Of frmDBUserInt)()
            Assert.Equal("Eve", DbWindow.Txt(u, "txtFName").Text)
            DbWindow.Txt(u, "txtLastName").Text = "Edited"
            ' Restrictions are switched off before saving; only the last name and ModType are
            ' checked afterwards.
            DbWindow.Ctl(Of CheckBox)(u, "ckRest").Checked = False
            DbWindow.ClickOn(u, "CmdUpdate")
            Dim oRow As DataRow = w.Rows("SELECT * FROM Users_Mod WHERE UserID=5")(0)
            Assert.Equal("Edited", oRow("UserLName"))
            Assert.Equal(CInt(KW_DB_Mgr.DBModType.Update), CInt(oRow("ModType")))
            ' After an edit the editor closes, unlike after an add, where it stays open for the
            ' next user.
            Assert.Empty(Application.OpenForms.OfType(Of frmDBUserInt))

            w.Pick("lvwUser", "0005")
            u = DbWindow.Open(Of frmDBUserInt)()
            ' The user row stays in Users_Mod with ModType Delete, while its UsersInfo row is
            ' removed.
            DbWindow.ClickOn(u, "BtnDel")
            Assert.Equal(CInt(KW_DB_Mgr.DBModType.Delete), CInt(w.Rows("SELECT ModType FROM Users_Mod WHERE UserID=5")(0)(0)))
            Assert.Equal(0, w.Rows("SELECT * FROM UsersInfo WHERE UID=5").Count)
        End Using
    End Sub

    <Fact>
    Public Sub Users_CardData_StoredForTheChosenCardType()
        Using w As New DbWindow(oFix, Sub(oDB) SeedUser(oDB, 8, "Card"))
            w.Pick("lvwUser", "0008")
            Dim u As frmDBUserInt = DbWindow.Open(Of frmDBUserInt)()
            DbWindow.Ctl(Of TabControl)(u, "UserTab").SelectedTab = DbWindow.Ctl(Of TabPage)(u, "tbCardInfo")
            ' The card type's enum value is used as the combo index, so the enum order matches the
            ' combo's item order.
            DbWindow.Ctl(Of ComboBox)(u, "CardTypeCombo").SelectedIndex = CardInfo.UserCardType.Standard_26BitWeigand
            Assert.True(DbWindow.Ctl(Of GroupBox)(u, "CardImport_GB").Visible)
            DbWindow.Txt(u, "FC_txt").Text = "12"
            DbWindow.Txt(u, "CardID_txt").Text = "345"
            ' CardInfoUpdate_cmd writes the card fields to Users_Mod without CmdUpdate being
            ' clicked.
            DbWindow.ClickOn(u, "CardInfoUpdate_cmd")
            Dim oRow As DataRow = w.Rows("SELECT * FROM Users_Mod WHERE UserID=8")(0)
            Assert.True(CBool(oRow("CardAccessFlag")))
            Assert.Equal(26, CInt(oRow("UserCardData9")))
            ' The 26-bit frame: a parity bit, facility code 12 and card number 345, a parity bit.
            Dim lFrame As Long = CLng(oRow("UserCardData5")) << 24 Or CLng(oRow("UserCardData6")) << 16 Or CLng(oRow("UserCardData7")) << 8 Or CLng(oRow("UserCardData8"))
            Assert.Equal(12L * 65536 + 345, (lFrame >> 1) And &HFFFFFFL)
            ' The card save leaves the user's other fields as they were.
            Assert.Equal("Card", oRow("UserFName"))
        End Using
    End Sub

    <Fact>
    Public Sub Users_SavedAndDeletedOnSeveralCabinets()
        ' No seed, so the new user gets ID 0 in both cabinets.
        Using w As New DbWindow(oFix)
            ' The cabinet selector, for the save and the delete: every cabinet ticked, then OK.
            For n As Integer = 1 To 2
                ' Two handlers are queued, one for the selector the save opens and one for the
                ' delete's; each also checks that both cabinets are listed.
                w.Dialogs.OnForm(Of frmMultipleKWSelector)(Sub(oDialog)
                                                               Dim oList As ListView = DbWindow.Ctl(Of ListView)(oDialog, "lvwDatabaseName")
                                                               Assert.Equal({"KW1", "KW2"}, oList.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).OrderBy(Function(t) t).ToArray())
                                                               For Each oItem As ListViewItem In oList.Items
                                                                   oItem.Checked = True
                                                               Next
                                                               DbWindow.ClickOn(oDialog, "OK_Cmd")
                                                           End Sub)
            Next
            w.Click("CmdAdd")
            Dim u As frmDBUserInt = DbWindow.Open(Of frmDBUserInt)()
            DbWindow.Txt(u, "txtFName").Text = "Both"
            DbWindow.Txt(u, "txtPIN").Text = "1111"
            DbWindow.Ctl(Of ComboBox)(u, "CmbUserLevel").SelectedItem = "2"
            ' With this box ticked the save goes through the cabinet selector.
            DbWindow.Ctl(Of CheckBox)(u, "MultipleKW_UpdateCb").Checked = True
            DbWindow.ClickOn(u, "CmdUpdate")
            For Each sKW As String In {"KW1", "KW2"}
                Assert.Equal("Both", w.Rows("SELECT UserFName FROM Users_Mod WHERE UserID=0", sKW)(0)(0))
            Next

            ' Picking user 0 loads it into the editor left open after the add, so u still refers
            ' to that editor.
            w.Pick("lvwUser", "0000")
            DbWindow.Ctl(Of CheckBox)(u, "MultipleKW_UpdateCb").Checked = True
            DbWindow.ClickOn(u, "BtnDel")
            For Each sKW As String In {"KW1", "KW2"}
                ' The delete marks the row in both cabinets, not only in KW1.
                Assert.Equal(CInt(KW_DB_Mgr.DBModType.Delete), CInt(w.Rows("SELECT ModType FROM Users_Mod WHERE UserID=0", sKW)(0)(0)))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub Users_ExistingOrMissingID_Refused()
        ' Only user 1 exists, so the editor proposes ID 0.
        Using w As New DbWindow(oFix, Sub(oDB) SeedUser(oDB, 1, "One"))
            w.Click("CmdAdd")
            Dim u As frmDBUserInt = DbWindow.Open(Of frmDBUserInt)()
            Assert.Equal("0", DbWindow.Txt(u, "txtUserID").Text)
            DbWindow.Txt(u, "txtUserID").Text = "1"
            Dim e As New System.ComponentModel.CancelEventArgs
            ' Validating is raised as leaving the box would; a taken ID cancels it and empties the
            ' box.
            DbWindow.Raise(DbWindow.Txt(u, "txtUserID"), "OnValidating", e)
            Assert.True(e.Cancel)
            Assert.Equal("", DbWindow.Txt(u, "txtUserID").Text)
            DbWindow.Txt(u, "txtFName").Text = "Dup"
            DbWindow.Txt(u, "txtPIN").Text = "1111"
            DbWindow.Ctl(Of ComboBox)(u, "CmbUserLevel").SelectedItem = "2"
            DbWindow.ClickOn(u, "CmdUpdate")
            ' With the ID box empty the save is refused: two messages have been shown by then and
            ' Users_Mod has no row.
            Assert.Equal(2, w.Dialogs.Messages.Count)
            Assert.Equal(0, w.Rows("SELECT * FROM Users_Mod").Count)
        End Using
    End Sub

    <Fact>
    Public Sub Keys_EditNameAccessSkrAndNote_LeavesTheChangeForTheCabinet()
        Using w As New DbWindow(oFix, Sub(oDB) SeedKeys(oDB, 3))
            w.Tab("tbgKeys")
            w.Pick("LvwKeys", "0002")
            Assert.Equal("Key2", w.Ctl(Of TextBox)("txtKeyName").Text)
            ' Seeded keys open with single access chosen.
            Assert.True(w.Ctl(Of RadioButton)("Single_rad").Checked)
            w.Ctl(Of TextBox)("txtKeyName").Text = "Front door"
            w.Ctl(Of RadioButton)("Trip_rad").Checked = True
            w.Ctl(Of CheckBox)("SKR_Cb").Checked = True
            ' The SKR enum value is used as the combo index.
            w.Ctl(Of ComboBox)("SKR_Combo").SelectedIndex = DB_Key_Record.SKRType.Dept_SecureMode
            w.Ctl(Of CheckBox)("KeyNote_Cb").Checked = True
            w.Click("BtnKeyUpdate")
            Dim oRow As DataRow = w.Rows("SELECT * FROM Keys_Mod WHERE KeyNo=2")(0)
            Assert.Equal("Front door", oRow("KeyName"))
            Assert.Equal(CInt(DB_Key_Record.KeyAccessType.TripleUserAccess), CInt(oRow("KeyAccess")))
            Assert.Equal(CInt(DB_Key_Record.SKRType.Dept_SecureMode), CInt(oRow("SKRType")))
            Assert.True(CBool(oRow("SKREnable")))
            ' KeyNote_Cb's state is stored in Reserved3.
            Assert.True(CBool(oRow("Reserved3")))
            Assert.Equal(CInt(KW_DB_Mgr.DBModType.Update), CInt(oRow("ModType")))

            ' Opened again, the key shows what was saved; with secure release switched off it is
            ' saved deactivated and not enabled.
            w.Pick("LvwKeys", "0002")
            Assert.True(w.Ctl(Of RadioButton)("Trip_rad").Checked)
            Assert.True(w.Ctl(Of CheckBox)("SKR_Cb").Checked)
            Assert.Equal(CInt(DB_Key_Record.SKRType.Dept_SecureMode), w.Ctl(Of ComboBox)("SKR_Combo").SelectedIndex)
            ' With SKR_Cb cleared the key is saved as Deactivated even though the combo still
            ' shows Dept_SecureMode.
            w.Ctl(Of CheckBox)("SKR_Cb").Checked = False
            w.Click("BtnKeyUpdate")
            oRow = w.Rows("SELECT * FROM Keys_Mod WHERE KeyNo=2")(0)
            Assert.Equal(CInt(DB_Key_Record.SKRType.Deactivated), CInt(oRow("SKRType")))
            Assert.False(CBool(oRow("SKREnable")))
        End Using
    End Sub

    <Fact>
    Public Sub Keys_ABFlavour_StockNumberMustBeFree()
        ' KP_Mode is written before the window is built, so the window starts in the AB flavour;
        ' the Finally writes 0 back for the other tests sharing the ini, also when an assertion
        ' fails.
        oFix.SetIni("Key-Pro", "KP_Mode", CStr(CInt(KeyProParams.KW_Flavor.AB)))
        Try
            Using w As New DbWindow(oFix, Sub(oDB)
                                              For i As Integer = 1 To 2
                                                  ' Each key gets a stock number in KeyName2: "S-1"
                                                  ' and "S-2".
                                                  oDB.StoreKey(New DB_Key_Record With {.mKeyNo = i, .mKeyName = "Key" & i, .mKeyName2 = "S-" & i}, True)
                                              Next
                                          End Sub)
                w.Tab("tbgKeys")
                ' In this flavour the key list shows stock numbers instead of key numbers.
                Assert.Equal({"S-1", "S-2"}, w.Texts("LvwKeys"))
                w.Pick("LvwKeys", "S-2")
                Assert.Equal("S-2", w.Ctl(Of TextBox)("txtStockNo").Text)
                w.Ctl(Of TextBox)("txtStockNo").Text = "S-1"
                w.Click("BtnKeyUpdate")
                ' S-1 already belongs to key 1: one message and nothing in Keys_Mod; the free S-9
                ' then saves and replaces S-2 in the list.
                Assert.Single(w.Dialogs.Messages)
                Assert.Equal(0, w.Rows("SELECT * FROM Keys_Mod").Count)
                w.Ctl(Of TextBox)("txtStockNo").Text = "S-9"
                w.Click("BtnKeyUpdate")
                Assert.Equal("S-9", w.Rows("SELECT KeyName2 FROM Keys_Mod WHERE KeyNo=2")(0)(0))
                Assert.Equal({"S-1", "S-9"}, w.Texts("LvwKeys"))
            End Using
        Finally
            oFix.SetIni("Key-Pro", "KP_Mode", "0")
        End Try
    End Sub

    <Fact>
    Public Sub KeyAuthorizations_NewSaveEditDelete_ForTheSelectedKey()
        ' An authorization with ID 5 is seeded on another key (the KeyID=1 count shows it is not
        ' on key 1), so new IDs continue after 5 although key 1 has none.
        Using w As New DbWindow(oFix, Sub(oDB)
                                          SeedKeys(oDB, 3)
                                          oDB.UpdateKeyAuthorization(New Object() {5, "Ann", "Other", "555", 3})
                                      End Sub)
            w.Tab("tbgKeys")
            w.Pick("LvwKeys", "0001")
            ' Authorizations are on TabPage3 of the key's info tabs.
            w.Tab("TabPage3", "KeyInfo_TabCtrl")
            w.Click("ButKeyAuthNew")
            w.Ctl(Of TextBox)("txtKeyAuthFName").Text = "Bob"
            w.Ctl(Of TextBox)("txtKeyAuthLName").Text = "Smith"
            w.Ctl(Of TextBox)("txtKeyAuthPhone").Text = "123"
            w.Click("ButKeyAuthSave")
            w.Click("ButKeyAuthNew")
            w.Ctl(Of TextBox)("txtKeyAuthFName").Text = "Cy"
            w.Click("ButKeyAuthSave")
            ' New entries take the IDs after the highest one.
            Dim oRows As DataRowCollection = w.Rows("SELECT * FROM KeyAuthorizations WHERE KeyID=1 ORDER BY ID")
            Assert.Equal(2, oRows.Count)
            Assert.Equal({6, 7}, {CInt(oRows(0)("ID")), CInt(oRows(1)("ID"))})
            Assert.Equal("Smith", oRows(0)("LName"))
            Assert.Equal(2, w.Ctl(Of ListView)("LvwAuthrization").Items.Count)

            Dim oList As ListView = w.Ctl(Of ListView)("LvwAuthrization")
            ' Setting Selected without a click already fills the edit boxes: the phone box shows
            ' 123.
            oList.Items.Cast(Of ListViewItem).Single(Function(i) i.Text = "Bob").Selected = True
            Assert.Equal("123", w.Ctl(Of TextBox)("txtKeyAuthPhone").Text)
            w.Ctl(Of TextBox)("txtKeyAuthPhone").Text = "999"
            ' Saving with an entry selected updates ID 6 in place rather than adding another.
            w.Click("ButKeyAuthSave")
            Assert.Equal("999", w.Rows("SELECT Phone FROM KeyAuthorizations WHERE ID=6")(0)(0))

            oList.Items.Cast(Of ListViewItem).Single(Function(i) i.Text = "Cy").Selected = True
            w.Click("ButKeyAuthDelete")
            ' Three rows before the delete (the seeded one, Bob and Cy), two after; the seeded one
            ' on the other key is kept.
            Assert.Equal(2, w.Rows("SELECT * FROM KeyAuthorizations").Count)
            Assert.Equal(0, w.Rows("SELECT * FROM KeyAuthorizations WHERE ID=7").Count)
            Assert.Equal({"Bob"}, w.Texts("LvwAuthrization"))
        End Using
    End Sub

    <Fact>
    Public Sub Groups_NewEditDelete_WithKeysMovedBetweenTheLists()
        ' Group 3 is seeded with key 5 in its first slot and the UNUSED release type.
        Using w As New DbWindow(oFix, Sub(oDB)
                                          SeedKeys(oDB, 5)
                                          Dim oGrp As New DB_Group_Record With {.mGrpNo = 3, .mGrpName = "Spare", .mGrpRelType = DB_Group_Record.GrpReleaseType.GROUP_RELEASE_UNUSED}
                                          oGrp.mGrpKeyList(0) = 5
                                          oDB.StoreGroup(oGrp, True)
                                      End Sub)
            w.Tab("tbgGroups")
            w.Click("cmdGrpNew")
            ' txtGrpNo is a combo with integer items, so the item is 7, not "7".
            w.Ctl(Of ComboBox)("txtGrpNo").SelectedItem = 7
            w.Ctl(Of TextBox)("txtGrpName").Text = "Night"
            w.Ctl(Of ComboBox)("CombGrpReleaseType").SelectedIndex = DB_Group_Record.GrpReleaseType.GROUP_RELEASE_NEXT_AVAILABLE_KEY
            ' Ticked rows move to the group's list on CmdLeft; unticked ones stay available.
            w.Tick("lvwAvKeys", "0002", "0004")
            w.Click("CmdLeft")
            Assert.Equal({"0002", "0004"}, w.Texts("lvwKeyList"))
            ' Key 5 is still offered although group 3 holds it.
            Assert.Equal({"0001", "0003", "0005"}, w.Texts("lvwAvKeys"))
            w.Click("CmdGrpSave")
            Dim oRow As DataRow = w.Rows("SELECT * FROM Groups_Mod WHERE GrpNo=7")(0)
            Assert.Equal("Night", oRow("GrpName"))
            Assert.Equal(CInt(KW_DB_Mgr.DBModType.AddNew), CInt(oRow("ModType")))
            ' The release type is stored in Reserved2.
            Assert.Equal(CInt(DB_Group_Record.GrpReleaseType.GROUP_RELEASE_NEXT_AVAILABLE_KEY), CInt(oRow("Reserved2")))
            Assert.Equal({2, 4}, w.Rows("SELECT KeyNo FROM GroupKeyLists_Mod WHERE GrpNo=7 ORDER BY KeyNo").Cast(Of DataRow).Select(Function(r) CInt(r(0))).ToArray())
            Assert.Contains("007", w.Texts("lvwGroups"))

            ' Edit: the group opens with its keys; one goes back, another comes in.
            w.Pick("lvwGroups", "007")
            Assert.Equal({"0002", "0004"}, w.Texts("lvwKeyList"))
            Assert.Equal(CInt(DB_Group_Record.GrpReleaseType.GROUP_RELEASE_NEXT_AVAILABLE_KEY), w.Ctl(Of ComboBox)("CombGrpReleaseType").SelectedIndex)
            w.Tick("lvwKeyList", "0004")
            ' cmdRight moves ticked rows from the group back to the available keys.
            w.Click("cmdRight")
            w.Tick("lvwAvKeys", "0005")
            w.Click("CmdLeft")
            w.Click("CmdGrpSave")
            Assert.Equal(CInt(KW_DB_Mgr.DBModType.Update), CInt(w.Rows("SELECT ModType FROM Groups_Mod WHERE GrpNo=7")(0)(0)))
            Assert.Equal({2, 5}, w.Rows("SELECT KeyNo FROM GroupKeyLists_Mod WHERE GrpNo=7 ORDER BY KeyNo").Cast(Of DataRow).Select(Function(r) CInt(r(0))).ToArray())

            ' A group from the cabinet opens with its committed key list, also with the release
            ' type the list has no entry for.
            w.Pick("lvwGroups", "003")
            Assert.Equal({"0005"}, w.Texts("lvwKeyList"))
            Assert.Equal("Spare", w.Ctl(Of TextBox)("txtGrpName").Text)

            w.Pick("lvwGroups", "007")
            w.Click("cmdGrpDelete")
            Assert.Equal(CInt(KW_DB_Mgr.DBModType.Delete), CInt(w.Rows("SELECT ModType FROM Groups_Mod WHERE GrpNo=7")(0)(0)))
            ' After the delete the group's edit box is hidden.
            Assert.False(w.Ctl(Of GroupBox)("GrpBoxGrp").Visible)
        End Using
    End Sub

    <Fact>
    Public Sub Groups_OverAHundredKeys_AreRefused()
        Using w As New DbWindow(oFix, Sub(oDB) SeedKeys(oDB, 101))
            w.Tab("tbgGroups")
            w.Click("cmdGrpNew")
            w.Ctl(Of ComboBox)("txtGrpNo").SelectedItem = 1
            w.Ctl(Of TextBox)("txtGrpName").Text = "All"
            For Each oItem As ListViewItem In w.Ctl(Of ListView)("lvwAvKeys").Items
                oItem.Checked = True
            Next
            w.Click("CmdLeft")
            w.Click("CmdGrpSave")
            ' All 101 keys are refused with one message and nothing written; moving 0101 back
            ' leaves 100, which saves.
            Assert.Single(w.Dialogs.Messages)
            Assert.Equal(0, w.Rows("SELECT * FROM Groups_Mod").Count)
            w.Tick("lvwKeyList", "0101")
            w.Click("cmdRight")
            w.Click("CmdGrpSave")
            Assert.Equal(100, w.Rows("SELECT * FROM GroupKeyLists_Mod WHERE GrpNo=1").Count)
        End Using
    End Sub

    <Fact>
    Public Sub Reasons_AddUpdateDelete()
        Using w As New DbWindow(oFix)
            w.Tab("tbgNotes")
            w.Ctl(Of TextBox)("txtreason").Text = "Cleaning"
            w.Click("ButReasonAdd")
            w.Ctl(Of TextBox)("txtreason").Text = "Repair"
            w.Click("ButReasonAdd")
            ' Reasons are numbered in two digits in the order added.
            Assert.Equal({"01", "02"}, w.Texts("LvwReason"))
            Dim oList As ListView = w.Ctl(Of ListView)("LvwReason")
            ' Selecting a reason fills txtreason with its text.
            oList.Items.Cast(Of ListViewItem).Single(Function(i) i.Text = "01").Selected = True
            Assert.Equal("Cleaning", w.Ctl(Of TextBox)("txtreason").Text)
            w.Ctl(Of TextBox)("txtreason").Text = "Deep cleaning"
            w.Click("ButReasonUpdate")
            oList.Items.Cast(Of ListViewItem).Single(Function(i) i.Text = "02").Selected = True
            w.Click("ButReasonDelete")
            ' Reasons are kept in KW_Static under StaticVarID 2, with the number in N5 and the
            ' text in S1; after deleting 02 only 01 is left, with its new text.
            Dim oRows As DataRowCollection = w.Rows("SELECT N5, S1 FROM KW_Static WHERE StaticVarID=2")
            Assert.Equal(1, oRows.Count)
            Assert.Equal(1, CInt(oRows(0)("N5")))
            Assert.Equal("Deep cleaning", oRows(0)("S1"))
            Assert.Equal({"01"}, w.Texts("LvwReason"))
        End Using
    End Sub

    <Fact>
    Public Sub TimeZonesAndDurations_NewEditDelete()
        Using w As New DbWindow(oFix)
            w.Tab("tbgTZs")
            w.Click("CmdTZNew")
            ' Index 0 is the first free number: 1 on the first save, then 2 once 1 is used.
            w.Ctl(Of ComboBox)("cobTZNo").SelectedIndex = 0
            w.Ctl(Of TextBox)("txtTZName").Text = "Day"
            w.Ctl(Of DateTimePicker)("DTStart").Value = Today.AddHours(8)
            ' 17.5 hours gives 17:30, stored as EndHr 17 and EndMin 30.
            w.Ctl(Of DateTimePicker)("DTEnd").Value = Today.AddHours(17.5)
            w.Click("cmdTZSave")
            ' With ckTD ticked the entry is a duration: UpDwHour and UpDwMin land in EndHr and
            ' EndMin and TypeTimeDuration is set.
            w.Ctl(Of CheckBox)("ckTD").Checked = True
            w.Ctl(Of ComboBox)("cobTZNo").SelectedIndex = 0
            w.Ctl(Of TextBox)("txtTZName").Text = "Short"
            w.Ctl(Of NumericUpDown)("UpDwHour").Value = 2
            w.Ctl(Of NumericUpDown)("UpDwMin").Value = 15
            w.Click("cmdTZSave")
            Dim oRow As DataRow = w.Rows("SELECT * FROM TimeZones_Mod WHERE TZNo=1")(0)
            Assert.Equal({8, 0, 17, 30}, {CInt(oRow("StartHr")), CInt(oRow("StartMin")), CInt(oRow("EndHr")), CInt(oRow("EndMin"))})
            Assert.False(CBool(oRow("TypeTimeDuration")))
            oRow = w.Rows("SELECT * FROM TimeZones_Mod WHERE TZNo=2")(0)
            Assert.True(CBool(oRow("TypeTimeDuration")))
            Assert.Equal({2, 15}, {CInt(oRow("EndHr")), CInt(oRow("EndMin"))})
            ' Time zones and durations are listed apart.
            Assert.Equal({"01"}, w.Texts("lvwTZs"))
            Assert.Equal({"02"}, w.Texts("lvwTDs"))

            w.Pick("lvwTZs", "01")
            ' DTEnd shows the saved end time as "17:30".
            Assert.Equal("17:30", w.Ctl(Of DateTimePicker)("DTEnd").Text)
            w.Ctl(Of TextBox)("txtTZName").Text = "Day shift"
            w.Click("cmdTZSave")
            Assert.Equal("Day shift", w.Rows("SELECT TZName FROM TimeZones_Mod WHERE TZNo=1")(0)(0))
            w.Pick("lvwTDs", "02")
            ' The deleted duration stays in TimeZones_Mod marked Delete.
            w.Click("CmdTZDel")
            Assert.Equal(CInt(KW_DB_Mgr.DBModType.Delete), CInt(w.Rows("SELECT ModType FROM TimeZones_Mod WHERE TZNo=2")(0)(0)))
        End Using
    End Sub

    <Fact>
    Public Sub KeyRing_NamedWithKeys_SavedAndShownAgain()
        Using w As New DbWindow(oFix, Sub(oDB) SeedKeys(oDB, 2))
            w.Tab("tbgKeys")
            w.Pick("LvwKeys", "0001")
            w.Tab("TabPage2", "KeyInfo_TabCtrl")
            w.Ctl(Of TextBox)("txtKeyRing").Text = "Ring A"
            ' The ring name is set first; every KeyRingKeys row saved afterwards carries it beside
            ' one key name.
            w.Click("BtnUpdateKR")
            For Each sName As String In {"Gate", "Shed"}
                w.Ctl(Of TextBox)("txtKRKeyName").Text = sName
                w.Click("BtnAddKRKey")
            Next
            w.Click("BtnKRSave")
            Dim oRows As DataRowCollection = w.Rows("SELECT KeyRingName, KRKeyName FROM KeyRingKeys WHERE KeyNo=1 ORDER BY KRKeyName")
            Assert.Equal(2, oRows.Count)
            Assert.Equal({"Ring A", "Gate", "Ring A", "Shed"}, {oRows(0)(0), oRows(0)(1), oRows(1)(0), oRows(1)(1)})

            ' Picking another key and coming back reloads the ring from the database into the
            ' tree: the ring node with its two keys.
            w.Pick("LvwKeys", "0002")
            w.Pick("LvwKeys", "0001")
            Dim oTree As TreeView = w.Ctl(Of TreeView)("trwKeyRing")
            Assert.Equal("Ring A", oTree.Nodes(0).Text)
            Assert.Equal(2, oTree.Nodes(0).Nodes.Count)
            ' The first child is Gate, added first, so removing it leaves Shed.
            oTree.SelectedNode = oTree.Nodes(0).Nodes(0)
            w.Click("BtnRemoveKRKey")
            w.Click("BtnKRSave")
            Assert.Equal("Shed", w.Rows("SELECT KRKeyName FROM KeyRingKeys WHERE KeyNo=1")(0)(0))
        End Using
    End Sub

    ''' <summary>
    ''' Bookings for key 1 and user 7, out and back on the same day; only the hours differ.
    ''' </summary>
    Private Shared Sub SeedReservation(ByVal oDB As KW_DB_Mgr, ByVal dDay As Date, ByVal iHrOut As Integer, ByVal iHrIn As Integer)
        oDB.UpdateReservation(New DB_Resv_Record With {.mResvKeyNo = 1, .mResvUserNo = 7, .mResvDateOut = dDay, .mResvDateIn = dDay,
            .mResvHrOut = iHrOut, .mResvHrIn = iHrIn}, True)
    End Sub

    ''' <summary>Fills the reservation screen (user first, then key) and saves.</summary>
    Private Shared Sub Reserve(ByVal w As DbWindow, ByVal dOut As Date, ByVal dIn As Date)
        Dim oUsers As ComboBox = w.Ctl(Of ComboBox)("CombRUser1")
        ' Items are texts beginning with the four-digit number; FindIndex gives -1 when none
        ' matches, which leaves nothing selected rather than failing here.
        oUsers.SelectedIndex = oUsers.Items.Cast(Of Object).ToList().FindIndex(Function(o) CStr(o).StartsWith("0007"))
        Dim oKeys As ComboBox = w.Ctl(Of ComboBox)("CombRKey1")
        oKeys.SelectedIndex = oKeys.Items.Cast(Of Object).ToList().FindIndex(Function(o) CStr(o).StartsWith("0001"))
        ' Dates and times have separate pickers: the date pickers get the day only, the time
        ' pickers the full value, whose hour is stored.
        w.Ctl(Of DateTimePicker)("dtReservStart").Value = dOut.Date
        w.Ctl(Of DateTimePicker)("dtReservEnd").Value = dIn.Date
        w.Ctl(Of DateTimePicker)("TimeOutPicker").Value = dOut
        w.Ctl(Of DateTimePicker)("TimeInPicker").Value = dIn
        w.Click("ButRSave")
    End Sub

    <Fact>
    Public Sub Reservations_NewEditDelete()
        Using w As New DbWindow(oFix, Sub(oDB)
                                          SeedKeys(oDB, 2)
                                          SeedUser(oDB, 7, "Res")
                                      End Sub)
            w.Tab("tbgReservation")
            ' Over the turn of the year: 30 December to 2 January.
            Dim dStart As Date = New Date(Today.AddDays(2).Year, 12, 30)
            Reserve(w, dStart.AddHours(9), dStart.AddDays(3).AddHours(11))
            Dim oRow As DataRow = w.Rows("SELECT * FROM Reservations")(0)
            Assert.Equal({1, 7, 9, 11}, {CInt(oRow("RKeyNo")), CInt(oRow("RUserNo")), CInt(oRow("RHrOut")), CInt(oRow("RHrIn"))})
            ' The return date is read back by its date part: three days after the start.
            Assert.Equal(dStart.AddDays(3), CDate(oRow("RDateIn")).Date)
            Assert.Equal(1, CInt(oRow("RStatus")))
            Assert.Single(w.Ctl(Of ListView)("LvwReservations").Items)

            ' Reservation rows are listed by their ReservationNo.
            w.Pick("LvwReservations", CStr(oRow("ReservationNo")))
            ' Only the hour of TimeInPicker is checked: 12 becomes RHrIn.
            w.Ctl(Of DateTimePicker)("TimeInPicker").Value = dStart.AddHours(12)
            w.Click("ButRSave")
            oRow = w.Rows("SELECT * FROM Reservations")(0)
            Assert.Equal(12, CInt(oRow("RHrIn")))

            w.Pick("LvwReservations", CStr(oRow("ReservationNo")))
            w.Click("ButRDel")
            Assert.Equal(0, w.Rows("SELECT * FROM Reservations").Count)
        End Using
    End Sub

    <Fact>
    Public Sub Reservations_OverlappingTheSameKey_Refused()
        Dim dDay As Date = Today.AddDays(2)
        Using w As New DbWindow(oFix, Sub(oDB)
                                          SeedKeys(oDB, 2)
                                          SeedUser(oDB, 7, "Res")
                                          SeedReservation(oDB, dDay, 8, 9)
                                          SeedReservation(oDB, dDay, 15, 16)
                                      End Sub)
            w.Tab("tbgReservation")
            ' Between the two, with the 30-minute buffer after each return.
            Reserve(w, dDay.AddHours(10), dDay.AddHours(14))
            Assert.Equal(3, w.Rows("SELECT * FROM Reservations").Count)
            ' Returned 14:50, less than 30 minutes before the next booking goes out.
            Reserve(w, dDay.AddHours(11), dDay.AddHours(14).AddMinutes(50))
            Assert.Equal(3, w.Rows("SELECT * FROM Reservations").Count)
            ' The count stays at three, so nothing was stored; the last message equals the
            ' program's text under "3734" with trailing spaces dropped.
            Assert.Equal(Text("3734").TrimEnd(), w.Dialogs.Messages.Last())
            ' The next day at the first booking's hours: another date, so the key is free.
            Reserve(w, dDay.AddDays(1).AddHours(8), dDay.AddDays(1).AddHours(9))
            Assert.Equal(4, w.Rows("SELECT * FROM Reservations").Count)
        End Using
    End Sub

    ''' <summary>
    ''' Types the path into the open-file dialog's "File name:" box and presses Open.
    ''' </summary>
    Private Shared Sub ChooseFile(ByVal oDialog As Form, ByVal sPath As String)
        ' The file-name box is found by position: the label with text "File name:", then the combo
        ' box whose Top is nearest the label's; Single needs these English captions to find
        ' exactly one label and one Open button.
        Dim oLabel As Control = oDialog.Controls.Cast(Of Control).Single(Function(c) c.Text = "File name:")
        Dim oName As ComboBox = oDialog.Controls.OfType(Of ComboBox).OrderBy(Function(c) Math.Abs(c.Top - oLabel.Top)).First()
        oName.Text = sPath
        oDialog.Controls.OfType(Of Button).Single(Function(c) c.Text = "Open").PerformClick()
    End Sub

    <Fact>
    Public Sub ImportUsers_FromCsv()
        ' Written in the cabinet folder, so the fixture's Dispose removes it.
        Dim sFile As String = IO.Path.Combine(oFix.ConfigPath, "users.csv")
        IO.File.WriteAllLines(sFile, {
            "ID,First,Last,PIN,Level,Rest,Multi,Card,Bio,Emer,OneTime,Instant,Dept,Info1,Info2",
            "12,Ian,Import,5555,3,False,1,True,,,,,2,Lab 9,Ext 42",
            "13,Ivy,Import,,9,,,,,,,,,,",
            "x,not,a user"})
        ' User 13 already exists as "Old", so the import must update it.
        Using w As New DbWindow(oFix, Sub(oDB) SeedUser(oDB, 13, "Old"))
            ' The handler is queued before the menu click that opens the file dialog.
            w.Dialogs.OnForm(Of Form)(Sub(oDialog) ChooseFile(oDialog, sFile))
            w.Ctl(Of MenuItem)("MenuImport").PerformClick()
            Dim oRow As DataRow = w.Rows("SELECT * FROM Users_Mod WHERE UserID=12")(0)
            Assert.Equal({"Ian", "Import"}, {oRow("UserFName"), oRow("UserLName")})
            Assert.Equal({5555, 3, 2}, {CInt(oRow("UserPIN")), CInt(oRow("UserAccessLevel")), CInt(oRow("DeptID"))})
            Assert.True(CBool(oRow("CardAccessFlag")))
            Assert.Equal(CInt(KW_DB_Mgr.DBModType.AddNew), CInt(oRow("ModType")))
            ' Info1 and Info2 go to Field1 and Field2 of UsersInfo.
            Assert.Equal({"Lab 9", "Ext 42"}, {w.Rows("SELECT Field1 FROM UsersInfo WHERE UID=12")(0)(0), w.Rows("SELECT Field2 FROM UsersInfo WHERE UID=12")(0)(0)})
            ' An existing user is updated; empty PIN and a level above 5 take their defaults.
            oRow = w.Rows("SELECT * FROM Users_Mod WHERE UserID=13")(0)
            Assert.Equal({"Ivy", "9999", "4", "3"}, {oRow("UserFName"), CStr(oRow("UserPIN")), CStr(oRow("UserAccessLevel")), CStr(oRow("ModType"))})
            ' Only two rows: the line starting with "x" adds nothing.
            Assert.Equal(2, w.Rows("SELECT * FROM Users_Mod").Count)
            Assert.Contains("0012", w.Texts("lvwUser"))
        End Using
    End Sub

    <Fact>
    Public Sub ImportCardData_FromCsv_ConfirmSkipConfirmAll()
        Dim sFile As String = IO.Path.Combine(oFix.ConfigPath, "cards.csv")
        ' Four cards; user 99 is not in the cabinet.
        IO.File.WriteAllLines(sFile, {"UID,Card,Facility", "20,100,5", "21,101,5", "99,102,5", "22,103,5"})
        Using w As New DbWindow(oFix, Sub(oDB)
                                          For i As Integer = 20 To 22
                                              ' Biometric flags are set in the seed; the checks
                                              ' afterwards show the card import keeps them.
                                              oDB.StoreUser(New DB_User_Record With {.mUserID = i, .mUserFName = "C" & i, .mUserPIN = 1, .mUserAccessLevel = 2,
                                                  .mBiometricAccessFlag = True, .mBiometric_PC_AccessFlag = True, .mUserStartDate = #1/1/1900#, .mUserEndDate = #1/1/1900#}, True)
                                          Next
                                      End Sub)
            w.Dialogs.OnForm(Of Form)(Sub(oDialog) ChooseFile(oDialog, sFile))
            w.Ctl(Of MenuItem)("MenuItem3").PerformClick()
            Dim f As KPImportMain = DbWindow.Open(Of KPImportMain)()
            ' KW_Combo is a ListBox; the cabinet is chosen by its name.
            DbWindow.Ctl(Of ListBox)(f, "KW_Combo").SelectedItem = "KW1"
            ' Search_cmd opens the file dialog, answered by the queued handler, and puts the
            ' chosen path in SourcePath_txt.
            DbWindow.ClickOn(f, "Search_cmd")
            Assert.Equal(sFile, DbWindow.Txt(f, "SourcePath_txt").Text)
            ' Card type index 1 ends up as 26 in UserCardData9.
            DbWindow.Ctl(Of ComboBox)(f, "CardTypeCombo").SelectedIndex = 1
            DbWindow.ClickOn(f, "Continue_Cmd")
            ' User 99 is not in the cabinet: told, and left out.
            Assert.Single(w.Dialogs.Messages)
            Assert.Equal("20", DbWindow.Txt(f, "UID_txt").Text)
            ' Confirm writes user 20 and moves to 21; Skip passes 21 without writing; with
            ' ConfirmAll ticked, Confirm writes 22 and the window closes.
            DbWindow.ClickOn(f, "Confirm_Cmd")
            Assert.Equal("21", DbWindow.Txt(f, "UID_txt").Text)
            DbWindow.ClickOn(f, "Skip_cmd")
            DbWindow.Ctl(Of CheckBox)(f, "ConfirmAll_CB").Checked = True
            DbWindow.ClickOn(f, "Confirm_Cmd")
            Assert.Empty(Application.OpenForms.OfType(Of KPImportMain))

            ' Only 20 and 22 were written.
            Assert.Equal({20, 22}, w.Rows("SELECT UserID FROM Users_Mod ORDER BY UserID").Cast(Of DataRow).Select(Function(r) CInt(r(0))).ToArray())
            For Each oRow As DataRow In w.Rows("SELECT * FROM Users_Mod")
                Assert.True(CBool(oRow("CardAccessFlag")))
                Assert.Equal(26, CInt(oRow("UserCardData9")))
                Assert.True(CBool(oRow("BiometricAccessFlag")))
                Assert.True(CBool(oRow("BioPCAccessFlag")))
            Next

            ' A source path typed wrong: told, and the window stays.
            w.Ctl(Of MenuItem)("MenuItem3").PerformClick()
            f = DbWindow.Open(Of KPImportMain)()
            DbWindow.Ctl(Of ListBox)(f, "KW_Combo").SelectedItem = "KW1"
            DbWindow.Txt(f, "SourcePath_txt").Text = sFile & ".gone"
            DbWindow.Ctl(Of ComboBox)(f, "CardTypeCombo").SelectedIndex = 1
            DbWindow.ClickOn(f, "Continue_Cmd")
            ' The message starts with the program's text under "3004"; the window stays open, so
            ' the test closes it.
            Assert.StartsWith(Text("3004"), w.Dialogs.Messages.Last)
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub BackupRestoreArchive_TheCabinetFile()
        ' One transaction is seeded so the archive can be seen taking it out of the cabinet.
        Using w As New DbWindow(oFix, Sub(oDB) Assert.NotNull(oDB.ExcuteScalar("INSERT INTO Transactions (KWTransactionNo, EventCode) VALUES (1, 5)")))
            Dim sBackup As String = IO.Path.Combine(oFix.BackupPath, "KW1.Bak")
            ' Deleted first, so its presence afterwards shows this backup wrote it.
            IO.File.Delete(sBackup)
            w.Ctl(Of MenuItem)("MenuDBBackup").PerformClick()
            Assert.True(IO.File.Exists(sBackup))

            w.Tab("tbgNotes")
            w.Ctl(Of TextBox)("txtreason").Text = "After the backup"
            w.Click("ButReasonAdd")
            ' The reason added after the backup is in KW_Static; restoring puts back the backed-up
            ' file without it, and the reason list is emptied too.
            Assert.Equal(1, w.Rows("SELECT * FROM KW_Static WHERE StaticVarID=2").Count)
            w.Ctl(Of MenuItem)("MenuDBRestore").PerformClick()
            Assert.Equal(0, w.Rows("SELECT * FROM KW_Static WHERE StaticVarID=2").Count)
            Assert.Empty(w.Texts("LvwReason"))

            ' Archive: a dated copy, then (answered Yes twice) the transactions emptied and the
            ' file compacted.
            w.Ctl(Of MenuItem)("MenuDBArchive").PerformClick()
            ' One archive folder per cabinet; the file is named from today's month, day and
            ' two-digit year, then 01.
            Dim sArchive As String = IO.Path.Combine(oFix.ArchivePath, "KW1", String.Format("{0:MMddyy}01.rpt", Now))
            Assert.True(IO.File.Exists(sArchive), sArchive)
            Assert.Equal(0, w.Rows("SELECT * FROM Transactions").Count)
            ' No KW1x.mdb is left in the cabinet folder after compacting.
            Assert.False(IO.File.Exists(IO.Path.Combine(oFix.ConfigPath, "KW1x.mdb")))
            Dim oArchive As New KW_DB_Mgr
            ' The archive is copied under a .mdb name so DBini can open it by folder and cabinet
            ' name; it still holds the one transaction the cabinet no longer has.
            IO.File.Copy(sArchive, IO.Path.Combine(oFix.ConfigPath, "Arch.mdb"), True)
            Assert.True(oArchive.DBini(oFix.ConfigPath, "Arch"))
            Assert.Equal(1, oArchive.GetReportData("SELECT * FROM Transactions", True).Rows.Count)
        End Using
    End Sub

    <Fact>
    Public Sub OpenWindow_ListsTheCabinet_AndSwitchesToAnother()
        Using w As New DbWindow(oFix, Sub(oDB) SeedKeys(oDB, 3))
            Assert.True(w.Form.Visible)
            Assert.Equal(3, w.Ctl(Of ListView)("LvwKeys").Items.Count)
            ' Keys are listed in number order: the second row is 0002.
            Assert.Equal("0002", w.Ctl(Of ListView)("LvwKeys").Items(1).Text)
            Assert.EndsWith("KW1", w.Form.Text)
            ' Choosing KW2 switches the window: the title ends with KW2 and the key list empties,
            ' because KW2's fresh database has no keys.
            w.Ctl(Of ComboBox)("CombDBList").SelectedItem = "KW2"
            Application.DoEvents()
            Assert.EndsWith("KW2", w.Form.Text)
            Assert.Equal(0, w.Ctl(Of ListView)("LvwKeys").Items.Count)
        End Using
    End Sub

End Class
