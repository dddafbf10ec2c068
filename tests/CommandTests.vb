Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Wordprocessing

''' <summary>Command mode (App.exe -Verb args): each verb on small files the test makes.</summary>
Public Class CommandTests
    ''' <summary>
    ''' Unique per instance, and xUnit makes one per test, so tests share no files.
    ''' </summary>
    Private ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "callera-cmd-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly LaunchLog As String = Path.Combine(Dir, "launch.log")

    Public Sub New()
        Directory.CreateDirectory(Dir)
        ' Set on this process and inherited by the App.exe process one test starts. Launched
        ' programs are expected as log lines, such as WINWORD.EXE followed by the file.
        Environment.SetEnvironmentVariable("LAUNCH_LOG", LaunchLog)
        Environment.SetEnvironmentVariable("LAUNCH_LOG_ONLY", "1")
    End Sub

    ''' <summary>A letter: "#Name#", MERGEFIELDs CaseNo and Client side by side, bookmark Judge, a table of two rows.</summary>
    Private Function MakeDocx(name As String, Optional type As DocumentFormat.OpenXml.WordprocessingDocumentType = DocumentFormat.OpenXml.WordprocessingDocumentType.Document) As String
        ' Disposing the package writes it to disk. Each mark is one a FullCircle job fills: #Name#
        ' by flat replace, CaseNo and Client as merge fields, Judge as a bookmark, and the empty
        ' second table row.
        Dim file = Path.Combine(Dir, name)
        Dim row = Function(a As String, b As String) New TableRow(New TableCell(New Paragraph(New Run(New Text(a)))), New TableCell(New Paragraph(New Run(New Text(b)))))
        Using doc = WordprocessingDocument.Create(file, type)
            doc.AddMainDocumentPart().Document = New Document(New Body(
                New Paragraph(New Run(New Text("Dear #Name#"))),
                New Paragraph(New SimpleField(New Run(New Text("«CaseNo»"))) With {.Instruction = " MERGEFIELD CaseNo "},
                              New SimpleField(New Run(New Text("«Client»"))) With {.Instruction = " MERGEFIELD Client "}),
                New Paragraph(New BookmarkStart With {.Id = "0", .Name = "Judge"}, New BookmarkEnd With {.Id = "0"}),
                New Table(row("Date", "Event"), row("", ""))))
        End Using
        Return file
    End Function

    ''' <summary>The letter as a Word 97 .doc (LibreOffice converts it), at folder\name.</summary>
    Private Function MakeDoc(folder As String, name As String) As String
        Directory.CreateDirectory(folder)
        ' The .docx takes the .doc's base name so the converter's output lands at folder\name.
        Dim docx = MakeDocx(Path.GetFileNameWithoutExtension(name) & ".docx")
        ' A private profile under Dir, given as a file URI, keeps the conversion off any shared
        ' profile.
        Dim args = "-env:UserInstallation=" & New Uri(Path.Combine(Dir, "lo")).AbsoluteUri & " --headless --convert-to doc --outdir """ & folder & """ """ & docx & """"
        Using p = Process.Start(New ProcessStartInfo("soffice", args) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            ' Output is drained before WaitForExit so a full pipe cannot stall the converter.
            p.StandardOutput.ReadToEnd()
            p.WaitForExit()
        End Using
        File.Delete(docx)
        Return Path.Combine(folder, name)
    End Function

    Private Shared Function IsPdf(file As String) As Boolean
        ' A file counts as a PDF when it exists and starts with %PDF.
        Return IO.File.Exists(file) AndAlso IO.File.ReadAllText(file).StartsWith("%PDF")
    End Function

    <Fact>
    Public Sub OpenFromTheCommandLineStartsWord()
        Dim docx = MakeDocx("Some Letter.docx")
        ' A separate process through mono runs the whole command-line path; it gets 60 seconds to
        ' exit.
        Dim psi As New ProcessStartInfo("mono", """" & StartTests.AppExe & """ -Open """ & docx & """") With {.UseShellExecute = False}
        Using p = Process.Start(psi)
            Assert.True(p.WaitForExit(60000))
        End Using
        Assert.Contains("WINWORD.EXE " & docx, File.ReadAllText(LaunchLog))
    End Sub

    <Fact>
    Public Sub ConvertMakesADocxBesideEachDoc()
        Dim folder = Path.Combine(Dir, "Letters")
        MakeDoc(folder, "First.doc")
        MakeDoc(Path.Combine(folder, "Old"), "Second.doc")
        ' The return counts files converted; 2 shows the Old subfolder was searched too.
        Assert.Equal(2, DocumentCommands.RunCommand({"App.exe", "-Convert", folder}))
        Assert.True(File.Exists(Path.Combine(folder, "First.docx")))
        Assert.True(File.Exists(Path.Combine(folder, "Old", "Second.docx")))
    End Sub

    <Fact>
    Public Sub ConvertOneWritesTheTargetAsked()
        Dim doc = MakeDoc(Path.Combine(Dir, "In"), "Letter.doc")
        Dim target = Path.Combine(Dir, "Out.docx")
        DocumentCommands.RunCommand({"App.exe", "-ConvertOne", doc, target, "1"})
        Assert.True(File.Exists(target))
        ' Output goes only to the target, not beside the source.
        Assert.False(File.Exists(Path.ChangeExtension(doc, ".docx")))
    End Sub

    <Fact>
    Public Sub ExportToPdfWritesThePdf()
        Dim pdf = Path.Combine(Dir, "Letter.pdf")
        DocumentCommands.RunCommand({"App.exe", "-ExportToPdf", MakeDocx("Letter.docx"), pdf})
        Assert.True(IsPdf(pdf))
    End Sub

    <Fact>
    Public Sub ExportToPdfOpensAPdfWhosePathHasASpace()
        Dim pdf = Path.Combine(Dir, "Case File.pdf")
        DocumentCommands.ExportDocumentToPdf(MakeDocx("Letter.docx"), pdf, True, True, False)
        ' The log can appear after the call returns, so the test waits up to 10 seconds; the
        ' spaced path is expected unquoted after the reader's name.
        Threading.SpinWait.SpinUntil(Function() File.Exists(LaunchLog), 10000)
        Assert.Contains("AcroRd32.EXE " & pdf, File.ReadAllText(LaunchLog))
    End Sub

    <Fact>
    Public Sub ExportToPdfOnlyReadsTheJobBesideTheProgram()
        Dim pdf = Path.Combine(Dir, "Only.pdf")
        Dim job = "job-" & Guid.NewGuid().ToString("N") & ".ini"
        ' The job sits beside the host executable, and the argument gives only \ and its name;
        ' Finally removes it even when the run fails.
        Dim jobPath = Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), job)
        File.WriteAllText(jobPath, "[Files]" & vbCrLf & "a=" & MakeDocx("Letter.docx") & vbCrLf & "p=" & pdf & vbCrLf)
        Try
            DocumentCommands.RunCommand({"App.exe", "-ExportToPdfOnly", "\" & job})
        Finally
            File.Delete(jobPath)
        End Try
        Assert.True(IsPdf(pdf))
    End Sub

    <Fact>
    Public Sub FullCircleFillsTheTemplateAndOpensThePdf()
        Dim docx = Path.Combine(Dir, "Case.docx")
        Dim pdf = Path.Combine(Dir, "Case.pdf")
        Dim job = Path.Combine(Dir, "job.ini")
        ' Files names the template (s), the filled document (a) and the PDF (p); Op opens only the
        ' PDF and overwrites both without asking. Row2 holds two cells split by Chr(165), each a
        ' number and a value split by Chr(181).
        File.WriteAllText(job, String.Join(vbCrLf, "[Files]", "s=" & MakeDocx("Letter.dotx", DocumentFormat.OpenXml.WordprocessingDocumentType.Template), "a=" & docx, "p=" & pdf,
            "[Op]", "OpenAtlastA=0", "OpenAtlastP=1", "OverwriteNoAskA=1", "OverwriteNoAskP=1", "PrintAtLastA=0", "PrintAtLastP=0",
            "[FlatMerge]", "#Name#=משה", "[FieldsMerge]", "CaseNo=1234-05-25", "Client=כהן", "Judge=לוי",
            "[Table1]", "Row2=1" & Chr(181) & "01/06/2025" & Chr(165) & "2" & Chr(181) & "דיון"))
        DocumentCommands.RunCommand({"App.exe", "-FullCircle", job})
        Using doc = WordprocessingDocument.Open(docx, False)
            Dim text = doc.MainDocumentPart.Document.Body.InnerText
            ' Every flat, field, bookmark and table value must appear in the body text.
            For Each value In {"Dear משה", "1234-05-25", "כהן", "לוי", "01/06/2025", "דיון"}
                Assert.Contains(value, text)
            Next
        End Using
        Assert.True(IsPdf(pdf))
        Assert.Contains("AcroRd32.EXE " & pdf, File.ReadAllText(LaunchLog))
    End Sub

    <Fact>
    Public Sub CopyThemePartGivesANewDocumentTheLettersTheme()
        Dim letter = MakeDocx("Letter.docx")
        Using doc = WordprocessingDocument.Open(letter, True)
            doc.MainDocumentPart.AddNewPart(Of ThemePart)().Theme = New DocumentFormat.OpenXml.Drawing.Theme With {.Name = "Court"}
        End Using
        Dim target = Path.Combine(Dir, "Themed.docx")
        ' The target does not exist before the call; afterwards it must carry the source's Court
        ' theme.
        DocumentCommands.CopyThemePart(letter, target)
        Using doc = WordprocessingDocument.Open(target, False)
            Assert.Equal("Court", doc.MainDocumentPart.ThemePart.Theme.Name.Value)
        End Using
    End Sub

    ''' <summary>Developer panel (frmTools, Find all marks): the INI written from a template's #marks#.</summary>
    <Fact>
    Public Sub FieldsIniFromFlatTemplateListsItsMarksAndAFieldsSection()
        Dim source = Path.Combine(Dir, "flat.ini")
        Dim target = Path.Combine(Dir, "fields.ini")
        ' The letter has #Name# but no #Absent#, so the output keeps Name with an empty value,
        ' drops Absent and adds an empty FieldsMerge section; the expected text joins lines with
        ' |.
        File.WriteAllText(source, "[FlatMerge]" & vbCrLf & "Name=x" & vbCrLf & "Absent=y" & vbCrLf)
        Assert.True(DocumentCommands.BuildFieldsIniFromFlatTemplate(MakeDocx("Letter.docx"), source, target))
        Assert.Equal("[FlatMerge]|Name=||[FieldsMerge]|", File.ReadAllText(target).Replace(vbCrLf, "|"))
    End Sub
End Class
