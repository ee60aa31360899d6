''' <summary>
''' Exception types that DatabaseManager throws to wrap provider and state errors. Each one
''' separates a failing stage: factory creation, open, close, access without an open connection,
''' query execution and stored-procedure execution. Most of them forward their message to Exception.
''' </summary>
Public Class FactoryNotCreatedException
    Inherits Exception
    Sub New()
        MyBase.New()
    End Sub
    Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class

Public Class DatabaseOpenException
    Inherits Exception
    Sub New()
        MyBase.New()
    End Sub
    Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class

Public Class DatabaseAccessException
    Inherits Exception
End Class

Public Class DatabaseCloseException
    Inherits Exception
    Sub New()
        MyBase.New()
    End Sub
    Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class

Public Class DatabaseExecQueryException
    Inherits Exception
    Sub New()
        MyBase.New()
    End Sub
    Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
    ''' <summary>
    ''' The message puts the query text first, then a blank line, then "Inner Exception: " and the
    ''' wrapped text.
    ''' </summary>
    Sub New(ByVal query As String, ByVal message As String)
        MyBase.New(query + vbCrLf + vbCrLf + "Inner Exception: " + message)
    End Sub
End Class

Public Class DatabaseExecStoredException
    Inherits Exception
    Sub New()
        MyBase.New()
    End Sub
    Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
    Sub New(ByVal storedName As String, ByVal message As String)
        MyBase.New(storedName + vbCrLf + vbCrLf + "Inner Exception: " + message)
    End Sub
End Class
