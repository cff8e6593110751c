Option Strict Off
Option Explicit On 
Public Class frmKeyNote
	Inherits System.Windows.Forms.Form
	Public Sub New()
		MyBase.New()
		
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	Public Sub New(ByVal DBMgr As KW_DB_Mgr)
		MyBase.New()
		
		'This call is required by the Windows Form Designer.
		InitializeComponent()
        oDBMgr = DBMgr
	End Sub

    Public Event NoteAtachment(ByVal KeyNo As Integer, ByVal NoteID As Long)
    Private oDBMgr As KW_DB_Mgr
    'Added 27 Aug 2005 for those calling the form directly to set the key
    'Instead of launching from menu/button
    Public Sub StartKeyNote(ByVal KeyNo As Integer, ByVal KeyName As String)

        KeyNotxt.Text = CStr(KeyNo)
        KeyNametxt.Text = KeyName
        ' Without this call, OK reports key 0.
        mKeyNo = KeyNo
        Dim NoteID As Long
        NoteID = oDBMgr.GetStaticNextNoteID

    End Sub
    Private mKeyNo As Integer
    Private KeyName As String

    Private Sub frmKeyNote_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitKeyRemovalReturnCombo()
    End Sub
    Public Sub InitKeyRemovalReturnCombo()
        Dim data As String
        Dim col As Collection
        col = oDBMgr.GetKeyRemoveReturnReasons
        With NoteCombo
            .Items.Add("None")
            ' Collection indexes start at 1, so each pass reads and removes the first reason until
            ' none are left, and the returned collection ends up empty.
            Do Until col.Count < 1
                data = col.Item(1)
                .Items.Add(data)
                col.Remove(1)
            Loop
            If .Items.Count > 0 Then
                .SelectedIndex = 0
            Else
                .Enabled = False
            End If
        End With
    End Sub
    Private mNoteID As Long
    Private Sub OKCmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKCmd.Click
        'Need to make database entry for new key note
        'And increment note id #
        Dim sv As New DB_StaticVar
        mNoteID = 0
        mNoteID = oDBMgr.GetStaticNextNoteID
        sv.mStaticVarID = DB_StaticVar.StaticVarTypes.UnresolvedKWNote
        ' The combo keeps its default editable style, so typed text is saved as well, and "None"
        ' is stored as literal text.
        sv.mS1 = NoteCombo.Text
        sv.mS3 = Coment_rt.Text
        sv.mS4 = WorkOrdertxt.Text
        sv.mN5 = mNoteID
        oDBMgr.AddStaticPack(sv)
        ' Raised only after AddStaticPack returns, with the ID just stored, so handlers can link
        ' the key to it.
        RaiseEvent NoteAtachment(mKeyNo, mNoteID)
        Me.Close()

    End Sub
End Class
