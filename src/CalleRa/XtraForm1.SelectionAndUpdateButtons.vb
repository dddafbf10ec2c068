' Holds handlers and helpers for the main form. The grid lists cases, and clicking a row rebuilds
' the tree of that case. Focusing a tree node loads that node's PDF into the viewer. Two buttons
' update one case or all cases after checks on internet access, permission level and certificate.
' Other methods format case numbers, color tree cells, import a bank lookup table into a local Jet
' database, and write Base64 data to disk. The form and the shared hub state (connection,
' settings, permission step) are used by all of them.
Imports System.IO
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports MadMilkman.Ini
Imports DevExpress.XtraExport
Imports DevExpress.Utils.Serializing.Helpers
Imports System.Xml
Imports System.Web
Imports System.Security.Cryptography.X509Certificates
Imports System.Data.OleDb
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraTreeList
Imports CertificateBinding
Namespace CalleRa
Partial Public Class XtraForm1
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Turns a dash-separated case number into a readable description. The input must split into
    ''' exactly five parts, otherwise "" is returned. For example, "1-2-100-05-21" gives the
    ''' new-case text, the traffic suffix and ", 100-05-21".
    ''' </summary>
    Public Function GetNetMTikTeur(ByVal TikNum As String) As String
        Dim KodTik

        If TikNum = "" Then
            Return ""
        End If
        ' A limit of -1 keeps every part, so UBound of 4 means exactly five parts.
        KodTik = Split(TikNum, "-", -1, CompareMethod.Text)
        If UBound(KodTik) = 4 Then
            ' Val gives 0 for non-numeric text, so such a first part falls to the old-case branch.
            If Val(KodTik(0)) = 1 Then
                GetNetMTikTeur = "תיק חדש"
                ' A second part other than 1 or 2 adds no suffix.
                If Val(KodTik(1)) = 1 Then GetNetMTikTeur = GetNetMTikTeur & ", תיק בית משפט" Else If Val(KodTik(1)) = 2 Then GetNetMTikTeur = GetNetMTikTeur & ", תיק תעבורה"

                GetNetMTikTeur = GetNetMTikTeur & ", " & KodTik(2) & "-" & KodTik(3) & "-" & KodTik(4)
            Else
                GetNetMTikTeur = "תיק ישן"
                ' Parts 1 and 2 are ids looked up in the previous-court and previous-case-type
                ' tables. Convert.ToInt16 throws if either part is not a number that fits Int16.
                GetNetMTikTeur = GetNetMTikTeur & ", " & CourtDocumentHub.LookupValueById("rt_PreviousCourt", Convert.ToInt16(KodTik(1)), "RowKey", "Value", False)
                GetNetMTikTeur = GetNetMTikTeur & ", " & CourtDocumentHub.LookupValueById("rt_PreviousCaseType", Convert.ToInt16(KodTik(2)), "RowKey", "Value", False)
                GetNetMTikTeur = GetNetMTikTeur & ", " & KodTik(3) & "-" & KodTik(4)

            End If

        Else
            Return ""
        End If


    End Function

    ''' <summary>
    ''' Styles only the SittingPhase column. A value of 1 shows blue and bold, and anything else
    ''' shows black and regular. Convert.ToInt32 of Nothing gives 0, so a missing value takes the
    ''' black style.
    ''' </summary>
    Private Sub ColorSittingPhaseCell(sender As Object, e As GetCustomNodeCellStyleEventArgs) Handles TreeList1.GetCustomNodeCellStyle
        If e.Column.FieldName = "SittingPhase" Then
            If Convert.ToInt32(e.Node.GetValue("SittingPhase")) = 1 Then
                e.Appearance.ForeColor = Color.Blue
                e.Appearance.FontStyleDelta = System.Drawing.FontStyle.Bold
            Else
                e.Appearance.ForeColor = Color.Black
                e.Appearance.FontStyleDelta = System.Drawing.FontStyle.Regular
            End If

        End If
    End Sub


    ''' <summary>
    ''' Reads the focused row handle rather than the clicked one. Negative handles, such as group
    ''' rows, are skipped so that InitTree gets only a real case identifier.
    ''' </summary>
    Private Sub OnGridRowClick(sender As Object, e As RowClickEventArgs) Handles GridView1.RowClick
        Try

            Dim irow As Integer
            irow = GridView1.FocusedRowHandle
            If irow >= 0 Then
                InitTree(GridView1.GetRowCellValue(irow, "CaseDisplayIdentifier"), False)
            End If
        Catch ex As Exception
            CourtDocumentHub.LogError(ex, "")
        End Try

    End Sub

    ''' <summary>
    ''' Column 3 of the focused node is treated as the PDF file path.
    ''' </summary>
    Private Sub OnTreeListFocusedNodeChanged(sender As Object, e As FocusedNodeChangedEventArgs) Handles TreeList1.FocusedNodeChanged
        Try

            Dim ds = TreeList1.GetDataRecordByNode(e.Node)

            ' When a value is present, the file is loaded fitted to the page width and the node's
            ' selected image becomes index 2. Otherwise the viewer is cleared, so a node without a
            ' file never shows the previous document.
            If Not e.Node.GetValue(3) = Nothing Then
                PdfViewer1.ZoomMode = DevExpress.XtraPdfViewer.PdfZoomMode.FitToWidth
                PdfViewer1.LoadDocument(e.Node.GetValue(3).ToString)
                e.Node.SelectImageIndex = 2
            Else
                PdfViewer1.DocumentFilePath = Nothing
            End If


        Catch ex As Exception
            CourtDocumentHub.LogError(ex, "")
        End Try
    End Sub

    Private Sub XtraForm1_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        ' The shared connection is closed before Application.Exit, which ends the whole application,
        ' not only this form; it runs once the form has closed, so Exit does not close it again.
        CourtDocumentHub.CloseObject(CourtDocumentHub.NetDataConnection)
        Application.Exit()
    End Sub

    ''' <summary>
    ''' Downloads the dt_Bank system table through the certificate web service and rebuilds it in
    ''' MSYS.mdb in the application directory. Each step exits with a message box if it fails.
    ''' </summary>
    Private Sub ImportBankTable(sender As Object, e As EventArgs)
        Dim Result As String
        Dim CertFile As String
        Dim RequestXml As String
        Dim succeeded As Boolean
        Dim TableName As String
        Dim ws As WSObj
        Dim ErrorText As String
        Dim ds As DataSet
        Dim dtSource As DataTable
        Dim dtTarget As DataTable
        Dim i As Integer
        Dim dv As DataView
        Dim msg As String
        Dim FieldList As String
        Dim ValueList As String
        Dim ColName As String
        Dim ConnStr As String
        Dim conn As OleDbConnection
        Dim InsertCmd As OleDbCommand
        Dim cmd As OleDbCommand

        ' All three smart-card settings must be set before a WSObj is built.
        If CourtDocumentHub.SmartCardSerial = "" Or CourtDocumentHub.SmartCardPin = "" Or CourtDocumentHub.CertificateSerialNumber = "" Then
            MessageBox.Show("לא מוגדרים פרטי כרטיס חכם, תעודת זהות וססמא")
            Exit Sub
        End If
        ws = New WSObj(CourtDocumentHub.SmartCardSerial, CourtDocumentHub.SmartCardPin, CourtDocumentHub.CertificateSerialNumber)
        ErrorText = ""
        If Not ws.IsGoodCert(ErrorText) Then
            MessageBox.Show(ErrorText)
            Exit Sub
        End If

        TableName = "dt_Bank"
        RequestXml = "<?xml version=""1.0"" encoding=""utf-8""?>"
        RequestXml &= "<SystemTableRequest>"
        RequestXml &= "<RequestHeader>"
        RequestXml &= "<RequestId>1</RequestId>"
        RequestXml &= "<UserType>תז</UserType>"
        RequestXml &= "<UserId>" & CourtDocumentHub.UserId & "</UserId>"
        RequestXml &= "</RequestHeader>"
        RequestXml &= "<RequestData>"
        RequestXml = RequestXml & "<TableName>" & TableName & "</TableName>"
        RequestXml &= "</RequestData>"
        RequestXml &= "</SystemTableRequest>"
        CertFile = "F:\anafa32\012345678.cer"
        Result = ws.WSGetSystemTable(CertFile, RequestXml, succeeded)
        ' succeeded is set True when the call succeeded; otherwise Result holds the error text.
        If Not succeeded Then
            MessageBox.Show(Result)
            Exit Sub
        End If
        ' Backslashes in the reply become forward slashes before XML parsing.
        Result = Replace(Result, "\", "/")

        ds = New DataSet()
        Dim reader As New XmlTextReader(New StringReader(Result))
        ' DTD processing is prohibited, so the reply is read as plain XML data.
        reader.DtdProcessing = DtdProcessing.Prohibit
        ds.ReadXml(reader)
        dtSource = New DataTable()
        dtSource = ds.Tables(0)
        ' Clone copies only the schema. RowKey is retyped to Integer and every other column to
        ' String, and Load then converts the source values into those types.
        dtTarget = dtSource.Clone()
        For i = 0 To dtTarget.Columns.Count - 1
            Select Case UCase(dtTarget.Columns(i).ColumnName)
                Case UCase("RowKey")
                    dtTarget.Columns("RowKey").DataType = GetType(Integer)
                Case Else
                    dtTarget.Columns(i).DataType = GetType(String)
            End Select
        Next
        dtTarget.Load(dtSource.CreateDataReader())
        dv = dtTarget.DefaultView
        dtTarget = dv.ToTable()
        ' The sort is set on the view of the table loaded above, and the insert loop reads through
        ' this view. Rows are therefore written in ascending RowKey order.
        dv.Sort = "RowKey ASC"

        msg = ""
        FieldList = ""
        ValueList = ""
        ColName = ""
        ConnStr = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & CourtDocumentHub.AppDirectory & "\MSYS.mdb;Jet OLEDB:Database Password=<DB_PASSWORD>;"
        conn = New OleDbConnection(ConnStr)
        InsertCmd = New OleDbCommand()
        conn.Open()
        If conn.State = ConnectionState.Open Then
            cmd = New OleDbCommand()
            cmd.Connection = conn
            ' Drop, create and delete each swallow their errors, so a missing or already existing
            ' table does not stop the import. The new table starts with only the PrimeID
            ' autonumber key.
            Try
                cmd.CommandText = "DROP TABLE " & TableName
                cmd.ExecuteNonQuery()
            Catch ex As Exception
            End Try
            Try
                cmd.CommandText = "CREATE TABLE [" & TableName & "] (PrimeID COUNTER PRIMARY KEY)"
                cmd.ExecuteNonQuery()
            Catch ex As Exception
            End Try
            Try
                cmd.CommandText = "DELETE * FROM [" & TableName & "]"
                cmd.ExecuteNonQuery()
            Catch ex As Exception
            End Try
            ' Each source column becomes a table column and an insert parameter, added in the same
            ' order. OleDb binds parameters by position, so FieldList, ValueList and the parameter
            ' collection must stay aligned.
            For i = 0 To dtTarget.Columns.Count - 1
                ColName = dtTarget.Columns(i).ColumnName
                Select Case UCase(ColName)
                    Case UCase("RowKey")
                        ' RowKey becomes a required Long. All other columns become Text(120).
                        cmd.CommandText = "ALTER TABLE [" & TableName & "] ADD COLUMN [" & ColName & "] Long NOT NULL"
                        InsertCmd.Parameters.Add("@" & ColName, OleDbType.Integer).Value = 0
                    Case Else
                        cmd.CommandText = "ALTER TABLE [" & TableName & "] ADD COLUMN [" & ColName & "] Text(120)"
                        InsertCmd.Parameters.Add("@" & ColName, OleDbType.VarChar).Value = ""
                End Select
                cmd.ExecuteNonQuery()
                FieldList = FieldList & IIf(FieldList <> "", ",", "") & "[" & ColName & "]"
                ValueList = ValueList & IIf(ValueList <> "", ",", "") & "@" & ColName
            Next
            cmd.Connection.Close()
        End If

        InsertCmd.CommandType = CommandType.Text
        InsertCmd.Connection = conn
        ' The connection was closed after the schema changes, so it is opened again for the
        ' inserts.
        conn.Open()
        InsertCmd.CommandText = "insert into [" & TableName & "] (" & FieldList & ") Values (" & ValueList & ")"
        Try
            For Each drv As DataRowView In dv
                For Each prm As Object In InsertCmd.Parameters
                    ' Removing the leading "@" from each parameter name gives the column name. For
                    ' example, "@RowKey" reads drv.Row("RowKey").
                    prm.Value = drv.Row(Mid(prm.parameterName, 2))
                Next
                InsertCmd.ExecuteNonQuery()
            Next
        Finally
            conn.Close()
        End Try
        MessageBox.Show(msg)
    End Sub

    ''' <summary>
    ''' Runs the update over all cases. It stops when there is no internet access, when CurrentStep
    ''' is 1 (view-only), or when the certificate cannot be initialized.
    ''' </summary>
    Private Sub UpdateAllCases(ByVal sender As Object, ByVal e As EventArgs) Handles Button9.Click
        Dim ErrorText = ""
        If CourtDocumentHub.HasInternetAccess = False Then
            MessageBox.Show("לא ניתן להתחבר למערכת נט המשפט, בעיית אינטרנט או הרשאות")
            Exit Sub
        Else
            If CourtDocumentHub.CurrentStep = 1 Then
                MessageBox.Show("הינך מוגבל לצפיה בלבד, להרחבת ההרשאות נא פנה להוצאה")
                Exit Sub
            End If
            If Not CertificateHelper.TryInitializeCertificate(ErrorText) Then
                MessageBox.Show(ErrorText)
                Exit Sub
            End If
            ' The state of CheckBox1 is stored in the settings under the upper-cased application
            ' name before the run starts.
            SaveSetting(UCase("Bingo32"), "General", "DontImportClose", CheckBox1.Checked.ToString)
            ProcessAllCases(False)
            ' Button9 is enabled again once ProcessAllCases returns.
            Button9.Enabled = True
        End If


    End Sub

    ''' <summary>
    ''' Updates only the first selected grid row with a non-negative handle, because of the Exit For
    ''' below.
    ''' </summary>
    Private Sub UpdateCurrentCase(sender As Object, e As EventArgs) Handles Button8.Click
        Dim CaseDisplayIdentifier = ""

        If Not CourtDocumentHub.HasInternetAccess Then
            MessageBox.Show("לא ניתן להתחבר למערכת נט המשפט, בעיית אינטרנט או הרשאות")
            Exit Sub
        End If
        If CourtDocumentHub.CurrentStep = 1 Then
            MessageBox.Show("הינך מוגבל לצפיה בלבד, להרחבת ההרשאות נא פנה להוצאה")
            Exit Sub
        End If

        Dim ActiveView As GridView = CType(GridControl1.FocusedView, GridView)
        Dim idx = ActiveView.DataRowCount

        ' At step 2, the button is refused when the grid holds more than 10 rows. At step 1, it
        ' was already refused above.
        If idx > 10 And CourtDocumentHub.CurrentStep = 2 Then
            MessageBox.Show("הינך מוגבל ל- 10 תיקים בלבד, להרחבת ההרשאות נא פנה להוצאה")

            Exit Sub
        End If
        If idx = 0 Then
            MessageBox.Show("לפני עדכון נתונים יש להוסיף מספר תיק למערכת")
            Exit Sub
        End If
        Dim msg = ""
        Button8.Enabled = False
        Dim overwritecase = ChkOverwrite.Checked
        For Each i As Integer In ActiveView.GetSelectedRows
            If i >= 0 Then
                CaseDisplayIdentifier = ActiveView.GetRowCellValue(i, "CaseDisplayIdentifier").ToString
                Try
                    ' The option checkboxes are disabled while the worker runs, so the options
                    ' cannot change partway through the update.
                    chkDontShowClose.Enabled = False
                    ChkOverwrite.Enabled = False
                    CheckBox1.Enabled = False
                    Dim args As New CourtDocumentHub.CaseDocumentInfo  'User-Defined class instance
                    args.CaseDisplayIdentifier = CaseDisplayIdentifier
                    args.OverwriteExisting = overwritecase
                    ' The worker runs asynchronously, but this loop waits for it. DoEvents keeps
                    ' the form painting and handling worker events until IsBusy turns False.
                    bgWorker.RunWorkerAsync(args)
                    While bgWorker.IsBusy
                        System.Windows.Forms.Application.DoEvents()
                    End While
                    chkDontShowClose.Enabled = True
                    ChkOverwrite.Enabled = True
                    CheckBox1.Enabled = True
                    ' After the update, the data source is refilled and the grid refreshed. The
                    ' progress bar is reset and the processed row is focused again.
                    SqlDataSource1.Fill()
                    GridControl1.RefreshDataSource()
                    GridView1.RefreshData()
                    ProgressBar2.Value = 0
                    ProgressBar2.Maximum = 0
                    ProgressBar2.PerformStep()
                    ActiveView.FocusedRowHandle = i
                Catch ex As Exception
                    CourtDocumentHub.LogError(ex, "")
                End Try
                Exit For
            End If
        Next

        ' The button and checkboxes are enabled again after the loop ends, whether or not a row
        ' was processed.
        Button8.Enabled = True
        ChkOverwrite.Enabled = True
        CheckBox1.Enabled = True


    End Sub

    ''' <summary>
    ''' Decodes Data and writes it as a new file named Name inside the Path directory, creating the
    ''' directory if needed.
    ''' </summary>
    Private Sub SaveBase64File(Path As String, Name As String, Data As String)
        ' Decoding happens outside the Try, so invalid Base64 throws to the caller instead of
        ' being logged.
        Dim b() As Byte = Convert.FromBase64String(Data)
        Try
            If Not (System.IO.Directory.Exists(Path)) Then
                System.IO.Directory.CreateDirectory(Path)
            End If
            While System.IO.File.Exists(Path & "\" & Name)
                ' While the name already exists, "2." plus its last three characters is appended.
                ' Example: "doc.pdf" becomes "doc.pdf2.pdf", then "doc.pdf2.pdf2.pdf".
                Name = Name & "2." & Strings.Right(Name, 3)
            End While

            ' CreateNew fails if the file exists, and the renaming loop above makes sure it does
            ' not.
            Dim upstream As FileStream = New FileStream(Path & "\" & Name, FileMode.CreateNew)
            upstream.Write(b, 0, b.Length)
            upstream.Close()
        Catch ex As Exception
            CourtDocumentHub.LogError(ex, "")

        End Try
    End Sub
End Class
End Namespace
