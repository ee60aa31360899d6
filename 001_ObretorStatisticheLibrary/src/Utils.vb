' Checks and parses date filter text in the exact form dd/MM/yy using the invariant culture. Both
' functions treat blank text and the bare "/  /" pattern as no date.
Imports System.Globalization
Imports Obretor.Net.Tools.SDK.Core.ExtensionMethods

''' <summary>
''' Being MustInherit with a private constructor, the class can't be instantiated and is used only
''' through its shared members.
''' </summary>
Public MustInherit Class Utils

    Private Sub New()

    End Sub

#Region "Other Functions"

    ''' <summary>
    ''' Check if the date in the datefilter is a valid date
    ''' </summary>
    Public Shared Function IsDateFromFilterValid(ByVal sourceDate As String) As Boolean

        sourceDate = sourceDate.Trim()

        If sourceDate.IsNullOrWhitespaces() OrElse sourceDate = "/  /" Then
            Return True
        End If

        Dim result As DateTime

        ' The day and month each need two digits. For example, "05/03/24" passes, while "5/3/24"
        ' fails.
        If Not DateTime.TryParseExact(sourceDate, "dd/MM/yy", CultureInfo.InvariantCulture, DateTimeStyles.None, result) Then
            Return False

        End If

        Return True

    End Function

    ''' <summary>
    ''' Returns Nothing both for an empty filter and for unparsable text. Use IsDateFromFilterValid
    ''' to tell the two cases apart.
    ''' </summary>
    Public Shared Function GetDateFromFilter(ByVal sourceDate As String) As Date?

        sourceDate = sourceDate.Trim()

        If sourceDate.IsNullOrWhitespaces() OrElse sourceDate = "/  /" Then
            Return Nothing
        End If

        Dim result As DateTime

        If Not DateTime.TryParseExact(sourceDate, "dd/MM/yy",
                              CultureInfo.InvariantCulture,
                              DateTimeStyles.None,
                              result) Then
            Return Nothing
        End If

        Return result

    End Function

#End Region
End Class
