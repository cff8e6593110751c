' Builds the detail data for the key reports. Each loader picks a SQL query, runs it through
' oRptDBMgr.GetReportData and folds consecutive rows that share a grouping value into one
' rptDBKeyListPacket. The query is either unfiltered or extended with a fragment from
' GetReportSubString. The packet array goes into rptPackPtr.RptDetailPack and the number of filled
' groups into rptPackPtr.RecordCount. A new group starts whenever the grouping column differs from
' the previous row's, so a group's rows must arrive together. The key detail loader can also
' attach restriction users, group users and, through GetSeconaryInfo, the KeyAuthorizations people
' matched by key number.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms.Application


Partial Public Class frmReportMain
	Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Makes one packet per distinct KRKeyName (column 0). Each packet's KeyRingKeys collection
    ''' holds one small packet per row, with key number, key name and key ring name. When
    ''' RParaKeyRing(0) is empty every row is read; otherwise fragment 20 is appended as a HAVING
    ''' condition on the grouped columns.
    ''' </summary>
    Private Sub LoadDBIndividualKeyRingDetail()
        Dim iCount As Integer
        Dim iCount2 As Integer
        Dim sSQLStr As String
        Dim iRec As Integer
        Dim rsGrp As DataTable
        Dim oRs As DataRow
        Dim sCurrKeyRing As String
        Dim ptr As rptDBKeyListPacket
        Dim colKeyRing As Collection
        Dim ctr As Integer
        Dim iKeyRingListPtr() As rptDBKeyListPacket
        Dim sOptSql As String

        If rptPackPtr.RParaKeyRing(0) = "" Then
            sSQLStr = "SELECT KeyRingKeys.KRKeyName, KeyRingKeys.KeyRingName, KeyRingKeys.KeyNo, "
            sSQLStr = sSQLStr & "Keys.KeyName FROM KeyRingKeys INNER JOIN Keys ON "
            sSQLStr = sSQLStr & "KeyRingKeys.KeyNo = Keys.KeyNo GROUP BY KeyRingKeys.KRKeyName, "
            sSQLStr = sSQLStr & "KeyRingKeys.KeyRingName, KeyRingKeys.KeyNo, Keys.KeyName"
        Else
            sOptSql = GetReportSubString(20)
            sSQLStr = "SELECT KeyRingKeys.KRKeyName, KeyRingKeys.KeyRingName, KeyRingKeys.KeyNo, "
            sSQLStr = sSQLStr & "Keys.KeyName FROM KeyRingKeys INNER JOIN Keys ON "
            sSQLStr = sSQLStr & "KeyRingKeys.KeyNo = Keys.KeyNo GROUP BY KeyRingKeys.KRKeyName, "
            sSQLStr = sSQLStr & "KeyRingKeys.KeyRingName, KeyRingKeys.KeyNo, Keys.KeyName HAVING "
            sSQLStr = sSQLStr & sOptSql
        End If

        rsGrp = oRptDBMgr.GetReportData(sSQLStr)

        iCount = -1
        sCurrKeyRing = ""
        ' ReDim to Rows.Count gives Rows.Count + 1 slots, enough for one group per row. Unused
        ' slots stay Nothing and RecordCount tells how many are filled, e.g. 5 rows over 2 names
        ' fill slots 0 and 1, leave 2 to 5 empty and set RecordCount to 2.
        ReDim iKeyRingListPtr(rsGrp.Rows.Count)
        For Each oRs In rsGrp.Rows
            ' The comparison runs mKRTrim on column 0, while the value stored as the current name
            ' runs mTrim; a new group opens when they differ.
            If (sCurrKeyRing <> mKRTrim(oRs.Item(0))) Then
                iCount = iCount + 1
                iKeyRingListPtr(iCount) = New rptDBKeyListPacket
                sCurrKeyRing = mTrim(oRs.Item(0)) & ""
                iKeyRingListPtr(iCount).DBKRKeyName = sCurrKeyRing
                colKeyRing = New Collection
                iCount2 = 0

            End If
            ptr = New rptDBKeyListPacket
            ptr.DBKeyNo = oRs.Item(2)
            ptr.DBKeyName = oRs.Item(3)
            ptr.DBKeyRingName = mTrim(oRs.Item(1)) & ""
            ' Collection keys are "0", "1", … restarting at "0" in each group, so they are unique
            ' within one group's collection.
            colKeyRing.Add(ptr, CStr(iCount2))
            iCount2 = iCount2 + 1
            ' This assigns the same Collection object on every row of a group, so the packet
            ' always sees the rows added so far.
            iKeyRingListPtr(iCount).KeyRingKeys = colKeyRing
        Next oRs
        rptPackPtr.RptDetailPack = iKeyRingListPtr
        rptPackPtr.RecordCount = iCount + 1

    End Sub

    ''' <summary>
    ''' Groups the rows by key number (column 0); the ORDER BY on KeyNo keeps each key's rows
    ''' adjacent. Each packet carries the key number and name, and a collection of KRKeyName strings
    ''' sorted by the secondary ORDER BY column. Fragment 3 filters when RParaKeys(0) is nonzero.
    ''' </summary>
    Private Sub LoadDBIndividualKeyReportDetail()

        Dim iCount As Integer
        Dim iCount2 As Integer
        Dim sSQLStr As String
        Dim sOptSql As String
        Dim iRec As Integer
        Dim ctr As Integer
        Dim rsGrp As DataTable
        Dim oRs As DataRow
        Dim iActiveKeyNo As Integer
        Dim ptr As rptDBKeyListPacket
        Dim colKeyRing As Collection
        Dim iKeyNoListPtr() As rptDBKeyListPacket
        If rptPackPtr.RParaKeys(0) = 0 Then
            sSQLStr = " SELECT KeyRingKeys.KeyNo, Keys.KeyName, KeyRingKeys.KeyRingName, "
            sSQLStr = sSQLStr & "KeyRingKeys.KRKeyName FROM KeyRingKeys INNER JOIN Keys ON "
            sSQLStr = sSQLStr & "KeyRingKeys.KeyNo = Keys.KeyNo  ORDER BY KeyRingKeys.KeyNo, KeyRingKeys.KRKeyName"
        Else
            sOptSql = GetReportSubString(3)
            sSQLStr = " SELECT KeyRingKeys.KeyNo, Keys.KeyName, KeyRingKeys.KeyRingName, "
            sSQLStr = sSQLStr & "KeyRingKeys.KRKeyName FROM KeyRingKeys INNER JOIN Keys ON "
            sSQLStr = sSQLStr & "KeyRingKeys.KeyNo = Keys.KeyNo" & sOptSql
            sSQLStr = sSQLStr & " ORDER BY KeyRingKeys.KeyNo, KeyRingKeys.KRKeyName"
        End If


        rsGrp = oRptDBMgr.GetReportData(sSQLStr)
        ' ctr holds the current group's key number. Because it starts at 0, the first row opens a
        ' group only if its key number is nonzero.
        ctr = 0
        iCount = -1
        ReDim iKeyNoListPtr(rsGrp.Rows.Count)
        For Each oRs In rsGrp.Rows
            If (ctr <> oRs.Item(0)) Then
                colKeyRing = New Collection
                iCount = iCount + 1
                iKeyNoListPtr(iCount) = New rptDBKeyListPacket
                iKeyNoListPtr(iCount).DBKeyNo = oRs.Item(0)
                iKeyNoListPtr(iCount).DBKeyName = mTrim(oRs.Item(1)) & ""
                ' The key ring name comes from the group's first row only; later rows contribute
                ' just their KRKeyName.
                iKeyNoListPtr(iCount).DBKeyRingName = mTrim(oRs.Item(2)) & ""
                iCount2 = 0
                ctr = oRs.Item(0)
            End If
            colKeyRing.Add(oRs.Item(3), CStr(iCount2))
            iCount2 = iCount2 + 1
            iKeyNoListPtr(iCount).KeyRingKeys = colKeyRing
        Next oRs
        rptPackPtr.RptDetailPack = iKeyNoListPtr
        rptPackPtr.RecordCount = iCount + 1


    End Sub

    ''' <summary>
    ''' Makes one packet per key. The LEFT JOIN keeps keys that belong to no group: their single row
    ''' has a null GrpNo, which &amp; "" stores as an empty string in DBKeyGrp(0). Each further
    ''' group row of the same key fills the next DBKeyGrp slot.
    ''' </summary>
    Private Sub LoadDBKeyListDetail()
        Dim iCount As Integer
        Dim iCount2 As Integer
        Dim iRec As Integer
        Dim sAcc As String
        Dim sSQLStr As String
        Dim rsGrp As DataTable
        Dim oRs As DataRow
        Dim iCtr As Integer
        Dim iActiveKeyNo As Integer
        Dim iKeyListPtr() As rptDBKeyListPacket
        Dim sOptSql As String
        Dim sOrderBy As String

        If rptPackPtr.RParaKeys(0) = 0 Then
            If rptPackPtr.RDBKeyAccLevel = 0 Then
                sAcc = ""
            Else
                ' The access-level filter applies only when no key list is selected; with a
                ' selection, fragment 3 supplies the whole condition instead.
                sAcc = " WHERE Keys.KeyAccess=" & CStr(rptPackPtr.RDBKeyAccLevel)
            End If

            sSQLStr = "SELECT Keys.KeyNo, Keys.KeyName, Keys.KeyAccess, Keys.SKRType, Keys.KeyName2, "
            sSQLStr = sSQLStr & "GroupKeyLists.GrpNo FROM Keys left JOIN GroupKeyLists ON Keys.KeyNo = GroupKeyLists.KeyNo "
            sSQLStr = sSQLStr & sAcc
        Else
            sOptSql = GetReportSubString(3)
            sSQLStr = "SELECT Keys.KeyNo, Keys.KeyName, Keys.KeyAccess, Keys.SKRType, Keys.KeyName2, GroupKeyLists.GrpNo"
            sSQLStr = sSQLStr & " FROM Keys left JOIN GroupKeyLists ON Keys.KeyNo = GroupKeyLists.KeyNo "
            sSQLStr = sSQLStr & sOptSql
        End If

        ' Get Order By String based on User Selection
        sOrderBy = GetKeyOrderSQLString()


        ' GrpNo is appended as the last sort column, so a key's groups are listed in group-number
        ' order. Every sort choice ends in, or is, Keys.KeyNo, which keeps one key's rows together
        ' for the grouping below.
        sSQLStr = sSQLStr & sOrderBy & ", GroupKeyLists.GrpNo"

        rsGrp = oRptDBMgr.GetReportData(sSQLStr)
        iCount2 = 0
        iCount = -1
        ReDim iKeyListPtr(rsGrp.Rows.Count)
        For Each oRs In rsGrp.Rows
            ' iCount2 holds the current key number, starting at 0, and iCtr counts the DBKeyGrp
            ' slots used for that key.
            If iCount2 <> oRs.Item(0) Then
                iCount = iCount + 1

                iKeyListPtr(iCount) = New rptDBKeyListPacket
                iKeyListPtr(iCount).DBKeyNo = oRs.Item(0)
                iKeyListPtr(iCount).DBKeyName = mTrim(oRs.Item(1)) & ""
                iKeyListPtr(iCount).KeyAccess = oRs.Item(2)
                iKeyListPtr(iCount).KeySKRType = oRs.Item(3)
                iKeyListPtr(iCount).KeyStockNumber = mTrim(oRs.Item(4)) & ""
                iCtr = 0
                iCount2 = oRs.Item(0)
            End If
            iKeyListPtr(iCount).DBKeyGrp(iCtr) = oRs.Item(5) & ""
            iCtr = iCtr + 1
        Next oRs
        rptPackPtr.RptDetailPack = iKeyListPtr

        rptPackPtr.RecordCount = iCount + 1


    End Sub

    ''' <summary>
    ''' KeySortI values 0 and 1 both give ascending key number. 2 gives descending number, 11 sorts
    ''' by name and 12 by name descending, 21 and 22 by the third column, the stock number.
    ''' </summary>
    Private Function GetKeyOrderSQLString() As String
        Dim sTmp As String
        Select Case KeySortI

            Case 0
                sTmp = " ORDER BY Keys.KeyNo"
            Case 1
                sTmp = " ORDER BY Keys.KeyNo"
            Case 2
                sTmp = " ORDER BY Keys.KeyNo DESC"
            Case 11
                ' KeyNo as the secondary column orders keys with equal names and keeps each key's
                ' joined rows adjacent.
                sTmp = " ORDER BY Keys.KeyName, Keys.KeyNo"
            Case 12
                sTmp = " ORDER BY Keys.KeyName DESC, Keys.KeyNo"
            Case 21
                sTmp = " ORDER BY Keys.KeyName2, Keys.KeyNo"
            Case 22
                sTmp = " ORDER BY Keys.KeyName2 DESC, Keys.KeyNo"
        End Select
        Return sTmp
    End Function

    ''' <summary>
    ''' Makes one packet per key with access level, stock number, Reserved3 (stored as
    ''' KeyNoteRequired) and SKRType. When RKeyRestrctionFlag is set, the query joins Restrictions
    ''' and Users, giving one row per restriction, and the packet gathers restriction users and
    ''' group users in KeyRests. Reserved3 and SKRType sit at columns 10 and 11 in that query but at
    ''' 4 and 5 in the plain one.
    ''' </summary>
    Private Sub LoadDBKeyDetailReportDetail()
        Dim iCount As Integer
        Dim iCount2 As Integer
        Dim iRec As Integer
        Dim sAcc As String
        Dim sSQLStr As String
        Dim rsGrp As DataTable
        Dim oRs As DataRow
        Dim iCtr As Integer
        Dim iActiveKeyNo As Integer
        Dim iKeyDetailPtr() As rptDBKeyListPacket
        Dim sOptSql As String
        Dim bIncreaseCount As Boolean
        Dim oCount As Object
        Dim oResult As Integer
        Dim cGrpMbrLists As Collection
        Dim sOrderBy As String
        Dim iCounter As Integer
        Dim ptr As rptRestPack
        Dim ctr As Integer
        Dim iMbrNames As Collection
        Dim igHoldKeyAccess As Object


        ' sAcc ends up holding either the access-level WHERE clause or fragment 4, and is placed
        ' before the ORDER BY in both query forms.
        If rptPackPtr.RParaKeys(0) = 0 Then
            If rptPackPtr.RDBKeyAccLevel = 0 Then
                sAcc = ""
            Else
                sAcc = " WHERE Keys.KeyAccess=" & CStr(rptPackPtr.RDBKeyAccLevel)
            End If
        Else
            sOptSql = GetReportSubString(4)
            sAcc = sOptSql
        End If

        sOrderBy = GetKeyOrderSQLString()


        If rptPackPtr.RKeyRestrctionFlag = True Then
            ' sSQLStr has not been assigned before this line, so the concatenation starts from an
            ' empty string.
            sSQLStr = sSQLStr & "SELECT DISTINCT Keys.KeyNo, Keys.KeyName, Keys.KeyAccess, Keys.KeyName2,"
            sSQLStr = sSQLStr & "Restrictions.KeyFlag, Users.UserID, Users.UserFName, Users.UserLName, Restrictions.TZNo, "
            sSQLStr = sSQLStr & "Restrictions.DOW "
            sSQLStr = sSQLStr & ", Keys.Reserved3 "
            sSQLStr = sSQLStr & ", Keys.SKRType "
            sSQLStr = sSQLStr & "FROM (Keys LEFT JOIN Restrictions ON Keys.KeyNo ="
            sSQLStr = sSQLStr & "Restrictions.KeyGrpNo) LEFT JOIN Users ON Restrictions.RestUID = Users.UserID "
            ' Within one key, rows are sorted by restriction flag and then user ID, so restriction
            ' users are listed in that order.
            sSQLStr = sSQLStr & sAcc & sOrderBy & ", Restrictions.KeyFlag,Users.UserID"

        Else
            sSQLStr = sSQLStr & "SELECT DISTINCT Keys.KeyNo, Keys.KeyName, Keys.KeyAccess, Keys.KeyName2 "
            sSQLStr = sSQLStr & ", Keys.Reserved3 "
            sSQLStr = sSQLStr & ", Keys.SKRType "
            sSQLStr = sSQLStr & " FROM Keys "
            sSQLStr = sSQLStr & sAcc & sOrderBy

        End If

        rsGrp = oRptDBMgr.GetReportData(sSQLStr)
        iCount2 = 0
        iCount = -1
        ReDim iKeyDetailPtr(rsGrp.Rows.Count)

        For Each oRs In rsGrp.Rows
            ' Allow cancel option 
            frmRptScreen.CmdCancel.InitializeLifetimeService()
            ' DoEvents lets the report screen process a click on Cancel, which sets CancelFlag.
            ' The loop then stops, leaving only the packets built so far, and RecordCount reflects
            ' just those.
            DoEvents()

            If frmRptScreen.CancelFlag = True Then
                Exit For
            End If

            If iCount2 <> oRs.Item(0) Then
                iCount = iCount + 1

                iKeyDetailPtr(iCount) = New rptDBKeyListPacket
                iKeyDetailPtr(iCount).DBKeyNo = oRs.Item(0)
                iKeyDetailPtr(iCount).DBKeyName = mTrim(oRs.Item(1)) & ""
                iKeyDetailPtr(iCount).KeyAccess = oRs.Item(2)
                iKeyDetailPtr(iCount).KeyStockNumber = mTrim(oRs.Item(3)) & ""
                If rptPackPtr.RKeyRestrctionFlag = True Then
                    iKeyDetailPtr(iCount).KeyNoteRequired = oRs.Item(10)
                    iKeyDetailPtr(iCount).KeySKRType = oRs.Item(11)
                Else
                    iKeyDetailPtr(iCount).KeyNoteRequired = oRs.Item(4)
                    iKeyDetailPtr(iCount).KeySKRType = oRs.Item(5)
                End If
                iCtr = 0

                cGrpMbrLists = New Collection
                iCount2 = oRs.Item(0)

                ' This flag makes group users load once per key, on its first row, after that
                ' row's own restriction entry.
                bIncreaseCount = True

            End If


            If rptPackPtr.RKeyRestrctionFlag = True Then
                ptr = New rptRestPack
                ' A restriction entry is added only when the joined user ID is not null, i.e. the
                ' LEFT JOIN found a restriction, and its KeyFlag is true.
                If IsDBNull(oRs.Item(5)) = False Then
                    If oRs.Item(4) Then
                        ptr.RestKeyFlag = oRs.Item(4)
                        ptr.RestUID = oRs.Item(5)
                        ptr.RestUserFname = mTrim(oRs.Item(6)) & ""
                        ptr.RestUserLName = mTrim(oRs.Item(7)) & ""
                        ptr.RestTZNo = oRs.Item(8)
                        ptr.RestDOW = oRs.Item(9)
                        cGrpMbrLists.Add(ptr, CStr(iCtr))
                        iCtr = iCtr + 1
                    End If

                End If

                If bIncreaseCount = True Then
                    iMbrNames = New Collection
                    ' Get all secondary users
                    iMbrNames = GetGroupUserCollection(iKeyDetailPtr(iCount).DBKeyNo)

                    ' Collection indexes are 1-based. The group users continue the same iCtr key
                    ' sequence, so their keys never clash with restriction entries of that key.
                    For ctr = 1 To iMbrNames.Count

                        ptr = iMbrNames.Item(ctr)
                        cGrpMbrLists.Add(ptr, CStr(iCtr))

                        iCtr = iCtr + 1
                    Next ctr

                    bIncreaseCount = False

                End If

                ' This is reassigned on every row, but it is the same collection object for the
                ' whole key.
                iKeyDetailPtr(iCount).KeyRests = cGrpMbrLists

            End If
        Next oRs

        rptPackPtr.RecordCount = iCount + 1
        ' The whole array, including its empty trailing slots, is handed over. The returned Object
        ' is cast back to the packet array type.
        If rptPackPtr.RKeySecondUserFlag = True Then
            iKeyDetailPtr = CType(GetSeconaryInfo(iKeyDetailPtr), rptDBKeyListPacket())
        End If

        rptPackPtr.RptDetailPack = iKeyDetailPtr


    End Sub
    ''' <summary>
    ''' Reads every KeyAuthorizations row sorted by KeyID (column 4) and builds one collection of
    ''' first name, last name and phone per run of equal KeyIDs. When a run ends, the collection is
    ''' stored as KeySecondarys on the first packet in iKeyP whose DBKeyNo matches. Runs with no
    ''' matching key are dropped. Members are reached by late binding, which Option Strict Off
    ''' allows.
    ''' </summary>
    Private Function GetSeconaryInfo(ByVal iKeyP As Object) As Object
        Dim iCount As Integer
        Dim oRs As DataRow
        Dim ptr As rptSecondaryUserInfoPack
        Dim iCount2 As Integer
        Dim sSQLStr As String
        Dim lHoldKeyNo As Long
        Dim iSecUserListPtr() As rptSecondaryUserInfoPack
        Dim cSecUserCollection As Collection
        Dim iUserCount As Integer

        sSQLStr = "SELECT * FROM KeyAuthorizations ORDER BY KeyID"

        Dim rsGrp As DataTable = oRptDBMgr.GetReportData(sSQLStr)
        iCount2 = 0

        For iCount = iCount2 To rsGrp.Rows.Count - 1
            oRs = rsGrp.Rows(iCount)
            ptr = New rptSecondaryUserInfoPack

            ' lHoldKeyNo starts at 0, so the first row opens a collection. The iCount > 0 test
            ' stops a flush being attempted before any run has been collected.
            If lHoldKeyNo <> oRs.Item(4) Then
                If iCount > 0 Then
                    ' The search stops at the first Nothing, which marks the end of the filled
                    ' packets, and never reaches the last slot. The loader arrays have one more
                    ' slot than rows, so that slot is never filled.
                    For iUserCount = 0 To UBound(CType(iKeyP, Object)) - 1
                        If iKeyP(iUserCount) Is Nothing Then Exit For
                        If lHoldKeyNo = iKeyP(iUserCount).DBKeyNo Then
                            iKeyP(iUserCount).KeySecondarys = cSecUserCollection
                            Exit For
                        End If
                    Next iUserCount

                End If
                cSecUserCollection = New Collection


            End If

            ptr.sUserFName = oRs.Item(1)
            ptr.sUserLName = oRs.Item(2)
            ptr.sUserPhone1 = oRs.Item(3)
            ptr.sKeyID = oRs.Item(4)

            lHoldKeyNo = oRs.Item(4)

            cSecUserCollection.Add(ptr)
        Next iCount

        ' After a For loop the counter is one past its end value, so iCount equals Rows.Count here
        ' and this flushes the last run whenever any row was read. For example, with KeyIDs 5, 5,
        ' 7, row 2 flushes two people to key 5, and this block gives one person to key 7.
        If iCount > 0 Then
            For iUserCount = 0 To UBound(CType(iKeyP, Object)) - 1
                If iKeyP(iUserCount) Is Nothing Then Exit For
                If lHoldKeyNo = iKeyP(iUserCount).DBKeyNo Then
                    iKeyP(iUserCount).KeySecondarys = cSecUserCollection
                    Exit For
                End If
            Next iUserCount

        End If

        Return iKeyP
    End Function

    ''' <summary>
    ''' Turns each UsersInfo row, in UID order, into a packet with contact and address fields. The
    ''' packet is set as DBUserInfo on the first element of iUserP whose DBUserID equals its user
    ''' ID. Rows with no matching element are skipped, and lHoldKeyNo here holds a user ID, not a
    ''' key number.
    ''' </summary>
    Private Function GetUserInfo(ByVal iUserP As Object) As Object
        Dim iCount As Integer
        Dim oRs As DataRow
        Dim ptr As rptSecondaryUserInfoPack
        Dim iCount2 As Integer
        Dim sSQLStr As String
        Dim lHoldKeyNo As Long = -1
        Dim iSecUserListPtr() As rptSecondaryUserInfoPack
        Dim cSecUserCollection As Collection
        Dim iUserCount As Integer

        sSQLStr = "SELECT * FROM UsersInfo ORDER BY UID"

        Dim rsGrp As DataTable = oRptDBMgr.GetReportData(sSQLStr)
        iCount2 = 0

        For iCount = iCount2 To rsGrp.Rows.Count - 1
            oRs = rsGrp.Rows(iCount)
            ptr = New rptSecondaryUserInfoPack

            ptr.sUserID = oRs.Item(0)
            ptr.sUserEmpID = oRs.Item(1)
            ptr.sUserTitle = oRs.Item(2)
            ptr.sUserPhone1 = oRs.Item(3)
            ptr.sUserPhone2 = oRs.Item(4)
            ptr.sUserEmail = oRs.Item(5)
            ptr.sAddress = oRs.Item(6)
            ptr.sCity = oRs.Item(7)
            ptr.sState = oRs.Item(8)
            ptr.sZip = oRs.Item(9)
            ptr.sCountry = oRs.Item(10)
            ptr.sComment = oRs.Item(11)

            lHoldKeyNo = ptr.sUserID

            For iUserCount = 0 To UBound(CType(iUserP, Object)) - 1
                If iUserP(iUserCount) Is Nothing Then Exit For
                If lHoldKeyNo = iUserP(iUserCount).DBUserID Then
                    iUserP(iUserCount).DBUserInfo = ptr
                    Exit For
                End If
            Next iUserCount

        Next iCount

        Return iUserP
    End Function
    ''' <summary>
    ''' Builds a query listing the first name, last name and phone of KeyAuthorizations entries for
    ''' one key number, joined to Keys, and fetches it as a DataTable.
    ''' </summary>
    Private Function GetSecondaryUsersCollection(ByVal iKeyNo As Integer) As Collection
        Dim iCount2 As Integer
        Dim sSQLStr As String
        Dim iRec As Integer
        Dim sAcc As String

        Dim oRs As DataRow
        Dim iCtr As Integer
        Dim iActiveKeyNo As Integer
        Dim cGrpMemberColl As New Collection

        iRec = 1


        sSQLStr = "SELECT KeyAuthorizations.FName, KeyAuthorizations.LName, KeyAuthorizations.Phone, Keys.KeyNo "
        sSQLStr = sSQLStr & "FROM KeyAuthorizations INNER JOIN Keys ON KeyAuthorizations.KeyID = Keys.KeyNo "
        sSQLStr = sSQLStr & "WHERE Keys.KeyNo=" & CStr(iKeyNo)

        Dim rsGrp As DataTable = oRptDBMgr.GetReportData(sSQLStr)

    End Function

End Class
