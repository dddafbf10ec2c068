' Manages the main form's case grid and its background document downloads. At load, the form
' rewrites the "netdata" connection strings in the exe config and saves them before
' InitializeComponent runs. It then restores user options from the BINGO32 registry settings and
' binds the CaseIdentification table to GridControl1 through an OleDb adapter, whose update
' command writes grid edits back. Each asynchronous document request is added to _pendingDocuments
' with a completion handler attached. When its reply arrives, the reply is processed, the request
' is removed and disposed, and once the list empties, memory is trimmed and the status labels
' record when the update finished.
Imports System.Configuration
Imports System.Data.OleDb
Imports System.IO
Imports CalleRa.Document
Imports DevExpress.XtraEditors.Repository
Imports CertificateBinding

Namespace CalleRa
Partial Public Class XtraForm1
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Win32 call used by ReleaseMemory; passing -1 for both sizes asks Windows to trim the process
    ''' working set as far as possible.
    ''' </summary>
    Private Declare Function SetProcessWorkingSetSize Lib "kernel32.dll" (ByVal hProcess As IntPtr, ByVal dwMinimumWorkingSetSize As Int32, ByVal dwMaximumWorkingSetSize As Int32) As Int32


    ''' <summary>
    ''' Creates the pending list lazily, because UntrackDocument sets it back to Nothing each time
    ''' the last request finishes.
    ''' </summary>
    Private Sub TrackDocument(ByVal doc As DocumentSI)
        If _pendingDocuments Is Nothing Then
            _pendingDocuments = New List(Of DocumentSI)
        End If
        _pendingDocuments.Add(doc)
        AddHandler doc.GetDocumentCompleted, AddressOf HandleGetDocumentCompleted
    End Sub

    Friend Sub ReleaseMemory()
        Try
            ' Collecting and running finalizers first frees managed objects, so the working-set
            ' trim that follows can release their pages.
            GC.Collect()
            GC.WaitForPendingFinalizers()
            If Environment.OSVersion.Platform = PlatformID.Win32NT Then
                Call SetProcessWorkingSetSize(Process.GetCurrentProcess().Handle, -1, -1)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, " ReleaseMemory ")
        End Try
    End Sub

    Private Sub DoNothing()
    End Sub

    ''' <summary>
    ''' ByRef clears the caller's variable, but only when the caller passes a variable;
    ''' HandleGetDocumentCompleted passes a cast expression, so only a temporary is cleared.
    ''' </summary>
    Private Sub UntrackDocument(ByRef doc As DocumentSI)
        Try
            If _pendingDocuments Is Nothing Then
                Return
            End If
            ' Detaching the handler before Dispose keeps the form from holding a reference to the
            ' disposed service object.
            RemoveHandler doc.GetDocumentCompleted, AddressOf HandleGetDocumentCompleted
            _pendingDocuments.Remove(doc)
            doc.Dispose()
            doc = Nothing
            ' An empty list means every outstanding request of this batch has completed or failed,
            ' so this is where the end-of-update timestamp ("case update finished") is shown.
            If _pendingDocuments.Count = 0 Then
                _pendingDocuments = Nothing
                ReleaseMemory()
                LEntityatWork.Text = "עדכון התיק הסתיים : " & Date.Now
                LEntityatWork.Refresh()
                LMsg.Text = ""
                LMsg.Refresh()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs once per request started by WSGetDocumentRequestAsync; UserState is the DocParam passed
    ''' there as GetDocumentAsync's state argument.
    ''' </summary>
    Private Sub HandleGetDocumentCompleted(ByVal sender As Object, ByVal e As GetDocumentCompletedEventArgs)
        Dim dp As DocParam = CType(e.UserState, DocParam)
        ' Only a reply with no error that was not cancelled is processed; anything else is logged
        ' against the document's retDocID.
        If e.Error Is Nothing AndAlso Not e.Cancelled Then
            dp.FileContent = e.Result
            ProccessDocumentXML(dp.FileContent, dp.XmlFilesPath, dp.mRequestID, dp.mImportID, dp.mCaseDisplayIdentifier, dp.retDocID, dp.IsOverwrite, dp.TblID, dp.TikDocsDir, dp.DocErr, bgWorker, Nothing)
        Else
            CourtDocumentHub.LogError(e.Error, "HandleGetDocumentCompleted : " & dp.retDocID)
        End If
        ' Runs on success and failure alike, so every completed request leaves the pending list.
        UntrackDocument(CType(sender, DocumentSI))
    End Sub

    ''' <summary>
    ''' IsPassed reports only whether the request was sent, not whether the document arrived; the
    ''' result is handled later in HandleGetDocumentCompleted.
    ''' </summary>
    Public Sub WSGetDocumentRequestAsync(ByVal dp As DocParam, ByVal mRequest As String, ByRef IsPassed As Boolean)
        Try
            ' Without an active client certificate, no request is made and IsPassed is False.
            If CertificateHelper.ActiveCertificate IsNot Nothing Then
                Dim docService = New DocumentSI()
                ' Tracked before the call starts, so the completion handler is attached and the
                ' request counts as pending even if it completes quickly.
                TrackDocument(docService)
                docService.ClientCertificates.Add(CertificateHelper.ActiveCertificate)
                Try
                    ' Timeout is in milliseconds: 1000000 ms is about 16.7 minutes.
                    docService.Timeout = 1000000
                    docService.EnableDecompression = True
                    docService.GetDocumentAsync(mRequest, dp)
                    IsPassed = True
                Catch ex As Exception
                    CourtDocumentHub.LogError(ex, "WSGetDocumentRequestAsync : Line : 354 " & mRequest)
                    ' A request that failed to start never raises its completion event, so it is
                    ' removed here to keep the pending count accurate.
                    UntrackDocument(docService)
                    IsPassed = False
                End Try
            Else
                IsPassed = False
            End If
        Catch ex As Exception
            CourtDocumentHub.LogError(ex, "")
            IsPassed = False
        End Try
    End Sub


    Private Sub LoadAppSettings(sender As Object, e As EventArgs) Handles MyBase.Load

        ' The connection strings must be rewritten and saved before InitializeComponent, because
        ' designer-created components read the "netdata" connection while being built.
        Dim myCfg = ConfigurationManager.OpenExeConfiguration(System.Configuration.ConfigurationUserLevel.None)

        Dim fi = New FileInfo(Application.ExecutablePath)
        Dim AppPath As String = fi.DirectoryName
        ' In debug mode, both "netdata" and "netdata1" are pointed at the client's database;
        ' otherwise only "netdata" is rewritten. SQL Server gets a built string and the SqlClient
        ' provider; otherwise an Access MDB file in AppDirectory is used with an empty provider
        ' name.
        If CourtDocumentHub.IsDebugMode Then
            CourtDocumentHub.AppDirectory = "F:\VS2019P\CalleRaSln\Clients\" & CourtDocumentHub.ClientId
            If CourtDocumentHub.UseSqlServer Then
                myCfg.ConnectionStrings.ConnectionStrings("netdata").ConnectionString = CourtDocumentHub.BuildSqlServerDataSourceString("NETDATA")
                myCfg.ConnectionStrings.ConnectionStrings("netdata").ProviderName = "System.Data.SqlClient"
            Else
                myCfg.ConnectionStrings.ConnectionStrings("netdata").ConnectionString = "XpoProvider=MSAccess;Provider=Microsoft.Jet.OLEDB.4.0;Mode=Share Deny None;data source=" & CourtDocumentHub.AppDirectory & "\NETDATA.MDB;user id=;password=;"
                myCfg.ConnectionStrings.ConnectionStrings("netdata").ProviderName = ""
            End If
            If CourtDocumentHub.UseSqlServer Then
                myCfg.ConnectionStrings.ConnectionStrings("netdata1").ConnectionString = CourtDocumentHub.BuildSqlServerDataSourceString("NETDATA")
                myCfg.ConnectionStrings.ConnectionStrings("netdata1").ProviderName = "System.Data.SqlClient"
            Else
                myCfg.ConnectionStrings.ConnectionStrings("netdata1").ConnectionString = "XpoProvider=MSAccess;Provider=Microsoft.Jet.OLEDB.4.0;Mode=Share Deny None;data source=" & CourtDocumentHub.AppDirectory & "\NETDATA.MDB;user id=;password=;"
                myCfg.ConnectionStrings.ConnectionStrings("netdata1").ProviderName = ""
            End If
        Else
            If CourtDocumentHub.UseSqlServer Then
                myCfg.ConnectionStrings.ConnectionStrings("netdata").ConnectionString = CourtDocumentHub.BuildSqlServerDataSourceString("NETDATA")
                myCfg.ConnectionStrings.ConnectionStrings("netdata").ProviderName = "System.Data.SqlClient"
            Else
                myCfg.ConnectionStrings.ConnectionStrings("netdata").ConnectionString = "XpoProvider=MSAccess;Provider=Microsoft.Jet.OLEDB.4.0;Mode=Share Deny None;data source=" & CourtDocumentHub.AppDirectory & "\NETDATA.MDB;user id=;password=;"
                myCfg.ConnectionStrings.ConnectionStrings("netdata").ProviderName = ""
            End If
        End If
        ' The second assignment ORs in TLS 1.1, so both TLS 1.2 and 1.1 end up enabled.
        System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12
        System.Net.ServicePointManager.SecurityProtocol = System.Net.ServicePointManager.SecurityProtocol Or System.Net.SecurityProtocolType.Tls11

        ' RefreshSection makes ConfigurationManager discard its cached section, so later reads see
        ' the strings just saved.
        myCfg.Save(ConfigurationSaveMode.Modified)
        ConfigurationManager.RefreshSection("connectionStrings")
        InitializeComponent()

        ' The version label's text and colours follow CurrentStep; a value of 0 or anything
        ' outside 1 to 4 leaves the designer's label unchanged.
        Select Case CourtDocumentHub.CurrentStep
            Case 0
            Case 1
                LVersion.ForeColor = Color.Green
                LVersion.BackColor = Color.Honeydew
                LVersion.Text = "CalleRa Viewer Ver : " & Application.ProductVersion
            Case 2
                LVersion.ForeColor = Color.Red
                LVersion.Text = "CalleRa Trial Ver : " & Application.ProductVersion
            Case 3
                LVersion.ForeColor = Color.BlueViolet
                LVersion.Text = "CalleRa Standard Ver : " & Application.ProductVersion
            Case 4
                LVersion.ForeColor = Color.RoyalBlue
                LVersion.BackColor = Color.Yellow
                LVersion.Text = "CalleRa Proffesional Ver : " & Application.ProductVersion
        End Select


        ' Display and value members are the same column, so the grid stores the status text
        ' itself, "פתוח" (open) or "סגור" (closed); the Standard edit style also lets the user
        ' type a value.
        Dim lookUpEdit = New RepositoryItemLookUpEdit()
        lookUpEdit.DataSource = BuildStatusTable()
        lookUpEdit.DisplayMember = "CaseStatusName"
        lookUpEdit.ValueMember = "CaseStatusName"
        lookUpEdit.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.Standard
        GridView1.Columns("CaseStatusName").ColumnEdit = lookUpEdit
        GridControl1.RepositoryItems.Add(lookUpEdit)
        lookUpEdit.PopulateColumns()
        Dim columnsLookUpEdit = lookUpEdit.Columns
        columnsLookUpEdit("CaseStatusName").Caption = "מצב התיק"

        LClient.Text = CourtDocumentHub.ClientId
        LClientName.Text = CourtDocumentHub.ClientName

        ' Settings come from the Visual Basic registry store under the upper-cased app name
        ' "BINGO32"; the stored password is decoded with UnprotectSetting before use.
        CourtDocumentHub.UserId = GetSetting(UCase("Bingo32"), "General", "GlobUserID", "")
        CourtDocumentHub.SmartCardPin = CourtDocumentHub.UnprotectSetting(GetSetting(UCase("Bingo32"), "General", "GlobPassword", ""))
        CourtDocumentHub.CertificateSerialNumber = GetSetting(UCase("Bingo32"), "General", "GlobSerialNumber", "")

        CourtDocumentHub.NetMListFolder = GetSetting(UCase("Bingo32"), "General", "NetMListDir", "")
        CourtDocumentHub.CertificateFilePath = GetSetting(UCase("Bingo32"), "General", "CertificateFileName", "")

        Dim StrGlobDontImportClose As String = GetSetting(UCase("Bingo32"), "General", "DontImportClose", "")
        ' A stored value that does not parse as a Boolean, including the empty default, leaves the
        ' box unchecked. Setting Checked fires CheckedChanged when the value changes, so this can
        ' already reload the grid through SaveDontShowCloseSetting.
        If Boolean.TryParse(StrGlobDontImportClose, False) Then
            CheckBox1.Checked = Convert.ToBoolean(GetSetting(UCase("Bingo32"), "General", "DontImportClose", ""))
        Else
            CheckBox1.Checked = False
        End If

        Dim DontShowClose = GetSetting(UCase("Bingo32"), "General", "DontShowClose", "")
        If Boolean.TryParse(DontShowClose, False) Then
            chkDontShowClose.Checked = Convert.ToBoolean(GetSetting(UCase("Bingo32"), "General", "DontShowClose", ""))
        Else
            chkDontShowClose.Checked = False
        End If

        Dim StrDoPeriod = GetSetting(UCase("Bingo32"), "General", "DoPeriod", "")
        ' Checking ChkPeriod here also fires SavePeriodSetting, which enables tmrRounds.
        If Boolean.TryParse(StrDoPeriod, False) Then
            ChkPeriod.Checked = Convert.ToBoolean(GetSetting(UCase("Bingo32"), "General", "DoPeriod", ""))
        Else
            ChkPeriod.Checked = False
        End If

        LoadCaseGrid()
        CourtDocumentHub.LoadLookupTablesFromXml()

        Dim dictionaryCaseTypes = New Dictionary(Of Short, String)()
        dictionaryCaseTypes.Add(1, "תיק בית משפט")
        dictionaryCaseTypes.Add(2, "תיק תעבורה")

        CourtDocumentHub.LoadLookupTablesFromXml()
        ' Adds an unbound integer column pinned to the first position; it cannot be sorted.
        Dim gridColumn = GridView1.Columns.AddVisible("סדורי")
        gridColumn.UnboundType = DevExpress.Data.UnboundColumnType.Integer
        gridColumn.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.False
        gridColumn.Width = 40
        gridColumn.MinWidth = 40
        gridColumn.VisibleIndex = 0
        gridColumn.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        btnProgramer.Visible = CourtDocumentHub.IsDebugMode
        ' The setting is in minutes and may be fractional: empty gives the default of 900000 ms
        ' (15 minutes), and "2.5" gives 2.5 × 60000 = 150000 ms.
        Dim roundPeriodInMinute = GetSetting(UCase("Bingo32"), "General", "RoundPeriodInMinute", "")
        If roundPeriodInMinute = "" Then
            tmrRounds.Interval = 900000
        Else
            tmrRounds.Interval = Convert.ToInt32(Convert.ToDouble(roundPeriodInMinute) * 60000)
        End If
        ' 1901-01-01 is the value meaning no sync time is known; in that case the stored UDT
        ' setting is shown instead.
        If CourtDocumentHub.LastSyncTime <> DateSerial(1901, 1, 1) Then
            LValidLicense.Text = LValidLicense.Text & " " & Format(CourtDocumentHub.LastSyncTime, "dd-MM-yyyy")
        Else
            LValidLicense.Text = LValidLicense.Text & " " & GetSetting(UCase("Bingo32"), "General", "UDT", "")
        End If
        LValidLicense.Refresh()
        If CourtDocumentHub.ClientId = "84475" Or Debugger.IsAttached Then
            btnDocsPad.Visible = True
        Else
            btnDocsPad.Visible = False
        End If
    End Sub
    Private Sub CheckVersionExpiry()

        Dim versionText As String
        Dim amachasot() As String
        Dim VersionExpired As Date
        VersionExpired = DateSerial(1901, 1, 1)

        versionText = Application.ProductVersion
        amachasot = Split(versionText, ".", -1, CompareMethod.Text)
        If UBound(amachasot) > 2 Then
            VersionExpired = DateSerial(2000 + CInt(amachasot(0)), CInt(amachasot(1)), CInt(amachasot(2)))
        End If

        ' When the required minimum date is later than this build's date, the version label blinks
        ' once per second.
        If CourtDocumentHub.MinimumDate > VersionExpired Then
            Try
                AddHandler tmrTimer.Tick, AddressOf BlinkVersionLabel
            Catch ex As Exception

            End Try
            ' Resetting the counter gives each start a full 30 ticks, about 30 seconds.
            _blinkCount = 0
            tmrTimer.Interval = 1000
            tmrTimer.Enabled = True
            tmrTimer.Start()

        End If
    End Sub

    Private Sub BlinkVersionLabel(sender As Object, e As EventArgs)
        ' The first tick saves the original label text in Tag, so it can be restored after the
        ' warning ("a newer version exists - please update").
        If LVersion.Tag = "" Then
            LVersion.Tag = LVersion.Text
        End If
        If LVersion.BackColor = Color.Red Then
            LVersion.BackColor = Color.Transparent
        Else
            LVersion.BackColor = Color.Red
        End If
        LVersion.Text = "קיימת גרסה מעדכנת - נא לעדכן"
        _blinkCount += 1

        ' After 30 ticks, the timer stops and the saved text returns.
        If _blinkCount >= 30 Then
            tmrTimer.Stop()
            LVersion.Text = LVersion.Tag
            LVersion.Refresh()
        End If
    End Sub


    Private Function BuildStatusTable() As DataTable
        Dim table = New DataTable()
        table.Columns.Add("CaseStatusName", GetType(String))
        table.Rows.Add("פתוח")
        table.Rows.Add("סגור")
        Return table
    End Function

    ''' <summary>
    ''' Also runs when btnRefresh is clicked. It requires a working NetData connection and otherwise
    ''' shows "no database connectivity". It must run before SaveCaseRow, because it creates the
    ''' update command that SaveCaseRow fills in.
    ''' </summary>
    Friend Sub LoadCaseGrid() Handles btnRefresh.Click
        If Not CourtDocumentHub.EnsureNetDataConnection() Then
            MessageBox.Show("אין קישוריות לבסיס הנתונים")
            Return
        End If
        ' The grid is detached first, so it is not bound to the dataset while the dataset is
        ' cleared and refilled.
        GridControl1.DataSource = Nothing

        Try
            Dim TempString As String = ""

            'Command and assign connection and SQL statement to command object.
            Dim cmd As New OleDbCommand

            cmd.CommandType = CommandType.Text
            cmd.Connection = CourtDocumentHub.NetDataConnection

            ' With "don't show closed" checked, closed cases are excluded and the list is sorted
            ' oldest import first; otherwise every case is listed, newest import first.
            If chkDontShowClose.Checked Then
                cmd.CommandText = "SELECT * FROM [CaseIdentification] WHERE [CaseStatusName]<>'סגור' ORDER BY [LastImport]"
            Else
                cmd.CommandText = "SELECT * FROM [CaseIdentification] ORDER BY [LastImport] Desc"
            End If

            cmd.ExecuteNonQuery()

            _oleDbAdapter.SelectCommand = cmd

            ' Clearing first keeps rows from an earlier load from being kept alongside the new
            ' ones.
            _caseDataSet.Clear()
            _oleDbAdapter.Fill(_caseDataSet, "CaseIdentification")

            _oleDbCommand = New OleDbCommand

            _oleDbCommand.CommandType = CommandType.Text
            _oleDbCommand.Connection = CourtDocumentHub.NetDataConnection

            ' OleDb binds "?" markers by position, so the parameters must be added in the order
            ' status, stop flag, identifier; their names serve only for lookup in SaveCaseRow.
            _oleDbCommand.CommandText = "UPDATE CaseIdentification SET CaseStatusName =?, StopImport =? WHERE CaseDisplayIdentifier =?"

            _oleDbCommand.Parameters.Add("@CaseStatusName", OleDbType.VarChar)
            _oleDbCommand.Parameters.Add("@StopImport", OleDbType.Boolean)
            _oleDbCommand.Parameters.Add("@CaseDisplayIdentifier", OleDbType.VarChar)

            _oleDbAdapter.UpdateCommand = _oleDbCommand

            GridControl1.DataSource = _caseDataSet.Tables(0)

            GridView1.RefreshData()
        Catch ex As Exception
            CourtDocumentHub.LogError(ex, "")
        End Try

    End Sub

    ''' <summary>
    ''' Fires after a grid row is committed. The parameters are filled from that row's cells, and
    ''' then the adapter runs the update command for the modified rows.
    ''' </summary>
    Private Sub SaveCaseRow(sender As Object, e As DevExpress.XtraGrid.Views.Base.RowObjectEventArgs) Handles GridView1.RowUpdated
        Try
            _oleDbCommand.Parameters("@CaseStatusName").Value = GridView1.GetRowCellValue(e.RowHandle, "CaseStatusName")
            _oleDbCommand.Parameters("@StopImport").Value = GridView1.GetRowCellValue(e.RowHandle, "StopImport")
            _oleDbCommand.Parameters("@CaseDisplayIdentifier").Value = GridView1.GetRowCellValue(e.RowHandle, "CaseDisplayIdentifier")
            _oleDbAdapter.Update(_caseDataSet, "CaseIdentification")
        Catch ex As Exception
            CourtDocumentHub.LogError(ex, "")
        End Try
    End Sub

    Private Sub SavePeriodSetting(sender As Object, e As EventArgs) Handles ChkPeriod.CheckedChanged
        ' Turns the periodic rounds timer on or off at once and remembers the choice for the next
        ' start.
        tmrRounds.Enabled = ChkPeriod.Checked
        SaveSetting(UCase("Bingo32"), "General", "DoPeriod", ChkPeriod.Checked.ToString)
    End Sub

    Private Sub SaveDontShowCloseSetting(sender As Object, e As EventArgs) Handles chkDontShowClose.CheckedChanged
        SaveSetting(UCase("Bingo32"), "General", "DontShowClose", chkDontShowClose.Checked.ToString)
        ' The grid is reloaded so the closed-case filter takes effect immediately.
        LoadCaseGrid()
    End Sub

    ''' <summary>
    ''' Loads the same case query through the DevExpress SqlDataSource using the "netdata"
    ''' connection, which LoadAppSettings rewrote at startup.
    ''' </summary>
    Private Sub RefreshSqlGrid()
        Try
            Me.SqlDataSource1.ConnectionName = "netdata"
            Dim sQuery As String
            If chkDontShowClose.Checked Then
                sQuery = "SELECT * FROM [CaseIdentification] WHERE [CaseStatusName]<>'סגור' ORDER BY [LastImport]"
            Else
                sQuery = "SELECT * FROM [CaseIdentification] ORDER BY [LastImport] Desc"
            End If
            Dim query = New DevExpress.DataAccess.Sql.CustomSqlQuery With {
              .Name = "CaseIdentification",
              .Sql = sQuery
           }
            ' Clearing the queries first leaves only this one, named after the table, for Fill to
            ' run.
            Me.SqlDataSource1.Queries.Clear()
            Me.SqlDataSource1.Queries.Add(query)
            Me.SqlDataSource1.Fill()

            Me.GridControl1.DataSource = Me.SqlDataSource1
            Me.GridControl1.RefreshDataSource()
            Me.GridView1.RefreshData()
        Catch ex As Exception
            CourtDocumentHub.LogError(ex, "")
        End Try
    End Sub

End Class
End Namespace
