' Reads and clears KW_Static rows and builds the SELECT and DELETE statements for the KeyWatcher
' tables, all as concatenated SQL text. The reader methods open the shared connection cnn through
' cnnOpen, run an OleDbDataReader, and copy the columns S1–S4, N1–N5, B1 and B2 into new
' DB_StaticVar objects. They then close the reader and the connection. Failures are logged through
' oLogger with a numbered DBErr code and cleaned up with cnnClose. Single-value queries and
' updates go through ExcuteScalar and ActionExcute. GetSQL and the two DeleteTableData overloads
' map a KWDBType to a table, or to a base/_Mod pair.
Option Strict Off
Option Explicit On 
Imports System.Data.OleDb
Imports KeyWatcher.CommonDB
Imports KeyAccess

Partial Public Class KW_DB_Mgr

#Region "Keywatcher Database Access- KW_Static"

    ''' <summary>
    ''' Returns the first KW_Static row for the type. If no row matches, or cnnOpen fails, the
    ''' result is a fresh DB_StaticVar with its default field values. If an exception is caught,
    ''' control leaves the Try without a Return, so the caller gets Nothing.
    ''' </summary>
    Public Function GetStaticPacket(ByVal StaticType As Integer, _
                Optional ByVal SSID_N5 As Long = -1) As DB_StaticVar
        Dim sSQL As String
        Dim rsStatic As New DB_StaticVar

        Select Case StaticType
            Case 0
                ' StaticType 0 takes no N5 filter: the text becomes "select * from KW_Static where
                ' StaticVarID=0".
                sSQL = "select * from KW_Static where StaticVarID=" & StaticType
            Case 1  'global
                ' StaticType 1 also narrows by N5. With SSID_N5 = 7 the text becomes "select *
                ' from KW_Static where StaticVarID=1 and N5=7". If the argument is left out, the
                ' query looks for N5=-1.
                sSQL = "select * from KW_Static where StaticVarID=" & StaticType & _
                        " and N5=" & SSID_N5
        End Select

        ' Declared outside the Try so the Catch block can close a reader that was opened before
        ' the failure.
        Dim drStatic As OleDbDataReader = Nothing
        Try
            If cnnOpen() Then
                Dim cmdStatic As New OleDbCommand(sSQL, cnn)
                drStatic = cmdStatic.ExecuteReader
                ' Only the first matching row is read, even if several rows share the same
                ' StaticVarID and N5.
                If drStatic.HasRows Then
                    drStatic.Read()
                    ' Prefixing "" turns a DBNull text column into an empty string. The numeric
                    ' and boolean columns below are assigned directly, so a null in any of them
                    ' throws and ends up in the Catch.
                    rsStatic.mS1 = "" & drStatic("S1")
                    rsStatic.mS2 = "" & drStatic("S2")
                    rsStatic.mS3 = "" & drStatic("S3")
                    rsStatic.mS4 = "" & drStatic("S4")
                    rsStatic.mN1 = drStatic("N1")
                    rsStatic.mN2 = drStatic("N2")
                    rsStatic.mN3 = drStatic("N3")
                    rsStatic.mN4 = drStatic("N4")
                    rsStatic.mN5 = drStatic("N5")
                    rsStatic.mB1 = drStatic("B1")
                    rsStatic.mB2 = drStatic("B2")
                    drStatic.Close()
                End If
                cnn.Close()
            End If
            Return rsStatic
        Catch ex As Exception
            ' Err.Number and Err.Description are the Visual Basic Err object, which the Catch
            ' fills from ex. DBErr205 marks this method in the log.
            oLogger.AddLogEntry("DBErr205: " & Err.Number & ">" & Err.Description)
            If drStatic IsNot Nothing Then drStatic.Close()
            cnnClose()
        End Try
    End Function

    ''' <summary>
    ''' Derives the next N5 for StaticVarID 1 rows as the current maximum plus one. For example, a
    ''' stored maximum of 41 comes back as "41", CDbl gives 41, and 42 is returned as a Long. When
    ''' ExcuteScalar yields an empty string, numbering starts at 1.
    ''' </summary>
    Public Function GetStaticNextNoteID() As Long
        Dim strSQL As String
        Dim strNextNoteID As String
        ' The literal 1 is concatenated, so the filter text reads "StaticVarID =1". These are the
        ' same rows that GetStaticPacket reads for type 1.
        strSQL = "SELECT Max(N5) AS MaxN5 FROM kw_static where StaticVarID =" & 1
        strNextNoteID = ExcuteScalar(strSQL)
        If strNextNoteID <> "" Then
            Return CDbl(strNextNoteID) + 1
        Else
            Return 1
        End If

    End Function

    ''' <summary>
    ''' Same max-plus-one rule as GetStaticNextNoteID, but over StaticVarID 2 rows: a maximum of 99
    ''' yields 100. The local keeps its note-ID name even though it holds the type 2 value here.
    ''' </summary>
    Public Function GetStaticNextReasonID() As Long
        Dim strSQL As String
        Dim strNextNoteID As String
        strSQL = "SELECT Max(N5) AS MaxN5 FROM kw_static where StaticVarID =" & 2
        strNextNoteID = ExcuteScalar(strSQL)
        If strNextNoteID <> "" Then
            Return CDbl(strNextNoteID) + 1
        Else
            Return 1
        End If

    End Function

    ''' <summary>
    ''' Deletes every StaticVarID 1 row, regardless of N5. After this, GetStaticNextNoteID computes
    ''' its value from an empty set.
    ''' </summary>
    Public Sub DeleteUnresolvedNotes()
        Dim strSQL As String
        strSQL = "DELETE From KW_Static WHERE StaticVarID =" & 1
        ActionExcute(strSQL)
    End Sub

    ''' <summary>
    ''' Collects StaticVarID 2 rows whose N5 is below 100, in ascending N5 order, into a one-based
    ''' Visual Basic Collection. If cnnOpen returns False, execution passes the End If without a
    ''' Return, and the caller gets Nothing, as it also does after a logged exception.
    ''' </summary>
    Public Function GetStaticKeyNoteCollection() As Collection
        Dim drStatic As OleDbDataReader = Nothing
        Try
            Dim sStaticSQL As String
            sStaticSQL = "SELECT * FROM KW_Static WHERE StaticVarID =" & 2
            ' Each fragment starts with a space so the clauses stay separated. The result is
            ' "SELECT * FROM KW_Static WHERE StaticVarID =2 AND N5<100  ORDER BY N5".
            sStaticSQL = sStaticSQL & " AND N5<100 "
            sStaticSQL = sStaticSQL & " ORDER BY N5"
            If cnnOpen() Then
                Dim cmdStatic As New OleDbCommand(sStaticSQL, cnn)
                drStatic = cmdStatic.ExecuteReader
                Dim colStaticVar As New Collection
                Dim keyStaticVar As DB_StaticVar
                While drStatic.Read
                    ' A new DB_StaticVar is created for every row. Reusing one instance would
                    ' leave each Collection entry pointing at the same object, holding the last
                    ' row's values.
                    keyStaticVar = New DB_StaticVar
                    keyStaticVar.mS1 = "" & drStatic("S1")
                    keyStaticVar.mS2 = "" & drStatic("S2")
                    keyStaticVar.mS3 = "" & drStatic("S3")
                    keyStaticVar.mS4 = "" & drStatic("S4")
                    keyStaticVar.mN1 = drStatic("N1")
                    keyStaticVar.mN2 = drStatic("N2")
                    keyStaticVar.mN3 = drStatic("N3")
                    keyStaticVar.mN4 = drStatic("N4")
                    keyStaticVar.mN5 = drStatic("N5")
                    keyStaticVar.mB1 = drStatic("B1")
                    keyStaticVar.mB2 = drStatic("B2")
                    ' Items are added without a key, so duplicate rows are kept and the Collection
                    ' follows the reader's N5 order.
                    colStaticVar.Add(keyStaticVar)
                End While
                drStatic.Close()
                cnn.Close()
                Return colStaticVar
            End If
        Catch ex As Exception
            ' DBErr206 identifies this method's failures in the log; the reader and connection are
            ' released the same way as in GetStaticPacket.
            oLogger.AddLogEntry("DBErr206: " & Err.Number & ">" & Err.Description)
            If drStatic IsNot Nothing Then drStatic.Close()
            cnnClose()
        End Try
    End Function

    ''' <summary>
    ''' General form of GetStaticKeyNoteCollection: it takes every row of the given type, with no N5
    ''' limit and no ORDER BY. Item order is therefore whatever the provider returns. It has the
    ''' same Nothing result when cnnOpen fails or an exception is caught.
    ''' </summary>
    Public Function GetStaticCollection(ByVal iType As DB_StaticVar.StaticVarTypes) As Collection
        Dim drStatic As OleDbDataReader = Nothing
        Try
            Dim sStaticSQL As String
            ' The enum argument is concatenated as its numeric value, and that value is compared
            ' with StaticVarID.
            sStaticSQL = "SELECT * FROM KW_Static WHERE StaticVarID =" & iType
            If cnnOpen() Then
                Dim cmdStatic As New OleDbCommand(sStaticSQL, cnn)
                drStatic = cmdStatic.ExecuteReader
                Dim colStaticVar As New Collection
                Dim keyStaticVar As DB_StaticVar
                While drStatic.Read
                    keyStaticVar = New DB_StaticVar
                    keyStaticVar.mS1 = "" & drStatic("S1")
                    keyStaticVar.mS2 = "" & drStatic("S2")
                    keyStaticVar.mS3 = "" & drStatic("S3")
                    keyStaticVar.mS4 = "" & drStatic("S4")
                    keyStaticVar.mN1 = drStatic("N1")
                    keyStaticVar.mN2 = drStatic("N2")
                    keyStaticVar.mN3 = drStatic("N3")
                    keyStaticVar.mN4 = drStatic("N4")
                    keyStaticVar.mN5 = drStatic("N5")
                    keyStaticVar.mB1 = drStatic("B1")
                    keyStaticVar.mB2 = drStatic("B2")
                    colStaticVar.Add(keyStaticVar)
                End While
                drStatic.Close()
                cnn.Close()
                Return colStaticVar
            End If
        Catch ex As Exception
            ' DBErr207 identifies this method's failures in the log.
            oLogger.AddLogEntry("DBErr207: " & Err.Number & ">" & Err.Description)
            If drStatic IsNot Nothing Then drStatic.Close()
            cnnClose()
        End Try
    End Function

    ''' <summary>
    ''' Removes every KW_Static row whose StaticVarID equals the enum's numeric value. This is the
    ''' delete counterpart of GetStaticCollection.
    ''' </summary>
    Public Sub DeleteStaticCollection(ByVal iType As DB_StaticVar.StaticVarTypes)
        Dim sSQL As String
        sSQL = "DELETE FROM KW_Static WHERE StaticVarID =" & iType
        ActionExcute(sSQL)
    End Sub

    ''' <summary>
    ''' Resets N4 to 0 on exactly the rows GetStaticKeyNoteCollection returns. The statement text is
    ''' "Update KW_Static  Set N4=0 WHERE StaticVarID=2 AND N5&lt;100". Only exceptions that escape
    ''' ActionExcute reach the DBErr208 log entry.
    ''' </summary>
    Public Sub InitSetUpStaticNote()
        Try
            Dim strSQL As String
            strSQL = "Update KW_Static  Set N4=" & 0 & " WHERE StaticVarID="
            strSQL = strSQL & 2 & " AND N5<100"
            ActionExcute(strSQL)
        Catch ex As Exception
            oLogger.AddLogEntry("DBErr208: " & Err.Number & ">" & Err.Description)
        End Try
    End Sub
#End Region

#Region "DataBase"

    ''' <summary>
    ''' Builds the SELECT for a KWDBType from sqlFilter, a raw SQL condition without its WHERE
    ''' keyword. Single tables prefix the filter with " Where ". Blend queries prefix it with " AND
    ''' " because both of their halves already have a WHERE. RestKeyList forms qualify the filter
    ''' with the table name. Users, Keys and Groups are sorted only when the filter is empty.
    ''' </summary>
    Private Function GetSQL(ByVal TbType As KWDBType, ByVal sqlFilter As String) As String
        Dim sSQL As String
        Dim TBWhere As String

        Select Case TbType
            Case KWDBType.Users
                ' With "UserID=3" the result is "SELECT * From Users Where UserID=3". With "" it
                ' is "SELECT * From Users Order by UserID".
                If sqlFilter <> "" Then
                    TBWhere = " Where " & sqlFilter
                Else
                    TBWhere = " Order by UserID"
                End If

                sSQL = "SELECT * From Users" & TBWhere
            Case KWDBType.Users_Mod
                If sqlFilter <> "" Then
                    TBWhere = " Where " & sqlFilter
                Else
                    TBWhere = ""
                End If
                sSQL = "SELECT * From Users_Mod" & TBWhere
            ' Blend queries merge base rows whose ModType is not 5 with _Mod rows whose ModType is
            ' above 0. The filter is applied to both halves. SELECT * under UNION requires both
            ' tables to have matching column layouts, and UNION drops rows that are identical in
            ' every column. With "UserID=9", each half ends in "AND UserID=9".
            Case KWDBType.UsersBlend
                If sqlFilter <> "" Then
                    TBWhere = " AND " & sqlFilter
                Else
                    TBWhere = ""
                End If
                sSQL = "SELECT * From Users Where ModType<>5" & TBWhere & _
                    " UNION "
                sSQL = sSQL & "SELECT * FROM Users_Mod where ModType>0 " & TBWhere
            Case KWDBType.Keys
                If sqlFilter <> "" Then
                    TBWhere = " Where " & sqlFilter
                Else
                    TBWhere = " Order By KeyNo"
                End If
                sSQL = "SELECT * From Keys" & TBWhere
            Case KWDBType.Key_Mod
                If sqlFilter <> "" Then
                    TBWhere = " Where " & sqlFilter
                Else
                    TBWhere = ""
                End If
                sSQL = "SELECT * From Keys_Mod" & TBWhere
            Case KWDBType.KeysBlend
                If sqlFilter <> "" Then
                    TBWhere = " AND " & sqlFilter
                Else
                    TBWhere = ""
                End If
                sSQL = "SELECT * From Keys Where ModType<>5" & TBWhere & _
                    " UNION "
                ' No space is needed before TBWhere, because TBWhere itself starts with " AND ".
                sSQL = sSQL & "SELECT * FROM Keys_Mod where ModType>0" & TBWhere
            Case KWDBType.Groups
                If sqlFilter <> "" Then
                    TBWhere = " Where " & sqlFilter
                Else
                    TBWhere = " Order By GrpNo"
                End If
                sSQL = "SELECT * From Groups" & TBWhere
            Case KWDBType.Groups_Mod
                If sqlFilter <> "" Then
                    TBWhere = " Where " & sqlFilter
                Else
                    TBWhere = ""
                End If
                sSQL = "SELECT * From Groups_Mod" & TBWhere
            Case KWDBType.GroupsBlend
                If sqlFilter <> "" Then
                    TBWhere = " AND " & sqlFilter
                Else
                    TBWhere = ""
                End If
                sSQL = "SELECT * From Groups Where ModType<>5" & TBWhere & _
                    " UNION "
                sSQL = sSQL & "SELECT * FROM Groups_Mod where ModType>0" & TBWhere
            Case KWDBType.TZs
                If sqlFilter <> "" Then
                    TBWhere = " Where " & sqlFilter
                Else
                    TBWhere = ""
                End If
                sSQL = "SELECT * From TimeZones" & TBWhere
            Case KWDBType.TZs_Mod
                If sqlFilter <> "" Then
                    TBWhere = " Where " & sqlFilter
                Else
                    TBWhere = ""
                End If
                sSQL = "SELECT * From TimeZones_Mod" & TBWhere
            Case KWDBType.TZsBlend
                If sqlFilter <> "" Then
                    TBWhere = " AND " & sqlFilter
                Else
                    TBWhere = ""
                End If
                sSQL = "SELECT * From TimeZones Where ModType<>5" & TBWhere & _
                    " UNION "
                sSQL = sSQL & "SELECT * FROM TimeZones_Mod where ModType>0 " & TBWhere
            Case KWDBType.Transactions
                If sqlFilter <> "" Then
                    TBWhere = " Where " & sqlFilter
                Else
                    TBWhere = ""
                End If
                sSQL = "SELECT * From Transactions" & TBWhere
            ' Returns only KeyNo and KeyName from Keys. The filter applies inside the
            ' GroupKeyLists subquery, so "GrpNo=2" lists the keys linked to group 2.
            Case KWDBType.GrpKeyLists
                If sqlFilter <> "" Then
                    TBWhere = " Where " & sqlFilter
                Else
                    TBWhere = ""
                End If
                sSQL = "Select KeyNo, KeyName From Keys WHERE KeyNo In "
                sSQL = sSQL & "(SELECT KeyNo From GroupKeyLists" & TBWhere & ")"
            Case KWDBType.GrpKeyLists_Mod
                If sqlFilter <> "" Then
                    TBWhere = " Where " & sqlFilter
                Else
                    TBWhere = ""
                End If
                sSQL = "Select KeyNo, KeyName From Keys WHERE KeyNo In "
                sSQL = sSQL & "(SELECT KeyNo From GroupKeyLists_Mod" & TBWhere & ")"
            ' The unnamed third column is the literal 0 for keys found through GroupKeyLists_Mod
            ' and 1 for keys found through GroupKeyLists. A key in both lists therefore appears
            ' twice, because the differing literal keeps the rows distinct under UNION.
            Case KWDBType.GrpKeyListsBlend
                If sqlFilter <> "" Then
                    TBWhere = " WHERE " & sqlFilter
                Else
                    TBWhere = ""
                End If
                sSQL = "SELECT KeyNo, KeyName, 0 From Keys where keyno in "
                sSQL = sSQL & "(Select KeyNo from Groupkeylists_Mod " & TBWhere & ") "
                sSQL = sSQL & "UNION select KeyNo, KeyName, 1 From Keys where keyno in "
                sSQL = sSQL & "(Select KeyNo From Groupkeylists " & TBWhere & ")"
            Case KWDBType.Restrictions
                If sqlFilter <> "" Then
                    TBWhere = " Where " & sqlFilter
                Else
                    TBWhere = ""
                End If
                sSQL = "SELECT * From Restrictions" & TBWhere
            Case KWDBType.Restrictions_Mod
                If sqlFilter <> "" Then
                    TBWhere = " Where " & sqlFilter
                Else
                    TBWhere = ""
                End If
                sSQL = "SELECT * From Restrictions_Mod" & TBWhere
            Case KWDBType.RestrictionBlend
                If sqlFilter <> "" Then
                    TBWhere = " AND " & sqlFilter
                Else
                    TBWhere = ""
                End If
                sSQL = "SELECT * From Restrictions Where ModType<>5" & TBWhere & _
                    " UNION "
                sSQL = sSQL & "SELECT * FROM Restrictions_Mod where ModType>0 " & TBWhere
            Case KWDBType.RestNodes
                If sqlFilter <> "" Then
                    TBWhere = " Where " & sqlFilter
                Else
                    TBWhere = ""
                End If
                sSQL = "SELECT * From RestNodes" & TBWhere
            Case KWDBType.RestNodes_Mod
                If sqlFilter <> "" Then
                    TBWhere = " Where " & sqlFilter
                Else
                    TBWhere = ""
                End If
                sSQL = "SELECT * From RestNodes_Mod" & TBWhere
            Case KWDBType.RestNodesBlend
                If sqlFilter <> "" Then
                    TBWhere = " AND " & sqlFilter
                Else
                    TBWhere = ""
                End If
                sSQL = "SELECT * From Restnodes Where ModType<>5" & TBWhere & _
                    " UNION "
                sSQL = sSQL & "SELECT * FROM Restnodes_Mod where ModType>0 " & TBWhere
            ' KeyFlag decides what KeyGrpNo points to: a non-zero flag joins Keys, and zero joins
            ' Groups. Both halves output number, name, KeyFlag, TZNo, DOW and ModType, so the
            ' UNION lines up. The filter is prefixed with "Restrictions.", so "TZNo=3" becomes "
            ' AND Restrictions.TZNo=3". Only the first identifier gets qualified.
            Case KWDBType.RestKeyList
                If sqlFilter <> "" Then
                    TBWhere = " AND Restrictions." & sqlFilter
                Else
                    TBWhere = ""
                End If
                sSQL = "SELECT Keys.KeyNo, Keys.KeyName, Restrictions.KeyFlag, Restrictions.TZNo, "
                sSQL = sSQL & " Restrictions.DOW, Restrictions.ModType "
                sSQL = sSQL & " FROM Restrictions INNER JOIN Keys ON Restrictions.KeyGrpNo = Keys.KeyNo "
                sSQL = sSQL & " WHERE Restrictions.keyflag <>0 " & TBWhere
                sSQL = sSQL & " union "
                sSQL = sSQL & " SELECT Groups.GrpNo, Groups.grpName, Restrictions.KeyFlag, Restrictions.TZNo,"
                sSQL = sSQL & " Restrictions.DOW, Restrictions.ModType"
                sSQL = sSQL & " FROM Restrictions INNER JOIN groups ON Restrictions.KeyGrpNo = groups.grpNo"
                sSQL = sSQL & " WHERE restrictions.Keyflag = 0 " & TBWhere
            ' Three parts over Restrictions_Mod: key rows joined to Keys, group rows joined to
            ' Groups whose ModType is not 5, and group rows joined to Groups_Mod. A group present
            ' in both group tables with identical values collapses into one row under UNION.
            Case KWDBType.RestKeyList_Mod

                If sqlFilter <> "" Then
                    TBWhere = " AND Restrictions_Mod." & sqlFilter
                Else
                    TBWhere = ""
                End If
                sSQL = "SELECT Keys.KeyNo, Keys.KeyName, Restrictions_Mod.KeyFlag, Restrictions_Mod.TZNo, "
                sSQL = sSQL & " Restrictions_Mod.DOW, Restrictions_Mod.ModType "
                sSQL = sSQL & " FROM Restrictions_Mod INNER JOIN Keys ON Restrictions_Mod.KeyGrpNo = Keys.KeyNo "
                sSQL = sSQL & " WHERE Restrictions_Mod.keyflag <>0 " & TBWhere
                sSQL = sSQL & " union "
                sSQL = sSQL & " SELECT Groups.GrpNo, Groups.grpName, Restrictions_Mod.KeyFlag, Restrictions_Mod.TZNo,"
                sSQL = sSQL & " Restrictions_Mod.DOW, Restrictions_Mod.ModType"
                sSQL = sSQL & " FROM Restrictions_Mod INNER JOIN groups ON Restrictions_Mod.KeyGrpNo = groups.grpNo"
                ' The literal 5 is concatenated as text, giving "Groups.ModType<>5" directly
                ' followed by the qualified filter.
                sSQL = sSQL & " WHERE restrictions_Mod.Keyflag = 0 AND Groups.ModType<>" & 5 & TBWhere
                sSQL = sSQL & " union "
                sSQL = sSQL & " SELECT Groups_Mod.GrpNo, Groups_Mod.grpName, Restrictions_Mod.KeyFlag, Restrictions_Mod.TZNo,"
                sSQL = sSQL & " Restrictions_Mod.DOW, Restrictions_Mod.ModType"
                sSQL = sSQL & " FROM Restrictions_Mod INNER JOIN groups_Mod ON Restrictions_Mod.KeyGrpNo = groups_Mod.grpNo"
                sSQL = sSQL & " WHERE restrictions_Mod.Keyflag = 0 " & TBWhere

            Case KWDBType.UserInfo
                ' Precondition: sqlFilter must be non-empty here, because " Where " is emitted
                ' unconditionally.
                sSQL = "Select * From UsersInfo Where " & sqlFilter
            Case KWDBType.BioKWUsers
                ' Both biometric cases ignore sqlFilter and always return every row.
                sSQL = "SELECT * FROM UserBios"
            Case KWDBType.BioKWUsersMod
                sSQL = "SELECT * FROM UserBios_Mod"
            Case KWDBType.KeyAuthorization
                If sqlFilter <> "" Then
                    TBWhere = " Where " & sqlFilter
                Else
                    TBWhere = ""
                End If
                sSQL = "SELECT * From KeyAuthorizations" & TBWhere
            Case KWDBType.StaticDB
                If sqlFilter <> "" Then
                    TBWhere = " Where " & sqlFilter
                Else
                    TBWhere = ""
                End If
                sSQL = "SELECT * From KW_Static" & TBWhere
            Case KWDBType.KeyRingName
                If sqlFilter <> "" Then
                    TBWhere = " Where " & sqlFilter
                Else
                    TBWhere = ""
                End If
                ' DISTINCT collapses repeated KeyNo and KeyRingName pairs, so each key appears
                ' once per ring name.
                sSQL = " SELECT DISTINCT  KeyRingKeys.KeyNo, KeyRingKeys.KeyRingName FROM KeyRingKeys"
                sSQL = sSQL & TBWhere
            Case KWDBType.KeyReservations
                ' The RIGHT JOIN keeps every key, including keys with no reservation, whose
                ' Reservations columns come back null. The filter is applied after the join, and
                ' rows are sorted by key, then RDateOut, then RHrOut.
                sSQL = "SELECT Keys.KeyNo, Keys.KeyName, Reservations.* FROM Reservations "
                sSQL = sSQL & " RIGHT JOIN Keys ON Reservations.RKeyNo = Keys.KeyNo "
                If sqlFilter <> "" Then
                    TBWhere = " Where " & sqlFilter
                Else
                    TBWhere = ""
                End If
                sSQL = sSQL & TBWhere
                sSQL = sSQL & " ORDER BY Keys.KeyNo, Reservations.RDateOut, Reservations.RHrOut"

        End Select
        Return sSQL
    End Function

    ''' <summary>
    ''' Deletes by a raw SQL condition on a single table; no _Mod partner is touched. An empty
    ''' iFilter adds no WHERE clause, so every row of that table is removed. For example, (Keys,
    ''' "KeyNo=12") runs "DELETE FROM Keys WHERE KeyNo=12".
    ''' </summary>
    Public Sub DeleteTableData(ByVal index As KWDBType, ByVal iFilter As String)
        Dim sSQL As String, TBWhere As String

        If iFilter <> "" Then
            TBWhere = " WHERE " & iFilter
        Else
            TBWhere = ""
        End If
        Select Case index
            Case KWDBType.Users
                sSQL = "DELETE FROM Users" & TBWhere
            Case KWDBType.Users_Mod
                sSQL = "DELETE FROM Users_Mod" & TBWhere

            Case KWDBType.RestNodes
                sSQL = "DELETE FROM RestNodes" & TBWhere
            Case KWDBType.RestNodes_Mod
                sSQL = "DELETE FROM RestNodes_Mod" & TBWhere

            Case KWDBType.Restrictions
                sSQL = "DELETE FROM Restrictions" & TBWhere
            Case KWDBType.Restrictions_Mod
                sSQL = "DELETE FROM Restrictions_Mod" & TBWhere

            Case KWDBType.Keys
                sSQL = "DELETE FROM Keys" & TBWhere
            Case KWDBType.Key_Mod
                sSQL = "DELETE FROM Keys_Mod" & TBWhere

            Case KWDBType.Groups
                sSQL = "DELETE FROM Groups" & TBWhere
            Case KWDBType.Groups_Mod
                sSQL = "DELETE FROM Groups_Mod" & TBWhere

            Case KWDBType.GrpKeyLists
                sSQL = "DELETE FROM GroupKeyLists" & TBWhere
            Case KWDBType.GrpKeyLists_Mod
                sSQL = "DELETE FROM GroupKeyLists_Mod" & TBWhere

            Case KWDBType.TZs
                sSQL = "DELETE FROM TimeZones" & TBWhere
            Case KWDBType.TZs_Mod
                sSQL = "DELETE FROM TimeZones_Mod" & TBWhere

            Case KWDBType.UserInfo
                sSQL = "DELETE FROM UsersInfo" & TBWhere
            Case KWDBType.KeyAuthorization
                sSQL = "DELETE FROM KeyAuthorizations" & TBWhere
            Case KWDBType.StaticDB
                sSQL = "DELETE FROM KW_Static" & TBWhere
            Case KWDBType.Transactions
                sSQL = "DELETE FROM Transactions" & TBWhere
                'Biometric
            Case KWDBType.BioKWUsers
                sSQL = "DELETE FROM UserBios" & TBWhere
            Case KWDBType.BioKWUsersMod
                sSQL = "DELETE FROM UserBios_Mod" & TBWhere
            Case KWDBType.KeyReservations
                sSQL = "DELETE FROM Reservations" & TBWhere
        End Select

        ActionExcute(sSQL)
    End Sub

    ''' <summary>
    ''' Deletes by identifier, choosing each table's key column: UserID, UID, RestUID, KeyNo, GrpNo
    ''' or TZNo. A Long argument selects this overload and a String selects the filter overload. For
    ''' example, (Groups_Mod, 7) runs "DELETE FROM Groups_Mod WHERE GrpNo=7".
    ''' </summary>
    Public Sub DeleteTableData(ByVal index As KWDBType, ByVal iID As Long)
        Dim sSQL As String, TBWhere As String

        Select Case index
            Case KWDBType.Users
                TBWhere = " WHERE UserID=" & iID
                sSQL = "DELETE FROM Users" & TBWhere
            Case KWDBType.Users_Mod
                TBWhere = " WHERE UserID=" & iID
                sSQL = "DELETE FROM Users_Mod" & TBWhere

            Case KWDBType.RestNodes
                TBWhere = " WHERE UID=" & iID
                sSQL = "DELETE FROM RestNodes" & TBWhere
            Case KWDBType.RestNodes_Mod
                TBWhere = " WHERE UID=" & iID
                sSQL = "DELETE FROM RestNodes_Mod" & TBWhere

            Case KWDBType.Restrictions
                TBWhere = " WHERE RestUID=" & iID
                sSQL = "DELETE FROM Restrictions" & TBWhere
            Case KWDBType.Restrictions_Mod
                TBWhere = " WHERE RestUID=" & iID
                sSQL = "DELETE FROM Restrictions_Mod" & TBWhere

            Case KWDBType.Keys
                TBWhere = " WHERE KeyNo=" & iID
                sSQL = "DELETE FROM Keys" & TBWhere
            Case KWDBType.Key_Mod
                TBWhere = " WHERE KeyNo=" & iID
                sSQL = "DELETE FROM Keys_Mod" & TBWhere

            Case KWDBType.Groups
                TBWhere = " WHERE GrpNo=" & iID
                sSQL = "DELETE FROM Groups" & TBWhere
            Case KWDBType.Groups_Mod
                TBWhere = " WHERE GrpNo=" & iID
                sSQL = "DELETE FROM Groups_Mod" & TBWhere

            ' GroupKeyLists rows are matched on GrpNo, so one call removes every key link of that
            ' group rather than a single row.
            Case KWDBType.GrpKeyLists
                TBWhere = " WHERE GrpNo=" & iID
                sSQL = "DELETE FROM GroupKeyLists" & TBWhere
            Case KWDBType.GrpKeyLists_Mod
                TBWhere = " WHERE GrpNo=" & iID
                sSQL = "DELETE FROM GroupKeyLists_Mod" & TBWhere

            Case KWDBType.TZs
                TBWhere = " WHERE TZNo=" & iID
                sSQL = "DELETE FROM TimeZones" & TBWhere
            Case KWDBType.TZs_Mod
                TBWhere = " WHERE TZNo=" & iID
                sSQL = "DELETE FROM TimeZones_Mod" & TBWhere
        End Select

        ActionExcute(sSQL)
    End Sub


#End Region

End Class
