' Maps one-character service codes to Italian display labels, and reads service, sub-service,
' availability and cost or price list data for one company, adding extra columns for a grid. Code
' lookups go through the shared two-column arrays via searchMultiArray. Each database read gets a
' DatabaseManager from BaseDAO.GetConnection with a table name and the azienda, opens it, and runs
' SQL built by concatenation, with every caller-supplied string passed through sqlText. The
' availability and list readers build their key by appending the sub-service code to the service
' code, then add a row counter, weekday cadence flags and label columns. Every DataTable reader
' returns Nothing rather than an empty table when the row count is zero or less.
Imports System.Data

''' <summary>
''' All members are Shared, so the class is used without creating instances; BaseDAO supplies the
''' GetConnection used by every query here.
''' </summary>
Public Class ServiziDAO
    Inherits BaseDAO


#Region "Funzioni private nella classe"

    ''' <summary>
    ''' Each lookup table below is a two-column array: column 0 holds the stored code and column 1
    ''' its label. searchMultiArray matches column 0 and returns column 1. This table labels
    ''' sub-service types and fills toserfti_descr in Servizio_GetSottoServizi.
    ''' </summary>
    Private Shared _tipologie(,) As String = _
        New String(,) {{"P", "Principale"}, _
                       {"S", "Sistemazione"}, _
                       {"V", "Variante"}, _
                       {"T", "Trattamento"}, _
                       {"A", "Accessorio"}, _
                       {"U", "Supplemento"}, _
                       {"R", "Riduzione"}, _
                       {"F", "Transfer"}, _
                       {"C", "Assicurazione"}, _
                       {"Q", "Quota Auto"}, _
                       {"D", "Andata"}, _
                       {"I", "Ritorno"}}

    ''' <summary>
    ''' Price flag labels read by GetFlagPrezzoDescr; the scan stops at the first matching row.
    ''' </summary>
    Private Shared _flagPrezzo(,) As String = _
      New String(,) {{"E", "Esposto"}, _
                      {"X", "Esposto X M/R"}, _
                      {"Q", "Quota"}, _
                      {"A", "Quota X M/R"}, _
                      {"C", "Cumula Ricavo su Q"}, _
                      {"U", "Cumula Ricavo X M/R su Q"}, _
                      {"M", "Cumula costo su QU"}, _
                      {"L", "Cumula costo su QU"}, _
                      {"O", "Cumula costo X M/R su Q"}}

    ''' <summary>
    ''' Confirmation print modes read by GetFlagStampaDescr; the keys mix letters and the digit 2,
    ''' all compared as text.
    ''' </summary>
    Private Shared _flagStampaConferma(,) As String = {{"S", "1 Riga"}, _
                                                       {"N", "No"}, _
                                                       {"2", "2 Righe"}, _
                                                       {"D", "Vouc+1 Riga"}, _
                                                       {"T", "VOU+1R+SI+TR"}, _
                                                       {"R", "VOUC+SIS+TRA"}, _
                                                       {"E", "SER+1 RIGA"}, _
                                                       {"F", "SER+1R+SI+TR"}, _
                                                       {"G", "SER+SIS+TRA"}}

    ''' <summary>
    ''' Only two payment codes are listed here; GetTipoPagamentoDescr supplies its own label for
    ''' every other code, including an empty one.
    ''' </summary>
    Private Shared _flagTipoPagamento(,) As String = {{"O", "Operatore"}, _
                                                      {"P", "Acconto"}}

    ''' <summary>
    ''' Labels for how a statistic is counted, read by GetFlagStatPaxDescr.
    ''' </summary>
    Private Shared _flagStatPax(,) As String = {{"G", "Giorni"}, _
                                                {"S", "Notti"}, _
                                                {"E", "Servizio"}}


    ''' <summary>
    ''' Start-rule labels read by GetFlagInizio.
    ''' </summary>
    Private Shared _flagInizio(,) As String = {{"P", "Inizio Preferenziale"}, _
                                               {"M", "Inizio Preferenziale"}, _
                                               {"O", "Inizio Obbligatorio"}, _
                                               {"S", "Soggiorno con inizio e durata fisso"}, _
                                               {"F", "Viaggio con inizio e durata fisso"}, _
                                               {"T", "Trasporto"}}

    ''' <summary>
    ''' Cumulability rules keyed by digit strings; GetFlagCumulabilità falls back to the row keyed 3
    ''' when a code is unknown.
    ''' </summary>
    Private Shared _flagCumulabilità(,) As String = {{"1", "1-(PF_LA+SP)(VL+SP)(PP+SP)"}, _
                                                     {"2", "2-(PF_LA+PP+SP)(VL+PP+SP)"}, _
                                                     {"3", "3-(PF_LA+VL+PP+SP)"}, _
                                                     {"4", "4-(PF_LA)(LA+VL)(LA+PP)(LA+SP)"}, _
                                                     {"5", "5-(PF_LA+PP)(LA+VL+PP)(LA+PP+SP)"}}

    ''' <summary>
    ''' Web management modes; GetFlagGestioneWeb falls back to the N row when a code is unknown.
    ''' </summary>
    Private Shared _flagGestioneWeb(,) As String = {{"X", "NO"}, _
                                                    {"N", "BOOKING"}, _
                                                    {"W", "WEB"}, _
                                                    {"S", "BOOK+WEB"}}

    ''' <summary>
    ''' Weekday letters read by GetGiornoPreferenziale; matching ignores case, so "l" also yields
    ''' Lunedì.
    ''' </summary>
    Private Shared _flagGiornoPref(,) As String = {{"L", "Lunedì"}, _
                                                   {"M", "Martedì"}, _
                                                   {"E", "Mercoledì"}, _
                                                   {"G", "Giovedì"}, _
                                                   {"V", "Venerdì"}, _
                                                   {"S", "Sabato"}, _
                                                   {"D", "Domenica"}}

    ''' <summary>
    ''' Availability scope labels read by GetFlagDisponibilità.
    ''' </summary>
    Private Shared _flagDisponibilità(,) As String = {{"T", "Intero Periodo"}, _
                                                      {"I", "Inizio Periodo"}, _
                                                      {"F", "Fine Periodo"}, _
                                                      {"N", "Inizio+fine Periodo"}}

    ''' <summary>
    ''' Labels read by GetFlagDipRiferiti.
    ''' </summary>
    Private Shared _flagFlagDipRiferiti(,) As String = {{"F", "Date e fattori"}, _
                                                        {"D", "Solo date"}}

    ''' <summary>
    ''' Amount calculation methods. The empty-string key is a real entry, so a blank or all-space
    ''' code resolves to Forfait Iniziale rather than to an empty label.
    ''' </summary>
    Private Shared _flagCalcoloImporto(,) As String = {{"G", "Giorni"}, _
                                                       {"N", "Notti"}, _
                                                       {"S", "Sett. Fissa"}, _
                                                       {"D", "Sett. Divisibile"}, _
                                                       {"P", "Sett. Periodo"}, _
                                                       {"", "Forfait Iniziale"}, _
                                                       {"F", "Forfait Finale"}, _
                                                       {"A", "Forfait Massimo"}, _
                                                       {"M", "Forfait Minimo"}, _
                                                       {"C", "Forfait Cumulato"}}

    ''' <summary>
    ''' Turns one weekday number into True in the matching cadence column: 1 sets cadenza_lun, and
    ''' so on up to 6, which sets cadenza_sab. Any other value leaves the row untouched, and nothing
    ''' is ever set back to False. Callers invoke it once per slot, so columns that no slot names
    ''' stay DBNull. The row must already carry the cadenza_* columns, or the assignment fails.
    ''' </summary>
    Private Shared Sub setDisponibilitàCadSettimanale(ByVal value As Integer, ByVal currentRow As DataRow)

        Select Case value
            Case 1
                currentRow("cadenza_lun") = True
            Case 2
                currentRow("cadenza_mar") = True
            Case 3
                currentRow("cadenza_mer") = True
            Case 4
                currentRow("cadenza_gio") = True
            Case 5
                currentRow("cadenza_ven") = True
            Case 6
                currentRow("cadenza_sab") = True
        End Select

    End Sub

    ''' <summary>
    ''' Scans the rows of currentArray in order, comparing column keyIndex with searchKey. The
    ''' search key is trimmed, both sides are lower-cased, and the stored key is not trimmed. It
    ''' returns column dataIndex of the first match, or an empty string when nothing matches.
    ''' Example: GetFlagCalcoloImporto(" g ") trims to "g", matches "G" and returns Giorni. A
    ''' Nothing searchKey raises NullReferenceException at Trim.
    ''' </summary>
    Private Shared Function searchMultiArray _
        (ByVal currentArray(,) As Object, ByVal keyIndex As Integer, ByVal searchKey As String, ByVal dataIndex As Integer) As String

        Dim i As Integer

        For i = 0 To currentArray.GetLength(0) - 1
            If (currentArray(i, keyIndex).ToString().ToLower() = searchKey.Trim.ToLower()) Then Return (currentArray(i, dataIndex).ToString)
        Next

        Return ("")

    End Function

    ''' <summary>
    ''' Prepares a value to sit between single quotes in SQL text. Nothing becomes an empty string,
    ''' and each apostrophe is doubled, so l'albergo becomes l''albergo and the literal does not end
    ''' early.
    ''' </summary>
    Private Shared Function sqlText(ByVal value As String) As String
        If (value Is Nothing) Then Return ("")
        Return (value.Replace("'", "''"))
    End Function

#End Region

    ''' <summary>
    ''' Besides direct callers, this fills tocorfcg_descr and topvrfcg_descr in the two list row
    ''' readers.
    ''' </summary>
    Public Shared Function GetFlagCalcoloImporto(ByVal key As String) As String
        Return searchMultiArray(_flagCalcoloImporto, 0, key, 1)
    End Function
    ''' <summary>
    ''' Like the other plain getters here, it returns an empty string for a code missing from its
    ''' table.
    ''' </summary>
    Public Shared Function GetFlagDipRiferiti(ByVal key As String) As String
        Return searchMultiArray(_flagFlagDipRiferiti, 0, key, 1)
    End Function

    Public Shared Function GetFlagDisponibilità(ByVal key As String) As String
        Return searchMultiArray(_flagDisponibilità, 0, key, 1)
    End Function

    ''' <summary>
    ''' The fallback row always exists, so the result is never empty: GetFlagGestioneWeb("Z")
    ''' returns BOOKING.
    ''' </summary>
    Public Shared Function GetFlagGestioneWeb(ByVal key As String) As String
        Dim flag As String = searchMultiArray(_flagGestioneWeb, 0, key, 1)
        If (flag <> "") Then Return flag Else Return searchMultiArray(_flagGestioneWeb, 0, "N", 1)
    End Function

    ''' <summary>
    ''' Unknown or empty codes fall back to rule 3: GetFlagCumulabilità("9") returns
    ''' 3-(PF_LA+VL+PP+SP).
    ''' </summary>
    Public Shared Function GetFlagCumulabilità(ByVal key As String) As String
        Dim flag As String = searchMultiArray(_flagCumulabilità, 0, key, 1)
        If (flag <> "") Then Return flag Else Return searchMultiArray(_flagCumulabilità, 0, "3", 1)
    End Function


    Public Shared Function GetGiornoPreferenziale(ByVal key As String) As String
        Return searchMultiArray(_flagGiornoPref, 0, key, 1)
    End Function

    Public Shared Function GetFlagInizio(ByVal key As String) As String
        Return searchMultiArray(_flagInizio, 0, key, 1)
    End Function

    Public Shared Function GetFlagStatPaxDescr(ByVal key As String) As String
        Return searchMultiArray(_flagStatPax, 0, key, 1)
    End Function

    ''' <summary>
    ''' Used per row by Servizio_GetSottoServizi to label toserfti.
    ''' </summary>
    Public Shared Function GetTipologiaDescr(ByVal key As String) As String
        Return searchMultiArray(_tipologie, 0, key, 1)
    End Function
    Public Shared Function GetFlagPrezzoDescr(ByVal key As String) As String
        Return searchMultiArray(_flagPrezzo, 0, key, 1)
    End Function

    ''' <summary>
    ''' A two-way label built without a table: only I, in either case, gives INT. Every other value,
    ''' including an empty string or " I" with a leading space, gives ORG, since the key is not
    ''' trimmed.
    ''' </summary>
    Public Shared Function GetFlagIODescr(ByVal key As String) As String
        Select Case key.ToUpper
            Case "I"
                Return "INT"
            Case Else
                Return "ORG"
        End Select
    End Function

    Public Shared Function GetFlagStampaDescr(ByVal key As String) As String
        Return searchMultiArray(_flagStampaConferma, 0, key, 1)
    End Function

    ''' <summary>
    ''' Any code other than O or P, with case ignored, yields the literal Ns. Agenzia.
    ''' </summary>
    Public Shared Function GetTipoPagamentoDescr(ByVal key As String) As String
        Dim flag As String = searchMultiArray(_flagTipoPagamento, 0, key, 1)
        If (flag <> "") Then Return flag Else Return "Ns. Agenzia"
    End Function

    ''' <summary>
    ''' Reads one description from javesta for the given company. An empty key returns before any
    ''' connection is obtained. Otherwise the row is limited to staktr = '1'. ExecQueryValue puts
    ''' the single value into keyCodStat, and its return is treated as the row count, so a count of
    ''' zero or less gives an empty string.
    ''' </summary>
    Public Shared Function GetCodStatDescr(ByVal azienda As String, ByVal key As String) As String
        Dim sCommand As String
        Dim nRecordsAffected As Integer
        Dim keyCodStat As Object = Nothing
        Dim oDatabaseManager As DatabaseManager = Nothing

        If (key = "") Then Return ("")

        oDatabaseManager = BaseDAO.GetConnection("javesta", azienda)
        oDatabaseManager.Open()

        sCommand = "SELECT stades FROM javesta WHERE stakco ='" + sqlText(key) + "' AND staktr='1'"
        nRecordsAffected = oDatabaseManager.ExecQueryValue(sCommand, keyCodStat)

        If (nRecordsAffected <= 0) Then Return ("")

        Return (CType(keyCodStat, String))

    End Function

    ''' <summary>
    ''' Same pattern against javerdv, filtered by key, tipo and a fixed siskcl of 01. Only key is
    ''' checked for empty, so an empty tipo still runs the query with sisktr = ''.
    ''' </summary>
    Public Shared Function GetVoucherDescr(ByVal azienda As String, ByVal tipo As String, ByVal key As String) As String
        Dim sCommand As String
        Dim nRecordsAffected As Integer
        Dim keyVoucher As Object = Nothing
        Dim oDatabaseManager As DatabaseManager = Nothing

        If (key = "") Then Return ("")

        oDatabaseManager = BaseDAO.GetConnection("javerdv", azienda)
        oDatabaseManager.Open()

        sCommand = "SELECT sisdes FROM javerdv WHERE siskco ='" + sqlText(key) + _
                   "' AND siskcl='01' AND sisktr='" + sqlText(tipo) + "'"
        nRecordsAffected = oDatabaseManager.ExecQueryValue(sCommand, keyVoucher)

        If (nRecordsAffected <= 0) Then Return ("")

        Return (CType(keyVoucher, String))

    End Function


    ''' <summary>
    ''' Category description from javecso by csokey; an empty key or a missing row gives an empty
    ''' string.
    ''' </summary>
    Public Shared Function GetCategoriaDescr(ByVal azienda As String, ByVal key As String) As String
        Dim sCommand As String
        Dim nRecordsAffected As Integer
        Dim keyCat As Object = Nothing
        Dim oDatabaseManager As DatabaseManager = Nothing

        If (key = "") Then Return ("")

        oDatabaseManager = BaseDAO.GetConnection("javecso", azienda)
        oDatabaseManager.Open()

        sCommand = "SELECT csodes FROM javecso WHERE csokey ='" + sqlText(key) + "'"
        nRecordsAffected = oDatabaseManager.ExecQueryValue(sCommand, keyCat)

        If (nRecordsAffected <= 0) Then Return ("")

        Return (CType(keyCat, String))

    End Function

    ''' <summary>
    ''' Destination description from javecde by cdekey, following the same empty-key and row-count
    ''' rules.
    ''' </summary>
    Public Shared Function GetDestinazioneDescr(ByVal azienda As String, ByVal key As String) As String
        Dim sCommand As String
        Dim nRecordsAffected As Integer
        Dim keyDes As Object = Nothing
        Dim oDatabaseManager As DatabaseManager = Nothing

        If (key = "") Then Return ("")

        oDatabaseManager = BaseDAO.GetConnection("javecde", azienda)
        oDatabaseManager.Open()

        sCommand = "SELECT cdedes FROM javecde WHERE cdekey ='" + sqlText(key) + "'"
        nRecordsAffected = oDatabaseManager.ExecQueryValue(sCommand, keyDes)

        If (nRecordsAffected <= 0) Then Return ("")

        Return (CType(keyDes, String))

    End Function

    ''' <summary>
    ''' Route description from jtoppet with topetkli fixed to 01; an empty key or no row gives an
    ''' empty string.
    ''' </summary>
    Public Shared Function GetPercorsoDescr(ByVal azienda As String, ByVal key As String) As String
        Dim sCommand As String
        Dim nRecordsAffected As Integer
        Dim keyPer As Object = Nothing
        Dim oDatabaseManager As DatabaseManager = Nothing

        If (key = "") Then Return ("")

        oDatabaseManager = BaseDAO.GetConnection("jtoppet", azienda)
        oDatabaseManager.Open()

        sCommand = "SELECT topetdes FROM jtoppet WHERE topetkco ='" + sqlText(key) + "' AND topetkli ='01'"
        nRecordsAffected = oDatabaseManager.ExecQueryValue(sCommand, keyPer)

        If (nRecordsAffected <= 0) Then Return ("")

        Return (CType(keyPer, String))

    End Function


    ''' <summary>
    ''' Returns every column of the jtopset rows whose tosetkey equals key. There is no empty-key
    ''' guard here, so an empty key is still queried. Callers get Nothing, not an empty DataTable,
    ''' when no rows come back.
    ''' </summary>
    Public Shared Function Servizio_Read(ByVal azienda As String, ByVal key As String) As DataTable
        Dim nRecordsAffected As Integer
        Dim heads As DataTable = Nothing
        Dim oDatabaseManager As DatabaseManager = Nothing

        oDatabaseManager = BaseDAO.GetConnection("jtopset", azienda)
        oDatabaseManager.Open()
        nRecordsAffected = oDatabaseManager.ExecQueryTable("SELECT * FROM jtopset WHERE tosetkey ='" + sqlText(key) + "'", heads)

        If (nRecordsAffected <= 0) Then heads = Nothing

        Return (heads)

    End Function


    ''' <summary>
    ''' Lists the sub-services of one service from jtopser, ordered by sub-service code. It appends
    ''' toserfti_descr, filled by GetTipologiaDescr, so type P shows Principale and an unknown type
    ''' shows an empty string.
    ''' </summary>
    Public Shared Function Servizio_GetSottoServizi(ByVal azienda As String, ByVal key As String) As DataTable
        Dim sCommand As String
        Dim nRecordsAffected As Integer
        Dim heads As DataTable = Nothing
        Dim oDatabaseManager As DatabaseManager = Nothing

        oDatabaseManager = BaseDAO.GetConnection("jtopser", azienda)
        oDatabaseManager.Open()
        sCommand = "SELECT toserktp, toserfti, toserdes FROM jtopser " + _
                   "WHERE toserkco ='" + sqlText(key) + "' " + _
                   "ORDER BY toserktp"

        nRecordsAffected = oDatabaseManager.ExecQueryTable(sCommand, heads)

        If (nRecordsAffected <= 0) Then heads = Nothing

        'aggiungo la descrizione della tipologia di ogni sotto servizio
        If (Not heads Is Nothing) Then
            ' The column is added after loading, so the query needs no such column; it exists only
            ' when at least one row was read.
            heads.Columns.Add(New DataColumn("toserfti_descr", GetType(String)))
            For Each currentRow As DataRow In heads.Rows
                currentRow("toserfti_descr") = GetTipologiaDescr(currentRow("toserfti").ToString)
            Next
        End If

        Return (heads)

    End Function


    ''' <summary>
    ''' Reads the jtopser rows matching both the service code and the sub-service code. Neither code
    ''' is trimmed here, unlike the list code in the row readers.
    ''' </summary>
    Public Shared Function SottoServizio_Read _
        (ByVal azienda As String, ByVal keyServizio As String, ByVal keySottoServizio As String) As DataTable
        Dim sCommand As String
        Dim nRecordsAffected As Integer
        Dim heads As DataTable = Nothing
        Dim oDatabaseManager As DatabaseManager = Nothing

        oDatabaseManager = BaseDAO.GetConnection("jtopser", azienda)
        oDatabaseManager.Open()
        sCommand = "SELECT * FROM jtopser " + _
                   "WHERE toserkco ='" + sqlText(keyServizio) + "' " + _
                   "AND toserktp ='" + sqlText(keySottoServizio) + "' "
        nRecordsAffected = oDatabaseManager.ExecQueryTable(sCommand, heads)

        If (nRecordsAffected <= 0) Then heads = Nothing

        Return (heads)

    End Function


#Region "Funzioni di visualizzazione dettaglio"

    ''' <summary>
    ''' Loads the availability periods of a service or sub-service from jtopdis, ordered by
    ''' todiskdt, and adds grid columns to each row. The key is the service code with the
    ''' sub-service code appended when it has any non-space character. For example, ABC and 01 give
    ''' ABC01, while ABC and "  " give ABC. The appended part is not trimmed, and a Nothing
    ''' nomeSottoServizio raises an exception at Trim.
    ''' </summary>
    Public Shared Function Servizio_GetDisponibilità _
        (ByVal azienda As String, ByVal nomeServizio As String, ByVal nomeSottoServizio As String) As DataTable
        Dim nRiga As Integer = 1
        Dim nomeGruppo As String
        Dim sCommand As String
        Dim nRecordsAffected As Integer
        Dim data As DataTable = Nothing
        Dim oDatabaseManager As DatabaseManager = Nothing

        oDatabaseManager = BaseDAO.GetConnection("jtopdis", azienda)
        oDatabaseManager.Open()

        nomeGruppo = nomeServizio
        If (nomeSottoServizio.Trim <> "") Then nomeGruppo += nomeSottoServizio


        sCommand = "SELECT * FROM jtopdis " + _
                   "WHERE todiskco ='" + sqlText(nomeGruppo) + "' " + _
                   "ORDER BY todiskdt"

        nRecordsAffected = oDatabaseManager.ExecQueryTable(sCommand, data)

        If (nRecordsAffected <= 0) Then data = Nothing

        If (Not data Is Nothing) Then

            'aggiungo campi utili per la grid
            data.Columns.Add(New DataColumn("progressivo", GetType(Integer)))
            ' All seven cadence columns start as DBNull on every row; the loop below only ever
            ' writes True into them.
            data.Columns.Add(New DataColumn("cadenza_lun", GetType(Boolean)))
            data.Columns.Add(New DataColumn("cadenza_mar", GetType(Boolean)))
            data.Columns.Add(New DataColumn("cadenza_mer", GetType(Boolean)))
            data.Columns.Add(New DataColumn("cadenza_gio", GetType(Boolean)))
            data.Columns.Add(New DataColumn("cadenza_ven", GetType(Boolean)))
            data.Columns.Add(New DataColumn("cadenza_sab", GetType(Boolean)))
            data.Columns.Add(New DataColumn("cadenza_dom", GetType(Boolean)))

            ' Each label column stays DBNull unless its source flag holds its one recognised code.
            data.Columns.Add(New DataColumn("todisfts_descr", GetType(String)))
            data.Columns.Add(New DataColumn("todisfdp_descr", GetType(String)))
            data.Columns.Add(New DataColumn("todisfdn_descr", GetType(String)))

            For Each currentRow As DataRow In data.Rows
                ' progressivo is a 1-based counter in query order, so the earliest todiskdt row
                ' gets 1 and the next 2. The string is converted to the Integer column type on
                ' assignment.
                currentRow("progressivo") = nRiga.ToString

                'cadenze
                setDisponibilitàCadSettimanale(currentRow("todisset_1"), currentRow)
                ' The six slots todisset_1 to todisset_6 are applied in turn, so slots holding 1,
                ' 3 and 5 tick Monday, Wednesday and Friday. Values outside 1 to 6 change nothing.
                setDisponibilitàCadSettimanale(currentRow("todisset_2"), currentRow)
                setDisponibilitàCadSettimanale(currentRow("todisset_3"), currentRow)
                setDisponibilitàCadSettimanale(currentRow("todisset_4"), currentRow)
                setDisponibilitàCadSettimanale(currentRow("todisset_5"), currentRow)
                setDisponibilitàCadSettimanale(currentRow("todisset_6"), currentRow)

                ' Only F gives Free Sale, P gives Pax and N gives Num; other values leave the
                ' labels unset.
                If (currentRow("todisfts") = "F") Then currentRow("todisfts_descr") = "Free Sale"
                If (currentRow("todisfdp") = "P") Then currentRow("todisfdp_descr") = "Pax"
                If (currentRow("todisfdn") = "N") Then currentRow("todisfdn_descr") = "Num"

                nRiga += 1
            Next

        End If

        Return (data)

    End Function


    ''' <summary>
    ''' Lists the cost list headers in jtopcat for the combined service key, selecting only the key,
    ''' type, client and three further header columns. It adds tipo_descr and cliente_descr. Types G
    ''' and S set an empty client label. Type C looks up the client name through
    ''' AnagraficheDAO.Anagrafica_GetDescription. Any other type leaves both added columns DBNull.
    ''' </summary>
    Public Shared Function Servizio_CostiGetTestataListini _
        (ByVal azienda As String, ByVal nomeServizio As String, ByVal nomeSottoServizio As String) As DataTable
        Dim nomeGruppo As String
        Dim sCommand As String
        Dim nRecordsAffected As Integer
        Dim data As DataTable = Nothing
        Dim oDatabaseManager As DatabaseManager = Nothing

        oDatabaseManager = BaseDAO.GetConnection("jtopcat", azienda)
        oDatabaseManager.Open()

        nomeGruppo = nomeServizio
        If (nomeSottoServizio.Trim <> "") Then nomeGruppo += nomeSottoServizio

        sCommand = "SELECT tocotkco, tocotkfl, tocotkcl, tocotdli, tocotcva, tocotfat FROM jtopcat " + _
                   "WHERE tocotkco ='" + sqlText(nomeGruppo) + "' " + _
                   "ORDER BY tocotkco"

        nRecordsAffected = oDatabaseManager.ExecQueryTable(sCommand, data)

        If (nRecordsAffected <= 0) Then data = Nothing

        If (Not data Is Nothing) Then

            'aggiungo campi utili per la grid
            data.Columns.Add(New DataColumn("tipo_descr", GetType(String)))
            data.Columns.Add(New DataColumn("cliente_descr", GetType(String)))

            For Each currentRow As DataRow In data.Rows

                'tipo listino
                Select Case (currentRow("tocotkfl").ToString.ToUpper)
                    Case "G"
                        currentRow("tipo_descr") = "Generico" : currentRow("cliente_descr") = ""
                    Case "C"
                        currentRow("tipo_descr") = "Cliente"
                        ' A blank client code skips the lookup and leaves cliente_descr DBNull.
                        If (currentRow("tocotkcl").trim <> "") Then
                            currentRow("cliente_descr") = AnagraficheDAO.Anagrafica_GetDescription(azienda, currentRow("tocotkcl"))
                        End If
                    Case "S"
                        currentRow("tipo_descr") = "Specifico" : currentRow("cliente_descr") = ""
                End Select
            Next

        End If

        Return (data)

    End Function


    ''' <summary>
    ''' Loads the rows of one cost list from jtopcar, selected by the combined service key, the list
    ''' type and the list code, in tocorkdt order. Only codiceListino is trimmed before quoting, and
    ''' tipo is used as given. The added columns match Servizio_GetDisponibilità, plus
    ''' tocorfcg_descr taken from the amount calculation table.
    ''' </summary>
    Public Shared Function Servizio_CostiGetRigheListino _
        (ByVal azienda As String, ByVal nomeServizio As String, ByVal nomeSottoServizio As String, _
         ByVal tipo As String, ByVal codiceListino As String) As DataTable
        Dim nRiga As Integer = 1
        Dim nomeGruppo As String
        Dim sCommand As String
        Dim nRecordsAffected As Integer
        Dim data As DataTable = Nothing
        Dim oDatabaseManager As DatabaseManager = Nothing

        oDatabaseManager = BaseDAO.GetConnection("jtopcar", azienda)
        oDatabaseManager.Open()

        nomeGruppo = nomeServizio
        If (nomeSottoServizio.Trim <> "") Then nomeGruppo += nomeSottoServizio

        sCommand = "SELECT * FROM jtopcar " + _
                   "WHERE tocorkco ='" + sqlText(nomeGruppo) + "' " + _
                   "AND tocorkfl ='" + sqlText(tipo) + "' " + _
                   "AND tocorkcl ='" + sqlText(codiceListino.Trim) + "' " + _
                   "ORDER BY tocorkdt"

        nRecordsAffected = oDatabaseManager.ExecQueryTable(sCommand, data)

        If (nRecordsAffected <= 0) Then data = Nothing

        If (Not data Is Nothing) Then

            'aggiungo campi utili per la grid
            data.Columns.Add(New DataColumn("progressivo", GetType(Integer)))
            data.Columns.Add(New DataColumn("cadenza_lun", GetType(Boolean)))
            data.Columns.Add(New DataColumn("cadenza_mar", GetType(Boolean)))
            data.Columns.Add(New DataColumn("cadenza_mer", GetType(Boolean)))
            data.Columns.Add(New DataColumn("cadenza_gio", GetType(Boolean)))
            data.Columns.Add(New DataColumn("cadenza_ven", GetType(Boolean)))
            data.Columns.Add(New DataColumn("cadenza_sab", GetType(Boolean)))
            data.Columns.Add(New DataColumn("cadenza_dom", GetType(Boolean)))

            data.Columns.Add(New DataColumn("tocorfcp_descr", GetType(String)))
            data.Columns.Add(New DataColumn("tocorfcn_descr", GetType(String)))
            data.Columns.Add(New DataColumn("tocorfcg_descr", GetType(String)))

            For Each currentRow As DataRow In data.Rows
                ' 1-based position of the row in tocorkdt order.
                currentRow("progressivo") = nRiga.ToString

                'cadenze
                setDisponibilitàCadSettimanale(currentRow("tocorset_1"), currentRow)
                ' Slots tocorset_1 to tocorset_6 each tick one weekday column, as in the
                ' availability reader.
                setDisponibilitàCadSettimanale(currentRow("tocorset_2"), currentRow)
                setDisponibilitàCadSettimanale(currentRow("tocorset_3"), currentRow)
                setDisponibilitàCadSettimanale(currentRow("tocorset_4"), currentRow)
                setDisponibilitàCadSettimanale(currentRow("tocorset_5"), currentRow)
                setDisponibilitàCadSettimanale(currentRow("tocorset_6"), currentRow)

                ' The Pax and Num labels are set only for P and N; other values leave them DBNull.
                If (currentRow("tocorfcp") = "P") Then currentRow("tocorfcp_descr") = "Pax"
                If (currentRow("tocorfcn") = "N") Then currentRow("tocorfcn_descr") = "Num"

                ' Unlike the two labels above, this one is always assigned. A code missing from
                ' _flagCalcoloImporto gives an empty string, and a blank or space-padded empty
                ' code gives Forfait Iniziale, because the trimmed search key matches the
                ' empty-string entry.
                currentRow("tocorfcg_descr") = GetFlagCalcoloImporto(currentRow("tocorfcg"))

                nRiga += 1
            Next
        End If

        Return (data)

    End Function


    ''' <summary>
    ''' Price list counterpart of Servizio_CostiGetTestataListini, reading jtoppat with the topvt
    ''' columns. nomeTabella names both the connection table and the FROM clause, so the two stay
    ''' the same. The G, C and S labelling rules are identical.
    ''' </summary>
    Public Shared Function Servizio_PrezziGetTestataListini _
       (ByVal azienda As String, ByVal nomeServizio As String, ByVal nomeSottoServizio As String) As DataTable
        Dim nomeTabella As String
        Dim nomeGruppo As String
        Dim sCommand As String
        Dim nRecordsAffected As Integer
        Dim data As DataTable = Nothing
        Dim oDatabaseManager As DatabaseManager = Nothing

        nomeTabella = "jtoppat"
        oDatabaseManager = BaseDAO.GetConnection(nomeTabella, azienda)
        oDatabaseManager.Open()

        nomeGruppo = nomeServizio
        If (nomeSottoServizio.Trim <> "") Then nomeGruppo += nomeSottoServizio

        sCommand = "SELECT topvtkco, topvtkfl, topvtkcl, topvtdli, topvtcva, topvtfat FROM " + nomeTabella + _
                   " WHERE topvtkco ='" + sqlText(nomeGruppo) + "' " + _
                   "ORDER BY topvtkco"

        nRecordsAffected = oDatabaseManager.ExecQueryTable(sCommand, data)

        If (nRecordsAffected <= 0) Then data = Nothing

        If (Not data Is Nothing) Then

            'aggiungo campi utili per la grid
            data.Columns.Add(New DataColumn("tipo_descr", GetType(String)))
            data.Columns.Add(New DataColumn("cliente_descr", GetType(String)))

            For Each currentRow As DataRow In data.Rows

                'tipo listino
                Select Case (currentRow("topvtkfl").ToString.ToUpper)
                    Case "G"
                        currentRow("tipo_descr") = "Generico" : currentRow("cliente_descr") = ""
                    Case "C"
                        currentRow("tipo_descr") = "Cliente"
                        ' A blank client code skips the lookup and leaves cliente_descr DBNull.
                        If (currentRow("topvtkcl").trim <> "") Then
                            currentRow("cliente_descr") = AnagraficheDAO.Anagrafica_GetDescription(azienda, currentRow("topvtkcl"))
                        End If
                    Case "S"
                        currentRow("tipo_descr") = "Specifico" : currentRow("cliente_descr") = ""
                End Select
            Next

        End If

        Return (data)

    End Function


    ''' <summary>
    ''' Price list counterpart of Servizio_CostiGetRigheListino over jtoppar. It filters by
    ''' topvrkco, topvrkfl and the trimmed list code, orders by topvrkdt, and adds the same columns,
    ''' with topvrfcg_descr taken from GetFlagCalcoloImporto.
    ''' </summary>
    Public Shared Function Servizio_PrezziGetRigheListino _
       (ByVal azienda As String, ByVal nomeServizio As String, ByVal nomeSottoServizio As String, _
        ByVal tipo As String, ByVal codiceListino As String) As DataTable
        Dim nRiga As Integer = 1
        Dim nomeTabella As String
        Dim nomeGruppo As String
        Dim sCommand As String
        Dim nRecordsAffected As Integer
        Dim data As DataTable = Nothing
        Dim oDatabaseManager As DatabaseManager = Nothing

        nomeTabella = "jtoppar"
        oDatabaseManager = BaseDAO.GetConnection(nomeTabella, azienda)
        oDatabaseManager.Open()

        nomeGruppo = nomeServizio
        If (nomeSottoServizio.Trim <> "") Then nomeGruppo += nomeSottoServizio

        sCommand = "SELECT * FROM " + nomeTabella + _
                   " WHERE topvrkco ='" + sqlText(nomeGruppo) + "' " + _
                   "AND topvrkfl ='" + sqlText(tipo) + "' " + _
                   "AND topvrkcl ='" + sqlText(codiceListino.Trim) + "' " + _
                   "ORDER BY topvrkdt"

        nRecordsAffected = oDatabaseManager.ExecQueryTable(sCommand, data)

        If (nRecordsAffected <= 0) Then data = Nothing

        If (Not data Is Nothing) Then

            'aggiungo campi utili per la grid
            data.Columns.Add(New DataColumn("progressivo", GetType(Integer)))
            data.Columns.Add(New DataColumn("cadenza_lun", GetType(Boolean)))
            data.Columns.Add(New DataColumn("cadenza_mar", GetType(Boolean)))
            data.Columns.Add(New DataColumn("cadenza_mer", GetType(Boolean)))
            data.Columns.Add(New DataColumn("cadenza_gio", GetType(Boolean)))
            data.Columns.Add(New DataColumn("cadenza_ven", GetType(Boolean)))
            data.Columns.Add(New DataColumn("cadenza_sab", GetType(Boolean)))
            data.Columns.Add(New DataColumn("cadenza_dom", GetType(Boolean)))

            data.Columns.Add(New DataColumn("topvrfcp_descr", GetType(String)))
            data.Columns.Add(New DataColumn("topvrfcn_descr", GetType(String)))
            data.Columns.Add(New DataColumn("topvrfcg_descr", GetType(String)))

            For Each currentRow As DataRow In data.Rows
                ' 1-based position of the row in topvrkdt order.
                currentRow("progressivo") = nRiga.ToString

                'cadenze
                setDisponibilitàCadSettimanale(currentRow("topvrset_1"), currentRow)
                ' Slots topvrset_1 to topvrset_6 tick weekday columns; values outside 1 to 6
                ' change nothing.
                setDisponibilitàCadSettimanale(currentRow("topvrset_2"), currentRow)
                setDisponibilitàCadSettimanale(currentRow("topvrset_3"), currentRow)
                setDisponibilitàCadSettimanale(currentRow("topvrset_4"), currentRow)
                setDisponibilitàCadSettimanale(currentRow("topvrset_5"), currentRow)
                setDisponibilitàCadSettimanale(currentRow("topvrset_6"), currentRow)

                If (currentRow("topvrfcp") = "P") Then currentRow("topvrfcp_descr") = "Pax"
                If (currentRow("topvrfcn") = "N") Then currentRow("topvrfcn_descr") = "Num"

                ' Always assigned: an unknown code gives an empty string, and a blank code gives
                ' Forfait Iniziale.
                currentRow("topvrfcg_descr") = GetFlagCalcoloImporto(currentRow("topvrfcg"))

                nRiga += 1
            Next
        End If

        Return (data)

    End Function


#End Region

End Class
