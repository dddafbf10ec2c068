' A tools form whose buttons each pass fixed file or folder paths to a shared static command in
' CertificateBinding.DocumentCommands, LegacyDocConverter or DocumentSigner. The handlers keep no
' fields and share no state, so each button works on its own and in any order. Only the sign
' button chains two calls, exporting a document to PDF and then signing that PDF.
Imports System.IO
Namespace CalleRa
Public Class frmTools
    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Private Sub btnCreateDocxFromDotx_Click(sender As Object, e As EventArgs) Handles btnCreateDocxFromDotx.Click
        Dim docx As String = String.Empty
        Dim dotx As String = String.Empty
        ' The template path goes first and the output document path second.
        CertificateBinding.DocumentCommands.CreateDocumentFromTemplate(dotx, docx)
    End Sub

    Private Sub btnOpenMicrosoftWord_Click(sender As Object, e As EventArgs) Handles btnOpenMicrosoftWord.Click
        Dim path As String = String.Empty
        CertificateBinding.DocumentCommands.OpenInWord(path)

    End Sub

    Private Sub btnSearchAndReplace_Click(sender As Object, e As EventArgs) Handles btnSearchAndReplace.Click
        Dim docxPath As String = String.Empty
        Dim phrasesPath As String = String.Empty
        CertificateBinding.DocumentCommands.ApplyFlatReplacements(docxPath, phrasesPath)
    End Sub

    Private Sub btnConvertDocToDocx_Click(sender As Object, e As EventArgs) Handles btnConvertDocToDocx.Click
        Dim folder As String = String.Empty
        CertificateBinding.LegacyDocConverter.ConvertFolder(folder)
    End Sub

    Private Sub btnFullCircle_Click(sender As Object, e As EventArgs) Handles btnFullCircle.Click
        Dim jobIniPath As String = String.Empty
        CertificateBinding.DocumentCommands.RunIniJob(jobIniPath)
    End Sub

    Private Sub btnFindAllMarks_Click(sender As Object, e As EventArgs) Handles btnFindAllMarks.Click
        Dim docxPath As String = String.Empty
        Dim phrasesPath As String = String.Empty
        Dim resultPath As String = String.Empty
        docxPath = "F:\Valrira32\DOCS\Templates\חוב עבר - מזונות ביטוח לאומי.docx"
        Dim docPath As String = "F:\VS2019P\WUtil\test.ini"
        Dim joinPath As String = "F:\VS2019P\WUtil\restest.ini"
        ' The template path comes first, followed by the two ini paths in the order docPath, then
        ' joinPath.
        CertificateBinding.DocumentCommands.BuildFieldsIniFromFlatTemplate(docxPath, docPath, joinPath)
    End Sub

    Private Sub btnMergeFieldsContent_Click(sender As Object, e As EventArgs) Handles btnMergeFieldsContent.Click
        Dim docxPath As String = String.Empty
        Dim phrasesPath As String = String.Empty
        Dim resultPath As String = String.Empty
        docxPath = "F:\Valrira32\DOCS\Templates\docwithfields.docx"
        Dim docPath As String = "F:\VS2019P\WUtil\test.ini"
        Dim joinPath As String = "F:\VS2019P\WUtil\restest.ini"
        ' These assignments replace the docxPath and joinPath values set above, so the merge uses
        ' these two files.
        docxPath = "F:\VS2019P\WUtil\Docs\t2990atest.docx"
        joinPath = "F:\VS2019P\WUtil\Docs\t2990aVals.ini"
        CertificateBinding.DocumentCommands.MergeFieldsFromIni(docxPath, joinPath)
    End Sub
    Private Sub btnFindAllBookmarks_Click(sender As Object, e As EventArgs) Handles btnFindAllBookmarks.Click
        ' The document to read comes first and the ini file to write comes second.
        CertificateBinding.DocumentCommands.ExportBookmarksToIni("F:\VS2019P\WUtil\Docs\t2990a.docx", "F:\VS2019P\WUtil\Docs\t2990a.ini")
    End Sub
    Private Sub btnExportToPdf_Click(sender As Object, e As EventArgs) Handles btnExportToPdf.Click
    End Sub
    Private Sub btnSign_Click(sender As Object, e As EventArgs) Handles btnSign.Click
        Dim docxPath As String = "F:\books\newOffers202004.docx"
        Dim pdfPath As String = "F:\books\newOffers202004.pdf"
        Dim signPath As String = "F:\books\newOffers202004.pdf.sgn"
        ' The export has to finish before signing, because SignFile reads the PDF that this call
        ' writes to pdfPath.
        CertificateBinding.DocumentCommands.ExportDocumentToPdf(docxPath, pdfPath, False, False, False)

        ' SignFile takes the PDF and a separate signature path and returns a string, which is
        ' shown unchanged.
        Dim res As String = CertificateBinding.DocumentSigner.SignFile(pdfPath, signPath)
        MessageBox.Show(res)
    End Sub
End Class
End Namespace
