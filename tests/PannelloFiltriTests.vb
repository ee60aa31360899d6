''' <summary>
''' Drives the filter panel of the report screens as a user would: it picks a field in a filter row,
''' types or clicks, and reads the boxes back. A dialog opened by a button is handled through
''' AlDialogo. AlDialogo is armed before the click with a test that recognises the form and the
''' action to take on it.
''' </summary>
<TestFixture>
Public Class PannelloFiltriTests

    <Test>
    Public Sub ListaButtonAsksForTheListOfItsBox()
        PreparaMdb("TOP1")
        Using form As frmReportBase = Apri("voli", "3000")
            Dim riga2 As DG_ControlloFiltro = Riga(form, 2)
            Dim destinazione As MaskedTextBox = Nothing
            Dim ricerca As String = Nothing
            ' The handler captures the box passed ByRef and the search text. A leading dot becomes
            ' % and an apostrophe is doubled, as the two clicks show.
            AddHandler riga2.DG_ApriLista, Sub(ByRef testo As MaskedTextBox, conPuntino As String, nome As String)
                                               destinazione = testo
                                               ricerca = conPuntino
                                           End Sub
            riga2.DG_TextFiltro1.DG_Text.Text = ".ros"
            ' The list dialog, recognised by its GrigliaReport, is closed at once.
            AlDialogo(Function(f) f.Controls.OfType(Of GrigliaReport)().Any(), Sub(f) f.Close())
            riga2.DG_TextFiltro1.DG_Button.PerformClick()
            Assert.AreSame(riga2.DG_TextFiltro1.DG_Text, destinazione)
            Assert.AreEqual("%ros", ricerca)
            riga2.DG_TextFiltro1.DG_Text.Text = "D'A"
            AlDialogo(Function(f) f.Controls.OfType(Of GrigliaReport)().Any(), Sub(f) f.Close())
            riga2.DG_TextFiltro1.DG_Button.PerformClick()
            Assert.AreEqual("D''A", ricerca)
        End Using
    End Sub

    <Test>
    Public Sub ComboAndDataFiltersSetTheirBoxes()
        Using form As frmReportBase = Apri("voli", "3000")
            Dim riga1 As DG_ControlloFiltro = Riga(form, 1)
            ' Vuoto per pieno swaps the text box for a combo of empty, YES and NO, and
            ' Destinazione keeps a text box. Data Partenza sets the 00/00/00 mask.
            riga1.DG_Cmb_Filtro.SelectedItem = "Vuoto per pieno"
            Assert.IsTrue(riga1.DG_TextFiltro1.DG_Combo.Visible)
            Assert.IsFalse(riga1.DG_TextFiltro1.DG_Text.Visible)
            CollectionAssert.AreEqual({"", "YES", "NO"}, riga1.DG_TextFiltro1.DG_Combo.Items)
            riga1.DG_Cmb_Filtro.SelectedItem = "Destinazione"
            Assert.IsTrue(riga1.DG_TextFiltro2.DG_Text.Visible)
            Assert.IsFalse(riga1.DG_TextFiltro2.DG_Combo.Visible)
            Dim riga2 As DG_ControlloFiltro = Riga(form, 2)
            riga2.DG_Cmb_Filtro.SelectedItem = "Data Partenza"
            Assert.AreEqual("00/00/00", riga2.DG_TextFiltro2.DG_Text.Mask)
        End Using
    End Sub

    <Test>
    Public Sub ResetUnchecksEveryQuickFilter()
        Using pannello As New DG_PannelloFiltriReport
            pannello.DG_ComponiPannelloFiltri({"Solo Italia", "Solo estero"})
            pannello.clb_FiltriVeloci.SetItemChecked(0, True)
            pannello.clb_FiltriVeloci.SetItemChecked(1, True)
            ' DG_Azzera unchecks every quick filter, however many were checked.
            pannello.DG_Azzera()
            Assert.AreEqual(0, pannello.clb_FiltriVeloci.CheckedItems.Count)
        End Using
    End Sub

    <Test>
    Public Sub PickedDayFillsTheDateBox()
        Using form As frmReportBase = Apri("voli", "3000")
            Dim riga1 As DG_ControlloFiltro = Riga(form, 1)
            AlDialogo(Function(f) TypeOf f Is FormCalendario,
                      Sub(f)
                          Dim calendario As MonthCalendar = CType(f, FormCalendario).Calendario
                          Dim giorno As New Date(2024, 3, 15)
                          ' OnDateSelected is non-public, so reflection invokes it to raise the
                          ' event a click on a day would. The day is written as two-digit day,
                          ' month and year, 15/03/24.
                          GetType(MonthCalendar).GetMethod("OnDateSelected", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(calendario, {New DateRangeEventArgs(giorno, giorno)})
                      End Sub)
            riga1.DG_TextFiltro2.DG_Button.PerformClick()
            Assert.AreEqual("15/03/24", riga1.DG_TextFiltro2.DG_Text.Text)
        End Using
    End Sub

End Class
