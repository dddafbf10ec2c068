' Lists the documents whose IncludedDate falls in a chosen date range, together with their case
' names, in a grid. Clicking a row loads that document's PDF from a local folder into the viewer,
' and a button opens the same file through the shell. refreshData refills the shared adapter and
' dataset and installs cmdTupul as the adapter's update command, so RowUpdated can write back only
' after a refresh has reached that point. The window's position and size are restored on load and
' saved on close.
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraEditors
Imports CertificateBinding

Namespace CalleRa
Public Class XtraForm2
    ''' <summary>
    ''' The adapter and dataset last for the form's lifetime: refreshData fills them, and RowUpdated
    ''' sends their pending changes back.
    ''' </summary>
    Dim da As New OleDb.OleDbDataAdapter
    Dim ds As New DataSet
    ''' <summary>
    ''' This stays Nothing until refreshData creates it, so an edit made before then fails and is
    ''' only logged.
    ''' </summary>
    Dim cmdTupul As OleDb.OleDbCommand
    Private Sub DateEdit1_EditValueChanged(sender As Object, e As EventArgs) Handles DateEdit1.EditValueChanged
        refreshData()
    End Sub
    Private Sub XtraForm2_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Location = My.Settings.DocumentLocation
        Me.Size = My.Settings.DocumentSize
        DateEdit1.EditValue = DateAdd("d", -7, Date.Today)
        DateEdit2.EditValue = Date.Today
        refreshData()
    End Sub
    Sub refreshData()
        ' Without a connection, a message is shown and the grid keeps whatever it was bound to.
        If Not CourtDocumentHub.EnsureNetDataConnection() Then
            MessageBox.Show("אין קישוריות לבסיס הנתונים")
            Return
        End If
        ' The grid is detached before the dataset is cleared and refilled, then rebound at the
        ' end.
        GridControl1.DataSource = Nothing
        Try

            Dim txtSQL As String = ""
            Dim FD As Date
            Dim TD As Date
            ' An empty DateEdit converts to DateTime.MinValue. An empty "from" date therefore
            ' means no lower bound, and an empty "to" date matches nothing. The range takes in
            ' the whole "to" day, up to the next midnight.
            FD = Convert.ToDateTime(DateEdit1.EditValue)
            TD = Convert.ToDateTime(DateEdit2.EditValue).AddDays(1)
            Dim cmd As OleDb.OleDbCommand = New OleDb.OleDbCommand
            cmd.CommandType = CommandType.Text
            cmd.Connection = CourtDocumentHub.NetDataConnection
            ' Replace strips the literal's line breaks. OleDb binds the ? markers by position, so
            ' the start date must be added before the end date, whatever names they carry.
            cmd.CommandText = Replace("SELECT Document.CaseDisplayIdentifier, 
                                        CaseIdentification.TikName, 
                                        Document.IncludedDate, 
                                        Document.DocumentDesc, 
                                        Document.Tupal, 
                                        Document.DocumentType, 
                                        Document.DocumentID, 
                                        Document.FileURL, 
                                        Document.RequestDate, 
                                        Document.PrimeID 
                                        FROM Document INNER JOIN CaseIdentification 
                                        ON Document.CaseDisplayIdentifier = CaseIdentification.CaseDisplayIdentifier
                                        WHERE Document.IncludedDate>=? AND Document.IncludedDate<?
                                        ORDER BY Document.IncludedDate Desc", vbNewLine, "")
            cmd.Parameters.Add("@StartDate", OleDb.OleDbType.Date).Value = FD
            cmd.Parameters.Add("@EndDate", OleDb.OleDbType.Date).Value = TD
            cmd.ExecuteNonQuery()

            da.SelectCommand = cmd
            ' Clear drops the old rows so that Fill does not add them to the new ones.
            ds.Clear()
            da.Fill(ds, "Document")
            cmdTupul = New OleDb.OleDbCommand
            cmdTupul.CommandType = CommandType.Text
            cmdTupul.Connection = CourtDocumentHub.NetDataConnection
            ' Tupal is bound first and DocumentID second. Neither parameter maps to a source
            ' column, so RowUpdated sets both values from the edited row just before da.Update.
            cmdTupul.CommandText = "UPDATE Document SET Tupal = ? WHERE DocumentID =?"
            cmdTupul.Parameters.AddWithValue("@Tupal", False)
            cmdTupul.Parameters.Add("@DocumentID", OleDb.OleDbType.Integer)
            da.UpdateCommand = cmdTupul
            GridControl1.DataSource = ds.Tables(0)
            GridView1.RefreshData()
        Catch ex As Exception
            CourtDocumentHub.LogError(ex, "")
        End Try
    End Sub

    Private Sub SimpleButton2_Click(sender As Object, e As EventArgs) Handles SimpleButton2.Click
        refreshData()
    End Sub

    Private Sub GridView1_RowClick(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowClickEventArgs) Handles GridView1.RowClick
        Try
            Dim view As GridView = TryCast(sender, GridView)

            Dim cDocument As String = ""
            Dim cCase As String = ""
            Dim num As Integer
            num = view.DataRowCount
            If num = 0 Then
                MessageBox.Show("רשימת המסמכים ריקה")
                Return
            End If
            Dim selectedRow As Integer
            selectedRow = GridView1.FocusedRowHandle
            ' Rows with negative handles, such as group rows, load nothing.
            If selectedRow >= 0 Then
                cCase = GridView1.GetRowCellValue(selectedRow, "CaseDisplayIdentifier")
                cDocument = GridView1.GetRowCellValue(selectedRow, "DocumentID")
                Try
                    ' The path is AppDirectory\DOCS\NETM\<case>\<DocumentID>.Pdf, so case 123 with
                    ' document 45 gives ...\DOCS\NETM\123\45.Pdf. If the file is missing, the
                    ' viewer is cleared so no earlier document stays on screen.
                    If IO.File.Exists(CourtDocumentHub.AppDirectory & "\DOCS\NETM\" & cCase & "\" & cDocument & ".Pdf") Then
                        PdfViewer1.ZoomMode = DevExpress.XtraPdfViewer.PdfZoomMode.FitToWidth
                        PdfViewer1.LoadDocument(CourtDocumentHub.AppDirectory & "\DOCS\NETM\" & cCase & "\" & cDocument & ".Pdf")
                    Else
                        PdfViewer1.DocumentFilePath = Nothing
                    End If
                Catch ex As Exception
                    CourtDocumentHub.LogError(ex, "")
                End Try

            End If
        Catch ex As Exception
            CourtDocumentHub.LogError(ex, "")
        End Try

    End Sub

    Private Sub XtraForm2_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Load applies these settings directly, so only normal-state bounds are saved. Minimized
        ' or maximized bounds would restore badly.
        If Me.WindowState = FormWindowState.Normal Then
            My.Settings.DocumentLocation = Me.Location
            My.Settings.DocumentSize = Me.Size
            My.Settings.Save()
        End If
    End Sub

    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click
        Try
            ' This opens whatever file the viewer holds, which is Nothing after a row whose PDF
            ' was missing.
            CourtDocumentHub.StartWithShell(PdfViewer1.DocumentFilePath)
        Catch ex As Exception
            CourtDocumentHub.LogError(ex, "")
        End Try
    End Sub

    Private Sub GridView1_RowUpdated(sender As Object, e As DevExpress.XtraGrid.Views.Base.RowObjectEventArgs) Handles GridView1.RowUpdated
        Try
            GridView1.CloseEditor()
            ' CloseEditor commits the open cell edit, and UpdateCurrentRow posts it to the DataRow
            ' so the row is marked modified. da.Update then sends the modified rows of the
            ' Document table through cmdTupul. A null Tupal or DocumentID makes CBool or CInt
            ' throw, and that error is only logged.
            If GridView1.UpdateCurrentRow() Then
                cmdTupul.Parameters("@Tupal").Value = CBool(GridView1.GetRowCellValue(e.RowHandle, "Tupal"))
                cmdTupul.Parameters("@DocumentID").Value = CInt(GridView1.GetRowCellValue(e.RowHandle, "DocumentID"))
                Dim rowsAffected As Integer = da.Update(ds, "Document")
            End If
        Catch ex As Exception
            CourtDocumentHub.LogError(ex, "")
        End Try
    End Sub

End Class
End Namespace
