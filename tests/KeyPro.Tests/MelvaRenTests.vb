''' <summary>
''' MelvaRen as frmRemoveReturnKeyMain uses it: status calls with the cabinet's key status codes fill
''' the ten slots; the note buttons raise UserReq.
''' </summary>
Public Class MelvaRenTests
    Private Shared Function Find(ByVal oCtl As MelvaRen.MelvaRen, ByVal sName As String) As Control
        Return oCtl.Controls.Find(sName, True)(0)
    End Function

    <Fact>
    Public Sub RemoveReturnOutBy_FillLeftToRight_ReuseSlotOfSameKey_ResetClears()
        Dim oCtl As New MelvaRen.MelvaRen
        Assert.True(oCtl.SetSlot_KeyRemoveStatus(5, 1, 0))
        Assert.True(oCtl.SetSlot_KeyRemoveStatus(7, 3, 0))
        Assert.True(oCtl.SetSlot_KeyRemoveStatus(5, 2, 0))
        Assert.Equal(New Integer() {5, 7, 0}, oCtl.KeySlotNo.Take(3).ToArray())
        Assert.Equal(MelvaRen.MelvaRen.KPKeyStatus.KeySlotKeyInRestricted, oCtl.KeySlotStatus(0))
        Assert.Equal("5", Find(oCtl, "Slot1KeyNo").Text)
        Assert.True(Find(oCtl, "PictureBox2").Visible)
        Assert.False(Find(oCtl, "PictureBox3").Visible)

        ' Out-by only marks a key already shown.
        Assert.False(oCtl.SetSlot_KeyOutBy(9, 42))
        Assert.True(oCtl.SetSlot_KeyOutBy(7, 42))
        Assert.Equal(MelvaRen.MelvaRen.KPKeyStatus.KeySlotKeyOut, oCtl.KeySlotStatus(1))
        Assert.Equal(42, oCtl.KeyOutByArray(1))
        ' A key shown as out gives its slot to the next removal.
        Assert.True(oCtl.SetSlot_KeyRemoveStatus(9, 1, 0))
        Assert.Equal(9, oCtl.KeySlotNo(1))
        Assert.Equal(New Integer() {9, 0, 0}, oCtl.GetTotalRemoveKeyList().Take(3).ToArray())

        ' Return mode: status 20 (what KeyPro sends for 0) is a key ready to return; a key shown as in
        ' gives its slot away.
        Assert.True(oCtl.SetSlot_KeyReturnStatus(11, 20, 0))
        Assert.Equal(11, oCtl.KeySlotNo(1))
        Assert.True(oCtl.SetSlot_KeyReturnStatus(12, 20, 0))
        Assert.Equal(12, oCtl.KeySlotNo(2))
        Assert.True(oCtl.SetSlot_KeyReturnStatus(12, 9, 0))
        Assert.Equal(12, oCtl.KeySlotNo(2))
        Assert.Equal(New Integer() {11, 12, 0}, oCtl.GetTotalReturnKeyList().Take(3).ToArray())

        oCtl.ResetSlotControl()
        Assert.All(oCtl.KeySlotNo.Take(10), Sub(n) Assert.Equal(0, n))
        Assert.All(oCtl.KeySlotStatus.Take(10), Sub(s) Assert.Equal(MelvaRen.MelvaRen.KPKeyStatus.KeySlotNull, s))
        For i As Integer = 1 To 10
            Assert.False(Find(oCtl, "PictureBox" & i).Visible)
            Assert.False(Find(oCtl, "Slot" & i & "KeyNo").Visible)
        Next
        ' All ten slots full: the eleventh key is refused.
        For i As Integer = 1 To 10
            Assert.True(oCtl.SetSlot_KeyRemoveStatus(100 + i, 1, 0))
        Next
        Assert.False(oCtl.SetSlot_KeyRemoveStatus(111, 1, 0))
    End Sub

    ''' <summary>Cabinet code 4 (out, taken by a third user) shows the triple-access status with its image.</summary>
    <Fact>
    Public Sub CabinetCode_ShowsTheTranslatedStatusWithItsImage()
        Dim oCtl As New MelvaRen.MelvaRen
        Assert.True(oCtl.SetSlot_KeyRemoveStatus(8, 4, 0))
        Assert.Equal(MelvaRen.MelvaRen.KPKeyStatus.KeySlotTripAcc, oCtl.KeySlotStatus(0))
        Assert.NotNull(CType(Find(oCtl, "PictureBox1"), PictureBox).Image)
    End Sub

    <Fact>
    Public Sub NoteButton_RaisesUserReq_WithItsSlotsKeyAndStatus()
        Dim oCtl As New MelvaRen.MelvaRen
        Dim aReq As New List(Of String)
        AddHandler oCtl.UserReq, Sub(KeyNo As Integer, KeyStatus As MelvaRen.MelvaRen.KPKeyStatus) aReq.Add(KeyNo & ":" & CInt(KeyStatus))
        oCtl.SetSlot_KeyRemoveStatus(4, 1, 0)
        oCtl.SetSlot_KeyRemoveStatus(6, 3, 0)
        oCtl.SetSlot_KeyRemoveStatus(2, 2, 0)
        ' Only KeyIn, DualAcc and TripAcc show a note button on removal.
        Assert.False(Find(oCtl, "Note_Cmd3").Visible)
        CType(Find(oCtl, "Note_Cmd2"), Button).PerformClick()
        CType(Find(oCtl, "Note_Cmd1"), Button).PerformClick()
        Assert.Equal(New String() {"6:" & CInt(MelvaRen.MelvaRen.KPKeyStatus.KeySlotDualAcc), "4:" & CInt(MelvaRen.MelvaRen.KPKeyStatus.KeySlotKeyIn)}, aReq.ToArray())
    End Sub
End Class
