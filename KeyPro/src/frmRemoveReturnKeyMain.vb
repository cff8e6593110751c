' Lets a user pick keys to remove or return from a sorted list, shows each key's slot state on two
' MelvaRen controls, and reports the user's choices to its host through events. The host builds
' the form with a database manager, a mode and a flavor, and calls FillKeyListBox to load the
' list. It then pushes slot states in through the status setters, most of which try MelvaRen1
' first and fall back to MelvaRen2. OK gathers positive key numbers from both controls and raises
' OK_Multi when any multi-user key is present, otherwise OK_Continue. A timer raises PingPlease
' about every 20 seconds while the host keeps it switched on, and the form refuses to close until
' mParentShutdownRequest is set.
Option Strict On
Imports KeyPro.KeyList_KW

Public Class frmRemoveReturnKeyMain

#Region " Windows Form Designer generated code "
    ''' <summary>
    ''' While this is False, the Closing handler cancels every close request, from the user or from
    ''' Close(). The host must set it to True before closing the form.
    ''' </summary>
    Public mParentShutdownRequest As Boolean = False

    ''' <summary>
    ''' Leaves oKWDBMgr unset, mKeyMode at its default REMOVE_KEY and the title unchanged, so
    ''' FillKeyListBox and the note-editor paths need the other constructor.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Starts in the small layout with MelvaRen2 hidden. SetKeyStatus widens it later if a key
        ' is found only on the second control.
        Me.SetSmallSize(True)
        ' Created disabled, so no PingPlease is raised until the host calls ActivatePingTmr(True).
        oPingTimer = New System.Timers.Timer
        oPingTimer.Interval = 20000
        oPingTimer.Enabled = False

    End Sub

    ''' <summary>
    ''' The mode set here picks the remove or return variant of every list and status call for the
    ''' life of the form. Nothing else in this form assigns mKeyMode.
    ''' </summary>
    Public Sub New(ByVal KWDBMgr As KW_DB_Mgr, ByVal UserMode As KeyMode, ByVal KWType As KeyProParams.KW_Flavor)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        mKeyMode = UserMode
        mKWType = KWType
        ' A mode outside the two enum values leaves the designer's title in place.
        If mKeyMode = frmRemoveReturnKeyMain.KeyMode.REMOVE_KEY Then
            Me.Text = "Key-Pro " & gf_Get_GlobalString("2500")
        ElseIf mKeyMode = frmRemoveReturnKeyMain.KeyMode.RETURN_KEY Then
            Me.Text = "Key-Pro " & gf_Get_GlobalString("2501")
        End If
        oKWDBMgr = KWDBMgr
        Me.SetSmallSize(True)
        oPingTimer = New System.Timers.Timer
        oPingTimer.Interval = 20000
        oPingTimer.Enabled = False

    End Sub

#End Region


#Region "Objects and Events Declarations"
    ''' <summary>
    ''' REMOVE_KEY is 0, so it is also the value of an unset mKeyMode.
    ''' </summary>
    Public Enum KeyMode
        REMOVE_KEY = 0
        RETURN_KEY
    End Enum
    Public Enum Key_ReturnMode
        AutoMode = 0
        ManualMode
        NonRandomMode
    End Enum
    Private oKWDBMgr As KW_DB_Mgr
    Private WithEvents mFrmAptNoteEditor As frmApt_Note
    Private WithEvents mFrmNoteEditor As frmKeyNote

    ''' <summary>
    ''' As created here, with no SynchronizingObject set, the timer raises Elapsed on a thread-pool
    ''' thread, so PingPlease handlers run off the UI thread.
    ''' </summary>
    Public Event PingPlease()
    Public Event UserSelectKey(ByVal KeyNo As Integer)
    Public Event SetDefaultSort(ByVal SortType As KeyListComboTypes)

    Public Event OK_Trip(ByVal KeyList() As Integer)
    ''' <summary>
    ''' Both OK events pass the fixed 26-slot array built in OK_Cmd_Click. Key numbers come first
    ''' and unused slots hold 0.
    ''' </summary>
    Public Event OK_Multi(ByVal KeyList() As Integer)
    Public Event OK_Continue(ByVal KeyList() As Integer)
    Public Event Cancel()
#End Region


#Region "Module Declarations"
    Private mKeyMode As KeyMode
    Private mReturnMode As Key_ReturnMode
    Private mKWType As KeyProParams.KW_Flavor
    Private mDisableRadEvents As Boolean
    ''' <summary>
    ''' Holds the collection last loaded by FillKeyListBox. Its items go straight into Key_List, so
    ''' they must be KeyList_KW for the selection handlers' casts to work.
    ''' </summary>
    Private TempColl As Collection
#End Region

#Region "Return Key List Functions"

    ''' <summary>
    ''' Concatenates the positive key numbers from MelvaRen1 and then MelvaRen2 into a 26-element
    ''' array (indices 0 to 25), with zeros after the last key. For example, {0,12,0} and {7} give
    ''' {12,7,0,…}. A Nothing list from either control is simply skipped.
    ''' </summary>
    Public Function GetTripUserKeyList() As Integer()
        Dim KeyList(25) As Integer
        Dim TempList() As Integer
        Dim i As Integer
        Dim n As Integer
        Dim KeyCount As Integer = 0

        TempList = Me.MelvaRen1.GetTripUserKeyList
        If TempList IsNot Nothing Then
            n = UBound(TempList)
            For i = 0 To n
                If TempList(i) > 0 Then
                    KeyList(KeyCount) = TempList(i)
                    KeyCount += 1
                End If
            Next
        End If
        TempList = Me.MelvaRen2.GetTripUserKeyList
        If TempList IsNot Nothing Then
            n = UBound(TempList)
            For i = 0 To n
                If TempList(i) > 0 Then
                    KeyList(KeyCount) = TempList(i)
                    KeyCount += 1
                End If
            Next
        End If
        GetTripUserKeyList = KeyList

    End Function

    ''' <summary>
    ''' Returns pairs of key number and note ID, the first control's keys before the second's, in a
    ''' 51-element array padded with zeros. For example, key 5 with note 30 on MelvaRen1 and key 8
    ''' with no note give {5,30,8,0,0,…}. CInt narrows each Long note ID and throws
    ''' OverflowException for a value outside the Integer range.
    ''' </summary>
    Public Function GetTotalKeyList() As Integer()
        Dim KeyList(50) As Integer
        Dim TempList() As Integer
        Dim i, n As Integer
        Dim NoteID As Long
        Dim KeyCount As Integer

        Array.Clear(KeyList, 0, UBound(KeyList))
        KeyCount = 0
        ' The mode decides whether the remove or the return totals are read. The same choice is
        ' repeated for MelvaRen2 below.
        If mKeyMode = KeyMode.REMOVE_KEY Then
            TempList = Me.MelvaRen1.GetTotalRemoveKeyList
        Else
            TempList = Me.MelvaRen1.GetTotalReturnKeyList
        End If
        If TempList IsNot Nothing Then
            n = UBound(TempList)
            For i = 0 To n
                If TempList(i) > 0 Then
                    KeyList(KeyCount) = TempList(i)
                    NoteID = MelvaRen1.GetKeyNoteID(TempList(i))
                    KeyList(KeyCount + 1) = CInt(MelvaRen1.GetKeyNoteID(TempList(i)))
                    KeyCount += 2
                End If
            Next
        End If
        If mKeyMode = KeyMode.REMOVE_KEY Then
            TempList = Me.MelvaRen2.GetTotalRemoveKeyList
        Else
            TempList = Me.MelvaRen2.GetTotalReturnKeyList
        End If
        If TempList IsNot Nothing Then
            n = UBound(TempList)
            For i = 0 To n
                If TempList(i) > 0 Then
                    KeyList(KeyCount) = TempList(i)
                    KeyList(KeyCount + 1) = CInt(MelvaRen2.GetKeyNoteID(TempList(i)))
                    KeyCount += 2
                End If
            Next
        End If
        GetTotalKeyList = KeyList

    End Function

    ''' <summary>
    ''' Also stops the ping. Because mPingOn is cleared too, an Elapsed handler already running will
    ''' not re-enable the timer.
    ''' </summary>
    Public Sub Disable_OK_CANCEL_Cmd()
        Me.OK_Cmd.Enabled = False
        Me.Cancel_Cmd.Enabled = False
        Me.Key_List.Enabled = False
        ActivatePingTmr(False)
    End Sub
#End Region

#Region "Initialize functions"


    ''' <summary>
    ''' Setting a radio's Checked raises its CheckedChanged, whose handler would call this method
    ''' again and raise SetDefaultSort. mDisableRadEvents makes those handlers return early until
    ''' the list is rebuilt. A SortType outside the three cases changes neither the radios nor
    ''' Sorted but still reloads the list.
    ''' </summary>
    Public Sub FillKeyListBox(ByVal SortType As KeyListComboTypes)
        ' The third sort option is offered only for the AB flavor. Once hidden, the radio stays
        ' hidden, since nothing here shows it again.
        If Me.mKWType <> KeyProParams.KW_Flavor.AB Then
            Me.SortRad_3.Visible = False
        End If
        Me.mDisableRadEvents = True
        Select Case SortType
            Case KeyListComboTypes.KeyName_KeyNo
                Me.SortRad_1.Checked = True
            Case KeyListComboTypes.KeyNo_KeyName
                Me.SortRad_2.Checked = True
            Case KeyListComboTypes.KeyName2_KeyNo
                Me.SortRad_3.Checked = True
        End Select
        ' Both name-based sorts let the list box sort items by their text. KeyNo_KeyName turns
        ' sorting off so the order of the database collection is kept.
        Select Case SortType
            Case KeyListComboTypes.KeyName_KeyNo
                Me.Key_List.Sorted = True
            Case KeyListComboTypes.KeyNo_KeyName
                Me.Key_List.Sorted = False
            Case KeyListComboTypes.KeyName2_KeyNo
                Me.Key_List.Sorted = True
        End Select

        TempColl = oKWDBMgr.GetKeyNameCollection(SortType)
        Me.Key_List.Items.Clear()
        Dim i As Integer
        ' A VB Collection is 1-based, hence the loop from 1 to Count.
        For i = 1 To TempColl.Count
            Me.Key_List.Items.Add(TempColl.Item(i))
        Next
        mDisableRadEvents = False
    End Sub

    ''' <summary>
    ''' Clears both controls, then returns focus to the list so the user can type the next key.
    ''' </summary>
    Public Sub ResetSlotControl()
        MelvaRen1.ResetSlotControl()
        MelvaRen2.ResetSlotControl()
        Key_List.Focus()
    End Sub
#End Region


#Region "User Requests"

    ''' <summary>
    ''' Globalize replaces the designer texts. DoEvents lets the form paint before the list takes
    ''' focus.
    ''' </summary>
    Private Sub frmRemoveKeyMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Globalize()
        Application.DoEvents()
        Key_List.Focus()

    End Sub

    ''' <summary>
    ''' The large layout shows MelvaRen2 and grows the form from 340 to 430 pixels high. It moves
    ''' the command box 90 pixels down and lengthens the list from 282 to 375.
    ''' </summary>
    Private Sub SetSmallSize(ByVal SmallFlag As Boolean)
        If SmallFlag Then
            Me.CmdBox.Location = New System.Drawing.Point(160, 180)
            Me.MelvaRen2.Visible = False
            Me.Size = New System.Drawing.Size(750, 340)
            Me.Key_List.Height = 282
        Else
            Me.CmdBox.Location = New System.Drawing.Point(160, 270)
            Me.MelvaRen2.Visible = True
            Me.Size = New System.Drawing.Size(750, 430)
            Me.Key_List.Height = 375
        End If
    End Sub

    Private Sub frmRemoveReturnKeyMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If mParentShutdownRequest = False Then
            e.Cancel = True
        End If
    End Sub

#Region "Set Key Status"
    ''' <summary>
    ''' Falls back to MelvaRen2 only when MelvaRen1 returns False. Unlike SetKeyStatus, it leaves
    ''' the layout unchanged and ignores the final result.
    ''' </summary>
    Public Sub SetKeyOutStatus(ByVal KeyNo As Integer, ByVal OutBy As Integer)
        Dim Success As Boolean = MelvaRen1.SetSlot_KeyOutBy(KeyNo, OutBy)
        If Success = False Then
            Success = MelvaRen2.SetSlot_KeyOutBy(KeyNo, OutBy)
        End If

    End Sub

    ''' <summary>
    ''' Always passes status value 1, cast to KPKeyStatus, with an OutBy of 0, whatever UID is
    ''' given.
    ''' </summary>
    Public Sub SetKeyInStatus(ByVal KeyNo As Integer, ByVal UID As Integer)
        Dim Success As Boolean
        Success = MelvaRen1.SetSlot_KeyReturnStatus(KeyNo, CType(1, MelvaRen.MelvaRen.KPKeyStatus), 0)
        If Success = False Then
            Success = MelvaRen2.SetSlot_KeyReturnStatus(KeyNo, CType(1, MelvaRen.MelvaRen.KPKeyStatus), 0)
        End If
    End Sub

    ''' <summary>
    ''' In return mode a status of 0 is sent as 20. When MelvaRen1 returns False, the call goes to
    ''' MelvaRen2 and the form switches to the large layout so the second control is visible.
    ''' Nothing in this form switches back to the small layout after construction.
    ''' </summary>
    Public Sub SetKeyStatus(ByVal KeyNo As Integer, ByVal KeyStatus As Integer, ByVal OutBy As Integer)
        Dim Success As Boolean
        If Me.mKeyMode = KeyMode.REMOVE_KEY Then
            Success = MelvaRen1.SetSlot_KeyRemoveStatus(KeyNo, CType(KeyStatus, MelvaRen.MelvaRen.KPKeyStatus), OutBy)
            If Success = False Then
                Success = MelvaRen2.SetSlot_KeyRemoveStatus(KeyNo, CType(KeyStatus, MelvaRen.MelvaRen.KPKeyStatus), OutBy)
                SetSmallSize(False)
            End If
        Else
            If KeyStatus = 0 Then
                KeyStatus = 20
            End If
            Success = MelvaRen1.SetSlot_KeyReturnStatus(KeyNo, CType(KeyStatus, MelvaRen.MelvaRen.KPKeyStatus), OutBy)
            If Success = False Then
                Success = MelvaRen2.SetSlot_KeyReturnStatus(KeyNo, CType(KeyStatus, MelvaRen.MelvaRen.KPKeyStatus), OutBy)
                SetSmallSize(False)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Sets the second-user flag for a multi-user key on whichever control accepts it. Refresh and
    ''' DoEvents repaint at once, so the change shows before the caller continues.
    ''' </summary>
    Public Sub SetMultiUserKeyStatus(ByVal KeyNo As Integer, ByVal AccessFlag As Boolean)
        Dim Success As Boolean
        If Me.mKeyMode = KeyMode.REMOVE_KEY Then
            Success = MelvaRen1.SetSlotMultiUserRemoveP2OK(KeyNo, AccessFlag)
            If Success = False Then
                Success = MelvaRen2.SetSlotMultiUserRemoveP2OK(KeyNo, AccessFlag)
            End If
        Else
            Success = MelvaRen1.SetSlotMultiUserReturnP2OK(KeyNo, AccessFlag)
            If Success = False Then
                Success = MelvaRen2.SetSlotMultiUserReturnP2OK(KeyNo, AccessFlag)
            End If
        End If
        Me.Refresh()
        Application.DoEvents()

    End Sub
    ''' <summary>
    ''' Same pattern as SetMultiUserKeyStatus, but for the third-user flag.
    ''' </summary>
    Public Sub SetTripUserKeyStatus(ByVal KeyNo As Integer, ByVal AccessFlag As Boolean)
        Dim Success As Boolean
        If Me.mKeyMode = KeyMode.REMOVE_KEY Then
            Success = MelvaRen1.SetSlotMultiUserRemoveP3OK(KeyNo, AccessFlag)
            If Success = False Then
                Success = MelvaRen2.SetSlotMultiUserRemoveP3OK(KeyNo, AccessFlag)
            End If
        Else
            Success = MelvaRen1.SetSlotMultiUserreturnP3OK(KeyNo, AccessFlag)
            If Success = False Then
                Success = MelvaRen2.SetSlotMultiUserreturnP3OK(KeyNo, AccessFlag)
            End If
        End If
        Me.Refresh()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Sent to both controls unconditionally, with no fallback test.
    ''' </summary>
    Public Sub SetInvalidDualUserLogon()
        MelvaRen1.StrikeDualTripleKeys()
        MelvaRen2.StrikeDualTripleKeys()

    End Sub

    ''' <summary>
    ''' Forwards only statuses 9, 10 and 11 to SetKeyStatus with OutBy 0, and ignores every other
    ''' value. Since these are non-zero, the 0-to-20 mapping in return mode never applies to them.
    ''' </summary>
    Public Sub SetReturnViolationStatus(ByVal KeyNo As Integer, ByVal KeyStatus As Integer)

        If KeyStatus = KeyPro.KeyStatus.vbaDueOutCheckedIn _
            Or KeyStatus = KeyPro.KeyStatus.vbaDueOutOverDue _
            Or KeyStatus = KeyPro.KeyStatus.vbaReturnedPastDue Then
            Me.SetKeyStatus(KeyNo, KeyStatus, 0)
        End If


    End Sub

    ''' <summary>
    ''' First collects multi-user keys from both controls. If any positive key is found, only those
    ''' are sent with OK_Multi. Otherwise the list is refilled with the total remove or return keys
    ''' and sent with OK_Continue, even when it holds only zeros. For example, multi-user lists {0}
    ''' and Nothing with totals {4,9} raise OK_Continue with {4,9,0,…}.
    ''' </summary>
    Private Sub OK_Cmd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OK_Cmd.Click
        Dim i, n, KeyCount As Integer
        Dim TempList() As Integer
        Dim Multi As Boolean
        Dim KeyList(25) As Integer

        KeyCount = 0
        TempList = Me.MelvaRen1.GetMultiUserKeyList
        If TempList IsNot Nothing Then
            n = UBound(TempList)
            For i = 0 To n
                If TempList(i) > 0 Then
                    KeyList(KeyCount) = TempList(i)
                    KeyCount += 1
                    Multi = True
                End If
            Next

        End If
        TempList = Me.MelvaRen2.GetMultiUserKeyList
        If TempList IsNot Nothing Then
            n = UBound(TempList)
            For i = 0 To n
                If TempList(i) > 0 Then
                    KeyList(KeyCount) = TempList(i)
                    KeyCount += 1
                    Multi = True
                End If
            Next
        End If
        ' Multi is True only when the multi-user pass found a positive key. Setting it in the
        ' second pass has no effect on which event is raised.
        If Multi = False Then
            KeyCount = 0
            If mKeyMode = KeyMode.REMOVE_KEY Then
                TempList = Me.MelvaRen1.GetTotalRemoveKeyList
            Else
                TempList = Me.MelvaRen1.GetTotalReturnKeyList
            End If
            If TempList IsNot Nothing Then
                n = UBound(TempList)
                For i = 0 To n
                    If TempList(i) > 0 Then
                        KeyList(KeyCount) = TempList(i)
                        KeyCount += 1
                        Multi = True
                    End If
                Next
            End If
            If mKeyMode = KeyMode.REMOVE_KEY Then
                TempList = Me.MelvaRen2.GetTotalRemoveKeyList
            Else
                TempList = Me.MelvaRen2.GetTotalReturnKeyList
            End If
            If TempList IsNot Nothing Then
                n = UBound(TempList)
                For i = 0 To n
                    If TempList(i) > 0 Then
                        KeyList(KeyCount) = TempList(i)
                        KeyCount += 1
                        Multi = True
                    End If
                Next
            End If
            RaiseEvent OK_Continue(KeyList)
        Else
            RaiseEvent OK_Multi(KeyList)
        End If

    End Sub

    Private Sub Cancel_Cmd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel_Cmd.Click
        RaiseEvent Cancel()

    End Sub

#End Region
#End Region

#Region " Misc Support Functions "

    ''' <summary>
    ''' Opens a top-most note editor for the reported key in certain status and mode pairs. On this
    ''' control, any of the three overdue or checked-in statuses open it in remove mode, while in
    ''' return mode only the two Return statuses do. Statuses with empty Case arms, or not listed,
    ''' are ignored.
    ''' </summary>
    Private Sub MelvaRen1_UserReq(ByVal KeyNo As Integer, ByVal KeyStatus As MelvaRen.MelvaRen.KPKeyStatus) Handles MelvaRen1.UserReq
        Dim KeyName As String
        Dim Response As MsgBoxResult
        Dim strboxmsg As String

        Select Case KeyStatus
            Case MelvaRen.MelvaRen.KPKeyStatus.P1ReqBlank
            Case MelvaRen.MelvaRen.KPKeyStatus.P1ReqOutOfBounds
                ' The "not out" message is shown only in remove mode. In return mode an
                ' out-of-bounds request is ignored.
                If mKeyMode = KeyMode.REMOVE_KEY Then
                    strboxmsg = gf_Get_GlobalString("0843")    '=Key is not out.
                    MsgBox(strboxmsg, MsgBoxStyle.SystemModal)
                End If
            Case MelvaRen.MelvaRen.KPKeyStatus.RemoveDueInOverDue, MelvaRen.MelvaRen.KPKeyStatus.ReturnDueOutOverDue, MelvaRen.MelvaRen.KPKeyStatus.ReturnDueOutCheckedIn
                If mKeyMode = KeyMode.REMOVE_KEY Then
                    KeyName = oKWDBMgr.GetKeyName(KeyNo)
                    ' Assigning a new instance to the WithEvents field moves NoteAtachment
                    ' handling to it. An editor opened earlier for another key stays
                    ' listened to through AddHandler.
                    If mFrmAptNoteEditor IsNot Nothing Then AddHandler mFrmAptNoteEditor.NoteAtachment, AddressOf mFrmAptNoteEditor_NoteAtachment
                    ' Each request creates a new editor bound to the database manager.
                    ' StartKeyNote must run before Show so the editor opens on the given key.
                    mFrmAptNoteEditor = New KeyPro.frmApt_Note(oKWDBMgr)
                    mFrmAptNoteEditor.TopMost = True
                    mFrmAptNoteEditor.StartKeyNote(KeyNo, KeyName)
                    mFrmAptNoteEditor.Show()
                Else
                    If KeyStatus = MelvaRen.MelvaRen.KPKeyStatus.ReturnDueOutCheckedIn Or KeyStatus = MelvaRen.MelvaRen.KPKeyStatus.ReturnDueOutOverDue Then
                        KeyName = oKWDBMgr.GetKeyName(KeyNo)
                        If mFrmAptNoteEditor IsNot Nothing Then AddHandler mFrmAptNoteEditor.NoteAtachment, AddressOf mFrmAptNoteEditor_NoteAtachment
                        mFrmAptNoteEditor = New KeyPro.frmApt_Note(oKWDBMgr)
                        mFrmAptNoteEditor.TopMost = True
                        mFrmAptNoteEditor.StartKeyNote(KeyNo, KeyName)
                        mFrmAptNoteEditor.Show()
                    End If
                End If
            Case MelvaRen.MelvaRen.KPKeyStatus.P2ReqBlank
            Case MelvaRen.MelvaRen.KPKeyStatus.P2ReqOutOfBounds
            Case MelvaRen.MelvaRen.KPKeyStatus.P2ReqSlamOK
            Case MelvaRen.MelvaRen.KPKeyStatus.vbaReturnedPastDue

            ' The multi-user ready statuses open the note editor only in return mode.
            Case MelvaRen.MelvaRen.KPKeyStatus.P2ReadyReturnMultiManager, MelvaRen.MelvaRen.KPKeyStatus.P2ReadyReturnMultiNonManager
                If mKeyMode = KeyMode.RETURN_KEY Then
                    KeyName = oKWDBMgr.GetKeyName(KeyNo)
                    If mFrmAptNoteEditor IsNot Nothing Then AddHandler mFrmAptNoteEditor.NoteAtachment, AddressOf mFrmAptNoteEditor_NoteAtachment
                    mFrmAptNoteEditor = New KeyPro.frmApt_Note(oKWDBMgr)
                    mFrmAptNoteEditor.TopMost = True
                    mFrmAptNoteEditor.StartKeyNote(KeyNo, KeyName)
                    mFrmAptNoteEditor.Show()
                End If


        End Select
    End Sub

    Private Sub MelvaRen2_UserReq(ByVal KeyNo As Integer, ByVal KeyStatus As MelvaRen.MelvaRen.KPKeyStatus) Handles MelvaRen2.UserReq
        Dim KeyName As String
        Dim Response As MsgBoxResult
        Dim strboxmsg As String

        Select Case KeyStatus
            Case MelvaRen.MelvaRen.KPKeyStatus.P1ReqBlank
            Case MelvaRen.MelvaRen.KPKeyStatus.P1ReqOutOfBounds
                If mKeyMode = KeyMode.REMOVE_KEY Then
                    strboxmsg = gf_Get_GlobalString("0843")    '=Key is not out.
                    MsgBox(strboxmsg, MsgBoxStyle.SystemModal)

                End If
            Case MelvaRen.MelvaRen.KPKeyStatus.RemoveDueInOverDue
                If mKeyMode = KeyMode.REMOVE_KEY Then
                    KeyName = oKWDBMgr.GetKeyName(KeyNo)
                    If mFrmAptNoteEditor IsNot Nothing Then AddHandler mFrmAptNoteEditor.NoteAtachment, AddressOf mFrmAptNoteEditor_NoteAtachment
                    mFrmAptNoteEditor = New KeyPro.frmApt_Note(oKWDBMgr)
                    mFrmAptNoteEditor.TopMost = True
                    mFrmAptNoteEditor.StartKeyNote(KeyNo, KeyName)
                    mFrmAptNoteEditor.Show()
                End If
            ' This control's handler opens the note editor only for RemoveDueInOverDue in remove
            ' mode and the overdue, checked-in and multi-user statuses in return mode. Every other
            ' listed status is ignored here.
            Case MelvaRen.MelvaRen.KPKeyStatus.P2ReqBlank
            Case MelvaRen.MelvaRen.KPKeyStatus.P2ReqOutOfBounds
            Case MelvaRen.MelvaRen.KPKeyStatus.P2ReqSlamOK
            Case MelvaRen.MelvaRen.KPKeyStatus.ReturnDueOutOverDue, MelvaRen.MelvaRen.KPKeyStatus.ReturnDueOutCheckedIn, MelvaRen.MelvaRen.KPKeyStatus.P2ReadyReturnMultiManager, MelvaRen.MelvaRen.KPKeyStatus.P2ReadyReturnMultiNonManager
                If mKeyMode = KeyMode.RETURN_KEY Then
                    KeyName = oKWDBMgr.GetKeyName(KeyNo)
                    If mFrmAptNoteEditor IsNot Nothing Then AddHandler mFrmAptNoteEditor.NoteAtachment, AddressOf mFrmAptNoteEditor_NoteAtachment
                    mFrmAptNoteEditor = New KeyPro.frmApt_Note(oKWDBMgr)
                    mFrmAptNoteEditor.TopMost = True

                    mFrmAptNoteEditor.StartKeyNote(KeyNo, KeyName)
                    mFrmAptNoteEditor.Show()
                End If
        End Select
    End Sub
#End Region


    ''' <summary>
    ''' The Boolean Mode tells SetNoteAttachment whether the note belongs to a removal (True) or a
    ''' return (False). The attachment goes to MelvaRen2 only when MelvaRen1 returns False.
    ''' </summary>
    Private Sub mFrmAptNoteEditor_NoteAtachment(ByVal KeyNo As Integer, ByVal NoteID As Long) Handles mFrmAptNoteEditor.NoteAtachment
        Dim Success As Boolean
        Dim Mode As Boolean
        If Me.mKeyMode = KeyMode.REMOVE_KEY Then
            Mode = True
        Else
            Mode = False
        End If
        Success = CBool(MelvaRen1.SetNoteAttachment(KeyNo, NoteID, Mode))
        If Success = False Then
            Success = CBool(MelvaRen2.SetNoteAttachment(KeyNo, NoteID, Mode))
        End If
    End Sub
    ''' <summary>
    ''' Same routing as above, for notes attached through the frmKeyNote editor.
    ''' </summary>
    Private Sub mFrmNoteEditor_NoteAtachment(ByVal KeyNo As Integer, ByVal NoteID As Long) Handles mFrmNoteEditor.NoteAtachment
        Dim Success As Boolean
        Dim Mode As Boolean
        If Me.mKeyMode = KeyMode.REMOVE_KEY Then
            Mode = True
        Else
            Mode = False
        End If
        Success = CBool(MelvaRen1.SetNoteAttachment(KeyNo, NoteID, Mode))
        If Success = False Then
            Success = CBool(MelvaRen2.SetNoteAttachment(KeyNo, NoteID, Mode))
        End If
    End Sub


    ''' <summary>
    ''' A key picked from the list (Mono's simple combo box raises SelectionChangeCommitted, not Click,
    ''' for a click in its list).
    ''' </summary>
    Private Sub Key_List_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Key_List.Click, Key_List.SelectionChangeCommitted
        ' SelectedIndex is -1 when nothing is chosen, so a click on empty space raises nothing. An
        ' item that is not a KeyList_KW would make CType throw InvalidCastException.
        Dim kw As KeyList_KW
        If Me.Key_List.SelectedIndex > -1 Then
            kw = CType(Key_List.SelectedItem, KeyList_KW)

            RaiseEvent UserSelectKey(kw.mKeyNo)
        End If
    End Sub

#Region "Ping timer"
    Private WithEvents oPingTimer As System.Timers.Timer
    Private mPingOn As Boolean

    ''' <summary>
    ''' Disabling first keeps a second Elapsed from firing while PingPlease handlers are still
    ''' running.
    ''' </summary>
    Private Sub oPingTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oPingTimer.Elapsed
        Me.oPingTimer.Enabled = False
        RaiseEvent PingPlease()
        oPingTimer.Interval = 20000
        ' Unless the host stopped the ping meanwhile, this restarts a full 20 second interval after
        ' the handlers return, so pings are spaced from the end of each handler, not from a fixed clock.
        oPingTimer.Enabled = mPingOn
    End Sub
    ''' <summary>
    ''' mPingOn is remembered so the Elapsed handler knows whether to restart the timer after each
    ''' ping.
    ''' </summary>
    Public Sub ActivatePingTmr(ByVal OnFlag As Boolean)
        mPingOn = OnFlag
        oPingTimer.Enabled = OnFlag
    End Sub

#End Region

#Region "Globalization"

    ''' <summary>
    ''' Reads the texts from the KeyPro.KeyPro resources in this assembly for the current UI
    ''' culture, falling back to the neutral resources where no match exists.
    ''' </summary>
    Private Sub Globalize()
        Dim v As System.Resources.ResourceManager
        v = New System.Resources.ResourceManager("KeyPro.KeyPro", GetType(frmRemoveReturnKeyMain).Module.Assembly)
        Me.OK_Cmd.Text = v.GetString("0841", System.Globalization.CultureInfo.CurrentCulture)
        Me.Cancel_Cmd.Text = v.GetString("0842", System.Globalization.CultureInfo.CurrentCulture)
        Me.SortRad_1.Text = v.GetString("2652", System.Globalization.CultureInfo.CurrentCulture)
        Me.SortRad_2.Text = v.GetString("2653", System.Globalization.CultureInfo.CurrentCulture)
        Me.SortRad_3.Text = v.GetString("2654", System.Globalization.CultureInfo.CurrentCulture)
    End Sub

#End Region


    ''' <summary>
    ''' Ignores changes made while FillKeyListBox runs. Otherwise it reloads the list in this sort
    ''' order and raises SetDefaultSort so the host can store it as the default. The other two radio
    ''' handlers follow the same pattern.
    ''' </summary>
    Private Sub SortRad_1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SortRad_1.CheckedChanged
        If Me.mDisableRadEvents Then
            Exit Sub
        End If
        Me.FillKeyListBox(KeyListComboTypes.KeyName_KeyNo)

        RaiseEvent SetDefaultSort(KeyListComboTypes.KeyName_KeyNo)


    End Sub

    Private Sub SortRad_2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SortRad_2.CheckedChanged
        If Me.mDisableRadEvents Then
            Exit Sub
        End If
        Me.FillKeyListBox(KeyListComboTypes.KeyNo_KeyName)
        RaiseEvent SetDefaultSort(KeyListComboTypes.KeyNo_KeyName)

    End Sub

    Private Sub SortRad_3_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SortRad_3.CheckedChanged
        If Me.mDisableRadEvents Then
            Exit Sub
        End If
        Me.FillKeyListBox(KeyListComboTypes.KeyName2_KeyNo)
        RaiseEvent SetDefaultSort(KeyListComboTypes.KeyName2_KeyNo)

    End Sub

    ''' <summary>
    ''' On Enter (character 13), it searches with the selected text, or with the whole typed text
    ''' when nothing is selected. FindString returns the first item beginning with that text,
    ''' ignoring case. For example, typing "12" and pressing Enter selects the first item starting
    ''' with "12" and raises UserSelectKey. With no match, nothing happens.
    ''' </summary>
    Private Sub Key_List_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Key_List.KeyPress
        Dim strText As String
        Dim ipos As Integer
        Dim kw As KeyList_KW
        If e.KeyChar = Chr(CType(Keys.Enter, Byte)) Then
            strText = Key_List.SelectedText
            If strText = "" Then strText = Key_List.Text
            ipos = Key_List.FindString(strText)
            If ipos >= 0 Then
                Key_List.SelectedIndex = ipos
                kw = CType(Key_List.SelectedItem, KeyList_KW)

                RaiseEvent UserSelectKey(kw.mKeyNo)

            End If
        End If
    End Sub

End Class

''' <summary>
''' The cabinet's return-violation codes for a key (AUX_GET_SKR23_STATUS_REPLY); MelvaRen shows 9 to
''' 11 as the return-violation warning.
''' </summary>
Public Enum KeyStatus
    ''' <summary>
    ''' SetReturnViolationStatus compares its Integer status argument against these three values.
    ''' </summary>
    vbaDueOutCheckedIn = 9
    vbaDueOutOverDue = 10
    vbaReturnedPastDue = 11
End Enum
