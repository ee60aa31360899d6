' Stand-in for DevComponents DotNetBar (commercial WinForms controls, not served here):
' plain WinForms controls that take the members the designers of the Library set.
Imports System.Drawing
Imports System.Windows.Forms

Namespace DevComponents.DotNetBar

    Public Enum eDotNetBarStyle
        Office2007
    End Enum

    Public Enum eColorSchemePart
        PanelBackground
        PanelBackground2
        PanelBorder
        PanelText
        ItemText
        BarBackground
        ItemPressedBackground
        ItemPressedBackground2
    End Enum

    Public Enum eBorderType
        SingleLine
    End Enum

    Public Enum eSplitterStyle
        Office2007
    End Enum

    Public Class ItemStyleColor
        Public Property ColorSchemePart As eColorSchemePart
    End Class

    Public Class ItemStyle
        Public Property Alignment As StringAlignment
        Public ReadOnly Property BackColor1 As New ItemStyleColor
        Public ReadOnly Property BackColor2 As New ItemStyleColor
        Public ReadOnly Property BorderColor As New ItemStyleColor
        Public ReadOnly Property ForeColor As New ItemStyleColor
        Public Property Border As eBorderType
        Public Property GradientAngle As Integer
    End Class

    ''' <summary>A Panel that keeps the style values it is given.</summary>
    Public Class PanelEx
        Inherits Panel
        ''' <summary>
        ''' CanvasColor, ColorSchemeStyle and Style are kept but never painted, so the panel looks
        ''' like a plain WinForms Panel, unlike DotNetBar's styled PanelEx.
        ''' </summary>
        Public Property CanvasColor As Color
        Public Property ColorSchemeStyle As eDotNetBarStyle
        Public ReadOnly Property Style As New ItemStyle
    End Class

    Public Class BaseItem
        Public Property Name As String
        Public Property Text As String
        Public Property Image As Image
        Public Property Enabled As Boolean = True
        Public Property GlobalItem As Boolean
        Public Property PopupWidth As Integer
    End Class

    Public Class ButtonItem
        Inherits BaseItem
        Public Event Click As EventHandler

        Friend Sub RaiseClick()
            RaiseEvent Click(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class ColorScheme
        Public Property DockSiteBackColorGradientAngle As Integer
    End Class

    ''' <summary>
    ''' A button that, clicked, drops down its sub-items as a menu, each with the text, image and
    ''' enabled state it has at that moment. Choosing an item raises that item's Click.
    ''' </summary>
    Public Class ButtonX
        Inherits Button
        Public ReadOnly Property SubItems As New List(Of BaseItem)
        ''' <summary>
        ''' AutoExpandOnClick is stored but ignored: OnClick below drops the menu on every click.
        ''' </summary>
        Public Property AutoExpandOnClick As Boolean
        Public ReadOnly Property ColorScheme As New ColorScheme
        Public ReadOnly Property PopupMenu As New ContextMenuStrip

        ''' <summary>
        ''' The menu is rebuilt and shown on every click, even when there are no sub-items or
        ''' AutoExpandOnClick is false, while DotNetBar's ButtonX expands its sub-items on a plain
        ''' click only when AutoExpandOnClick is set.
        ''' </summary>
        Protected Overrides Sub OnClick(e As EventArgs)
            MyBase.OnClick(e)
            PopupMenu.Items.Clear()
            For Each item As BaseItem In SubItems
                Dim menuItem As New ToolStripMenuItem(item.Text, item.Image)
                menuItem.Enabled = item.Enabled
                Dim chosen As ButtonItem = TryCast(item, ButtonItem)
                If chosen IsNot Nothing Then AddHandler menuItem.Click, Sub() chosen.RaiseClick()
                PopupMenu.Items.Add(menuItem)
            Next
            PopupMenu.Show(Me, New Point(0, Height))
        End Sub
    End Class

    Public Class ExpandedChangeEventArgs
        Inherits EventArgs
        Public ReadOnly NewExpandedValue As Boolean

        Public Sub New(newExpandedValue As Boolean)
            Me.NewExpandedValue = newExpandedValue
        End Sub
    End Class

    Public Delegate Sub ExpandChangeEventHandler(sender As Object, e As ExpandedChangeEventArgs)

    ''' <summary>
    ''' A bar that hides or shows ExpandableControl when clicked or when Expanded is set.
    ''' </summary>
    Public Class ExpandableSplitter
        Inherits Control

        Public Event ExpandedChanging As ExpandChangeEventHandler
        Public Event ExpandedChanged As ExpandChangeEventHandler

        Private _expanded As Boolean = True

        Public Property ExpandableControl As Control
        ''' <summary>
        ''' MinSize and all the colour properties below are kept but unused; this bar only toggles
        ''' visibility, and it cannot be dragged to resize the controls beside it as DotNetBar's
        ''' splitter can.
        ''' </summary>
        Public Property MinSize As Integer
        Public Property Style As eSplitterStyle
        Public Property BackColor2 As Color
        Public Property BackColor2SchemePart As eColorSchemePart
        Public Property BackColorSchemePart As eColorSchemePart
        Public Property ExpandFillColor As Color
        Public Property ExpandFillColorSchemePart As eColorSchemePart
        Public Property ExpandLineColor As Color
        Public Property ExpandLineColorSchemePart As eColorSchemePart
        Public Property GripDarkColor As Color
        Public Property GripDarkColorSchemePart As eColorSchemePart
        Public Property GripLightColor As Color
        Public Property GripLightColorSchemePart As eColorSchemePart
        Public Property HotBackColor As Color
        Public Property HotBackColor2 As Color
        Public Property HotBackColor2SchemePart As eColorSchemePart
        Public Property HotBackColorSchemePart As eColorSchemePart
        Public Property HotExpandFillColor As Color
        Public Property HotExpandFillColorSchemePart As eColorSchemePart
        Public Property HotExpandLineColor As Color
        Public Property HotExpandLineColorSchemePart As eColorSchemePart
        Public Property HotGripDarkColor As Color
        Public Property HotGripDarkColorSchemePart As eColorSchemePart
        Public Property HotGripLightColor As Color
        Public Property HotGripLightColorSchemePart As eColorSchemePart

        Public Property Expanded As Boolean
            Get
                Return _expanded
            End Get
            Set(value As Boolean)
                If value = _expanded Then Return
                Dim e As New ExpandedChangeEventArgs(value)
                RaiseEvent ExpandedChanging(Me, e)
                If ExpandableControl IsNot Nothing Then ExpandableControl.Visible = value
                _expanded = value
                RaiseEvent ExpandedChanged(Me, e)
            End Set
        End Property

        Protected Overrides Sub OnClick(e As EventArgs)
            MyBase.OnClick(e)
            Expanded = Not Expanded
        End Sub
    End Class

End Namespace
