''' <summary>
''' Opens the voli screen with index 3000 the way Sub Main does. It checks that the first filter row
''' offers exactly six filters, in this order, and that only the detail report kind is enabled.
''' </summary>
<TestFixture>
Public Class StartTests

    <Test>
    Public Sub VoliOpensWithItsSixFiltersAndOnlyDettaglio()
        Using form As frmReportVoli = CType(Program.CreaForm({"voli", "3000"}), frmReportVoli)
            form.Show()
            ' Lets the load work queued by Show finish before the filter panel is read.
            Application.DoEvents()
            Dim pannello As DG_PannelloFiltriReport = form.DG_PannelloFiltri
            CollectionAssert.AreEqual({"Data Partenza", "Codice Servizio", "Destinazione", "Partenza", "Arrivo", "Vuoto per pieno"},
                                      pannello.DG_ControlloFiltro1.DG_Cmb_Filtro.Items)
            Assert.IsTrue(pannello.ReportDettaglio)
            Assert.IsFalse(pannello.ReportGrafico)
            Assert.IsFalse(pannello.ReportRiepilogo)
        End Using
    End Sub

End Class
