Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' The import from the court: "update current case" (Button8), "update all" (Button9), "stop"
''' (Button5) and the scheduled round (RunScheduledImport), against the court stand-in
''' (stubs/CourtServices) started by each test on a data folder it makes: two cases, each with
''' parties, decisions, pleadings, hearings and two PDF documents.
''' </summary>
Public Class ImportTests
    Implements IDisposable

    ''' <summary>
    ''' CaseA and CaseB get court replies from MakeCase; Unknown is registered locally with no court
    ''' folder; CaseC is added only by the test needing three open cases.
    ''' </summary>
    Const CaseA As String = "1-10-1234-05-18", CaseB As String = "1-20-555-01-19", CaseC As String = "1-30-777-02-20", Unknown As String = "2-52-3-123-99"
    Private ReadOnly Dir As String
    ''' <summary>
    ''' Killed in Dispose unless CourtLog has already ended it.
    ''' </summary>
    Private ReadOnly Court As Process
    Private ReadOnly Main As XtraForm1

    Public Sub New()
        Dir = NewAppDirectory()
        ' Court replies are written before the service starts on that folder.
        MakeCase(CaseA, 101)
        MakeCase(CaseB, 201)
        Dim port = New TcpListener(IPAddress.Loopback, 0)
        port.Start()
        Dim address = "http://127.0.0.1:" & CType(port.LocalEndpoint, IPEndPoint).Port
        port.Stop()
        Court = Process.Start(New ProcessStartInfo("mono", String.Format("""{0}"" ""{1}"" {2}", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CourtServices.exe"), Path.Combine(Dir, "court"), address.Split(":"c)(2))) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' The first output line is awaited so no request goes out before the service is ready.
        Court.StandardOutput.ReadLine()
        ' Mono reads application settings from the entry assembly's .config, which the test host
        ' lacks, so the service URLs are pointed at the stand-in here as App.exe.config does.
        For Each p As Global.System.Configuration.SettingsProperty In My.MySettings.Default.Properties
            If p.Name.StartsWith("CalleRa_") Then My.MySettings.Default(p.Name) = Regex.Replace(My.MySettings.Default(p.Name), "^\w+://[^/]+", address)
        Next
        ' The state LoginForm leaves after its check, and the card settings LoadAppSettings reads.
        CourtDocumentHub.CurrentStep = 3
        Dim card = Path.Combine(Path.GetTempPath(), "callera-import-card")
        ' The card is made for ID 300000001 in a temp folder; its serial, PIN, ID and PFX path are
        ' then saved under BINGO32\General.
        Dim make = Process.Start(New ProcessStartInfo(Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "stubs", "smartcard", "make-card.sh")), "300000001 " & card) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim serial = Regex.Match(make.StandardOutput.ReadToEnd(), "Serial:\s*(\w+)").Groups(1).Value
        SaveSetting("BINGO32", "General", "GlobUserID", "300000001")
        SaveSetting("BINGO32", "General", "GlobPassword", "1234")
        SaveSetting("BINGO32", "General", "GlobSerialNumber", serial)
        SaveSetting("BINGO32", "General", "CertificateFileName", Path.Combine(card, "card-300000001.pfx"))
        For Each c In {CaseA, CaseB, Unknown}
            ' Each case gets a TikDocsDir; the update test expects the PDFs copied into a
            ' subfolder of it under Dir\Cases.
            Sql("INSERT INTO CaseIdentification (CaseDisplayIdentifier, TikDocsDir) VALUES (?, ?)", c, "\Cases\" & c & "\")
        Next
        ' Made after the rows are in, so its grid lists the three cases; DoEvents lets its loading
        ' finish.
        Main = New XtraForm1
        Main.Show()
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Settings and certificate state outlive this instance, so each is put back: the
        ' hide-closed option one test ticks, the certificate file name and the loaded certificate.
        Main.Dispose()
        If Not Court.HasExited Then Court.Kill()
        SaveSetting("BINGO32", "General", "DontShowClose", "False")
        ' The certificate file stays with these tests.
        SaveSetting("BINGO32", "General", "CertificateFileName", "")
        CourtDocumentHub.CertificateFilePath = ""
        CertificateHelper.ActiveCertificate = Nothing
        CourtDocumentHub.IsCertificateLoaded = False
    End Sub

    <Fact>
    Public Sub UpdateCurrentCaseImportsItsDataAndDocuments()
        ' Overwrite on, over a longer copy of a document left by an earlier import today.
        Dim earlier = Path.Combine(Dir, "NetM", "CaseData" & Date.Today.ToString("yyyyMMdd"), CaseA, "DOCS")
        Directory.CreateDirectory(earlier)
        ' 10000 zero bytes sit where today's import folder keeps a copy of 101. With overwrite on,
        ' the copy under DOCS\NETM must still equal the court's bytes, so the longer file cannot
        ' survive.
        File.WriteAllBytes(Path.Combine(earlier, "101.Pdf"), New Byte(9999) {})
        Main.ChkOverwrite.Checked = True
        Focus(CaseA)
        WithDialogs(Sub() Main.Button8.PerformClick())

        ' Every table gets rows for CaseA while CaseB gets no documents, so only the focused case
        ' is imported.
        For Each t In {"Activity", "Data", "Decision", "Plea", "Sitting", "Document"}
            Assert.True(CInt(Sql("SELECT COUNT(*) FROM [" & t & "] WHERE CaseDisplayIdentifier=?", CaseA)) > 0, t)
        Next
        Assert.Equal(0, CInt(Sql("SELECT COUNT(*) FROM [Document] WHERE CaseDisplayIdentifier=?", CaseB)))
        Assert.False(IsDBNull(Sql("SELECT LastImport FROM CaseIdentification WHERE CaseDisplayIdentifier=?", CaseA)))
        For Each id In {101, 102}
            ' Each document is stored under DOCS\NETM\<case> with the court's bytes and copied
            ' into the case's TikDocsDir.
            Assert.Equal(Pdf(CaseA & " " & id), File.ReadAllBytes(Path.Combine(Dir, "DOCS", "NETM", CaseA, id & ".Pdf")))
            Assert.True(File.Exists(Path.Combine(Dir, "Cases", CaseA, "נט המשפט", id & ".Pdf")))
        Next
        Assert.StartsWith("עדכון התיק הסתיים", Main.LEntityatWork.Text)
        ' Documents are the child nodes of the tree's top level that carry a DocumentPath, read
        ' through late binding. Two distinct paths mean both PDFs are listed; focusing one shows
        ' it in the viewer.
        Dim docs = Main.TreeList1.Nodes.Cast(Of Object).SelectMany(Function(n) CType(n.Nodes, IEnumerable(Of Object))).Where(Function(n) n.GetValue("DocumentPath") & "" <> "").ToList()
        Assert.Equal(2, docs.Select(Function(n) n.GetValue("DocumentPath")).Distinct().Count())
        Main.TreeList1.FocusedNode = docs(0)
        Assert.Equal(docs(0).GetValue("DocumentPath"), Main.PdfViewer1.DocumentFilePath)
    End Sub

    <Fact>
    Public Sub CaseTheCourtDoesNotKnowGetsItsErrorDateAndMessage()
        Focus(Unknown)
        WithDialogs(Sub() Main.Button8.PerformClick())

        ' The failure is kept on the case as ErrDate and a message naming the step; LastImport
        ' stays NULL.
        Assert.False(IsDBNull(Sql("SELECT ErrDate FROM CaseIdentification WHERE CaseDisplayIdentifier=?", Unknown)))
        Assert.StartsWith("Activity-1 - unknown case", Sql("SELECT ErrMessage FROM CaseIdentification WHERE CaseDisplayIdentifier=?", Unknown))
        Assert.True(IsDBNull(Sql("SELECT LastImport FROM CaseIdentification WHERE CaseDisplayIdentifier=?", Unknown)))
    End Sub

    <Fact>
    Public Sub UpdateAllWalksEveryCaseAndTellsOfMissingDocuments()
        ' Case B lists a third document that the court does not have.
        File.AppendAllText(Path.Combine(Dir, "court", CaseB, "GetDecisionList.xml"), "<Decision><DecisionID>2991</DecisionID><DocumentID>299</DocumentID></Decision>")
        Focus(CaseA)
        WithDialogs(Sub() Main.Button9.PerformClick())

        ' Update all shows no message; CaseB keeps its two real documents and records the missing
        ' one, and Unknown's ErrDate proves every case was walked.
        Assert.Empty(Shown)
        Assert.False(IsDBNull(Sql("SELECT LastImport FROM CaseIdentification WHERE CaseDisplayIdentifier=?", CaseA)))
        Assert.Equal("Decision-Docs-299-2 - unknown document 299", Sql("SELECT ErrMessage FROM CaseIdentification WHERE CaseDisplayIdentifier=?", CaseB))
        Assert.Equal(2, CInt(Sql("SELECT COUNT(*) FROM [Document] WHERE CaseDisplayIdentifier=?", CaseB)))
        Assert.False(IsDBNull(Sql("SELECT ErrDate FROM CaseIdentification WHERE CaseDisplayIdentifier=?", Unknown)))
    End Sub

    <Fact>
    Public Sub UpdateAllWithClosedCasesHiddenAsksForEachOpenCaseOnce()
        ' The open-only list is ordered by LastImport, so an imported case moves to its end.
        MakeCase(CaseC, 301)
        Sql("INSERT INTO CaseIdentification (CaseDisplayIdentifier, TikDocsDir) VALUES (?, ?)", CaseC, "\Cases\" & CaseC & "\")
        ' Unknown becomes the only closed case, so hiding closed cases leaves three rows: A, B and
        ' C.
        Sql("UPDATE CaseIdentification SET CaseStatusName=CASE WHEN CaseDisplayIdentifier=? THEN 'סגור' ELSE 'פתוח' END", Unknown)
        Main.chkDontShowClose.Checked = True
        Main.GridView1.FocusedRowHandle = 0
        WithDialogs(Sub() Main.Button9.PerformClick())
        Dim served = CourtLog()

        For Each c In {CaseA, CaseB, CaseC}
            ' The log has one line per request, so one GetCaseParties line per case shows none was
            ' asked twice although each import moves its case to the list's end.
            Assert.Equal(1, Regex.Matches(served, "GetCaseParties " & c & "/").Count)
        Next
        Assert.Equal(3, Main.GridView1.DataRowCount)
        For i = 0 To 2
            Assert.False(IsDBNull(Main.GridView1.GetRowCellValue(i, "LastImport")))
        Next
    End Sub

    <Fact>
    Public Sub UpdateAllInTheShownOrderStartsFromTheFocusedCase()
        Dim grid = Main.GridControl1.Controls.OfType(Of DataGridView).First()
        ' Descending, the order is Unknown (2-52-...), CaseB (1-20-...), CaseA (1-10-...).
        ' Starting at CaseB, the walk asks for B, then A, and never reaches Unknown above it.
        grid.Sort(grid.Columns.Cast(Of DataGridViewColumn).First(Function(c) c.DataPropertyName = "CaseDisplayIdentifier"), ComponentModel.ListSortDirection.Descending)
        Focus(CaseB)
        WithDialogs(Sub() Main.Button9.PerformClick())
        Dim served = CourtLog()

        Assert.True(served.IndexOf("GetCaseParties " & CaseB & "/") < served.IndexOf("GetCaseParties " & CaseA & "/"), served)
        Assert.DoesNotContain("GetCaseParties " & Unknown & "/", served)
    End Sub

    <Fact>
    Public Sub APartyWithoutALastNameTakesNoneFromThePartyBefore()
        File.WriteAllText(Path.Combine(Dir, "court", CaseA, "GetCaseParties.xml"),
            "<Data><CasePartyID>1011</CasePartyID><MotionID>0</MotionID><PartyID>1</PartyID><PartyTypeID>1</PartyTypeID><LastName>כהן</LastName></Data>" &
            "<Data><CasePartyID>1012</CasePartyID><MotionID>0</MotionID><PartyID>2</PartyID><PartyTypeID>1</PartyTypeID></Data>")
        Main.ChkOverwrite.Checked = True
        Focus(CaseA)
        ' The first import inserts the parties, the second overwrites them.
        For n = 1 To 2
            WithDialogs(Sub() Main.Button8.PerformClick())
            ' Appending "" turns NULL into an empty string, so NULL and "" both pass.
            Assert.Equal("", Sql("SELECT LastName FROM [Data] WHERE CasePartyID=1012") & "")
        Next
    End Sub

    <Fact>
    Public Sub StopEndsTheUpdateAfterTheRunningCase()
        Focus(CaseA)
        ' Stop is pressed at the first progress report while enabled; with CaseA focused and run
        ' first, CaseB must end with no LastImport and no party rows.
        AddHandler Main.bgWorker.ProgressChanged, Sub() If Main.Button5.Enabled Then Main.Button5.PerformClick()
        WithDialogs(Sub() Main.Button9.PerformClick())

        Assert.Equal({"התהליך נעצר באופן יזום על ידי המשתמש"}, Shown)
        Assert.True(IsDBNull(Sql("SELECT LastImport FROM CaseIdentification WHERE CaseDisplayIdentifier=?", CaseB)))
        Assert.Equal(0, CInt(Sql("SELECT COUNT(*) FROM [Data] WHERE CaseDisplayIdentifier=?", CaseB)))
    End Sub

    <Fact>
    Public Sub ScheduledRoundUpdatesEveryCaseFromTheFirst()
        SaveSetting("BINGO32", "General", "RoundStartAt", "")
        Focus(CaseB)
        ' With RoundStartAt cleared and CaseB focused, both CaseA and CaseB must still get a
        ' LastImport.
        WithDialogs(Sub() Invoke(Main, "RunScheduledImport", Main.tmrRounds, EventArgs.Empty))

        For Each c In {CaseA, CaseB}
            Assert.False(IsDBNull(Sql("SELECT LastImport FROM CaseIdentification WHERE CaseDisplayIdentifier=?", c)), c)
        Next
    End Sub

    ''' <summary>Stops the court stand-in and returns its log: one line per request served.</summary>
    Private Function CourtLog() As String
        ' Read after the kill, since reading to the end blocks while the process runs; the pipe
        ' keeps every line written after the first.
        Court.Kill()
        Court.WaitForExit()
        Return Court.StandardOutput.ReadToEnd()
    End Function

    Private Sub Focus(c As String)
        ' Earlier selection is cleared so only this case is selected; each matching row is
        ' focused, selected and passed to the row-click handler as a user click would be.
        Main.GridView1.ClearSelection()
        For i = 0 To Main.GridView1.DataRowCount - 1
            If Main.GridView1.GetRowCellValue(i, "CaseDisplayIdentifier") = c Then
                Main.GridView1.FocusedRowHandle = i
                Main.GridView1.SelectRow(i)
                Invoke(Main, "OnGridRowClick", Nothing, Nothing)
            End If
        Next
    End Sub

    Private Function Sql(text As String, ParamArray values As Object()) As Object
        ' The connection is opened first in case the test queries before anything else did.
        ' Parameters are unnamed and bind to the ? marks in order.
        CourtDocumentHub.EnsureNetDataConnection()
        Using cmd As Data.Common.DbCommand = CourtDocumentHub.NetDataConnection.CreateCommand()
            cmd.CommandText = text
            For Each v In values
                Dim p = cmd.CreateParameter()
                p.Value = v
                cmd.Parameters.Add(p)
            Next
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ''' <summary>The court's replies for one case and its two documents, first and first + 1.</summary>
    Private Sub MakeCase(c As String, first As Integer)
        ' All IDs derive from first; for 101: parties 1011 and 1012, task 101000 with document
        ' 101, plea 101, decision 1010 on document 102, sitting 10100 three days ahead, and PDFs
        ' 101 and 102 showing the case and ID.
        Dim folder = Path.Combine(Dir, "court", c)
        Directory.CreateDirectory(Path.Combine(folder, "docs"))
        File.WriteAllText(Path.Combine(folder, "GetCaseParties.xml"), String.Format(
            "<Data><CasePartyID>{0}1</CasePartyID><MotionID>0</MotionID><PartyID>1</PartyID><PartyTypeID>1</PartyTypeID><LastName>כהן</LastName></Data>" &
            "<Data><CasePartyID>{0}2</CasePartyID><MotionID>0</MotionID><PartyID>2</PartyID><PartyTypeID>1</PartyTypeID><LastName>לוי</LastName></Data>", first))
        File.WriteAllText(Path.Combine(folder, "GetCaseSubmission.xml"), String.Format(
            "<Activity><SubmissionTaskID>{0}</SubmissionTaskID><SubmissionTaskDesc>תגובה</SubmissionTaskDesc><SubmissionTaskTargetDate>2018-07-01T00:00:00</SubmissionTaskTargetDate><Document><SubmissionTaskDocumentID>{1}</SubmissionTaskDocumentID><SubmissionDocumentDesc>תגובה</SubmissionDocumentDesc><CasePartiesInCase>1</CasePartiesInCase></Document></Activity>", first * 1000, first))
        File.WriteAllText(Path.Combine(folder, "GetPleaList.xml"), String.Format(
            "<Plea><DocumentID>{0}</DocumentID><DocumentDesc>כתב תביעה</DocumentDesc><DocumentTypeID>1</DocumentTypeID><DocumentIncludedDate>2018-05-10T09:00:00</DocumentIncludedDate></Plea>", first))
        File.WriteAllText(Path.Combine(folder, "GetDecisionList.xml"), String.Format(
            "<Decision><DecisionID>{0}</DecisionID><DocumentID>{1}</DocumentID><DecisionName>החלטה</DecisionName><DecisionSignatureDate>2018-06-10T10:00:00</DecisionSignatureDate></Decision>", first * 10, first + 1))
        File.WriteAllText(Path.Combine(folder, "GetSittingsByCaseID.xml"), String.Format(
            "<Sitting><SittingID>{0}</SittingID><SittingDate>{1:yyyy-MM-dd}T00:00:00</SittingDate><SittingTime>09:30</SittingTime><JudgeName>השופט</JudgeName><CourtID>52</CourtID><SittingTypeID>1</SittingTypeID><SittingActivityStatusID>1</SittingActivityStatusID></Sitting>", first * 100, Date.Today.AddDays(3)))
        For Each id In {first, first + 1}
            File.WriteAllBytes(Path.Combine(folder, "docs", id & ".Pdf"), Pdf(c & " " & id))
            ' Each PDF gets a meta file with its description, type and included date.
            File.WriteAllText(Path.Combine(folder, "docs", id & ".meta.xml"), "<DocumentDesc>מסמך " & id & "</DocumentDesc><DocumentType>1</DocumentType><IncludedDate>2018-06-10T10:00:00</IncludedDate>")
        Next
    End Sub

    ''' <summary>A one-page PDF showing the text.</summary>
    Private Shared Function Pdf(text As String) As Byte()
        ' Length is the character count, which equals the byte count because everything is ASCII.
        Dim page = "BT /F1 24 Tf 40 100 Td (" & text & ") Tj ET"
        Dim objects = {"<</Type/Catalog/Pages 2 0 R>>", "<</Type/Pages/Kids[3 0 R]/Count 1>>",
            "<</Type/Page/Parent 2 0 R/MediaBox[0 0 400 200]/Contents 4 0 R/Resources<</Font<</F1 5 0 R>>>>>>",
            "<</Length " & page.Length & ">>stream" & vbLf & page & vbLf & "endstream" & vbLf, "<</Type/Font/Subtype/Type1/BaseFont/Helvetica>>"}
        Dim sb As New StringBuilder("%PDF-1.4" & vbLf), xref As New StringBuilder
        For i = 0 To objects.Length - 1
            ' An object's offset is the file length before it is appended, padded to ten digits;
            ' this is its byte position because the text is ASCII.
            xref.Append(sb.Length.ToString("0000000000") & " 00000 n " & vbLf)
            sb.Append(i + 1 & " 0 obj" & objects(i) & "endobj" & vbLf)
        Next
        Dim start = sb.Length
        ' Six entries: free entry 0 and objects 1 to 5; startxref holds where the xref keyword
        ' begins.
        sb.Append("xref" & vbLf & "0 6" & vbLf & "0000000000 65535 f " & vbLf).Append(xref).Append("trailer<</Size 6/Root 1 0 R>>" & vbLf & "startxref" & vbLf & start & vbLf & "%%EOF")
        Return Encoding.ASCII.GetBytes(sb.ToString())
    End Function
End Class
