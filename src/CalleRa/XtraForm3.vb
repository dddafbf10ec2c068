' A WinForms grid form that lists court sittings within a date range. On load it restores the
' saved window bounds, sets the default range and sets up the computed columns, then calls
' populateData to query the database. populateData fills the grid with the rows returned for that
' range. The grid's CustomUnboundColumnData handler then computes the display-only columns row by
' row. The refresh button calls populateData again, and closing the form saves the window bounds.
Imports DevExpress.Data
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports CertificateBinding
Namespace CalleRa
Public Class XtraForm3

    Private Sub XtraForm3_Load(sender As Object, e As EventArgs) Handles MyBase.Load


        Me.Location = My.Settings.SittingLocation
        Me.Size = My.Settings.SittingSize


        DateEdit1.EditValue = DateTime.Today
        ' The default range is inclusive, from today to today plus 7 days, or plus 200 days in
        ' debug mode.
        If CourtDocumentHub.IsDebugMode Then
            DateEdit2.EditValue = DateAdd("d", 200, DateTime.Today)
        Else
            DateEdit2.EditValue = DateAdd("d", 7, DateTime.Today)
        End If


        colCounter.UnboundType = UnboundColumnType.Integer
        ' Sorting is turned off because the counter comes from the row's display position, so
        ' sorting on it would have no meaning.
        colCounter.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.False
        colCounter.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center


        'Set the Grid columns to be unbound.
        colCourtName.UnboundType = UnboundColumnType.String
        ' These columns take their values from the CustomUnboundColumnData handler instead of the
        ' data source.
        colSittingTypeID.UnboundType = UnboundColumnType.String
        colSittingActivityStatusID.UnboundType = UnboundColumnType.String

        populateData()

    End Sub


    Private Sub populateData()

        ' If there is no connection, the method shows a message and returns without clearing the
        ' grid.
        If Not CourtDocumentHub.EnsureNetDataConnection() Then
            MessageBox.Show("אין קישוריות לבסיס הנתונים")
            Exit Sub
        End If
        ' The grid is cleared before the query, so a failed query leaves it empty rather than
        ' showing stale rows.
        GridControl1.DataSource = Nothing
        Try




            Dim adapter As New OleDb.OleDbDataAdapter
            Dim RequestDataSet1 As New DataSet


            Dim SelectSQL As String = ""

            Dim fromdate As DateTime = Convert.ToDateTime(DateEdit1.EditValue)
            Dim todate As DateTime = Convert.ToDateTime(DateEdit2.EditValue)

            Dim oCmd As New OleDb.OleDbCommand
            oCmd.CommandType = CommandType.Text


            oCmd.Connection = CourtDocumentHub.NetDataConnection


            ' Removing the line breaks leaves only the indentation spaces between tokens, which
            ' keeps the SQL valid.
            oCmd.CommandText = Replace("SELECT Sitting.SittingDate as SittingDate, 
                                        Sitting.SittingTime as SittingTime, 
                                        Sitting.CaseDisplayIdentifier as CaseDisplayIdentifier,
                                        CaseIdentification.TikName as TikName, 
                                        Sitting.JudgeName as JudgeName, 
                                        Sitting.CourtID as CourtID, 
                                        Sitting.CourtName as CourtName, 
                                        Sitting.SittingTypeID as SittingTypeID, 
                                        Sitting.RemarkSittingType as RemarkSittingType, 
                                        Sitting.SittingActivityStatusID as SittingActivityStatusID, 
                                        Sitting.SittingRejectionReasonID as SittingRejectionReasonID, 
                                        Sitting.RequestDate as RequestDate, 
                                        Sitting.PrimeID as PrimeID
                                        FROM Sitting INNER JOIN CaseIdentification 
                                        ON Sitting.CaseDisplayIdentifier = CaseIdentification.CaseDisplayIdentifier
                                        WHERE Sitting.SittingDate>=? AND Sitting.SittingDate<=?
                                        ORDER BY Sitting.SittingDate, Sitting.SittingTime", vbCrLf, "")



            ' OleDb binds the ? placeholders by position, not by name, so the start date must be
            ' added before the end date.
            oCmd.Parameters.Add("@StartDate", OleDb.OleDbType.Date).Value = fromdate
            oCmd.Parameters.Add("@EndDate", OleDb.OleDbType.Date).Value = todate

            oCmd.ExecuteNonQuery()
            adapter.SelectCommand = oCmd
            adapter.Fill(RequestDataSet1, "Sitting")


            GridControl1.DataSource = RequestDataSet1.Tables("Sitting")
            GridView1.RefreshData()

        Catch ex As Exception

            ' Errors are logged and then shown to the user, and the grid stays empty.
            CourtDocumentHub.LogError(ex, "")
            MessageBox.Show(ex.Message)

        End Try

    End Sub

    Private Sub XtraForm3_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Bounds are saved only in the Normal state, so the bounds of a maximized or minimized
        ' window never overwrite the saved ones.
        If Me.WindowState = FormWindowState.Normal Then

            My.Settings.SittingLocation = Me.Location
            My.Settings.SittingSize = Me.Size
            My.Settings.Save()
        End If

    End Sub

    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        populateData()

    End Sub


    Private Sub GridView1_CustomUnboundColumnData(ByVal sender As Object,
                                                      ByVal e As DevExpress.XtraGrid.Views.Base.CustomColumnDataEventArgs) Handles GridView1.CustomUnboundColumnData

        If e.IsGetData Then

            Dim view As GridView = TryCast(sender, GridView)
            Select Case e.Column.FieldName

                Case "colCounter"

                    ' GetRowHandle maps the source row to its visible position, so numbering
                    ' follows the current sort order and the first displayed row shows 1.
                    e.Value = view.GetRowHandle(e.ListSourceRowIndex) + 1


                Case "colCourtName"
                    ' For example, CourtID 12 with CourtName X displays "12-X".
                    e.Value = e.Row("CourtID").ToString & "-" & e.Row("CourtName").ToString

                Case "colSittingTypeID"
                    ' The numeric id is looked up in the named table by its key column, and the
                    ' result is taken from the description column.
                    e.Value = CourtDocumentHub.LookupValueById("SittingType", CInt(e.Row("SittingTypeID")), "SittingTypeID", "Description", False)

                Case "colSittingActivityStatusID"
                    e.Value = CourtDocumentHub.LookupValueById("SittingStatus", CInt(e.Row("SittingActivityStatusID")), "StatusID", "StatusDescription", False)

            End Select

        End If

    End Sub

End Class
End Namespace
