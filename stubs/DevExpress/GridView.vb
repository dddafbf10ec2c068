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

    ''' <summary>
    ''' The stub offers only these three modes, while the DevExpress enumeration also has in-place
    ''' input and in-place edit form modes, so those cannot be chosen here.
    ''' </summary>
    Public Enum GridEditingMode
        [Default]
        Inplace
        EditForm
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
        Private _source As DataView       ' the data source's own view: list-source order
        Private _view As DataView         ' what the grid shows (sorted by the grid): row-handle order
        Private _focused As Integer = Invalid
        Private _binding As Boolean
        Private _columnsDirty As Boolean
        Private _dirty As DataRow         ' the row edited since it was entered
        Private _sourceIndex, _handles As Dictionary(Of DataRow, Integer)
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
        ''' <summary>Raised once an edited row is committed: when the user leaves it or the grid, or by UpdateCurrentRow.</summary>
        Public Event RowUpdated(sender As Object, e As RowObjectEventArgs)

        Public Sub New()
            Columns = New GridColumnCollection(Me)
            OptionsSelection.Owner = Me
        End Sub

        ' ---- binding ----

        Protected Overrides Sub OnGridControlChanged()
            If GridControl Is Nothing Then Return
            _dgv = GridControl.Grid
            AddHandler _dgv.CellFormatting, AddressOf OnCellFormatting
            AddHandler _dgv.CellPainting, AddressOf OnCellPainting
            AddHandler _dgv.CellMouseClick, AddressOf OnCellMouseClick
            ' DoubleClick is raised only for double clicks on data rows here, unlike DevExpress,
            ' which raises it for a double click anywhere in the view, headers included.
            AddHandler _dgv.CellMouseDoubleClick, Sub(s, e) If e.RowIndex >= 0 Then RaiseEvent DoubleClick(Me, e)
            AddHandler _dgv.CurrentCellChanged, AddressOf OnCurrentCellChanged
            AddHandler _dgv.CellValueChanged, Sub(s, e) If Not _binding AndAlso IsValidRowHandle(e.RowIndex) Then _dirty = _view(e.RowIndex).Row
            AddHandler _dgv.CurrentCellDirtyStateChanged, Sub() If _dgv.IsCurrentCellDirty AndAlso TypeOf _dgv.CurrentCell Is DataGridViewCheckBoxCell Then _dgv.CommitEdit(DataGridViewDataErrorContexts.Commit)
            AddHandler _dgv.CellBeginEdit, AddressOf OnCellBeginEdit
            AddHandler _dgv.HeaderRightClick, AddressOf OnHeaderRightClick
            AddHandler _dgv.Leave, Sub() If _lookup Is Nothing OrElse Not _lookup.Visible Then UpdateCurrentRow()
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
            If _view IsNot Nothing Then RemoveHandler _view.ListChanged, AddressOf OnListChanged
            If _source IsNot Nothing Then RemoveHandler _source.ListChanged, AddressOf OnListChanged
            _source = Resolve(GridControl.DataSource, GridControl.DataMember)
            _view = Nothing
            _dirty = Nothing
            If _source IsNot Nothing Then
                _view = New DataView(_source.Table, _source.RowFilter, InitialSort(), _source.RowStateFilter)
                AddHandler _view.ListChanged, AddressOf OnListChanged
                AddHandler _source.ListChanged, AddressOf OnListChanged
            End If
            ClearCaches()
            _binding = True
            _dgv.DataSource = Nothing
            BuildColumns()
            _dgv.DataSource = _view
            _binding = False
            ChangeFocus(If(_dgv.CurrentCell IsNot Nothing, _dgv.CurrentCell.RowIndex, If(DataRowCount > 0, 0, Invalid)))
        End Sub

        Private Function InitialSort() As String
            ' Only ascending SortInfo entries become the starting sort here. A descending entry is
            ' dropped, whereas DevExpress sorts by it in that direction. With no usable entry, the
            ' source's own Sort is kept.
            Dim parts = SortInfo.Where(Function(s) s.Column IsNot Nothing AndAlso s.SortOrder = DevExpress.Data.ColumnSortOrder.Ascending AndAlso _source.Table.Columns.Contains(s.Column.FieldName)).Select(Function(s) "[" & s.Column.FieldName & "] ASC").ToList()
            Return If(parts.Count > 0, String.Join(", ", parts), _source.Sort)
        End Function

        ''' <summary>The data source's view of its rows: a DataTable, DataView, DataSet table, BindingSource over one, or a SqlDataSource result.</summary>
        Private Shared Function Resolve(ds As Object, member As String) As DataView
            If TypeOf ds Is DevExpress.DataAccess.Sql.SqlDataSource Then ds = DirectCast(ds, DevExpress.DataAccess.Sql.SqlDataSource).ResultTable(member)
            If TypeOf ds Is DataSet Then
                Dim s = DirectCast(ds, DataSet)
                ds = If(Not String.IsNullOrEmpty(member) AndAlso s.Tables.Contains(member), s.Tables(member), If(s.Tables.Count > 0, s.Tables(0), Nothing))
            End If
            If TypeOf ds Is BindingSource Then ds = DirectCast(ds, BindingSource).List
            If TypeOf ds Is DataTable Then Return DirectCast(ds, DataTable).DefaultView
            Return TryCast(ds, DataView)
        End Function

        Public Overrides Sub RefreshData()
            If _dgv Is Nothing Then Return
            If Resolve(GridControl.DataSource, GridControl.DataMember) IsNot _source Then
                Bind()
            Else
                OnListChanged(Nothing, Nothing)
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
            Dim order = VisibleColumns().Where(Function(c) c IsNot col).ToList()
            If index >= 0 Then order.Insert(Math.Min(index, order.Count), col) Else col.SetPosition(False, -1)
            For i = 0 To order.Count - 1
                order(i).SetPosition(True, i)
            Next
        End Sub

        Private Function VisibleColumns() As List(Of GridColumn)
            Return Columns.Where(Function(c) c.Visible).OrderBy(Function(c) If(c.VisibleIndex < 0, Integer.MaxValue, c.VisibleIndex)).ToList()
        End Function

        Private Function IsBound(c As GridColumn) As Boolean
            Return Not c.IsUnbound AndAlso _view IsNot Nothing AndAlso _view.Table.Columns.Contains(c.FieldName)
        End Function

        Private ReadOnly Property Editable As Boolean
            Get
                Return OptionsBehavior.Editable AndAlso Not OptionsBehavior.ReadOnly
            End Get
        End Property

        Private ReadOnly Property Rtl As Boolean
            Get
                Return GridControl.RightToLeft = RightToLeft.Yes
            End Get
        End Property

        Private Sub BuildColumns()
            _columnsDirty = False
            HideLookup()
            ' The columns are rebuilt unbound: a column added to a bound grid here makes it rebind and
            ' repaint at once with the old scroll offset, which fails.
            Dim wasBinding = _binding, ds = _dgv.DataSource, focus = _focused
            _binding = True
            Try
                _dgv.HorizontalScrollingOffset = 0
            Catch ex As ArgumentException
            End Try
            If ds IsNot Nothing Then _dgv.DataSource = Nothing
            _dgv.ReadOnly = Not Editable
            _dgv.Columns.Clear()
            _dgv.AutoSizeColumnsMode = If(OptionsView.ColumnAutoWidth, DataGridViewAutoSizeColumnsMode.Fill, DataGridViewAutoSizeColumnsMode.None)
            Dim shown = VisibleColumns()
            ' The grid here does not mirror itself for right-to-left, so the columns are added from the right.
            If Rtl Then shown.Reverse()
            For Each c In shown
                Dim field = If(IsBound(c), _view.Table.Columns(c.FieldName), Nothing)
                Dim dc As DataGridViewColumn = If(field IsNot Nothing AndAlso c.ColumnEdit Is Nothing AndAlso field.DataType Is GetType(Boolean), New DataGridViewCheckBoxColumn(), New DataGridViewTextBoxColumn())
                If field IsNot Nothing Then dc.DataPropertyName = field.ColumnName
                dc.Name = If(c.Name <> "", c.Name, c.FieldName)
                dc.HeaderText = If(c.Caption <> "", c.Caption, c.FieldName)
                dc.Tag = c
                dc.MinimumWidth = Math.Max(2, c.MinWidth)
                dc.Width = Math.Max(dc.MinimumWidth, c.Width)
                dc.FillWeight = Math.Max(1, c.Width)
                dc.SortMode = If(field IsNot Nothing AndAlso c.OptionsColumn.AllowSort <> DefaultBoolean.False, DataGridViewColumnSortMode.Automatic, DataGridViewColumnSortMode.NotSortable)
                _dgv.Columns.Add(dc)
                dc.ReadOnly = Not (Editable AndAlso field IsNot Nothing AndAlso c.OptionsColumn.AllowEdit AndAlso Not c.OptionsColumn.ReadOnly)
            Next
            If ds IsNot Nothing Then _dgv.DataSource = ds
            If IsValidRowHandle(focus) AndAlso focus < _dgv.Rows.Count AndAlso _dgv.Columns.Count > 0 Then _dgv.CurrentCell = _dgv.Rows(focus).Cells(If(Rtl, _dgv.Columns.Count - 1, 0))
            _binding = wasBinding
            ApplySelectionMode()
            ScrollToStart()
        End Sub

        ''' <summary>Right to left, the first columns are on the right: show that end when the columns are wider than the grid.</summary>
        Private Sub ScrollToStart()
            If Rtl AndAlso _dgv.IsHandleCreated Then _dgv.BeginInvoke(New MethodInvoker(AddressOf ScrollNow))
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
            Return If(index >= 0 AndAlso index < _dgv.Columns.Count, TryCast(_dgv.Columns(index).Tag, GridColumn), Nothing)
        End Function

        Private Sub OnCellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs)
            Dim c = ColumnAt(e.ColumnIndex)
            If c Is Nothing OrElse e.RowIndex < 0 Then Return
            ' Only a centred alignment is honoured. Unlike DevExpress, a Far or Near HAlignment is
            ' ignored, and the cell keeps the grid's default alignment, or right alignment when
            ' right to left.
            If c.AppearanceCell.TextOptions.HAlignment = HorzAlignment.Center Then
                e.CellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            ElseIf Rtl Then
                e.CellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            End If
            Dim lk = TryCast(c.ColumnEdit, RepositoryItemLookUpEdit)
            Dim image = TypeOf c.ColumnEdit Is RepositoryItemImageComboBox
            If lk Is Nothing AndAlso Not c.IsUnbound AndAlso Not image Then Return
            Dim value = If(c.IsUnbound, UnboundValue(c, e.RowIndex), e.Value)
            If lk IsNot Nothing Then value = LookupText(lk, value)
            ' Image combo cells are drawn by OnCellPainting.
            e.Value = If(value Is Nothing OrElse TypeOf value Is DBNull OrElse image, "", value.ToString())
            e.FormattingApplied = True
        End Sub

        Private Sub OnCellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs)
            Dim c = ColumnAt(e.ColumnIndex)
            Dim ic = If(c Is Nothing OrElse e.RowIndex < 0, Nothing, TryCast(c.ColumnEdit, RepositoryItemImageComboBox))
            If ic Is Nothing Then Return
            e.PaintBackground(e.CellBounds, (e.State And DataGridViewElementStates.Selected) <> 0)
            Dim img = ic.ImageFor(GetRowCellValue(e.RowIndex, c))
            If img IsNot Nothing Then e.Graphics.DrawImage(img, e.CellBounds.X + (e.CellBounds.Width - img.Width) \ 2, e.CellBounds.Y + (e.CellBounds.Height - img.Height) \ 2, img.Width, img.Height)
            e.Handled = True
        End Sub

        ' ---- rows and values ----

        Public ReadOnly Property DataRowCount As Integer
            Get
                Return If(_view Is Nothing, 0, _view.Count)
            End Get
        End Property

        ''' <summary>
        ''' The stub has no grouping and no new-item row, so RowCount equals DataRowCount. In
        ''' DevExpress, group rows, which carry negative handles, are counted too.
        ''' </summary>
        Public ReadOnly Property RowCount As Integer
            Get
                Return DataRowCount
            End Get
        End Property

        Public Function IsValidRowHandle(rowHandle As Integer) As Boolean
            Return rowHandle >= 0 AndAlso rowHandle < DataRowCount
        End Function

        ''' <summary>The row (a DataRowView) at a row handle.</summary>
        Public Function GetRow(rowHandle As Integer) As Object
            Return If(IsValidRowHandle(rowHandle), _view(rowHandle), Nothing)
        End Function

        Public Function GetDataRow(rowHandle As Integer) As DataRow
            Return If(IsValidRowHandle(rowHandle), _view(rowHandle).Row, Nothing)
        End Function

        ''' <summary>The row handle of the data source's row at listSourceRowIndex.</summary>
        Public Function GetRowHandle(listSourceRowIndex As Integer) As Integer
            If _source Is Nothing OrElse listSourceRowIndex < 0 OrElse listSourceRowIndex >= _source.Count Then Return Invalid
            If _handles Is Nothing Then _handles = IndexRows(_view)
            Dim h As Integer
            Return If(_handles.TryGetValue(_source(listSourceRowIndex).Row, h), h, Invalid)
        End Function

        Private Shared Function IndexRows(v As DataView) As Dictionary(Of DataRow, Integer)
            Dim d As New Dictionary(Of DataRow, Integer)
            For i = 0 To v.Count - 1
                d(v(i).Row) = i
            Next
            Return d
        End Function

        Private Function RaiseUnbound(c As GridColumn, rv As DataRowView, value As Object, isGet As Boolean) As Object
            If _sourceIndex Is Nothing Then _sourceIndex = IndexRows(_source)
            Dim idx As Integer
            Dim e As New CustomColumnDataEventArgs(c, If(_sourceIndex.TryGetValue(rv.Row, idx), idx, -1), rv, value, isGet)
            RaiseEvent CustomUnboundColumnData(Me, e)
            Return e.Value
        End Function

        Private Function UnboundValue(c As GridColumn, rowHandle As Integer) As Object
            Return If(IsValidRowHandle(rowHandle), RaiseUnbound(c, _view(rowHandle), Nothing, True), Nothing)
        End Function

        Private Shared Function FieldValue(rv As DataRowView, field As String) As Object
            Return If(rv IsNot Nothing AndAlso rv.Row.Table.Columns.Contains(field), rv(field), Nothing)
        End Function

        Public Function GetRowCellValue(rowHandle As Integer, fieldName As String) As Object
            Dim c = Columns(fieldName)
            Return If(c IsNot Nothing, GetRowCellValue(rowHandle, c), FieldValue(GetRow(rowHandle), fieldName))
        End Function

        Public Function GetRowCellValue(rowHandle As Integer, column As GridColumn) As Object
            If column Is Nothing Then Return Nothing
            Return If(column.IsUnbound, UnboundValue(column, rowHandle), FieldValue(GetRow(rowHandle), column.FieldName))
        End Function

        Public Function GetFocusedRowCellValue(fieldName As String) As Object
            Return GetRowCellValue(FocusedRowHandle, fieldName)
        End Function

        ''' <summary>The value of a field of the data source's row at listSourceRowIndex.</summary>
        Public Function GetListSourceRowCellValue(listSourceRowIndex As Integer, fieldName As String) As Object
            If _source Is Nothing OrElse listSourceRowIndex < 0 OrElse listSourceRowIndex >= _source.Count Then Return Nothing
            Dim rv = _source(listSourceRowIndex)
            Dim c = Columns(fieldName)
            If c IsNot Nothing AndAlso c.IsUnbound Then Return RaiseUnbound(c, rv, Nothing, True)
            Return FieldValue(rv, If(c Is Nothing, fieldName, c.FieldName))
        End Function

        Public Sub SetRowCellValue(rowHandle As Integer, fieldName As String, value As Object)
            If Not IsValidRowHandle(rowHandle) Then Return
            Dim c = Columns(fieldName)
            If c IsNot Nothing AndAlso c.IsUnbound Then
                RaiseUnbound(c, _view(rowHandle), value, False)
            Else
                _view(rowHandle).Row(If(c Is Nothing, fieldName, c.FieldName)) = If(value, DBNull.Value)
            End If
            _dgv.Invalidate()
        End Sub

        ' ---- focus and selection ----

        Public Property FocusedRowHandle As Integer
            Get
                Return If(IsValidRowHandle(_focused), _focused, Invalid)
            End Get
            Set(value As Integer)
                If Not IsValidRowHandle(value) Then Return
                If value < _dgv.Rows.Count AndAlso _dgv.Columns.Count > 0 Then
                    _dgv.CurrentCell = _dgv.Rows(value).Cells(If(_dgv.CurrentCell IsNot Nothing, _dgv.CurrentCell.ColumnIndex, If(Rtl, _dgv.Columns.Count - 1, 0)))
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
            Dim rows = _dgv.SelectedRows.Cast(Of DataGridViewRow).Select(Function(r) r.Index).Where(AddressOf IsValidRowHandle).ToList()
            If rows.Count = 0 AndAlso Not OptionsSelection.MultiSelect AndAlso IsValidRowHandle(_focused) Then rows.Add(_focused)
            rows.Sort()
            Return rows.ToArray()
        End Function

        Public Sub SelectRow(rowHandle As Integer)
            If rowHandle >= 0 AndAlso rowHandle < _dgv.Rows.Count Then _dgv.Rows(rowHandle).Selected = True
        End Sub

        Public Sub ClearSelection()
            _dgv.ClearSelection()
        End Sub

        ' ---- mouse ----

        Private Sub OnCellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs)
            If e.RowIndex < 0 Then Return
            Dim r = _dgv.GetCellDisplayRectangle(Math.Max(e.ColumnIndex, 0), e.RowIndex, False)
            RaiseEvent RowClick(Me, New RowClickEventArgs(e.Button, e.Clicks, r.X + e.X, r.Y + e.Y, e.RowIndex))
            ' In-place editing: a click on an editable cell starts its editor (check boxes toggle by themselves).
            If e.Button <> MouseButtons.Left OrElse e.ColumnIndex < 0 OrElse OptionsBehavior.EditingMode = GridEditingMode.EditForm Then Return
            Dim dc = _dgv.Columns(e.ColumnIndex)
            If dc.ReadOnly OrElse TypeOf dc Is DataGridViewCheckBoxColumn Then Return
            If TypeOf ColumnAt(e.ColumnIndex).ColumnEdit Is RepositoryItemLookUpEdit Then
                ShowLookup(e.RowIndex, e.ColumnIndex)
            ElseIf _dgv.CurrentCell IsNot Nothing AndAlso _dgv.CurrentCell.RowIndex = e.RowIndex AndAlso _dgv.CurrentCell.ColumnIndex = e.ColumnIndex Then
                _dgv.BeginEdit(True)
            End If
        End Sub

        ''' <summary>The column header menu: sort ascending, descending, clear sorting (texts from GridLocalizer.Active).</summary>
        Private Sub OnHeaderRightClick(e As DataGridViewCellMouseEventArgs)
            ' The menu holds only the three sort items. The DevExpress column header menu also
            ' offers grouping, column chooser, best fit and filter items, which do not exist here.
            If e.ColumnIndex < 0 OrElse _view Is Nothing Then Return
            Dim dc = _dgv.Columns(e.ColumnIndex)
            Dim can = dc.SortMode <> DataGridViewColumnSortMode.NotSortable
            Dim loc = GridLocalizer.Active
            Dim menu As New ContextMenuStrip With {.RightToLeft = GridControl.RightToLeft}
            menu.Items.Add(New ToolStripMenuItem(loc.GetLocalizedString(GridStringId.MenuColumnSortAscending), Nothing, Sub() SortBy(dc, " ASC")) With {.Enabled = can})
            menu.Items.Add(New ToolStripMenuItem(loc.GetLocalizedString(GridStringId.MenuColumnSortDescending), Nothing, Sub() SortBy(dc, " DESC")) With {.Enabled = can})
            menu.Items.Add(New ToolStripMenuItem(loc.GetLocalizedString(GridStringId.MenuColumnClearSorting), Nothing, Sub() SortBy(Nothing, "")) With {.Enabled = _view.Sort <> ""})
            Dim r = _dgv.GetCellDisplayRectangle(e.ColumnIndex, -1, False)
            menu.Show(_dgv, New Point(r.X + e.X, r.Y + e.Y))
        End Sub

        Private Sub SortBy(dc As DataGridViewColumn, direction As String)
            _view.Sort = If(dc Is Nothing, "", "[" & dc.DataPropertyName & "]" & direction)
            For Each c As DataGridViewColumn In _dgv.Columns
                c.HeaderCell.SortGlyphDirection = If(c Is dc, If(direction = " ASC", SortOrder.Ascending, SortOrder.Descending), SortOrder.None)
            Next
        End Sub

        ' ---- editing ----

        Private Sub OnCellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs)
            Dim c = ColumnAt(e.ColumnIndex)
            If c IsNot Nothing AndAlso TypeOf c.ColumnEdit Is RepositoryItemLookUpEdit Then
                e.Cancel = True
                ShowLookup(e.RowIndex, e.ColumnIndex)
            End If
        End Sub

        ''' <summary>Ends the cell editor (the value goes into the row).</summary>
        Public Sub CloseEditor()
            If _dgv.IsCurrentCellInEditMode Then _dgv.EndEdit()
        End Sub

        ''' <summary>Commits the edited row and raises RowUpdated for it; True when no error occurred.</summary>
        Public Function UpdateCurrentRow() As Boolean
            Try
                CloseEditor()
                If _dirty Is Nothing Then Return True
                Dim row = _dirty
                _dirty = Nothing
                For h = 0 To DataRowCount - 1
                    If _view(h).Row Is row Then
                        If _view(h).IsEdit Then _view(h).EndEdit()
                        RaiseEvent RowUpdated(Me, New RowObjectEventArgs(h, _view(h)))
                        Exit For
                    End If
                Next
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
            Dim entry = LookupEntries(lk).FirstOrDefault(Function(x) SameValue(x.Value, value))
            Return If(entry Is Nothing, value, entry.Text)
        End Function

        ''' <summary>
        ''' A plain drop-down list of display texts stands in for the DevExpress lookup popup, which
        ''' shows the lookup's columns in a small grid of its own.
        ''' </summary>
        Private Function LookupBox(c As GridColumn, value As Object) As ComboBox
            Dim cb As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 250, .RightToLeft = GridControl.RightToLeft}
            For Each entry In LookupEntries(DirectCast(c.ColumnEdit, RepositoryItemLookUpEdit))
                cb.Items.Add(entry)
                If SameValue(entry.Value, value) Then cb.SelectedItem = entry
            Next
            Return cb
        End Function

        ''' <summary>Edits a lookup cell through a drop-down list of the lookup's display texts placed over the cell.</summary>
        Private Sub ShowLookup(row As Integer, col As Integer)
            Dim c = ColumnAt(col)
            If c Is Nothing OrElse _dgv.Columns(col).ReadOnly Then Return
            If _lookup IsNot Nothing Then _lookup.Dispose()
            _lookup = LookupBox(c, GetRowCellValue(row, c))
            _lookupRow = row
            _lookupCol = col
            _dgv.Controls.Add(_lookup)
            AddHandler _lookup.SelectionChangeCommitted, AddressOf OnLookupCommitted
            AddHandler _lookup.DropDownClosed, AddressOf OnLookupCommitted
            AddHandler _lookup.Leave, Sub() HideLookup()
            _lookup.Bounds = _dgv.GetCellDisplayRectangle(col, row, False)
            _lookup.Focus()
            _lookup.DroppedDown = True
        End Sub

        Private Sub OnLookupCommitted(sender As Object, e As EventArgs)
            If _lookup Is Nothing OrElse Not _lookup.Visible Then Return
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
            ' Both edit form calls show the same modal dialog. In DevExpress, the in-place edit
            ' form opens inside the grid under the focused row rather than as a separate window.
            ShowEditForm()
        End Sub

        Public Sub ShowPopupEditForm()
            ShowEditForm()
        End Sub

        Private Sub ShowEditForm()
            Dim rv = TryCast(GetRow(FocusedRowHandle), DataRowView)
            Dim cols = VisibleColumns().Where(Function(c) IsBound(c) AndAlso c.OptionsColumn.AllowEdit AndAlso Not c.OptionsColumn.ReadOnly).ToList()
            If rv Is Nothing OrElse cols.Count = 0 Then Return
            Using f As New Form With {.FormBorderStyle = FormBorderStyle.FixedDialog, .StartPosition = FormStartPosition.CenterParent, .MinimizeBox = False,
                                      .MaximizeBox = False, .ShowInTaskbar = False, .AutoSize = True, .AutoSizeMode = AutoSizeMode.GrowAndShrink,
                                      .RightToLeft = GridControl.RightToLeft, .RightToLeftLayout = Rtl}
                ' Each field takes its own line of label and editor.
                ' OptionsEditForm.EditFormColumnCount, which sets how many columns of fields the
                ' DevExpress form lays out, is not read here.
                Dim grid As New TableLayoutPanel With {.ColumnCount = 2, .AutoSize = True, .Dock = DockStyle.Fill, .Padding = New Padding(8)}
                Dim editors As New List(Of Control)
                For Each c In cols
                    grid.Controls.Add(New Label With {.Text = If(c.Caption <> "", c.Caption, c.FieldName), .AutoSize = True, .Anchor = AnchorStyles.Left})
                    Dim value = rv(c.FieldName)
                    Dim ed As Control
                    ' Only lookups, check boxes and text boxes are offered. Any other repository
                    ' editor set in ColumnEdit gives a plain text box here, unlike DevExpress,
                    ' which uses the column's own editor in its edit form.
                    If TypeOf c.ColumnEdit Is RepositoryItemLookUpEdit Then
                        ed = LookupBox(c, value)
                    ElseIf _view.Table.Columns(c.FieldName).DataType Is GetType(Boolean) Then
                        ed = New CheckBox With {.Checked = TypeOf value Is Boolean AndAlso CBool(value), .AutoSize = True}
                    Else
                        ed = New TextBox With {.Text = If(TypeOf value Is DBNull, "", Convert.ToString(value)), .Width = 250}
                    End If
                    ed.Tag = c.FieldName
                    editors.Add(ed)
                    grid.Controls.Add(ed)
                Next
                ' The button texts are fixed English words here, not localized texts taken from
                ' GridLocalizer as the DevExpress edit form's Update and Cancel buttons are.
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
                    Dim field = CStr(ed.Tag)
                    ' An editor left as it was shown leaves its field as it was (an empty text stays "", not DBNull).
                    If TypeOf ed Is TextBox AndAlso ed.Text = If(TypeOf rv(field) Is DBNull, "", Convert.ToString(rv(field))) Then Continue For
                    Try
                        If TypeOf ed Is ComboBox Then
                            Dim entry = TryCast(DirectCast(ed, ComboBox).SelectedItem, LookupEntry)
                            If entry IsNot Nothing Then rv.Row(field) = entry.Value
                        ElseIf TypeOf ed Is CheckBox Then
                            rv.Row(field) = DirectCast(ed, CheckBox).Checked
                        Else
                            rv.Row(field) = If(ed.Text = "", DBNull.Value, Convert.ChangeType(ed.Text, _view.Table.Columns(field).DataType, Globalization.CultureInfo.CurrentCulture))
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
