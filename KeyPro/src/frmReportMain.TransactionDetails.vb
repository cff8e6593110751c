' Loads transaction rows for the detail reports into the shared report packet rptPackPtr, in three
' shapes: one record per transaction, per-user groups of transactions, and per-key groups of key
' out and in events. Each loader joins WHERE fragments from the Build* helpers onto a fixed SELECT
' on Transactions and fetches a DataTable through oRptDBMgr.GetReportData. It then filters rows
' again in code with GetValidDTFlag and copies columns by position into packet objects. Results go
' to rptPackPtr.RptDetailPack and rptPackPtr.RecordCount for the caller to read. Every loop except
' the one in LoadSQLTransTransDetail pumps DoEvents and stops early on frmRptScreen.CancelFlag,
' keeping whatever was built so far.
#Region " Imports "

Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.DateAndTime
Imports Microsoft.VisualBasic.ControlChars
Imports System.Math
Imports System
Imports System.Data
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.Security.Cryptography

#End Region

Partial Public Class frmReportMain
    Inherits System.Windows.Forms.Form

#Region " Report Fields "

    Dim d As Integer

#End Region

#Region " Shared Form Methods and Functions "

    ''' <summary>
    ''' Builds one rptTransDetailPackect per transaction row that passes the in-code date/time
    ''' check. The array is sized to the full row count but only its first i slots are filled, so
    ''' RecordCount is what tells the consumer how many are valid. For example, with 10 rows of
    ''' which 3 fail GetValidDTFlag, the array has 10 slots, slots 0 to 6 are filled and RecordCount
    ''' is 7. With no rows, RptDetailPack is left untouched and RecordCount becomes 0.
    ''' </summary>
    Private Sub LoadTransTransDetail(ByVal AlarmFlag As Boolean)
        Dim sSQl As String, srTmp As String
        Dim iCount As Integer, i As Integer
        Dim SQLTranDetailObj As DataTable
        Dim SQLTranJetDetailObj As DataRow
        Dim rptDetailPackPtr() As rptTransDetailPackect

        i = 0

        ' SQLServerFlag chooses which helper builds the date/time WHERE fragment for the current
        ' backend.
        If SQLServerFlag Then
            sSQl = BuildSQLTranDateTimeSQL()
        Else
            sSQl = BuildTranDateTimeSQL()
        End If

        ' The date fragment and the event fragment are joined with no separator, so the two
        ' builders' outputs must fit together as one clause.
        srTmp = BuildTransEventSQL(AlarmFlag)

        ' Columns are read back by ordinal (0 = TrDate through 21 = KeyName2), so this column
        ' order must stay in step with the indexes used below. Ordering by KWTransactionNo keeps
        ' the report in transaction-number order.
        sSQl = "SELECT Transactions.TrDate, Transactions.InvalidTimeFlag, Transactions.TrTime, " & _
            "Transactions.EventCode, Transactions.BoxNo, Transactions.Location, " & _
            "Transactions.KeyNo, Transactions.KeyName, Transactions.User1ID, " & _
            "Transactions.User1FN, Transactions.User1LN, Transactions.User2ID, " & _
            "Transactions.User2FN, Transactions.User2LN, Transactions.User3ID, " & _
            "Transactions.User3FN, Transactions.User3LN, Transactions.EffectedUserID, " & _
            "Transactions.TZNo, Transactions.GrpNo, Transactions.AlarmNo, Transactions.KeyName2 " & _
            " FROM Transactions " & sSQl & srTmp & " ORDER BY Transactions.KWTransactionNo"

        SQLTranDetailObj = oRptDBMgr.GetReportData(sSQl)

        iCount = SQLTranDetailObj.Rows.Count

        If iCount > 0 Then

            ReDim rptDetailPackPtr(iCount - 1)
            For Each SQLTranJetDetailObj In SQLTranDetailObj.Rows

                frmRptScreen.CmdCancel.InitializeLifetimeService()
                ' DoEvents lets the report screen handle a Cancel click while this loop runs on
                ' the UI thread. CancelFlag is checked right after, and rows already copied are
                ' kept.
                System.Windows.Forms.Application.DoEvents()

                If frmRptScreen.CancelFlag Then
                    Exit For
                End If

                ' FormatDateTime to LongTime and back through CDate keeps only the time of day of
                ' TrTime, so GetValidDTFlag gets the date and time as separate values.
                If GetValidDTFlag(CDate(SQLTranJetDetailObj(0)), CDate(FormatDateTime(CDate(SQLTranJetDetailObj(2)), DateFormat.LongTime))) Then

                    rptDetailPackPtr(i) = New rptTransDetailPackect

                    rptDetailPackPtr(i).TrDate = CDate(SQLTranJetDetailObj(0))
                    rptDetailPackPtr(i).TrValidTime = CBool(SQLTranJetDetailObj(1))

                    rptDetailPackPtr(i).TrTime = CDate(SQLTranJetDetailObj(2))
                    rptDetailPackPtr(i).EventCode = CStr(SQLTranJetDetailObj(3))
                    ' Only BoxNo and KeyNo are null-checked (mapped to 0); a null in any other
                    ' cast column makes CInt, CStr or CBool throw.
                    If IsDBNull(SQLTranJetDetailObj(4)) Then
                        rptDetailPackPtr(i).TrBox = 0
                    Else
                        rptDetailPackPtr(i).TrBox = CInt(SQLTranJetDetailObj(4))
                    End If

                    rptDetailPackPtr(i).TrSlot = CInt(SQLTranJetDetailObj(5))
                    If IsDBNull(SQLTranJetDetailObj(6)) Then
                        rptDetailPackPtr(i).TrKeyNo = 0
                    Else
                        rptDetailPackPtr(i).TrKeyNo = CInt(SQLTranJetDetailObj(6))
                    End If

                    rptDetailPackPtr(i).TrKeyName = mTrim(CStr(SQLTranJetDetailObj(7))) & ""
                    rptDetailPackPtr(i).User1ID = CInt(SQLTranJetDetailObj(8))
                    rptDetailPackPtr(i).User1FName = mTrim(CStr(SQLTranJetDetailObj(9)))
                    rptDetailPackPtr(i).User1LName = mTrim(CStr(SQLTranJetDetailObj(10)))

                    rptDetailPackPtr(i).User2ID = CInt(SQLTranJetDetailObj(11))
                    rptDetailPackPtr(i).User2FName = mTrim(CStr(SQLTranJetDetailObj(12))) & ""

                    rptDetailPackPtr(i).User2LName = mTrim(CStr(SQLTranJetDetailObj(13))) & ""

                    rptDetailPackPtr(i).User3ID = CInt(SQLTranJetDetailObj(14))
                    rptDetailPackPtr(i).User3FName = mTrim(CStr(SQLTranJetDetailObj(15))) & ""

                    rptDetailPackPtr(i).User3LName = mTrim(CStr(SQLTranJetDetailObj(16))) & ""
                    ' TrAdditionID takes the last positive value among EffectedUserID, TZNo and
                    ' GrpNo, so GrpNo wins over TZNo, which wins over EffectedUserID. For example,
                    ' EffectedUserID 12, TZNo 3 and GrpNo 0 give 3. EffectedUserID counts only
                    ' when EventCode is not 1. Because And does not short-circuit, CDbl(EventCode)
                    ' is evaluated for every row and throws on a non-numeric code. If none of the
                    ' three is positive, the field keeps its default.
                    If CBool(SQLTranJetDetailObj(17) > 0) And CBool(CDbl(rptDetailPackPtr(i).EventCode) <> 1) Then    ' EffectedUserID
                        rptDetailPackPtr(i).TrAdditionID = CInt(SQLTranJetDetailObj(17))
                    End If
                    If SQLTranJetDetailObj(18) > 0 Then        'TZ No
                        rptDetailPackPtr(i).TrAdditionID = CInt(SQLTranJetDetailObj(18))
                    End If
                    If SQLTranJetDetailObj(19) > 0 Then        'Grp No
                        rptDetailPackPtr(i).TrAdditionID = CInt(SQLTranJetDetailObj(19))
                    End If
                    If SQLTranJetDetailObj(20) > 0 Then        'Alarm No
                        rptDetailPackPtr(i).TrAlarmID = CInt(SQLTranJetDetailObj(20))
                    End If

                    rptDetailPackPtr(i).TrStockNo = mTrim(CStr(SQLTranJetDetailObj(21)))

                    ' i is both the count of accepted rows and the next free slot in the array.
                    i = i + 1

                End If
            Next
            ' Assigned after the loop even when it ended through Cancel, so a partial list is
            ' reported with a matching RecordCount.
            rptPackPtr.RptDetailPack = rptDetailPackPtr

        End If
        rptPackPtr.RecordCount = i

    End Sub

    ''' <summary>
    ''' Same row mapping and result rules as LoadTransTransDetail, except that it always uses the
    ''' SQL Server date fragment. Its loop has no DoEvents or cancel check, so it always processes
    ''' every row.
    ''' </summary>
    Private Sub LoadSQLTransTransDetail(ByVal AlarmFlag As Boolean)
        Dim sSQl As String, srTmp As String
        Dim iCount As Integer, i As Integer
        Dim SQLTranDetailObj As DataTable
        Dim SQLTranJetDetailObj As DataRow
        Dim rptDetailPackPtr() As rptTransDetailPackect

        i = 0

        sSQl = BuildSQLTranDateTimeSQL()

        srTmp = BuildTransEventSQL(AlarmFlag)

        sSQl = "SELECT Transactions.TrDate, Transactions.InvalidTimeFlag, Transactions.TrTime, " & _
            "Transactions.EventCode, Transactions.BoxNo, Transactions.Location, " & _
            "Transactions.KeyNo, Transactions.KeyName, Transactions.User1ID, " & _
            "Transactions.User1FN, Transactions.User1LN, Transactions.User2ID, " & _
            "Transactions.User2FN, Transactions.User2LN, Transactions.User3ID, " & _
            "Transactions.User3FN, Transactions.User3LN, Transactions.EffectedUserID, " & _
            "Transactions.TZNo, Transactions.GrpNo, Transactions.AlarmNo, Transactions.KeyName2 " & _
            " FROM Transactions " & sSQl & srTmp & " ORDER BY Transactions.KWTransactionNo"

        SQLTranDetailObj = oRptDBMgr.GetReportData(sSQl)

        iCount = SQLTranDetailObj.Rows.Count

        If iCount > 0 Then

            ReDim rptDetailPackPtr(iCount - 1)
            For Each SQLTranJetDetailObj In SQLTranDetailObj.Rows

                If GetValidDTFlag(CDate(SQLTranJetDetailObj(0)), CDate(FormatDateTime(CDate(SQLTranJetDetailObj(2)), DateFormat.LongTime))) Then

                    rptDetailPackPtr(i) = New rptTransDetailPackect

                    rptDetailPackPtr(i).TrDate = CDate(SQLTranJetDetailObj(0))
                    rptDetailPackPtr(i).TrValidTime = CBool(SQLTranJetDetailObj(1))
                    rptDetailPackPtr(i).TrTime = CDate(SQLTranJetDetailObj(2))
                    rptDetailPackPtr(i).EventCode = CStr(SQLTranJetDetailObj(3))
                    If IsDBNull(SQLTranJetDetailObj(4)) Then
                        rptDetailPackPtr(i).TrBox = 0
                    Else
                        rptDetailPackPtr(i).TrBox = CInt(SQLTranJetDetailObj(4))
                    End If

                    rptDetailPackPtr(i).TrSlot = CInt(SQLTranJetDetailObj(5))
                    If IsDBNull(SQLTranJetDetailObj(6)) Then
                        rptDetailPackPtr(i).TrKeyNo = 0
                    Else
                        rptDetailPackPtr(i).TrKeyNo = CInt(SQLTranJetDetailObj(6))
                    End If

                    rptDetailPackPtr(i).TrKeyName = mTrim(CStr(SQLTranJetDetailObj(7))) & ""
                    rptDetailPackPtr(i).User1ID = CInt(SQLTranJetDetailObj(8))
                    rptDetailPackPtr(i).User1FName = mTrim(CStr(SQLTranJetDetailObj(9)))
                    rptDetailPackPtr(i).User1LName = mTrim(CStr(SQLTranJetDetailObj(10)))

                    rptDetailPackPtr(i).User2ID = CInt(SQLTranJetDetailObj(11))
                    rptDetailPackPtr(i).User2FName = mTrim(CStr(SQLTranJetDetailObj(12))) & ""

                    rptDetailPackPtr(i).User2LName = mTrim(CStr(SQLTranJetDetailObj(13))) & ""

                    rptDetailPackPtr(i).User3ID = CInt(SQLTranJetDetailObj(14))
                    rptDetailPackPtr(i).User3FName = mTrim(CStr(SQLTranJetDetailObj(15))) & ""

                    rptDetailPackPtr(i).User3LName = mTrim(CStr(SQLTranJetDetailObj(16))) & ""
                    If CBool(SQLTranJetDetailObj(17) > 0) And CBool(CDbl(rptDetailPackPtr(i).EventCode) <> 1) Then
                        rptDetailPackPtr(i).TrAdditionID = CInt(SQLTranJetDetailObj(17))
                    End If
                    If SQLTranJetDetailObj(18) > 0 Then        'TZ No
                        rptDetailPackPtr(i).TrAdditionID = CInt(SQLTranJetDetailObj(18))
                    End If
                    If SQLTranJetDetailObj(19) > 0 Then        'Grp No
                        rptDetailPackPtr(i).TrAdditionID = CInt(SQLTranJetDetailObj(19))
                    End If
                    If SQLTranJetDetailObj(20) > 0 Then        'Alarm No
                        rptDetailPackPtr(i).TrAlarmID = CInt(SQLTranJetDetailObj(20))
                    End If

                    rptDetailPackPtr(i).TrStockNo = mTrim(CStr(SQLTranJetDetailObj(21)))

                    i = i + 1

                End If
            Next
            rptPackPtr.RptDetailPack = rptDetailPackPtr

        End If
        rptPackPtr.RecordCount = i

    End Sub

    ''' <summary>
    ''' Builds one rptTransUserPackect per audited user, taken from rptPackPtr.RParaUsers. Each
    ''' packet holds a header from LoadHeaderUserInfo plus a Collection of that user's transaction
    ''' records. Users whose rows are all filtered out take no slot. RecordCount is the number of
    ''' user groups, not the number of transactions.
    ''' </summary>
    Private Sub LoadTransUsersDetail()
        Dim sSQl As String, srTmp As String, sDateSQL As String
        Dim i As Integer, j As Integer
        Dim TransUsercol As Collection
        Dim SQLTranDetailObj As DataTable
        Dim SQLTranJetDetailObj As DataRow
        Dim rptUserDetailPackPtr() As rptTransUserPackect
        Dim sUserSQL As String
        Dim iAuditUserCnt As Integer
        Dim iTmp As Integer
        Dim TmpObj As rptTransDetailPackect
        Dim iEvent As Integer = 0
        Dim FilterUserCntFlag As Boolean
        Dim bAddFlag As Boolean

        If SQLServerFlag Then
            sDateSQL = BuildSQLTranDateTimeSQL()
        Else
            sDateSQL = BuildTranDateTimeSQL()
        End If

        srTmp = BuildTransEventSQL(False)

        ' With no user list, GetAllTransUsers is asked with the same date and event fragments
        ' whether anything matches. A False return means no data, and the packet is cleared below.
        If rptPackPtr.RParaUsers(0) = vbNullString Then
            FilterUserCntFlag = GetAllTransUsers(sDateSQL, srTmp)
        Else
            FilterUserCntFlag = True
        End If

        If FilterUserCntFlag = False Then ' means no data found!
            rptPackPtr.RecordCount = 0
            rptPackPtr.RptDetailPack = Nothing
            Exit Sub
        End If

        iTmp = 0

        ' ReDim n creates n + 1 slots, so the array has one more slot than GetUserCount returns.
        ' After this line iAuditUserCnt is reused as the current user ID.
        iAuditUserCnt = GetUserCount()
        ReDim rptUserDetailPackPtr(iAuditUserCnt)
        For i = 0 To UBound(rptPackPtr.RParaUsers)

            frmRptScreen.CmdCancel.InitializeLifetimeService()
            System.Windows.Forms.Application.DoEvents()

            If frmRptScreen.CancelFlag Then
                Exit For
            End If

            ' The user list ends at its first empty entry; later entries are never read.
            If rptPackPtr.RParaUsers(i) = vbNullString Then
                Exit For
            End If

            ' RParaUsers entries are compared with vbNullString above and implicitly converted to
            ' Integer here, so each entry must hold a numeric ID.
            iAuditUserCnt = rptPackPtr.RParaUsers(i)

            sUserSQL = BuildAuditUserSQL(iAuditUserCnt)

            sSQl = "SELECT Transactions.TrDate, Transactions.InvalidTimeFlag, Transactions.TrTime, " & _
                "Transactions.EventCode, Transactions.BoxNo, Transactions.Location, " & _
                "Transactions.KeyNo, Transactions.KeyName, Transactions.User1ID, " & _
                "Transactions.User1FN, Transactions.User1LN, Transactions.User2ID, " & _
                "Transactions.User2FN, Transactions.User2LN, Transactions.User3ID, " & _
                "Transactions.User3FN, Transactions.User3LN, Transactions.EffectedUserID, " & _
                "Transactions.TZNo, Transactions.GrpNo, Transactions.AlarmNo ,Transactions.KeyName2 " & _
                " FROM Transactions " & sDateSQL & srTmp & sUserSQL & _
                " ORDER BY Transactions.KWTransactionNo"

            SQLTranDetailObj = oRptDBMgr.GetReportData(sSQl)

            If SQLTranDetailObj.Rows.Count > 0 Then

                TransUsercol = New Collection

                rptUserDetailPackPtr(iTmp) = New rptTransUserPackect

                rptUserDetailPackPtr(iTmp) = LoadHeaderUserInfo(iAuditUserCnt)

                ' j counts this user's kept records and also supplies their Collection keys "0",
                ' "1" and so on, which are unique within one user.
                j = 0
                For Each SQLTranJetDetailObj In SQLTranDetailObj.Rows

                    frmRptScreen.CmdCancel.InitializeLifetimeService()
                    System.Windows.Forms.Application.DoEvents()

                    If frmRptScreen.CancelFlag Then
                        Exit For
                    End If

                    ' Despite its name, bAddFlag = True drops the row. A row is dropped when the
                    ' audited user is User3, the event is 152 to 156 and User2's first name is
                    ' blank. For example, with audited user 25, User3ID 25 and EventCode 154, the
                    ' row is skipped if User2FN is empty and kept if it is not.
                    bAddFlag = False
                    If SQLTranJetDetailObj(14) = iAuditUserCnt Then
                        iEvent = CInt(SQLTranJetDetailObj(3))
                        If iEvent = 156 Or iEvent = 152 Or iEvent = 154 Or iEvent = 155 Or iEvent = 153 Then
                            If mTrim(SQLTranJetDetailObj(12)) = "" Then  ' User 2 must be blank
                                bAddFlag = True
                            Else
                                bAddFlag = False
                            End If
                        End If
                    End If

                    ' Rows that are not dropped still go through the same time-of-day check and
                    ' column mapping as LoadTransTransDetail.
                    If Not bAddFlag Then
                        If GetValidDTFlag(CDate(SQLTranJetDetailObj(0)), CDate(FormatDateTime(CDate(SQLTranJetDetailObj(2)), DateFormat.LongTime))) Then
                            TmpObj = New rptTransDetailPackect

                            TmpObj.TrDate = CDate(SQLTranJetDetailObj(0))
                            TmpObj.TrValidTime = CBool(SQLTranJetDetailObj(1))
                            TmpObj.TrTime = CDate(SQLTranJetDetailObj(2))
                            TmpObj.EventCode = CStr(SQLTranJetDetailObj(3))
                            If IsDBNull(SQLTranJetDetailObj(4)) Then
                                TmpObj.TrBox = 0
                            Else
                                TmpObj.TrBox = CInt(SQLTranJetDetailObj(4))
                            End If

                            TmpObj.TrSlot = CInt(SQLTranJetDetailObj(5))
                            If IsDBNull(SQLTranJetDetailObj(6)) Then
                                TmpObj.TrKeyNo = 0
                            Else
                                TmpObj.TrKeyNo = CInt(SQLTranJetDetailObj(6))
                            End If

                            TmpObj.TrKeyName = mTrim(CStr(SQLTranJetDetailObj(7))) & ""
                            TmpObj.User1ID = CInt(SQLTranJetDetailObj(8))
                            TmpObj.User1FName = mTrim(CStr(SQLTranJetDetailObj(9)))
                            TmpObj.User1LName = mTrim(CStr(SQLTranJetDetailObj(10)))

                            TmpObj.User2ID = CInt(SQLTranJetDetailObj(11))
                            TmpObj.User2FName = mTrim(CStr(SQLTranJetDetailObj(12))) & ""

                            TmpObj.User2LName = mTrim(CStr(SQLTranJetDetailObj(13))) & ""

                            TmpObj.User3ID = CInt(SQLTranJetDetailObj(14))
                            TmpObj.User3FName = mTrim(CStr(SQLTranJetDetailObj(15))) & ""

                            TmpObj.User3LName = mTrim(CStr(SQLTranJetDetailObj(16))) & ""
                            If CBool(SQLTranJetDetailObj(17) > 0) And CBool(CDbl(TmpObj.EventCode) <> 1) Then
                                TmpObj.TrAdditionID = CInt(SQLTranJetDetailObj(17))
                            End If
                            If SQLTranJetDetailObj(18) > 0 Then        'TZ No
                                TmpObj.TrAdditionID = CInt(SQLTranJetDetailObj(18))
                            End If
                            If SQLTranJetDetailObj(19) > 0 Then        'Grp No
                                TmpObj.TrAdditionID = CInt(SQLTranJetDetailObj(19))
                            End If
                            If SQLTranJetDetailObj(20) > 0 Then        'Alarm No
                                TmpObj.TrAlarmID = CInt(SQLTranJetDetailObj(20))
                            End If
                            TmpObj.TrStockNo = mTrim(CStr(SQLTranJetDetailObj(21)))

                            TransUsercol.Add(TmpObj, CStr(j))

                            j = j + 1
                        End If
                    End If
                Next

                ' When every row was filtered out, the slot is reset to Nothing and iTmp does not
                ' advance, so the next user reuses the slot and filled slots stay contiguous from
                ' 0 to iTmp - 1.
                If j = 0 Then
                    rptUserDetailPackPtr(iTmp) = Nothing
                Else
                    rptUserDetailPackPtr(iTmp).TrUserDetail = TransUsercol
                    iTmp = iTmp + 1  'Because only 1 user info, j is zero if record hasn't detail
                End If
            End If
        Next
        ' The array is assigned even when iTmp is 0; consumers must rely on RecordCount rather
        ' than the array length.
        rptPackPtr.RptDetailPack = rptUserDetailPackPtr
        rptPackPtr.RecordCount = iTmp

    End Sub

    ''' <summary>
    ''' Groups key out and key in events by key number into rptTransKeyPackect entries, each with a
    ''' Collection of TrKeyDetail records. In inconsistent mode (iInconsistantFlag True), it uses
    ''' BuildTransInconKeyDateTimeSQL, applies no user filter and skips the in-code time check. It
    ''' also sets RecordCount to 0 even though the array is filled.
    ''' </summary>
    Private Sub LoadTransKeysDetail(ByVal iInconsistantFlag As Boolean)
        Dim sSQl As String, sDateSQL As String, sUserSQL As String, sKeySQL As String
        Dim iCount As Integer, i As Integer, j As Integer
        Dim TransKeycol As Collection
        Dim SQLTranDetailObj As DataTable
        Dim SQLTranJetDetailObj As DataRow
        Dim rptDetailPackPtr() As rptTransKeyPackect

        Dim iTmpKeyNo As Integer
        Dim bSearchFlag As Boolean = False ' No Search Flag
        Dim TmpObj As TrKeyDetail
        Dim iEvent As Integer
        Dim bValidTmeFlag As Boolean

        If Not iInconsistantFlag Then
            If SQLServerFlag Then
                sDateSQL = BuildSQLTranDateTimeSQL()
            Else
                sDateSQL = BuildTranDateTimeSQL()
            End If

            sUserSQL = BuildTransUserSQL()
        Else
            sDateSQL = BuildTransInconKeyDateTimeSQL()
            sUserSQL = ""
        End If
        sKeySQL = BuildTransKeySQL()

        ' This SELECT has its own column order (0 = KeyNo, 3 = EventCode, 4 = TrDate, 6 = TrTime),
        ' which the indexes in this method depend on.
        sSQl = "SELECT Transactions.KeyNo, Transactions.KeyName, Transactions.KeyName2, Transactions.EventCode, " & _
            "Transactions.TrDate, Transactions.InvalidTimeFlag, Transactions.TrTime, " & _
            "Transactions.User1ID, Transactions.User1FN, Transactions.User1LN, " & _
            "Transactions.User2ID, Transactions.User2FN, Transactions.User2LN, " & _
            "Transactions.User3ID, Transactions.User3FN, Transactions.User3LN " & _
            " FROM Transactions " & sDateSQL & sUserSQL & sKeySQL
        ' Appending " AND ..." requires the earlier fragments to have opened a WHERE clause.
        ' Sorting by KeyNo first keeps each key's rows together, which the key-change test below
        ' relies on.
        sSQl &= " AND Transactions.KeyNo>0 ORDER BY Transactions.KeyNo, Transactions.KWTransactionNo"

        SQLTranDetailObj = oRptDBMgr.GetReportData(sSQl)

        iCount = SQLTranDetailObj.Rows.Count

        ' The sentinels start the loop with no group: -1 can never equal a key number because the
        ' query keeps only KeyNo > 0, j = -1 means no slot is in use, and i numbers details within
        ' the current key.
        iTmpKeyNo = -1
        j = -1
        i = -1

        ' With no rows, neither RecordCount nor RptDetailPack is assigned, so both keep whatever
        ' values they had before.
        If iCount > 0 Then
            ReDim rptDetailPackPtr(0) ' only update array size when key changes!
            For Each SQLTranJetDetailObj In SQLTranDetailObj.Rows

                frmRptScreen.CmdCancel.InitializeLifetimeService()
                System.Windows.Forms.Application.DoEvents()

                If frmRptScreen.CancelFlag Then
                    Exit For
                End If

                ' Inconsistent mode accepts every row without calling GetValidDTFlag.
                If Not iInconsistantFlag Then
                    bValidTmeFlag = GetValidDTFlag(CDate(SQLTranJetDetailObj(4)), CDate(FormatDateTime(CDate(SQLTranJetDetailObj(6)), DateFormat.LongTime)))
                Else
                    bValidTmeFlag = True
                End If


                If bValidTmeFlag Then

                    If iTmpKeyNo <> SQLTranJetDetailObj(0) Then ' key changed

                        ' A new slot is opened only if the current group already has details;
                        ' otherwise the new key overwrites it. For example, if key 5 has no out or
                        ' in events and key 7 follows, j stays 0 and slot 0 becomes key 7.
                        If j < 0 Then
                            j = j + 1
                            ReDim Preserve rptDetailPackPtr(j)
                        Else
                            If Not rptDetailPackPtr(j).TrKeyDetails Is Nothing Then
                                j = j + 1
                                ReDim Preserve rptDetailPackPtr(j)
                            End If
                        End If
                        rptDetailPackPtr(j) = New rptTransKeyPackect
                        rptDetailPackPtr(j).TrKeyNo = CStr(SQLTranJetDetailObj(0))
                        rptDetailPackPtr(j).TrKeyName = mTrim(CStr(SQLTranJetDetailObj(1)))
                        rptDetailPackPtr(j).TrKeyStock = mTrim(CStr(SQLTranJetDetailObj(2)))
                        iTmpKeyNo = CInt(SQLTranJetDetailObj(0))

                        TransKeycol = New Collection
                        i = 0
                        bSearchFlag = False

                    End If

                    TmpObj = New TrKeyDetail
                    bSearchFlag = False
                    ' GetKeyOutEventFlag returning 0 marks a key-out record and 1 a key-in record.
                    ' Any other value leaves bSearchFlag False, so the row is not added to the
                    ' group.
                    iEvent = GetKeyOutEventFlag(CInt(SQLTranJetDetailObj(3)))
                    If iEvent = 0 Then
                        TmpObj.KeyOutFlag = True
                        bSearchFlag = True
                    End If

                    If iEvent = 1 Then
                        TmpObj.KeyOutFlag = False
                        bSearchFlag = True
                    End If

                    If bSearchFlag Then
                        ' i is incremented before Add, so detail keys start at "1" for each key.
                        i = i + 1
                        TmpObj.KeyDate = CDate(SQLTranJetDetailObj(4))
                        TmpObj.KeyValidTime = CBool(SQLTranJetDetailObj(5))
                        TmpObj.KeyTime = CDate(SQLTranJetDetailObj(6))
                        TmpObj.KeyUser1ID = CInt(SQLTranJetDetailObj(7))
                        TmpObj.KeyUser1FName = mTrim(CStr(SQLTranJetDetailObj(8)))
                        TmpObj.KeyUser1LName = mTrim(CStr(SQLTranJetDetailObj(9)))

                        TmpObj.KeyUser2ID = CInt(SQLTranJetDetailObj(10))
                        TmpObj.KeyUser2FName = mTrim(CStr(SQLTranJetDetailObj(11)))
                        TmpObj.KeyUser2LName = mTrim(CStr(SQLTranJetDetailObj(12)))

                        TmpObj.KeyUser3ID = CInt(SQLTranJetDetailObj(13))
                        TmpObj.KeyUser3FName = mTrim(CStr(SQLTranJetDetailObj(14)))
                        TmpObj.KeyUser3LName = mTrim(CStr(SQLTranJetDetailObj(15)))

                        TmpObj.KeyEvent = CInt(SQLTranJetDetailObj(3))
                        TransKeycol.Add(TmpObj, CStr(i))

                        ' Storing the Collection here, rather than when the group is created,
                        ' makes TrKeyDetails Nothing for a key with no out or in events. The
                        ' slot-reuse and trailing-trim tests depend on this.
                        rptDetailPackPtr(j).TrKeyDetails = TransKeycol
                    End If
                Else
                End If

            Next
            ' Drops a trailing key that collected no details, but the array keeps its length, so
            ' its last slot is Nothing. For example, with key 3 holding 2 events and key 8 holding
            ' none, j goes from 1 to 0 and RecordCount becomes 1 while the array still has 2
            ' slots.
            If j >= 0 AndAlso rptDetailPackPtr(j).TrKeyDetails Is Nothing Then
                rptDetailPackPtr(j) = Nothing
                j = j - 1
            End If
            If Not iInconsistantFlag Then
                rptPackPtr.RecordCount = j + 1
            Else
                rptPackPtr.RecordCount = 0
            End If
            rptPackPtr.RptDetailPack = rptDetailPackPtr
        End If
    End Sub
#End Region

End Class
