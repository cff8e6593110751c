#Region " Comments "

' ******************************************************************************************
' Module:  frmReportMain      (frmReportMain.vb)
'
' Description : 
'       This module is to display REPORT data
' *******************************************************************************************

#End Region

#Region " Imports "

Imports System.Data.OleDb
Imports adodb

#End Region

Partial Public Class frmReportMain
    Inherits System.Windows.Forms.Form

#Region " Local constants and variables  "

    'Report Form
    'DB manager
    'temp array on package minus detail

#End Region

#Region " Notes table "

    '**************************************************************************************
    'Procedure:    LoadNoteKeysDetail()
    '
    'Description:  Get the KEY information that have had the Notes
    '**************************************************************************************
    Private Sub LoadNoteKeysDetail()

        Dim sSQLStr As String       'SQL base string
        Dim sKeyStr As String       'SQL key string
        Dim sDateTimeStr As String       'SQL DATETIME string       
        Dim LoadFlag As Boolean

        Dim nTemp As Integer

        'firstly sort all transaction according to key

        Dim Keys() As rptNotesPackect

        Dim TransDetail As Collection
        Dim iGroupCount As Integer
        Dim iDetailCount As Integer
        Dim iUbound As Integer

        Dim DR As DataRow

        Dim PrevKey As Integer

        'get Transaction data
        LoadFlag = False

        sKeyStr = BuildTransKeySQL()

        'Builds the FROM Transactions and date time portion of the SQL.  
        If SQLServerFlag Then
            sDateTimeStr = BuildSQLTranDateTimeSQL()
        Else
            sDateTimeStr = BuildTranDateTimeSQL()
        End If

        sSQLStr = "SELECT Transactions.KeyNo, Transactions.KeyName, Transactions.KeyName2, "
        sSQLStr = sSQLStr & "Transactions.EventCode, Transactions.BoxNo, "
        sSQLStr = sSQLStr & "Transactions.TrDate, Transactions.InvalidTimeFlag, Transactions.TrTime, "
        sSQLStr = sSQLStr & "Transactions.User1ID, Transactions.User1FN, Transactions.User1LN, "
        sSQLStr = sSQLStr & "Transactions.User2ID, Transactions.User2FN, Transactions.User2LN, "
        sSQLStr = sSQLStr & "Transactions.User3ID, Transactions.User3FN, Transactions.User3LN, "
        sSQLStr = sSQLStr & "Transactions.Note1, Transactions.Note2, Transactions.WorkOrderNum,  Transactions.Comment "
        sSQLStr = sSQLStr & "FROM Transactions " & sDateTimeStr & sKeyStr
        ' Every clause after the date/time text starts with AND, so that text must already open
        ' the WHERE clause.
        sSQLStr = sSQLStr & " AND Transactions.NoteEnabled<>0 ORDER BY KeyNo, KWTransactionNo "

        'Get the transaction data, filter out the records we don't need
        Dim dt As DataTable = oRptDBMgr.GetReportData(sSQLStr)
        iUbound = dt.Rows.Count
        PrevKey = -1
        iGroupCount = -1
        iDetailCount = -1

        If iUbound > 0 Then
            ' This gives iUbound + 1 slots, one per row plus one spare. For example, 5 rows give
            ' Keys(0 To 5). There can never be more groups than rows, so iGroupCount cannot pass
            ' the bound. Slots after the last group stay Nothing.
            ReDim Keys(iUbound)

            For Each DR In dt.Rows
                'allow user to cancel the load
                frmRptScreen.CmdCancel.InitializeLifetimeService()
                ' This lets the viewer handle the Cancel click between rows. Without it,
                ' CancelFlag could not change until the whole load had finished.
                Application.DoEvents()
                If frmRptScreen.CancelFlag Then
                    Exit For
                End If
                ' Each row is checked again against the chosen range, using the date from TrDate
                ' and only the time of day from TrTime. Formatting TrTime as long time and parsing
                ' it back drops its date part. A row that fails never starts or joins a group.
                If GetValidDTFlag(CDate(DR(5)), CDate(FormatDateTime(DR(7), DateFormat.LongTime))) Then

                    If getValidNoteFlag(DR(3)) Then

                        ' Grouping only works because the query orders by KeyNo. Rows of one key
                        ' arrive together, so a change of KeyNo always means a new key. Without
                        ' that order, a key would split into several groups.
                        If PrevKey <> DR(0) Then

                            'new key
                            iGroupCount = iGroupCount + 1
                            'new obj per key
                            Keys(iGroupCount) = New rptNotesPackect()
                            'add key info
                            Keys(iGroupCount).KeyNo = CType(DR(0), Integer)
                            Keys(iGroupCount).KeyName = mTrim(DR(1))
                            Keys(iGroupCount).StockNo = mTrim(DR(2))

                            'new detail array
                            PrevKey = DR(0)

                            TransDetail = New Collection
                            'reset detail cnt
                            iDetailCount = 0

                        End If

                        'Trans detail object
                        Dim TransDetailPackect As New rptTransDetailPackect()
                        iDetailCount = iDetailCount + 1

                        ' The DR indexes follow the SELECT column order above. Reordering that
                        ' list shifts every field below.
                        TransDetailPackect.TrKeyNo = CType(DR(0), Integer)
                        TransDetailPackect.TrKeyName = mTrim(DR(1)) & ""
                        TransDetailPackect.TrStockNo = mTrim(DR(2)) & ""
                        TransDetailPackect.EventCode = DR(3)
                        TransDetailPackect.TrBox = CType(DR(4), Integer)
                        TransDetailPackect.TrDate = DR(5)
                        TransDetailPackect.TrValidTime = DR(6)
                        TransDetailPackect.TrTime = DR(7)

                        TransDetailPackect.User1ID = CType(DR(8), Integer)
                        TransDetailPackect.User1FName = mTrim(DR(9)) & ""
                        TransDetailPackect.User1LName = mTrim(DR(10)) & ""
                        TransDetailPackect.User2ID = CType(DR(11), Integer)
                        TransDetailPackect.User2FName = mTrim(DR(12)) & ""
                        TransDetailPackect.User2LName = mTrim(DR(13)) & ""
                        TransDetailPackect.User3ID = CType(DR(14), Integer)
                        TransDetailPackect.User3FName = mTrim(DR(15)) & ""
                        TransDetailPackect.User3LName = mTrim(DR(16)) & ""

                        TransDetailPackect.Note = mTrim(DR(17)) 'k, note1 is the note
                        ' The Note2 column is stored as SecondaryUser.
                        TransDetailPackect.SecondaryUser = mTrim(DR(18)) & ""
                        TransDetailPackect.WorkOrder = mTrim(DR(19)) & ""
                        TransDetailPackect.Comment = mTrim(DR(20)) & ""

                        ' The item key is the detail counter as text ("1", "2", ...). The counter
                        ' is reset to 0 for each new key, so keys stay unique inside one group's
                        ' collection. A repeated key would make Add throw.
                        TransDetail.Add(TransDetailPackect, CType(iDetailCount, String))

                        ' The group holds this same collection object, so assigning it again on
                        ' every row just keeps the link. Rows added later are still seen through
                        ' the group.
                        Keys(iGroupCount).NoteDetails = TransDetail


                    End If
                End If

            Next


            ' This also runs after a cancel, so a stopped load still stores the groups built so
            ' far. iGroupCount is the last index used, so 3 keys give index 2 and a count of 3. If
            ' every row is skipped, the count is 0.
            rptPackPtr.RecordCount = iGroupCount + 1
            rptPackPtr.RptDetailPack = Keys
        End If

    End Sub

    ''' <summary>
    ''' Runs one query per selected user. Each user with at least one kept row gets one packet
    ''' holding that user's rows in transaction order.
    ''' </summary>
    Private Sub LoadNoteUsersDetail()

        Dim sDateTimeStr As String
        Dim sSQLStr As String
        Dim oDR As DataRow
        Dim bLoadFlag As Boolean
        Dim sUserStr As String
        Dim sNoteStr As String
        Dim lRecordCount As Integer
        Dim lUserCount As Integer
        Dim lDetailCount As Integer
        Dim lCount As Integer
        Dim lIdx As Integer
        Dim lCurUser As Integer
        Dim sUStr As String
        Dim rptDPack() As rptNotesPackect
        Dim rptUserPack As rptTransDetailPackect
        Dim rptDetail As Collection


        'Builds the FROM Transactions and date time portion of the SQL.  
        If SQLServerFlag Then
            sDateTimeStr = BuildSQLTranDateTimeSQL()
        Else
            sDateTimeStr = BuildTranDateTimeSQL()
        End If

        sNoteStr = " AND (Transactions.NoteEnabled <>0) "

        'If the selection for the USER(s) to report on was not set. This is
        'the "Select All" case. 
        If rptPackPtr.RParaUsers(0) = vbNullString Then
            bLoadFlag = GetAllTransUsers(sDateTimeStr, sNoteStr)
        Else
            bLoadFlag = True
        End If

        If Not bLoadFlag Then
            'No Data found for selection criteria.
            rptPackPtr.RecordCount = 0
            rptPackPtr.RptDetailPack = Nothing
        Else
            lCount = 0
            lUserCount = GetUserCount()
            ' There is one slot per counted user plus a spare. lRecordCount moves on only for
            ' users who have kept rows, so the filled slots are always packed from index 0.
            ReDim rptDPack(lUserCount)
            lRecordCount = 0

            'Parses the selected USER(S) to report on into single User SQL Related to the 
            'KEYS within Transactions table. 
            For lIdx = 0 To UBound(rptPackPtr.RParaUsers)

                'allow user to cancel the load          
                frmRptScreen.CmdCancel.InitializeLifetimeService()
                Application.DoEvents()
                If frmRptScreen.CancelFlag Then
                    Exit For
                End If

                'Final entry in the selection array will always be blank. 
                If rptPackPtr.RParaUsers(lIdx) = vbNullString Then
                    Exit For
                End If

                'Capture User Number parsed from User array into the Report Selection array. 
                lCurUser = CInt(rptPackPtr.RParaUsers(lIdx))

                sUStr = BuildAuditUserSQL(lCurUser)

                'Builds the SELECT Transaction Fields then the FROM Transaction, DateTime 
                'stamp, Transactions.NoteEnabled test, along with the Current User portions 
                'of the SELELCT Statement. 
                sSQLStr = "SELECT Transactions.TrDate, Transactions.InvalidTimeFlag, Transactions.TrTime, "
                sSQLStr = sSQLStr & "Transactions.EventCode, Transactions.BoxNo, "
                sSQLStr = sSQLStr & "Transactions.KeyNo, Transactions.KeyName, Transactions.KeyName2, "
                sSQLStr = sSQLStr & "Transactions.User1ID, "
                sSQLStr = sSQLStr & "Transactions.User1FN, Transactions.User1LN, Transactions.User2ID, "
                sSQLStr = sSQLStr & "Transactions.User2FN, Transactions.User2LN, Transactions.User3ID, "
                sSQLStr = sSQLStr & "Transactions.User3FN, Transactions.User3LN, "
                sSQLStr = sSQLStr & "Transactions.Note1, Transactions.Note2, Transactions.WorkOrderNum, "
                sSQLStr = sSQLStr & "Transactions.Comment "
                sSQLStr = sSQLStr & "FROM Transactions " & sDateTimeStr & sNoteStr & sUStr
                'order the outcome by transaction sequence
                sSQLStr = sSQLStr & " ORDER BY Transactions.KWTransactionNo "

                Dim dtReportData As DataTable = oRptDBMgr.GetReportData(sSQLStr)
                If dtReportData.Rows.Count > 0 Then
                    rptDPack(lRecordCount) = New rptNotesPackect
                    rptDetail = New Collection
                    For Each oDR In dtReportData.Rows
                        'allow user to cancel the load          
                        frmRptScreen.CmdCancel.InitializeLifetimeService()
                        Application.DoEvents()
                        If frmRptScreen.CancelFlag Then
                            Exit For
                        End If

                        'Determines if the current record is within the user entered starting and ending 
                        'date/time range. 
                        If GetValidDTFlag(CDate(oDR(0)), CDate(FormatDateTime(oDR(2), DateFormat.LongTime))) Then
                            'Make sure the TransactionCode is among the necessary Note enabled TransactionCodes. 
                            If getValidNoteFlag(CInt(oDR(3))) Then
                                'THe Key Note stuff is ok, send User information to the Report Detail Package Object
                                rptDPack(lRecordCount).UserID = lCurUser
                                ' The name comes from whichever user column matches the current
                                ' user, checked in the order User1, User2, User3. If none of the
                                ' first two match, User3's name is used.
                                If oDR(8) = lCurUser Then
                                    sUserStr = GetFormattedName(oDR(9).ToString(), oDR(10).ToString())
                                    rptDPack(lRecordCount).UserName = sUserStr
                                ElseIf oDR(11) = lCurUser Then
                                    sUserStr = GetFormattedName(oDR(12).ToString(), oDR(13).ToString())
                                    rptDPack(lRecordCount).UserName = sUserStr
                                Else
                                    sUserStr = GetFormattedName(oDR(15).ToString(), oDR(16).ToString())
                                    rptDPack(lRecordCount).UserName = sUserStr
                                End If
                                'Populate the report selection array into tempPack, the temporary 
                                'work array. 
                                rptUserPack = New rptTransDetailPackect
                                rptUserPack.TrDate = CDate(oDR(0))
                                rptUserPack.TrValidTime = CBool(oDR(1))
                                rptUserPack.TrTime = CDate(oDR(2))
                                rptUserPack.EventCode = CStr(oDR(3))
                                rptUserPack.TrBox = CInt(oDR(4))
                                ' Only KeyNo is tested for DBNull, and a null key number becomes
                                ' 0. The other numeric columns are converted directly.
                                If IsDBNull(oDR(5)) Then
                                    rptUserPack.TrKeyNo = 0
                                Else
                                    rptUserPack.TrKeyNo = CInt(oDR(5))
                                End If

                                rptUserPack.TrKeyName = mTrim(CStr(oDR(6))) & ""
                                rptUserPack.TrStockNo = mTrim(CStr(oDR(7))) & ""
                                rptUserPack.User1ID = CInt(oDR(8))
                                rptUserPack.User1FName = mTrim(CStr(oDR(9)))
                                rptUserPack.User1LName = mTrim(CStr(oDR(10)))
                                rptUserPack.User2ID = CInt(oDR(11))
                                rptUserPack.User2FName = mTrim(CStr(oDR(12))) & ""
                                rptUserPack.User2LName = mTrim(CStr(oDR(13))) & ""
                                rptUserPack.User3ID = CInt(oDR(14))
                                rptUserPack.User3FName = mTrim(CStr(oDR(15))) & ""
                                rptUserPack.User3LName = mTrim(CStr(oDR(16))) & ""

                                rptUserPack.Note = mTrim(CStr(oDR(17)))
                                rptUserPack.SecondaryUser = mTrim(CStr(oDR(18))) & ""
                                rptUserPack.WorkOrder = mTrim(CStr(oDR(19))) & ""
                                rptUserPack.Comment = mTrim(CStr(oDR(20))) & ""


                                'The temporary work array will be sent to one layer down in the 
                                'custom report array with the information converted to its own 
                                'Object model. 
                                rptDetail.Add(rptUserPack)
                            End If
                        End If
                    Next

                    ' If every row of this user failed the checks, the slot is cleared.
                    ' lRecordCount is not advanced, so the next user reuses the same slot.
                    If rptDetail.Count = 0 Then
                        rptDPack(lRecordCount) = Nothing
                    Else
                        rptDPack(lRecordCount).NoteDetails = rptDetail
                        lRecordCount = lRecordCount + 1
                        'increment the number of records until the loop is done
                        lCount = lCount + 1
                    End If
                End If

            Next
            rptPackPtr.RptDetailPack = rptDPack
            'assign the number of records to the report package object
            rptPackPtr.RecordCount = lCount

        End If 'End of checking to ensure Transaction Data

    End Sub

    ''' <summary>
    ''' Groups note-enabled transactions by the text of Note1. Each group holds its rows in
    ''' transaction order.
    ''' </summary>
    Private Sub LoadNoteNotesDetail()

        Dim sSQLStr As String       'SQL base string
        Dim sNoteStr As String      'SQL Note string
        Dim sSelStr As String       'SQL selection string
        Dim sDateTimeStr As String      'SQL DATETIME string

        'sort by Note1

        Dim sPrevNote As String
        Dim iCntGroup As Integer
        Dim iCntDetail As Integer
        Dim rptDPack() As rptNotesPackect
        Dim rptDetail As Collection
        Dim rptTransDetail As rptTransDetailPackect
        Dim DR As DataRow
        Dim iUbound As Integer

        'get Transaction data
        sNoteStr = " AND (Transactions.Note1<>'') "
        sSelStr = BuildTransNoteSQL()

        'Builds the FROM Transactions and date time portion of the SQL.  
        If SQLServerFlag Then
            sDateTimeStr = BuildSQLTranDateTimeSQL()
        Else
            sDateTimeStr = BuildTranDateTimeSQL()
        End If

        sSQLStr = "SELECT Transactions.Note1, Transactions.KeyNo, Transactions.KeyName, "
        sSQLStr = sSQLStr & "Transactions.KeyName2, Transactions.EventCode, Transactions.BoxNo, "
        sSQLStr = sSQLStr & "Transactions.TrDate, Transactions.InvalidTimeFlag, Transactions.TrTime, "
        sSQLStr = sSQLStr & "Transactions.User1ID, Transactions.User1FN, Transactions.User1LN, "
        sSQLStr = sSQLStr & "Transactions.User2ID, Transactions.User2FN, Transactions.User2LN, "
        sSQLStr = sSQLStr & "Transactions.User3ID, Transactions.User3FN, Transactions.User3LN, "
        sSQLStr = sSQLStr & " Transactions.WorkOrderNum,  Transactions.Comment, Transactions.Note2 "
        sSQLStr = sSQLStr & "FROM Transactions " & sDateTimeStr & sSelStr & sNoteStr
        ' Ordering by Note1 keeps equal notes together, and the grouping below depends on that. A
        ' note reappearing later would open a second group.
        sSQLStr = sSQLStr & " Order By Note1, KWTransactionNo"

        'get the transaction data
        Dim dt As DataTable = oRptDBMgr.GetReportData(sSQLStr)
        iUbound = dt.Rows.Count
        sPrevNote = ""
        iCntGroup = -1
        iCntDetail = -1
        If iUbound > 0 Then

            'setup the package
            ReDim rptDPack(iUbound)


            For Each DR In dt.Rows

                'allow user to cancel the load
                frmRptScreen.CmdCancel.InitializeLifetimeService()
                Application.DoEvents()
                If frmRptScreen.CancelFlag Then
                    Exit For
                End If
                If GetValidDTFlag(CDate(DR(6)), CDate(FormatDateTime(DR(8), DateFormat.LongTime))) Then
                    If getValidNoteFlag(DR(4)) Then

                        'check whether note is NEW
                        If sPrevNote <> DR(0) Then

                            iCntGroup = iCntGroup + 1
                            rptDPack(iCntGroup) = New rptNotesPackect()
                            'this is just a header of the NOTE, which is the group by
                            rptDPack(iCntGroup).Note = DR(0)
                            sPrevNote = DR(0)
                            rptDetail = New Collection
                            iCntDetail = 0

                        End If
                        rptTransDetail = New rptTransDetailPackect

                        iCntDetail = iCntDetail + 1

                        rptTransDetail.Note = DR(0)
                        rptTransDetail.TrKeyNo = DR(1)
                        rptTransDetail.TrKeyName = mTrim(DR(2)) & ""
                        rptTransDetail.TrStockNo = mTrim(DR(3)) & ""
                        rptTransDetail.EventCode = DR(4)
                        rptTransDetail.TrBox = DR(5)
                        rptTransDetail.TrDate = DR(6)
                        rptTransDetail.TrValidTime = DR(7)
                        rptTransDetail.TrTime = DR(8)

                        rptTransDetail.User1ID = CType(DR(9), Integer)
                        rptTransDetail.User1FName = mTrim(DR(10)) & ""
                        rptTransDetail.User1LName = mTrim(DR(11)) & ""
                        rptTransDetail.User2ID = CType(DR(12), Integer)
                        rptTransDetail.User2FName = mTrim(DR(13)) & ""
                        rptTransDetail.User2LName = mTrim(DR(14)) & ""
                        rptTransDetail.User3ID = CType(DR(15), Integer)
                        rptTransDetail.User3FName = mTrim(DR(16)) & ""
                        rptTransDetail.User3LName = mTrim(DR(17)) & ""

                        rptTransDetail.WorkOrder = mTrim(DR(18)) & ""
                        rptTransDetail.Comment = mTrim(DR(19)) & ""
                        ' The Note2 column is stored as SecondaryUser.
                        rptTransDetail.SecondaryUser = mTrim(DR(20))

                        rptDetail.Add(rptTransDetail, CType(iCntDetail, String))

                        rptDPack(iCntGroup).NoteDetails = rptDetail

                    Else
                        'note is not enabled, bump down the total record cnt
                        iUbound = iUbound - 1

                    End If
                Else
                    'not a good entry
                    iUbound = iUbound - 1

                End If

            Next

            rptPackPtr.RecordCount = iUbound
            rptPackPtr.RptDetailPack = rptDPack

        End If

    End Sub
#End Region

#Region " WorkOrder table "

    '**************************************************************************************
    'Procedure:    LoadNoteWorkOrdersDetail()
    '
    'Description:  Get the transactions that have Work Orders, grouped by Work Order
    '**************************************************************************************

    Private Sub LoadNoteWorkOrdersDetail()

        Dim sSQLStr As String       'SQL base string
        Dim sNoteStr As String      'SQL Note string
        Dim sSelStr As String       'SQL selection string
        Dim sDateTimeStr As String       'SQL DATETIME string

        'sort by WorkOrderNum

        Dim sPrevNote As String
        Dim iCntGroup As Integer
        Dim iCntDetail As Integer
        Dim rptDPack() As rptNotesPackect
        Dim rptDetail As Collection
        Dim rptTransDetail As rptTransDetailPackect
        Dim DR As DataRow
        Dim iUbound As Integer

        'get Transaction data
        sNoteStr = " AND (Transactions.WorkOrderNum<>'' AND Transactions.WorkOrderNum<>'0' ) "
        sSelStr = BuildTransWorkOrderSQL()

        'Builds the FROM Transactions and date time portion of the SQL.  
        If SQLServerFlag Then
            sDateTimeStr = BuildSQLTranDateTimeSQL()
        Else
            sDateTimeStr = BuildTranDateTimeSQL()
        End If

        sSQLStr = "SELECT Transactions.WorkOrderNum, Transactions.KeyNo, Transactions.KeyName, "
        sSQLStr = sSQLStr & "Transactions.KeyName2, Transactions.EventCode, Transactions.BoxNo, "
        sSQLStr = sSQLStr & "Transactions.TrDate, Transactions.InvalidTimeFlag, Transactions.TrTime, "
        sSQLStr = sSQLStr & "Transactions.User1ID, Transactions.User1FN, Transactions.User1LN, "
        sSQLStr = sSQLStr & "Transactions.User2ID, Transactions.User2FN, Transactions.User2LN, "
        sSQLStr = sSQLStr & "Transactions.User3ID, Transactions.User3FN, Transactions.User3LN, "
        sSQLStr = sSQLStr & " Transactions.Note1,  Transactions.Comment, Transactions.Note2 "
        sSQLStr = sSQLStr & "FROM Transactions " & sDateTimeStr & sSelStr & sNoteStr
        ' Ordering by WorkOrderNum keeps equal work orders together. A new group starts each time
        ' the value changes.
        sSQLStr = sSQLStr & " Order By WorkOrderNum, KWTransactionNo"

        'get the transaction data

        Dim dt As DataTable = oRptDBMgr.GetReportData(sSQLStr)
        iUbound = dt.Rows.Count
        sPrevNote = ""
        iCntGroup = -1
        iCntDetail = -1

        If iUbound > 0 Then

            'setup the package
            ReDim rptDPack(iUbound)


            For Each DR In dt.Rows

                'allow user to cancel the load
                frmRptScreen.CmdCancel.InitializeLifetimeService()
                Application.DoEvents()
                If frmRptScreen.CancelFlag Then
                    Exit For
                End If
                If GetValidDTFlag(CDate(DR(6)), CDate(FormatDateTime(DR(8), DateFormat.LongTime))) Then
                    If getValidNoteFlag(DR(4)) Then

                        'check whether work order is NEW
                        If sPrevNote <> DR(0) Then

                            iCntGroup = iCntGroup + 1
                            rptDPack(iCntGroup) = New rptNotesPackect()
                            'this is just a header of the WORK ORDER, which is the group by
                            rptDPack(iCntGroup).WorkOrder = mTrim(DR(0))
                            sPrevNote = DR(0)
                            rptDetail = New Collection
                            iCntDetail = 0

                        End If
                        rptTransDetail = New rptTransDetailPackect

                        iCntDetail = iCntDetail + 1

                        rptTransDetail.WorkOrder = mTrim(DR(0))
                        rptTransDetail.TrKeyNo = DR(1)
                        rptTransDetail.TrKeyName = mTrim(DR(2)) & ""
                        rptTransDetail.TrStockNo = mTrim(DR(3)) & ""
                        rptTransDetail.EventCode = DR(4)
                        rptTransDetail.TrBox = DR(5)
                        rptTransDetail.TrDate = DR(6)
                        rptTransDetail.TrValidTime = DR(7)
                        rptTransDetail.TrTime = DR(8)

                        rptTransDetail.User1ID = CType(DR(9), Integer)
                        rptTransDetail.User1FName = mTrim(DR(10)) & ""
                        rptTransDetail.User1LName = mTrim(DR(11)) & ""
                        rptTransDetail.User2ID = CType(DR(12), Integer)
                        rptTransDetail.User2FName = mTrim(DR(13)) & ""
                        rptTransDetail.User2LName = mTrim(DR(14)) & ""
                        rptTransDetail.User3ID = CType(DR(15), Integer)
                        rptTransDetail.User3FName = mTrim(DR(16)) & ""
                        rptTransDetail.User3LName = mTrim(DR(17)) & ""

                        rptTransDetail.Note = mTrim(DR(18)) & ""
                        rptTransDetail.Comment = mTrim(DR(19)) & ""
                        ' The Note2 column is stored as SecondaryUser.
                        rptTransDetail.SecondaryUser = mTrim(DR(20)) & ""

                        rptDetail.Add(rptTransDetail, CType(iCntDetail, String))

                        rptDPack(iCntGroup).NoteDetails = rptDetail

                    Else
                        'note is not enabled, bump down the total record cnt
                        iUbound = iUbound - 1

                    End If
                Else
                    'not a good entry
                    iUbound = iUbound - 1

                End If

            Next

            rptPackPtr.RecordCount = iUbound
            rptPackPtr.RptDetailPack = rptDPack

        End If

    End Sub


#End Region

End Class
