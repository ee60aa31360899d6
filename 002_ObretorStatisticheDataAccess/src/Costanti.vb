''' <summary>
''' Holds the names of the managed tables, grouped by area, and the two data-root paths.
''' Common.GetConnectionString appends a table name after the company folder. It uses
''' OBRETOR_SERVER_DATA when the machine is named SERVERNT, and OBRETOR_LOCAL_DRIVE when
''' BaseDAO.PercorsoDati is blank. Both paths end with a backslash, so the company folder can be
''' appended directly.
''' </summary>
Public Class Costanti

#Region "Tabelle Gestite"

    'tabelle della gestione Giacenze
    Friend Const TABLE_JCOIANA As String = "jcoiana"
    Friend Const TABLE_JMASPOS As String = "JMASPOS"
    Friend Const TABLE_MASUTE As String = "MASUTE"

    'tabelle del Controllo di Gestione
    Friend Const TABLE_JTOPSET As String = "jtopset"
    Friend Const TABLE_JTOPSER As String = "jtopser"
    Friend Const TABLE_JTOPDIS As String = "jtopdis"

    'tabelle della gestione ARTCOST
    Friend Const TABLE_JAVESTA As String = "javesta"
    Friend Const TABLE_JAVECSO As String = "javecso"
    Friend Const TABLE_JAVECDE As String = "javecde"
    Friend Const TABLE_JAVERDV As String = "javerdv"

    'tabelle della gestione PARTITARIO
    Friend Const TABLE_JTOPPET As String = "jtoppet"
    Friend Const TABLE_JTOPCAT As String = "jtopcat"
    Friend Const TABLE_JTOPCAR As String = "jtopcar"
    Friend Const TABLE_JTOPPAT As String = "jtoppat"
    Friend Const TABLE_JTOPPAR As String = "jtoppar"

#End Region

#Region "Drives"

    Friend Const OBRETOR_LOCAL_DRIVE As String = "W:\"
    Friend Const OBRETOR_SERVER_DATA As String = "E:\OBRETOR\DATI06A\"

#End Region

End Class
