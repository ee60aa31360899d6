
''' <summary>
''' Keeps a process-wide cache of DatabaseManager instances keyed by azienda and table. Derived DAOs
''' reuse one ODBC instance per pair rather than building one per query. An entry is created on the
''' first request and stays in the shared Hashtable until CloseAllConnections closes, disposes and
''' removes every entry.
''' </summary>
Public Class BaseDAO

#Region " DATA MEMBERS "

    ''' <summary>
    ''' One DatabaseManager per azienda and table name, shared by every derived DAO in the process.
    ''' </summary>
    Protected Shared connTable As New System.Collections.Hashtable

#End Region

#Region " STATIC VARIABLES "

    Private Shared _percorsoDati As String = ""

#End Region

#Region " PUBLIC PROPERTIES "
    Public Shared Property PercorsoDati() As String
        Get
            Return _percorsoDati
        End Get
        Set(ByVal value As String)
            _percorsoDati = value
        End Set
    End Property
#End Region


#Region "ConnectionManagement"
    ''' <summary>
    ''' The first instance stored under a key wins; a later call with the same key is ignored, not
    ''' replaced.
    ''' </summary>
    Protected Shared Sub InsertConnection(ByVal dbConn As DatabaseManager, ByVal tableName As String)
        If connTable.ContainsKey(tableName) = False Then
            connTable.Add(tableName, dbConn)
        End If
    End Sub

    Protected Shared Function GetConnection(ByVal tableName As String, ByVal azienda As String) As DatabaseManager
        Dim db As DatabaseManager = Nothing

        ' The connection string is built only on the first request for a table of an azienda;
        ' later calls get the cached instance.
        If connTable.ContainsKey(azienda & "\" & tableName) = False Then
            ' The key joins azienda and table with a backslash, so azienda 01 and table jcoiana
            ' give 01\jcoiana.
            db = New DatabaseManager(Common.GetConnectionString(azienda, tableName), DBProviderEnum.Odbc)
            InsertConnection(db, azienda & "\" & tableName)
        Else
            db = CType(connTable(azienda & "\" & tableName), DatabaseManager)
        End If

        Return db
    End Function
    ''' <summary>
    ''' Reports only whether a cache entry exists; it neither creates nor opens a connection.
    ''' </summary>
    Protected Shared Function IsConnectionCreated(ByVal tableName As String, ByVal azienda As String) As Boolean
        If connTable.ContainsKey(azienda & "\" & tableName) = False Then
            Return False
        Else
            Return True
        End If
    End Function

    Public Shared Sub CloseAllConnections()
        Dim db As DatabaseManager
        ' The array is sized to the key count; an empty cache gives upper bound -1, and the loop
        ' does nothing.
        Dim arrConnName(connTable.Keys.Count - 1) As String

        ' The keys are copied first because removing entries while enumerating the Hashtable's
        ' Keys would throw.
        connTable.Keys.CopyTo(arrConnName, 0)

        Dim myConnName As String
        For Each myConnName In arrConnName
            db = CType(connTable(myConnName), DatabaseManager)
            ' Removing the entry before closing means a later GetConnection builds a fresh
            ' instance instead of returning a disposed one.
            connTable.Remove(myConnName)
            If db IsNot Nothing Then
                db.Close()
                db.Dispose()
            End If
        Next
    End Sub
#End Region
End Class
