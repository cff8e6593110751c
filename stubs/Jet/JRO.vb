' Stand-in for JRO (Microsoft Jet and Replication Objects, COM): JetEngine.CompactDatabase writes a
' compacted copy of a Jet database (an SQLite file) to a new file, which must not exist yet.
Imports System.Data.OleDb
Imports Mono.Data.Sqlite

Namespace Global.JRO

    Public Class JetEngine
        Public Sub CompactDatabase(ByVal SourceConnection As String, ByVal Destconnection As String)
            Using oConnection As SqliteConnection = JetSql.OpenFile(JetSql.DataSource(SourceConnection), True)
                Using oCommand As SqliteCommand = oConnection.CreateCommand()
                    oCommand.CommandText = "VACUUM INTO '" & JetSql.DataSource(Destconnection).Replace("'", "''") & "'"
                    oCommand.ExecuteNonQuery()
                End Using
            End Using
        End Sub
    End Class

End Namespace
