''' <summary>
''' Checks the ini helpers and how titoli.ini drives the exclude-tax box. The value written last is
''' the one read back, the biglietti screen ticks the box from the Check key, and the other screens
''' hide the box.
''' </summary>
<TestFixture>
Public Class TitoliIniTests

    <Test>
    Public Sub LeggiReadsWhatScriviWrote()
        Dim ini As String = Path.Combine(Cartella, "prova.ini")
        File.Delete(ini)
        DG_FunzioniComuni.Scrivi("Filtri", "Tasse", "si", ini)
        DG_FunzioniComuni.Scrivi("Filtri", "Tasse", "no", ini)
        ' The section and key match here despite differing case, and the value read comes from the
        ' second Scrivi.
        Assert.AreEqual("no", DG_FunzioniComuni.Leggi("FILTRI", "tasse", ini))
        ' A key that is absent from the section reads as an empty string.
        Assert.AreEqual("", DG_FunzioniComuni.Leggi("Filtri", "Altro", ini))
    End Sub

    <TestCase("si", True)>
    <TestCase("no", False)>
    Public Sub BigliettiTaxBoxFollowsTitoliIni(valore As String, spuntato As Boolean)
        ' Rewrites titoli.ini in the working folder before each case, so the screen reads this
        ' Check value.
        File.WriteAllLines(Path.Combine(Cartella, "titoli.ini"), {"[Tasse]", "Check=" & valore})
        Using form As frmReportBase = Apri("biglietti", "1001")
            Assert.AreEqual(spuntato, form.DG_PannelloFiltri.CkbEscTasse.Checked)
        End Using
    End Sub

    <TestCase("pratiche", "107")>
    <TestCase("espletamenti", "1")>
    <TestCase("voli", "3000")>
    Public Sub OtherScreensHideTheTaxBox(schermata As String, indice As String)
        Using form As frmReportBase = Apri(schermata, indice)
            Assert.IsFalse(form.DG_PannelloFiltri.CkbEscTasse.Visible)
        End Using
    End Sub

End Class
