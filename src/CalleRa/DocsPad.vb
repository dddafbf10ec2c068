' A two-grid form for browsing a client's documents. The upper grid (GridControl2) lists client
' files from the LOOKFOR table, and focusing one of its rows reloads the lower grid (GridControl1)
' with that file's DOCS records through RefreshGrid. Load first attaches lookup editors that turn
' stored codes into captions, then fills the upper grid. Edits in the lower grid are saved row by
' row in GridView1_RowUpdated, using the adapter and UPDATE command that RefreshGrid prepares, so
' RefreshGrid must run before any save. A BackgroundWorker walks the selected client's document
' folder recursively and passes each file to CourtDocumentHub.AddDocToListByAddIn, reporting
' counts in lblStatus.
Option Explicit On
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.IO
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraTreeList
Imports DevExpress.Data
Imports DevExpress.Utils
Imports DevExpress.XtraBars
Imports DevExpress.XtraLayout
Imports DevExpress.XtraLayout.Utils
Imports DevExpress.XtraGrid.Menu
Imports DevExpress.XtraSplashScreen
Imports DevExpress.Skins
Imports CertificateBinding


Namespace CalleRa
Public Class DocsPad
    Property Client As String
    ''' <summary>
    ''' Builds every editor the two grids need, then fills the upper grid through LookForGrid. Each
    ''' lookup maps a stored code (ValueMember) to CAPTION (DisplayMember), and each is also added
    ''' to its grid's RepositoryItems collection.
    ''' </summary>
    Private Sub DocsPad_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim sugLookup As New DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit
        sugLookup.DataSource = GetSUGDOCList()
        sugLookup.DisplayMember = "CAPTION"
        sugLookup.ValueMember = "SUG"
        sugLookup.TextEditStyle = TextEditStyles.Standard
        GridView2.Columns("Sug").ColumnEdit = sugLookup
        GridView2.Columns("Sug").Caption = "סוג התיק"
        GridControl2.RepositoryItems.Add(sugLookup)
        Dim tikIdLookup As New DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit
        tikIdLookup.DataSource = GetTIKIDList()
        tikIdLookup.DisplayMember = "CAPTION"
        tikIdLookup.ValueMember = "TIKID"
        tikIdLookup.TextEditStyle = TextEditStyles.Standard
        GridView2.Columns("Tik_Id").ColumnEdit = tikIdLookup
        GridView2.Columns("Tik_Id").Caption = "תת סוג תיק"
        GridControl2.RepositoryItems.Add(tikIdLookup)
        LookForGrid()
        ' GridLocalizer.Active is static, so this localizer applies to every DevExpress grid in
        ' the process, not only to this form's grids.
        DevExpress.XtraGrid.Localization.GridLocalizer.Active = New MyGridLocalizer
        Dim statusLookup As New DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit
        statusLookup.DataSource = GetStatusList()
        statusLookup.DisplayMember = "CAPTION"
        statusLookup.ValueMember = "ID"
        statusLookup.TextEditStyle = TextEditStyles.Standard
        GridView1.Columns("Status").ColumnEdit = statusLookup
        GridView1.Columns("Status").Caption = "סטטוס המסמך"
        GridControl1.RepositoryItems.Add(statusLookup)
        Dim statusColumns As LookUpColumnInfoCollection
        ' PopulateColumns creates lookup columns from the DataTable's ID and CAPTION columns. It
        ' has to follow the DataSource assignment, because the caption lines below look up those
        ' generated columns by name.
        statusLookup.PopulateColumns()
        statusColumns = statusLookup.Columns
        statusColumns("ID").Caption = "קוד סטטוס"
        statusColumns("CAPTION").Caption = "סטטוס המסמך"
        statusLookup.Columns("ID").Alignment = DevExpress.Utils.HorzAlignment.Near

        Dim partOfLookup As New DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit
        partOfLookup.DataSource = GetPARTOFList()
        partOfLookup.DisplayMember = "CAPTION"
        partOfLookup.ValueMember = "ID"
        ' HideTextEditor makes this a pick-only dropdown, while the other lookups use Standard and
        ' accept typed text.
        partOfLookup.TextEditStyle = TextEditStyles.HideTextEditor
        GridView1.Columns("PARTOF").ColumnEdit = partOfLookup
        GridView1.Columns("PARTOF").Caption = "מקור המסמך"
        GridControl1.RepositoryItems.Add(partOfLookup)
        Dim partOfColumns As LookUpColumnInfoCollection
        partOfLookup.PopulateColumns()
        partOfColumns = partOfLookup.Columns
        partOfColumns("ID").Caption = "קוד"
        partOfColumns("CAPTION").Caption = "מקור המסמך"
        partOfLookup.Columns("ID").Alignment = DevExpress.Utils.HorzAlignment.Near

        ' IconExtension is filled by GridView1_CustomUnboundColumnData with the lowercased
        ' extension of ShortName, and the item whose Value equals it chooses the icon. For
        ' example, "Scan.PDF" gives ".pdf" and image 10, so every Value here must stay lowercase
        ' with its leading dot.
        GridView1.Columns("IconExtension").ColumnEdit = RepositoryItemImageComboBox1
        'imagecombo Extensions
        Me.RepositoryItemImageComboBox1.Items.Add(New ImageComboBoxItem With {.Value = "", .ImageIndex = 0})
        Me.RepositoryItemImageComboBox1.Items.Add(New ImageComboBoxItem With {.Value = ".ddd", .ImageIndex = 1})
        Me.RepositoryItemImageComboBox1.Items.Add(New ImageComboBoxItem With {.Value = ".csv", .ImageIndex = 2})
        Me.RepositoryItemImageComboBox1.Items.Add(New ImageComboBoxItem With {.Value = ".doc", .ImageIndex = 3})
        Me.RepositoryItemImageComboBox1.Items.Add(New ImageComboBoxItem With {.Value = ".docx", .ImageIndex = 4})
        Me.RepositoryItemImageComboBox1.Items.Add(New ImageComboBoxItem With {.Value = ".epub", .ImageIndex = 5})
        Me.RepositoryItemImageComboBox1.Items.Add(New ImageComboBoxItem With {.Value = ".html", .ImageIndex = 6})
        Me.RepositoryItemImageComboBox1.Items.Add(New ImageComboBoxItem With {.Value = ".img", .ImageIndex = 7})
        Me.RepositoryItemImageComboBox1.Items.Add(New ImageComboBoxItem With {.Value = ".mht", .ImageIndex = 8})
        Me.RepositoryItemImageComboBox1.Items.Add(New ImageComboBoxItem With {.Value = ".odt", .ImageIndex = 9})
        Me.RepositoryItemImageComboBox1.Items.Add(New ImageComboBoxItem With {.Value = ".pdf", .ImageIndex = 10})
        Me.RepositoryItemImageComboBox1.Items.Add(New ImageComboBoxItem With {.Value = ".rtf", .ImageIndex = 11})
        Me.RepositoryItemImageComboBox1.Items.Add(New ImageComboBoxItem With {.Value = ".txt", .ImageIndex = 12})
        Me.RepositoryItemImageComboBox1.Items.Add(New ImageComboBoxItem With {.Value = ".xls", .ImageIndex = 13})
        Me.RepositoryItemImageComboBox1.Items.Add(New ImageComboBoxItem With {.Value = ".xlsx", .ImageIndex = 14})
        Me.RepositoryItemImageComboBox1.Items.Add(New ImageComboBoxItem With {.Value = ".xml", .ImageIndex = 15})
        Me.RepositoryItemImageComboBox1.Items.Add(New ImageComboBoxItem With {.Value = ".xps", .ImageIndex = 16})
        Me.RepositoryItemImageComboBox1.Items.Add(New ImageComboBoxItem With {.Value = ".msg", .ImageIndex = 17})
        Me.RepositoryItemImageComboBox1.Items.Add(New ImageComboBoxItem With {.Value = ".eml", .ImageIndex = 18})
        Me.RepositoryItemImageComboBox1.Items.Add(New ImageComboBoxItem With {.Value = ".tif", .ImageIndex = 19})
        ' .tiff shares image 19 with .tif, as .jpeg shares 20 with .jpg. An extension absent from
        ' this list matches no item.
        Me.RepositoryItemImageComboBox1.Items.Add(New ImageComboBoxItem With {.Value = ".tiff", .ImageIndex = 19})
        Me.RepositoryItemImageComboBox1.Items.Add(New ImageComboBoxItem With {.Value = ".jpg", .ImageIndex = 20})
        Me.RepositoryItemImageComboBox1.Items.Add(New ImageComboBoxItem With {.Value = ".jpeg", .ImageIndex = 20})
        Me.RepositoryItemImageComboBox1.Items.Add(New ImageComboBoxItem With {.Value = ".ppt", .ImageIndex = 21})
        ListBox1 = New ListBox
    End Sub
    Private ListBox1 As ListBox
    ''' <summary>
    ''' These counters are reset at the start of DoWork, incremented on the worker thread by
    ''' IterateLocation, and read on the UI thread by ProgressChanged and RunWorkerCompleted.
    ''' </summary>
    Private fileCount As Integer
    Private folderCount As Integer
    Private errorCount As Integer
    ''' <summary>
    ''' rowHandle is used as a list-source index (GetListSourceRowCellValue), matching the
    ''' e.ListSourceRowIndex that CustomUnboundColumnData passes in. A name without a dot gives "",
    ''' which maps to image 0.
    ''' </summary>
    Private Function GetExtension(ByVal gv As GridView, ByVal rowHandle As Integer) As String
        Return LCase(IO.Path.GetExtension(Convert.ToString(gv.GetListSourceRowCellValue(rowHandle, "ShortName"))))
    End Function
    ''' <summary>
    ''' Fixed status codes 1 to 6 for the Status lookup. ID has to match the integers stored in
    ''' DOCS.Status, and a stored value outside this set finds no caption.
    ''' </summary>
    Private Function GetStatusList() As DataTable
        Dim table As New DataTable
        table.Columns.Add("ID", GetType(Integer))
        table.Columns.Add("CAPTION", GetType(String))

        table.Rows.Add(1, "בטיפול")
        table.Rows.Add(2, "לפני טיפול")
        table.Rows.Add(3, "אחרי טיפול")
        table.Rows.Add(4, "בוטל")
        table.Rows.Add(5, "נדחה")
        table.Rows.Add(6, "עוכב")

        '    | ID  |     Status     |
        '    +-----+----------------+
        '    | 1   | בטיפול         |
        '    | 2    | לפני טיפול    |
        '    | 3   | אחרי טיפול   |
        '    | 4   | בוטל   |
        '    | 5   | נדחה   |
        '    | 6   | עוכב   |
        Return table
    End Function

    ''' <summary>
    ''' Source codes 0 to 6 for the PARTOF lookup, in the same ID/CAPTION shape as GetStatusList, so
    ''' PopulateColumns yields the same two columns.
    ''' </summary>
    Private Function GetPARTOFList() As DataTable
        Dim table As New DataTable
        table.Columns.Add("ID", GetType(Integer))
        table.Columns.Add("CAPTION", GetType(String))

        table.Rows.Add(0, "כללי")
        table.Rows.Add(1, "לכידת אימייל")
        table.Rows.Add(2, "לכידת וורד")
        table.Rows.Add(3, "נכנסו בפקס")
        table.Rows.Add(4, "סרוקים")
        table.Rows.Add(5, "יצאו בפקס")
        table.Rows.Add(6, "נט המשפט")

        Return table
    End Function

    ''' <summary>
    ''' File-type codes for the Sug lookup. The seven letters are the ones LookForGrid filters on,
    ''' and the leading empty row lets a blank Sug match a row with an empty caption.
    ''' </summary>
    Private Function GetSUGDOCList() As DataTable
        Dim table As New DataTable
        table.Columns.Add("SUG", GetType(String))
        table.Columns.Add("CAPTION", GetType(String))

        table.Rows.Add("", "")
        table.Rows.Add("F", "לקוחות")
        table.Rows.Add("T", "ת. בעריכה אישית")
        table.Rows.Add("N", "תיקי נזיקין")
        table.Rows.Add("W", "תיקי מקרקעין")
        table.Rows.Add("G", "תיקי עבודה")
        table.Rows.Add("H", "תיקי חייבים")
        table.Rows.Add("L", "תיקי הוצלפ")
        Return table
    End Function

    ''' <summary>
    ''' Loads sub-type captions from MTIK for the Tik_Id lookup. If the office connection can't be
    ''' opened it returns Nothing, which leaves that lookup without data. Otherwise row 0 with an
    ''' empty caption comes first, so a Tik_Id of 0 shows blank.
    ''' </summary>
    Private Function GetTIKIDList() As DataTable
        Dim table As New DataTable
        table.Columns.Add("TIKID", GetType(Integer))
        table.Columns.Add("CAPTION", GetType(String))
        If CourtDocumentHub.EnsureOfficeConnection() = False Then
            Return Nothing
        End If
        table.Rows.Add(0, "")
        Dim cmd As New OleDb.OleDbCommand

        ' OleDb binds ? placeholders by position, not by parameter name, so the two Add calls
        ' below must stay in this order: SHOW = True first, then ID > 25.
        cmd.CommandText = "SELECT * FROM MTIK WHERE [SHOW]=? AND ID>?"
        cmd.Connection = CourtDocumentHub.OfficeConnection ' My connection to database
        cmd.CommandType = CommandType.Text
        cmd.Parameters.Add("@Show", OleDb.OleDbType.Boolean).Value = True
        cmd.Parameters.Add("@Sug", OleDb.OleDbType.Integer).Value = 25
        Dim dr As OleDb.OleDbDataReader = cmd.ExecuteReader
        If dr.HasRows = True Then
            While (dr.Read() = True)
                ' Convert.ToInt16 needs every returned ID to fit in Int16; the value is then
                ' stored in the Integer TIKID column.
                table.Rows.Add(Convert.ToInt16(dr.GetValue(dr.GetOrdinal("ID"))), dr.GetValue(dr.GetOrdinal("Teur")))
            End While
        End If
        CourtDocumentHub.CloseObject(dr)
        cmd = Nothing

        Return table
    End Function
    ''' <summary>
    ''' Scans the document folder of the client in the first selected upper-grid row, built as
    ''' AppDirectory\DOCS\DOC plus LakNum. For example, LakNum 1234 gives ...\DOCS\DOC1234.
    ''' </summary>
    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click
        Dim _Client As String = ""
        Dim GV As DevExpress.XtraGrid.Views.Grid.GridView = GridControl2.FocusedView
        Dim ListOfSelects() As Integer = GV.GetSelectedRows
        ' Exit For sits outside the If, so only the first selected handle is examined. If that
        ' handle is negative (a group row), no client is taken and the no-client message appears.
        For Each Selection In ListOfSelects
            If Selection >= 0 Then
                _Client = GV.GetRowCellValue(Selection, "LakNum").ToString()
            End If
            Exit For
        Next
        If _Client <> "" Then
            txtLocation.Text = CourtDocumentHub.AppDirectory & "\DOCS\DOC" & _Client
            txtLocation.Refresh()
            If Not bgWorker.IsBusy Then
                If String.IsNullOrWhiteSpace(txtLocation.Text) Then
                    MessageBox.Show("Provide a location.", "No input", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If
                ListBox1.Items.Clear()
                lblStatus.Text = "Starting.."
                lblStatus.Refresh()
                bgWorker.RunWorkerAsync(txtLocation.Text)
                ' The handler waits here until the worker finishes. DoEvents keeps the message
                ' loop running, so progress updates, RunWorkerCompleted and btnCancel clicks are
                ' still processed during the wait.
                While bgWorker.IsBusy
                    Application.DoEvents()
                End While
            Else
                MessageBox.Show("רענון קודם נמצא בתהליך פעיל")
            End If
        Else
            MessageBox.Show("לא מסומן לקוח")
        End If
    End Sub

    ''' <summary>
    ''' Cancellation is cooperative: CancelAsync only sets CancellationPending, which
    ''' IterateLocation polls on entry and at every 10th or 100th file. Nothing happens if the
    ''' worker doesn't support cancellation.
    ''' </summary>
    Private Sub CancelScan(ByVal sender As Object, ByVal e As EventArgs)
        If bgWorker.WorkerSupportsCancellation Then
            bgWorker.CancelAsync()
        End If
    End Sub

    ''' <summary>
    ''' Runs on a pool thread. It resets the shared counters and passes the same path as both root
    ''' and current location, so the root's own files are taken exactly once. The elapsed seconds go
    ''' into e.Result for RunWorkerCompleted.
    ''' </summary>
    Private Sub bgWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgWorker.DoWork

        Dim location As String = CStr(e.Argument)
        Dim worker As BackgroundWorker = DirectCast(sender, BackgroundWorker)
        Dim stopWatch = New Stopwatch()
        stopWatch.Start()
        folderCount = 0
        fileCount = 0
        errorCount = 0
        IterateLocation(location, location, worker, e)
        stopWatch.Stop()
        e.Result = stopWatch.Elapsed.TotalSeconds
    End Sub

    ''' <summary>
    ''' UserState is the path of a file just handed on. fileCount is read when this runs on the UI
    ''' thread, so it may already be ahead of that file.
    ''' </summary>
    Private Sub bgWorker_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles bgWorker.ProgressChanged

        lblStatus.Text = CStr(fileCount) & "-" & CStr(e.UserState)
        lblStatus.Refresh()

    End Sub

    ''' <summary>
    ''' e.Error is checked first because reading e.Result after a failure or a cancellation throws.
    ''' The success text is folders-files-errors-time, for example "3-120-0-1.52 seconds".
    ''' </summary>
    Private Sub bgWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgWorker.RunWorkerCompleted

        If e.[Error] IsNot Nothing Then
            MessageBox.Show(e.[Error].Message)
        ElseIf e.Cancelled Then
            lblStatus.Text = "Cancelled!"
            lblStatus.Refresh()
        Else
            lblStatus.Text = folderCount & "-" & fileCount & "-" & errorCount & "-" & [String].Format("{0} seconds", e.Result)
            lblStatus.Refresh()
        End If


    End Sub

    ''' <summary>
    ''' Each call handles the root's own files (only when it is the root) and the files of its
    ''' immediate subfolders, then recurses into each subfolder. Inside that call the subfolder is
    ''' no longer the root, so its own files are not taken twice. Example: a root with 3 files,
    ''' subfolder A with 2 and A\B with 1 gives fileCount 6 and folderCount 2, with each file passed
    ''' on once.
    ''' </summary>
    Public Sub IterateLocation(ByVal Startlocation As String, ByVal location As String, ByVal worker As BackgroundWorker, ByVal e As System.ComponentModel.DoWorkEventArgs)

        Dim entry As String
        Dim file As String
        ' cnt is local to each call, so the progress and cancel checks fire at every 10th root
        ' file and every 100th subfolder file within that call.
        Dim cnt As Integer = 0

        If worker.CancellationPending Then
            e.Cancel = True
            Exit Sub
        End If

        Try
            ' StrComp with CompareMethod.Text is case-insensitive, so the root test still holds
            ' when the two paths differ only in letter case.
            If 0 = StrComp(Startlocation, location, CompareMethod.Text) Then
                For Each file In Directory.GetFiles(location)
                    cnt += 1
                    fileCount += 1
                    CourtDocumentHub.AddDocToListByAddIn("", file, "")
                    If cnt Mod 10 = 0 Then
                        If worker.CancellationPending Then
                            e.Cancel = True
                            Exit Sub
                        Else
                            worker.ReportProgress(0, file)
                        End If
                    End If
                Next
            End If
            ' folderCount counts every subfolder visited at any depth, not the nesting depth.
            For Each entry In Directory.GetDirectories(location)
                folderCount += 1
                For Each file In Directory.GetFiles(entry)
                    cnt += 1
                    fileCount += 1
                    CourtDocumentHub.AddDocToListByAddIn("", file, "")
                    If cnt Mod 100 = 0 Then
                        If worker.CancellationPending Then
                            e.Cancel = True
                            Exit Sub
                        Else
                            worker.ReportProgress(0, file)
                        End If
                    End If
                Next
                ' Recursion depth follows the folder nesting depth. The recursive call checks
                ' CancellationPending on entry and sets e.Cancel itself.
                IterateLocation(Startlocation, entry, worker, e)
            Next entry
        Catch ex As Exception
            ' Any exception, such as an inaccessible folder, is counted rather than reported, and
            ' the rest of this call's entries are skipped. The caller then continues with its next
            ' sibling folder.
            errorCount += 1
        End Try

    End Sub
    ''' <summary>
    ''' Binds the upper grid to LOOKFOR rows limited to the seven Sug codes and the listed OptKey
    ''' values, ordered by client and then by file. Fill adds to MASTERDOCS without clearing it
    ''' first; Load is its only caller here.
    ''' </summary>
    Private Sub LookForGrid()
        If CourtDocumentHub.EnsurePalaceConnection() = False Then
            MessageBox.Show("אין קישוריות לבסיס הנתונים")
            Exit Sub
        End If
        ' Unbinding first means a failed query leaves the grid empty rather than showing earlier
        ' rows.
        GridControl2.DataSource = Nothing
        Try
            Dim _CmdText As String = ""
            Dim oleSelectCmd As OleDb.OleDbCommand = New System.Data.OleDb.OleDbCommand()
            oleSelectCmd.CommandType = CommandType.Text
            oleSelectCmd.Connection = CourtDocumentHub.PalaceConnection
            oleSelectCmd.CommandText = "SELECT LakNum, Sug, Tik_Id, Tik, CODE, F_NAME, L_NAME FROM LOOKFOR WHERE Sug IN ('F','T','N','G','W','H','L') AND OptKey IN (1,2,3,4,6,10,11) ORDER BY LakNum, Tik"
            oleSelectCmd.ExecuteNonQuery()
            DBAdapter.SelectCommand = oleSelectCmd
            DBAdapter.Fill(DATASET, "MASTERDOCS")
            GridControl2.DataSource = DATASET.Tables("MASTERDOCS")
            GridView2.RefreshData()
        Catch ex As Exception
            CourtDocumentHub.LogError(ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Loads DOCS rows for one master row, using the narrowest WHERE clause the arguments allow.
    ''' IDTik of 0 or less drops IDTik, an empty Tik drops both Tik and IDTik, and an empty Sug
    ''' leaves only the client. For example, Client "1234", Sug "F", IDTik 0, Tik "7" takes the
    ''' second branch, and an empty Client yields WHERE 1=0: an empty table with the DOCS columns.
    ''' </summary>
    Private Sub RefreshGrid(ByVal Client As String, ByVal Sug As String, ByVal IDTik As Integer, ByVal Tik As String)
        If CourtDocumentHub.EnsureMdocsConnection() = False Then
            MessageBox.Show("אין קישוריות לבסיס הנתונים")
            Exit Sub
        End If
        GridControl1.DataSource = Nothing
        Try
            Dim _CmdText As String = ""
            Dim oleSelectCmd As OleDb.OleDbCommand = New System.Data.OleDb.OleDbCommand()
            oleSelectCmd.CommandType = CommandType.Text
            oleSelectCmd.Connection = CourtDocumentHub.MdocsConnection

            If Client <> "" And Sug <> "" And IDTik > 0 And Tik <> "" Then
                ' Replace removes the line breaks of the multi-line literal, and the leftover
                ' indentation keeps the SQL tokens apart.
                oleSelectCmd.CommandText = Replace("SELECT ID, FullName, ShortName, Teur, SecTeur, CLIENT_NUM, TIK, Metapel, Status, Subject, Body, LTName, PARTOF, RecieveDate
                                        FROM DOCS 
                                        WHERE [CLIENT_NUM]=? AND [SUG]=? AND [IDTik]=? AND [TIK]=?
                                        ORDER BY ShortName", vbCrLf, "")
                ' Parameters are added in the order of the ? placeholders, because OleDb ignores
                ' their names.
                oleSelectCmd.Parameters.Add("@Client", OleDb.OleDbType.VarChar).Value = Client
                oleSelectCmd.Parameters.Add("@Sug", OleDb.OleDbType.VarChar).Value = Sug
                oleSelectCmd.Parameters.Add("@IDTik", OleDb.OleDbType.Integer).Value = IDTik
                oleSelectCmd.Parameters.Add("@Tik", OleDb.OleDbType.VarChar).Value = Tik
            ElseIf Client <> "" And Sug <> "" And Tik <> "" Then
                oleSelectCmd.CommandText = Replace("SELECT ID, FullName, ShortName, Teur, SecTeur, CLIENT_NUM, TIK, Metapel, Status, Subject, Body, LTName, PARTOF, RecieveDate
                                        FROM DOCS 
                                        WHERE [CLIENT_NUM]=? AND [SUG]=? AND [TIK]=?
                                        ORDER BY ShortName", vbCrLf, "")
                oleSelectCmd.Parameters.Add("@Client", OleDb.OleDbType.VarChar).Value = Client
                oleSelectCmd.Parameters.Add("@Sug", OleDb.OleDbType.VarChar).Value = Sug
                oleSelectCmd.Parameters.Add("@Tik", OleDb.OleDbType.VarChar).Value = Tik
            ElseIf Client <> "" And Sug <> "" Then
                oleSelectCmd.CommandText = Replace("SELECT ID, FullName, ShortName, Teur, SecTeur, CLIENT_NUM, TIK, Metapel, Status, Subject, Body, LTName, PARTOF, RecieveDate
                                        FROM DOCS 
                                        WHERE [CLIENT_NUM]=? AND [SUG]=?
                                        ORDER BY ShortName", vbCrLf, "")
                oleSelectCmd.Parameters.Add("@Client", OleDb.OleDbType.VarChar).Value = Client
                oleSelectCmd.Parameters.Add("@Sug", OleDb.OleDbType.VarChar).Value = Sug
            ElseIf Client <> "" Then
                oleSelectCmd.CommandText = Replace("SELECT ID, FullName, ShortName, Teur, SecTeur, CLIENT_NUM, TIK, Metapel, Status, Subject, Body, LTName, PARTOF, RecieveDate
                                        FROM DOCS 
                                        WHERE [CLIENT_NUM]=?
                                        ORDER BY ShortName", vbCrLf, "")
                oleSelectCmd.Parameters.Add("@Client", OleDb.OleDbType.VarChar).Value = Client
            Else
                oleSelectCmd.CommandText = Replace("SELECT ID, FullName, ShortName, Teur, SecTeur, CLIENT_NUM, TIK, Metapel, Status, Subject, Body, LTName, PARTOF, RecieveDate
                                        FROM DOCS
                                        WHERE 1=0
                                        ORDER BY [CLIENT_NUM], ShortName", vbCrLf, "")
            End If
            oleSelectCmd.ExecuteNonQuery()
            DBAdapter2.SelectCommand = oleSelectCmd
            ' Clearing DATASET2 first stops rows of the previously focused file from staying in
            ' the grid.
            DATASET2.Clear()
            DBAdapter2.Fill(DATASET2, "DOCS")
            ' A new UPDATE command is built on every refresh. Its parameters have no source
            ' columns, so GridView1_RowUpdated fills them by name before each save; the Add order
            ' below matches the ? order in the SQL.
            oleUpdateCmd = New OleDb.OleDbCommand()
            oleUpdateCmd.CommandType = CommandType.Text
            oleUpdateCmd.Connection = CourtDocumentHub.MdocsConnection
            oleUpdateCmd.CommandText = "UPDATE DOCS SET RecieveDate =?, Teur=?, SecTeur=?, Status=?, PARTOF=? WHERE ID =?"
            oleUpdateCmd.Parameters.Add("@RecieveDate", OleDb.OleDbType.Date)
            oleUpdateCmd.Parameters.Add("@Teur", OleDb.OleDbType.VarChar)
            oleUpdateCmd.Parameters.Add("@SecTeur", OleDb.OleDbType.VarChar)
            oleUpdateCmd.Parameters.Add("@Status", OleDb.OleDbType.Integer)
            oleUpdateCmd.Parameters.Add("@PARTOF", OleDb.OleDbType.Integer)
            oleUpdateCmd.Parameters.Add("@ID", OleDb.OleDbType.Integer)
            DBAdapter2.UpdateCommand = oleUpdateCmd
            GridControl1.DataSource = DATASET2.Tables("DOCS")
            GridView1.RefreshData()
        Catch ex As Exception
            CourtDocumentHub.LogError(ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' DBAdapter and DATASET serve the upper grid; DBAdapter2, DATASET2 and oleUpdateCmd serve the
    ''' lower one. oleUpdateCmd stays Nothing until RefreshGrid first runs.
    ''' </summary>
    Private DBAdapter As OleDb.OleDbDataAdapter = New OleDb.OleDbDataAdapter
    Private DATASET As DataSet = New DataSet()
    Private DBAdapter2 As OleDb.OleDbDataAdapter = New OleDb.OleDbDataAdapter
    Private DATASET2 As DataSet = New DataSet()
    Private oleUpdateCmd As OleDb.OleDbCommand
    ''' <summary>
    ''' Saves a committed row by copying its cells into oleUpdateCmd and calling DBAdapter2.Update,
    ''' which runs that command for Modified rows in DOCS. A DBNull in any copied cell, or a Nothing
    ''' oleUpdateCmd before any RefreshGrid, throws. That exception is caught and logged, and the
    ''' change is not written.
    ''' </summary>
    Private Sub GridView1_RowUpdated(sender As Object, e As DevExpress.XtraGrid.Views.Base.RowObjectEventArgs) Handles GridView1.RowUpdated
        Try
            GridView1.CloseEditor()
            If GridView1.UpdateCurrentRow Then
                oleUpdateCmd.Parameters("@Status").Value = CInt(GridView1.GetRowCellValue(e.RowHandle, "Status"))
                oleUpdateCmd.Parameters("@PARTOF").Value = CInt(GridView1.GetRowCellValue(e.RowHandle, "PARTOF"))
                oleUpdateCmd.Parameters("@RecieveDate").Value = CDate(GridView1.GetRowCellValue(e.RowHandle, "RecieveDate"))
                oleUpdateCmd.Parameters("@Teur").Value = CStr(GridView1.GetRowCellValue(e.RowHandle, "Teur"))
                oleUpdateCmd.Parameters("@SecTeur").Value = CStr(GridView1.GetRowCellValue(e.RowHandle, "SecTeur"))
                oleUpdateCmd.Parameters("@ID").Value = CInt(GridView1.GetRowCellValue(e.RowHandle, "ID"))
                Dim ret As Integer = DBAdapter2.Update(DATASET2, "DOCS")
            End If
        Catch ex As Exception
            CourtDocumentHub.LogError(ex, "")
        End Try
    End Sub
    Private Sub GridView1_CustomUnboundColumnData(sender As Object, e As DevExpress.XtraGrid.Views.Base.CustomColumnDataEventArgs) Handles GridView1.CustomUnboundColumnData
        ' ColRowNumber is a 1-based number with group separators and a trailing ") ". For example,
        ' list index 1233 gives "1,234) " in a culture that groups with commas.
        If e.Column.FieldName = "ColRowNumber" Then e.Value = String.Format("{0:n0}) ", e.ListSourceRowIndex + 1)
        Dim view As GridView = TryCast(sender, GridView)
        If e.Column.FieldName Is "IconExtension" AndAlso e.IsGetData Then e.Value = GetExtension(view, e.ListSourceRowIndex)
    End Sub
    ''' <summary>
    ''' Each double-click builds a new menu with an edit item and an open item, shown at the cursor
    ''' position converted to GridControl1 coordinates.
    ''' </summary>
    Private Sub GridView1_DoubleClick(sender As Object, e As System.EventArgs) Handles GridView1.DoubleClick
        Dim popupMenu As GridViewMenu = New GridViewMenu(GridView1)
        Dim _ItemMenu As DevExpress.Utils.Menu.DXMenuItem = New DevExpress.Utils.Menu.DXMenuItem("ערוך פרטים", AddressOf ItemShowEditForm)
        popupMenu.Items.Add(_ItemMenu)
        Dim _ItemMenu1 As DevExpress.Utils.Menu.DXMenuItem = New DevExpress.Utils.Menu.DXMenuItem("פתח מסמך", AddressOf ItemOpenFile)
        popupMenu.Items.Add(_ItemMenu1)
        popupMenu.Show(GridControl1.PointToClient(Cursor.Position))
    End Sub
    ''' <summary>
    ''' Opens the in-place edit form for the focused row; any failure is logged instead of shown.
    ''' </summary>
    Private Sub ItemShowEditForm(sender As Object, e As System.EventArgs)
        Try
            GridView1.ShowInplaceEditForm()
        Catch ex As Exception
            CourtDocumentHub.LogError(ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' FullName is appended directly to AppDirectory, so it must hold a path relative to it,
    ''' including its leading separator. A negative focused handle does nothing, and a missing file
    ''' shows its full path.
    ''' </summary>
    Private Sub ItemOpenFile(sender As Object, e As System.EventArgs)
        Try
            Dim RowSelected As Integer = GridView1.FocusedRowHandle
            Dim docFullName As String = ""
            If RowSelected >= 0 Then
                docFullName = CourtDocumentHub.AppDirectory & CStr(GridView1.GetRowCellValue(RowSelected, "FullName"))
                If IO.File.Exists(docFullName) Then
                    Try
                        CourtDocumentHub.StartWithShell(docFullName)
                    Catch ex As Exception
                        CourtDocumentHub.LogError(ex, "")
                    End Try
                Else
                    MessageBox.Show("קובץ חסר : " & docFullName)
                End If
            End If
        Catch ex As Exception
            CourtDocumentHub.LogError(ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Same flow as ItemOpenFile, but for a bar-item click, and it launches the file through
    ''' Process.Start instead of StartWithShell.
    ''' </summary>
    Private Sub ItemOpenFile1(sender As Object, e As ItemClickEventArgs)
        Try
            Dim RowSelected As Integer = GridView1.FocusedRowHandle
            Dim docFullName As String = ""
            If RowSelected >= 0 Then
                docFullName = CourtDocumentHub.AppDirectory & CStr(GridView1.GetRowCellValue(RowSelected, "FullName"))
                If IO.File.Exists(docFullName) Then
                    Try
                        System.Diagnostics.Process.Start(docFullName)
                    Catch ex As Exception
                        CourtDocumentHub.LogError(ex, "")
                    End Try
                Else
                    MessageBox.Show("קובץ חסר : " & docFullName)
                End If
            End If
        Catch ex As Exception
            CourtDocumentHub.LogError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Popup counterpart of ItemShowEditForm, taking a bar-item click.
    ''' </summary>
    Private Sub ShowEditForm(sender As Object, e As ItemClickEventArgs)
        GridView1.ShowPopupEditForm()
    End Sub
    ''' <summary>
    ''' Each focus change in the upper grid reloads the lower grid with that row's LakNum, Sug,
    ''' Tik_Id and Tik. A DBNull in any of these cells makes its conversion throw here, outside any
    ''' Try.
    ''' </summary>
    Private Sub GridView2_FocusedRowChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs) Handles GridView2.FocusedRowChanged
        RefreshGrid(CStr(GridView2.GetRowCellValue(e.FocusedRowHandle, "LakNum")), CStr(GridView2.GetRowCellValue(e.FocusedRowHandle, "Sug")), CInt(GridView2.GetRowCellValue(e.FocusedRowHandle, "Tik_Id")), CStr(GridView2.GetRowCellValue(e.FocusedRowHandle, "Tik")))
    End Sub
    ''' <summary>
    ''' The designer click is routed here, and the work is done in CancelScan.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        CancelScan(sender, e)
    End Sub
End Class
End Namespace
