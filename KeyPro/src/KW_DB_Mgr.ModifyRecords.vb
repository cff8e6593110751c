' Reads user and key records and stages user, key, group and restriction-node changes into the
' matching *_Mod tables, and can compact a Jet database. Each modify routine fills a DataSet with
' any existing Mod row for the record, builds insert/update commands from that SELECT with
' OleDbCommandBuilder, then either overwrites that row or adds one. It then calls
' MarkMainAsChanged so the main table shows a pending change. A group delete also flags its
' restrictions and their restriction nodes through ProcessGroupDeleteRest and ModifyRestNode.
' Every routine catches its own exceptions and logs them with a DBErr code instead of rethrowing.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports System.Drawing
Imports JRO

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.DateAndTime

Partial Public Class KW_DB_Mgr

#Region "User Table"
    ''' <summary>
    ''' Builds a DB_User_Record from the Users table row for iUID, reading columns by position, so
    ''' the column order of the table must match indexes 0 to 28 and 31. Returns Nothing when no row
    ''' matches or any read fails.
    ''' </summary>
    Public Function GetUserRecord(ByVal iUID As Integer) As Object
        Dim sCriteria As String
        Dim oDT As DataTable
        Dim oDR As DataRow
        Dim oUserRecord As DB_User_Record

        Try
            sCriteria = "UserID=" & iUID

            oDT = LoadTable(KWDBType.Users, sCriteria)

            ' With several matching rows the loop fills the same record each time, so the last
            ' row's values are returned.
            If oDT.Rows.Count > 0 Then
                oUserRecord = New DB_User_Record
                For Each oDR In oDT.Rows
                    With oUserRecord
                        .mUserID = oDR.Item(0)
                        .mUserFName = oDR.Item(1)
                        .mUserLName = oDR.Item(2)
                        .mUserPIN = oDR.Item(3)
                        .mUserAccessLevel = oDR.Item(4)
                        .mRestKeyFlag = oDR.Item(5)
                        .mSingleKeyAccFlag = oDR.Item(6)
                        .mCardAccessFlag = oDR.Item(7)
                        .mBiometricAccessFlag = oDR.Item(8)
                        .mEmerRelFlag = oDR.Item(9)
                        .mOneTimeAccFlag = oDR.Item(10)
                        .mInstantKeyRel = oDR.Item(11)
                        .mBiometricModFlag = oDR.Item(12)
                        .mReservedBitFlag = oDR.Item(13)
                        .mUserCardData(0) = oDR.Item(14)
                        .mUserCardData(1) = oDR.Item(15)
                        .mUserCardData(2) = oDR.Item(16)
                        .mUserCardData(3) = oDR.Item(17)
                        .mUserCardData(4) = oDR.Item(18)
                        .mUserCardData(5) = oDR.Item(19)
                        .mUserCardData(6) = oDR.Item(20)
                        .mUserCardData(7) = oDR.Item(21)
                        .mUserCardData(8) = oDR.Item(22)
                        .mUserStartDate = oDR.Item(23)
                        .mUserEndDate = oDR.Item(24)
                        .mDeptID = oDR.Item(25)

                        .mCRC = oDR.Item(26)
                        .mChkSum = oDR.Item(27)
                        .mModType = oDR.Item(28)

                        ' 7-1-07: added two more fields
                        .mPackedData = Val(oDR.Item(31).ToString)
                        ' Column 31 goes through ToString and Val, so a null or non-numeric value
                        ' becomes 0 before UnpackLongData expands it into the record's individual
                        ' fields.
                        .UnpackLongData()
                    End With
                Next
            Else
                oUserRecord = Nothing
            End If
            Return oUserRecord
        Catch eR As Exception
            ' Errors such as a DBNull in a typed field end here; callers see only Nothing, and the
            ' code and message are in the log.
            oLogger.AddLogEntry("DBErr014: " & Err.Number & ">" & Err.Description)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Same column mapping as GetUserRecord, but reads the pending-change copy in Users_Mod,
    ''' including the ModType written by UserModifyRecord. Logged as DBErr015 on failure.
    ''' </summary>
    Public Function GetModUserRecord(ByVal iUID As Integer) As Object
        Dim sCriteria As String
        Dim oDT As DataTable
        Dim oDR As DataRow
        Dim oUserRecord As DB_User_Record

        Try
            sCriteria = "UserID=" & iUID

            oDT = LoadTable(KWDBType.Users_Mod, sCriteria)

            If oDT.Rows.Count > 0 Then
                oUserRecord = New DB_User_Record
                For Each oDR In oDT.Rows
                    With oUserRecord
                        .mUserID = oDR.Item(0)
                        .mUserFName = oDR.Item(1)
                        .mUserLName = oDR.Item(2)
                        .mUserPIN = oDR.Item(3)
                        .mUserAccessLevel = oDR.Item(4)
                        .mRestKeyFlag = oDR.Item(5)
                        .mSingleKeyAccFlag = oDR.Item(6)
                        .mCardAccessFlag = oDR.Item(7)
                        .mBiometricAccessFlag = oDR.Item(8)
                        .mEmerRelFlag = oDR.Item(9)
                        .mOneTimeAccFlag = oDR.Item(10)
                        .mInstantKeyRel = oDR.Item(11)
                        .mBiometricModFlag = oDR.Item(12)
                        .mReservedBitFlag = oDR.Item(13)
                        .mUserCardData(0) = oDR.Item(14)
                        .mUserCardData(1) = oDR.Item(15)
                        .mUserCardData(2) = oDR.Item(16)
                        .mUserCardData(3) = oDR.Item(17)
                        .mUserCardData(4) = oDR.Item(18)
                        .mUserCardData(5) = oDR.Item(19)
                        .mUserCardData(6) = oDR.Item(20)
                        .mUserCardData(7) = oDR.Item(21)
                        .mUserCardData(8) = oDR.Item(22)
                        .mUserStartDate = oDR.Item(23)
                        .mUserEndDate = oDR.Item(24)
                        .mDeptID = oDR.Item(25)

                        .mCRC = oDR.Item(26)
                        .mChkSum = oDR.Item(27)
                        .mModType = oDR.Item(28)

                        ' 7-1-07: added two more fields
                        .mPackedData = Val(oDR.Item(31).ToString)
                        .UnpackLongData()
                    End With
                Next
            Else
                oUserRecord = Nothing
            End If
            Return oUserRecord
        Catch eR As Exception
            oLogger.AddLogEntry("DBErr015: " & Err.Number & ">" & Err.Description)
            Return Nothing
        End Try
    End Function
#End Region

#Region "Keys Table"
    ''' <summary>
    ''' Returns the trimmed text of column 1 of the Keys row for iKeyNo. If no row matches, or an
    ''' error is logged, sKeyName is never assigned and the function returns Nothing.
    ''' </summary>
    Public Function GetKeyName(ByVal iKeyNo As Integer) As String
        Dim sCriteria As String
        Dim oDT As DataTable
        Dim oDR As DataRow
        Dim sKeyName As String

        Try
            sCriteria = "KeyNo=" & iKeyNo

            oDT = LoadTable(KWDBType.Keys, sCriteria)

            ' If several rows match, the last one wins.
            For Each oDR In oDT.Rows
                sKeyName = mTrim(oDR.Item(1))
            Next

            Return sKeyName
        Catch eR As Exception
            oLogger.AddLogEntry("DBErr016: " & Err.Number & ">" & Err.Description)
        End Try
    End Function
    ''' <summary>
    ''' Same lookup as GetKeyName but returns column 16; also returns Nothing when no row matches or
    ''' an error occurs.
    ''' </summary>
    Public Function GetKeyStockNo(ByVal iKeyNo As Integer) As String
        Dim sCriteria As String
        Dim oDT As DataTable
        Dim oDR As DataRow
        Dim sStockNo As String

        Try
            sCriteria = "KeyNo=" & iKeyNo

            oDT = LoadTable(KWDBType.Keys, sCriteria)

            For Each oDR In oDT.Rows
                sStockNo = mTrim(oDR.Item(16))
            Next

            Return sStockNo
        Catch eR As Exception
            oLogger.AddLogEntry("DBErr017: " & Err.Number & ">" & Err.Description)
        End Try
    End Function
#End Region

#Region "DBCompact"
    ''' <summary>
    ''' Compacts the Jet file DBPath &amp; iDBName &amp; ".mdb" into a temporary copy with an "x"
    ''' suffix, then copies that over the original. For iDBName "Keys" the files are Keys.mdb and
    ''' Keysx.mdb.
    ''' </summary>
    Public Sub CompactDB(ByVal iDBName As String)
        Try
            ' Compaction uses the Jet engine only, so on SQL Server the routine does nothing.
            If SQLServerFlag = True Then Exit Sub
            Dim myJetEngine As New JRO.JetEngine

            Dim iSourceDBName As String = "Provider=Microsoft.Jet.OLEDB.4.0;"
            iSourceDBName &= "Data Source=" & DBPath & iDBName & ".mdb;Mode=ReadWrite;"
            iSourceDBName &= "Jet OLEDB:Database Password=<DB_PASSWORD>"
            Dim iBackupName As String = "Provider=Microsoft.Jet.OLEDB.4.0;"
            iBackupName &= "Data Source=" & DBPath & iDBName & "x.mdb;Mode=ReadWrite;"
            iBackupName &= "Jet OLEDB:Database Password=<DB_PASSWORD>"

            ' The shared connection is closed first, because Jet cannot compact a file that this
            ' program still holds open.
            cnnClose()
            ' CompactDatabase writes the compacted result to the second connection string's file.
            myJetEngine.CompactDatabase(iSourceDBName, iBackupName)

            Dim iFileName2, iFileName1 As String
            iFileName1 = DBPath & iDBName & "x.mdb"
            iFileName2 = DBPath & iDBName & ".mdb"
            ' The copy must finish before Kill removes the temporary file. If the copy fails, the
            ' error is logged and the temporary file is left in place.
            FileCopy(iFileName1, iFileName2)
            Kill(iFileName1)

            myJetEngine = Nothing
        Catch eR As Exception
            oLogger.AddLogEntry("DBErr018: " & Err.Number & ">" & Err.Description)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Writes UR into Users_Mod as the one pending change for its UserID, tagged with DBAction. It
    ''' updates the existing Mod row if there is one and inserts one otherwise, so repeated calls
    ''' keep a single row per user.
    ''' </summary>
    Public Sub UserModifyRecord(ByVal UR As DB_User_Record, ByVal DBAction As DBModType)
        Dim dR As DataRow
        Dim sCriteria As String
        Dim iUserID As Integer

        Try
            ' Without an open connection nothing is staged and nothing is logged.
            If cnnOpen() = False Then Exit Sub

            iUserID = UR.mUserID

            ' Set up the Delete Update
            sCriteria = "SELECT * FROM Users_Mod Where UserID=" & iUserID

            Dim oDA As New OleDbDataAdapter(sCriteria, cnn)
            Dim DS As New DataSet
            ' The SELECT returns either no rows or the existing Mod row, and the command builder
            ' derives its insert and update commands from this query.
            oDA.Fill(DS, "Users")
            Dim cmd As New OleDbCommandBuilder(oDA)
            oDA.InsertCommand = cmd.GetInsertCommand()

            oDA.UpdateCommand = cmd.GetUpdateCommand()

            With DS.Tables("Users")
                ' An empty result means the user has no pending change yet, so a new row is added
                ' and the adapter will INSERT it. Otherwise row 0 is edited in place and UPDATEd.
                If .Rows.Count = 0 Then
                    dR = .NewRow()
                    .Rows.Add(dR)
                Else
                    dR = .Rows(0)
                End If

                dR.Item("UserID") = UR.mUserID
                dR.Item("UserFName") = UR.mUserFName
                ' An empty last name is stored as a single space, so a user entered without a last
                ' name can still be saved.
                If UR.mUserLName <> "" Then
                    dR.Item("UserLName") = UR.mUserLName
                Else
                    dR.Item("UserLName") = " "
                End If
                dR.Item("UserAccessLevel") = UR.mUserAccessLevel
                dR.Item("UserPIN") = UR.mUserPIN
                ' Val turns each flag into a number before it is stored; text that does not start
                ' with a number becomes 0.
                dR.Item("RestKeyFlag") = Val(UR.mRestKeyFlag)
                dR.Item("SingleKeyAccFlag") = Val(UR.mSingleKeyAccFlag)
                dR.Item("CardAccessFlag") = Val(UR.mCardAccessFlag)
                dR.Item("BiometricAccessFlag") = Val(UR.mBiometricAccessFlag)
                dR.Item("EmerRelFlag") = Val(UR.mEmerRelFlag)
                dR.Item("OneTimeAccFlag") = Val(UR.mOneTimeAccFlag)
                dR.Item("InstantRelFlag") = Val(UR.mInstantKeyRel)
                dR.Item("BiometricModFlag") = Val(UR.mBiometricModFlag)
                dR.Item("ReservedBitFlag") = Val(UR.mReservedBitFlag)
                dR.Item("UserCardData1") = UR.mUserCardData(0)
                dR.Item("UserCardData2") = UR.mUserCardData(1)
                dR.Item("UserCardData3") = UR.mUserCardData(2)
                dR.Item("UserCardData4") = UR.mUserCardData(3)
                dR.Item("UserCardData5") = UR.mUserCardData(4)
                dR.Item("UserCardData6") = UR.mUserCardData(5)
                dR.Item("UserCardData7") = UR.mUserCardData(6)
                dR.Item("UserCardData8") = UR.mUserCardData(7)
                dR.Item("UserCardData9") = UR.mUserCardData(8)
                dR.Item("DeptID") = UR.mDeptID
                dR.Item("UserCRC") = UR.mCRC
                dR.Item("UserChkSum") = UR.mChkSum
                ' The modification type is stored with the row so later processing knows whether
                ' to add, update or delete the user.
                dR.Item("ModType") = DBAction
                dR.Item("StartDate") = UR.mUserStartDate
                dR.Item("EndDate") = UR.mUserEndDate
                dR.Item("BioPCAccessFlag") = UR.mBiometric_PC_AccessFlag
                ' 6-29-07
                UR.PackLongData()
                ' PackLongData must run first so mPackedData holds the current values of the
                ' packed fields before it is written.
                dR.Item("Reserved2") = UR.mPackedData
                ' 7-1-07: added two more fields
                '12-8-08: changed to reserved2 - not saving for user table
            End With

            ' Update sends the single INSERT or UPDATE, depending on the row state chosen above.
            oDA.Update(DS, "Users")

            ' Only after the Mod row is saved is the main Users entry flagged as changed.
            MarkMainAsChanged(KWDBType.Users, iUserID)

            '9.1.2004 changed to accept non-spcific user withg LName = ""
        Catch eR As Exception
            oLogger.AddLogEntry("DBErr11: " & Err.Number & ">" & Err.Description)
        End Try
    End Sub
    ''' <summary>
    ''' Stages KR in Keys_Mod using the same pattern as UserModifyRecord: it updates the key's
    ''' existing Mod row or inserts one, then flags the main Keys entry.
    ''' </summary>
    Public Sub KeyModifyRecord(ByVal KR As DB_Key_Record, ByVal DBAction As DBModType)
        Dim dR As DataRow
        Dim sCriteria As String
        Dim iKeyNo As Integer

        Try
            ' A failed connection jumps past the save and the flagging to the label at the end of
            ' the Try block.
            If cnnOpen() = False Then GoTo KeyModifyRecordX
            iKeyNo = KR.mKeyNo
            ' Set up the Delete Update
            sCriteria = "SELECT * FROM Keys_Mod Where KeyNo=" & iKeyNo

            Dim oDA As New OleDbDataAdapter(sCriteria, cnn)
            Dim DS As New DataSet
            oDA.Fill(DS, "Keys")
            Dim cmd As New OleDbCommandBuilder(oDA)
            oDA.InsertCommand = cmd.GetInsertCommand()

            oDA.UpdateCommand = cmd.GetUpdateCommand()

            With DS.Tables("Keys")
                If .Rows.Count = 0 Then
                    dR = .NewRow()
                    .Rows.Add(dR)
                Else
                    dR = .Rows(0)
                End If

                dR.Item("KeyNo") = KR.mKeyNo
                dR.Item("KeyName") = KR.mKeyName
                dR.Item("KeyAccess") = KR.mKeyAccess
                dR.Item("SKRType") = KR.mSKR_Mode
                dR.Item("SKREnable") = KR.mSKR_Enable

                ' The Dallas fields are stored as a family code, a CRC and seven serial bytes,
                ' SN(0) to SN(6) going to SN1 to SN7.
                dR.Item("FamilyCode") = KR.oDallas.FamilalyCode
                dR.Item("DallasCRC") = KR.oDallas.CRC
                dR.Item("SN1") = KR.oDallas.SN(0)
                dR.Item("SN2") = KR.oDallas.SN(1)
                dR.Item("SN3") = KR.oDallas.SN(2)
                dR.Item("SN4") = KR.oDallas.SN(3)
                dR.Item("SN5") = KR.oDallas.SN(4)
                dR.Item("SN6") = KR.oDallas.SN(5)
                dR.Item("SN7") = KR.oDallas.SN(6)

                ' Slave and slot IDs come from the key's oLearnedKeyInfoBU object.
                dR.Item("SlaveID") = KR.oLearnedKeyInfoBU.SlaveID
                dR.Item("SlotID") = KR.oLearnedKeyInfoBU.SlotID

                dR.Item("KeyName2") = KR.mKeyName2
                dR.Item("KeyCRC") = KR.mCRC
                dR.Item("KeyChkSum") = KR.mChkSum

                dR.Item("ModType") = DBAction
                ' The note-required flag has no column of its own and is kept in Reserved3.
                dR.Item("Reserved3") = KR.mNoteRequiredFlag
            End With

            oDA.Update(DS, "Keys")
            MarkMainAsChanged(KWDBType.Keys, iKeyNo)
KeyModifyRecordX:
        Catch eR As Exception
            oLogger.AddLogEntry("DBErr12: " & Err.Number & ">" & Err.Description)
        End Try
    End Sub

#Region "Group - Modifies"
    ''' <summary>
    ''' Stages the group header in Groups_Mod, then replaces the group's staged key list in
    ''' GroupKeyLists_Mod, then flags the main Groups entry. A delete also cascades to the group's
    ''' restrictions.
    ''' </summary>
    Public Sub GroupModifyRecord(ByVal GR As DB_Group_Record, ByVal DBAction As DBModType)
        Dim dR As DataRow
        Dim sCriteria As String
        Dim iGroupNo As Integer
        Dim cmd As OleDbCommandBuilder
        Dim oDA As OleDbDataAdapter
        Dim DS As DataSet

        Try
            If cnnOpen() = False Then Exit Sub

            iGroupNo = GR.mGrpNo

            ' Set up the Delete Update
            sCriteria = "SELECT * FROM Groups_Mod Where GrpNo=" & iGroupNo

            oDA = New OleDbDataAdapter(sCriteria, cnn)
            DS = New DataSet

            oDA.Fill(DS, "Groups")

            cmd = New OleDbCommandBuilder(oDA)

            oDA.InsertCommand = cmd.GetInsertCommand()
            oDA.UpdateCommand = cmd.GetUpdateCommand()

            With DS.Tables("Groups")
                If .Rows.Count = 0 Then
                    dR = .NewRow()
                    .Rows.Add(dR)
                Else
                    dR = .Rows(0)
                End If

                dR.Item("GrpNo") = GR.mGrpNo
                dR.Item("GrpName") = GR.mGrpName
                dR.Item("GrpCRC") = GR.mCRC
                dR.Item("GrpChkSum") = GR.mChkSum
                dR.Item("ModType") = DBAction
                dR.Item("Reserved2") = GR.mGrpRelType
            End With

            oDA.Update(DS, "Groups")

            sCriteria = "GrpNo=" & iGroupNo
            ' Existing staged key-list rows for the group are removed first, so the list below is
            ' written fresh instead of merged with older entries.
            DeleteTableData(KWDBType.GrpKeyLists_Mod, sCriteria)

            sCriteria = "SELECT * FROM GroupKeyLists_Mod Where GrpNo=" & iGroupNo
            Dim oDA2 As New OleDbDataAdapter(sCriteria, cnn)
            Dim DS2 As New DataSet
            oDA2.Fill(DS2, "GrpKeyLists")
            Dim cmd2 As New OleDbCommandBuilder(oDA2)
            ' Only an insert command is needed, because every list row is new after the delete.
            oDA2.InsertCommand = cmd2.GetInsertCommand()

            Dim iLoop As Integer
            With DS2.Tables("GrpKeyLists")
                ' Zero or negative entries count as empty slots and are skipped. Positions are
                ' 1-based array indexes, so a list {5, 0, 9} gives KeyNo 5 at position 1 and KeyNo
                ' 9 at position 3.
                For iLoop = 0 To UBound(GR.mGrpKeyList)
                    If GR.mGrpKeyList(iLoop) > 0 Then
                        dR = .NewRow()
                        .Rows.Add(dR)
                        dR.Item("GrpNo") = iGroupNo
                        dR.Item("KeyNo") = GR.mGrpKeyList(iLoop)
                        dR.Item("GrpKeyPosition") = iLoop + 1
                        dR.Item("ModType") = DBAction
                    End If
                Next

            End With

            oDA2.Update(DS2, "GrpKeyLists")

            MarkMainAsChanged(KWDBType.Groups, iGroupNo)

            ' The restriction cascade runs only after the group and its key list are saved.
            If DBAction = DBModType.Delete Then
                ProcessGroupDeleteRest(iGroupNo)
            End If

        Catch eR As Exception
            oLogger.AddLogEntry("DBErr13: " & Err.Number & ">" & Err.Description)
        End Try

    End Sub
    ''' <summary>
    ''' For a deleted group, marks its non-key restrictions as deleted in both Restrictions_Mod and
    ''' Restrictions, then queues each affected restriction node for resending.
    ''' </summary>
    Private Sub ProcessGroupDeleteRest(ByVal iGRNo As Integer)
        ' Need to check Rest to see if there are rest for user. If so check th see bit is cleared.
        ' If not, Mark user record as changed. When send plugins holds thhem until different group
        ' has same bit - done

        ' Just need to update the Reststable to mark the nodes for update...
        ' All the rest procesing should be automatic if a node change is marked

        Try
            ' Updated the current rests
            Dim sCriteria As String
            ' KeyFlag=false limits the change to restrictions tied to the group, not to individual
            ' keys.
            sCriteria = "KeyGrpNo=" & iGRNo & " AND KeyFlag=false"
            'Modtype Delete = 2
            Dim sSQL As String
            sSQL = "UPDATE Restrictions_Mod SET ModType=" & DBModType.Delete
            sSQL &= " WHERE " & sCriteria
            ' Restrictions_Mod is updated before Restrictions; both updates use the same criteria,
            ' so both tables end up with the same ModType for the group's rows.
            ExcuteScalar(sSQL)

            sSQL = "UPDATE Restrictions SET ModType=" & DBModType.Delete
            sSQL &= " WHERE " & sCriteria
            ExcuteScalar(sSQL)

            Dim oDT As DataTable
            Dim oDR As DataRow
            Dim iRestNodeNo As Integer

            ' The rows are reloaded with the same criteria, so they are the ones just marked as
            ' deleted.
            oDT = LoadTable(KWDBType.Restrictions, sCriteria, True)

            If oDT.Rows.Count > 0 Then
                For Each oDR In oDT.Rows
                    ' Column 1 of each restriction row holds the node number that ModifyRestNode
                    ' uses as a RestNodes UID.
                    iRestNodeNo = oDR.Item(1)
                    ' A node is queued only when ExitRecord does not report it in
                    ' Restrictions_Mod, which avoids staging the same node twice.
                    If Not ExitRecord(KWDBType.Restrictions_Mod, iRestNodeNo) = True Then
                        ModifyRestNode(iRestNodeNo)
                        StoreRestrictionMod(iRestNodeNo)
                    End If
                Next
            End If

        Catch eR As Exception
            oLogger.AddLogEntry("DBErr13x: " & Err.Number & ">" & Err.Description)
        End Try
    End Sub
    ''' <summary>
    ''' Copies the RestNodes row for iUID into RestNodes_Mod with ModType Update, so it is picked up
    ''' and sent out. It then sets the main row's ModType to Ignore.
    ''' </summary>
    Private Sub ModifyRestNode(ByVal iUID As Integer)
        ' Change RestNode Mod flag so that it will be picked up and sent out
        Dim sCriteria As String
        Dim dR As DataRow
        Dim DS As DataSet

        Try
            ' Set up the Delete Update
            sCriteria = "UID=" & iUID
            Dim odt As DataTable = LoadTable(KWDBType.RestNodes, sCriteria, False)

            Dim RestNodeRec As DB_RestNode_Record
            ' This needs at least one matching RestNodes row to create RestNodeRec; with several
            ' matches the last row's values are used.
            For Each dR In odt.Rows
                RestNodeRec = New DB_RestNode_Record
                RestNodeRec.mCRC = dR.Item(1)
                RestNodeRec.mChkSum = dR.Item(2)
                RestNodeRec.mUserID = dR.Item(0)
                RestNodeRec.mModType = dR.Item(3)
            Next

            ' The whole table is selected only so the command builder can derive an INSERT. Only
            ' the new row is written back.
            sCriteria = "SELECT * FROM RestNodes_Mod"
            DS = New DataSet()
            Dim oDA As OleDbDataAdapter = New OleDbDataAdapter(sCriteria, cnn)
            oDA.Fill(DS, "Rests")
            Dim cmd As New OleDbCommandBuilder(oDA)
            oDA.InsertCommand = cmd.GetInsertCommand()

            ' A new row is always added, even if RestNodes_Mod already holds one for this UID; the
            ' check in ProcessGroupDeleteRest is what limits this.
            dR = DS.Tables("Rests").NewRow()
            DS.Tables("Rests").Rows.Add(dR)

            dR.Item("UID") = RestNodeRec.mUserID
            dR.Item("RestCRC") = RestNodeRec.mCRC
            dR.Item("RestchkSum") = RestNodeRec.mChkSum
            dR.Item("Modtype") = DBModType.Update

            oDA.Update(DS, "Rests")

            ' Change ModType for RestNode
            sCriteria = "UPDATE RestNodes SET Modtype=" & DBModType.Ignore & " WHERE UID=" & iUID
            ' The main row is set to Ignore after the Mod row is saved, so the pending change is
            ' tracked in RestNodes_Mod only.
            ExcuteScalar(sCriteria)

        Catch eR As Exception
            oLogger.AddLogEntry("DBErr113x: " & Err.Number & ">" & Err.Description)
        End Try
    End Sub
#End Region

End Class
