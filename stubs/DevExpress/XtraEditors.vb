' Stand-in for the DevExpress editors CalleRa uses (DevExpress.XtraEditors, .Controls, .Repository):
' XtraForm, SimpleButton, GroupControl, DateEdit and the repository items a grid column edits
' through, built on System.Windows.Forms.

Imports DevExpress.XtraEditors.Controls

Namespace DevExpress.XtraEditors

    ''' <summary>The program's forms derive from it; a plain Form.</summary>
    Public Class XtraForm
        Inherits Form
    End Class

    Public Enum ImageLocation
        [Default]
        BelowText
    End Enum

    Public Class SimpleButtonImageOptions
        Private ReadOnly _owner As SimpleButton
        Private _location As ImageLocation

        Friend Sub New(owner As SimpleButton)
            _owner = owner
        End Sub

        Public Property Image As Image
            Get
                Return _owner.Image
            End Get
            Set(value As Image)
                _owner.Image = value
            End Set
        End Property

        Public Property Location As ImageLocation
            Get
                Return _location
            End Get
            Set(value As ImageLocation)
                _location = value
                _owner.ApplyImageLocation()
            End Set
        End Property
    End Class

    ''' <summary>A push button showing its image before its text.</summary>
    Public Class SimpleButton
        Inherits Button

        Public ReadOnly Property ImageOptions As SimpleButtonImageOptions
        ''' <summary>
        ''' Only stored here, so the button's look does not change, unlike DevExpress, where the
        ''' appearance of the assigned style controller is applied to the button.
        ''' </summary>
        Public Property StyleController As Object

        Public Sub New()
            ImageOptions = New SimpleButtonImageOptions(Me)
            TextImageRelation = TextImageRelation.ImageBeforeText
            UseVisualStyleBackColor = True
        End Sub

        ''' <summary>Image below the text when asked and there is room for both, else before it.</summary>
        Friend Sub ApplyImageLocation()
            If ImageOptions Is Nothing Then Return
            Dim roomy = Image Is Nothing OrElse Height >= Image.Height + Font.Height + 8
            TextImageRelation = If(ImageOptions.Location = ImageLocation.BelowText AndAlso roomy, TextImageRelation.TextAboveImage, TextImageRelation.ImageBeforeText)
        End Sub

        Protected Overrides Sub OnSizeChanged(e As EventArgs)
            MyBase.OnSizeChanged(e)
            ApplyImageLocation()
        End Sub

        ' Mono leaves out the text of a button lower than 22 pixels (the designers' buttons are 21); it is drawn here then.
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            If Height >= 22 OrElse Text = "" Then Return
            Dim r = ClientRectangle
            If Image IsNot Nothing AndAlso TextImageRelation = TextImageRelation.ImageBeforeText Then
                Dim w = TextRenderer.MeasureText(Text, Font).Width + Image.Width + 4
                r = New Rectangle((Width - w) \ 2 + Image.Width + 4, 0, w - Image.Width - 4, Height)
            End If
            Dim flags = TextFormatFlags.VerticalCenter Or TextFormatFlags.HorizontalCenter Or TextFormatFlags.NoPadding
            If RightToLeft = RightToLeft.Yes Then flags = flags Or TextFormatFlags.RightToLeft
            TextRenderer.DrawText(e.Graphics, Text, Font, r, If(Enabled, ForeColor, SystemColors.GrayText), flags)
        End Sub
    End Class

    ''' <summary>A panel with a caption bar across its top.</summary>
    Public Class GroupControl
        Inherits Panel
        Implements ISupportInitialize

        Public Property AllowTouchScroll As Boolean
        Public Property FireScrollEventOnMouseWheel As Boolean
        Public Property InvertTouchScroll As Boolean

        Public Sub New()
            SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint, True)
        End Sub

        <Browsable(True)>
        Public Overrides Property Text As String
            Get
                Return MyBase.Text
            End Get
            Set(value As String)
                MyBase.Text = value
                Invalidate()
            End Set
        End Property

        Private ReadOnly Property CaptionHeight As Integer
            Get
                Return Font.Height + 5
            End Get
        End Property

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim bar As New Rectangle(0, 0, Width - 1, CaptionHeight)
            Using b As New Drawing2D.LinearGradientBrush(bar, SystemColors.ControlLightLight, SystemColors.ControlLight, Drawing2D.LinearGradientMode.Vertical)
                e.Graphics.FillRectangle(b, bar)
            End Using
            Dim flags = TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis
            If RightToLeft = RightToLeft.Yes Then flags = flags Or TextFormatFlags.Right Or TextFormatFlags.RightToLeft
            TextRenderer.DrawText(e.Graphics, Text, New Font(Font, FontStyle.Bold), Rectangle.Inflate(bar, -4, 0), ForeColor, flags)
            e.Graphics.DrawRectangle(SystemPens.ControlDark, 0, 0, Width - 1, Height - 1)
            e.Graphics.DrawLine(SystemPens.ControlDark, 0, CaptionHeight, Width - 1, CaptionHeight)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>A date editor: a DateTimePicker that can also be empty (EditValue Nothing).</summary>
    Public Class DateEdit
        Inherits Control

        Private ReadOnly _picker As New DateTimePicker With {.Dock = DockStyle.Fill, .Format = DateTimePickerFormat.Custom}
        Private _value As Object
        Private _setting As Boolean

        Public ReadOnly Property Properties As New Repository.RepositoryItemDateEdit
        Public Property StyleController As Object
        Public Event EditValueChanged As EventHandler

        Public Sub New()
            Controls.Add(_picker)
            ShowValue()
            AddHandler _picker.ValueChanged, AddressOf OnPickerChanged
        End Sub

        Protected Overrides ReadOnly Property DefaultSize As Size
            Get
                Return New Size(100, 20)
            End Get
        End Property

        <TypeConverter(GetType(StringConverter))>
        Public Property EditValue As Object
            Get
                Return _value
            End Get
            Set(value As Object)
                If TypeOf value Is DBNull Then value = Nothing
                If value IsNot Nothing AndAlso Not TypeOf value Is Date Then value = Convert.ToDateTime(value)
                If Object.Equals(value, _value) Then Return
                _value = value
                ShowValue()
                RaiseEvent EditValueChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property DateTime As Date
            Get
                Return If(_value Is Nothing, Date.MinValue, CDate(_value))
            End Get
            Set(value As Date)
                EditValue = value
            End Set
        End Property

        Private Sub ShowValue()
            _setting = True
            If _value Is Nothing Then
                _picker.CustomFormat = " "
            Else
                _picker.CustomFormat = Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern
                Dim d = CDate(_value)
                If d >= _picker.MinDate AndAlso d <= _picker.MaxDate Then _picker.Value = d
            End If
            _setting = False
        End Sub

        Private Sub OnPickerChanged(sender As Object, e As EventArgs)
            If _setting Then Return
            EditValue = _picker.Value.Date
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraEditors.Controls

    Public Enum ButtonPredefines
        Combo
    End Enum

    Public Enum TextEditStyles
        Standard
        HideTextEditor
    End Enum

    ''' <summary>Inert: the editors here draw their own buttons.</summary>
    Public Class EditorButton
        Public Property Kind As ButtonPredefines

        Public Sub New(kind As ButtonPredefines)
            Me.Kind = kind
        End Sub
    End Class

    Public Class EditorButtonCollection
        Inherits ObjectModel.Collection(Of EditorButton)

        Public Sub AddRange(buttons As EditorButton())
            For Each b In buttons
                Add(b)
            Next
        End Sub
    End Class

    Public Class ImageComboBoxItem
        Public Property Value As Object
        Public Property ImageIndex As Integer = -1
    End Class

    Public Class ImageComboBoxItemCollection
        Inherits ObjectModel.Collection(Of ImageComboBoxItem)
    End Class

    Public Class LookUpColumnInfo
        Public Property FieldName As String
        Public Property Caption As String
        Public Property Alignment As DevExpress.Utils.HorzAlignment = DevExpress.Utils.HorzAlignment.Default

        Public Sub New(fieldName As String, caption As String)
            Me.FieldName = fieldName
            Me.Caption = caption
        End Sub
    End Class

    Public Class LookUpColumnInfoCollection
        Inherits ObjectModel.Collection(Of LookUpColumnInfo)

        Default Public Overloads ReadOnly Property Item(fieldName As String) As LookUpColumnInfo
            Get
                Return Me.FirstOrDefault(Function(c) String.Equals(c.FieldName, fieldName, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property
    End Class

End Namespace

Namespace DevExpress.XtraEditors.Repository

    ''' <summary>Editor settings shared by an editor or a grid column.</summary>
    Public Class RepositoryItem
        Inherits Component
        Implements ISupportInitialize

        Public Property Name As String = ""
        Public Property AutoHeight As Boolean = True
        Public ReadOnly Property Buttons As New EditorButtonCollection

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class RepositoryItemDateEdit
        Inherits RepositoryItem

        Public ReadOnly Property CalendarTimeProperties As New RepositoryItem
    End Class

    ''' <summary>A column shows DisplayMember of the DataSource row whose ValueMember equals the cell value, and edits by choosing from the list.</summary>
    Public Class RepositoryItemLookUpEdit
        Inherits RepositoryItem

        Public Property DataSource As Object
        Public Property DisplayMember As String = ""
        Public Property ValueMember As String = ""
        Public Property TextEditStyle As TextEditStyles = TextEditStyles.Standard
        Public ReadOnly Property Columns As New LookUpColumnInfoCollection

        ''' <summary>Creates one column entry for each column of the DataSource table.</summary>
        Public Sub PopulateColumns()
            Columns.Clear()
            ' Only a DataTable, a DataView or a BindingSource over one of these yields columns in
            ' this stub, so a list of plain objects leaves Columns empty, unlike DevExpress, which
            ' builds the entries from the list's properties.
            Dim t = AsTable(DataSource)
            If t Is Nothing Then Return
            For Each c As DataColumn In t.Columns
                Columns.Add(New LookUpColumnInfo(c.ColumnName, c.Caption))
            Next
        End Sub

        Friend Shared Function AsTable(source As Object) As DataTable
            If TypeOf source Is DataTable Then Return DirectCast(source, DataTable)
            If TypeOf source Is DataView Then Return DirectCast(source, DataView).Table
            If TypeOf source Is BindingSource Then Return AsTable(DirectCast(source, BindingSource).List)
            Return Nothing
        End Function
    End Class

    ''' <summary>A column shows, for each value, the image of the item holding that value.</summary>
    Public Class RepositoryItemImageComboBox
        Inherits RepositoryItem

        Public Property SmallImages As Object
        Public ReadOnly Property Items As New ImageComboBoxItemCollection

        Friend Function ImageFor(value As Object) As Image
            Dim text = If(value Is Nothing OrElse TypeOf value Is DBNull, "", value.ToString())
            For Each it In Items
                If String.Equals(If(it.Value Is Nothing, "", it.Value.ToString()), text, StringComparison.OrdinalIgnoreCase) Then
                    If TypeOf SmallImages Is DevExpress.Utils.ImageCollection Then Return DirectCast(SmallImages, DevExpress.Utils.ImageCollection).Images(it.ImageIndex)
                    If TypeOf SmallImages Is ImageList Then
                        Dim il = DirectCast(SmallImages, ImageList)
                        If it.ImageIndex >= 0 AndAlso it.ImageIndex < il.Images.Count Then Return il.Images(it.ImageIndex)
                    End If
                    Return Nothing
                End If
            Next
            Return Nothing
        End Function
    End Class

    Public Class RepositoryItemCollection
        Inherits ObjectModel.Collection(Of RepositoryItem)

        Public Sub AddRange(items As RepositoryItem())
            For Each it In items
                Add(it)
            Next
        End Sub
    End Class

End Namespace
