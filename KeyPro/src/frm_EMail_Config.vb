''' <summary>
''' Edits which key and alarm events send e-mail, which keys or users each event covers, the
''' recipient addresses, the sender name and the audible flag. Init loads data through the database
''' manager and the e-mail alarm manager, fills the two key lists and calls LoadCB_Settings, which
''' ticks each event box when that event's stored collection has any rows. An Edit button records
''' its alarm in mLocalEMAType and opens the key or user panel through BuildSubItemListOnFly. A
''' panel save button then passes that type to SaveIt, which resets and rewrites the rows. Every
''' save button reloads the manager's collections before calling LoadCB_Settings, because the boxes
''' are read from collection counts. Init must run before any handler, since the database manager is
''' only set there.
''' </summary>
Public Class frm_EMail_Config
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Database manager handed in by Init. It stays Nothing until then, so building a panel list
    ''' before Init would raise a NullReferenceException.
    ''' </summary>
    Private oDBMgr As KW_DB_Mgr
    ''' <summary>
    ''' Created with the form, but Init must pass it the database manager and KW before its
    ''' collections and config fields are read anywhere in this form.
    ''' </summary>
    Private oEM_Mgr As Email_Alm_Mgr = New Email_Alm_Mgr
    ''' <summary>
    ''' Copy of the KW passed to Init, which also hands the same value to DBini and to the alarm
    ''' manager's mInit.
    ''' </summary>
    Private mKW As String
    ''' <summary>
    ''' List entry used by all four checked lists. ToString returns mDescriptor, so that is the text
    ''' each list shows. mID carries the key or user number back out when SaveIt walks the ticked
    ''' entries.
    ''' </summary>
    Private Class ListBoxObj
        Public mID As Integer
        Public mDescriptor As String

        Public Overrides Function ToString() As String
            Return mDescriptor
        End Function

    End Class
    ''' <summary>
    ''' Alarm type of the panel opened last. Each Edit click sets it and both panel save buttons
    ''' read it, so a save always applies to the most recently opened panel.
    ''' </summary>
    Private mLocalEMAType As DB_StaticVar.StaticVarTypes

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    ''' <summary>
    ''' Captions are set from resources when the form loads. The data itself is filled separately by
    ''' Init.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Globalize()
    End Sub

    ''' <summary>
    ''' Must be called once after construction with the database manager, KW and main path. If DBini
    ''' returns False it returns at once, so the lists stay empty and the alarm manager is never
    ''' initialised. Otherwise it fills the remove and return lists from the key collection, ticking
    ''' each key the manager already holds for that event. It then sets the event boxes and the
    ''' e-mail text fields.
    ''' </summary>
    Public Sub Init(ByVal DB_Ptr As KW_DB_Mgr, _
                    ByVal KW As String, _
                    ByVal MainPath As String)
        oDBMgr = DB_Ptr
        mKW = KW
        If oDBMgr.DBini(MainPath, KW) = False Then Exit Sub
        ' The manager must be initialised before TestEMA_Req and the oKP_ConfigMgr reads below,
        ' which use its stored collections and configuration.
        oEM_Mgr.mInit(oDBMgr, KW)
        Dim mylist As Collection = oDBMgr.GetKeyNoNameCollection
        Dim KeyNo As KeyList_KW
        Dim Idx As Integer
        Dim AddItem As ListBoxObj

        ' Clearing first lets Init run again without duplicate entries. List 3 is cleared too,
        ' although it is only filled per alarm by BuildSubItemListOnFly.
        CheckedListBox1.Items.Clear()
        CheckedListBox2.Items.Clear()
        CheckedListBox3.Items.Clear()

        ' The list is a VB Collection, which is 1-based, so the loop runs from 1 to Count. An
        ' empty collection skips the loop and leaves both lists empty.
        For Idx = 1 To mylist.Count
            AddItem = New ListBoxObj
            KeyNo = New KeyList_KW
            ' The object created on the line above is replaced by the collection's own entry, so
            ' the display mode set next is written onto that stored entry.
            KeyNo = mylist.Item(Idx)
            AddItem.mID = KeyNo.mKeyNo
            ' GetKeyNameDescriptor builds its text according to mDisplaymode, so the mode must be
            ' set before the descriptor is read.
            KeyNo.mDisplaymode = KeyList_KW.KeyListComboTypes.KeyNo_KeyName
            AddItem.mDescriptor = KeyNo.GetKeyNameDescriptor
            ' The same AddItem object goes into both list 1 and list 2, and each list gets its own
            ' tick from the remove and return rows. Example: a key 4 with a stored remove row but
            ' no return row appears ticked in list 1 and unticked in list 2.
            If oEM_Mgr.TestEMA_Req(DB_StaticVar.StaticVarTypes.EMA_RemoveKey, _
                                    AddItem.mID) = True Then
                CheckedListBox1.Items.Add(AddItem, True)
            Else
                CheckedListBox1.Items.Add(AddItem, False)
            End If

            If oEM_Mgr.TestEMA_Req(DB_StaticVar.StaticVarTypes.EMA_ReturnKey, _
                                    AddItem.mID) = True Then
                CheckedListBox2.Items.Add(AddItem, True)
            Else
                CheckedListBox2.Items.Add(AddItem, False)
            End If
        Next Idx
        ' related to Alarm 
        LoadCB_Settings()
        'Load the email recipients
        EM_User1.Text = oEM_Mgr.oKP_ConfigMgr.KW_Info.mNotifyUser_1
        EM_User2.Text = oEM_Mgr.oKP_ConfigMgr.KW_Info.mNotifyUser_2
        EM_User3.Text = oEM_Mgr.oKP_ConfigMgr.KW_Info.mNotifyUser_3
        ' The sender name comes from KeyPro_Info, while the three recipients above come from
        ' KW_Info.
        SenderNametxt.Text = oEM_Mgr.oKP_ConfigMgr.KeyPro_Info.mEmailUserName
    End Sub
    ''' <summary>
    ''' Fills the panel list for one alarm type. Key alarms use list 3 with the key collection; user
    ''' alarms use list 4 with the user collection. If a stored row with number 10000 exists, the
    ''' matching all box is ticked and every item is left unticked. Otherwise each item is ticked
    ''' when the manager holds a row with its number. Unknown types fall to Case Else, which shows a
    ''' message and changes no list.
    ''' </summary>
    Private Sub BuildSubItemListOnFly(ByVal EMAType As DB_StaticVar.StaticVarTypes)
        Dim myList As Collection
        Dim AddItem As ListBoxObj = New ListBoxObj
        Dim Idx As Integer
        Dim KeyNo As KeyList_KW = New KeyList_KW
        Dim UserNo As UserList_KW = New UserList_KW
        Dim SelectAllFlg As Boolean = False
        ' The "all" boxes show only this alarm's stored choice.
        AllKey_CB.Checked = False
        AllUser_CB.Checked = False
        ' Every key case below follows one pattern and every user case another; only the alarm
        ' type passed to TestEMA_Req differs.
        Select Case EMAType
            Case DB_StaticVar.StaticVarTypes.EMA_Alarm_KeyOverDue
                ' Key panel pattern, repeated for each key alarm below.
                myList = oDBMgr.GetKeyNoNameCollection
                CheckedListBox3.Items.Clear()
                ' Setting AllKey_CB.Checked raises its CheckedChanged handler, which disables list
                ' 3, so the list is greyed out whenever the 10000 row exists. Example: stored rows
                ' {10000} tick the all box; rows {3, 7} leave it clear and tick keys 3 and 7
                ' below.
                If oEM_Mgr.TestEMA_Req(DB_StaticVar.StaticVarTypes.EMA_Alarm_KeyOverDue, 10000) Then
                    AllKey_CB.Checked = True
                    SelectAllFlg = True
                End If
                For Idx = 1 To mylist.Count
                    AddItem = New ListBoxObj
                    KeyNo = New KeyList_KW
                    ' Items in this collection must be KeyList_KW, or CType raises an
                    ' InvalidCastException.
                    KeyNo = CType(mylist.Item(Idx), KeyList_KW)
                    AddItem.mID = KeyNo.mKeyNo
                    KeyNo.mDisplaymode = KeyList_KW.KeyListComboTypes.KeyNo_KeyName
                    AddItem.mDescriptor = KeyNo.GetKeyNameDescriptor
                    ' And does not short-circuit, so TestEMA_Req still runs for each key when
                    ' SelectAllFlg is set. The flag alone is what keeps every item unticked.
                    If oEM_Mgr.TestEMA_Req(DB_StaticVar.StaticVarTypes.EMA_Alarm_KeyOverDue, _
                                            AddItem.mID) And Not SelectAllFlg Then
                        CheckedListBox3.Items.Add(AddItem, True)
                    Else
                        CheckedListBox3.Items.Add(AddItem, False)
                    End If
                Next Idx

            ' Same steps as the overdue case, tested against the not-taken alarm's stored rows.
            Case DB_StaticVar.StaticVarTypes.EMA_Alarm_KeyNotTaken
                myList = oDBMgr.GetKeyNoNameCollection
                CheckedListBox3.Items.Clear()
                If oEM_Mgr.TestEMA_Req(DB_StaticVar.StaticVarTypes.EMA_Alarm_KeyNotTaken, 10000) Then
                    AllKey_CB.Checked = True
                    SelectAllFlg = True
                End If
                For Idx = 1 To mylist.Count
                    AddItem = New ListBoxObj
                    KeyNo = New KeyList_KW
                    KeyNo = CType(mylist.Item(Idx), KeyList_KW)
                    AddItem.mID = KeyNo.mKeyNo
                    KeyNo.mDisplaymode = KeyList_KW.KeyListComboTypes.KeyNo_KeyName
                    AddItem.mDescriptor = KeyNo.GetKeyNameDescriptor

                    If oEM_Mgr.TestEMA_Req(DB_StaticVar.StaticVarTypes.EMA_Alarm_KeyNotTaken, _
                                            AddItem.mID) And Not SelectAllFlg Then
                        CheckedListBox3.Items.Add(AddItem, True)
                    Else
                        CheckedListBox3.Items.Add(AddItem, False)
                    End If
                Next Idx
            ' User panel pattern. List 4 is filled from the user collection, and AllUser_CB shows
            ' whether the 10000 row is stored.
            Case DB_StaticVar.StaticVarTypes.EMA_Alarm_DoorLeftOpen
                myList = oDBMgr.GetUserNoNameCollection
                CheckedListBox4.Items.Clear()
                ' Ticking AllUser_CB raises its handler, which disables list 4 while all users is
                ' chosen.
                If oEM_Mgr.TestEMA_Req(DB_StaticVar.StaticVarTypes.EMA_Alarm_DoorLeftOpen, 10000) Then
                    AllUser_CB.Checked = True
                    SelectAllFlg = True
                End If
                For Idx = 1 To mylist.Count
                    AddItem = New ListBoxObj
                    UserNo = New UserList_KW
                    UserNo = CType(mylist.Item(Idx), UserList_KW)
                    AddItem.mID = UserNo.mUserNo
                    ' The descriptor is the user number followed by first and last name in
                    ' brackets; for example, user 12 shows as "12 (First Last)".
                    AddItem.mDescriptor = UserNo.mUserNo & " (" & UserNo.mUserFirstName & " " & UserNo.mUserLastName & ")"
                    If oEM_Mgr.TestEMA_Req(DB_StaticVar.StaticVarTypes.EMA_Alarm_DoorLeftOpen, _
                                            AddItem.mID) And Not SelectAllFlg Then
                        CheckedListBox4.Items.Add(AddItem, True)
                    Else
                        CheckedListBox4.Items.Add(AddItem, False)
                    End If
                Next Idx


            ' Same user pattern, tested against the illegal entry rows.
            Case DB_StaticVar.StaticVarTypes.EMA_Alarm_IllegalEntry
                myList = oDBMgr.GetUserNoNameCollection
                CheckedListBox4.Items.Clear()
                If oEM_Mgr.TestEMA_Req(DB_StaticVar.StaticVarTypes.EMA_Alarm_IllegalEntry, 10000) Then
                    AllUser_CB.Checked = True
                    SelectAllFlg = True
                End If
                For Idx = 1 To mylist.Count
                    AddItem = New ListBoxObj
                    UserNo = New UserList_KW
                    UserNo = CType(mylist.Item(Idx), UserList_KW)
                    AddItem.mID = UserNo.mUserNo
                    AddItem.mDescriptor = UserNo.mUserNo & " (" & UserNo.mUserFirstName & " " & UserNo.mUserLastName & ")"
                    If oEM_Mgr.TestEMA_Req(DB_StaticVar.StaticVarTypes.EMA_Alarm_IllegalEntry, _
                                                                AddItem.mID) And Not SelectAllFlg Then
                        CheckedListBox4.Items.Add(AddItem, True)
                    Else
                        CheckedListBox4.Items.Add(AddItem, False)
                    End If
                Next Idx
            ' Same user pattern, tested against the illegal access rows.
            Case DB_StaticVar.StaticVarTypes.EMA_Alarm_IllegalAccess
                myList = oDBMgr.GetUserNoNameCollection
                CheckedListBox4.Items.Clear()
                If oEM_Mgr.TestEMA_Req(DB_StaticVar.StaticVarTypes.EMA_Alarm_IllegalAccess, 10000) Then
                    AllUser_CB.Checked = True
                    SelectAllFlg = True
                End If
                For Idx = 1 To mylist.Count
                    AddItem = New ListBoxObj
                    UserNo = New UserList_KW
                    UserNo = CType(mylist.Item(Idx), UserList_KW)
                    AddItem.mID = UserNo.mUserNo
                    AddItem.mDescriptor = UserNo.mUserNo & " (" & UserNo.mUserFirstName & " " & UserNo.mUserLastName & ")"
                    If oEM_Mgr.TestEMA_Req(DB_StaticVar.StaticVarTypes.EMA_Alarm_IllegalAccess, _
                                                                AddItem.mID) And Not SelectAllFlg Then
                        CheckedListBox4.Items.Add(AddItem, True)
                    Else
                        CheckedListBox4.Items.Add(AddItem, False)
                    End If
                Next Idx
            ' Same key pattern, tested against the illegal key return rows.
            Case DB_StaticVar.StaticVarTypes.EMA_Alarm_KeyIllegalReturn
                myList = oDBMgr.GetKeyNoNameCollection
                CheckedListBox3.Items.Clear()
                If oEM_Mgr.TestEMA_Req(DB_StaticVar.StaticVarTypes.EMA_Alarm_KeyIllegalReturn, 10000) Then
                    AllKey_CB.Checked = True
                    SelectAllFlg = True
                End If
                For Idx = 1 To mylist.Count
                    AddItem = New ListBoxObj
                    KeyNo = New KeyList_KW
                    KeyNo = CType(mylist.Item(Idx), KeyList_KW)
                    AddItem.mID = KeyNo.mKeyNo
                    KeyNo.mDisplaymode = KeyList_KW.KeyListComboTypes.KeyNo_KeyName
                    AddItem.mDescriptor = KeyNo.GetKeyNameDescriptor
                    If oEM_Mgr.TestEMA_Req( _
                        DB_StaticVar.StaticVarTypes.EMA_Alarm_KeyIllegalReturn, _
                         AddItem.mID) And Not SelectAllFlg Then
                        CheckedListBox3.Items.Add(AddItem, True)
                    Else
                        CheckedListBox3.Items.Add(AddItem, False)
                    End If
                Next Idx
            ' Same key pattern, tested against the problem key rows.
            Case DB_StaticVar.StaticVarTypes.EMA_Alarm_ProblemKey
                myList = oDBMgr.GetKeyNoNameCollection
                CheckedListBox3.Items.Clear()
                If oEM_Mgr.TestEMA_Req(DB_StaticVar.StaticVarTypes.EMA_Alarm_ProblemKey, 10000) Then
                    AllKey_CB.Checked = True
                    SelectAllFlg = True
                End If
                For Idx = 1 To mylist.Count
                    AddItem = New ListBoxObj
                    KeyNo = New KeyList_KW
                    KeyNo = CType(mylist.Item(Idx), KeyList_KW)
                    AddItem.mID = KeyNo.mKeyNo
                    KeyNo.mDisplaymode = KeyList_KW.KeyListComboTypes.KeyNo_KeyName
                    AddItem.mDescriptor = KeyNo.GetKeyNameDescriptor
                    If oEM_Mgr.TestEMA_Req(DB_StaticVar.StaticVarTypes.EMA_Alarm_ProblemKey, _
                                                AddItem.mID) And Not SelectAllFlg Then
                        CheckedListBox3.Items.Add(AddItem, True)
                    Else
                        CheckedListBox3.Items.Add(AddItem, False)
                    End If
                Next Idx
            ' Same user pattern, tested against the cancel alarm rows.
            Case DB_StaticVar.StaticVarTypes.EMA_Alarm_Cancel
                myList = oDBMgr.GetUserNoNameCollection
                CheckedListBox4.Items.Clear()
                If oEM_Mgr.TestEMA_Req(DB_StaticVar.StaticVarTypes.EMA_Alarm_Cancel, 10000) Then
                    AllUser_CB.Checked = True
                    SelectAllFlg = True
                End If
                For Idx = 1 To mylist.Count
                    AddItem = New ListBoxObj
                    UserNo = New UserList_KW
                    UserNo = CType(mylist.Item(Idx), UserList_KW)
                    AddItem.mID = UserNo.mUserNo
                    AddItem.mDescriptor = UserNo.mUserNo & " (" & UserNo.mUserFirstName & " " & UserNo.mUserLastName & ")"
                    If oEM_Mgr.TestEMA_Req(DB_StaticVar.StaticVarTypes.EMA_Alarm_Cancel, _
                                              AddItem.mID) And Not SelectAllFlg Then
                        CheckedListBox4.Items.Add(AddItem, True)
                    Else
                        CheckedListBox4.Items.Add(AddItem, False)
                    End If
                Next Idx


            ' Same key pattern, tested against the secure key return rows.
            Case DB_StaticVar.StaticVarTypes.EMA_Alarm_SecureKeyReturn
                myList = oDBMgr.GetKeyNoNameCollection
                CheckedListBox3.Items.Clear()
                If oEM_Mgr.TestEMA_Req(DB_StaticVar.StaticVarTypes.EMA_Alarm_SecureKeyReturn, 10000) Then
                    AllKey_CB.Checked = True
                    SelectAllFlg = True
                End If
                For Idx = 1 To mylist.Count
                    AddItem = New ListBoxObj
                    KeyNo = New KeyList_KW
                    KeyNo = CType(mylist.Item(Idx), KeyList_KW)
                    AddItem.mID = KeyNo.mKeyNo
                    KeyNo.mDisplaymode = KeyList_KW.KeyListComboTypes.KeyNo_KeyName
                    AddItem.mDescriptor = KeyNo.GetKeyNameDescriptor
                    If oEM_Mgr.TestEMA_Req( _
                        DB_StaticVar.StaticVarTypes.EMA_Alarm_SecureKeyReturn, _
                         AddItem.mID) And Not SelectAllFlg Then
                        CheckedListBox3.Items.Add(AddItem, True)
                    Else
                        CheckedListBox3.Items.Add(AddItem, False)
                    End If
                Next Idx
            ' Any other type shows its name in a message box and leaves both lists as they were.
            Case Else
                MsgBox("Unknow Call>BuildSubItemListOnFly" & EMAType.ToString)

        End Select

    End Sub
    ''' <summary>
    ''' CB_1, CB_2, CB_3, CB_5, CB_6, CB_7, CB_8 and CB_10 share one pattern. Ticking enables the
    ''' Edit button. Unticking disables it and, when the event still has stored rows, asks whether
    ''' to clear them. On Yes the rows are reset and both panels are hidden. On No the rows stay, so
    ''' the next LoadCB_Settings ticks the box again. LoadCB_Settings only unticks a box whose
    ''' collection is empty, so its own changes never raise the question.
    ''' </summary>
    Private Sub CB_1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CB_1.CheckedChanged
        Dim AnswerVal As MsgBoxResult
        If CB_1.Checked = True Then
            Edit_1.Enabled = True
        Else
            If oEM_Mgr.oAlmKeyOverDueCol.Count > 0 Then
                AnswerVal = MessageBox.Show("Clear All Alerts?", gsAPPLICATION_NAME, MessageBoxButtons.YesNo)
                If AnswerVal = MsgBoxResult.Yes Then
                    oEM_Mgr.ResetStaticCollection(DB_StaticVar.StaticVarTypes.EMA_Alarm_KeyOverDue)
                    User_GB.Visible = False
                    Key_GB.Visible = False
                End If
            End If
            Edit_1.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Not-taken alarm box, with the same pattern as CB_1 applied to its own collection.
    ''' </summary>
    Private Sub CB_2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CB_2.CheckedChanged
        Dim AnswerVal As MsgBoxResult
        If CB_2.Checked = True Then
            Edit_2.Enabled = True
        Else
            If oEM_Mgr.oAlmKeyNotTakenCol.Count > 0 Then
                AnswerVal = MessageBox.Show("Clear All Alerts?", gsAPPLICATION_NAME, MessageBoxButtons.YesNo)
                If AnswerVal = MsgBoxResult.Yes Then
                    oEM_Mgr.ResetStaticCollection(DB_StaticVar.StaticVarTypes.EMA_Alarm_KeyNotTaken)
                    User_GB.Visible = False
                    Key_GB.Visible = False
                End If
            End If
            Edit_2.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Door-left-open box, with the same pattern applied to that user alarm's collection.
    ''' </summary>
    Private Sub CB_3_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CB_3.CheckedChanged
        Dim AnswerVal As MsgBoxResult
        If CB_3.Checked = True Then
            Edit_3.Enabled = True
        Else
            If oEM_Mgr.oAlmDoorLeftOpenCol.Count > 0 Then
                AnswerVal = MessageBox.Show("Clear All Alerts?", gsAPPLICATION_NAME, MessageBoxButtons.YesNo)
                If AnswerVal = MsgBoxResult.Yes Then
                    oEM_Mgr.ResetStaticCollection(DB_StaticVar.StaticVarTypes.EMA_Alarm_DoorLeftOpen)
                    User_GB.Visible = False
                    Key_GB.Visible = False
                End If
            End If
            Edit_3.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' CB_4 has no Edit button or panel. Ticking it writes a single 10000 row through SaveIt at
    ''' once, and unticking resets the rows without asking. LoadCB_Settings and the all-alarm
    ''' handler set this box, so both can cause these writes.
    ''' </summary>
    Private Sub CB_4_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CB_4.CheckedChanged
        If CB_4.Checked = True Then
            SaveIt(DB_StaticVar.StaticVarTypes.EMA_Alarm_IllegalEntry)
        Else
            oEM_Mgr.ResetStaticCollection(DB_StaticVar.StaticVarTypes.EMA_Alarm_IllegalEntry)
        End If
    End Sub
    ''' <summary>
    ''' Illegal access box, with the same pattern as CB_1.
    ''' </summary>
    Private Sub CB_5_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CB_5.CheckedChanged
        Dim AnswerVal As MsgBoxResult
        If CB_5.Checked = True Then
            Edit_5.Enabled = True
        Else
            If oEM_Mgr.oAlmIllegalAccessCol.Count > 0 Then
                AnswerVal = MessageBox.Show("Clear All Alerts?", gsAPPLICATION_NAME, MessageBoxButtons.YesNo)
                If AnswerVal = MsgBoxResult.Yes Then
                    oEM_Mgr.ResetStaticCollection(DB_StaticVar.StaticVarTypes.EMA_Alarm_IllegalAccess)
                    User_GB.Visible = False
                    Key_GB.Visible = False
                End If
            End If
            Edit_5.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Illegal key return box, with the same pattern as CB_1.
    ''' </summary>
    Private Sub CB_6_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CB_6.CheckedChanged
        Dim AnswerVal As MsgBoxResult
        If CB_6.Checked = True Then
            Edit_6.Enabled = True
        Else
            If oEM_Mgr.oAlmIllegalKeyReturnCol.Count > 0 Then
                AnswerVal = MessageBox.Show("Clear All Alerts?", gsAPPLICATION_NAME, MessageBoxButtons.YesNo)
                If AnswerVal = MsgBoxResult.Yes Then
                    oEM_Mgr.ResetStaticCollection(DB_StaticVar.StaticVarTypes.EMA_Alarm_KeyIllegalReturn)
                    User_GB.Visible = False
                    Key_GB.Visible = False
                End If
            End If
            Edit_6.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Problem key box, with the same pattern as CB_1.
    ''' </summary>
    Private Sub CB_7_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CB_7.CheckedChanged
        Dim AnswerVal As MsgBoxResult
        If CB_7.Checked = True Then
            Edit_7.Enabled = True
        Else
            If oEM_Mgr.oAlmProblemKeyCol.Count > 0 Then
                AnswerVal = MessageBox.Show("Clear All Alerts?", gsAPPLICATION_NAME, MessageBoxButtons.YesNo)
                If AnswerVal = MsgBoxResult.Yes Then
                    oEM_Mgr.ResetStaticCollection(DB_StaticVar.StaticVarTypes.EMA_Alarm_ProblemKey)
                    User_GB.Visible = False
                    Key_GB.Visible = False
                End If
            End If
            Edit_7.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Cancel alarm box, with the same pattern as CB_1.
    ''' </summary>
    Private Sub CB_8_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CB_8.CheckedChanged
        Dim AnswerVal As MsgBoxResult
        If CB_8.Checked = True Then
            Edit_8.Enabled = True
        Else
            If oEM_Mgr.oAlmCancelCol.Count > 0 Then
                AnswerVal = MessageBox.Show("Clear All Alerts?", gsAPPLICATION_NAME, MessageBoxButtons.YesNo)
                If AnswerVal = MsgBoxResult.Yes Then
                    oEM_Mgr.ResetStaticCollection(DB_StaticVar.StaticVarTypes.EMA_Alarm_Cancel)

                    User_GB.Visible = False
                    Key_GB.Visible = False
                End If
            End If
            Edit_8.Enabled = False
        End If

    End Sub
    ''' <summary>
    ''' CB_9 works like CB_4 for the AC power alarm: a tick saves the 10000 row at once, and an
    ''' untick resets it without asking.
    ''' </summary>
    Private Sub CB_9_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CB_9.CheckedChanged
        If CB_9.Checked = True Then
            SaveIt(DB_StaticVar.StaticVarTypes.EMA_Alarm_ACPower)
        Else
            oEM_Mgr.ResetStaticCollection(DB_StaticVar.StaticVarTypes.EMA_Alarm_ACPower)
        End If

    End Sub
    ''' <summary>
    ''' Secure key return box, with the same pattern as CB_1.
    ''' </summary>
    Private Sub CB_10_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CB_10.CheckedChanged
        Dim AnswerVal As MsgBoxResult
        If CB_10.Checked = True Then
            Edit_10.Enabled = True
        Else
            If oEM_Mgr.oAlmSecureKeyReturnCol.Count > 0 Then
                AnswerVal = MessageBox.Show("Clear All Alerts?", gsAPPLICATION_NAME, MessageBoxButtons.YesNo)
                If AnswerVal = MsgBoxResult.Yes Then
                    oEM_Mgr.ResetStaticCollection(DB_StaticVar.StaticVarTypes.EMA_Alarm_SecureKeyReturn)
                    User_GB.Visible = False
                    Key_GB.Visible = False
                End If
            End If
            Edit_10.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Only enables or disables list 1. The choice is stored when SaveIt_CMD1 is pressed; if the
    ''' box is clear then, the remove rows are reset and nothing is written.
    ''' </summary>
    Private Sub RemoveKeyCB_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveKeyCB.CheckedChanged
        If RemoveKeyCB.Checked = True Then
            CheckedListBox1.Enabled = True
        Else
            CheckedListBox1.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Same as RemoveKeyCB, for list 2 and the return rows.
    ''' </summary>
    Private Sub ReturnKeyCB_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReturnKeyCB.CheckedChanged
        If ReturnKeyCB.Checked = True Then
            CheckedListBox2.Enabled = True
        Else
            CheckedListBox2.Enabled = False
        End If

    End Sub
    ''' <summary>
    ''' Each Edit button sets the panel title from its event box text and records the alarm type for
    ''' the save buttons. It then rebuilds the list. Key alarms show Key_GB and user alarms show
    ''' User_GB; the other panel is hidden so only one is open.
    ''' </summary>
    Private Sub Edit_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Edit_1.Click

        Key_GB.Visible = True
        User_GB.Visible = False
        LBL_K_Descriptor.Text = CB_1.Text
        mLocalEMAType = DB_StaticVar.StaticVarTypes.EMA_Alarm_KeyOverDue
        BuildSubItemListOnFly(mLocalEMAType)

    End Sub
    ''' <summary>
    ''' Opens the key panel for the not-taken alarm.
    ''' </summary>
    Private Sub Edit_2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Edit_2.Click
        Key_GB.Visible = True
        User_GB.Visible = False
        LBL_K_Descriptor.Text = CB_2.Text
        mLocalEMAType = DB_StaticVar.StaticVarTypes.EMA_Alarm_KeyNotTaken
        BuildSubItemListOnFly(mLocalEMAType)
    End Sub
    ''' <summary>
    ''' Opens the user panel for the door-left-open alarm.
    ''' </summary>
    Private Sub Edit_3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Edit_3.Click
        Key_GB.Visible = False
        User_GB.Visible = True
        LBL_U_Descriptor.Text = CB_3.Text
        mLocalEMAType = DB_StaticVar.StaticVarTypes.EMA_Alarm_DoorLeftOpen
        BuildSubItemListOnFly(mLocalEMAType)
    End Sub
    ''' <summary>
    ''' Opens the user panel for the illegal access alarm.
    ''' </summary>
    Private Sub Edit_5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Edit_5.Click
        User_GB.Visible = True
        Key_GB.Visible = False
        LBL_U_Descriptor.Text = CB_5.Text
        mLocalEMAType = DB_StaticVar.StaticVarTypes.EMA_Alarm_IllegalAccess
        BuildSubItemListOnFly(mLocalEMAType)
    End Sub
    ''' <summary>
    ''' Opens the key panel for the illegal key return alarm.
    ''' </summary>
    Private Sub Edit_6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Edit_6.Click
        Key_GB.Visible = True
        User_GB.Visible = False
        LBL_K_Descriptor.Text = CB_6.Text
        mLocalEMAType = DB_StaticVar.StaticVarTypes.EMA_Alarm_KeyIllegalReturn
        BuildSubItemListOnFly(mLocalEMAType)

    End Sub
    ''' <summary>
    ''' Opens the key panel for the problem key alarm.
    ''' </summary>
    Private Sub Edit_7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Edit_7.Click
        Key_GB.Visible = True
        User_GB.Visible = False
        LBL_K_Descriptor.Text = CB_7.Text
        mLocalEMAType = DB_StaticVar.StaticVarTypes.EMA_Alarm_ProblemKey
        BuildSubItemListOnFly(mLocalEMAType)
    End Sub
    ''' <summary>
    ''' Opens the user panel for the cancel alarm.
    ''' </summary>
    Private Sub Edit_8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Edit_8.Click
        User_GB.Visible = True
        Key_GB.Visible = False
        LBL_U_Descriptor.Text = CB_8.Text
        mLocalEMAType = DB_StaticVar.StaticVarTypes.EMA_Alarm_Cancel
        BuildSubItemListOnFly(mLocalEMAType)
    End Sub
    ''' <summary>
    ''' Opens the key panel for the secure key return alarm.
    ''' </summary>
    Private Sub Edit_10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Edit_10.Click
        Key_GB.Visible = True
        User_GB.Visible = False
        LBL_K_Descriptor.Text = CB_10.Text
        mLocalEMAType = DB_StaticVar.StaticVarTypes.EMA_Alarm_SecureKeyReturn
        BuildSubItemListOnFly(mLocalEMAType)
    End Sub
    ''' <summary>
    ''' Closing a panel drops any unsaved ticks, since the next Edit click clears the list and
    ''' rebuilds it from the stored rows.
    ''' </summary>
    Private Sub UserGB_Close_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles UserGB_Close.Click
        User_GB.Visible = False
    End Sub
    Private Sub KeyGB_Close_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles KeyGB_Close.Click
        Key_GB.Visible = False
    End Sub
    ''' <summary>
    ''' Sets every box from the manager's current collections; a box is ticked when its collection
    ''' has at least one row. Setting Checked raises the box handlers, so CB_4 and CB_9 may write or
    ''' reset rows here, and the Edit buttons follow the ticks. Callers must reload the collections
    ''' first, as the save buttons do, or the boxes show the old counts.
    ''' </summary>
    Private Sub LoadCB_Settings()
        'Related to Removing Key position
        If oEM_Mgr.oRemoveKeyCol.Count > 0 Then
            ' List 1 is enabled here as well as in RemoveKeyCB's handler, because that handler
            ' does not run when Checked already has this value.
            RemoveKeyCB.Checked = True
            CheckedListBox1.Enabled = True
        Else
            RemoveKeyCB.Checked = False
            CheckedListBox1.Enabled = False
        End If
        'Related to Returning an Key
        If oEM_Mgr.oReturnKeyCol.Count > 0 Then
            ReturnKeyCB.Checked = True
            CheckedListBox2.Enabled = True
        Else
            ReturnKeyCB.Checked = False
            CheckedListBox2.Enabled = False
        End If
        ' related to Alarm 
        If oEM_Mgr.oAlmKeyOverDueCol.Count > 0 Then
            CB_1.Checked = True
        Else
            CB_1.Checked = False
        End If
        If oEM_Mgr.oAlmKeyNotTakenCol.Count > 0 Then
            CB_2.Checked = True
        Else
            CB_2.Checked = False
        End If
        If oEM_Mgr.oAlmDoorLeftOpenCol.Count > 0 Then
            CB_3.Checked = True
        Else
            CB_3.Checked = False
        End If
        ' Ticking CB_4 runs SaveIt for illegal entry, which resets and writes the 10000 row again.
        ' Unticking it runs the reset.
        If oEM_Mgr.oAlmIllegalEntryCol.Count > 0 Then
            CB_4.Checked = True
        Else
            CB_4.Checked = False
        End If
        If oEM_Mgr.oAlmIllegalAccessCol.Count > 0 Then
            CB_5.Checked = True
        Else
            CB_5.Checked = False
        End If
        If oEM_Mgr.oAlmIllegalKeyReturnCol.Count > 0 Then
            CB_6.Checked = True
        Else
            CB_6.Checked = False
        End If
        If oEM_Mgr.oAlmProblemKeyCol.Count > 0 Then
            CB_7.Checked = True
        Else
            CB_7.Checked = False
        End If
        If oEM_Mgr.oAlmCancelCol.Count > 0 Then
            CB_8.Checked = True
        Else
            CB_8.Checked = False
        End If
        ' Same as CB_4, for CB_9 and the AC power rows.
        If oEM_Mgr.oAlmACPowerLossCol.Count > 0 Then
            CB_9.Checked = True
        Else
            CB_9.Checked = False
        End If
        If oEM_Mgr.oAlmSecureKeyReturnCol.Count > 0 Then
            CB_10.Checked = True
        Else
            CB_10.Checked = False
        End If
        ' When the all-alarm flag is set, its handler must run once so every box ends up ticked
        ' and locked. Setting Checked to True only raises CheckedChanged if the box was clear.
        ' When the box is already ticked, the handler is therefore called directly first, so
        ' either way it runs exactly once.
        If oEM_Mgr.oKP_ConfigMgr.KW_Info.mEmailAlarmAll = True Then
            If AllAlarmCB.Checked Then AllAlarmCB_CheckedChanged(AllAlarmCB, System.EventArgs.Empty)
            AllAlarmCB.Checked = True
        Else
            AllAlarmCB.Checked = False
        End If

        ' Changing Audible_Cb here raises its handler, which saves the same value back.
        If oEM_Mgr.oKP_ConfigMgr.KW_Info.mAudibleEmailAlertFlag = True Then
            Audible_Cb.Checked = True
        Else
            Audible_Cb.Checked = False
        End If

    End Sub
    ''' <summary>
    ''' Rewrites the stored rows for one event type from the form. Each case resets that type first.
    ''' It then writes one DB_StaticVar per ticked list entry, with mStaticVarID set to the type and
    ''' mN1 to the entry's number. When the matching all box is ticked it writes a single row with
    ''' mN1 = 10000 instead. Types with no case leave without changes, and one DBstat object is
    ''' refilled for every row.
    ''' </summary>
    Private Sub SaveIt(ByVal EMA_Type As DB_StaticVar.StaticVarTypes)
        Dim DBstat As DB_StaticVar = New DB_StaticVar
        Dim AddItem As ListBoxObj = New ListBoxObj
        Dim Idx As Integer


        Select Case EMA_Type
            Case DB_StaticVar.StaticVarTypes.EMA_RemoveKey
                ' The reset comes before RemoveKeyCB is checked, so an unticked box leaves this
                ' event with no rows.
                oEM_Mgr.ResetStaticCollection(DB_StaticVar.StaticVarTypes.EMA_RemoveKey)
                If RemoveKeyCB.Checked = True Then
                    ' If the box is ticked but no key is, the box is unticked instead of saving.
                    ' That change only runs RemoveKeyCB's handler, which disables list 1; it does
                    ' not write anything.
                    If CheckedListBox1.CheckedItems.Count > 0 Then
                        For Idx = 0 To CheckedListBox1.Items.Count - 1
                            ' GetItemCheckState returns a CheckState. Used as a Boolean, Unchecked
                            ' is False, and both Checked and Indeterminate are True.
                            If CheckedListBox1.GetItemCheckState(Idx) Then
                                ' The list holds ListBoxObj entries added by Init, so mID is the
                                ' key number. Example: ticking keys 2 and 5 writes two rows, one
                                ' with mN1 = 2 and one with mN1 = 5.
                                AddItem = CheckedListBox1.Items(Idx)
                                DBstat.mStaticVarID = DB_StaticVar.StaticVarTypes.EMA_RemoveKey
                                DBstat.mN1 = AddItem.mID
                                oEM_Mgr.SaveEMAStaticInfo(DBstat)
                            End If
                        Next Idx
                    Else
                        RemoveKeyCB.Checked = False
                    End If
                Else
                End If
            Case DB_StaticVar.StaticVarTypes.EMA_ReturnKey

                ' Same reset-then-write order as the remove case, using list 2 and ReturnKeyCB.
                oEM_Mgr.ResetStaticCollection(DB_StaticVar.StaticVarTypes.EMA_ReturnKey)
                If ReturnKeyCB.Checked = True Then
                    If CheckedListBox2.CheckedItems.Count > 0 Then
                        For Idx = 0 To CheckedListBox2.Items.Count - 1
                            If CheckedListBox2.GetItemCheckState(Idx) Then
                                AddItem = CheckedListBox2.Items(Idx)
                                DBstat.mStaticVarID = DB_StaticVar.StaticVarTypes.EMA_ReturnKey
                                DBstat.mN1 = AddItem.mID
                                oEM_Mgr.SaveEMAStaticInfo(DBstat)
                            End If
                        Next Idx
                    Else
                        ReturnKeyCB.Checked = False
                    End If
                Else
                End If
            ' Alarm cases read the panel list and the all box, not the event box.
            Case DB_StaticVar.StaticVarTypes.EMA_Alarm_KeyOverDue
                oEM_Mgr.ResetStaticCollection(DB_StaticVar.StaticVarTypes.EMA_Alarm_KeyOverDue)
                ' With the all box clear and nothing ticked, only the reset happens. The
                ' collection then ends empty, and the LoadCB_Settings that follows every save
                ' unticks CB_1.
                If AllKey_CB.Checked = False Then
                    If CheckedListBox3.CheckedItems.Count > 0 Then
                        For Idx = 0 To CheckedListBox3.Items.Count - 1
                            If CheckedListBox3.GetItemCheckState(Idx) Then
                                AddItem = CheckedListBox3.Items(Idx)
                                DBstat.mStaticVarID = DB_StaticVar.StaticVarTypes.EMA_Alarm_KeyOverDue
                                DBstat.mN1 = AddItem.mID
                                oEM_Mgr.SaveEMAStaticInfo(DBstat)
                            End If
                        Next Idx
                    End If
                Else
                    DBstat.mStaticVarID = DB_StaticVar.StaticVarTypes.EMA_Alarm_KeyOverDue
                    ' One 10000 row replaces all the per-key rows. BuildSubItemListOnFly looks for
                    ' this number to tick the all box again.
                    DBstat.mN1 = 10000
                    oEM_Mgr.SaveEMAStaticInfo(DBstat)
                End If

            ' Same as the overdue case, for the not-taken alarm.
            Case DB_StaticVar.StaticVarTypes.EMA_Alarm_KeyNotTaken
                oEM_Mgr.ResetStaticCollection(DB_StaticVar.StaticVarTypes.EMA_Alarm_KeyNotTaken)
                If AllKey_CB.Checked = False Then
                    If CheckedListBox3.CheckedItems.Count > 0 Then
                        For Idx = 0 To CheckedListBox3.Items.Count - 1
                            If CheckedListBox3.GetItemCheckState(Idx) Then
                                AddItem = CheckedListBox3.Items(Idx)
                                DBstat.mStaticVarID = DB_StaticVar.StaticVarTypes.EMA_Alarm_KeyNotTaken
                                DBstat.mN1 = AddItem.mID
                                oEM_Mgr.SaveEMAStaticInfo(DBstat)
                            End If
                        Next Idx
                    End If
                Else
                    DBstat.mStaticVarID = DB_StaticVar.StaticVarTypes.EMA_Alarm_KeyNotTaken
                    DBstat.mN1 = 10000
                    oEM_Mgr.SaveEMAStaticInfo(DBstat)
                End If

            ' User alarm case: the same steps, reading list 4 and AllUser_CB.
            Case DB_StaticVar.StaticVarTypes.EMA_Alarm_DoorLeftOpen
                oEM_Mgr.ResetStaticCollection(DB_StaticVar.StaticVarTypes.EMA_Alarm_DoorLeftOpen)
                If AllUser_CB.Checked = False Then
                    If CheckedListBox4.CheckedItems.Count > 0 Then
                        For Idx = 0 To CheckedListBox4.Items.Count - 1
                            If CheckedListBox4.GetItemCheckState(Idx) Then
                                AddItem = CheckedListBox4.Items(Idx)
                                DBstat.mStaticVarID = DB_StaticVar.StaticVarTypes.EMA_Alarm_DoorLeftOpen
                                DBstat.mN1 = AddItem.mID
                                oEM_Mgr.SaveEMAStaticInfo(DBstat)
                            End If
                        Next Idx
                    End If
                Else
                    DBstat.mStaticVarID = DB_StaticVar.StaticVarTypes.EMA_Alarm_DoorLeftOpen
                    DBstat.mN1 = 10000
                    oEM_Mgr.SaveEMAStaticInfo(DBstat)
                End If

            ' Illegal entry always gets the single 10000 row. No list is read, whatever AllUser_CB
            ' shows.
            Case DB_StaticVar.StaticVarTypes.EMA_Alarm_IllegalEntry
                oEM_Mgr.ResetStaticCollection(DB_StaticVar.StaticVarTypes.EMA_Alarm_IllegalEntry)
                DBstat.mStaticVarID = DB_StaticVar.StaticVarTypes.EMA_Alarm_IllegalEntry
                DBstat.mN1 = 10000
                oEM_Mgr.SaveEMAStaticInfo(DBstat)
            ' Same user steps, for the illegal access alarm.
            Case DB_StaticVar.StaticVarTypes.EMA_Alarm_IllegalAccess
                oEM_Mgr.ResetStaticCollection(DB_StaticVar.StaticVarTypes.EMA_Alarm_IllegalAccess)
                If AllUser_CB.Checked = False Then
                    If CheckedListBox4.CheckedItems.Count > 0 Then
                        For Idx = 0 To CheckedListBox4.Items.Count - 1
                            If CheckedListBox4.GetItemCheckState(Idx) Then
                                AddItem = CheckedListBox4.Items(Idx)
                                DBstat.mStaticVarID = DB_StaticVar.StaticVarTypes.EMA_Alarm_IllegalAccess
                                DBstat.mN1 = AddItem.mID
                                oEM_Mgr.SaveEMAStaticInfo(DBstat)
                            End If
                        Next Idx
                    End If
                Else
                    DBstat.mStaticVarID = DB_StaticVar.StaticVarTypes.EMA_Alarm_IllegalAccess
                    DBstat.mN1 = 10000
                    oEM_Mgr.SaveEMAStaticInfo(DBstat)
                End If

            ' Same key steps, for the illegal key return alarm.
            Case DB_StaticVar.StaticVarTypes.EMA_Alarm_KeyIllegalReturn
                oEM_Mgr.ResetStaticCollection(DB_StaticVar.StaticVarTypes.EMA_Alarm_KeyIllegalReturn)
                If AllKey_CB.Checked = False Then
                    If CheckedListBox3.CheckedItems.Count > 0 Then
                        For Idx = 0 To CheckedListBox3.Items.Count - 1
                            If CheckedListBox3.GetItemCheckState(Idx) Then
                                AddItem = CheckedListBox3.Items(Idx)
                                DBstat.mStaticVarID = DB_StaticVar.StaticVarTypes.EMA_Alarm_KeyIllegalReturn
                                DBstat.mN1 = AddItem.mID
                                oEM_Mgr.SaveEMAStaticInfo(DBstat)
                            End If
                        Next Idx
                    End If
                Else
                    DBstat.mStaticVarID = DB_StaticVar.StaticVarTypes.EMA_Alarm_KeyIllegalReturn
                    DBstat.mN1 = 10000
                    oEM_Mgr.SaveEMAStaticInfo(DBstat)
                End If

            ' Same key steps, for the problem key alarm.
            Case DB_StaticVar.StaticVarTypes.EMA_Alarm_ProblemKey
                oEM_Mgr.ResetStaticCollection(DB_StaticVar.StaticVarTypes.EMA_Alarm_ProblemKey)
                If AllKey_CB.Checked = False Then
                    If CheckedListBox3.CheckedItems.Count > 0 Then
                        For Idx = 0 To CheckedListBox3.Items.Count - 1
                            If CheckedListBox3.GetItemCheckState(Idx) Then
                                AddItem = CheckedListBox3.Items(Idx)
                                DBstat.mStaticVarID = DB_StaticVar.StaticVarTypes.EMA_Alarm_ProblemKey
                                DBstat.mN1 = AddItem.mID
                                oEM_Mgr.SaveEMAStaticInfo(DBstat)
                            End If
                        Next Idx
                    End If
                Else
                    DBstat.mStaticVarID = DB_StaticVar.StaticVarTypes.EMA_Alarm_ProblemKey
                    DBstat.mN1 = 10000
                    oEM_Mgr.SaveEMAStaticInfo(DBstat)
                End If

            ' Same user steps, for the cancel alarm.
            Case DB_StaticVar.StaticVarTypes.EMA_Alarm_Cancel
                oEM_Mgr.ResetStaticCollection(DB_StaticVar.StaticVarTypes.EMA_Alarm_Cancel)
                If AllUser_CB.Checked = False Then
                    If CheckedListBox4.CheckedItems.Count > 0 Then
                        For Idx = 0 To CheckedListBox4.Items.Count - 1
                            If CheckedListBox4.GetItemCheckState(Idx) Then
                                AddItem = CheckedListBox4.Items(Idx)
                                DBstat.mStaticVarID = DB_StaticVar.StaticVarTypes.EMA_Alarm_Cancel
                                DBstat.mN1 = AddItem.mID
                                oEM_Mgr.SaveEMAStaticInfo(DBstat)
                            End If
                        Next Idx
                    End If
                Else
                    DBstat.mStaticVarID = DB_StaticVar.StaticVarTypes.EMA_Alarm_Cancel
                    DBstat.mN1 = 10000
                    oEM_Mgr.SaveEMAStaticInfo(DBstat)
                End If
            ' AC power is handled like illegal entry: a reset followed by one 10000 row.
            Case DB_StaticVar.StaticVarTypes.EMA_Alarm_ACPower
                oEM_Mgr.ResetStaticCollection(DB_StaticVar.StaticVarTypes.EMA_Alarm_ACPower)
                DBstat.mStaticVarID = DB_StaticVar.StaticVarTypes.EMA_Alarm_ACPower
                DBstat.mN1 = 10000
                oEM_Mgr.SaveEMAStaticInfo(DBstat)

            ' Same key steps, for the secure key return alarm.
            Case DB_StaticVar.StaticVarTypes.EMA_Alarm_SecureKeyReturn
                oEM_Mgr.ResetStaticCollection(DB_StaticVar.StaticVarTypes.EMA_Alarm_SecureKeyReturn)
                If AllKey_CB.Checked = False Then
                    If CheckedListBox3.CheckedItems.Count > 0 Then
                        For Idx = 0 To CheckedListBox3.Items.Count - 1
                            If CheckedListBox3.GetItemCheckState(Idx) Then
                                AddItem = CheckedListBox3.Items(Idx)
                                DBstat.mStaticVarID = DB_StaticVar.StaticVarTypes.EMA_Alarm_SecureKeyReturn
                                DBstat.mN1 = AddItem.mID
                                oEM_Mgr.SaveEMAStaticInfo(DBstat)
                            End If
                        Next Idx
                    End If
                Else
                    DBstat.mStaticVarID = DB_StaticVar.StaticVarTypes.EMA_Alarm_SecureKeyReturn
                    DBstat.mN1 = 10000
                    oEM_Mgr.SaveEMAStaticInfo(DBstat)
                End If
            Case Else
                Exit Sub

        End Select


    End Sub
    ''' <summary>
    ''' Saves both key lists, reloads the manager's collections so their counts are current, then
    ''' refreshes the boxes. Without the reload, LoadCB_Settings would read counts from before the
    ''' save.
    ''' </summary>
    Private Sub SaveIt_CMD1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveIt_CMD1.Click
        SaveIt(DB_StaticVar.StaticVarTypes.EMA_RemoveKey)
        SaveIt(DB_StaticVar.StaticVarTypes.EMA_ReturnKey)
        oEM_Mgr.Load_EMA_Collections()
        LoadCB_Settings()

    End Sub
    ''' <summary>
    ''' Save button on the user panel. It saves whichever alarm the last Edit click chose, hides
    ''' both panels, then reloads the collections and boxes in the same order as SaveIt_CMD1.
    ''' </summary>
    Private Sub SaveIt_CMD4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveIt_CMD4.Click
        SaveIt(mLocalEMAType)
        User_GB.Visible = False
        Key_GB.Visible = False
        oEM_Mgr.Load_EMA_Collections()
        LoadCB_Settings()
    End Sub
    ''' <summary>
    ''' The key panel's save button does the same as the user panel's, since mLocalEMAType already
    ''' decides which list SaveIt reads.
    ''' </summary>
    Private Sub SaveIt_CMD3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveIt_CMD3.Click
        SaveIt(mLocalEMAType)
        User_GB.Visible = False
        Key_GB.Visible = False
        oEM_Mgr.Load_EMA_Collections()
        LoadCB_Settings()
    End Sub

    ''' <summary>
    ''' Turning the all-alarm box on saves the flag, updates the in-memory config and ticks every
    ''' event box. Each tick runs that box's handler: CB_4 and CB_9 write their 10000 rows, and the
    ''' others enable their Edit buttons, which the lines below then disable again. All boxes, Edit
    ''' buttons and both panels are then locked.
    ''' </summary>
    Private Sub AllAlarmCB_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AllAlarmCB.CheckedChanged
        If AllAlarmCB.Checked = True Then
            oEM_Mgr.SaveAllAlarmFlag(True)
            oEM_Mgr.oKP_ConfigMgr.KW_Info.mEmailAlarmAll = True
            CB_1.Checked = True
            CB_1.Enabled = False
            CB_2.Checked = True
            CB_2.Enabled = False
            CB_3.Checked = True
            CB_3.Enabled = False
            CB_4.Checked = True
            CB_4.Enabled = False
            CB_5.Checked = True
            CB_5.Enabled = False
            CB_6.Checked = True
            CB_6.Enabled = False
            CB_7.Checked = True
            CB_7.Enabled = False
            CB_8.Checked = True
            CB_8.Enabled = False
            CB_9.Checked = True
            CB_9.Enabled = False
            CB_10.Checked = True
            CB_10.Enabled = False
            Edit_1.Enabled = False
            Edit_2.Enabled = False
            Edit_3.Enabled = False
            Edit_5.Enabled = False
            Edit_6.Enabled = False
            Edit_7.Enabled = False
            Edit_8.Enabled = False
            Edit_10.Enabled = False

            User_GB.Enabled = False
            Key_GB.Enabled = False
            User_GB.Visible = False
            Key_GB.Visible = False


        Else

            ' The flag is cleared in the config before LoadCB_Settings runs. Otherwise
            ' LoadCB_Settings would still see it set and tick this box again.
            oEM_Mgr.SaveAllAlarmFlag(False)
            oEM_Mgr.oKP_ConfigMgr.KW_Info.mEmailAlarmAll = False

            ' LoadCB_Settings restores each box from the stored collections. The boxes are then
            ' re-enabled, and each Edit button only where its box is ticked.
            LoadCB_Settings()
            CB_1.Enabled = True
            If CB_1.Checked = True Then Edit_1.Enabled = True
            CB_2.Enabled = True
            If CB_2.Checked = True Then Edit_2.Enabled = True
            CB_3.Enabled = True
            If CB_3.Checked = True Then Edit_3.Enabled = True
            CB_4.Enabled = True
            ' Unticking CB_4 runs its handler, which resets the illegal entry rows.
            CB_4.Checked = False
            'MUST SET to false so that a user can not put their 
            'finger on the screen at power up and pre create a illegal 
            'access to cause alerm to sound
            CB_5.Enabled = True
            If CB_5.Checked = True Then Edit_5.Enabled = True
            CB_6.Enabled = True
            If CB_6.Checked = True Then Edit_6.Enabled = True
            CB_7.Enabled = True
            If CB_7.Checked = True Then Edit_7.Enabled = True
            CB_8.Enabled = True
            If CB_8.Checked = True Then Edit_8.Enabled = True
            CB_9.Enabled = True
            ' Unticking CB_9 likewise runs its handler, which resets the AC power rows.
            CB_9.Checked = False
            'MUST SET to false so that a user can not put their 
            'finger on the screen at power up cause problems
            CB_10.Enabled = True
            If CB_10.Checked = True Then Edit_10.Enabled = True

            ' Both panels are re-enabled but stay hidden until an Edit button opens one.
            User_GB.Enabled = True
            Key_GB.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Saves the three recipient boxes and the sender name exactly as typed; this form checks none
    ''' of them first.
    ''' </summary>
    Private Sub SaveEmailUsers_Cmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveEmailUsers_Cmd.Click
        oEM_Mgr.SaveEmailRecipients(EM_User1.Text, EM_User2.Text, EM_User3.Text, SenderNametxt.Text)
    End Sub

    ''' <summary>
    ''' Saves on every change, including changes made by LoadCB_Settings when it reads the stored
    ''' flag.
    ''' </summary>
    Private Sub Audible_Cb_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Audible_Cb.CheckedChanged
        If Audible_Cb.Checked = True Then
            oEM_Mgr.SaveAudibleAlertSetting(True)
        Else
            oEM_Mgr.SaveAudibleAlertSetting(False)
        End If
    End Sub

    ''' <summary>
    ''' Fills captions from a ResourceManager over the "KeyPro.KeyPro" resources in the assembly
    ''' that holds frmConfigureKW, looked up for CurrentCulture. GetString returns Nothing for a
    ''' name it cannot find.
    ''' </summary>
    Private Sub Globalize()
        Dim MyMsg As System.Resources.ResourceManager = New System.Resources.ResourceManager("KeyPro.KeyPro", GetType(frmConfigureKW).Module.Assembly)
        'Forms
        Me.Text = MyMsg.GetString("3162", System.Globalization.CultureInfo.CurrentCulture)
        ' Tab captions are set by index, so they depend on the order of the tab pages.
        TabControl1.TabPages.Item(0).Text = MyMsg.GetString("3160", System.Globalization.CultureInfo.CurrentCulture)
        TabControl1.TabPages.Item(1).Text = MyMsg.GetString("3161", System.Globalization.CultureInfo.CurrentCulture)
        'labels
        Label1.Text = MyMsg.GetString("3163", System.Globalization.CultureInfo.CurrentCulture)

        'Checkboxes
        Audible_Cb.Text = MyMsg.GetString("3164", System.Globalization.CultureInfo.CurrentCulture)
        RemoveKeyCB.Text = MyMsg.GetString("3165", System.Globalization.CultureInfo.CurrentCulture)
        ReturnKeyCB.Text = MyMsg.GetString("3166", System.Globalization.CultureInfo.CurrentCulture)
        SaveIt_CMD1.Text = MyMsg.GetString("3167", System.Globalization.CultureInfo.CurrentCulture)
        AllAlarmCB.Text = MyMsg.GetString("3168", System.Globalization.CultureInfo.CurrentCulture)
        CB_1.Text = MyMsg.GetString("3169", System.Globalization.CultureInfo.CurrentCulture)
        CB_2.Text = MyMsg.GetString("3170", System.Globalization.CultureInfo.CurrentCulture)
        CB_3.Text = MyMsg.GetString("3171", System.Globalization.CultureInfo.CurrentCulture)
        CB_4.Text = MyMsg.GetString("3172", System.Globalization.CultureInfo.CurrentCulture)
        CB_5.Text = MyMsg.GetString("3173", System.Globalization.CultureInfo.CurrentCulture)
        CB_6.Text = MyMsg.GetString("3174", System.Globalization.CultureInfo.CurrentCulture)
        CB_7.Text = MyMsg.GetString("3175", System.Globalization.CultureInfo.CurrentCulture)
        CB_8.Text = MyMsg.GetString("3176", System.Globalization.CultureInfo.CurrentCulture)
        CB_9.Text = MyMsg.GetString("3178", System.Globalization.CultureInfo.CurrentCulture)
        CB_10.Text = MyMsg.GetString("3177", System.Globalization.CultureInfo.CurrentCulture)
        'Buttons
        Edit_1.Text = MyMsg.GetString("3179", System.Globalization.CultureInfo.CurrentCulture)
        Edit_2.Text = MyMsg.GetString("3179", System.Globalization.CultureInfo.CurrentCulture)
        Edit_3.Text = MyMsg.GetString("3179", System.Globalization.CultureInfo.CurrentCulture)
        Edit_5.Text = MyMsg.GetString("3179", System.Globalization.CultureInfo.CurrentCulture)
        Edit_6.Text = MyMsg.GetString("3179", System.Globalization.CultureInfo.CurrentCulture)
        Edit_7.Text = MyMsg.GetString("3179", System.Globalization.CultureInfo.CurrentCulture)
        Edit_8.Text = MyMsg.GetString("3179", System.Globalization.CultureInfo.CurrentCulture)
        Edit_10.Text = MyMsg.GetString("3179", System.Globalization.CultureInfo.CurrentCulture)
        Key_GB.Text = MyMsg.GetString("3184", System.Globalization.CultureInfo.CurrentCulture)
        AllKey_CB.Text = MyMsg.GetString("3185", System.Globalization.CultureInfo.CurrentCulture)
        KeyGB_Close.Text = MyMsg.GetString("3182", System.Globalization.CultureInfo.CurrentCulture)
        SaveIt_CMD3.Text = MyMsg.GetString("3183", System.Globalization.CultureInfo.CurrentCulture)
        User_GB.Text = MyMsg.GetString("3180", System.Globalization.CultureInfo.CurrentCulture)
        AllUser_CB.Text = MyMsg.GetString("3181", System.Globalization.CultureInfo.CurrentCulture)
        UserGB_Close.Text = MyMsg.GetString("3182", System.Globalization.CultureInfo.CurrentCulture)
        SaveIt_CMD4.Text = MyMsg.GetString("3183", System.Globalization.CultureInfo.CurrentCulture)
        MailFrom_gb.Text = MyMsg.GetString("3220", System.Globalization.CultureInfo.CurrentCulture)
        Label5.Text = MyMsg.GetString("3221", System.Globalization.CultureInfo.CurrentCulture)
        GroupBox2.Text = MyMsg.GetString("3222", System.Globalization.CultureInfo.CurrentCulture)
        Label2.Text = MyMsg.GetString("3223", System.Globalization.CultureInfo.CurrentCulture)
        Label3.Text = MyMsg.GetString("3224", System.Globalization.CultureInfo.CurrentCulture)
        Label4.Text = MyMsg.GetString("3225", System.Globalization.CultureInfo.CurrentCulture)
        SaveEmailUsers_Cmd.Text = MyMsg.GetString("3226", System.Globalization.CultureInfo.CurrentCulture)


    End Sub

    ''' <summary>
    ''' Greys out list 4 while all users is chosen. Its ticks remain, but SaveIt ignores them while
    ''' this box is ticked.
    ''' </summary>
    Private Sub AllUser_CB_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AllUser_CB.CheckedChanged
        If AllUser_CB.Checked Then
            CheckedListBox4.Enabled = False
        Else
            CheckedListBox4.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Same as AllUser_CB, for list 3 and all keys.
    ''' </summary>
    Private Sub AllKey_CB_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AllKey_CB.CheckedChanged
        If AllKey_CB.Checked Then
            CheckedListBox3.Enabled = False
        Else
            CheckedListBox3.Enabled = True
        End If
    End Sub
End Class
