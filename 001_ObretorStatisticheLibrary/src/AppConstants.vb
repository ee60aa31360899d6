''' <summary>
''' Holds the enum codes and string constants shared across the statistics library: period and graph
''' kinds, four families of numeric report codes, .mdb file names, table and form labels, and the
''' text of filter and parameter names. Apart from the instance field FlagPeriodo, every member is a
''' constant or an enum and needs no instance. The report enums reuse numbers across families, so a
''' bare integer code only has meaning together with its enum type.
''' </summary>
Public Class AppConstants
	''' <summary>
	''' Values run 1 to 6 with no member for 0, so a variable of this type that is never assigned
	''' matches none of them.
	''' </summary>
	Public Enum EnumTipoPeriodo As Integer
		etpTuttiESP = 1
		etpTuttiPRA = 2
		etpEspletamenti = 3
		etpPratiche = 4
		etpInizio = 5
		etpTuttiBiglietti = 6
	End Enum

	''' <summary>
	''' Values 1 to 4; as above, the default 0 has no name.
	''' </summary>
	Public Enum EnumGraphType As Integer
		etyPratiche = 1
		etyBiglietti = 2
		etyEspletamenti = 3
		etyTop = 4
  End Enum

	''' <summary>
	''' Twenty-nine members numbered 100 to 112 and 150 to 166, with 151 unused. They are declared
	''' out of numeric order, so erpGraficoCodStatistici2 (161) appears before
	''' erpZonaProvClienteExtTot (111).
	''' </summary>
	Public Enum EnumReportPratiche As Integer
		erpElencoPratiche = 107
		erpElencoPraticheTipologiaCliente = 108
		erpElencoPraticheDestinazione = 109
		erpElencoPratichePromotore = 110
		erpGraficoCliente = 106
		erpGraficoDestinazioni = 103
		erpGraficoCodStatistici = 104
		erpZonaProvCliente = 100
		erpZonaProvClienteTot = 102
		erpZonaProvClientePromotori = 101
		erpZonaProvClientePromotoriTot = 112
		erpPeriodoNonProvv = 154
		erpPeriodo = 150
		erpPeriodoPromotori = 155
		erpProgrammaZonaProvCliente = 105
		erpGestPraticheUtenti = 152
		erpGestPraticheFiliali = 153
		erpProfitLoss = 156
		erpPraStatServizio = 157
		erpPraStatCliente = 158
		erpPraStatOperatore = 159
		erpElencoPraDestProcap = 160
		erpGraficoCodStatistici2 = 161
		erpZonaProvClienteExt = 162
		erpZonaProvClienteExtTot = 111
		erpPeriodoPromotoriTot = 163
		erpPeriodoPromotoriSenzaClienti = 164
		erpPeriodoPromotoriLordo = 165
		erpGraficoDestinazioniLordo = 166
	End Enum

	''' <summary>
	''' Three bands: 1001 to 1007, 101 to 104, and 2 to 12 with no 1, 7 or 8. The 101 to 104 band
	''' overlaps EnumReportPratiche, so erbTrattaCmpClasse and erpZonaProvClientePromotori are both
	''' 101. The small band overlaps EnumReportEspletamenti, where 4 is also ereCategoriaOperatore.
	''' </summary>
	Public Enum EnumReportBiglietti As Integer
		erbPeriodoVendutoMese = 1001
		erbPeriodoVendutoCompagnia = 1003
		erbPeriodoVendutoClasse = 1002
		erbPeriodoVendutoCliente = 1005
		erbPeriodoVendutoCittà = 1004
		erbPeriodoVendutoTipoTreno = 1006
		erbElencoBiglietti = 1007
		erbVendutoArea = 9
		erbVendutoCliente = 4
		erbVendutoClienteCmpCS = 11
		erbVendutoClienteCentroCosto = 10
		erbVendutoClienteCmpAreaClasse = 2
		erbVendutoClienteAreaCmpClasse = 5
		erbVendutoClienteNominativo = 3
		erbVendutoDestinazioneCmp = 6
		erbTrattaCmpClasse = 101
		erbCompagniaTratta = 102
		erbFullFare = 103
		erbCommesse = 104
		erbMotivazioni = 12
	End Enum

	''' <summary>
	''' Runs 0 to 22 with 9 unused; because ereCentroCosto is 0, an unassigned variable of this type
	''' reads as ereCentroCosto rather than as no value.
	''' </summary>
	Public Enum EnumReportEspletamenti As Integer
		ereCategoriaOperatore = 4
		ereAgenziaCatOperatore = 13
		ereCatOperatoreAgenzia = 15
		ereCentroCosto = 0
		ereCommessa = 3
		erePeriodo = 1
		erePeriodoDestClienti = 11
		erePeriodoOperatore = 14
		erePeriodoCodStatistico = 8
		erePeriodoOpNetwork = 20
		ereZonaProvCliVoucher = 10
		ereZonaProvVoucher = 2
		ereZonaProvVoucherCli = 5
		ereZonaProvCli = 12
		ereProgrammaOperatore = 6
		ereGraficoFiliali = 7
		ereVendutoDest2 = 16
		ereVendutoStat1 = 17
		ereVendutoStat2 = 18
		ereVendutoSta1Stat2 = 19
		erePresenzeMese = 21
		ereTipoBt = 22
	End Enum

	''' <summary>
	''' 3000 and 3001 collide with no code in the other report enums.
	''' </summary>
	Public Enum EnumReportTop As Integer
		ertOrdinamentoData = 3000
		ertOrdinamentoOperatoreServizio = 3001
	End Enum

	''' <summary>
	''' Unlike the constants, which are shared, this is an instance field, so each AppConstants
	''' object carries its own value, starting at False.
	''' </summary>
	Public FlagPeriodo As Boolean = False

	''' <summary>
	''' Each trio ends its text in the same bracketed suffix, so an Esp value never equals the
	''' matching Pra value.
	''' </summary>
	Public Const PRENOTAZIONE_ESP As String = "Prenotazione (Esp)"
	Public Const INIZIO_FINE_ESP As String = "Inizio/Fine (Esp)"
	Public Const INIZIO_ESP As String = "Inizio (Esp)"

	Public Const PRENOTAZIONE_PRA As String = "Prenotazione (Pra)"
	Public Const INIZIO_FINE_PRA As String = "Inizio/Fine (Pra)"
	Public Const INIZIO_PRA As String = "Inizio (Pra)"

	Public Const EMISSIONE As String = "Emissione"
	''' <summary>
	''' Five strings begin with this text: the two Inizio/Fine values, the two Inizio values and
	''' INIZIO itself. A prefix test on it therefore cannot tell them apart; only whole-string
	''' comparison can.
	''' </summary>
	Public Const INIZIO As String = "Inizio"

	''' <summary>
	''' Bare file names with no directory part, each ending in .mdb, the Jet format that
	''' AccessManager opens.
	''' </summary>
	Public Const DB_BIG_NAME As String = "BIG1.mdb"
	Public Const DB_PRA_NAME As String = "PRA1.mdb"
	Public Const DB_ESP_NAME As String = "ESP1.mdb"
	Public Const DB_TOP_NAME As String = "TOP1.mdb"

	''' <summary>
	''' Four labels that share the leading word Database and differ only in the last word.
	''' </summary>
	Public Const TBL_FORM_NAME_DATABASE_PRATICHE As String = "Database Pratiche"
	Public Const TBL_FORM_NAME_DATABASE_ESPLETAMENTI As String = "Database Espletamenti"
	Public Const TBL_FORM_NAME_DATABASE_BIGLIETTI As String = "Database Biglietti"
	Public Const TBL_FORM_NAME_DATABASE_VOLI As String = "Database Voli"


	Public Const TBL_PERIODO As String = "Periodo"

	Public Const FILTRO_VALUE_EMPTY As String = "Valori vuoti"
	' FILTRI/PARAMETRI
	Public Const FILTRO_DATA_PRATICA As String = "Data pratica"
	Public Const FILTRO_INIZIO_PRATICA As String = "Inizio pratica"
	Public Const FILTRO_FINE_PRATICA As String = "Fine pratica"
	Public Const FILTRO_STATO_PRATICA As String = "Stato pratica"
	Public Const FILTRO_AGENZIA As String = "Agenzia"
	''' <summary>
	''' This text is also the start of FILTRO_PROMOTORE_PRATICA's text.
	''' </summary>
	Public Const FILTRO_PROMOTORE As String = "Promotore"
	Public Const FILTRO_PROMOTORE_PRATICA As String = "Promotore Pratica"
	Public Const FILTRO_GRUPPO As String = "Gruppo/Network"
	''' <summary>
	''' FILTRO_GRUPPI holds the text that FILTRO_GRUPPO begins with, so the two differ only by the
	''' /Network ending, and a contains test on Gruppo matches both.
	''' </summary>
	Public Const FILTRO_GRUPPI As String = "Gruppo"
	Public Const FILTRO_CLIENTE As String = "Cliente"
	''' <summary>
	''' Categoria is also the start of the three category constants that follow, and the same
	''' pattern repeats for Zona and Attività. Only a whole-string comparison tells the general name
	''' from its variants.
	''' </summary>
	Public Const FILTRO_CATEGORIA As String = "Categoria"
	Public Const FILTRO_CATEGORIA_CLIENTE As String = "Categoria cliente"
	Public Const FILTRO_CATEGORIA_OPERATORE As String = "Categoria operatore"
	Public Const FILTRO_CATEGORIA_VOUCHER As String = "Categoria voucher"
	Public Const FILTRO_ZONA As String = "Zona"
	Public Const FILTRO_ZONA_CLIENTE As String = "Zona cliente"
	Public Const FILTRO_ZONA_OPERATORE As String = "Zona operatore"
	Public Const FILTRO_ZONA_VOUCHER As String = "Zona voucher"
	Public Const FILTRO_ATTIVITA As String = "Attività"
	Public Const FILTRO_ATTIVITA_CLIENTE As String = "Attività cliente"
	Public Const FILTRO_ATTIVITA_OPERATORE As String = "Attività operatore"
	Public Const FILTRO_ATTIVITA_VOUCHER As String = "Attività voucher"
	''' <summary>
	''' This text is also the start of FILTRO_COD_STAT1_PRA's text, while the Rag variants below use
	''' the shorter Cod.Stat. form.
	''' </summary>
	Public Const FILTRO_COD_STAT1 As String = "Cod.Statistico 1"
	Public Const FILTRO_COD_STAT1_RAG1 As String = "Cod.Stat. 1 - Rag.1"
	Public Const FILTRO_COD_STAT1_RAG2 As String = "Cod.Stat. 1 - Rag.2"
	Public Const FILTRO_COD_STAT1_RAG3 As String = "Cod.Stat. 1 - Rag.3"
	Public Const FILTRO_COD_STAT1_RAG4 As String = "Cod.Stat. 1 - Rag.4"
	Public Const FILTRO_COD_STAT2 As String = "Cod.Statistico 2"
	Public Const FILTRO_COD_STAT3 As String = "Cod.Statistico 3"
	Public Const FILTRO_COD_STAT4 As String = "Cod.Statistico 4"
	Public Const FILTRO_COD_STAT5 As String = "Cod.Statistico 5"
	Public Const FILTRO_COD_STAT6 As String = "Cod.Statistico 6"
	Public Const FILTRO_NAZIONE As String = "Nazione"
	Public Const FILTRO_FILIALE As String = "Filiale"
	Public Const FILTRO_SETTORE As String = "Settore"
	Public Const FILTRO_UTENTE As String = "Utente"
	Public Const FILTRO_DESTINAZIONE As String = "Destinazione"
	Public Const FILTRO_PROGRAMMA As String = "Programma"
	''' <summary>
	''' This value holds a degree sign, and others such as Attività hold accented letters, so the
	''' source file's encoding must keep these characters intact.
	''' </summary>
	Public Const FILTRO_PRIMO_BENEFICIARIO As String = "1° Beneficiario"
	Public Const FILTRO_DATA_EMISSIONE As String = "Data Emissione"
	Public Const FILTRO_DATA_PARTENZA As String = "Data Partenza"
	Public Const FILTRO_NOMINATIVO As String = "Nominativo"
	Public Const FILTRO_COMPAGNIA As String = "Compagnia"
	Public Const FILTRO_AREA_DEST As String = "Area Destinazione"
	Public Const FILTRO_TIPO_BIGLIETTO As String = "Tipo Biglietto"
	Public Const FILTRO_TIPO_BIGLIETTERIA As String = "Tipo Biglietteria"
	Public Const FILTRO_NS_REFERENTE As String = "Ns referente"
	Public Const FILTRO_COD_SERVIZIO As String = "Codice Servizio"
	Public Const FILTRO_OPERATORE As String = "Operatore"
	Public Const FILTRO_PARTENZA As String = "Partenza"
	Public Const FILTRO_ARRIVO As String = "Arrivo"
	''' <summary>
	''' Same text as the table name that AccessManager rebuilds.
	''' </summary>
	Public Const FILTRO_TRATTE As String = "Tratte"
	Public Const FILTRO_VUOTO_PIENO As String = "Vuoto per pieno"
	Public Const FILTRO_INIZIO_ESPLETAMENTO As String = "Inizio espletamento"
	Public Const FILTRO_FINE_ESPLETAMENTO As String = "Fine espletamento"
	Public Const FILTRO_COD_STAT_ESP As String = "Cod.Statistico espletamento"
	Public Const FILTRO_COD_STAT1_PRA As String = "Cod.Statistico 1 pratica"
	Public Const FILTRO_COD_STAT2_PRA As String = "Cod.Statistico 2 pratica"
	Public Const FILTRO_COD_DESC2_ESP As String = "Cod.Descrittivo 2 espletamento"
	''' <summary>
	''' FILTRO_NS_REFERENTE and FILTRO_REFERENTE differ only in the case of the R in referente, so a
	''' case-insensitive comparison treats them as the same name.
	''' </summary>
	Public Const FILTRO_REFERENTE As String = "Ns Referente"
	Public Const FILTRO_VOUCHER As String = "Voucher"
	Public Const FILTRO_TIPO_SERVIZIO As String = "Tipo servizio"
	''' <summary>
	''' Ends with an apostrophe in place of an accented letter, and is also the start of
	''' FILTRO_CITTA_DESTINAZIONE's text.
	''' </summary>
	Public Const FILTRO_CITTA As String = "Citta'"
	Public Const FILTRO_CITTA_DESTINAZIONE As String = "Citta' destinazione"
	Public Const FILTRO_PROV As String = "Provincia"
	Public Const FILTRO_CLASSE As String = "Classe"
	Public Const FILTRO_TIPO_TRENO As String = "Tipo Treno"

End Class
