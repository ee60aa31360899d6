' Stand-in for the Crystal Reports engine and viewer (a renderer, not to be had here). It renders
' nothing: a layout is a text file with one table name per line, and the viewer shows as text the
' layout file, its selection formula, its formula fields and the logon of each table.
Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports CrystalDecisions.Shared

Namespace CrystalDecisions.Shared

    Public Class ConnectionInfo
        Public Property ServerName As String = ""
        Public Property DatabaseName As String = ""
    End Class

    Public Class TableLogOnInfo
        Public ReadOnly Property ConnectionInfo As New ConnectionInfo
    End Class

    Public Enum ReportObjectKind
        SubreportObject
    End Enum

End Namespace

Namespace CrystalDecisions.CrystalReports.Engine

    Public Class Table
        Public Property Name As String
        Public Property LogOnInfo As New TableLogOnInfo

        Public Sub ApplyLogOnInfo(logOnInfo As TableLogOnInfo)
            Me.LogOnInfo = logOnInfo
        End Sub
    End Class

    Public Class Database
        Public ReadOnly Property Tables As New List(Of Table)
    End Class

    Public Class FormulaFieldDefinition
        Public Property Name As String
        Public Property Text As String = ""
    End Class

    Public Class FormulaFieldDefinitions
        Inherits List(Of FormulaFieldDefinition)

        ''' <summary>The field of that name, made on first use.</summary>
        Default Public Overloads ReadOnly Property Item(name As String) As FormulaFieldDefinition
            Get
                Dim field As FormulaFieldDefinition = Find(Function(f) f.Name = name)
                If field Is Nothing Then
                    field = New FormulaFieldDefinition With {.Name = name}
                    Add(field)
                End If
                Return field
            End Get
        End Property
    End Class

    Public Class DataDefinition
        Public ReadOnly Property FormulaFields As New FormulaFieldDefinitions
    End Class

    Public Class ReportObject
        Public Property Kind As ReportObjectKind
    End Class

    Public MustInherit Class SubreportObject
        Inherits ReportObject
        Public MustOverride ReadOnly Property SubreportName As String
        Public MustOverride Function OpenSubreport(name As String) As ReportDocument
    End Class

    Public Class Section
        Public ReadOnly Property ReportObjects As New List(Of ReportObject)
    End Class

    Public Class ReportDefinition
        Public ReadOnly Property Sections As New List(Of Section)
    End Class

    Public Class ReportDocument
        Implements IDisposable

        Public Property FileName As String = ""
        Public Property Name As String = ""
        Public Property RecordSelectionFormula As String = ""
        Public ReadOnly Property Database As New Database
        Public ReadOnly Property DataDefinition As New DataDefinition
        Public ReadOnly Property ReportDefinition As New ReportDefinition

        Public ReadOnly Property DataSourceConnections As List(Of ConnectionInfo)
            Get
                Return Database.Tables.ConvertAll(Function(t) t.LogOnInfo.ConnectionInfo)
            End Get
        End Property

        ''' <summary>Reads the layout: one table name per line.</summary>
        Public Sub Load(filePath As String)
            If Not File.Exists(filePath) Then
                Throw New FileNotFoundException("Layout del report non trovato: " & filePath, filePath)
            End If
            FileName = filePath
            Name = Path.GetFileNameWithoutExtension(filePath.Replace("\"c, "/"c))
            For Each line As String In File.ReadAllLines(filePath)
                If line.Trim() <> "" Then Database.Tables.Add(New Table With {.Name = line.Trim()})
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Database.Tables.Clear()
        End Sub
    End Class

End Namespace

Namespace CrystalDecisions.Windows.Forms

    ''' <summary>Shows the report it is given as text.</summary>
    Public Class CrystalReportViewer
        Inherits TextBox

        Private _reportSource As Object

        Public Sub New()
            Multiline = True
            [ReadOnly] = True
            ScrollBars = ScrollBars.Both
        End Sub

        ''' <summary>
        ''' ActiveViewIndex and DisplayGroupTree are only stored here, while the Crystal viewer uses
        ''' them to pick the shown view and to show or hide its group tree.
        ''' </summary>
        Public Property ActiveViewIndex As Integer
        Public Property DisplayGroupTree As Boolean
        ''' <summary>
        ''' Both selection formulas are kept but never applied or shown, while the Crystal viewer
        ''' filters the records it displays with them.
        ''' </summary>
        Public Property SelectionFormula As String = ""
        Public Property ViewTimeSelectionFormula As String = ""

        Public Property ReportSource As Object
            Get
                Return _reportSource
            End Get
            Set(value As Object)
                _reportSource = value
                Dim report As CrystalReports.Engine.ReportDocument = TryCast(value, CrystalReports.Engine.ReportDocument)
                If report Is Nothing Then
                    Text = ""
                    Return
                End If
                Dim sb As New StringBuilder()
                sb.AppendLine("Report: " & report.FileName)
                sb.AppendLine("Formula: " & report.RecordSelectionFormula)
                For Each field As CrystalReports.Engine.FormulaFieldDefinition In report.DataDefinition.FormulaFields
                    sb.AppendLine("Campo " & field.Name & ": " & field.Text)
                Next
                For Each table As CrystalReports.Engine.Table In report.Database.Tables
                    sb.AppendLine("Tabella " & table.Name & ": " & table.LogOnInfo.ConnectionInfo.ServerName)
                Next
                Text = sb.ToString()
            End Set
        End Property
    End Class

End Namespace
