' Stand-in for the Jet / Access OLE DB provider (Windows only; Mono does not implement OleDb):
' an ADO.NET provider over Mono.Data.Sqlite, registered under the invariant name
' "System.Data.OleDb" in the configuration of Mono runs. The .mdb files are SQLite databases.
Imports System.Data
Imports System.Data.Common
Imports System.IO
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Statistiche.Stubs.Jet

    Public NotInheritable Class JetProviderFactory
        Inherits DbProviderFactory

        Public Shared ReadOnly Instance As New JetProviderFactory

        Public Overrides Function CreateConnection() As DbConnection
            Return New JetConnection
        End Function
        Public Overrides Function CreateCommand() As DbCommand
            Return New JetCommand
        End Function
        Public Overrides Function CreateParameter() As DbParameter
            ' Parameters are SqliteParameter objects, so any OleDbType a caller expects to set has
            ' no counterpart here.
            Return New SqliteParameter
        End Function
        Public Overrides Function CreateDataAdapter() As DbDataAdapter
            Return New JetDataAdapter
        End Function
        Public Overrides Function CreateCommandBuilder() As DbCommandBuilder
            Return New JetCommandBuilder
        End Function
    End Class

    Public Class JetConnection
        Inherits DbConnection

        Friend ReadOnly Inner As New SqliteConnection
        Private _connectionString As String = ""

        ''' <summary>
        ''' Takes Data Source only from the Jet connection string; backslashes become "/" and the
        ''' file is found whatever the case of its name. A missing file fails on Open, as in Jet.
        ''' </summary>
        Public Overrides Property ConnectionString As String
            Get
                Return _connectionString
            End Get
            Set(value As String)
                _connectionString = value
                Dim builder As New DbConnectionStringBuilder With {.ConnectionString = value}
                ' Only Data Source is read; Provider, a database password and every other Jet key
                ' are ignored, so a protected .mdb opens without its password.
                Dim dataSource As String = CStr(builder("Data Source")).Replace("\"c, "/"c)
                Dim folder As String = Path.GetDirectoryName(dataSource)
                If Directory.Exists(folder) Then
                    For Each candidate As String In Directory.GetFiles(folder)
                        If String.Equals(Path.GetFileName(candidate), Path.GetFileName(dataSource), StringComparison.OrdinalIgnoreCase) Then dataSource = candidate
                    Next
                End If
                Inner.ConnectionString = "Data Source=" & dataSource & ";FailIfMissing=True"
            End Set
        End Property

        Public Overrides ReadOnly Property Database As String
            Get
                Return Inner.Database
            End Get
        End Property
        Public Overrides ReadOnly Property DataSource As String
            Get
                Return Inner.DataSource
            End Get
        End Property
        Public Overrides ReadOnly Property ServerVersion As String
            Get
                Return Inner.ServerVersion
            End Get
        End Property
        Public Overrides ReadOnly Property State As ConnectionState
            Get
                Return Inner.State
            End Get
        End Property
        Protected Overrides ReadOnly Property DbProviderFactory As DbProviderFactory
            Get
                Return JetProviderFactory.Instance
            End Get
        End Property

        Public Overrides Sub Open()
            Inner.Open()
        End Sub
        Public Overrides Sub Close()
            Inner.Close()
        End Sub
        Public Overrides Sub ChangeDatabase(databaseName As String)
            Inner.ChangeDatabase(databaseName)
        End Sub
        Public Overrides Function GetSchema(collectionName As String, restrictionValues() As String) As DataTable
            Return Inner.GetSchema(collectionName, restrictionValues)
        End Function
        ''' <summary>
        ''' The requested isolation level is dropped and SQLite's default transaction is begun,
        ''' while an OleDb connection passes the level on to the provider.
        ''' </summary>
        Protected Overrides Function BeginDbTransaction(isolationLevel As IsolationLevel) As DbTransaction
            Return Inner.BeginTransaction()
        End Function
        Protected Overrides Function CreateDbCommand() As DbCommand
            Return New JetCommand With {.Connection = Me}
        End Function
        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then Inner.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

    Public Class JetCommand
        Inherits DbCommand

        Private ReadOnly _inner As New SqliteCommand
        Private _connection As JetConnection

        ''' <summary>Jet names the table of an index to drop; SQLite does not.</summary>
        Public Overrides Property CommandText As String
            Get
                Return _inner.CommandText
            End Get
            Set(value As String)
                ' Only a text that is nothing but DROP INDEX name ON table is rewritten, e.g.
                ' "DROP INDEX ix ON T" becomes "DROP INDEX ix"; any other Jet-only SQL reaches
                ' SQLite unchanged.
                _inner.CommandText = Regex.Replace(value, "^\s*(DROP\s+INDEX\s+\S+)\s+ON\s+\S+\s*$", "$1", RegexOptions.IgnoreCase)
            End Set
        End Property
        Public Overrides Property CommandTimeout As Integer
            Get
                Return _inner.CommandTimeout
            End Get
            Set(value As Integer)
                _inner.CommandTimeout = value
            End Set
        End Property
        Public Overrides Property CommandType As CommandType
            Get
                Return _inner.CommandType
            End Get
            Set(value As CommandType)
                _inner.CommandType = value
            End Set
        End Property
        Public Overrides Property DesignTimeVisible As Boolean
        Public Overrides Property UpdatedRowSource As UpdateRowSource
            Get
                Return _inner.UpdatedRowSource
            End Get
            Set(value As UpdateRowSource)
                _inner.UpdatedRowSource = value
            End Set
        End Property
        Protected Overrides Property DbConnection As DbConnection
            Get
                Return _connection
            End Get
            Set(value As DbConnection)
                _connection = CType(value, JetConnection)
                _inner.Connection = If(_connection Is Nothing, Nothing, _connection.Inner)
            End Set
        End Property
        Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
            Get
                Return _inner.Parameters
            End Get
        End Property
        Protected Overrides Property DbTransaction As DbTransaction
            Get
                Return _inner.Transaction
            End Get
            Set(value As DbTransaction)
                _inner.Transaction = CType(value, SqliteTransaction)
            End Set
        End Property

        Public Overrides Sub Cancel()
            _inner.Cancel()
        End Sub
        Public Overrides Sub Prepare()
            _inner.Prepare()
        End Sub
        Public Overrides Function ExecuteNonQuery() As Integer
            Return _inner.ExecuteNonQuery()
        End Function
        Public Overrides Function ExecuteScalar() As Object
            Return _inner.ExecuteScalar()
        End Function
        Protected Overrides Function CreateDbParameter() As DbParameter
            Return _inner.CreateParameter()
        End Function
        Protected Overrides Function ExecuteDbDataReader(behavior As CommandBehavior) As DbDataReader
            Return _inner.ExecuteReader(behavior)
        End Function
        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then _inner.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

    Public Class JetDataAdapter
        Inherits DbDataAdapter

        Public Event RowUpdating As EventHandler(Of RowUpdatingEventArgs)

        Protected Overrides Sub OnRowUpdating(value As RowUpdatingEventArgs)
            RaiseEvent RowUpdating(Me, value)
        End Sub
    End Class

    ''' <summary>Builds the adapter's INSERT, UPDATE and DELETE from its SELECT.</summary>
    Public Class JetCommandBuilder
        Inherits DbCommandBuilder

        ''' <summary>Nothing to add: SQLite binds each parameter by the type of its value.</summary>
        Protected Overrides Sub ApplyParameterInfo(parameter As DbParameter, row As DataRow, statementType As StatementType, whereClause As Boolean)
        End Sub
        Protected Overrides Function GetParameterName(parameterOrdinal As Integer) As String
            Return "@p" & parameterOrdinal
        End Function
        Protected Overrides Function GetParameterName(parameterName As String) As String
            Return "@" & parameterName
        End Function
        Protected Overrides Function GetParameterPlaceholder(parameterOrdinal As Integer) As String
            Return "@p" & parameterOrdinal
        End Function
        Protected Overrides Sub SetRowUpdatingHandler(adapter As DbDataAdapter)
            If adapter Is DataAdapter Then
                RemoveHandler CType(adapter, JetDataAdapter).RowUpdating, AddressOf OnAdapterRowUpdating
            Else
                AddHandler CType(adapter, JetDataAdapter).RowUpdating, AddressOf OnAdapterRowUpdating
            End If
        End Sub
        Private Sub OnAdapterRowUpdating(sender As Object, e As RowUpdatingEventArgs)
            RowUpdatingHandler(e)
        End Sub
    End Class

End Namespace
