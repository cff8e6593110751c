' Stand-in for the Microsoft Jet 4.0 database engine (Access .mdb files) behind System.Data.OleDb,
' ADOX and JRO: the part of Jet's own ways that the callers rely on. An .mdb (.rpt, .Bak) file is an
' SQLite database file here, reached through Mono.Data.Sqlite. This class turns a Jet connection
' string into the file's path, Jet SQL into SQLite SQL and .NET values into what Jet would store.
Imports System.Globalization
Imports System.Text
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Friend NotInheritable Class JetSql

        ''' <summary>Jet's zero day: a Date with only a time is stored on 12/30/1899.</summary>
        Private Shared ReadOnly mJetZeroDay As New DateTime(1899, 12, 30)

        ''' <summary>
        ''' The file named by "Data Source=" in a Jet connection string; Provider, Mode and the Jet
        ''' password are not needed. "\" in the path becomes the local separator.
        ''' </summary>
        Public Shared Function DataSource(ByVal iConnectionString As String) As String
            Dim sPart As String
            Dim iEq As Integer

            For Each sPart In (iConnectionString & "").Split(";"c)
                iEq = sPart.IndexOf("="c)
                If iEq > 0 AndAlso String.Equals(sPart.Substring(0, iEq).Trim(), "Data Source", StringComparison.OrdinalIgnoreCase) Then
                    Return sPart.Substring(iEq + 1).Trim().Replace("\"c, IO.Path.DirectorySeparatorChar)
                End If
            Next
            Return ""
        End Function

        ''' <summary>
        ''' Opens the database file. Jet opens only an existing file (iMustExist); Catalog.Create
        ''' makes a new one.
        ''' </summary>
        Public Shared Function OpenFile(ByVal iPath As String, ByVal iMustExist As Boolean) As SqliteConnection
            Dim oConnection As New SqliteConnection("Data Source=" & iPath & ";FailIfMissing=" & iMustExist.ToString())
            oConnection.Open()
            Return oConnection
        End Function

        ''' <summary>
        ''' Jet SQL to SQLite SQL: "DELETE * FROM" loses the "*", and each #date#, #time# or
        ''' #date time# literal (month first, as Jet reads it) becomes the text a Date is stored as.
        ''' Text between single quotes is left alone.
        ''' </summary>
        Public Shared Function ToSqlite(ByVal iSQL As String) As String
            Dim sSQL As String = Regex.Replace(iSQL & "", "^\s*DELETE\s+\*\s+FROM\b", "DELETE FROM", RegexOptions.IgnoreCase)
            Dim sbOut As New StringBuilder
            Dim i As Integer = 0
            Dim iEnd As Integer
            Dim dLiteral As DateTime

            Do While i < sSQL.Length
                iEnd = -1
                If sSQL(i) = "'"c Then
                    iEnd = sSQL.IndexOf("'"c, i + 1)
                    If iEnd < 0 Then iEnd = sSQL.Length - 1
                    sbOut.Append(sSQL, i, iEnd - i + 1)
                ElseIf sSQL(i) = "#"c Then
                    iEnd = sSQL.IndexOf("#"c, i + 1)
                    If iEnd > 0 AndAlso DateTime.TryParse(sSQL.Substring(i + 1, iEnd - i - 1), CultureInfo.InvariantCulture, DateTimeStyles.NoCurrentDateDefault, dLiteral) Then
                        sbOut.Append(" '").Append(DateText(dLiteral)).Append("' ")
                    Else
                        iEnd = -1
                    End If
                End If
                If iEnd < 0 Then
                    sbOut.Append(sSQL(i))
                    i += 1
                Else
                    i = iEnd + 1
                End If
            Loop
            Return sbOut.ToString()
        End Function

        ''' <summary>
        ''' A parameter value as Jet stores it: True is -1, a Date is its text (time-only Dates on
        ''' the zero day, whole seconds).
        ''' </summary>
        Public Shared Function ToSqliteValue(ByVal iValue As Object) As Object
            If TypeOf iValue Is Boolean Then Return If(CBool(iValue), -1, 0)
            If TypeOf iValue Is DateTime Then Return DateText(CDate(iValue))
            Return iValue
        End Function

        Private Shared Function DateText(ByVal iDate As DateTime) As String
            If iDate.Date = DateTime.MinValue Then iDate = mJetZeroDay.Add(iDate.TimeOfDay)
            Return iDate.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
        End Function
    End Class

End Namespace
