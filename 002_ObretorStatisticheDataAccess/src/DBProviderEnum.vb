''' <summary>
''' Selects an ADO.NET provider; DatabaseManager maps each value to an invariant name.
''' </summary>
Public Enum DBProviderEnum
    Oledb = 1
    Odbc = 2
    Oracle = 3
    SqlServer = 4
    MySql = 5
End Enum
