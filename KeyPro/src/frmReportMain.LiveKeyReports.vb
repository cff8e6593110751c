' Builds the report package for the live-key and database reports: it picks the report type from
' the selected tab and radio buttons, stamps the creator and source database, and fills the detail
' array from a collection of key records. InitLoadReportType replaces rptPackPtr, so it must run
' before LoadReportTimeCreateBy and the two detail loaders, which all write into that package. The
' detail loaders load KeyTable and, when needed, UserTable for the duration of one call. Between
' those two points the Get* lookups scan those shared tables linearly. The loaders clear both
' tables to Nothing before returning.
Imports System
Imports KeyControl.KeyProParams
Partial Public Class frmReportMain
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

    ''' <summary>
    ''' Each call starts a fresh ReportPackect. Within a tab, each checked radio button overwrites
    ''' the type in source order, so the last checked match wins. If none matches, the type keeps
    ''' the package's default.
    ''' </summary>
    Private Sub InitLoadReportType()
        rptPackPtr = New ReportPackect
        Select Case Me.TabReport.SelectedIndex
            Case 0 ' tnLoadRpt_TransUsers
                rptPackPtr.CurrentReportType = ReportPackect.ReportType.TransUsers
            Case 1
                If RadRKey.Checked Then rptPackPtr.CurrentReportType = ReportPackect.ReportType.TransKeys
                If RadRInconKey.Checked Then rptPackPtr.CurrentReportType = ReportPackect.ReportType.TransInconsistKeys
                If RadRLiveKey.Checked Then
                    ' Only the live-key choices touch LiveStatusFlag. It is True solely for the
                    ' system-status report, and other tabs leave its previous value in place.
                    If RadLiveStatus.Checked Then rptPackPtr.CurrentReportType = ReportPackect.ReportType.LiveKeySystemStatus : LiveStatusFlag = True
                    If RadButInUse.Checked Then rptPackPtr.CurrentReportType = ReportPackect.ReportType.LiveKeyInUse : LiveStatusFlag = False
                    If RadBtnInven.Checked Then rptPackPtr.CurrentReportType = ReportPackect.ReportType.LiveKeyInventory : LiveStatusFlag = False
                End If
            Case 2
                rptPackPtr.CurrentReportType = ReportPackect.ReportType.TransTrans
            Case 3
                rptPackPtr.CurrentReportType = ReportPackect.ReportType.TransAlarms
            Case 4
                If RadBtnDBUser.Checked Then rptPackPtr.CurrentReportType = ReportPackect.ReportType.DBUserSummary
                If RadBtnDBUserDetail.Checked Then rptPackPtr.CurrentReportType = ReportPackect.ReportType.DBUserDetail
                If RadBtnDBKey.Checked Then rptPackPtr.CurrentReportType = ReportPackect.ReportType.DBKeyList
                If RadBtnDBKeyDetail.Checked Then rptPackPtr.CurrentReportType = ReportPackect.ReportType.DBKeyDetail
                If RadBtnDBTZs.Checked Then rptPackPtr.CurrentReportType = ReportPackect.ReportType.DBTimeZones
                If RadBtnDBGrp.Checked Then rptPackPtr.CurrentReportType = ReportPackect.ReportType.DBGroups
                If RadBtnDBGrpUser.Checked Then rptPackPtr.CurrentReportType = ReportPackect.ReportType.DBGroupUsers
                If RadBtnDBIndKey.Checked Then
                    If RadIndKey.Checked Then rptPackPtr.CurrentReportType = ReportPackect.ReportType.IndividualKey
                    If RadIndKeyRing.Checked Then rptPackPtr.CurrentReportType = ReportPackect.ReportType.IndividualKeyRing
                End If
                If RadButDBKeyReason.Checked Then rptPackPtr.CurrentReportType = ReportPackect.ReportType.DBKeyReasons
                If RadBtnDBKeyReserv.Checked Then rptPackPtr.CurrentReportType = ReportPackect.ReportType.DBKeyReservation

            Case 5
                If RadRNoteUser.Checked Then rptPackPtr.CurrentReportType = ReportPackect.ReportType.TransNoteUsers
                If RadRNoteKey.Checked Then rptPackPtr.CurrentReportType = ReportPackect.ReportType.TransNoteKeys
                If RadBtnRWork.Checked Then rptPackPtr.CurrentReportType = ReportPackect.ReportType.TransNoteWorkOrder
                If RadBtnRNote.Checked Then rptPackPtr.CurrentReportType = ReportPackect.ReportType.TransNoteNote
        End Select

        ' AutoFlag follows the product flavor alone, independent of which report was chosen.
        If KWFlavor = KeyProParams.KW_Flavor.AB Then
            rptPackPtr.AutoFlag = True
        Else
            rptPackPtr.AutoFlag = False
        End If
    End Sub


    ''' <summary>
    ''' Fills the "created by" and database fields. It writes into the package made by
    ''' InitLoadReportType, so calling it first would stamp a package that is then discarded.
    ''' </summary>
    Private Sub LoadReportTimeCreateBy()
        Dim iSN As String
        ' With no logged-on user name, the creator text comes from global string "2074" instead.
        If Me.RptLOGOnUser = "" Then
            Dim sreport As String = gf_Get_GlobalString("2074")
            rptPackPtr.Createby = sreport
        Else
            rptPackPtr.Createby = Me.RptLOGOnUser
        End If
        rptPackPtr.CreateTime = Now
        ' When an archive database is selected, the name still comes from the transaction combo,
        ' but the serial shown in parentheses is the archive combo's text. Otherwise the serial is
        ' looked up from the transaction database name.
        If Me.CombArchDB.SelectedIndex > -1 Then
            rptPackPtr.ReportDBName = Me.CombTransDB.Text
            rptPackPtr.ReportDBSN = "(" & Me.CombArchDB.Text & ")"
        Else
            iSN = GetKWSN(Me.CombTransDB.Text)
            rptPackPtr.ReportDBName = Me.CombTransDB.Text
            rptPackPtr.ReportDBSN = "(" & iSN & ")"
        End If
    End Sub

    ''' <summary>
    ''' Fills the live system-status detail, where the collection mixes key records with alarm
    ''' records. Key records get user and key names and go into the array. Alarm records are
    ''' gathered into one collection attached to a key entry.
    ''' </summary>
    Public Sub LoadLiveStatusKeyReportDetail(ByVal iCol As Collection)
        Dim L, ptrReport, ptrAlarm As Integer
        Dim C, ptrColl As Collection
        Dim sTempUser As String
        Dim UserID As Integer
        Dim MAKeyRcd As DB_Key_Record
        Dim UserRcd As DB_User_Record
        Dim iFirstAlarm As Boolean = True

        ' Do Nothing if iCol = nothing
        If iCol Is Nothing Then Exit Sub
        If iCol.Count <= 0 Then Exit Sub

        'redim report detail array
        Dim LiveKeyDetailPack(iCol.Count) As LiveKey_n_AlarmPacket  'dim report detail array 

        '''Create KeyTable
        KeyTable = oRptDBMgr.LoadTable(KW_DB_Mgr.KWDBType.Keys, "", False)
        UserTable = oRptDBMgr.LoadTable(KW_DB_Mgr.KWDBType.Users, "", True)

        'load report detail info
        If rptPackPtr.LiveKeySortFlag Then
            ' With sorting, SortSlot(True) puts slotted keys first, then unslotted keys, then all
            ' alarms. Because of this order, every alarm follows the last key record.
            C = SortSlot(iCol, True)
        Else ' not sort
            C = iCol
        End If
        For L = 1 To C.Count
            ' User IDs equal to 4092 are skipped and leave that name field unchanged. Each other
            ' ID is resolved against UserTable, and unknown IDs yield a name built from empty
            ' strings.
            If C(L).mUserID_1 <> 4092 Then
                UserID = CType(C(L).mUserID_1, Integer)
                UserRcd = GetUserRecordP(UserID)
                sTempUser = GetFormattedName(UserRcd.mUserFName, UserRcd.mUserLName)
                C(L).mUserName1 = sTempUser
            End If
            If C(L).mUserID_2 <> 4092 Then
                UserID = CType(C(L).mUserID_2, Integer)
                UserRcd = GetUserRecordP(UserID)
                sTempUser = GetFormattedName(UserRcd.mUserFName, UserRcd.mUserLName)
                C(L).mUserName2 = sTempUser
            End If
            If C(L).mUserID_3 <> 4092 Then
                UserID = CType(C(L).mUserID_3, Integer)
                UserRcd = GetUserRecordP(UserID)
                sTempUser = GetFormattedName(UserRcd.mUserFName, UserRcd.mUserLName)
                C(L).mUserName3 = sTempUser
            End If
            If C(L).mAlarmRecordFlag = False Then
                UserID = CType(C(L).mKeyNo, Integer)
                MAKeyRcd = GetmeKeyNameStock(UserID)
                C(L).mKeyName = MAKeyRcd.mKeyName
                C(L).mStockNo = MAKeyRcd.mKeyName2
                ' Key records keep their collection position minus one. Indices that belong to
                ' alarm records stay at the element type's default.
                LiveKeyDetailPack(L - 1) = C(L)
                ptrReport = L - 1
            Else
                ' The alarm collection is created lazily on the first alarm. Keys are the running
                ' counter as a string ("0", "1", ...), so they stay unique.
                If iFirstAlarm Then
                    iFirstAlarm = False
                    ptrColl = New Collection
                    ptrColl.Add(C(L), CStr(ptrAlarm))
                    ptrAlarm += 1
                Else
                    ptrColl.Add(C(L), CStr(ptrAlarm))
                    ptrAlarm += 1
                End If
            End If

        Next
        ' All alarms hang off the last key record seen. For example, sorted input of 3 keys then 2
        ' alarms puts keys at 0–2 and attaches alarms "0" and "1" to index 2. With no alarms,
        ' Nothing is assigned. With no key records, index 0 is used.
        LiveKeyDetailPack(ptrReport).AlarmCollection = ptrColl
        UserTable = Nothing : KeyTable = Nothing

        'load a pointer to report detail to package 
        rptPackPtr.RptDetailPack = LiveKeyDetailPack
        ' RecordCount counts alarms as well as keys, because it is the input count.
        rptPackPtr.RecordCount = iCol.Count

    End Sub

    ''' <summary>
    ''' Fills the in-use or inventory detail. Key name and stock number are filled for every record,
    ''' and user names are filled only for the in-use report.
    ''' </summary>
    Public Sub LoadLiveKeyReportDetail(ByVal iCol As Collection)
        Dim L As Integer
        Dim C As Collection
        Dim iKeyID As Integer
        Dim MAKeyRcd As DB_Key_Record
        Dim sTempUser As String
        Dim UserID As Integer
        Dim UserRcd As DB_User_Record

        ' Do Nothing if iCol = nothing
        If iCol Is Nothing Then Exit Sub
        If iCol.Count <= 0 Then Exit Sub

        'redim report detail array
        Dim LiveKeyDetailPack(iCol.Count) As LiveKeyInfo  'dim report detail array 

        '''Create KeyTable
        KeyTable = oRptDBMgr.LoadTable(KW_DB_Mgr.KWDBType.Keys, "", False)
        If rptPackPtr.CurrentReportType = ReportPackect.ReportType.LiveKeyInUse Then
            ' UserTable is loaded only when user names will be resolved. GetUserRecordP must not
            ' be reached for other report types.
            UserTable = oRptDBMgr.LoadTable(KW_DB_Mgr.KWDBType.Users, "", True)
        End If

        'load report detail info
        If rptPackPtr.CurrentReportType = ReportPackect.ReportType.LiveKeyInventory Then
            ' Only the inventory report can be sorted. It uses the non-status mode, which orders
            ' every record by box and slot.
            If rptPackPtr.LiveKeySortFlag Then
                C = SortSlot(iCol, False)
            Else ' not sort
                C = iCol
            End If
        Else
            C = iCol
        End If
        For L = 1 To C.Count
            iKeyID = CType(C(L).mKeyNo, Integer)
            MAKeyRcd = GetmeKeyNameStock(iKeyID)
            C(L).mKeyName = MAKeyRcd.mKeyName
            C(L).mStockNo = MAKeyRcd.mKeyName2
            If rptPackPtr.CurrentReportType = ReportPackect.ReportType.LiveKeyInUse Then
                If C(L).mUserID_1 <> 4092 Then
                    UserID = CType(C(L).mUserID_1, Integer)
                    UserRcd = GetUserRecordP(UserID)
                    sTempUser = GetFormattedName(UserRcd.mUserFName, UserRcd.mUserLName)
                    C(L).mUserName1 = sTempUser
                End If
                If C(L).mUserID_2 <> 4092 Then
                    UserID = CType(C(L).mUserID_2, Integer)
                    UserRcd = GetUserRecordP(UserID)
                    sTempUser = GetFormattedName(UserRcd.mUserFName, UserRcd.mUserLName)
                    C(L).mUserName2 = sTempUser
                End If
                If C(L).mUserID_3 <> 4092 Then
                    UserID = CType(C(L).mUserID_3, Integer)
                    UserRcd = GetUserRecordP(UserID)
                    sTempUser = GetFormattedName(UserRcd.mUserFName, UserRcd.mUserLName)
                    C(L).mUserName3 = sTempUser
                End If
            End If
            ' Records map one-to-one to indices 0 to Count − 1, leaving the extra last element of
            ' the array at its default.
            LiveKeyDetailPack(L - 1) = C(L)
        Next
        UserTable = Nothing : KeyTable = Nothing

        'load a pointer to report detail to package 
        rptPackPtr.RptDetailPack = LiveKeyDetailPack
        rptPackPtr.RecordCount = C.Count

    End Sub

    ''' <summary>
    ''' Orders records by box, then slot, through a grid indexed by (box − 1, slot). Each cell holds
    ''' the record's 1-based collection index, and zero marks an empty cell. Boxes 1–21 and slots
    ''' 0–2000 fit. Values outside that range make the array access throw. If two records share a
    ''' box and slot, the later one overwrites the earlier and only it is returned.
    ''' </summary>
    Private Function SortSlot(ByVal iCol As Collection, ByVal StatusFlag As Boolean) As Collection
        Dim Slot(20, 2000) As Long
        Dim i As Long
        Dim j As Integer
        Dim BoxNo, SlotNo As Integer

        Dim jCol As Collection = New Collection
        If StatusFlag Then
            For i = 1 To iCol.Count
                If iCol(i).mAlarmRecordFlag = False And iCol(i).mSlotNo > 0 Then
                    BoxNo = iCol(i).mBoxNo - 1
                    SlotNo = iCol(i).mSlotNo
                    ' Example: the record at index 3 with box 2, slot 5 is stored as Slot(1, 5) =
                    ' 3.
                    Slot(BoxNo, SlotNo) = i
                End If
            Next
        Else
            For i = 1 To iCol.Count
                BoxNo = iCol(i).mBoxNo - 1
                SlotNo = iCol(i).mSlotNo
                Slot(BoxNo, SlotNo) = i
            Next
        End If
        ' Reading rows 0–20 and then columns 1–2000 yields box-major, slot-ascending order.
        For i = 0 To 20
            For j = 1 To 2000
                If Slot(i, j) <> 0 Then jCol.Add(iCol(Slot(i, j)))
            Next
        Next
        ' In status mode, slotted keys are followed by keys with slot 0 and then every alarm
        ' record, each group keeping its input order.
        If StatusFlag Then
            For i = 1 To iCol.Count
                If iCol(i).mAlarmRecordFlag = False And iCol(i).mSlotNo = 0 Then
                    jCol.Add(iCol(i))
                End If
            Next
            For i = 1 To iCol.Count
                If iCol(i).mAlarmRecordFlag Then
                    jCol.Add(iCol(i))
                End If
            Next
        End If

        Return jCol
    End Function

    ''' <summary>
    ''' Counts each rise of the box number above the highest seen so far, ignoring box 0 or less. On
    ''' box-sorted input this equals the number of distinct boxes. For example, boxes 1, 1, 2, 3, 2
    ''' give 3.
    ''' </summary>
    Private Function GetBoxNumbers(ByVal iCol As Collection) As Integer
        Dim i As Long = 0
        Dim CurrBox As Integer = 0
        Dim iBoxNo As Integer = 0

        For i = 1 To iCol.Count
            If CurrBox < iCol(i).mBoxNo And iCol(i).mBoxNo > 0 Then
                iBoxNo += 1
                CurrBox = iCol(i).mBoxNo
            End If
        Next
        Return iBoxNo
    End Function

    ''' <summary>
    ''' Finds the first UserTable row whose column 0 equals the ID, using late-bound equality. If
    ''' none matches, the record keeps the requested ID with empty first and last names, so callers
    ''' always get a record.
    ''' </summary>
    Private Function GetUserRecordP(ByVal iID As Object) As DB_User_Record
        Dim ptr As Integer = -1
        Dim UTptr As Integer = 0
        Dim Urow As DataRow
        Dim Usertblptr As DataTable
        With UserTable
            For Each Urow In .Rows
                If Urow(0) = iID Then
                    ptr = UTptr
                    Exit For
                End If
                UTptr += 1
            Next
            Usertblptr = UserTable
        End With
        If ptr = -1 Then
            GetUserRecordP = New DB_User_Record
            GetUserRecordP.mUserID = CInt(iID)
            GetUserRecordP.mUserFName = ""
            GetUserRecordP.mUserLName = ""
        Else
            Dim nRow As DataRow = Usertblptr.Rows(ptr)
            GetUserRecordP = New DB_User_Record
            GetUserRecordP.mUserID = CInt(nRow("UserID"))
            ' Names are read by column name here and passed through mTrim before use.
            GetUserRecordP.mUserFName = mTrim(CStr(nRow("UserFName")))
            GetUserRecordP.mUserLName = mTrim(CStr(nRow("UserLName")))
        End If
        Usertblptr = Nothing
    End Function

    ''' <summary>
    ''' Finds the first KeyTable row whose column 0 equals the key ID. It returns column 1 as the
    ''' key name and column 16 as the second name, which the callers store as the stock number. If
    ''' no row matches, both names are empty.
    ''' </summary>
    Private Function GetmeKeyNameStock(ByVal iKeyid As Integer) As DB_Key_Record
        Dim ptr As Integer = -1
        Dim Nptr As Integer = 0
        Dim nRow As DataRow
        Dim Keytblptr As DataTable
        With KeyTable
            For Each nRow In .Rows
                If nRow(0) = iKeyid Then
                    ptr = Nptr
                    Exit For
                End If
                Nptr += 1
            Next
            Keytblptr = KeyTable
        End With
        If ptr = -1 Then
            GetmeKeyNameStock = New DB_Key_Record
            GetmeKeyNameStock.mKeyName = ""
            GetmeKeyNameStock.mKeyName2 = ""
        Else
            Dim nRow2 As DataRow = Keytblptr.Rows(ptr)
            GetmeKeyNameStock = New DB_Key_Record
            GetmeKeyNameStock.mKeyName = mTrim(CStr(nRow2(1)))
            GetmeKeyNameStock.mKeyName2 = mTrim(CStr(nRow2(16)))
        End If
        Keytblptr = Nothing
    End Function

    ''' <summary>
    ''' Looks up the first row of GroupTable whose column 0 equals the group number and returns
    ''' column 1 trimmed, or an empty string when absent. It relies on GroupTable being loaded by
    ''' the caller.
    ''' </summary>
    Private Function GetmeGroupName(ByVal iGrpNo As Integer) As String
        Dim ptr As Integer = -1
        Dim Nptr As Integer = 0
        Dim nRow As DataRow
        Dim GroupTableptr As DataTable
        With GroupTable
            For Each nRow In .Rows
                If nRow(0) = iGrpNo Then
                    ptr = Nptr
                    Exit For
                End If
                Nptr += 1
            Next
            GroupTableptr = GroupTable
        End With
        If ptr = -1 Then
            GetmeGroupName = ""
        Else
            Dim nRow2 As DataRow = GroupTableptr.Rows(ptr)
            GetmeGroupName = mTrim(CStr(nRow2(1)))
        End If
        GroupTableptr = Nothing
    End Function

End Class
