' Handles the form's PDF toolbar actions, imports case lists into the case store, and runs the
' per-case document update across the grid. Case lists arrive in one of two forms. The first is a
' saved HTML page carrying a JSON array in an element with id Json. The second is a plain text
' file of ready-made identifiers in the CRMDOCS folder. Both paths hand a unique case
' identification to CourtDocumentHub.SaveCaseIdentification and then move the source file into a
' BAK folder. A timer tick checks the stored round window and calls ProcessAllCases, which walks
' the grid rows, skips closed or stopped cases and runs the background worker for one case at a
' time, coordinated through the shared _isRunning and _cancelRequested flags.
Imports System.IO
Imports System.Reflection
Imports System.Text
Imports System.Data.OleDb
Imports AngleSharp
Imports AngleSharp.Dom
Imports AngleSharp.Html.Dom
Imports AngleSharp.Html.Parser
Imports Newtonsoft.Json.Linq
Imports DevExpress.XtraGrid.Views.Grid
Namespace CalleRa
Partial Public Class XtraForm1
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Opens the viewer's current file in the program the shell associates with it; any failure is
    ''' only logged, with an empty context.
    ''' </summary>
    Private Sub OpenPdfExternally(sender As Object, e As EventArgs) Handles btnOpen.Click
        Try
            CourtDocumentHub.StartWithShell(PdfViewer1.DocumentFilePath)
        Catch ex As Exception
            CourtDocumentHub.LogError(ex, "")
        End Try
    End Sub

    Private Sub PrintPdf(sender As Object, e As EventArgs) Handles btnPrint.Click
        Try
            PdfViewer1.Print()
        Catch ex As Exception
            CourtDocumentHub.LogError(ex, "")
        End Try
    End Sub

    Private Sub SavePdf(sender As Object, e As EventArgs) Handles btnSave.Click
        Try
            Dim oFileDialog As New SaveFileDialog()
            oFileDialog.Filter = "Pdf File|*.Pdf"
            oFileDialog.Title = "Save an Pdf File"
            oFileDialog.ShowDialog()
            ' A cancelled dialog leaves FileName empty, so nothing is written; otherwise the
            ' viewer saves its document to the chosen path.
            If oFileDialog.FileName <> "" Then PdfViewer1.SaveDocument(oFileDialog.FileName)
        Catch ex As Exception
            CourtDocumentHub.LogError(ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Imports the cases listed in one saved HTML page and then archives that page. The page is
    ''' decoded as Windows-1255, and the element with id Json supplies a JSON array of case objects.
    ''' After the user confirms, each object becomes a unique case identification and is saved; the
    ''' insert and update counts come from SaveCaseIdentification returning 1 or 2.
    ''' </summary>
    Public Sub GetJson(filename As String)
        Dim html As String

        Using sr = New StreamReader(filename, Encoding.GetEncoding("Windows-1255"))
            html = sr.ReadToEnd()
            Dim parser = New AngleSharp.Html.Parser.HtmlParser()


            Dim document As IHtmlDocument = parser.ParseDocument(html)


            ' If no element has the id Json, someElement is Nothing and the next line throws; the
            ' Catch in BrowseAndImport logs it, and the page is neither imported nor archived.
            Dim someElement = document.All.FirstOrDefault(Function(m) m.Id = "Json")
            ' The element's Value is read by reflection over its runtime type, so any element
            ' class exposing a property named Value works; the Select Case acts on that one
            ' property and ignores the rest.
            Dim s As PropertyInfo() = someElement.GetType().GetProperties
            For Each propertyInfo As PropertyInfo In s
                Select Case propertyInfo.Name
                    Case "Value"
                        Dim jsonText = someElement.GetType.GetProperty(propertyInfo.Name).GetValue(someElement, Nothing)
                        ' JArray.Parse needs the text to be a JSON array; an object or malformed
                        ' text throws here, before any record is saved.
                        Dim caseArray = JArray.Parse(jsonText)
                        Dim msg As String = "כמות התיקים שנמצאה : " & caseArray.Count & vbCrLf & vbCrLf &
                                      "האם לקלוט אותם למערכת"
                        Dim Caption As String = "פרטים לגבי קובץ הנתונים ליבוא"
                        ' Answering No, which is also the default button, leaves through Exit Sub,
                        ' which skips the archiving steps below, so the page stays where it was.
                        If MessageBox.Show(msg,
                                           Caption,
                                           MessageBoxButtons.YesNo,
                                           MessageBoxIcon.Question,
                                           MessageBoxDefaultButton.Button2,
                                           CType(MessageBoxOptions.RightAlign + MessageBoxOptions.RtlReading, MessageBoxOptions)) = DialogResult.No Then
                            Exit Sub
                        End If
                        ' These values carry over between loop passes; UniqueCaseIdentification is
                        ' reset on every record, so a record whose format matches no branch saves
                        ' nothing.
                        Dim CaseDisplayIdentifier As String = ""
                        Dim CaseInterestName As String = ""
                        Dim CourtName As String = ""
                        Dim UniqueCaseIdentification As String = ""
                        Dim ReturnValue As Integer
                        Dim UpdateCount As Integer
                        Dim InsertCount As Integer
                        For Each Value As Newtonsoft.Json.Linq.JToken In caseArray
                            ' A record without CaseDisplayIdentifier yields an empty string and is
                            ' skipped entirely.
                            If Value("CaseDisplayIdentifier") Is Nothing Then
                                CaseDisplayIdentifier = ""
                            Else
                                CaseDisplayIdentifier = CType(Value("CaseDisplayIdentifier"), Newtonsoft.Json.Linq.JValue).Value
                            End If
                            UniqueCaseIdentification = ""

                            If CaseDisplayIdentifier <> "" Then
                                ' The display identifier is split on hyphens; only three-part and
                                ' two-part forms are handled, and any other count leaves the
                                ' identification empty.
                                Dim tmp = Split(CaseDisplayIdentifier, "-", -1, CompareMethod.Text)
                                Try
                                    If UBound(tmp) = 2 Then
                                        ' In the three-part form the case type becomes 2 when
                                        ' CaseInterestName contains the literal tested below, and
                                        ' 1 otherwise; a missing CaseInterestName throws and lands
                                        ' in the Catch.
                                        CaseInterestName = CType(Value("CaseInterestName"), Newtonsoft.Json.Linq.JValue).Value
                                        If InStr(CaseInterestName, "תעבורה") > 0 Then
                                            CaseInterestName = "2"
                                        Else
                                            CaseInterestName = "1"
                                        End If
                                        ' A year part that is not numeric or is beyond the Int16
                                        ' range throws here. The Catch below then logs and skips
                                        ' the record without counting it.
                                        If Convert.ToInt16(tmp(2)) > 1900 Then
                                            ' A four-digit year keeps the identifier whole, so
                                            ' 123-05-2019 with type 1 gives 1-1-123-05-2019.
                                            UniqueCaseIdentification = "1" & "-" & CaseInterestName & "-" & CaseDisplayIdentifier
                                        Else
                                            ' Two-digit years pivot at 51: 123-05-87 gives year
                                            ' 1987 and the key 1-1-123-05-1987, while 123-05-19
                                            ' gives 2019.
                                            If Convert.ToInt16(tmp(2)) > 51 Then
                                                Dim k As Integer = 1900 + Convert.ToInt16(tmp(2))
                                                UniqueCaseIdentification = "1" & "-" & CaseInterestName & "-" & tmp(0) & "-" & tmp(1) & "-" & k.ToString("0000")
                                            Else
                                                Dim k As Integer = 2000 + Convert.ToInt16(tmp(2))
                                                UniqueCaseIdentification = "1" & "-" & CaseInterestName & "-" & tmp(0) & "-" & tmp(1) & "-" & k.ToString("0000")
                                            End If
                                        End If
                                    ElseIf UBound(tmp) = 1 Then
                                        ' The two-part form applies the same year rule to its
                                        ' second part: 4567-18 becomes 4567-2018, and 4567-2018
                                        ' stays unchanged.
                                        If Convert.ToInt16(tmp(1)) > 1900 Then
                                            UniqueCaseIdentification = CaseDisplayIdentifier
                                        Else
                                            If Convert.ToInt16(tmp(1)) > 51 Then
                                                Dim k As Integer = 1900 + Convert.ToInt16(tmp(1))
                                                UniqueCaseIdentification = tmp(0) & "-" & k.ToString("0000")
                                            Else
                                                Dim k As Integer = 2000 + Convert.ToInt16(tmp(1))
                                                UniqueCaseIdentification = tmp(0) & "-" & k.ToString("0000")
                                            End If
                                        End If
                                        CaseInterestName = CType(Value("CaseTypeShortName"), Newtonsoft.Json.Linq.JValue).Value
                                        CourtName = CType(Value("CourtName"), Newtonsoft.Json.Linq.JValue).Value

                                        ' The case type short name and the court name are replaced
                                        ' by the ids that CourtDocumentHub.PreviousCaseTypeIds and
                                        ' PreviousCourtIds give for them.
                                        CaseInterestName = CourtDocumentHub.PreviousCaseTypeIds(CaseInterestName).ToString
                                        CourtName = CourtDocumentHub.PreviousCourtIds(CourtName).ToString

                                        ' With court id 7 and type id 3, 4567-2018 becomes
                                        ' 2-7-3-4567-2018; three-part keys start with 1 instead,
                                        ' so the two forms never yield the same key.
                                        UniqueCaseIdentification = "2" & "-" & CourtName & "-" & CaseInterestName & "-" & UniqueCaseIdentification
                                    End If
                                    If UniqueCaseIdentification <> "" Then
                                        ' The whole JSON record goes along with the key; a return
                                        ' of 1 counts as an insert, 2 as an update, and any other
                                        ' value as neither.
                                        ReturnValue = CourtDocumentHub.SaveCaseIdentification(UniqueCaseIdentification, Value)

                                        If ReturnValue = 1 Then
                                            InsertCount = InsertCount + 1
                                        ElseIf ReturnValue = 2 Then
                                            UpdateCount = UpdateCount + 1
                                        End If
                                    End If
                                Catch ex As Exception
                                    ' An error in one record is logged with its display
                                    ' identifier, and the loop carries on with the next record.
                                    CourtDocumentHub.LogError(ex, CaseDisplayIdentifier)
                                End Try
                            End If
                        Next
                        Dim Msg2 As String = "התהליך הסתיים !" & vbCrLf & vbCrLf & "כמות התיקים החדשים שנוספו למערכת : " & InsertCount & vbCrLf & "כמות התיקים הקיימים שהתעדכנו : " & UpdateCount
                        MessageBox.Show(Msg2,
                                                       "סיכום יבוא קובץ הנתונים",
                                                       MessageBoxButtons.OK,
                                                       MessageBoxIcon.Asterisk,
                                                       MessageBoxDefaultButton.Button1,
                                                       CType(MessageBoxOptions.RightAlign + MessageBoxOptions.RtlReading, MessageBoxOptions))


                End Select

            Next
        End Using
        ' Archiving runs after the Using block has closed the reader, so the file is no longer
        ' held open when it is renamed.
        Dim folderPath As String
        folderPath = Path.GetDirectoryName(filename)
        If Not Directory.Exists(folderPath & "\BAK") Then
            Directory.CreateDirectory(folderPath & "\BAK")
        End If

        Dim newfilename As String
        Dim newfile As String
        Dim newpath As String
        ' The page is renamed in place with a time-of-day suffix, so cases.html at 14:30:15
        ' becomes cases_143015.html, and is then moved into BAK. An older backup of that name is
        ' deleted first so File.Move does not fail.
        newfilename = Path.GetFileNameWithoutExtension(filename) & "_" & Now.ToString("HHmmss") & ".html"
        My.Computer.FileSystem.RenameFile(filename, newfilename)

        newfile = Path.GetFileName(newfilename)
        newpath = Path.Combine(folderPath & "\BAK", newfile)
        If System.IO.File.Exists(newpath) = True Then
            File.Delete(newpath)
        End If
        File.Move(folderPath & "\" & newfile, newpath)
    End Sub
    ''' <summary>
    ''' Lets the user pick a saved HTML page, starting in NetMListFolder when it is set, imports it
    ''' through GetJson, and then reloads and refreshes the grid.
    ''' </summary>
    Private Sub BrowseAndImport(sender As Object, e As EventArgs) Handles BarButtonItem3.ItemClick
        Try

            Using openFileDialog1 As New OpenFileDialog()
                Dim filename As String = ""
                openFileDialog1.Title = "Open File Dialog"
                If CourtDocumentHub.NetMListFolder = "" Then
                    openFileDialog1.InitialDirectory = "C:\"
                Else
                    openFileDialog1.InitialDirectory = CourtDocumentHub.NetMListFolder
                End If
                openFileDialog1.Filter = "html files (*.html)|*.html"
                openFileDialog1.FilterIndex = 2
                openFileDialog1.RestoreDirectory = True
                openFileDialog1.Multiselect = False
                If openFileDialog1.ShowDialog() = DialogResult.OK Then

                    filename = openFileDialog1.FileName
                End If
                ' A cancelled dialog leaves filename empty, so File.Exists is false and nothing
                ' happens.
                If File.Exists(filename) Then
                    GetJson(filename)
                    LoadCaseGrid()
                    GridControl1.RefreshDataSource()
                    GridView1.RefreshData()
                    Try
                        ' The companion folder named after the page with an _files suffix is
                        ' removed after import; the empty Catch keeps a failure here from reaching
                        ' the outer handler.
                        If Directory.Exists(Path.GetDirectoryName(filename) & "\" & Path.GetFileNameWithoutExtension(filename) & "_files") Then
                            Directory.Delete(Path.GetDirectoryName(filename) & "\" & Path.GetFileNameWithoutExtension(filename) & "_files", True)
                        End If

                    Catch ex As Exception

                    End Try
                End If

            End Using
        Catch ex As Exception
            CourtDocumentHub.LogError(ex, "")
        End Try
    End Sub

    Private Sub CloseForm(sender As Object, e As EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub

    Private Sub ShowCardSettings(sender As Object, e As EventArgs) Handles Button1.Click, BarButtonItem5.ItemClick
        GetCertificate.ShowDialog()
        GetCertificate = Nothing

    End Sub
    ''' <summary>
    ''' Fills the unbound row-number column with the row handle plus one, so the first row in the
    ''' view's current order shows 1 and the numbers follow sorting and filtering.
    ''' </summary>
    Private Sub SetRowNumber(sender As Object, e As DevExpress.XtraGrid.Views.Base.CustomColumnDataEventArgs) Handles GridView1.CustomUnboundColumnData
        Dim View As GridView = TryCast(sender, GridView)
        If e.Column.FieldName Is "סדורי" AndAlso e.IsGetData Then
            e.Value = View.GetRowHandle(e.ListSourceRowIndex) + 1
        End If
    End Sub

    ''' <summary>
    ''' Only raises the flag; ProcessAllCases checks it after the current row finishes, so a case
    ''' already running is not interrupted.
    ''' </summary>
    Private Sub RequestStop(sender As Object, e As EventArgs)
        _cancelRequested = True
    End Sub

    ''' <summary>
    ''' Runs the full case update on each timer tick, once CurrentStep is at least 2 and the current
    ''' time falls inside the round window read from the stored settings.
    ''' </summary>
    Private Sub RunScheduledImport(sender As Object, e As EventArgs) Handles tmrRounds.Tick

        If CourtDocumentHub.CurrentStep < 2 Then Exit Sub

        Dim RoundStartAt, RoundEndAt As String
        Dim ShouldRun As Boolean

        RoundStartAt = GetSetting(UCase("Bingo32"), "General", "RoundStartAt", "")
        RoundEndAt = GetSetting(UCase("Bingo32"), "General", "RoundEndAt", "")

        ' With either bound missing, the window is open all day.
        If RoundStartAt = "" Or RoundEndAt = "" Then ShouldRun = True

        If Not ShouldRun Then
            If IsNumeric(RoundStartAt) And IsNumeric(RoundEndAt) Then
                Dim currentHour As Double        ' 8:52 to 8.86667
                currentHour = Hour(Now()) + Convert.ToDouble(Minute(Now()) / 60)
                ' When start is below end, the window falls within one day: start 8 and end 17 run
                ' at 8.5 but not at 18. When start is above end, the window wraps midnight: start
                ' 22 and end 6 run at 23.5 or 3 but not at 12. Equal bounds or non-numeric values
                ' satisfy neither branch, so nothing runs.
                If Convert.ToDouble(RoundStartAt) < Convert.ToDouble(RoundEndAt) Then
                    If currentHour >= Convert.ToDouble(RoundStartAt) And currentHour <= Convert.ToDouble(RoundEndAt) Then
                        ShouldRun = True
                    End If
                End If
                If Convert.ToDouble(RoundStartAt) > Convert.ToDouble(RoundEndAt) Then
                    If currentHour >= Convert.ToDouble(RoundStartAt) Or currentHour <= Convert.ToDouble(RoundEndAt) Then
                        ShouldRun = True
                    End If
                End If
            End If
        End If

        If ShouldRun Then
            ' ProcessAllCases returns at once if a previous run is still active.
            ProcessAllCases(True)
        End If
    End Sub
    ''' <summary>
    ''' fromFirstRow True starts from the first row; False starts from the focused row.
    ''' </summary>
    Private Sub ProcessAllCases(fromFirstRow As Boolean)
        Dim CaseDisplayIdentifier As String = ""
        Dim myview As DevExpress.XtraGrid.Views.Grid.GridView = GridControl1.FocusedView
        Dim MyRowCount As Integer = myview.DataRowCount
        Dim i As Integer, rownum As Integer
        ' The loop below pumps messages, so a timer tick can arrive while a run is in progress;
        ' this guard ends that nested call at once.
        If _isRunning Then Exit Sub
        If MyRowCount = 0 Then
            MessageBox.Show("לפני עדכון נתונים יש להוסיף מספר תיק למערכת")
            Exit Sub
        End If
        ' At CurrentStep 2, the run is refused when the grid has more than 10 rows.
        If MyRowCount > 10 And CourtDocumentHub.CurrentStep = 2 Then
            MessageBox.Show("הינך מוגבל ל- 10 תיקים בלבד, להרחבת ההרשאות נא פנה להוצאה")
            Exit Sub
        End If
        ' The flag is set only after the guards, so an early exit never leaves it stuck at True.
        _isRunning = True
        CheckVersionExpiry()
        _cancelRequested = False
        Dim overwrite As Boolean = ChkOverwrite.Checked
        Dim ISClose As Boolean = False
        Dim Startindex As Integer = 0
        If fromFirstRow Then
            Startindex = 0
        Else
            Startindex = myview.FocusedRowHandle
        End If
        Dim strParam As New CourtDocumentHub.CaseDocumentInfo
        ' The option boxes are disabled here and re-enabled at the end of each row's pass;
        ' overwrite was captured above, while CheckBox1 is read again for every row.
        ChkOverwrite.Enabled = False
        CheckBox1.Enabled = False
        chkDontShowClose.Enabled = False
        ' i is a row handle: the view numbers its data rows in the order it shows them, so
        ' filtering and sorting decide which cases run and in what order.
        Try
            For i = Startindex To MyRowCount - 1

                rownum = i
                If myview.IsValidRowHandle(rownum) Then
                    myview.ClearSelection()
                    myview.FocusedRowHandle = rownum
                    myview.OptionsSelection.MultiSelect = False
                    myview.SelectRow(rownum)
                    CaseDisplayIdentifier = myview.GetRowCellValue(rownum, "CaseDisplayIdentifier").ToString
                    ' When CheckBox1 is checked, a case whose stored CaseStatusName matches the
                    ' closed-status literal in a text comparison is skipped; a missing row or an
                    ' empty status counts as open.
                    If CheckBox1.Checked Then
                        Dim rdCloseCases As OleDbDataReader
                        ' Single quotes are doubled so an identifier such as 12'3 stays a single
                        ' SQL string literal.
                        rdCloseCases = CourtDocumentHub.ExecuteReaderQuery("SELECT * FROM CaseIdentification WHERE [CaseDisplayIdentifier]='" & CaseDisplayIdentifier.Replace("'", "''") & "'")
                        If rdCloseCases.HasRows Then
                            rdCloseCases.Read()
                            If rdCloseCases.GetValue(rdCloseCases.GetOrdinal("CaseStatusName")).ToString = "" Then
                                ISClose = False
                            Else
                                If StrComp(rdCloseCases.GetValue(rdCloseCases.GetOrdinal("CaseStatusName")), "סגור", CompareMethod.Text) = 0 Then
                                    ISClose = True
                                Else
                                    ISClose = False

                                End If
                            End If
                        End If

                        CourtDocumentHub.CloseObject(rdCloseCases)
                    Else
                        ISClose = False
                    End If
                    If Not ISClose Then
                        ' Open cases are still skipped when their StopImport column is true; a
                        ' missing row or a DBNull value leaves SI False.
                        Dim rdstopimport As OleDbDataReader
                        Dim SI As Boolean = False
                        rdstopimport = CourtDocumentHub.ExecuteReaderQuery("SELECT * FROM CaseIdentification WHERE [CaseDisplayIdentifier]='" & CaseDisplayIdentifier.Replace("'", "''") & "'")
                        If rdstopimport.HasRows Then
                            rdstopimport.Read()
                            If IsDBNull(rdstopimport.GetValue(rdstopimport.GetOrdinal("StopImport"))) Then
                                SI = False
                            Else
                                SI = rdstopimport.GetValue(rdstopimport.GetOrdinal("StopImport"))
                            End If

                        End If
                        CourtDocumentHub.CloseObject(rdstopimport)
                        ' From here ISClose serves as the overall skip flag for the worker step.
                        ISClose = SI
                    End If
                    If Not ISClose Then
                        Try
                            ' The same CaseDocumentInfo instance is refilled for every row; this
                            ' works only because the wait below keeps the next row from changing
                            ' it while the worker still uses it.
                            strParam.CaseDisplayIdentifier = CaseDisplayIdentifier
                            strParam.OverwriteExisting = overwrite
                            bgWorker.RunWorkerAsync(strParam)
                            ' RunWorkerAsync throws while the worker is busy. The loop therefore
                            ' pumps messages until the worker is idle and then until
                            ' _pendingDocuments is cleared, so cases run strictly one after
                            ' another.
                            While bgWorker.IsBusy
                                Application.DoEvents()
                            End While
                            If _pendingDocuments IsNot Nothing Then
                                While _pendingDocuments IsNot Nothing
                                    Application.DoEvents()
                                End While
                            End If

                            ReleaseMemory()
                        Catch ex As Exception
                            CourtDocumentHub.LogError(ex, "")
                        End Try

                    End If
                End If
                chkDontShowClose.Enabled = True
                ChkOverwrite.Enabled = True
                CheckBox1.Enabled = True
                ' Cancellation is checked only between rows; it shows a message, clears the flag
                ' and re-enables Button5 before leaving the loop.
                If _cancelRequested Then


                    MessageBox.Show("התהליך נעצר באופן יזום על ידי המשתמש")
                    _cancelRequested = False
                    Button5.Enabled = True
                    Exit For
                End If
            Next i
        Catch ex As Exception
            CourtDocumentHub.LogError(ex, "")
            chkDontShowClose.Enabled = True
            ChkOverwrite.Enabled = True
            CheckBox1.Enabled = True
        End Try
        ' Cleanup runs whether the loop completed, was cancelled or failed: old NETM folders are
        ' removed, the running flag is cleared and the grid is reloaded.
        strParam = Nothing
        Try


            CourtDocumentHub.DeleteOldNetmFolders()
        Catch ex As Exception
            CourtDocumentHub.LogError(ex, "")

        End Try
        _isRunning = False
        LoadCaseGrid()

    End Sub
    ''' <summary>
    ''' Imports the text files in DOCS\NETM\CRMDOCS under the application directory, each line being
    ''' a ready-made unique case identification, and moves every processed file into CRMDOCS\BAK.
    ''' </summary>
    Private Sub ImportCrmCaseFiles() Handles BarButtonItem9.ItemClick
        Try
            If Not Directory.Exists(CourtDocumentHub.AppDirectory & "\DOCS\NETM\CRMDOCS") Then
                MessageBox.Show("אין ספרייה מתאימה" & vbCrLf & CourtDocumentHub.AppDirectory & "\DOCS\NETM\CRMDOCS")
                Exit Sub
            End If
            If Not Directory.Exists(CourtDocumentHub.AppDirectory & "\DOCS\NETM\CRMDOCS\BAK") Then
                Directory.CreateDirectory(CourtDocumentHub.AppDirectory & "\DOCS\NETM\CRMDOCS\BAK")
            End If

            Dim di As New System.IO.DirectoryInfo(CourtDocumentHub.AppDirectory & "\DOCS\NETM\CRMDOCS")

            Dim aryFi As System.IO.FileInfo() = di.GetFiles("*.txt")
            Dim fi As System.IO.FileInfo
            Dim s As String
            Dim line As String
            Dim newfilename As String
            Dim archivedName As String
            Dim newfile As String
            Dim newpath As String
            For Each fi In aryFi
                If System.IO.File.Exists(fi.FullName) Then

                    s = fi.FullName
                    ' Each file is renamed to .OLD before reading so it no longer matches *.txt;
                    ' if a .OLD file of that name already exists, the rename throws and the outer
                    ' Catch ends the whole batch.
                    newfilename = Path.GetFileNameWithoutExtension(s) & ".OLD"
                    My.Computer.FileSystem.RenameFile(s, newfilename)
                    newfilename = Path.GetDirectoryName(s) & "\" & newfilename
                    If System.IO.File.Exists(newfilename) Then
                        Dim reader As System.IO.StreamReader


                        reader = New System.IO.StreamReader(newfilename)
                        While reader.Peek <> -1

                            line = reader.ReadLine()
                            ' Each line is saved together with a JSON object whose CaseName,
                            ' CaseTypeShortName, CourtName and CaseStatusName are empty strings;
                            ' blank lines are passed on as they are.
                            If CourtDocumentHub.SaveCaseIdentification(line, JObject.Parse("{""CaseName"":"""",""CaseTypeShortName"":"""",""CourtName"":"""",""CaseStatusName"":""""}")) = -1 Then
                            End If
                        End While
                        reader.Close()
                    Else
                        MessageBox.Show("File Does Not Exist")
                    End If

                    ' The archived name appends the time of day with no separator, so cases.txt
                    ' becomes cases.OLD and then cases143015.OLD in BAK, replacing any backup of
                    ' that name.
                    archivedName = Path.GetFileNameWithoutExtension(newfilename) & Now.ToString("HHmmss") & ".OLD"
                    My.Computer.FileSystem.RenameFile(newfilename, archivedName)

                    newfile = Path.GetFileName(archivedName)
                    newpath = Path.Combine(CourtDocumentHub.AppDirectory & "\DOCS\NETM\CRMDOCS\BAK", newfile)
                    If System.IO.File.Exists(newpath) = True Then
                        File.Delete(newpath)
                    End If
                    File.Move(CourtDocumentHub.AppDirectory & "\DOCS\NETM\CRMDOCS\" & archivedName, newpath)
                End If
            Next
        Catch ex As Exception
            CourtDocumentHub.LogError(ex, "")
        End Try
    End Sub
End Class
End Namespace
