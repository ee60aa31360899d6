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

    ''' <summary>
    ''' The value chosen in the combo of a Combo filter is the box's value, which getFiltro reads.
    ''' </summary>
    Private Sub DG_Combo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DG_Combo.SelectedIndexChanged
        DG_Text.Text = DG_Combo.Text
    End Sub

    ''' <summary>
    ''' The value box. A box left empty stays empty when its mask is removed: Mono carries the free
    ''' positions of the previous mask over as prompt characters ("__/__/__").
    ''' </summary>
    Public Class TestoFiltro
        Inherits MaskedTextBox

        Public Shadows Property Mask() As String
            Get
                Return MyBase.Mask
            End Get
            Set(ByVal value As String)
                Dim vuoto As Boolean = Not Text.Any(AddressOf Char.IsLetterOrDigit)
                MyBase.Mask = value
                If vuoto AndAlso value = "" Then Text = ""
            End Set
        End Property
    End Class

End Class
