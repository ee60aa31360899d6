Imports Obretor.Statistiche.DataAccess

''' <summary>DatabaseManager through the ODBC path of the program, on the CRITERIA stand-in server.</summary>
<TestFixture>
Public Class DatabaseManagerTests

    ''' <summary>
    ''' Opened in SetUp and disposed in TearDown, so every test has its own connection.
    ''' </summary>
    Private _db As DatabaseManager

    <SetUp>
    Public Sub Apri()
        _db = New DatabaseManager(DataAccess.Common.GetConnectionString("A01", "prova_dm"), DBProviderEnum.Odbc)
        _db.Open()
        ' The table is created once and emptied each time. conta_prova counts rows with a at least
        ' minimo, and its default of 0 lets a call without arguments count every row.
        _db.ExecNonQueries({"CREATE TABLE IF NOT EXISTS prova_dm (a integer, b varchar(20))",
                            "TRUNCATE prova_dm",
                            "CREATE OR REPLACE FUNCTION conta_prova(minimo integer DEFAULT 0) RETURNS bigint AS 'SELECT count(*) FROM prova_dm WHERE a >= minimo' LANGUAGE sql"})
    End Sub

    <TearDown>
    Public Sub Chiudi()
        _db.Dispose()
    End Sub

    Private Function Conta() As Object
        Dim valore As Object = Nothing
        _db.ExecQueryValue("SELECT count(*) FROM prova_dm", valore)
        ' Converted to Integer so it compares equal to the integer literals in the asserts.
        Return CInt(valore)
    End Function

    <Test>
    Public Sub QueriesReadRowsValuesAndReaders()
        _db.ExecNonQuery("INSERT INTO prova_dm VALUES (1, 'uno'), (2, NULL)")
        Dim tabella As DataTable = Nothing
        Assert.AreEqual(2, _db.ExecQueryTable("SELECT a, b FROM prova_dm ORDER BY a", tabella))
        Assert.AreEqual("uno", tabella.Rows(0)("b"))
        Dim valore As Object = "prima"
        ' A query with no row returns 0 and sets the ByRef value to Nothing, overwriting what it
        ' held. A row whose column is NULL returns 1 and DBNull.Value, so the two cases stay
        ' distinct.
        Assert.AreEqual(0, _db.ExecQueryValue("SELECT b FROM prova_dm WHERE a = 9", valore))
        Assert.IsNull(valore)
        Assert.AreEqual(1, _db.ExecQueryValue("SELECT b FROM prova_dm WHERE a = 2", valore))
        Assert.AreEqual(DBNull.Value, valore)
        Using reader As System.Data.Common.DbDataReader = _db.ExecQueryReader("SELECT a FROM prova_dm ORDER BY a DESC")
            Assert.IsTrue(reader.Read())
            Assert.AreEqual(2, reader.GetInt32(0))
        End Using
    End Sub

    <Test>
    Public Sub NonQueryWithParametersAndTransactions()
        ' ODBC binds ? markers by position, so parameters follow the column order. The text 7
        ' lands in the integer column, and the return value is the affected row count.
        Assert.AreEqual(1, _db.ExecNonQuery("INSERT INTO prova_dm (a, b) VALUES (?, ?)", {_db.CreateParameter("a", "7"), _db.CreateParameter("b", "sette")}))
        ' The rolled-back 8 leaves no row while the committed 9 stays, so only 7 and 9 are read
        ' back.
        Dim annullata As System.Data.Common.DbTransaction = _db.CreateTransaction()
        _db.ExecNonQuery("INSERT INTO prova_dm VALUES (8, 'otto')", annullata)
        annullata.Rollback()
        Dim confermata As System.Data.Common.DbTransaction = _db.CreateTransaction()
        _db.ExecNonQuery("INSERT INTO prova_dm VALUES (9, 'nove')", confermata)
        confermata.Commit()
        Dim tabella As DataTable = Nothing
        _db.ExecQueryTable("SELECT a, b FROM prova_dm ORDER BY a", tabella)
        CollectionAssert.AreEqual({7, 9}, tabella.Rows.Cast(Of DataRow)().Select(Function(r) r("a")))
        Assert.AreEqual("sette", tabella.Rows(0)("b"))
    End Sub

    <Test>
    Public Sub NonQueriesRunAllOrNone()
        ' The blank statement is skipped, and a successful batch returns 1 rather than the rows
        ' inserted. When a later statement fails, DatabaseExecQueryException is thrown and the
        ' earlier insert of 3 is not kept, leaving the count at 2.
        Assert.AreEqual(1, _db.ExecNonQueries({"INSERT INTO prova_dm VALUES (1, 'uno')", "  ", "INSERT INTO prova_dm VALUES (2, 'due')"}))
        Assert.AreEqual(2, Conta())
        Assert.Throws(Of DatabaseExecQueryException)(Sub() _db.ExecNonQueries({"INSERT INTO prova_dm VALUES (3, 'tre')", "INSERT INTO tabella_assente VALUES (1)"}))
        Assert.AreEqual(2, Conta())
    End Sub

    <Test>
    Public Sub StoredFunctionThroughTheOdbcCall()
        _db.ExecNonQuery("INSERT INTO prova_dm VALUES (1, 'uno'), (5, 'cinque')")
        ' ODBC call escape syntax. The table result is one row whose first column holds the count.
        Assert.DoesNotThrow(Sub() _db.ExecStored("{call conta_prova}"))
        Dim tabella As DataTable = Nothing
        Assert.AreEqual(1, _db.ExecStoredTable("{call conta_prova}", tabella))
        Assert.AreEqual(2, CInt(tabella.Rows(0)(0)))
        Dim minimo As System.Data.Common.DbParameter = _db.CreateParameter("minimo", "3")
        ' The value is given as text with DbType set to Int32. With minimo 3 only the row where a
        ' is 5 qualifies, giving 1.
        minimo.DbType = DbType.Int32
        Dim valore As Object = Nothing
        Assert.AreEqual(1, _db.ExecStoredValue("{call conta_prova(?)}", {minimo}, valore))
        Assert.AreEqual(1, CInt(valore))
    End Sub

    <Test>
    Public Sub DynamicInsertQuotesTextAndStartsEmptyAgain()
        ' Numeric fields are written as given, and text fields are quoted with apostrophes
        ' doubled. Building the query clears the field list, so the next insert holds only a.
        _db.AddDynamicQueryField("a", "1", DatabaseManager.FieldType.Numerico)
        _db.AddDynamicQueryField("b", "it's", DatabaseManager.FieldType.Stringa)
        Dim query As String = _db.CreaDynamicInsertQuery("prova_dm")
        Assert.AreEqual("INSERT INTO prova_dm (a,b) VALUES (1,'it''s')", query)
        _db.ExecNonQuery(query)
        Dim valore As Object = Nothing
        _db.ExecQueryValue("SELECT b FROM prova_dm", valore)
        Assert.AreEqual("it's", valore)
        _db.AddDynamicQueryField("a", "2", DatabaseManager.FieldType.Numerico)
        Assert.AreEqual("INSERT INTO prova_dm (a) VALUES (2)", _db.CreaDynamicInsertQuery("prova_dm"))
    End Sub

    <Test>
    Public Sub OpenFactoryAndQueryErrors()
        Dim senzaStringa As New DatabaseManager("", DBProviderEnum.Odbc)
        ' Open with an empty connection string throws DatabaseOpenException. An empty or unknown
        ' provider name fails in the constructor with FactoryNotCreatedException, so Dispose is
        ' never reached. A failed statement's message starts with its SQL.
        StringAssert.Contains("La stringa di connessione non è impostata.", Assert.Throws(Of DatabaseOpenException)(Sub() senzaStringa.Open()).Message)
        StringAssert.Contains("Il nome del provider non è impostato.", Assert.Throws(Of FactoryNotCreatedException)(Sub() Call New DatabaseManager("dsn=x", "").Dispose()).Message)
        Assert.Throws(Of FactoryNotCreatedException)(Sub() Call New DatabaseManager("dsn=x", "Provider.Assente").Dispose())
        StringAssert.StartsWith("SELECT colonna_assente FROM prova_dm", Assert.Throws(Of DatabaseExecQueryException)(Sub() _db.ExecNonQuery("SELECT colonna_assente FROM prova_dm")).Message)
    End Sub

End Class
