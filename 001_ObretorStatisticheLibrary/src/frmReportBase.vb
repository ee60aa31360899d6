' Base form for report screens: it turns the values in a panel of six filter controls into a
' Crystal Reports record selection formula, then loads and shows the chosen report file. Derived
' forms fill in the behaviour through overridable hooks: creaPannelloFiltri builds the panel,
' setReportFiles picks the report file names, and getFiltro turns one filter control into a
' formula fragment. getFiltroData, getFiltroText and getFiltroSingoloText are helpers for writing
' those fragments. Clicking a panel button leads to showReport, which calls creaFiltroReport to
' collect and group the fragments, loads the report, applies log-on info to the main tables and to
' the subreports, merges the formula, sets formula fields and hands the document to the viewer.
' The arrays used by ComparaFiltri and the _flagPeriodo flag are shared across these calls, and
' LiberaRisorse empties the arrays after every showReport run.
Imports System.Data.OleDb
Imports Obretor.Statistiche.DataAccess
Imports System.Text
Imports Obretor.Net.Tools.SDK.Core.ExtensionMethods
Imports System.Linq
Imports Obretor.Net.Tools.SDK.Core
Imports CrystalDecisions.Shared
Imports DevComponents.DotNetBar
Imports CrystalDecisions.CrystalReports.Engine
Imports Obretor.Net.Tools.SDK.WinForms

Public Class frmReportBase


    ''' <summary>
    ''' Exists only between splitterFiltri's ExpandedChanging and ExpandedChanged events, so the
    ''' form is frozen while the filter panel expands or collapses; it is Nothing at all other
    ''' times.
    ''' </summary>
    Protected _frmFreezer As FormFreezer = Nothing

    ' Variabili globali  
    Protected _reportFileGrafico As String
    ''' <summary>
    ''' Report file names for the chart, detail and summary buttons. They are filled by the
    ''' setReportFiles override, and showReport loads them relative to MyApp.AppWorkingDirectory.
    ''' </summary>
    Protected _reportFileDettaglio As String
    Protected _reportFileRiepilogo As String
    ''' <summary>
    ''' Stored by SetReportIndex just before it calls setReportFiles, so an override can choose the
    ''' file names from this index.
    ''' </summary>
    Protected _reportIndex As Integer
    ''' <summary>
    ''' When True, getFiltroData widens every date filter so that it also matches the same range one
    ''' year earlier.
    ''' </summary>
    Protected _flagPeriodo As Boolean
    'nuovo Report Document
    Protected _rptDocument As New CrystalDecisions.CrystalReports.Engine.ReportDocument

    Private _dbPath As String = Nothing
    ''' <summary>
    ''' showReport uses this value as both ServerName and DatabaseName of the log-on info it applies
    ''' to the report's main tables.
    ''' </summary>
    Protected Property DatabasePath() As String
        Get
            Return Me._dbPath
        End Get
        Set(value As String)
            Me._dbPath = Value
        End Set
    End Property
    'FUNZIONI
    Protected Function convertiData(ByVal sourceDate As Date, Optional ByVal AnnoPrec As Boolean = False) As String
        ' Builds a Crystal date(y,m,d) literal. With AnnoPrec the year is moved back by one. For
        ' example, 2024-03-15 gives date(2024,3,15), or date(2023,3,15) with AnnoPrec.
        Dim anno As Integer

        If AnnoPrec Then

            anno = sourceDate.Year - 1
            ' Feb 29 has no match in a non-leap previous year, so it becomes Feb 28: 29/02/2024
            ' with AnnoPrec gives date(2023,2,28). The string test only matches when the culture
            ' writes the day and month first.
            If Not (DateTime.IsLeapYear(anno)) Then
                If Mid(sourceDate.ToString, 1, 5) = "29/02" Then
                    sourceDate = CDate("28/02/" + Mid(anno.ToString, 3, 2))
                End If
            Else
                ' The other way round, when the previous year is a leap year, Feb 28 moves to Feb
                ' 29: 28/02/2025 gives date(2024,2,29). Only the month and day of the rebuilt date
                ' are used, because the year comes from anno.
                If Mid(sourceDate.ToString, 1, 5) = "28/02" Then
                    sourceDate = CDate("29/02/" + Mid(anno.ToString, 3, 2))
                End If
            End If

            Return "date(" + anno.ToString + "," + sourceDate.Month.ToString + "," + sourceDate.Day.ToString + ")"
        Else
            Return "date(" + sourceDate.Year.ToString + "," + sourceDate.Month.ToString + "," + sourceDate.Day.ToString + ")"
        End If
    End Function
    ''' <summary>
    ''' Returns a Crystal formula fragment that limits table.field to the typed dates. It returns
    ''' Nothing and sets raisedError when a date is invalid, and String.Empty when both dates are
    ''' blank. A single bound gives a one-sided comparison.
    ''' </summary>
    Protected Function getFiltroData(ByVal nomeTabella As String, ByVal nomeCampo As String, ByVal fromStrDate As String, ByVal toStrDate As String, ByRef raisedError As String) As String
        Dim filtro As String
        Dim fromDate As DateTime?
        Dim toDate As DateTime?

        toStrDate = toStrDate.Trim()
        fromStrDate = fromStrDate.Trim()
        ' The start date is checked first, so when both dates are bad only the start-date message
        ' is reported. creaFiltroReport treats a Nothing result together with a message as a
        ' reason to stop building the report.
        If Not IsDateFromFilterValid(fromStrDate) Then
            raisedError = "La data di inizio specificata non è valida, verificare il valore immesso."
            Return Nothing
        ElseIf Not IsDateFromFilterValid(toStrDate) Then
            raisedError = "La data di fine specificata non è valida, verificare il valore immesso."
            Return Nothing
        End If

        fromDate = GetDateFromFilter(fromStrDate)
        toDate = GetDateFromFilter(toStrDate)
        ' Both bounds blank means no restriction. creaFiltroReport skips empty fragments, so this
        ' field adds nothing to the formula.
        If Not fromDate.HasValue AndAlso Not toDate.HasValue Then
            Return String.Empty
        End If

        ' Each range is OR-ed with its copy one year earlier. For example, 01/03/2024 to
        ' 31/03/2024 on obretor.data gives (({obretor.data}<=date(2024,3,31) And
        ' {obretor.data}>=date(2024,3,1)) Or ({obretor.data}<=date(2023,3,31) And
        ' {obretor.data}>=date(2023,3,1))).
        If _flagPeriodo Then
            If Not fromDate.HasValue Then
                filtro = "(({" + nomeTabella + "." + nomeCampo + "}<=" + convertiData(toDate.Value) + ")" + " Or " + "{" + nomeTabella + "." + nomeCampo + "}<=" + convertiData(toDate.Value, True) + ")"
            ElseIf Not toDate.HasValue Then
                filtro = "(({" + nomeTabella + "." + nomeCampo + "}>=" + convertiData(fromDate.Value) + ")" + " Or " + "{" + nomeTabella + "." + nomeCampo + "}>=" + convertiData(fromDate, True) + ")"
            Else
                filtro = "(({" + nomeTabella + "." + nomeCampo + "}<=" + convertiData(toDate.Value) + " And " + "{" + nomeTabella + "." + nomeCampo + "}>=" + convertiData(fromDate.Value) + ")" + " Or (" + "{" + nomeTabella + "." + nomeCampo + "}<=" + convertiData(toDate.Value, True) + " And " + "{" + nomeTabella + "." + nomeCampo + "}>=" + convertiData(fromDate.Value, True) + "))"
            End If

        Else
            ' Without the period flag, only the current range is used: the same input gives
            ' ({obretor.data}<=date(2024,3,31) And {obretor.data}>=date(2024,3,1)).
            If Not fromDate.HasValue Then
                filtro = "({" + nomeTabella + "." + nomeCampo + "}<=" + convertiData(toDate.Value) + ")"
            ElseIf Not toDate.HasValue Then
                filtro = "({" + nomeTabella + "." + nomeCampo + "}>=" + convertiData(fromDate.Value) + ")"
            Else
                filtro = "({" + nomeTabella + "." + nomeCampo + "}<=" + convertiData(toDate.Value) + " And " + "{" + nomeTabella + "." + nomeCampo + "}>=" + convertiData(fromDate.Value) + ")"
            End If
        End If
        Return filtro
    End Function

    ''' <summary>
    ''' Builds a text range or an inequality filter for table.field. It also reports through
    ''' Utilizzato whether this table/field pair was already seen in the current filter build.
    ''' </summary>
    Protected Function getFiltroText(ByVal nomeTabella As String, ByVal nomeCampo As String, ByVal fromValue As String, ByVal toValue As String, ByRef Utilizzato As Boolean) As String

        ' ComparaFiltri runs before the blank check, so the pair is recorded even when both values
        ' are empty and no fragment is returned.
        Utilizzato = ComparaFiltri(nomeTabella, nomeCampo)

        Dim sb As New StringBuilder()
        Dim optRicerca As Boolean
        fromValue = fromValue.Trim()
        toValue = toValue.Trim()
        If fromValue = "" And toValue = "" Then
            Return ""
        Else
            optRicerca = False
            ' A "<>" in either value switches to inequality mode, and the range logic below is
            ' then skipped completely.
            If InStr(fromValue, "<>") > 0 Or InStr(toValue, "<>") > 0 Then
                optRicerca = True

            End If

            If Not optRicerca Then
                ' The sentinel "Valori vuoti" is matched without regard to case and is compared
                ' against the empty string '' instead of being used as literal text.
                If fromValue.ToUpper() = "Valori vuoti".ToUpper() Then
                    sb.AppendFormat("{0} >= ''", GetQueryFieldName(nomeTabella, nomeCampo))

                ElseIf fromValue <> "" Then
                    ' Embedded double quotes are doubled for Crystal string literals. For example,
                    ' from "A" and to "M" on ("clienti","nome") gives {clienti.nome} >= "A" AND
                    ' {clienti.nome} <= "M".
                    sb.AppendFormat("{0} >= ""{1}""", GetQueryFieldName(nomeTabella, nomeCampo), fromValue.Replace("""", """"""))
                End If

                If toValue.ToUpper() = "Valori vuoti".ToUpper() Then
                    ' The AND joiner is added only when a lower bound was already written, so a
                    ' lone upper bound has no leading AND.
                    sb.AppendFormat("{0}{1} <= ''", If(sb.Length > 0, " AND ", ""), GetQueryFieldName(nomeTabella, nomeCampo))

                ElseIf toValue <> "" Then
                    sb.AppendFormat("{0}{1} <= ""{2}""", If(sb.Length > 0, " AND ", ""), GetQueryFieldName(nomeTabella, nomeCampo), toValue.Replace("""", """"""))
                End If
            Else
                ' Only one inequality is ever produced: fromValue wins when both values are
                ' filled, and every "<>" is removed from it. For example, "<>Roma" gives {t.f} <>
                ' "Roma".
                If fromValue <> "" Then
                    sb.Append(" {" + nomeTabella + "." + nomeCampo + "} <> """ & fromValue.Replace("<>", "").Replace("""", """""") & """")
                    'NELLA CLAUSOLA WHERE CAMBIA IL SEGNO
                ElseIf toValue <> "" Then
                    sb.Append(" {" + nomeTabella + "." + nomeCampo + "} <> """ & toValue.Replace("<>", "").Replace("""", """""") & """")
                End If
            End If
            optRicerca = False
            Return sb.ToString()
        End If
    End Function
    ''' <summary>
    ''' A blank table name yields {field}, otherwise {table.field}. Example: ("obretor", "id")
    ''' gives {obretor.id}.
    ''' </summary>
    Private Function GetQueryFieldName(tableName As String, fieldName As String) As String
        If tableName.IsNullOrWhitespaces() Then
            Return String.Format("{{{0}}}", fieldName)
        End If
        Return String.Format("{{{0}.{1}}}", tableName, fieldName)
    End Function

    'per verificare che un filtro non sia gia stato valorizzato senza impostare boolean
    'se la funzione non puo essere stata già chiamata la boolean assume false
    'se no la ritorna come parametro in & market
    Dim FiltriNomeTabella() As String
    ''' <summary>
    ''' Parallel arrays of the table and field names passed to ComparaFiltri, one slot per call in
    ''' call order. Slots for repeated pairs stay Nothing.
    ''' </summary>
    Dim FiltriNomeCampo() As String
    ''' <summary>
    ''' Receives the ByRef Utilizzato result of each getFiltro call in the creaFiltroReport
    ''' functions. Only creaFiltroReport_old reads it back to choose between OR and AND.
    ''' </summary>
    Dim Utilizzato As Boolean
    ''' <summary>
    ''' Call counter and next free slot for the arrays. LiberaRisorse empties the arrays but does
    ''' not reset this counter or shrink the arrays.
    ''' </summary>
    Dim NumeroFiltro As Integer
    ''' <summary>
    ''' Returns True when the same table/field pair was already recorded, otherwise records it and
    ''' returns False. For example, calls with (a,x), (a,y), (a,x) return False, False, True and
    ''' leave NumeroFiltro at 3.
    ''' </summary>
    Public Function ComparaFiltri(ByVal nomeTabella As String, ByVal nomeCampo As String) As Boolean
        Dim indice As Integer = -1
        Dim x As Integer
        ' Each call grows both arrays by one slot, to NumeroFiltro+1 elements, keeping the
        ' existing entries, so the new slot is always available.
        ReDim Preserve FiltriNomeTabella(NumeroFiltro)
        ReDim Preserve FiltriNomeCampo(NumeroFiltro)
        For x = 0 To FiltriNomeTabella.Length - 1
            If FiltriNomeTabella(x) = nomeTabella Then
                If FiltriNomeCampo(x) = nomeCampo Then
                    indice = x
                End If
            End If

        Next
        ' A pair not seen before is stored in the new last slot, and the counter moves past it.
        If indice = -1 Then
            FiltriNomeTabella(NumeroFiltro) = nomeTabella
            FiltriNomeCampo(NumeroFiltro) = nomeCampo
            NumeroFiltro = NumeroFiltro + 1
            Return False
        End If

        ' A repeat advances the counter without storing anything, so its slot stays Nothing and
        ' cannot match later pairs.
        If FiltriNomeCampo(indice) = nomeCampo Then
            NumeroFiltro = NumeroFiltro + 1
            Return True
        End If

        FiltriNomeTabella(NumeroFiltro) = nomeTabella
        FiltriNomeCampo(NumeroFiltro) = nomeCampo
        NumeroFiltro = NumeroFiltro + 1
        Return False

    End Function

    ''' <summary>
    ''' Builds a single equality test, for example ("t","cod","A1") gives {t.cod} = "A1". A blank
    ''' value or "Valori vuoti" gives "" and so adds no filter.
    ''' </summary>
    Protected Function getFiltroSingoloText(ByVal nomeTabella As String, ByVal nomeCampo As String, ByVal value As String) As String
        Dim sb As String = ""

        value = value.Trim()
        If value <> "" Then
            If value.ToUpper() <> "Valori vuoti".ToUpper() Then
                sb = " {" + nomeTabella + "." + nomeCampo + "} = """ & value.Replace("""", """""") & """"
            End If
        End If
        Return sb
    End Function
    ''' <summary>
    ''' Hook for derived forms, called once per filter control. It should return a fragment, "" to
    ''' skip the control, or Nothing with raisedError set to stop the report; the base version
    ''' always returns "".
    ''' </summary>
    Protected Overridable Function getFiltro(ByVal ctrlFiltro As DG_ControlloFiltro, ByRef Utilizzato As Boolean, ByRef raisedError As String) As String
        Return ""
    End Function

    'Funzione che crea la query con i valori inseriti dall'utente, la funzione va utilizzata nella crazione dei report
    'Funzione Vecchia
    Private Function creaFiltroReport_old() As String
        ' Joins the six fragments in control order, with no grouping by name. A fragment is joined
        ' with OR when getFiltro set Utilizzato, otherwise with AND. Nothing is passed as
        ' raisedError, so errors cannot be reported back.
        Dim sb As String = ""
        Dim singoloFiltro As String = ""

        'Primo filtro
        singoloFiltro = getFiltro(Me.DG_PannelloFiltri.DG_ControlloFiltro1, Utilizzato, Nothing)
        If singoloFiltro <> "" Then
            sb = singoloFiltro
        End If

        'Secondo filtro
        singoloFiltro = getFiltro(Me.DG_PannelloFiltri.DG_ControlloFiltro2, Utilizzato, Nothing)
        If singoloFiltro <> "" Then
            If sb = "" Then
                sb = singoloFiltro
            Else
                ' Utilizzato reflects only the latest getFiltro call, so each joiner depends on
                ' whether that control's table/field pair had already been filtered.
                If Utilizzato = True Then
                    sb = sb & " OR " & singoloFiltro
                Else
                    sb = sb & " AND " & singoloFiltro
                End If
            End If
        End If

        'Terzo filtro
        singoloFiltro = getFiltro(Me.DG_PannelloFiltri.DG_ControlloFiltro3, Utilizzato, Nothing)
        If singoloFiltro <> "" Then
            If sb = "" Then
                sb = singoloFiltro
            Else
                If Utilizzato = True Then
                    sb = sb & " OR " & singoloFiltro
                Else
                    sb = sb & " AND " & singoloFiltro
                End If
            End If
        End If

        'Quarto filtro
        singoloFiltro = getFiltro(Me.DG_PannelloFiltri.DG_ControlloFiltro4, Utilizzato, Nothing)
        If singoloFiltro <> "" Then
            If sb = "" Then
                sb = singoloFiltro
            Else
                If Utilizzato = True Then
                    sb = sb & " OR " & singoloFiltro
                Else
                    sb = sb & " AND " & singoloFiltro
                End If
            End If
        End If

        'Quinto filtro
        singoloFiltro = getFiltro(Me.DG_PannelloFiltri.DG_ControlloFiltro5, Utilizzato, Nothing)
        If singoloFiltro <> "" Then
            If sb = "" Then
                sb = singoloFiltro
            Else
                If Utilizzato = True Then
                    sb = sb & " OR " & singoloFiltro
                Else
                    sb = sb & " AND " & singoloFiltro
                End If
            End If
        End If

        'Sesto filtro
        singoloFiltro = getFiltro(Me.DG_PannelloFiltri.DG_ControlloFiltro6, Utilizzato, Nothing)
        If singoloFiltro <> "" Then
            If sb = "" Then
                sb = singoloFiltro
            Else
                If Utilizzato = True Then
                    sb = sb & " OR " & singoloFiltro
                Else
                    sb = sb & " AND " & singoloFiltro
                End If
            End If
        End If
        

        Return sb

    End Function
    'Funzione che crea la query con i valori inseriti dall'utente, la funzione va utilizzata nella crazione dei report
    Private Function creaFiltroReport(ByRef raisedError As String) As String
        ' Collects non-empty fragments with the filter name chosen in each control's combo.
        ' Fragments with the same name are OR-ed inside one parenthesised group, and groups are
        ' AND-ed. For example, the rows (Zona,B), (Cliente,A), (Cliente,C) give "(B) and ( A or
        ' C)".
        Dim sb As String = ""
        Dim singoloFiltro1 As String = ""
        Dim singoloFiltro2 As String = ""
        Dim singoloFiltro3 As String = ""
        Dim singoloFiltro4 As String = ""
        Dim singoloFiltro5 As String = ""
        Dim singoloFiltro6 As String = ""
      

        'Definizione del datatable (filtro)
        Dim dt_tmp As New DataTable("filtro")
        ' The name/fragment table exists only so the fragments can be sorted by name and grouped.
        Dim dc_tmp As DataColumn

        dc_tmp = New DataColumn
        dc_tmp.DataType = System.Type.GetType("System.String")
        dc_tmp.ColumnName = "nome"
        dt_tmp.Columns.Add(dc_tmp)

        dc_tmp = New DataColumn
        dc_tmp.DataType = System.Type.GetType("System.String")
        dc_tmp.ColumnName = "filtro"
        dt_tmp.Columns.Add(dc_tmp)

        'popolamento del datatable (filtro)

        'Primo filtro
        Dim dr_tmp As DataRow

        singoloFiltro1 = getFiltro(Me.DG_PannelloFiltri.DG_ControlloFiltro1, Utilizzato, raisedError)
        ' The build stops on a Nothing fragment only if a message is set. A Nothing fragment with
        ' no message compares equal to "" in VB, so it is simply skipped.
        If singoloFiltro1 Is Nothing AndAlso Not raisedError.IsNullOrWhitespaces() Then
            Return Nothing
        End If
        If singoloFiltro1 <> "" Then
            dr_tmp = dt_tmp.NewRow()
            ' The combo text is the grouping key, so two controls set to the same filter name end
            ' up OR-ed together.
            dr_tmp("nome") = Me.DG_PannelloFiltri.DG_ControlloFiltro1.DG_Cmb_Filtro.Text
            dr_tmp("filtro") = singoloFiltro1
            dt_tmp.Rows.Add(dr_tmp)
        End If

        'Secondo filtro
        singoloFiltro2 = getFiltro(Me.DG_PannelloFiltri.DG_ControlloFiltro2, Utilizzato, raisedError)
        If singoloFiltro2 Is Nothing AndAlso Not raisedError.IsNullOrWhitespaces() Then
            Return Nothing
        End If
        If Not singoloFiltro2.IsNullOrWhitespaces() Then
            dr_tmp = dt_tmp.NewRow()
            dr_tmp("nome") = Me.DG_PannelloFiltri.DG_ControlloFiltro2.DG_Cmb_Filtro.Text
            dr_tmp("filtro") = singoloFiltro2
            dt_tmp.Rows.Add(dr_tmp)

        End If

        'Terzo filtro
        singoloFiltro3 = getFiltro(Me.DG_PannelloFiltri.DG_ControlloFiltro3, Utilizzato, raisedError)
        If singoloFiltro3 Is Nothing AndAlso Not raisedError.IsNullOrWhitespaces() Then
            Return Nothing
        End If
        If singoloFiltro3 <> "" Then
            dr_tmp = dt_tmp.NewRow()
            dr_tmp("nome") = Me.DG_PannelloFiltri.DG_ControlloFiltro3.DG_Cmb_Filtro.Text
            dr_tmp("filtro") = singoloFiltro3
            dt_tmp.Rows.Add(dr_tmp)

        End If

        'Quarto filtro
        singoloFiltro4 = getFiltro(Me.DG_PannelloFiltri.DG_ControlloFiltro4, Utilizzato, raisedError)
        If singoloFiltro4 Is Nothing AndAlso Not raisedError.IsNullOrWhitespaces() Then
            Return Nothing
        End If
        If singoloFiltro4 <> "" Then
            dr_tmp = dt_tmp.NewRow()
            dr_tmp("nome") = Me.DG_PannelloFiltri.DG_ControlloFiltro4.DG_Cmb_Filtro.Text
            dr_tmp("filtro") = singoloFiltro4
            dt_tmp.Rows.Add(dr_tmp)

        End If

        'Quinto filtro
        singoloFiltro5 = getFiltro(Me.DG_PannelloFiltri.DG_ControlloFiltro5, Utilizzato, raisedError)
        If singoloFiltro5 Is Nothing AndAlso Not raisedError.IsNullOrWhitespaces() Then
            Return Nothing
        End If
        If singoloFiltro5 <> "" Then

            dr_tmp = dt_tmp.NewRow()
            dr_tmp("nome") = Me.DG_PannelloFiltri.DG_ControlloFiltro5.DG_Cmb_Filtro.Text
            dr_tmp("filtro") = singoloFiltro5
            dt_tmp.Rows.Add(dr_tmp)

        End If

        'Sesto filtro
        singoloFiltro6 = getFiltro(Me.DG_PannelloFiltri.DG_ControlloFiltro6, Utilizzato, raisedError)
        If singoloFiltro6 Is Nothing AndAlso Not raisedError.IsNullOrWhitespaces() Then
            Return Nothing
        End If
        If singoloFiltro6 <> "" Then
            dr_tmp = dt_tmp.NewRow()
            dr_tmp("nome") = Me.DG_PannelloFiltri.DG_ControlloFiltro6.DG_Cmb_Filtro.Text
            dr_tmp("filtro") = singoloFiltro6
            dt_tmp.Rows.Add(dr_tmp)

        End If
       
        Dim righeFiltro() As DataRow
        ' Sorting by name in descending order puts equal names next to each other, which the
        ' grouping loop below depends on.
        righeFiltro = dt_tmp.Select("", "nome desc")

        'creazione della query
        Dim nome_filtro_precedente As String = ""

        For riga As Integer = 0 To righeFiltro.GetUpperBound(0)
            Dim nome_filtro As String = righeFiltro(riga).Item("nome")

            ' Same name as the previous row: the group continues with OR. It is closed when the
            ' next row has a different name or when this is the last row.
            If nome_filtro_precedente = nome_filtro Then
                sb = sb & " or " & righeFiltro(riga).Item("filtro")

                If (riga + 1) <= righeFiltro.GetUpperBound(0) Then
                    If righeFiltro(riga + 1).Item("nome") <> nome_filtro Then
                        sb &= ")"
                    End If
                Else
                    sb &= ")"
                End If
            ElseIf riga = 0 Then
                If righeFiltro.GetUpperBound(0) > 0 Then

                    sb = " (" & righeFiltro(riga).Item("filtro")

                    If (riga + 1) <= righeFiltro.GetUpperBound(0) Then
                        If righeFiltro(riga + 1).Item("nome") <> nome_filtro Then
                            sb &= ")"
                        End If
                    End If
                Else
                    ' A single row overall gives one closed group, for example " (A)".
                    sb = " (" & righeFiltro(riga).Item("filtro") & ")"
                End If
            Else
                ' A new name starts a new AND-ed group, which is closed by the same next-row or
                ' last-row test.
                sb = sb & " and ( " & righeFiltro(riga).Item("filtro")

                If (riga + 1) <= righeFiltro.GetUpperBound(0) Then
                    If righeFiltro(riga + 1).Item("nome") <> nome_filtro Then
                        sb &= ")"
                    End If
                Else
                    sb &= ")"
                End If
            End If

            nome_filtro_precedente = nome_filtro
        Next

        ' Removes the leading space from the first group, so an empty result is exactly "" and
        ' showReport treats it as no filter.
        sb = sb.Trim()
        'rilascio la memoria
        dt_tmp.Dispose()
        ' Clears the sorted row references before returning, after the temporary table has been
        ' disposed.
        Array.Clear(righeFiltro, 0, righeFiltro.Length)

        ' The result is returned by assigning to the function name. Without any fragments, the
        ' loop does not run and the result is "".
        creaFiltroReport = sb

    End Function

    'EVENTI FORM
    Private Sub frmReportBase_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Layout is suspended while the derived form builds the filter panel, so all the new
        ' controls are arranged in one pass.
        SuspendLayout()

        ' The derived form's override creates the panel contents. The base version does nothing.
        creaPannelloFiltri()

        ' Gestisco l'evento di click del pulsante del pannello filtri.
        AddHandler DG_PannelloFiltri.BtnReport_Clicked, AddressOf btnShowReport_Clicked

        ResumeLayout()
    End Sub
    Private Sub frmReportBase_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Releases the currently displayed report document when the form closes.
        If _rptDocument IsNot Nothing Then
            _rptDocument.Dispose()
        End If
    End Sub

    Private Sub splitterFiltri_ExpandedChanging(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.ExpandedChangeEventArgs) Handles splitterFiltri.ExpandedChanging
        ' The guard keeps only one freezer alive if ExpandedChanging is raised again before
        ' ExpandedChanged.
        If _frmFreezer Is Nothing Then
            _frmFreezer = New FormFreezer(Me, True)
        End If
    End Sub

    Private Sub splitterFiltri_ExpandedChanged(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.ExpandedChangeEventArgs) Handles splitterFiltri.ExpandedChanged
        ' Unfreezes the form once the splitter has finished changing. The field is set back to
        ' Nothing so the next change creates a new freezer.
        If _frmFreezer IsNot Nothing Then
            _frmFreezer.Dispose()
            _frmFreezer = Nothing
        End If
    End Sub

    Private Sub btnShowReport_Clicked(ByVal sender As Object)
        ' showReport catches its own exceptions, so the cursor reset after the Using block is
        ' still reached when loading fails.
        Me.Cursor = Cursors.WaitCursor
        Using (New FormFreezer(Me, True))
            ' Collapses the filter panel so the viewer gets the space, while the form is frozen.
            splitterFiltri.Expanded = False
            ' The sender is matched by reference against the three panel buttons. A sender that
            ' matches none of them shows no report.
            If sender Is DG_PannelloFiltri.btnDettaglio Then
                showReport(_reportFileDettaglio)
            End If

            If sender Is (DG_PannelloFiltri.btnGrafico) Then
                showReport(_reportFileGrafico)
            End If

            If sender Is (DG_PannelloFiltri.btnRiepilogo) Then
                showReport(_reportFileRiepilogo)
            End If
        End Using
        Me.Cursor = Cursors.Default
    End Sub

    Public Sub esegui(ByVal comando As String)

    End Sub

    ''' <summary>
    ''' Hook called from Load to build the filter panel. It runs before the report button handler is
    ''' attached.
    ''' </summary>
    Protected Overridable Sub creaPannelloFiltri()
        
    End Sub
    ''' <summary>
    ''' Hook that fills _reportFileGrafico, _reportFileDettaglio and _reportFileRiepilogo, usually
    ''' from _reportIndex.
    ''' </summary>
    Protected Overridable Sub setReportFiles()

    End Sub
    ''' <summary>
    ''' Must be called before the user clicks a report button, otherwise the file names are empty
    ''' when showReport loads them.
    ''' </summary>
    Public Sub SetReportIndex(ByVal reportIndex As Integer)
        ' Salvo l'indice del report da caricare.
        _reportIndex = reportIndex

        ' Imposto nelle variabili globali i nomi dei file dei vari
        ' layout di stampa richiesti.
        setReportFiles()
    End Sub

    Public Sub SetReportPeriodo(ByVal flagPeriodo As Boolean)
        ' Read by getFiltroData while the filter is being built, so it must be set before the user
        ' clicks a report button.
        _flagPeriodo = flagPeriodo
    End Sub

    ''' <summary>
    ''' Builds the filter, loads reportFile, wires the data connections, merges the selection
    ''' formula, sets the formula fields and shows the result. Errors are logged and shown, and
    ''' LiberaRisorse always runs afterwards.
    ''' </summary>
    Private Sub showReport(ByVal reportFile As String)
        Dim filtro As String
        Dim FlagTasse As Integer = 0

        Try

            ' 1 means taxes are excluded. The value is used only for reports whose names start
            ' with "big", and in the debug log.
            If DG_PannelloFiltri.CkbEscTasse.Checked = True Then FlagTasse = 1

            'devo memorizzare in una nuova variabile il filtro da inserire nel report
            Dim raisedError As String = Nothing
            ' A filter error shows its message and returns early. The Finally block still runs
            ' LiberaRisorse.
            filtro = creaFiltroReport(raisedError)
            If filtro Is Nothing AndAlso Not raisedError.IsNullOrWhitespaces() Then
                MyApp.ShowAlertMessage(raisedError)
                Return
            End If
            ' Creo il report document, rilasciando quello mostrato finora
            CrystalReportViewer1.ReportSource = Nothing
            ' The viewer's source has already been cleared, so the old document is disposed only
            ' after the viewer has let go of it, and a fresh instance takes its place.
            _rptDocument.Dispose()
            _rptDocument = New CrystalDecisions.CrystalReports.Engine.ReportDocument()

            ' Carico il report scelto
            _rptDocument.Load(MyApp.AppWorkingDirectory + "\" + reportFile)

            'Fare il controllo se rptDocument contiene anche la tabella Periodo
            Dim Flagperiodo As Boolean = False
            ' Looks for a table named periodo, in any letter case. Its presence adds the
            ' obretor/periodo join and the year formula fields further down.
            For i As Integer = 0 To _rptDocument.Database.Tables.Count - 1
                If _rptDocument.Database.Tables(i).Name.ToLower = "periodo" Then
                    Flagperiodo = True
                End If
            Next

            'LogOnInfo will be used to set Login and get info for different report myTables
            Dim logOnInfo As New CrystalDecisions.Shared.TableLogOnInfo
            ' The main data source is addressed by DatabasePath for both the server and database
            ' names.
            logOnInfo.ConnectionInfo.ServerName = DatabasePath
            logOnInfo.ConnectionInfo.DatabaseName = DatabasePath


            Dim logOnInfo2 As New CrystalDecisions.Shared.TableLogOnInfo
            ' The second source is the openet.xls file in the working directory, used for
            ' subreport-type tables.
            logOnInfo2.ConnectionInfo.ServerName = MyApp.AppWorkingDirectory + "\openet.xls"
            logOnInfo2.ConnectionInfo.DatabaseName = MyApp.AppWorkingDirectory + "\openet.xls"

            ' Fornisco le credenziali per il database stesso
            ' a tutte le componenti di tipo Table
            Select Case _rptDocument.Database.Tables.Count
                ' The log-on info is chosen by the number of tables. Reports with more than three
                ' tables get no log-on info here.
                Case 1
                    Dim myTable As CrystalDecisions.CrystalReports.Engine.Table
                    myTable = _rptDocument.Database.Tables(0)
                    myTable.ApplyLogOnInfo(logOnInfo)

                ' With two tables, a second table named exactly "Periodo" or "Tratte"
                ' (case-sensitive) gets the main source. Any other second table gets the
                ' openet.xls source.
                Case 2
                    'Estrarre il tipo esatto
                    If _rptDocument.Database.Tables(1).Name = "Periodo" Then
                        Dim myTable As CrystalDecisions.CrystalReports.Engine.Table
                        myTable = _rptDocument.Database.Tables(0)
                        myTable.ApplyLogOnInfo(logOnInfo)

                        Dim myTable_Periodo As CrystalDecisions.CrystalReports.Engine.Table
                        myTable_Periodo = _rptDocument.Database.Tables(1)
                        myTable_Periodo.ApplyLogOnInfo(logOnInfo)
                    Else
                        If _rptDocument.Database.Tables(1).Name = "Tratte" Then
                            Dim myTable As CrystalDecisions.CrystalReports.Engine.Table
                            myTable = _rptDocument.Database.Tables(0)
                            myTable.ApplyLogOnInfo(logOnInfo)

                            Dim myTable_Tratte As CrystalDecisions.CrystalReports.Engine.Table
                            myTable_Tratte = _rptDocument.Database.Tables(1)
                            myTable_Tratte.ApplyLogOnInfo(logOnInfo)
                        Else
                            Dim myTable As CrystalDecisions.CrystalReports.Engine.Table
                            myTable = _rptDocument.Database.Tables(0)
                            myTable.ApplyLogOnInfo(logOnInfo)
                            Dim myTable_Sottoreport As CrystalDecisions.CrystalReports.Engine.Table
                            myTable_Sottoreport = _rptDocument.Database.Tables(1)
                            myTable_Sottoreport.ApplyLogOnInfo(logOnInfo2)
                        End If
                    End If
                ' With three tables, the first two use the main source and the third uses
                ' openet.xls.
                Case 3
                    Dim myTable As CrystalDecisions.CrystalReports.Engine.Table
                    myTable = _rptDocument.Database.Tables(0)
                    myTable.ApplyLogOnInfo(logOnInfo)

                    Dim myTable_Periodo As CrystalDecisions.CrystalReports.Engine.Table
                    myTable_Periodo = _rptDocument.Database.Tables(1)
                    myTable_Periodo.ApplyLogOnInfo(logOnInfo)

                    Dim myTable_Sottoreport As CrystalDecisions.CrystalReports.Engine.Table
                    myTable_Sottoreport = _rptDocument.Database.Tables(2)
                    myTable_Sottoreport.ApplyLogOnInfo(logOnInfo2)

            End Select

            'Verificare che ci sia un sottoreport ed in caso trovarlo
            'Codice per trovare i sottoreport con tabelle excel

            Dim mySection As CrystalDecisions.CrystalReports.Engine.Section
            Dim sectionIndex As Integer
            Dim objectIndex As Integer
            Dim mySubReport As CrystalDecisions.CrystalReports.Engine.SubreportObject
            Dim mySubReportDoc As CrystalDecisions.CrystalReports.Engine.ReportDocument
            Dim tableIndex As Integer

            ' Goes through every report object in every section and points each subreport's tables
            ' at files in the working directory.
            For sectionIndex = 0 To _rptDocument.ReportDefinition.Sections.Count - 1
                For objectIndex = 0 To _rptDocument.ReportDefinition.Sections(sectionIndex).ReportObjects.Count - 1
                    mySection = _rptDocument.ReportDefinition.Sections(sectionIndex)
                    'Se il report ha un sottoreport
                    If mySection.ReportObjects(objectIndex).Kind = CrystalDecisions.Shared.ReportObjectKind.SubreportObject Then
                        ' Studiamo il subreport e cerchiamo le tabelle excel
                        mySubReport = CType(mySection.ReportObjects(objectIndex), CrystalDecisions.CrystalReports.Engine.SubreportObject)
                        mySubReportDoc = mySubReport.OpenSubreport(mySubReport.SubreportName)


                        'aggiornare le connessioni per tutte le tabelle del sottoreport
                        For tableIndex = 0 To mySubReportDoc.Database.Tables.Count - 1

                            Dim logOnInfoSottoreport As New CrystalDecisions.Shared.TableLogOnInfo
                            ' Credenziali per il database odbc (excel)
                            If mySubReportDoc.DataSourceConnections.Item(tableIndex).DatabaseName.ToLower <> "" Then
                                logOnInfoSottoreport.ConnectionInfo.ServerName = MyApp.AppWorkingDirectory + "\" + mySubReportDoc.DataSourceConnections.Item(tableIndex).DatabaseName.ToLower
                            Else
                                logOnInfoSottoreport.ConnectionInfo.ServerName = MyApp.AppWorkingDirectory + "\" + mySubReportDoc.DataSourceConnections.Item(tableIndex).ServerName.ToLower
                            End If
                            ' ApplyLogOnInfo is called once for every table of the subreport.
                            mySubReportDoc.Database.Tables(tableIndex).ApplyLogOnInfo(logOnInfoSottoreport)
                        Next
                    End If
                Next
            Next

            ' Applico la query determinata dai filtri dell'utente
            If filtro = "" Then
                ' The formula stored in the report file is kept and AND-ed after the user filter.
                ' For example, filtro "(A)" with periodo and an existing "{x}>0" gives
                ' ({obretor.id} = {periodo.id}) and ((A)) and ({x}>0).
                If Flagperiodo = True Then
                    If _rptDocument.RecordSelectionFormula = "" Then
                        _rptDocument.RecordSelectionFormula = "({obretor.id} = {periodo.id})"
                    Else
                        _rptDocument.RecordSelectionFormula = "({obretor.id} = {periodo.id}) and (" + _rptDocument.RecordSelectionFormula + ")"
                    End If
                End If

            Else
                ' With the periodo table present, the join condition always comes first, followed
                ' by the user filter in parentheses.
                If Flagperiodo = True Then
                    If _rptDocument.RecordSelectionFormula = "" Then
                        _rptDocument.RecordSelectionFormula = "({obretor.id} = {periodo.id}) and (" + filtro + ")"
                    Else
                        _rptDocument.RecordSelectionFormula = "({obretor.id} = {periodo.id}) and (" + filtro + ") and (" + _rptDocument.RecordSelectionFormula + ")"
                    End If
                ElseIf _rptDocument.RecordSelectionFormula = "" Then
                    ' Without periodo and with no stored formula, the user filter becomes the
                    ' whole formula.
                    _rptDocument.RecordSelectionFormula = filtro
                Else
                    _rptDocument.RecordSelectionFormula = "(" + filtro + ") and (" + _rptDocument.RecordSelectionFormula + ")"
                End If
            End If

            'inserimento del titolo
            _rptDocument.DataDefinition.FormulaFields("titolo").Text = "'" & DG_PannelloFiltri.txtTitoloReport.Text.Trim().Replace("'", "''") & "'"
            'Codice per popolare anni su crystalReport 
            'campi generici anno_prec, anno_att
            If (Flagperiodo) Then
                ' The prefix before the first underscore picks the period setting. For example,
                ' "esp_vendite.rpt" with PeriodoEsp starting in 2024 sets periodo_att to '2024'
                ' and periodo_prec to '2023'. A name with no underscore is used whole.
                Dim nomereport = Split(reportFile, "_")
                Dim anno_att As Integer
                Try
                    Select Case UCase(nomereport(0))
                        Case "ESP"
                            anno_att = Year(MyApp.AppSettings.PeriodoEsp.DataInizio)
                        Case "PRA"
                            anno_att = Year(MyApp.AppSettings.PeriodoPra.DataInizio)
                        Case "BIG"
                            anno_att = Year(MyApp.AppSettings.PeriodoBig.DataInizio)
                        Case Else
                            ' An unknown prefix, or any exception while reading the settings,
                            ' falls back to the current year.
                            anno_att = Year(Now)
                    End Select
                Catch ex As Exception
                    'se va in errore il report non presenta il periodo e provo a fare il report
                    anno_att = Year(Now)
                End Try
                Dim anno_prec As Integer = anno_att - 1
                ' Both years are written as quoted strings, because the formula fields expect
                ' Crystal string literals.
                _rptDocument.DataDefinition.FormulaFields("periodo_prec").Text = "'" & anno_prec & "'"
                _rptDocument.DataDefinition.FormulaFields("periodo_att").Text = "'" & anno_att & "'"

            End If

            ' Maps the chosen statistics combo item (rag1 to rag4, stat) to a code. Any other item
            ' leaves it empty.
            Dim CodStat As String = ""

            If Not (DG_PannelloFiltri Is Nothing) Then
                If Not (DG_PannelloFiltri.CmbCodStat.SelectedItem Is Nothing) Then
                    Select Case DG_PannelloFiltri.CmbCodStat.SelectedItem.ToString.ToLower

                        Case "rag1"
                            CodStat = "1"
                        Case "rag2"
                            CodStat = "2"
                        Case "rag3"
                            CodStat = "3"
                        Case "rag4"
                            CodStat = "4"
                        Case "stat"
                            CodStat = "Stat"
                    End Select
                End If
            End If
            ' tipostat is set only for a mapped item. Otherwise the value stored in the report
            ' file is kept.
            If CodStat <> "" Then
                _rptDocument.DataDefinition.FormulaFields("tipostat").Text = "'" + CodStat + "'"
            End If

            'Verificiamo se il report è un report del Big altrimenti 
            'il nuovo campo della formula non va valorizzato

            If Mid(reportFile, 1, 3) = "big" Then
                ' Unlike the year lookup, this prefix test is case-sensitive, so only names
                ' starting with lowercase "big" receive FlagTasse, as the text "0" or "1".
                _rptDocument.DataDefinition.FormulaFields("FlagTasse").Text = FlagTasse
            End If

            ' Writes the file name, the final formula, the statistics code and the tax choice to
            ' the debug log before the report is shown.
            Dim sb As New StringBuilder()
            sb.AppendLine("Visualizzazione report")
            sb.AppendFormat("Nome: {0}", reportFile).AppendLine()
            sb.AppendFormat("Formula: {0}", _rptDocument.RecordSelectionFormula).AppendLine()
            sb.AppendFormat("Statistico: {0}", If(CodStat.IsNullOrWhitespaces, "N/D", CodStat)).AppendLine()
            sb.AppendFormat("Tasse: {0}", If(FlagTasse = 0, "Incluse", "Escluse"))

            MyApp.Logs.AppendDebug(sb.ToString())


            ' Popolo il viewer con il risultato
            CrystalReportViewer1.ReportSource = _rptDocument
        Catch ex As Exception
            ' Any failure is logged and shown in a message box. The viewer then stays empty,
            ' because its source was cleared earlier.
            MyApp.Logs.AppendError(ex, True)
            MessageBox.Show("Impossibile caricare il report a causa di un errore imprevisto." & vbCrLf & vbCrLf & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Hand)
        Finally
            ' Runs on success, on failure and on the early return, so the ComparaFiltri history
            ' never carries over to the next report run.
            LiberaRisorse()
        End Try

    End Sub


    ' Liberiamo gli array utilizzati nella procedura 
    ' reportPeriodo da usare per la comparazione delle date di inizio e fione del rpt
    Sub LiberaRisorse()

        ' Sets every recorded table and field name to Nothing, so the next filter build cannot
        ' find pairs from an earlier run. The array lengths and NumeroFiltro are left unchanged.
        If Not (FiltriNomeTabella Is Nothing) Then
            'Svuoto gli array 
            Array.Clear(FiltriNomeTabella, 0, FiltriNomeTabella.Length)
        End If
        If Not (FiltriNomeCampo Is Nothing) Then
            'Svuoto gli array
            Array.Clear(FiltriNomeCampo, 0, FiltriNomeCampo.Length)
        End If

    End Sub

End Class
