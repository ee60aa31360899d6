Imports Mono.Data.Sqlite

''' <summary>Helpers that drive the screens as a person does.</summary>
Public Module Supporto

    Public ReadOnly Property Cartella As String
        Get
            Return MyApp.AppWorkingDirectory
        End Get
    End Property

    ''' <summary>Lays a sample database from stubs/data beside the program, afresh.</summary>
    Public Sub PreparaMdb(nome As String)
        Dim percorso As String = Path.Combine(Cartella, nome & ".mdb")
        File.Delete(percorso)
        Dim sql As String = File.ReadAllText(Path.Combine(TestContext.CurrentContext.TestDirectory, "..", "..", "..", "..", "stubs", "data", nome & ".sql"))
        EseguiSqlite(percorso, sql)
    End Sub

    Public Sub EseguiSqlite(percorso As String, sql As String)
        Using conn As New SqliteConnection("Data Source=" & percorso)
            conn.Open()
            Using cmd As SqliteCommand = conn.CreateCommand()
                cmd.CommandText = sql
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>A report layout of the Crystal stand-in: one table name per line.</summary>
    Public Sub ScriviLayout(nome As String, ParamArray tabelle As String())
        File.WriteAllLines(Path.Combine(Cartella, nome), tabelle)
    End Sub

    ''' <summary>Opens a screen as Sub Main does and shows it.</summary>
    Public Function Apri(ParamArray argomenti As String()) As frmReportBase
        Dim form As frmReportBase = CType(Program.CreaForm(argomenti), frmReportBase)
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    Public Function Riga(form As frmReportBase, numero As Integer) As DG_ControlloFiltro
        Return CType(form.DG_PannelloFiltri.Controls.Find("DG_ControlloFiltro" & numero, True)(0), DG_ControlloFiltro)
    End Function

    ''' <summary>Chooses a filter in a row and types its two values.</summary>
    Public Sub Filtra(form As frmReportBase, numero As Integer, filtro As String, Optional da As String = "", Optional a As String = "")
        Dim controllo As DG_ControlloFiltro = Riga(form, numero)
        controllo.DG_Cmb_Filtro.SelectedItem = filtro
        controllo.DG_TextFiltro1.DG_Text.Text = da
        controllo.DG_TextFiltro2.DG_Text.Text = a
    End Sub

    ''' <summary>Drops down "Visualizza Report..." and chooses the item with that caption.</summary>
    Public Sub ScegliReport(form As frmReportBase, voce As String)
        Dim bottone As DevComponents.DotNetBar.ButtonX = CType(form.DG_PannelloFiltri.Controls.Find("buttonX5", True)(0), DevComponents.DotNetBar.ButtonX)
        bottone.PerformClick()
        bottone.PopupMenu.Items.Cast(Of ToolStripItem)().Single(Function(i) i.Text = voce).PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>Chooses a Combo filter in a row and picks its value in the first box.</summary>
    Public Sub FiltraCombo(form As frmReportBase, numero As Integer, filtro As String, valore As String)
        Dim controllo As DG_ControlloFiltro = Riga(form, numero)
        controllo.DG_Cmb_Filtro.SelectedItem = filtro
        controllo.DG_TextFiltro1.DG_Combo.SelectedItem = valore
    End Sub

    Public Function Formula(form As frmReportBase) As String
        Return Visore(form).Split({vbCrLf, vbLf}, StringSplitOptions.None).Single(Function(r) r.StartsWith("Formula: ")).Substring(9)
    End Function

    ''' <summary>
    ''' Chooses a Lista filter, types testo and clicks the search button: gives back the values the
    ''' search window lists and clicks the row of scegli (or closes the window when it is Nothing).
    ''' </summary>
    Public Function Cerca(form As frmReportBase, numero As Integer, filtro As String, testo As String, Optional scegli As String = Nothing) As List(Of String)
        Dim controllo As DG_ControlloFiltro = Riga(form, numero)
        controllo.DG_Cmb_Filtro.SelectedItem = filtro
        controllo.DG_TextFiltro1.DG_Text.Text = testo
        Dim valori As New List(Of String)
        AlDialogo(Function(f) f.Controls.OfType(Of GrigliaReport)().Any(),
                  Sub(f)
                      Dim griglia As GrigliaReport = f.Controls.OfType(Of GrigliaReport)().Single()
                      For Each r As DataGridViewRow In griglia.Rows
                          valori.Add(CStr(r.Cells(0).Value))
                      Next
                      If scegli Is Nothing Then
                          f.Close()
                      Else
                          Dim clic As New DataGridViewCellEventArgs(0, valori.IndexOf(scegli))
                          GetType(DataGridView).GetMethod("OnCellClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(griglia, {clic})
                      End If
                  End Sub)
        controllo.DG_TextFiltro1.DG_Button.PerformClick()
        Return valori
    End Function

    Public Function Visore(form As frmReportBase) As String
        Return form.CrystalReportViewer1.Text
    End Function

    ''' <summary>Runs azione on the next modal dialog that matches, once it is on screen.</summary>
    Public Sub AlDialogo(condizione As Func(Of Form, Boolean), azione As Action(Of Form))
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                Dim dialogo As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso condizione(f))
                If dialogo Is Nothing Then Return
                timer.Stop()
                timer.Dispose()
                azione(dialogo)
            End Sub
        timer.Start()
    End Sub

    ''' <summary>Closes the next message box and gives back its text through testo.</summary>
    Public Sub ChiudiMessaggio(testo As Action(Of String))
        AlDialogo(Function(f) f.GetType().Name = "MessageBoxForm",
                  Sub(f)
                      testo(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                      f.Close()
                  End Sub)
    End Sub

End Module
