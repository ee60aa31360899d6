' A filter picker: the DG_Cmb_Filtro selection is matched by NomeFiltro against the
' StrutturaFiltro entries in DG_Array_Filtri, and the two filter inputs are then set up for that
' filter's type. The caller must fill DG_Array_Filtri before the selection changes, or no layout
' is applied. A click on either input's button opens a calendar for date filters, or raises
' DG_ApriLista for list filters so the host can fill the input; other types do nothing. Enter and
' Leave on the inputs are passed on as events, and Azzera empties both inputs.
Imports System.Windows.Forms
Imports Obretor.Statistiche.Common.FunzioniComuni
Imports Obretor.Statistiche.Common.VariabiliComuni
Imports Obretor.Statistiche.DataAccess.DG_DatabaseFunctions
Imports Obretor.Statistiche.DataAccess.DatabaseFunctions_Entities
Imports Obretor.Statistiche.Common

Public Class DG_ControlloFiltro

    ''' <summary>
    ''' Holds StrutturaFiltro entries. The selection handler uses only the first entry whose
    ''' NomeFiltro matches, while the button handler acts on every matching entry.
    ''' </summary>
    Public DG_Array_Filtri As New ArrayList

    ''' <summary>
    ''' Describes one filter: how its inputs look and where list lookups search.
    ''' </summary>
    Public Class StrutturaFiltro
        Public NomeFiltro As String   'Nome filtro utilizzato generalme 
        Public TipoFiltro As ValTipoFiltro   'Tipo del filtro presentato
        Public Formato As String   'Il formato richiesto x il filtro
        Public TabellaFrom As String   'Tabella a cui bisogna riferirsi per effettuare la ricerca
        Public OrderBy As String   'Se dopo aver pescato i dati dalla tabella effettua un riordinamento
        Public CampoRicerca As String   'Su quale campo della tabella? (XXX_Cognome)OBB
        Public CampoValoreRitorno As String   'Quale campo in relazione al valore di cui sopra viene ritornato? (Anagra_Codice)OBB
        Public ChiaveSecondaria As Boolean   'Il valore di RIN è quello chiave oppure ne esiste uno secondario? (.T.)OBB
        Public ArrayValoriVisualizzatiCombo As String()  'Array dei valori da visualizzare nella combo (Dipen etc.)OBB x COMBO
        Public ArrayValoriFiltriCombo As String() 'Array dei valori da utilizzare per il filtro (DIP)OBB x COMBO
        Public NomeComboDefault As String   'Valore di default della combo
        Public GeneraEvento As Boolean  'Indica se una variazione del filtro genera l'evento change nel filtro principale
        Public ChiaveRegistro As String   'Inidica qual'è la chiave di registro di riferimento
        Public ValoreSingolo As Boolean   'Indica se il valore di una chiave è univoco
    End Class


    ''' <summary>
    ''' Stringa and Numerico give a masked box with no button, Data a calendar button, Lista a
    ''' search button and Combo a dropdown. ComboMultipla falls to the default layout, and its
    ''' button does nothing.
    ''' </summary>
    Public Enum ValTipoFiltro As Integer
        Stringa = 0
        Data = 1
        Numerico = 2
        Lista = 3
        Combo = 4
        ComboMultipla = 5
    End Enum

    Public Event DG_Cmb_Filtro_Changed(ByRef Sender As Object, ByVal e As System.EventArgs)
    Public Event DG_TextFiltro_Leave(ByRef Sender As Object, ByVal e As System.EventArgs)
    Public Event DG_TextFiltro_Enter(ByRef Sender As Object, ByVal e As System.EventArgs)
    Public Event DG_ApriLista(ByRef TextDiDestinazione As MaskedTextBox, ByVal RicercaConPuntino As String, ByVal NomeFiltro As String)


    ''' <summary>
    ''' Adds a blank first item so no value can be chosen. The dropdown height counts that blank
    ''' item: 5 values give 6 items and MaxDropDownItems 6, while 20 values give 21 items, capped at
    ''' 15. ArrayDati must not be Nothing, since For Each over Nothing throws.
    ''' </summary>
    Private Sub CompilaComboValori(ByRef Combo As System.Windows.Forms.ComboBox, ByVal ArrayDati As String(), ByVal ArrayValori As String())
        Dim Riga As String
        Combo.Items.Clear()
        Combo.Items.Add("")
        For Each Riga In ArrayDati
            Combo.Items.Add(Riga.ToString)
        Next
        If Combo.Items.Count < 15 Then
            Combo.MaxDropDownItems = Combo.Items.Count
        Else
            Combo.MaxDropDownItems = 15
        End If
    End Sub

    ''' <summary>
    ''' Resets both inputs to text plus button, with combos hidden, so the previous filter's layout
    ''' does not carry over.
    ''' </summary>
    Private Sub DG_Cmb_Filtro_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DG_Cmb_Filtro.SelectedValueChanged

        DG_TextFiltro1.DG_Text.Text = ""
        DG_TextFiltro2.DG_Text.Text = ""

        DG_TextFiltro1.DG_Button.Visible = True
        DG_TextFiltro2.DG_Button.Visible = True
        DG_TextFiltro1.DG_Text.Visible = True
        DG_TextFiltro2.DG_Text.Visible = True
        DG_TextFiltro1.DG_Combo.Visible = False
        DG_TextFiltro2.DG_Combo.Visible = False

        ' Returning here skips the DG_Cmb_Filtro_Changed event, which is raised only when an item
        ' is selected.
        If sender.selecteditem Is Nothing Then Exit Sub
        Dim ValoreSelezionato As String = sender.selecteditem.ToString
        If ValoreSelezionato Is Nothing Then Exit Sub

        For Each Riga As StrutturaFiltro In DG_Array_Filtri

            ' The mask is set for each entry visited, so it ends up as the matching entry's
            ' Formato, or the last entry's when nothing matches.
            DG_TextFiltro1.DG_Text.Mask = Riga.Formato
            DG_TextFiltro2.DG_Text.Mask = Riga.Formato

            DG_TextFiltro1.DG_Combo.Items.Clear()
            DG_TextFiltro2.DG_Combo.Items.Clear()

            'Il valore selezionato dalla combo finale stringa coinvolge che durante il change i textbox vengano aggiornati in base al tipo
            If ValoreSelezionato = Riga.NomeFiltro Then
                Select Case Riga.TipoFiltro

                    ' Date filters replace Formato with a fixed two-digit day/month/year mask.
                    Case Is = ValTipoFiltro.Data
                        DG_TextFiltro1.DG_Button.Image = My.Resources.Resources.Calendar16
                        DG_TextFiltro2.DG_Button.Image = My.Resources.Resources.Calendar16
                        DG_TextFiltro1.DG_Text.Mask = "00/00/00"
                        DG_TextFiltro2.DG_Text.Mask = "00/00/00"

                    Case Is = ValTipoFiltro.Lista
                        DG_TextFiltro1.DG_Button.Image = My.Resources.Resources.Search16
                        DG_TextFiltro2.DG_Button.Image = My.Resources.Resources.Search16

                    Case Is = ValTipoFiltro.Stringa, ValTipoFiltro.Numerico
                        DG_TextFiltro1.DG_Button.Visible = False
                        DG_TextFiltro2.DG_Button.Visible = False

                    ' Combo filters show only the dropdowns, filled from the entry's display
                    ' values.
                    Case Is = ValTipoFiltro.Combo
                        DG_TextFiltro1.DG_Text.Visible = False
                        DG_TextFiltro2.DG_Text.Visible = False
                        DG_TextFiltro1.DG_Button.Visible = False
                        DG_TextFiltro2.DG_Button.Visible = False
                        CompilaComboValori(DG_TextFiltro1.DG_Combo, Riga.ArrayValoriVisualizzatiCombo, Riga.ArrayValoriFiltriCombo)
                        CompilaComboValori(DG_TextFiltro2.DG_Combo, Riga.ArrayValoriVisualizzatiCombo, Riga.ArrayValoriFiltriCombo)
                        DG_TextFiltro1.DG_Combo.Visible = True
                        DG_TextFiltro2.DG_Combo.Visible = True
                    ' Reached by ComboMultipla, which keeps the button visible with the search
                    ' image.
                    Case Else
                        DG_TextFiltro1.DG_Button.Image = My.Resources.Resources.Search16
                        DG_TextFiltro2.DG_Button.Image = My.Resources.Resources.Search16
                End Select
                Exit For
            End If
        Next

        ' Raised after the inputs are configured, even when no entry matched the selected name.
        RaiseEvent DG_Cmb_Filtro_Changed(sender, e)
    End Sub

    ''' <summary>
    ''' Both inputs share this handler, and sender.Parent.DG_Text, resolved late-bound, picks the
    ''' text box of the input whose button was clicked.
    ''' </summary>
    Private Sub DG_TextFiltro_DG_BottoneFiltro_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DG_TextFiltro1.DG_BottoneFiltro_Click, DG_TextFiltro2.DG_BottoneFiltro_Click
        If Me.DG_Cmb_Filtro.SelectedItem Is Nothing Then Exit Sub
        Dim ValoreSelezionato As String = Me.DG_Cmb_Filtro.SelectedItem.ToString
        Dim DatoDestinazione As Object = sender.Parent.DG_Text

        If ValoreSelezionato Is Nothing Then Exit Sub
        For Each Riga As StrutturaFiltro In DG_Array_Filtri
            If ValoreSelezionato = Riga.NomeFiltro Then
                Select Case Riga.TipoFiltro

                    Case ValTipoFiltro.ComboMultipla

                    Case ValTipoFiltro.Data
                        ' The chosen date is read from the shared ValoreDelCampoDiRicerca after
                        ' the dialog closes.
                        Dim FrmCalend As New FormCalendario()
                        FrmCalend.DG_RicercaDate = True
                        FrmCalend.ShowDialog()
                        FrmCalend.Dispose()
                        DatoDestinazione.Text = DG_VariabiliComuni.ValoreDelCampoDiRicerca

                    Case ValTipoFiltro.Lista
                        Dim StringhePerEsclusione As String = ""

                        ' The escaped text has a leading dot turned into a % wildcard, so ".ROS"
                        ' becomes "%ROS". A lone "." is left as is because the length must exceed
                        ' 1.
                        StringhePerEsclusione = DG_FunzioniComuni.DG_Escape(DatoDestinazione.Text.TrimEnd)
                        If StringhePerEsclusione.Length > 1 And Mid(StringhePerEsclusione, 1, 1) = "." Then
                            StringhePerEsclusione = "%" & Mid(StringhePerEsclusione, 2)
                        End If
                        ' The target box is passed ByRef so the host's list can write the chosen
                        ' value back into it.
                        RaiseEvent DG_ApriLista(DatoDestinazione, StringhePerEsclusione, ValoreSelezionato)

                    Case ValTipoFiltro.Stringa, ValTipoFiltro.Numerico

                    Case ValTipoFiltro.Combo

                End Select
            End If
        Next

    End Sub

    ''' <summary>
    ''' Clears the text of both inputs but leaves the selected filter and the layout unchanged.
    ''' </summary>
    Public Sub Azzera()
        DG_TextFiltro1.DG_Combo.Text = ""
        DG_TextFiltro2.DG_Combo.Text = ""
        DG_TextFiltro1.DG_Text.Text = ""
        DG_TextFiltro2.DG_Text.Text = ""

    End Sub

    ''' <summary>
    ''' Enter from either input is passed on with the input as sender.
    ''' </summary>
    Private Sub DG_TextFiltro1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles DG_TextFiltro1.Enter, DG_TextFiltro2.Enter
        RaiseEvent DG_TextFiltro_Enter(sender, e)
    End Sub

    Private Sub DG_TextFiltro1_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles DG_TextFiltro1.Leave, DG_TextFiltro2.Leave
        ' Only the first input's text is checked, so Leave from either input is passed on only
        ' when that text parses as a date.
        If Not IsDate(DG_TextFiltro1.DG_Text.Text) Then Exit Sub
        RaiseEvent DG_TextFiltro_Leave(sender, e)
    End Sub
End Class
