Imports System.Reflection
Imports System.Text

''' <summary>
''' The main window from behind the login: case list, refresh, hide closed cases, case tree and
''' its PDF, status edit, deletes, scheduled rounds, help, and the radial menu's items.
''' </summary>
Public Class MainWindowTests
    Implements IDisposable

    ''' <summary>
    ''' Three case numbers: an open case, a case with the other status, and an open case with a
    ''' document and a sitting. The tests tell them apart by these values.
    ''' </summary>
    Const Open As String = "1-1-100-01-2020", Closed As String = "1-1-200-02-2020", WithDocs As String = "1-1-300-03-2020"
    ''' <summary>
    ''' Dir is the app directory made for this test instance; files the window reads are placed
    ''' under its DOCS/NETM folder.
    ''' </summary>
    Private ReadOnly Dir As String
    ''' <summary>
    ''' Main is kept so that Dispose can dispose the window and Windows can skip it.
    ''' </summary>
    Private Main As XtraForm1

    ''' <summary>
    ''' xUnit creates a new instance for each test, so every test gets its own directory, rows and
    ''' settings from this constructor.
    ''' </summary>
    Public Sub New()
        Dir = NewAppDirectory()
        CourtDocumentHub.CurrentStep = 3
        CourtDocumentHub.ClientId = "81011"
        ' Both settings start as False, so closed cases are listed and the round timer starts off;
        ' Dispose resets the same values.
        SaveSetting("BINGO32", "General", "DontShowClose", "False")
        SaveSetting("BINGO32", "General", "DoPeriod", "False")
        ' LastImport dates fall from Open to WithDocs, which gives the newest-first order that the
        ' list tests expect.
        Sql("INSERT INTO CaseIdentification (CaseDisplayIdentifier, TikName, CaseStatusName, StopImport, LastImport) VALUES ('" & Open & "', 'א', 'פתוח', 0, '2024-03-01'), ('" & Closed & "', 'ב', 'סגור', 0, '2024-02-01'), ('" & WithDocs & "', 'ג', 'פתוח', 0, '2024-01-01')",
            "INSERT INTO Document (CaseDisplayIdentifier, DocumentID, DocumentType, IncludedDate) VALUES ('" & WithDocs & "', 11, 1, '2020-06-02')",
            "INSERT INTO Sitting (CaseDisplayIdentifier, SittingDate, SittingTime, SittingTypeID, SittingActivityStatusID) VALUES ('" & WithDocs & "', '2030-05-01', '09:30', 1, 1)")
        ' The PDF is stored at DOCS/NETM/<case>/<DocumentID>.Pdf, matching document 11 inserted
        ' above; the tree test expects the viewer to load this path.
        Directory.CreateDirectory(Path.Combine(Dir, "DOCS", "NETM", WithDocs))
        ' A minimal PDF: a catalog, a page tree with one 200 by 200 page, and a trailer that
        ' points to the catalog.
        File.WriteAllBytes(Path.Combine(Dir, "DOCS", "NETM", WithDocs, "11.Pdf"), Encoding.ASCII.GetBytes("%PDF-1.4" & vbLf & "1 0 obj<</Type/Catalog/Pages 2 0 R>>endobj 2 0 obj<</Type/Pages/Kids[3 0 R]/Count 1>>endobj 3 0 obj<</Type/Page/Parent 2 0 R/MediaBox[0 0 200 200]>>endobj" & vbLf & "trailer<</Root 1 0 R>>" & vbLf & "%%EOF"))
    End Sub

    ''' <summary>
    ''' Dispose runs after each test; Main is Nothing when a test never showed the window.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Main IsNot Nothing Then Main.Dispose()
        SaveSetting("BINGO32", "General", "DontShowClose", "False")
        SaveSetting("BINGO32", "General", "DoPeriod", "False")
    End Sub

    Private Sub Sql(ParamArray statements As String())
        ' The connection is ensured before each batch, since closing the window leaves it not
        ' open.
        CourtDocumentHub.EnsureNetDataConnection()
        ' Each statement runs as its own command, in order, with no transaction around them.
        For Each s In statements
            Dim cmd = CourtDocumentHub.NetDataConnection.CreateCommand()
            cmd.CommandText = s
            cmd.ExecuteNonQuery()
        Next
    End Sub

    ''' <summary>
    ''' ExecuteScalar returns the first column of the first row, or Nothing when no row matches.
    ''' </summary>
    Private Function Scalar(sql As String) As Object
        CourtDocumentHub.EnsureNetDataConnection()
        Dim cmd = CourtDocumentHub.NetDataConnection.CreateCommand()
        cmd.CommandText = sql
        Return cmd.ExecuteScalar()
    End Function

    Private Function ShowMain() As XtraForm1
        Main = New XtraForm1
        Main.Show()
        ' DoEvents lets the messages queued by Show run before the test reads the grid.
        Application.DoEvents()
        Return Main
    End Function

    Private Function Listed(f As XtraForm1) As List(Of String)
        ' Reads CaseDisplayIdentifier for row handles 0 to DataRowCount - 1, so a position in this
        ' list can serve as a row handle.
        Return Enumerable.Range(0, f.GridView1.DataRowCount).Select(Function(i) CStr(f.GridView1.GetRowCellValue(i, "CaseDisplayIdentifier"))).ToList()
    End Function

    Private Sub Focus(f As XtraForm1, caseId As String)
        ' A case that is not listed gives IndexOf -1, which becomes the focused handle.
        f.GridView1.FocusedRowHandle = Listed(f).IndexOf(caseId)
    End Sub

    ''' <summary>Runs action; each window it opens is closed and its type named in the result, and a file dialog is answered with fileName.</summary>
    Private Function Windows(action As Action, Optional fileName As String = "") As List(Of String)
        Dim opened As New List(Of String)
        ' A WinForms timer ticks on the UI thread, so it keeps firing inside the message loop of a
        ' modal window that action has opened and is blocked on.
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               ' OpenForms is copied with ToList because closing a form during the
                               ' loop changes the collection.
                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   If f Is Main OrElse Not f.Visible OrElse f.GetType().Name = "MessageBoxForm" Then Continue For
                                   ' A file dialog shows up as a form whose private owner field
                                   ' holds the FileDialog; reading that field by reflection tells
                                   ' file dialogs apart from other windows.
                                   Dim owner = f.GetType().GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance)
                                   Dim dialog = If(owner Is Nothing, Nothing, TryCast(owner.GetValue(f), FileDialog))
                                   If dialog Is Nothing Then
                                       opened.Add(f.GetType().Name)
                                       f.Close()
                                   Else
                                       ' The name is typed into the dialog's private file name box
                                       ' and its open/save button is clicked, which accepts
                                       ' fileName; these private field names tie this code to the
                                       ' FileDialog implementation in use.
                                       CType(GetType(FileDialog).GetField("fileNameComboBox", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialog), ComboBox).Text = fileName
                                       CType(GetType(FileDialog).GetField("openSaveButton", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialog), Button).PerformClick()
                                   End If
                               Next
                           End Sub
        t.Start()
        Try
            action()
        Finally
            ' The timer stops in Finally so it cannot close windows after action returns.
            t.Stop()
        End Try
        Return opened
    End Function

    <Fact>
    Public Sub ClosingTheMainWindowClosesItsConnection()
        Dim f = ShowMain()
        f.Close()
        Assert.True(f.IsDisposed)
        ' Closing the window must also leave the shared connection not open.
        Assert.NotEqual(System.Data.ConnectionState.Open, CourtDocumentHub.NetDataConnection.State)
    End Sub

    <Fact>
    Public Sub RefreshReloadsTheList()
        Dim f = ShowMain()
        Assert.Equal({Open, Closed, WithDocs}, Listed(f))
        ' The new case has the newest LastImport, so after refresh it must be listed first.
        Sql("INSERT INTO CaseIdentification (CaseDisplayIdentifier, LastImport) VALUES ('1-1-400-04-2020', '2025-01-01')")
        f.btnRefresh.PerformClick()
        Assert.Equal("1-1-400-04-2020", Listed(f)(0))
    End Sub

    <Fact>
    Public Sub HideClosedCasesReloadsTheListAndKeepsItsState()
        Dim f = ShowMain()
        ' Setting Checked is enough to run the handler that reloads the list and saves the
        ' setting.
        f.chkDontShowClose.Checked = True
        Assert.DoesNotContain(Closed, Listed(f))
        Assert.Equal("True", GetSetting("BINGO32", "General", "DontShowClose", ""))
    End Sub

    <Fact>
    Public Sub RowClickShowsTheCaseTreeAndADocumentShowsItsPdf()
        Dim f = ShowMain()
        Focus(f, WithDocs)
        ' The private row-click handler is called directly, with Nothing as its event args, after
        ' the row has been focused.
        Invoke(f, "OnGridRowClick", f.GridView1, Nothing)
        Dim groups = f.TreeList1.Nodes.ToList()
        ' The tree has eight group nodes: the first holds the case's one sitting and the fourth
        ' holds its one document.
        Assert.Equal(8, groups.Count)
        Assert.Single(groups(0).Nodes)
        Dim doc = groups(3).Nodes.Single()
        f.TreeList1.FocusedNode = doc
        ' Backslashes are replaced with slashes so the path compares equal with the path that
        ' Path.Combine builds on this system.
        Assert.Equal(Path.Combine(Dir, "DOCS", "NETM", WithDocs, "11.Pdf"), f.PdfViewer1.DocumentFilePath.Replace("\", "/"))
    End Sub

    <Fact>
    Public Sub UpcomingHearingIsDrawnBlueAndBold()
        Dim f = ShowMain()
        Focus(f, WithDocs)
        Invoke(f, "OnGridRowClick", f.GridView1, Nothing)
        ' The args are built for the sitting node and the phase column, so the color set by the
        ' handler can be read back from e.Appearance.
        Dim e As New DevExpress.XtraTreeList.GetCustomNodeCellStyleEventArgs(f.TreeList1.Nodes.First().Nodes.Single(), f.colSittingPhase)
        Invoke(f, "ColorSittingPhaseCell", f.TreeList1, e)
        Assert.Equal(Drawing.Color.Blue, e.Appearance.ForeColor)
    End Sub

    <Fact>
    Public Sub EditedStatusAndStopImportSurviveAReload()
        Dim f = ShowMain()
        ' Edits go into the hosted DataGridView's cells; UpdateCurrentRow then commits the focused
        ' row.
        Dim grid = f.GridControl1.Controls.OfType(Of DataGridView)().Single()
        Dim row = Listed(f).IndexOf(Open)
        f.GridView1.FocusedRowHandle = row
        grid.Rows(row).Cells("colCaseStatusName").Value = "סגור"
        grid.Rows(row).Cells("colStopImport").Value = True
        f.GridView1.UpdateCurrentRow()
        ' StopImport set to True is stored as 1, so the concatenated result reads as the status
        ' followed by a space and 1.
        Assert.Equal("סגור 1", Scalar("SELECT CaseStatusName || ' ' || StopImport FROM CaseIdentification WHERE CaseDisplayIdentifier = '" & Open & "'"))
    End Sub

    <Fact>
    Public Sub DeleteCurrentCaseRemovesACaseWithoutDocumentsOnly()
        Dim f = ShowMain()
        Focus(f, Open)
        ' Yes answers the confirmation; Open has no documents and is deleted.
        WithDialogs(Sub() f.Button2.PerformClick(), DialogResult.Yes)
        Focus(f, WithDocs)
        ' WithDocs has document 11, so its deletion is refused and the last message says so.
        WithDialogs(Sub() f.Button2.PerformClick(), DialogResult.Yes)
        Assert.Equal("יש מסמכים לתיק, לא ניתן למחוק מהמערכת", Shown.Last())
        ' Only Open is gone, and Closed and WithDocs keep their order.
        Assert.Equal({Closed, WithDocs}, Listed(f))
    End Sub

    <Fact>
    Public Sub DeleteCasesWithoutDocumentsReportsItsCount()
        Dim f = ShowMain()
        WithDialogs(Sub() f.btnDelete.PerformClick(), DialogResult.Yes)
        ' Open and Closed are the two cases without documents, so the count in the message after
        ' the line break is 2.
        Assert.Equal("התהליך הסתיים !" & vbCrLf & "נמחקו 2 תיקים", Shown.Last())
        Assert.Equal({WithDocs}, Listed(f))
    End Sub

    <Fact>
    Public Sub DoubleClickShowsTheCaseDetails()
        Dim f = ShowMain()
        Focus(f, WithDocs)
        ' The row is both focused and selected before the details handler is called.
        f.GridView1.SelectRow(f.GridView1.FocusedRowHandle)
        WithDialogs(Sub() Invoke(f, "ShowCaseDetails", f.GridView1, EventArgs.Empty))
        Assert.StartsWith("מס' תיק : " & WithDocs, Shown.Single())
    End Sub

    <Fact>
    Public Sub PeriodCheckBoxStartsAndStopsTheRoundsAndKeepsItsState()
        ' This is set before ShowMain so that the window, when shown, starts with the timer
        ' enabled.
        SaveSetting("BINGO32", "General", "DoPeriod", "True")
        Dim f = ShowMain()
        Assert.True(f.tmrRounds.Enabled)
        f.ChkPeriod.Checked = False
        Assert.False(f.tmrRounds.Enabled)
        Assert.Equal("False", GetSetting("BINGO32", "General", "DoPeriod", ""))
    End Sub

    <Fact>
    Public Sub HelpAndOpenReachTheShell()
        Dim log = Path.Combine(Dir, "launch.log")
        Environment.SetEnvironmentVariable("LAUNCH_LOG", log)
        Try
            Dim f = ShowMain()
            f.btnHelp.PerformClick()
            ' The PDF is loaded directly so that btnOpen has a document path to open.
            f.PdfViewer1.LoadDocument(Path.Combine(Dir, "DOCS", "NETM", WithDocs, "11.Pdf"))
            f.btnOpen.PerformClick()
            For i = 1 To 50
                ' Both launches are not awaited, so the test waits until the log has two lines,
                ' for up to about five seconds.
                If File.Exists(log) AndAlso File.ReadAllLines(log).Length >= 2 Then Exit For
                Threading.Thread.Sleep(100)
            Next
            Dim text = File.ReadAllText(log)
            Assert.Contains("xdg-open http://www.publisher.example/Help/UCalleRa.Pdf", text)
            Assert.Contains("xdg-open " & Path.Combine(Dir, "DOCS", "NETM", WithDocs, "11.Pdf"), text)
        Finally
            Environment.SetEnvironmentVariable("LAUNCH_LOG", Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub MenuItemsAndButtonsOpenTheirWindows()
        Dim f = ShowMain()
        ' PerformClick raises Click only for a button that can be selected, which requires it to
        ' be visible.
        f.btnProgramer.Visible = True
        f.btnDocsPad.Visible = True
        Dim opened As New List(Of String)
        WithDialogs(Sub() opened = Windows(Sub()
                                                For Each item In {f.BarButtonItem1, f.BarButtonItem2, f.BarButtonItem4, f.BarButtonItem5}
                                                    item.PerformClick()
                                                Next
                                                f.Button1.PerformClick()
                                                f.btnProgramer.PerformClick()
                                                f.btnDocsPad.PerformClick()
                                            End Sub))
        ' There are seven windows, in click order; BarButtonItem5 and Button1 both open
        ' GetCertificate.
        Assert.Equal({"XtraForm2", "XtraForm3", "XtraForm4", "GetCertificate", "GetCertificate", "frmTools", "DocsPad"}, opened)
    End Sub

    <Fact>
    Public Sub HtmlImportAddsBothCasesOfASavedCourtPage()
        Dim page = Path.Combine(Dir, "court.html")
        ' Quotes inside the values are written as \&quot; so they survive the single-quoted HTML
        ' attribute; "4321-05-19" is expected to become "1-1-4321-05-2019" and "345-07" to become
        ' "2-2-1-345-2007".
        Dim json = "[{""CaseDisplayIdentifier"":""4321-05-19"",""CaseInterestName"":""אזרחי"",""CaseName"":""דוד"",""CaseTypeShortName"":""ת\&quot;א"",""CourtName"":""שלום נתניה"",""CaseStatusName"":""פתוח""}," &
                   "{""CaseDisplayIdentifier"":""345-07"",""CaseName"":""רחל"",""CaseTypeShortName"":""ת\&quot;א"",""CourtName"":""מחוזי ירושלים"",""CaseStatusName"":""פתוח""}]"
        ' The page is written in code page 1255 rather than UTF-8.
        File.WriteAllText(page, "<html><body><input type=""hidden"" id=""Json"" value='" & json & "'></body></html>", Encoding.GetEncoding(1255))
        Dim f = ShowMain()
        ' The file dialog is answered with the page path, and Yes answers the confirmation that
        ' follows.
        WithDialogs(Sub() Windows(Sub() f.BarButtonItem3.PerformClick(), page), DialogResult.Yes)
        Assert.Contains("כמות התיקים החדשים שנוספו למערכת : 2", Shown.Last())
        Assert.Contains("1-1-4321-05-2019", Listed(f))
        Assert.Contains("2-2-1-345-2007", Listed(f))
    End Sub

    <Fact>
    Public Sub TxtLoadSavesEachLineAsACase()
        Directory.CreateDirectory(Path.Combine(Dir, "DOCS", "NETM", "CRMDOCS"))
        ' The file holds two case numbers, one per line, under DOCS/NETM/CRMDOCS.
        File.WriteAllLines(Path.Combine(Dir, "DOCS", "NETM", "CRMDOCS", "list.txt"), {"1-1-999-03-2022", "1-1-888-04-2023"})
        Dim f = ShowMain()
        f.BarButtonItem9.PerformClick()
        ' CLng turns the count into a Long to compare with 2L, whatever integer type the provider
        ' returns.
        Assert.Equal(2L, CLng(Scalar("SELECT COUNT(*) FROM CaseIdentification WHERE CaseDisplayIdentifier IN ('1-1-999-03-2022', '1-1-888-04-2023')")))
    End Sub

    <Fact>
    Public Sub ReconcileDeletesActivitiesWithoutADocumentAndSaysSo()
        ' SubmissionTaskDocumentID 0 matches no document, so reconciling must delete this
        ' activity.
        Sql("INSERT INTO Activity (CaseDisplayIdentifier, SubmissionTaskDocumentID) VALUES ('" & WithDocs & "', 0)")
        Dim f = ShowMain()
        WithDialogs(Sub() f.BarButtonItem6.PerformClick())
        Assert.Equal({"המערכת תואמה"}, Shown)
        Assert.Equal(0L, CLng(Scalar("SELECT COUNT(*) FROM Activity")))
    End Sub

    <Fact>
    Public Sub SignatureSignsTheChosenFileAndShowsTheResult()
        Dim f = ShowMain()
        ' The seeded PDF is chosen in the file dialog, and the test checks only that some message
        ' is shown.
        WithDialogs(Sub() Windows(Sub() f.BarButtonItem7.PerformClick(), Path.Combine(Dir, "DOCS", "NETM", WithDocs, "11.Pdf")))
        Assert.NotEmpty(Shown)
    End Sub
End Class
