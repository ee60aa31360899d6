<TestFixture>
Public Class AccessTests

    <Test>
    Public Sub LookupListWritesTheChosenValue()
        PreparaMdb("BIG1")
        Using form As frmReportBase = Apri("biglietti", "1001")
            ' The list starts with the "Valori vuoti" entry ahead of the client names, and
            ' choosing VERDI SRL must put that name into the box of filter row 3.
            CollectionAssert.AreEqual({"Valori vuoti", "ROSSI SPA", "VERDI SRL"}, Cerca(form, 3, "Cliente", "", "VERDI SRL"))
            Assert.AreEqual("VERDI SRL", Riga(form, 3).DG_TextFiltro1.DG_Text.Text)
        End Using
    End Sub

    <Test>
    Public Sub TypedPrefixNarrowsAndBlankComesBackAsSpace()
        PreparaMdb("BIG1")
        Using form As frmReportBase = Apri("biglietti", "1001")
            CollectionAssert.AreEqual({"VERDI SRL"}, Cerca(form, 3, "Cliente", "VER"))
            Cerca(form, 3, "Cliente", "", "Valori vuoti")
            ' Choosing "Valori vuoti" writes a single space into the box, not an empty string.
            Assert.AreEqual(" ", Riga(form, 3).DG_TextFiltro1.DG_Text.Text)
        End Using
        ' The doubled quote stores D'ANNA SRL, so the next search checks that a prefix with an
        ' apostrophe, D'A, still matches.
        EseguiSqlite(Path.Combine(Cartella, "BIG1.mdb"), "UPDATE Obretor SET Cliente = 'D''ANNA SRL' WHERE Cliente = 'VERDI SRL'")
        Using form As frmReportBase = Apri("biglietti", "1001")
            CollectionAssert.AreEqual({"D'ANNA SRL"}, Cerca(form, 3, "Cliente", "D'A"))
        End Using
    End Sub

    <Test>
    Public Sub MissingColumnShowsTheDatabaseError()
        PreparaMdb("BIG1")
        ' With Nominativo gone, the lookup query fails: the list comes back empty and the text
        ' passed to the ChiudiMessaggio callback must be the generic database message.
        EseguiSqlite(Path.Combine(Cartella, "BIG1.mdb"), "ALTER TABLE Obretor DROP COLUMN Nominativo")
        Using form As frmReportBase = Apri("biglietti", "1001")
            Dim messaggio As String = Nothing
            ChiudiMessaggio(Sub(testo) messaggio = testo)
            CollectionAssert.IsEmpty(Cerca(form, 1, "Nominativo", ""))
            Assert.AreEqual("Si è verificato un errore durante l'accesso al database", messaggio)
        End Using
    End Sub

    <TestCase("pratiche", "107", "Agenzia", "AG01")>
    <TestCase("espletamenti", "1", "Operatore", "ALPITOUR")>
    <TestCase("biglietti", "1001", "Compagnia", "AZ")>
    <TestCase("voli", "3000", "Partenza", "FCO")>
    Public Sub EachScreenListsItsColumn(schermata As String, indice As String, filtro As String, primo As String)
        ' All four databases are prepared, so each case finds its own; primo is the first value
        ' listed for filter row 1.
        For Each nome As String In {"PRA1", "ESP1", "BIG1", "TOP1"}
            PreparaMdb(nome)
        Next
        Using form As frmReportBase = Apri(schermata, indice)
            Assert.AreEqual(primo, Cerca(form, 1, filtro, "").First())
        End Using
    End Sub

    <Test>
    Public Sub TabellaShowsTheObretorRowsOrTheDatabaseError()
        PreparaMdb("BIG1")
        Using form As frmTabella = CType(Program.CreaForm({"tabella", Path.Combine(Cartella, "BIG1.mdb")}), frmTabella)
            form.Show()
            Application.DoEvents()
            ' The grid's new-row line is left out of the count, so 4 is the number of Obretor rows
            ' read.
            Assert.AreEqual(4, form.DataGridView1.Rows.Cast(Of DataGridViewRow)().Count(Function(r) Not r.IsNewRow))
        End Using
        Dim messaggio As String = Nothing
        ChiudiMessaggio(Sub(testo) messaggio = testo)
        ' MANCA.mdb is never prepared, so opening it fails and the same database message is
        ' expected.
        Using form As Form = Program.CreaForm({"tabella", Path.Combine(Cartella, "MANCA.mdb")})
            form.Show()
            Application.DoEvents()
        End Using
        Assert.AreEqual("Si è verificato un errore durante l'accesso al database", messaggio)
    End Sub

    <Test>
    Public Sub TratteIsMadeOnceFromTheRouteSegments()
        PreparaMdb("BIG1")
        Dim mdb As String = Path.Combine(Cartella, "BIG1.mdb")
        ' Opening report 101 is expected to build Tratte with 6 segment rows; read back ordered by
        ' NBIG and Tratta, the first row holds NBIG, Tratta, Classe and Cmp.
        Apri("biglietti", "101").Dispose()
        Using tratte As DataTable = AccessManager.GetTable(mdb, "SELECT NBIG, Tratta, Classe, Cmp FROM Tratte ORDER BY NBIG, Tratta")
            Assert.AreEqual(6, tratte.Rows.Count)
            CollectionAssert.AreEqual({"0551234567", "MIL - ROM", "Y", "AZ"}, tratte.Rows(0).ItemArray)
        End Using
        ' After Tratte is emptied, opening the report again must neither drop the table nor refill
        ' it: it is still present but has 0 rows.
        EseguiSqlite(mdb, "DELETE FROM Tratte")
        Apri("biglietti", "101").Dispose()
        Assert.IsTrue(AccessManager.IsTablePresent(mdb, "Tratte"))
        Assert.AreEqual(0, AccessManager.GetTable(mdb, "SELECT * FROM Tratte").Rows.Count)
    End Sub

End Class
