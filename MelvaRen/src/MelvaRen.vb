' Keeps ten key slots on a form, each drawn with a picture box, a key-number label, a kill button
' and a note button, and holds per-slot state in parallel arrays. SetSlot_KeyRemoveStatus and
' SetSlot_KeyReturnStatus translate an incoming status code to a KPKeyStatus, pick a matching or
' free slot, and use the status value as the ImageList index of the slot's picture. The P2OK and
' P3OK methods then move dual and triple access slots forward through SetSlot_MultiUserStatus,
' which finds the slot again by key number. List functions read statuses back out, note buttons
' raise UserReq, and a one-second hover over a key-out picture opens a pop-up.
Option Strict Off
Option Explicit On

''' <summary>
''' Per-slot controls are numbered 1 to 10 while the arrays use slot indices 0 to 9, so slot i pairs
''' with PictureBox(i+1), Slot(i+1)KeyNo, Kill_Cmd(i+1), Note_Cmd(i+1) and Timer(i+1). Adding a slot
''' means adding controls, adding a Select Case branch to every slot method and widening each 0 To 9
''' loop.
''' </summary>
Public Class MelvaRen

    ''' <summary>
    ''' The designer controls must exist before ResetSlotControl hides them. Calling it before
    ''' InitializeComponent would call Hide on fields that are still Nothing.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        ResetSlotControl()

    End Sub

    ''' <summary>
    ''' Hover delay in milliseconds. Each of the ten timers gets this interval when the pointer
    ''' enters its picture box.
    ''' </summary>
    Private Const POP_UP_TIME As Integer = 1000

    ''' <summary>
    ''' Raised only by the note buttons. It carries the slot's key number and its KPKeyStatus as
    ''' they are at click time, so the handler sees which state the slot was in when the button was
    ''' pressed.
    ''' </summary>
    Event UserReq(ByVal KeyNo As Integer, ByVal KeyStatus As KPKeyStatus)
    ''' <summary>
    ''' The numeric values matter, because every slot method draws ImageList.Images(CInt(status)):
    ''' value n must be at position n of the image list, and SetNote_GUI also uses 11 and 12
    ''' directly as note pictures. Inserting or reordering members shifts the pictures. KeySlotNull,
    ''' value 0, marks a free slot and is what Array.Clear leaves behind.
    ''' </summary>
    Enum KPKeyStatus
        KeySlotNull                        '0
        KeySlotKeyOut                      '1
        KeySlotKeyIn                       '2
        KeySlotKeyInRestricted             '3
        KeySlotKeyOutRestricted            '4
        KeySlotKeyOutYellowRestricted      '5
        KeySlotOut_OKReturn                '6
        KeySlotOut_OKReturn_RVWarning      '7
        KeySlotDualAcc                     '8
        KeySlotTripAcc                     '9
        KeySlotTripP2OK                    '10
        KeyRemove_Note                     '11
        KeyReturn_Note                     '12
        ' Request results KeyPro's UserReq handlers list; no status call here shows them.
        P1ReqBlank                         '13
        P1ReqOutOfBounds                   '14
        P2ReqBlank                         '15
        P2ReqOutOfBounds                   '16
        P2ReqSlamOK                        '17
        ' KeyPro's names for statuses a note button raises: the remove note on a key in, the
        ' return violations (cabinet codes 9 to 11 translate to the RV warning) and the
        ' multi-user returns.
        RemoveDueInOverDue = KeySlotKeyIn
        ''' <summary>
        ''' Aliases have no value of their own. All three return names below equal 7, so a UserReq
        ''' handler testing any of them matches the same slot state. The two multi-manager names
        ''' equal 8 and 9.
        ''' </summary>
        ReturnDueOutOverDue = KeySlotOut_OKReturn_RVWarning
        ReturnDueOutCheckedIn = KeySlotOut_OKReturn_RVWarning
        vbaReturnedPastDue = KeySlotOut_OKReturn_RVWarning
        P2ReadyReturnMultiManager = KeySlotDualAcc
        P2ReadyReturnMultiNonManager = KeySlotTripAcc
    End Enum
 
    ''' <summary>
    ''' Each array is declared with upper bound 10, which gives eleven elements. Slots use indices 0
    ''' to 9 and index 10 is spare. KeySlotStatus holds the current state and KeySlotNo the key
    ''' number shown; FindDuplicateKey searches KeySlotNo for every lookup by key.
    ''' </summary>
    Public KeySlotStatus() As KPKeyStatus = New KPKeyStatus(10) {}
    Public KeySlotNo() As Integer = New Integer(10) {}
    ''' <summary>
    ''' Keeps the user number from the last key-out assignment. KillSelection does not clear it, but
    ''' the pop-up reads it only while the slot is KeySlotKeyOut.
    ''' </summary>
    Public KeyOutByArray() As Integer = New Integer(10) {}
    ''' <summary>
    ''' Long to hold the note ID passed to SetNoteAttachment. 0 means no note and is what
    ''' KillSelection and ResetSlotControl write.
    ''' </summary>
    Public KeySlot_Note() As Long = New Long(10) {}
    ''' <summary>
    ''' Hover flags for the pop-up timers, indexed 1 to 10 to match the picture box numbers rather
    ''' than the 0-based slots, so PictureBox1 uses element 1 and element 0 is unused. A flag stays
    ''' True from mouse enter until mouse leave, which stops the timer from being restarted while
    ''' the pointer rests on the picture.
    ''' </summary>
    Private PopUpControlArray() As Boolean = New Boolean(10) {}


    ''' <summary>
    ''' Returns every slot to free and hides all forty slot controls. It is public, so the host can
    ''' clear the panel as well as the constructor.
    ''' </summary>
    Public Sub ResetSlotControl()
        Dim i As Integer

        ' UBound gives 10, so each Clear covers indices 0 to 9 and element 10 keeps its value.
        ' That element is only read through PopUpControlArray, where index 10 belongs to
        ' PictureBox10.
        System.Array.Clear(Me.KeySlotStatus, 0, UBound(Me.KeySlotStatus))
        System.Array.Clear(Me.KeySlotNo, 0, UBound(Me.KeySlotNo))
        System.Array.Clear(Me.KeySlot_Note, 0, UBound(Me.KeySlot_Note))
        System.Array.Clear(Me.PopUpControlArray, 0, UBound(Me.PopUpControlArray))
        System.Array.Clear(Me.KeyOutByArray, 0, UBound(Me.KeyOutByArray))

        ' Array.Clear has already left 0, which is KeySlotNull, at indices 0 to 9; these loops
        ' write the same values explicitly.
        For i = 0 To 9
            Me.KeySlotStatus(i) = KPKeyStatus.KeySlotNull
        Next

        For i = 0 To 9
            Me.KeySlot_Note(i) = 0
        Next
        'Remove Keys 
        Me.Kill_Cmd1.Hide()
        ' Four hidden controls are how a free slot looks. The slot methods show them again one by
        ' one, so a slot that is never assigned stays invisible.
        Me.Note_Cmd1.Hide()
        Me.Slot1KeyNo.Hide()
        Me.PictureBox1.Hide()
        Me.Kill_Cmd2.Hide()
        Me.Note_Cmd2.Hide()
        Me.Slot2KeyNo.Hide()
        Me.PictureBox2.Hide()
        Me.Kill_Cmd3.Hide()
        Me.Note_Cmd3.Hide()
        Me.Slot3KeyNo.Hide()
        Me.PictureBox3.Hide()
        Me.Kill_Cmd4.Hide()
        Me.Note_Cmd4.Hide()
        Me.Slot4KeyNo.Hide()
        Me.PictureBox4.Hide()
        Me.Kill_Cmd5.Hide()
        Me.Note_Cmd5.Hide()
        Me.Slot5KeyNo.Hide()
        Me.PictureBox5.Hide()
        Me.Kill_Cmd6.Hide()
        Me.Note_Cmd6.Hide()
        Me.Slot6KeyNo.Hide()
        Me.PictureBox6.Hide()
        Me.Kill_Cmd7.Hide()
        Me.Note_Cmd7.Hide()
        Me.Slot7KeyNo.Hide()
        Me.PictureBox7.Hide()
        Me.Kill_Cmd8.Hide()
        Me.Note_Cmd8.Hide()
        Me.Slot8KeyNo.Hide()
        Me.PictureBox8.Hide()
        Me.Kill_Cmd9.Hide()
        Me.Note_Cmd9.Hide()
        Me.Slot9KeyNo.Hide()
        Me.PictureBox9.Hide()
        Me.Kill_Cmd10.Hide()
        Me.Note_Cmd10.Hide()
        Me.Slot10KeyNo.Hide()
        Me.PictureBox10.Hide()
    End Sub
    '*All Keys*****************************************
    Function SetSlot_KeyRemoveStatus(ByVal KeyNo As Integer, ByVal KW_KEY_Status As Integer, ByVal UserOutBy As Integer) As Boolean
        ' Places KeyNo in a slot for the remove view and draws it. It returns True whenever a slot
        ' was found, even when the translated status is KeySlotNull and the slot has just been
        ' cleared. It returns False only when all ten slots hold other keys in states other than
        ' free or key-out. UserOutBy is stored only for a key-out status, except in slot 4.
        Dim i As Integer

        Dim StatusFlag As Boolean = False
        Dim KP_Key_Status As KPKeyStatus

        ' A slot already holding KeyNo wins over a free one, so repeated calls for the same key
        ' update it in place instead of showing the key twice.
        i = FindAvailableRemoveSlot(KeyNo)

        If i >= 0 Then
            ' Worked example: code 1 gives KeySlotKeyIn, value 2, so picture 2 is drawn and the
            ' kill and note buttons are shown. Code 0 gives KeySlotKeyOut, value 1, so the user is
            ' recorded and the kill button is hidden again. Codes 5, 6 or any unmapped code give
            ' KeySlotNull and clear the slot.
            KP_Key_Status = GetTranslated_KEY_PRO_KeyStatus(KW_KEY_Status)
            'Mar2903 Slot 1 is still available, Key further inspection
            Select Case i
                ' Each Case runs the same steps on one slot's controls. A null status frees the
                ' slot through KillSelection. Otherwise the picture, label and kill button are
                ' shown and the note button hidden, before the status-specific adjustments.
                Case 0
                    'If review date is key conflict : This should never happen
                    If KP_Key_Status = KPKeyStatus.KeySlotNull Then  'Mar2903 
                        ' KillSelection also zeroes the note ID and the key number, so the slot
                        ' becomes free for the next search and FindDuplicateKey stops matching
                        ' KeyNo.
                        Call KillSelection(0)
                    Else


                        ' The status value is the image index, so every status that can reach this
                        ' line needs an image at that position in ImageList.
                        Me.PictureBox1.Image = Me.ImageList.Images(CInt(KP_Key_Status))
                        Me.PictureBox1.Show()
                        Me.Slot1KeyNo.Text = CStr(KeyNo)
                        ' Storing the number here is what lets FindDuplicateKey, and through it
                        ' the P2OK, P3OK, note and out-by methods, find this slot later.
                        Me.KeySlotNo(i) = KeyNo
                        Me.Slot1KeyNo.Show()
                        Me.Kill_Cmd1.Show()
                        ' The note button is hidden first and shown again only for in, triple and
                        ' dual statuses. A slot that moves from in to restricted therefore loses
                        ' it.
                        Me.Note_Cmd1.Hide()

                        ' A key-out slot keeps the user for the hover pop-up, which the tick
                        ' handler shows only while the status is KeySlotKeyOut, and it loses its
                        ' kill button.
                        If KP_Key_Status = KPKeyStatus.KeySlotKeyOut Then 'MAr1904
                            Me.KeyOutByArray(0) = UserOutBy
                            Me.Kill_Cmd1.Hide()
                        ElseIf KP_Key_Status = KPKeyStatus.KeySlotKeyIn Or KP_Key_Status = KPKeyStatus.KeySlotTripAcc Or KP_Key_Status = KPKeyStatus.KeySlotDualAcc Then
                            '    'Sept2904 / trigger note flag for remove only
                            Me.Note_Cmd1.Show()
                        End If
                    End If
                ' Cases 1 to 9 repeat the Case 0 steps on the controls numbered one higher than
                ' the slot index.
                Case 1
                    'If review date is key conflict : This should never happen
                    If KP_Key_Status = KPKeyStatus.KeySlotNull Then  'Mar2903 
                        Call KillSelection(1)
                    Else

                        Me.PictureBox2.Image = Me.ImageList.Images(CInt(KP_Key_Status))
                        Me.PictureBox2.Show()
                        Me.Slot2KeyNo.Text = CStr(KeyNo)
                        Me.KeySlotNo(i) = KeyNo
                        Me.Slot2KeyNo.Show()
                        Me.Kill_Cmd2.Show()
                        Me.Note_Cmd2.Hide()

                        If KP_Key_Status = KPKeyStatus.KeySlotKeyOut Then 'MAr1904
                            Me.KeyOutByArray(1) = UserOutBy
                            '   'Disable Kill Command button for others
                            Me.Kill_Cmd2.Hide()

                        ElseIf KP_Key_Status = KPKeyStatus.KeySlotKeyIn Or KP_Key_Status = KPKeyStatus.KeySlotTripAcc Or KP_Key_Status = KPKeyStatus.KeySlotDualAcc Then
                            '    'Sept2904 / trigger note flag for remove only
                            Me.Note_Cmd2.Show()
                        End If
                    End If
                Case 2
                    'If review date is key conflict :
                    If KP_Key_Status = KPKeyStatus.KeySlotNull Then  'Mar2903 
                        Call KillSelection(2)
                    Else

                        Me.PictureBox3.Image = Me.ImageList.Images(CInt(KP_Key_Status))
                        Me.PictureBox3.Show()
                        Me.Slot3KeyNo.Text = CStr(KeyNo)
                        Me.KeySlotNo(i) = KeyNo
                        Me.Slot3KeyNo.Show()
                        Me.Kill_Cmd3.Show()
                        Me.Note_Cmd3.Hide()

                        If KP_Key_Status = KPKeyStatus.KeySlotKeyOut Then  'MAr1904
                            Me.KeyOutByArray(2) = UserOutBy
                            '    'Disable Kill Command button for others
                            Me.Kill_Cmd3.Hide()

                        ElseIf KP_Key_Status = KPKeyStatus.KeySlotKeyIn Or KP_Key_Status = KPKeyStatus.KeySlotTripAcc Or KP_Key_Status = KPKeyStatus.KeySlotDualAcc Then
                            '    'Sept2904 / trigger note flag for remove only
                            Me.Note_Cmd3.Show()
                        End If
                    End If
                Case 3
                    'If review date is key conflict :
                    If KP_Key_Status = KPKeyStatus.KeySlotNull Then  'Mar2903 
                        Call KillSelection(3)
                    Else

                        Me.PictureBox4.Image = Me.ImageList.Images(CInt(KP_Key_Status))
                        Me.PictureBox4.Show()
                        Me.Slot4KeyNo.Text = CStr(KeyNo)
                        Me.KeySlotNo(i) = KeyNo
                        Me.Slot4KeyNo.Show()
                        Me.Kill_Cmd4.Show()
                        Me.Note_Cmd4.Hide()

                        If KP_Key_Status = KPKeyStatus.KeySlotKeyOut Then  'MAr1904
                            Me.KeyOutByArray(3) = UserOutBy
                            '        'Disable Kill Command button for others
                            Me.Kill_Cmd4.Hide()

                        ElseIf KP_Key_Status = KPKeyStatus.KeySlotKeyIn Or KP_Key_Status = KPKeyStatus.KeySlotTripAcc Or KP_Key_Status = KPKeyStatus.KeySlotDualAcc Then
                            '    'Sept2904 / trigger note flag for remove only
                            Me.Note_Cmd4.Show()
                        End If
                    End If
                Case 4
                    'If review date is key conflict :
                    If KP_Key_Status = KPKeyStatus.KeySlotNull Then  'Mar2903 
                        Call KillSelection(4)
                    Else
                        Me.PictureBox5.Image = Me.ImageList.Images(CInt(KP_Key_Status))
                        Me.PictureBox5.Show()
                        Me.Slot5KeyNo.Text = CStr(KeyNo)
                        Me.KeySlotNo(i) = KeyNo
                        Me.Slot5KeyNo.Show()
                        Me.Kill_Cmd5.Show()
                        ' Unlike the other slots, slot 4 stores UserOutBy before the status test,
                        ' so the value is replaced for every non-null status. The pop-up still
                        ' reads it only when the status is KeySlotKeyOut.
                        Me.KeyOutByArray(4) = UserOutBy
                        'Mar1904 Disable Kill Command button for others
                        Me.Note_Cmd5.Hide()

                        If KP_Key_Status = KPKeyStatus.KeySlotKeyOut Then
                            Me.Kill_Cmd5.Hide()
                        ElseIf KP_Key_Status = KPKeyStatus.KeySlotKeyIn Or KP_Key_Status = KPKeyStatus.KeySlotTripAcc Or KP_Key_Status = KPKeyStatus.KeySlotDualAcc Then
                            '    'Sept2904 / trigger note flag for remove only
                            Me.Note_Cmd5.Show()
                        End If
                    End If
                Case 5
                    'If review date is key conflict :
                    If KP_Key_Status = KPKeyStatus.KeySlotNull Then  'Mar2903 
                        Call KillSelection(5)
                    Else
                        Me.PictureBox6.Image = Me.ImageList.Images(CInt(KP_Key_Status))
                        Me.PictureBox6.Show()
                        Me.Slot6KeyNo.Text = CStr(KeyNo)
                        Me.KeySlotNo(i) = KeyNo
                        Me.Slot6KeyNo.Show()
                        Me.Kill_Cmd6.Show()
                        Me.Note_Cmd6.Hide()

                        If KP_Key_Status = KPKeyStatus.KeySlotKeyOut Then  'MAr1904
                            Me.KeySlotNo(i) = KeyNo
                            Me.KeyOutByArray(5) = UserOutBy
                            '    'Disable Kill Command button for others
                            Me.Kill_Cmd6.Hide()

                        ElseIf KP_Key_Status = KPKeyStatus.KeySlotKeyIn Or KP_Key_Status = KPKeyStatus.KeySlotTripAcc Or KP_Key_Status = KPKeyStatus.KeySlotDualAcc Then
                            '    'Sept2904 / trigger note flag for remove only
                            Me.Note_Cmd6.Show()
                        End If
                    End If
                Case 6
                    'If review date is key conflict :
                    If KP_Key_Status = KPKeyStatus.KeySlotNull Then
                        Call KillSelection(6)
                    Else
                        Me.PictureBox7.Image = Me.ImageList.Images(CInt(KP_Key_Status))
                        Me.PictureBox7.Show()
                        Me.Slot7KeyNo.Text = CStr(KeyNo)
                        Me.KeySlotNo(i) = KeyNo
                        Me.Slot7KeyNo.Show()
                        Me.Kill_Cmd7.Show()
                        Me.Note_Cmd7.Hide()

                        If KP_Key_Status = KPKeyStatus.KeySlotKeyOut Then ' MAr1904
                            Me.KeyOutByArray(6) = UserOutBy
                            '    'Disable Kill Command button for others
                            Me.Kill_Cmd7.Hide()

                        ElseIf KP_Key_Status = KPKeyStatus.KeySlotKeyIn Or KP_Key_Status = KPKeyStatus.KeySlotTripAcc Or KP_Key_Status = KPKeyStatus.KeySlotDualAcc Then
                            '    'Sept2904 / trigger note flag for remove only
                            Me.Note_Cmd7.Show()
                        End If
                    End If
                Case 7
                    'If review date is key conflict :
                    If KP_Key_Status = KPKeyStatus.KeySlotNull Then  'Mar2903 
                        Call KillSelection(7)
                    Else
                        Me.PictureBox8.Image = Me.ImageList.Images(CInt(KP_Key_Status))
                        Me.PictureBox8.Show()
                        Me.Slot8KeyNo.Text = CStr(KeyNo)
                        Me.KeySlotNo(i) = KeyNo
                        Me.Slot8KeyNo.Show()
                        Me.Kill_Cmd8.Show()
                        Me.Note_Cmd8.Hide()

                        If KP_Key_Status = KPKeyStatus.KeySlotKeyOut Then 'MAr1904
                            Me.KeyOutByArray(7) = UserOutBy
                            '    'Disable Kill Command button for others
                            Me.Kill_Cmd8.Hide()

                        ElseIf KP_Key_Status = KPKeyStatus.KeySlotKeyIn Or KP_Key_Status = KPKeyStatus.KeySlotTripAcc Or KP_Key_Status = KPKeyStatus.KeySlotDualAcc Then
                            '    'Sept2904 / trigger note flag for remove only
                            Me.Note_Cmd8.Show()
                        End If
                    End If
                Case 8
                    'If review date is key conflict :
                    If KP_Key_Status = KPKeyStatus.KeySlotNull Then  'Mar2903 
                        Call KillSelection(8)
                    Else
                        Me.PictureBox9.Image = Me.ImageList.Images(CInt(KP_Key_Status))
                        Me.PictureBox9.Show()
                        Me.Slot9KeyNo.Text = CStr(KeyNo)
                        Me.KeySlotNo(i) = KeyNo
                        Me.Slot9KeyNo.Show()
                        Me.Kill_Cmd9.Show()
                        Me.Note_Cmd9.Hide()

                        If KP_Key_Status = KPKeyStatus.KeySlotKeyOut Then 'MAr1904
                            Me.KeyOutByArray(8) = UserOutBy
                            '    'Disable Kill Command button for others
                            Me.Kill_Cmd9.Hide()

                        ElseIf KP_Key_Status = KPKeyStatus.KeySlotKeyIn Or KP_Key_Status = KPKeyStatus.KeySlotTripAcc Or KP_Key_Status = KPKeyStatus.KeySlotDualAcc Then
                            '    'Sept2904 / trigger note flag for remove only
                            Me.Note_Cmd9.Show()
                        End If
                    End If
                Case 9
                    'If review date is key conflict :
                    If KP_Key_Status = KPKeyStatus.KeySlotNull Then  'Mar2903 
                        Call KillSelection(9)
                    Else
                        Me.PictureBox10.Image = Me.ImageList.Images(CInt(KP_Key_Status))
                        Me.PictureBox10.Show()
                        Me.Slot10KeyNo.Text = CStr(KeyNo)
                        Me.KeySlotNo(i) = KeyNo
                        Me.Slot10KeyNo.Show()
                        Me.Kill_Cmd10.Show()
                        Me.Note_Cmd10.Hide()

                        If KP_Key_Status = KPKeyStatus.KeySlotKeyOut Then
                            Me.KeyOutByArray(9) = UserOutBy
                            '    'Disable Kill Command button for others
                            Me.Kill_Cmd10.Hide()

                        ElseIf KP_Key_Status = KPKeyStatus.KeySlotKeyIn Or KP_Key_Status = KPKeyStatus.KeySlotTripAcc Or KP_Key_Status = KPKeyStatus.KeySlotDualAcc Then
                            '    'Sept2904 / trigger note flag for remove only
                            Me.Note_Cmd10.Show()
                        End If
                    End If
            End Select

            ' The status is stored after the Select so that every branch updates it. In the
            ' KillSelection branch it stays KeySlotNull.
            Me.KeySlotStatus(i) = KP_Key_Status
            ' For a null status KeySlotNo stays 0 from KillSelection; otherwise the number is
            ' written again, the same as the per-case assignment.
            If KP_Key_Status <> KPKeyStatus.KeySlotNull Then
                Me.KeySlotNo(i) = KeyNo
            End If
            ' True means a slot was used, not that a key is now displayed.
            StatusFlag = True
        Else
            StatusFlag = False
        End If
        Return StatusFlag
    End Function
    ''' <summary>
    ''' Picks the slot for a remove update. A slot already holding KeyNo is used whatever its
    ''' status; otherwise the lowest slot that is free or key-out; otherwise -1. Example: slots 0 to
    ''' 2 in KeySlotKeyIn and slot 3 in KeySlotKeyOut give 3 for a new key.
    ''' </summary>
    Private Function FindAvailableRemoveSlot(ByVal KeyNo As Integer) As Integer
        Dim i As Integer
        Dim FoundSlot As Integer = -1
        '    'First lool for that key conflict

        FoundSlot = FindDuplicateKey(KeyNo)

        If FoundSlot < 0 Then
            'No exist key, look for available key 
            '        'No conflict, look for empty slot or Key Removed
            For i = 0 To 9
                ' Exit For keeps the lowest matching index, so new keys fill slots from the top.
                If Me.KeySlotStatus(i) = KPKeyStatus.KeySlotNull Or Me.KeySlotStatus(i) = KPKeyStatus.KeySlotKeyOut Then
                    FoundSlot = i
                    Exit For
                End If
            Next
        End If
        Return FoundSlot

    End Function

    ''' <summary>
    ''' Advances a shared-access key after the second person's step. With AccessFlag True, a dual
    ''' slot finishes as KeySlotKeyIn and a triple slot moves to KeySlotTripP2OK to wait for
    ''' SetSlotMultiUserRemoveP3OK. With AccessFlag False the slot becomes KeySlotKeyInRestricted.
    ''' It returns False if the key is in no slot, or if AccessFlag is True and the slot is neither
    ''' dual nor triple; in that case nothing changes.
    ''' </summary>
    Function SetSlotMultiUserRemoveP2OK(ByVal KeyNo As Integer, ByVal AccessFlag As Boolean) As Boolean

        Dim NewStatus As KPKeyStatus
        Dim Slot As Integer
        Dim StatusFlag As Boolean

        'First look that key conflict
        StatusFlag = False

        ' The slot must already hold KeyNo from an earlier status call. This method never claims a
        ' free slot.
        Slot = FindDuplicateKey(KeyNo)

        If Slot >= 0 Then
            'Key Exist, key conflict multi-user
            If AccessFlag Then
                'accessFlag is set P2OK, no image
                If Me.KeySlotStatus(Slot) = KPKeyStatus.KeySlotDualAcc Then
                    '    'Existing user is P2 and no image.
                    NewStatus = KPKeyStatus.KeySlotKeyIn
                    ' SetSlot_MultiUserStatus finds the slot again by key number and redraws it
                    ' with picture 2. It leaves the kill and note buttons as
                    ' SetSlot_KeyRemoveStatus set them.
                    StatusFlag = Me.SetSlot_MultiUserStatus(KeyNo, NewStatus)

                ElseIf Me.KeySlotStatus(Slot) = KPKeyStatus.KeySlotTripAcc Then
                    'Existing user is P2 and has past P2 

                    NewStatus = KPKeyStatus.KeySlotTripP2OK
                    StatusFlag = Me.SetSlot_MultiUserStatus(KeyNo, NewStatus)
                End If
                '
            Else
                'None P2OK User: NOTIFY of IMAGE
                NewStatus = KPKeyStatus.KeySlotKeyInRestricted
                ' A failed second approval restricts the key whatever its earlier state, including
                ' slots that were neither dual nor triple.
                StatusFlag = Me.SetSlot_MultiUserStatus(KeyNo, NewStatus)
            End If
        Else
            StatusFlag = False
        End If
        Return StatusFlag

    End Function
    ''' <summary>
    ''' Third step for triple-access keys. Only a slot already in KeySlotTripP2OK moves to
    ''' KeySlotKeyIn, so calling this before the P2OK step has moved the slot returns False. A False
    ''' AccessFlag restricts the slot in any state. Full triple sequence: KeySlotTripAcc 9, P2OK
    ''' True gives KeySlotTripP2OK 10, P3OK True gives KeySlotKeyIn 2.
    ''' </summary>
    Function SetSlotMultiUserRemoveP3OK(ByVal KeyNo As Integer, ByVal AccessFlag As Boolean) As Boolean

        Dim NewStatus As KPKeyStatus
        Dim Slot As Integer
        Dim StatusFlag As Boolean = False

        'First look that key conflict

        Slot = FindDuplicateKey(KeyNo)

        If Slot >= 0 Then
            'Key Exist, key conflict multi-user
            If AccessFlag Then
                'Set P3 OK
                If Me.KeySlotStatus(Slot) = KPKeyStatus.KeySlotTripP2OK Then
                    'Existing user is P2 and has past P3 
                    '        'Clear Note to Picture
                    NewStatus = KPKeyStatus.KeySlotKeyIn
                    StatusFlag = Me.SetSlot_MultiUserStatus(KeyNo, NewStatus)
                End If
            Else
                NewStatus = KPKeyStatus.KeySlotKeyInRestricted
                StatusFlag = Me.SetSlot_MultiUserStatus(KeyNo, NewStatus)
            End If
        Else
            StatusFlag = False
        End If
        Return StatusFlag

    End Function
    ''' <summary>
    ''' Collects the key numbers of slots now in KeySlotKeyIn, packed from index 0 in slot order.
    ''' Restricted, dual, triple and key-out slots are left out. Example: slots 1 and 4 in
    ''' KeySlotKeyIn holding keys 12 and 30 give 12, 30 and then zeros.
    ''' </summary>
    Function GetTotalRemoveKeyList() As Integer()
        Dim slot As Integer
        Dim arraycnt As Integer = 0
        ' Upper bound 20 gives 21 elements, more than ten slots can fill. The length never
        ' reflects the count, so entries after the last match stay 0.
        Dim KeyNoLst(20) As Integer
        'Collect list of attached keys
        For slot = 0 To 9
            If Me.KeySlotStatus(slot) = KPKeyStatus.KeySlotKeyIn Then
                KeyNoLst.SetValue(Me.KeySlotNo(slot), arraycnt)
                arraycnt = arraycnt + 1
            End If
        Next
        Return KeyNoLst

    End Function

    '*All Keys*****************************************
    Function SetSlot_KeyReturnStatus(ByVal KeyNo As Integer, ByVal KW_KEY_Status As Integer, ByVal UserOutBy As Integer) As Boolean
        ' Return-view counterpart of SetSlot_KeyRemoveStatus. It chooses among free or
        ' KeySlotKeyIn slots. A null status hides the controls directly and sets KeySlotNo to 0
        ' without clearing the note ID. Kill and note buttons are shown for return-ready,
        ' RV-warning, dual and triple statuses, and UserOutBy is not used. It returns True
        ' whenever a slot was found.
        Dim Slot As Integer
        Dim StatusFlag As Boolean = False
        Dim KP_Key_Status As KPKeyStatus

        '    'First scan for avaiable slot, lool for empy slot and key already remove
        Slot = Me.FindAvailableReturnSlot(KeyNo)
        If Slot >= 0 Then
            '
            '*Sept1904 Define status, add RV_Warning status
            KP_Key_Status = Me.GetTranslated_KEY_PRO_KeyStatus(KW_KEY_Status)
            Select Case Slot
                Case 0
                    ' This branch hides the four controls itself rather than calling
                    ' KillSelection, so KeySlot_Note keeps its earlier value. The status becomes
                    ' KeySlotNull after the Select.
                    If KP_Key_Status = KPKeyStatus.KeySlotNull Then 'Mar2903 
                        Me.Slot1KeyNo.Hide()
                        Me.PictureBox1.Hide()
                        Me.Kill_Cmd1.Hide()
                        Me.Note_Cmd1.Hide()
                        Me.KeySlotNo(Slot) = 0
                    Else
                        Me.PictureBox1.Image = Me.ImageList.Images(CInt(KP_Key_Status))
                        Me.PictureBox1.Show()
                        Me.Slot1KeyNo.Text = CStr(KeyNo)
                        Me.KeySlotNo(Slot) = KeyNo
                        Me.Slot1KeyNo.Show()
                        ' For statuses outside this list the kill and note buttons are neither
                        ' shown nor hidden here, so they keep whatever visibility an earlier call
                        ' left.
                        If KP_Key_Status = KPKeyStatus.KeySlotOut_OKReturn Or KP_Key_Status = KPKeyStatus.KeySlotOut_OKReturn_RVWarning Or KP_Key_Status = KPKeyStatus.KeySlotTripAcc Or KP_Key_Status = KPKeyStatus.KeySlotDualAcc Then

                            Me.Kill_Cmd1.Show()
                            Me.Note_Cmd1.Show()
                        End If
                    End If
                    ' Refresh repaints the picture box at once instead of waiting for the next
                    ' paint message, so the new image appears even while the caller keeps the UI
                    ' thread busy.
                    Me.PictureBox1.Refresh()
                ' Cases 1 to 9 repeat the Case 0 steps on the controls numbered one higher than
                ' the slot index.
                Case 1
                    If KP_Key_Status = KPKeyStatus.KeySlotNull Then 'Mar2903 
                        Me.Slot2KeyNo.Hide()
                        Me.PictureBox2.Hide()
                        Me.Kill_Cmd2.Hide()
                        Me.Note_Cmd2.Hide()
                        Me.KeySlotNo(Slot) = 0
                    Else
                        Me.PictureBox2.Image = Me.ImageList.Images(CInt(KP_Key_Status))
                        Me.PictureBox2.Show()
                        Me.Slot2KeyNo.Text = CStr(KeyNo)
                        Me.KeySlotNo(Slot) = KeyNo
                        Me.Slot2KeyNo.Show()
                        '     '* Sept1904
                        If KP_Key_Status = KPKeyStatus.KeySlotOut_OKReturn Or KP_Key_Status = KPKeyStatus.KeySlotOut_OKReturn_RVWarning Or KP_Key_Status = KPKeyStatus.KeySlotOut_OKReturn_RVWarning Or KP_Key_Status = KPKeyStatus.KeySlotTripAcc Or KP_Key_Status = KPKeyStatus.KeySlotDualAcc Then
                            '        'Sept2904 / trigger note flag for remove only
                            Me.Kill_Cmd2.Show()
                            Me.Note_Cmd2.Show()
                        End If
                    End If
                    Me.PictureBox2.Refresh()
                Case 2
                    If KP_Key_Status = KPKeyStatus.KeySlotNull Then 'Mar2903 
                        Me.Slot3KeyNo.Hide()
                        Me.PictureBox3.Hide()
                        Me.Kill_Cmd3.Hide()
                        Me.Note_Cmd3.Hide()
                        Me.KeySlotNo(Slot) = 0
                    Else
                        Me.PictureBox3.Image = Me.ImageList.Images(CInt(KP_Key_Status))
                        Me.PictureBox3.Show()
                        Me.Slot3KeyNo.Text = CStr(KeyNo)
                        Me.KeySlotNo(Slot) = KeyNo
                        Me.Slot3KeyNo.Show()
                        If KP_Key_Status = KPKeyStatus.KeySlotOut_OKReturn Or KP_Key_Status = KPKeyStatus.KeySlotOut_OKReturn_RVWarning Or KP_Key_Status = KPKeyStatus.KeySlotOut_OKReturn_RVWarning Or KP_Key_Status = KPKeyStatus.KeySlotTripAcc Or KP_Key_Status = KPKeyStatus.KeySlotDualAcc Then
                            '        'Sept2904 / trigger note flag for remove only
                            Me.Kill_Cmd3.Show()
                            Me.Note_Cmd3.Show()
                        End If
                    End If
                    Me.PictureBox3.Refresh()
                Case 3
                    If KP_Key_Status = KPKeyStatus.KeySlotNull Then 'Mar2903 
                        Me.Slot4KeyNo.Hide()
                        Me.PictureBox4.Hide()
                        Me.Kill_Cmd4.Hide()
                        Me.Note_Cmd4.Hide()
                        Me.KeySlotNo(Slot) = 0
                    Else
                        Me.PictureBox4.Image = Me.ImageList.Images(CInt(KP_Key_Status))
                        Me.PictureBox4.Show()
                        Me.Slot4KeyNo.Text = CStr(KeyNo)
                        Me.KeySlotNo(Slot) = KeyNo
                        Me.Slot4KeyNo.Show()
                        If KP_Key_Status = KPKeyStatus.KeySlotOut_OKReturn Or KP_Key_Status = KPKeyStatus.KeySlotOut_OKReturn_RVWarning Or KP_Key_Status = KPKeyStatus.KeySlotOut_OKReturn_RVWarning Or KP_Key_Status = KPKeyStatus.KeySlotTripAcc Or KP_Key_Status = KPKeyStatus.KeySlotDualAcc Then
                            '        'Sept2904 / trigger note flag for remove only
                            Me.Kill_Cmd4.Show()
                            Me.Note_Cmd4.Show()
                        End If
                    End If
                    Me.PictureBox4.Refresh()
                Case 4
                    If KP_Key_Status = KPKeyStatus.KeySlotNull Then   'Mar2903 
                        Me.Slot5KeyNo.Hide()
                        Me.PictureBox5.Hide()
                        Me.Kill_Cmd5.Hide()
                        Me.Note_Cmd5.Hide()
                        Me.KeySlotNo(Slot) = 0
                    Else
                        Me.PictureBox5.Image = Me.ImageList.Images(CInt(KP_Key_Status))
                        Me.PictureBox5.Show()
                        Me.Slot5KeyNo.Text = CStr(KeyNo)
                        Me.KeySlotNo(Slot) = KeyNo
                        Me.Slot5KeyNo.Show()
                        If KP_Key_Status = KPKeyStatus.KeySlotOut_OKReturn Or KP_Key_Status = KPKeyStatus.KeySlotOut_OKReturn_RVWarning Or KP_Key_Status = KPKeyStatus.KeySlotOut_OKReturn_RVWarning Or KP_Key_Status = KPKeyStatus.KeySlotTripAcc Or KP_Key_Status = KPKeyStatus.KeySlotDualAcc Then
                            '        'Sept2904 / trigger note flag for remove only
                            Me.Kill_Cmd5.Show()
                            Me.Note_Cmd5.Show()
                        End If
                    End If
                    Me.PictureBox5.Refresh()
                Case 5
                    If KP_Key_Status = KPKeyStatus.KeySlotNull Then 'Mar2903  JAN2605 Remve empty pic
                        Me.Slot6KeyNo.Hide()
                        Me.PictureBox6.Hide()
                        Me.Kill_Cmd6.Hide()
                        Me.Note_Cmd6.Hide()
                        Me.KeySlotNo(Slot) = 0
                    Else
                        Me.PictureBox6.Image = Me.ImageList.Images(CInt(KP_Key_Status))
                        Me.PictureBox6.Show()
                        Me.Slot6KeyNo.Text = CStr(KeyNo)
                        Me.KeySlotNo(Slot) = KeyNo
                        Me.Slot6KeyNo.Show()
                        If KP_Key_Status = KPKeyStatus.KeySlotOut_OKReturn Or KP_Key_Status = KPKeyStatus.KeySlotOut_OKReturn_RVWarning Or KP_Key_Status = KPKeyStatus.KeySlotOut_OKReturn_RVWarning Or KP_Key_Status = KPKeyStatus.KeySlotTripAcc Or KP_Key_Status = KPKeyStatus.KeySlotDualAcc Then
                            '        'Sept2904 / trigger note flag for remove only
                            Me.KeySlotNo(Slot) = KeyNo
                            Me.Kill_Cmd6.Show()
                            Me.Note_Cmd6.Show()
                        End If
                    End If
                    Me.PictureBox6.Refresh()
                Case 6
                    If KP_Key_Status = KPKeyStatus.KeySlotNull Then 'Mar2903 
                        Me.Slot7KeyNo.Hide()
                        Me.PictureBox7.Hide()
                        Me.Kill_Cmd7.Hide()
                        Me.Note_Cmd7.Hide()
                        Me.KeySlotNo(Slot) = 0
                    Else
                        Me.PictureBox7.Image = Me.ImageList.Images(CInt(KP_Key_Status))
                        Me.PictureBox7.Show()
                        Me.Slot7KeyNo.Text = CStr(KeyNo)
                        Me.KeySlotNo(Slot) = KeyNo
                        Me.Slot7KeyNo.Show()
                        If KP_Key_Status = KPKeyStatus.KeySlotOut_OKReturn Or KP_Key_Status = KPKeyStatus.KeySlotOut_OKReturn_RVWarning Or KP_Key_Status = KPKeyStatus.KeySlotOut_OKReturn_RVWarning Or KP_Key_Status = KPKeyStatus.KeySlotTripAcc Or KP_Key_Status = KPKeyStatus.KeySlotDualAcc Then
                            '        'Sept2904 / trigger note flag for remove only
                            Me.Kill_Cmd7.Show()
                            Me.Note_Cmd7.Show()
                        End If
                    End If
                    Me.PictureBox7.Refresh()
                Case 7
                    If KP_Key_Status = KPKeyStatus.KeySlotNull Then 'Mar2903 
                        Me.Slot8KeyNo.Hide()
                        Me.PictureBox8.Hide()
                        Me.Kill_Cmd8.Hide()
                        Me.Note_Cmd8.Hide()
                        Me.KeySlotNo(Slot) = 0
                    Else
                        Me.PictureBox8.Image = Me.ImageList.Images(CInt(KP_Key_Status))
                        Me.PictureBox8.Show()
                        Me.Slot8KeyNo.Text = CStr(KeyNo)
                        Me.KeySlotNo(Slot) = KeyNo
                        Me.Slot8KeyNo.Show()
                        If KP_Key_Status = KPKeyStatus.KeySlotOut_OKReturn Or KP_Key_Status = KPKeyStatus.KeySlotOut_OKReturn_RVWarning Or KP_Key_Status = KPKeyStatus.KeySlotOut_OKReturn_RVWarning Or KP_Key_Status = KPKeyStatus.KeySlotTripAcc Or KP_Key_Status = KPKeyStatus.KeySlotDualAcc Then
                            '        'Sept2904 / trigger note flag for remove only
                            Me.Kill_Cmd8.Show()
                            Me.Note_Cmd8.Show()
                        End If
                    End If
                    Me.PictureBox8.Refresh()
                Case 8
                    If KP_Key_Status = KPKeyStatus.KeySlotNull Then 'Mar2903 
                        Me.Slot9KeyNo.Hide()
                        Me.PictureBox9.Hide()
                        Me.Kill_Cmd9.Hide()
                        Me.Note_Cmd9.Hide()
                        Me.KeySlotNo(Slot) = 0
                    Else
                        Me.PictureBox9.Image = Me.ImageList.Images(CInt(KP_Key_Status))
                        Me.PictureBox9.Show()
                        Me.Slot9KeyNo.Text = CStr(KeyNo)
                        Me.KeySlotNo(Slot) = KeyNo
                        Me.Slot9KeyNo.Show()
                        If KP_Key_Status = KPKeyStatus.KeySlotOut_OKReturn Or KP_Key_Status = KPKeyStatus.KeySlotOut_OKReturn_RVWarning Or KP_Key_Status = KPKeyStatus.KeySlotOut_OKReturn_RVWarning Or KP_Key_Status = KPKeyStatus.KeySlotTripAcc Or KP_Key_Status = KPKeyStatus.KeySlotDualAcc Then
                            '        'Sept2904 / trigger note flag for remove only
                            Me.Kill_Cmd9.Show()
                            Me.Note_Cmd9.Show()
                        End If
                    End If
                    Me.PictureBox9.Refresh()
                Case 9
                    If KP_Key_Status = KPKeyStatus.KeySlotNull Then 'Mar2903 
                        Me.Slot10KeyNo.Hide()
                        Me.PictureBox10.Hide()
                        Me.Kill_Cmd10.Hide()
                        Me.Note_Cmd10.Hide()
                        Me.KeySlotNo(Slot) = 0
                    Else
                        Me.PictureBox10.Image = Me.ImageList.Images(CInt(KP_Key_Status))
                        Me.PictureBox10.Show()
                        Me.Slot10KeyNo.Text = CStr(KeyNo)
                        Me.KeySlotNo(Slot) = KeyNo
                        Me.Slot10KeyNo.Show()
                        If KP_Key_Status = KPKeyStatus.KeySlotOut_OKReturn Or KP_Key_Status = KPKeyStatus.KeySlotOut_OKReturn_RVWarning Or KP_Key_Status = KPKeyStatus.KeySlotOut_OKReturn_RVWarning Or KP_Key_Status = KPKeyStatus.KeySlotTripAcc Or KP_Key_Status = KPKeyStatus.KeySlotDualAcc Then
                            '        'Sept2904 / trigger note flag for remove only
                            Me.Kill_Cmd10.Show()
                            Me.Note_Cmd10.Show()
                        End If
                    End If
                    Me.PictureBox10.Refresh()
            End Select
            ' As on the remove path, the status and key number are stored after the per-slot
            ' branch. For a null status KeySlotNo stays 0 from the branch.
            Me.KeySlotStatus(Slot) = KP_Key_Status
            If KP_Key_Status <> KPKeyStatus.KeySlotNull Then
                Me.KeySlotNo(Slot) = KeyNo
            End If
            StatusFlag = True
        Else
            StatusFlag = False
        End If
        Return StatusFlag
    End Function
    ''' <summary>
    ''' Same search as FindAvailableRemoveSlot, except that a slot in KeySlotKeyIn, not
    ''' KeySlotKeyOut, counts as reusable. It returns -1 when all ten slots hold other keys in other
    ''' states.
    ''' </summary>
    Private Function FindAvailableReturnSlot(ByVal KeyNo As Integer) As Integer
        Dim i As Integer
        Dim FoundSlot As Integer = -1
        ''First lool for that key conflict

        FoundSlot = FindDuplicateKey(KeyNo)

        If FoundSlot < 0 Then
            'No exist key, look for available key 
            'No conflict, look for empty slot or Key Returned
            For i = 0 To 9
                If Me.KeySlotStatus(i) = KPKeyStatus.KeySlotNull Or Me.KeySlotStatus(i) = KPKeyStatus.KeySlotKeyIn Then
                    FoundSlot = i
                    Exit For
                End If
            Next
        End If
        Return FoundSlot

    End Function

    ''' <summary>
    ''' Return-side twin of SetSlotMultiUserRemoveP2OK. With AccessFlag True, a dual slot becomes
    ''' KeySlotOut_OKReturn and a triple slot KeySlotTripP2OK. With AccessFlag False the slot shows
    ''' KeySlotOut_OKReturn_RVWarning. It returns False in the same cases: key not found, or
    ''' AccessFlag True on a slot that is neither dual nor triple.
    ''' </summary>
    Function SetSlotMultiUserReturnP2OK(ByVal KeyNo As Integer, ByVal AccessFlag As Boolean) As Boolean

        Dim NewStatus As KPKeyStatus
        Dim Slot As Integer
        Dim StatusFlag As Boolean

        StatusFlag = False
        Slot = Me.FindDuplicateKey(KeyNo)

        If Slot >= 0 Then
            'Key Exist, key conflict multi-user
            If AccessFlag Then
                If Me.KeySlotStatus(Slot) = KPKeyStatus.KeySlotDualAcc Then
                    'Existing user is P2 and no image.
                    NewStatus = KPKeyStatus.KeySlotOut_OKReturn
                    StatusFlag = Me.SetSlot_MultiUserStatus(KeyNo, NewStatus)

                ElseIf Me.KeySlotStatus(Slot) = KPKeyStatus.KeySlotTripAcc Then
                    '    'Existing user is P2 and has past P2 

                    NewStatus = KPKeyStatus.KeySlotTripP2OK
                    StatusFlag = Me.SetSlot_MultiUserStatus(KeyNo, NewStatus)
                End If
            Else
                '    'None P2OK User: NOTIFY of IMAGE
                NewStatus = KPKeyStatus.KeySlotOut_OKReturn_RVWarning
                StatusFlag = Me.SetSlot_MultiUserStatus(KeyNo, NewStatus)
            End If
        Else
            StatusFlag = False
        End If
        Return StatusFlag

    End Function
    ''' <summary>
    ''' Completes a triple return: KeySlotTripP2OK moves to KeySlotOut_OKReturn, value 6, which
    ''' GetTotalReturnKeyList then includes. Any other state with AccessFlag True returns False
    ''' unchanged; AccessFlag False sets the RV warning.
    ''' </summary>
    Function SetSlotMultiUserreturnP3OK(ByVal KeyNo As Integer, ByVal AccessFlag As Boolean) As Boolean

        Dim NewStatus As KPKeyStatus
        Dim Slot As Integer
        Dim StatusFlag As Boolean

        StatusFlag = False

        'First look that key conflict
        Slot = FindDuplicateKey(KeyNo)

        If Slot >= 0 Then
            'Key Exist, key conflict multi-user
            If AccessFlag Then
                'Set P3 OK
                If Me.KeySlotStatus(Slot) = KPKeyStatus.KeySlotTripP2OK Then
                    'Existing user is P2 and has past P3 
                    '        'Clear Note to Picture
                    NewStatus = KPKeyStatus.KeySlotOut_OKReturn
                    StatusFlag = Me.SetSlot_MultiUserStatus(KeyNo, NewStatus)
                End If
            Else

                NewStatus = KPKeyStatus.KeySlotOut_OKReturn_RVWarning
                StatusFlag = Me.SetSlot_MultiUserStatus(KeyNo, NewStatus)

            End If
        Else
            StatusFlag = False
        End If
        Return StatusFlag

    End Function
    ''' <summary>
    ''' Same 21-element, zero-padded layout as GetTotalRemoveKeyList, collecting slots in
    ''' KeySlotOut_OKReturn or KeySlotOut_OKReturn_RVWarning. A slot still in a dual, triple or
    ''' TripP2OK state is excluded until a P2OK or P3OK call moves it on.
    ''' </summary>
    Function GetTotalReturnKeyList() As Integer()
        Dim i As Integer
        Dim arraycnt As Integer = 0
        Dim KeyNoLst(20) As Integer
        'Collect list of attached keys
        For i = 0 To 9
            If Me.KeySlotStatus(i) = KPKeyStatus.KeySlotOut_OKReturn Or Me.KeySlotStatus(i) = KPKeyStatus.KeySlotOut_OKReturn_RVWarning Then
                KeyNoLst.SetValue(Me.KeySlotNo(i), arraycnt)
                arraycnt = arraycnt + 1
            End If
        Next
        Return KeyNoLst

    End Function

    ''' <summary>
    ''' Marks a key that is already placed as taken out by UserOutBy. The slot must hold KeyNo;
    ''' otherwise the function returns False and changes nothing. It draws picture 1 and hides the
    ''' note button but leaves the kill button as it was. It then records the user and the key-out
    ''' status so the hover pop-up can show them.
    ''' </summary>
    Function SetSlot_KeyOutBy(ByVal KeyNo As Integer, ByVal UserOutBy As Integer) As Boolean
        Dim Slot As Integer
        Dim StatusFlag As Boolean

        ' Assigning the function name sets a default result, but the Return StatusFlag at the end
        ' decides the value on every path.
        SetSlot_KeyOutBy = False
        'First lool for that key conflict
        Slot = FindDuplicateKey(KeyNo)
        If Slot >= 0 Then
            Select Case Slot
                Case 0
                    ' Index 1 is written as a literal in all ten cases. It equals
                    ' CInt(KPKeyStatus.KeySlotKeyOut), so changing that enum value would mean
                    ' changing these literals too.
                    Me.PictureBox1.Image = Me.ImageList.Images(1)
                    Me.PictureBox1.Show()
                    Me.Slot1KeyNo.Text = CStr(KeyNo)
                    Me.KeySlotNo(Slot) = KeyNo
                    Me.Slot1KeyNo.Show()
                    Me.Note_Cmd1.Hide()
                Case 1
                    Me.PictureBox2.Image = Me.ImageList.Images(1)
                    Me.PictureBox2.Show()
                    Me.Slot2KeyNo.Text = CStr(KeyNo)
                    Me.KeySlotNo(Slot) = KeyNo
                    Me.Slot2KeyNo.Show()
                    Me.Note_Cmd2.Hide()
                Case 2
                    Me.PictureBox3.Image = Me.ImageList.Images(1)
                    Me.PictureBox3.Show()
                    Me.Slot3KeyNo.Text = CStr(KeyNo)
                    Me.KeySlotNo(Slot) = KeyNo
                    Me.Slot3KeyNo.Show()
                    Me.Note_Cmd3.Hide()
                Case 3
                    Me.PictureBox4.Image = Me.ImageList.Images(1)
                    Me.PictureBox4.Show()
                    Me.Slot4KeyNo.Text = CStr(KeyNo)
                    Me.KeySlotNo(Slot) = KeyNo
                    Me.Slot4KeyNo.Show()
                    Me.Note_Cmd4.Hide()
                Case 4
                    Me.PictureBox5.Image = Me.ImageList.Images(1)
                    Me.PictureBox5.Show()
                    Me.Slot5KeyNo.Text = CStr(KeyNo)
                    Me.KeySlotNo(Slot) = KeyNo
                    Me.Slot5KeyNo.Show()
                    Me.Note_Cmd5.Hide()
                Case 5
                    Me.PictureBox6.Image = Me.ImageList.Images(1)
                    Me.PictureBox6.Show()
                    Me.Slot6KeyNo.Text = CStr(KeyNo)
                    Me.KeySlotNo(Slot) = KeyNo
                    Me.Slot6KeyNo.Show()
                    Me.Note_Cmd6.Hide()
                Case 6
                    Me.PictureBox7.Image = Me.ImageList.Images(1)
                    Me.PictureBox7.Show()
                    Me.Slot7KeyNo.Text = CStr(KeyNo)
                    Me.KeySlotNo(Slot) = KeyNo
                    Me.Slot7KeyNo.Show()
                    Me.Note_Cmd7.Hide()
                Case 7
                    Me.PictureBox8.Image = Me.ImageList.Images(1)
                    Me.PictureBox8.Show()
                    Me.Slot8KeyNo.Text = CStr(KeyNo)
                    Me.KeySlotNo(Slot) = KeyNo
                    Me.Slot8KeyNo.Show()
                    Me.Note_Cmd8.Hide()
                Case 8
                    Me.PictureBox9.Image = Me.ImageList.Images(1)
                    Me.PictureBox9.Show()
                    Me.Slot9KeyNo.Text = CStr(KeyNo)
                    Me.KeySlotNo(Slot) = KeyNo
                    Me.Slot9KeyNo.Show()
                    Me.Note_Cmd9.Hide()
                Case 9
                    Me.PictureBox10.Image = Me.ImageList.Images(1)
                    Me.PictureBox10.Show()
                    Me.Slot10KeyNo.Text = CStr(KeyNo)
                    Me.KeySlotNo(Slot) = KeyNo
                    Me.Slot10KeyNo.Show()
                    Me.Note_Cmd10.Hide()
            End Select

            'Key already found - conflict 

            Me.KeyOutByArray(Slot) = UserOutBy
            ' Key-out status also makes the slot reusable by FindAvailableRemoveSlot, although
            ' FindDuplicateKey still returns it first for this key number.
            Me.KeySlotStatus(Slot) = KPKeyStatus.KeySlotKeyOut

            Me.KeySlotNo(Slot) = KeyNo
            StatusFlag = True

        Else

            StatusFlag = False
        End If
        Return StatusFlag

    End Function
    'Latest Jan2605
    Public Function GetKeyNoteID(ByVal KeyNo As Integer) As Long
        ' Returns the note ID that SetNoteAttachment stored for the slot holding KeyNo, or 0 when
        ' the key is in no slot. A slot without a note also holds 0, so the two cases look the
        ' same to the caller.
        Dim Slot As Integer
        Slot = FindDuplicateKey(KeyNo)

        If Slot >= 0 Then

            GetKeyNoteID = Me.KeySlot_Note(Slot)

        Else
            GetKeyNoteID = 0
        End If

    End Function
    ''' <summary>
    ''' Moves every slot still waiting on dual or triple access, including triple slots past their
    ''' second step, to KeySlotKeyInRestricted, picture 3. Each update goes through
    ''' SetSlot_MultiUserStatus by key number, so it acts on the first slot holding that number. The
    ''' kill and note buttons keep their visibility.
    ''' </summary>
    Sub StrikeDualTripleKeys()
        Dim i As Integer

        For i = 0 To 9
            If Me.KeySlotStatus(i) = KPKeyStatus.KeySlotTripP2OK Or Me.KeySlotStatus(i) = KPKeyStatus.KeySlotTripAcc Or Me.KeySlotStatus(i) = KPKeyStatus.KeySlotDualAcc Then

                'Jan2605
                Call Me.SetSlot_MultiUserStatus(Me.KeySlotNo(i), KPKeyStatus.KeySlotKeyInRestricted)

            End If
        Next
    End Sub
    '   '* Following call create multi-user array, each slot has different key different user
    Function GetMultiUserKeyList() As Integer()
        ' Key numbers of every slot in a pending shared-access state (dual, triple, or triple past
        ' the second step), packed from index 0 into a 21-element array with 0 after the last
        ' match.
        Dim j As Integer
        Dim k As Integer = 0
        Dim MultiUserKeyArray(20) As Integer

        For j = 0 To 9
            If Me.KeySlotStatus(j) = KPKeyStatus.KeySlotDualAcc Or Me.KeySlotStatus(j) = KPKeyStatus.KeySlotTripAcc Or Me.KeySlotStatus(j) = KPKeyStatus.KeySlotTripP2OK Then
                MultiUserKeyArray(k) = Me.KeySlotNo(j)
                k = k + 1

            End If
        Next
        Return MultiUserKeyArray
    End Function
    '   
    '* Following call create TRIP user array, each slot has different key different user
    Function GetTripUserKeyList() As Integer()
        ' Lists only KeySlotTripP2OK slots, the triple keys waiting for their third step. k starts
        ' at 0 because Visual Basic initialises local Integers, so the list also starts at index
        ' 0.
        Dim j As Integer
        Dim k As Integer
        Dim TripUserKeyArray(20) As Integer

        For j = 0 To 9
            If Me.KeySlotStatus(j) = KPKeyStatus.KeySlotTripP2OK Then
                TripUserKeyArray(k) = Me.KeySlotNo(j)
                k = k + 1
            End If
        Next
        Return TripUserKeyArray
    End Function
    '* January 2005
    Public Function SetNoteAttachment(ByVal KeyNo As Integer, ByVal NoteID As Long, ByVal RemoveFlag As Boolean)
        ' Declared without an As clause, which Option Strict Off allows, so it returns an Object
        ' holding a Boolean. The value is True when KeyNo is in a slot and the note was attached,
        ' False otherwise. The note ID is stored for GetKeyNoteID and the slot's status is not
        ' changed.
        Dim Slot As Integer

        Slot = FindDuplicateKey(KeyNo)
        If Slot >= 0 Then
            Me.KeySlot_Note(Slot) = NoteID
            ' SetNote_GUI swaps the picture and hides the note button, so a slot takes one note
            ' until a later status call shows the button again.
            Me.SetNote_GUI(Slot, RemoveFlag)
            Return True
        Else
            Return False
        End If
    End Function
    '*Sept1904 accept RV_Warning icon
    Private Function SetSlot_MultiUserStatus(ByVal KeyNo As Integer, ByVal KP_KEY_Status As KPKeyStatus) As Boolean
        ' Shared redraw for the P2OK, P3OK and strike paths. It finds the slot already holding
        ' KeyNo, draws ImageList.Images(status) with the label and stores the status. It returns
        ' False with no changes when the key is in no slot. Kill and note buttons are never
        ' changed here.
        Dim Slot As Integer
        Dim StatusFlag As Boolean

        SetSlot_MultiUserStatus = False
        'Find Slot numbber matched with key
        Slot = Me.FindDuplicateKey(KeyNo)
        If Slot >= 0 Then
            Select Case Slot
                Case 0

                    '                'Sept 1904
                    If KP_KEY_Status = KPKeyStatus.KeySlotNull Then
                        ' A null status hides only the label and the picture; the kill and note
                        ' buttons stay as they were.
                        Me.Slot1KeyNo.Hide()
                        Me.PictureBox1.Hide()
                        Me.KeySlotNo(Slot) = 0
                    Else
                        Me.PictureBox1.Image = Me.ImageList.Images(CInt(KP_KEY_Status))
                        Me.PictureBox1.Show()
                        Me.Slot1KeyNo.Text = CStr(KeyNo)
                        Me.KeySlotNo(Slot) = KeyNo
                        Me.Slot1KeyNo.Show()
                    End If
                Case 1
                    If KP_KEY_Status = KPKeyStatus.KeySlotNull Then 'Mar2903 
                        Me.Slot2KeyNo.Hide()
                        Me.PictureBox2.Hide()
                        Me.KeySlotNo(Slot) = 0
                    Else
                        Me.PictureBox2.Image = Me.ImageList.Images(CInt(KP_KEY_Status))
                        Me.PictureBox2.Show()
                        Me.Slot2KeyNo.Text = CStr(KeyNo)
                        Me.KeySlotNo(Slot) = KeyNo
                        Me.Slot2KeyNo.Show()
                    End If
                Case 2
                    If KP_KEY_Status = KPKeyStatus.KeySlotNull Then 'Mar2903 
                        Me.Slot3KeyNo.Hide()
                        Me.PictureBox3.Hide()
                        Me.KeySlotNo(Slot) = 0
                    Else
                        Me.PictureBox3.Image = Me.ImageList.Images(CInt(KP_KEY_Status))
                        Me.PictureBox3.Show()
                        Me.Slot3KeyNo.Text = CStr(KeyNo)
                        Me.KeySlotNo(Slot) = KeyNo
                        Me.Slot3KeyNo.Show()
                    End If
                Case 3
                    If KP_KEY_Status = KPKeyStatus.KeySlotNull Then  'Mar2903 
                        Me.Slot4KeyNo.Hide()
                        Me.PictureBox4.Hide()
                        Me.KeySlotNo(Slot) = 0
                    Else
                        Me.PictureBox4.Image = Me.ImageList.Images(CInt(KP_KEY_Status))
                        Me.PictureBox4.Show()
                        Me.Slot4KeyNo.Text = CStr(KeyNo)
                        Me.KeySlotNo(Slot) = KeyNo
                        Me.Slot4KeyNo.Show()
                    End If
                Case 4
                    If KP_KEY_Status = KPKeyStatus.KeySlotNull Then   'Mar2903 
                        Me.Slot5KeyNo.Hide()
                        Me.PictureBox5.Hide()
                        Me.KeySlotNo(Slot) = 0
                    Else
                        Me.PictureBox5.Image = Me.ImageList.Images(CInt(KP_KEY_Status))
                        Me.PictureBox5.Show()
                        Me.Slot5KeyNo.Text = CStr(KeyNo)
                        Me.KeySlotNo(Slot) = KeyNo
                        Me.Slot5KeyNo.Show()
                    End If
                Case 5
                    If KP_KEY_Status = KPKeyStatus.KeySlotNull Then 'Mar2903 
                        Me.Slot6KeyNo.Hide()
                        Me.PictureBox6.Hide()
                        Me.KeySlotNo(Slot) = 0
                    Else
                        Me.PictureBox6.Image = Me.ImageList.Images(CInt(KP_KEY_Status))
                        Me.PictureBox6.Show()
                        Me.Slot6KeyNo.Text = CStr(KeyNo)
                        Me.KeySlotNo(Slot) = KeyNo
                        Me.Slot6KeyNo.Show()
                    End If
                Case 6
                    If KP_KEY_Status = KPKeyStatus.KeySlotNull Then 'Mar2903 
                        Me.Slot7KeyNo.Hide()
                        Me.PictureBox7.Hide()
                        Me.KeySlotNo(Slot) = 0
                    Else
                        Me.PictureBox7.Image = Me.ImageList.Images(CInt(KP_KEY_Status))
                        Me.PictureBox7.Show()
                        Me.Slot7KeyNo.Text = CStr(KeyNo)
                        Me.KeySlotNo(Slot) = KeyNo
                        Me.Slot7KeyNo.Show()
                    End If
                Case 7
                    If KP_KEY_Status = KPKeyStatus.KeySlotNull Then 'Mar2903 
                        Me.Slot8KeyNo.Hide()
                        Me.PictureBox8.Hide()
                        Me.KeySlotNo(Slot) = 0
                    Else
                        Me.PictureBox8.Image = Me.ImageList.Images(CInt(KP_KEY_Status))
                        Me.PictureBox8.Show()
                        Me.Slot8KeyNo.Text = CStr(KeyNo)
                        Me.KeySlotNo(Slot) = KeyNo
                        Me.Slot8KeyNo.Show()
                    End If
                Case 8
                    If KP_KEY_Status = KPKeyStatus.KeySlotNull Then 'Mar2903 
                        Me.Slot9KeyNo.Hide()
                        Me.PictureBox9.Hide()
                        Me.KeySlotNo(Slot) = 0
                    Else
                        Me.PictureBox9.Image = Me.ImageList.Images(CInt(KP_KEY_Status))
                        Me.PictureBox9.Show()
                        Me.Slot9KeyNo.Text = CStr(KeyNo)
                        Me.KeySlotNo(Slot) = KeyNo
                        Me.Slot9KeyNo.Show()
                    End If
                Case 9
                    If KP_KEY_Status = KPKeyStatus.KeySlotNull Then 'Mar2903 
                        Me.Slot10KeyNo.Hide()
                        Me.PictureBox10.Hide()
                        Me.KeySlotNo(Slot) = 0
                    Else
                        Me.PictureBox10.Image = Me.ImageList.Images(CInt(KP_KEY_Status))
                        Me.PictureBox10.Show()
                        Me.Slot10KeyNo.Text = CStr(KeyNo)
                        Me.KeySlotNo(Slot) = KeyNo
                        Me.Slot10KeyNo.Show()
                    End If
            End Select

            Me.KeySlotStatus(Slot) = KP_KEY_Status
            ' KeySlotNo is set to KeyNo after the Select for every status. After a null update the
            ' zero written in the branch is replaced, so FindDuplicateKey still finds the key
            ' here, now with status KeySlotNull.
            Me.KeySlotNo(Slot) = KeyNo
            StatusFlag = True

        Else

            StatusFlag = False
        End If
        Return StatusFlag
    End Function
    ''' <summary>
    ''' Maps the incoming numeric status code to a KPKeyStatus. Codes 5 and 6 return KeySlotNull,
    ''' and so does every unlisted code through Case Else, including negatives, 12 to 19 and 21
    ''' upward. The callers treat KeySlotNull as clearing the slot, so an unexpected code empties it
    ''' rather than raising an error.
    ''' </summary>
    Private Function GetTranslated_KEY_PRO_KeyStatus(ByVal KWKeyStatus As Integer) As KPKeyStatus
        '    '*Makes translation ensure that icon displayed with point lowerrange/ series 0 / upconcordance with low range key status
        Select Case KWKeyStatus
            Case 0  '0 = OUT / OK RELEASE
                Return KPKeyStatus.KeySlotKeyOut
            Case 1  '10 = IN
                Return KPKeyStatus.KeySlotKeyIn
            Case 2  '11 = IN / RESTRICTED
                Return KPKeyStatus.KeySlotKeyInRestricted
            Case 3 '20 = OUT / ACCESSED BY user 2
                Return KPKeyStatus.KeySlotDualAcc
            Case 4 '30 = OUT /ACCESSED BY USER 3
                Return KPKeyStatus.KeySlotTripAcc
            Case 5, 6  '40 = OUT / OVERDUE 50 = OUT / SHUNTED
                Return KPKeyStatus.KeySlotNull
            Case 7   'Sept1904 Not supported by KEY PRO
                Return KPKeyStatus.KeySlotDualAcc
            Case 8  'Sept1904 Not supported by KEY PRO
                Return KPKeyStatus.KeySlotTripAcc
            Case 9, 10, 11  'Sept1904 Not supported by KEY PRO
                Return KPKeyStatus.KeySlotOut_OKReturn_RVWarning
            Case 20 'EVALUATION RECHECK
                Return KPKeyStatus.KeySlotOut_OKReturn

            Case Else
                'LostControl= 21 or 22 or 31 or 32
                Return KPKeyStatus.KeySlotNull
        End Select
    End Function
    ''' <summary>
    ''' Scans KeySlotNo for the lowest slot holding KeyNo and returns -1 if there is none. Cleared
    ''' slots hold 0, so a KeyNo of 0 matches the first free slot: with all slots free, it returns
    ''' 0. If a number appears in two slots, only the lower one is ever found.
    ''' </summary>
    Private Function FindDuplicateKey(ByVal KeyNo As Integer) As Integer
        Dim i As Integer
        Dim FoundSlot As Integer

        FoundSlot = -1
        ''First look that key conflict
        For i = 0 To 9
            If Me.KeySlotNo(i) = KeyNo Then
                FoundSlot = i
                Exit For
            End If
        Next i
        Return FoundSlot

    End Function
    '*Sept1904
    Private Sub SetNote_GUI(ByVal Slot As Integer, ByVal RemoveFlag As Boolean)
        ' Swaps a slot's picture to image 11, the KeyRemove_Note value, when RemoveFlag is True,
        ' or to 12, KeyReturn_Note, otherwise, and hides its note button. A Slot outside 0 to 9
        ' matches no Case and does nothing. KeySlotStatus keeps its value, so a later status call
        ' draws the status picture over the note image.
        Select Case Slot
            Case 0
                If RemoveFlag Then
                    Me.PictureBox1.Image = Me.ImageList.Images(11)
                Else
                    Me.PictureBox1.Image = Me.ImageList.Images(12)
                End If
                Me.Note_Cmd1.Hide()
            Case 1
                If RemoveFlag Then
                    Me.PictureBox2.Image = Me.ImageList.Images(11)
                Else
                    Me.PictureBox2.Image = Me.ImageList.Images(12)
                End If
                Me.Note_Cmd2.Hide()
            Case 2
                If RemoveFlag Then
                    Me.PictureBox3.Image = Me.ImageList.Images(11)
                Else
                    Me.PictureBox3.Image = Me.ImageList.Images(12)
                End If
                Me.Note_Cmd3.Hide()
            Case 3
                If RemoveFlag Then
                    Me.PictureBox4.Image = Me.ImageList.Images(11)
                Else
                    Me.PictureBox4.Image = Me.ImageList.Images(12)
                End If
                Me.Note_Cmd4.Hide()
            Case 4
                If RemoveFlag Then
                    Me.PictureBox5.Image = Me.ImageList.Images(11)
                Else
                    Me.PictureBox5.Image = Me.ImageList.Images(12)
                End If
                Me.Note_Cmd5.Hide()
            Case 5
                If RemoveFlag Then
                    Me.PictureBox6.Image = Me.ImageList.Images(11)
                Else
                    Me.PictureBox6.Image = Me.ImageList.Images(12)
                End If
                Me.Note_Cmd6.Hide()
            Case 6
                If RemoveFlag Then
                    Me.PictureBox7.Image = Me.ImageList.Images(11)
                Else
                    Me.PictureBox7.Image = Me.ImageList.Images(12)
                End If
                Me.Note_Cmd7.Hide()
            Case 7
                If RemoveFlag Then
                    Me.PictureBox8.Image = Me.ImageList.Images(11)
                Else
                    Me.PictureBox8.Image = Me.ImageList.Images(12)
                End If
                Me.Note_Cmd8.Hide()
            Case 8
                If RemoveFlag Then
                    Me.PictureBox9.Image = Me.ImageList.Images(11)
                Else
                    Me.PictureBox9.Image = Me.ImageList.Images(12)
                End If
                Me.Note_Cmd9.Hide()
            Case 9
                If RemoveFlag Then
                    Me.PictureBox10.Image = Me.ImageList.Images(11)
                Else
                    Me.PictureBox10.Image = Me.ImageList.Images(12)
                End If
                Me.Note_Cmd10.Hide()
        End Select
    End Sub
    ''' <summary>
    ''' Frees a slot completely. Status, note and key number are reset first, so FindDuplicateKey
    ''' stops matching the key at once, and then the four controls are hidden. It serves kill-button
    ''' clicks and null statuses on the remove path, and it raises no event.
    ''' </summary>
    Private Sub KillSelection(ByVal Slot As Integer)
        Me.KeySlotStatus(Slot) = KPKeyStatus.KeySlotNull
        Me.KeySlot_Note(Slot) = 0
        Me.KeySlotNo(Slot) = 0
        Select Case Slot
            Case 0
                Me.Kill_Cmd1.Hide()
                Me.Note_Cmd1.Hide()
                Me.Slot1KeyNo.Hide()
                Me.PictureBox1.Hide()
            Case 1
                Me.Kill_Cmd2.Hide()
                Me.Note_Cmd2.Hide()
                Me.Slot2KeyNo.Hide()
                Me.PictureBox2.Hide()
            Case 2
                Me.Kill_Cmd3.Hide()
                Me.Note_Cmd3.Hide()
                Me.Slot3KeyNo.Hide()
                Me.PictureBox3.Hide()
            Case 3
                Me.Kill_Cmd4.Hide()
                Me.Note_Cmd4.Hide()
                Me.Slot4KeyNo.Hide()
                Me.PictureBox4.Hide()
            Case 4
                Me.Kill_Cmd5.Hide()
                Me.Note_Cmd5.Hide()
                Me.Slot5KeyNo.Hide()
                Me.PictureBox5.Hide()
            Case 5
                Me.Kill_Cmd6.Hide()
                Me.Note_Cmd6.Hide()
                Me.Slot6KeyNo.Hide()
                Me.PictureBox6.Hide()
            Case 6
                Me.Kill_Cmd7.Hide()
                Me.Note_Cmd7.Hide()
                Me.Slot7KeyNo.Hide()
                Me.PictureBox7.Hide()
            Case 7
                Me.Kill_Cmd8.Hide()
                Me.Note_Cmd8.Hide()
                Me.Slot8KeyNo.Hide()
                Me.PictureBox8.Hide()
            Case 8
                Me.Kill_Cmd9.Hide()
                Me.Note_Cmd9.Hide()
                Me.Slot9KeyNo.Hide()
                Me.PictureBox9.Hide()
            Case 9
                Me.Kill_Cmd10.Hide()
                Me.Note_Cmd10.Hide()
                Me.Slot10KeyNo.Hide()
                Me.PictureBox10.Hide()
        End Select
    End Sub

    ''' <summary>
    ''' Starts a one-shot hover timer for slot 0. The flag at index 1 prevents a restart while the
    ''' pointer stays on the picture, and the interval is set to POP_UP_TIME each time. If no
    ''' MouseLeave comes within 1000 ms, Timer1_Tick runs.
    ''' </summary>
    Private Sub PictureBox1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.MouseEnter
        If Not Me.PopUpControlArray(1) Then
            Me.PopUpControlArray(1) = True
            Me.Timer1.Interval = POP_UP_TIME

            Me.Timer1.Enabled = True

        End If
    End Sub

    ''' <summary>
    ''' Leaving before the interval ends stops the timer, so no pop-up appears, and clearing the
    ''' flag lets the next entry start it again.
    ''' </summary>
    Private Sub PictureBox1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.MouseLeave
        Me.Timer1.Enabled = False
        Me.PopUpControlArray(1) = False
    End Sub

    ''' <summary>
    ''' Same pattern for slot 1 with flag 2 and Timer2. Each picture box has its own flag and timer,
    ''' so hovering one slot does not affect another slot's pending pop-up.
    ''' </summary>
    Private Sub PictureBox2_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox2.MouseEnter
        If Not Me.PopUpControlArray(2) Then
            Me.PopUpControlArray(2) = True
            Me.Timer2.Interval = POP_UP_TIME

            Me.Timer2.Enabled = True

        End If
    End Sub

    Private Sub PictureBox2_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox2.MouseLeave
        Me.Timer2.Enabled = False
        Me.PopUpControlArray(2) = False
    End Sub

    Private Sub PictureBox3_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox3.MouseEnter
        If Not Me.PopUpControlArray(3) Then
            Me.PopUpControlArray(3) = True
            Me.Timer3.Interval = POP_UP_TIME

            Me.Timer3.Enabled = True

        End If
    End Sub

    Private Sub PictureBox3_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox3.MouseLeave
        Me.Timer3.Enabled = False
        Me.PopUpControlArray(3) = False
    End Sub

    Private Sub PictureBox4_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox4.MouseEnter
        If Not Me.PopUpControlArray(4) Then
            Me.PopUpControlArray(4) = True
            Me.Timer4.Interval = POP_UP_TIME

            Me.Timer4.Enabled = True

        End If
    End Sub

    Private Sub PictureBox4_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox4.MouseLeave
        Me.Timer4.Enabled = False
        Me.PopUpControlArray(4) = False
    End Sub

    Private Sub PictureBox5_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox5.MouseEnter
        If Not Me.PopUpControlArray(5) Then
            Me.PopUpControlArray(5) = True
            Me.Timer5.Interval = POP_UP_TIME

            Me.Timer5.Enabled = True

        End If
    End Sub

    Private Sub PictureBox5_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox5.MouseLeave
        Me.Timer5.Enabled = False
        Me.PopUpControlArray(5) = False
    End Sub

    Private Sub PictureBox6_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox6.MouseEnter
        If Not Me.PopUpControlArray(6) Then
            Me.PopUpControlArray(6) = True
            Me.Timer6.Interval = POP_UP_TIME

            Me.Timer6.Enabled = True

        End If
    End Sub

    Private Sub PictureBox6_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox6.MouseLeave
        Me.Timer6.Enabled = False
        Me.PopUpControlArray(6) = False
    End Sub

    Private Sub PictureBox7_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox7.MouseEnter
        If Not Me.PopUpControlArray(7) Then
            Me.PopUpControlArray(7) = True
            Me.Timer7.Interval = POP_UP_TIME

            Me.Timer7.Enabled = True

        End If
    End Sub

    Private Sub PictureBox7_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox7.MouseLeave
        Me.Timer7.Enabled = False
        Me.PopUpControlArray(7) = False
    End Sub

    Private Sub PictureBox8_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox8.MouseEnter
        If Not Me.PopUpControlArray(8) Then
            Me.PopUpControlArray(8) = True
            Me.Timer8.Interval = POP_UP_TIME

            Me.Timer8.Enabled = True

        End If
    End Sub

    Private Sub PictureBox8_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox8.MouseLeave
        Me.Timer8.Enabled = False
        Me.PopUpControlArray(8) = False
    End Sub

    Private Sub PictureBox9_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox9.MouseEnter
        If Not Me.PopUpControlArray(9) Then
            Me.PopUpControlArray(9) = True
            Me.Timer9.Interval = POP_UP_TIME

            Me.Timer9.Enabled = True

        End If
    End Sub

    Private Sub PictureBox9_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox9.MouseLeave
        Me.Timer9.Enabled = False
        Me.PopUpControlArray(9) = False
    End Sub

    Private Sub PictureBox10_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox10.MouseEnter
        If Not Me.PopUpControlArray(10) Then
            Me.PopUpControlArray(10) = True
            Me.Timer10.Interval = POP_UP_TIME

            Me.Timer10.Enabled = True

        End If
    End Sub

    Private Sub PictureBox10_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox10.MouseLeave
        Me.Timer10.Enabled = False
        Me.PopUpControlArray(10) = False
    End Sub

    ''' <summary>
    ''' Fires once: the timer disables itself first, so a long stay on the picture does not repeat
    ''' the pop-up, and the flag stays True until MouseLeave. A popfrm is created on every tick, but
    ''' ShowKeyOutBy is called only when slot 0 is in KeySlotKeyOut, passing the user stored in
    ''' KeyOutByArray(0).
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim OutByFrm As New popfrm
        Me.Timer1.Enabled = False

        ' The test uses the status at the moment the timer fires, not when the pointer entered, so
        ' a key whose status changed during the second shows nothing.
        If Me.KeySlotStatus(0) = KPKeyStatus.KeySlotKeyOut Then
            OutByFrm.ShowKeyOutBy(Me.KeyOutByArray(0))
        End If

    End Sub

    ''' <summary>
    ''' Slot index 1 goes with timer, picture and flag number 2; every tick handler keeps this
    ''' offset of one.
    ''' </summary>
    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        Dim OutByFrm As New popfrm
        Me.Timer2.Enabled = False
        If Me.KeySlotStatus(1) = KPKeyStatus.KeySlotKeyOut Then
            OutByFrm.ShowKeyOutBy(Me.KeyOutByArray(1))
        End If
    End Sub

    Private Sub Timer3_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer3.Tick
        Dim OutByFrm As New popfrm
        Me.Timer3.Enabled = False
        If Me.KeySlotStatus(2) = KPKeyStatus.KeySlotKeyOut Then
            OutByFrm.ShowKeyOutBy(Me.KeyOutByArray(2))
        End If
    End Sub

    Private Sub Timer4_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer4.Tick
        Dim OutByFrm As New popfrm
        Me.Timer4.Enabled = False
        If Me.KeySlotStatus(3) = KPKeyStatus.KeySlotKeyOut Then
            OutByFrm.ShowKeyOutBy(Me.KeyOutByArray(3))
        End If
    End Sub

    Private Sub Timer5_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer5.Tick
        Dim OutByFrm As New popfrm
        Me.Timer5.Enabled = False
        If Me.KeySlotStatus(4) = KPKeyStatus.KeySlotKeyOut Then
            OutByFrm.ShowKeyOutBy(Me.KeyOutByArray(4))
        End If
    End Sub

    Private Sub Timer6_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer6.Tick
        Dim OutByFrm As New popfrm
        Me.Timer6.Enabled = False
        If Me.KeySlotStatus(5) = KPKeyStatus.KeySlotKeyOut Then
            OutByFrm.ShowKeyOutBy(Me.KeyOutByArray(5))
        End If
    End Sub

    Private Sub Timer7_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer7.Tick
        Dim OutByFrm As New popfrm
        Me.Timer7.Enabled = False
        If Me.KeySlotStatus(6) = KPKeyStatus.KeySlotKeyOut Then
            OutByFrm.ShowKeyOutBy(Me.KeyOutByArray(6))
        End If
    End Sub

    Private Sub Timer8_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer8.Tick
        Dim OutByFrm As New popfrm
        Me.Timer8.Enabled = False
        If Me.KeySlotStatus(7) = KPKeyStatus.KeySlotKeyOut Then
            OutByFrm.ShowKeyOutBy(Me.KeyOutByArray(7))
        End If
    End Sub

    Private Sub Timer9_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer9.Tick
        Dim OutByFrm As New popfrm
        Me.Timer9.Enabled = False
        If Me.KeySlotStatus(8) = KPKeyStatus.KeySlotKeyOut Then
            OutByFrm.ShowKeyOutBy(Me.KeyOutByArray(8))
        End If
    End Sub

    Private Sub Timer10_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer10.Tick
        Dim OutByFrm As New popfrm
        Me.Timer10.Enabled = False
        If Me.KeySlotStatus(9) = KPKeyStatus.KeySlotKeyOut Then
            OutByFrm.ShowKeyOutBy(Me.KeyOutByArray(9))
        End If
    End Sub

    ''' <summary>
    ''' The kill button clears slot 0 locally through KillSelection. SetSlot_KeyRemoveStatus shows
    ''' it for any non-null status except key-out, and SetSlot_KeyReturnStatus shows it for
    ''' return-ready, warning, dual and triple statuses.
    ''' </summary>
    Private Sub Kill_Cmd1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Kill_Cmd1.Click
        Call KillSelection(0)

    End Sub
    ''' <summary>
    ''' Each kill handler passes its button number minus one, because KillSelection takes the
    ''' 0-based slot index.
    ''' </summary>
    Private Sub Kill_Cmd2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Kill_Cmd2.Click
        Call KillSelection(1)
    End Sub
    Private Sub Kill_Cmd3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Kill_Cmd3.Click
        Call KillSelection(2)
    End Sub

    Private Sub Kill_Cmd4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Kill_Cmd4.Click
        Call KillSelection(3)
    End Sub

    Private Sub Kill_Cmd5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Kill_Cmd5.Click
        Call KillSelection(4)
    End Sub

    Private Sub Kill_Cmd6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Kill_Cmd6.Click
        Call KillSelection(5)
    End Sub
    Private Sub Kill_Cmd7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Kill_Cmd7.Click
        Call KillSelection(6)
    End Sub

    Private Sub Kill_Cmd8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Kill_Cmd8.Click
        Call KillSelection(7)
    End Sub

    Private Sub Kill_Cmd9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Kill_Cmd9.Click
        Call KillSelection(8)
    End Sub

    Private Sub Kill_Cmd10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Kill_Cmd10.Click
        Call KillSelection(9)
    End Sub

    ''' <summary>
    ''' Raises UserReq with slot 0's key number and status. SetNoteAttachment, when later called for
    ''' this key, hides the button again through SetNote_GUI.
    ''' </summary>
    Private Sub Note_Cmd1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Note_Cmd1.Click

        RaiseEvent UserReq(Me.KeySlotNo(0), Me.KeySlotStatus(0))

    End Sub

    ''' <summary>
    ''' Same as Note_Cmd1_Click for slot index 1. The status is read at click time, so a P2OK, P3OK
    ''' or strike call made earlier changes what the handler receives.
    ''' </summary>
    Private Sub Note_Cmd2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Note_Cmd2.Click
        RaiseEvent UserReq(Me.KeySlotNo(1), Me.KeySlotStatus(1))

    End Sub

    Private Sub Note_Cmd3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Note_Cmd3.Click
        RaiseEvent UserReq(Me.KeySlotNo(2), Me.KeySlotStatus(2))

    End Sub

    Private Sub Note_Cmd4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Note_Cmd4.Click
        RaiseEvent UserReq(Me.KeySlotNo(3), Me.KeySlotStatus(3))

    End Sub

    Private Sub Note_Cmd5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Note_Cmd5.Click
        RaiseEvent UserReq(Me.KeySlotNo(4), Me.KeySlotStatus(4))

    End Sub

    Private Sub Note_Cmd6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Note_Cmd6.Click
        RaiseEvent UserReq(Me.KeySlotNo(5), Me.KeySlotStatus(5))

    End Sub

    Private Sub Note_Cmd7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Note_Cmd7.Click
        RaiseEvent UserReq(Me.KeySlotNo(6), Me.KeySlotStatus(6))

    End Sub

    Private Sub Note_Cmd8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Note_Cmd8.Click
        RaiseEvent UserReq(Me.KeySlotNo(7), Me.KeySlotStatus(7))

    End Sub

    Private Sub Note_Cmd9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Note_Cmd9.Click
        RaiseEvent UserReq(Me.KeySlotNo(8), Me.KeySlotStatus(8))

    End Sub

    Private Sub Note_Cmd10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Note_Cmd10.Click
        RaiseEvent UserReq(Me.KeySlotNo(9), Me.KeySlotStatus(9))

    End Sub

End Class
