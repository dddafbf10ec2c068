' Imports one table of a court-case XML export into the case database, running inside a
' BackgroundWorker. SaveTableXmlToDatabase maps the table name to a column-type map, a key column
' and a progress message. From that map it builds one parameterised INSERT and, when overwriting
' is allowed, one UPDATE. Each element named after the table becomes a row. A SELECT on the case
' identifier and key decides whether the prepared INSERT or UPDATE runs, with parameter values
' refilled from the element's children. Activity rows are split further per nested Document
' element, and a Data import ends by filling an empty TikName for the case from two party last
' names. All commands share CourtDocumentHub.NetDataConnection and one reader variable, which is
' closed before each new query.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports CertificateBinding

Namespace CalleRa
Partial Public Class XtraForm1
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Returns True once every element has been visited, even if single inserts or updates failed
    ''' and were only logged. Returns False for an unknown table name, an empty type map, a missing
    ''' file, no matching elements, a failed connection check, or any exception caught by the outer
    ''' handler. On cancellation the result is never assigned, so the Boolean default False comes
    ''' back. FileName and TblName are the context text handed to LogError.
    ''' </summary>
    Function SaveTableXmlToDatabase(ByVal mCaseDisplayIdentifier As String, ByVal mRequestID As Long, ByVal mImportID As Long, ByVal FileName As String, ByVal TblName As String, ByVal IsOverwrite As Boolean, ByVal worker As BackgroundWorker, ByVal e As System.ComponentModel.DoWorkEventArgs) As Boolean
        Dim Keys As List(Of String) = Nothing
        ' Maps each column name to its type code. The map is replaced by the table's own map in
        ' the Select below and drives the parameter lists of both commands.
        Dim columnTypes As New Dictionary(Of String, Int32)
        Dim j As Integer
        Dim rowcnt As Integer = 0
        Dim FlagCnt As Integer = 0
        Dim msg As String = ""
        Dim KeyFieldName As String
        Dim DocFieldName As String = ""
        ' Both are Integer, so element text assigned to them goes through Visual Basic's implicit
        ' numeric conversion. Text that is not a number throws, which the outer Catch turns into a
        ' False result for the whole import.
        Dim KeyFieldValue As Integer
        Dim DocFieldValue As Integer
        Dim RowNo As Integer
        Dim OleDbDatareader1 As OleDbDataReader = Nothing
        Try
            ' Cancellation is checked only here, before any work starts; the row loop below never
            ' looks at CancellationPending again.
            If worker.CancellationPending Then
                e.Cancel = True
            Else
                worker.ReportProgress(6, "")

                ' The table name picks the type map, the key column and the progress text. Only
                ' Activity sets DocFieldName, so only its rows are matched on two columns;
                ' Document and Plea both use DocumentID as key. Any other name returns False at
                ' once.
                Select Case TblName
                    Case "Activity"
                        columnTypes = CourtDocumentHub.ActivityTypes
                        KeyFieldName = "SubmissionTaskID"
                        DocFieldName = "SubmissionTaskDocumentID"
                        msg = "מייבא ומעדכן פעילויות לצדדים בתיק"
                    Case "Decision"
                        columnTypes = CourtDocumentHub.DecisionTypes
                        KeyFieldName = "DecisionID"
                        msg = "מייבא ומעדכן החלטות בתיק"
                    Case "Document"
                        columnTypes = CourtDocumentHub.DocumentTypes
                        KeyFieldName = "DocumentID"
                        msg = "מייבא ומעדכן מסמך בתיק"
                    Case "Plea"
                        columnTypes = CourtDocumentHub.PleaTypes
                        KeyFieldName = "DocumentID"
                        msg = "מייבא ומעדכן כתבי טענות בתיק"
                    Case "Data"
                        columnTypes = CourtDocumentHub.DataTypes
                        KeyFieldName = "CasePartyID"
                        msg = "מייבא ומעדכן גורמים בתיק"
                    Case "EntityData"
                        columnTypes = CourtDocumentHub.EntityDataTypes
                        KeyFieldName = "EntityID"
                        msg = "מייבא ומעדכן הליכים בתיק"
                    Case "Sitting"
                        columnTypes = CourtDocumentHub.SittingTypes
                        KeyFieldName = "SittingID"
                        msg = "מייבא ומעדכן מועדי דיונים בתיק"
                    Case "Protocol"
                        columnTypes = CourtDocumentHub.ProtocolTypes
                        KeyFieldName = "ProtocolID"
                        msg = "מייבא ומעדכן פרוטוקולים בתיק"
                    Case Else
                        msg = ""
                        SaveTableXmlToDatabase = False
                        Exit Function
                End Select

                ' An empty type map leaves no columns to write, so the import stops before the
                ' file is read.
                If columnTypes.Count = 0 Then
                    SaveTableXmlToDatabase = False
                    Exit Function
                Else
                    worker.ReportProgress(6, msg)
                    If (Not System.IO.File.Exists(FileName)) Then
                        MessageBox.Show("missing file : " + vbNewLine + FileName)
                        SaveTableXmlToDatabase = False
                        Exit Function
                    Else
                        ' The whole file is loaded into memory at once.
                        Dim xdoc As XDocument = XDocument.Load(FileName)
                        ' Descendants matches elements with the table's name at any depth, and
                        ' each match is treated as one row.
                        Dim ItemQ = xdoc.Descendants(TblName)
                        rowcnt = ItemQ.Count
                        If rowcnt = 0 Then
                            ItemQ = Nothing
                            xdoc = Nothing
                            SaveTableXmlToDatabase = False
                            Exit Function
                        Else
                            Dim doclnk As String = ""
                            Dim Vals As String = ""
                            Dim ParVals As String = ""
                            Dim ParName As String = ""
                            Dim UpdVals As String = ""
                            Dim WhereCondition As String = ""

                            ' Without a usable connection nothing can be written, so the function
                            ' returns False before any command is built.
                            If Not CourtDocumentHub.EnsureNetDataConnection() Then
                                SaveTableXmlToDatabase = False
                                Exit Function
                            End If
                            ' The insert command is built once and reused for every row; only its
                            ' parameter values change between rows.
                            Dim OleDbInsCmd As New OleDbCommand
                            If CourtDocumentHub.NetDataConnection.State = ConnectionState.Open Then
                                ' The four fixed columns come first in both the column list and
                                ' the parameter collection. Under SQL Server the placeholders are
                                ' positional question marks, which OleDb binds by position. So the
                                ' order in which parameters are added must match the order of
                                ' names in Vals and ParVals; otherwise each placeholder is named
                                ' after its column.
                                OleDbInsCmd.Parameters.Add("@CaseDisplayIdentifier", OleDbType.VarChar).Value =
                                                   mCaseDisplayIdentifier
                                ' IIf puts a comma in front only once the list is non-empty. After
                                ' two columns, for example, Vals reads
                                ' [CaseDisplayIdentifier],[RequestID].
                                Vals &= IIf(Vals <> "", ",", "") & "[" & "CaseDisplayIdentifier" & "]"
                                If CourtDocumentHub.UseSqlServer Then
                                    ParVals &= IIf(ParVals <> "", ",", "") & "?"
                                Else
                                    ParVals &= IIf(ParVals <> "", ",", "") & "@" & "CaseDisplayIdentifier"
                                End If

                                OleDbInsCmd.Parameters.Add("@RequestID", OleDbType.Integer).Value =
                                                                                 mRequestID
                                Vals &= IIf(Vals <> "", ",", "") & "[" & "RequestID" & "]"
                                If CourtDocumentHub.UseSqlServer Then
                                    ParVals &= IIf(ParVals <> "", ",", "") & "?"
                                Else
                                    ParVals &= IIf(ParVals <> "", ",", "") & "@" & "RequestID"
                                End If

                                OleDbInsCmd.Parameters.Add("@ImportID", OleDbType.Integer).Value =
                                                                                 mImportID
                                Vals &= IIf(Vals <> "", ",", "") & "[" & "ImportID" & "]"
                                If CourtDocumentHub.UseSqlServer Then
                                    ParVals &= IIf(ParVals <> "", ",", "") & "?"
                                Else
                                    ParVals &= IIf(ParVals <> "", ",", "") & "@" & "ImportID"
                                End If
                                ' The date is taken when the command is built, so every row
                                ' written by one call gets the same RequestDate.
                                OleDbInsCmd.Parameters.Add("@RequestDate", OleDbType.Date).Value =
                                    Date.Today
                                Vals &= IIf(Vals <> "", ",", "") & "[" & "RequestDate" & "]"
                                If CourtDocumentHub.UseSqlServer Then
                                    ParVals &= IIf(ParVals <> "", ",", "") & "?"
                                Else
                                    ParVals &= IIf(ParVals <> "", ",", "") & "@" & "RequestDate"
                                End If
                                ' columnTypes.Keys(j) and columnTypes.Values(j) come from the same dictionary
                                ' enumeration order, so each name stays paired with its own type
                                ' code.
                                For j = 0 To columnTypes.Count - 1
                                    ParName = columnTypes.Keys(j).ToString
                                    Select Case ParName.ToUpper
                                        ' The four fixed columns were added above and are skipped
                                        ' so they do not appear twice. PrimeID is never written by
                                        ' either command.
                                        Case "PrimeID".ToUpper, "CaseDisplayIdentifier".ToUpper, "RequestID".ToUpper, "ImportID".ToUpper
                                            GoTo nxtj
                                        Case "RequestDate".ToUpper
                                            GoTo nxtj
                                        Case Else
                                    End Select

                                    ' The field's type code in columnTypes picks the OleDb type. Codes 3
                                    ' and 4 become Integer, 7 Double, 8 Date, 1 Boolean and 9
                                    ' LongVarBinary; anything else becomes VarChar. The 0, False
                                    ' or "" values are only initial defaults; each row overwrites
                                    ' those it has data for.
                                    Select Case Convert.ToInt16(columnTypes.Values(j))
                                        Case VariableDatatypes.ENUMERATOR, VariableDatatypes.INTEGER
                                            OleDbInsCmd.Parameters.Add("@" & ParName, OleDbType.Integer).Value =
                                        0
                                        Case VariableDatatypes.DOUBLE
                                            OleDbInsCmd.Parameters.Add("@" & ParName, OleDbType.Double).Value =
                                        0
                                        Case VariableDatatypes.DATETIME
                                            OleDbInsCmd.Parameters.Add("@" & ParName, OleDbType.Date).Value =
                                        0
                                        Case VariableDatatypes.LOGICAL
                                            OleDbInsCmd.Parameters.Add("@" & ParName, OleDbType.Boolean).Value =
                                        False
                                        Case VariableDatatypes.FILE
                                            OleDbInsCmd.Parameters.Add("@" & ParName, OleDbType.LongVarBinary)
                                        Case Else
                                            OleDbInsCmd.Parameters.Add("@" & ParName, OleDbType.VarChar).Value =
                                                       ""
                                    End Select
                                    ' The column name is appended in the same iteration as its
                                    ' parameter, which keeps Vals, ParVals and the parameter
                                    ' collection in step.
                                    Vals &= IIf(Vals <> "", ",", "") & "[" & ParName & "]"
                                    If CourtDocumentHub.UseSqlServer Then
                                        ParVals &= IIf(ParVals <> "", ",", "") & "?"
                                    Else
                                        ParVals &= IIf(ParVals <> "", ",", "") & "@" & ParName
                                    End If
nxtj:
                                Next
                            End If
                            OleDbInsCmd.CommandType = CommandType.Text
                            OleDbInsCmd.Connection = CourtDocumentHub.NetDataConnection

                            ' The lookup command carries only the case-identifier parameter. Each
                            ' SELECT reuses it, with the key values written into the command text
                            ' itself.
                            Dim OleDbTmpCmd As New OleDbCommand
                            OleDbTmpCmd.Connection = CourtDocumentHub.NetDataConnection
                            OleDbTmpCmd.Parameters.Add("@CaseDisplayIdentifier", OleDbType.VarChar).Value = mCaseDisplayIdentifier
                            ' The connection is opened here if it is closed, before any reader or
                            ' command runs on it.
                            If Not CourtDocumentHub.NetDataConnection.State = ConnectionState.Open Then CourtDocumentHub.NetDataConnection.Open()

                            ' For a map holding columns X and Y under SQL Server this gives:
                            ' insert into [T]
                            ' ([CaseDisplayIdentifier],[RequestID],[ImportID],[RequestDate],[X],[Y])
                            ' Values (?,?,?,?,?,?).
                            OleDbInsCmd.CommandText = "insert into [" & TblName & "] (" & Vals & ")" & " " & "Values" & " " & "(" & ParVals & ")"

                            Dim OleDbUpdCmd As New OleDbCommand
                            ' The update is prepared only when overwriting is allowed. Otherwise
                            ' OleDbUpdCmd stays empty, and rows already in the table are left as
                            ' they are.
                            If IsOverwrite Then
                                UpdVals = ""
                                OleDbUpdCmd.Parameters.Add("@RequestID", OleDbType.Integer).Value =
                                            mRequestID
                                If CourtDocumentHub.UseSqlServer Then
                                    ' Only this first term carries the SET keyword, so RequestID
                                    ' must remain the first assignment; later terms add only a
                                    ' comma and their own assignment.
                                    UpdVals = UpdVals & IIf(UpdVals <> "", ",", "") & "SET [" & "RequestID" & "]" & "=" & "?"
                                Else
                                    UpdVals = UpdVals & IIf(UpdVals <> "", ",", "") & "SET [" & "RequestID" & "]" & "=" & "@" & "RequestID"
                                End If
                                OleDbUpdCmd.Parameters.Add("@ImportID", OleDbType.Integer).Value =
                                           mImportID
                                If CourtDocumentHub.UseSqlServer Then
                                    UpdVals = UpdVals & IIf(UpdVals <> "", ",", "") & "[" & "ImportID" & "]" & "=" & "?"
                                Else
                                    UpdVals = UpdVals & IIf(UpdVals <> "", ",", "") & "[" & "ImportID" & "]" & "=" & "@" & "ImportID"
                                End If
                                OleDbUpdCmd.Parameters.Add("@RequestDate", OleDbType.Date).Value =
                                    Date.Today
                                If CourtDocumentHub.UseSqlServer Then
                                    UpdVals = UpdVals & IIf(UpdVals <> "", ",", "") & "[" & "RequestDate" & "]" & "=" & "?"
                                Else
                                    UpdVals = UpdVals & IIf(UpdVals <> "", ",", "") & "[" & "RequestDate" & "]" & "=" & "@" & "RequestDate"
                                End If
                                For j = 0 To columnTypes.Count - 1
                                    ParName = columnTypes.Keys(j).ToString
                                    Select Case ParName.ToUpper
                                        Case "PrimeID".ToUpper, "CaseDisplayIdentifier".ToUpper, "RequestID".ToUpper, "ImportID".ToUpper
                                            GoTo nxtu
                                        Case "RequestDate".ToUpper
                                            GoTo nxtu
                                        Case Else
                                    End Select

                                    ' The key column, and for Activity the document column, belong
                                    ' in the WHERE clause rather than in SET. They are left out
                                    ' here and appended after the loop.
                                    If StrComp(ParName, KeyFieldName, vbTextCompare) <> 0 And StrComp(ParName, DocFieldName, vbTextCompare) <> 0 Then
                                        Select Case Convert.ToInt16(columnTypes.Values(j))
                                            Case VariableDatatypes.ENUMERATOR, VariableDatatypes.INTEGER
                                                OleDbUpdCmd.Parameters.Add("@" & ParName, OleDbType.Integer).Value =
                                    0
                                            Case VariableDatatypes.DOUBLE
                                                OleDbUpdCmd.Parameters.Add("@" & ParName, OleDbType.Double).Value =
                                    0
                                            Case VariableDatatypes.DATETIME
                                                OleDbUpdCmd.Parameters.Add("@" & ParName, OleDbType.Date).Value =
                                    0
                                            Case VariableDatatypes.LOGICAL
                                                OleDbUpdCmd.Parameters.Add("@" & ParName, OleDbType.Boolean).Value =
                                    False
                                            Case VariableDatatypes.FILE
                                                OleDbUpdCmd.Parameters.Add("@" & ParName, OleDbType.LongVarBinary)
                                            Case Else
                                                OleDbUpdCmd.Parameters.Add("@" & ParName, OleDbType.VarChar).Value =
                                    ""
                                        End Select
                                        If CourtDocumentHub.UseSqlServer Then
                                            UpdVals = UpdVals & IIf(UpdVals <> "", ",", "") & "[" & ParName & "]" & "=" & "?"
                                        Else
                                            UpdVals = UpdVals & IIf(UpdVals <> "", ",", "") & "[" & ParName & "]" & "=" & "@" & ParName
                                        End If
                                    End If
nxtu:
                                Next
                                ' The WHERE parameters come last, in the same order as the WHERE
                                ' placeholders: case identifier, key, then document field. Their
                                ' values are still the Integer defaults here; each row sets the
                                ' real key values before the update runs.
                                OleDbUpdCmd.Parameters.Add("@CaseDisplayIdentifier", OleDbType.VarChar).Value =
                                                   mCaseDisplayIdentifier
                                OleDbUpdCmd.Parameters.Add("@" & KeyFieldName, OleDbType.Integer).Value =
                                                                                 KeyFieldValue
                                If DocFieldName <> "" Then OleDbUpdCmd.Parameters.Add("@" & DocFieldName, OleDbType.Integer).Value = DocFieldValue


                                OleDbUpdCmd.Connection = CourtDocumentHub.NetDataConnection
                                ' With a document field the WHERE clause has three conditions,
                                ' otherwise two. The SQL Server text uses positional markers and
                                ' the other text uses named ones.
                                If CourtDocumentHub.UseSqlServer Then
                                    If DocFieldName <> "" Then
                                        OleDbUpdCmd.CommandText = "UPDATE" & " " & "[" & TblName & "] " & UpdVals & " WHERE [CaseDisplayIdentifier]=? AND [" & KeyFieldName & "]=? AND [" & DocFieldName & "]=?"
                                    Else
                                        OleDbUpdCmd.CommandText = "UPDATE" & " " & "[" & TblName & "] " & UpdVals & " WHERE [CaseDisplayIdentifier]=? AND [" & KeyFieldName & "]=?"
                                    End If
                                Else
                                    If DocFieldName <> "" Then
                                        OleDbUpdCmd.CommandText = "UPDATE" & " " & "[" & TblName & "] " & UpdVals & " WHERE [CaseDisplayIdentifier]=@CaseDisplayIdentifier AND [" & KeyFieldName & "]=@" & KeyFieldName & " AND [" & DocFieldName & "]=@" & DocFieldName
                                    Else
                                        OleDbUpdCmd.CommandText = "UPDATE" & " " & "[" & TblName & "] " & UpdVals & " WHERE [CaseDisplayIdentifier]=@CaseDisplayIdentifier AND [" & KeyFieldName & "]=@" & KeyFieldName
                                    End If
                                End If

                            End If

                            Dim MaxRows As Integer = ItemQ.Count
                            ' Progress code 7 carries a "row-total" string and code 2 carries "row
                            ' / total". For row 3 of 10 they are "3-10" and "3 / 10"; the first
                            ' report, "0-10", comes before any row.
                            worker.ReportProgress(7, 0 & "-" & MaxRows)
                            For Each item In ItemQ
                                RowNo += 1
                                worker.ReportProgress(2, RowNo & " / " & MaxRows)

                                worker.ReportProgress(7, RowNo & "-" & MaxRows)

                                ' The key is read from the element's own child named after the key
                                ' column.
                                KeyFieldValue = item.Elements(KeyFieldName).Value
                                If DocFieldName <> "" Then
                                    ' For Activity, each Document element inside the task element
                                    ' becomes its own row, keyed by task ID plus document ID. A
                                    ' task element with no Document children writes nothing.
                                    Dim DocsQ = item.Descendants("Document")
                                    For Each itemx In DocsQ
                                        DocFieldValue = itemx.Elements(DocFieldName).Value

                                        ' The key's type code decides whether the key literal is
                                        ' quoted. With KeyFieldValue 57 and an INTEGER key the
                                        ' condition is [SubmissionTaskID]=57; for other types it
                                        ' is ='57'. The document value is always unquoted.
                                        Select Case Convert.ToInt16(columnTypes(KeyFieldName))
                                            Case VariableDatatypes.LOGICAL, VariableDatatypes.INTEGER, VariableDatatypes.DOUBLE
                                                OleDbTmpCmd.CommandText = "SELECT * FROM [" & TblName & "] WHERE [CaseDisplayIdentifier]=? AND [" & KeyFieldName & "]=" & KeyFieldValue & " AND [" & DocFieldName & "]=" & DocFieldValue & ""
                                            Case Else
                                                OleDbTmpCmd.CommandText = "SELECT * FROM [" & TblName & "] WHERE [CaseDisplayIdentifier]=? AND [" & KeyFieldName & "]='" & KeyFieldValue & "' AND [" & DocFieldName & "]=" & DocFieldValue & ""
                                        End Select

                                        ' Any earlier reader on the shared connection is closed
                                        ' before the next one is opened, since an OleDb connection
                                        ' serves one open reader at a time.
                                        CourtDocumentHub.CloseObject(OleDbDatareader1)
                                        OleDbDatareader1 = OleDbTmpCmd.ExecuteReader
                                        If Not OleDbDatareader1.HasRows Then
                                            ' The insert runs on the same connection, so the lookup
                                            ' reader is closed first.
                                            CourtDocumentHub.CloseObject(OleDbDatareader1)
                                            ' This path fills only these fields by name. The
                                            ' target date and description come from the task
                                            ' element and pass through SetParameterValue with
                                            ' their type codes. The document description and party
                                            ' ID are copied straight from the Document element,
                                            ' with the party ID read from CasePartiesInCase. All
                                            ' other parameters keep their values from earlier rows
                                            ' or their initial defaults.
                                            CourtDocumentHub.SetParameterValue(OleDbInsCmd.Parameters("@SubmissionTaskTargetDate"), Convert.ToInt16(columnTypes("SubmissionTaskTargetDate")), item.Elements("SubmissionTaskTargetDate").Value)
                                            CourtDocumentHub.SetParameterValue(OleDbInsCmd.Parameters("@SubmissionTaskDesc"), Convert.ToInt16(columnTypes("SubmissionTaskDesc")), item.Elements("SubmissionTaskDesc").Value)
                                            OleDbInsCmd.Parameters("@SubmissionDocumentDesc").Value = itemx.Elements("SubmissionDocumentDesc").Value
                                            OleDbInsCmd.Parameters("@CasePartyID").Value = itemx.Elements("CasePartiesInCase").Value
                                            OleDbInsCmd.Parameters("@" & KeyFieldName).Value = KeyFieldValue
                                            OleDbInsCmd.Parameters("@" & DocFieldName).Value = DocFieldValue
                                            Try
                                                ' A failed insert is logged and the loop moves on to
                                                ' the next document.
                                                OleDbInsCmd.ExecuteNonQuery()
                                            Catch ex As Exception
                                                CourtDocumentHub.LogError(ex, FileName & vbNewLine & TblName)
                                            End Try
                                        Else
                                            CourtDocumentHub.CloseObject(OleDbDatareader1)
                                            ' The row already exists; without overwrite it is
                                            ' skipped.
                                            If IsOverwrite Then

                                                ' The same field set as the insert path, written
                                                ' into the update command's parameters.
                                                CourtDocumentHub.SetParameterValue(OleDbUpdCmd.Parameters("@SubmissionTaskTargetDate"), Convert.ToInt16(columnTypes("SubmissionTaskTargetDate")), item.Elements("SubmissionTaskTargetDate").Value)
                                                CourtDocumentHub.SetParameterValue(OleDbUpdCmd.Parameters("@SubmissionTaskDesc"), Convert.ToInt16(columnTypes("SubmissionTaskDesc")), item.Elements("SubmissionTaskDesc").Value)
                                                OleDbUpdCmd.Parameters("@SubmissionDocumentDesc").Value = itemx.Elements("SubmissionDocumentDesc").Value
                                                OleDbUpdCmd.Parameters("@CasePartyID").Value = itemx.Elements("CasePartiesInCase").Value
                                                OleDbUpdCmd.Parameters("@" & KeyFieldName).Value = KeyFieldValue
                                                OleDbUpdCmd.Parameters("@" & DocFieldName).Value = DocFieldValue

                                                Try
                                                    Dim i As Integer = OleDbUpdCmd.ExecuteNonQuery()
                                                Catch ex As Exception
                                                    CourtDocumentHub.LogError(ex, FileName & vbNewLine & TblName)
                                                End Try
                                            End If
                                        End If
                                    Next
                                    DocsQ = Nothing
                                Else
                                    ' Same quoting rule as above, with the key as the only
                                    ' condition besides the case identifier.
                                    Select Case Convert.ToInt16(columnTypes(KeyFieldName))
                                        Case VariableDatatypes.LOGICAL, VariableDatatypes.INTEGER, VariableDatatypes.DOUBLE
                                            OleDbTmpCmd.CommandText = "SELECT * FROM [" & TblName & "] WHERE [CaseDisplayIdentifier]=? AND [" & KeyFieldName & "]=" & KeyFieldValue & ""
                                        Case Else
                                            OleDbTmpCmd.CommandText = "SELECT * FROM [" & TblName & "] WHERE [CaseDisplayIdentifier]=? AND [" & KeyFieldName & "]='" & KeyFieldValue & "'"
                                    End Select
                                    Try
                                        CourtDocumentHub.CloseObject(OleDbDatareader1)
                                        OleDbDatareader1 = OleDbTmpCmd.ExecuteReader
                                        If Not OleDbDatareader1.HasRows Then
                                            CourtDocumentHub.CloseObject(OleDbDatareader1)
                                            'insert the row
                                            Try
                                                Dim fld As String = ""
                                                Dim v As String = ""
                                                ' Each parameter is refilled from the element whose
                                                ' name is the parameter name without its leading @.
                                                ' For example, a parameter @X reads element X. The
                                                ' four fixed parameters are skipped so they keep the
                                                ' values set when the command was built.
                                                For Each p As Object In OleDbInsCmd.Parameters
                                                    Select Case Mid(p.ParameterName, 2)
                                                        Case "CaseDisplayIdentifier", "RequestID", "ImportID", "RequestDate"
                                                            Continue For
                                                        Case Else
                                                    End Select
                                                    Try
                                                        fld = Mid(p.ParameterName, 2)
                                                        v = item.Elements(fld).Value
                                                    Catch exx As Exception
                                                        fld = ""
                                                        v = Nothing
                                                        MessageBox.Show(exx.Message & vbNewLine & fld)
                                                    End Try

                                                    ' Visual Basic's Value on an element sequence
                                                    ' returns Nothing when the element is absent. An
                                                    ' absent element counts as empty, so the parameter
                                                    ' keeps nothing from the previous row.
                                                    If v Is Nothing AndAlso fld <> "" Then v = ""
                                                    If v IsNot Nothing Then
                                                        ' The key is skipped here and set after the loop
                                                        ' from the already converted KeyFieldValue. An empty
                                                        ' fld marks a failed read, and that parameter is
                                                        ' left unchanged.
                                                        If StrComp(fld, KeyFieldName, vbTextCompare) <> 0 And fld <> "" Then
                                                            CourtDocumentHub.SetParameterValue(p, Convert.ToInt16(columnTypes(fld)), v)
                                                        End If
                                                    End If
                                                Next
                                                ' The key is assigned only after all other fields
                                                ' are in place, just before the insert runs.
                                                OleDbInsCmd.Parameters("@" & KeyFieldName).Value = KeyFieldValue
                                            Catch ex As Exception
                                                CourtDocumentHub.LogError(ex, FileName & vbNewLine & TblName)
                                            End Try
                                            Try
                                                ' An insert failure is logged without stopping the
                                                ' import, and the row is not retried.
                                                OleDbInsCmd.ExecuteNonQuery()
                                            Catch ex As Exception
                                                CourtDocumentHub.LogError(ex, FileName & vbNewLine & TblName)
                                            End Try
                                        Else
                                            CourtDocumentHub.CloseObject(OleDbDatareader1)
                                            If IsOverwrite Then
                                                'update the row
                                                Dim fld As String = ""
                                                Dim v As String = ""
                                                ' The update collection also holds the WHERE
                                                ' parameters. The Select skips the case identifier
                                                ' and the StrComp below skips the key, so only the
                                                ' SET columns are taken from the element.
                                                For Each p As Object In OleDbUpdCmd.Parameters
                                                    Select Case Mid(p.ParameterName, 2)
                                                        Case "CaseDisplayIdentifier", "RequestID", "ImportID", "RequestDate"
                                                            Continue For
                                                        Case Else
                                                    End Select
                                                    Try
                                                        fld = Mid(p.ParameterName, 2)
                                                        v = item.Elements(fld).Value
                                                    Catch exx As Exception
                                                        fld = ""
                                                        v = Nothing
                                                        MessageBox.Show(exx.Message & vbNewLine & fld)
                                                    End Try

                                                    If v Is Nothing AndAlso fld <> "" Then v = ""
                                                    If v IsNot Nothing Then
                                                        If StrComp(fld, KeyFieldName, vbTextCompare) <> 0 And fld <> "" Then
                                                            CourtDocumentHub.SetParameterValue(p, Convert.ToInt16(columnTypes(fld)), v)
                                                        End If
                                                    End If
                                                Next
                                                ' Sets the WHERE key for this row; the other SET
                                                ' values were filled in the loop above.
                                                OleDbUpdCmd.Parameters("@" & KeyFieldName).Value = KeyFieldValue
                                                Try
                                                    Dim i As Integer = OleDbUpdCmd.ExecuteNonQuery()
                                                Catch ex As Exception
                                                    CourtDocumentHub.LogError(ex, FileName & vbNewLine & TblName)
                                                End Try
                                            End If
                                        End If
                                    Catch ex As Exception
                                        CourtDocumentHub.LogError(ex, FileName & vbNewLine & TblName)
                                    End Try
                                End If

                                ' Closing the reader after every element leaves the connection
                                ' free for the next row's lookup and for the Data step below.
                                CourtDocumentHub.CloseObject(OleDbDatareader1)

                            Next
                            ItemQ = Nothing
                            xdoc = Nothing
                            ' After a Data import, the case's TikName in CaseIdentification is
                            ' built from party names, but only when it is empty or DBNull.
                            If TblName = "Data" Then
                                OleDbTmpCmd.CommandText = "SELECT * FROM [" & "CaseIdentification" & "] WHERE [CaseDisplayIdentifier]=?"
                                CourtDocumentHub.CloseObject(OleDbDatareader1)
                                OleDbDatareader1 = OleDbTmpCmd.ExecuteReader
                                If OleDbDatareader1.HasRows Then
                                    OleDbDatareader1.Read()
                                    Dim TikName As String
                                    ' DBNull is turned into an empty string so that the emptiness
                                    ' test below covers both cases.
                                    If IsDBNull(OleDbDatareader1.GetValue(OleDbDatareader1.GetOrdinal("TikName"))) Then
                                        TikName = ""
                                    Else
                                        TikName = OleDbDatareader1.GetValue(OleDbDatareader1.GetOrdinal("TikName"))
                                    End If
                                    If String.IsNullOrEmpty(TikName) Then
                                        Dim tk As String = ""
                                        ' Reads the LastName of the party with MotionID 0,
                                        ' PartyTypeID 1 and PartyID 1; the second query does the
                                        ' same for PartyID 2. If only PartyID 2 is found, tk
                                        ' starts with the separator. If neither is found, TikName
                                        ' is written as an empty string.
                                        OleDbTmpCmd.CommandText = "SELECT * FROM [" & TblName & "] WHERE [CaseDisplayIdentifier]=? AND [" & "MotionID" & "]=" & 0 & " AND [" & "PartyTypeID" & "]=" & 1 & " AND [" & "PartyID" & "]=" & 1 & ""
                                        CourtDocumentHub.CloseObject(OleDbDatareader1)
                                        OleDbDatareader1 = OleDbTmpCmd.ExecuteReader
                                        If OleDbDatareader1.HasRows Then
                                            OleDbDatareader1.Read()
                                            tk = OleDbDatareader1.GetValue(OleDbDatareader1.GetOrdinal("LastName")).ToString
                                        End If
                                        OleDbTmpCmd.CommandText = "SELECT * FROM [" & TblName & "] WHERE [CaseDisplayIdentifier]=? AND [" & "MotionID" & "]=" & 0 & " AND [" & "PartyTypeID" & "]=" & 1 & " AND [" & "PartyID" & "]=" & 2 & ""
                                        CourtDocumentHub.CloseObject(OleDbDatareader1)
                                        OleDbDatareader1 = OleDbTmpCmd.ExecuteReader
                                        If OleDbDatareader1.HasRows Then
                                            OleDbDatareader1.Read()
                                            tk &= " נ' " & OleDbDatareader1.GetValue(OleDbDatareader1.GetOrdinal("LastName"))
                                        End If
                                        CourtDocumentHub.CloseObject(OleDbDatareader1)
                                        Dim OleDbUpdTzdCmd As New OleDbCommand
                                        OleDbUpdTzdCmd.Parameters.Add("@CaseDisplayIdentifier", OleDbType.VarChar).Value =
                                                           mCaseDisplayIdentifier
                                        Dim TzdSql As String
                                        If CourtDocumentHub.UseSqlServer Then
                                            TzdSql = "UPDATE" & " " & "[" & "CaseIdentification" & "]" & " " & "SET [TikName]=? WHERE [CaseDisplayIdentifier]=?"
                                        Else
                                            TzdSql = "UPDATE" & " " & "[" & "CaseIdentification" & "]" & " " & "SET [TikName]=@TikName WHERE [CaseDisplayIdentifier]=@CaseDisplayIdentifier"
                                        End If
                                        ' The command created just above is replaced here. Its
                                        ' parameters are added as TikName, then case identifier,
                                        ' which is the order of the positional markers in the SQL
                                        ' Server text.
                                        OleDbUpdTzdCmd = New OleDbCommand(TzdSql, CourtDocumentHub.NetDataConnection)
                                        OleDbUpdTzdCmd.Parameters.Add("@TikName", OleDbType.VarChar).Value = tk
                                        OleDbUpdTzdCmd.Parameters.Add("@CaseDisplayIdentifier", OleDbType.VarChar).Value = mCaseDisplayIdentifier
                                        OleDbUpdTzdCmd.ExecuteNonQuery()
                                        OleDbUpdTzdCmd = Nothing
                                    End If

                                    CourtDocumentHub.CloseObject(OleDbDatareader1)
                                Else
                                    CourtDocumentHub.CloseObject(OleDbDatareader1)
                                End If
                                ' The reader is closed on every path out of this block.
                                CourtDocumentHub.CloseObject(OleDbDatareader1)
                            End If
                            Keys = Nothing
                            columnTypes = Nothing
                            OleDbInsCmd = Nothing
                            OleDbTmpCmd = Nothing
                            OleDbUpdCmd = Nothing

                            ' True is returned even when some rows failed, because per-row errors
                            ' were logged and skipped rather than passed up.
                            SaveTableXmlToDatabase = True
                            Exit Function
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' Anything thrown outside the per-row handlers ends up here, for example a non-numeric
            ' key, a failed SELECT, or an error in the Data step. The error is logged with the
            ' file and table, the reader is closed, and the function returns False.
            CourtDocumentHub.LogError(ex, FileName & vbNewLine & TblName)
            CourtDocumentHub.CloseObject(OleDbDatareader1)
            SaveTableXmlToDatabase = False
            Exit Function
        End Try
    End Function

End Class
End Namespace
