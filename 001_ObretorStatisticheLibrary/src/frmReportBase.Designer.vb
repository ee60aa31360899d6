<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReportBase
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.CrystalReportViewer1 = New CrystalDecisions.Windows.Forms.CrystalReportViewer
        Me.splitterFiltri = New DevComponents.DotNetBar.ExpandableSplitter
        Me.DG_PannelloFiltri = New DG_PannelloFiltriReport
        Me.SuspendLayout()
        '
        'CrystalReportViewer1
        '
        Me.CrystalReportViewer1.ActiveViewIndex = -1
        Me.CrystalReportViewer1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.CrystalReportViewer1.CausesValidation = False
        Me.CrystalReportViewer1.DisplayGroupTree = False
        Me.CrystalReportViewer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CrystalReportViewer1.Location = New System.Drawing.Point(0, 166)
        Me.CrystalReportViewer1.Name = "CrystalReportViewer1"
        Me.CrystalReportViewer1.SelectionFormula = ""
        Me.CrystalReportViewer1.Size = New System.Drawing.Size(757, 353)
        Me.CrystalReportViewer1.TabIndex = 122
        Me.CrystalReportViewer1.ViewTimeSelectionFormula = ""
        '
        'splitterFiltri
        '
        Me.splitterFiltri.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(111, Byte), Integer), CType(CType(112, Byte), Integer), CType(CType(116, Byte), Integer))
        Me.splitterFiltri.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.splitterFiltri.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.splitterFiltri.Dock = System.Windows.Forms.DockStyle.Top
        Me.splitterFiltri.ExpandableControl = Me.DG_PannelloFiltri
        Me.splitterFiltri.ExpandFillColor = System.Drawing.Color.FromArgb(CType(CType(111, Byte), Integer), CType(CType(112, Byte), Integer), CType(CType(116, Byte), Integer))
        Me.splitterFiltri.ExpandFillColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.splitterFiltri.ExpandLineColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.splitterFiltri.ExpandLineColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemText
        Me.splitterFiltri.GripDarkColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.splitterFiltri.GripDarkColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemText
        Me.splitterFiltri.GripLightColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.splitterFiltri.GripLightColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
        Me.splitterFiltri.HotBackColor = System.Drawing.Color.FromArgb(CType(CType(252, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(61, Byte), Integer))
        Me.splitterFiltri.HotBackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(184, Byte), Integer), CType(CType(94, Byte), Integer))
        Me.splitterFiltri.HotBackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemPressedBackground2
        Me.splitterFiltri.HotBackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemPressedBackground
        Me.splitterFiltri.HotExpandFillColor = System.Drawing.Color.FromArgb(CType(CType(111, Byte), Integer), CType(CType(112, Byte), Integer), CType(CType(116, Byte), Integer))
        Me.splitterFiltri.HotExpandFillColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.splitterFiltri.HotExpandLineColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.splitterFiltri.HotExpandLineColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemText
        Me.splitterFiltri.HotGripDarkColor = System.Drawing.Color.FromArgb(CType(CType(111, Byte), Integer), CType(CType(112, Byte), Integer), CType(CType(116, Byte), Integer))
        Me.splitterFiltri.HotGripDarkColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.splitterFiltri.HotGripLightColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.splitterFiltri.HotGripLightColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
        Me.splitterFiltri.Location = New System.Drawing.Point(0, 156)
        Me.splitterFiltri.MinSize = 156
        Me.splitterFiltri.Name = "splitterFiltri"
        Me.splitterFiltri.Size = New System.Drawing.Size(757, 10)
        Me.splitterFiltri.Style = DevComponents.DotNetBar.eSplitterStyle.Office2007
        Me.splitterFiltri.TabIndex = 121
        Me.splitterFiltri.TabStop = False
        '
        'DG_PannelloFiltri
        '
        Me.DG_PannelloFiltri.BackColor = System.Drawing.Color.Transparent
        Me.DG_PannelloFiltri.Dock = System.Windows.Forms.DockStyle.Top
        Me.DG_PannelloFiltri.Location = New System.Drawing.Point(0, 0)
        Me.DG_PannelloFiltri.Name = "DG_PannelloFiltri"
        Me.DG_PannelloFiltri.ReportDettaglio = False
        Me.DG_PannelloFiltri.ReportGrafico = False
        Me.DG_PannelloFiltri.ReportRiepilogo = False
        Me.DG_PannelloFiltri.Size = New System.Drawing.Size(757, 156)
        Me.DG_PannelloFiltri.TabIndex = 120
        '
        'frmReportBase
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(757, 519)
        Me.Controls.Add(Me.CrystalReportViewer1)
        Me.Controls.Add(Me.splitterFiltri)
        Me.Controls.Add(Me.DG_PannelloFiltri)
        Me.Name = "frmReportBase"
        Me.Text = "Report Base"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CrystalReportViewer1 As CrystalDecisions.Windows.Forms.CrystalReportViewer
    Friend WithEvents DG_PannelloFiltri As DG_PannelloFiltriReport
    Private WithEvents splitterFiltri As DevComponents.DotNetBar.ExpandableSplitter
End Class
