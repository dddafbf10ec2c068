' Lays out a DevExpress table on the form's layout control and looks up case records to build a
' display label and a documents folder. CreateTablelayout changes the row and column definitions
' between BeginUpdate and EndUpdate. It then adds five controls and places each one by row and
' column index. Both lookup functions follow the same steps: check the data connection, query
' CaseIdentification for the escaped identifier, read the first matching row, close the reader,
' and return a fallback value when something fails.
Imports DevExpress.XtraEditors

Namespace CalleRa
Partial Public Class XtraForm1
    Inherits DevExpress.XtraEditors.XtraForm

    Public Sub CreateTablelayout()
        LayoutControl1.Root.LayoutMode = DevExpress.XtraLayout.Utils.LayoutMode.Table
        LayoutControl1.BeginUpdate()
        ' This indexes row definitions 0 and 1 and column definition 0 directly, so the Root group
        ' must already hold at least that many definitions once it is in table mode.
        LayoutControl1.Root.OptionsTableLayoutGroup.RowDefinitions(0).SizeType = System.Windows.Forms.SizeType.AutoSize
        LayoutControl1.Root.OptionsTableLayoutGroup.RowDefinitions(1).SizeType = System.Windows.Forms.SizeType.AutoSize
        LayoutControl1.Root.OptionsTableLayoutGroup.ColumnDefinitions(0).SizeType = SizeType.Absolute
        ' Column 0 is fixed at 300 pixels. The column appended below takes 20 percent of the width
        ' instead.
        LayoutControl1.Root.OptionsTableLayoutGroup.ColumnDefinitions(0).Width = 300
        'Add a column with adjusted width
        Dim colDef() As DevExpress.XtraLayout.ColumnDefinition
        colDef = {
            New DevExpress.XtraLayout.ColumnDefinition(LayoutControl1.Root, 20, SizeType.Percent)
        }
        LayoutControl1.Root.OptionsTableLayoutGroup.ColumnDefinitions.AddRange(colDef)

        LayoutControl1.EndUpdate()

        Dim layoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem = LayoutControl1.AddItem("GridControl", New DevExpress.XtraGrid.GridControl())
        'Add additional items
        Dim layoutControlPDF1 As DevExpress.XtraLayout.LayoutControlItem = LayoutControl1.AddItem("PdfViewer1", New DevExpress.XtraPdfViewer.PdfViewer())
        Dim layoutControlTree1 As DevExpress.XtraLayout.LayoutControlItem = LayoutControl1.AddItem("TreeList1", New DevExpress.XtraTreeList.TreeList())
        Dim layoutControlGC1 As DevExpress.XtraLayout.LayoutControlItem = LayoutControl1.AddItem("GroupControl1", New DevExpress.XtraEditors.GroupControl())
        Dim layoutControlGC2 As DevExpress.XtraLayout.LayoutControlItem = LayoutControl1.AddItem("GroupControl2", New DevExpress.XtraEditors.GroupControl())
        'Specify column/row indexes and span ranges
        layoutControlItem1.OptionsTableLayoutItem.ColumnSpan = 2
        ' With ColumnSpan 2, the grid covers columns 0 and 1 of row 0. Below it in row 1 sit the
        ' PDF viewer and the tree list, and the two group controls stack in column 2.
        layoutControlItem1.OptionsTableLayoutItem.RowIndex = 0
        layoutControlItem1.OptionsTableLayoutItem.ColumnIndex = 0
        layoutControlPDF1.OptionsTableLayoutItem.RowIndex = 1
        layoutControlPDF1.OptionsTableLayoutItem.ColumnIndex = 0
        layoutControlTree1.OptionsTableLayoutItem.RowIndex = 1
        layoutControlTree1.OptionsTableLayoutItem.ColumnIndex = 1
        layoutControlGC1.OptionsTableLayoutItem.RowIndex = 0
        layoutControlGC1.OptionsTableLayoutItem.ColumnIndex = 2
        layoutControlGC2.OptionsTableLayoutItem.RowIndex = 1
        layoutControlGC2.OptionsTableLayoutItem.ColumnIndex = 2
    End Sub

    Public Sub FillTablelayout()

    End Sub
    ''' <summary>
    ''' Returns the identifier, a space, and the TikName column; for example "A12" with TikName
    ''' "Smith" gives "A12 Smith". If TikName is null or empty, the identifier is returned alone. If
    ''' the connection check fails or an exception is raised, the identifier comes back unchanged.
    ''' If no row matches, the result is an empty string.
    ''' </summary>
    Private Function BuildCaseLabel(ByVal caseDisplayIdentifier As String) As String

        Dim sSQL As String
        Dim TikPID As String = ""
        Dim dr As Data.OleDb.OleDbDataReader

        Try

            If CertificateBinding.CourtDocumentHub.EnsureNetDataConnection() = False Then
                Return caseDisplayIdentifier
            End If

            ' Each single quote is doubled so the identifier stays inside the SQL string literal,
            ' so O'Neil is sent as O''Neil.
            sSQL = "SELECT * FROM CaseIdentification WHERE [CaseDisplayIdentifier]='" & Replace(caseDisplayIdentifier, "'", "''") & "'"
            dr = CertificateBinding.CourtDocumentHub.ExecuteReaderQuery(sSQL)

            If dr.HasRows = True Then
                ' Only the first matching row is read, even if more rows match.
                dr.Read()

                Dim parol As String

                ' The DBNull check runs first because converting DBNull to String would throw,
                ' which would send control to the Catch block.
                If IsDBNull(dr.GetValue(dr.GetOrdinal("TikName"))) Then
                    parol = ""
                Else
                    parol = dr.GetValue(dr.GetOrdinal("TikName"))
                End If
                If String.IsNullOrEmpty(parol) Then
                    TikPID = caseDisplayIdentifier
                Else
                    TikPID = caseDisplayIdentifier & " " & dr.GetValue(dr.GetOrdinal("TikName"))
                End If

            End If

            CertificateBinding.CourtDocumentHub.CloseObject(dr)


            Return TikPID

        Catch ex As Exception

            CertificateBinding.CourtDocumentHub.LogError(ex, "")

            Return caseDisplayIdentifier

        End Try

    End Function
    ''' <summary>
    ''' Returns the TikDocsDir column of the first matching CaseIdentification row. It returns an
    ''' empty string when the connection check fails, no row matches, the column is null or empty,
    ''' or an exception occurs.
    ''' </summary>
    Private Function GetDocumentsDirectory(ByVal caseDisplayIdentifier As String) As String

        Dim sSQL As String
        Dim docsDir As String = ""
        Dim dr As Data.OleDb.OleDbDataReader

        Try

            If CertificateBinding.CourtDocumentHub.EnsureNetDataConnection() = False Then
                Return ""
            End If

            sSQL = "SELECT * FROM CaseIdentification WHERE [CaseDisplayIdentifier]='" & Replace(caseDisplayIdentifier, "'", "''") & "'"
            dr = CertificateBinding.CourtDocumentHub.ExecuteReaderQuery(sSQL)

            If dr.HasRows = True Then
                dr.Read()

                Dim tikDocsDir As String

                If IsDBNull(dr.GetValue(dr.GetOrdinal("TikDocsDir"))) Then
                    tikDocsDir = ""
                Else
                    tikDocsDir = dr.GetValue(dr.GetOrdinal("TikDocsDir"))
                End If
                If String.IsNullOrEmpty(tikDocsDir) Then
                    docsDir = ""
                Else
                    docsDir = dr.GetValue(dr.GetOrdinal("TikDocsDir"))
                End If

            End If

            CertificateBinding.CourtDocumentHub.CloseObject(dr)


            Return docsDir

        Catch ex As Exception

            ' The error is logged with an empty message, and the caller gets an empty string just
            ' as it would for a case with no directory.
            CertificateBinding.CourtDocumentHub.LogError(ex, "")

            Return ""

        End Try

    End Function

End Class
End Namespace
