Imports System.Text
Imports DevExpress.XtraGrid.Views.Grid

''' <summary>
''' The boards the main window opens: documents (XtraForm2), hearings (XtraForm3), new case
''' (XtraForm4) and the document pad (DocsPad), and AddDocToListByAddIn, on rows put in the databases.
''' </summary>
Public Class BoardTests
    Implements IDisposable

    ''' <summary>
    ''' The case every row in these tests belongs to; its identifier also names the folder under
    ''' DOCS\NETM where a document's PDF is placed and looked for.
    ''' </summary>
    Const CaseId As String = "1-1-15-03-2020"
    ''' <summary>
    ''' Root of this test's application folder; stored paths such as \DOCS\DOC00123\... are relative
    ''' to it.
    ''' </summary>
    Private ReadOnly Dir As String
    ''' <summary>
    ''' Each form opened through Show, kept so Dispose can close it after the test.
    ''' </summary>
    Private ReadOnly Forms As New List(Of Form)

    ''' <summary>
    ''' xUnit makes a new instance per test, so each test starts with its own folder and one seeded
    ''' case. The connections must be open before the INSERT below, and CurrentStep 3 is set before
    ''' any window opens, since lower steps refuse or limit new cases.
    ''' </summary>
    Public Sub New()
        Dir = NewAppDirectory()
        CourtDocumentHub.CurrentStep = 3
        CourtDocumentHub.LoadLookupTablesFromXml()
        CourtDocumentHub.EnsureNetDataConnection()
        CourtDocumentHub.EnsureMdocsConnection()
        CourtDocumentHub.EnsureOfficeConnection()
        CourtDocumentHub.EnsurePalaceConnection()
        ' CLIENT_NUM 00123 and TikType T are what AddDocToListByAddIn is expected to copy into a
        ' DOCS row, and 00123 is the client DocsPadWithClient registers.
        Sql(CourtDocumentHub.NetDataConnection, "INSERT INTO CaseIdentification (CaseDisplayIdentifier, TikName, CaseStatusName, CLIENT_NUM, TikType) VALUES (?, ?, ?, ?, ?)", CaseId, "כהן נ' לוי", "פתוח", "00123", "T")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f In Forms
            f.Dispose()
        Next
        ' MainForm sits on the shared hub and would otherwise point at a disposed window in the
        ' next test.
        CourtDocumentHub.MainForm = Nothing
    End Sub

    ''' <summary>
    ''' conn is Object, so the calls are late bound. Every value is added under the name "?", so
    ''' values bind to the ? marks by position and must follow the SQL's order; for INSERTs the
    ''' scalar result is ignored.
    ''' </summary>
    Private Shared Function Sql(conn As Object, text As String, ParamArray values As Object()) As Object
        Dim cmd = conn.CreateCommand()
        cmd.CommandText = text
        For Each v In values
            cmd.Parameters.AddWithValue("?", v)
        Next
        Return cmd.ExecuteScalar()
    End Function

    Private Function Show(Of T As Form)(f As T) As T
        Forms.Add(f)
        f.Show()
        ' One round of message pumping lets the form's load and binding work finish before the
        ' test reads its grids.
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>Sets a cell as the user does in the grid and leaves the row (the grid raises RowUpdated).</summary>
    Private Shared Sub Edit(view As GridView, row As Integer, field As String, value As Object)
        ' The cell is found by its column's DataPropertyName, so field is the bound column name,
        ' not the header text.
        Dim grid = view.GridControl.Controls.OfType(Of DataGridView).First()
        grid.Rows(row).Cells.Cast(Of DataGridViewCell).First(Function(c) c.OwningColumn.DataPropertyName = field).Value = value
        ' The tests query the database straight after Edit, so the row must be committed here.
        view.UpdateCurrentRow()
    End Sub

    Private Shared Sub WritePdf(path As String)
        ' The folder is made first because WriteAllBytes fails on a missing directory; the content
        ' is a catalog, a page tree and one empty page.
        Directory.CreateDirectory(IO.Path.GetDirectoryName(path))
        File.WriteAllBytes(path, Encoding.ASCII.GetBytes("%PDF-1.4" & vbLf & "1 0 obj<</Type/Catalog/Pages 2 0 R>>endobj 2 0 obj<</Type/Pages/Kids[3 0 R]/Count 1>>endobj 3 0 obj<</Type/Page/Parent 2 0 R/MediaBox[0 0 200 200]>>endobj" & vbLf & "trailer<</Root 1 0 R>>" & vbLf & "%%EOF"))
    End Sub

    <Fact>
    Public Sub DocumentsBoardListsTheRangeShowsThePdfAndSavesTupal()
        ' 101 was included at noon today, after the midnight that the default range ends on.
        For Each d In {New With {.Id = 101, .Days = 0.5}, New With {.Id = 102, .Days = -20.0}}
            Sql(CourtDocumentHub.NetDataConnection, "INSERT INTO Document (CaseDisplayIdentifier, DocumentID, DocumentDesc, IncludedDate, Tupal) VALUES (?, ?, ?, ?, ?)", CaseId, d.Id, "החלטה", Date.Today.AddDays(d.Days), False)
        Next
        ' Only 101 gets a PDF, at DOCS\NETM\<case>\101.Pdf, where the row click below is expected
        ' to find it.
        WritePdf(Path.Combine(Dir, "DOCS", "NETM", CaseId, "101.Pdf"))
        Dim f = Show(New XtraForm2)
        ' The default range leaves out 102, dated 20 days back.
        Assert.Equal(1, f.GridView1.DataRowCount)
        ' Moving the start to 30 days back takes in 102 with no button press.
        f.DateEdit1.EditValue = Date.Today.AddDays(-30)
        Assert.Equal(2, f.GridView1.DataRowCount)

        Ui.Invoke(f, "GridView1_RowClick", f.GridView1, New RowClickEventArgs(MouseButtons.Left, 1, 0, 0, 0))
        Assert.EndsWith("101.Pdf", f.PdfViewer1.DocumentFilePath)
        ' Row 0 is document 101, as the query on DocumentID 101 confirms; Tupal started False, so
        ' True proves the edit was stored.
        Edit(f.GridView1, 0, "Tupal", True)
        Assert.True(CBool(Sql(CourtDocumentHub.NetDataConnection, "SELECT Tupal FROM Document WHERE DocumentID = 101")))
    End Sub

    <Fact>
    Public Sub HearingsBoardShowsTheWeeksSittingsWithNamesAndRefreshes()
        Const Insert As String = "INSERT INTO Sitting (CaseDisplayIdentifier, SittingDate, SittingTime, CourtID, CourtName, SittingTypeID, SittingActivityStatusID) VALUES (?, ?, ?, ?, ?, ?, ?)"
        ' One sitting two days ahead and one 30 days ahead; only the first falls in the range
        ' shown at start.
        Sql(CourtDocumentHub.NetDataConnection, Insert, CaseId, Date.Today.AddDays(2), "09:30", 52, "שלום תל אביב", 2, 1)
        Sql(CourtDocumentHub.NetDataConnection, Insert, CaseId, Date.Today.AddDays(30), "09:30", 52, "שלום תל אביב", 2, 1)
        Dim f = Show(New XtraForm3)
        ' The lookup tables loaded in the constructor turn the IDs into names: CourtID and
        ' CourtName are joined with a dash, type 2 and status 1 show as text, and the counter
        ' numbers rows from 1.
        Assert.Equal({"1", "52-שלום תל אביב", "הוכחות", "מתוכנן"},
                     {f.colCounter, f.colCourtName, f.colSittingTypeID, f.colSittingActivityStatusID}.Select(Function(c) CStr(f.GridView1.GetRowCellValue(0, c))))

        ' A sitting added after the window opened appears only after Refresh; a count of 2 shows
        ' the 30-day sitting still stays out.
        Sql(CourtDocumentHub.NetDataConnection, Insert, CaseId, Date.Today, "08:00", 3, "מחוזי", 5, 4)
        f.btnRefresh.PerformClick()
        Assert.Equal(2, f.GridView1.DataRowCount)
    End Sub

    Private Function NewCaseWindow(Optional mainWindow As Boolean = True) As XtraForm4
        ' Without mainWindow, MainForm stays Nothing, so a test can check a refusal before any
        ' main window exists.
        If mainWindow Then CourtDocumentHub.MainForm = Show(New XtraForm1)
        Return Show(New XtraForm4)
    End Function

    <Fact>
    Public Sub NewCaseIsAddedAndListedInTheMainWindowButNotTwice()
        Dim f = NewCaseWindow()
        ' The typed 7-4-2023 is stored as 1-1-7-04-2023: the month is padded to two digits and
        ' 1-1- goes in front.
        f.TxtNewNum.Text = "7-4-2023"
        WithDialogs(AddressOf f.btnSaveNewTikNum.PerformClick)
        Assert.Equal({"נוסף תיק למערכת שמספרו : 1-1-7-04-2023"}, Shown)
        ' The seeded case plus the new one.
        Assert.Equal(2, CourtDocumentHub.MainForm.GridView1.DataRowCount)

        ' The same number again is refused, and the table still holds one such row.
        WithDialogs(AddressOf f.btnSaveNewTikNum.PerformClick)
        Assert.Equal({"לא נוסף תיק למערכת"}, Shown)
        Assert.Equal(1L, Sql(CourtDocumentHub.NetDataConnection, "SELECT COUNT(*) FROM CaseIdentification WHERE CaseDisplayIdentifier = '1-1-7-04-2023'"))
    End Sub

    <Fact>
    Public Sub NewCaseKeepsItsPermissionRules()
        ' At step 1 adding is refused outright, even with no main window.
        CourtDocumentHub.CurrentStep = 1
        Dim f = NewCaseWindow(False)
        f.TxtNewNum.Text = "7-4-2023"
        WithDialogs(AddressOf f.btnSaveNewTikNum.PerformClick)
        Assert.StartsWith("אינך מורשה להוספת תיקים", Shown.Single())

        CourtDocumentHub.CurrentStep = 2
        ' Cases 2 to 10 plus the seeded case make 10 rows, the step 2 limit, so the next add is
        ' refused and the count stays 10; the window still holds 7-4-2023.
        For i = 2 To 10
            Sql(CourtDocumentHub.NetDataConnection, "INSERT INTO CaseIdentification (CaseDisplayIdentifier) VALUES (?)", "1-1-" & i & "-01-2020")
        Next
        CourtDocumentHub.MainForm = Show(New XtraForm1)
        WithDialogs(AddressOf f.btnSaveNewTikNum.PerformClick)
        Assert.StartsWith("הינך מוגבל ל- 10 תיקים", Shown.Single())
        Assert.Equal(10L, Sql(CourtDocumentHub.NetDataConnection, "SELECT COUNT(*) FROM CaseIdentification"))
    End Sub

    Private Function DocsPadWithClient() As DocsPad
        ' Type F with no case maps to DOC00123 itself; type T with Tik_Id 30 and Tik 12345 maps to
        ' DOC00123\30\12345. MTIK describes ID 30.
        Const Insert As String = "INSERT INTO LOOKFOR (LakNum, Sug, Tik_Id, Tik, F_NAME, L_NAME, OptKey) VALUES (?, ?, ?, ?, ?, ?, 1)"
        Sql(CourtDocumentHub.PalaceConnection, Insert, "00123", "F", 0, "", "משה", "כהן")
        Sql(CourtDocumentHub.PalaceConnection, Insert, "00123", "T", 30, "12345", "משה", "כהן")
        Sql(CourtDocumentHub.OfficeConnection, "INSERT INTO MTIK (ID, Teur, SHOW) VALUES (30, 'חוזים', 1)")
        Return Show(New DocsPad)
    End Function

    <Fact>
    Public Sub DocsPadRegistersTheClientFolderListsAndSavesADocument()
        Directory.CreateDirectory(Path.Combine(Dir, "DOCS", "DOC00123", "30", "12345"))
        File.WriteAllText(Path.Combine(Dir, "DOCS", "DOC00123", "30", "12345", "letter.txt"), "x")
        File.WriteAllText(Path.Combine(Dir, "DOCS", "DOC00123", "top.txt"), "x")
        Dim f = DocsPadWithClient()
        f.btnStart.PerformClick()
        Assert.StartsWith("2-2-0-", f.lblStatus.Text)

        ' Row 1 is the case folder; its file is listed with a path relative to Dir.
        f.GridView2.FocusedRowHandle = 1
        Assert.Equal("\DOCS\DOC00123\30\12345\letter.txt", f.GridView1.GetRowCellValue(0, "FullName"))
        Edit(f.GridView1, 0, "Teur", "מכתב")
        Assert.Equal("מכתב", Sql(CourtDocumentHub.MdocsConnection, "SELECT Teur FROM DOCS WHERE ShortName = 'letter.txt'"))
        ' Row 0, the client folder, lists only the file placed directly in DOC00123.
        f.GridView2.FocusedRowHandle = 0
        Assert.Equal("top.txt", f.GridView1.GetRowCellValue(0, "ShortName"))
    End Sub

    <Fact>
    Public Sub DocsPadStopsTheScanOnCancel()
        Directory.CreateDirectory(Path.Combine(Dir, "DOCS", "DOC00123"))
        For i = 1 To 100
            File.WriteAllText(Path.Combine(Dir, "DOCS", "DOC00123", i & ".txt"), "x")
        Next
        Dim f = DocsPadWithClient()
        ' Cancel is pressed at the first progress report; with 100 files, 10 to 99 rows allows for
        ' rows written before the scan sees it while proving it stopped short.
        AddHandler f.bgWorker.ProgressChanged, Sub() f.btnCancel.PerformClick()
        f.btnStart.PerformClick()
        Assert.Equal("Cancelled!", f.lblStatus.Text)
        Assert.InRange(CLng(Sql(CourtDocumentHub.MdocsConnection, "SELECT COUNT(*) FROM DOCS")), 10, 99)
    End Sub

    <Fact>
    Public Sub AddDocToListByAddInRegistersACourtDocumentOnce()
        Sql(CourtDocumentHub.NetDataConnection, "INSERT INTO Document (CaseDisplayIdentifier, DocumentID, DocumentDesc, DocumentType, IncludedDate) VALUES (?, ?, ?, ?, ?)", CaseId, 101, "החלטה", 1, New Date(2024, 5, 1))
        Dim file = Dir & "\DOCS\NETM\" & CaseId & "\101.Pdf"
        WritePdf(Path.Combine(Dir, "DOCS", "NETM", CaseId, "101.Pdf"))
        ' Expected returns: 0 for the file under DOCS\NETM, 0 again for the repeat, 1 for a DOCS
        ' path with no file and no Document row, 4 for a path outside the folder.
        Assert.Equal({0, 0, 1, 4}, {file, file, Dir & "\DOCS\102.Pdf", "/elsewhere/101.Pdf"}.Select(Function(n) CourtDocumentHub.AddDocToListByAddIn(CaseId, n, "")))
        ' A count of 1 shows the repeat added nothing. SQLite's || joins the relative path, name,
        ' extension as type, the Document description, the case's client and type, and the fixed 6
        ' and 99.
        Assert.Equal("1|\DOCS\NETM\" & CaseId & "\101.Pdf|101.Pdf|Pdf|החלטה|00123|T|6|99",
                     Sql(CourtDocumentHub.MdocsConnection, "SELECT COUNT(*) || '|' || FullName || '|' || ShortName || '|' || DocType || '|' || Teur || '|' || CLIENT_NUM || '|' || SUG || '|' || PARTOF || '|' || Source FROM DOCS"))
    End Sub

    <Fact>
    Public Sub AddDocToListByAddInLeavesTheOfficeDatabaseFreeForOthers()
        Dim file = Dir & "\DOCS\101.Pdf"
        WritePdf(Path.Combine(Dir, "DOCS", "101.Pdf"))
        CourtDocumentHub.AddDocToListByAddIn("", file, "")
        CourtDocumentHub.AddDocToListByAddIn("", file, "")
        ' An empty stderr from a separate sqlite3 process deleting from DOCS shows the file could
        ' be written, so the two calls left it unlocked.
        Using p = Process.Start(New ProcessStartInfo("sqlite3", """" & Path.Combine(Dir, "MDOCS.mdb") & """ ""DELETE FROM DOCS""") With {.UseShellExecute = False, .RedirectStandardError = True})
            Assert.Equal("", p.StandardError.ReadToEnd())
        End Using
    End Sub
End Class
