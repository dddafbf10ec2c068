' Stand-in for the DevExpress grid view CalleRa uses (DevExpress.XtraGrid.Views.Grid.GridView):
' binds its GridControl's DataGridView to the data source through a DataView of its own (so the
' grid's sorting leaves the source's order alone), and maps row handles (the row's place in the
' view) to list-source rows (its place in the data source).

Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Localization
Imports DevExpress.XtraGrid.Views.Base

Namespace DevExpress.XtraGrid.Views.Grid

    Public Enum GridEditingMode
        [Default]
        Inplace
        EditForm
        EditFormInplace
        EditFormInplaceHideCurrentRow
    End Enum

    Public Class GridOptionsBehavior
        Public Property AllowAddRows As DefaultBoolean = DefaultBoolean.Default
        Public Property AllowDeleteRows As DefaultBoolean = DefaultBoolean.Default
        Public Property AutoSelectAllInEditor As Boolean = True
        Public Property AutoExpandAllGroups As Boolean
        Public Property EditingMode As GridEditingMode = GridEditingMode.Default
        Public Property Editable As Boolean = True
        Public Property [ReadOnly] As Boolean
        Public Property FocusLeaveOnTab As Boolean
    End Class

    Public Class GridOptionsEditForm
        Public Property EditFormColumnCount As Integer = 3
        Public Property ShowOnDoubleClick As DefaultBoolean = DefaultBoolean.Default
    End Class

    Public Class GridOptionsView
        Public Property ShowAutoFilterRow As Boolean
        Public Property ShowGroupPanel As Boolean = True
        Public Property ShowFilterPanelMode As ShowFilterPanelMode
        Public Property AllowHtmlDrawHeaders As Boolean
        Public Property ColumnAutoWidth As Boolean = True
        Public Property EnableAppearanceEvenRow As Boolean
        Public Property EnableAppearanceOddRow As Boolean
        Public Property RowAutoHeight As Boolean
        Public Property ShowPreviewRowLines As DefaultBoolean = DefaultBoolean.Default
    End Class

    Public Class GridOptionsCustomization
        Public Property AllowFilter As Boolean = True
        Public Property AllowRowSizing As Boolean
    End Class

    Public Class GridOptionsDetail
        Public Property AllowOnlyOneMasterRowExpanded As Boolean
    End Class

    Public Class GridOptionsFilter
        Public Property UseNewCustomFilterDialog As Boolean
    End Class

    Public Class GridOptionsFind
        Public Property AlwaysVisible As Boolean
        Public Property FindNullPrompt As String = ""
    End Class

    Public Class GridOptionsSelection
        Private _multi As Boolean
        Friend Owner As GridView

        Public Property MultiSelect As Boolean
            Get
                Return _multi
            End Get
            Set(value As Boolean)
                _multi = value
                If Owner IsNot Nothing Then Owner.ApplySelectionMode()
            End Set
        End Property
    End Class

    Public Class RowClickEventArgs
        Inherits MouseEventArgs

        Public ReadOnly Property RowHandle As Integer

        Public Sub New(button As MouseButtons, clicks As Integer, x As Integer, y As Integer, rowHandle As Integer)
            MyBase.New(button, clicks, x, y, 0)
            Me.RowHandle = rowHandle
        End Sub
    End Class

    ''' <summary>A table view of the data source's rows in the designer's columns.</summary>
    Public Class GridView
        Inherits BaseView

        Private Const Invalid As Integer = Integer.MinValue
        Private _dgv As GridHost
        Private _srcView As DataView      ' the data source's own view (list-source order)
        Private _list As IList            ' what the grid shows: a DataView of our own, or the source list
        Private _focused As Integer = Invalid
        Private _binding As Boolean
        Private _columnsDirty As Boolean
        Private _dirty As Object          ' the row (DataRow or list item) edited since it was entered
        Private _sourceIndex As Dictionary(Of DataRow, Integer)
        Private _handles As Dictionary(Of DataRow, Integer)
        Private _lookup As ComboBox
        Private _lookupRow, _lookupCol As Integer

        Public ReadOnly Property Columns As GridColumnCollection
        Public ReadOnly Property OptionsBehavior As New GridOptionsBehavior
        Public ReadOnly Property OptionsEditForm As New GridOptionsEditForm
        Public ReadOnly Property OptionsView As New GridOptionsView
        Public ReadOnly Property OptionsCustomization As New GridOptionsCustomization
        Public ReadOnly Property OptionsDetail As New GridOptionsDetail
        Public ReadOnly Property OptionsFilter As New GridOptionsFilter
        Public ReadOnly Property OptionsFind As New GridOptionsFind
        Public ReadOnly Property OptionsSelection As New GridOptionsSelection
        Public ReadOnly Property GroupSummary As New GridGroupSummaryItemCollection
        Public ReadOnly Property SortInfo As New GridColumnSortInfoCollection
        Public Property HorzScrollVisibility As ScrollVisibility = ScrollVisibility.Auto
        Public Property GroupPanelText As String = ""

        Public Event RowClick(sender As Object, e As RowClickEventArgs)
        Public Event DoubleClick As EventHandler
        Public Event FocusedRowChanged(sender As Object, e As FocusedRowChangedEventArgs)
        Public Event CustomUnboundColumnData(sender As Object, e As CustomColumnDataEventArgs)
        ''' <summary>Raised once an edited row is committed: when the user leaves it, or the grid, or by UpdateCurrentRow.</summary>
        Public Event RowUpdated(sender As Object, e As RowObjectEventArgs)

        Public Sub New()
            Columns = New GridColumnCollection(Me)
            OptionsSelection.Owner = Me
        End Sub

        Public Sub New(container As IContainer)
            Me.New()
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        ' ---- binding ----

        Protected Overrides Sub OnGridControlChanged()
            If GridControl Is Nothing Then Return
            _dgv = GridControl.Grid
            AddHandler _dgv.CellFormatting, AddressOf OnCellFormatting
            AddHandler _dgv.CellPainting, AddressOf OnCellPainting
            AddHandler _dgv.CellMouseClick, AddressOf OnCellMouseClick
            AddHandler _dgv.CellMouseDoubleClick, AddressOf OnCellMouseDoubleClick
            AddHandler _dgv.CurrentCellChanged, AddressOf OnCurrentCellChanged
            AddHandler _dgv.CellValueChanged, AddressOf OnCellValueChanged
            AddHandler _dgv.CurrentCellDirtyStateChanged, AddressOf OnDirtyStateChanged
            AddHandler _dgv.CellBeginEdit, AddressOf OnCellBeginEdit
            AddHandler _dgv.HeaderRightClick, AddressOf OnHeaderRightClick
            AddHandler _dgv.Leave, Sub() If Not _lookupFocused() Then UpdateCurrentRow()
            AddHandler _dgv.Scroll, Sub() HideLookup()
            AddHandler _dgv.DataError, Sub(s, e) e.ThrowException = False
            AddHandler _dgv.HandleCreated, Sub() ApplyColumns()
            AddHandler _dgv.SizeChanged, Sub() ScrollToStart()
            AddHandler _dgv.DataBindingComplete, Sub() ScrollToStart()
            Bind()
        End Sub

        Public Overrides Sub EndInit()
            MyBase.EndInit()
            Bind()
        End Sub

        Friend Sub Bind()
            If _dgv Is Nothing OrElse _initializing OrElse GridControl.Initializing Then Return
            HideLookup()
            Dim src = Resolve(GridControl.DataSource, GridControl.DataMember)
            If _list IsNot Nothing AndAlso TypeOf _list Is DataView Then RemoveHandler DirectCast(_list, DataView).ListChanged, AddressOf OnListChanged
            If _srcView IsNot Nothing Then RemoveHandler _srcView.ListChanged, AddressOf OnListChanged
            _srcView = TryCast(src, DataView)
            _dirty = Nothing
            If _srcView IsNot Nothing Then
                Dim own As New DataView(_srcView.Table, _srcView.RowFilter, InitialSort(_srcView), _srcView.RowStateFilter)
                AddHandler own.ListChanged, AddressOf OnListChanged
                AddHandler _srcView.ListChanged, AddressOf OnListChanged
                _list = own
            Else
                _list = TryCast(src, IList)
            End If
            ClearCaches()
            _binding = True
            Try
                _dgv.DataSource = Nothing
                BuildColumns()
                _dgv.DataSource = _list
            Finally
                _binding = False
            End Try
            Dim h = If(_dgv.CurrentCell IsNot Nothing, _dgv.CurrentCell.RowIndex, If(DataRowCount > 0, 0, Invalid))
            ChangeFocus(h)
        End Sub

        Private Function InitialSort(src As DataView) As String
            Dim parts As New List(Of String)
            For Each s In SortInfo
                If s.Column IsNot Nothing AndAlso s.SortOrder <> DevExpress.Data.ColumnSortOrder.None AndAlso src.Table.Columns.Contains(s.Column.FieldName) Then
                    parts.Add("[" & s.Column.FieldName & "]" & If(s.SortOrder = DevExpress.Data.ColumnSortOrder.Descending, " DESC", " ASC"))
                End If
            Next
            Return If(parts.Count > 0, String.Join(", ", parts), src.Sort)
        End Function

        Private Shared Function Resolve(ds As Object, member As String) As Object
            If ds Is Nothing Then Return Nothing
            If TypeOf ds Is DevExpress.DataAccess.Sql.SqlDataSource Then
                Dim t = DirectCast(ds, DevExpress.DataAccess.Sql.SqlDataSource).ResultTable(member)
                Return If(t Is Nothing, Nothing, t.DefaultView)
            End If
            If TypeOf ds Is DataSet Then
                Dim s = DirectCast(ds, DataSet)
                Dim t = If(Not String.IsNullOrEmpty(member) AndAlso s.Tables.Contains(member), s.Tables(member), If(s.Tables.Count > 0, s.Tables(0), Nothing))
                Return If(t Is Nothing, Nothing, t.DefaultView)
            End If
            If TypeOf ds Is DataTable Then Return DirectCast(ds, DataTable).DefaultView
            If TypeOf ds Is DataView Then Return ds
            If TypeOf ds Is BindingSource Then Return Resolve(DirectCast(ds, BindingSource).List, "")
            If TypeOf ds Is IListSource Then Return Resolve(DirectCast(ds, IListSource).GetList(), "")
            Return TryCast(ds, IList)
        End Function

        Public Overrides Sub RefreshData()
            If _dgv Is Nothing Then Return
            Dim src = Resolve(GridControl.DataSource, GridControl.DataMember)
            Dim same = If(TypeOf src Is DataView, src Is _srcView, _srcView Is Nothing AndAlso src Is _list)
            If Not same Then
                Bind()
            Else
                ClearCaches()
                _dgv.Invalidate()
            End If
        End Sub

        Private Sub OnListChanged(sender As Object, e As ListChangedEventArgs)
            ClearCaches()
            If _dgv IsNot Nothing Then _dgv.Invalidate()
        End Sub

        Private Sub ClearCaches()
            _sourceIndex = Nothing
            _handles = Nothing
        End Sub

        ' ---- columns ----

        Friend Sub ColumnsChanged()
            If _columnsDirty Then Return
            _columnsDirty = True
            If _dgv IsNot Nothing AndAlso _dgv.IsHandleCreated AndAlso Not _initializing Then _dgv.BeginInvoke(New MethodInvoker(AddressOf ApplyColumns))
        End Sub

        Private Sub ApplyColumns()
            If _columnsDirty AndAlso Not _initializing AndAlso _dgv IsNot Nothing Then BuildColumns()
        End Sub

        ''' <summary>Moves a column to a visible position (-1 hides it) and numbers the visible columns again.</summary>
        Friend Sub MoveColumn(col As GridColumn, index As Integer)
            Dim order = Columns.Where(Function(c) c IsNot col AndAlso c.Visible).OrderBy(Function(c) If(c.VisibleIndex < 0, Integer.MaxValue, c.VisibleIndex)).ToList()
            If index >= 0 Then order.Insert(Math.Min(index, order.Count), col) Else col.SetPosition(False, -1)
            For i = 0 To order.Count - 1
                order(i).SetPosition(True, i)
            Next
        End Sub

        Private ReadOnly Property Table As DataTable
            Get
                Return If(_srcView Is Nothing, Nothing, _srcView.Table)
            End Get
        End Property

        Private Function IsBound(c As GridColumn) As Boolean
            Return Not c.IsUnbound AndAlso Table IsNot Nothing AndAlso Table.Columns.Contains(c.FieldName)
        End Function

        Private ReadOnly Property ViewEditable As Boolean
            Get
                Return OptionsBehavior.Editable AndAlso Not OptionsBehavior.ReadOnly
            End Get
        End Property

        Private Function CanEdit(c As GridColumn) As Boolean
            Return ViewEditable AndAlso IsBound(c) AndAlso c.OptionsColumn.AllowEdit AndAlso Not c.OptionsColumn.ReadOnly
        End Function

        Private Sub BuildColumns()
            _columnsDirty = False
            HideLookup()
            Dim rtl = GridControl.RightToLeft = RightToLeft.Yes
            ' The columns are rebuilt unbound: a column added to a bound grid here makes it rebind and
            ' repaint at once with the old scroll offset, which fails.
            Dim bound = _binding
            Dim ds = _dgv.DataSource
            Dim focus = _focused
            _binding = True
            Try
                _dgv.HorizontalScrollingOffset = 0
            Catch ex As ArgumentException
            End Try
            If ds IsNot Nothing Then _dgv.DataSource = Nothing
            _dgv.ReadOnly = Not ViewEditable
            _dgv.Columns.Clear()
            _dgv.AutoSizeColumnsMode = If(OptionsView.ColumnAutoWidth, DataGridViewAutoSizeColumnsMode.Fill, DataGridViewAutoSizeColumnsMode.None)
            Dim shown = Columns.Where(Function(c) c.Visible).OrderBy(Function(c) If(c.VisibleIndex < 0, Integer.MaxValue, c.VisibleIndex)).ToList()
            ' The grid here does not mirror itself for right-to-left, so the columns are added from the right.
            If rtl Then shown.Reverse()
            For Each c In shown
                Dim isField = IsBound(c)
                Dim dc As DataGridViewColumn
                If isField AndAlso c.ColumnEdit Is Nothing AndAlso Table.Columns(c.FieldName).DataType Is GetType(Boolean) Then
                    dc = New DataGridViewCheckBoxColumn()
                Else
                    dc = New DataGridViewTextBoxColumn()
                End If
                If isField Then dc.DataPropertyName = Table.Columns(c.FieldName).ColumnName
                dc.Name = If(c.Name <> "", c.Name, c.FieldName)
                dc.HeaderText = If(c.Caption <> "", c.Caption, c.FieldName)
                dc.Tag = c
                dc.MinimumWidth = Math.Max(2, c.MinWidth)
                dc.Width = Math.Max(dc.MinimumWidth, c.Width)
                dc.FillWeight = Math.Max(1, c.Width)
                dc.SortMode = If(isField AndAlso TypeOf _list Is DataView AndAlso c.OptionsColumn.AllowSort <> DefaultBoolean.False, DataGridViewColumnSortMode.Automatic, DataGridViewColumnSortMode.NotSortable)
                _dgv.Columns.Add(dc)
                dc.ReadOnly = Not CanEdit(c)
            Next
            If ds IsNot Nothing Then _dgv.DataSource = ds
            If IsValidRowHandle(focus) AndAlso focus < _dgv.Rows.Count AndAlso _dgv.Columns.Count > 0 Then _dgv.CurrentCell = _dgv.Rows(focus).Cells(If(rtl, _dgv.Columns.Count - 1, 0))
            _binding = bound
            ApplySelectionMode()
            ScrollToStart()
        End Sub

        ''' <summary>Right to left, the first columns are on the right: show that end when the columns are wider than the grid.</summary>
        Private Sub ScrollToStart()
            If GridControl.RightToLeft <> RightToLeft.Yes OrElse Not _dgv.IsHandleCreated Then Return
            _dgv.BeginInvoke(New MethodInvoker(AddressOf ScrollNow))
        End Sub

        Private Sub ScrollNow()
            ' Making a cell of the first column current scrolls it into view (setting the offset does not, here).
            If _dgv.Rows.Count = 0 OrElse _dgv.Columns.Count = 0 OrElse _dgv.IsCurrentCellInEditMode Then Return
            Dim first = _dgv.Columns.Count - 1
            Dim row = If(_dgv.CurrentCell IsNot Nothing, _dgv.CurrentCell.RowIndex, 0)
            If _dgv.CurrentCell Is Nothing OrElse _dgv.CurrentCell.ColumnIndex <> first Then _dgv.CurrentCell = _dgv.Rows(row).Cells(first)
        End Sub

        Friend Sub ApplySelectionMode()
            If _dgv IsNot Nothing Then _dgv.MultiSelect = OptionsSelection.MultiSelect
        End Sub

        Private Function ColumnAt(index As Integer) As GridColumn
            If index < 0 OrElse index >= _dgv.Columns.Count Then Return Nothing
            Return TryCast(_dgv.Columns(index).Tag, GridColumn)
        End Function

        Private Sub OnCellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs)
            Dim c = ColumnAt(e.ColumnIndex)
            If c Is Nothing OrElse e.RowIndex < 0 Then Return
            Dim rtl = GridControl.RightToLeft = RightToLeft.Yes
            Select Case c.AppearanceCell.TextOptions.HAlignment
                Case HorzAlignment.Center : e.CellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                Case HorzAlignment.Far : e.CellStyle.Alignment = If(rtl, DataGridViewContentAlignment.MiddleLeft, DataGridViewContentAlignment.MiddleRight)
                Case Else : If rtl Then e.CellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            End Select
            If TypeOf c.ColumnEdit Is RepositoryItemImageComboBox Then
                e.Value = ""
                e.FormattingApplied = True
                Return
            End If
            Dim lk = TryCast(c.ColumnEdit, RepositoryItemLookUpEdit)
            If lk Is Nothing AndAlso Not c.IsUnbound Then Return
            Dim value = If(c.IsUnbound, UnboundValue(c, e.RowIndex), e.Value)
            If lk IsNot Nothing Then value = LookupText(lk, value)
            e.Value = If(value Is Nothing OrElse TypeOf value Is DBNull, "", value.ToString())
            e.FormattingApplied = True
        End Sub

        Private Sub OnCellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs)
            Dim c = ColumnAt(e.ColumnIndex)
            If c Is Nothing OrElse e.RowIndex < 0 Then Return
            Dim ic = TryCast(c.ColumnEdit, RepositoryItemImageComboBox)
            If ic Is Nothing Then Return
            e.PaintBackground(e.CellBounds, (e.State And DataGridViewElementStates.Selected) <> 0)
            Dim img = ic.ImageFor(GetRowCellValue(e.RowIndex, c))
            If img IsNot Nothing Then
                e.Graphics.DrawImage(img, e.CellBounds.X + (e.CellBounds.Width - img.Width) \ 2, e.CellBounds.Y + (e.CellBounds.Height - img.Height) \ 2, img.Width, img.Height)
            End If
            e.Handled = True
        End Sub

        ' ---- rows and values ----

        Public ReadOnly Property DataRowCount As Integer
            Get
                Return If(_list Is Nothing, 0, _list.Count)
            End Get
        End Property

        Public ReadOnly Property RowCount As Integer
            Get
                Return DataRowCount
            End Get
        End Property

        Public Function IsValidRowHandle(rowHandle As Integer) As Boolean
            Return rowHandle >= 0 AndAlso rowHandle < DataRowCount
        End Function

        ''' <summary>The row object (a DataRowView for table sources) at a row handle.</summary>
        Public Function GetRow(rowHandle As Integer) As Object
            Return If(IsValidRowHandle(rowHandle), _list(rowHandle), Nothing)
        End Function

        Public Function GetDataRow(rowHandle As Integer) As DataRow
            Dim rv = TryCast(GetRow(rowHandle), DataRowView)
            Return If(rv Is Nothing, Nothing, rv.Row)
        End Function

        ''' <summary>The row handle of the data source's row at listSourceRowIndex.</summary>
        Public Function GetRowHandle(listSourceRowIndex As Integer) As Integer
            If _srcView Is Nothing Then Return If(IsValidRowHandle(listSourceRowIndex), listSourceRowIndex, Invalid)
            If listSourceRowIndex < 0 OrElse listSourceRowIndex >= _srcView.Count Then Return Invalid
            If _handles Is Nothing Then
                _handles = New Dictionary(Of DataRow, Integer)
                Dim own = DirectCast(_list, DataView)
                For i = 0 To own.Count - 1
                    _handles(own(i).Row) = i
                Next
            End If
            Dim h As Integer
            Return If(_handles.TryGetValue(_srcView(listSourceRowIndex).Row, h), h, Invalid)
        End Function

        Private Function SourceIndexOf(item As Object) As Integer
            If _srcView Is Nothing Then Return If(_list Is Nothing, -1, _list.IndexOf(item))
            Dim rv = TryCast(item, DataRowView)
            If rv Is Nothing Then Return -1
            If _sourceIndex Is Nothing Then
                _sourceIndex = New Dictionary(Of DataRow, Integer)
                For i = 0 To _srcView.Count - 1
                    _sourceIndex(_srcView(i).Row) = i
                Next
            End If
            Dim idx As Integer
            Return If(_sourceIndex.TryGetValue(rv.Row, idx), idx, -1)
        End Function

        Private Shared Function FieldValue(item As Object, field As String) As Object
            If item Is Nothing OrElse String.IsNullOrEmpty(field) Then Return Nothing
            Dim rv = TryCast(item, DataRowView)
            If rv IsNot Nothing Then Return If(rv.Row.Table.Columns.Contains(field), rv(field), Nothing)
            Dim p = TypeDescriptor.GetProperties(item).Find(field, True)
            Return If(p Is Nothing, Nothing, p.GetValue(item))
        End Function

        Private Function UnboundValue(c As GridColumn, rowHandle As Integer) As Object
            Dim item = GetRow(rowHandle)
            If item Is Nothing Then Return Nothing
            Dim e As New CustomColumnDataEventArgs(c, SourceIndexOf(item), item, Nothing, True)
            RaiseEvent CustomUnboundColumnData(Me, e)
            Return e.Value
        End Function

        Public Function GetRowCellValue(rowHandle As Integer, fieldName As String) As Object
            Dim c = Columns(fieldName)
            If c IsNot Nothing Then Return GetRowCellValue(rowHandle, c)
            Return FieldValue(GetRow(rowHandle), fieldName)
        End Function

        Public Function GetRowCellValue(rowHandle As Integer, column As GridColumn) As Object
            If column Is Nothing Then Return Nothing
            If column.IsUnbound Then Return UnboundValue(column, rowHandle)
            Return FieldValue(GetRow(rowHandle), column.FieldName)
        End Function

        Public Function GetFocusedRowCellValue(fieldName As String) As Object
            Return GetRowCellValue(FocusedRowHandle, fieldName)
        End Function

        Public Function GetFocusedRowCellValue(column As GridColumn) As Object
            Return GetRowCellValue(FocusedRowHandle, column)
        End Function

        ''' <summary>The value of a field of the data source's row at listSourceRowIndex.</summary>
        Public Function GetListSourceRowCellValue(listSourceRowIndex As Integer, fieldName As String) As Object
            Dim list As IList = If(_srcView, _list)
            If list Is Nothing OrElse listSourceRowIndex < 0 OrElse listSourceRowIndex >= list.Count Then Return Nothing
            Dim item = list(listSourceRowIndex)
            Dim c = Columns(fieldName)
            If c IsNot Nothing AndAlso c.IsUnbound Then
                Dim e As New CustomColumnDataEventArgs(c, listSourceRowIndex, item, Nothing, True)
                RaiseEvent CustomUnboundColumnData(Me, e)
                Return e.Value
            End If
            Return FieldValue(item, If(c Is Nothing, fieldName, c.FieldName))
        End Function

        Public Sub SetRowCellValue(rowHandle As Integer, fieldName As String, value As Object)
            SetRowCellValue(rowHandle, Columns(fieldName), value, fieldName)
        End Sub

        Public Sub SetRowCellValue(rowHandle As Integer, column As GridColumn, value As Object)
            SetRowCellValue(rowHandle, column, value, Nothing)
        End Sub

        Private Sub SetRowCellValue(rowHandle As Integer, column As GridColumn, value As Object, fieldName As String)
            Dim item = GetRow(rowHandle)
            If item Is Nothing Then Return
            If column IsNot Nothing AndAlso column.IsUnbound Then
                RaiseEvent CustomUnboundColumnData(Me, New CustomColumnDataEventArgs(column, SourceIndexOf(item), item, value, False))
            Else
                Dim field = If(column IsNot Nothing, column.FieldName, fieldName)
                Dim rv = TryCast(item, DataRowView)
                If rv IsNot Nothing Then
                    rv.Row(field) = If(value, DBNull.Value)
                Else
                    Dim p = TypeDescriptor.GetProperties(item).Find(field, True)
                    If p IsNot Nothing Then p.SetValue(item, value)
                End If
            End If
            _dgv.InvalidateRow(rowHandle)
        End Sub

        ' ---- focus and selection ----

        Public Property FocusedRowHandle As Integer
            Get
                Return If(IsValidRowHandle(_focused), _focused, Invalid)
            End Get
            Set(value As Integer)
                If Not IsValidRowHandle(value) Then Return
                If _dgv IsNot Nothing AndAlso value < _dgv.Rows.Count AndAlso _dgv.Columns.Count > 0 Then
                    Dim col = If(_dgv.CurrentCell IsNot Nothing, _dgv.CurrentCell.ColumnIndex, _dgv.Columns.Cast(Of DataGridViewColumn).OrderBy(Function(c) c.DisplayIndex).First().Index)
                    _dgv.CurrentCell = _dgv.Rows(value).Cells(col)
                End If
                ChangeFocus(value)
            End Set
        End Property

        Private Sub ChangeFocus(h As Integer)
            If h = _focused Then Return
            Dim prev = _focused
            _focused = h
            RaiseEvent FocusedRowChanged(Me, New FocusedRowChangedEventArgs(prev, h))
        End Sub

        Private Sub OnCurrentCellChanged(sender As Object, e As EventArgs)
            If _binding Then Return
            HideLookup()
            ' The grid drops its current cell while it rebuilds its rows; the focus stays unless the list is empty.
            If _dgv.CurrentCell Is Nothing AndAlso DataRowCount > 0 Then Return
            Dim h = If(_dgv.CurrentCell Is Nothing, Invalid, _dgv.CurrentCell.RowIndex)
            If h <> _focused Then UpdateCurrentRow()
            ChangeFocus(h)
        End Sub

        Public Function GetSelectedRows() As Integer()
            Dim rows As New List(Of Integer)
            If _dgv IsNot Nothing Then
                For Each r As DataGridViewRow In _dgv.SelectedRows
                    If IsValidRowHandle(r.Index) Then rows.Add(r.Index)
                Next
            End If
            If rows.Count = 0 AndAlso Not OptionsSelection.MultiSelect AndAlso IsValidRowHandle(_focused) Then rows.Add(_focused)
            rows.Sort()
            Return rows.ToArray()
        End Function

        Public Sub SelectRow(rowHandle As Integer)
            If _dgv IsNot Nothing AndAlso rowHandle >= 0 AndAlso rowHandle < _dgv.Rows.Count Then _dgv.Rows(rowHandle).Selected = True
        End Sub

        Public Sub ClearSelection()
            If _dgv IsNot Nothing Then _dgv.ClearSelection()
        End Sub

        ' ---- mouse ----

        Private Sub OnCellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs)
            If e.RowIndex < 0 Then Return
            Dim r = _dgv.GetCellDisplayRectangle(Math.Max(e.ColumnIndex, 0), e.RowIndex, False)
            RaiseEvent RowClick(Me, New RowClickEventArgs(e.Button, e.Clicks, r.X + e.X, r.Y + e.Y, e.RowIndex))
            If e.Button = MouseButtons.Left AndAlso e.ColumnIndex >= 0 AndAlso InplaceEditing Then StartEdit(e.RowIndex, e.ColumnIndex)
        End Sub

        Private Sub OnCellMouseDoubleClick(sender As Object, e As DataGridViewCellMouseEventArgs)
            If e.RowIndex >= 0 Then RaiseEvent DoubleClick(Me, e)
        End Sub

        Private Sub OnHeaderRightClick(e As DataGridViewCellMouseEventArgs)
            If e.ColumnIndex < 0 Then Return
            Dim dc = _dgv.Columns(e.ColumnIndex)
            Dim own = TryCast(_list, DataView)
            Dim can = dc.SortMode <> DataGridViewColumnSortMode.NotSortable AndAlso own IsNot Nothing
            Dim loc = GridLocalizer.Active
            Dim menu As New ContextMenuStrip With {.RightToLeft = GridControl.RightToLeft}
            menu.Items.Add(New ToolStripMenuItem(loc.GetLocalizedString(GridStringId.MenuColumnSortAscending), Nothing, Sub() SortBy(dc, " ASC")) With {.Enabled = can})
            menu.Items.Add(New ToolStripMenuItem(loc.GetLocalizedString(GridStringId.MenuColumnSortDescending), Nothing, Sub() SortBy(dc, " DESC")) With {.Enabled = can})
            menu.Items.Add(New ToolStripMenuItem(loc.GetLocalizedString(GridStringId.MenuColumnClearSorting), Nothing, Sub() SortBy(Nothing, "")) With {.Enabled = own IsNot Nothing AndAlso own.Sort <> ""})
            Dim r = _dgv.GetCellDisplayRectangle(e.ColumnIndex, -1, False)
            menu.Show(_dgv, New Point(r.X + e.X, r.Y + e.Y))
        End Sub

        Private Sub SortBy(dc As DataGridViewColumn, direction As String)
            Dim own = DirectCast(_list, DataView)
            own.Sort = If(dc Is Nothing, "", "[" & dc.DataPropertyName & "]" & direction)
            For Each c As DataGridViewColumn In _dgv.Columns
                c.HeaderCell.SortGlyphDirection = If(c Is dc, If(direction = " ASC", SortOrder.Ascending, SortOrder.Descending), SortOrder.None)
            Next
        End Sub

        ' ---- editing ----

        Private ReadOnly Property InplaceEditing As Boolean
            Get
                Return OptionsBehavior.EditingMode = GridEditingMode.Default OrElse OptionsBehavior.EditingMode = GridEditingMode.Inplace
            End Get
        End Property

        Private Sub StartEdit(row As Integer, col As Integer)
            Dim dc = _dgv.Columns(col)
            If dc.ReadOnly OrElse TypeOf dc Is DataGridViewCheckBoxColumn Then Return
            If TypeOf ColumnAt(col).ColumnEdit Is RepositoryItemLookUpEdit Then
                ShowLookup(row, col)
            ElseIf _dgv.CurrentCell IsNot Nothing AndAlso _dgv.CurrentCell.RowIndex = row AndAlso _dgv.CurrentCell.ColumnIndex = col Then
                _dgv.BeginEdit(True)
            End If
        End Sub

        Private Sub OnCellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs)
            Dim c = ColumnAt(e.ColumnIndex)
            If c IsNot Nothing AndAlso TypeOf c.ColumnEdit Is RepositoryItemLookUpEdit Then
                e.Cancel = True
                ShowLookup(e.RowIndex, e.ColumnIndex)
            End If
        End Sub

        Private Sub OnDirtyStateChanged(sender As Object, e As EventArgs)
            If _dgv.IsCurrentCellDirty AndAlso TypeOf _dgv.CurrentCell Is DataGridViewCheckBoxCell Then _dgv.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End Sub

        Private Sub OnCellValueChanged(sender As Object, e As DataGridViewCellEventArgs)
            If _binding OrElse Not IsValidRowHandle(e.RowIndex) Then Return
            Dim rv = TryCast(_list(e.RowIndex), DataRowView)
            _dirty = If(rv IsNot Nothing, CObj(rv.Row), _list(e.RowIndex))
        End Sub

        ''' <summary>Ends the cell editor (the value goes into the row).</summary>
        Public Sub CloseEditor()
            If _dgv IsNot Nothing AndAlso _dgv.IsCurrentCellInEditMode Then _dgv.EndEdit()
        End Sub

        ''' <summary>Commits the edited row and raises RowUpdated for it; True when no error occurred.</summary>
        Public Function UpdateCurrentRow() As Boolean
            Try
                CloseEditor()
                If _dirty Is Nothing Then Return True
                Dim row = _dirty
                _dirty = Nothing
                Dim dataRow = TryCast(row, DataRow)
                Dim h = -1
                If dataRow IsNot Nothing Then
                    Dim own = DirectCast(_list, DataView)
                    For i = 0 To own.Count - 1
                        If own(i).Row Is dataRow Then
                            If own(i).IsEdit Then own(i).EndEdit()
                            h = i
                            Exit For
                        End If
                    Next
                Else
                    h = _list.IndexOf(row)
                End If
                If h >= 0 Then RaiseEvent RowUpdated(Me, New RowObjectEventArgs(h, _list(h)))
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        Private Class LookupEntry
            Public Value As Object
            Public Text As String

            Public Overrides Function ToString() As String
                Return Text
            End Function
        End Class

        Private Shared Function LookupEntries(lk As RepositoryItemLookUpEdit) As List(Of LookupEntry)
            Dim list As New List(Of LookupEntry)
            Dim t = RepositoryItemLookUpEdit.AsTable(lk.DataSource)
            If t Is Nothing OrElse Not t.Columns.Contains(lk.ValueMember) Then Return list
            Dim display = If(t.Columns.Contains(lk.DisplayMember), lk.DisplayMember, lk.ValueMember)
            For Each r As DataRow In t.Rows
                If r.RowState <> DataRowState.Deleted Then list.Add(New LookupEntry With {.Value = r(lk.ValueMember), .Text = Convert.ToString(r(display))})
            Next
            Return list
        End Function

        Private Shared Function SameValue(a As Object, b As Object) As Boolean
            Return String.Equals(Convert.ToString(a), Convert.ToString(b))
        End Function

        ''' <summary>DisplayMember of the lookup row whose ValueMember equals the value; the value itself when none does.</summary>
        Private Shared Function LookupText(lk As RepositoryItemLookUpEdit, value As Object) As Object
            For Each entry In LookupEntries(lk)
                If SameValue(entry.Value, value) Then Return entry.Text
            Next
            Return value
        End Function

        Private Sub ShowLookup(row As Integer, col As Integer)
            Dim c = ColumnAt(col)
            If c Is Nothing OrElse _dgv.Columns(col).ReadOnly Then Return
            If _lookup Is Nothing Then
                _lookup = New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Visible = False}
                _dgv.Controls.Add(_lookup)
                AddHandler _lookup.SelectionChangeCommitted, AddressOf OnLookupCommitted
                AddHandler _lookup.DropDownClosed, AddressOf OnLookupCommitted
                AddHandler _lookup.Leave, Sub() HideLookup()
            End If
            _lookup.Items.Clear()
            Dim current = GetRowCellValue(row, c)
            For Each entry In LookupEntries(DirectCast(c.ColumnEdit, RepositoryItemLookUpEdit))
                _lookup.Items.Add(entry)
                If SameValue(entry.Value, current) Then _lookup.SelectedItem = entry
            Next
            _lookupRow = row
            _lookupCol = col
            _lookup.RightToLeft = GridControl.RightToLeft
            _lookup.Bounds = _dgv.GetCellDisplayRectangle(col, row, False)
            _lookup.Visible = True
            _lookup.Focus()
            _lookup.DroppedDown = True
        End Sub

        Private Function _lookupFocused() As Boolean
            Return _lookup IsNot Nothing AndAlso _lookup.Visible
        End Function

        Private Sub OnLookupCommitted(sender As Object, e As EventArgs)
            If Not _lookup.Visible Then Return
            Dim entry = TryCast(_lookup.SelectedItem, LookupEntry)
            Dim row = _lookupRow, col = _lookupCol
            HideLookup()
            If entry Is Nothing OrElse row >= _dgv.Rows.Count OrElse SameValue(entry.Value, GetRowCellValue(row, ColumnAt(col))) Then Return
            _dgv.Rows(row).Cells(col).Value = entry.Value
            _dgv.InvalidateRow(row)
            _dgv.Focus()
        End Sub

        Private Sub HideLookup()
            If _lookup IsNot Nothing AndAlso _lookup.Visible Then _lookup.Visible = False
        End Sub

        ''' <summary>Opens the focused row in an edit form (its editable columns); OK commits the row (RowUpdated).</summary>
        Public Sub ShowInplaceEditForm()
            ShowEditForm()
        End Sub

        Public Sub ShowPopupEditForm()
            ShowEditForm()
        End Sub

        Private Sub ShowEditForm()
            Dim rv = TryCast(GetRow(FocusedRowHandle), DataRowView)
            If rv Is Nothing Then Return
            Dim cols = Columns.Where(Function(c) c.Visible AndAlso IsBound(c) AndAlso c.OptionsColumn.AllowEdit AndAlso Not c.OptionsColumn.ReadOnly).OrderBy(Function(c) c.VisibleIndex).ToList()
            If cols.Count = 0 Then Return
            Using f As New Form With {.FormBorderStyle = FormBorderStyle.FixedDialog, .StartPosition = FormStartPosition.CenterParent, .MinimizeBox = False,
                                      .MaximizeBox = False, .ShowInTaskbar = False, .AutoSize = True, .AutoSizeMode = AutoSizeMode.GrowAndShrink,
                                      .RightToLeft = GridControl.RightToLeft, .RightToLeftLayout = GridControl.RightToLeft = RightToLeft.Yes}
                Dim grid As New TableLayoutPanel With {.ColumnCount = 2, .AutoSize = True, .Dock = DockStyle.Fill, .Padding = New Padding(8)}
                Dim editors As New List(Of Control)
                For Each c In cols
                    grid.Controls.Add(New Label With {.Text = If(c.Caption <> "", c.Caption, c.FieldName), .AutoSize = True, .Anchor = AnchorStyles.Left})
                    Dim value = rv(c.FieldName)
                    Dim ed As Control
                    If TypeOf c.ColumnEdit Is RepositoryItemLookUpEdit Then
                        Dim cb As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 250}
                        For Each entry In LookupEntries(DirectCast(c.ColumnEdit, RepositoryItemLookUpEdit))
                            cb.Items.Add(entry)
                            If SameValue(entry.Value, value) Then cb.SelectedItem = entry
                        Next
                        ed = cb
                    ElseIf Table.Columns(c.FieldName).DataType Is GetType(Boolean) Then
                        ed = New CheckBox With {.Checked = TypeOf value Is Boolean AndAlso CBool(value), .AutoSize = True}
                    Else
                        ed = New TextBox With {.Text = If(TypeOf value Is DBNull, "", Convert.ToString(value)), .Width = 250}
                    End If
                    ed.Tag = c
                    editors.Add(ed)
                    grid.Controls.Add(ed)
                Next
                Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
                Dim cancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
                Dim buttons As New FlowLayoutPanel With {.AutoSize = True, .Anchor = AnchorStyles.Right}
                buttons.Controls.AddRange({ok, cancel})
                grid.Controls.Add(buttons)
                grid.SetColumnSpan(buttons, 2)
                f.Controls.Add(grid)
                f.AcceptButton = ok
                f.CancelButton = cancel
                If f.ShowDialog(GridControl.FindForm()) <> DialogResult.OK Then Return
                For Each ed In editors
                    Dim c = DirectCast(ed.Tag, GridColumn)
                    ' An editor left as it was shown leaves its field as it was (an empty text stays "", not DBNull).
                    If TypeOf ed Is TextBox AndAlso ed.Text = If(TypeOf rv(c.FieldName) Is DBNull, "", Convert.ToString(rv(c.FieldName))) Then Continue For
                    Try
                        If TypeOf ed Is ComboBox Then
                            Dim entry = TryCast(DirectCast(ed, ComboBox).SelectedItem, LookupEntry)
                            If entry IsNot Nothing Then rv.Row(c.FieldName) = entry.Value
                        ElseIf TypeOf ed Is CheckBox Then
                            rv.Row(c.FieldName) = DirectCast(ed, CheckBox).Checked
                        ElseIf ed.Text = "" Then
                            rv.Row(c.FieldName) = DBNull.Value
                        Else
                            rv.Row(c.FieldName) = Convert.ChangeType(ed.Text, Table.Columns(c.FieldName).DataType, Globalization.CultureInfo.CurrentCulture)
                        End If
                    Catch ex As Exception
                        ' A value that does not convert to the column's type leaves the field as it was.
                    End Try
                Next
                _dirty = rv.Row
                UpdateCurrentRow()
            End Using
        End Sub

    End Class

End Namespace
