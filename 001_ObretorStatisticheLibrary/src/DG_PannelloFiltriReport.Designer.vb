<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DG_PannelloFiltriReport
    Inherits System.Windows.Forms.UserControl

    'UserControl esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata con Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DG_PannelloFiltriReport))
        Me.DG_PanelEX1 = New DevComponents.DotNetBar.PanelEx()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.CmbCodStat = New System.Windows.Forms.ComboBox()
        Me.CkbEscTasse = New System.Windows.Forms.CheckBox()
        Me.buttonX5 = New DevComponents.DotNetBar.ButtonX()
        Me.btnGrafico = New DevComponents.DotNetBar.ButtonItem()
        Me.btnDettaglio = New DevComponents.DotNetBar.ButtonItem()
        Me.btnRiepilogo = New DevComponents.DotNetBar.ButtonItem()
        Me.Chiudi = New System.Windows.Forms.Button()
        Me.txtTitoloReport = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PanelFiltri = New System.Windows.Forms.Panel()
        Me.DG_ControlloFiltro6 = New Obretor.Statistiche.Library.DG_ControlloFiltro()
        Me.DG_ControlloFiltro5 = New Obretor.Statistiche.Library.DG_ControlloFiltro()
        Me.DG_ControlloFiltro4 = New Obretor.Statistiche.Library.DG_ControlloFiltro()
        Me.DG_ControlloFiltro3 = New Obretor.Statistiche.Library.DG_ControlloFiltro()
        Me.DG_ControlloFiltro2 = New Obretor.Statistiche.Library.DG_ControlloFiltro()
        Me.DG_ControlloFiltro1 = New Obretor.Statistiche.Library.DG_ControlloFiltro()
        Me.clb_FiltriVeloci = New System.Windows.Forms.CheckedListBox()
        Me.DG_PanelEX1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.PanelFiltri.SuspendLayout()
        Me.SuspendLayout()
        '
        'DG_PanelEX1
        '
        Me.DG_PanelEX1.CanvasColor = System.Drawing.SystemColors.Control
        Me.DG_PanelEX1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.DG_PanelEX1.Controls.Add(Me.GroupBox1)
        Me.DG_PanelEX1.Controls.Add(Me.PanelFiltri)
        Me.DG_PanelEX1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DG_PanelEX1.Location = New System.Drawing.Point(0, 0)
        Me.DG_PanelEX1.Name = "DG_PanelEX1"
        Me.DG_PanelEX1.Size = New System.Drawing.Size(1280, 159)
        Me.DG_PanelEX1.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.DG_PanelEX1.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.DG_PanelEX1.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.DG_PanelEX1.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.DG_PanelEX1.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.DG_PanelEX1.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.DG_PanelEX1.Style.GradientAngle = 90
        Me.DG_PanelEX1.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.CmbCodStat)
        Me.GroupBox1.Controls.Add(Me.CkbEscTasse)
        Me.GroupBox1.Controls.Add(Me.buttonX5)
        Me.GroupBox1.Controls.Add(Me.Chiudi)
        Me.GroupBox1.Controls.Add(Me.txtTitoloReport)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(569, 1)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(708, 150)
        Me.GroupBox1.TabIndex = 125
        Me.GroupBox1.TabStop = False
        '
        'CmbCodStat
        '
        Me.CmbCodStat.FormattingEnabled = True
        Me.CmbCodStat.Items.AddRange(New Object() {"Stat", "Rag1", "Rag2", "Rag3", "Rag4"})
        Me.CmbCodStat.Location = New System.Drawing.Point(12, 89)
        Me.CmbCodStat.Name = "CmbCodStat"
        Me.CmbCodStat.Size = New System.Drawing.Size(122, 21)
        Me.CmbCodStat.TabIndex = 123
        Me.CmbCodStat.Visible = False
        '
        'CkbEscTasse
        '
        Me.CkbEscTasse.AutoSize = True
        Me.CkbEscTasse.Location = New System.Drawing.Point(141, 127)
        Me.CkbEscTasse.Name = "CkbEscTasse"
        Me.CkbEscTasse.Size = New System.Drawing.Size(92, 17)
        Me.CkbEscTasse.TabIndex = 122
        Me.CkbEscTasse.Text = "Escludi Tasse"
        Me.CkbEscTasse.UseVisualStyleBackColor = True
        '
        'buttonX5
        '
        Me.buttonX5.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.buttonX5.AutoExpandOnClick = True
        Me.buttonX5.ColorScheme.DockSiteBackColorGradientAngle = 0
        Me.buttonX5.Location = New System.Drawing.Point(9, 116)
        Me.buttonX5.Name = "buttonX5"
        Me.buttonX5.Size = New System.Drawing.Size(126, 29)
        Me.buttonX5.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnGrafico, Me.btnDettaglio, Me.btnRiepilogo})
        Me.buttonX5.TabIndex = 121
        Me.buttonX5.Text = "Visualizza Report..."
        '
        'btnGrafico
        '
        Me.btnGrafico.GlobalItem = False
        Me.btnGrafico.Image = Global.Obretor.Statistiche.Library.My.Resources.Resources.BarGraph
        Me.btnGrafico.Name = "btnGrafico"
        Me.btnGrafico.PopupWidth = 300
        Me.btnGrafico.Text = "Grafico"
        '
        'btnDettaglio
        '
        Me.btnDettaglio.GlobalItem = False
        Me.btnDettaglio.Image = Global.Obretor.Statistiche.Library.My.Resources.Resources.Notepage
        Me.btnDettaglio.Name = "btnDettaglio"
        Me.btnDettaglio.PopupWidth = 300
        Me.btnDettaglio.Text = "Dettaglio"
        '
        'btnRiepilogo
        '
        Me.btnRiepilogo.GlobalItem = False
        Me.btnRiepilogo.Image = Global.Obretor.Statistiche.Library.My.Resources.Resources.Document2
        Me.btnRiepilogo.Name = "btnRiepilogo"
        Me.btnRiepilogo.PopupWidth = 300
        Me.btnRiepilogo.Text = "Riepilogo"
        '
        'Chiudi
        '
        Me.Chiudi.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Chiudi.AutoSize = True
        Me.Chiudi.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.Chiudi.FlatAppearance.BorderSize = 0
        Me.Chiudi.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Chiudi.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Chiudi.Image = CType(resources.GetObject("Chiudi.Image"), System.Drawing.Image)
        Me.Chiudi.Location = New System.Drawing.Point(687, 0)
        Me.Chiudi.MaximumSize = New System.Drawing.Size(21, 22)
        Me.Chiudi.Name = "Chiudi"
        Me.Chiudi.Size = New System.Drawing.Size(21, 22)
        Me.Chiudi.TabIndex = 85
        Me.Chiudi.UseVisualStyleBackColor = True
        Me.Chiudi.Visible = False
        '
        'txtTitoloReport
        '
        Me.txtTitoloReport.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTitoloReport.Location = New System.Drawing.Point(9, 32)
        Me.txtTitoloReport.Multiline = True
        Me.txtTitoloReport.Name = "txtTitoloReport"
        Me.txtTitoloReport.Size = New System.Drawing.Size(693, 46)
        Me.txtTitoloReport.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(68, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Titolo Report"
        '
        'PanelFiltri
        '
        Me.PanelFiltri.Controls.Add(Me.DG_ControlloFiltro6)
        Me.PanelFiltri.Controls.Add(Me.DG_ControlloFiltro5)
        Me.PanelFiltri.Controls.Add(Me.DG_ControlloFiltro4)
        Me.PanelFiltri.Controls.Add(Me.DG_ControlloFiltro3)
        Me.PanelFiltri.Controls.Add(Me.DG_ControlloFiltro2)
        Me.PanelFiltri.Controls.Add(Me.DG_ControlloFiltro1)
        Me.PanelFiltri.Controls.Add(Me.clb_FiltriVeloci)
        Me.PanelFiltri.Location = New System.Drawing.Point(3, 6)
        Me.PanelFiltri.Name = "PanelFiltri"
        Me.PanelFiltri.Size = New System.Drawing.Size(560, 148)
        Me.PanelFiltri.TabIndex = 124
        '
        'DG_ControlloFiltro6
        '
        Me.DG_ControlloFiltro6.Location = New System.Drawing.Point(124, 123)
        Me.DG_ControlloFiltro6.Name = "DG_ControlloFiltro6"
        Me.DG_ControlloFiltro6.Size = New System.Drawing.Size(438, 22)
        Me.DG_ControlloFiltro6.TabIndex = 91
        '
        'DG_ControlloFiltro5
        '
        Me.DG_ControlloFiltro5.Location = New System.Drawing.Point(124, 99)
        Me.DG_ControlloFiltro5.Name = "DG_ControlloFiltro5"
        Me.DG_ControlloFiltro5.Size = New System.Drawing.Size(435, 22)
        Me.DG_ControlloFiltro5.TabIndex = 90
        '
        'DG_ControlloFiltro4
        '
        Me.DG_ControlloFiltro4.Location = New System.Drawing.Point(124, 75)
        Me.DG_ControlloFiltro4.Name = "DG_ControlloFiltro4"
        Me.DG_ControlloFiltro4.Size = New System.Drawing.Size(438, 22)
        Me.DG_ControlloFiltro4.TabIndex = 89
        '
        'DG_ControlloFiltro3
        '
        Me.DG_ControlloFiltro3.Location = New System.Drawing.Point(124, 51)
        Me.DG_ControlloFiltro3.Name = "DG_ControlloFiltro3"
        Me.DG_ControlloFiltro3.Size = New System.Drawing.Size(438, 22)
        Me.DG_ControlloFiltro3.TabIndex = 88
        '
        'DG_ControlloFiltro2
        '
        Me.DG_ControlloFiltro2.Location = New System.Drawing.Point(124, 27)
        Me.DG_ControlloFiltro2.Name = "DG_ControlloFiltro2"
        Me.DG_ControlloFiltro2.Size = New System.Drawing.Size(435, 22)
        Me.DG_ControlloFiltro2.TabIndex = 87
        '
        'DG_ControlloFiltro1
        '
        Me.DG_ControlloFiltro1.Location = New System.Drawing.Point(124, 3)
        Me.DG_ControlloFiltro1.Name = "DG_ControlloFiltro1"
        Me.DG_ControlloFiltro1.Size = New System.Drawing.Size(436, 22)
        Me.DG_ControlloFiltro1.TabIndex = 86
        '
        'clb_FiltriVeloci
        '
        Me.clb_FiltriVeloci.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.clb_FiltriVeloci.CheckOnClick = True
        Me.clb_FiltriVeloci.FormattingEnabled = True
        Me.clb_FiltriVeloci.Location = New System.Drawing.Point(1, 3)
        Me.clb_FiltriVeloci.Margin = New System.Windows.Forms.Padding(0)
        Me.clb_FiltriVeloci.Name = "clb_FiltriVeloci"
        Me.clb_FiltriVeloci.Size = New System.Drawing.Size(115, 137)
        Me.clb_FiltriVeloci.TabIndex = 85
        Me.clb_FiltriVeloci.ThreeDCheckBoxes = True
        '
        'DG_PannelloFiltriReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.DG_PanelEX1)
        Me.Name = "DG_PannelloFiltriReport"
        Me.Size = New System.Drawing.Size(1280, 159)
        Me.DG_PanelEX1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.PanelFiltri.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend DG_PanelEX1 As DevComponents.DotNetBar.PanelEx
    Friend PanelFiltri As System.Windows.Forms.Panel
    Friend WithEvents DG_ControlloFiltro6 As Obretor.Statistiche.Library.DG_ControlloFiltro
    Friend WithEvents DG_ControlloFiltro5 As Obretor.Statistiche.Library.DG_ControlloFiltro
    Friend WithEvents DG_ControlloFiltro4 As Obretor.Statistiche.Library.DG_ControlloFiltro
    Friend WithEvents DG_ControlloFiltro3 As Obretor.Statistiche.Library.DG_ControlloFiltro
    Friend WithEvents DG_ControlloFiltro2 As Obretor.Statistiche.Library.DG_ControlloFiltro
    Friend WithEvents DG_ControlloFiltro1 As Obretor.Statistiche.Library.DG_ControlloFiltro
    Friend WithEvents clb_FiltriVeloci As System.Windows.Forms.CheckedListBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Chiudi As System.Windows.Forms.Button
    Friend WithEvents txtTitoloReport As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents buttonX5 As DevComponents.DotNetBar.ButtonX
    Friend WithEvents btnGrafico As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnDettaglio As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnRiepilogo As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents CkbEscTasse As System.Windows.Forms.CheckBox
    Friend WithEvents CmbCodStat As System.Windows.Forms.ComboBox
End Class
