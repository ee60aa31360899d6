''' <summary>
''' One value box of a filter row: the masked text box, the button beside it (calendar or search)
''' and a combo in the same place for Combo filters.
''' </summary>
Public Class DG_TextFiltro

    ''' <summary>
    ''' Raised with DG_Button as sender, so the handler reaches this control's DG_Text through
    ''' sender.Parent.
    ''' </summary>
    Public Event DG_BottoneFiltro_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    Private Sub DG_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DG_Button.Click
        RaiseEvent DG_BottoneFiltro_Click(sender, e)
    End Sub

End Class
