' Lets the user attach a note to one key. The caller builds the form with a database manager and
' calls StartKeyNote to fill the key fields and the authorized-user list. On Load, Globalize sets
' the localized captions and then the reason combo is filled. OK takes a new note ID, stores the
' reason, user, comment and work order as an unresolved note record, raises NoteAtachment with the
' key number and note ID, and closes. The first entry of each list is whatever mNone_String holds
' when that list is filled, so the user list's entry depends on whether Load has run yet.
Partial Public Class frmApt_Note

    Public Sub New(ByVal DBMgr As KW_DB_Mgr)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        oDBMgr = DBMgr
    End Sub

    Dim oDBMgr As KW_DB_Mgr
    Dim mKeyNo As Integer
    Dim mKeyName As String
    Dim mNoteID As Long
    Dim mNone_String As String = "None"
    Public Event NoteAtachment(ByVal KeyNo As Integer, ByVal NoteID As Long)

    Public Sub InitKeyRemovalReturnCombo()
        Dim coll As Collection
        Dim vals As String
        coll = oDBMgr.GetKeyRemoveReturnReasons
        ' This replaces the text Globalize set, so the combo's first entry uses this string rather
        ' than the resource value.
        mNone_String = gf_Get_GlobalString("2570")
        KeyRemovalReason_Cbo.Items.Add(mNone_String)
        ' The loop drains the 1-based collection by always reading and removing item 1. For
        ' example, three reasons give four entries, with the none entry first.
        While coll.Count >= 1
            vals = CStr(coll(1))
            KeyRemovalReason_Cbo.Items.Add(vals)
            coll.Remove(1)
        End While

        ' The none entry is always added first, so index 0 is selected.
        If KeyRemovalReason_Cbo.Items.Count > 0 Then KeyRemovalReason_Cbo.SelectedIndex = 0
    End Sub

    Private Sub frmApt_Note_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call Globalize()
        InitKeyRemovalReturnCombo()
    End Sub

    Public Sub StartKeyNote(ByVal KeyNo As Integer, ByVal KeyName As String)
        KeyNotxt.Text = CStr(KeyNo)
        mKeyNo = KeyNo
        KeyNametxt.Text = KeyName
        mKeyName = KeyName
        Try
            InitAuthorizedKeyUserList(KeyNo)
        Catch ex As Exception : Debug.Write("BREAK") : End Try
    End Sub
    Public Sub InitAuthorizedKeyUserList(ByVal KeyNo As Integer)

        Dim AuthorName As String
        Dim author_arr() As String
        Dim coll As New Collection

        Try
            ' If the query throws, coll stays the empty collection, so only the none entry is
            ' listed.
            coll = oDBMgr.GetKeyAuthorizedUsers(KeyNo)
        Catch
        End Try
        AptUser_lb.Items.Add(mNone_String)
        Try
            While coll.Count >= 1
                ' Each item is cast to a string array, and its first three parts are joined with
                ' spaces, so {"A","B","C"} becomes "A B C". A failed cast or a shorter array ends
                ' the loop, and the entries already added stay.
                author_arr = CType(coll.Item(1), String())
                AuthorName = author_arr(0) & " " & author_arr(1) & " " & author_arr(2)
                AptUser_lb.Items.Add(AuthorName)
                coll.Remove(1)
            End While
        Catch

        End Try
        Try
            If AptUser_lb.Items.Count > 0 Then
                AptUser_lb.SelectedIndex = 0
            Else
                AptUser_lb.Enabled = False
            End If
        Catch

        End Try

    End Sub
    Private Sub KeyRemovalReason_Cbo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KeyRemovalReason_Cbo.SelectedIndexChanged

    End Sub

    Private Sub OK_Cmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Cmd.Click
        Dim oStatic As New DB_StaticVar
        mNoteID = 0
        mNoteID = oDBMgr.GetStaticNextNoteID
        oStatic.mStaticVarID = DB_StaticVar.StaticVarTypes.UnresolvedKWNote
        ' The combo's Text is stored, so choosing the none entry saves that text itself.
        oStatic.mS1 = KeyRemovalReason_Cbo.Text
        oStatic.mS2 = CStr(AptUser_lb.SelectedItem)
        oStatic.mS3 = Comment_rt.Text
        oStatic.mS4 = WorkOrder_txt.Text
        oStatic.mN5 = mNoteID
        ' The record is stored before the event is raised, so handlers can look it up by note ID.
        oDBMgr.AddStaticPack(oStatic)
        RaiseEvent NoteAtachment(mKeyNo, mNoteID)
        Me.Close()
    End Sub

    Private Sub Cancel_Cmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Cmd.Click
        Me.Close()
    End Sub

    Private Sub Globalize()
        Dim Reshandler As New System.Resources.ResourceManager("KeyPro.KeyPro", GetType(frmApt_Note).Module.Assembly)

        mNone_String = Reshandler.GetString("1300", System.Globalization.CultureInfo.CurrentCulture)

        Me.Text = Reshandler.GetString("0620", System.Globalization.CultureInfo.CurrentCulture)
        KeyNo_lbl.Text = Reshandler.GetString("0621", System.Globalization.CultureInfo.CurrentCulture)
        Name_lbl.Text = Reshandler.GetString("0622", System.Globalization.CultureInfo.CurrentCulture)
        WO_lbl.Text = Reshandler.GetString("0623", System.Globalization.CultureInfo.CurrentCulture)
        Author_res_lbl.Text = Reshandler.GetString("0624", System.Globalization.CultureInfo.CurrentCulture)
        Reason_lbl.Text = Reshandler.GetString("0625", System.Globalization.CultureInfo.CurrentCulture)
        Comment_lbl.Text = Reshandler.GetString("0626", System.Globalization.CultureInfo.CurrentCulture)
        OK_Cmd.Text = Reshandler.GetString("0627", System.Globalization.CultureInfo.CurrentCulture)
        Cancel_Cmd.Text = Reshandler.GetString("0628", System.Globalization.CultureInfo.CurrentCulture)
        ' This overwrites the value read from resource "1300" above.
        mNone_String = Reshandler.GetString("0629", System.Globalization.CultureInfo.CurrentCulture)

    End Sub

End Class
