' Stand-in for the DevExpress PDF viewer CalleRa uses (DevExpress.XtraPdfViewer, .Bars): the pages
' of the loaded PDF, rendered to PNG by poppler-utils' pdftoppm, stacked in a scrolling panel; save
' writes a copy, print hands the file to the printer stand-in.

Namespace DevExpress.XtraPdfViewer

    ''' <summary>
    ''' Only these two zoom modes exist here; DevExpress's PdfZoomMode has more, such as fitting the
    ''' whole page into view.
    ''' </summary>
    Public Enum PdfZoomMode
        ActualSize
        FitToWidth
    End Enum

    ''' <summary>Shows a PDF document's pages one under the other.</summary>
    Public Class PdfViewer
        Inherits UserControl

        Private Const Dpi As Integer = 96
        Private Const PageGap As Integer = 6
        Private ReadOnly _pages As New Panel With {.Dock = DockStyle.Fill, .AutoScroll = True, .BackColor = Color.DimGray}
        Private _path As String
        Private _zoom As PdfZoomMode = PdfZoomMode.FitToWidth

        Public Sub New()
            Controls.Add(_pages)
            AddHandler _pages.Resize, Sub() ArrangePages()
        End Sub

        Public Property ZoomMode As PdfZoomMode
            Get
                Return _zoom
            End Get
            Set(value As PdfZoomMode)
                _zoom = value
                ArrangePages()
            End Set
        End Property

        ''' <summary>The loaded file; setting it loads that file, Nothing closes the document.</summary>
        Public Property DocumentFilePath As String
            Get
                Return _path
            End Get
            Set(value As String)
                If String.IsNullOrEmpty(value) Then CloseDocument() Else LoadDocument(value)
            End Set
        End Property

        ''' <summary>Renders every page of the file and shows them.</summary>
        Public Sub LoadDocument(path As String)
            Dim file = Tools.NativePath(path)
            If Not IO.File.Exists(file) Then Throw New IO.FileNotFoundException("PDF file not found.", path)
            Dim dir = Tools.NewTempFolder("pdfview")
            Try
                Tools.RunTool("pdftoppm", "-png -r " & Dpi & " """ & file & """ """ & IO.Path.Combine(dir, "page") & """", 120000)
                Dim images As New List(Of Image)
                For Each png In IO.Directory.GetFiles(dir, "page-*.png").OrderBy(Function(f) f.Length).ThenBy(Function(f) f, StringComparer.Ordinal)
                    Using ms As New IO.MemoryStream(IO.File.ReadAllBytes(png))
                        images.Add(New Bitmap(ms))
                    End Using
                Next
                CloseDocument()
                _pages.SuspendLayout()
                For Each img In images
                    ' Each page is a fixed bitmap rendered at 96 dpi, so its text cannot be
                    ' selected, searched or copied, unlike in DevExpress's viewer.
                    _pages.Controls.Add(New PictureBox With {.Image = img, .SizeMode = PictureBoxSizeMode.Zoom, .BackColor = Color.White})
                Next
                _pages.ResumeLayout()
                _path = path
                ArrangePages()
            Finally
                Tools.DeleteFolder(dir)
            End Try
        End Sub

        Public Sub CloseDocument()
            _path = Nothing
            For i = _pages.Controls.Count - 1 To 0 Step -1
                Dim pb = DirectCast(_pages.Controls(i), PictureBox)
                _pages.Controls.RemoveAt(i)
                If pb.Image IsNot Nothing Then pb.Image.Dispose()
                pb.Dispose()
            Next
        End Sub

        ''' <summary>Writes a copy of the loaded document.</summary>
        Public Sub SaveDocument(path As String)
            If _path Is Nothing Then Throw New InvalidOperationException("No document is loaded.")
            IO.File.Copy(Tools.NativePath(_path), Tools.NativePath(path), True)
        End Sub

        ''' <summary>Sends the loaded document to the printer.</summary>
        Public Sub Print()
            If _path Is Nothing Then Throw New InvalidOperationException("No document is loaded.")
            Printer.PrintPdf(_path)
        End Sub

        Private Sub ArrangePages()
            Dim y = PageGap + _pages.AutoScrollPosition.Y
            Dim avail = Math.Max(50, _pages.ClientSize.Width - 2 * PageGap - If(_pages.VerticalScroll.Visible, 0, SystemInformation.VerticalScrollBarWidth))
            For Each pb As PictureBox In _pages.Controls
                Dim sz = pb.Image.Size
                If _zoom = PdfZoomMode.FitToWidth Then sz = New Size(avail, CInt(sz.Height * avail / sz.Width))
                pb.Bounds = New Rectangle(Math.Max(PageGap, (_pages.ClientSize.Width - sz.Width) \ 2) + _pages.AutoScrollPosition.X, y, sz.Width, sz.Height)
                y += sz.Height + PageGap
            Next
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraPdfViewer.Bars

    ''' <summary>Inert: the viewer's tool bar is not shown.</summary>
    Public Class PdfCommandBar
        Inherits Component

        Public Property BarName As String = ""
        Public Property Control As Control
        Public Property DockCol As Integer
        Public Property DockRow As Integer
        Public Property FloatLocation As Point
        Public Property Offset As Integer
        Public Property Text As String = ""
        Public Property DockStyle As DevExpress.XtraBars.BarDockStyle
    End Class

End Namespace
