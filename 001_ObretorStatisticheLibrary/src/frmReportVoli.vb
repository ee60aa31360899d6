''' <summary>
''' Report form over the Obretor table in TOP1.mdb that lets the user filter flights and open one of
''' two report layouts. creaPannelloFiltri registers six filters by label, and getFiltro later turns
''' the label chosen in each filter control back into a query fragment through the base class
''' helpers. setReportFiles picks the report files and enables the detail and summary buttons from
''' _reportIndex. The lookup handler fills a search grid with the distinct values for the four list
''' filters. The label strings are the shared keys that tie these methods together.
''' </summary>
Public Class frmReportVoli
    Inherits Obretor.Statistiche.Library.frmReportBase

    ' per creare il pannello filtri: aggiungere i filtri che verranno utilizzati nella form
    ' Chiamare alla fine sempre il metodo DG_ComponiPannelloFiltri, che creerà le eventuali caselle di select. Passare in input un array di stringhe che
    ' specificano il testo da inserire nelle caselle stesse
    Protected Overrides Sub creaPannelloFiltri()

        ' The lookup handler names the same database through TipoMdb, so a different file name
        ' must be changed in both places.
        DatabasePath = MyApp.AppWorkingDirectory & "\TOP1.mdb"


        ' Each label passed here is matched literally by the Case strings in getFiltro and in the
        ' lookup handler, so renaming a filter means editing all three places.
        With DG_PannelloFiltri

            'DataPartenza
            .AddFiltro("Data Partenza", DG_ControlloFiltro.ValTipoFiltro.Data, "00/00/00", "", "", "", "", False, _
                       "DG_ControlloFiltro1", False, "")

            'CodiceServizio
            .AddFiltroCombo("Codice Servizio", DG_ControlloFiltro.ValTipoFiltro.Lista, "", _
                            "Obretor", "", "", "", False, "DG_ControlloFiltro2", False, "")

            'Destinazioni
            .AddFiltroCombo("Destinazione", DG_ControlloFiltro.ValTipoFiltro.Lista, "", _
                            "Obretor", "", "", "", False, "DG_ControlloFiltro4", False, "")

            'Partenza
            .AddFiltroCombo("Partenza", DG_ControlloFiltro.ValTipoFiltro.Lista, "", _
                            "Obretor", "", "", "", False, "DG_ControlloFiltro5", False, "")

            'Arrivo
            .AddFiltroCombo("Arrivo", DG_ControlloFiltro.ValTipoFiltro.Lista, "", _
                            "Obretor", "", "", "", False, "DG_ControlloFiltro6", False, "")

            'Vuoto per pieno
            .AddFiltroCombo("Vuoto per pieno", New String() {"YES", "NO"}, _
                            "DG_ControlloFiltro3", False, False, True)

            ' The empty array means no caption texts are passed for the select boxes.
            .DG_ComponiPannelloFiltri(New String() {})

        End With

    End Sub

    ''' <summary>
    ''' Builds the query fragment for one filter control, or returns an empty string when the label
    ''' is unknown or the YES/NO value is not recognised; Utilizzato and raisedError are passed by
    ''' reference into the base helpers.
    ''' </summary>
    Protected Overrides Function getFiltro(ByVal ctrlFiltro As DG_ControlloFiltro, ByRef Utilizzato As Boolean, ByRef raisedError As String) As String

        Dim Filtro, CampoFiltro As String

        ' The combo text is the filter label the user picked, for example "Destinazione".
        CampoFiltro = ctrlFiltro.DG_Cmb_Filtro.Text

        '
        'qui va inserita la logica che, per ogni filtro, genera la porzione di query opportuna
        'come parametro si ottiene la casella combo contenente il tipo di filtro selezionato dall'utente
        '


        Select Case CampoFiltro

            Case "Data Partenza"
                ' The date filter uses both text boxes on column Inizio, and any error is reported
                ' through raisedError.
                Filtro = Me.getFiltroData("Obretor", "Inizio", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, raisedError)

            Case "Codice Servizio"
                ' Both text boxes are passed for the Servizio column, and Utilizzato is handed to
                ' the helper.
                Filtro = Me.getFiltroText("Obretor", "Servizio", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)

            Case "Destinazione"
                Filtro = Me.getFiltroText("Obretor", "Dest", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)

            Case "Partenza"
                ' Partenza and Arrivo read only the first text box and match the code columns, not
                ' the descriptive columns shown in the lookup grid.
                Filtro = Me.getFiltroSingoloText("Obretor", "Cod Partenza", ctrlFiltro.DG_TextFiltro1.DG_Text.Text)

            Case "Arrivo"
                Filtro = Me.getFiltroSingoloText("Obretor", "Cod Arrivo", ctrlFiltro.DG_TextFiltro1.DG_Text.Text)

            Case "Vuoto per pieno"

                ' ToUpper lets "yes" or "Yes" match, so "YES" becomes VP = "Y" and "NO" becomes VP
                ' = "N".
                Select Case ctrlFiltro.DG_TextFiltro1.DG_Text.Text.ToUpper
                    Case "YES"
                        Filtro = Me.getFiltroSingoloText("Obretor", "VP", "Y")
                    Case "NO"
                        Filtro = Me.getFiltroSingoloText("Obretor", "VP", "N")
                    Case Else
                        ' Any other text, including an empty box, adds no condition on VP.
                        Filtro = ""
                End Select

            Case Else
                Filtro = ""
        End Select

        Return Filtro

    End Function

    Protected Overrides Sub setReportFiles()

        ' Only these two report indexes are handled. For any other index, no file names are set
        ' and the buttons are left as they were.
        Select Case _reportIndex

            Case AppConstants.EnumReportTop.ertOrdinamentoData
                ' This layout has no summary file, so only the detail button is enabled.
                _reportFileDettaglio = "top_voli_data.rpt"
                'in questo caso il report ha solo il livello dettaglio, altrimenti andrebbe impostato _reportFileRiepilogo
                DG_PannelloFiltri.ReportDettaglio = True

            Case AppConstants.EnumReportTop.ertOrdinamentoOperatoreServizio
                'operazioni per servizio
                _reportFileDettaglio = "top_voli_ope_servizio.rpt"
                ' The summary file pairs with the detail file, and both buttons are enabled below.
                _reportFileRiepilogo = "top_voli_ope_servizio_riep.rpt"
                'abilito i pulsanti dettaglio e/o riepilogo
                DG_PannelloFiltri.ReportDettaglio = True
                DG_PannelloFiltri.ReportRiepilogo = True

        End Select

    End Sub


    ''' <summary>
    ''' The tax-exclusion checkbox is hidden because these flight reports do not use it.
    ''' </summary>
    Private Sub frmReportVoli_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'rendo invisibile questa opzione che viene utilizzata in altri reports
        DG_PannelloFiltri.CkbEscTasse.Visible = False
    End Sub

    ''' <summary>
    ''' Fills the search form with a grid listing the distinct values for the chosen filter. Each
    ''' case defines two columns and the matching DISTINCT query ordered by code.
    ''' </summary>
    Private Sub DG_PannelloFiltri_DG_ApriListaRicerca(ByRef ObjDestinazione As System.Windows.Forms.MaskedTextBox, ByVal RicercaConPuntino As String, ByVal NomeFiltro As String, ByRef FormRicerca As System.Windows.Forms.Form) Handles DG_PannelloFiltri.DG_ApriListaRicerca

        Dim DTRicerca As DataTable = Nothing
        Dim NumRecord As Integer
        Dim Grid As New GrigliaReport

        Grid.TipoMdb = "TOP1.MDB"
        DTRicerca = New DataTable
        NumRecord = 0

        ' The grid is placed inside the search form passed in by the panel.
        Grid.Parent = FormRicerca

        Select Case NomeFiltro

            Case "Codice Servizio"

                Grid.DG_AggiungiColonna("Servizio", "Servizio", "String", True, 0, False, False, False, True, _
                    "BOTTONE", False, "", "", "", "", "", "", -1, False)
                Grid.DG_AggiungiColonna("Descrizione", "Descrizione", "String", True, 0, False, False, False, True, _
                    "BOTTONE", False, "", "", "", "", "", "", -1, False)
                Grid.SetSqlString = "SELECT DISTINCT Servizio, descrizione  FROM OBRETOR ORDER BY servizio"

            Case "Destinazione"

                Grid.DG_AggiungiColonna("Dest", "Dest", "String", True, 0, False, False, False, True, _
                    "BOTTONE", False, "", "", "", "", "", "", -1, False)
                Grid.DG_AggiungiColonna("Descrizione dest", "Descrizione dest", "String", True, 0, False, False, False, True, _
                    "BOTTONE", False, "", "", "", "", "", "", -1, False)

                ' Square brackets are needed because the column name contains a space.
                Grid.SetSqlString = "SELECT DISTINCT dest, [descrizione dest]  FROM OBRETOR ORDER BY dest"

            Case "Partenza"

                Grid.DG_AggiungiColonna("Cod Partenza", "Cod Partenza", "String", True, 0, False, False, False, True, _
                    "BOTTONE", False, "", "", "", "", "", "", -1, False)
                Grid.DG_AggiungiColonna("Partenza", "Partenza", "String", True, 0, False, False, False, True, _
                    "BOTTONE", False, "", "", "", "", "", "", -1, False)
                Grid.SetSqlString = "SELECT DISTINCT [Cod Partenza], Partenza FROM OBRETOR ORDER BY [Cod Partenza]"

            Case "Arrivo"

                Grid.DG_AggiungiColonna("Cod Arrivo", "Cod Arrivo", "String", True, 0, False, False, False, True, _
                    "BOTTONE", False, "", "", "", "", "", "", -1, False)
                Grid.DG_AggiungiColonna("Arrivo", "Arrivo", "String", True, 0, False, False, False, True, _
                    "BOTTONE", False, "", "", "", "", "", "", -1, False)
                Grid.SetSqlString = "SELECT DISTINCT [Cod Arrivo], Arrivo FROM OBRETOR ORDER BY [Cod Arrivo]"

        End Select

        'leggo la tabella e la metto in DTRicerca
        NumRecord = Grid.LeggiDati(DTRicerca)
        ' LeggiDati returns -1 on a read error and 0 when there are no rows. In both cases a
        ' message is shown and the grid is left empty.
        If NumRecord = -1 Then
            MessageBox.Show("Si è verificato un errore durante l'accesso al database")
            Exit Sub
        ElseIf NumRecord = 0 Then
            MessageBox.Show("Il database non contiene record")
            Exit Sub
        End If

        ' The grid is filled only when at least one record was read.
        Grid.PopolaGriglia(DTRicerca)

    End Sub

End Class
