' Stand-in for System.Data.OleDb.OleDbConnection with the Microsoft.Jet.OLEDB.4.0 provider (Mono's
' OleDb throws NotImplementedException). The .mdb named by "Data Source" is an SQLite database file,
' opened through Mono.Data.Sqlite; the Jet password and Mode are not needed.
Imports System.Data.Common
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Inherits DbConnection

        ''' <summary>The open SQLite connection to the file; Nothing while closed.</summary>
        Friend oSqlite As SqliteConnection

        Public Overrides Property ConnectionString As String = ""

        Public Overrides ReadOnly Property Database As String
            Get
                Return ""
            End Get
        End Property

        Public Overrides ReadOnly Property DataSource As String
            Get
                Return JetSql.DataSource(ConnectionString)
            End Get
        End Property

        Public Overrides ReadOnly Property ServerVersion As String
            Get
                Return "04.00.0000"
            End Get
        End Property

        Public Overrides ReadOnly Property State As ConnectionState
            Get
                If oSqlite Is Nothing Then Return ConnectionState.Closed
                Return oSqlite.State
            End Get
        End Property

        ''' <summary>Like Jet, fails when the file does not exist.</summary>
        Public Overrides Sub Open()
            If State = ConnectionState.Open Then Throw New InvalidOperationException("The connection is already open.")
            Close()
            oSqlite = JetSql.OpenFile(DataSource, True)
        End Sub

        Public Overrides Sub Close()
            If oSqlite IsNot Nothing Then
                oSqlite.Dispose()
                oSqlite = Nothing
            End If
        End Sub

        Public Overrides Sub ChangeDatabase(ByVal databaseName As String)
            Throw New NotSupportedException("A Jet connection has one database.")
        End Sub

        Protected Overrides Function BeginDbTransaction(ByVal isolationLevel As IsolationLevel) As DbTransaction
            Return oSqlite.BeginTransaction(isolationLevel)
        End Function

        Protected Overrides Function CreateDbCommand() As DbCommand
            Return New OleDbCommand("", Me)
        End Function

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then Close()
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace
