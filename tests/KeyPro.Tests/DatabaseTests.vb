Imports KeyPro
Imports System.Linq

''' <summary>
''' KW_DB_Mgr.NewDatabase copies TemplateDB.mdb from Application.StartupPath, which under the xunit
''' console is the runner's folder, not the test bin where the build puts the template. This puts the
''' built template there (unless the same file is there already) and leaves it, so that test runs at
''' the same time never find it missing (NewDatabase would then wait on a message box).
''' </summary>
Public Class TemplateAtStartupPath
    Public Sub New()
        Dim sBuilt As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(TemplateAtStartupPath).Assembly.Location), "TemplateDB.mdb")
        Dim sWanted As String = IO.Path.Combine(Application.StartupPath, "TemplateDB.mdb")
        If IO.File.Exists(sWanted) AndAlso IO.File.ReadAllBytes(sWanted).SequenceEqual(IO.File.ReadAllBytes(sBuilt)) Then Exit Sub
        ' Copied beside it first, then renamed into place in one step.
        Dim sCopy As String = sWanted & "." & Guid.NewGuid().ToString("N")
        IO.File.Copy(sBuilt, sCopy)
        Try
            If IO.File.Exists(sWanted) Then
                IO.File.Replace(sCopy, sWanted, Nothing)
            Else
                IO.File.Move(sCopy, sWanted)
            End If
        Catch ex As IO.IOException
            ' Another run put it there meanwhile.
            IO.File.Delete(sCopy)
        End Try
    End Sub
End Class

''' <summary>
''' The cabinet database jobs through KW_DB_Mgr, KW_PW_DB/KP_SecurityMgr and Bio_DB_Mgr, called the
''' way the forms and the SCM bots call them, on a cabinet database made from the template in a
''' folder of its own for each test.
''' </summary>
Public Class DatabaseTests
    Implements IClassFixture(Of TemplateAtStartupPath), IDisposable

    Private Const KW_NAME As String = "KW1"
    Private ReadOnly mFolder As String
    Private ReadOnly oDBMgr As New KW_DB_Mgr

    ''' <summary>The cabinet's answer to one record sent, as SCM_ControlMgr files it (0 = accepted).</summary>
    Private Class SyncReply
        Public DB_Index As Integer
        Public DB_TemplateID As Integer
        Public mKWSyncResultCode As Integer
    End Class

    Public Sub New(ByVal iTemplate As TemplateAtStartupPath)
        mFolder = IO.Path.Combine(IO.Path.GetTempPath(), "KeyProDB_" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(mFolder)
        ' frmMain points the manager at the main config folder; frmConfigureKW makes a new
        ' cabinet's database there; the forms and bots then open it by the cabinet's name.
        oDBMgr.init(mFolder)
        oDBMgr.NewDatabase(mFolder, KW_NAME)
        Assert.True(oDBMgr.DBini(KW_NAME))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        oDBMgr.cnnClose()
        Try
            IO.Directory.Delete(mFolder, True)
        Catch
        End Try
    End Sub

#Region "Helpers"

    Private Shared Function NewUser(ByVal iID As Integer, ByVal iFName As String, ByVal iLevel As Integer) As DB_User_Record
        Dim oUser As New DB_User_Record
        With oUser
            .mUserID = iID
            .mUserFName = iFName
            .mUserLName = "Smith"
            .mUserPIN = 1000 + iID
            .mUserAccessLevel = iLevel
            .mRestKeyFlag = True
            .mUserCardData(0) = 77
            .mUserStartDate = #1/1/1900#
            .mUserEndDate = #1/1/1900#
        End With
        Return oUser
    End Function

    Private Shared Function NewKey(ByVal iNo As Integer, ByVal iName As String, ByVal iStockNo As String) As DB_Key_Record
        Dim oKey As New DB_Key_Record
        oKey.mKeyNo = iNo
        oKey.mKeyName = iName
        oKey.mKeyName2 = iStockNo
        oKey.oDallas.SN(0) = 100 + iNo
        Return oKey
    End Function

    Private Shared Function NewGroup(ByVal iNo As Integer, ByVal iName As String, ByVal ParamArray iSlots() As Integer) As DB_Group_Record
        Dim oGroup As New DB_Group_Record
        oGroup.mGrpNo = iNo
        oGroup.mGrpName = iName
        For i As Integer = 0 To UBound(iSlots)
            oGroup.mGrpKeyList(i) = iSlots(i)
        Next
        Return oGroup
    End Function

    Private Shared Function NewTZ(ByVal iNo As Integer, ByVal iName As String, ByVal iStartHr As Integer, ByVal iEndHr As Integer) As DB_TZ_Record
        Dim oTZ As New DB_TZ_Record
        oTZ.mTZ_No = iNo
        oTZ.mTZName = iName
        oTZ.mStartHr = iStartHr
        oTZ.mStartMin = 30
        oTZ.mEndHr = iEndHr
        Return oTZ
    End Function

    ''' <summary>A user's restriction node; each entry is a key number (iKeys) or a group number (iGroups) on time zone 3.</summary>
    Private Shared Function NewRestNode(ByVal iUserID As Integer, ByVal iKeys() As Integer, ByVal iGroups() As Integer) As DB_RestNode_Record
        Dim oNode As New DB_RestNode_Record
        Dim iPos As Integer = 0
        oNode.mUserID = iUserID
        For Each iKey As Integer In iKeys
            oNode.mRest_List(iPos).mKey_Grp_No = iKey
            oNode.mRest_List(iPos).mKeyFlag = True
            oNode.mRest_List(iPos).mEnabledFlag = True
            oNode.mRest_List(iPos).mTZ = 3
            iPos += 1
        Next
        For Each iGroup As Integer In iGroups
            oNode.mRest_List(iPos).mKey_Grp_No = iGroup
            oNode.mRest_List(iPos).mKeyFlag = False
            oNode.mRest_List(iPos).mEnabledFlag = True
            oNode.mRest_List(iPos).mTZ = 3
            iPos += 1
        Next
        Return oNode
    End Function

    ''' <summary>Pairs of (record number, result code) as the sync bot collects them.</summary>
    Private Shared Function Replies(ByVal ParamArray iPairs() As Integer) As Collection
        Dim oReplies As New Collection
        For i As Integer = 0 To UBound(iPairs) Step 2
            oReplies.Add(New SyncReply With {.DB_Index = iPairs(i), .mKWSyncResultCode = iPairs(i + 1)})
        Next
        Return oReplies
    End Function

    ''' <summary>"id name" for each row of a table the forms list, in id order.</summary>
    Private Shared Function Listed(ByVal iTable As DataTable) As String()
        Dim sRows As New List(Of String)
        For Each oRow As DataRow In iTable.Rows
            sRows.Add(CInt(oRow(0)).ToString("0000") & " " & Trim(CStr(oRow(1))))
        Next
        sRows.Sort()
        Return sRows.ToArray()
    End Function

    Private Function RowCount(ByVal iType As KW_DB_Mgr.KWDBType, ByVal iFilter As String) As Integer
        Return oDBMgr.LoadTable(iType, iFilter).Rows.Count
    End Function

    ''' <summary>The non-empty leading entries of a sync list (the bots stop at the first Nothing).</summary>
    Private Shared Function Leading(ByVal iList As Object) As List(Of Object)
        Dim oItems As New List(Of Object)
        For i As Integer = 0 To UBound(iList)
            If iList(i) Is Nothing Then Exit For
            oItems.Add(iList(i))
        Next
        Return oItems
    End Function

    ''' <summary>A CFP_Template (a Friend class of KeyPro) with the fields the DB layer writes.</summary>
    Private Shared Function NewTemplate(ByVal iUID As Integer, ByVal iIndex As Integer, ByVal iDigit As Integer) As Object
        Dim oTemplate As Object = Activator.CreateInstance(GetType(KW_DB_Mgr).Assembly.GetType("KeyPro.CFP_Template"), True)
        oTemplate.mUID = iUID
        oTemplate.mTemplateIndexID = iIndex
        oTemplate.mDigitID = iDigit
        oTemplate.mKWSN = 4711
        Return oTemplate
    End Function

    ''' <summary>A global of modPublic (a Friend module of KeyPro).</summary>
    Private Shared Function PublicFlag(ByVal iName As String) As Boolean
        Return CBool(GetType(KW_DB_Mgr).Assembly.GetType("KeyPro.modPublic").GetField(iName).GetValue(Nothing))
    End Function

    Private Shared Sub SetPublicFlag(ByVal iName As String, ByVal iValue As Boolean)
        GetType(KW_DB_Mgr).Assembly.GetType("KeyPro.modPublic").GetField(iName).SetValue(Nothing, iValue)
    End Sub

#End Region

#Region "Cabinet database"

    <Fact>
    Public Sub NewCabinetDatabase_IsACopyOfTheTemplate_EmptyAndOpen()
        Assert.True(IO.File.Exists(IO.Path.Combine(mFolder, KW_NAME & ".mdb")))
        ' frmMainDB tests the Reservations table, the logon checks for a level 1 user, frmTrans
        ' reads the last transaction number.
        Assert.True(oDBMgr.DBTestReservationFlag())
        Assert.False(oDBMgr.DoesDBContainL1User())
        Assert.Equal(0, oDBMgr.GetLastKWTransactionID())
        Assert.Equal(0, RowCount(KW_DB_Mgr.KWDBType.UsersBlend, ""))
        ' A second cabinet gets its own file; the first one is left alone.
        oDBMgr.NewDatabase(mFolder, "KW2.mdb")
        Assert.True(IO.File.Exists(IO.Path.Combine(mFolder, "KW2.mdb")))
        Assert.True(oDBMgr.DBini(mFolder, "KW2"))
    End Sub

    <Fact>
    Public Sub DBini_MissingFileOrPath_ReturnsFalse()
        Dim oOther As New KW_DB_Mgr
        oOther.init(mFolder)
        Assert.False(oOther.DBini("NoSuchKW"))
        Assert.False(oOther.DBini(mFolder, "NoSuchKW"))
        Assert.False(oOther.DBini(KW_NAME, True))
        Assert.False(oOther.DBini("", KW_NAME))
        Assert.False(oOther.DBini(IO.Path.Combine(mFolder, "nofolder"), KW_NAME))
        ' The manager keeps working on the database it was given last.
        Assert.True(oOther.DBini(mFolder, KW_NAME))
        oOther.StoreUser(New DB_User_Record() {NewUser(1, "Ann", 1)})
        Assert.Equal("Ann", Trim(oDBMgr.GetUserRecord(1).mUserFName))
    End Sub

#End Region

#Region "Users"

    <Fact>
    Public Sub Users_DownloadedEditedOnPC_ListedMerged_SyncedIntoMain()
        ' Backup bot: the tables are emptied, then the cabinet's users are stored.
        oDBMgr.DeleteAllTables()
        oDBMgr.StoreUser(New DB_User_Record() {NewUser(1, "Ann", 1), Nothing, NewUser(2, "Bob", 3)})
        Dim oAnn As DB_User_Record = oDBMgr.GetUserRecord(1)
        Assert.Equal("Ann", Trim(oAnn.mUserFName))
        Assert.Equal(1001, oAnn.mUserPIN)
        Assert.True(oAnn.mRestKeyFlag)
        Assert.False(oAnn.mCardAccessFlag)
        Assert.Equal(77, oAnn.mUserCardData(0))
        Assert.Equal(KW_DB_Mgr.DBModType.FromSystem, oAnn.mModType)
        Assert.True(oDBMgr.DoesDBContainL1User())

        ' frmMainDB: Ann renamed, Cy added. The list shows each user once, with the pending values.
        Dim oAnne As DB_User_Record = NewUser(1, "Anne", 1)
        oDBMgr.UserModifyRecord(oAnne, KW_DB_Mgr.DBModType.Update)
        oDBMgr.UserModifyRecord(NewUser(3, "Cy", 2), KW_DB_Mgr.DBModType.AddNew)
        Assert.Equal(New String() {"0001 Anne", "0002 Bob", "0003 Cy"}, Listed(oDBMgr.LoadTable(KW_DB_Mgr.KWDBType.UsersBlend, "")))
        Assert.Equal("Anne", Trim(oDBMgr.GetModUserRecord(1).mUserFName))
        Assert.True(oDBMgr.GetModUserRecord(1).mRestKeyFlag)
        Assert.Equal("Ann", Trim(oDBMgr.GetUserRecord(1).mUserFName))

        ' Sync bot: the pending users go to the cabinet; the accepted ones become the main rows.
        Dim oSent As List(Of Object) = Leading(oDBMgr.BuildSyncList(KW_DB_Mgr.KWDBType.Users_Mod, True))
        Assert.Equal(2, oSent.Count)
        Dim oSentCy As DB_User_Record = oSent.Find(Function(u) CType(u, DB_User_Record).mUserID = 3)
        Assert.Equal(KW_DB_Mgr.DBModType.AddNew, oSentCy.mModType)
        oDBMgr.ProccessSyncResults(KW_DB_Mgr.KWDBType.Users_Mod, Replies(1, 0, 3, 0))

        Assert.Equal(0, RowCount(KW_DB_Mgr.KWDBType.Users_Mod, ""))
        Assert.Equal(New String() {"0001 Anne", "0002 Bob", "0003 Cy"}, Listed(oDBMgr.LoadTable(KW_DB_Mgr.KWDBType.Users, "")))
        Assert.Equal(New String() {"0001 Anne", "0002 Bob", "0003 Cy"}, Listed(oDBMgr.LoadTable(KW_DB_Mgr.KWDBType.UsersBlend, "")))
        Assert.Equal(KW_DB_Mgr.DBModType.FromSystem, oDBMgr.GetUserRecord(1).mModType)
        Assert.Equal(1003, oDBMgr.GetUserRecord(3).mUserPIN)
    End Sub

    <Fact>
    Public Sub UserSync_RefusedKeepsCabinetCopy_AcceptedDeleteRemovesUserRestrictionsAndTemplates()
        oDBMgr.StoreUser(New DB_User_Record() {NewUser(1, "Ann", 1), NewUser(2, "Bob", 3)})
        oDBMgr.StoreRestriction(New DB_RestNode_Record() {NewRestNode(2, New Integer() {5}, New Integer() {})})
        oDBMgr.StoreUserBioTemplate(2, New Object() {NewTemplate(2, 0, 0)}, False)

        ' Both users deleted on the PC: while pending, no level 1 user counts.
        oDBMgr.UserModifyRecord(NewUser(1, "Ann", 1), KW_DB_Mgr.DBModType.Delete)
        oDBMgr.UserModifyRecord(NewUser(2, "Bob", 3), KW_DB_Mgr.DBModType.Delete)
        Assert.False(oDBMgr.DoesDBContainL1User())

        ' The cabinet refuses Ann (code 4) and accepts Bob's deletion.
        oDBMgr.ProccessSyncResults(KW_DB_Mgr.KWDBType.Users_Mod, Replies(1, 4, 2, 0))

        Assert.Equal(0, RowCount(KW_DB_Mgr.KWDBType.Users_Mod, ""))
        Assert.Equal(New String() {"0001 Ann"}, Listed(oDBMgr.LoadTable(KW_DB_Mgr.KWDBType.UsersBlend, "")))
        Assert.Equal(KW_DB_Mgr.DBModType.FromSystem, oDBMgr.GetUserRecord(1).mModType)
        Assert.True(oDBMgr.DoesDBContainL1User())
        Assert.Null(oDBMgr.GetUserRecord(2))
        Assert.Equal(0, RowCount(KW_DB_Mgr.KWDBType.RestNodes, "UID=2"))
        Assert.Equal(0, RowCount(KW_DB_Mgr.KWDBType.Restrictions, "RestUID=2"))
        Assert.Equal(0, RowCount(KW_DB_Mgr.KWDBType.BioKWUsers, ""))
    End Sub

#End Region

#Region "Keys, groups, time zones, restrictions"

    <Fact>
    Public Sub Keys_DownloadedEditedOnPC_StockNumbersUnique_Synced()
        oDBMgr.StoreKey(New DB_Key_Record() {NewKey(1, "Front door", "A1"), NewKey(2, "Back door", "")})
        Assert.Equal("Front door", oDBMgr.GetKeyName(1))
        Assert.Equal("A1", oDBMgr.GetKeyStockNo(1))

        ' frmMainDB key editor: key 2 gets stock number B7 (checked first to be free).
        Assert.True(oDBMgr.ExistStockNo(2, "B7"))
        Dim oKey As DB_Key_Record = NewKey(2, "Back door", "B7")
        oKey.mNoteRequiredFlag = True
        oDBMgr.KeyModifyRecord(oKey, KW_DB_Mgr.DBModType.Update)
        Assert.Equal(New String() {"0001 Front door", "0002 Back door"}, Listed(oDBMgr.LoadTable(KW_DB_Mgr.KWDBType.KeysBlend, "")))
        ' Taken by key 2 (pending), whatever the case; free for key 2 itself.
        Assert.False(oDBMgr.ExistStockNo(1, "b7"))
        Assert.False(oDBMgr.ExistStockNo(2, "a1"))
        Assert.True(oDBMgr.ExistStockNo(2, "B7"))

        Dim oSent As List(Of Object) = Leading(oDBMgr.BuildSyncList(KW_DB_Mgr.KWDBType.Key_Mod, True))
        Assert.Single(oSent)
        Assert.True(CType(oSent(0), DB_Key_Record).mNoteRequiredFlag)
        oDBMgr.ProccessSyncResults(KW_DB_Mgr.KWDBType.Key_Mod, Replies(2, 0))
        Assert.Equal(0, RowCount(KW_DB_Mgr.KWDBType.Key_Mod, ""))
        Assert.Equal("B7", oDBMgr.GetKeyStockNo(2))
        Assert.Equal(New String() {"0001 Front door", "0002 Back door"}, Listed(oDBMgr.LoadTable(KW_DB_Mgr.KWDBType.KeysBlend, "")))
    End Sub

    <Fact>
    Public Sub Groups_DownloadedWithKeyLists_ReadBackForCompareAndRemoval()
        oDBMgr.StoreKey(New DB_Key_Record() {NewKey(1, "K1", ""), NewKey(2, "K2", ""), NewKey(3, "K3", "")})
        Dim oPool As DB_Group_Record = NewGroup(4, "Pool", 3, 0, 1)
        oPool.mGrpRelType = 2
        oDBMgr.StoreGroup(New DB_Group_Record() {oPool, Nothing, NewGroup(5, "Spare", 2)})

        ' frmRemoveGrp lists the groups.
        Dim oGroups As Collection = oDBMgr.GetGrpListCollection()
        Assert.Equal(2, oGroups.Count)
        Assert.Equal("Pool", Trim(CType(oGroups("4"), GrpList_KW).mGrpName))
        ' The compare bot reads each group with its key list, in its own slot.
        Dim oList As Object = oDBMgr.BuildSyncList(KW_DB_Mgr.KWDBType.Groups, False)
        Dim oRead As DB_Group_Record = oList(4)
        Assert.Equal("Pool", Trim(oRead.mGrpName))
        Assert.Equal(2, CInt(oRead.mGrpRelType))
        Dim iKeys As New List(Of Integer)
        For Each iKey As Integer In oRead.mGrpKeyList
            If iKey > 0 Then iKeys.Add(iKey)
        Next
        iKeys.Sort()
        Assert.Equal(New Integer() {1, 3}, iKeys.ToArray())
        Assert.Equal(2, CType(oList(5), DB_Group_Record).mGrpKeyList(0))
        Assert.Null(oList(3))
    End Sub

    <Fact>
    Public Sub TimeZones_AddedOnPC_Synced_ReadAsPacket_DeletedBySync()
        oDBMgr.StoreTZ(New DB_TZ_Record() {NewTZ(1, "Day", 8, 17)})
        ' frmMainDB time zone editor: a new zone with a 2 h 15 min duration.
        Dim oNight As DB_TZ_Record = NewTZ(2, "Night", 20, 6)
        oNight.mTypeTimeDuration = True
        oNight.mTZ_SubDuration_Hr = 2
        oNight.mTZ_SubDuration_Mn = 15
        oDBMgr.TZModifyRecord(oNight, KW_DB_Mgr.DBModType.AddNew)
        Assert.Equal(New String() {"0001 Day", "0002 Night"}, Listed(oDBMgr.LoadTable(KW_DB_Mgr.KWDBType.TZsBlend, "")))
        Assert.Null(oDBMgr.GetTimeZonePacket(2))

        oDBMgr.ProccessSyncResults(KW_DB_Mgr.KWDBType.TZs_Mod, Replies(2, 0))
        Dim oRead As DB_TZ_Record = oDBMgr.GetTimeZonePacket(2)
        Assert.Equal("Night", Trim(oRead.mTZName))
        Assert.Equal(20, oRead.mStartHr)
        Assert.Equal(30, oRead.mStartMin)
        Assert.Equal(6, oRead.mEndHr)
        Assert.True(oRead.mTypeTimeDuration)
        Assert.Equal(135, oRead.mTZDTotalMin)
        Assert.False(oDBMgr.GetTimeZonePacket(1).mTypeTimeDuration)

        ' Deleted on the PC, accepted by the cabinet: gone.
        oDBMgr.TZModifyRecord(oRead, KW_DB_Mgr.DBModType.Delete)
        oDBMgr.ProccessSyncResults(KW_DB_Mgr.KWDBType.TZs_Mod, Replies(2, 0))
        Assert.Null(oDBMgr.GetTimeZonePacket(2))
        Assert.Equal(New String() {"0001 Day"}, Listed(oDBMgr.LoadTable(KW_DB_Mgr.KWDBType.TZsBlend, "")))
    End Sub

    <Fact>
    Public Sub Restrictions_DownloadedListUserKeys_EditedOnPCAndSynced()
        oDBMgr.StoreUser(New DB_User_Record() {NewUser(2, "Bob", 3)})
        oDBMgr.StoreKey(New DB_Key_Record() {NewKey(1, "K1", ""), NewKey(2, "K2", ""), NewKey(3, "K3", ""), NewKey(4, "K4", "")})
        oDBMgr.StoreGroup(New DB_Group_Record() {NewGroup(2, "Pool", 3, 4)})
        ' Bob may take key 1 directly and the keys of group 2.
        oDBMgr.StoreRestriction(New DB_RestNode_Record() {NewRestNode(2, New Integer() {1}, New Integer() {2})})

        ' frmMainDB lists the keys a user may take ("g": through a group).
        Assert.Equal(New String() {"1", "3g", "4g"}, UserKeys("2"))

        ' frmDBUserInt: Bob's restrictions changed to key 3 only.
        oDBMgr.RestModifyRecord(NewRestNode(2, New Integer() {3}, New Integer() {}), KW_DB_Mgr.DBModType.Update)
        Dim oPending As DataTable = oDBMgr.LoadTable(KW_DB_Mgr.KWDBType.RestKeyList_Mod, "RestUID=2")
        Assert.Equal(New String() {"0003 K3"}, Listed(oPending))
        Dim oSent As List(Of Object) = Leading(oDBMgr.BuildSyncList(KW_DB_Mgr.KWDBType.RestNodes_Mod, True))
        Assert.Single(oSent)
        Assert.Equal(3, CType(oSent(0), DB_RestNode_Record).mRest_List(0).mKey_Grp_No)
        Assert.True(CType(oSent(0), DB_RestNode_Record).mRest_List(0).mKeyFlag)

        oDBMgr.ProccessSyncResults(KW_DB_Mgr.KWDBType.RestNodes_Mod, Replies(2, 0))
        Assert.Equal(0, RowCount(KW_DB_Mgr.KWDBType.Restrictions_Mod, ""))
        Assert.Equal(New String() {"3"}, UserKeys("2"))

        ' frmDBUserInt: the list emptied; the node goes to the cabinet as a deletion.
        oDBMgr.RestMarkasDelete(2)
        oSent = Leading(oDBMgr.BuildSyncList(KW_DB_Mgr.KWDBType.RestNodes_Mod, True))
        Assert.Equal(KW_DB_Mgr.DBModType.Delete, CType(oSent(0), DB_RestNode_Record).mModType)
        oDBMgr.ProccessSyncResults(KW_DB_Mgr.KWDBType.RestNodes_Mod, Replies(2, 0))
        Assert.Empty(UserKeys("2"))
        Assert.Equal(0, RowCount(KW_DB_Mgr.KWDBType.RestNodesBlend, ""))
    End Sub

    ''' <summary>
    ''' A group restriction lists the group's keys even when no key has the group's number.
    ''' </summary>
    <Fact>
    Public Sub Restrictions_GroupNumberedAboveAllKeys_ItsKeysListed()
        oDBMgr.StoreUser(New DB_User_Record() {NewUser(2, "Bob", 3)})
        oDBMgr.StoreKey(New DB_Key_Record() {NewKey(1, "K1", ""), NewKey(2, "K2", "")})
        oDBMgr.StoreGroup(New DB_Group_Record() {NewGroup(7, "Pool", 2)})
        oDBMgr.StoreRestriction(New DB_RestNode_Record() {NewRestNode(2, New Integer() {1}, New Integer() {7})})
        Assert.Equal(New String() {"1", "2g"}, UserKeys("2"))
    End Sub

    ''' <summary>LoadUserKeyCol's keys as "no" (direct) or "nog" (through a group), sorted.</summary>
    Private Function UserKeys(ByVal iUserID As String) As String()
        Dim sKeys As New List(Of String)
        For Each oKey As DB_Key_Record In oDBMgr.LoadUserKeyCol(iUserID)
            sKeys.Add(oKey.mKeyNo & If(oKey.mModType = KW_DB_Mgr.DBModType.FromSystem, "", "g"))
        Next
        sKeys.Sort()
        Return sKeys.ToArray()
    End Function

#End Region

#Region "Transactions, notes, reservations"

    Private Shared Function NewTransaction(ByVal iNo As Integer, ByVal iWhen As Date, ByVal iKeyNo As Integer) As DB_Transaction
        Dim oTrans As New DB_Transaction
        With oTrans
            .mKWTransactionID = iNo
            .mEventCode = 1
            ' As ReHydrate sets them from the cabinet's record.
            .mDate = iWhen.ToShortDateString
            .mTime = iWhen.ToLongTimeString
            .mUser_1_ID = 2
            .mUser_1_FN = "Bob"
            .mUser_1_LN = "Smith"
            .mKeyNo = iKeyNo
            .mKeyName = "K" & iKeyNo
        End With
        Return oTrans
    End Function

    <Fact>
    Public Sub Transactions_StoredByBot_ReadByNumberRangeAndByDateAndTime()
        Dim oTrans() As DB_Transaction = {NewTransaction(5, #3/1/2024 8:05:00 AM#, 1), NewTransaction(6, #3/2/2024 2:30:15 PM#, 2),
                                          NewTransaction(7, #3/4/2024 9:00:00 PM#, 3), Nothing}
        Assert.Equal(7, oDBMgr.StoreTransactions(oTrans))
        Assert.Equal(7, oDBMgr.GetLastKWTransactionID())

        ' frmTrans reads the new range by number.
        Dim oRows As DataTable = oDBMgr.LoadTable(KW_DB_Mgr.KWDBType.Transactions, " KWTransactionNo Between 6 and 7 ORDER BY KWTransactionNo")
        Assert.Equal(2, oRows.Rows.Count)
        Dim oRow As DataRow = oRows.Rows(0)
        Assert.Equal(6, CInt(oRow(0)))
        Assert.Equal(#3/2/2024#, CDate(oRow(3)))
        Assert.Equal(New TimeSpan(14, 30, 15), CDate(oRow(4)).TimeOfDay)
        Assert.Equal("Bob", Trim(CStr(oRow(6))))
        Assert.Equal("K2", Trim(CStr(oRow(22))))
        Assert.False(CBool(oRow(16)))
        Assert.Equal(7, CInt(oRow(35)))   ' Saturday, Weekday(vbSunday)

        ' Reports select by Jet date and time literals on the date and the time-only column.
        Dim oDay As DataTable = oDBMgr.GetReportData("SELECT * FROM Transactions WHERE TrDate Between #3/1/2024# AND #3/2/2024# AND TrTime >= #8:00:00 AM# AND TrTime <= #12:00:00 PM#", True)
        Assert.Equal(1, oDay.Rows.Count)
        Assert.Equal(5, CInt(oDay.Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub KeyNote_StoredWithNextID_JoinedToItsTransaction_ThenCleared()
        ' frmKeyNote: the next note number, the note saved under it (reason, comment, work order).
        Dim iNoteID As Long = oDBMgr.GetStaticNextNoteID()
        Assert.Equal(1, iNoteID)
        oDBMgr.AddStaticPack(New DB_StaticVar With {.mStaticVarID = DB_StaticVar.StaticVarTypes.UnresolvedKWNote,
                                                    .mS1 = "Repair", .mS3 = "Hinge loose", .mS4 = "WO-9", .mN5 = iNoteID})
        Assert.Equal(2, oDBMgr.GetStaticNextNoteID())

        ' The cabinet reports the removal with the note's number; storing it joins the note.
        Dim oTrans As DB_Transaction = NewTransaction(1, #3/1/2024 8:05:00 AM#, 1)
        oTrans.mNoteID = CInt(iNoteID)
        oDBMgr.StoreTransactions(New DB_Transaction() {oTrans})
        Dim oRow As DataRow = oDBMgr.LoadTable(KW_DB_Mgr.KWDBType.Transactions, "KWTransactionNo=1").Rows(0)
        Assert.True(CBool(oRow(16)))
        Assert.Equal("Repair", Trim(CStr(oRow(18))))
        Assert.Equal("Hinge loose", Trim(CStr(oRow(20))))
        Assert.Equal("WO-9", Trim(CStr(oRow(17))))
        ' The note is used up.
        Assert.Equal(1, oDBMgr.GetStaticNextNoteID())
    End Sub

    <Fact>
    Public Sub RemoveReturnReasons_AddedAndListedForNotesAndCabinet()
        For Each sReason As String In New String() {"Lost", "Repair"}
            oDBMgr.AddStaticPack(New DB_StaticVar With {.mStaticVarID = DB_StaticVar.StaticVarTypes.UserDefinedNotes,
                                                        .mS1 = sReason, .mN5 = oDBMgr.GetStaticNextReasonID()})
        Next
        ' frmKeyNote's reason list, and the reasons the bot sends to the cabinet.
        Dim oReasons As Collection = oDBMgr.GetKeyRemoveReturnReasons()
        Assert.Equal(New String() {"Lost", "Repair"}, oReasons.Cast(Of String).Select(Function(s) Trim(s)).ToArray())
        Dim oSent As Collection = oDBMgr.GetStaticKeyNoteCollection()
        Assert.Equal(2, oSent.Count)
        Assert.Equal(2, CType(oSent(2), DB_StaticVar).mN5)
        Assert.Equal("Repair", Trim(CType(oSent(2), DB_StaticVar).mS1))
    End Sub

    <Fact>
    Public Sub Reservations_NumberedSavedListedPerKeyAndDeleted()
        oDBMgr.StoreUser(New DB_User_Record() {NewUser(2, "Bob", 3)})
        oDBMgr.StoreKey(New DB_Key_Record() {NewKey(1, "K1", ""), NewKey(2, "K2", "")})
        oDBMgr.StoreRestriction(New DB_RestNode_Record() {NewRestNode(2, New Integer() {1}, New Integer() {})})
        Dim bFlag As Boolean = PublicFlag("ReservationFlag")
        Dim bDBFlag As Boolean = PublicFlag("DBReservationFlag")
        Try
            ' frmMainDB reservation screen: new reservations (number 0) get the lowest free number.
            For Each iKey As Integer In New Integer() {1, 1, 2}
                Dim oResv As New DB_Resv_Record With {.mResvKeyNo = iKey, .mResvUserNo = 2, .mResvDateOut = #3/1/2024#,
                                                      .mResvDateIn = #3/2/2024#, .mResvHrOut = 8, .mResvHrIn = 17, .mResvMinIn = 30}
                Assert.True(oDBMgr.UpdateReservation(oResv, True))
            Next
            Assert.True(oDBMgr.DeleteResv(2))
            Assert.True(oDBMgr.UpdateReservation(New DB_Resv_Record With {.mResvKeyNo = 2, .mResvUserNo = 2,
                                                 .mResvDateOut = #3/5/2024#, .mResvDateIn = #3/5/2024#}, True))

            Dim oKeys As Collection = oDBMgr.LoadKeyReservationCol()
            Assert.Equal(2, oKeys.Count)
            Dim oKey1 As DB_Key_Record = oKeys(1)
            Assert.Equal(1, oKey1.mKeyNo)
            Assert.Equal(1, oKey1.ReservationRecords.Count)
            Assert.Equal(1L, CType(oKey1.ReservationRecords(1), DB_Resv_Record).mReservationNo)
            Assert.Equal(#3/1/2024#, CType(oKey1.ReservationRecords(1), DB_Resv_Record).mResvDateOut)
            ' Bob is restricted to key 1, so he is listed as a user of key 1 only.
            Assert.Equal(1, oKey1.ReservUserRecords.Count)
            Assert.Equal(2, CType(oKey1.ReservUserRecords(1), DB_Restriction_Record).mRestUID)
            Dim oKey2 As DB_Key_Record = oKeys(2)
            Assert.Equal(New Long() {2, 3}, oKey2.ReservationRecords.Cast(Of DB_Resv_Record).Select(Function(r) r.mReservationNo).OrderBy(Function(n) n).ToArray())
            Assert.Equal(0, oKey2.ReservUserRecords.Count)

            ' The bot sends the reservations to the cabinet.
            SetPublicFlag("ReservationFlag", True)
            SetPublicFlag("DBReservationFlag", oDBMgr.DBTestReservationFlag())
            Dim oSent As Collection = oDBMgr.GetReservationCollection()
            Assert.Equal(3, oSent.Count)
            Assert.Equal(17, oSent.Cast(Of DB_Resv_Record).First(Function(r) r.mReservationNo = 1).mResvHrIn)
        Finally
            SetPublicFlag("ReservationFlag", bFlag)
            SetPublicFlag("DBReservationFlag", bDBFlag)
        End Try
    End Sub

#End Region

#Region "PC users and templates"

    <Fact>
    Public Sub PCUsers_MadeThroughADOX_LogonLevelChecked()
        ' frmMain: the security manager makes PCUsers.mdb in the config folder if it is missing.
        Dim oSecurity As New KP_SecurityMgr
        oSecurity.Init(mFolder)
        Assert.True(IO.File.Exists(IO.Path.Combine(mFolder, "PCUsers.mdb")))
        Assert.False(oSecurity.LevelOneUserExist())
        ' frmConfigureKP adds users as typed (new users have UID 0).
        Assert.True(oSecurity.Add_User(0, "Admin", "Secret1", 1))
        Assert.True(oSecurity.Add_User(0, "clerk", "pw", 4))
        Assert.True(oSecurity.LevelOneUserExist())
        Assert.True(oSecurity.UserExist(99, "ADMIN"))
        Assert.Equal(2, oSecurity.PCUsers().Rows.Count)

        ' Frm_KP_Logon upper-cases name and password; the levels decide the windows' masks.
        Dim oAdmin As KP_SecurityMgr.KP_UserSecurityCP = oSecurity.UserKP_Login("ADMIN", "SECRET1")
        Assert.True(oAdmin.GetOptionAvailbility(KP_SecurityMgr.KP_UserSecurityCP.MainTabDefinition.Main_Window, KP_SecurityMgr.KP_UserSecurityCP.TabObjectDefinitions.Main_KWDB_Cmd))
        Dim oClerk As KP_SecurityMgr.KP_UserSecurityCP = oSecurity.UserKP_Login("CLERK", "PW")
        Assert.False(oClerk.GetOptionAvailbility(KP_SecurityMgr.KP_UserSecurityCP.MainTabDefinition.Main_Window, KP_SecurityMgr.KP_UserSecurityCP.TabObjectDefinitions.Main_KWDB_Cmd))
        Assert.True(oClerk.GetOptionAvailbility(KP_SecurityMgr.KP_UserSecurityCP.MainTabDefinition.Main_Window, KP_SecurityMgr.KP_UserSecurityCP.TabObjectDefinitions.Main_KWReports_Cmd))

        ' The level check behind the logon (its 99/98 answers make UserKP_Login show a message).
        Dim oPW As New KW_PW_DB
        oPW.init(mFolder)
        Assert.Equal(1, oPW.GetPCUsersLevel("ADMIN", "SECRET1"))
        Assert.Equal(98, oPW.GetPCUsersLevel("ADMIN", "WRONG"))
        Assert.Equal(99, oPW.GetPCUsersLevel("NOBODY", "SECRET1"))

        Assert.True(oSecurity.Del_User("CLERK"))
        Assert.Equal(99, oPW.GetPCUsersLevel("CLERK", "PW"))
    End Sub

    <Fact>
    Public Sub BioTemplates_StoredForCabinetAndPC_ReadBack()
        oDBMgr.StoreUser(New DB_User_Record() {NewUser(2, "Bob", 3)})
        Dim oTemplates(5) As Object
        For i As Integer = 0 To 1
            oTemplates(i) = NewTemplate(2, i, 0)
            oTemplates(i).mUserFPTemplate(0) = CByte(10 + i)
            oTemplates(i).mUserFPTemplate(348) = CByte(255)
        Next
        ' Backup bot: the user's old templates are dropped and the new set stored.
        oDBMgr.DeleteUserBioTemplate(2, KW_DB_Mgr.KWDBType.BioKWUsers)
        oDBMgr.StoreUserBioTemplate(2, oTemplates, False)
        Dim oRead As Object = oDBMgr.GetUserBioTemplate(2, KW_DB_Mgr.KWDBType.BioKWUsers)
        Assert.Equal(3, CType(oRead, Array).Length)
        Assert.Null(oRead(2))
        Dim oSecond As Object = oRead(1)
        Assert.Equal(1, CInt(oSecond.mTemplateIndexID))
        Assert.Equal(4711L, CLng(oSecond.mKWSN))
        Assert.Equal(11, CInt(oSecond.mUserFPTemplate(0)))
        Assert.Equal(255, CInt(oSecond.mUserFPTemplate(348)))

        ' CFP_Mgr: PC enrolment goes to KPBioUsers.mdb, made through ADOX on first use.
        Dim oPCTemplates As New Collection
        oPCTemplates.Add(NewTemplate(2, 0, 7))
        oDBMgr.StoreUserKPBioTemplates(oPCTemplates)
        Assert.True(IO.File.Exists(IO.Path.Combine(mFolder, "KPBioUsers.mdb")))
        Assert.Equal(7, oDBMgr.GetPCBioUserDigitID(2, 0))
        Dim oPCRead As Collection = oDBMgr.GetUserKPBioTemplates(KW_DB_Mgr.KWDBType.BioKWUsers)
        Assert.Equal(1, oPCRead.Count)
        Assert.Equal(7, CInt(oPCRead(1).mDigitID))
    End Sub

    <Fact>
    Public Sub BioTemplates_QueuedForAnotherCabinet_ReplaceItsCopyBySyncOrReload()
        oDBMgr.StoreUser(New DB_User_Record() {NewUser(2, "Bob", 3)})
        Dim oOld As Object = NewTemplate(2, 0, 0)
        oOld.mUserFPTemplate(0) = CByte(10)
        oDBMgr.StoreUserBioTemplate(2, New Object() {oOld}, False)

        ' frmDBUserInt saves an enrolment made on the active cabinet into this (secondary) one.
        Dim oNew As Object = NewTemplate(2, 0, 0)
        oNew.mUserFPTemplate(0) = CByte(20)
        oDBMgr.StoreUserBioTemplateMOD(2, New Object() {oNew, Nothing}, False)
        Dim oSent As List(Of Object) = Leading(oDBMgr.BuildSyncList(KW_DB_Mgr.KWDBType.BioKWUsersMod, True))
        Assert.Single(oSent)
        Assert.Equal(20, CInt(oSent(0).mUserFPTemplate(0)))

        ' Sync bot: the cabinet accepts it; it replaces the old copy.
        Dim oReplies As New Collection
        oReplies.Add(New SyncReply With {.DB_Index = 2, .DB_TemplateID = 0})
        oDBMgr.ProccessSyncResults(KW_DB_Mgr.KWDBType.BioKWUsersMod, oReplies)
        Assert.Equal(0, RowCount(KW_DB_Mgr.KWDBType.BioKWUsersMod, ""))
        Dim oRead As Object = oDBMgr.GetUserBioTemplate(2, KW_DB_Mgr.KWDBType.BioKWUsers)
        Assert.Equal(2, CType(oRead, Array).Length)
        Assert.Equal(20, CInt(oRead(0).mUserFPTemplate(0)))

        ' Reload bot: queued templates replace the stored ones and the full set is sent.
        oOld.mUserFPTemplate(0) = CByte(30)
        oDBMgr.StoreUserBioTemplateMOD(2, New Object() {oOld}, False)
        Dim oAll As Collection = oDBMgr.GetUserKWBioTemplatesResetBioMOD()
        Assert.Equal(1, oAll.Count)
        Assert.Equal(30, CInt(oAll(1).mUserFPTemplate(0)))
        Assert.Equal(0, RowCount(KW_DB_Mgr.KWDBType.BioKWUsersMod, ""))
        Assert.Equal(30, CInt(oDBMgr.GetUserBioTemplate(2, KW_DB_Mgr.KWDBType.BioKWUsers)(0).mUserFPTemplate(0)))
    End Sub

#End Region

#Region "Backup, archive, compact"

    <Fact>
    Public Sub Archive_CopyOpensAsReport_LogsDumped_DatabaseCompacted()
        oDBMgr.StoreUser(New DB_User_Record() {NewUser(1, "Ann", 1)})
        Dim oTrans(59) As DB_Transaction
        For i As Integer = 0 To 59
            oTrans(i) = NewTransaction(i + 1, #3/1/2024 8:05:00 AM#, 1)
            oTrans(i).mComment = New String("c"c, 200)
        Next
        oDBMgr.StoreTransactions(oTrans)
        Dim sDB As String = IO.Path.Combine(mFolder, KW_NAME & ".mdb")

        ' frmMainDB archive: a byte copy named MMddyyNN.rpt in the cabinet's archive folder, then
        ' the logs are dumped and the database compacted.
        Dim sArchive As String = IO.Path.Combine(mFolder, "Archive")
        IO.Directory.CreateDirectory(sArchive)
        FileCopy(sDB, IO.Path.Combine(sArchive, "03012401.rpt"))
        oDBMgr.DeleteTableData(KW_DB_Mgr.KWDBType.Transactions, "")
        Dim iSize As Long = New IO.FileInfo(sDB).Length
        oDBMgr.CompactDB(KW_NAME)
        Assert.True(New IO.FileInfo(sDB).Length < iSize)
        Assert.False(IO.File.Exists(IO.Path.Combine(mFolder, KW_NAME & "x.mdb")))
        Assert.Equal(0, oDBMgr.GetLastKWTransactionID())
        Assert.Equal("Ann", Trim(oDBMgr.GetUserRecord(1).mUserFName))

        ' Reports open the archive by name.
        Dim oReport As New KW_DB_Mgr
        oReport.init(sArchive)
        Assert.True(oReport.DBini("03012401", True))
        Assert.Equal(60, oReport.LoadTable(KW_DB_Mgr.KWDBType.Transactions, "").Rows.Count)

        ' Backup and restore are byte copies as well (<KW>.Bak).
        FileCopy(sDB, IO.Path.Combine(mFolder, KW_NAME & ".Bak"))
        oDBMgr.StoreUser(New DB_User_Record() {NewUser(2, "Bob", 3)})
        FileCopy(IO.Path.Combine(mFolder, KW_NAME & ".Bak"), sDB)
        Assert.Null(oDBMgr.GetUserRecord(2))
        Assert.NotNull(oDBMgr.GetUserRecord(1))
    End Sub

#End Region

End Class
