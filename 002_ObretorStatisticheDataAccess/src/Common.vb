Public Class Common

    ''' <summary>
    ''' Builds a driver connection string whose dbq is data folder, then azienda, then
    ''' tableName, with code page 1252. Example: folder X:\Data, azienda A01 and table jtopset
    ''' give dbq=X:\Data\A01\jtopset.
    ''' </summary>
    Friend Shared Function GetConnectionString(ByVal azienda As String, ByVal tableName As String) As String
        Dim connectionString As String = "Driver={Prologue CRITERIA driver 32bit};" & _
                                         "uid=<DB_USER>;" & _
                                         "pwd=<DB_PASSWORD>;" & _
                                         "dbq="
        '1 - sul server dovrà essere forzato a E:\OBRETOR\DATI06A
        '2 - in locale (prima sul Server c'era la Ditta) al momento è W:\
        If My.Computer.Name.ToUpper = "SERVERNT" Then
            'quando la macchina dove gira il codice è SERVERNT, il percorso dati deve essere forzato
            connectionString = connectionString + Costanti.OBRETOR_SERVER_DATA
        Else
            If BaseDAO.PercorsoDati.Trim = "" Then
                connectionString = connectionString + Costanti.OBRETOR_LOCAL_DRIVE
            Else
                connectionString = connectionString + BaseDAO.PercorsoDati.Trim
                ' Only the configured folder can lack a trailing backslash; both constants
                ' already end with one.
                If Not connectionString.EndsWith("\") Then connectionString = connectionString + "\"
            End If
        End If
        connectionString = connectionString + azienda + "\"
        connectionString = connectionString + tableName
        connectionString = connectionString + ";codepage=1252"
        Return connectionString
    End Function

End Class
