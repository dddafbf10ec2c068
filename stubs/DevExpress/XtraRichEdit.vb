' Stand-in for the DevExpress document server CalleRa uses (DevExpress.XtraRichEdit,
' DevExpress.XtraPrinting): a .docx is turned into PDF by LibreOffice headless
' (soffice --headless --convert-to pdf); printing hands that PDF to the printer stand-in.

Namespace DevExpress.XtraPrinting

    Public Enum PdfJpegImageQuality
        Highest
    End Enum

    Public Class PdfDocumentOptions
        Public Property Author As String = ""
    End Class

    ''' <summary>Export settings; LibreOffice's own defaults are used for the conversion itself.</summary>
    Public Class PdfExportOptions
        Public ReadOnly Property DocumentOptions As New PdfDocumentOptions
        Public Property Compressed As Boolean = True
        Public Property ImageQuality As PdfJpegImageQuality = PdfJpegImageQuality.Highest
    End Class

End Namespace

Namespace DevExpress.XtraRichEdit

    Public Enum DocumentFormat
        OpenXml
    End Enum

    ''' <summary>Loads a word-processing document and exports or prints it as PDF.</summary>
    Public Class RichEditDocumentServer
        Private _path As String

        Public Sub LoadDocument(fileName As String, format As DocumentFormat)
            Dim file = Tools.NativePath(fileName)
            If Not IO.File.Exists(file) Then Throw New IO.FileNotFoundException("Document not found.", fileName)
            _path = file
        End Sub

        ''' <summary>Writes the document as PDF into the stream.</summary>
        Public Sub ExportToPdf(stream As IO.Stream, options As DevExpress.XtraPrinting.PdfExportOptions)
            Dim bytes = ConvertToPdf()
            stream.Write(bytes, 0, bytes.Length)
        End Sub

        ''' <summary>Prints the document (as PDF) on the printer.</summary>
        Public Sub Print()
            Dim dir = Tools.NewTempFolder("richprint")
            Try
                Dim pdf = IO.Path.Combine(dir, IO.Path.GetFileNameWithoutExtension(_path) & ".pdf")
                IO.File.WriteAllBytes(pdf, ConvertToPdf())
                Printer.PrintPdf(pdf)
            Finally
                Tools.DeleteFolder(dir)
            End Try
        End Sub

        Private Function ConvertToPdf() As Byte()
            If _path Is Nothing Then Throw New InvalidOperationException("No document is loaded.")
            Dim dir = Tools.NewTempFolder("richedit")
            Try
                Dim src = IO.Path.Combine(dir, "document" & IO.Path.GetExtension(_path))
                IO.File.Copy(_path, src)
                ' A profile of our own keeps this conversion apart from any LibreOffice already running.
                Dim profile = New Uri(IO.Path.Combine(IO.Path.GetTempPath(), "callera-lo-profile")).AbsoluteUri
                Tools.RunTool("soffice", "-env:UserInstallation=" & profile & " --headless --norestore --convert-to pdf --outdir """ & dir & """ """ & src & """", 180000)
                Dim pdf = IO.Path.Combine(dir, "document.pdf")
                If Not IO.File.Exists(pdf) Then Throw New InvalidOperationException("LibreOffice produced no PDF for " & _path)
                Return IO.File.ReadAllBytes(pdf)
            Finally
                Tools.DeleteFolder(dir)
            End Try
        End Function

    End Class

End Namespace
