' Writes sync results from the device into the local database through OleDb data adapters, and
' reads and stores fingerprint templates through a Bio_DB_Mgr. The time zone, group and
' restriction handlers each load their whole table and insert or update one row per non-empty
' entry in the incoming array, matching on the first column. They then delete rows for the items
' in the delete collection and save everything with one adapter Update; the group and restriction
' handlers also rebuild their child list tables. The bio handler first removes matching template
' rows through PreProcessSync, then inserts the incoming templates. Every method catches
' exceptions and logs them under its own DBErr code instead of raising them.
Imports System.Data.OleDb

Partial Public Class KW_DB_Mgr

    ''' <summary>
    ''' Passed to initKWBio by each KW template method below; the KP path in GetUserKPBioTemplates
    ''' initialises without it.
    ''' </summary>
    Private Const PW As String = "<DB_PASSWORD>"

#Region "Process Main Sync Result"

#Region "Process Sync Result TZs"
    'iCol is deleted item
    Private Sub ProcessTZMainSyncResult(ByVal TPack As Object, ByVal iColDelete As Collection)
        Dim i, IRecNo, j, delid As Integer
        Dim TZRow As DataRow
        Dim TZP As DB_TZ_Record
        Try
            ' Without an open connection the whole sync is skipped silently, with nothing logged.
            If cnnOpen() = False Then Exit Sub

            Dim strSQL As String = "SELECT * FROM TimeZones"
            Dim dad As OleDbDataAdapter = New OleDbDataAdapter(strSQL, cnn)
            Dim ds As DataSet = New DataSet()
            dad.Fill(ds, "TZs")

            'Get Parameter
            Dim cmdBld As OleDbCommandBuilder = New OleDbCommandBuilder(dad)
            dad.InsertCommand = cmdBld.GetInsertCommand
            dad.UpdateCommand = cmdBld.GetUpdateCommand
            dad.DeleteCommand = cmdBld.GetDeleteCommand

            'Import TZ Data Process

            Dim xtable As DataTable = ds.Tables("TZs")

            'Add New Data
            For i = 0 To UBound(TPack)
                ' Each incoming time zone is an upsert. If a row's first column equals mTZ_No,
                ' that row is updated; otherwise a new row is added.
                If TPack(i) Is Nothing = False Then
                    TZP = TPack(i)
                    delid = TZP.mTZ_No
                    IRecNo = -1
                    j = 0
                    ' This is a linear scan. If duplicates existed, IRecNo would keep the last
                    ' matching index.
                    For Each objDR As DataRow In ds.Tables("TZs").Rows
                        If objDR.Item(0) = delid Then IRecNo = j
                        j = j + 1
                    Next

                    If IRecNo = -1 Then
                        TZRow = xtable.NewRow
                        xtable.Rows.Add(TZRow)
                    Else
                        TZRow = xtable.Rows(IRecNo)
                    End If
                    TZRow("TZNo") = TZP.mTZ_No
                    TZRow("TZName") = TZP.mTZName
                    TZRow("StartHr") = TZP.mStartHr
                    TZRow("EndHr") = TZP.mEndHr
                    TZRow("StartMin") = TZP.mStartMin
                    TZRow("EndMin") = TZP.mEndMin
                    TZRow("TypeTimeDuration") = TZP.mTypeTimeDuration
                    TZRow("TZCRC") = TZP.mCRC
                    TZRow("TZChkSum") = TZP.mChkSum
                    ' Rows written here carry FromSystem, so a later pass can tell them apart from
                    ' locally edited records.
                    TZRow("ModType") = DBModType.FromSystem 'After Processing this record should be flaged as from Sytem
                    ' PackTZDuarationMin is called before mTZDTotalMin is read, so Reserved2 gets
                    ' the value as it stands after that call.
                    TZP.PackTZDuarationMin()
                    TZRow("Reserved2") = TZP.mTZDTotalMin

                End If
            Next

            'Delete
            For i = 1 To iColDelete.Count
                ' DB_Index of the delete item is matched against the first column of the row, just
                ' as mTZ_No is in the upsert pass.
                delid = iColDelete.Item(i).DB_Index
                IRecNo = -1
                j = 0
                For Each objDR As DataRow In ds.Tables("TZs").Rows
                    ' Only Unchanged rows can match. A row that was added or modified by the
                    ' upsert pass in this same call is therefore never deleted here.
                    If objDR.RowState = DataRowState.Unchanged Then
                        If objDR.Item(0) = delid Then IRecNo = j
                    End If
                    j = j + 1
                Next
                If IRecNo > -1 Then
                    TZRow = xtable.Rows(IRecNo)
                    TZRow.Delete()
                End If
            Next

            'Update Method 1
            dad.Update(ds, "TZs")

            ' Nothing is written to the database until the adapter Update, so a failure before
            ' that point leaves the TimeZones table untouched.
            xtable = Nothing
        Catch ex As Exception
            ' The exception is logged and swallowed, and the caller gets no signal that the sync
            ' failed.
            oLogger.AddLogEntry("DBErr518: " & Err.Number & ">" & Err.Description)
        End Try
    End Sub
#End Region

#Region "Process Grp Main Sync Result"
    ''' <summary>
    ''' Works like the time zone handler but also rebuilds each group's rows in GroupKeyLists. Key
    ''' list changes go to the database per group, while Groups itself is saved only at the end.
    ''' </summary>
    Private Sub ProcessGrpMainSyncResult(ByVal GPack As Object, ByVal iColDelete As Collection)
        Dim i, j, IRecNo, delid, m As Integer
        Dim GDR As DataRow
        Dim sqlstr As String

        Dim GrpP As DB_Group_Record
        Try
            If cnnOpen() = False Then Exit Sub

            Dim strSQL As String = "SELECT * FROM Groups"
            Dim dad As OleDbDataAdapter = New OleDbDataAdapter(strSQL, cnn)
            Dim ds As DataSet = New DataSet()
            dad.Fill(ds, "Groups")

            'Get Parameter
            Dim cmdBld As OleDbCommandBuilder = New OleDbCommandBuilder(dad)
            dad.InsertCommand = cmdBld.GetInsertCommand
            dad.UpdateCommand = cmdBld.GetUpdateCommand
            dad.DeleteCommand = cmdBld.GetDeleteCommand

            'Add New Data
            Dim xtable As DataTable = ds.Tables("Groups")

            ' GPack must be an array of DB_Group_Record entries, where Nothing entries are
            ' skipped.
            For i = 0 To UBound(GPack)
                If GPack(i) Is Nothing = False Then
                    GrpP = GPack(i)
                    delid = GrpP.mGrpNo
                    IRecNo = -1
                    j = 0
                    For Each objDR As DataRow In ds.Tables("Groups").Rows
                        If objDR.Item(0) = delid Then IRecNo = j
                        j = j + 1
                    Next

                    ' This string is reused as the WHERE clause. For group 7 it becomes "GrpNo=7",
                    ' and below it becomes "SELECT * FROM GroupKeyLists Where GrpNo=7".
                    sqlstr = "GrpNo=" & delid

                    If IRecNo = -1 Then
                        GDR = xtable.NewRow
                        xtable.Rows.Add(GDR)
                    Else
                        ' For an existing group, its key list rows are deleted before the
                        ' GroupKeyLists query runs. The fill below then sees an empty list, and
                        ' all keys are inserted fresh.
                        GDR = xtable.Rows(IRecNo)
                        'First Delete All Key in the Group
                        DeleteTableData(KWDBType.GrpKeyLists, sqlstr)
                    End If
                    GDR("GrpNo") = GrpP.mGrpNo
                    GDR("GrpName") = GrpP.mGrpName
                    GDR("GrpCRC") = GrpP.mCRC
                    GDR("GrpChkSum") = GrpP.mChkSum
                    GDR("ModType") = DBModType.FromSystem 'After Processing this record should be flaged as from Sytem
                    GDR("Reserved2") = GrpP.mGrpRelType

                    ' A separate adapter is used per group. Only an insert command is built,
                    ' because this table is only ever added to here.
                    Dim KDAD As OleDbDataAdapter
                    sqlstr = "SELECT * FROM GroupKeyLists Where " & sqlstr
                    KDAD = New OleDbDataAdapter(sqlstr, cnn)
                    Dim KDS As DataSet = New DataSet()
                    KDAD.Fill(KDS, "GrpKeyLists")
                    'Get KeyControl Parameter
                    Dim KcmdBld As OleDbCommandBuilder = New OleDbCommandBuilder(KDAD)
                    KDAD.InsertCommand = KcmdBld.GetInsertCommand
                    Dim ilxtable As DataTable = KDS.Tables("GrpKeyLists")

                    'Insert all keys for the Grp
                    For j = 0 To UBound(GrpP.mGrpKeyList)
                        ' Zero entries are skipped, but the position still counts from the array
                        ' index. For example, {5, 0, 9} becomes KeyNo 5 at position 1 and KeyNo 9
                        ' at position 3.
                        If GrpP.mGrpKeyList(j) > 0 Then
                            GDR = ilxtable.NewRow
                            ilxtable.Rows.Add(GDR)
                            GDR("GrpNo") = GrpP.mGrpNo
                            GDR("KeyNo") = GrpP.mGrpKeyList(j)
                            ' GrpKeyPosition is one-based, while RestPosition in the restriction
                            ' handler is zero-based.
                            GDR("GrpKeyPosition") = j + 1
                            GDR("ModType") = DBModType.FromSystem
                        End If
                    Next
                    ilxtable = Nothing

                    ' This writes the key list immediately, before Groups is saved. An exception
                    ' later in the method leaves these rows in place while the pending Groups
                    ' changes are lost.
                    KDAD.Update(KDS, "GrpKeyLists")

                End If
            Next

            'Delete
            For j = 1 To iColDelete.Count
                ' Delete items are matched on DB_Index against the first column of Groups, and the
                ' group's key list rows are deleted along with the group.
                delid = iColDelete.Item(j).DB_Index
                IRecNo = -1
                m = 0
                For Each objDR As DataRow In ds.Tables("Groups").Rows
                    ' As in the time zone handler, rows added or changed earlier in this call are
                    ' excluded from deletion.
                    If objDR.RowState = DataRowState.Unchanged Then
                        If objDR.Item(0) = delid Then IRecNo = m
                    End If
                    m = m + 1
                Next

                If IRecNo > -1 Then
                    GDR = xtable.Rows(IRecNo)
                    GDR.Delete()
                    ' DeleteTableData runs at once, while the Groups row deletion waits for the
                    ' Update below.
                    sqlstr = "GrpNo=" & delid
                    DeleteTableData(KWDBType.GrpKeyLists, sqlstr)
                End If
            Next

            dad.Update(ds, "Groups")

            xtable = Nothing
        Catch ex As Exception
            ' The exception is logged and swallowed, so key list writes already made stay in the
            ' database.
            oLogger.AddLogEntry("DBErr519: " & Err.Number & ">" & Err.Description)
        End Try
    End Sub
#End Region

#Region "Process Rest Main Sync Result"
    ''' <summary>
    ''' Same pattern as the group handler, keyed on mUserID. Each user's row in RestNodes is paired
    ''' with its rows in Restrictions, which are linked by RestUID.
    ''' </summary>
    Private Sub ProcessRestMainSyncResult(ByVal RPack As Object, ByVal iColDelete As Collection)
        Dim i, p, q, IRecNo, delid As Integer
        Dim RDR As DataRow
        Dim NDR As DataRow
        Dim sqlstr As String

        Dim Rest_record As DB_RestNode_Record
        Try
            If cnnOpen() = False Then Exit Sub

            Dim strSQL As String = "SELECT * FROM RestNodes"
            Dim dad As OleDbDataAdapter = New OleDbDataAdapter(strSQL, cnn)
            Dim ds As DataSet = New DataSet()
            dad.Fill(ds, "Rests")

            'Get Parameter
            Dim cmdBld As OleDbCommandBuilder = New OleDbCommandBuilder(dad)
            dad.InsertCommand = cmdBld.GetInsertCommand
            dad.UpdateCommand = cmdBld.GetUpdateCommand
            dad.DeleteCommand = cmdBld.GetDeleteCommand

            'Add Update Data
            Dim xtable As DataTable = ds.Tables("Rests")
            For i = 0 To UBound(RPack)
                If RPack(i) Is Nothing = False Then
                    Rest_record = RPack(i)
                    delid = Rest_record.mUserID
                    IRecNo = -1
                    p = 0
                    For Each objDR As DataRow In ds.Tables("Rests").Rows
                        If objDR.Item(0) = delid Then IRecNo = p
                        p = p + 1
                    Next

                    ' For user 12 the clause is "RestUID=12". It is used first for the delete and
                    ' then as the WHERE clause of the Restrictions query.
                    sqlstr = "RestUID=" & delid

                    If IRecNo = -1 Then
                        RDR = xtable.NewRow
                        xtable.Rows.Add(RDR)
                    Else
                        ' An existing user's restrictions are deleted before the Restrictions
                        ' query runs, so the list is rebuilt from the incoming record only.
                        RDR = xtable.Rows(IRecNo)
                        'First Delete All Rest List in the UID
                        DeleteTableData(KWDBType.Restrictions, sqlstr)
                    End If

                    RDR("UID") = Rest_record.mUserID
                    RDR("RestCRC") = Rest_record.mCRC
                    RDR("RestchkSum") = Rest_record.mChkSum
                    RDR("ModType") = DBModType.FromSystem 'After Processing this record should be flaged as from Sytem

                    Dim KDAD As OleDbDataAdapter
                    sqlstr = "SELECT * FROM Restrictions Where " & sqlstr
                    KDAD = New OleDbDataAdapter(sqlstr, cnn)
                    Dim KDS As DataSet = New DataSet()
                    KDAD.Fill(KDS, "RestsLists")
                    'Get KeyControl Parameter
                    Dim KcmdBld As OleDbCommandBuilder = New OleDbCommandBuilder(KDAD)
                    KDAD.InsertCommand = KcmdBld.GetInsertCommand
                    Dim ilxtable As DataTable = KDS.Tables("RestsLists")

                    'Insert all keys for the Rest
                    For q = 0 To UBound(Rest_record.mRest_List) - 1
                        ' A zero group number ends the list. Setting q to the upper bound makes
                        ' Next step past the loop limit. For example, with UBound 4 the loop
                        ' covers indexes 0 to 3; if index 2 is zero, only indexes 0 and 1 are
                        ' written.
                        If Rest_record.mRest_List(q).mKey_Grp_No = 0 Then
                            q = UBound(Rest_record.mRest_List)
                        Else
                            NDR = ilxtable.NewRow
                            ilxtable.Rows.Add(NDR)
                            NDR("KeyGrpNo") = Rest_record.mRest_List(q).mKey_Grp_No
                            NDR("RestUID") = delid
                            NDR("b1") = Rest_record.mRest_List(q).mb1
                            NDR("b2") = Rest_record.mRest_List(q).mb2
                            NDR("KeyFlag") = Rest_record.mRest_List(q).mKeyFlag
                            NDR("EnabledFlag") = Rest_record.mRest_List(q).mEnabledFlag
                            NDR("TZNo") = Rest_record.mRest_List(q).mTZ
                            NDR("DOW") = Rest_record.mRest_List(q).mDOW
                            ' RestPosition stores the zero-based array index.
                            NDR("RestPosition") = q
                            NDR("ModType") = DBModType.FromSystem
                        End If
                    Next
                    ilxtable = Nothing

                    ' Restrictions are written per user, before RestNodes is saved at the end.
                    KDAD.Update(KDS, "RestsLists")
                End If
            Next

            'Delete
            For p = 1 To iColDelete.Count
                ' Delete items are matched on DB_Index against the first column of RestNodes, and
                ' that user's rows in Restrictions are also deleted.
                delid = iColDelete.Item(p).DB_Index
                IRecNo = -1
                q = 0
                For Each objDR As DataRow In ds.Tables("Rests").Rows
                    ' Only rows still Unchanged can match, so users upserted earlier in this call
                    ' are not deleted.
                    If objDR.RowState = DataRowState.Unchanged Then
                        If objDR.Item(0) = delid Then IRecNo = q
                    End If
                    q = q + 1
                Next
                If IRecNo > -1 Then
                    RDR = xtable.Rows(IRecNo)
                    RDR.Delete()
                    sqlstr = "RestUID=" & delid
                    DeleteTableData(KWDBType.Restrictions, sqlstr)
                End If
            Next

            dad.Update(ds, "Rests")

            xtable = Nothing
        Catch ex As Exception
            ' The exception is logged and swallowed, so restriction rows already written remain.
            oLogger.AddLogEntry("DBErr520: " & Err.Number & ">" & Err.Description)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Templates are never updated in place. Matching rows are deleted first, and every incoming
    ''' template is then inserted as a new row.
    ''' </summary>
    Public Sub ProcessBioMainSyncResult(ByVal BPack As Object, ByVal iColDelete As Collection)

        Dim BRow As DataRow
        Dim BTuser As CFP_Template

        Dim j, i, delid, IRecNo As Integer

        Try
            ' PreProcessSync must run before the fill. That way the deleted rows are gone from the
            ' DataSet, and the inserts below do not duplicate UID and BioIndex pairs that are
            ' already stored.
            If cnnOpen() = False Then Exit Sub
            'process delete's first
            'Delete
            PreProcessSync(BPack, iColDelete)

            Dim strSQL As String = "SELECT * FROM UserBios"
            Dim dad As OleDbDataAdapter = New OleDbDataAdapter(strSQL, cnn)
            Dim ds As DataSet = New DataSet()
            dad.Fill(ds, "BioUsers")

            'User Data process
            Dim xtable As DataTable

            Dim cmdBld As OleDbCommandBuilder = New OleDbCommandBuilder(dad)
            ' Only an insert command is needed, because deletions were already done with direct
            ' SQL.
            dad.InsertCommand = cmdBld.GetInsertCommand

            xtable = ds.Tables("BioUsers")

            'Add New Data
            For i = 0 To UBound(BPack)
                If BPack(i) Is Nothing = False Then
                    BTuser = BPack(i)
                    ' No lookup is done here. Each non-empty entry in BPack becomes a new row.
                    BRow = xtable.NewRow
                    xtable.Rows.Add(BRow)
                    BRow("UID") = BTuser.mUID
                    BRow("BioIndex") = BTuser.mTemplateIndexID
                    BRow("BioTemplate") = BTuser.mUserFPTemplate
                    BRow("KWSN") = BTuser.mKWSN
                    BRow("ModType") = DBModType.FromSystem 'After Processing this record should be flaged as from Sytem
                End If
            Next

            dad.Update(ds, "BioUsers")

            xtable = Nothing

        Catch ex As Exception
            oLogger.AddLogEntry("DBErr521: " & Err.Number & ">" & Err.Description)
        End Try
    End Sub
#End Region

#Region "Process Pre Sync Result"
    ''' <summary>
    ''' Runs DELETE statements directly through ActionExcute, keyed on UID plus BioIndex. iCol items
    ''' and iPack entries must expose mUID and mTemplateIndexID.
    ''' </summary>
    Private Sub PreProcessSync(ByVal iPack As Object, ByVal iCol As Collection)
        'All process should be call from the Sync so we do not need to check if the password is verified.
        Dim i As Integer
        Dim kp As CFP_Template
        Dim uid As Long
        Dim sqlstr As String
        Dim BioID As Integer
        Try
            'Delete
            For i = 1 To iCol.Count
                uid = iCol.Item(i).mUID
                BioID = iCol.Item(i).mTemplateIndexID
                ' For UID 12 and BioIndex 3 this builds "DELETE FROM UserBios WHERE UID=12 AND
                ' BioIndex=3".
                sqlstr = "DELETE FROM UserBios WHERE " & _
                "UID=" & uid & " AND BioIndex=" & BioID
                ActionExcute(sqlstr)
            Next

            ' When ExitRecord returns False for BioKWUsers, deletes for incoming templates are
            ' skipped. The caller still inserts them afterwards.
            If ExitRecord(KWDBType.BioKWUsers, 0) = False Then Exit Sub

            'All Enrollment record with update to assure the data would be update
            'Deleted Those record first
            For i = 0 To UBound(iPack)
                ' Each incoming template has its existing row removed, so the insert in
                ' ProcessBioMainSyncResult acts as a replace.
                If iPack(i) Is Nothing = False Then
                    kp = iPack(i)
                    uid = kp.mUID
                    BioID = kp.mTemplateIndexID
                    sqlstr = "DELETE FROM UserBios WHERE " & _
                    "UID=" & uid & " AND BioIndex=" & BioID
                    ActionExcute(sqlstr)
                End If
            Next
        Catch ex As Exception
            oLogger.AddLogEntry("DBErr522: " & Err.Number & ">" & Err.Description)
        End Try
    End Sub

#End Region

#Region "Bio Finger Print Collection"
    ''' <summary>
    ''' Each template method sets the shared BioDB field to a new Bio_DB_Mgr, initialises it with
    ''' DBPath, DBName and PW, makes one call and clears the field. If an exception occurs, BioDB is
    ''' left set.
    ''' </summary>
    Public Function GetUserBioTemplate(ByVal UID As Integer, ByVal itype As KWDBType) As Object
        Try
            BioDB = New Bio_DB_Mgr()
            BioDB.initKWBio(DBPath, DBName, PW)
            ' If an exception is caught, the function falls through and returns Nothing.
            Dim oTemplate As Object = BioDB.GetUserBioTmplate(UID, itype, False)
            BioDB = Nothing
            Return oTemplate
        Catch ex As Exception
            oLogger.AddLogEntry("DBErr601: " & Err.Number & ">" & Err.Description)
        End Try
    End Function

    Public Sub StoreUserBioTemplate(ByVal UID As Integer, ByVal iTmplate As Object, ByVal iEnrollmentFlag As Boolean)
        Try
            BioDB = New Bio_DB_Mgr()
            BioDB.initKWBio(DBPath, DBName, PW)
            BioDB.StoreBioTmplate(UID, iTmplate, iEnrollmentFlag)
            BioDB = Nothing
        Catch ex As Exception
            oLogger.AddLogEntry("DBErr602: " & Err.Number & ">" & Err.Description)
        End Try
    End Sub

    Public Sub StoreUserBioTemplateMOD(ByVal UID As Integer, ByVal iTmplate As Object, ByVal iEnrollmentFlag As Boolean)
        Try
            BioDB = New Bio_DB_Mgr()
            BioDB.initKWBio(DBPath, DBName, PW)
            ' Unlike StoreUserBioTemplate, the enrollment flag is not passed on here.
            BioDB.StoreBioTmplateMOD(UID, iTmplate)
            BioDB = Nothing
        Catch ex As Exception
            oLogger.AddLogEntry("DBErr603: " & Err.Number & ">" & Err.Description)
        End Try
    End Sub

    Public Sub StoreUser(ByVal oUserP As DB_User_Record, ByVal SingleRecord As Boolean, ByVal iEnrollmentFlag As Boolean)
        Try
            BioDB = New Bio_DB_Mgr()
            BioDB.initKWBio(DBPath, DBName, PW)
            ' SingleRecord is not used. The record is always stored through StoreMultiUser.
            BioDB.StoreMultiUser(oUserP, iEnrollmentFlag)
            BioDB = Nothing
        Catch ex As Exception
            oLogger.AddLogEntry("DBErr604: " & Err.Number & ">" & Err.Description)
        End Try
    End Sub

    Public Sub DeleteUserBioTemplate(ByVal UID As Integer, ByVal itype As KWDBType)
        Try
            BioDB = New Bio_DB_Mgr()
            BioDB.initKWBio(DBPath, DBName, PW)
            BioDB.DeleteTmplate(UID, itype)
            BioDB = Nothing
        Catch ex As Exception
            oLogger.AddLogEntry("DBErr605: " & Err.Number & ">" & Err.Description)
        End Try
    End Sub

    Public Function GetUserKWBioTemplates(ByVal iType As KWDBType) As Collection
        Try
            BioDB = New Bio_DB_Mgr()
            BioDB.initKWBio(DBPath, DBName, PW)
            Dim BioColl As Collection = BioDB.GetUserALLBioTmplateCollection(iType)
            BioDB = Nothing
            Return BioColl
        Catch ex As Exception
            oLogger.AddLogEntry("DBErr606: " & Err.Number & ">" & Err.Description)
        End Try
    End Function

    ''' <summary>
    ''' Returns Nothing if an exception is caught, as do the other collection getters.
    ''' </summary>
    Public Function GetUserKWBioTemplatesResetBioMOD() As Collection
        Try
            BioDB = New Bio_DB_Mgr()
            BioDB.initKWBio(DBPath, DBName, PW)
            Dim BioColl As Collection = BioDB.GetUserALLBioTmplateCollectionReset()
            BioDB = Nothing
            Return BioColl
        Catch ex As Exception
            oLogger.AddLogEntry("DBErr607: " & Err.Number & ">" & Err.Description)
        End Try
    End Function

    Public Function GetUserKPBioTemplates(ByVal iType As KWDBType) As Collection
        Try
            BioDB = New Bio_DB_Mgr()
            ' This uses the KP initialisation, which takes only the path and name.
            BioDB.initKPBio(DBPath, DBName)
            Dim BioColl As Collection = BioDB.GetKPUserALLBioTmplateCollection(iType)
            BioDB = Nothing
            Return BioColl
        Catch ex As Exception
            oLogger.AddLogEntry("DBErr608: " & Err.Number & ">" & Err.Description)
        End Try
    End Function
#End Region

End Class
