
''' <summary>
''' Looks up a record in table jcoiana of one azienda by anakey, through the connection cached in
''' BaseDAO, and returns an empty string when nothing matches.
''' </summary>
Public Class AnagraficheDAO
    Inherits BaseDAO

    Public Shared Function Anagrafica_GetName(ByVal azienda As String, ByVal key As String) As String
        Dim nRows As Integer
        Dim db As DatabaseManager = Nothing
        Dim obj As Object = Nothing

        db = GetConnection("jcoiana", azienda)
        db.Open()

        ' Doubling single quotes keeps the key inside the SQL literal: O'Neil becomes 'O''Neil'.
        nRows = db.ExecQueryValue("SELECT ananom FROM jcoiana WHERE anakey ='" + Replace(key, "'", "''") + "'", obj)

        If nRows > 0 AndAlso obj IsNot Nothing Then
            Return obj.ToString().Trim()
        End If

        Return ""
    End Function

    Public Shared Function Anagrafica_GetDescription(ByVal azienda As String, ByVal key As String) As String
        Dim nRows As Integer
        Dim db As DatabaseManager = Nothing
        Dim tab As DataTable = Nothing

        db = GetConnection("jcoiana", azienda)
        db.Open()

        nRows = db.ExecQueryTable("SELECT ananom, anacit, anaprv FROM jcoiana WHERE anakey ='" + Replace(key, "'", "''") + "'", tab)

        ' Any of these checks returns early, so the row indexing below only runs on a non-empty
        ' table.
        If nRows <= 0 OrElse tab Is Nothing OrElse tab.Rows.Count = 0 Then
            Return ""
        End If

        ' Only the first row is used, and each field is trimmed before joining, e.g. "ROSSI ",
        ' "MILANO", "MI" gives "ROSSI - MILANO - MI".
        Return tab.Rows(0)("ananom").ToString().Trim & " - " & tab.Rows(0)("anacit").ToString().Trim & " - " & tab.Rows(0)("anaprv").ToString().Trim

    End Function
End Class
