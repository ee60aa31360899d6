''' <summary>
''' Hosts six DG_ControlloFiltro rows, a checked list of quick filters and report, close and search
''' buttons for a report filter panel. The caller first registers filter definitions with AddFiltro
''' or AddFiltroCombo, and each definition goes into the DG_Array_Filtri list of all six rows. It
''' then calls DG_ComponiPannelloFiltri, which builds every row's combo from those lists.
''' Definitions added after that call don't show until the panel is composed again. The report
''' buttons and the rows' search requests are passed on to the host as events.
''' </summary>
Public Class DG_PannelloFiltriReport
    Public Event DG_AggiungiFiltri()
    Public Event DG_ModificaFiltroCombo(ByVal NomeFiltro As String, ByVal LimiteInf As String, ByVal LimiteSup As String)
    Public Event DG_ApriListaRicerca(ByRef ObjDestinazione As MaskedTextBox, ByVal RicercaConPuntino As String, ByVal NomeFiltro As String, ByRef FormRicerca As Form)
    Public Event DG_Chiudi()
    Public Event BtnReport_Clicked(ByVal sender As Object)
    ''' <summary>
    ''' Used as the caption of the search window opened in the DG_ApriLista handler.
    ''' </summary>
    Dim DG_TitoloFormRicerca As String = ""
    ''' <summary>
    ''' Enables or disables the chart report button. The getter reads the button's Enabled state, so
    ''' no separate flag has to be kept in step.
    ''' </summary>
    Public Property ReportGrafico() As Boolean
        Get
            Return btnGrafico.Enabled
        End Get
        Set(ByVal value As Boolean)
            btnGrafico.Enabled = value
        End Set
    End Property

    Public Property ReportDettaglio() As Boolean
        Get
            Return btnDettaglio.Enabled
        End Get
        Set(ByVal value As Boolean)
            btnDettaglio.Enabled = value
        End Set
    End Property

    Public Property ReportRiepilogo() As Boolean
        Get
            Return btnRiepilogo.Enabled
        End Get
        Set(ByVal value As Boolean)
            btnRiepilogo.Enabled = value
        End Set
    End Property


    Public Sub AddFiltro(ByVal NomeFiltro As String, ByVal TipoFiltro As DG_ControlloFiltro.ValTipoFiltro, ByVal Formato As String, ByVal TabellaFrom As String, ByVal OrderBy As String, ByVal CampoRicerca As String, ByVal CampoValoreRitorno As String, ByVal ChiaveSecondaria As Boolean, ByVal NomeComboDefault As String, ByVal GeneraEvento As Boolean, ByVal ChiaveRegistro As String)
        Dim FT As New DG_ControlloFiltro.StrutturaFiltro
        ' Builds a database-backed definition: table, ordering, search field and return field.
        ' These describe where a search gets its data, which lets the row look values up instead
        ' of picking from a fixed list.
        FT.NomeFiltro = NomeFiltro : FT.TipoFiltro = TipoFiltro : FT.Formato = Formato : FT.TabellaFrom = TabellaFrom : FT.OrderBy = OrderBy : FT.CampoRicerca = CampoRicerca : FT.CampoValoreRitorno = CampoValoreRitorno : FT.ChiaveSecondaria = ChiaveSecondaria : FT.NomeComboDefault = NomeComboDefault : FT.GeneraEvento = GeneraEvento : FT.ChiaveRegistro = ChiaveRegistro
        ' The same definition goes into all six rows, so any row can choose any registered filter.
        DG_ControlloFiltro1.DG_Array_Filtri.Add(FT)
        DG_ControlloFiltro2.DG_Array_Filtri.Add(FT)
        DG_ControlloFiltro3.DG_Array_Filtri.Add(FT)
        DG_ControlloFiltro4.DG_Array_Filtri.Add(FT)
        DG_ControlloFiltro5.DG_Array_Filtri.Add(FT)
        DG_ControlloFiltro6.DG_Array_Filtri.Add(FT)
    End Sub


    Public Sub AddFiltroCombo(
        ByVal NomeFiltro As String,
        ByVal tableDati As DataTable,
        ByVal NomeComboDefault As String,
        ByVal GeneraEvento As Boolean,
        ByVal flagEmptyFields As Boolean)
        ' Same as the full overload with valoreSingolo set to False.
        AddFiltroCombo(NomeFiltro, tableDati, NomeComboDefault, GeneraEvento, flagEmptyFields, False)
    End Sub
    Public Sub AddFiltroCombo(
        ByVal NomeFiltro As String,
        ByVal tableDati As DataTable,
        ByVal NomeComboDefault As String,
        ByVal GeneraEvento As Boolean,
        ByVal flagEmptyFields As Boolean,
        ByVal valoreSingolo As Boolean)

        Dim FT As New DG_ControlloFiltro.StrutturaFiltro
        FT.NomeFiltro = NomeFiltro : FT.TipoFiltro = DG_ControlloFiltro.ValTipoFiltro.Combo : FT.NomeComboDefault = NomeComboDefault : FT.GeneraEvento = GeneraEvento
        FT.ValoreSingolo = valoreSingolo
        If flagEmptyFields Then
            ' With flagEmptyFields, slot 0 of both arrays holds "Valori vuoti", so the choice for
            ' empty values always comes before the data values.
            ReDim FT.ArrayValoriVisualizzatiCombo(0) : ReDim FT.ArrayValoriFiltriCombo(0)
            FT.ArrayValoriVisualizzatiCombo(FT.ArrayValoriVisualizzatiCombo.Length - 1) = "Valori vuoti"
            FT.ArrayValoriFiltriCombo(FT.ArrayValoriFiltriCombo.Length - 1) = "Valori vuoti"
        End If
        Dim count As Integer
        If (tableDati IsNot Nothing AndAlso tableDati.Rows.Count > 0) Then
            count = 0
            ' Appending starts after the "Valori vuoti" slot when there is one. Otherwise the
            ' arrays are still Nothing, and count starts at 0.
            If FT.ArrayValoriVisualizzatiCombo IsNot Nothing Then
                count = FT.ArrayValoriVisualizzatiCombo.Length
            End If
            Dim dr As DataRow
            For Each dr In tableDati.Rows
                'check per eliminare empty
                If dr(0).ToString.Trim <> "" Then
                    ReDim Preserve FT.ArrayValoriVisualizzatiCombo(count)
                    ReDim Preserve FT.ArrayValoriFiltriCombo(count)
                    FT.ArrayValoriVisualizzatiCombo(count) = dr(0)
                    ' se i filtri hanno lo stesso numero di campi della combo ok.
                    ' se invece vedo solo un campo nella combo ma inserisco più filtri
                    ' allora presumo che la combo sia una stampa semplificata e barimento su quell'unico valore combo
                    If tableDati.Columns.Count > 1 Then
                        FT.ArrayValoriFiltriCombo(count) = dr(1)
                    Else
                        FT.ArrayValoriFiltriCombo(count) = dr(0)
                    End If
                    count = count + 1
                End If
            Next
        End If
        ' The filter is registered only if it has at least one entry. An empty or Nothing table
        ' with flagEmptyFields off adds nothing to any row.
        If FT.ArrayValoriVisualizzatiCombo IsNot Nothing AndAlso FT.ArrayValoriVisualizzatiCombo.Length > 0 Then
            DG_ControlloFiltro1.DG_Array_Filtri.Add(FT)
            DG_ControlloFiltro2.DG_Array_Filtri.Add(FT)
            DG_ControlloFiltro3.DG_Array_Filtri.Add(FT)
            DG_ControlloFiltro4.DG_Array_Filtri.Add(FT)
            DG_ControlloFiltro5.DG_Array_Filtri.Add(FT)
            DG_ControlloFiltro6.DG_Array_Filtri.Add(FT)
        End If
    End Sub

    Public Sub AddFiltroCombo(
        ByVal NomeFiltro As String,
        ByVal values As String(),
        ByVal NomeComboDefault As String,
        ByVal GeneraEvento As Boolean,
        ByVal flagEmptyFields As Boolean)
        ' Same as the full overload with valoreSingolo set to False.
        AddFiltroCombo(NomeFiltro, values, NomeComboDefault, GeneraEvento, flagEmptyFields, False)
    End Sub
    Public Sub AddFiltroCombo(
        ByVal NomeFiltro As String,
        ByVal values As String(),
        ByVal NomeComboDefault As String,
        ByVal GeneraEvento As Boolean,
        ByVal flagEmptyFields As Boolean,
        ByVal valoreSingolo As Boolean)

        Dim FT As New DG_ControlloFiltro.StrutturaFiltro
        FT.NomeFiltro = NomeFiltro
        FT.TipoFiltro = DG_ControlloFiltro.ValTipoFiltro.Combo
        FT.NomeComboDefault = NomeComboDefault
        FT.GeneraEvento = GeneraEvento
        FT.ValoreSingolo = valoreSingolo
        If flagEmptyFields Then
            ReDim FT.ArrayValoriVisualizzatiCombo(0) : ReDim FT.ArrayValoriFiltriCombo(0)
            FT.ArrayValoriVisualizzatiCombo(FT.ArrayValoriVisualizzatiCombo.Length - 1) = "Valori vuoti"
            FT.ArrayValoriFiltriCombo(FT.ArrayValoriFiltriCombo.Length - 1) = "Valori vuoti"
        End If

        ' Works like the DataTable overload, but each string is both the shown value and the
        ' filter value.
        If values IsNot Nothing AndAlso values.Length > 0 Then
            Dim count As Integer = 0
            If FT.ArrayValoriVisualizzatiCombo IsNot Nothing Then
                count = FT.ArrayValoriVisualizzatiCombo.Length
            End If
            Dim value As String
            For Each value In values
                'check per eliminare empty
                If (value <> "") Then
                    ReDim Preserve FT.ArrayValoriVisualizzatiCombo(count)
                    ReDim Preserve FT.ArrayValoriFiltriCombo(count)
                    FT.ArrayValoriVisualizzatiCombo(count) = value
                    FT.ArrayValoriFiltriCombo(count) = value
                    count = count + 1
                End If
            Next

        End If
        ' As in the DataTable overload, nothing is registered when no entry was collected.
        If FT.ArrayValoriVisualizzatiCombo IsNot Nothing AndAlso FT.ArrayValoriVisualizzatiCombo.Length > 0 Then
            DG_ControlloFiltro1.DG_Array_Filtri.Add(FT)
            DG_ControlloFiltro2.DG_Array_Filtri.Add(FT)
            DG_ControlloFiltro3.DG_Array_Filtri.Add(FT)
            DG_ControlloFiltro4.DG_Array_Filtri.Add(FT)
            DG_ControlloFiltro5.DG_Array_Filtri.Add(FT)
            DG_ControlloFiltro6.DG_Array_Filtri.Add(FT)
        End If
    End Sub

    Public Sub AddFiltroCombo(ByVal NomeFiltro As String, ByVal TipoFiltro As DG_ControlloFiltro.ValTipoFiltro, ByVal Formato As String, ByVal TabellaFrom As String, ByVal OrderBy As String, ByVal CampoRicerca As String, ByVal CampoValoreRitorno As String, ByVal ChiaveSecondaria As Boolean, ByVal NomeComboDefault As String, ByVal GeneraEvento As Boolean, ByVal ChiaveRegistro As String)
        Dim FT As New DG_ControlloFiltro.StrutturaFiltro
        ' Sets the same fields as AddFiltro and adds the definition to all six rows in the same
        ' way.
        FT.NomeFiltro = NomeFiltro : FT.TipoFiltro = TipoFiltro : FT.Formato = Formato : FT.TabellaFrom = TabellaFrom : FT.OrderBy = OrderBy : FT.CampoRicerca = CampoRicerca : FT.CampoValoreRitorno = CampoValoreRitorno : FT.ChiaveSecondaria = ChiaveSecondaria : FT.NomeComboDefault = NomeComboDefault : FT.GeneraEvento = GeneraEvento : FT.ChiaveRegistro = ChiaveRegistro
        DG_ControlloFiltro1.DG_Array_Filtri.Add(FT)
        DG_ControlloFiltro2.DG_Array_Filtri.Add(FT)
        DG_ControlloFiltro3.DG_Array_Filtri.Add(FT)
        DG_ControlloFiltro4.DG_Array_Filtri.Add(FT)
        DG_ControlloFiltro5.DG_Array_Filtri.Add(FT)
        DG_ControlloFiltro6.DG_Array_Filtri.Add(FT)
    End Sub
    ''' <summary>
    ''' Must run after all filters are registered, because each combo is filled from its row's
    ''' DG_Array_Filtri at this moment. ArrayFiltriVeloci must not be Nothing, since
    ''' ComponiFiltriVeloci loops over it directly.
    ''' </summary>
    Public Sub DG_ComponiPannelloFiltri(ByVal ArrayFiltriVeloci() As String)
        ComponiComboFiltri(DG_ControlloFiltro1.DG_Cmb_Filtro)
        ComponiComboFiltri(DG_ControlloFiltro2.DG_Cmb_Filtro)
        ComponiComboFiltri(DG_ControlloFiltro3.DG_Cmb_Filtro)
        ComponiComboFiltri(DG_ControlloFiltro4.DG_Cmb_Filtro)
        ComponiComboFiltri(DG_ControlloFiltro5.DG_Cmb_Filtro)
        ComponiComboFiltri(DG_ControlloFiltro6.DG_Cmb_Filtro)
        ComponiFiltriVeloci(ArrayFiltriVeloci)
    End Sub
    Private Sub ComponiFiltriVeloci(ByVal ArrayFiltriVeloci() As String)
        ' Clearing first lets the panel be composed again without duplicate quick filters.
        clb_FiltriVeloci.Items.Clear()
        Dim DG_Dato As String
        For Each DG_Dato In ArrayFiltriVeloci
            clb_FiltriVeloci.Items.Add(DG_Dato)
        Next
    End Sub
    Private Sub ComponiComboFiltri(ByVal Combo As ComboBox)
        With Combo
            ' Clearing first means composing the panel again rebuilds the list rather than
            ' appending to it.
            .Items.Clear()
            Dim DG_Controllo As DG_ControlloFiltro
            ' The combo's Parent must be a DG_ControlloFiltro. Its filter list and its Name are
            ' what the default selection is checked against.
            DG_Controllo = Combo.Parent
            Dim StT As DG_ControlloFiltro.StrutturaFiltro
            For Each StT In DG_Controllo.DG_Array_Filtri
                .Items.Add(StT.NomeFiltro)
                ' A filter is preselected in the row whose control Name matches NomeComboDefault.
                ' If several filters name the same row, the last one in the list stays selected.
                If StT.NomeComboDefault = DG_Controllo.Name Then
                    .SelectedItem = StT.NomeFiltro
                End If
            Next
            ' The drop-down shows every filter without scrolling, within the 1 to 100 rows it
            ' accepts.
            .MaxDropDownItems = Math.Max(1, Math.Min(.Items.Count, 100))
        End With
    End Sub
    ''' <summary>
    ''' Resets all six filter rows through their own Azzera and unchecks every quick filter. The
    ''' filter lists and combo items are left in place.
    ''' </summary>
    Public Sub DG_Azzera()
        Me.DG_ControlloFiltro1.Azzera()
        Me.DG_ControlloFiltro2.Azzera()
        Me.DG_ControlloFiltro3.Azzera()
        Me.DG_ControlloFiltro4.Azzera()
        Me.DG_ControlloFiltro5.Azzera()
        Me.DG_ControlloFiltro6.Azzera()
        Dim DG_Cont As Integer
        For DG_Cont = 0 To Me.clb_FiltriVeloci.Items.Count - 1
            Me.clb_FiltriVeloci.SetItemCheckState(DG_Cont, CheckState.Unchecked)
        Next
    End Sub

    Private Sub Chiudi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chiudi.Click
        ' Closes the form that contains the panel. When the panel has no parent form, the click
        ' does nothing.
        If Me.ParentForm IsNot Nothing Then
            Me.ParentForm.Close()
        End If
    End Sub

    ''' <summary>
    ''' The three report buttons share one event, and the clicked button is passed as sender so the
    ''' host can tell which report was asked for.
    ''' </summary>
    Private Sub btnReport_Click(sender As Object, e As EventArgs) Handles btnRiepilogo.Click, btnGrafico.Click, btnDettaglio.Click
        RaiseEvent BtnReport_Clicked(sender)
    End Sub


    ''' <summary>
    ''' Handles a search request from any of the six rows. It builds an empty centred 800x600 form
    ''' and raises DG_ApriListaRicerca so the host can fill that form. It then shows the form
    ''' modally.
    ''' </summary>
    Private Sub DG_ControlloFiltro1_DG_ApriLista(ByRef ObjDestinazione As System.Windows.Forms.MaskedTextBox, ByVal RicercaConPuntino As String, ByVal NomeFiltro As String) Handles DG_ControlloFiltro1.DG_ApriLista, DG_ControlloFiltro2.DG_ApriLista, DG_ControlloFiltro3.DG_ApriLista, DG_ControlloFiltro4.DG_ApriLista, DG_ControlloFiltro5.DG_ApriLista, DG_ControlloFiltro6.DG_ApriLista
        Dim DG_Form As New Form
        With DG_Form
            .StartPosition = FormStartPosition.CenterScreen
            .Size = New Size(800, 600)
        End With
        ' The host gets the form before it is shown, so the form's contents must be added inside
        ' the event handler.
        RaiseEvent DG_ApriListaRicerca(ObjDestinazione, RicercaConPuntino, NomeFiltro, DG_Form)
        With DG_Form
            .Text = Me.DG_TitoloFormRicerca
            ' ShowDialog blocks until the search window closes, and only then is the result below
            ' read.
            .ShowDialog()
        End With
        DG_Form.Dispose()
        ' The chosen value is read from DG_VariabiliComuni.ValoreDelCampoDiRicerca. It is copied
        ' into the target box only when it is not empty, so the box keeps its old text when the
        ' search returns nothing.
        If DG_VariabiliComuni.ValoreDelCampoDiRicerca.ToString.Length > 0 Then
            ObjDestinazione.Text = DG_VariabiliComuni.ValoreDelCampoDiRicerca.ToString
        End If
    End Sub
End Class
