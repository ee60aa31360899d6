''' <summary>
''' Date picker of the Data filters. With DG_RicercaDate set, the picked day is left as dd/MM/yy in
''' DG_VariabiliComuni.ValoreDelCampoDiRicerca and the dialog closes.
''' </summary>
Public Class FormCalendario

    Public DG_RicercaDate As Boolean = False

    Private Sub Calendario_DateSelected(ByVal sender As Object, ByVal e As System.Windows.Forms.DateRangeEventArgs) Handles Calendario.DateSelected
        If DG_RicercaDate Then
            DG_VariabiliComuni.ValoreDelCampoDiRicerca = e.Start.ToString("dd/MM/yy", Globalization.CultureInfo.InvariantCulture)
            Me.Close()
        End If
    End Sub

End Class
