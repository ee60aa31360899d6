<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DG_TextFiltro
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.DG_Text = New DG_TextFiltro.TestoFiltro
        Me.DG_Button = New System.Windows.Forms.Button
        Me.DG_Combo = New System.Windows.Forms.ComboBox
        Me.SuspendLayout()
        '
        'DG_Text
        '
        Me.DG_Text.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DG_Text.Location = New System.Drawing.Point(0, 0)
        Me.DG_Text.Name = "DG_Text"
        Me.DG_Text.Size = New System.Drawing.Size(123, 20)
        Me.DG_Text.TabIndex = 0
        '
        'DG_Button
        '
        Me.DG_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DG_Button.Location = New System.Drawing.Point(124, 0)
        Me.DG_Button.Name = "DG_Button"
        Me.DG_Button.Size = New System.Drawing.Size(21, 20)
        Me.DG_Button.TabIndex = 1
        Me.DG_Button.UseVisualStyleBackColor = True
        '
        'DG_Combo
        '
        Me.DG_Combo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DG_Combo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DG_Combo.FormattingEnabled = True
        Me.DG_Combo.Location = New System.Drawing.Point(0, 0)
        Me.DG_Combo.Name = "DG_Combo"
        Me.DG_Combo.Size = New System.Drawing.Size(145, 21)
        Me.DG_Combo.TabIndex = 2
        Me.DG_Combo.Visible = False
        '
        'DG_TextFiltro
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.DG_Combo)
        Me.Controls.Add(Me.DG_Button)
        Me.Controls.Add(Me.DG_Text)
        Me.Name = "DG_TextFiltro"
        Me.Size = New System.Drawing.Size(145, 21)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents DG_Text As DG_TextFiltro.TestoFiltro
    Public WithEvents DG_Button As System.Windows.Forms.Button
    Public WithEvents DG_Combo As System.Windows.Forms.ComboBox

End Class
