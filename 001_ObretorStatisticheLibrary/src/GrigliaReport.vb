' Lists lookup values and reports the chosen one. LeggiDati opens the Jet database file named by
' TipoMdb in the application working directory and fills a caller's DataTable with the query given
' to SetSqlString. PopolaGriglia copies that table into the grid as text. Clicking a first-column
' cell stores that value in DG_VariabiliComuni.ValoreDelCampoDiRicerca and closes the host form.
' Columns must be added with DG_AggiungiColonna before PopolaGriglia, because rows are created
' from the grid's columns and cells are filled by position.
Imports Obretor.Statistiche.DataAccess

Public Class GrigliaReport
    Inherits DataGridView

#Region " Private Variables "

    Private _tipo As String
    Private _sql As String

#End Region

#Region "Properties"
    Public Property TipoMdb() As String
        Get
            Return _tipo
        End Get

        Set(ByVal value As String)
            _tipo = value
        End Set
    End Property

    Public WriteOnly Property SetSqlString() As String
        Set(ByVal value As String)
            _sql = value
        End Set
    End Property
#End Region

#Region " Routine "
    Public Sub New()

        With Me
            .VirtualMode = False
            .ReadOnly = False
            .AllowUserToAddRows = False
            .AllowUserToOrderColumns = True
            .AllowUserToDeleteRows = False
            .AllowUserToResizeRows = False
            .RowHeadersVisible = False
            .RowTemplate.Height = 24
            .RowTemplate.MinimumHeight = 24
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .Dock = DockStyle.Fill
            .BackgroundColor = System.Drawing.Color.FromArgb(234, 237, 243)
            .DefaultCellStyle.BackColor = System.Drawing.Color.White
            .ColumnCount = 0
            .Visible = True
            .Name = "Griglia"
        End With

    End Sub

    Private Sub GrigliaReport_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Me.CellClick
        If e.ColumnIndex = 0 AndAlso e.RowIndex >= 0 Then

            ' "Valori vuoti" is the placeholder PopolaGriglia writes for empty values. It is
            ' mapped to a single space, so the search value for an empty entry is " " rather than
            ' the label text.
            If Me(0, e.RowIndex).Value.ToString() = "Valori vuoti" Then

                DG_VariabiliComuni.ValoreDelCampoDiRicerca = " "
            Else
                DG_VariabiliComuni.ValoreDelCampoDiRicerca = Me(0, e.RowIndex).Value.ToString()
            End If

            ' The grid must sit directly on a form, because its Parent is treated as that form and
            ' closed to end the selection.
            Dim _FormParent As Form = Me.Parent
            _FormParent.Close()
        End If

    End Sub

    Public Sub DG_AggiungiColonna(ByVal Nome As String, ByVal Titolo As String, ByVal Tipo As String, _
                       Optional ByVal SolaLettura As Boolean = False, Optional ByVal Lunghezza As Integer = 0, _
                       Optional ByVal PermettiNull As Boolean = False, Optional ByVal Unico As Boolean = False, _
                       Optional ByVal Invisibile As Boolean = False, Optional ByVal BloccatoSullaGriglia As Boolean = False, _
                       Optional ByVal Bottone As String = "NO", Optional ByVal CampoEsterno As Boolean = False, _
                       Optional ByVal TabellaCollegata As String = "", Optional ByVal NomeChiaveTabellaPrincipale As String = "", _
                       Optional ByVal NomeChiaveTabellaCollegata As String = "", Optional ByVal ChiaveRicercaComposta As String = "", _
                       Optional ByVal PrimaDellaChiaveTabellaCollegata As String = "", Optional ByVal DopoLaChiaveTabellaCollegata As String = "", _
                       Optional ByVal Larghezza As Integer = -1, Optional ByVal Combo As Boolean = False)

        ' Bottone picks the column kind: "NO" adds a text column, "BOTTONE" a button column and
        ' "CHECK" a check box column. Any other value adds nothing.
        Select Case Bottone
            Case "NO"
                ' Only the name and caption of this DataColumn are passed to Columns.Add. Its
                ' type, read-only, null, unique and length settings stay on the DataColumn object.
                Dim _colonna As New DataColumn

                _colonna.ColumnName = Nome
                _colonna.Caption = Titolo

                ' Tipo is a short type name. For example, "String" becomes "System.String".
                _colonna.DataType = System.Type.GetType("System." & Tipo)

                _colonna.ReadOnly = SolaLettura

                _colonna.AllowDBNull = PermettiNull

                _colonna.Unique = Unico

                If Lunghezza > 0 Then
                    _colonna.MaxLength = Lunghezza
                End If

                Columns.Add(_colonna.ColumnName, _colonna.Caption)
            Case "BOTTONE"
                Dim _colonna As New DataGridViewButtonColumn
                _colonna.Name = Nome
                _colonna.HeaderText = Titolo
                _colonna.ValueType = System.Type.GetType("System." & Tipo)
                _colonna.ReadOnly = SolaLettura

                _colonna.FlatStyle = FlatStyle.Standard
                _colonna.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

                ' Only a column named "prakey" gets the green style; every other button column
                ' keeps the default colours.
                Select Case Nome
                    Case "prakey"
                        _colonna.DefaultCellStyle.BackColor = Color.Green
                        _colonna.DefaultCellStyle.ForeColor = Color.White
                        _colonna.DefaultCellStyle.SelectionBackColor = Color.Green
                End Select
                _colonna.DefaultCellStyle.Padding = New Padding(2, 2, 3, 2)

                Columns.Add(_colonna)

            Case "CHECK"

                Dim _colonna As New DataGridViewCheckBoxColumn
                _colonna.Name = Nome
                _colonna.HeaderText = Titolo
                _colonna.ValueType = System.Type.GetType("System." & Tipo)
                _colonna.ReadOnly = SolaLettura
                ' Check cells hold the strings "S" and "N" rather than Booleans.
                _colonna.TrueValue = "S"
                _colonna.FalseValue = "N"
                _colonna.ThreeState = False
                Columns.Add(_colonna)

        End Select
    End Sub

    ''' <summary>
    ''' Every value is stored as its ToString text. The table must not have more columns than the
    ''' grid. For example, a table of 3 rows and 2 columns adds 3 grid rows and fills cells (0,i)
    ''' and (1,i).
    ''' </summary>
    Public Sub PopolaGriglia(ByVal _mydt As DataTable)

        For i As Integer = 0 To _mydt.Rows.Count - 1
            Rows.Add()
            For k As Integer = 0 To _mydt.Columns.Count - 1

                If k = 0 Then

                    ' Empty or whitespace-only first-column values are shown as "Valori vuoti", so
                    ' they can still be seen and clicked. A DBNull value also falls here, since
                    ' its ToString is empty.
                    If Trim(_mydt.Rows(i)(k).ToString()) = "" Then
                        Me(k, i).Value = "Valori vuoti"
                    Else
                        Me(k, i).Value = _mydt.Rows(i)(k).ToString()
                    End If
                Else
                    Me(k, i).Value = _mydt.Rows(i)(k).ToString()
                End If
            Next
        Next

        ' Column widths are fitted only to the cells currently displayed.
        AutoResizeColumns(DataGridViewAutoSizeColumnsMode.DisplayedCells)
    End Sub

    ''' <summary>
    ''' Fills the caller's table and returns the result of ExecQueryTable, or -1 when the query
    ''' throws.
    ''' </summary>
    Public Function LeggiDati(ByRef _mydt As DataTable) As Integer

        ' The data source is the working directory plus TipoMdb. For example, "x.mdb" gives
        ' "<working directory>\x.mdb".
        Dim _db As New DatabaseManager("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & MyApp.AppWorkingDirectory & "\" & _tipo & ";Persist Security Info=False", DBProviderEnum.Oledb)

        Dim _rv As Integer

        ' Open is called before the Try, so an error while opening reaches the caller instead of
        ' returning -1.
        _db.Open()
        Try
            _rv = _db.ExecQueryTable(_sql, _mydt)
        Catch ex As Exception
            MyApp.Logs.AppendError(ex, True)
            _rv = -1
        Finally
            ' The connection is closed whether the query succeeds or fails.
            _db.Close()
        End Try

        Return _rv
    End Function

#End Region

End Class
