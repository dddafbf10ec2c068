' Stand-in for the DevExpress utility types CalleRa uses (DevExpress.Utils, .Utils.Menu,
' .Utils.Behaviors, DevExpress.LookAndFeel, DevExpress.Data): enums, appearance settings, image
' collections and menu items, written from the program's calls on System.Windows.Forms.

Namespace DevExpress.Utils

    Public Enum DefaultBoolean
        [True]
        [False]
        [Default]
    End Enum

    Public Enum HorzAlignment
        [Default]
        Near
        Center
    End Enum

    Public Enum Locations
        [Default]
        Right
    End Enum

    Public Class TextOptions
        Public Property HAlignment As HorzAlignment = HorzAlignment.Default
    End Class

    Public Class AppearanceOptions
        Public Property UseBackColor As Boolean
    End Class

    ''' <summary>Colours and font change of a cell, node or menu item.</summary>
    Public Class AppearanceObject
        Public Property BackColor As Color = Color.Empty
        Public Property ForeColor As Color = Color.Empty
        Public Property FontStyleDelta As FontStyle = FontStyle.Regular
        Public ReadOnly Property Options As New AppearanceOptions
        Public ReadOnly Property TextOptions As New TextOptions
    End Class

    ''' <summary>Images loaded from a resource: a single picture, or a strip of square images side by side.</summary>
    Public Class ImageCollectionStreamer
        Friend ReadOnly Images As New List(Of Image)

        Public Sub New()
        End Sub

        ''' <summary>Used by resources that refer to an image file (the file's bytes come as a stream).</summary>
        Public Sub New(stream As IO.Stream)
            Images.AddRange(SplitStrip(Image.FromStream(stream)))
        End Sub

        Friend Shared Function SplitStrip(img As Image) As List(Of Image)
            Dim list As New List(Of Image)
            Dim side = img.Height
            If side <= 0 OrElse img.Width <= side OrElse img.Width Mod side <> 0 Then
                list.Add(New Bitmap(img))
                Return list
            End If
            For x = 0 To img.Width - side Step side
                Dim part As New Bitmap(side, side)
                Using g = Graphics.FromImage(part)
                    g.DrawImage(img, New Rectangle(0, 0, side, side), New Rectangle(x, 0, side, side), GraphicsUnit.Pixel)
                End Using
                list.Add(part)
            Next
            Return list
        End Function
    End Class

    Public Class ImageCollectionImages
        Private ReadOnly _images As New List(Of Image)
        Private ReadOnly _keys As New Dictionary(Of Integer, String)

        Default Public ReadOnly Property Item(index As Integer) As Image
            Get
                If index < 0 OrElse index >= _images.Count Then Return Nothing
                Return _images(index)
            End Get
        End Property

        Public Sub Add(img As Image)
            _images.Add(img)
        End Sub

        Public Sub Clear()
            _images.Clear()
        End Sub

        Public Sub SetKeyName(index As Integer, name As String)
            _keys(index) = name
        End Sub
    End Class

    ''' <summary>A list of images (the image combo box takes its pictures from it).</summary>
    Public Class ImageCollection
        Inherits Component
        Implements ISupportInitialize

        Public ReadOnly Property Images As New ImageCollectionImages

        Public Sub New()
        End Sub

        Public Sub New(container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        ''' <summary>Accepts an ImageCollectionStreamer, an Image (split when it is a strip) or Nothing.</summary>
        Public Property ImageStream As Object
            Get
                Return Nothing
            End Get
            Set(value As Object)
                Images.Clear()
                If TypeOf value Is ImageCollectionStreamer Then
                    For Each img In DirectCast(value, ImageCollectionStreamer).Images
                        Images.Add(img)
                    Next
                ElseIf TypeOf value Is Image Then
                    For Each img In ImageCollectionStreamer.SplitStrip(DirectCast(value, Image))
                        Images.Add(img)
                    Next
                End If
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace

Namespace DevExpress.Utils.Menu

    ''' <summary>A menu entry with a caption and a click handler.</summary>
    Public Class DXMenuItem
        Public Property Caption As String
        Public Event Click As EventHandler

        Public Sub New(caption As String, click As EventHandler)
            Me.Caption = caption
            If click IsNot Nothing Then AddHandler Me.Click, click
        End Sub

        Friend Function ToToolStripItem() As ToolStripMenuItem
            Dim mi As New ToolStripMenuItem(Caption)
            AddHandler mi.Click, Sub() RaiseEvent Click(Me, EventArgs.Empty)
            Return mi
        End Function
    End Class

    Public Class DXMenuItemCollection
        Inherits ObjectModel.Collection(Of DXMenuItem)
    End Class

End Namespace

Namespace DevExpress.Utils.Behaviors

    ''' <summary>Inert: the designer adds it, the program attaches no behaviour.</summary>
    Public Class BehaviorManager
        Inherits Component
        Implements ISupportInitialize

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

Namespace DevExpress.LookAndFeel

    Public Class UserLookAndFeel
        Public Property SkinName As String = ""
    End Class

    ''' <summary>Inert: skins are not drawn, the system look is kept.</summary>
    Public Class DefaultLookAndFeel
        Inherits Component

        Public ReadOnly Property LookAndFeel As New UserLookAndFeel

        Public Sub New()
        End Sub

        Public Sub New(container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub
    End Class

End Namespace

Namespace DevExpress.Data

    Public Enum UnboundColumnType
        Bound
        [Integer]
        [String]
        [Object]
    End Enum

    Public Enum ColumnSortOrder
        None
        Ascending
    End Enum

    Public Enum SummaryItemType
        Count
    End Enum

End Namespace
