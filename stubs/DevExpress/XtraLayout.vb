' Stand-in for the DevExpress layout control CalleRa uses (DevExpress.XtraLayout, .Utils): places
' each item's control where the designer put it (items' Location and Size, or table cells when the
' root group is in table mode) and stretches the layout when the control is resized.

Imports DevExpress.XtraLayout.Utils

Namespace DevExpress.XtraLayout.Utils
    Public Enum LayoutMode
        Regular
        Table
    End Enum
End Namespace

Namespace DevExpress.XtraLayout

    Public Class OptionsTableLayoutItem
        Public Property ColumnIndex As Integer
        Public Property RowIndex As Integer
        Public Property ColumnSpan As Integer = 1
        Public Property RowSpan As Integer = 1
    End Class

    Public Class ColumnDefinition
        Public Property SizeType As SizeType = SizeType.Percent
        Public Property Width As Double = 100

        Public Sub New()
        End Sub

        Public Sub New(group As LayoutControlGroup, width As Double, sizeType As SizeType)
            Me.Width = width
            Me.SizeType = sizeType
        End Sub
    End Class

    Public Class RowDefinition
        Public Property SizeType As SizeType = SizeType.Percent
        Public Property Height As Double = 100

    End Class

    Public Class ColumnDefinitions
        Inherits ObjectModel.Collection(Of ColumnDefinition)

        Public Sub AddRange(items As ColumnDefinition())
            For Each it In items
                Add(it)
            Next
        End Sub
    End Class

    Public Class RowDefinitions
        Inherits ObjectModel.Collection(Of RowDefinition)

        Public Sub AddRange(items As RowDefinition())
            For Each it In items
                Add(it)
            Next
        End Sub
    End Class

    Public Class OptionsTableLayoutGroup
        Public ReadOnly Property ColumnDefinitions As New ColumnDefinitions
        Public ReadOnly Property RowDefinitions As New RowDefinitions
    End Class

    ''' <summary>A rectangle of the layout: Location and Size are in the root group's coordinates.</summary>
    Public Class BaseLayoutItem
        Inherits Component
        Implements ISupportInitialize

        Public Property Name As String = ""
        Public Property Location As Point
        Public Property Size As Size
        Public Property Text As String = ""
        Public Property TextVisible As Boolean = True
        Public Property TextLocation As DevExpress.Utils.Locations = DevExpress.Utils.Locations.Default
        Public Property TextSize As Size
        Public Property AllowHotTrack As Boolean
        Public ReadOnly Property OptionsTableLayoutItem As New OptionsTableLayoutItem

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>An item holding one control, with an optional text label beside it.</summary>
    Public Class LayoutControlItem
        Inherits BaseLayoutItem

        Public Property Control As Control
        Friend Label As Label
    End Class

    ''' <summary>Inert: keeps its place, no dragging.</summary>
    Public Class SplitterItem
        Inherits BaseLayoutItem
    End Class

    Public Class LayoutItemCollection
        Inherits ObjectModel.Collection(Of BaseLayoutItem)

        Public Sub AddRange(items As BaseLayoutItem())
            For Each it In items
                Add(it)
            Next
        End Sub
    End Class

    Public Class LayoutControlGroup
        Inherits BaseLayoutItem

        Public ReadOnly Property Items As New LayoutItemCollection
        Public Property LayoutMode As LayoutMode = LayoutMode.Regular
        Public ReadOnly Property OptionsTableLayoutGroup As New OptionsTableLayoutGroup
        Public Property EnableIndentsWithoutBorders As DevExpress.Utils.DefaultBoolean = DevExpress.Utils.DefaultBoolean.Default
        ''' <summary>
        ''' GroupBordersVisible and EnableIndentsWithoutBorders are stored here, but nothing reads
        ''' them: the stub draws no group border or caption and always keeps the fixed Indent
        ''' margin, whereas DevExpress draws a group's border and caption when GroupBordersVisible
        ''' is True.
        ''' </summary>
        Public Property GroupBordersVisible As Boolean = True
    End Class

    Public Class OptionsCustomizationForm
        ''' <summary>
        ''' These options are only stored: no customization form exists in this stub, while
        ''' DevExpress lets the user open a form at run time to rearrange the layout.
        ''' </summary>
        Public Property DesignTimeCustomizationFormPositionAndSize As Rectangle?
        Public Property ShowPropertyGrid As Boolean
    End Class

    Public Class LayoutControlOptionsView
        Public Property RightToLeftMirroringApplied As Boolean
    End Class

    ''' <summary>Lays out the controls of its Root group's items.</summary>
    Public Class LayoutControl
        Inherits Control
        Implements ISupportInitialize

        Private Const Indent As Integer = 10
        Private Const ItemPadding As Integer = 2
        Private _root As LayoutControlGroup
        Private _suspend As Integer
        Private _arranging As Boolean

        Public ReadOnly Property OptionsCustomizationForm As New OptionsCustomizationForm
        Public ReadOnly Property OptionsView As New LayoutControlOptionsView

        Public Property Root As LayoutControlGroup
            Get
                If _root Is Nothing Then _root = New LayoutControlGroup()
                Return _root
            End Get
            Set(value As LayoutControlGroup)
                _root = value
                Arrange()
            End Set
        End Property

        Public Sub BeginUpdate()
            _suspend += 1
        End Sub

        Public Sub EndUpdate()
            _suspend = Math.Max(0, _suspend - 1)
            Arrange()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            BeginUpdate()
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            EndUpdate()
        End Sub

        ''' <summary>Adds an item for the control below the existing items.</summary>
        Public Function AddItem(text As String, control As Control) As LayoutControlItem
            Dim bottom = 0
            For Each it In Root.Items
                bottom = Math.Max(bottom, it.Location.Y + it.Size.Height)
            Next
            Dim item As New LayoutControlItem With {.Name = text, .Text = text, .TextVisible = False, .Control = control,
                .Location = New Point(0, bottom), .Size = New Size(Math.Max(Root.Size.Width - 2 * Indent, 100), Math.Max(control.Height, 30) + 2 * ItemPadding)}
            Root.Items.Add(item)
            If Not Controls.Contains(control) Then Controls.Add(control)
            Arrange()
            Return item
        End Function

        Protected Overrides Sub OnLayout(e As LayoutEventArgs)
            MyBase.OnLayout(e)
            Arrange()
        End Sub

        Protected Overrides Sub OnSizeChanged(e As EventArgs)
            MyBase.OnSizeChanged(e)
            Arrange()
        End Sub

        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            Arrange()
        End Sub

        ''' <summary>Sets the bounds of every item's control (and text label) from the Root group.</summary>
        Private Sub Arrange()
            If _suspend > 0 OrElse _root Is Nothing OrElse _arranging Then Return
            Dim area As New Rectangle(Indent, Indent, ClientSize.Width - 2 * Indent, ClientSize.Height - 2 * Indent)
            If area.Width <= 0 OrElse area.Height <= 0 Then Return
            Dim rects As Dictionary(Of BaseLayoutItem, Rectangle)
            If _root.LayoutMode = LayoutMode.Table AndAlso _root.OptionsTableLayoutGroup.ColumnDefinitions.Count > 0 AndAlso _root.OptionsTableLayoutGroup.RowDefinitions.Count > 0 Then
                rects = TableRects(area)
            Else
                rects = RegularRects(area)
            End If
            _arranging = True
            Try
                ' Only the root group's direct items are placed. Controls held by the items of a
                ' nested LayoutControlGroup are never positioned here, whereas DevExpress lays out
                ' nested groups and their items as well.
                For Each kv In rects
                    Dim item = TryCast(kv.Key, LayoutControlItem)
                    If item IsNot Nothing AndAlso item.Control IsNot Nothing Then PlaceItem(item, kv.Value)
                Next
            Finally
                _arranging = False
            End Try
        End Sub

        Private Sub PlaceItem(item As LayoutControlItem, r As Rectangle)
            r.Inflate(-ItemPadding, -ItemPadding)
            If item.Control.Parent Is Nothing Then Controls.Add(item.Control)
            If item.TextVisible AndAlso Not String.IsNullOrEmpty(item.Text) Then
                If item.Label Is Nothing Then
                    item.Label = New Label With {.AutoSize = False, .TextAlign = ContentAlignment.MiddleLeft}
                    Controls.Add(item.Label)
                End If
                item.Label.Text = item.Text
                Dim w = If(item.TextSize.Width > 0, item.TextSize.Width, TextRenderer.MeasureText(item.Text, Font).Width) + 5
                w = Math.Min(w, r.Width \ 2)
                Dim onRight = item.TextLocation = DevExpress.Utils.Locations.Right OrElse RightToLeft = RightToLeft.Yes
                If onRight Then
                    item.Label.Bounds = New Rectangle(r.Right - w + 5, r.Y, w - 5, r.Height)
                    r.Width -= w
                Else
                    item.Label.Bounds = New Rectangle(r.X, r.Y, w - 5, r.Height)
                    r.X += w
                    r.Width -= w
                End If
            ElseIf item.Label IsNot Nothing Then
                item.Label.Visible = False
            End If
            ' Mono leaves out the text of a button lower than 23 pixels: such a button takes the item's padding too.
            If TypeOf item.Control Is ButtonBase AndAlso r.Height < 23 Then r.Inflate(0, Math.Min(ItemPadding, (23 - r.Height + 1) \ 2))
            ' Fixed-height editors keep their own height, centred in the item.
            If Not Grows(item.Control) AndAlso item.Control.Height < r.Height AndAlso Not TypeOf item.Control Is Panel AndAlso Not TypeOf item.Control Is ButtonBase Then
                r.Y += (r.Height - item.Control.Height) \ 2
                r.Height = item.Control.Height
            End If
            item.Control.Bounds = r
        End Sub

        Private Shared Function Grows(c As Control) As Boolean
            If TypeOf c Is ScrollableControl AndAlso Not TypeOf c Is DevExpress.XtraEditors.GroupControl Then Return True
            If TypeOf c Is TextBoxBase Then Return DirectCast(c, TextBoxBase).Multiline
            Return TypeOf c Is DevExpress.XtraGrid.GridControl OrElse TypeOf c Is DevExpress.XtraTreeList.TreeList OrElse
                TypeOf c Is ListBox OrElse TypeOf c Is DataGridView OrElse TypeOf c Is TreeView OrElse TypeOf c Is ListView
        End Function

        ''' <summary>
        ''' Maps the designed rectangles onto the current area. Along each axis the designed edges cut
        ''' the layout into bands; extra (or missing) space goes to the bands that some growing item
        ''' covers, so buttons, editors, group boxes and splitters keep their designed thickness.
        ''' </summary>
        Private Function RegularRects(area As Rectangle) As Dictionary(Of BaseLayoutItem, Rectangle)
            Dim items = _root.Items.ToList()
            Dim xs = MapAxis(items, area.Width, True)
            Dim ys = MapAxis(items, area.Height, False)
            Dim result As New Dictionary(Of BaseLayoutItem, Rectangle)
            For Each it In items
                Dim x1 = xs(it.Location.X), x2 = xs(it.Location.X + it.Size.Width)
                Dim y1 = ys(it.Location.Y), y2 = ys(it.Location.Y + it.Size.Height)
                result(it) = New Rectangle(area.X + x1, area.Y + y1, x2 - x1, y2 - y1)
            Next
            Return result
        End Function

        Private Function MapAxis(items As List(Of BaseLayoutItem), available As Integer, horizontal As Boolean) As Dictionary(Of Integer, Integer)
            Dim edges As New SortedSet(Of Integer) From {0}
            For Each it In items
                Dim p = If(horizontal, it.Location.X, it.Location.Y)
                edges.Add(p)
                edges.Add(p + If(horizontal, it.Size.Width, it.Size.Height))
            Next
            Dim e = edges.ToList()
            Dim growing As New List(Of Boolean)
            Dim total = e(e.Count - 1) - e(0)
            Dim growTotal = 0
            For i = 0 To e.Count - 2
                Dim a = e(i), b = e(i + 1), flex = False
                For Each it In items
                    Dim p = If(horizontal, it.Location.X, it.Location.Y)
                    Dim q = p + If(horizontal, it.Size.Width, it.Size.Height)
                    If p > a OrElse q < b Then Continue For
                    Dim ci = TryCast(it, LayoutControlItem)
                    If TypeOf it Is SplitterItem Then
                        flex = False
                        Exit For
                    End If
                    If ci IsNot Nothing AndAlso ci.Control IsNot Nothing AndAlso (horizontal OrElse Grows(ci.Control)) Then flex = True
                    If ci Is Nothing AndAlso Not TypeOf it Is LayoutControlGroup Then flex = True
                Next
                growing.Add(flex)
                If flex Then growTotal += b - a
            Next
            Dim extra = available - total
            Dim map As New Dictionary(Of Integer, Integer)
            Dim pos As Double = 0
            map(e(0)) = 0
            For i = 0 To e.Count - 2
                Dim len As Double = e(i + 1) - e(i)
                If growTotal > 0 Then
                    If growing(i) Then len = Math.Max(0, len + extra * len / growTotal)
                ElseIf total > 0 Then
                    len = Math.Max(0, len + extra * len / total)
                End If
                pos += len
                map(e(i + 1)) = CInt(Math.Round(pos))
            Next
            Return map
        End Function

        Private Function TableRects(area As Rectangle) As Dictionary(Of BaseLayoutItem, Rectangle)
            Dim opt = _root.OptionsTableLayoutGroup
            Dim cols = Sizes(opt.ColumnDefinitions.Select(Function(c) Tuple.Create(c.SizeType, c.Width)).ToList(), area.Width)
            Dim rows = Sizes(opt.RowDefinitions.Select(Function(r) Tuple.Create(r.SizeType, r.Height)).ToList(), area.Height)
            Dim result As New Dictionary(Of BaseLayoutItem, Rectangle)
            For Each it In _root.Items
                Dim t = it.OptionsTableLayoutItem
                Dim c0 = Math.Min(Math.Max(t.ColumnIndex, 0), cols.Count - 1), r0 = Math.Min(Math.Max(t.RowIndex, 0), rows.Count - 1)
                Dim c1 = Math.Min(c0 + Math.Max(t.ColumnSpan, 1), cols.Count), r1 = Math.Min(r0 + Math.Max(t.RowSpan, 1), rows.Count)
                Dim x = area.X + cols.Take(c0).Sum(), y = area.Y + rows.Take(r0).Sum()
                result(it) = New Rectangle(x, y, cols.Skip(c0).Take(c1 - c0).Sum(), rows.Skip(r0).Take(r1 - r0).Sum())
            Next
            Return result
        End Function

        ''' <summary>Absolute sizes are kept; the rest is shared by percent and auto-size entries by their values.</summary>
        Private Shared Function Sizes(defs As List(Of Tuple(Of SizeType, Double)), available As Integer) As List(Of Integer)
            Dim fixedSum = defs.Where(Function(d) d.Item1 = SizeType.Absolute).Sum(Function(d) d.Item2)
            ' AutoSize entries are counted with Percent ones, so they get a share of the remaining
            ' space in proportion to their value. In DevExpress, an AutoSize row or column takes
            ' the size of its content instead.
            Dim flexSum = defs.Where(Function(d) d.Item1 <> SizeType.Absolute).Sum(Function(d) d.Item2)
            Dim rest = Math.Max(0, available - fixedSum)
            Return defs.Select(Function(d) CInt(If(d.Item1 = SizeType.Absolute, d.Item2, If(flexSum > 0, rest * d.Item2 / flexSum, 0)))).ToList()
        End Function
    End Class

End Namespace
