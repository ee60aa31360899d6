Imports Obretor.Statistiche.DataAccess

''' <summary>The DAO jobs against the CRITERIA stand-in server (stubs/criteria).</summary>
<TestFixture>
Public Class CriteriaTests

    ''' <summary>
    ''' Reaches BaseDAO's connection cache through inheritance, so tests can check whether a
    ''' connection exists and which instance is handed out. Creata always asks about azienda A01.
    ''' </summary>
    Private Class Sonda
        Inherits BaseDAO
        Public Shared Function Creata(tabella As String) As Boolean
            Return IsConnectionCreated(tabella, "A01")
        End Function
        ''' <summary>
        ''' Passes straight to GetConnection. Two calls with the same table and azienda are expected
        ''' to return the same instance.
        ''' </summary>
        Public Shared Function Connessione(tabella As String, Optional azienda As String = "A01") As DatabaseManager
            Return GetConnection(tabella, azienda)
        End Function
    End Class

    ''' <summary>
    ''' Seeds or clears data on a DatabaseManager built directly rather than through BaseDAO, and
    ''' disposes it at the end of the block. All statements go through one ExecNonQueries call,
    ''' which throws as a whole if any of them fails.
    ''' </summary>
    Private Shared Sub Esegui(ParamArray sql As String())
        Using db As New DatabaseManager(DataAccess.Common.GetConnectionString("A01", "prova"), DBProviderEnum.Odbc)
            db.Open()
            db.ExecNonQueries(sql)
        End Using
    End Sub

    <SetUp>
    Public Sub TabelleVuote()
        ' Closing every cached connection first makes Creata report False until a lookup opens
        ' one, and gives each test new DatabaseManager instances.
        BaseDAO.CloseAllConnections()
        ' An empty data folder makes GetConnectionString fall back to W:\, which
        ' ConnectionStringFromTheDataFolder relies on.
        BaseDAO.PercorsoDati = ""
        ' Empties every table the tests below seed, so counts and empty results do not depend on
        ' test order.
        Esegui("TRUNCATE jcoiana, javesta, javerdv, javecso, javecde, jtoppet, jtopset, jtopser, jtopdis, jtopcat, jtopcar, jtoppat, jtoppar")
    End Sub

    <Test>
    Public Sub FlagDescriptionsAndTheirFallbacks()
        ' Flag codes match regardless of case and surrounding spaces: x gives the X text, and " p
        ' " gives Principale.
        Assert.AreEqual("Esposto X M/R", ServiziDAO.GetFlagPrezzoDescr("x"))
        Assert.AreEqual("Principale", ServiziDAO.GetTipologiaDescr(" p "))
        ' Unknown codes differ per lookup. Some give an empty string, while others give a fixed
        ' default: ? gives BOOKING, x gives ORG and an empty code gives the 3- text.
        Assert.AreEqual("", ServiziDAO.GetTipologiaDescr("Z"))
        Assert.AreEqual("BOOKING", ServiziDAO.GetFlagGestioneWeb("?"))
        Assert.AreEqual("3-(PF_LA+VL+PP+SP)", ServiziDAO.GetFlagCumulabilità(""))
        Assert.AreEqual("Ns. Agenzia", ServiziDAO.GetTipoPagamentoDescr("Z"))
        Assert.AreEqual("INT", ServiziDAO.GetFlagIODescr("i"))
        Assert.AreEqual("ORG", ServiziDAO.GetFlagIODescr("x"))
    End Sub

    <Test>
    Public Sub DescriptionLookupsMatchOnlyTheirRows()
        ' Each pair differs in its second column, and only the row holding 1 or 01 there is found,
        ' so S2 and P2 come back empty. Under another type (NAV) the voucher is not found either.
        ' The doubled quote stores L'Aquila, so the lookup must cope with an apostrophe in the
        ' key.
        Esegui("INSERT INTO javesta VALUES ('S1', '1', 'BUSINESS'), ('S2', '2', 'ALTRO')",
               "INSERT INTO javerdv VALUES ('V1', '01', 'HOT', 'HOTEL'), ('V1', '02', 'HOT', 'ALTRO')",
               "INSERT INTO javecso VALUES ('AZI', 'AZIENDE')",
               "INSERT INTO javecde VALUES ('L''Aquila', 'ABRUZZO')",
               "INSERT INTO jtoppet VALUES ('P1', '01', 'GIRO SICILIA'), ('P2', '02', 'ALTRO')")
        Assert.AreEqual("BUSINESS", ServiziDAO.GetCodStatDescr("A01", "S1"))
        Assert.AreEqual("", ServiziDAO.GetCodStatDescr("A01", "S2"))
        Assert.AreEqual("HOTEL", ServiziDAO.GetVoucherDescr("A01", "HOT", "V1"))
        Assert.AreEqual("", ServiziDAO.GetVoucherDescr("A01", "NAV", "V1"))
        Assert.AreEqual("AZIENDE", ServiziDAO.GetCategoriaDescr("A01", "AZI"))
        Assert.AreEqual("ABRUZZO", ServiziDAO.GetDestinazioneDescr("A01", "L'Aquila"))
        Assert.AreEqual("GIRO SICILIA", ServiziDAO.GetPercorsoDescr("A01", "P1"))
        Assert.AreEqual("", ServiziDAO.GetPercorsoDescr("A01", "P2"))
    End Sub

    <Test>
    Public Sub EmptyKeyGivesEmptyWithoutTheServer()
        ' An empty key returns at once: Creata staying False shows no connection to javecso was
        ' opened.
        Assert.AreEqual("", ServiziDAO.GetCategoriaDescr("A01", ""))
        Assert.IsFalse(Sonda.Creata("javecso"))
    End Sub

    <Test>
    Public Sub AnagraficaNameAndDescription()
        ' Trailing spaces in the stored name are trimmed, and an unknown code gives an empty name.
        ' The description joins name, city and province with " - ".
        Esegui("INSERT INTO jcoiana VALUES ('CLI1', 'ROSSI SPA  ', 'MILANO', 'MI')")
        Assert.AreEqual("ROSSI SPA", AnagraficheDAO.Anagrafica_GetName("A01", "CLI1"))
        Assert.AreEqual("", AnagraficheDAO.Anagrafica_GetName("A01", "CLI9"))
        Assert.AreEqual("ROSSI SPA - MILANO - MI", AnagraficheDAO.Anagrafica_GetDescription("A01", "CLI1"))
    End Sub

    <Test>
    Public Sub ServiceAndItsSubServices()
        ' Sub-services are inserted as 02 then 01, so the expected order shows sorting by code.
        ' The P or S column becomes Principale or Sistemazione in toserfti_descr.
        Esegui("INSERT INTO jtopset VALUES ('TOUR1', 'GIRO SICILIA')",
               "INSERT INTO jtopser VALUES ('TOUR1', '02', 'S', 'HOTEL'), ('TOUR1', '01', 'P', 'VOLO')")
        Assert.AreEqual("GIRO SICILIA", ServiziDAO.Servizio_Read("A01", "TOUR1").Rows(0)("tosetdes"))
        ' An unknown service yields Nothing rather than an empty table, as does an unknown
        ' sub-service below.
        Assert.IsNull(ServiziDAO.Servizio_Read("A01", "TOUR9"))
        Dim sotto As DataTable = ServiziDAO.Servizio_GetSottoServizi("A01", "TOUR1")
        CollectionAssert.AreEqual({"01", "02"}, sotto.Rows.Cast(Of DataRow)().Select(Function(r) r("toserktp")))
        CollectionAssert.AreEqual({"Principale", "Sistemazione"}, sotto.Rows.Cast(Of DataRow)().Select(Function(r) r("toserfti_descr")))
        Assert.AreEqual("HOTEL", ServiziDAO.SottoServizio_Read("A01", "TOUR1", "02").Rows(0)("toserdes"))
        Assert.IsNull(ServiziDAO.SottoServizio_Read("A01", "TOUR1", "09"))
    End Sub

    <Test>
    Public Sub AvailabilityRowsOfTheGroup()
        ' The key is service plus sub-service code: TOUR1 with 01 matches the two TOUR101 rows,
        ' while a blank sub-service trims to TOUR1 and finds only the third row. Each numeric
        ' column names a weekday, 1 for Monday up to 6 for Saturday. So 6 sets cadenza_sab, 1 and
        ' 3 set cadenza_lun and cadenza_mer, and other days stay DBNull.
        Esegui("INSERT INTO jtopdis VALUES ('TOUR101', '2024-06-01', 1, 3, 0, 0, 0, 0, 'F', 'X', 'N')",
               "INSERT INTO jtopdis VALUES ('TOUR101', '2024-05-01', 6, 0, 0, 0, 0, 0, 'X', 'P', 'X')",
               "INSERT INTO jtopdis VALUES ('TOUR1', '2024-04-01', 2, 0, 0, 0, 0, 0, 'F', 'P', 'N')")
        Dim righe As DataTable = ServiziDAO.Servizio_GetDisponibilità("A01", "TOUR1", "01")
        Assert.AreEqual(2, righe.Rows.Count)
        ' Rows come back in date order, not insert order, and progressivo numbers them from 1 in
        ' that order.
        Dim maggio As DataRow = righe.Rows(0)
        Dim giugno As DataRow = righe.Rows(1)
        Assert.AreEqual({1, 2}, {maggio("progressivo"), giugno("progressivo")})
        Assert.AreEqual({True, True, True}, {maggio("cadenza_sab"), giugno("cadenza_lun"), giugno("cadenza_mer")})
        Assert.IsTrue(IsDBNull(giugno("cadenza_mar")))
        ' The three flags fill todisfts, todisfdp and todisfdn in column order. F, P and N give
        ' Free Sale, Pax and Num, while X leaves DBNull rather than an empty string.
        Assert.AreEqual({"Free Sale", "Num", "Pax"}, {giugno("todisfts_descr"), giugno("todisfdn_descr"), maggio("todisfdp_descr")})
        Assert.IsTrue(IsDBNull(giugno("todisfdp_descr")))
        Assert.AreEqual(1, ServiziDAO.Servizio_GetDisponibilità("A01", "TOUR1", " ").Rows.Count)
    End Sub

    <Test>
    Public Sub PriceListHeadsDescribeTypeAndClient()
        ' Cost heads with an empty sub-service read jtopcat under the bare service code, while
        ' price heads for sub-service 02 read jtoppat under TOUR102. Types C, G and S give
        ' Cliente, Generico and Specifico, and a C row also gets the client's full description.
        Esegui("INSERT INTO jcoiana VALUES ('CLI1', 'ROSSI SPA', 'MILANO', 'MI')",
               "INSERT INTO jtopcat VALUES ('TOUR1', 'C', 'CLI1', '2024-01-01', 'EUR', 1), ('TOUR1', 'G', '', '2024-01-01', 'EUR', 1)",
               "INSERT INTO jtoppat VALUES ('TOUR102', 'S', '', '2024-01-01', 'EUR', 1)")
        Dim costi As DataTable = ServiziDAO.Servizio_CostiGetTestataListini("A01", "TOUR1", "")
        Dim cliente As DataRow = costi.Select("tocotkfl = 'C'")(0)
        Assert.AreEqual({"Cliente", "ROSSI SPA - MILANO - MI"}, {cliente("tipo_descr"), cliente("cliente_descr")})
        Assert.AreEqual("Generico", costi.Select("tocotkfl = 'G'")(0)("tipo_descr"))
        Assert.AreEqual("Specifico", ServiziDAO.Servizio_PrezziGetTestataListini("A01", "TOUR1", "02").Rows(0)("tipo_descr"))
    End Sub

    <Test>
    Public Sub PriceListRowsGetCadenceAndCalculation()
        ' The later-dated L1 row is inserted first, yet progressivo 1 goes to the earlier one.
        ' That row has weekday 4 and an empty calculation flag, which reads as Forfait Iniziale.
        ' The code " L1 " is trimmed before matching.
        Esegui("INSERT INTO jtopcar VALUES ('TOUR1', 'G', 'L1', '2024-02-01', 5, 0, 0, 0, 0, 0, 'P', 'N', 'S'), ('TOUR1', 'G', 'L1', '2024-01-01', 4, 0, 0, 0, 0, 0, 'X', 'X', '')",
               "INSERT INTO jtoppar VALUES ('TOUR1', 'C', 'L2', '2024-03-01', 2, 0, 0, 0, 0, 0, 'P', 'X', 'G')")
        Dim costi As DataTable = ServiziDAO.Servizio_CostiGetRigheListino("A01", "TOUR1", "", "G", " L1 ")
        Assert.AreEqual({1, True, "Forfait Iniziale"}, {costi.Rows(0)("progressivo"), costi.Rows(0)("cadenza_gio"), costi.Rows(0)("tocorfcg_descr")})
        Assert.AreEqual({2, "Pax", "Num", "Sett. Fissa"}, {costi.Rows(1)("progressivo"), costi.Rows(1)("tocorfcp_descr"), costi.Rows(1)("tocorfcn_descr"), costi.Rows(1)("tocorfcg_descr")})
        Dim prezzi As DataTable = ServiziDAO.Servizio_PrezziGetRigheListino("A01", "TOUR1", "", "C", "L2")
        Assert.AreEqual({True, "Pax", "Giorni"}, {prezzi.Rows(0)("cadenza_mar"), prezzi.Rows(0)("topvrfcp_descr"), prezzi.Rows(0)("topvrfcg_descr")})
        ' No G head owns list L2, so the query yields Nothing.
        Assert.IsNull(ServiziDAO.Servizio_PrezziGetRigheListino("A01", "TOUR1", "", "G", "L2"))
    End Sub

    <Test>
    Public Sub OneConnectionPerTableAndAziendaUntilClosed()
        Dim prima As DatabaseManager = Sonda.Connessione("javesta")
        Assert.AreSame(prima, Sonda.Connessione("javesta"))
        ' Another azienda gets its own entry, whose connection string places the table under that
        ' azienda's folder.
        StringAssert.Contains("\A02\javesta;", Sonda.Connessione("javesta", "A02").ConnectionString)
        BaseDAO.CloseAllConnections()
        ' After CloseAllConnections the cache is empty, so the next request builds a new instance.
        Assert.IsFalse(Sonda.Creata("javesta"))
        Assert.AreNotSame(prima, Sonda.Connessione("javesta"))
    End Sub

    <Test>
    Public Sub ConnectionStringFromTheDataFolder()
        Const inizio As String = "Driver={Prologue CRITERIA driver 32bit};uid=<DB_USER>;pwd=<DB_PASSWORD>;dbq="
        ' The dbq part joins data folder, azienda and table with backslashes. A trailing backslash
        ' and spaces in PercorsoDati are dropped, so both folder forms below give the same string.
        Assert.AreEqual(inizio & "W:\A01\jtopset;codepage=1252", DataAccess.Common.GetConnectionString("A01", "jtopset"))
        BaseDAO.PercorsoDati = "X:\Dati"
        Assert.AreEqual(inizio & "X:\Dati\A01\jtopset;codepage=1252", DataAccess.Common.GetConnectionString("A01", "jtopset"))
        BaseDAO.PercorsoDati = "X:\Dati\ "
        Assert.AreEqual(inizio & "X:\Dati\A01\jtopset;codepage=1252", DataAccess.Common.GetConnectionString("A01", "jtopset"))
    End Sub

End Class
