''' <summary>
''' Checks the selection formula, formula fields and table logons that each report screen builds
''' from its filters. Each test writes a layout naming its tables with ScriviLayout and opens a
''' screen by name and code. It then fills rows with Filtra or FiltraCombo, presses a report button
''' with ScegliReport, and reads Formula or the Visore text.
''' </summary>
<TestFixture>
Public Class ReportTests

    <SetUp>
    Public Sub Layout()
        ' Voli tests share top_voli_data.rpt with only the Obretor table. Tests that need other
        ' tables rewrite it first.
        ScriviLayout("top_voli_data.rpt", "Obretor")
    End Sub

    <Test>
    Public Sub VoliDateRangeReachesTheViewer()
        Using form As frmReportBase = Apri("voli", "3000")
            Filtra(form, 1, "Data Partenza", "01/03/24", "31/03/24")
            ScegliReport(form, "Dettaglio")
            ' Both bounds become date(year,month,day) terms, upper bound first, inside double
            ' parentheses.
            Assert.AreEqual("(({Obretor.Inizio}<=date(2024,3,31) And {Obretor.Inizio}>=date(2024,3,1)))", Formula(form))
        End Using
    End Sub

    <Test>
    Public Sub ReportIndexEnablesItsButtons()
        Using form As frmReportBase = Apri("biglietti", "1001")
            Dim pannello As DG_PannelloFiltriReport = form.DG_PannelloFiltri
            ' The screen code picks the enabled report buttons and their captions. Biglietti 1001
            ' offers Grafico and Dettaglio as Uso Interno and Uso Esterno, pratiche 104 shows
            ' CmbCodStat set to Rag4, and espletamenti 7 offers only Grafico.
            Assert.IsTrue(pannello.ReportGrafico And pannello.ReportDettaglio And Not pannello.ReportRiepilogo)
            Assert.AreEqual("Uso Interno", pannello.btnGrafico.Text)
            Assert.AreEqual("Uso Esterno", pannello.btnDettaglio.Text)
        End Using
        Using form As frmReportBase = Apri("pratiche", "104")
            Assert.IsTrue(form.DG_PannelloFiltri.CmbCodStat.Visible)
            Assert.AreEqual("Rag4", form.DG_PannelloFiltri.CmbCodStat.SelectedItem)
        End Using
        Using form As frmReportBase = Apri("espletamenti", "7")
            Dim pannello As DG_PannelloFiltriReport = form.DG_PannelloFiltri
            Assert.IsTrue(pannello.ReportGrafico And Not pannello.ReportDettaglio And Not pannello.ReportRiepilogo)
        End Using
    End Sub

    <Test>
    Public Sub OneDateBoundAndPeriodoAddsTheYearBefore()
        Using form As frmReportBase = Apri("voli", "3000")
            Filtra(form, 1, "Data Partenza", "01/03/24")
            ScegliReport(form, "Dettaglio")
            ' A single start date gives only the >= term.
            Assert.AreEqual("(({Obretor.Inizio}>=date(2024,3,1)))", Formula(form))
        End Using
        Using form As frmReportBase = Apri("voli", "3000", "periodo")
            Filtra(form, 1, "Data Partenza", "01/02/24", "29/02/24")
            ScegliReport(form, "Dettaglio")
            ' With periodo, the same range one year earlier is joined by Or. An end on day 29 of
            ' February becomes day 28 in the year before, which has no such day.
            Assert.AreEqual("((({Obretor.Inizio}<=date(2024,2,29) And {Obretor.Inizio}>=date(2024,2,1)) Or ({Obretor.Inizio}<=date(2023,2,28) And {Obretor.Inizio}>=date(2023,2,1))))", Formula(form))
        End Using
    End Sub

    <Test>
    Public Sub InvalidDateShowsTheAlertAndLoadsNoReport()
        Using form As frmReportBase = Apri("voli", "3000")
            Dim messaggio As String = Nothing
            ' ChiudiMessaggio records the alert text and closes it. Day 31 of February is refused,
            ' and the viewer stays empty.
            ChiudiMessaggio(Sub(testo) messaggio = testo)
            Filtra(form, 1, "Data Partenza", "31/02/24")
            ScegliReport(form, "Dettaglio")
            Assert.AreEqual("La data di inizio specificata non è valida, verificare il valore immesso.", messaggio)
            Assert.AreEqual("", Visore(form))
        End Using
    End Sub

    <Test>
    Public Sub TextFiltersOfVoli()
        Using form As frmReportBase = Apri("voli", "3000")
            Filtra(form, 2, "Codice Servizio", "VOLO01", "VOLO02")
            FiltraCombo(form, 3, "Vuoto per pieno", "YES")
            Filtra(form, 4, "Destinazione", "<>PMO")
            Filtra(form, 5, "Partenza", "MXP")
            Filtra(form, 6, "Arrivo", "Valori vuoti")
            ScegliReport(form, "Dettaglio")
            ' The combo label YES is stored as Y, and a leading <> gives a <> test. Two values
            ' give a >= AND <= range, and the terms of different rows join with and.
            Assert.AreEqual("( {Obretor.VP} = ""Y"") and (  {Obretor.Cod Partenza} = ""MXP"") and (  {Obretor.Dest} <> ""PMO"") and ( {Obretor.Servizio} >= ""VOLO01"" AND {Obretor.Servizio} <= ""VOLO02"")", Formula(form))
        End Using
        Using form As frmReportBase = Apri("voli", "3000")
            Filtra(form, 2, "Codice Servizio", "", "VOLO02")
            ScegliReport(form, "Dettaglio")
            ' An empty lower bound leaves only the <= term.
            Assert.AreEqual("({Obretor.Servizio} <= ""VOLO02"")", Formula(form))
        End Using
    End Sub

    <Test>
    Public Sub EmptyValuesAndLabelsBecomeStoredCodes()
        ScriviLayout("big_periodo_fat.rpt", "Obretor")
        Using form As frmReportBase = Apri("biglietti", "1001")
            Filtra(form, 3, "Cliente", "Valori vuoti")
            FiltraCombo(form, 1, "Tipo Biglietto", "Intercontinentale")
            ScegliReport(form, "Uso Interno")
            ' Valori vuoti becomes a >= '' test. Combo labels turn into stored codes:
            ' Intercontinentale gives itC, and Escludi Big gives <> B.
            Assert.AreEqual("({Obretor.N/I} >= ""itC"") and ( {Obretor.Cliente} >= '')", Formula(form))
        End Using
        ScriviLayout("esp_gra_filiali.rpt", "Obretor")
        Using form As frmReportBase = Apri("espletamenti", "7")
            FiltraCombo(form, 1, "Tipo servizio", "Escludi Big")
            ScegliReport(form, "Grafico")
            Assert.AreEqual("( {Obretor.T} <> ""B"")", Formula(form))
        End Using
    End Sub

    <Test>
    Public Sub RowsOfOneFilterJoinWithOr()
        Using form As frmReportBase = Apri("voli", "3000")
            Filtra(form, 2, "Codice Servizio", "VOLO01")
            Filtra(form, 4, "Destinazione", "PMO")
            Filtra(form, 6, "Codice Servizio", "VOLO02")
            ScegliReport(form, "Dettaglio")
            ' Rows on the same field are grouped and joined with or, while different fields join
            ' with and.
            Assert.AreEqual("({Obretor.Dest} >= ""PMO"") and ( {Obretor.Servizio} >= ""VOLO01"" or {Obretor.Servizio} >= ""VOLO02"")", Formula(form))
        End Using
    End Sub

    <Test>
    Public Sub PeriodoTableJoinsTheFilter()
        ScriviLayout("big_periodo_fat.rpt", "Obretor", "Periodo")
        Using form As frmReportBase = Apri("biglietti", "1001")
            ScegliReport(form, "Uso Interno")
            ' When the layout holds a Periodo table, the id join leads the formula, and user
            ' filters follow it after and.
            Assert.AreEqual("({obretor.id} = {periodo.id})", Formula(form))
            Filtra(form, 3, "Cliente", "ROSSI SPA")
            ScegliReport(form, "Uso Interno")
            Assert.AreEqual("({obretor.id} = {periodo.id}) and (({Obretor.Cliente} >= ""ROSSI SPA""))", Formula(form))
        End Using
    End Sub

    <Test>
    Public Sub FormulaFieldsOfTitlePeriodTaxesAndStatistic()
        ScriviLayout("big_periodo_fat.rpt", "Obretor", "Periodo")
        ' The year of PeriodoBig.DataInizio fills periodo_att, and the year before fills
        ' periodo_prec.
        MyApp.AppSettings.PeriodoBig.DataInizio = "01/01/2024"
        Using form As frmReportBase = Apri("biglietti", "1001")
            form.DG_PannelloFiltri.txtTitoloReport.Text = "Vendite L'Aquila"
            form.DG_PannelloFiltri.CkbEscTasse.Checked = True
            ScegliReport(form, "Uso Interno")
            ' The title is quoted with its apostrophe doubled, and the checked tax box gives
            ' FlagTasse 1.
            StringAssert.Contains("Campo titolo: 'Vendite L''Aquila'", Visore(form))
            StringAssert.Contains("Campo periodo_prec: '2023'", Visore(form))
            StringAssert.Contains("Campo periodo_att: '2024'", Visore(form))
            StringAssert.Contains("Campo FlagTasse: 1", Visore(form))
        End Using
        ScriviLayout("pra_periodo_stat_riep.rpt", "Obretor")
        Using form As frmReportBase = Apri("pratiche", "104")
            ScegliReport(form, "Grafico")
            ' Pratiche 104, with Rag4 preselected, sets tipostat to 4 and adds no period fields.
            StringAssert.Contains("Campo tipostat: '4'", Visore(form))
            StringAssert.DoesNotContain("periodo_att", Visore(form))
        End Using
    End Sub

    <Test>
    Public Sub TablesLogOnToTheScreenDatabaseOrOpenet()
        ScriviLayout("big_periodo_fat.rpt", "Obretor", "Periodo")
        Using form As frmReportBase = Apri("biglietti", "1001")
            ScegliReport(form, "Uso Interno")
            ' Each table logs on to a data file in Cartella: Periodo under biglietti to BIG1.mdb,
            ' Obretor under voli to TOP1.mdb, and Clienti to openet.xls.
            StringAssert.Contains("Tabella Periodo: " & Cartella & "\BIG1.mdb", Visore(form))
        End Using
        ScriviLayout("top_voli_data.rpt", "Obretor", "Clienti")
        Using form As frmReportBase = Apri("voli", "3000")
            ScegliReport(form, "Dettaglio")
            StringAssert.Contains("Tabella Obretor: " & Cartella & "\TOP1.mdb", Visore(form))
            StringAssert.Contains("Tabella Clienti: " & Cartella & "\openet.xls", Visore(form))
        End Using
    End Sub

    <Test>
    Public Sub ReportCollapsesThePanelAndIsLogged()
        Using form As frmReportBase = Apri("voli", "3000")
            FiltraCombo(form, 3, "Vuoto per pieno", "NO")
            ScegliReport(form, "Dettaglio")
            ' Showing a report hides the filter panel. The log records the layout name and formula
            ' on separate lines.
            Assert.IsFalse(form.DG_PannelloFiltri.Visible)
        End Using
        Dim log As String = File.ReadAllText(Path.Combine(Cartella, "Log", "Tools", "Statistiche.log"))
        StringAssert.Contains("Visualizzazione report" & Environment.NewLine & "Nome: top_voli_data.rpt" & Environment.NewLine & "Formula: ( {Obretor.VP} = ""N"")", log)
    End Sub

    <Test>
    Public Sub EveryLayoutThatAScreenNamesIsShipped()
        ' Climbs four levels from the test output to the root. It then requires every quoted .rpt
        ' name in the frmReport*.vb sources to exist in stubs\layouts.
        Dim radice As String = Path.Combine(TestContext.CurrentContext.TestDirectory, "..", "..", "..", "..")
        For Each sorgente As String In Directory.GetFiles(Path.Combine(radice, "001_ObretorStatisticheLibrary", "src"), "frmReport*.vb")
            For Each nome As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(File.ReadAllText(sorgente), """(\w+\.rpt)""")
                FileAssert.Exists(Path.Combine(radice, "stubs", "layouts", nome.Groups(1).Value))
            Next
        Next
    End Sub

End Class
