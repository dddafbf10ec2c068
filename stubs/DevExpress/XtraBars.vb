' Stand-in for the DevExpress bars CalleRa uses (DevExpress.XtraBars, .Ribbon, .Navigation,
' .FluentDesignSystem): bar items raising ItemClick, the radial menu shown as a popup menu of its
' linked items, and the inert containers the designers place.

Imports DevExpress.Utils

Namespace DevExpress.XtraBars

    Public Enum BarButtonStyle
        [Default]
        Check
    End Enum

    Public Enum BarDockStyle
        None
        Top
    End Enum

    Public Class BarItemImageOptions
        Public Property Image As Image
        Public Property LargeImage As Image
    End Class

    Public Class BarItemAppearances
        Public ReadOnly Property Normal As New AppearanceObject
    End Class

    Public Class ItemClickEventArgs
        Inherits EventArgs

        Public ReadOnly Property Item As BarItem
        Public ReadOnly Property Link As Object

        Public Sub New(item As BarItem, link As Object)
            Me.Item = item
            Me.Link = link
        End Sub
    End Class

    Public Delegate Sub ItemClickEventHandler(sender As Object, e As ItemClickEventArgs)

    ''' <summary>A command shown in bars and menus; clicking it raises ItemClick.</summary>
    Public Class BarItem
        Inherits Component

        Public Property Caption As String = ""
        Public Property Id As Integer
        Public Property Name As String = ""
        Public ReadOnly Property ImageOptions As New BarItemImageOptions
        Public ReadOnly Property ItemInMenuAppearance As New BarItemAppearances

        Public Event ItemClick As ItemClickEventHandler

        Public Sub PerformClick()
            OnClick()
            ' The link passed here is always Nothing, whether the click comes from code or from a
            ' radial menu entry, so ItemClick handlers that read e.Link get Nothing in this stub,
            ' unlike DevExpress, where it is the link that was clicked.
            RaiseEvent ItemClick(Me, New ItemClickEventArgs(Me, Nothing))
        End Sub

        Protected Overridable Sub OnClick()
        End Sub
    End Class

    Public Class BarButtonItem
        Inherits BarItem

        Public Property ButtonStyle As BarButtonStyle = BarButtonStyle.Default
        ''' <summary>Pressed state of a Check-style button; each click toggles it.</summary>
        Public Property Down As Boolean

        Protected Overrides Sub OnClick()
            If ButtonStyle = BarButtonStyle.Check Then Down = Not Down
        End Sub
    End Class

    Public Class BarItems
        Inherits ObjectModel.Collection(Of BarItem)

        Public Sub AddRange(items As BarItem())
            For Each it In items
                Add(it)
            Next
        End Sub
    End Class

    Public Class LinkPersistInfo
        Public ReadOnly Property Item As BarItem

        Public Sub New(item As BarItem)
            Me.Item = item
        End Sub
    End Class

    Public Class LinksInfo
        Inherits ObjectModel.Collection(Of LinkPersistInfo)

        Public Sub AddRange(items As LinkPersistInfo())
            For Each it In items
                Add(it)
            Next
        End Sub
    End Class

    ''' <summary>Inert docking strip (the program's bar manager has no bars).</summary>
    Public Class BarDockControl
        Inherits Control

        Public Property Manager As BarManager

        Protected Overrides ReadOnly Property DefaultSize As Size
            Get
                Return System.Drawing.Size.Empty
            End Get
        End Property
    End Class

    Public Class BarDockControls
        Inherits ObjectModel.Collection(Of BarDockControl)
    End Class

    ''' <summary>Holds the bar items of a form.</summary>
    Public Class BarManager
        Inherits Component
        Implements ISupportInitialize

        Public ReadOnly Property DockControls As New BarDockControls
        Public ReadOnly Property Items As New BarItems
        Public Property Form As Control
        Public Property MaxItemId As Integer

        Public Sub New()
        End Sub

        Public Sub New(container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraBars.Ribbon

    ''' <summary>Shows its linked items as a popup menu; choosing one raises that item's ItemClick.</summary>
    Public Class RadialMenu
        Inherits Component
        Implements ISupportInitialize

        Private _menu As ContextMenuStrip

        Public ReadOnly Property LinksPersistInfo As New LinksInfo
        Public Property Name As String = ""
        Public Property Manager As BarManager
        Public Property AutoExpand As Boolean
        ''' <summary>
        ''' BorderColor, MenuColor, SubMenuHoverColor and Glyph are only stored and never read, so
        ''' they change nothing in the popup ShowPopup builds, whereas DevExpress uses them to draw
        ''' its round menu.
        ''' </summary>
        Public Property BorderColor As Color
        Public Property MenuColor As Color
        Public Property SubMenuHoverColor As Color
        Public Property Glyph As Image

        Public Sub New()
        End Sub

        Public Sub New(container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        ''' <summary>Shows the menu at a point in screen coordinates.</summary>
        Public Sub ShowPopup(screenPoint As Point)
            If _menu IsNot Nothing Then _menu.Dispose()
            _menu = New ContextMenuStrip
            Dim owner = If(Manager IsNot Nothing, Manager.Form, Nothing)
            If owner IsNot Nothing Then _menu.RightToLeft = owner.RightToLeft
            For Each link In LinksPersistInfo
                Dim item = link.Item
                If item Is Nothing Then Continue For
                Dim mi As New ToolStripMenuItem(item.Caption, If(item.ImageOptions.Image, item.ImageOptions.LargeImage))
                Dim bb = TryCast(item, BarButtonItem)
                If bb IsNot Nothing AndAlso bb.ButtonStyle = BarButtonStyle.Check Then mi.Checked = bb.Down
                Dim look = item.ItemInMenuAppearance.Normal
                If look.Options.UseBackColor AndAlso Not look.BackColor.IsEmpty Then mi.BackColor = look.BackColor
                AddHandler mi.Click, Sub() item.PerformClick()
                _menu.Items.Add(mi)
            Next
            _menu.Show(screenPoint)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraBars.Navigation

    Public Enum ScrollBarMode
        [Default]
        Touch
    End Enum

    Public Enum AccordionControlViewType
        Standard
        HamburgerMenu
    End Enum

    ''' <summary>Inert navigation pane (the program gives it no elements).</summary>
    Public Class AccordionControl
        Inherits Panel
        Implements ISupportInitialize

        Public Property ScrollBarMode As ScrollBarMode
        Public Property ViewType As AccordionControlViewType

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraBars.FluentDesignSystem

    ''' <summary>A plain container.</summary>
    Public Class FluentDesignFormContainer
        Inherits Panel
    End Class

    ''' <summary>Inert title bar strip.</summary>
    Public Class FluentDesignFormControl
        Inherits Control
        Implements ISupportInitialize

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
