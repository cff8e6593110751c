Option Strict Off
Option Explicit On 

Imports ADODB

Partial Public Class KW_DB_Mgr




#Region " Sync New "

    ''' <summary>
    ''' Splits controller results by mKWSyncResultCode: 0 goes to processing, anything else is
    ''' treated as unchanged. Keys are never checked with DeletedRecordFlag, so colDelete stays
    ''' empty and every key with code 0 is handled as an upsert.
    ''' </summary>
    Private Sub SyncProcessKeys( _
    ByVal iColResult As Collection)

        ' For keys, we need to sort out Deletes from Adds/Updates.  We then need to process deletes inside a 
        ' transaction due to index issues, but don't need to for the Upserts.  We also don't need to upload Keys back
        ' to KW due to the KeyNo being unique and not mapable back...
        ' Iterate result set and process...


        Dim col As New Collection
        Dim colDelete As New Collection
        Dim colUnChanged As New Collection
        Dim j As Integer
        Dim iReturn As Boolean
        Dim iCount As Integer
        Dim oRecord As Object


        ' Any exception here is only logged. The mod-record cleanup below then does not run, so
        ' the pending entries remain for the next sync.
        Try

            ' Load Modification table...
            ModTable = LoadTable(KWDBType.Key_Mod, "", False)

            ' Iterate result set and sort
            For j = 1 To iColResult.Count
                If iColResult.Item(j).mKWSyncResultCode = 0 Then
                    ' insert in main collection
                    col.Add(iColResult.Item(j))
                Else

                    ' Ignore...
                    colUnChanged.Add(iColResult.Item(j))
                End If
            Next

            ' Now iterate again and process the main records
            Dim iIndex As Integer
            iCount = col.Count

            ' The array is sized by its upper bound. When iCount is 0 the bound is -1, giving an
            ' empty array with Length 0, not Nothing. When iCount is 3 the slots are 0 to 2.
            Dim uMainRecords(iCount - 1) As DB_Key_Record

            If iCount > 0 Then
                For j = 1 To iCount
                    iIndex = col.Item(j).DB_Index
                    ' load mod record...
                    oRecord = LoadModRecord(iIndex, KWDBType.Keys)
                    ' This is a late-bound assignment under Option Strict Off. If LoadModRecord
                    ' returns something not convertible to DB_Key_Record, this throws and the
                    ' Catch skips all the cleanup below.
                    uMainRecords(j - 1) = oRecord
                Next
            End If
            ' Skips the processing call only when both lists are empty. Or evaluates both sides,
            ' which does no harm here.
            If uMainRecords.Length > 0 Or colDelete.Count > 0 Then
                ProcessKeyMainSyncResult(uMainRecords, colDelete)
            End If

            Dim strCriteria As String

            ' Final Cleanup of modification records...
            For j = 1 To colUnChanged.Count
                ' DB_Index is concatenated into the criteria text, so index 12 gives " KeyNo=12".
                ' Unchanged keys also get the main record's mod flag cleared, while processed keys
                ' below only lose their mod entry.
                strCriteria = " KeyNo=" & colUnChanged.Item(j).DB_Index
                ' Delete main record mod flag if set...
                MarkMainAsUnChanged(KWDBType.Keys, strCriteria)
                ' Delete mod record
                DeleteTableData(KWDBType.Key_Mod, strCriteria)
            Next

            ' Runs only after ProcessKeyMainSyncResult has returned, so a key's mod entry is never
            ' removed before its record has been handled.
            For j = 1 To col.Count
                strCriteria = " KeyNo=" & col.Item(j).DB_Index
                ' Delete mod record
                DeleteTableData(KWDBType.Key_Mod, strCriteria)
            Next

        Catch ex As Exception
            ' Err is filled from the caught exception, so Number and Description describe ex. The
            ' code number identifies this method in the log.
            oLogger.AddLogEntry("DBErr57: " & Err.Number & ">" & Err.Description)
        End Try

    End Sub
    Private Sub SyncProcessTZs( _
    ByVal iColResult As Collection)

        ' For TZs, we need to sort out Deletes from Adds/Updates.  We then need to process deletes inside a 
        ' transaction due to index issues, but don't need to for the Upserts.  We also don't need to upload TZs back
        ' to KW due to the TZ1Start being unique and not mapable back...
        ' Iterate result set and process...


        Dim col As New Collection
        Dim colDelete As New Collection
        Dim colUnChanged As New Collection
        Dim j As Integer
        Dim iCount As Integer
        Dim oRecord As Object


        Try

            ' Load Modification table...
            ModTable = LoadTable(KWDBType.TZs_Mod, "", False)

            Dim iIndex As Integer

            ' Iterate result set and sort
            For j = 1 To iColResult.Count
                If iColResult.Item(j).mKWSyncResultCode = 0 Then
                    ' See if deleted and put into appro collection
                    iIndex = iColResult.Item(j).DB_Index

                    ' Relies on ModTable having just been loaded from TZs_Mod. A flag of 2 in the
                    ' matching row sends the result to the delete list.
                    If Me.DeletedRecordFlag(iIndex, KWDBType.TZs) Then
                        colDelete.Add(iColResult.Item(j))
                    Else
                        ' insert in main collection
                        col.Add(iColResult.Item(j))
                    End If
                Else
                    ' Ignore...
                    colUnChanged.Add(iColResult.Item(j))
                End If
            Next

            ' Now iterate again and process the main records
            iCount = col.Count

            ' Same empty-array rule as for keys. With no upserts the Length is 0, and the call
            ' below still runs when only deletes exist.
            Dim uMainRecords(iCount - 1) As DB_TZ_Record

            If iCount > 0 Then
                For j = 1 To iCount
                    iIndex = col.Item(j).DB_Index
                    ' load mod record...
                    oRecord = LoadModRecord(iIndex, KWDBType.TZs)
                    uMainRecords(j - 1) = oRecord
                Next
            End If

            If uMainRecords.Length > 0 Or colDelete.Count > 0 Then
                ProcessTZMainSyncResult(uMainRecords, colDelete)
            End If

            Dim strCriteria As String

            ' Final Cleanup of modification records...
            For j = 1 To colUnChanged.Count
                strCriteria = " TZNo=" & colUnChanged.Item(j).DB_Index
                ' Delete main record mod flag if set...
                MarkMainAsUnChanged(KWDBType.TZs, strCriteria)
                ' Delete mod record
                DeleteTableData(KWDBType.TZs_Mod, strCriteria)
            Next

            For j = 1 To col.Count
                strCriteria = " TZNo=" & col.Item(j).DB_Index
                ' Delete mod record
                DeleteTableData(KWDBType.TZs_Mod, strCriteria)
            Next

            ' Deleted TZs also lose their mod entry, but only once ProcessTZMainSyncResult has
            ' run.
            For j = 1 To colDelete.Count
                strCriteria = " TZNo=" & colDelete.Item(j).DB_Index
                ' Delete mod record
                DeleteTableData(KWDBType.TZs_Mod, strCriteria)
            Next

        Catch ex As Exception
            oLogger.AddLogEntry("DBErr58: " & Err.Number & ">" & Err.Description)
        End Try

    End Sub

    Private Sub SyncProcessGrps( _
    ByVal iColResult As Collection)

        ' For Grps, we need to sort out Deletes from Adds/Updates.  We then need to process deletes inside a 
        ' transaction due to index issues, but don't need to for the Upserts.  We also don't need to upload Grps back
        ' to KW due to the GrpNo being unique and not mapable back...
        ' Iterate result set and process...


        Dim col As New Collection
        Dim colDelete As New Collection
        Dim colUnChanged As New Collection
        Dim j As Integer
        Dim iCount As Integer
        Dim oRecord As Object


        Try

            ' Load Modification table...
            ModTable = LoadTable(KWDBType.Groups_Mod, "", False)

            Dim iIndex As Integer

            ' Iterate result set and sort
            For j = 1 To iColResult.Count
                If iColResult.Item(j).mKWSyncResultCode = 0 Then
                    ' See if deleted and put into appro collection
                    iIndex = iColResult.Item(j).DB_Index

                    If Me.DeletedRecordFlag(iIndex, KWDBType.Groups) Then
                        colDelete.Add(iColResult.Item(j))
                    Else
                        ' insert in main collection
                        col.Add(iColResult.Item(j))
                    End If
                Else

                    ' Ignore...
                    colUnChanged.Add(iColResult.Item(j))
                End If
            Next

            ' Now iterate again and process the main records
            iCount = col.Count

            Dim uMainRecords(iCount - 1) As DB_Group_Record

            If iCount > 0 Then
                For j = 1 To iCount
                    iIndex = col.Item(j).DB_Index
                    ' load mod record...
                    oRecord = LoadModRecord(iIndex, KWDBType.Groups)
                    uMainRecords(j - 1) = oRecord
                Next
            End If

            If uMainRecords.Length > 0 Or colDelete.Count > 0 Then
                ProcessGrpMainSyncResult(uMainRecords, colDelete)
            End If

            Dim strCriteria As String

            ' Final Cleanup of modification records...
            For j = 1 To colUnChanged.Count
                strCriteria = " GrpNo=" & colUnChanged.Item(j).DB_Index

                ' Delete main record mod flag if set...
                MarkMainAsUnChanged(KWDBType.Groups, strCriteria)
                ' Delete mod record
                DeleteTableData(KWDBType.Groups_Mod, strCriteria)
                ' Group key lists share the GrpNo key, so their pending entries are cleared
                ' together with the group's.
                DeleteTableData(KWDBType.GrpKeyLists_Mod, strCriteria)
            Next

            For j = 1 To col.Count
                strCriteria = " GrpNo=" & col.Item(j).DB_Index
                ' Delete mod record
                DeleteTableData(KWDBType.Groups_Mod, strCriteria)
                DeleteTableData(KWDBType.GrpKeyLists_Mod, strCriteria)
            Next

            For j = 1 To colDelete.Count
                strCriteria = " GrpNo=" & colDelete.Item(j).DB_Index
                ' Delete mod record
                DeleteTableData(KWDBType.Groups_Mod, strCriteria)
                DeleteTableData(KWDBType.GrpKeyLists_Mod, strCriteria)
            Next

        Catch ex As Exception
            oLogger.AddLogEntry("DBErr59: " & Err.Number & ">" & Err.Description)
        End Try

    End Sub
    Private Sub SyncProcessRests( _
    ByVal iColResult As Collection)

        ' For Restrictions, we need to sort out Deletes from Adds/Updates.  We then need to process deletes inside a 
        ' transaction due to index issues, but don't need to for the Upserts.  We also don't need to upload Restrictions back
        ' to KW due to the REstRecordType & REstUInstanceID being unique and not mapable back...
        ' Iterate result set and process...


        Dim col As New Collection
        Dim colDelete As New Collection
        Dim colUnChanged As New Collection
        Dim j As Integer
        Dim iCount As Integer
        Dim oRecord As Object


        Try

            ' Load Modification table...
            ModTable = LoadTable(KWDBType.RestNodes_Mod, "", False)

            Dim iIndex As Integer

            ' Iterate result set and sort
            For j = 1 To iColResult.Count
                If iColResult.Item(j).mKWSyncResultCode = 0 Then
                    ' See if deleted and put into appro collection
                    iIndex = iColResult.Item(j).DB_Index

                    If Me.DeletedRecordFlag(iIndex, KWDBType.RestNodes) Then
                        colDelete.Add(iColResult.Item(j))
                    Else
                        ' insert in main collection
                        col.Add(iColResult.Item(j))
                    End If
                Else

                    ' Ignore...
                    colUnChanged.Add(iColResult.Item(j))
                End If
            Next

            ' Now iterate again and process the main records
            iCount = col.Count

            Dim uMainRecords(iCount - 1) As DB_RestNode_Record

            If iCount > 0 Then
                For j = 1 To iCount
                    iIndex = col.Item(j).DB_Index
                    ' load mod record...
                    oRecord = LoadModRecord(iIndex, KWDBType.RestNodes)
                    uMainRecords(j - 1) = oRecord
                Next
            End If

            If uMainRecords.Length > 0 Or colDelete.Count > 0 Then
                ProcessRestMainSyncResult(uMainRecords, colDelete)
            End If

            Dim strCriteria As String

            ' Final Cleanup of modification records...
            For j = 1 To colUnChanged.Count
                ' Nodes
                strCriteria = " UID=" & colUnChanged.Item(j).DB_Index
                ' Only the node main record has its mod flag cleared. The restriction mod rows are
                ' matched by RestUID, using the same DB_Index value as the node UID.
                MarkMainAsUnChanged(KWDBType.RestNodes, strCriteria)
                DeleteTableData(KWDBType.RestNodes_Mod, strCriteria)
                ' Rests
                strCriteria = " RestUID=" & colUnChanged.Item(j).DB_Index
                DeleteTableData(KWDBType.Restrictions_Mod, strCriteria)
            Next

            For j = 1 To col.Count
                ' Nodes
                strCriteria = " UID=" & col.Item(j).DB_Index
                DeleteTableData(KWDBType.RestNodes_Mod, strCriteria)
                ' Rests
                strCriteria = " RestUID=" & col.Item(j).DB_Index
                DeleteTableData(KWDBType.Restrictions_Mod, strCriteria)
            Next

            For j = 1 To colDelete.Count
                ' Nodes
                strCriteria = " UID=" & colDelete.Item(j).DB_Index
                DeleteTableData(KWDBType.RestNodes_Mod, strCriteria)
                ' Rests
                strCriteria = " RestUID=" & colDelete.Item(j).DB_Index
                DeleteTableData(KWDBType.Restrictions_Mod, strCriteria)

            Next

        Catch ex As Exception
            oLogger.AddLogEntry("DBErr510: " & Err.Number & ">" & Err.Description)
        End Try

    End Sub
    Private Sub SyncProcessBioUsers( _
     ByVal iColResult As Collection)

        ' For BioUsers, we need to sort out Deletes from Adds/Updates.  We then need to process deletes inside a 
        ' transaction due to index issues, but don't need to for the Upserts.  We also don't need to upload BioUsers back
        ' to KW due to the GrpNo being unique and not mapable back...
        ' Iterate result set and process...


        Dim col As New Collection
        Dim colDelete As New Collection
        Dim colUnChanged As New Collection
        Dim j As Integer
        Dim iCount As Integer
        Dim oRecord As Object


        Try

            ' Load Modification table...
            ModTable = LoadTable(KWDBType.BioKWUsersMod, "", False)

            Dim iIndex, iTmpID As Integer

            ' Iterate result set and sort
            For j = 1 To iColResult.Count
                If iColResult.Item(j).mKWSyncResultCode = 0 Then
                    ' See if deleted and put into appro collection
                    iIndex = iColResult.Item(j).DB_Index
                    ' A bio mod row is keyed by user index and template ID together, so both are
                    ' needed to find its flag and its record.
                    iTmpID = iColResult.Item(j).DB_TemplateID

                    If Me.DeletedBioRecordFlag(iIndex, iTmpID) Then
                        colDelete.Add(iColResult.Item(j))
                    Else
                        ' insert in main collection
                        col.Add(iColResult.Item(j))
                    End If
                Else

                    ' Ignore...
                    colUnChanged.Add(iColResult.Item(j))
                End If
            Next

            ' Now iterate again and process the main records

            iCount = col.Count

            Dim uMainRecords(iCount - 1) As CFP_Template

            If iCount > 0 Then
                For j = 1 To iCount
                    iIndex = col.Item(j).DB_Index
                    iTmpID = col.Item(j).DB_TemplateID
                    ' load mod record...
                    oRecord = LoadModBioRecord(iIndex, iTmpID)
                    uMainRecords(j - 1) = oRecord
                Next
            End If

            If uMainRecords.Length > 0 Or colDelete.Count > 0 Then
                ProcessBioMainSyncResult(uMainRecords, colDelete)
            End If

            ' Need to clean up the current results because we can't mark them as unchanged

            Dim sSQL As String

            ' Bio results have no MarkMainAsUnChanged step. Only processed and deleted pairs are
            ' removed from UserBios_Mod; results with a nonzero code are left as they are.
            For j = 1 To col.Count
                iIndex = col.Item(j).DB_Index
                iTmpID = col.Item(j).DB_TemplateID
                ' Both values are Integers, so index 5 and template 2 give "DELETE FROM
                ' UserBios_Mod WHERE UID=5 AND BioIndex=2".
                sSQL = "DELETE FROM UserBios_Mod WHERE UID=" & iIndex & " AND BioIndex=" & iTmpID
                ActionExcute(sSQL)
            Next


            For j = 1 To colDelete.Count
                iIndex = colDelete.Item(j).DB_Index
                iTmpID = colDelete.Item(j).DB_TemplateID
                sSQL = "DELETE FROM UserBios_Mod WHERE UID=" & iIndex & " AND BioIndex=" & iTmpID
                ActionExcute(sSQL)
            Next


        Catch ex As Exception
            oLogger.AddLogEntry("DBErr511: " & Err.Number & ">" & Err.Description)
        End Try

    End Sub
    ''' <summary>
    ''' Finds the first ModTable row whose column 0 equals iNo and reads that type's flag column.
    ''' Returns True only when the flag is 2.
    ''' </summary>
    Private Function DeletedRecordFlag( _
    ByVal iNo As Integer, _
    ByVal iType As KWDBType) As Boolean
        Try
            ' Load deletion data and check with the alter flag with the deleted one
            Dim Row As DataRow
            Dim iFlag As Integer
            For Each Row In ModTable.Rows
                If Row(0) = iNo Then
                    ' The flag column positions follow each mod table's column order, so any
                    ' change to that layout must be mirrored here.
                    Select Case iType
                        Case KWDBType.Users
                            iFlag = Row(28)
                        Case KWDBType.Groups
                            iFlag = Row.Item(4)
                        Case KWDBType.TZs
                            iFlag = Row.Item(9)
                        Case KWDBType.RestNodes
                            iFlag = Row.Item(3)
                        Case KWDBType.BioKWUsers
                            iFlag = Row.Item(4)

                    End Select
                    ' Only the first matching row counts; later rows with the same number are
                    ' ignored.
                    Exit For
                End If
            Next
            ' If no row matched, iFlag stays 0, so a record missing from the mod table is treated
            ' as an upsert.
            If iFlag = 2 Then

                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ' After an exception the function ends without a Return, so it yields False and the
            ' record is processed as an upsert.
            oLogger.AddLogEntry("DBErr512: " & Err.Number & ">" & Err.Description)
        End Try

    End Function
    ''' <summary>
    ''' Same lookup as DeletedRecordFlag, but the row must match on column 0 and column 1 together,
    ''' and the flag is always read from column 4.
    ''' </summary>
    Private Function DeletedBioRecordFlag( _
ByVal iNo As Integer, _
ByVal iTmpID As Integer) As Boolean
        Try
            ' Load deletion data and check with the alter flag with the deleted one
            Dim Row As DataRow
            Dim iFlag As Integer
            For Each Row In ModTable.Rows
                If (Row(0) = iNo) And (Row(1) = iTmpID) Then
                    iFlag = Row.Item(4)
                    Exit For
                End If
            Next
            If iFlag = 2 Then

                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ' On an exception the result is False, so the pair is treated as an upsert.
            oLogger.AddLogEntry("DBErr513: " & Err.Number & ">" & Err.Description)
        End Try

    End Function

#End Region

End Class
