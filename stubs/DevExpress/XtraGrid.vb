' Stand-in for the DevExpress grid CalleRa uses (DevExpress.XtraGrid, .Columns, .Views.Base,
' .Views.Grid, .Localization, .Menu): a GridControl hosting a DataGridView, and a GridView component
' that binds it to the data source and gives the program row handles, cell values, selection,
' unbound columns, lookup and image columns, and the view's events.

Imports DevExpress.Data
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid

Namespace DevExpress.XtraGrid

    Public Class NavigatorButton
        Public Property Visible As Boolean = True
    End Class

    Public Class NavigatorButtons
        Public ReadOnly Property Append As New NavigatorButton
        Public ReadOnly Property CancelEdit As New NavigatorButton
        Public ReadOnly Property Edit As New NavigatorButton
        Public ReadOnly Property EndEdit As New NavigatorButton
        Public ReadOnly Property Remove As New NavigatorButton
    End Class

    ''' <summary>Inert: the record navigator bar is not shown.</summary>
    Public Class ControlNavigator
        Public ReadOnly Property Buttons As New NavigatorButtons
    End Class

    Public Class BaseViewCollection
        Inherits ObjectModel.Collection(Of BaseView)

        Public Sub AddRange(views As BaseView())
            For Each v In views
                If Not Contains(v) Then Add(v)
            Next
        End Sub
    End Class

    Public Class GridSummaryItem
    End Class

    ''' <summary>Inert: rows are not grouped.</summary>
    Public Class GridGroupSummaryItem
        Inherits GridSummaryItem

        ''' <summary>
        ''' In this stub all four arguments are dropped, unlike DevExpress, where they set the
        ''' item's summary type, field name, the group column it shows in, and its display format.
        ''' </summary>
        Public Sub New(summaryType As SummaryItemType, fieldName As String, showInColumn As GridColumn, displayFormat As String)
        End Sub
    End Class

    Public Class GridGroupSummaryItemCollection
        Inherits ObjectModel.Collection(Of GridSummaryItem)

        Public Sub AddRange(items As GridSummaryItem())
            For Each it In items
                Add(it)
            Next
        End Sub
    End Class

    ''' <summary>Shows its main view's rows in a DataGridView.</summary>
    Public Class GridControl
        Inherits Control
        Implements ISupportInitialize

        Friend ReadOnly Grid As New GridHost
        Private _dataSource As Object
        Private _dataMember As String = ""
        Private _mainView As BaseView
        Private _initializing As Boolean

        Public ReadOnly Property ViewCollection As New BaseViewCollection
        Public ReadOnly Property RepositoryItems As New RepositoryItemCollection
        Public ReadOnly Property EmbeddedNavigator As New ControlNavigator
        ''' <summary>
        ''' Only stored in this stub; True shows no record navigator bar, unlike DevExpress, which
        ''' then draws the navigator at the bottom of the grid.
        ''' </summary>
        Public Property UseEmbeddedNavigator As Boolean

        Public Sub New()
            Controls.Add(Grid)
        End Sub

        Protected Overrides ReadOnly Property DefaultSize As Size
            Get
                Return New Size(400, 200)
            End Get
        End Property

        Public Property DataSource As Object
            Get
                Return _dataSource
            End Get
            Set(value As Object)
                _dataSource = value
                Rebind()
            End Set
        End Property

        Public Property DataMember As String
            Get
                Return _dataMember
            End Get
            Set(value As String)
                _dataMember = If(value, "")
                Rebind()
            End Set
        End Property

        Public Property MainView As BaseView
            Get
                Return _mainView
            End Get
            Set(value As BaseView)
                _mainView = value
                If value IsNot Nothing Then
                    If Not ViewCollection.Contains(value) Then ViewCollection.Add(value)
                    If value.GridControl IsNot Me Then value.GridControl = Me
                End If
                Rebind()
            End Set
        End Property

        ''' <summary>
        ''' In this stub it is always the main view, unlike DevExpress, where it can be a detail
        ''' view that holds the focus.
        ''' </summary>
        Public ReadOnly Property FocusedView As BaseView
            Get
                Return _mainView
            End Get
        End Property

        ''' <summary>Reads the data source again (after a refill) and redraws.</summary>
        Public Sub RefreshDataSource()
            If _mainView IsNot Nothing Then _mainView.RefreshData()
        End Sub

        Friend ReadOnly Property Initializing As Boolean
            Get
                Return _initializing
            End Get
        End Property

        Friend Sub Rebind()
            Dim v = TryCast(_mainView, GridView)
            If v IsNot Nothing Then v.Bind()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _initializing = True
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            _initializing = False
            Rebind()
        End Sub
    End Class

    Friend Class GridHost
        Inherits DataGridView

        Public Sub New()
            Dock = DockStyle.Fill
            AutoGenerateColumns = False
            AllowUserToAddRows = False
            AllowUserToDeleteRows = False
            AllowUserToResizeRows = False
            SelectionMode = DataGridViewSelectionMode.FullRowSelect
            MultiSelect = False
            RowHeadersWidth = 24
            BackgroundColor = SystemColors.Window
            DoubleBuffered = True
        End Sub

        ''' <summary>A right click on a column header (it opens the column menu and does not sort).</summary>
        Friend Event HeaderRightClick(e As DataGridViewCellMouseEventArgs)

        Protected Overrides Sub OnColumnHeaderMouseClick(e As DataGridViewCellMouseEventArgs)
            If e.Button = MouseButtons.Right Then RaiseEvent HeaderRightClick(e) Else MyBase.OnColumnHeaderMouseClick(e)
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraGrid.Localization

    ''' <summary>Ids of the texts the grid shows (its column header menu).</summary>
    Public Enum GridStringId
        MenuColumnSortAscending
        MenuColumnSortDescending
        MenuColumnClearSorting
    End Enum

    ''' <summary>Gives the grid its texts; assign a subclass to Active to translate them.</summary>
    Public Class GridLocalizer
        Private Shared _active As GridLocalizer = New GridLocalizer()

        Public Shared Property Active As GridLocalizer
            Get
                Return _active
            End Get
            Set(value As GridLocalizer)
                _active = If(value, New GridLocalizer())
            End Set
        End Property

        Public Overridable Function GetLocalizedString(id As GridStringId) As String
            Select Case id
                Case GridStringId.MenuColumnSortAscending : Return "Sort Ascending"
                Case GridStringId.MenuColumnSortDescending : Return "Sort Descending"
                Case GridStringId.MenuColumnClearSorting : Return "Clear Sorting"
            End Select
            Return id.ToString()
        End Function
    End Class

End Namespace

Namespace DevExpress.XtraGrid.Menu

    ''' <summary>A popup menu over a grid view.</summary>
    Public Class GridViewMenu
        Public ReadOnly Property View As GridView
        Public ReadOnly Property Items As New DevExpress.Utils.Menu.DXMenuItemCollection

        Public Sub New(view As GridView)
            Me.View = view
        End Sub

        ''' <summary>Shows the menu at a point in the grid control's coordinates.</summary>
        Public Sub Show(pt As Point)
            Dim menu As New ContextMenuStrip
            For Each it In Items
                menu.Items.Add(it.ToToolStripItem())
            Next
            Dim host As Control = If(View IsNot Nothing, View.GridControl, Nothing)
            If host IsNot Nothing Then
                menu.RightToLeft = host.RightToLeft
                menu.Show(host, pt)
            Else
                menu.Show(pt)
            End If
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraGrid.Columns

    Public Class OptionsColumn
        Public Property AllowEdit As Boolean = True
        Public Property AllowFocus As Boolean = True
        Public Property AllowMove As Boolean = True
        Public Property [ReadOnly] As Boolean
        Public Property FixedWidth As Boolean
        Public Property AllowSort As DefaultBoolean = DefaultBoolean.Default
    End Class

    Public Class OptionsColumnEditForm
        Public Property StartNewRow As Boolean
        Public Property UseEditorColRowSpan As Boolean = True
        Public Property ColumnSpan As Integer
        Public Property RowSpan As Integer
    End Class

    ''' <summary>A column of a grid view: a data field (FieldName) or an unbound column (UnboundType).</summary>
    Public Class GridColumn
        Inherits Component

        Private _fieldName As String = ""
        Private _caption As String = ""
        Private _visible As Boolean
        Private _visibleIndex As Integer = -1
        Private _width As Integer = 75
        Private _unboundType As UnboundColumnType = UnboundColumnType.Bound
        Private _columnEdit As RepositoryItem
        Friend View As GridView

        Public Property Name As String = ""
        Public Property MinWidth As Integer = 20
        Public ReadOnly Property OptionsColumn As New OptionsColumn
        Public ReadOnly Property OptionsEditForm As New OptionsColumnEditForm
        Public ReadOnly Property AppearanceCell As New AppearanceObject

        ''' <summary>The data field, or an unbound column's own key; empty when not set.</summary>
        Public Property FieldName As String
            Get
                Return _fieldName
            End Get
            Set(value As String)
                _fieldName = If(value, "")
                Changed()
            End Set
        End Property

        Public Property Caption As String
            Get
                Return _caption
            End Get
            Set(value As String)
                _caption = If(value, "")
                Changed()
            End Set
        End Property

        Public Property Width As Integer
            Get
                Return _width
            End Get
            Set(value As Integer)
                _width = value
                Changed()
            End Set
        End Property

        Public Property UnboundType As UnboundColumnType
            Get
                Return _unboundType
            End Get
            Set(value As UnboundColumnType)
                _unboundType = value
                Changed()
            End Set
        End Property

        Public Property ColumnEdit As RepositoryItem
            Get
                Return _columnEdit
            End Get
            Set(value As RepositoryItem)
                _columnEdit = value
                Changed()
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                If value = _visible Then Return
                _visible = value
                If View IsNot Nothing AndAlso Not View.Initializing Then
                    View.MoveColumn(Me, If(value, Integer.MaxValue, -1))
                ElseIf Not value Then
                    _visibleIndex = -1
                End If
                Changed()
            End Set
        End Property

        ''' <summary>Position among the visible columns; -1 hides the column. Others move aside.</summary>
        Public Property VisibleIndex As Integer
            Get
                Return _visibleIndex
            End Get
            Set(value As Integer)
                If View IsNot Nothing AndAlso Not View.Initializing Then
                    View.MoveColumn(Me, value)
                Else
                    _visibleIndex = value
                    If value >= 0 Then _visible = True
                End If
                Changed()
            End Set
        End Property

        Friend Sub SetPosition(visible As Boolean, index As Integer)
            _visible = visible
            _visibleIndex = index
        End Sub

        Friend ReadOnly Property IsUnbound As Boolean
            Get
                Return _unboundType <> UnboundColumnType.Bound
            End Get
        End Property

        Private Sub Changed()
            If View IsNot Nothing Then View.ColumnsChanged()
        End Sub
    End Class

    Public Class GridColumnCollection
        Inherits ObjectModel.Collection(Of GridColumn)

        Private ReadOnly _view As GridView

        Friend Sub New(view As GridView)
            _view = view
        End Sub

        ''' <summary>The column with this FieldName, else with this Name; Nothing if none.</summary>
        Default Public Overloads ReadOnly Property Item(name As String) As GridColumn
            Get
                Dim c = Me.FirstOrDefault(Function(x) String.Equals(x.FieldName, name, StringComparison.OrdinalIgnoreCase))
                Return If(c, Me.FirstOrDefault(Function(x) String.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase)))
            End Get
        End Property

        Public Sub AddRange(columns As GridColumn())
            For Each c In columns
                Add(c)
            Next
        End Sub

        ''' <summary>Adds a visible column for the field at the end.</summary>
        Public Function AddVisible(fieldName As String) As GridColumn
            Dim c As New GridColumn With {.Name = "col" & fieldName, .FieldName = fieldName, .Caption = fieldName}
            Add(c)
            c.Visible = True
            Return c
        End Function

        Protected Overrides Sub InsertItem(index As Integer, item As GridColumn)
            MyBase.InsertItem(index, item)
            item.View = _view
            _view.ColumnsChanged()
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            Me(index).View = Nothing
            MyBase.RemoveItem(index)
            _view.ColumnsChanged()
        End Sub
    End Class

    Public Class GridColumnSortInfo
        Public Property Column As GridColumn
        Public Property SortOrder As ColumnSortOrder

        Public Sub New(column As GridColumn, sortOrder As ColumnSortOrder)
            Me.Column = column
            Me.SortOrder = sortOrder
        End Sub
    End Class

    Public Class GridColumnSortInfoCollection
        Inherits ObjectModel.Collection(Of GridColumnSortInfo)

        Public Sub AddRange(items As GridColumnSortInfo())
            For Each it In items
                Add(it)
            Next
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraGrid.Views.Base

    Public Enum ScrollVisibility
        Auto
        Always
    End Enum

    Public Enum ShowFilterPanelMode
        [Default]
        ShowAlways
    End Enum

    ''' <summary>A view shown by a GridControl.</summary>
    Public MustInherit Class BaseView
        Inherits Component
        Implements ISupportInitialize

        Private _control As GridControl
        Protected _initializing As Boolean
        Public Property Name As String = ""

        Public Property GridControl As GridControl
            Get
                Return _control
            End Get
            Set(value As GridControl)
                If value Is _control Then Return
                _control = value
                OnGridControlChanged()
                If value IsNot Nothing AndAlso value.MainView Is Nothing Then value.MainView = Me
            End Set
        End Property

        Friend ReadOnly Property Initializing As Boolean
            Get
                Return _initializing
            End Get
        End Property

        Protected Overridable Sub OnGridControlChanged()
        End Sub

        Public MustOverride Sub RefreshData()

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _initializing = True
        End Sub

        Public Overridable Sub EndInit() Implements ISupportInitialize.EndInit
            _initializing = False
        End Sub
    End Class

    Public Class RowObjectEventArgs
        Inherits EventArgs

        Public ReadOnly Property RowHandle As Integer
        Public ReadOnly Property Row As Object

        Public Sub New(rowHandle As Integer, row As Object)
            Me.RowHandle = rowHandle
            Me.Row = row
        End Sub
    End Class

    Public Class FocusedRowChangedEventArgs
        Inherits EventArgs

        Public ReadOnly Property PrevFocusedRowHandle As Integer
        Public ReadOnly Property FocusedRowHandle As Integer

        Public Sub New(prevFocusedRowHandle As Integer, focusedRowHandle As Integer)
            Me.PrevFocusedRowHandle = prevFocusedRowHandle
            Me.FocusedRowHandle = focusedRowHandle
        End Sub
    End Class

    ''' <summary>Asks the program for an unbound column's value (IsGetData) of one data-source row.</summary>
    Public Class CustomColumnDataEventArgs
        Inherits EventArgs

        Public ReadOnly Property Column As GridColumn
        Public ReadOnly Property ListSourceRowIndex As Integer
        Public ReadOnly Property Row As Object
        Public ReadOnly Property IsGetData As Boolean
        Public ReadOnly Property IsSetData As Boolean
        Public Property Value As Object

        Public Sub New(column As GridColumn, listSourceRowIndex As Integer, row As Object, value As Object, isGetData As Boolean)
            Me.Column = column
            Me.ListSourceRowIndex = listSourceRowIndex
            Me.Row = row
            Me.Value = value
            Me.IsGetData = isGetData
            Me.IsSetData = Not isGetData
        End Sub
    End Class

End Namespace
