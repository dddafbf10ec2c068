' Converts legacy Word .doc files to .docx by driving a Word application through COM interop,
' either for every .doc under a folder tree or for one named file. Both functions start one Word
' instance and run each source through the same steps: open, convert, save in the XML document
' format, then close. They quit Word before returning. If a step inside the conversion block
' throws, the open document is closed unsaved and Word is quit.
Imports Microsoft.Office.Interop
Namespace CertificateBinding
Module LegacyDocConverter
    ''' <summary>
    ''' Returns the number of files saved. A missing folder gives 0, and an exception raised before
    ''' the conversion block, such as failing to start Word, also returns 0.
    ''' </summary>
    Public Function ConvertFolder(ByVal folderPath As String) As Integer
        Dim convertedCount As Integer = 0
        Try
            If Not IO.Directory.Exists(folderPath) Then Return convertedCount
            Dim oApp As New Word.Application
            Dim doc As Word.Document
            Dim oFormat As Object = Word.WdSaveFormat.wdFormatXMLDocument
            Dim oDir = New IO.DirectoryInfo(folderPath)
            Try
                For Each oFile In oDir.GetFiles("*.doc", IO.SearchOption.AllDirectories)
                    ' GetFiles with "*.doc" also matches longer extensions such as .docx, so this
                    ' exact, lower-cased comparison keeps only true .doc files.
                    If oFile.Extension.ToLower = ".doc" Then
                        ' A .doc whose sibling .docx already exists is skipped, so a rerun
                        ' converts only new files; for example, report.doc beside report.docx is
                        ' not counted.
                        If Not IO.File.Exists(IO.Path.ChangeExtension(oFile.FullName, ".docx")) Then
                            Dim sourceArg As Object = oFile.FullName
                            Dim targetArg As Object = IO.Path.ChangeExtension(oFile.FullName, ".docx")
                            doc = oApp.Documents.Open(sourceArg)
                            doc.Convert()
                            doc.SaveAs(targetArg, oFormat)
                            doc.Close()
                            doc = Nothing
                            convertedCount += 1
                        End If

                    End If
                Next
                If oApp IsNot Nothing Then oApp.Quit()
                oApp = Nothing
                Return convertedCount
            Catch ex As Exception
                ' A document left open by a failed Convert or SaveAs is closed unsaved first.
                If doc IsNot Nothing Then doc.Close(False)
                If oApp IsNot Nothing Then oApp.Quit()
                oApp = Nothing
                ' The count of files already saved is still returned. If the third of five files
                ' throws, the result is 2 and the rest are not tried.
                Return convertedCount
            End Try

        Catch ex As Exception

            Return 0
        End Try
    End Function
    ''' <summary>
    ''' overwriteFlag "1" deletes an existing target without asking. Any other value asks the user
    ''' Yes/No, and declining returns False before Word is started.
    ''' </summary>
    Public Function ConvertFile(ByVal sourcePath As String,
                                ByVal targetPath As String,
                                ByVal overwriteFlag As String ''flag_always
                                ) As Boolean
        Try
            If Not IO.File.Exists(sourcePath) Then
                MessageBox.Show("חסר קובץ מקור להמרה  : " & ChrW(13) & ChrW(10) & sourcePath)
                Return False
            End If
            If IO.File.Exists(targetPath) Then
                If overwriteFlag = "1" Then
                    IO.File.Delete(targetPath)
                Else
                    If MessageBox.Show("קיים מסמך ביעד, האם לשכתב", "היכל המשפט", MessageBoxButtons.YesNo) = DialogResult.Yes Then
                        IO.File.Delete(targetPath)
                    Else
                        Return False
                    End If
                End If

            End If
            Dim oApp As New Word.Application
            Dim doc As Word.Document
            Dim oFormat As Object = Word.WdSaveFormat.wdFormatXMLDocument
            Try
                Dim oFile As New IO.FileInfo(sourcePath)
                If oFile.Extension.ToLower = ".doc" Then
                    ' A source that is not .doc still returns True without converting.
                    If Not IO.File.Exists(targetPath) Then
                        Dim sourceArg As Object = oFile.FullName
                        Dim targetArg As Object = targetPath
                        doc = oApp.Documents.Open(sourceArg)
                        doc.Convert()
                        doc.SaveAs(targetArg, oFormat)
                        doc.Close()
                        doc = Nothing
                    End If

                End If
                If oApp IsNot Nothing Then oApp.Quit()
                oApp = Nothing
                ' By this point any earlier target was deleted, so a .doc source is always
                ' converted here.
                Return True
            Catch ex As Exception
                ' A document left open by a failed Convert or SaveAs is closed unsaved first.
                If doc IsNot Nothing Then doc.Close(False)
                If oApp IsNot Nothing Then oApp.Quit()
                oApp = Nothing
                Return False
            End Try

        Catch ex As Exception

            Return False
        End Try
    End Function

End Module
End Namespace
