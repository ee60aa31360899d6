''' <summary>
''' Wraps one ADO.NET connection behind a provider-independent factory. A provider invariant name
''' resolves a DbProviderFactory, which then makes the connection, commands, parameters and
''' adapters. Calls must run in this order: construct with a provider, Open, execute, then Close or
''' Dispose. Each Exec method throws DatabaseAccessException unless the shared connection is open.
''' Each execution builds a fresh command on that one connection, optionally bound to the caller's
''' transaction, and rewraps provider errors with the query or procedure name. A separate
''' accumulator collects column/value pairs and turns them into one INSERT statement.
''' </summary>
Public Class DatabaseManager
    Implements IDisposable

    Private _connectionString As String
    Public Property ConnectionString() As String
        Get
            Return _connectionString
        End Get
        Set(ByVal value As String)
            ' Stored trimmed, so surrounding whitespace never reaches the provider; the value must
            ' not be Nothing, since Trim is called on it.
            _connectionString = value.Trim
        End Set
    End Property

    Private _providerName As String
    Public Property ProviderName() As String
        Get
            Return _providerName
        End Get
        Set(ByVal value As String)
            _providerName = value.Trim
            ' A blank name leaves any previous factory in place. A non-blank name resolves the
            ' factory at once, so an unregistered provider fails here with
            ' FactoryNotCreatedException.
            If _providerName <> "" Then
                createFactory()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Assigned only by createFactory. Each command, parameter and adapter is produced by it, so it
    ''' must match the provider the connection string is written for.
    ''' </summary>
    Private dbFactory As Data.Common.DbProviderFactory
    Private _conn As Data.Common.DbConnection
    ''' <summary>
    ''' Nothing before the first Open and again after Close, which disposes and drops the
    ''' connection.
    ''' </summary>
    Public ReadOnly Property GetDBConnection() As Data.Common.DbConnection
        Get
            Return _conn
        End Get
    End Property

    ''' <summary>
    ''' Makes the disposing branch run only on the first Dispose call.
    ''' </summary>
    Private disposedValue As Boolean = False        ' Per rilevare chiamate ridondanti

    ''' <summary>
    ''' Decides how AddDynamicQueryField formats a value: Numerico is inserted verbatim, anything
    ''' else is quoted as a string literal.
    ''' </summary>
    Public Enum FieldType
        Numerico = 1
        Stringa = 2
    End Enum

    ''' <summary>
    ''' Leaves the provider and connection string unset; ProviderName must be assigned before Open
    ''' or any call that needs the factory.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
    'constructor che accetta il connection string
    Public Sub New(ByVal connStr As String)
        MyBase.New()
        ConnectionString = connStr
    End Sub
    'constructor that accepts connection string and provider name
    Public Sub New(ByVal connStr As String, ByVal provider As String)
        MyBase.New()
        ConnectionString = connStr
        ProviderName = provider
        ' The setter skips a blank name, so this call is what turns a blank provider into
        ' FactoryNotCreatedException.
        createFactory()
    End Sub
    'constructor that accepts connection string and enum provider type
    Public Sub New(ByVal connStr As String, ByVal provider As DBProviderEnum)
        MyBase.New()
        ConnectionString = connStr
        ' An enum value outside the mapped cases yields "", so the following createFactory throws
        ' FactoryNotCreatedException.
        ProviderName = getProviderNameFromEnum(provider)
        createFactory()
    End Sub

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Only the first call with disposing True closes and disposes the connection; later calls
        ' find disposedValue already set and do nothing.
        If Not Me.disposedValue Then
            If disposing Then
                dbFactory = Nothing
                If _conn IsNot Nothing Then
                    If _conn.State = ConnectionState.Open Then
                        _conn.Close()
                    End If
                    _conn.Dispose()
                End If
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Questo codice è aggiunto da Visual Basic per implementare in modo corretto il modello Disposable.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Non modificare questo codice. Inserire il codice di pulitura in Dispose(ByVal disposing As Boolean).
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    ''' <summary>
    ''' Resolves dbFactory from ProviderName through DbProviderFactories. An unset name compares
    ''' equal to "" in VB, so it fails like a blank one. Both that error and a lookup failure for an
    ''' unregistered name are rethrown as FactoryNotCreatedException carrying the full inner text.
    ''' Returns 1 once resolved.
    ''' </summary>
    Private Function createFactory() As Integer
        Try
            If ProviderName = "" Then
                Throw New Obretor.Statistiche.DataAccess.FactoryNotCreatedException(My.Resources.msgProviderNameEmpty)
            Else
                dbFactory = Data.Common.DbProviderFactories.GetFactory(ProviderName)
                If dbFactory Is Nothing Then
                    Return -1
                Else
                    Return 1
                End If
            End If
        Catch ex As Exception
            Throw New Obretor.Statistiche.DataAccess.FactoryNotCreatedException(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Maps each DBProviderEnum member to the invariant name used by
    ''' DbProviderFactories.GetFactory; the MySql name resolves only where that provider is
    ''' registered on the machine.
    ''' </summary>
    Private Function getProviderNameFromEnum(ByVal type As DBProviderEnum) As String
        Select Case type

            Case DBProviderEnum.Odbc
                Return "System.Data.Odbc"

            Case DBProviderEnum.Oledb
                Return "System.Data.OleDb"

            Case DBProviderEnum.Oracle
                Return "System.Data.OracleClient"

            Case DBProviderEnum.SqlServer
                Return "System.Data.SqlClient"

            Case DBProviderEnum.MySql
                Return "MySql.Data.MySqlClient"

            Case Else
                Return ""

        End Select
    End Function

    ''' <summary>
    ''' Lists the providers registered on the machine, one row each, including the invariant name
    ''' that ProviderName expects.
    ''' </summary>
    Public Shared Function GetProviders() As DataTable
        Return Data.Common.DbProviderFactories.GetFactoryClasses
    End Function

    ''' <summary>
    ''' Creates the connection lazily on the first call from dbFactory and ConnectionString, then
    ''' opens it if it is not open, so repeated calls do no harm. A connection string changed after
    ''' the first Open takes effect only once Close has dropped the connection. Each failure,
    ''' including a missing factory or an empty connection string, is rethrown as
    ''' DatabaseOpenException holding the full inner exception text.
    ''' </summary>
    Public Sub Open()
        Try
            If _conn Is Nothing Then
                ' Nothing compares equal to "" in VB, so a connection string that was never
                ' assigned also lands here.
                If ConnectionString = "" Then
                    Throw New DatabaseOpenException(My.Resources.msgConnectionStringEmpty)
                Else
                    _conn = dbFactory.CreateConnection
                    _conn.ConnectionString = ConnectionString
                End If
            End If
            If _conn.State <> ConnectionState.Open Then
                _conn.Open()
            End If
        Catch ex As Exception
            Throw New DatabaseOpenException(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Closes, disposes and forgets the connection, so the next Open builds a new one from the
    ''' current ConnectionString; without a connection it does nothing.
    ''' </summary>
    Public Sub Close()
        Try
            If _conn IsNot Nothing Then
                _conn.Close()
                _conn.Dispose()
                _conn = Nothing
            End If
        Catch ex As Exception
            Throw New DatabaseCloseException(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Returns a blank provider-specific parameter; throws FactoryNotCreatedException if no
    ''' provider was resolved.
    ''' </summary>
    Public Function CreateParameter() As Data.Common.DbParameter
        If dbFactory Is Nothing Then
            Throw New FactoryNotCreatedException
        End If
        Return dbFactory.CreateParameter
    End Function

    ''' <summary>
    ''' The value is always assigned as a String, whatever the type of the target column.
    ''' </summary>
    Public Function CreateParameter(ByVal nome As String, ByVal valore As String) As Data.Common.DbParameter
        Dim dbParam As Data.Common.DbParameter = Nothing
        If dbFactory Is Nothing Then
            Throw New FactoryNotCreatedException
        End If
        dbParam = dbFactory.CreateParameter
        dbParam.ParameterName = nome
        dbParam.Value = valore
        Return dbParam
    End Function

    ''' <summary>
    ''' Starts a transaction on the open connection. The caller owns it: it must pass it to the
    ''' overloads that take trans and commit or roll it back itself.
    ''' </summary>
    Public Function CreateTransaction() As System.Data.Common.DbTransaction
        If dbFactory Is Nothing Then
            Throw New FactoryNotCreatedException
        End If
        ' Needs both a resolved factory and an open connection; DatabaseAccessException carries no
        ' message.
        If _conn Is Nothing OrElse _conn.State <> ConnectionState.Open Then
            Throw New DatabaseAccessException
        Else
            Return _conn.BeginTransaction()
        End If
    End Function

    ''' <summary>
    ''' Runs the query and hands back the reader on the shared connection; the caller owns the
    ''' reader and must close it.
    ''' </summary>
    Public Function ExecQueryReader(ByVal query As String) As Data.Common.DbDataReader
        Dim dbComm As Data.Common.DbCommand = Nothing
        ' Same guard as in each Exec method: the connection must have been opened by Open and not
        ' closed since.
        If _conn Is Nothing OrElse _conn.State <> ConnectionState.Open Then
            Throw New DatabaseAccessException
        End If
        Try
            dbComm = dbFactory.CreateCommand
            dbComm.CommandText = query
            dbComm.Connection = _conn
            Return dbComm.ExecuteReader()
        Catch ex As Exception
            ' The wrapped message starts with the query text and ends with the full inner
            ' exception text.
            Throw New DatabaseExecQueryException(query, ex.ToString)
        Finally
            If dbComm IsNot Nothing Then dbComm.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Returns the affected-row count the provider reports.
    ''' </summary>
    Public Function ExecNonQuery(ByVal query As String) As Integer
        Dim dbComm As Data.Common.DbCommand = Nothing
        If _conn Is Nothing OrElse _conn.State <> ConnectionState.Open Then
            Throw New DatabaseAccessException
        End If
        Try
            dbComm = dbFactory.CreateCommand
            dbComm.CommandText = query
            dbComm.Connection = _conn
            Return dbComm.ExecuteNonQuery()
        Catch ex As Exception
            Throw New DatabaseExecQueryException(query, ex.ToString)
        Finally
            If dbComm IsNot Nothing Then dbComm.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Parameters are added in array order; with positional placeholders such as the ODBC "?", that
    ''' order must match the placeholders in the query.
    ''' </summary>
    Public Function ExecNonQuery(ByVal query As String, ByVal paramList() As Data.Common.DbParameter) As Integer
        Dim dbComm As Data.Common.DbCommand = Nothing
        If _conn Is Nothing OrElse _conn.State <> ConnectionState.Open Then
            Throw New DatabaseAccessException
        End If
        Try
            dbComm = dbFactory.CreateCommand
            dbComm.CommandText = query
            dbComm.Connection = _conn
            For Each p As Data.Common.DbParameter In paramList
                dbComm.Parameters.Add(p)
            Next
            Return dbComm.ExecuteNonQuery()
        Catch ex As Exception
            Throw New DatabaseExecQueryException(query, ex.ToString)
        Finally
            If dbComm IsNot Nothing Then dbComm.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Binds the command to the caller's transaction; committing or rolling back is left to the
    ''' caller.
    ''' </summary>
    Public Function ExecNonQuery(ByVal query As String, ByVal trans As Data.Common.DbTransaction) As Integer
        Dim dbComm As Data.Common.DbCommand = Nothing
        If _conn Is Nothing OrElse _conn.State <> ConnectionState.Open Then
            Throw New DatabaseAccessException
        End If
        Try
            dbComm = dbFactory.CreateCommand
            dbComm.CommandText = query
            dbComm.Connection = _conn
            dbComm.Transaction = trans
            Return dbComm.ExecuteNonQuery()
        Catch ex As Exception
            Throw New DatabaseExecQueryException(query, ex.ToString)
        Finally
            If dbComm IsNot Nothing Then dbComm.Dispose()
        End Try
    End Function

    Public Function ExecNonQuery(ByVal query As String, ByVal paramList() As Data.Common.DbParameter, ByVal trans As Data.Common.DbTransaction) As Integer
        Dim dbComm As Data.Common.DbCommand = Nothing
        If _conn Is Nothing OrElse _conn.State <> ConnectionState.Open Then
            Throw New DatabaseAccessException
        End If
        Try
            dbComm = dbFactory.CreateCommand
            dbComm.CommandText = query
            dbComm.Connection = _conn
            dbComm.Transaction = trans
            For Each p As Data.Common.DbParameter In paramList
                dbComm.Parameters.Add(p)
            Next
            Return dbComm.ExecuteNonQuery()
        Catch ex As Exception
            Throw New DatabaseExecQueryException(query, ex.ToString)
        Finally
            If dbComm IsNot Nothing Then dbComm.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Runs every statement inside one internal transaction, so either all of them commit or the
    ''' first failure rolls back the earlier ones. Blank or whitespace-only entries are skipped:
    ''' {"UPDATE ...", " ", "DELETE ..."} runs two commands. Returns 1 on success whatever the
    ''' count, not rows affected.
    ''' </summary>
    Public Function ExecNonQueries(ByVal query() As String) As Integer
        Dim dbComm As Data.Common.DbCommand = Nothing
        Dim dbTrans As Data.Common.DbTransaction = Nothing
        If _conn Is Nothing OrElse _conn.State <> ConnectionState.Open Then
            Throw New DatabaseAccessException
        End If
        Try
            dbTrans = _conn.BeginTransaction
            For Each q As String In query
                If q.Trim <> "" Then
                    dbComm = dbFactory.CreateCommand
                    dbComm.CommandText = q
                    dbComm.Connection = _conn
                    dbComm.Transaction = dbTrans
                    dbComm.ExecuteNonQuery()
                    dbComm.Dispose()
                End If
            Next
            dbTrans.Commit()
            Return 1
        Catch ex As Exception
            ' Rollback undoes the statements already run; the wrapped exception holds only the
            ' inner error text, not the query that failed.
            If dbTrans IsNot Nothing Then dbTrans.Rollback()
            Throw New DatabaseExecQueryException(ex.ToString)
        Finally
            If dbComm IsNot Nothing Then dbComm.Dispose()
            If dbTrans IsNot Nothing Then dbTrans.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Same loop as the overload above, but inside the caller's transaction. Nothing is committed
    ''' or rolled back here, so after a failure the caller must roll back.
    ''' </summary>
    Public Function ExecNonQueries(ByVal query() As String, ByVal trans As Data.Common.DbTransaction) As Integer
        Dim dbComm As Data.Common.DbCommand = Nothing
        If _conn Is Nothing OrElse _conn.State <> ConnectionState.Open Then
            Throw New DatabaseAccessException
        End If
        Try
            For Each q As String In query
                If q.Trim <> "" Then
                    dbComm = dbFactory.CreateCommand
                    dbComm.CommandText = q
                    dbComm.Connection = _conn
                    dbComm.Transaction = trans
                    dbComm.ExecuteNonQuery()
                    dbComm.Dispose()
                End If
            Next
            Return 1
        Catch ex As Exception
            Throw New DatabaseExecQueryException(ex.ToString)
        Finally
            If dbComm IsNot Nothing Then dbComm.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Replaces dbTable with a new DataTable that the provider's adapter fills, and returns the
    ''' number of rows loaded, so 0 means an empty result.
    ''' </summary>
    Public Function ExecQueryTable(ByVal query As String, ByRef dbTable As DataTable) As Integer
        Dim dbComm As Data.Common.DbCommand = Nothing
        Dim dbAdapter As Data.Common.DbDataAdapter = Nothing
        If _conn Is Nothing OrElse _conn.State <> ConnectionState.Open Then
            Throw New DatabaseAccessException
        End If
        Try
            dbComm = dbFactory.CreateCommand
            dbComm.CommandText = query
            dbComm.Connection = _conn
            dbAdapter = dbFactory.CreateDataAdapter
            dbTable = New DataTable
            dbAdapter.SelectCommand = dbComm
            Return dbAdapter.Fill(dbTable)
        Catch ex As Exception
            Throw New DatabaseExecQueryException(query, ex.ToString)
        Finally
            If dbComm IsNot Nothing Then dbComm.Dispose()
            If dbAdapter IsNot Nothing Then dbAdapter.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Reads only the first column of the first row. On an empty result it sets dbValue to Nothing
    ''' and returns 0, otherwise it returns 1. A SQL NULL in that cell comes back as DBNull.Value
    ''' with a return of 1. For example, "SELECT COUNT(*) FROM t" returns 1 with the count in
    ''' dbValue.
    ''' </summary>
    Public Function ExecQueryValue(ByVal query As String, ByRef dbValue As Object) As Integer
        Dim dbComm As Data.Common.DbCommand = Nothing
        Dim reader As Data.Common.DbDataReader = Nothing
        If _conn Is Nothing OrElse _conn.State <> ConnectionState.Open Then
            Throw New DatabaseAccessException
        End If
        Try
            dbComm = dbFactory.CreateCommand
            dbComm.CommandText = query
            dbComm.Connection = _conn
            reader = dbComm.ExecuteReader
            reader.Read()
            Dim nRet As Integer
            ' Checked after Read: an empty result leaves HasRows False, and in every other case
            ' Read has positioned the first row for GetValue.
            If Not reader.HasRows Then
                dbValue = Nothing
                nRet = 0
            Else
                dbValue = reader.GetValue(0)
                nRet = 1
            End If
            ' The reader is closed before returning, which frees the connection for the next
            ' command.
            reader.Close()
            Return nRet
        Catch ex As Exception
            Throw New DatabaseExecQueryException(query, ex.ToString)
        Finally
            If dbComm IsNot Nothing Then dbComm.Dispose()
            If reader IsNot Nothing Then reader.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Same as the overload above, but the command runs within the caller's transaction.
    ''' </summary>
    Public Function ExecQueryValue(ByVal query As String, ByRef dbValue As Object, ByVal trans As Data.Common.DbTransaction) As Integer
        Dim dbComm As Data.Common.DbCommand = Nothing
        Dim reader As Data.Common.DbDataReader = Nothing
        If _conn Is Nothing OrElse _conn.State <> ConnectionState.Open Then
            Throw New DatabaseAccessException
        End If
        Try
            dbComm = dbFactory.CreateCommand
            dbComm.CommandText = query
            dbComm.Connection = _conn
            dbComm.Transaction = trans
            reader = dbComm.ExecuteReader
            reader.Read()
            Dim nRet As Integer
            If Not reader.HasRows Then
                dbValue = Nothing
                nRet = 0
            Else
                dbValue = reader.GetValue(0)
                nRet = 1
            End If
            reader.Close()
            Return nRet
        Catch ex As Exception
            Throw New DatabaseExecQueryException(query, ex.ToString)
        Finally
            If dbComm IsNot Nothing Then dbComm.Dispose()
            If reader IsNot Nothing Then reader.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' CommandType StoredProcedure makes the provider treat CommandText as a procedure name;
    ''' returns the affected-row count the provider reports.
    ''' </summary>
    Public Function ExecStored(ByVal storedName As String) As Integer
        Dim dbComm As Data.Common.DbCommand = Nothing
        If _conn Is Nothing OrElse _conn.State <> ConnectionState.Open Then
            Throw New DatabaseAccessException
        End If
        Try
            dbComm = dbFactory.CreateCommand
            dbComm.CommandType = CommandType.StoredProcedure
            dbComm.CommandText = storedName
            dbComm.Connection = _conn
            Return dbComm.ExecuteNonQuery
        Catch ex As Exception
            ' The wrapped message starts with the procedure name, then the inner exception text.
            Throw New DatabaseExecStoredException(storedName, ex.ToString)
        Finally
            If dbComm IsNot Nothing Then dbComm.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Parameters are added in array order and must match the procedure's parameters as the
    ''' provider binds them.
    ''' </summary>
    Public Function ExecStored(ByVal storedName As String, ByVal paramList() As Data.Common.DbParameter) As Integer
        Dim dbComm As Data.Common.DbCommand = Nothing
        If _conn Is Nothing OrElse _conn.State <> ConnectionState.Open Then
            Throw New DatabaseAccessException
        End If
        Try
            dbComm = dbFactory.CreateCommand
            dbComm.CommandType = CommandType.StoredProcedure
            dbComm.CommandText = storedName
            dbComm.Connection = _conn
            For Each p As Data.Common.DbParameter In paramList
                dbComm.Parameters.Add(p)
            Next
            Return dbComm.ExecuteNonQuery
        Catch ex As Exception
            Throw New DatabaseExecStoredException(storedName, ex.ToString)
        Finally
            If dbComm IsNot Nothing Then dbComm.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Stored-procedure counterpart of ExecQueryTable: dbTable is always replaced, and the return
    ''' value is the number of rows loaded.
    ''' </summary>
    Public Function ExecStoredTable(ByVal storedName As String, ByRef dbTable As DataTable) As Integer
        Dim dbComm As Data.Common.DbCommand = Nothing
        Dim dbAdapter As Data.Common.DbDataAdapter = Nothing
        If _conn Is Nothing OrElse _conn.State <> ConnectionState.Open Then
            Throw New DatabaseAccessException
        End If
        Try
            dbComm = dbFactory.CreateCommand
            dbComm.CommandType = CommandType.StoredProcedure
            dbComm.CommandText = storedName
            dbComm.Connection = _conn
            dbAdapter = dbFactory.CreateDataAdapter
            dbTable = New DataTable
            dbAdapter.SelectCommand = dbComm
            Return dbAdapter.Fill(dbTable)
        Catch ex As Exception
            Throw New DatabaseExecStoredException(storedName, ex.ToString)
        Finally
            If dbComm IsNot Nothing Then dbComm.Dispose()
            If dbAdapter IsNot Nothing Then dbAdapter.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Parameters are attached before the adapter takes over the command as its SelectCommand.
    ''' </summary>
    Public Function ExecStoredTable(ByVal storedName As String, ByVal paramList() As Data.Common.DbParameter, ByRef dbTable As DataTable) As Integer
        Dim dbComm As Data.Common.DbCommand = Nothing
        Dim dbAdapter As Data.Common.DbDataAdapter = Nothing
        If _conn Is Nothing OrElse _conn.State <> ConnectionState.Open Then
            Throw New DatabaseAccessException
        End If
        Try
            dbComm = dbFactory.CreateCommand
            dbComm.CommandType = CommandType.StoredProcedure
            dbComm.CommandText = storedName
            dbComm.Connection = _conn
            For Each p As Data.Common.DbParameter In paramList
                dbComm.Parameters.Add(p)
            Next
            dbAdapter = dbFactory.CreateDataAdapter
            dbTable = New DataTable
            dbAdapter.SelectCommand = dbComm
            Return dbAdapter.Fill(dbTable)
        Catch ex As Exception
            Throw New DatabaseExecStoredException(storedName, ex.ToString)
        Finally
            If dbComm IsNot Nothing Then dbComm.Dispose()
            If dbAdapter IsNot Nothing Then dbAdapter.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Stored-procedure counterpart of ExecQueryValue: first column of the first row, or Nothing
    ''' and 0 on an empty result.
    ''' </summary>
    Public Function ExecStoredValue(ByVal storedName As String, ByRef dbValue As Object) As Integer
        Dim dbComm As Data.Common.DbCommand = Nothing
        Dim reader As Data.Common.DbDataReader = Nothing
        If _conn Is Nothing OrElse _conn.State <> ConnectionState.Open Then
            Throw New DatabaseAccessException
        End If
        Try
            dbComm = dbFactory.CreateCommand
            dbComm.CommandType = CommandType.StoredProcedure
            dbComm.CommandText = storedName
            dbComm.Connection = _conn
            reader = dbComm.ExecuteReader
            reader.Read()
            Dim nRet As Integer
            If Not reader.HasRows Then
                dbValue = Nothing
                nRet = 0
            Else
                dbValue = reader.GetValue(0)
                nRet = 1
            End If
            reader.Close()
            Return nRet
        Catch ex As Exception
            Throw New DatabaseExecStoredException(storedName, ex.ToString)
        Finally
            If dbComm IsNot Nothing Then dbComm.Dispose()
            If reader IsNot Nothing Then reader.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Same as the overload above, with the parameters added in array order before execution.
    ''' </summary>
    Public Function ExecStoredValue(ByVal storedName As String, ByVal paramList() As Data.Common.DbParameter, ByRef dbValue As Object) As Integer
        Dim dbComm As Data.Common.DbCommand = Nothing
        Dim reader As Data.Common.DbDataReader = Nothing
        If _conn Is Nothing OrElse _conn.State <> ConnectionState.Open Then
            Throw New DatabaseAccessException
        End If
        Try
            dbComm = dbFactory.CreateCommand
            dbComm.CommandType = CommandType.StoredProcedure
            dbComm.CommandText = storedName
            dbComm.Connection = _conn
            For Each p As Data.Common.DbParameter In paramList
                dbComm.Parameters.Add(p)
            Next
            reader = dbComm.ExecuteReader
            reader.Read()
            Dim nRet As Integer
            If Not reader.HasRows Then
                dbValue = Nothing
                nRet = 0
            Else
                dbValue = reader.GetValue(0)
                nRet = 1
            End If
            reader.Close()
            Return nRet
        Catch ex As Exception
            Throw New DatabaseExecStoredException(storedName, ex.ToString)
        Finally
            If dbComm IsNot Nothing Then dbComm.Dispose()
            If reader IsNot Nothing Then reader.Dispose()
        End Try
    End Function

#Region "Dynamic Query Fields"
    ''' <summary>
    ''' One pending column of the generated INSERT; Valore already holds the SQL literal text,
    ''' formatted when the field was added.
    ''' </summary>
    Friend Class DynamicQueryField
        Public Campo As String
        Public Valore As String
        Public Tipo As FieldType
    End Class
    ''' <summary>
    ''' Created by the first AddDynamicQueryField and reset to Nothing by CreaDynamicInsertQuery, so
    ''' the fields belong to exactly one generated statement.
    ''' </summary>
    Private _dynamicQueryFieldsList As List(Of DynamicQueryField)
    ''' <summary>
    ''' Appends a column/value pair in call order. Numerico values go in as given, so they must
    ''' already be valid SQL number text. Any other type is wrapped in single quotes with embedded
    ''' quotes doubled: O'Brien becomes 'O''Brien'.
    ''' </summary>
    Public Sub AddDynamicQueryField(ByVal Campo As String, ByVal Valore As String, ByVal Tipo As FieldType)
        Dim f As New DynamicQueryField
        f.Campo = Campo
        f.Tipo = Tipo
        Select Case Tipo
            Case FieldType.Numerico
                f.Valore = Valore
            Case Else
                f.Valore = "'" + Valore.Replace("'", "''") + "'"
        End Select
        If _dynamicQueryFieldsList Is Nothing Then
            _dynamicQueryFieldsList = New List(Of DynamicQueryField)
        End If
        _dynamicQueryFieldsList.Add(f)
    End Sub
    ''' <summary>
    ''' Needs at least one AddDynamicQueryField since the last build, because the list is Nothing
    ''' otherwise. For example, fields (COD, Numerico, "5") and (DES, Stringa, "O'Brien") produce
    ''' INSERT INTO t (COD,DES) VALUES (5,'O''Brien'). The string is only returned; running it is up
    ''' to the caller.
    ''' </summary>
    Public Function CreaDynamicInsertQuery(ByVal tableName As String) As String
        Dim q As String
        Dim cols As String = ""
        Dim vals As String = ""
        For Each df As DynamicQueryField In _dynamicQueryFieldsList
            cols = cols + df.Campo + ","
            vals = vals + df.Valore + ","
        Next
        ' Drops the single trailing comma that the loop leaves after the last column and value.
        If cols.EndsWith(",") Then cols = cols.Remove(cols.Length - 1, 1)
        If vals.EndsWith(",") Then vals = vals.Remove(vals.Length - 1, 1)
        q = "INSERT INTO " + tableName + " "
        q = q + "(" + cols + ") VALUES (" + vals + ")"
        ' Clears and releases the list, so the next insert starts with no fields.
        _dynamicQueryFieldsList.Clear()
        _dynamicQueryFieldsList = Nothing
        Return q
    End Function
#End Region

End Class
