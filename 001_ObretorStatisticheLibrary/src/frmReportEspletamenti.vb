''' <summary>
''' Builds the filter panel for the espletamenti reports, which read the OBRETOR table, and chooses
''' the report files to print. creaPannelloFiltri registers each filter under a label. Later,
''' getFiltro takes the label chosen in a filter control and turns it back into a condition on an
''' OBRETOR column through getFiltroData or getFiltroText. DG_PannelloFiltri_DG_ApriListaRicerca
''' fills a lookup grid with the distinct values for that same label. The label strings are the only
''' thing these three methods share, so each label must be spelled the same way, accents included,
''' in all three. setReportFiles reads _reportIndex and sets the detail, summary and chart file
''' fields together with their matching panel flags.
''' </summary>
Public Class frmReportEspletamenti

    ''' <summary>
    ''' Sets DatabasePath before registering any filter, then adds five date filters, the OBRETOR
    ''' list filters and the fixed Tipo servizio choice list.
    ''' </summary>
    Protected Overrides Sub creaPannelloFiltri()
        ' The filter conditions are built against the table OBRETOR in this file, and the lookup
        ' lists in DG_PannelloFiltri_DG_ApriListaRicerca read the same file through lista.TipoMdb
        ' = "ESP1.MDB". If you rename or move the database, change both places.
        DatabasePath = MyApp.AppWorkingDirectory & "\ESP1.mdb"
        ' All filters are registered first, and the panel is composed only by the
        ' DG_ComponiPannelloFiltri call at the end of this block, so a new filter must be added
        ' above that call. Each label passed here is the key that getFiltro and
        ' DG_ApriListaRicerca match in their Select Case.
        With DG_PannelloFiltri
            ' Only six filters are given a control name, DG_ControlloFiltro1 to
            ' DG_ControlloFiltro6: these three dates, then Agenzia, Promotore and Gruppo/Network.
            ' Every other filter passes an empty string in that position.
            .AddFiltro("Data pratica", _
                       DG_ControlloFiltro.ValTipoFiltro.Data, "00/00/00", "", "", "", "", _
                       False, "DG_ControlloFiltro1", False, "")
            .AddFiltro("Inizio espletamento", _
                       DG_ControlloFiltro.ValTipoFiltro.Data, "00/00/00", "", "", "", "", _
                       False, "DG_ControlloFiltro2", False, "")
            .AddFiltro("Fine espletamento", _
                       DG_ControlloFiltro.ValTipoFiltro.Data, "00/00/00", "", "", "", "", _
                       False, "DG_ControlloFiltro3", False, "")
            ' Inizio pratica and Fine pratica take the same "00/00/00" value and arguments as the
            ' three date filters above, but they get no control name.
            .AddFiltro("Inizio pratica", _
                       DG_ControlloFiltro.ValTipoFiltro.Data, "00/00/00", "", "", "", "", _
                       False, "", False, "")
            .AddFiltro("Fine pratica", _
                       DG_ControlloFiltro.ValTipoFiltro.Data, "00/00/00", "", "", "", "", _
                       False, "", False, "")

            ' List filters pass "Obretor" as their table. Their values can be picked from the
            ' SELECT DISTINCT lists built in DG_ApriListaRicerca for the same label.
            .AddFiltroCombo("Agenzia", _
                            DG_ControlloFiltro.ValTipoFiltro.Lista, "", _
                            "Obretor", "", "", "", _
                            False, "DG_ControlloFiltro4", False, "")
            .AddFiltroCombo("Promotore", _
                            DG_ControlloFiltro.ValTipoFiltro.Lista, "", _
                            "Obretor", "", "", "", _
                            False, "DG_ControlloFiltro5", False, "")
            .AddFiltroCombo("Gruppo/Network", _
                            DG_ControlloFiltro.ValTipoFiltro.Lista, "", _
                            "Obretor", "", "", "", _
                            False, "DG_ControlloFiltro6", False, "")

            ' From Cliente onward, every list filter passes an empty control name. Otherwise they
            ' use the same arguments as Agenzia, Promotore and Gruppo/Network.
            .AddFiltroCombo("Cliente", _
                            DG_ControlloFiltro.ValTipoFiltro.Lista, "", _
                            "Obretor", "", "", "", _
                            False, "", False, "")
            .AddFiltroCombo("Categoria cliente", _
                            DG_ControlloFiltro.ValTipoFiltro.Lista, "", _
                            "Obretor", "", "", "", _
                            False, "", False, "")
            .AddFiltroCombo("Zona cliente", _
                            DG_ControlloFiltro.ValTipoFiltro.Lista, "", _
                            "Obretor", "", "", "", _
                            False, "", False, "")
            .AddFiltroCombo("Attività cliente", _
                            DG_ControlloFiltro.ValTipoFiltro.Lista, "", _
                            "Obretor", "", "", "", _
                            False, "", False, "")
            .AddFiltroCombo("Cod.Statistico espletamento", _
                            DG_ControlloFiltro.ValTipoFiltro.Lista, "", _
                            "Obretor", "", "", "", _
                            False, "", False, "")
            .AddFiltroCombo("Cod.Statistico 1 pratica", _
                            DG_ControlloFiltro.ValTipoFiltro.Lista, "", _
                            "Obretor", "", "", "", _
                            False, "", False, "")
            .AddFiltroCombo("Cod.Statistico 2 pratica", _
                            DG_ControlloFiltro.ValTipoFiltro.Lista, "", _
                            "Obretor", "", "", "", _
                            False, "", False, "")
            .AddFiltroCombo("Cod.Descrittivo 2 espletamento", _
                            DG_ControlloFiltro.ValTipoFiltro.Lista, "", _
                            "Obretor", "", "", "", _
                            False, "", False, "")
            .AddFiltroCombo("Operatore", _
                            DG_ControlloFiltro.ValTipoFiltro.Lista, "", _
                            "Obretor", "", "", "", _
                            False, "", False, "")
            .AddFiltroCombo("Categoria operatore", _
                            DG_ControlloFiltro.ValTipoFiltro.Lista, "", _
                            "Obretor", "", "", "", _
                            False, "", False, "")
            .AddFiltroCombo("Zona operatore", _
                            DG_ControlloFiltro.ValTipoFiltro.Lista, "", _
                            "Obretor", "", "", "", _
                            False, "", False, "")
            .AddFiltroCombo("Attività operatore", _
                            DG_ControlloFiltro.ValTipoFiltro.Lista, "", _
                            "Obretor", "", "", "", _
                            False, "", False, "")
            .AddFiltroCombo("Voucher", _
                            DG_ControlloFiltro.ValTipoFiltro.Lista, "", _
                            "Obretor", "", "", "", _
                            False, "", False, "")
            .AddFiltroCombo("Categoria voucher", _
                            DG_ControlloFiltro.ValTipoFiltro.Lista, "", _
                            "Obretor", "", "", "", _
                            False, "", False, "")
            .AddFiltroCombo("Zona voucher", _
                            DG_ControlloFiltro.ValTipoFiltro.Lista, "", _
                            "Obretor", "", "", "", _
                            False, "", False, "")
            .AddFiltroCombo("Attività voucher", _
                            DG_ControlloFiltro.ValTipoFiltro.Lista, "", _
                            "Obretor", "", "", "", _
                            False, "", False, "")

            .AddFiltroCombo("Programma", _
                            DG_ControlloFiltro.ValTipoFiltro.Lista, "", _
                            "Obretor", "", "", "", _
                            False, "", False, "")

            ' Tipo servizio uses a different AddFiltroCombo overload, which takes a fixed string
            ' array of choices and no table. getFiltro passes these labels unchanged to
            ' getTipoServizioSQL. A label added or renamed here needs a matching Case there, or it
            ' maps to an empty string. DG_ApriListaRicerca has no case for it.
            .AddFiltroCombo("Tipo servizio", _
                            New String() _
                            {"Escludi Big", _
                             "Tutti", _
                             "ADV", _
                             "BIG", _
                             "GRP", _
                             "TOP"}, "", False, False)

            ' Filiale and Stato pratica are registered after Tipo servizio. They take the same
            ' list-filter arguments as the others.
            .AddFiltroCombo("Filiale", _
                            DG_ControlloFiltro.ValTipoFiltro.Lista, "", _
                            "Obretor", "", "", "", _
                            False, "", False, "")
            .AddFiltroCombo("Stato pratica", _
                            DG_ControlloFiltro.ValTipoFiltro.Lista, "", _
                            "Obretor", "", "", "", _
                            False, "", False, "")

            ' An empty array is passed, so DG_ComponiPannelloFiltri receives no filter names from
            ' this form.
            Dim filtri() As String = {}
            .DG_ComponiPannelloFiltri(filtri)
        End With
    End Sub

    ''' <summary>
    ''' Handles one filter control per call and returns the condition text for the label in its
    ''' combo, or an empty string when the label has no case below. Date cases hand raisedError to
    ''' getFiltroData and do not touch Utilizzato. Text and list cases hand Utilizzato to
    ''' getFiltroText and do not touch raisedError.
    ''' </summary>
    Protected Overrides Function getFiltro(ByVal ctrlFiltro As DG_ControlloFiltro, _
                                           ByRef Utilizzato As Boolean, _
                                           ByRef raisedError As String) As String

        ' de and a are used only in the Tipo servizio case, where they hold the first and second
        ' combo selections.
        Dim de As String
        Dim a As String
        ' val is the label shown in the filter's own combo. It is matched exactly against the
        ' labels registered in creaPannelloFiltri.
        Dim val As String = ctrlFiltro.DG_Cmb_Filtro.Text
        Select Case val
            ' The second argument is the OBRETOR column the condition applies to. It is not the
            ' label, so "Data pratica" filters on "Data prat". When you add a filter, take the
            ' column name from the table, not from the caption.
            Case "Data pratica"
                ' Both date text boxes are passed as they are, with no check in this method. Any
                ' validation of the two bounds is left to getFiltroData, which also receives
                ' raisedError.
                Return getFiltroData("Obretor", "Data prat", _
                                     ctrlFiltro.DG_TextFiltro1.DG_Text.Text, _
                                     ctrlFiltro.DG_TextFiltro2.DG_Text.Text, raisedError)
            ' The pratica dates use the columns "Inizio pr" and "Fine pr". The espletamento dates
            ' further down use "Inizio" and "Fine", so keep the two pairs apart when editing.
            Case "Inizio pratica"
                Return getFiltroData("Obretor", "Inizio pr", _
                                     ctrlFiltro.DG_TextFiltro1.DG_Text.Text, _
                                     ctrlFiltro.DG_TextFiltro2.DG_Text.Text, raisedError)
            Case "Fine pratica"
                Return getFiltroData("Obretor", "Fine pr", _
                                     ctrlFiltro.DG_TextFiltro1.DG_Text.Text, _
                                     ctrlFiltro.DG_TextFiltro2.DG_Text.Text, raisedError)
            Case "Inizio espletamento"
                Return getFiltroData("Obretor", "Inizio", _
                                     ctrlFiltro.DG_TextFiltro1.DG_Text.Text, _
                                     ctrlFiltro.DG_TextFiltro2.DG_Text.Text, raisedError)
            Case "Fine espletamento"
                Return getFiltroData("Obretor", "Fine", _
                                     ctrlFiltro.DG_TextFiltro1.DG_Text.Text, _
                                     ctrlFiltro.DG_TextFiltro2.DG_Text.Text, raisedError)
            Case "Agenzia"
                ' Text and list filters pass both text boxes as a pair of bounds. getFiltroText
                ' receives Utilizzato by reference.
                Return getFiltroText("Obretor", "Agenzia", _
                                     ctrlFiltro.DG_TextFiltro1.DG_Text.Text, _
                                     ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Promotore"
                ' Promotore filters on the same pratica promoter column that its lookup list reads
                ' as [Promotore Cl Pratica].
                Return getFiltroText("Obretor", "Promotore CL pratica", _
                                     ctrlFiltro.DG_TextFiltro1.DG_Text.Text, _
                                     ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Gruppo/Network"
                ' Gruppo/Network filters on the code column "Gruppo OP", not on its description.
                ' This matches the BOTTONE column of its lookup list.
                Return getFiltroText("Obretor", "Gruppo OP", _
                                     ctrlFiltro.DG_TextFiltro1.DG_Text.Text, _
                                     ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)

            Case "Cliente"
                Return getFiltroText("Obretor", "Cliente", _
                                     ctrlFiltro.DG_TextFiltro1.DG_Text.Text, _
                                     ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Categoria cliente"
                Return getFiltroText("Obretor", "cat cl", _
                                     ctrlFiltro.DG_TextFiltro1.DG_Text.Text, _
                                     ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Zona cliente"
                Return getFiltroText("Obretor", "zona cl", _
                                     ctrlFiltro.DG_TextFiltro1.DG_Text.Text, _
                                     ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Attività cliente"
                Return getFiltroText("Obretor", "att cl", _
                                     ctrlFiltro.DG_TextFiltro1.DG_Text.Text, _
                                     ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Cod.Statistico espletamento"
                ' Three separate statistical code columns are used: "stat" for the espletamento
                ' code, and "stat pr" and "stat 2 pr" for the two pratica codes.
                Return getFiltroText("Obretor", "stat", _
                                     ctrlFiltro.DG_TextFiltro1.DG_Text.Text, _
                                     ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Cod.Statistico 1 pratica"
                Return getFiltroText("Obretor", "stat pr", _
                                     ctrlFiltro.DG_TextFiltro1.DG_Text.Text, _
                                     ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Cod.Statistico 2 pratica"
                Return getFiltroText("Obretor", "stat 2 pr", _
                                     ctrlFiltro.DG_TextFiltro1.DG_Text.Text, _
                                     ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Cod.Descrittivo 2 espletamento"
                ' Cod.Descrittivo 2 espletamento filters on "dest2", the column its lookup list
                ' shows under the caption Cod Statistico Rag3.
                Return getFiltroText("Obretor", "dest2", _
                                     ctrlFiltro.DG_TextFiltro1.DG_Text.Text, _
                                     ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Operatore"
                Return getFiltroText("Obretor", "operatore", _
                                     ctrlFiltro.DG_TextFiltro1.DG_Text.Text, _
                                     ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Categoria operatore"
                Return getFiltroText("Obretor", "cat op", _
                                     ctrlFiltro.DG_TextFiltro1.DG_Text.Text, _
                                     ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)

            Case "Zona operatore"
                Return getFiltroText("Obretor", "zona op", _
                                     ctrlFiltro.DG_TextFiltro1.DG_Text.Text, _
                                     ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Attività operatore"
                Return getFiltroText("Obretor", "att op", _
                                     ctrlFiltro.DG_TextFiltro1.DG_Text.Text, _
                                     ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Voucher"
                Return getFiltroText("Obretor", "voucher", _
                                     ctrlFiltro.DG_TextFiltro1.DG_Text.Text, _
                                     ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Categoria voucher"
                Return getFiltroText("Obretor", "cat vo", _
                                     ctrlFiltro.DG_TextFiltro1.DG_Text.Text, _
                                     ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)

            Case "Zona voucher"
                Return getFiltroText("Obretor", "zona vo", _
                                     ctrlFiltro.DG_TextFiltro1.DG_Text.Text, _
                                     ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Attività voucher"
                Return getFiltroText("Obretor", "att vo", _
                                     ctrlFiltro.DG_TextFiltro1.DG_Text.Text, _
                                     ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            ' Filiale and Programma appear here in the reverse of their order in
            ' creaPannelloFiltri. The order of the cases does not matter, because each label
            ' matches only one case.
            Case "Filiale"
                Return getFiltroText("Obretor", "filiale", _
                                     ctrlFiltro.DG_TextFiltro1.DG_Text.Text, _
                                     ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Programma"
                Return getFiltroText("Obretor", "programma", _
                                     ctrlFiltro.DG_TextFiltro1.DG_Text.Text, _
                                     ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Stato pratica"
                Return getFiltroText("Obretor", "stato pra", _
                                     ctrlFiltro.DG_TextFiltro1.DG_Text.Text, _
                                     ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Tipo servizio"
                ' Tipo servizio is the only filter read from the combos' SelectedItem instead of
                ' the text boxes, because it was registered with a fixed list of choices.
                de = ""
                a = ""
                ' A combo with no selection gives an empty string here, and getTipoServizioSQL
                ' also maps an empty string to an empty string.
                If ctrlFiltro.DG_TextFiltro1.DG_Combo.SelectedItem Is Nothing Then
                    de = ""
                Else
                    de = ctrlFiltro.DG_TextFiltro1.DG_Combo.SelectedItem.ToString
                End If
                If ctrlFiltro.DG_TextFiltro2.DG_Combo.SelectedItem Is Nothing Then
                    a = ""
                Else
                    a = ctrlFiltro.DG_TextFiltro2.DG_Combo.SelectedItem.ToString
                End If
                ' Both selections are mapped to values of field "T" before the call. For example,
                ' ADV in the first combo and TOP in the second gives getFiltroText("Obretor", "T",
                ' "A", "T", Utilizzato). With Escludi Big in the first combo, the third argument
                ' becomes "<>B" instead.
                Return getFiltroText("Obretor", "T", _
                                     getTipoServizioSQL(de), _
                                     getTipoServizioSQL(a), Utilizzato)
        End Select
        ' Reached only when val matches none of the cases above.
        Return ""
    End Function

    ''' <summary>
    ''' Maps a label from the "Tipo servizio" combo to the value for field "T". "Escludi Big"
    ''' carries its own operator, so it yields "&lt;&gt;B" and not a bare code. For example, de =
    ''' "Escludi Big" and a = "" gives getFiltroText("Obretor", "T", "&lt;&gt;B", "", Utilizzato).
    ''' "Tutti", an empty string and any label not listed here all return "".
    ''' </summary>
    Private Function getTipoServizioSQL(ByVal descrizione As String) As String
        ' Labels are matched as they are written in the Tipo servizio array of creaPannelloFiltri.
        Select Case descrizione
            Case "Escludi Big"
                Return "<>B"
            Case "Tutti"
                Return ""
            Case "ADV"
                Return "A"
            Case "BIG"
                Return "B"
            Case "GRP"
                Return "G"
            Case "TOP"
                ' The value "T" returned for TOP is the same string as the field name "T" that
                ' getFiltro passes to getFiltroText. Here it is a value of that field, not its
                ' name.
                Return "T"
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Chooses the Crystal Reports files for the report at _reportIndex. Each file name is set
    ''' together with its Report flag on the panel, so keep every pair together when you add or
    ''' change a case. Detail, summary and chart files are set only where a report has them.
    ''' ereGraficoFiliali has only a chart, and erePeriodoDestClienti and ereZonaProvCli have only a
    ''' summary.
    ''' </summary>
    Protected Overrides Sub setReportFiles()
        ' Only the file fields and flags named in the matching case are assigned. For an index
        ' with no case, this method assigns nothing, and any field or flag not named in a case
        ' keeps the value it already had.
        Select Case _reportIndex
            Case AppConstants.EnumReportEspletamenti.ereCentroCosto
                _reportFileDettaglio = "esp_cli_cdc.rpt"
                DG_PannelloFiltri.ReportDettaglio = True
            Case AppConstants.EnumReportEspletamenti.erePeriodo
                _reportFileDettaglio = "esp_periodo_periodi.rpt"
                DG_PannelloFiltri.ReportDettaglio = True
            Case AppConstants.EnumReportEspletamenti.ereZonaProvVoucher
                _reportFileDettaglio = "esp_zon_prv_dov.rpt"
                _reportFileRiepilogo = "esp_zon_prv_dov_riep.rpt"
                ' ereZonaProvVoucher is one of two cases that set all three files, the other being
                ' ereAgenziaCatOperatore.
                _reportFileGrafico = "esp_zon_prv_dov_graf.rpt"
                DG_PannelloFiltri.ReportDettaglio = True
                DG_PannelloFiltri.ReportRiepilogo = True
                DG_PannelloFiltri.ReportGrafico = True
            Case AppConstants.EnumReportEspletamenti.ereCommessa
                _reportFileDettaglio = "esp_cli_commessa.rpt"
                DG_PannelloFiltri.ReportDettaglio = True
            Case AppConstants.EnumReportEspletamenti.ereCategoriaOperatore
                _reportFileDettaglio = "esp_cat_ope.rpt"
                DG_PannelloFiltri.ReportDettaglio = True
            Case AppConstants.EnumReportEspletamenti.ereZonaProvVoucherCli
                ' ereZonaProvVoucherCli has a detail and a summary but no chart, so ReportGrafico
                ' is not set here.
                _reportFileDettaglio = "esp_zon_prv_dov2.rpt"
                _reportFileRiepilogo = "esp_zon_prv_dov2_riep.rpt"
                DG_PannelloFiltri.ReportDettaglio = True
                DG_PannelloFiltri.ReportRiepilogo = True
            Case AppConstants.EnumReportEspletamenti.ereProgrammaOperatore
                _reportFileDettaglio = "esp_prg_ope.rpt"
                DG_PannelloFiltri.ReportDettaglio = True
            Case AppConstants.EnumReportEspletamenti.ereGraficoFiliali
                _reportFileGrafico = "esp_gra_filiali.rpt"
                DG_PannelloFiltri.ReportGrafico = True
            Case AppConstants.EnumReportEspletamenti.erePeriodoCodStatistico
                _reportFileDettaglio = "esp_periodi_stat_dett.rpt"
                ' For erePeriodoCodStatistico, the file without the _dett suffix goes in the chart
                ' slot and the _dett file is the detail.
                _reportFileGrafico = "esp_periodi_stat.rpt"
                DG_PannelloFiltri.ReportDettaglio = True
                DG_PannelloFiltri.ReportGrafico = True
            ' EnumReportEspletamenti has no value 9: the indices go straight from 8 to 10.
            Case AppConstants.EnumReportEspletamenti.ereZonaProvCliVoucher
                _reportFileDettaglio = "esp_periodo_z_prov_cli_vo.rpt"
                DG_PannelloFiltri.ReportDettaglio = True
            Case AppConstants.EnumReportEspletamenti.erePeriodoDestClienti
                _reportFileRiepilogo = "esp_dest_cli_periodi.rpt"
                DG_PannelloFiltri.ReportRiepilogo = True
            Case AppConstants.EnumReportEspletamenti.ereZonaProvCli
                _reportFileRiepilogo = "esp_zon_prv_cli.rpt"
                DG_PannelloFiltri.ReportRiepilogo = True
            Case AppConstants.EnumReportEspletamenti.ereAgenziaCatOperatore
                _reportFileDettaglio = "esp_agz_cat_ope_dett.rpt"
                ' In ereAgenziaCatOperatore, the chart slot takes the file ending in _sint, and
                ' the summary takes the file with no suffix.
                _reportFileRiepilogo = "esp_agz_cat_ope.rpt"
                _reportFileGrafico = "esp_agz_cat_ope_sint.rpt"
                DG_PannelloFiltri.ReportDettaglio = True
                DG_PannelloFiltri.ReportRiepilogo = True
                DG_PannelloFiltri.ReportGrafico = True
            Case AppConstants.EnumReportEspletamenti.erePeriodoOperatore
                _reportFileDettaglio = "esp_periodi_operatore.rpt"
                DG_PannelloFiltri.ReportDettaglio = True
            Case AppConstants.EnumReportEspletamenti.ereCatOperatoreAgenzia
                ' Unlike ereAgenziaCatOperatore, ereCatOperatoreAgenzia sets only a detail file.
                _reportFileDettaglio = "esp_cat_ope_agz_dett.rpt"
                DG_PannelloFiltri.ReportDettaglio = True
            Case AppConstants.EnumReportEspletamenti.ereVendutoDest2
                ' The four Venduto cases from here on each set a single detail file.
                _reportFileDettaglio = "esp_dest2.rpt"
                DG_PannelloFiltri.ReportDettaglio = True
            Case AppConstants.EnumReportEspletamenti.ereVendutoStat1
                _reportFileDettaglio = "esp_codstat1.rpt"
                DG_PannelloFiltri.ReportDettaglio = True
            Case AppConstants.EnumReportEspletamenti.ereVendutoStat2
                _reportFileDettaglio = "esp_codstat2.rpt"
                DG_PannelloFiltri.ReportDettaglio = True
            Case AppConstants.EnumReportEspletamenti.ereVendutoSta1Stat2
                _reportFileDettaglio = "esp_codstat1stat2.rpt"
                DG_PannelloFiltri.ReportDettaglio = True
            Case AppConstants.EnumReportEspletamenti.erePeriodoOpNetwork
                _reportFileDettaglio = "esp_periodi_op_Net.rpt"
                DG_PannelloFiltri.ReportDettaglio = True
            Case AppConstants.EnumReportEspletamenti.erePresenzeMese
                _reportFileDettaglio = "esp_mese.rpt"
                DG_PannelloFiltri.ReportDettaglio = True
            Case AppConstants.EnumReportEspletamenti.ereTipoBt
                _reportFileDettaglio = "esp_tipoBT.rpt"
                DG_PannelloFiltri.ReportDettaglio = True
        End Select

    End Sub

    Private Sub frmReportEspletamenti_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The tax-exclusion checkbox is hidden before the tasse key of the Filtri section in
        ' titoli.ini is read.
        DG_PannelloFiltri.CkbEscTasse.Visible = False
        If DG_FunzioniComuni.Leggi("Filtri", "tasse", "titoli.ini") = "si" And _
            DG_PannelloFiltri.CkbEscTasse.Visible Then
            DG_PannelloFiltri.CkbEscTasse.Checked = True
        End If

    End Sub

    ''' <summary>
    ''' Sets up the lookup grid for the filter named NomeFiltro and fills it with the distinct
    ''' values of the matching OBRETOR column. Every list is ordered by its code column. Lists that
    ''' have a description column add it as a second grid column marked "NO", while the code column
    ''' is the one marked "BOTTONE".
    ''' </summary>
    Private Sub DG_PannelloFiltri_DG_ApriListaRicerca(ByRef ObjDestinazione As MaskedTextBox, _
                                                      ByVal RicercaConPuntino As String, _
                                                      ByVal NomeFiltro As String, _
                                                      ByRef FormRicerca As Form) Handles DG_PannelloFiltri.DG_ApriListaRicerca
        ' ris holds the result of LeggiDati. -1 means a database error, 0 means no rows, and any
        ' other value means rows were read.
        Dim ris As Integer
        Dim lista As New GrigliaReport
        lista.TipoMdb = "ESP1.MDB"
        ' oDT is filled by LeggiDati and then handed to PopolaGriglia.
        Dim oDT As New DataTable
        ris = 0

        ' The grid is attached to FormRicerca before any column or query is set on it.
        lista.Parent = FormRicerca
        ' The five date filters and Tipo servizio have no case here. For those labels, lista still
        ' has no columns and no SQL when LeggiDati runs below.
        Select Case NomeFiltro
            Case "Agenzia"
                ' The DG_AggiungiColonna arguments are the same in every call except the first two
                ' and the ninth and tenth. The code column gets True and "BOTTONE" in those
                ' positions, and a description column gets False and "NO".
                lista.DG_AggiungiColonna("Agenzia", "Agenzia", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "", -1, False)
                lista.SetSqlString = "SELECT DISTINCT Agenzia " & _
                                     " FROM OBRETOR ORDER BY Agenzia"
            Case "Promotore"
                lista.DG_AggiungiColonna("Promotore Pratica", "Promotore Pratica", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "", -1, False)
                lista.SetSqlString = "SELECT DISTINCT [Promotore Cl Pratica] " & _
                                     " FROM OBRETOR ORDER BY [Promotore Cl Pratica]"
            Case "Gruppo/Network"
                lista.DG_AggiungiColonna("Gruppo", "Gruppo", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "", -1, False)
                lista.DG_AggiungiColonna("Descrizione", "Descrizione", "String", True, 0, False, False, False, False, "NO", False, "", "", "", "", "", "", -1, False)
                ' DISTINCT applies to the code and description pair, so a code stored with two
                ' different descriptions appears twice. The code is selected first, matching the
                ' order in which the grid columns are added.
                lista.SetSqlString = "SELECT DISTINCT [Gruppo OP], [Descr gruppo OP] " & _
                                    " FROM OBRETOR ORDER BY [Gruppo OP]"

            Case "Filiale"
                lista.DG_AggiungiColonna("Filiale", "Filiale", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "", -1, False)
                lista.DG_AggiungiColonna("Descrizione", "Descrizione", "String", True, 0, False, False, False, False, "NO", False, "", "", "", "", "", "", -1, False)
                lista.SetSqlString = _
                                  "SELECT DISTINCT [filiale], " & _
                                                  "[Des filiale] " & _
                                 " FROM OBRETOR ORDER BY [filiale]"
            Case "Cliente"
                lista.DG_AggiungiColonna("Cliente", "Cliente", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "", -1, False)
                ' Cliente lists only codes. No description column is added or selected.
                lista.SetSqlString = _
                                  "SELECT DISTINCT Cliente FROM OBRETOR ORDER BY Cliente"
            Case "Categoria cliente"
                lista.DG_AggiungiColonna("Cat cl", "Categoria Cliente", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "", -1, False)
                lista.DG_AggiungiColonna("Descrizione", "Descrizione", "String", True, 0, False, False, False, False, "NO", False, "", "", "", "", "", "", -1, False)
                lista.SetSqlString = _
                                  "SELECT DISTINCT [Cat Cl], [descr cat cl] FROM OBRETOR ORDER BY [Cat Cl]"
            Case "Zona cliente"
                lista.DG_AggiungiColonna("Zona Cl", "Zona Cliente", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "", -1, False)
                lista.DG_AggiungiColonna("Descrizione", "Descrizione", "String", True, 0, False, False, False, False, "NO", False, "", "", "", "", "", "", -1, False)
                lista.SetSqlString = _
                                "SELECT DISTINCT [Zona Cl], [descr zona Cl] FROM OBRETOR ORDER BY [Zona Cl]"
            Case "Attività cliente"
                lista.DG_AggiungiColonna("Att Cl", "Attività Cliente", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "", -1, False)
                lista.DG_AggiungiColonna("Descrizione", "Descrizione", "String", True, 0, False, False, False, False, "NO", False, "", "", "", "", "", "", -1, False)
                lista.SetSqlString = _
                                  "SELECT DISTINCT [Att Cl], [descr att cl] " & _
                                  "FROM OBRETOR " & _
                                  "ORDER BY [Att Cl]"
            Case "Cod.Statistico espletamento"
                lista.DG_AggiungiColonna("Stat", "Cod Statistico", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "", -1, False)
                lista.DG_AggiungiColonna("Descrizione", "Descrizione", "String", True, 0, False, False, False, False, "NO", False, "", "", "", "", "", "", -1, False)
                ' Cod.Statistico espletamento lists the [desc stat] description next to its code,
                ' which is the same "stat" column getFiltro filters on.
                lista.SetSqlString = "SELECT DISTINCT Stat, [desc stat]" & _
                                     " FROM OBRETOR ORDER BY Stat"
            Case "Cod.Statistico 1 pratica"
                lista.DG_AggiungiColonna("stat pr", "Cod Stat1 Pratiche", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "", -1, False)
                lista.DG_AggiungiColonna("Descrizione", "Descrizione", "String", True, 0, False, False, False, False, "NO", False, "", "", "", "", "", "", -1, False)
                lista.SetSqlString = _
                                  "SELECT DISTINCT [stat pr], [DESC STAT PR] " & _
                                 " FROM OBRETOR ORDER BY [stat pr]"
            Case "Cod.Statistico 2 pratica"
                lista.DG_AggiungiColonna("Stat 2 PR", "Cod Stat2 Pratiche", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "", -1, False)
                lista.DG_AggiungiColonna("Descrizione", "Descrizione", "String", True, 0, False, False, False, False, "NO", False, "", "", "", "", "", "", -1, False)
                lista.SetSqlString = _
                                  "SELECT DISTINCT [Stat 2 PR],[DESC STAT2 PR] " & _
                                 " FROM OBRETOR ORDER BY [Stat 2 PR]"
            Case "Cod.Descrittivo 2 espletamento"
                lista.DG_AggiungiColonna("dest2", "Cod Statistico Rag3", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "", -1, False)
                lista.DG_AggiungiColonna("Descrizione", "Descrizione", "String", True, 0, False, False, False, False, "NO", False, "", "", "", "", "", "", -1, False)
                lista.SetSqlString = _
                                  "SELECT DISTINCT [dest2], [descrizione dest2] FROM OBRETOR ORDER BY [dest2]"
            Case "Operatore"
                lista.DG_AggiungiColonna("operatore", "Cod Operatore", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "", -1, False)
                lista.SetSqlString = _
                                  "SELECT DISTINCT [operatore] " & _
                                  "FROM OBRETOR " & _
                                  "ORDER BY [operatore]"
            Case "Categoria operatore"
                lista.DG_AggiungiColonna("cat op", "Cat Operatore", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "", -1, False)
                ' From Categoria operatore onward, the first argument of the description column is
                ' its source column name, not "Descrizione" as in the earlier lists.
                lista.DG_AggiungiColonna("descr cat op", "Descrizione", "String", True, 0, False, False, False, False, "NO", False, "", "", "", "", "", "", -1, False)
                lista.SetSqlString = _
                                  "SELECT DISTINCT [cat op], [descr cat op] " & _
                                  "FROM OBRETOR " & _
                                  "ORDER BY [cat op]"
            Case "Zona operatore"
                lista.DG_AggiungiColonna("zona op", "Zona Operatore", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "", -1, False)
                lista.DG_AggiungiColonna("descr zona op", "Descrizione", "String", True, 0, False, False, False, False, "NO", False, "", "", "", "", "", "", -1, False)
                lista.SetSqlString = _
                                  "SELECT DISTINCT [zona op], [descr zona op] " & _
                                  "FROM OBRETOR " & _
                                  "ORDER BY [zona op]"
            Case "Attività operatore"
                lista.DG_AggiungiColonna("att op", "Att Operatore", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "", -1, False)
                lista.DG_AggiungiColonna("descr att op", "Descrizione", "String", True, 0, False, False, False, False, "NO", False, "", "", "", "", "", "", -1, False)
                lista.SetSqlString = _
                                  "SELECT DISTINCT [att op], [descr att op] " & _
                                  "FROM OBRETOR " & _
                                  "ORDER BY [att op]"

            Case "Voucher"
                ' Voucher, Programma and Stato pratica list only their code column, like Agenzia,
                ' Cliente and Operatore.
                lista.DG_AggiungiColonna("voucher", "Voucher", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "", -1, False)
                lista.SetSqlString = _
                                  "SELECT DISTINCT [voucher] " & _
                                  "FROM OBRETOR " & _
                                  "ORDER BY [voucher]"
            Case "Categoria voucher"
                lista.DG_AggiungiColonna("cat vo", "Cat Voucher", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "", -1, False)
                lista.DG_AggiungiColonna("descr cat vo", "Descrizione", "String", True, 0, False, False, False, False, "NO", False, "", "", "", "", "", "", -1, False)
                lista.SetSqlString = _
                                  "SELECT DISTINCT [cat vo], [descr cat vo] " & _
                                  "FROM OBRETOR " & _
                                  "ORDER BY [cat vo]"

            Case "Zona voucher"
                lista.DG_AggiungiColonna("zona vo", "Zona Voucher", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "", -1, False)
                lista.DG_AggiungiColonna("descr zona vo", "Descrizione", "String", True, 0, False, False, False, False, "NO", False, "", "", "", "", "", "", -1, False)
                lista.SetSqlString = _
                                  "SELECT DISTINCT [zona vo], [descr zona vo] " & _
                                  "FROM OBRETOR " & _
                                  "ORDER BY [zona vo]"
            Case "Attività voucher"
                lista.DG_AggiungiColonna("att vo", "Att Voucher", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "", -1, False)
                lista.DG_AggiungiColonna("descr att vo", "Descrizione", "String", True, 0, False, False, False, False, "NO", False, "", "", "", "", "", "", -1, False)
                lista.SetSqlString = _
                                  "SELECT DISTINCT [att vo], [descr att vo] " & _
                                  "FROM OBRETOR " & _
                                  "ORDER BY [att vo]"

            Case "Programma"
                lista.DG_AggiungiColonna("programma", "Programma", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "", -1, False)
                lista.SetSqlString = _
                                  "SELECT DISTINCT [programma] " & _
                                  "FROM OBRETOR " & _
                                  "ORDER BY [programma]"
            Case "Stato pratica"
                lista.DG_AggiungiColonna("stato pra", "Stato Pra", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "", -1, False)
                lista.SetSqlString = _
                                  "SELECT DISTINCT [stato pra] " & _
                                  "FROM OBRETOR " & _
                                  "ORDER BY [stato pra]"

        End Select

        '-------------------------------------------------
        'LEGGE DAL DATABASE E POPOLA LA GRIGLIA
        ris = lista.LeggiDati(oDT)

        ' For -1 and for 0, a message is shown and the grid is left unfilled. PopolaGriglia runs
        ' only when LeggiDati returned any other value.
        If ris = -1 Then
            MessageBox.Show("Si è verificato un errore durante l'accesso al database")
        ElseIf ris = 0 Then
            MessageBox.Show("Il database non contiene record")
        Else
            ' PopolaGriglia receives the rows in the order of the query's ORDER BY on the code
            ' column.
            lista.PopolaGriglia(oDT)
            '-------------------------------------------------
        End If
    End Sub

End Class
