''' <summary>
''' This is the ticket report screen. It registers the filters, turns each one into a condition
''' through getFiltroText or getFiltroData, picks layout files by _reportIndex, and fills the lookup
''' grids from the obretor table.
''' </summary>
Public Class frmReportBiglietti

    'Filtro Compagnia
    Private Const CmbCompagnia As String = "Compagnia"

    'Filtro Data pratica
    Private Const CmbDatapratica As String = "Data pratica"

    'Filtro Data Conferma pratica
    Private Const CmbConfermapratica As String = "Data Conferma pratica"

    'Filtro Programma
    Private Const CmbProgramma As String = "Programma"

    'Filtro Data partenza programma
    Private Const CmbPartenzaProgramma As String = "Data partenza programma"

    'Filtro Data inizio pratica
    Private Const CmbInizio As String = "Inizio pratica"

    'Filtro Data fine pratica
    Private Const CmbFine As String = "Fine pratica"

    'Filtro Descrizione
    Private Const CmbDescrizione As String = "Descrizione"

    'Filtro Statistico 1
    Private Const CmbStat1 As String = "Statistico 1"

    'Filtro Statistico 2
    Private Const CmbStat2 As String = "Statistico 2"

    'Filtro Destinazione
    Private Const CmbDest As String = "Destinazione"

    'Filtro Filiale
    Private Const CmbFiliale As String = "Filiale"

    'Filtro Settore
    Private Const CmbSettore As String = "Settore"

    'Filtro Utente
    Private Const CmbUtente As String = "Utente"

    'Filtro Stato pratica
    Private Const CmbStato As String = "Stato pratica"

    'Filtro Cliente
    Private Const CmbCliente As String = "Cliente"

    'Filtro Categoria cliente
    Private Const CmbCategoria As String = "Categoria"

    'Filtro Zona cliente
    Private Const CmbZona As String = "Zona"

    'Filtro Attivita cliente
    Private Const CmbAttivita As String = "Attività"

    'Filtro Nominativo
    Private Const CmbNominativo As String = "Nominativo"

    'Filtro Area di destinazione
    Private Const CmbAreaDest As String = "Area Destinazione"

    'Filtro Ns referente
    Private Const CmbNsReferente As String = "Ns Referente"

    'Filtro data emissione
    Private Const CmbDataEmissione As String = "Data Emissione"

    'filtro data partenza
    Private Const CmbDataPartenza As String = "Data Partenza"
    'Filtro Gruppi
    Private Const CmbGruppi As String = "Gruppo"

    ''' <summary>
    ''' Label of the class filter. getFiltro and the lookup handler both match on this text, and the
    ''' lookup grid also uses it as its column name, while the SQL reads the classe column.
    ''' </summary>
    Private Const CmbClasse As String = "Classe"

    ''' <summary>
    ''' Label of the train-type filter, matched in getFiltro and in the lookup handler. The table
    ''' column behind it is tipo treno, with a space, so the lookup SQL puts it in brackets.
    ''' </summary>
    Private Const CmbTipoTreno As String = "Tipo Treno"

    Public FlagTasse As Integer = 1

    ''' <summary>
    ''' Form that hosts the lookup grids. Inside DG_ApriListaRicerca, the ByRef parameter with the
    ''' same name hides this field, so the grid there is parented to the form the panel passes in,
    ''' not to this field.
    ''' </summary>
    Public WithEvents FormRicerca As System.Windows.Forms.Form

    ''' <summary>
    ''' Registers each filter the ticket panel offers, then asks the panel to lay them out. Most
    ''' entries use the list or date type bound to the Obretor table. Tipo Biglietto and Tipo
    ''' Biglietteria instead carry fixed item arrays whose first item is empty, and getFiltro later
    ''' turns those items into codes. The labels registered here must match the Case labels in
    ''' getFiltro and the NomeFiltro cases in the lookup handler, because both choose by label text.
    ''' </summary>
    Protected Overrides Sub creaPannelloFiltri()
        Dim valLista() As String
        ' Points at BIG1.mdb in the working directory. setReportFiles sets the same value, so the
        ' database is the same whichever of the two runs first.
        DatabasePath = MyApp.AppWorkingDirectory & "\BIG1.mdb"
        With DG_PannelloFiltri

            ' Compagnia is listed by code, and in getFiltro it filters the Cmp column, which is
            ' the same code the lookup grid shows.
            .AddFiltroCombo(CmbCompagnia, DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "DG_ControlloFiltro1", False, "")
            .AddFiltroCombo(CmbGruppi, DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "", False, "")
            .AddFiltroCombo(CmbDataEmissione, DG_ControlloFiltro.ValTipoFiltro.Data, "00/00/00", "Obretor", "", "", "", False, "DG_ControlloFiltro2", False, "")
            .AddFiltroCombo(CmbDataPartenza, DG_ControlloFiltro.ValTipoFiltro.Data, "00/00/00", "", "", "", "", False, "", False, "")
            .AddFiltroCombo(CmbCliente, DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "DG_ControlloFiltro3", False, "")
            .AddFiltroCombo(CmbCategoria, DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "DG_ControlloFiltro4", False, "")
            .AddFiltroCombo(CmbZona, DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "DG_ControlloFiltro5", False, "")
            .AddFiltroCombo(CmbAttivita, DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "DG_ControlloFiltro6", False, "")
            .AddFiltroCombo(CmbNominativo, DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "", False, "")
            .AddFiltroCombo(CmbAreaDest, DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "", False, "")
            ' Fixed item lists. Their texts are the only ones getTipoBigliettoSQL and
            ' getTipoBiglietteriaSQL recognise, so an item renamed here without changing those
            ' functions maps to an empty code.
            .AddFiltroCombo("Tipo Biglietto", New String() {"", "Internazionale", "Intercontinentale", "Nazionali"}, "", False, False)
            .AddFiltroCombo("Tipo Biglietteria", New String() {"", "Aerea", "Ferroviaria", "Marittima"}, "", False, False)
            .AddFiltroCombo(CmbFiliale, DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "", False, "")
            .AddFiltroCombo(CmbSettore, DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "", False, "")
            .AddFiltroCombo(CmbNsReferente, DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "", False, "")
            .AddFiltroCombo(CmbDest, DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "", False, "")
            .AddFiltroCombo(CmbClasse, DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "", False, "")
            .AddFiltroCombo(CmbTipoTreno, DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "", False, "")
            ' An empty array is passed, so the panel builder receives no extra list values.
            valLista = New String() {}
            .DG_ComponiPannelloFiltri(valLista)
        End With


    End Sub

    ''' <summary>
    ''' Maps a ticket-type combo text to the short code stored in the N/I column. It matches on the
    ''' lower-cased text, so the case of the item does not matter: "Internazionale" becomes
    ''' "internazionale" and returns "Int". Any text not listed, including the empty first item,
    ''' returns an empty string.
    ''' </summary>
    Private Function getTipoBigliettoSQL(ByVal descrizione As String) As String
        Select Case descrizione.ToLower
            Case "nazionali"
                Return "Naz"
            Case "internazionale"
                Return "Int"

            Case "intercontinentale"
                Return "itC"
            Case Else
                Return ""
        End Select

        
    End Function

    ''' <summary>
    ''' Same scheme for the ticketing type stored in Tipo Big. For example, "Ferroviaria"
    ''' lower-cases to "ferroviaria" and returns "Fer"; an empty or unknown text returns an empty
    ''' string.
    ''' </summary>
    Private Function getTipoBiglietteriaSQL(ByVal descrizione As String) As String
        Select Case descrizione.ToLower
            Case "aerea"
                Return "Aer"
            Case "ferroviaria"
                Return "Fer"

            Case "marittima"
                Return "Mar"
            Case Else
                Return ""
        End Select


    End Function

    ''' <summary>
    ''' Turns one panel filter row into its condition text for the report. The row's combo label,
    ''' upper-cased, picks the case; the constants are upper-cased too, so the match ignores case.
    ''' Date filters go to getFiltroData with the table, the column and both text values, and report
    ''' problems through raisedError. All other filters go to getFiltroText, which receives
    ''' Utilizzato by reference. Several cases pass the label constant itself as the column name
    ''' (Gruppo, Cliente, Zona, Nominativo, Filiale, Settore), so changing one of those labels also
    ''' changes the column used.
    ''' </summary>
    Protected Overrides Function getFiltro(ByVal ctrlFiltro As Obretor.Statistiche.Library.DG_ControlloFiltro, ByRef Utilizzato As Boolean, ByRef raisedError As String) As String
        ' Cleared first, so the caller sees Nothing unless a date case sets an error. The text
        ' cases never write to it.
        raisedError = Nothing




        Select Case ctrlFiltro.DG_Cmb_Filtro.Text.ToUpper
            'filtro data
            Case CmbDataEmissione.ToUpper
                ' The Data Emissione label maps to the Emesso column of Obretor.
                Return getFiltroData("Obretor", "Emesso", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, raisedError)

            Case CmbGruppi.ToUpper
                Return getFiltroText("Obretor", CmbGruppi, ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)

            ' The Data Partenza label maps to the Inizio column, not to a column with its own
            ' name.
            Case CmbDataPartenza.ToUpper
                Return getFiltroData("Obretor", "Inizio", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, raisedError)

                'Cliente
            Case CmbCliente.ToUpper
                ' Cliente is one of the labels that doubles as the column name.
                Return getFiltroText("Obretor", CmbCliente, ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)

                'Categoria
            Case CmbCategoria.ToUpper
                ' Here the label and the column differ: Categoria filters the cat column, just as
                ' Attività filters att below.
                Return getFiltroText("Obretor", "Cat", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)

                'Zona
            Case CmbZona.ToUpper
                Return getFiltroText("Obretor", CmbZona, ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)

                'Attivita
            Case CmbAttivita.ToUpper
                Return getFiltroText("Obretor", "Att", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)

                'Nominativo
            Case CmbNominativo.ToUpper
                Return getFiltroText("Obretor", CmbNominativo, ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)

                'Compagnia
            Case CmbCompagnia.ToUpper
                ' The Compagnia label filters the Cmp column.
                Return getFiltroText("Obretor", "Cmp", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)

                'Area di destinazione
            Case CmbAreaDest.ToUpper
                ' Area Destinazione filters the Area column, which the lookup lists together with
                ' its description.
                Return getFiltroText("Obretor", "Area", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)

                'Tipo biglietto
            Case "Tipo Biglietto".ToUpper
                Dim val1 As String = ""
                Dim val2 As String = ""

                ' SelectedItem is Nothing when nothing has been picked. It is read as an empty
                ' string, so the mapping returns an empty code instead of failing on ToString.
                If ctrlFiltro.DG_TextFiltro1.DG_Combo.SelectedItem Is Nothing Then
                    val1 = ""

                Else
                    val1 = ctrlFiltro.DG_TextFiltro1.DG_Combo.SelectedItem.ToString
                End If

                If ctrlFiltro.DG_TextFiltro2.DG_Combo.SelectedItem Is Nothing Then
                    val2 = ""
                Else
                    val2 = ctrlFiltro.DG_TextFiltro2.DG_Combo.SelectedItem.ToString
                End If

                ' Both combo texts are translated before the call, so the condition is built on
                ' codes such as Int or Naz rather than on the Italian labels the user sees.
                Return getFiltroText("Obretor", "N/I", getTipoBigliettoSQL(val1), getTipoBigliettoSQL(val2), Utilizzato)

                'tipo biglietteria
            Case "Tipo Biglietteria".ToUpper
                Dim val1 As String = ""
                Dim val2 As String = ""

                If ctrlFiltro.DG_TextFiltro1.DG_Combo.SelectedItem Is Nothing Then
                    val1 = ""

                Else
                    val1 = ctrlFiltro.DG_TextFiltro1.DG_Combo.SelectedItem.ToString
                End If

                If ctrlFiltro.DG_TextFiltro2.DG_Combo.SelectedItem Is Nothing Then
                    val2 = ""
                Else
                    val2 = ctrlFiltro.DG_TextFiltro2.DG_Combo.SelectedItem.ToString
                End If

                ' Same as above for the ticketing type. For example, Aerea on the first combo and
                ' nothing on the second gives "Aer" and "" for the Tipo Big column.
                Return getFiltroText("Obretor", "Tipo Big", getTipoBiglietteriaSQL(val1), getTipoBiglietteriaSQL(val2), Utilizzato)

                'Filiale
            Case CmbFiliale.ToUpper
                Return getFiltroText("Obretor", CmbFiliale, ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)

                'Settore
            Case CmbSettore.ToUpper
                Return getFiltroText("Obretor", CmbSettore, ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)

                'Ns referente
            Case "Ns referente".ToUpper
                Return getFiltroText("Obretor", "ns ref", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)

                'Destinazione
            Case CmbDest.ToUpper
                ' Destinazione filters the dest code, while the lookup shows those codes next to
                ' city names.
                Return getFiltroText("Obretor", "dest", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            ' Class and train type map to the classe and tipo treno columns.
            Case CmbClasse.ToUpper
                Return getFiltroText("Obretor", "classe", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case CmbTipoTreno.ToUpper
                Return getFiltroText("Obretor", "tipo treno", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)

            ' Any label with no case here is logged as an alert naming the filter and the current
            ' report document. The empty string returned adds no condition, and Utilizzato is left
            ' as the caller passed it.
            Case Else
                MyApp.Logs.AppendAlert(String.Format("Il filtro '{0}' per il report '{1}' è stato richiesto ma non è disponibile", ctrlFiltro.DG_Cmb_Filtro.Text, _rptDocument.Name))
                Return ""

        End Select
    End Function


    ''' <summary>
    ''' Chooses the layout files and panel options for the report picked by _reportIndex. Each case
    ''' sets the dettaglio, riepilogo or grafico file name and turns on the matching panel flag. An
    ''' index with no case leaves the file fields and flags as they were. Two cases also create the
    ''' Tratte table in BIG1.mdb when it is missing.
    ''' </summary>
    Protected Overrides Sub setReportFiles()
        ' Set here as well because the Tratte checks below read DatabasePath.
        DatabasePath = MyApp.AppWorkingDirectory & "\BIG1.mdb"
        
        ' For the five period reports by month, class, city, client and company, the two buttons
        ' are renamed. Their grafico file is the plain layout and their dettaglio file is the Ext
        ' one; for the month report these are big_periodo_fat.rpt and big_periodo_fatExt.rpt. The
        ' train-type period report is not in this list.
        Select Case _reportIndex
            Case AppConstants.EnumReportBiglietti.erbPeriodoVendutoMese, AppConstants.EnumReportBiglietti.erbPeriodoVendutoClasse, AppConstants.EnumReportBiglietti.erbPeriodoVendutoCittà, AppConstants.EnumReportBiglietti.erbPeriodoVendutoCliente, AppConstants.EnumReportBiglietti.erbPeriodoVendutoCompagnia
                DG_PannelloFiltri.btnGrafico.Text = "Uso Interno"
                DG_PannelloFiltri.btnDettaglio.Text = "Uso Esterno"
        End Select

        Select Case _reportIndex
            ' Each case that sets both a detail and a summary layout enables both checks. In every
            ' such case the summary file is the detail name with _riep added.
            Case AppConstants.EnumReportBiglietti.erbVendutoClienteCmpAreaClasse
                'setta i files rpt
                _reportFileDettaglio = "BIG_Cli_Cmp_Area_cla.rpt"
                _reportFileRiepilogo = "BIG_Cli_Cmp_Area_cla_riep.rpt"


                'visualizza il Check Reporto dettaglio
                DG_PannelloFiltri.ReportDettaglio = True
                DG_PannelloFiltri.ReportRiepilogo = True

            Case AppConstants.EnumReportBiglietti.erbVendutoClienteNominativo
                'setta i files rpt
                _reportFileDettaglio = "big_cli_nome.rpt"
                _reportFileRiepilogo = "big_cli_nome_riep.rpt"


                'visualizza il Check Reporto dettaglio
                DG_PannelloFiltri.ReportDettaglio = True
                DG_PannelloFiltri.ReportRiepilogo = True


            Case AppConstants.EnumReportBiglietti.erbVendutoCliente
                'setta i files rpt
                _reportFileDettaglio = "big_cli_cmp.rpt"
                _reportFileRiepilogo = "big_cli_cmp_riep.rpt"
                'visualizza il Check Reporto dettaglio
                DG_PannelloFiltri.ReportDettaglio = True
                DG_PannelloFiltri.ReportRiepilogo = True

            Case AppConstants.EnumReportBiglietti.erbVendutoClienteAreaCmpClasse
                'setta i files rpt
                _reportFileDettaglio = "big_cli_area_cmp_cla.rpt"
                _reportFileRiepilogo = "big_cli_area_cmp_cla_riep.rpt"
                'visualizza il Check Report dettaglio
                DG_PannelloFiltri.ReportDettaglio = True
                DG_PannelloFiltri.ReportRiepilogo = True


            Case AppConstants.EnumReportBiglietti.erbVendutoDestinazioneCmp
                'setta i files rpt
                _reportFileDettaglio = "big_Dest_Cmp.rpt"
                _reportFileRiepilogo = "big_Dest_Cmp_riep.rpt"
                'visualizza il Check Reporto dettaglio
                DG_PannelloFiltri.ReportDettaglio = True
                DG_PannelloFiltri.ReportRiepilogo = True

            ' The area report has only a chart layout, so only the grafico flag is set.
            Case AppConstants.EnumReportBiglietti.erbVendutoArea
                'setta i files rpt
                _reportFileGrafico = "BIG_gra_Area.rpt"
                'visualizza il Check Reporto dettaglio
                DG_PannelloFiltri.ReportGrafico = True

            ' The cost-centre, motivation, full-fare, commesse and ticket-list reports each have
            ' only a detail layout, so only ReportDettaglio is set for them.
            Case AppConstants.EnumReportBiglietti.erbVendutoClienteCentroCosto
                'setta i files rpt
                _reportFileDettaglio = "big_cli_CDC.rpt"
                DG_PannelloFiltri.ReportDettaglio = True

            Case AppConstants.EnumReportBiglietti.erbVendutoClienteCmpCS
                'setta i files rpt
                _reportFileDettaglio = "big_cli_cmp_con_CS.rpt"
                _reportFileRiepilogo = "big_cli_cmp_con_CS_riep.rpt"
                'visualizza il Check Reporto dettaglio
                DG_PannelloFiltri.ReportDettaglio = True
                DG_PannelloFiltri.ReportRiepilogo = True

            Case AppConstants.EnumReportBiglietti.erbMotivazioni
                'setta i files rpt
                _reportFileDettaglio = "big_cli_motivazione.rpt"
                'visualizza il Check Reporto dettaglio
                DG_PannelloFiltri.ReportDettaglio = True

            Case AppConstants.EnumReportBiglietti.erbTrattaCmpClasse

                ' The Tratte table is created on first use when it is missing. Later runs find it
                ' and skip the create call.
                If Not AccessManager.IsTablePresent(DatabasePath, "Tratte") Then
                    AccessManager.CreaTableTratte(DatabasePath)
                End If
                'setta i files rpt
                _reportFileDettaglio = "big_tr_cmp_cla.rpt"
                _reportFileRiepilogo = "big_tr_cmp_cla_riep.rpt"
                'visualizza il Check Reporto dettaglio
                DG_PannelloFiltri.ReportDettaglio = True
                DG_PannelloFiltri.ReportRiepilogo = True


            ' The company-by-route report makes the same Tratte check as the route report above.
            Case AppConstants.EnumReportBiglietti.erbCompagniaTratta
                If Not AccessManager.IsTablePresent(DatabasePath, "Tratte") Then
                    AccessManager.CreaTableTratte(DatabasePath)
                End If
                'setta i files rpt
                _reportFileDettaglio = "big_Cmp_Tr.rpt"
                _reportFileRiepilogo = "big_Cmp_Tr_riep.rpt"
                'visualizza il Check Reporto dettaglio
                DG_PannelloFiltri.ReportDettaglio = True
                DG_PannelloFiltri.ReportRiepilogo = True

            Case AppConstants.EnumReportBiglietti.erbFullFare
                'setta i files rpt
                _reportFileDettaglio = "big_cli_fullfare.rpt"
                'visualizza il Check Reporto dettaglio
                DG_PannelloFiltri.ReportDettaglio = True

            Case AppConstants.EnumReportBiglietti.erbCommesse

                'setta i files rpt
                _reportFileDettaglio = "big_cli_commesse.rpt"
                'visualizza il Check Reporto dettaglio
                DG_PannelloFiltri.ReportDettaglio = True

            ' The five period cases each fill both a detail and a chart file, and the button
            ' captions set in the first Select apply to them.
            Case AppConstants.EnumReportBiglietti.erbPeriodoVendutoMese

                'setta i files rpt
                _reportFileDettaglio = "big_periodo_fatExt.rpt"
                _reportFileGrafico = "big_periodo_fat.rpt"
                'visualizza il Check Reporto dettaglio
                DG_PannelloFiltri.ReportDettaglio = True
                DG_PannelloFiltri.ReportGrafico = True


            Case AppConstants.EnumReportBiglietti.erbPeriodoVendutoClasse
                'setta i files rpt
                _reportFileDettaglio = "big_periodo_classeExt.rpt"
                _reportFileGrafico = "big_periodo_classe.rpt"
                'visualizza il Check Reporto dettaglio
                DG_PannelloFiltri.ReportDettaglio = True
                DG_PannelloFiltri.ReportGrafico = True

            Case AppConstants.EnumReportBiglietti.erbPeriodoVendutoCompagnia
                'setta i files rpt
                _reportFileDettaglio = "big_periodo_compagniaExt.rpt"
                _reportFileGrafico = "big_periodo_compagnia.rpt"
                'visualizza il Check Reporto dettaglio
                DG_PannelloFiltri.ReportDettaglio = True
                DG_PannelloFiltri.ReportGrafico = True

            Case AppConstants.EnumReportBiglietti.erbPeriodoVendutoCittà
                'setta i files rpt
                _reportFileDettaglio = "big_periodo_cittaExt.rpt"
                _reportFileGrafico = "big_periodo_citta.rpt"
                'visualizza il Check Reporto dettaglio
                DG_PannelloFiltri.ReportDettaglio = True
                DG_PannelloFiltri.ReportGrafico = True

            Case AppConstants.EnumReportBiglietti.erbPeriodoVendutoCliente
                'setta i files rpt
                _reportFileDettaglio = "big_periodo_clientiExt.rpt"
                _reportFileGrafico = "big_periodo_clienti.rpt"
                'visualizza il Check Reporto dettaglio
                DG_PannelloFiltri.ReportDettaglio = True
                DG_PannelloFiltri.ReportGrafico = True

            ' The train-type period report has a single detail layout and keeps the default button
            ' captions.
            Case AppConstants.EnumReportBiglietti.erbPeriodoVendutoTipoTreno
                'setta i files rpt
                _reportFileDettaglio = "big_periodo_tipotreno.rpt"
                'visualizza il Check Reporto dettaglio
                DG_PannelloFiltri.ReportDettaglio = True

            Case AppConstants.EnumReportBiglietti.erbElencoBiglietti
                'setta i files rpt
                _reportFileDettaglio = "big_biglietti.rpt"
                'visualizza il Check Reporto dettaglio
                DG_PannelloFiltri.ReportDettaglio = True
        End Select
    End Sub

    ''' <summary>
    ''' On load, the tax-exclusion checkbox is shown, then checked when the Check key of the Tasse
    ''' section in titoli.ini reads "si". Visibility is set before the test, so the outcome depends
    ''' only on the ini value.
    ''' </summary>
    Private Sub frmReportBiglietti_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        DG_PannelloFiltri.CkbEscTasse.Visible = True
        ' The file is read on every load, so a change to titoli.ini affects the default the next
        ' time the form opens.
        If DG_FunzioniComuni.Leggi("Tasse", "Check", MyApp.AppWorkingDirectory & "/titoli.ini") = "si" And DG_PannelloFiltri.CkbEscTasse.Visible = True Then
            DG_PannelloFiltri.CkbEscTasse.Checked = True
        End If
    End Sub
    ''' <summary>
    ''' Fills the lookup grid shown on the search form for one filter. NomeFiltro picks the grid
    ''' columns and the SQL. An empty prefix lists every distinct value; otherwise a range query
    ''' keeps values from the prefix up to the prefix followed by ten Z. For prefix "AZ" the bounds
    ''' are 'AZ' and 'AZZZZZZZZZZZ', so "AZ" itself and "AZ123" both fall inside. The read result
    ''' then decides whether an error, an empty-table notice or the rows are shown.
    ''' </summary>
    Private Sub DG_PannelloFiltri_DG_ApriListaRicerca(ByRef ObjDestinazione As System.Windows.Forms.MaskedTextBox, ByVal RicercaConPuntino As String, ByVal NomeFiltro As String, ByRef FormRicerca As System.Windows.Forms.Form) Handles DG_PannelloFiltri.DG_ApriListaRicerca
        Dim GrigliaDestinazione As New GrigliaReport
        ' Tells the grid to read BIG1.MDB, the same file the report uses.
        GrigliaDestinazione.TipoMdb = "BIG1.MDB"
        Dim Tabella As New DataTable
        Dim ret As Integer = 0
        ' The panel has already doubled each single quote, so the typed prefix sits inside the
        ' quoted SQL literals below as it is. A lone "." asks for no prefix, as an empty text does.
        If RicercaConPuntino = "." Then RicercaConPuntino = ""
        ' The grid is parented to the form passed in by the panel.
        GrigliaDestinazione.Parent = FormRicerca
        Select Case NomeFiltro
            Case CmbCompagnia
                GrigliaDestinazione.DG_AggiungiColonna(CmbCompagnia, CmbCompagnia, "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "", -1, False)
                GrigliaDestinazione.DG_AggiungiColonna(CmbDescrizione, CmbDescrizione, "String", True, 0, False, False, False, False, "NO", False, "", "", "", "", "", "", -1, False)
                ' In Access SQL, DISTINCT applies to the whole row, so each distinct pair of code
                ' and description is listed once; the parentheses only wrap the column.
                If (RicercaConPuntino = "") Or (RicercaConPuntino = ".") Then
                    GrigliaDestinazione.SetSqlString = "SELECT DISTINCT(cmp) AS Compagnia, [descr cmp] AS Descrizione FROM obretor " _
                        & "ORDER BY cmp"
                Else
                    GrigliaDestinazione.SetSqlString = "SELECT DISTINCT(cmp) AS Compagnia, [descr cmp] AS Descrizione FROM obretor " _
                        & "where cmp  between '" & RicercaConPuntino & "' and '" & RicercaConPuntino & "ZZZZZZZZZZ' " _
                        & "ORDER BY cmp"
                End If

            Case CmbGruppi
                ' This grid column is named Gruppi, while the filter label is Gruppo.
                GrigliaDestinazione.DG_AggiungiColonna("Gruppi", "Gruppi", "String", True, 0, False, False, False, False, "BOTTONE", False, "", "", "", "", "", "", -1, False)
                GrigliaDestinazione.DG_AggiungiColonna(CmbDescrizione, CmbDescrizione, "String", True, 0, False, False, False, False, "NO", False, "", "", "", "", "", "", -1, False)
                If RicercaConPuntino = "" Then
                    GrigliaDestinazione.SetSqlString = "SELECT DISTINCT Gruppo, [descr gruppo] FROM obretor ORDER BY gruppo"
                Else
                    GrigliaDestinazione.SetSqlString = "SELECT DISTINCT Gruppo, [descr gruppo] as Descrizione FROM obretor where gruppo between '" & RicercaConPuntino & "' and '" & RicercaConPuntino & "ZZZZZZZZZZ' ORDER BY gruppo"
                End If

            Case CmbCliente
                GrigliaDestinazione.DG_AggiungiColonna(CmbCliente, CmbCliente, "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "", -1, False)
                If RicercaConPuntino = "" Then
                    GrigliaDestinazione.SetSqlString = "SELECT DISTINCT Cliente FROM OBRETOR ORDER BY Cliente"
                Else
                    GrigliaDestinazione.SetSqlString = "SELECT DISTINCT Cliente FROM OBRETOR WHERE cliente between '" & RicercaConPuntino & "' and '" & RicercaConPuntino & "ZZZZZZZZZZ' ORDER BY Cliente"
                End If

            Case CmbCategoria
                GrigliaDestinazione.DG_AggiungiColonna(CmbCategoria, CmbCategoria, "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "", -1, False)
                If RicercaConPuntino = "" Then
                    GrigliaDestinazione.SetSqlString = "SELECT DISTINCT cat FROM OBRETOR ORDER BY cat"
                Else
                    GrigliaDestinazione.SetSqlString = "SELECT DISTINCT cat FROM OBRETOR WHERE cat between '" & RicercaConPuntino & "' and '" & RicercaConPuntino & "ZZZZZZZZZZ' ORDER BY cat"
                End If

            Case CmbZona
                GrigliaDestinazione.DG_AggiungiColonna(CmbZona, CmbZona, "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "", -1, False)
                If RicercaConPuntino = "" Then
                    GrigliaDestinazione.SetSqlString = "SELECT DISTINCT zona FROM OBRETOR ORDER BY zona"
                Else
                    GrigliaDestinazione.SetSqlString = "SELECT DISTINCT zona FROM OBRETOR WHERE zona between '" & RicercaConPuntino & "' and '" & RicercaConPuntino & "ZZZZZZZZZZ' ORDER BY zona"
                End If

            Case CmbAttivita
                GrigliaDestinazione.DG_AggiungiColonna(CmbAttivita, CmbAttivita, "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "", -1, False)
                If RicercaConPuntino = "" Then
                    GrigliaDestinazione.SetSqlString = "SELECT DISTINCT att FROM OBRETOR ORDER BY att"
                Else
                    GrigliaDestinazione.SetSqlString = "SELECT DISTINCT att FROM OBRETOR WHERE att between '" & RicercaConPuntino & "' and '" & RicercaConPuntino & "ZZZZZZZZZZ' ORDER BY att"
                End If

            Case CmbNominativo
                GrigliaDestinazione.DG_AggiungiColonna(CmbNominativo, CmbNominativo, "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "", -1, False)
                If RicercaConPuntino = "" Then
                    GrigliaDestinazione.SetSqlString = "SELECT DISTINCT Nominativo FROM OBRETOR ORDER BY Nominativo"
                Else
                    GrigliaDestinazione.SetSqlString = "SELECT DISTINCT Nominativo FROM OBRETOR WHERE Nominativo between '" & RicercaConPuntino & "' and '" & RicercaConPuntino & "ZZZZZZZZZZ' ORDER BY Nominativo"
                End If

            Case CmbAreaDest
                GrigliaDestinazione.DG_AggiungiColonna("Area", "Area", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "", -1, False)
                GrigliaDestinazione.DG_AggiungiColonna(CmbDescrizione, CmbDescrizione, "String", True, 0, False, False, False, False, "NO", False, "", "", "", "", "", "", -1, False)
                If RicercaConPuntino = "" Then
                    GrigliaDestinazione.SetSqlString = "SELECT DISTINCT Area, [area descriz] FROM OBRETOR ORDER BY Area"
                Else
                    GrigliaDestinazione.SetSqlString = "SELECT DISTINCT Area, [area descriz] FROM OBRETOR WHERE Area between '" & RicercaConPuntino & "' and '" & RicercaConPuntino & "ZZZZZZZZZZ' ORDER BY Area"
                End If

            Case CmbFiliale
                GrigliaDestinazione.DG_AggiungiColonna(CmbFiliale, CmbFiliale, "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "", -1, False)
                GrigliaDestinazione.DG_AggiungiColonna(CmbDescrizione, CmbDescrizione, "String", True, 0, False, False, False, False, "NO", False, "", "", "", "", "", "", -1, False)
                If RicercaConPuntino = "" Then
                    GrigliaDestinazione.SetSqlString = "SELECT DISTINCT Filiale, [descr filiale] FROM OBRETOR ORDER BY Filiale"
                Else
                    GrigliaDestinazione.SetSqlString = "SELECT DISTINCT Filiale, [descr filiale] FROM OBRETOR WHERE filiale between '" & RicercaConPuntino & "' and '" & RicercaConPuntino & "ZZZZZZZZZZ' ORDER BY Filiale"
                End If

            Case CmbSettore
                GrigliaDestinazione.DG_AggiungiColonna(CmbSettore, CmbSettore, "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "", -1, False)
                If RicercaConPuntino = "" Then
                    GrigliaDestinazione.SetSqlString = "SELECT DISTINCT Settore FROM OBRETOR ORDER BY Settore"
                Else
                    GrigliaDestinazione.SetSqlString = "SELECT DISTINCT Settore FROM OBRETOR WHERE settore between '" & RicercaConPuntino & "' and '" & RicercaConPuntino & "ZZZZZZZZZZ' ORDER BY Settore"
                End If

            Case CmbNsReferente
                GrigliaDestinazione.DG_AggiungiColonna(CmbNsReferente, CmbNsReferente, "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "", -1, False)
                If RicercaConPuntino = "" Then
                    GrigliaDestinazione.SetSqlString = "SELECT DISTINCT [ns ref] FROM OBRETOR ORDER BY [ns ref]"
                Else
                    GrigliaDestinazione.SetSqlString = "SELECT DISTINCT [ns ref] FROM OBRETOR WHERE [ns ref] between '" & RicercaConPuntino & "' and '" & RicercaConPuntino & "ZZZZZZZZZZ' ORDER BY [ns ref]"
                End If

            Case CmbDest
                GrigliaDestinazione.DG_AggiungiColonna(CmbDest, CmbDest, "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "", -1, False)
                GrigliaDestinazione.DG_AggiungiColonna(CmbDescrizione, CmbDescrizione, "String", True, 0, False, False, False, False, "NO", False, "", "", "", "", "", "", -1, False)
                If RicercaConPuntino = "" Then
                    ' Destination lookups are sorted by city name, while the prefix range still
                    ' applies to the dest code.
                    GrigliaDestinazione.SetSqlString = "SELECT DISTINCT [dest], [dest citta] FROM OBRETOR ORDER BY [dest citta]"
                Else
                    GrigliaDestinazione.SetSqlString = "SELECT DISTINCT [dest], [dest citta] FROM OBRETOR WHERE [dest] between '" & RicercaConPuntino & "' and '" & RicercaConPuntino & "ZZZZZZZZZZ' ORDER BY [dest citta]"
                End If

            Case CmbClasse
                GrigliaDestinazione.DG_AggiungiColonna(CmbClasse, CmbClasse, "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "", -1, False)

                If RicercaConPuntino = "" Then
                    GrigliaDestinazione.SetSqlString = "SELECT DISTINCT [classe] FROM OBRETOR ORDER BY [classe]"
                Else
                    GrigliaDestinazione.SetSqlString = "SELECT DISTINCT [classe] FROM OBRETOR WHERE [classe] between '" & RicercaConPuntino & "' and '" & RicercaConPuntino & "ZZZZZZZZZZ' ORDER BY [classe]"
                End If

            Case CmbTipoTreno
                GrigliaDestinazione.DG_AggiungiColonna(CmbTipoTreno, CmbTipoTreno, "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "", -1, False)

                If RicercaConPuntino = "" Then
                    GrigliaDestinazione.SetSqlString = "SELECT DISTINCT [tipo treno] FROM OBRETOR ORDER BY [tipo treno]"
                Else
                    GrigliaDestinazione.SetSqlString = "SELECT DISTINCT [tipo treno] FROM OBRETOR WHERE [tipo treno] between '" & RicercaConPuntino & "' and '" & RicercaConPuntino & "ZZZZZZZZZZ' ORDER BY [tipo treno]"
                End If

        End Select
        ' LeggiDati fills Tabella and returns a status. -1 means the database could not be read, 0
        ' means no rows, and any other value lets the grid be filled from Tabella.
        ret = GrigliaDestinazione.LeggiDati(Tabella)
        If ret = -1 Then
            MessageBox.Show("Si è verificato un errore durante l'accesso al database")
        ElseIf ret = 0 Then
            MessageBox.Show("Il database non contiene record")
        Else
            GrigliaDestinazione.PopolaGriglia(Tabella)
        End If
    End Sub


End Class
