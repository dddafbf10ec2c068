' Handles the main case grid's buttons and menu items: showing one case's details, deleting a
' single case or every case that has no documents, exporting a case's PDF files, cleaning up
' activities, setting case statuses, opening the other dialogs and running the background import
' worker. Most handlers read the selected rows from GridControl1's focused view and query the
' database through CourtDocumentHub's readers and its NetDataConnection. Handlers that delete rows
' then call LoadCaseGrid and refresh the grid so it matches the tables. Failures are passed to
' CourtDocumentHub.LogError rather than rethrown, except in the worker's DoWork handler.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports CertificateBinding

Namespace CalleRa
Partial Public Class XtraForm1
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Handles the DoubleClick event of the GridView1 control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="EventArgs"/> instance containing the event data.</param>
    Private Sub ShowCaseDetails(sender As Object, e As EventArgs) Handles GridView1.DoubleClick

        ' The sender is the grid view that was double-clicked, so its own selection is used rather
        ' than GridControl1's focused view.
        Dim vw As DevExpress.XtraGrid.Views.Grid.GridView = TryCast(sender, DevExpress.XtraGrid.Views.Grid.GridView)
        Dim selectedRows As Integer() = vw.GetSelectedRows()
        ' With nothing selected there is no row to describe, so the handler returns without
        ' showing a box.
        If selectedRows.Length = 0 Then Exit Sub
        ' Only the first selected row is described, even when several rows are selected.
        Dim RowSelected As Integer = selectedRows(0)
        Try


            ' GetRowCellValue returns Nothing when a field is missing, and calling ToString on it
            ' throws, so the Catch below logs the error and no box is shown.
            Dim msg As String = "מס' תיק : " & vw.GetRowCellValue(RowSelected, "CaseDisplayIdentifier").ToString
            msg += vbCrLf & vbCrLf & "שם התיק : " & vw.GetRowCellValue(RowSelected, "TikName").ToString
            msg += vbCrLf & vbCrLf & "תאריך פתיחה : " & vw.GetRowCellValue(RowSelected, "CaseOpenDate").ToString
            msg += vbCrLf & vbCrLf & "בית משפט : " & vw.GetRowCellValue(RowSelected, "CourtName").ToString
            msg += vbCrLf & vbCrLf & "מצב : " & vw.GetRowCellValue(RowSelected, "CaseStatusName").ToString
            msg += vbCrLf & vbCrLf & "יבוא אחרון : " & vw.GetRowCellValue(RowSelected, "LastImport").ToString
            ' The error date and error text are added only when ErrMessage is not empty, so cases
            ' without an import error show just the six basic fields.
            If vw.GetRowCellValue(RowSelected, "ErrMessage").ToString <> "" Then
                msg += vbCrLf & vbCrLf & "שגיאה מיום : " & vw.GetRowCellValue(RowSelected, "ErrDate").ToString
                msg += vbCrLf & vbCrLf & "השגיאה : " & vw.GetRowCellValue(RowSelected, "ErrMessage").ToString
            End If

            ' RtlReading together with RightAlign lays the Hebrew labels out right to left.
            MessageBox.Show(msg, "פרטים לגבי התיק", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.RtlReading Or MessageBoxOptions.RightAlign)
        Catch ex As Exception
            CourtDocumentHub.LogError(ex, "")
        End Try

    End Sub

    ''' <summary>
    ''' Handles the Click event of the Button2 control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="EventArgs"/> instance containing the event data.</param>
    Private Sub DeleteCurrentCase(sender As Object, e As EventArgs) Handles Button2.Click


        Dim CaseDisplayIdentifier As String = ""

        Dim _Grid As DevExpress.XtraGrid.Views.Grid.GridView
        _Grid = CType(GridControl1.FocusedView, DevExpress.XtraGrid.Views.Grid.GridView)

        ' A CurrentStep of 1 blocks deletion with a message, before the button is disabled.
        If CourtDocumentHub.CurrentStep = 1 Then
            MessageBox.Show("הינך מוגבל לצפיה בלבד, להרחבת ההרשאות נא פנה להוצאה")

            Exit Sub
        End If

        Dim rows As Integer = _Grid.DataRowCount

        ' An empty grid ends the handler here, so the button state is never changed on this path.
        If rows = 0 Then
            MessageBox.Show("אין תיקים במערכת")

            Exit Sub
        End If


        ' The button stays disabled while the confirmation and delete run, and it is enabled again
        ' after the loop.
        Button2.Enabled = False

        Dim selectedRows As Integer() = _Grid.GetSelectedRows()


        For Each RowSelected In selectedRows
            ' Negative handles belong to group rows in an XtraGrid view, so they are skipped. The
            ' Exit For below means only the first data row among the selected rows is handled.
            If RowSelected >= 0 Then
                CaseDisplayIdentifier = _Grid.GetRowCellValue(RowSelected, "CaseDisplayIdentifier").ToString()

                Dim Read1 As OleDbDataReader = Nothing
                Try

                    ' Replace doubles each single quote so the identifier stays inside the SQL
                    ' string literal. For example, O'Brien becomes 'O''Brien'.
                    Read1 = CourtDocumentHub.ExecuteReaderQuery("SELECT * FROM CaseIdentification WHERE [CaseDisplayIdentifier]='" & Replace(CaseDisplayIdentifier, "'", "''") & "'")
                    ' If it is valid...do stuff
                    If Read1.HasRows Then
                        Read1.Read()
                        Dim TikName As String
                        ' A null TikName becomes an empty string, so the confirmation below falls
                        ' back to showing only the case identifier.
                        If IsDBNull(Read1.GetValue(Read1.GetOrdinal("TikName"))) Then
                            TikName = ""
                        Else
                            TikName = Read1.GetValue(Read1.GetOrdinal("TikName"))
                        End If
                        Dim Msg As String
                        If String.IsNullOrEmpty(TikName) Then
                            Msg = "תיק : " & CaseDisplayIdentifier & vbCrLf & vbCrLf & "האם אכן למחוק את התיק המסומן מהמערכת"
                        Else
                            Msg = "תיק : " & CaseDisplayIdentifier & vbCrLf & "שם התיק : " & Read1.GetValue(Read1.GetOrdinal("TikName")) & vbCrLf & vbCrLf & "האם אכן למחוק את התיק המסומן מהמערכת"
                        End If

                        ' Button2, which is No, is the default button, so pressing Enter does not
                        ' delete the case.
                        If MessageBox.Show(Msg, "אישור/ביטול מחיקת תיק/ים", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2, MessageBoxOptions.RtlReading Or MessageBoxOptions.RightAlign) = DialogResult.Yes Then

                            Dim Read2 As OleDbDataReader
                            ' A case that still has any Document row is refused with a message.
                            ' The delete runs only when no documents reference the identifier.
                            Read2 = CourtDocumentHub.ExecuteReaderQuery("SELECT * FROM Document WHERE [CaseDisplayIdentifier]='" & Replace(CaseDisplayIdentifier, "'", "''") & "'")
                            'cheack if there are docs for this Casedisplay ...
                            If Read2.HasRows Then
                                MessageBox.Show("יש מסמכים לתיק, לא ניתן למחוק מהמערכת")
                            Else


                                Dim cmd As New OleDbCommand
                                cmd.Connection = CourtDocumentHub.NetDataConnection

                                Try
                                    ' The delete uses a positional ? parameter. OleDb binds
                                    ' parameters by position, so the single added parameter fills
                                    ' it.
                                    cmd.CommandText = "DELETE FROM CaseIdentification WHERE [CaseDisplayIdentifier]=?"
                                    cmd.Parameters.AddWithValue("@CaseDisplayIdentifier", CaseDisplayIdentifier)
                                    cmd.ExecuteNonQuery()


                                Catch ex As Exception
                                    CourtDocumentHub.LogError(ex, "")
                                End Try

                            End If

                            ' The document reader is closed whether or not the delete ran.
                            CourtDocumentHub.CloseObject(Read2)

                        End If

                    End If
                    CourtDocumentHub.CloseObject(Read1)

                    ' The grid is reloaded after every handled row, including when the user
                    ' answered No or the delete was refused, so it always reflects the table.
                    LoadCaseGrid()
                    GridControl1.RefreshDataSource()
                    GridView1.RefreshData()
                Catch ex As Exception
                    CourtDocumentHub.LogError(ex, "")
                    CourtDocumentHub.CloseObject(Read1)
                End Try

                Exit For


            End If
        Next

        ' Reached even when every selected handle was negative, so the button is always enabled
        ' again.
        Button2.Enabled = True

    End Sub

    ''' <summary>
    ''' Handles the Click event of the btnDelete control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="EventArgs"/> instance containing the event data.</param>
    Private Sub DeleteCasesWithoutDocuments(sender As Object, e As EventArgs) Handles btnDelete.Click

        ' Takes the same guards as the single-case delete: the CurrentStep check and the
        ' empty-grid check both return before the button is disabled.
        Dim _Grid As DevExpress.XtraGrid.Views.Grid.GridView = CType(GridControl1.FocusedView, 
            DevExpress.XtraGrid.Views.Grid.GridView)
        Dim i As Integer

        If CourtDocumentHub.CurrentStep = 1 Then
            MessageBox.Show("הינך מוגבל לצפיה בלבד, להרחבת ההרשאות נא פנה להוצאה")

            Exit Sub
        End If

        Dim rows As Integer = _Grid.DataRowCount

        If rows = 0 Then
            MessageBox.Show("אין תיקים במערכת")

            Exit Sub
        End If

        btnDelete.Enabled = False
        Dim Msg As String


        Try

            Dim Read1 As OleDbDataReader
            ' Every row in CaseIdentification is checked, not only the rows in the grid or the
            ' selected rows.
            Read1 = CourtDocumentHub.ExecuteReaderQuery("SELECT * FROM CaseIdentification")
            ' If it is valid...do stuff
            If Read1.HasRows Then
                Dim Read2 As OleDbDataReader
                Dim cmd As OleDbCommand
                Dim rowHandle As Integer
                Dim RowSelected As Integer
                RowSelected = 0


                Msg = "האם אכן למחוק את את כל התיקים ללא מסמכים מהמערכת"

                ' Confirmation is asked once for the whole batch. Answering No skips the loop, but
                ' the summary below still runs and reports 0.
                If MessageBox.Show(Msg, "אישור/ביטול מחיקת תיק/ים", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2, MessageBoxOptions.RtlReading Or MessageBoxOptions.RightAlign) = DialogResult.Yes Then

                    Do While Read1.Read()
                        ' Grid focus moves forward one row for each case read, so the highlighted
                        ' row advances while the loop runs. Handles past the last row fail
                        ' IsValidRowHandle and leave focus where it is.
                        rowHandle = _Grid.GetRowHandle(RowSelected)
                        If _Grid.IsValidRowHandle(rowHandle) Then
                            _Grid.ClearSelection()
                            _Grid.FocusedRowHandle = rowHandle
                        End If

                        ' The identifier is read from the outer reader, and single quotes are
                        ' doubled before it goes into the literal.
                        Read2 = CourtDocumentHub.ExecuteReaderQuery("SELECT * FROM Document WHERE [CaseDisplayIdentifier]='" & Replace(Read1.GetValue(Read1.GetOrdinal("CaseDisplayIdentifier")).ToString(), "'", "''") & "'")

                        'cheack if there are docs for this Casedisplay ...
                        If Read2.HasRows = False Then

                            ' A new command is built for each case that has no documents, and its
                            ' parameter takes the identifier straight from the reader.
                            cmd = New OleDbCommand()
                            cmd.Connection = CourtDocumentHub.NetDataConnection

                            Try
                                cmd.CommandText = "DELETE FROM CaseIdentification WHERE [CaseDisplayIdentifier]=?"
                                cmd.Parameters.AddWithValue("@CaseDisplayIdentifier", Read1.GetValue(Read1.GetOrdinal("CaseDisplayIdentifier")))
                                cmd.ExecuteNonQuery()
                                ' i counts only deletes that returned without throwing. A failed
                                ' delete is logged and the loop goes on to the next case.
                                i = i + 1
                            Catch ex As Exception
                                CourtDocumentHub.LogError(ex, "")
                            End Try

                            cmd = Nothing

                        End If
                        ' Read2 is closed on every pass so only one document reader stays open at
                        ' a time.
                        CourtDocumentHub.CloseObject(Read2)
                        RowSelected = RowSelected + 1

                    Loop

                End If

                CourtDocumentHub.CloseObject(Read1)


            End If

            ' The grid is reloaded even when the table was empty or the user declined.
            LoadCaseGrid()
            GridControl1.RefreshDataSource()
            GridView1.RefreshData()
        Catch ex As Exception
            CourtDocumentHub.LogError(ex, "")
        End Try


        ' i starts at 0, so an empty table, a declined prompt or an exception all report 0 deleted
        ' cases.
        MessageBox.Show("התהליך הסתיים !" & vbCrLf & "נמחקו " & i & " תיקים")

        btnDelete.Enabled = True
    End Sub

    ''' <summary>
    ''' Handles the Click event of the btnProgramer control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="EventArgs"/> instance containing the event data.</param>
    Private Sub ShowToolsForm(sender As Object, e As EventArgs) Handles btnProgramer.Click


        frmTools.ShowDialog()
        frmTools = Nothing

    End Sub

    ''' <summary>
    ''' Builds a GetDocumentRequest XML string entirely from fixed values, with no input from the
    ''' caller, and passes it to CertificateHelper.FetchDocument.
    ''' </summary>
    Private Function SendGetDocumentRequest() As Object

        Dim DocumentID As String = ""
        Dim xmlstring As String
        Dim Err As Boolean

        xmlstring = "<?xml version=""1.0"" encoding=""utf-8""?>"
        xmlstring += "<GetDocumentRequest>"
        xmlstring += "<RequestHeader>"
        xmlstring += "<RequestId>158773595</RequestId>"
        xmlstring += "<UserType>תז</UserType>"
        xmlstring += "<UserId>123456782</UserId>"
        xmlstring += "</RequestHeader>"
        xmlstring += "<RequestData>"
        xmlstring += "<CaseIdentification>"
        xmlstring += "<NewCaseIdentification>"
        xmlstring += "<NumeratorGroupID>1</NumeratorGroupID>"
        xmlstring += "<CaseNumber>10361</CaseNumber>"
        xmlstring += "<CaseMonth>07</CaseMonth>"
        xmlstring += "<CaseYear>2017</CaseYear>"
        xmlstring += "</NewCaseIdentification>"
        xmlstring += "</CaseIdentification>"
        xmlstring += "</RequestData>"

        xmlstring += "<RequestData>"
        xmlstring += "<DocumentID>293683043</DocumentID>"
        xmlstring += "<GetAttachments>true</GetAttachments>"
        xmlstring += "</RequestData>"
        xmlstring += "</GetDocumentRequest>"

        ' Err and DocumentID are passed in, and DocumentID, which starts empty, is shown in a
        ' message box after the call.
        CertificateHelper.FetchDocument("", xmlstring, Err, DocumentID)
        MessageBox.Show(DocumentID)
    End Function
    Private Sub ShowRadialMenu(sender As Object, e As EventArgs) Handles Button3.Click

        ' Location is the form's screen position, so the offset turns Button3's position into a
        ' screen point for the popup.
        Dim PopupPoint As Point = Location
        ' The x offset is the group's left edge plus the button's centre, and the popup sits three
        ' button heights below the button's top. For example, with the group at Left 10 and the
        ' button at Left 40, Width 75, Top 5, Height 20, x becomes 10+40+37.5=87.5, which rounds
        ' to 88, and y becomes 5+60=65.
        PopupPoint.Offset(GroupControl1.Left + Button3.Left + Button3.Width / 2, Button3.Top + 3 * Button3.Height)
        RadialMenu1.ShowPopup(PopupPoint)

    End Sub

    ''' <summary>
    ''' Passes every existing PDF of the first selected case to
    ''' CourtDocumentHub.AddDocToListByAddIn. It returns False only when a connection cannot be
    ''' opened or an outer error occurs.
    ''' </summary>
    Private Function ExportCaseDocuments() As Boolean
        Dim Directory As String
        Dim File As String
        Dim Metapel As String
        Dim Read1, ReadDocument As OleDbDataReader

        Dim CaseDisplayIdentifier As String = ""
        Dim _Grid As DevExpress.XtraGrid.Views.Grid.GridView

        _Grid = CType(GridControl1.FocusedView, DevExpress.XtraGrid.Views.Grid.GridView)

        Try

            ' Both connections must be open before any query runs. Either one failing ends the
            ' export with False.
            If CourtDocumentHub.EnsureMdocsConnection() = False Then Return False

            If CourtDocumentHub.EnsureNetDataConnection() = False Then
                Return False
            End If

            Dim selectedRows As Integer() = _Grid.GetSelectedRows()

            ' As in the delete handler, the Exit For below limits the work to the first selected
            ' row whose handle is not negative.
            For Each RowSelected In selectedRows
                If RowSelected >= 0 Then

                    CaseDisplayIdentifier = _Grid.GetRowCellValue(RowSelected, "CaseDisplayIdentifier").ToString

                    Try

                        Dim command As New OleDbCommand()

                        ' Unlike the delete handlers, this lookup uses a parameterized query, so
                        ' no quote doubling is needed.
                        command.CommandText = "SELECT * FROM [CaseIdentification] WHERE [CaseDisplayIdentifier]=?"
                        command.Parameters.AddWithValue("@CaseDisplayIdentifier", CaseDisplayIdentifier)

                        command.Connection = CourtDocumentHub.NetDataConnection

                        Read1 = command.ExecuteReader()
                        ' If it is valid...do stuff
                        If Read1.HasRows Then
                            Read1.Read()
                            ' TikDocsDir is the case's folder, relative to AppDirectory, and
                            ' Metapel is passed along with each file.
                            Directory = Read1.GetValue(Read1.GetOrdinal("TikDocsDir"))
                            Metapel = Read1.GetValue(Read1.GetOrdinal("Metapel"))
                            ' An empty folder skips the document query, so nothing is added for
                            ' that case.
                            If Directory <> "" Then

                                Dim command1 As New OleDbCommand
                                command1.CommandText = "SELECT * FROM [Document] WHERE [CaseDisplayIdentifier]=?"
                                command1.Parameters.AddWithValue("@CaseDisplayIdentifier", CaseDisplayIdentifier)
                                command1.Connection = CourtDocumentHub.NetDataConnection
                                ReadDocument = command1.ExecuteReader()
                                If ReadDocument.HasRows Then
                                    Do While ReadDocument.Read()
                                        ' The path is AppDirectory, then the case folder, then the
                                        ' DocumentID, then ".Pdf". For example, "C:\App\" with
                                        ' "Docs\12\" and ID 500 gives "C:\App\Docs\12\500.Pdf".
                                        File = CourtDocumentHub.AppDirectory & Directory & ReadDocument.GetValue(ReadDocument.GetOrdinal("DocumentID")) & ".Pdf"
                                        ' Documents whose PDF is not on disk are skipped silently.
                                        If IO.File.Exists(File) Then _
                                             CourtDocumentHub.AddDocToListByAddIn(CaseDisplayIdentifier, File, Metapel)

                                    Loop
                                End If

                                CourtDocumentHub.CloseObject(ReadDocument)
                                command1 = Nothing

                            End If
                        End If
                        CourtDocumentHub.CloseObject(Read1)

                        command = Nothing


                        ' Focus moves to the exported row after both readers are closed.
                        _Grid.FocusedRowHandle = RowSelected
                    Catch ex As Exception
                        ' An error on the row is logged here, and the function still returns True
                        ' below.
                        CourtDocumentHub.LogError(ex, "")
                        CourtDocumentHub.CloseObject(Read1)
                    End Try
                    Exit For
                End If
            Next

            Return True

        Catch ex As Exception
            CourtDocumentHub.LogError(ex, "")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Deletes the activities that have no submission task document.
    ''' </summary>
    Private Function ReconcileActivities() As Boolean Handles BarButtonItem6.ItemClick

        Dim Read1 As OleDbDataReader
        Dim Exist As Boolean = False

        Try

            If CourtDocumentHub.EnsureNetDataConnection() = False Then

                Return False

            End If

            ' "=" & 0 & "" produces the text "=0", so both this check and the delete below target
            ' activities whose SubmissionTaskDocumentID is 0.
            Read1 = CourtDocumentHub.ExecuteReaderQuery("SELECT * FROM Activity WHERE [SubmissionTaskDocumentID]=" & 0 & "")
            ' If it is valid...do stuff
            If Read1.HasRows Then
                Exist = True
            End If
            ' The reader is closed before the delete runs on the same connection.
            CourtDocumentHub.CloseObject(Read1)
            ' The delete and the success message happen only when the check found at least one
            ' row. Otherwise the method returns True without any message.
            If Exist = True Then

                Dim command1 As New OleDbCommand()
                command1.Connection = CourtDocumentHub.NetDataConnection

                Try
                    ' SQL Server takes DELETE FROM, while the other database branch uses the
                    ' DELETE * FROM form.
                    If CourtDocumentHub.UseSqlServer Then
                        command1.CommandText = "DELETE FROM Activity WHERE [SubmissionTaskDocumentID]=" & 0 & ""
                    Else
                        command1.CommandText = "DELETE * FROM Activity WHERE [SubmissionTaskDocumentID]=" & 0 & ""

                    End If

                    command1.ExecuteNonQuery()

                    MessageBox.Show("המערכת תואמה", "סיכום ניתוח הנתונים במערכת", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.RtlReading Or MessageBoxOptions.RightAlign)

                Catch ex As Exception
                    CourtDocumentHub.LogError(ex, "")
                    ' A failed delete returns False right away, so no success message is shown.
                    Return False
                End Try

                command1 = Nothing
            End If

            Return True

        Catch ex As Exception
            CourtDocumentHub.LogError(ex, "")
            Return False
        End Try

    End Function
    Private Function UpdateOpenCaseStatuses() As Boolean

        Dim Read1 As OleDbDataReader = Nothing
        Dim Sql As String
        Dim CaseDisplayIdentifier As String
        Dim CaseStatusName As String

        Try

            If CourtDocumentHub.EnsureNetDataConnection() = False Then

                Return False
            End If

            Dim command As New OleDbCommand()

            command.CommandText = "SELECT * FROM [CaseIdentification]"

            command.Connection = CourtDocumentHub.NetDataConnection

            Read1 = command.ExecuteReader()
            ' If it is valid...do stuff
            If Read1.HasRows Then

                ' One command and its two parameters are built once and reused. Inside the loop
                ' only the identifier value and the CommandText change.
                Dim command1 As New OleDbCommand()
                command1.Connection = CourtDocumentHub.NetDataConnection
                ' OleDb binds parameters by the order they were added, not by name, so the status
                ' must stay first and the identifier second to match the placeholder order in both
                ' SQL forms.
                command1.Parameters.Add("@CaseStatusName", OleDbType.VarChar).Value = "פתוח"
                command1.Parameters.Add("@CaseDisplayIdentifier", OleDbType.VarChar)

                Do While Read1.Read()
                    CaseDisplayIdentifier = Read1.GetValue(Read1.GetOrdinal("CaseDisplayIdentifier"))
                    ' A null status becomes an empty string, and that differs from the excluded
                    ' literal, so cases with no status are updated too.
                    If IsDBNull(Read1.GetValue(Read1.GetOrdinal("CaseStatusName"))) Then
                        CaseStatusName = ""
                    Else
                        CaseStatusName = Read1.GetValue(Read1.GetOrdinal("CaseStatusName"))
                    End If


                    If CaseStatusName <> "סגור" Then


                        ' Both branches give the same statement. The SQL Server form uses ?
                        ' placeholders, and the other form uses named ones that are still filled
                        ' by position.
                        If CourtDocumentHub.UseSqlServer Then
                            Sql = "UPDATE [CaseIdentification] Set [CaseStatusName]=? WHERE [CaseDisplayIdentifier]=?"
                        Else
                            Sql = "UPDATE [CaseIdentification] SET [CaseStatusName]=@CaseStatusName WHERE [CaseDisplayIdentifier]=@CaseDisplayIdentifier"
                        End If

                        command1.CommandText = Sql
                        command1.Parameters("@CaseDisplayIdentifier").Value = CaseDisplayIdentifier

                        ' The update runs while Read1 is still open on the same connection.
                        Dim rowsUpdated As Integer = command1.ExecuteNonQuery()
                        ' on failed command...display a message ... 
                        If rowsUpdated <= 0 Then
                            ' This message can appear once for each row that the update did not
                            ' change.
                            MessageBox.Show("לא עודכנו נתונים לבסיס הנתונים")
                        End If

                    End If
                Loop

                command1 = Nothing

            End If
            ' Read1 is closed on the success path here, and in the Catch on the failure path.
            CourtDocumentHub.CloseObject(Read1)


            command = Nothing


            Return True

        Catch ex As Exception
            CourtDocumentHub.LogError(ex, "")
            CourtDocumentHub.CloseObject(Read1)
            Return False
        End Try

    End Function

    Private Sub XtraForm1_Resize(sender As Object, e As EventArgs) Handles Me.Resize


    End Sub

    ''' <summary>
    ''' Handles the Activated event of the Form.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="EventArgs"/> instance containing the event data.</param>
    Private Sub RestoreMinimizedWindow(sender As Object, e As EventArgs) Handles Me.Activated

        ' Activating the form while it is minimized brings it back to its normal size.
        If Me.WindowState = FormWindowState.Minimized Then
            Me.WindowState = FormWindowState.Normal
        ElseIf Me.WindowState = FormWindowState.Normal Then
        End If
    End Sub

    Private Sub ShowDocsPad(sender As Object, e As EventArgs) Handles btnDocsPad.Click

        ' ShowDialog blocks until the dialog closes. The reference is then cleared so the next
        ' click does not reuse the closed instance. The other board handlers below follow the same
        ' pattern.
        DocsPad.ShowDialog()
        DocsPad = Nothing

    End Sub

    Private Sub ShowDocumentsBoard(sender As Object, e As EventArgs) Handles BarButtonItem1.ItemClick
        XtraForm2.ShowDialog()
        XtraForm2 = Nothing
    End Sub

    Private Sub ShowHearingsBoard(sender As Object, e As EventArgs) Handles BarButtonItem2.ItemClick
        XtraForm3.ShowDialog()
        XtraForm3 = Nothing
    End Sub

    Private Sub ShowNewCaseForm(sender As Object, e As EventArgs) Handles BarButtonItem4.ItemClick
        XtraForm4.ShowDialog()
        XtraForm4 = Nothing
    End Sub

    Private Sub SignChosenFile(sender As Object, e As EventArgs) Handles BarButtonItem7.ItemClick
        ' The Using block disposes the file dialog even if signing throws.
        Using openFileDialog1 As New OpenFileDialog()
            If openFileDialog1.ShowDialog() = DialogResult.OK Then
                ' SignFile gets the chosen path and an empty second argument. Its returned text is
                ' shown only when it is not empty.
                Dim signed As String = DocumentSigner.SignFile(openFileDialog1.FileName, "")
                If signed <> "" Then MessageBox.Show(signed)
            End If
        End Using
    End Sub

    Private Sub ShowHelp(sender As Object, e As EventArgs) Handles btnHelp.Click, BarButtonItem8.ItemClick
        Try
            Dim sUrl As String
            sUrl = "http://www.publisher.example/Help/UCalleRa.Pdf"
            ' The help document is opened through the shell. A failure is logged, not shown to the
            ' user.
            CourtDocumentHub.StartWithShell(sUrl)
        Catch ex As Exception
            CourtDocumentHub.LogError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Handles the Click event of the Button4 control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="EventArgs"/> instance containing the event data.</param>
    Private Sub CloseForm2(sender As Object, e As EventArgs) Handles Button4.Click

        Me.Close()
    End Sub

    ''' <summary>
    ''' Handles the Click event of the Button5 control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="EventArgs"/> instance containing the event data.</param>
    Private Sub CancelBackgroundWork(sender As Object, e As EventArgs) Handles Button5.Click
        ' CancelAsync is called only when the worker supports cancellation, because otherwise it
        ' throws InvalidOperationException.
        If bgWorker.WorkerSupportsCancellation Then bgWorker.CancelAsync()
        Button5.Enabled = False
        ' The flag is set whether or not CancelAsync ran, so code that checks _cancelRequested
        ' sees the request either way. Disabling the button stops repeat clicks.
        _cancelRequested = True
    End Sub

    ''' <summary>
    ''' Handles the DoWork event of the bgWorker control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="DoWorkEventArgs"/> instance containing the event data.</param>
    Private Sub RunBackgroundWork(sender As Object, e As DoWorkEventArgs) Handles bgWorker.DoWork

        Try
            ' e.Argument must be a CaseDocumentInfo. Any other type throws, and the Catch below
            ' passes it on.
            Dim InputData As CourtDocumentHub.CaseDocumentInfo = e.Argument
            Dim worker As BackgroundWorker = sender
            ' The stopwatch times only the GetXMLDataFile3 call.
            Dim Watch As New Stopwatch
            Watch.Start() '*********************** time elapsed *****************

            ' The worker and the DoWork arguments are passed on, and the second argument is always
            ' True.
            GetXMLDataFile3(InputData.CaseDisplayIdentifier, True, InputData.OverwriteExisting, worker, e)

            Watch.Stop() '***************************  time elapsed ********************
            ' Elapsed seconds are stored as a Double, for example 2.5, for the RunWorkerCompleted
            ' handler to read from e.Result.
            e.Result = Watch.Elapsed.TotalSeconds

        Catch ex As Exception
            ' Thrown on, so RunWorkerCompleted sees it in e.Error and shows its message.
            Throw
        End Try

    End Sub

End Class
End Namespace
