Imports System.IO
Imports System.Threading
Imports KeyPro

''' <summary>
''' The PC fingerprint reader's jobs with PC biometrics enabled in Key-Pro.ini: enrolling and
''' deleting a user's templates from the user editor (frmDBUserInt, frmFP_Maint), restoring the PC
''' database's templates to the reader (frmMainDB) and the fingerprint logon of a cabinet function.
''' The reader is the bii_V1100 stand-in beside KeyPro.exe: the finger on it is named in
''' bii_finger.txt, its templates are kept in bii_templates.dat.
''' </summary>
Public Class FingerprintTests
    Implements IClassFixture(Of DatabaseWindowFixture), IDisposable

    Private ReadOnly oFix As DatabaseWindowFixture
    Private Shared ReadOnly sReaderDir As String = Path.GetDirectoryName(GetType(CFP_Mgr).Assembly.Location)

    Public Sub New(ByVal iFix As DatabaseWindowFixture)
        oFix = iFix
        oFix.SetIni("Key-Pro", "BiometricEnabled", "TRUE")
        oFix.SetIni("Key-Pro", "BiometricPort", "1")
        File.Delete(Path.Combine(oFix.ConfigPath, "KPBioUsers.mdb"))
        Dispose()
    End Sub

    ''' <summary>Lifts the finger and empties the reader.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(Path.Combine(sReaderDir, "bii_finger.txt"))
        File.Delete(Path.Combine(sReaderDir, "bii_templates.dat"))
    End Sub

    Private Shared Sub PlaceFinger(ByVal sFinger As String)
        File.WriteAllText(Path.Combine(sReaderDir, "bii_finger.txt"), sFinger & vbLf)
    End Sub

    ''' <summary>User 12, PIN 1234, as the cabinet has sent it (the Users table).</summary>
    Private Shared Sub SeedUser(ByVal oDB As KW_DB_Mgr)
        oDB.StoreUser(New DB_User_Record() {New DB_User_Record With {.mUserID = 12, .mUserFName = "Alice", .mUserLName = "Smith",
            .mUserPIN = 1234, .mUserAccessLevel = 1, .mBiometric_PC_AccessFlag = True, .mUserStartDate = #1/1/1900#, .mUserEndDate = #1/1/1900#}})
    End Sub

    ''' <summary>The user's biometrics window, opened from the user editor's button.</summary>
    Private Shared Function OpenBiometrics(ByVal w As DbWindow) As frmFP_Maint
        w.Pick("lvwUser", "0012")
        Dim u As frmDBUserInt = DbWindow.Open(Of frmDBUserInt)()
        DbWindow.Ctl(Of TabControl)(u, "UserTab").SelectedTab = DbWindow.Ctl(Of TabPage)(u, "tbBioInfo")
        DbWindow.ClickOn(u, "Edit_UserBioCmd")
        Return DbWindow.Open(Of frmFP_Maint)()
    End Function

    Private Shared Sub AddTemplate(ByVal f As frmFP_Maint, ByVal iDigit As Integer, ByVal sFinger As String)
        PlaceFinger(sFinger)
        DbWindow.Ctl(Of RadioButton)(f, "Finger_rad_" & iDigit).Checked = True
        DbWindow.ClickOn(f, "AddTemplateCmd")
    End Sub

    Private Shared Function Listed(ByVal f As frmFP_Maint) As String()
        Return DbWindow.Ctl(Of ListBox)(f, "TemplateList").Items.Cast(Of Object).Select(Function(o) o.ToString).ToArray()
    End Function

    ''' <summary>(template index, digit) of the PC database's template rows.</summary>
    Private Shared Function PCRows(ByVal w As DbWindow) As String()
        Return w.DB.GetUserKPBioTemplates(KW_DB_Mgr.KWDBType.BioKWUsers).Cast(Of Object).Select(Function(t) CStr(t.mTemplateIndexID) & "/" & CStr(t.mDigitID)).ToArray()
    End Function

    ''' <summary>DoFingerPrintLogon as the cabinet bots call it, with the finger on the reader.</summary>
    Private Shared Function Logon(ByVal w As DbWindow, ByVal sFinger As String) As Integer
        PlaceFinger(sFinger)
        Dim oFP As New CFP_Mgr
        Assert.True(oFP.m_Init_FPMgr())
        oFP.mInitBioDBConnection(w.DB)
        Return oFP.DoFingerPrintLogon(12, 1234)
    End Function

    <Fact>
    Public Sub Enrol_FromTheUserEditor_TheSameFingerLogsOnAndNoOther()
        Using w As New DbWindow(oFix, AddressOf SeedUser)
            Dim f As frmFP_Maint = OpenBiometrics(w)
            Assert.Empty(Listed(f))
            AddTemplate(f, 6, "alice right index")
            ' The reader's prompt window goes away by itself.
            WaitFor(Function() Not DbWindow.Open(Of frmPlaceFinger)().Visible)
            AddTemplate(f, 1, "alice left index")
            ' The list shows the user's ID with each template, also after the refresh.
            Assert.Equal({"12 >#0", "12 >#1"}, Listed(f))
            Assert.Equal({"0/6", "1/1"}, PCRows(w))
            ' No finger on the reader: nothing is enrolled.
            File.Delete(Path.Combine(sReaderDir, "bii_finger.txt"))
            DbWindow.Ctl(Of RadioButton)(f, "Finger_rad_2").Checked = True
            DbWindow.ClickOn(f, "AddTemplateCmd")
            Assert.Equal(2, Listed(f).Length)

            Assert.Equal(1234, Logon(w, "alice left index"))
            Assert.Equal(-1, Logon(w, "bob right index"))
        End Using
    End Sub

    <Fact>
    Public Sub DeleteTemplate_LeavesReaderAndPCDatabaseInStep()
        Using w As New DbWindow(oFix, AddressOf SeedUser)
            Dim f As frmFP_Maint = OpenBiometrics(w)
            AddTemplate(f, 6, "alice right index")
            AddTemplate(f, 1, "alice left index")
            DbWindow.Ctl(Of ListBox)(f, "TemplateList").SelectedIndex = 0
            DbWindow.ClickOn(f, "Delete_Cmd")
            Assert.Equal({"12 >#1"}, Listed(f))
            Assert.Equal({"1/1"}, PCRows(w))
            Assert.Equal(-1, Logon(w, "alice right index"))
            Assert.Equal(1234, Logon(w, "alice left index"))
        End Using
    End Sub

    <Fact>
    Public Sub RestoreFingerprints_PutsThePCDatabaseTemplatesOnAnEmptyReader()
        Using w As New DbWindow(oFix, AddressOf SeedUser)
            AddTemplate(OpenBiometrics(w), 6, "alice right index")
            File.Delete(Path.Combine(sReaderDir, "bii_templates.dat"))
            Assert.Equal(-1, Logon(w, "alice right index"))

            w.Ctl(Of MenuItem)("MenuBioRestore").PerformClick()
            Assert.Equal({"Biometric Restore Complete"}, w.Dialogs.Messages)
            Assert.Equal(1234, Logon(w, "alice right index"))
            Assert.Equal(-1, Logon(w, "bob right index"))
        End Using
    End Sub

    ''' <summary>
    ''' Remove Keys on cabinet KW1 (the KeyWatcher stand-in, serial 1234, knowing user 12 with PIN
    ''' 1234): the logon window asks only for the user ID and the finger on the reader decides.
    ''' </summary>
    <Fact>
    Public Sub CabinetFunction_FingerprintLogon_AcceptedAndRefused()
        Using w As New DbWindow(oFix, AddressOf SeedUser), oCabinet As New CabinetProcess("serial 1234", "user 12 1234 1 Alice Smith", "key 1 Van 1 1")
            AddTemplate(OpenBiometrics(w), 6, "alice right index")
            oCabinet.PointAt(Path.Combine(oFix.ConfigPath, "KW1.kpi"))
            Dim oCtl As New SCM_ControlMgr
            oCtl.Init(w.DB, True, KeyProParams.KW_Flavor.KW)
            Dim aLogon As Action(Of frmLogin) = Sub(f)
                                                    Assert.False(DbWindow.Txt(f, "UPIN_txt").Visible)
                                                    DbWindow.Txt(f, "UID_txt").Text = "12"
                                                    DbWindow.ClickOn(f, "OK_Cmd")
                                                End Sub
            Dim aStart As Action = Sub() oCtl.SCM_FunctionStart("KW1", SCM_ControlMgr.KW_FunctionType.REMOVE_KEY)

            PlaceFinger("bob right index")
            w.Dialogs.OnForm(aLogon)
            w.Dialogs.Run(aStart, Function() Not oCtl.mActiveFunctionFlag)
            Assert.Equal({Text("0957")}, w.Dialogs.Messages)

            ' The Remove Key window opens; cancelling it ends the function.
            PlaceFinger("alice right index")
            w.Dialogs.OnForm(aLogon)
            w.Dialogs.OnForm(Of frmRemoveReturnKeyMain)(Sub(f) DbWindow.ClickOn(f, "Cancel_Cmd"))
            w.Dialogs.Run(aStart, Function() Not oCtl.mActiveFunctionFlag)
            Assert.Single(w.Dialogs.Messages)
        End Using
    End Sub

    Private Shared Sub WaitFor(ByVal fDone As Func(Of Boolean))
        Dim dUntil As Date = Now.AddSeconds(15)
        Do Until fDone()
            Assert.True(Now < dUntil, "timed out")
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
    End Sub
End Class
