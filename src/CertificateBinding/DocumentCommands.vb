' Turns a Word template into a filled document and, if asked, a PDF, either from a command-line
' switch or from a job INI. RunIniJob runs the whole chain: it copies the template as a .docx,
' applies FlatMerge text replacements, then fills MERGEFIELDs, bookmarks and Table1 to Table10
' cells from FieldsMerge, then exports, prints or opens the result. Every INI reader loads a UTF-8
' MadMilkman.Ini file into a dictionary before it touches the document. Bookmark lookups share
' FindBookmarkStart and FindBookmarkEnd, which search footers, then headers, then the body. The
' merge pass reopens the file several times, closing each open before the next, so each step sees
' the saved result of the one before.
Imports MadMilkman.Ini
Imports DocumentFormat.OpenXml
Imports System.IO
Imports System.Text.RegularExpressions
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Wordprocessing
Imports DevExpress.XtraRichEdit
Imports DevExpress.XtraPrinting
Imports OpenXmlPowerTools
Namespace CertificateBinding
    Module DocumentCommands
        ''' <summary>
        ''' args(1) selects the action and args(2) holds the main path; args(0) is never read. Only
        ''' -Convert and -ConvertOne return a value of their own. Every other handled switch runs to
        ''' the end of the function, which returns the Integer default of 0, so the result of
        ''' RunIniJob under -FullCircle is not passed back.
        ''' </summary>
        Public Function RunCommand(ByRef args() As String) As Integer
            ' Count here is the LINQ extension on the array, so {"x", "-Open"} has a count of 2
            ' and returns 0 before any switch is read.
            If args.Count < 3 Then Return 0
            Select Case args(1)
                Case "-Open"
                    OpenInWord(args(2))
                Case "-Merge"
                Case "-Print"
                Case "-Convert"
                    Return LegacyDocConverter.ConvertFolder(args(2))
                Case "-ExportToPdfOnly"
                    Dim exeFolder As String = ""
                    ' DirectoryName has no trailing separator and args(2) is appended as is, so
                    ' args(2) must start with one: a folder of C:\App plus "\job.ini" gives
                    ' C:\App\job.ini.
                    exeFolder = New System.IO.FileInfo(System.Windows.Forms.Application.ExecutablePath).DirectoryName
                    ExportIniJobToPdf(exeFolder & args(2))
                Case "-ExportToPdf"
                    ' args(3) is the PDF path. Passing overwriteNoAsk True deletes an existing PDF
                    ' without a prompt, and nothing is opened or printed.
                    ExportDocumentToPdf(args(2), args(3), False, True, False)
                Case "-ConvertOne"
                    ' args(2) to args(4) are passed to LegacyDocConverter.ConvertFile unchanged.
                    Return LegacyDocConverter.ConvertFile(args(2), args(3), args(4))
                Case "-FullCircle"
                    RunIniJob(args(2))
                Case Else
                    Return 0
            End Select
        End Function
        ''' <summary>
        ''' Builds the FieldsMerge key list that MergeFieldsFromIni later reads. It writes one key
        ''' with an empty value for each bookmark start found in the footers, headers and body, in
        ''' that order. A name found in more than one part is passed to Keys.Add again. The function
        ''' has no Return, so it yields 0.
        ''' </summary>
        Public Function ExportBookmarksToIni(ByVal documentPath As String, ByVal iniPath As String) As Integer
            Dim options As New MadMilkman.Ini.IniOptions
            Dim outputIni As New MadMilkman.Ini.IniFile(options)
            Dim fieldsSection As New MadMilkman.Ini.IniSection(outputIni, "FieldsMerge")
            outputIni.Sections.Add(fieldsSection)
            ' Opening the package with FileAccess.Read leaves the .docx unchanged. The package
            ' outlives the WordprocessingDocument built on it and is closed after it.
            Dim documentPackage As System.IO.Packaging.Package = System.IO.Packaging.Package.Open(documentPath, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim wordDocument As DocumentFormat.OpenXml.Packaging.WordprocessingDocument = DocumentFormat.OpenXml.Packaging.WordprocessingDocument.Open(documentPackage)
            For Each footerEntry As DocumentFormat.OpenXml.Packaging.FooterPart In wordDocument.MainDocumentPart.FooterParts
                For Each bookmark As DocumentFormat.OpenXml.Wordprocessing.BookmarkStart In footerEntry.Footer.Descendants(Of DocumentFormat.OpenXml.Wordprocessing.BookmarkStart)()
                    Dim newKey As New MadMilkman.Ini.IniKey(outputIni, bookmark.Name, "")
                    fieldsSection.Keys.Add(newKey)
                Next
            Next
            For Each headerEntry As DocumentFormat.OpenXml.Packaging.HeaderPart In wordDocument.MainDocumentPart.HeaderParts
                For Each bookmark As DocumentFormat.OpenXml.Wordprocessing.BookmarkStart In headerEntry.Header.Descendants(Of DocumentFormat.OpenXml.Wordprocessing.BookmarkStart)()
                    Dim newKey As New MadMilkman.Ini.IniKey(outputIni, bookmark.Name, "")
                    fieldsSection.Keys.Add(newKey)
                Next
            Next
            For Each bookmark As DocumentFormat.OpenXml.Wordprocessing.BookmarkStart In wordDocument.MainDocumentPart.RootElement.Descendants(Of DocumentFormat.OpenXml.Wordprocessing.BookmarkStart)()
                ' The loop variable is already typed as BookmarkStart, so this test passes for
                ' every element.
                If TypeOf (bookmark) Is BookmarkStart Then
                    Dim newKey As New MadMilkman.Ini.IniKey(outputIni, bookmark.Name, "")
                    fieldsSection.Keys.Add(newKey)
                End If
            Next
            outputIni.Save(iniPath)
            wordDocument.Close()
            documentPackage.Close()
        End Function
        ''' <summary>
        ''' The name match uses CompareMethod.Text, so "CaseNo" matches "CASENO". The first match
        ''' wins in the order footers, headers, body, which means a footer bookmark hides a body
        ''' bookmark with the same name. Returns Nothing when no bookmark matches.
        ''' </summary>
        Private Function FindBookmarkStart(ByVal wordDocument As WordprocessingDocument, ByVal bookmarkName As String) As BookmarkStart
            For Each footerEntry As DocumentFormat.OpenXml.Packaging.FooterPart In wordDocument.MainDocumentPart.FooterParts
                For Each bookmark As DocumentFormat.OpenXml.Wordprocessing.BookmarkStart In footerEntry.Footer.Descendants(Of DocumentFormat.OpenXml.Wordprocessing.BookmarkStart)()
                    If StrComp(bookmark.Name, bookmarkName, CompareMethod.Text) = 0 Then Return bookmark
                Next
            Next
            For Each headerEntry As DocumentFormat.OpenXml.Packaging.HeaderPart In wordDocument.MainDocumentPart.HeaderParts
                For Each bookmark As DocumentFormat.OpenXml.Wordprocessing.BookmarkStart In headerEntry.Header.Descendants(Of DocumentFormat.OpenXml.Wordprocessing.BookmarkStart)()
                    If StrComp(bookmark.Name, bookmarkName, CompareMethod.Text) = 0 Then Return bookmark
                Next
            Next
            For Each bookmark As DocumentFormat.OpenXml.Wordprocessing.BookmarkStart In wordDocument.MainDocumentPart.RootElement.Descendants(Of DocumentFormat.OpenXml.Wordprocessing.BookmarkStart)()
                If TypeOf (bookmark) Is BookmarkStart Then
                    If StrComp(bookmark.Name, bookmarkName, CompareMethod.Text) = 0 Then Return bookmark
                End If
            Next
            Return Nothing
        End Function
        ''' <summary>
        ''' Clears the current content of a named bookmark so that InsertTextAtBookmark can put new
        ''' text in its place. Only siblings of the start mark are visited. The loop stops at the
        ''' end mark with the same id, or at the last child of the parent when that end mark is not
        ''' a sibling. Every visited sibling is removed.
        ''' </summary>
        Private Sub ClearBookmarkContent(ByVal wordDocument As WordprocessingDocument, ByVal bookmarkName As String)
            Dim bookmark As DocumentFormat.OpenXml.Wordprocessing.BookmarkStart = FindBookmarkStart(wordDocument, bookmarkName)
            If bookmark Is Nothing Then Exit Sub
            ' Start and end marks are paired by w:id, not by name, so the end mark is looked up by
            ' the id of the start mark that was found.
            Dim endMark As DocumentFormat.OpenXml.Wordprocessing.BookmarkEnd = FindBookmarkEnd(wordDocument, bookmark.Id)
            While True
                Dim sibling As OpenXmlElement = bookmark.NextSibling
                If sibling Is Nothing Then Exit While
                ' A BookmarkEnd that belongs to another bookmark is removed like any other
                ' sibling. Only the matching end mark stops the loop.
                If TypeOf (sibling) Is DocumentFormat.OpenXml.Wordprocessing.BookmarkEnd AndAlso (sibling Is endMark) Then Exit While
                sibling.Remove()
            End While
        End Sub
        ''' <summary>
        ''' Compares ids ordinally and skips end marks that have no id attribute. Searches in the
        ''' same part order as FindBookmarkStart and returns Nothing when no end mark matches.
        ''' </summary>
        Private Function FindBookmarkEnd(ByVal wordDocument As WordprocessingDocument, ByVal bookmarkId As String) As BookmarkEnd
            For Each footerEntry As DocumentFormat.OpenXml.Packaging.FooterPart In wordDocument.MainDocumentPart.FooterParts
                For Each endMark As DocumentFormat.OpenXml.Wordprocessing.BookmarkEnd In footerEntry.Footer.Descendants(Of DocumentFormat.OpenXml.Wordprocessing.BookmarkEnd)()
                    If endMark.Id IsNot Nothing AndAlso String.Equals(endMark.Id.Value, bookmarkId) Then Return endMark
                Next
            Next
            For Each headerEntry As DocumentFormat.OpenXml.Packaging.HeaderPart In wordDocument.MainDocumentPart.HeaderParts
                For Each endMark As BookmarkEnd In headerEntry.Header.Descendants(Of BookmarkEnd)()
                    If endMark.Id IsNot Nothing AndAlso String.Equals(endMark.Id.Value, bookmarkId) Then Return endMark
                Next
            Next
            For Each endMark As BookmarkEnd In wordDocument.MainDocumentPart.RootElement.Descendants(Of BookmarkEnd)()
                If endMark.Id IsNot Nothing AndAlso String.Equals(endMark.Id.Value, bookmarkId) Then Return endMark
            Next
            Return Nothing
        End Function
        ''' <summary>
        ''' Writes a target INI listing only the FlatMerge keys whose #name# placeholder occurs in
        ''' the document's paragraphs. Each listed key gets an empty value, and an empty FieldsMerge
        ''' section is added after them. Returns False when the source INI is missing or has no
        ''' FlatMerge section. Any exception is logged and also gives False.
        ''' </summary>
        Public Function BuildFieldsIniFromFlatTemplate(ByVal documentPath As String, ByVal sourceIniPath As String, ByVal targetIniPath As String) As Boolean
            Try
                If Not IO.File.Exists(sourceIniPath) Then Return False
                Dim options As New MadMilkman.Ini.IniOptions
                options.Encoding = System.Text.Encoding.UTF8
                Dim sourceIni As New MadMilkman.Ini.IniFile(options)
                Dim outputIni As New MadMilkman.Ini.IniFile(options)
                Dim flatSection As New MadMilkman.Ini.IniSection(outputIni, "FlatMerge")
                outputIni.Sections.Add(flatSection)
                sourceIni.Load(sourceIniPath)
                Dim fieldValues As New Dictionary(Of String, String)
                Dim sourceSection As IniSection = sourceIni.Sections("FlatMerge")
                If sourceSection Is Nothing Then Return False
                For Each fieldKey As IniKey In sourceSection.Keys
                    ' Both branches store the key, so an empty value is kept as "". Two keys with
                    ' the same name make Dictionary.Add throw, and the catch then returns False.
                    If fieldKey.Value <> String.Empty Then
                        fieldValues.Add(fieldKey.Name, fieldKey.Value)
                    Else
                        fieldValues.Add(fieldKey.Name, "")
                    End If
                Next
                Dim documentPackage As System.IO.Packaging.Package = System.IO.Packaging.Package.Open(documentPath, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                Dim wordDocument As DocumentFormat.OpenXml.Packaging.WordprocessingDocument = WordprocessingDocument.Open(documentPackage)
                Using wordDocument
                    Dim matchCount As Integer
                    Dim documentXml As System.Xml.Linq.XDocument = wordDocument.MainDocumentPart.GetXDocument()
                    ' GetXDocument from OpenXmlPowerTools exposes the main part as an XDocument.
                    ' W.p selects every w:p in it, including paragraphs inside tables.
                    Dim paragraphs As IEnumerable(Of System.Xml.Linq.XElement) = documentXml.Descendants(W.p)
                    For Each fieldValue As KeyValuePair(Of String, String) In fieldValues
                        ' The key goes into the pattern unescaped and matching ignores case. Key
                        ' "Name" gives #Name#, which also matches "#NAME#". Regex metacharacters
                        ' in a key keep their regex meaning.
                        Dim placeholder As New Regex("#" & fieldValue.Key & "#", RegexOptions.IgnoreCase)
                        ' Returns how many placeholder matches OpenXmlRegex finds across the
                        ' paragraphs. Zero leaves the key out of the output.
                        matchCount = OpenXmlRegex.Match(paragraphs, placeholder)
                        If matchCount > 0 Then
                            Dim newKey As New MadMilkman.Ini.IniKey(outputIni, fieldValue.Key, "")
                            flatSection.Keys.Add(newKey)
                        End If
                    Next
                    Dim fieldsSection As New MadMilkman.Ini.IniSection(outputIni, "FieldsMerge")
                    outputIni.Sections.Add(fieldsSection)
                    ' Any existing target file is deleted first, so the saved INI contains only
                    ' what was built here.
                    If IO.File.Exists(targetIniPath) Then IO.File.Delete(targetIniPath)
                    outputIni.Save(targetIniPath)
                    wordDocument.Close()
                End Using
                documentPackage.Close()
                Return True
            Catch ex As Exception
                CourtDocumentHub.LogError(ex, "")
                Return False
            End Try
        End Function
        ''' <summary>
        ''' Reads FlatMerge and calls TextReplacer.SearchAndReplace once for each key, with
        ''' matchCase False. The search text is the key name exactly as stored, and an empty value
        ''' replaces the found text with nothing. Returns False when the INI or the section is
        ''' missing. An exception is logged and gives False.
        ''' </summary>
        Public Function ApplyFlatReplacements(ByVal documentPath As String, ByVal iniPath As String) As Boolean
            Try
                If Not IO.File.Exists(iniPath) Then Return False
                Dim options As New MadMilkman.Ini.IniOptions
                options.Encoding = System.Text.Encoding.UTF8
                Dim sourceIni As New MadMilkman.Ini.IniFile(options)
                sourceIni.Load(iniPath)
                Dim fieldValues As New Dictionary(Of String, String)
                Dim sourceSection As IniSection = sourceIni.Sections("FlatMerge")
                If sourceSection Is Nothing Then Return False
                For Each fieldKey As IniKey In sourceSection.Keys
                    If fieldKey.Value <> String.Empty Then
                        fieldValues.Add(fieldKey.Name, fieldKey.Value)
                    Else
                        fieldValues.Add(fieldKey.Name, "")
                    End If
                Next
                ' The document is opened for editing and saved within the Using, so all the
                ' replacements reach the file in a single write.
                Dim wordDocument As DocumentFormat.OpenXml.Packaging.WordprocessingDocument = WordprocessingDocument.Open(documentPath, True)
                Using wordDocument
                    For Each fieldValue As KeyValuePair(Of String, String) In fieldValues
                        TextReplacer.SearchAndReplace(wordDocument, fieldValue.Key, fieldValue.Value, False)
                    Next
                    wordDocument.Save()
                    wordDocument.Close()
                End Using
                Return True
            Catch ex As Exception
                CourtDocumentHub.LogError(ex, "")
                Return False
            End Try
        End Function
        ''' <summary>
        ''' Loads the document named by key a of the Files section and writes it as a PDF to the
        ''' path in key p. Any existing PDF is deleted first. A missing job file shows a message box
        ''' and returns False. Any other exception on the way is logged and gives False.
        ''' </summary>
        Public Function ExportIniJobToPdf(ByVal jobIniPath As String) As Boolean
            Try
                If IO.File.Exists(jobIniPath) = False Then
                    System.Windows.Forms.MessageBox.Show("חסר הקובץ" & vbCrLf & jobIniPath)
                    Return False
                End If
                Dim documentPath As String = String.Empty
                Dim pdfPath As String = String.Empty
                Dim options As New MadMilkman.Ini.IniOptions
                options.Encoding = System.Text.Encoding.UTF8
                Dim jobIni As New MadMilkman.Ini.IniFile(options)
                jobIni.Load(jobIniPath)
                With jobIni.Sections("Files")
                    documentPath = .Keys("a").Value
                    pdfPath = .Keys("p").Value
                    If IO.File.Exists(pdfPath) Then IO.File.Delete(pdfPath)
                    Dim richServer As New RichEditDocumentServer
                    ' The source is always parsed as OpenXml, so key a must name a .docx-format
                    ' file.
                    richServer.LoadDocument(documentPath, DevExpress.XtraRichEdit.DocumentFormat.OpenXml)

                    Dim pdfOptions As New PdfExportOptions
                    pdfOptions.DocumentOptions.Author = ""
                    ' The PDF is written uncompressed, with the highest JPEG quality and an empty
                    ' Author property. ExportDocumentToPdf uses the same settings.
                    pdfOptions.Compressed = False
                    pdfOptions.ImageQuality = PdfJpegImageQuality.Highest
                    Using pdfStream As New IO.FileStream(pdfPath, IO.FileMode.Create)
                        richServer.ExportToPdf(pdfStream, pdfOptions)
                    End Using
                End With
                Return True
            Catch ex As Exception
                CourtDocumentHub.LogError(ex, "")
                Return False
            End Try
        End Function
        ''' <summary>
        ''' When the PDF already exists, it is deleted silently if overwriteNoAsk is set. Otherwise
        ''' the user is asked, and No returns False before anything is loaded. Printing sends the
        ''' loaded document, not the PDF, to the printer before the export. When openAtLast is set,
        ''' a viewer is launched with the finished PDF.
        ''' </summary>
        Public Function ExportDocumentToPdf(ByVal sourcePath As String, ByVal pdfPath As String, ByVal openAtLast As Boolean, ByVal overwriteNoAsk As Boolean, ByVal printAtLast As Boolean) As Boolean
            Try
                If IO.File.Exists(pdfPath) Then
                    If overwriteNoAsk Then
                        IO.File.Delete(pdfPath)
                    Else
                        If MessageBox.Show("קיים מסמך ביעד, האם לשכתב", "היכל המשפט", MessageBoxButtons.YesNo) = DialogResult.Yes Then
                            IO.File.Delete(pdfPath)
                        Else
                            Return False
                        End If
                    End If
                End If

                Dim richServer As New DevExpress.XtraRichEdit.RichEditDocumentServer
                richServer.LoadDocument(sourcePath, DevExpress.XtraRichEdit.DocumentFormat.OpenXml)

                If printAtLast Then
                    ' Print runs before the export, so a print failure jumps to the outer catch
                    ' and no PDF is written.
                    richServer.Print()
                End If
                'Save the PDF document
                Dim pdfOptions As New DevExpress.XtraPrinting.PdfExportOptions
                pdfOptions.DocumentOptions.Author = ""
                pdfOptions.Compressed = False
                pdfOptions.ImageQuality = DevExpress.XtraPrinting.PdfJpegImageQuality.Highest
                Using pdfStream As New IO.FileStream(pdfPath, IO.FileMode.Create)
                    richServer.ExportToPdf(pdfStream, pdfOptions)
                End Using
                If openAtLast Then
                    Try
                        If IO.File.Exists(pdfPath) Then
                            Dim startInfo As New System.Diagnostics.ProcessStartInfo
                            startInfo.FileName = "AcroRd32.EXE"
                            ' Wrapping the path in quotes keeps paths with spaces as one argument:
                            ' C:\My Docs\a.pdf becomes "C:\My Docs\a.pdf".
                            startInfo.Arguments = """" & pdfPath & """"
                            startInfo.WindowStyle = ProcessWindowStyle.Normal
                            System.Diagnostics.Process.Start(startInfo)
                        End If
                    Catch ex As Exception
                        CourtDocumentHub.LogError(ex, "")
                        ' If the named viewer fails to start, the PDF path itself goes to
                        ' Process.Start. An exception from that call reaches the outer catch, and
                        ' the method returns False even though the PDF was written.
                        System.Diagnostics.Process.Start(pdfPath)
                    End Try
                End If
                Return True
            Catch ex As Exception
                CourtDocumentHub.LogError(ex, "")
                Return False
            End Try
        End Function
        ''' <summary>
        ''' Pairs patterns(i) with replacements(i) and applies each pair as a case-insensitive regex
        ''' to the raw XML text of the main part, markup included. Each pattern sees the output of
        ''' the ones before it. A duplicate pattern makes Dictionary.Add throw, and so does a
        ''' replacements array shorter than patterns.
        ''' </summary>
        Private Sub ReplaceInDocumentXml(ByVal documentPath As String, ByVal patterns As String(), ByVal replacements As String())
            Dim separators As Char() = New Char(0) {","c}
            Dim patternList As String() = patterns
            Dim replacementList As String() = replacements
            Dim replacementMap As New Dictionary(Of String, String)
            For index As Integer = 0 To patternList.Count - 1
                replacementMap.Add(patternList(index), replacementList(index))
            Next
            Dim wordDocument As WordprocessingDocument = WordprocessingDocument.Open(documentPath, True)
            Using wordDocument
                Dim documentXml As String = Nothing
                ' The whole part is read into a string and its reader closed before the write-back
                ' stream is opened on the same part.
                Dim reader As StreamReader = New StreamReader(wordDocument.MainDocumentPart.GetStream())
                Using reader
                    documentXml = reader.ReadToEnd()
                End Using
                For Each replacement As KeyValuePair(Of String, String) In replacementMap
                    Dim pattern As New Regex(replacement.Key, RegexOptions.IgnoreCase)
                    documentXml = pattern.Replace(documentXml, replacement.Value)
                Next
                ' GetStream(FileMode.Create) truncates the part, so the written text replaces the
                ' old XML completely.
                Dim writer As StreamWriter = New StreamWriter(wordDocument.MainDocumentPart.GetStream(FileMode.Create))
                Using writer
                    writer.Write(documentXml)
                End Using
                writer.Close()
                wordDocument.Close()
            End Using
        End Sub
        ''' <summary>
        ''' Copies a template to a .docx and changes its package type to Document. An empty
        ''' documentPath is derived by replacing every "dotx" in the template path, so
        ''' C:\dotx\a.dotx becomes C:\docx\a.docx. An existing target is handled the same way as the
        ''' PDF in ExportDocumentToPdf. Any exception is logged and gives False.
        ''' </summary>
        Public Function CopyTemplateAsDocx(ByVal templatePath As String, ByVal documentPath As String, ByVal overwriteNoAsk As Boolean) As Boolean
            Try
                Dim sourcePath As String = templatePath
                If documentPath = "" Then
                    documentPath = sourcePath.Replace("dotx", "docx")
                End If
                If IO.File.Exists(documentPath) Then
                    If overwriteNoAsk Then
                        IO.File.Delete(documentPath)
                    Else
                        If MessageBox.Show("קיים מסמך ביעד, האם לשכתב", "היכל המשפט", MessageBoxButtons.YesNo) = DialogResult.Yes Then
                            IO.File.Delete(documentPath)
                        Else
                            Return False
                        End If
                    End If
                End If
                Dim templateStream As New IO.FileStream(sourcePath, IO.FileMode.Open, IO.FileAccess.Read)
                Dim documentBuffer As New IO.MemoryStream
                templateStream.CopyTo(documentBuffer)
                templateStream.Close()
                ' The package is opened over an in-memory copy so the template file is never
                ' written. Disposing it at End Using flushes the type change into the buffer.
                Using wordDocument As WordprocessingDocument = WordprocessingDocument.Open(documentBuffer, True)
                    wordDocument.ChangeDocumentType(WordprocessingDocumentType.Document)
                End Using
                ' ToArray must run after the Using ends, or the bytes would not yet hold the
                ' changed content type.
                File.WriteAllBytes(documentPath, documentBuffer.ToArray())
                Return True
            Catch ex As Exception
                CourtDocumentHub.LogError(ex, "")
                Return False
            End Try
        End Function
        ''' <summary>
        ''' Does nothing if the file is missing. It launches a fixed executable name with the quoted
        ''' path. A start failure is logged only, with no fallback.
        ''' </summary>
        Public Sub OpenInWord(ByVal documentPath As String)
            Try
                If IO.File.Exists(documentPath) Then
                    Dim startInfo As New System.Diagnostics.ProcessStartInfo
                    startInfo.FileName = "WINWORD.EXE"
                    startInfo.Arguments = """" & documentPath & """"
                    startInfo.WindowStyle = ProcessWindowStyle.Normal
                    System.Diagnostics.Process.Start(startInfo)
                End If
            Catch ex As Exception
                CourtDocumentHub.LogError(ex, "")
            End Try
        End Sub
        ''' <summary>
        ''' Creates a new document at targetPath that holds an empty body and a text copy of the
        ''' source's theme part. If the source has no theme part, sourceTheme is Nothing and reading
        ''' its stream throws out of this method, because nothing here catches exceptions.
        ''' </summary>
        Public Sub CopyThemePart(ByVal sourcePath As String, ByVal targetPath As String)
            Dim sourceDocument As DocumentFormat.OpenXml.Packaging.WordprocessingDocument = DocumentFormat.OpenXml.Packaging.WordprocessingDocument.Open(sourcePath, False)
            Dim targetDocument As DocumentFormat.OpenXml.Packaging.WordprocessingDocument = DocumentFormat.OpenXml.Packaging.WordprocessingDocument.Create(targetPath, DocumentFormat.OpenXml.WordprocessingDocumentType.Document)
            Using sourceDocument
                Using targetDocument
                    Dim sourceTheme As DocumentFormat.OpenXml.Packaging.ThemePart = sourceDocument.MainDocumentPart.ThemePart
                    ' A created document has no parts yet: it gets an empty body and a theme part.
                    targetDocument.AddMainDocumentPart().Document = New Wordprocessing.Document(New Wordprocessing.Body())
                    Dim targetTheme As DocumentFormat.OpenXml.Packaging.ThemePart = targetDocument.MainDocumentPart.AddNewPart(Of DocumentFormat.OpenXml.Packaging.ThemePart)()
                    Dim themeReader As IO.StreamReader = New IO.StreamReader(sourceTheme.GetStream())
                    Using themeWriter As IO.StreamWriter = New IO.StreamWriter(targetTheme.GetStream(FileMode.Create))
                        themeWriter.Write(themeReader.ReadToEnd())
                    End Using
                End Using
            End Using
        End Sub
        ''' <summary>
        ''' Fills the document in three passes that all read one FieldsMerge dictionary: simple
        ''' MERGEFIELDs, then bookmarks, then TableN sections. Without a FieldsMerge section the
        ''' method returns False and nothing is changed. A missing INI makes Load throw, which is
        ''' logged and gives False.
        ''' </summary>
        Public Function MergeFieldsFromIni(ByVal documentPath As String, ByVal iniPath As String) As Boolean
            Try

                Dim options As New MadMilkman.Ini.IniOptions
                options.Encoding = System.Text.Encoding.UTF8
                Dim sourceIni As New MadMilkman.Ini.IniFile(options)
                sourceIni.Load(iniPath)
                Dim fieldValues As New Dictionary(Of String, String)
                Dim fieldsSection As IniSection = sourceIni.Sections("FieldsMerge")
                If fieldsSection Is Nothing Then Return False
                For Each fieldKey As IniKey In fieldsSection.Keys
                    If fieldKey.Value <> String.Empty Then
                        fieldValues.Add(fieldKey.Name, fieldKey.Value)
                    Else
                        fieldValues.Add(fieldKey.Name, "")
                    End If
                Next
                Dim wordDocument As DocumentFormat.OpenXml.Packaging.WordprocessingDocument = WordprocessingDocument.Open(documentPath, True)
                Dim documentRoot As OpenXmlElement = wordDocument.MainDocumentPart.Document
                ' ToList takes a snapshot, because replacing fields while the live Descendants
                ' query is running would change the tree under the enumeration. Only w:fldSimple
                ' fields are handled.
                For Each field As Wordprocessing.SimpleField In documentRoot.Descendants(Of SimpleField)().ToList()
                    Dim fieldName As String = GetMergeFieldName(field)
                    If Not String.IsNullOrEmpty(fieldName) Then
                        ' A field whose value is empty or absent from the dictionary is left
                        ' untouched and keeps its field code.
                        If fieldValues.ContainsKey(fieldName) AndAlso Not String.IsNullOrEmpty(fieldValues(fieldName)) Then
                            Dim propertiesXml As String = String.Empty
                            ' Only the first RunProperties found inside the field is copied. Its
                            ' OuterXml builds a separate element, so the new run keeps the field's
                            ' formatting without sharing a node with the removed field.
                            For Each properties As Wordprocessing.RunProperties In field.Descendants(Of Wordprocessing.RunProperties)()
                                propertiesXml = properties.OuterXml
                                Exit For
                            Next
                            Dim newRun As New Wordprocessing.Run
                            If Not String.IsNullOrEmpty(propertiesXml) Then newRun.Append(New Wordprocessing.RunProperties(propertiesXml))
                            newRun.Append(New Wordprocessing.Text(fieldValues(fieldName)))
                            field.Parent.ReplaceChild(newRun, field)
                        End If
                    End If
                Next
                ' Saving and closing here lets each bookmark open below read the field changes
                ' from the file.
                wordDocument.MainDocumentPart.Document.Save()
                wordDocument.Close()

                For Each fieldValue As KeyValuePair(Of String, String) In fieldValues
                    ' Each key gets its own open, insert and save. InsertTextAtBookmark logs and
                    ' swallows its own errors, so one bad bookmark does not stop the loop. Keys
                    ' with empty values still run, which clears those bookmarks.
                    Using bookmarkDocument As DocumentFormat.OpenXml.Packaging.WordprocessingDocument = WordprocessingDocument.Open(documentPath, True)
                        InsertTextAtBookmark(bookmarkDocument, fieldValue.Key, fieldValue.Value)
                        bookmarkDocument.MainDocumentPart.Document.Save()
                    End Using
                Next

                wordDocument = WordprocessingDocument.Open(documentPath, True)
                For tableNumber As Integer = 1 To 10
                    Dim tableSection As IniSection = sourceIni.Sections("Table" & tableNumber)
                    If tableSection IsNot Nothing Then
                        If tableSection.Keys.Count > 0 Then
                            For Each rowKey As IniKey In tableSection.Keys
                                ' A key counts as a row when its first three letters are "Row" in
                                ' any case and the rest is numeric, so "row3" gives row 3. Both
                                ' operands of And are always evaluated, and a key shorter than
                                ' three characters makes Substring throw, which ends the method
                                ' with False.
                                If StrComp(rowKey.Name.Substring(0, 3), "Row", CompareMethod.Text) = 0 And IsNumeric(rowKey.Name.Remove(0, 3)) = True Then
                                    Dim rowNumber As Integer = rowKey.Name.Remove(0, 3)
                                    ' Cells are separated by Chr(165), and each cell is a column
                                    ' number and a text joined by Chr(181). Three such cells in
                                    ' "Row2" make three FillTableCell calls on row 2. A text that
                                    ' itself contains Chr(181) splits into three parts and is
                                    ' skipped.
                                    Dim cells As String() = Split(rowKey.Value, Chr(165), , CompareMethod.Text)
                                    For cellIndex As Integer = 0 To UBound(cells)
                                        Dim cellParts As String() = Split(cells(cellIndex), Chr(181), , CompareMethod.Text)
                                        If UBound(cellParts) = 1 Then
                                            ' The column string is converted to Integer
                                            ' implicitly. A non-numeric column throws, and the
                                            ' outer catch returns False.
                                            Dim columnNumber As Integer = cellParts(0)
                                            Dim cellValue As String = cellParts(1)
                                            FillTableCell(wordDocument, tableNumber, rowNumber, columnNumber, cellValue)
                                        End If
                                    Next
                                End If
                            Next
                        End If
                        ' Runs after the cells are filled, so row numbers in the INI refer to the
                        ' table as it was before rows are added. It runs for every TableN section
                        ' that exists, even one with no keys. A section with no matching Nth body
                        ' table throws here and the method returns False.
                        AppendTemplateRows(wordDocument, tableNumber)
                    End If
                Next
                wordDocument.MainDocumentPart.Document.Save()
                wordDocument.Close()
                Return True
            Catch ex As Exception
                CourtDocumentHub.LogError(ex, "")
                Return False
            End Try
        End Function
        ''' <summary>
        ''' Clears the bookmark, then finds it again and inserts one run straight after its start
        ''' mark. The run uses the David Ascii font and FontSize 18, which is in half-points and so
        ''' gives 9 pt. The run stays between the start and end marks, so a later merge clears it
        ''' again. A missing bookmark changes nothing, and errors are logged and swallowed.
        ''' </summary>
        Private Sub InsertTextAtBookmark(ByVal wordDocument As WordprocessingDocument, ByVal bookmarkName As String, ByVal value As String)
            Try
                ClearBookmarkContent(wordDocument, bookmarkName)
                Dim mainPart As DocumentFormat.OpenXml.Packaging.MainDocumentPart = wordDocument.MainDocumentPart
                Dim bookmark As DocumentFormat.OpenXml.Wordprocessing.BookmarkStart = FindBookmarkStart(wordDocument, bookmarkName)
                If Not bookmark Is Nothing Then
                    Dim newRun As New DocumentFormat.OpenXml.Wordprocessing.Run()
                    Dim properties As DocumentFormat.OpenXml.Wordprocessing.RunProperties = newRun.AppendChild(Of DocumentFormat.OpenXml.Wordprocessing.RunProperties)(New DocumentFormat.OpenXml.Wordprocessing.RunProperties())
                    Dim fonts As New DocumentFormat.OpenXml.Wordprocessing.RunFonts() With {.Ascii = "David"}
                    Dim sizeElement As New DocumentFormat.OpenXml.Wordprocessing.FontSize() With {.Val = "18"}
                    properties.AppendChild(Of DocumentFormat.OpenXml.Wordprocessing.RunFonts)(fonts)
                    properties.AppendChild(Of DocumentFormat.OpenXml.Wordprocessing.FontSize)(sizeElement)
                    newRun.AppendChild(Of DocumentFormat.OpenXml.Wordprocessing.Text)(New DocumentFormat.OpenXml.Wordprocessing.Text(value))
                    bookmark.Parent.InsertAfter(newRun, bookmark)
                End If
            Catch ex As Exception
                CourtDocumentHub.LogError(ex, "")
            End Try
        End Sub
        ''' <summary>
        ''' The table is the Nth direct Table child of the body, counting from 1. The last TableRow
        ''' among all its descendant rows is cloned 12 times, so a table that had 4 rows ends with
        ''' 16. A table with no rows makes Last throw, and this method does not catch it.
        ''' </summary>
        Private Sub AppendTemplateRows(ByVal wordDocument As WordprocessingDocument, ByVal tableNumber As Integer)
            Dim targetTable As Wordprocessing.Table = wordDocument.MainDocumentPart.Document.Body.Elements(Of Wordprocessing.Table)().ElementAt(tableNumber - 1)
            Dim rows As IEnumerable(Of Wordprocessing.TableRow) = targetTable.Descendants(Of Wordprocessing.TableRow)().ToList()
            Dim templateRow As Wordprocessing.TableRow = rows.Last().Clone()
            For index As Integer = 1 To 12
                Dim newRow As Wordprocessing.TableRow = templateRow.Clone
                ' Re-querying Last on every pass puts each clone after the one added before it, so
                ' the new rows follow in order at the end.
                targetTable.Descendants(Of Wordprocessing.TableRow)().Last().InsertAfterSelf(newRow)
            Next
        End Sub
        ''' <summary>
        ''' Table, row and column are 1-based positions among direct children. All three lookups
        ''' finish before anything is removed, so an index out of range throws from ElementAt and is
        ''' logged with the cell untouched. The cell's first paragraph is removed and a new
        ''' paragraph with the 9 pt David run is appended at the end. Any other paragraphs in the
        ''' cell stay in front of it.
        ''' </summary>
        Public Sub FillTableCell(ByVal wordDocument As WordprocessingDocument, ByVal tableNumber As Integer, ByVal rowNumber As Integer, ByVal columnNumber As Integer, ByVal value As String)
            Try
                Dim targetTable As Wordprocessing.Table = wordDocument.MainDocumentPart.Document.Body.Elements(Of Wordprocessing.Table)().ElementAt(tableNumber - 1)
                Dim targetRow As Wordprocessing.TableRow = targetTable.Elements(Of Wordprocessing.TableRow).ElementAt(rowNumber - 1)
                Dim targetCell As Wordprocessing.TableCell = targetRow.Elements(Of Wordprocessing.TableCell).ElementAt(columnNumber - 1)
                Dim newParagraph As New Wordprocessing.Paragraph
                Dim paragraphProps As New Wordprocessing.ParagraphProperties
                Dim markProps As New Wordprocessing.ParagraphMarkRunProperties
                ' A cell with no paragraph makes First throw here, and the exception is logged
                ' with no change made.
                targetCell.Elements(Of Wordprocessing.Paragraph).First().Remove()
                paragraphProps.Append(markProps)
                newParagraph.Append(paragraphProps)

                Dim newRun As Wordprocessing.Run = newParagraph.AppendChild(Of Wordprocessing.Run)(New Wordprocessing.Run())
                Dim properties As Wordprocessing.RunProperties = newRun.AppendChild(Of Wordprocessing.RunProperties)(New Wordprocessing.RunProperties())
                Dim fonts As New Wordprocessing.RunFonts() With {.Ascii = "David"}
                Dim sizeElement As New Wordprocessing.FontSize() With {.Val = "18"}
                properties.AppendChild(Of Wordprocessing.RunFonts)(fonts)
                properties.AppendChild(Of Wordprocessing.FontSize)(sizeElement)
                newRun.AppendChild(Of Wordprocessing.Text)(New Wordprocessing.Text(value))
                targetCell.Append(newParagraph)
            Catch ex As Exception
                CourtDocumentHub.LogError(ex, "")
            End Try
        End Sub
        ''' <summary>
        ''' Reads the w:instr attribute and returns the name that follows MERGEFIELD, or "" when the
        ''' instruction is empty or does not match. The name group accepts only word characters and
        ''' #. " MERGEFIELD CaseNo \* MERGEFORMAT " gives "CaseNo", but a quoted name such as
        ''' MERGEFIELD "CaseNo" matches zero characters and gives "", so that field is skipped.
        ''' </summary>
        Private Function GetMergeFieldName(ByVal field As Wordprocessing.SimpleField) As String
            Dim instrAttribute As DocumentFormat.OpenXml.OpenXmlAttribute = field.GetAttribute("instr", "http://schemas.openxmlformats.org/wordprocessingml/2006/main")
            Dim fieldName As String = String.Empty
            Dim instruction As String = instrAttribute.Value
            Dim mergeFieldPattern As New Regex("^[\s]*MERGEFIELD[\s]+(?<name>[#\w]*){1}[\s]*(\\\*[\s]+(?<Format>[\w]*){1})?[\s]*(\\b[\s]+[" & """" & "]?(?<PreText>[^\\]*){1})?[\s]*(\\f[\s]+[" & """" & "]?(?<PostText>[^\\]*){1})?", RegexOptions.IgnoreCase Or RegexOptions.ExplicitCapture Or RegexOptions.Compiled Or RegexOptions.Singleline Or RegexOptions.IgnorePatternWhitespace Or RegexOptions.CultureInvariant)
            If Not String.IsNullOrEmpty(instruction) Then
                Dim fieldMatch As Match = mergeFieldPattern.Match(instruction)
                If fieldMatch.Success = True Then
                    fieldName = fieldMatch.Groups("name").ToString().Trim()
                End If
            End If
            Return fieldName
        End Function
        ''' <summary>
        ''' The template path is combined with the current directory, and an absolute templateName
        ''' is used as given. The template is copied into memory and retyped as Document. An
        ''' attachedTemplate relationship to the template is added, and the result is written to
        ''' documentPath and passed to Process.Start. A template with no settings part makes the
        ''' relationship call throw, and nothing here catches it.
        ''' </summary>
        Public Sub CreateDocumentFromTemplate(ByVal templateName As String, ByVal documentPath As String)
            Dim templatePath As String = System.IO.Path.Combine(System.Environment.CurrentDirectory, templateName)
            ' Load the template file.
            Dim templateStream As IO.Stream = File.OpenRead(templatePath)
            ' The buffer starts with the template's length as its capacity, so a single allocation
            ' holds the whole copy.
            Dim documentBuffer As New IO.MemoryStream(CInt(templateStream.Length))
            CopyStream(templateStream, documentBuffer)
            templateStream.Close()

            Dim wordDocument As WordprocessingDocument = WordprocessingDocument.Open(documentBuffer, True)
            wordDocument.ChangeDocumentType(WordprocessingDocumentType.Document)
            Dim mainPart As MainDocumentPart = wordDocument.MainDocumentPart

            mainPart.DocumentSettingsPart.AddExternalRelationship("http://schemas.openxmlformats.org/officeDocument/2006/relationships/attachedTemplate", New Uri(templatePath, UriKind.Absolute))
            mainPart.Document.Save()
            ' Closing the package flushes the changes into the buffer before ToArray reads it.
            wordDocument.Close()
            Dim outputPath As String = documentPath
            File.WriteAllBytes(outputPath, documentBuffer.ToArray())
            Process.Start(outputPath)
        End Sub
        ''' <summary>
        ''' A Nothing source does nothing. A MemoryStream source is written whole with WriteTo,
        ''' whatever its Position. Any other stream is copied in 2048-byte chunks until Read returns
        ''' 0, so 5000 bytes arrive as 2048, 2048 and 904.
        ''' </summary>
        Public Sub CopyStream(ByVal source As System.IO.Stream, ByVal destination As System.IO.Stream)
            If Not source Is Nothing Then
                Dim sourceMemory As MemoryStream = TryCast(source, MemoryStream)
                If sourceMemory IsNot Nothing Then
                    sourceMemory.WriteTo(destination)
                Else
                    Dim buffer(2047) As Byte
                    Dim bufferLength As Integer = buffer.Length
                    Dim read As Integer = source.Read(buffer, 0, bufferLength)
                    While read <> 0
                        destination.Write(buffer, 0, read)
                        read = source.Read(buffer, 0, bufferLength)
                    End While
                End If
            End If
        End Sub
        ''' <summary>
        ''' Reads the paths from keys s, a and p of the Files section and six flags from the Op
        ''' section, then runs the template copy, merge, PDF and open steps in that order. A missing
        ''' job file returns 0 at once.
        ''' </summary>
        Public Function RunIniJob(ByVal jobIniPath As String) As Integer
            Try
                If IO.File.Exists(jobIniPath) = False Then
                    Return 0
                End If
                Dim templatePath As String = String.Empty
                Dim documentPath As String = String.Empty
                Dim pdfPath As String = String.Empty
                Dim options As New MadMilkman.Ini.IniOptions
                options.Encoding = System.Text.Encoding.UTF8
                Dim jobIni As New MadMilkman.Ini.IniFile(options)
                jobIni.Load(jobIniPath)
                With jobIni.Sections("Files")
                    templatePath = .Keys("s").Value
                    documentPath = .Keys("a").Value
                    pdfPath = .Keys("p").Value
                End With
                Dim openDocumentAtLast As Boolean = False
                Dim openPdfAtLast As Boolean = False
                Dim overwriteDocumentNoAsk As Boolean = False
                Dim overwritePdfNoAsk As Boolean = False
                Dim printDocumentAtLast As Boolean = False
                Dim printPdfAtLast As Boolean = False
                With jobIni.Sections("Op")
                    ' A flag is True only when its value is exactly "1", so "true" or "yes" count
                    ' as False. A missing section or key throws, and the method returns 0.
                    openDocumentAtLast = IIf(.Keys("OpenAtlastA").Value = "1", True, False)
                    openPdfAtLast = IIf(.Keys("OpenAtlastP").Value = "1", True, False)
                    overwriteDocumentNoAsk = IIf(.Keys("OverwriteNoAskA").Value = "1", True, False)
                    overwritePdfNoAsk = IIf(.Keys("OverwriteNoAskP").Value = "1", True, False)
                    printDocumentAtLast = IIf(.Keys("PrintAtLastA").Value = "1", True, False)
                    printPdfAtLast = IIf(.Keys("PrintAtLastP").Value = "1", True, False)
                End With
                If CopyTemplateAsDocx(templatePath, documentPath, overwriteDocumentNoAsk) = True Then
                    ' Flat replacements run before fields and bookmarks, and both read the same
                    ' job INI. The flat result is ignored. A failed field merge ends the job before
                    ' the PDF step; a job without a FieldsMerge section has nothing to merge.
                    ApplyFlatReplacements(documentPath, jobIniPath)
                    If MergeFieldsFromIni(documentPath, jobIniPath) = False AndAlso jobIni.Sections("FieldsMerge") IsNot Nothing Then Return 0
                    ' A PDF is produced only when it is to be opened or printed. Key p is
                    ' otherwise unused, and the result of the export does not change the return
                    ' value.
                    If openPdfAtLast Or printPdfAtLast Then ExportDocumentToPdf(documentPath, pdfPath, openPdfAtLast, overwritePdfNoAsk, printPdfAtLast)
                    If openDocumentAtLast = True Then OpenInWord(documentPath)
                End If
                ' Returns 1 unless an exception occurs or the field merge fails, including when
                ' the template copy returned False and nothing else ran.
                Return 1
            Catch
                ' Unlike the other methods in this module, this catch returns 0 without logging
                ' the exception.
                Return 0
            End Try
        End Function
    End Module
End Namespace
