' Stand-in for System.Data.OleDb.OleDbCommand, OleDbParameter and OleDbParameterCollection with the
' Jet provider: the command text is Jet SQL with "?" markers, matched to the parameters by position
' (their names are not used, as in OleDb). Each execution hands the SQL, turned into SQLite's
' dialect by JetSql, and the values to a Mono.Data.Sqlite command on the connection's file.
Imports System.Data.Common
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    ''' <summary>
    ''' Parameters and command text are held here and copied into a new SQLite command at every
    ''' execution, so a change made between executions takes effect on the next one. Only each
    ''' parameter's Value reaches SQLite.
    ''' </summary>
    Public Class OleDbCommand
        Inherits DbCommand

        Private oConnection As OleDbConnection
        Private ReadOnly oParameters As New OleDbParameterCollection

        Public Sub New()
        End Sub

        Public Sub New(ByVal cmdText As String, ByVal connection As OleDbConnection)
            CommandText = cmdText
            oConnection = connection
        End Sub

        Public Overrides Property CommandText As String = ""

        ''' <summary>
        ''' This is kept but never handed to the SQLite command, so unlike OleDb, no execution here
        ''' times out.
        ''' </summary>
        Public Overrides Property CommandTimeout As Integer = 30

        ''' <summary>
        ''' Nothing here reads this, so every command runs as SQL text, whereas OleDb also runs
        ''' StoredProcedure and TableDirect commands.
        ''' </summary>
        Public Overrides Property CommandType As CommandType = CommandType.Text

        Public Shadows Property Connection As OleDbConnection
            Get
                Return oConnection
            End Get
            Set(ByVal value As OleDbConnection)
                oConnection = value
            End Set
        End Property

        Protected Overrides Property DbConnection As DbConnection
            Get
                Return oConnection
            End Get
            Set(ByVal value As DbConnection)
                oConnection = CType(value, OleDbConnection)
            End Set
        End Property

        Public Shadows ReadOnly Property Parameters As OleDbParameterCollection
            Get
                Return oParameters
            End Get
        End Property

        Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
            Get
                Return oParameters
            End Get
        End Property

        Protected Overrides Property DbTransaction As DbTransaction

        Public Overrides Property DesignTimeVisible As Boolean = True

        Public Overrides Property UpdatedRowSource As UpdateRowSource = UpdateRowSource.Both

        ''' <summary>Each execution runs to its end before returning, so there is nothing to stop.</summary>
        Public Overrides Sub Cancel()
        End Sub

        ''' <summary>SQLite prepares the statement at each execution.</summary>
        Public Overrides Sub Prepare()
        End Sub

        Protected Overrides Function CreateDbParameter() As DbParameter
            Return New OleDbParameter
        End Function

        Public Overrides Function ExecuteNonQuery() As Integer
            Using oCommand As SqliteCommand = NewSqliteCommand()
                Return oCommand.ExecuteNonQuery()
            End Using
        End Function

        Public Overrides Function ExecuteScalar() As Object
            Using oCommand As SqliteCommand = NewSqliteCommand()
                Return oCommand.ExecuteScalar()
            End Using
        End Function

        Public Shadows Function ExecuteReader() As OleDbDataReader
            Return ExecuteReader(CommandBehavior.Default)
        End Function

        Public Shadows Function ExecuteReader(ByVal behavior As CommandBehavior) As OleDbDataReader
            Dim oCommand As SqliteCommand = NewSqliteCommand()
            Return New OleDbDataReader(oCommand.ExecuteReader(behavior), oCommand)
        End Function

        Protected Overrides Function ExecuteDbDataReader(ByVal behavior As CommandBehavior) As DbDataReader
            Return ExecuteReader(behavior)
        End Function

        ''' <summary>The SQLite command for one execution: Jet SQL turned into SQLite's, values by position.</summary>
        Private Function NewSqliteCommand() As SqliteCommand
            Dim oCommand As SqliteCommand
            Dim oParameter As OleDbParameter

            If oConnection Is Nothing OrElse oConnection.State <> ConnectionState.Open Then
                Throw New InvalidOperationException("The command needs an open connection.")
            End If
            oCommand = oConnection.oSqlite.CreateCommand()
            oCommand.CommandText = JetSql.ToSqlite(CommandText)
            For Each oParameter In oParameters
                oCommand.Parameters.Add(New SqliteParameter With {.Value = JetSql.ToSqliteValue(oParameter.Value)})
            Next
            Return oCommand
        End Function
    End Class

    Public Class OleDbParameter
        Inherits DbParameter

        Public Sub New()
        End Sub

        Public Sub New(ByVal name As String, ByVal value As Object)
            ParameterName = name
            Me.Value = value
        End Sub

        ''' <summary>
        ''' DbType, Size and Direction are kept but never reach SQLite, so an output parameter gets
        ''' no value back, unlike OleDb.
        ''' </summary>
        Public Overrides Property DbType As DbType = DbType.Object
        Public Overrides Property Direction As ParameterDirection = ParameterDirection.Input
        Public Overrides Property IsNullable As Boolean
        Public Overrides Property ParameterName As String = ""
        Public Overrides Property Size As Integer
        Public Overrides Property SourceColumn As String = ""
        Public Overrides Property SourceColumnNullMapping As Boolean
        Public Overrides Property SourceVersion As DataRowVersion = DataRowVersion.Current
        Public Overrides Property Value As Object

        Public Overrides Sub ResetDbType()
            DbType = DbType.Object
        End Sub
    End Class

    Public Class OleDbParameterCollection
        Inherits DbParameterCollection

        Private ReadOnly oList As New List(Of OleDbParameter)

        Public Function AddWithValue(ByVal parameterName As String, ByVal value As Object) As OleDbParameter
            Return Add(New OleDbParameter(parameterName, value))
        End Function

        Public Overloads Function Add(ByVal parameterName As String, ByVal value As Object) As OleDbParameter
            Return Add(New OleDbParameter(parameterName, value))
        End Function

        ''' <summary>
        ''' Nothing is accepted and held here, and it fails only at the next execution, whereas
        ''' OleDb throws ArgumentNullException when it is added.
        ''' </summary>
        Public Overloads Function Add(ByVal value As OleDbParameter) As OleDbParameter
            oList.Add(value)
            Return value
        End Function

        Public Overloads Overrides Function Add(ByVal value As Object) As Integer
            oList.Add(CType(value, OleDbParameter))
            Return oList.Count - 1
        End Function

        Public Overrides Sub AddRange(ByVal values As Array)
            Dim oValue As Object
            For Each oValue In values
                Add(oValue)
            Next
        End Sub

        Public Overrides Sub Clear()
            oList.Clear()
        End Sub

        Public Overloads Overrides Function Contains(ByVal value As Object) As Boolean
            Return IndexOf(value) >= 0
        End Function

        Public Overloads Overrides Function Contains(ByVal value As String) As Boolean
            Return IndexOf(value) >= 0
        End Function

        Public Overrides Sub CopyTo(ByVal array As Array, ByVal index As Integer)
            CType(oList, ICollection).CopyTo(array, index)
        End Sub

        Public Overrides ReadOnly Property Count As Integer
            Get
                Return oList.Count
            End Get
        End Property

        Public Overrides ReadOnly Property SyncRoot As Object
            Get
                Return CType(oList, ICollection).SyncRoot
            End Get
        End Property

        Public Overrides Function GetEnumerator() As IEnumerator
            Return oList.GetEnumerator()
        End Function

        Protected Overloads Overrides Function GetParameter(ByVal index As Integer) As DbParameter
            Return oList(index)
        End Function

        Protected Overloads Overrides Function GetParameter(ByVal parameterName As String) As DbParameter
            Return oList(IndexOf(parameterName))
        End Function

        Public Overloads Overrides Function IndexOf(ByVal value As Object) As Integer
            Return oList.IndexOf(TryCast(value, OleDbParameter))
        End Function

        Public Overloads Overrides Function IndexOf(ByVal parameterName As String) As Integer
            Return oList.FindIndex(Function(p) String.Equals(p.ParameterName, parameterName, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Overrides Sub Insert(ByVal index As Integer, ByVal value As Object)
            oList.Insert(index, CType(value, OleDbParameter))
        End Sub

        Public Overrides Sub Remove(ByVal value As Object)
            oList.Remove(CType(value, OleDbParameter))
        End Sub

        Public Overloads Overrides Sub RemoveAt(ByVal index As Integer)
            oList.RemoveAt(index)
        End Sub

        Public Overloads Overrides Sub RemoveAt(ByVal parameterName As String)
            oList.RemoveAt(IndexOf(parameterName))
        End Sub

        Protected Overloads Overrides Sub SetParameter(ByVal index As Integer, ByVal value As DbParameter)
            oList(index) = CType(value, OleDbParameter)
        End Sub

        Protected Overloads Overrides Sub SetParameter(ByVal parameterName As String, ByVal value As DbParameter)
            oList(IndexOf(parameterName)) = CType(value, OleDbParameter)
        End Sub
    End Class

End Namespace
