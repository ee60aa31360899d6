' Builds the booking report screen on top of frmReportBase: it points the form at PRA1.mdb,
' registers the filter rows, turns each filled row into a condition on the OBRETOR table, and
' picks the layout files for the chosen report type. Filter captions are the link between the
' parts, since creaPannelloFiltri registers them and both getFiltro and the lookup handler match
' them by exact text, apostrophes and accents included. setReportFiles reads _reportIndex and sets
' the _reportFile fields, panel flags and button captions together. When the panel asks for a
' value list, the handler builds a distinct-value query on OBRETOR and fills a grid shown on the
' panel's search form.
Imports Obretor.Statistiche.Common
''' <summary>
''' Report screen for bookings. It reads the OBRETOR table of PRA1.mdb and supplies the filter
''' panel, the filter-to-condition mapping and the report layouts for each report type.
''' </summary>
Public Class frmReportPratiche
    Inherits frmReportBase


    Public FlagTasse As Integer = 1
    ''' <summary>
    ''' Inside DG_ApriListaRicerca the ByRef parameter of the same name shadows this field, so that
    ''' handler works with the form the panel passes in, not with this field.
    ''' </summary>
    Public WithEvents FormRicerca As System.Windows.Forms.Form

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Sets the database and the filter rows together, so the date filters and the value lists
    ''' share one PRA1.mdb. Each caption given here must appear unchanged in getFiltro, or the row
    ''' adds no condition, and in DG_ApriListaRicerca, or its list query is never chosen.
    ''' </summary>
    Protected Overrides Sub creaPannelloFiltri()
        ' The path is built by joining the application working directory, a backslash and the file
        ' name, so the file must sit directly in that directory, for example a working directory
        ' of C:\App gives C:\App\PRA1.mdb.
        Me.DatabasePath = MyApp.AppWorkingDirectory + "\" + "PRA1.mdb"
        With DG_PannelloFiltri
            ' The three date rows take the "00/00/00" mask, a two-digit day, month and year, and
            ' getFiltro sends them to getFiltroData rather than getFiltroText.
            .AddFiltro("Data pratica", DG_ControlloFiltro.ValTipoFiltro.Data, "00/00/00", "", "", "", "", False, "DG_ControlloFiltro1", False, "")
            .AddFiltro("Inizio pratica", DG_ControlloFiltro.ValTipoFiltro.Data, "00/00/00", "", "", "", "", False, "DG_ControlloFiltro2", False, "")
            .AddFiltro("Fine pratica", DG_ControlloFiltro.ValTipoFiltro.Data, "00/00/00", "", "", "", "", False, "DG_ControlloFiltro3", False, "")
            ' Only the first six rows get a control name (DG_ControlloFiltro1 to
            ' DG_ControlloFiltro6); the rows from Cliente on pass an empty name.
            .AddFiltroCombo("Agenzia", DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "DG_ControlloFiltro4", False, "")
            .AddFiltroCombo("Promotore Pratica", DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "DG_ControlloFiltro5", False, "")
            .AddFiltroCombo("Gruppo/Network", DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "DG_ControlloFiltro6", False, "")
            .AddFiltroCombo("Cliente", DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "", False, "")
            .AddFiltroCombo("Categoria", DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "", False, "")
            .AddFiltroCombo("Zona", DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "", False, "")
            .AddFiltroCombo("Attività", DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "", False, "")
            .AddFiltroCombo("Cod.Statistico 1", DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "", False, "")
            .AddFiltroCombo("Cod.Stat. 1 - Rag.1", DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "", False, "")
            .AddFiltroCombo("Cod.Stat. 1 - Rag.2", DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "", False, "")
            .AddFiltroCombo("Cod.Stat. 1 - Rag.3", DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "", False, "")
            .AddFiltroCombo("Cod.Stat. 1 - Rag.4", DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "", False, "")
            .AddFiltroCombo("Cod.Statistico 2", DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "", False, "")
            .AddFiltroCombo("Cod.Statistico 3", DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "", False, "")
            .AddFiltroCombo("Cod.Statistico 4", DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "", False, "")
            .AddFiltroCombo("Cod.Statistico 5", DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "", False, "")
            .AddFiltroCombo("Cod.Statistico 6", DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "", False, "")
            .AddFiltroCombo("Nazione", DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "", False, "")
            .AddFiltroCombo("Filiale", DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "", False, "")
            .AddFiltroCombo("Settore", DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "", False, "")
            .AddFiltroCombo("Utente", DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "", False, "")
            .AddFiltroCombo("Programma", DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "", False, "")
            .AddFiltroCombo("Destinazione", DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "", False, "")
            .AddFiltroCombo("1° Beneficiario", DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "", False, "")
            .AddFiltroCombo("Ns Referente", DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "", False, "")
            .AddFiltroCombo("Citta'", DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "", False, "")
            .AddFiltroCombo("Provincia", DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "", False, "")
            .AddFiltroCombo("Stato pratica", DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "", False, "")
            ' Runs last, once every filter row has been added, and receives an empty array.
            .DG_ComponiPannelloFiltri(New String() {})
        End With
    End Sub


    ''' <summary>
    ''' Maps the caption picked in the row's combo to an OBRETOR column and hands both text boxes to
    ''' a shared builder. Date rows report problems through raisedError, while text rows go through
    ''' getFiltroText, which gets Utilizzato by reference and may set it. The column passed is often
    ''' not the caption: Gruppo/Network becomes Gruppo, Categoria becomes Cat, Attività becomes Att,
    ''' and Destinazione becomes dest.
    ''' </summary>
    Protected Overrides Function getFiltro(ByVal ctrlFiltro As DG_ControlloFiltro, ByRef Utilizzato As Boolean, ByRef raisedError As String) As String
        Select Case ctrlFiltro.DG_Cmb_Filtro.Text
            Case "Data pratica"
                Return Me.getFiltroData("Obretor", "Data", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, raisedError)
            Case "Inizio pratica"
                Return Me.getFiltroData("Obretor", "Inizio", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, raisedError)
            Case "Fine pratica"
                Return Me.getFiltroData("Obretor", "Fine", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, raisedError)
            Case "Agenzia"
                Return Me.getFiltroText("Obretor", "Agenzia", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Promotore Pratica"
                ' The column name contains a space and is passed bare; no brackets are added here,
                ' unlike in the lookup queries further down.
                Return Me.getFiltroText("Obretor", "Promotore Pratica", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Gruppo/Network"
                Return Me.getFiltroText("Obretor", "Gruppo", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Cliente"
                Return Me.getFiltroText("Obretor", "Cliente", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Categoria"
                Return Me.getFiltroText("Obretor", "Cat", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Zona"
                Return Me.getFiltroText("Obretor", "Zona", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Attività"
                Return Me.getFiltroText("Obretor", "Att", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Cod.Statistico 1"
                ' Cod.Statistico 1 maps to Stat with no digit, while codes 2 to 6 map to Stat2 to
                ' Stat6, and the four groupings map to Rag1 to Rag4.
                Return Me.getFiltroText("Obretor", "Stat", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Cod.Stat. 1 - Rag.1"
                Return Me.getFiltroText("Obretor", "Rag1", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Cod.Stat. 1 - Rag.2"
                Return Me.getFiltroText("Obretor", "Rag2", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Cod.Stat. 1 - Rag.3"
                Return Me.getFiltroText("Obretor", "Rag3", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Cod.Stat. 1 - Rag.4"
                Return Me.getFiltroText("Obretor", "Rag4", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Cod.Statistico 2"
                Return Me.getFiltroText("Obretor", "Stat2", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Cod.Statistico 3"
                Return Me.getFiltroText("Obretor", "Stat3", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Cod.Statistico 4"
                Return Me.getFiltroText("Obretor", "Stat4", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Cod.Statistico 5"
                Return Me.getFiltroText("Obretor", "Stat5", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Cod.Statistico 6"
                Return Me.getFiltroText("Obretor", "Stat6", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Nazione"
                Return Me.getFiltroText("Obretor", "Nazione", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Filiale"
                Return Me.getFiltroText("Obretor", "Filiale", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Settore"
                Return Me.getFiltroText("Obretor", "Settore", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Utente"
                Return Me.getFiltroText("Obretor", "Utente", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Programma"
                Return Me.getFiltroText("Obretor", "programma", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Destinazione"
                Return Me.getFiltroText("Obretor", "dest", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "1° Beneficiario"
                Return Me.getFiltroText("Obretor", "benef", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Ns Referente"
                ' Ns Referente filters on the same column as the Utente row (case aside), which
                ' matches the lookup list below, where referents are read from Utente under the
                ' alias Referente.
                Return Me.getFiltroText("Obretor", "utente", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Citta'"
                ' The column name carries an apostrophe and is passed as written, as in the lookup
                ' query for this caption.
                Return Me.getFiltroText("Obretor", "citta'", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Provincia"
                Return Me.getFiltroText("Obretor", "prv", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Stato pratica"
                Return Me.getFiltroText("Obretor", "Stato Pra", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)

        End Select
        ' Reached by any caption not listed above, for example a row added in creaPannelloFiltri
        ' without a matching case here; that row then yields an empty condition.
        Return ""
    End Function

    ''' <summary>
    ''' Two passes over the same _reportIndex. The first sets button captions and the second sets
    ''' layout files and the flags that enable each button. A report type found in neither pass
    ''' leaves all of these fields as they already were.
    ''' </summary>
    Protected Overrides Sub setReportFiles()
        Select Case _reportIndex
            ' These four reports use the chart button for the internal layout and the detail
            ' button for the external one. The second Select keeps that pairing: for example,
            ' erpElencoPraDestProcap puts pra_dest_procap_int.rpt on the chart button
            ' and pra_dest_procap_ext.rpt on the detail button. Swapping the files without
            ' swapping the captions would mislabel them.
            Case AppConstants.EnumReportPratiche.erpElencoPratichePromotore, AppConstants.EnumReportPratiche.erpPeriodoPromotori, AppConstants.EnumReportPratiche.erpPeriodoPromotoriSenzaClienti, AppConstants.EnumReportPratiche.erpElencoPraDestProcap
                Me.DG_PannelloFiltri.btnGrafico.Text = "Uso Interno"
                Me.DG_PannelloFiltri.btnDettaglio.Text = "Uso Esterno"
            ' The gross promoter report relabels only the detail button; its chart caption is not
            ' set here.
            Case AppConstants.EnumReportPratiche.erpPeriodoPromotoriLordo
                Me.DG_PannelloFiltri.btnDettaglio.Text = "Dettaglio"
        End Select


        Select Case _reportIndex
            ' A report with all three layouts: detail, summary and chart. The Tot variant that
            ' follows uses the same set of files with a _tot suffix.
            Case AppConstants.EnumReportPratiche.erpZonaProvCliente
                _reportFileDettaglio = "pra_zon_prv_cli.rpt"
                _reportFileRiepilogo = "pra_zon_prv_cli_riep.rpt"
                _reportFileGrafico = "pra_gra_zona.rpt"
                Me.DG_PannelloFiltri.ReportDettaglio = True
                Me.DG_PannelloFiltri.ReportRiepilogo = True
                Me.DG_PannelloFiltri.ReportGrafico = True

            Case AppConstants.EnumReportPratiche.erpZonaProvClienteTot
                _reportFileDettaglio = "pra_zon_prv_cli_tot.rpt"
                _reportFileRiepilogo = "pra_zon_prv_cli_riep_tot.rpt"
                _reportFileGrafico = "pra_gra_zona_tot.rpt"
                Me.DG_PannelloFiltri.ReportDettaglio = True
                Me.DG_PannelloFiltri.ReportRiepilogo = True
                Me.DG_PannelloFiltri.ReportGrafico = True

            ' The promoter variants have detail and summary layouts but no chart file, so only
            ' those two flags are set.
            Case AppConstants.EnumReportPratiche.erpZonaProvClientePromotori
                _reportFileDettaglio = "pra_zon_prv_cli_promotori.rpt"
                _reportFileRiepilogo = "pra_zon_prv_cli_promotori_riep.rpt"
                Me.DG_PannelloFiltri.ReportDettaglio = True
                Me.DG_PannelloFiltri.ReportRiepilogo = True

            Case AppConstants.EnumReportPratiche.erpZonaProvClientePromotoriTot
                _reportFileDettaglio = "pra_zon_prv_cli_promotori_tot.rpt"
                _reportFileRiepilogo = "pra_zon_prv_cli_promotori_riep_tot.rpt"
                Me.DG_PannelloFiltri.ReportDettaglio = True
                Me.DG_PannelloFiltri.ReportRiepilogo = True

            Case AppConstants.EnumReportPratiche.erpGraficoDestinazioni
                _reportFileGrafico = "pra_periodo_destinazione.rpt"
                Me.DG_PannelloFiltri.ReportGrafico = True

            ' Shows the statistical-code combo and preselects the entry at index 4, while the
            ' three per-statistic detail reports further down preselect index 0. The assignment
            ' fails if the combo holds fewer than five entries.
            Case AppConstants.EnumReportPratiche.erpGraficoCodStatistici
                Me.DG_PannelloFiltri.CmbCodStat.Visible = True
                Me.DG_PannelloFiltri.CmbCodStat.SelectedIndex = 4
                _reportFileGrafico = "pra_periodo_stat_riep.rpt"
                Me.DG_PannelloFiltri.ReportGrafico = True

            Case AppConstants.EnumReportPratiche.erpProgrammaZonaProvCliente
                _reportFileDettaglio = "pra_prg_zon_prv_cli.rpt"
                _reportFileRiepilogo = "pra_prg_zon_prv_cli_riep.rpt"
                Me.DG_PannelloFiltri.ReportDettaglio = True
                Me.DG_PannelloFiltri.ReportRiepilogo = True

            Case AppConstants.EnumReportPratiche.erpGraficoCliente
                _reportFileGrafico = "pra_periodo_clienti.rpt"
                Me.DG_PannelloFiltri.ReportGrafico = True

            ' Single-layout reports set one file and one flag; the other _reportFile fields and
            ' flags keep whatever they held before this call.
            Case AppConstants.EnumReportPratiche.erpElencoPratiche
                _reportFileDettaglio = "pra_pratiche.rpt"
                Me.DG_PannelloFiltri.ReportDettaglio = True

            Case AppConstants.EnumReportPratiche.erpElencoPraticheTipologiaCliente
                _reportFileDettaglio = "pra_cat_grp_clienti.rpt"
                Me.DG_PannelloFiltri.ReportDettaglio = True

            Case AppConstants.EnumReportPratiche.erpElencoPraticheDestinazione
                _reportFileDettaglio = "pra_destinazione.rpt"
                Me.DG_PannelloFiltri.ReportDettaglio = True

            ' Under the first pass this case puts "Uso Interno" on the chart button, so the chart
            ' button opens pra_pratiche_prom.rpt and the "Uso Esterno" detail button opens
            ' pra_pratiche_prom_ext.rpt.
            Case AppConstants.EnumReportPratiche.erpElencoPratichePromotore
                _reportFileGrafico = "pra_pratiche_prom.rpt"
                _reportFileDettaglio = "pra_pratiche_prom_ext.rpt"
                Me.DG_PannelloFiltri.ReportGrafico = True
                Me.DG_PannelloFiltri.ReportDettaglio = True

            Case AppConstants.EnumReportPratiche.erpPeriodo
                _reportFileDettaglio = "pra_periodo_periodi.rpt"
                Me.DG_PannelloFiltri.ReportDettaglio = True

            Case AppConstants.EnumReportPratiche.erpGestPraticheUtenti
                _reportFileGrafico = "pra_periodo_utenti.rpt"
                Me.DG_PannelloFiltri.ReportGrafico = True

            Case AppConstants.EnumReportPratiche.erpGestPraticheFiliali
                _reportFileRiepilogo = "pra_periodo_filiali_riep.rpt"
                Me.DG_PannelloFiltri.ReportRiepilogo = True

            Case AppConstants.EnumReportPratiche.erpPeriodoNonProvv
                _reportFileDettaglio = "pra_period_np.rpt"
                Me.DG_PannelloFiltri.ReportDettaglio = True

            ' As in the case above, the internal layout goes on the chart button and the external
            ' layout goes on the detail button.
            Case AppConstants.EnumReportPratiche.erpPeriodoPromotori
                _reportFileGrafico = "pra_periodo_promotori_interno.rpt"
                _reportFileDettaglio = "pra_periodo_promotori.rpt"
                Me.DG_PannelloFiltri.ReportDettaglio = True
                Me.DG_PannelloFiltri.ReportGrafico = True

            Case AppConstants.EnumReportPratiche.erpProfitLoss
                _reportFileDettaglio = "pra_profit_loss.rpt"
                Me.DG_PannelloFiltri.ReportDettaglio = True

            ' The three per-statistic detail reports (servizio, cliente, operatore) share the same
            ' setup and differ only in the layout file.
            Case AppConstants.EnumReportPratiche.erpPraStatServizio
                Me.DG_PannelloFiltri.CmbCodStat.Visible = True
                Me.DG_PannelloFiltri.CmbCodStat.SelectedIndex = 0
                _reportFileDettaglio = "pra_stat_esp_servizio.rpt"
                Me.DG_PannelloFiltri.ReportDettaglio = True

            Case AppConstants.EnumReportPratiche.erpPraStatCliente
                Me.DG_PannelloFiltri.CmbCodStat.Visible = True
                Me.DG_PannelloFiltri.CmbCodStat.SelectedIndex = 0
                _reportFileDettaglio = "pra_stat_esp_cliente.rpt"
                Me.DG_PannelloFiltri.ReportDettaglio = True

            Case AppConstants.EnumReportPratiche.erpPraStatOperatore
                Me.DG_PannelloFiltri.CmbCodStat.Visible = True
                Me.DG_PannelloFiltri.CmbCodStat.SelectedIndex = 0
                _reportFileDettaglio = "pra_stat_esp_operatore.rpt"
                Me.DG_PannelloFiltri.ReportDettaglio = True

            Case AppConstants.EnumReportPratiche.erpElencoPraDestProcap
                _reportFileDettaglio = "pra_dest_procap_ext.rpt"
                _reportFileGrafico = "pra_dest_procap_int.rpt"
                Me.DG_PannelloFiltri.ReportDettaglio = True
                Me.DG_PannelloFiltri.ReportGrafico = True

            ' Unlike erpGraficoCodStatistici, this summary chart does not touch the
            ' statistical-code selector.
            Case AppConstants.EnumReportPratiche.erpGraficoCodStatistici2
                _reportFileGrafico = "pra_periodo_stat_riep2.rpt"
                Me.DG_PannelloFiltri.ReportGrafico = True

            ' The two Ext cases use only the external summary layouts and offer them through the
            ' detail button.
            Case AppConstants.EnumReportPratiche.erpZonaProvClienteExt
                _reportFileDettaglio = "pra_zon_prv_cli_riep_ext.rpt"
                Me.DG_PannelloFiltri.ReportDettaglio = True

            Case AppConstants.EnumReportPratiche.erpZonaProvClienteExtTot
                _reportFileDettaglio = "pra_zon_prv_cli_riep_ext_tot.rpt"
                Me.DG_PannelloFiltri.ReportDettaglio = True

            Case AppConstants.EnumReportPratiche.erpPeriodoPromotoriTot
                _reportFileDettaglio = "pra_periodo_promotoriTot.rpt"
                Me.DG_PannelloFiltri.ReportDettaglio = True

            ' Same pairing as erpPeriodoPromotori, with the no_clienti layouts for both buttons.
            Case AppConstants.EnumReportPratiche.erpPeriodoPromotoriSenzaClienti
                _reportFileGrafico = "pra_periodo_promotori_interno_no_clienti.rpt"
                _reportFileDettaglio = "pra_periodo_promotori_no_clienti.rpt"
                Me.DG_PannelloFiltri.ReportDettaglio = True
                Me.DG_PannelloFiltri.ReportGrafico = True

            Case AppConstants.EnumReportPratiche.erpPeriodoPromotoriLordo
                _reportFileDettaglio = "pra_periodo_promotori_lordo.rpt"
                Me.DG_PannelloFiltri.ReportDettaglio = True

            ' The gross variant of the destinations chart: same setup as erpGraficoDestinazioni
            ' with a _lordo file.
            Case AppConstants.EnumReportPratiche.erpGraficoDestinazioniLordo
                _reportFileGrafico = "pra_periodo_destinazione_lordo.rpt"
                Me.DG_PannelloFiltri.ReportGrafico = True



        End Select
    End Sub

    ''' <summary>
    ''' Hides the tax-exclusion checkbox, then reads the tasse key from the Filtri section of
    ''' titoli.ini. The box is ticked only when that key reads "si" and the box is visible at that
    ''' moment.
    ''' </summary>
    Private Sub frmReportPratiche_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.DG_PannelloFiltri.CkbEscTasse.Visible = False
        ' And does not short-circuit, so the ini file is read on every load even when the
        ' visibility test fails.
        If (DG_FunzioniComuni.Leggi("Filtri", "tasse", "titoli.ini") = "si" And Me.DG_PannelloFiltri.CkbEscTasse.Visible = True) Then
            Me.DG_PannelloFiltri.CkbEscTasse.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Fills the value-list grid for one filter row. It picks the columns and a DISTINCT query on
    ''' OBRETOR by filter name, reads the rows and either reports an outcome or fills the grid.
    ''' NomeFiltro must match one of the captions registered in creaPannelloFiltri.
    ''' </summary>
    Private Sub DG_PannelloFiltri_DG_ApriListaRicerca(ByRef ObjDestinazione As System.Windows.Forms.MaskedTextBox, ByVal RicercaConPuntino As String, ByVal NomeFiltro As String, ByRef FormRicerca As System.Windows.Forms.Form) Handles DG_PannelloFiltri.DG_ApriListaRicerca
        ' The grid queries PRA1.MDB through its own TipoMdb setting; DatabasePath is not used
        ' here. The name differs from the one in creaPannelloFiltri only in case, which does not
        ' matter for Windows file names.
        Dim GD As New GrigliaReport
        GD.TipoMdb = "PRA1.MDB"

        ' dt receives the rows from LeggiDati, and res holds its outcome code, which decides what
        ' happens after the Select.
        Dim dt As New DataTable
        Dim res As Integer = 0
        ' The panel has already doubled each single quote (ab'c comes as ab''c), so the typed text
        ' sits inside the quoted SQL literals below as it is.
        ' The grid is parented to the search form passed in by the panel, so it appears there and
        ' not on this report screen.
        GD.Parent = FormRicerca
        ' Each case lists the code column first and, where OBRETOR has one, a description column.
        ' Code columns are added with True and "BOTTONE", description columns with False and "NO".
        Select Case NomeFiltro
            Case "Agenzia"
                GD.DG_AggiungiColonna("Agenzia", "Agenzia", "String", True, 0, False, False, False, True, "BOTTONE")
                If RicercaConPuntino = "" Then
                    ' With no prefix typed, the full sorted list of distinct agencies is loaded.
                    GD.SetSqlString = "SELECT DISTINCT Agenzia  FROM OBRETOR ORDER BY Agenzia"
                Else
                    ' A typed prefix turns into a range: for RO the condition is Agenzia between
                    ' 'RO' and 'ROZZZZZZZZZZZ'. Under the database's text ordering this takes in
                    ' values that start with RO, such as ROMA.
                    GD.SetSqlString = "SELECT DISTINCT Agenzia  FROM OBRETOR WHERE Agenzia between '" + RicercaConPuntino + "' and '" + RicercaConPuntino + "ZZZZZZZZZZZ' ORDER BY Agenzia"
                End If
            Case "Promotore Pratica"
                GD.DG_AggiungiColonna("Promotore Pratica", "Promotore Pratica", "String", True, 0, False, False, False, True, "BOTTONE")
                If RicercaConPuntino = "" Then
                    GD.SetSqlString = "SELECT DISTINCT [Promotore Pratica]  FROM OBRETOR ORDER BY [Promotore Pratica]"
                Else
                    GD.SetSqlString = "SELECT DISTINCT [Promotore Pratica]  FROM OBRETOR WHERE [Promotore Pratica] between '" + RicercaConPuntino + "' and '" + RicercaConPuntino + "ZZZZZZZZZZZ' ORDER BY [Promotore Pratica]"
                End If
            Case "Gruppo/Network"
                GD.DG_AggiungiColonna("Gruppo", "Gruppo", "String", True, 0, False, False, False, True, "BOTTONE")
                GD.DG_AggiungiColonna("Descrizione", "Descrizione", "String", True, 0, False, False, False, False, "NO")
                If RicercaConPuntino = "" Then
                    ' DISTINCT covers the code and description pair, so a group code stored with
                    ' two different descriptions appears as two rows.
                    GD.SetSqlString = "SELECT DISTINCT gruppo, [Descr gruppo]  FROM OBRETOR ORDER BY gruppo"
                Else
                    GD.SetSqlString = "SELECT DISTINCT gruppo, [Descr gruppo]  FROM OBRETOR WHERE gruppo between '" + RicercaConPuntino + "' and '" + RicercaConPuntino + "ZZZZZZZZZZZ' ORDER BY gruppo"
                End If
            Case "Cliente"
                GD.DG_AggiungiColonna("Cliente", "Cliente", "String", True, 0, False, False, False, True, "BOTTONE")
                If RicercaConPuntino = "" Then
                    GD.SetSqlString = "SELECT DISTINCT Cliente FROM OBRETOR ORDER BY Cliente"
                Else
                    GD.SetSqlString = "SELECT DISTINCT Cliente FROM OBRETOR WHERE Cliente between '" + RicercaConPuntino + "' and '" + RicercaConPuntino + "ZZZZZZZZZZZ' ORDER BY Cliente"
                End If
            Case "Categoria"
                GD.DG_AggiungiColonna("Cat", "Categoria", "String", True, 0, False, False, False, True, "BOTTONE")
                GD.DG_AggiungiColonna("Descrizione", "Descrizione", "String", True, 0, False, False, False, False, "NO")
                If RicercaConPuntino = "" Then
                    GD.SetSqlString = "SELECT DISTINCT Cat, [descr cat] FROM OBRETOR ORDER BY Cat"
                Else
                    GD.SetSqlString = "SELECT DISTINCT Cat, [descr cat] FROM OBRETOR WHERE Cat between '" + RicercaConPuntino + "' and '" + RicercaConPuntino + "ZZZZZZZZZZZ' ORDER BY Cat"
                End If
            Case "Zona"
                GD.DG_AggiungiColonna("Zona", "Zona", "String", True, 0, False, False, False, True, "BOTTONE")
                GD.DG_AggiungiColonna("Descrizione", "Descrizione", "String", True, 0, False, False, False, False, "NO")
                If RicercaConPuntino = "" Then
                    GD.SetSqlString = "SELECT DISTINCT Zona, [descr zona] FROM OBRETOR ORDER BY Zona"
                Else
                    GD.SetSqlString = "SELECT DISTINCT Zona, [descr zona] FROM OBRETOR WHERE Zona between '" + RicercaConPuntino + "' and '" + RicercaConPuntino + "ZZZZZZZZZZZ' ORDER BY Zona"
                End If
            Case "Attività"
                GD.DG_AggiungiColonna("Att", "Attività", "String", True, 0, False, False, False, True, "BOTTONE")
                GD.DG_AggiungiColonna("Descrizione", "Descrizione", "String", True, 0, False, False, False, False, "NO")
                If RicercaConPuntino = "" Then
                    GD.SetSqlString = "SELECT DISTINCT Att, [descr att] FROM OBRETOR ORDER BY Att"
                Else
                    GD.SetSqlString = "SELECT DISTINCT Att, [descr att] FROM OBRETOR WHERE att between '" + RicercaConPuntino + "' and '" + RicercaConPuntino + "ZZZZZZZZZZZ' ORDER BY Att"
                End If
            Case "Cod.Statistico 1"
                GD.DG_AggiungiColonna("Stat", "Cod Statistico 1", "String", True, 0, False, False, False, True, "BOTTONE")
                GD.DG_AggiungiColonna("Descrizione", "Descrizione", "String", True, 0, False, False, False, False, "NO")
                If RicercaConPuntino = "" Then
                    GD.SetSqlString = "SELECT DISTINCT Stat, [descr stat] FROM OBRETOR ORDER BY Stat"
                Else
                    GD.SetSqlString = "SELECT DISTINCT Stat, [descr stat] FROM OBRETOR WHERE stat between '" + RicercaConPuntino + "' and '" + RicercaConPuntino + "ZZZZZZZZZZZ' ORDER BY Stat"
                End If
            Case "Cod.Stat. 1 - Rag.1"
                GD.DG_AggiungiColonna("Rag1", "Cod Sattistico Rag1", "String", True, 0, False, False, False, True, "BOTTONE")
                GD.DG_AggiungiColonna("Descrizione", "Descrizione", "String", True, 0, False, False, False, False, "NO")
                If RicercaConPuntino = "" Then
                    GD.SetSqlString = "SELECT DISTINCT Rag1, [des raggruppamento1] FROM OBRETOR ORDER BY Rag1"
                Else
                    GD.SetSqlString = "SELECT DISTINCT Rag1, [des raggruppamento1] FROM OBRETOR WHERE rag1 between '" + RicercaConPuntino + "' and '" + RicercaConPuntino + "ZZZZZZZZZZZ' ORDER BY Rag1"
                End If
            Case "Cod.Stat. 1 - Rag.2"
                GD.DG_AggiungiColonna("rag2", "Cod Statistico Rag2", "String", True, 0, False, False, False, True, "BOTTONE")
                GD.DG_AggiungiColonna("Descrizione", "Descrizione", "String", True, 0, False, False, False, False, "NO")
                If RicercaConPuntino = "" Then
                    GD.SetSqlString = "SELECT DISTINCT Rag2, [des raggruppamento2] FROM OBRETOR ORDER BY Rag2"
                Else
                    GD.SetSqlString = "SELECT DISTINCT Rag2, [des raggruppamento2] FROM OBRETOR WHERE rag2 between '" + RicercaConPuntino + "' and '" + RicercaConPuntino + "ZZZZZZZZZZZ' ORDER BY Rag2"
                End If
            Case "Cod.Stat. 1 - Rag.3"
                GD.DG_AggiungiColonna("Rag3", "Cod Statistico Rag3", "String", True, 0, False, False, False, True, "BOTTONE")
                GD.DG_AggiungiColonna("Descrizione", "Descrizione", "String", True, 0, False, False, False, False, "NO")
                If RicercaConPuntino = "" Then
                    GD.SetSqlString = "SELECT DISTINCT Rag3, [des raggruppamento3] FROM OBRETOR ORDER BY Rag3"
                Else
                    GD.SetSqlString = "SELECT DISTINCT Rag3, [des raggruppamento3] FROM OBRETOR WHERE rag3 between '" + RicercaConPuntino + "' and '" + RicercaConPuntino + "ZZZZZZZZZZZ' ORDER BY Rag3"
                End If
            Case "Cod.Stat. 1 - Rag.4"
                GD.DG_AggiungiColonna("Rag4", "Cod Statistico Rag4", "String", True, 0, False, False, False, True, "BOTTONE")
                GD.DG_AggiungiColonna("Descrizione", "Descrizione", "String", True, 0, False, False, False, False, "NO")
                If RicercaConPuntino = "" Then
                    GD.SetSqlString = "SELECT DISTINCT Rag4, [des raggruppamento4] FROM OBRETOR ORDER BY Rag4"
                Else
                    GD.SetSqlString = "SELECT DISTINCT Rag4, [des raggruppamento4] FROM OBRETOR WHERE rag4 between '" + RicercaConPuntino + "' and '" + RicercaConPuntino + "ZZZZZZZZZZZ' ORDER BY Rag4"
                End If
            Case "Cod.Statistico 2"
                GD.DG_AggiungiColonna("Stat2", "Cod Statistico 2", "String", True, 0, False, False, False, True, "BOTTONE")
                GD.DG_AggiungiColonna("Descrizione", "Descrizione", "String", True, 0, False, False, False, False, "NO")
                If RicercaConPuntino = "" Then
                    GD.SetSqlString = "SELECT DISTINCT Stat2, [descr stat2] FROM OBRETOR ORDER BY Stat2"
                Else
                    GD.SetSqlString = "SELECT DISTINCT Stat2, [descr stat2] FROM OBRETOR WHERE stat2 between '" + RicercaConPuntino + "' and '" + RicercaConPuntino + "ZZZZZZZZZZZ' ORDER BY Stat2"
                End If
            Case "Cod.Statistico 3"
                GD.DG_AggiungiColonna("Stat3", "Cod Statistico 3", "String", True, 0, False, False, False, True, "BOTTONE")
                GD.DG_AggiungiColonna("Descrizione", "Descrizione", "String", True, 0, False, False, False, False, "NO")
                If RicercaConPuntino = "" Then
                    GD.SetSqlString = "SELECT DISTINCT Stat3, [descr stat3] FROM OBRETOR ORDER BY Stat3"
                Else
                    GD.SetSqlString = "SELECT DISTINCT Stat3, [descr stat3] FROM OBRETOR WHERE stat3 between '" + RicercaConPuntino + "' and '" + RicercaConPuntino + "ZZZZZZZZZZZ' ORDER BY Stat3"
                End If
            Case "Cod.Statistico 4"
                GD.DG_AggiungiColonna("Stat4", "Cod Statistico 4", "String", True, 0, False, False, False, True, "BOTTONE")
                GD.DG_AggiungiColonna("Descrizione", "Descrizione", "String", True, 0, False, False, False, False, "NO")
                If RicercaConPuntino = "" Then
                    GD.SetSqlString = "SELECT DISTINCT Stat4, [descr stat4] FROM OBRETOR ORDER BY Stat4"
                Else
                    GD.SetSqlString = "SELECT DISTINCT Stat4, [descr stat4] FROM OBRETOR WHERE stat4 between '" + RicercaConPuntino + "' and '" + RicercaConPuntino + "ZZZZZZZZZZZ' ORDER BY Stat4"
                End If
            Case "Cod.Statistico 5"
                GD.DG_AggiungiColonna("Stat5", "Cod Statistico 5", "String", True, 0, False, False, False, True, "BOTTONE")
                GD.DG_AggiungiColonna("Descrizione", "Descrizione", "String", True, 0, False, False, False, False, "NO")
                If RicercaConPuntino = "" Then
                    GD.SetSqlString = "SELECT DISTINCT Stat5, [descr stat5] FROM OBRETOR ORDER BY Stat5"
                Else
                    GD.SetSqlString = "SELECT DISTINCT Stat5, [descr stat5] FROM OBRETOR WHERE stat5 between '" + RicercaConPuntino + "' and '" + RicercaConPuntino + "ZZZZZZZZZZZ' ORDER BY Stat5"
                End If
            Case "Cod.Statistico 6"
                GD.DG_AggiungiColonna("Stat6", "Cod Statistico 6", "String", True, 0, False, False, False, True, "BOTTONE")
                GD.DG_AggiungiColonna("Descrizione", "Descrizione", "String", True, 0, False, False, False, False, "NO")
                If RicercaConPuntino = "" Then
                    GD.SetSqlString = "SELECT DISTINCT Stat6, [descr stat6] FROM OBRETOR ORDER BY Stat6"
                Else
                    GD.SetSqlString = "SELECT DISTINCT Stat6, [descr stat6] FROM OBRETOR WHERE stat6 between '" + RicercaConPuntino + "' and '" + RicercaConPuntino + "ZZZZZZZZZZZ' ORDER BY Stat6"
                End If
            Case "Nazione"
                GD.DG_AggiungiColonna("Nazione", "Nazione", "String", True, 0, False, False, False, True, "BOTTONE")
                If RicercaConPuntino = "" Then
                    GD.SetSqlString = "SELECT DISTINCT Nazione FROM OBRETOR ORDER BY Nazione"
                Else
                    GD.SetSqlString = "SELECT DISTINCT Nazione FROM OBRETOR WHERE Nazione between '" + RicercaConPuntino + "' and '" + RicercaConPuntino + "ZZZZZZZZZZZ' ORDER BY Nazione"
                End If
            Case "Filiale"
                GD.DG_AggiungiColonna("Filiale", "Filiale", "String", True, 0, False, False, False, True, "BOTTONE")
                If RicercaConPuntino = "" Then
                    GD.SetSqlString = "SELECT DISTINCT Filiale FROM OBRETOR ORDER BY Filiale"
                Else
                    GD.SetSqlString = "SELECT DISTINCT Filiale FROM OBRETOR WHERE Filiale between '" + RicercaConPuntino + "' and '" + RicercaConPuntino + "ZZZZZZZZZZZ' ORDER BY Filiale"
                End If
            Case "Settore"
                GD.DG_AggiungiColonna("Settore", "Settore", "String", True, 0, False, False, False, True, "BOTTONE")
                If RicercaConPuntino = "" Then
                    GD.SetSqlString = "SELECT DISTINCT Settore FROM OBRETOR ORDER BY Settore"
                Else
                    GD.SetSqlString = "SELECT DISTINCT Settore FROM OBRETOR WHERE settore between '" + RicercaConPuntino + "' and '" + RicercaConPuntino + "ZZZZZZZZZZZ' ORDER BY Settore"
                End If
            Case "Utente"
                GD.DG_AggiungiColonna("Utente", "Utente", "String", True, 0, False, False, False, True, "BOTTONE")
                If RicercaConPuntino = "" Then
                    GD.SetSqlString = "SELECT DISTINCT Utente FROM OBRETOR ORDER BY Utente"
                Else
                    GD.SetSqlString = "SELECT DISTINCT Utente FROM OBRETOR WHERE utente between '" + RicercaConPuntino + "' and '" + RicercaConPuntino + "ZZZZZZZZZZZ' ORDER BY Utente"
                End If
            Case "Programma"
                GD.DG_AggiungiColonna("programma", "programma", "String", True, 0, False, False, False, True, "BOTTONE")
                If RicercaConPuntino = "" Then
                    GD.SetSqlString = "SELECT DISTINCT programma FROM OBRETOR ORDER BY programma"
                Else
                    GD.SetSqlString = "SELECT DISTINCT programma FROM OBRETOR WHERE programma between '" + RicercaConPuntino + "' and '" + RicercaConPuntino + "ZZZZZZZZZZZ' ORDER BY programma"
                End If
            Case "Destinazione"
                GD.DG_AggiungiColonna("dest", "destinazione", "String", True, 0, False, False, False, True, "BOTTONE")
                GD.DG_AggiungiColonna("Descrizione", "Descrizione", "String", True, 0, False, False, False, False, "NO")
                If RicercaConPuntino = "" Then
                    GD.SetSqlString = "SELECT DISTINCT dest, [descr dest] FROM OBRETOR ORDER BY dest"
                Else
                    GD.SetSqlString = "SELECT DISTINCT dest, [descr dest] FROM OBRETOR WHERE dest between '" + RicercaConPuntino + "' and '" + RicercaConPuntino + "ZZZZZZZZZZZ' ORDER BY dest"
                End If
            Case "1° Beneficiario"
                GD.DG_AggiungiColonna("benef", "Beneficiario", "String", True, 0, False, False, False, True, "BOTTONE")
                If RicercaConPuntino = "" Then
                    GD.SetSqlString = "SELECT DISTINCT benef FROM OBRETOR ORDER BY benef"
                Else
                    GD.SetSqlString = "SELECT DISTINCT benef FROM OBRETOR WHERE benef between '" + RicercaConPuntino + "' and '" + RicercaConPuntino + "ZZZZZZZZZZZ' ORDER BY benef"
                End If
            Case "Ns Referente"
                GD.DG_AggiungiColonna("referente", "Referente", "String", True, 0, False, False, False, True, "BOTTONE")
                If RicercaConPuntino = "" Then
                    ' The list comes from the Utente column under the alias Referente, which
                    ' matches the grid column key referente. Ns Referente filtering in getFiltro
                    ' also uses that column.
                    GD.SetSqlString = "SELECT DISTINCT(Utente) as Referente FROM OBRETOR ORDER BY Utente"
                Else
                    GD.SetSqlString = "SELECT DISTINCT(Utente) as Referente FROM OBRETOR WHERE Utente between '" + RicercaConPuntino + "' and '" + RicercaConPuntino + "ZZZZZZZZZZZ' ORDER BY Utente"
                End If
            Case "Citta'"
                GD.DG_AggiungiColonna("citta'", "Citta'", "String", True, 0, False, False, False, True, "BOTTONE")
                If RicercaConPuntino = "" Then
                    ' The column name contains an apostrophe, so it is bracketed here and aliased
                    ' without the apostrophe. The doubled quotes in RicercaConPuntino apply only to
                    ' the compared text, not to this name.
                    GD.SetSqlString = "SELECT DISTINCT([citta']) as citta FROM OBRETOR ORDER BY [citta']"
                Else
                    GD.SetSqlString = "SELECT DISTINCT([citta']) as citta FROM OBRETOR WHERE [citta'] between '" + RicercaConPuntino + "' and '" + RicercaConPuntino + "ZZZZZZZZZZZ' ORDER BY [citta']"
                End If
            Case "Provincia"
                GD.DG_AggiungiColonna("prv", "Prv", "String", True, 0, False, False, False, True, "BOTTONE")
                ' Unlike the other two-column lists, both the code and the province name are added
                ' with True and "BOTTONE".
                GD.DG_AggiungiColonna("Provincia", "Provincia", "String", True, 0, False, False, False, True, "BOTTONE")
                If RicercaConPuntino = "" Then
                    GD.SetSqlString = "SELECT DISTINCT prv, provincia FROM OBRETOR ORDER BY prv"
                Else
                    ' The prefix range applies to the code column prv only, so typing part of a
                    ' province name does not narrow the list.
                    GD.SetSqlString = "SELECT DISTINCT prv, provincia FROM OBRETOR WHERE prv between '" + RicercaConPuntino + "' and '" + RicercaConPuntino + "ZZZZZZZZZZZ' ORDER BY prv"
                End If
            Case "Stato pratica"
                GD.DG_AggiungiColonna("stato pra", "Stato Pra", "String", True, 0, False, False, False, True, "BOTTONE")
                ' The only case that ignores RicercaConPuntino: the full list of distinct states
                ' always loads, whatever prefix was typed.
                GD.SetSqlString = "SELECT DISTINCT [stato pra] FROM OBRETOR ORDER BY [stato pra]"
        End Select

            ' LeggiDati returns -1 on a database error and 0 when no rows come back; each of these
            ' shows a message and leaves the grid unfilled, and any other value lets PopolaGriglia
            ' load dt.
            res = GD.LeggiDati(dt)
            If res = -1 Then
                MessageBox.Show("Si è verificato un errore durante l'accesso al database")
            ElseIf res = 0 Then
                ' This message also appears when a prefix matches no value, because the prefix
                ' range is part of the query.
                MessageBox.Show("Il database non contiene record")
            Else
                GD.PopolaGriglia(dt)
            End If


    End Sub



End Class
