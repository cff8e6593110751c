' Stand-in for ADOX (Microsoft ADO Ext. for DDL and Security, COM) as KeyPro uses it with the Jet
' provider: Catalog.Create makes a new .mdb (an SQLite database file), Tables.Append creates a table
' from its appended columns, Keys.Append gives a table its primary key. Text columns compare without
' regard to case, as Jet's do; an Autoincrement column is an AutoNumber key.
Imports System.Data.OleDb
Imports System.Linq
Imports Mono.Data.Sqlite

Namespace Global.ADOX

    Public Enum DataTypeEnum
        adSmallInt = 2
        adInteger = 3
        adWChar = 130
        adVarWChar = 202
        adLongVarBinary = 205
    End Enum

    Public Enum KeyTypeEnum
        adKeyPrimary = 1
    End Enum

    Public Class Catalog
        Private oConnection As SqliteConnection
        Public ReadOnly Property Tables As New Tables(Me)

        ''' <summary>Creates the database file named by the connection string's Data Source.</summary>
        Public Sub Create(ByVal ConnectString As String)
            Dim sPath As String = JetSql.DataSource(ConnectString)
            If IO.File.Exists(sPath) Then Throw New IO.IOException("Database already exists: " & sPath)
            oConnection = JetSql.OpenFile(sPath, False)
        End Sub

        ''' <summary>Set to Nothing to release the file.</summary>
        Public Property ActiveConnection As Object
            Get
                Return oConnection
            End Get
            Set(ByVal value As Object)
                If value Is Nothing AndAlso oConnection IsNot Nothing Then oConnection.Dispose()
                oConnection = CType(value, SqliteConnection)
            End Set
        End Property

        Friend Sub Execute(ByVal iSQL As String)
            Using oCommand As SqliteCommand = oConnection.CreateCommand()
                oCommand.CommandText = iSQL
                oCommand.ExecuteNonQuery()
            End Using
        End Sub
    End Class

    Public Class Tables
        Private ReadOnly oCatalog As Catalog
        Private ReadOnly oList As New List(Of Table)

        Friend Sub New(ByVal iCatalog As Catalog)
            oCatalog = iCatalog
        End Sub

        Default Public ReadOnly Property Item(ByVal Name As String) As Table
            Get
                Return oList.Find(Function(t) String.Equals(t.Name, Name, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property

        Public Sub Append(ByVal Item As Table)
            Item.ParentCatalog = oCatalog
            oCatalog.Execute(Item.CreateSQL(Item.Name))
            oList.Add(Item)
        End Sub

        ''' <summary>Every Append is written to the file at once, so the list already matches it.</summary>
        Public Sub Refresh()
        End Sub
    End Class

    Public Class Table
        Public Property Name As String = ""
        Public Property ParentCatalog As Catalog
        Public ReadOnly Property Columns As New Columns
        Public ReadOnly Property Keys As New Keys(Me)

        ''' <summary>The CREATE TABLE for the columns and primary key held now.</summary>
        Friend Function CreateSQL(ByVal iName As String) As String
            Dim sParts As New List(Of String)
            Dim sAutoColumn As String = ""
            Dim sKeyColumns As String = ""
            Dim oColumn As Column
            Dim oKey As Key

            For Each oColumn In Columns
                If True.Equals(oColumn.Properties("Autoincrement").Value) Then
                    sAutoColumn = oColumn.Name
                    sParts.Add("[" & oColumn.Name & "] INTEGER PRIMARY KEY AUTOINCREMENT")
                Else
                    sParts.Add("[" & oColumn.Name & "] " & oColumn.SqlType())
                End If
            Next
            For Each oKey In Keys
                If oKey.Type = KeyTypeEnum.adKeyPrimary Then
                    sKeyColumns = String.Join(",", oKey.Columns.Select(Function(c) "[" & c.Name & "]"))
                End If
            Next
            If sKeyColumns <> "" AndAlso sKeyColumns <> "[" & sAutoColumn & "]" Then
                sParts.Add("PRIMARY KEY (" & sKeyColumns & ")")
            End If
            Return "CREATE TABLE [" & iName & "] (" & String.Join(", ", sParts) & ")"
        End Function
    End Class

    Public Class Columns
        Inherits List(Of Column)

        Public Overloads Sub Append(ByVal Item As String, Optional ByVal Type As DataTypeEnum = DataTypeEnum.adVarWChar, Optional ByVal DefinedSize As Integer = 0)
            Add(New Column With {.Name = Item, .Type = Type, .DefinedSize = DefinedSize})
        End Sub

        Default Public Overloads ReadOnly Property Item(ByVal Name As String) As Column
            Get
                Return Find(Function(c) String.Equals(c.Name, Name, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property
    End Class

    Public Class Column
        Public Property Name As String = ""
        Public Property Type As DataTypeEnum
        Public Property DefinedSize As Integer
        Public ReadOnly Property Properties As New Properties

        Friend Function SqlType() As String
            Select Case Type
                Case DataTypeEnum.adSmallInt
                    Return "SMALLINT"
                Case DataTypeEnum.adInteger
                    Return "INT"
                Case DataTypeEnum.adLongVarBinary
                    Return "LONGBINARY"
                Case Else
                    Return "TEXT(" & If(DefinedSize > 0, DefinedSize, 255) & ") COLLATE NOCASE"
            End Select
        End Function
    End Class

    ''' <summary>A column's provider properties by name ("Autoincrement").</summary>
    Public Class Properties
        Private ReadOnly oList As New Dictionary(Of String, [Property])(StringComparer.OrdinalIgnoreCase)

        Default Public ReadOnly Property Item(ByVal Name As String) As [Property]
            Get
                If Not oList.ContainsKey(Name) Then oList(Name) = New [Property] With {.Name = Name}
                Return oList(Name)
            End Get
        End Property
    End Class

    Public Class [Property]
        Public Property Name As String = ""
        Public Property Value As Object
    End Class

    Public Class Keys
        Inherits List(Of Key)
        Private ReadOnly oTable As Table

        Friend Sub New(ByVal iTable As Table)
            oTable = iTable
        End Sub

        ''' <summary>
        ''' On a table already in the file, the table is made again with the key and its rows
        ''' copied over, as SQLite cannot add a key to an existing table.
        ''' </summary>
        Public Overloads Sub Append(ByVal Item As Key, Optional ByVal Type As KeyTypeEnum = KeyTypeEnum.adKeyPrimary)
            Item.Type = Type
            Add(Item)
            If oTable.ParentCatalog IsNot Nothing AndAlso oTable.ParentCatalog.Tables(oTable.Name) Is oTable Then
                With oTable.ParentCatalog
                    .Execute(oTable.CreateSQL(oTable.Name & "_new"))
                    .Execute("INSERT INTO [" & oTable.Name & "_new] SELECT * FROM [" & oTable.Name & "]")
                    .Execute("DROP TABLE [" & oTable.Name & "]")
                    .Execute("ALTER TABLE [" & oTable.Name & "_new] RENAME TO [" & oTable.Name & "]")
                End With
            End If
        End Sub
    End Class

    Public Class Key
        Public Property Name As String = ""
        Public Property Type As KeyTypeEnum = KeyTypeEnum.adKeyPrimary
        Public ReadOnly Property Columns As New Columns
    End Class

End Namespace
