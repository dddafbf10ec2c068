' Stand-in for the DevExpress tree list CalleRa uses (DevExpress.XtraTreeList, .Nodes, .Columns):
' nodes holding one value per column, shown in an owner-drawn TreeView (the visible columns' values
' side by side, coloured through GetCustomNodeCellStyle), with images, focus and its event.

Imports DevExpress.Utils
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraTreeList.Nodes

Namespace DevExpress.XtraTreeList.Columns

    Public Class TreeListOptionsColumn
        ''' <summary>
        ''' No cell can be edited in this stub, so ReadOnly has no effect. DevExpress's tree list
        ''' edits cells in place unless the column or the control forbids it.
        ''' </summary>
        Public Property [ReadOnly] As Boolean
    End Class

    Public Class TreeListColumn
        Inherits Component

        Public Property Name As String = ""
        Public Property Caption As String = ""
        Public Property FieldName As String = ""
        ''' <summary>
        ''' Visible and VisibleIndex are independent here: a column with a VisibleIndex of 0 or more
        ''' stays hidden unless Visible is set. In DevExpress, setting VisibleIndex to a
        ''' non-negative value shows the column, and -1 hides it.
        ''' </summary>
        Public Property Visible As Boolean
        Public Property VisibleIndex As Integer = -1
        Public ReadOnly Property OptionsColumn As New TreeListOptionsColumn
    End Class

    Public Class TreeListColumnCollection
        Inherits ObjectModel.Collection(Of TreeListColumn)

        Default Public Overloads ReadOnly Property Item(fieldName As String) As TreeListColumn
            Get
                Dim c = Me.FirstOrDefault(Function(x) String.Equals(x.FieldName, fieldName, StringComparison.OrdinalIgnoreCase))
                ' Falling back to a column whose Name matches goes beyond DevExpress, whose string
                ' indexer looks a column up by field name only.
                Return If(c, Me.FirstOrDefault(Function(x) String.Equals(x.Name, fieldName, StringComparison.OrdinalIgnoreCase)))
            End Get
        End Property

        Public Sub AddRange(columns As TreeListColumn())
            For Each c In columns
                Add(c)
            Next
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraTreeList.Nodes

    ''' <summary>The child nodes of a node (or the top-level nodes); they are kept in step with the TreeView's nodes.</summary>
    Public Class TreeListNodes
        Inherits ObjectModel.Collection(Of TreeListNode)

        Friend ReadOnly Parent As TreeListNode
        Private ReadOnly _viewNodes As Func(Of TreeNodeCollection)

        Friend Sub New(parent As TreeListNode, viewNodes As Func(Of TreeNodeCollection))
            Me.Parent = parent
            _viewNodes = viewNodes
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As TreeListNode)
            MyBase.InsertItem(index, item)
            item.Collection = Me
            _viewNodes().Insert(index, item.ViewNode)
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            Me(index).Collection = Nothing
            Me(index).ViewNode.Remove()
            MyBase.RemoveItem(index)
        End Sub

        Protected Overrides Sub ClearItems()
            For i = Count - 1 To 0 Step -1
                RemoveItem(i)
            Next
        End Sub
    End Class

    ''' <summary>A node: one value per column of its tree list, child nodes and images.</summary>
    Public Class TreeListNode
        Private ReadOnly _values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Private _imageIndex As Integer = -1
        Private _selectImageIndex As Integer = -1
        Private _stateImageIndex As Integer = -1
        Friend ReadOnly ViewNode As New TreeNode
        Friend Collection As TreeListNodes

        Public ReadOnly Property Id As Integer
        Public ReadOnly Property TreeList As TreeList
        Public ReadOnly Property Nodes As TreeListNodes

        Friend Sub New(owner As TreeList, id As Integer)
            TreeList = owner
            Me.Id = id
            Nodes = New TreeListNodes(Me, Function() ViewNode.Nodes)
            ViewNode.Tag = Me
        End Sub

        Public ReadOnly Property ParentNode As TreeListNode
            Get
                Return If(Collection Is Nothing, Nothing, Collection.Parent)
            End Get
        End Property

        Public Property ImageIndex As Integer
            Get
                Return _imageIndex
            End Get
            Set(value As Integer)
                _imageIndex = value
                TreeList.UpdateImages(Me)
            End Set
        End Property

        Public Property SelectImageIndex As Integer
            Get
                Return _selectImageIndex
            End Get
            Set(value As Integer)
                _selectImageIndex = value
                TreeList.UpdateImages(Me)
            End Set
        End Property

        Public Property StateImageIndex As Integer
            Get
                Return _stateImageIndex
            End Get
            Set(value As Integer)
                _stateImageIndex = value
                TreeList.UpdateImages(Me)
            End Set
        End Property

        Private Function FieldOf(column As Object) As String
            If TypeOf column Is TreeListColumn Then Return DirectCast(column, TreeListColumn).FieldName
            If TypeOf column Is String Then
                Dim c = TreeList.Columns(CStr(column))
                Return If(c Is Nothing, CStr(column), c.FieldName)
            End If
            Dim i = Convert.ToInt32(column)
            Return If(i >= 0 AndAlso i < TreeList.Columns.Count, TreeList.Columns(i).FieldName, Nothing)
        End Function

        ''' <summary>The value for a column (a TreeListColumn, its FieldName or its index); Nothing if none was set.</summary>
        Public Function GetValue(column As Object) As Object
            Dim f = FieldOf(column)
            Dim v As Object = Nothing
            If f IsNot Nothing Then _values.TryGetValue(f, v)
            Return v
        End Function

        Public Sub SetValue(column As Object, value As Object)
            Dim f = FieldOf(column)
            If f Is Nothing Then Return
            _values(f) = value
            TreeList.UpdateText(Me)
        End Sub

        Public Function GetDisplayText(column As Object) As String
            Dim v = GetValue(column)
            Return If(v Is Nothing OrElse TypeOf v Is DBNull, "", v.ToString())
        End Function

        Friend Function Values() As Object()
            Return TreeList.Columns.Select(Function(c) GetValue(c)).ToArray()
        End Function

        Public Sub Remove()
            If Collection IsNot Nothing Then Collection.Remove(Me)
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraTreeList

    Public Class FocusedNodeChangedEventArgs
        Inherits EventArgs

        Public ReadOnly Property Node As TreeListNode
        Public ReadOnly Property OldNode As TreeListNode

        Public Sub New(oldNode As TreeListNode, node As TreeListNode)
            Me.OldNode = oldNode
            Me.Node = node
        End Sub
    End Class

    Public Class GetCustomNodeCellStyleEventArgs
        Inherits EventArgs

        Public ReadOnly Property Node As TreeListNode
        Public ReadOnly Property Column As TreeListColumn
        Public ReadOnly Property Appearance As New AppearanceObject

        Public Sub New(node As TreeListNode, column As TreeListColumn)
            Me.Node = node
            Me.Column = column
        End Sub
    End Class

    ''' <summary>A tree of nodes showing the visible columns' values, with a caption line of the column captions.</summary>
    Public Class TreeList
        Inherits Control
        Implements ISupportInitialize

        Friend ReadOnly View As New TreeView With {.Dock = DockStyle.Fill, .HideSelection = False, .DrawMode = TreeViewDrawMode.OwnerDrawText, .FullRowSelect = True}
        Private ReadOnly _header As New Label With {.Dock = DockStyle.Top, .Height = 20, .TextAlign = ContentAlignment.MiddleLeft, .BorderStyle = BorderStyle.FixedSingle}
        Private _nextId As Integer
        Private _focused As TreeListNode
        Private _selectImages, _stateImages As Object

        Public ReadOnly Property Columns As New TreeListColumnCollection
        Public ReadOnly Property Nodes As TreeListNodes

        Public Event FocusedNodeChanged(sender As Object, e As FocusedNodeChangedEventArgs)
        Public Event GetCustomNodeCellStyle(sender As Object, e As GetCustomNodeCellStyleEventArgs)

        Public Sub New()
            Nodes = New TreeListNodes(Nothing, Function() View.Nodes)
            Controls.Add(View)
            Controls.Add(_header)
            AddHandler View.AfterSelect, AddressOf OnAfterSelect
            AddHandler View.DrawNode, AddressOf OnDrawNode
        End Sub

        Protected Overrides ReadOnly Property DefaultSize As Size
            Get
                Return New Size(200, 200)
            End Get
        End Property

        Protected Overrides Sub OnRightToLeftChanged(e As EventArgs)
            MyBase.OnRightToLeftChanged(e)
            _header.TextAlign = If(RightToLeft = RightToLeft.Yes, ContentAlignment.MiddleRight, ContentAlignment.MiddleLeft)
        End Sub

        Private Function VisibleColumns() As List(Of TreeListColumn)
            Return Columns.Where(Function(c) c.Visible).OrderBy(Function(c) If(c.VisibleIndex < 0, Integer.MaxValue, c.VisibleIndex)).ToList()
        End Function

        ''' <summary>The image list for the nodes' ImageIndex/SelectImageIndex (an ImageList).</summary>
        Public Property SelectImageList As Object
            Get
                Return _selectImages
            End Get
            Set(value As Object)
                _selectImages = value
                ' Only a WinForms ImageList is used; any other image collection gives the view no
                ' images. DevExpress also accepts its own image collections here.
                View.ImageList = TryCast(If(value, _stateImages), ImageList)
            End Set
        End Property

        ''' <summary>The image list for the nodes' StateImageIndex, used when there is no SelectImageList.</summary>
        Public Property StateImageList As Object
            Get
                Return _stateImages
            End Get
            Set(value As Object)
                _stateImages = value
                View.ImageList = TryCast(If(_selectImages, value), ImageList)
            End Set
        End Property

        Friend Sub UpdateImages(node As TreeListNode)
            ' The TreeView shows one image per node, so a node gets either its select image or its
            ' state image. DevExpress shows the state image beside the select image when both
            ' lists are set.
            Dim useState = _selectImages Is Nothing AndAlso _stateImages IsNot Nothing
            Dim normal = If(useState, node.StateImageIndex, node.ImageIndex)
            Dim selected = If(useState, node.StateImageIndex, If(node.SelectImageIndex >= 0, node.SelectImageIndex, node.ImageIndex))
            node.ViewNode.ImageIndex = normal
            node.ViewNode.SelectedImageIndex = selected
        End Sub

        Friend Sub UpdateText(node As TreeListNode)
            Dim text = String.Join("   ", VisibleColumns().Select(Function(c) node.GetDisplayText(c)).Where(Function(s) s <> ""))
            node.ViewNode.Text = text.Replace(vbCrLf, " ").Replace(vbLf, " ")
        End Sub

        Public Function AppendNode(nodeData As Object, parentNodeId As Integer) As TreeListNode
            Return AppendNode(nodeData, FindNodeByID(parentNodeId))
        End Function

        ''' <summary>Adds a node under parentNode (at the top level when Nothing); an array of nodeData gives the columns' values in order.</summary>
        Public Function AppendNode(nodeData As Object, parentNode As TreeListNode) As TreeListNode
            Dim node As New TreeListNode(Me, _nextId)
            _nextId += 1
            Dim arr = TryCast(nodeData, Object())
            If arr IsNot Nothing Then
                For i = 0 To Math.Min(arr.Length, Columns.Count) - 1
                    node.SetValue(i, arr(i))
                Next
            End If
            Dim target = If(parentNode Is Nothing, Nodes, parentNode.Nodes)
            target.Add(node)
            UpdateImages(node)
            UpdateText(node)
            Return node
        End Function

        Private Function FindNodeByID(id As Integer) As TreeListNode
            Dim stack As New Stack(Of TreeListNode)(Nodes)
            While stack.Count > 0
                Dim n = stack.Pop()
                If n.Id = id Then Return n
                For Each c In n.Nodes
                    stack.Push(c)
                Next
            End While
            Return Nothing
        End Function

        Public Function GetDataRecordByNode(node As TreeListNode) As Object
            Return If(node Is Nothing, Nothing, node.Values())
        End Function

        Public Property FocusedNode As TreeListNode
            Get
                Return _focused
            End Get
            Set(value As TreeListNode)
                View.SelectedNode = If(value Is Nothing, Nothing, value.ViewNode)
                If value Is Nothing Then ChangeFocus(Nothing)
            End Set
        End Property

        Public Sub ClearNodes()
            Nodes.Clear()
            ChangeFocus(Nothing)
        End Sub

        Public Sub BeginDelete()
            View.BeginUpdate()
        End Sub

        Public Sub EndDelete()
            View.EndUpdate()
            If _focused IsNot Nothing AndAlso _focused.ViewNode.TreeView Is Nothing Then ChangeFocus(TryCast(If(View.SelectedNode Is Nothing, Nothing, View.SelectedNode.Tag), TreeListNode))
        End Sub

        Private Sub OnAfterSelect(sender As Object, e As TreeViewEventArgs)
            ChangeFocus(TryCast(If(e.Node Is Nothing, Nothing, e.Node.Tag), TreeListNode))
        End Sub

        Private Sub ChangeFocus(node As TreeListNode)
            If node Is _focused Then Return
            Dim old = _focused
            _focused = node
            RaiseEvent FocusedNodeChanged(Me, New FocusedNodeChangedEventArgs(old, node))
        End Sub

        ''' <summary>Draws each visible column's value in turn, in the colours GetCustomNodeCellStyle gives it.</summary>
        Private Sub OnDrawNode(sender As Object, e As DrawTreeNodeEventArgs)
            Dim node = TryCast(e.Node.Tag, TreeListNode)
            If node Is Nothing OrElse e.Bounds.Width <= 0 Then
                e.DrawDefault = True
                Return
            End If
            Dim selected = (e.State And TreeNodeStates.Selected) <> 0
            Dim bounds = New Rectangle(e.Bounds.X, e.Bounds.Y, Math.Max(e.Bounds.Width, View.ClientSize.Width - e.Bounds.X), e.Bounds.Height)
            Using back As New SolidBrush(If(selected, SystemColors.Highlight, View.BackColor))
                e.Graphics.FillRectangle(back, bounds)
            End Using
            Dim x = bounds.X + 2
            For Each c In VisibleColumns()
                Dim text = node.GetDisplayText(c).Replace(vbCrLf, " ").Replace(vbLf, " ")
                If text = "" Then Continue For
                Dim args As New GetCustomNodeCellStyleEventArgs(node, c)
                RaiseEvent GetCustomNodeCellStyle(Me, args)
                ' Only BackColor, ForeColor and FontStyleDelta of the appearance are applied.
                ' DevExpress also honours its other settings, such as a second back colour for
                ' gradients and text alignment.
                Dim a = args.Appearance
                Using f As New Font(View.Font, View.Font.Style Or a.FontStyleDelta)
                    Dim sz = TextRenderer.MeasureText(e.Graphics, text, f, System.Drawing.Size.Empty, TextFormatFlags.NoPadding)
                    ' Each cell is exactly as wide as its text, so the values of different rows do
                    ' not line up under their captions as they do in DevExpress's column layout.
                    Dim cell As New Rectangle(x, bounds.Y, sz.Width + 4, bounds.Height)
                    If Not a.BackColor.IsEmpty AndAlso Not selected Then
                        Using b As New SolidBrush(a.BackColor)
                            e.Graphics.FillRectangle(b, cell)
                        End Using
                    End If
                    Dim fore = If(selected, SystemColors.HighlightText, If(a.ForeColor.IsEmpty, View.ForeColor, a.ForeColor))
                    TextRenderer.DrawText(e.Graphics, text, f, cell, fore, TextFormatFlags.VerticalCenter Or TextFormatFlags.Left Or TextFormatFlags.NoPadding)
                    x += cell.Width + 8
                End Using
            Next
        End Sub

        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            _header.Text = String.Join("  |  ", VisibleColumns().Select(Function(c) c.Caption).Where(Function(t) t <> ""))
            _header.Visible = _header.Text <> ""
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            _header.Text = String.Join("  |  ", VisibleColumns().Select(Function(c) c.Caption).Where(Function(t) t <> ""))
            _header.Visible = _header.Text <> ""
        End Sub
    End Class

End Namespace
