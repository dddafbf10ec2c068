' Imports one XML response file describing a single court document into the database table named
' by the caller, for use from a BackgroundWorker. The method picks a column-type map, key column
' and progress title for the table, then reads up to seven document fields after the first
' ResponseData element. From that map it builds a parameterised INSERT and, when overwriting, an
' UPDATE. It then looks up the document by case identifier and document ID and inserts it when
' absent or updates it when present. All database commands share
' CourtDocumentHub.NetDataConnection, and failures are logged through CourtDocumentHub.LogError.
Imports DevExpress.XtraBars.Alerter
Imports DevExpress.XtraBars.Localization
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views.Base
Imports System.ComponentModel
Imports System.IO
Imports DevExpress.XtraPrinting.Native
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports DevExpress.Utils
Imports DevExpress.XtraBars
Imports MadMilkman.Ini

Namespace CalleRa
Partial Public Class XtraForm1

    ''' <summary>
    ''' Returns False when the table name is unknown, the type map is empty, the file is missing,
    ''' the connection cannot be ensured, or an exception reaches the outer handler. Otherwise it
    ''' returns True. DocDesc is an output that receives the description and its date.
    ''' </summary>
    Public Function SaveDocumentXmlToDatabase(ByVal mCaseDisplayIdentifier As String, ByVal mRequestID As Long, ByVal mImportID As Long, ByVal FileName As String, ByVal TblName As String, ByVal IsOverwrite As Boolean, ByRef DocDesc As String, worker As BackgroundWorker, e As System.ComponentModel.DoWorkEventArgs) As Boolean
        ' Declared outside the Try so the outer Catch can close the file if reading or parsing
        ' throws.
        Dim xmlStream As FileStream = Nothing
        Try
            ' Reports stage 6 with an empty title first; the table-specific title is reported once
            ' the table name has been accepted.
            worker.ReportProgress(6, "")

            Dim mColumns As List(Of String) = Nothing
            Dim columnTypes As New Dictionary(Of String, Integer)
            Dim TIndex As Integer = 0
            Dim tIncOverwriteRecords As Integer = 0
            Dim mtitle As String = ""
            Dim mPrimeColumn As String
            Dim mPrimeColumn_docs As String = ""

            Dim i As Integer
            Dim xmlReader As System.Xml.XmlReader
            Dim CurrPrimeID As Integer
            Dim CurrPrimeID_docs As Integer
            Dim CurrRequestCount As Integer

            Dim DocumentID As String = ""
            Dim DocumentDesc As String = ""
            Dim DocumentType As String = ""
            Dim IncludedDate As String = ""
            Dim DocFileURL As String = ""
            Dim IsAttachment As String = ""
            Dim AttachmentOrdinalNumber As String = ""

            ' Each table supplies its own column-type map and key column, and only Activity adds a
            ' second key column. An unrecognised table name returns False before any file or
            ' database work, so only these names are ever concatenated into SQL below.
            Select Case TblName
                Case "Activity"
                    columnTypes = CourtDocumentHub.ActivityTypes
                    mPrimeColumn = "SubmissionTaskID"
                    mPrimeColumn_docs = "SubmissionTaskDocumentID"
                    mtitle = "מייבא ומעדכן פעילויות לצדדים בתיק"
                Case "Decision"
                    columnTypes = CourtDocumentHub.DecisionTypes
                    mPrimeColumn = "DecisionID"
                    mtitle = "מייבא ומעדכן החלטות בתיק"
                Case "Document"
                    columnTypes = CourtDocumentHub.DocumentTypes
                    mPrimeColumn = "DocumentID"
                    mtitle = "מייבא ומעדכן מסמך בתיק"
                Case "Plea"
                    columnTypes = CourtDocumentHub.PleaTypes
                    mPrimeColumn = "DocumentID"
                    mtitle = "מייבא ומעדכן כתבי טענות בתיק"
                Case "Data"
                    columnTypes = CourtDocumentHub.DataTypes
                    mPrimeColumn = "CasePartyID"
                    mtitle = "מייבא ומעדכן גורמים בתיק"
                Case "EntityData"
                    columnTypes = CourtDocumentHub.EntityDataTypes
                    mPrimeColumn = "EntityID"
                    mtitle = "מייבא ומעדכן הליכים בתיק"
                Case "Sitting"
                    columnTypes = CourtDocumentHub.SittingTypes
                    mPrimeColumn = "SittingID"
                    mtitle = "מייבא ומעדכן מועדי דיונים בתיק"
                Case "Protocol"
                    columnTypes = CourtDocumentHub.ProtocolTypes
                    mPrimeColumn = "ProtocolID"
                    mtitle = "מייבא ומעדכן פרוטוקולים בתיק"
                Case Else
                    mtitle = ""
                    Return False
            End Select
            ' An empty type map would give no columns to insert or update, so the import is
            ' abandoned.
            If columnTypes.Count = 0 Then Return False
            worker.ReportProgress(6, mtitle)


            If Not System.IO.File.Exists(FileName) Then
                MessageBox.Show("missing file : " & vbCrLf & FileName)
                Return False
            End If

            xmlStream = New FileStream(FileName, FileMode.Open, FileAccess.Read)

            xmlReader = Nothing
            xmlReader = System.Xml.XmlReader.Create(xmlStream)

            ' Positions the reader at the first ResponseData element, and the loop below scans
            ' only the nodes that follow it.
            xmlReader.ReadToFollowing("ResponseData")


            DocumentID = ""
            DocumentDesc = ""
            DocumentType = ""
            IncludedDate = ""
            DocFileURL = ""
            IsAttachment = ""
            AttachmentOrdinalNumber = ""

            ' Stops after seven recognised elements or at the end of the document. Each matching
            ' element adds one to i, so a repeated element also counts toward the seven and
            ' overwrites the earlier value. ReadString returns the element's text content.
            While xmlReader.Read And i < 7
                Select Case xmlReader.Name
                    Case "DocumentID"
                        DocumentID = xmlReader.ReadString
                        i += 1
                    Case "DocumentDesc"
                        DocumentDesc = xmlReader.ReadString
                        i += 1
                    Case "DocumentType"
                        DocumentType = xmlReader.ReadString
                        i += 1
                    Case "IncludedDate"
                        IncludedDate = xmlReader.ReadString
                        i += 1
                    Case "FileURL"
                        DocFileURL = xmlReader.ReadString
                        i += 1
                    Case "isAttachment"
                        IsAttachment = xmlReader.ReadString
                        i += 1
                    Case "AttachmentOrdinalNumber"
                        AttachmentOrdinalNumber = xmlReader.ReadString
                        i += 1
                End Select
            End While

            ' The file is closed as soon as the fields are read, so it is not held open during the
            ' database work.
            xmlStream.Close()
            xmlStream = Nothing
            xmlReader = Nothing

            Try
                ' Produces, for example, "Motion מיום : " followed by the parsed date. An empty or
                ' unparsable IncludedDate throws, and the empty Catch leaves DocDesc as the caller
                ' passed it.
                DocDesc = DocumentDesc & " מיום : " & Convert.ToDateTime(IncludedDate)
            Catch ex As Exception
            End Try

            Dim mFields As String = ""
            Dim mColumnName As String = ""
            Dim mParam As String = ""
            Dim currName As String = ""
            Dim mUpdateChar As String = ""

            ' The method gives up when CourtDocumentHub reports that the shared connection cannot
            ' be made available.
            If Not CourtDocumentHub.EnsureNetDataConnection() Then Return False

            Dim insertCmd As New System.Data.OleDb.OleDbCommand
            ' Parameters are added in the same order as the column list. On SQL Server the "?"
            ' markers are positional, so parameter order must match column order. Other providers
            ' get named "@Column" markers instead.
            If CourtDocumentHub.NetDataConnection.State = ConnectionState.Open Then
                insertCmd.Parameters.Add("@CaseDisplayIdentifier", OleDb.OleDbType.VarChar).Value = mCaseDisplayIdentifier
                mColumnName = mColumnName & IIf(mColumnName = "", "", ",") & "[" & "CaseDisplayIdentifier" & "]"
                If CourtDocumentHub.UseSqlServer Then
                    mParam = mParam & IIf(mParam = "", "", ",") & "?"
                Else
                    mParam = mParam & IIf(mParam = "", "", ",") & "@" & "CaseDisplayIdentifier"
                End If
                insertCmd.Parameters.Add("@RequestID", OleDb.OleDbType.Integer).Value = mRequestID
                mColumnName = mColumnName & IIf(mColumnName = "", "", ",") & "[" & "RequestID" & "]"
                If CourtDocumentHub.UseSqlServer Then
                    mParam = mParam & IIf(mParam = "", "", ",") & "?"
                Else
                    mParam = mParam & IIf(mParam = "", "", ",") & "@" & "RequestID"
                End If
                insertCmd.Parameters.Add("@ImportID", OleDb.OleDbType.Integer).Value = mImportID
                mColumnName = mColumnName & IIf(mColumnName = "", "", ",") & "[" & "ImportID" & "]"
                If CourtDocumentHub.UseSqlServer Then
                    mParam = mParam & IIf(mParam = "", "", ",") & "?"
                Else
                    mParam = mParam & IIf(mParam = "", "", ",") & "@" & "ImportID"
                End If
                ' Each imported row is stamped with today's date, with no time part.
                insertCmd.Parameters.Add("@RequestDate", OleDb.OleDbType.Date).Value = Date.Today
                mColumnName = mColumnName & IIf(mColumnName = "", "", ",") & "[" & "RequestDate" & "]"
                If CourtDocumentHub.UseSqlServer Then
                    mParam = mParam & IIf(mParam = "", "", ",") & "?"
                Else
                    mParam = mParam & IIf(mParam = "", "", ",") & "@" & "RequestDate"
                End If
                ' Appends one placeholder parameter per column in the type map, in the map's key
                ' order. For example, a map of CaseDisplayIdentifier, DocumentID, DocumentDesc
                ' gives columns
                ' "[CaseDisplayIdentifier],[RequestID],[ImportID],[RequestDate],[DocumentID],[DocumentDesc]"
                ' and, on SQL Server, values "?,?,?,?,?,?".
                For i = 0 To columnTypes.Count - 1
                    mFields = columnTypes.Keys(i).ToString
                    Select Case mFields.ToUpper
                        ' These columns are skipped so the four fixed columns added above are not
                        ' added twice, and so PrimeID is never inserted.
                        Case "PrimeID".ToUpper, "CaseDisplayIdentifier".ToUpper, "RequestID".ToUpper, "ImportID".ToUpper, "RequestDate".ToUpper
                            Continue For
                    End Select
                    ' The type code selects the OLE DB type. The values set here are placeholders
                    ' until the document's own values are assigned before execution, and FILE
                    ' parameters get no value at all.
                    Select Case Convert.ToInt16(columnTypes.Values(i))
                        Case VariableDatatypes.INTEGER, VariableDatatypes.ENUMERATOR
                            insertCmd.Parameters.Add("@" & mFields, OleDb.OleDbType.Integer).Value = 0
                        Case VariableDatatypes.DOUBLE
                            insertCmd.Parameters.Add("@" & mFields, OleDb.OleDbType.Double).Value = 0
                        Case VariableDatatypes.DATETIME
                            insertCmd.Parameters.Add("@" & mFields, OleDb.OleDbType.Date).Value = 0
                        Case VariableDatatypes.LOGICAL
                            insertCmd.Parameters.Add("@" & mFields, OleDb.OleDbType.Boolean).Value = False
                        Case VariableDatatypes.FILE
                            insertCmd.Parameters.Add("@" & mFields, OleDb.OleDbType.LongVarBinary)
                        Case Else
                            insertCmd.Parameters.Add("@" & mFields, OleDb.OleDbType.VarChar).Value = ""
                    End Select

                    mColumnName = mColumnName & IIf(mColumnName = "", "", ",") & "[" & mFields & "]"
                    If CourtDocumentHub.UseSqlServer Then
                        mParam = mParam & IIf(mParam = "", "", ",") & "?"
                    Else
                        mParam = mParam & IIf(mParam = "", "", ",") & "@" & mFields
                    End If

                Next
            End If

            insertCmd.CommandType = CommandType.Text
            ' The insert, the lookup and the update all run on the same shared connection, which
            ' is opened here if it is not already open.
            insertCmd.Connection = CourtDocumentHub.NetDataConnection

            Dim COMMS As New System.Data.OleDb.OleDbCommand

            COMMS.Connection = CourtDocumentHub.NetDataConnection


            If CourtDocumentHub.NetDataConnection.State <> ConnectionState.Open Then CourtDocumentHub.NetDataConnection.Open()

            ' Yields, for example, "insert into [Document] ([CaseDisplayIdentifier],...) Values
            ' (?,...)".
            insertCmd.CommandText = "insert into [" & TblName & "] (" & mColumnName & ") Values (" & mParam & ")"

            Dim updateCmd As New System.Data.OleDb.OleDbCommand
            ' The UPDATE is built only when overwriting is requested, so an existing row is left
            ' untouched otherwise.
            If IsOverwrite Then

                mUpdateChar = ""


                updateCmd.Parameters.Add("@" & "RequestID", OleDb.OleDbType.Integer).Value = mRequestID
                If CourtDocumentHub.UseSqlServer Then
                    ' The first assignment carries the "SET " prefix, so the pieces join into a
                    ' valid clause such as "SET [RequestID]=?,[ImportID]=?,[RequestDate]=?,...".
                    mUpdateChar = mUpdateChar & IIf(mUpdateChar = "", "", ",") & "SET [" & "RequestID" & "]" & "=" & "?"
                Else
                    mUpdateChar = mUpdateChar & IIf(mUpdateChar = "", "", ",") & "SET [" & "RequestID" & "]" & "=" & "@" & "RequestID"
                End If
                updateCmd.Parameters.Add("@" & "ImportID", OleDb.OleDbType.Integer).Value = mImportID
                If CourtDocumentHub.UseSqlServer Then
                    mUpdateChar = mUpdateChar & IIf(mUpdateChar = "", "", ",") & "[" & "ImportID" & "]" & "=" & "?"
                Else
                    mUpdateChar = mUpdateChar & IIf(mUpdateChar = "", "", ",") & "[" & "ImportID" & "]" & "=" & "@" & "ImportID"
                End If
                updateCmd.Parameters.Add("@" & "RequestDate", OleDb.OleDbType.Date).Value = Date.Today
                If CourtDocumentHub.UseSqlServer Then
                    mUpdateChar = mUpdateChar & IIf(mUpdateChar = "", "", ",") & "[" & "RequestDate" & "]" & "=" & "?"
                Else
                    mUpdateChar = mUpdateChar & IIf(mUpdateChar = "", "", ",") & "[" & "RequestDate" & "]" & "=" & "@" & "RequestDate"
                End If

                For i = 0 To columnTypes.Count - 1
                    mFields = columnTypes.Keys(i).ToString
                    Select Case mFields.ToUpper
                        Case "PrimeID".ToUpper, "CaseDisplayIdentifier".ToUpper, "RequestID".ToUpper, "ImportID".ToUpper, "RequestDate".ToUpper
                            Continue For
                    End Select
                    ' The key columns are kept out of the SET list because they identify the row
                    ' in the WHERE clause rather than being rewritten.
                    If StrComp(mFields, mPrimeColumn, vbTextCompare) <> 0 And StrComp(mFields, mPrimeColumn_docs, vbTextCompare) <> 0 Then
                        Select Case Convert.ToInt16(columnTypes.Values(i))
                            Case VariableDatatypes.INTEGER, VariableDatatypes.ENUMERATOR
                                updateCmd.Parameters.Add("@" & mFields, OleDb.OleDbType.Integer).Value = 0
                            Case VariableDatatypes.DOUBLE
                                updateCmd.Parameters.Add("@" & mFields, OleDb.OleDbType.Double).Value = 0
                            Case VariableDatatypes.DATETIME
                                updateCmd.Parameters.Add("@" & mFields, OleDb.OleDbType.Date).Value = 0
                            Case VariableDatatypes.LOGICAL
                                updateCmd.Parameters.Add("@" & mFields, OleDb.OleDbType.Boolean).Value = False
                            Case VariableDatatypes.FILE
                                updateCmd.Parameters.Add("@" & mFields, OleDb.OleDbType.LongVarBinary)
                            Case Else
                                updateCmd.Parameters.Add("@" & mFields, OleDb.OleDbType.VarChar).Value = ""
                        End Select

                        If CourtDocumentHub.UseSqlServer Then
                            mUpdateChar = mUpdateChar & IIf(mUpdateChar = "", "", ",") & "[" & mFields & "]" & "=" & "?"
                        Else
                            mUpdateChar = mUpdateChar & IIf(mUpdateChar = "", "", ",") & "[" & mFields & "]" & "=" & "@" & mFields
                        End If

                    End If
                Next
                ' The WHERE parameters are added after all SET parameters because the positional
                ' "?" markers in the WHERE clause come last. The key value is reassigned before
                ' execution.
                updateCmd.Parameters.Add("@CaseDisplayIdentifier", OleDb.OleDbType.VarChar).Value = mCaseDisplayIdentifier
                updateCmd.Parameters.Add("@" & mPrimeColumn, OleDb.OleDbType.Integer).Value = CurrPrimeID
                If mPrimeColumn_docs <> "" Then updateCmd.Parameters.Add("@" & mPrimeColumn_docs, OleDb.OleDbType.Integer).Value = CurrPrimeID_docs

                updateCmd.Connection = CourtDocumentHub.NetDataConnection
                If CourtDocumentHub.UseSqlServer Then
                    ' Activity rows are matched on both key columns; every other table is matched
                    ' on the case identifier and its single key column.
                    If mPrimeColumn_docs <> "" Then
                        updateCmd.CommandText = "UPDATE [" & TblName & "] " & mUpdateChar & " WHERE [CaseDisplayIdentifier]=? AND [" & mPrimeColumn & "]=? AND [" & mPrimeColumn_docs & "]=?"
                    Else
                        updateCmd.CommandText = "UPDATE [" & TblName & "] " & mUpdateChar & " WHERE [CaseDisplayIdentifier]=? AND [" & mPrimeColumn & "]=?"
                    End If
                Else
                    If mPrimeColumn_docs <> "" Then
                        updateCmd.CommandText = "UPDATE [" & TblName & "] " & mUpdateChar & " WHERE [CaseDisplayIdentifier]=@CaseDisplayIdentifier AND [" & mPrimeColumn & "]=@" & mPrimeColumn & " AND [" & mPrimeColumn_docs & "]=@" & mPrimeColumn_docs
                    Else
                        updateCmd.CommandText = "UPDATE [" & TblName & "] " & mUpdateChar & " WHERE [CaseDisplayIdentifier]=@CaseDisplayIdentifier AND [" & mPrimeColumn & "]=@" & mPrimeColumn
                    End If

                End If

            End If

            ' The file holds one document, so the progress counters always report a total of 1.
            worker.ReportProgress(7, "0" & "-" & "1")
            CurrRequestCount = CurrRequestCount + 1
            worker.ReportProgress(2, CurrRequestCount & " / " & "1")
            worker.ReportProgress(7, CurrRequestCount & "-" & CurrRequestCount)

            ' CInt throws on an empty or non-numeric DocumentID, which sends control to the outer
            ' Catch and returns False.
            CurrPrimeID = CInt(DocumentID)
            Dim READER As OleDb.OleDbDataReader

            ' Looking up a key column that is missing from the type map also throws to the outer
            ' Catch. Numeric key types are compared against a bare literal, for example
            ' "[DocumentID]=123", while other types are quoted, as in "[DocumentID]='123'".
            Select Case Convert.ToInt16(columnTypes.Item(mPrimeColumn))
                Case VariableDatatypes.LOGICAL, VariableDatatypes.INTEGER, VariableDatatypes.DOUBLE
                    COMMS.CommandText = "SELECT * FROM [" & TblName & "] WHERE [CaseDisplayIdentifier]=? AND [" & mPrimeColumn & "]=" & CurrPrimeID & ""
                Case Else
                    COMMS.CommandText = "SELECT * FROM [" & TblName & "] WHERE [CaseDisplayIdentifier]=? AND [" & mPrimeColumn & "]='" & CurrPrimeID & "'"
            End Select
            ' If() substitutes an empty string when no case identifier was passed, so the
            ' parameter never carries Nothing.
            COMMS.Parameters.Add("@CaseDisplayIdentifier", OleDb.OleDbType.VarChar).Value = If(mCaseDisplayIdentifier, "")

            Try
                CourtDocumentHub.CloseObject(READER)
                READER = COMMS.ExecuteReader()
                ' An existing row with the same case and key is updated only when IsOverwrite is
                ' set; otherwise a new row is inserted.
                If Not READER.HasRows Then
                    Try
                        ' Parameters are found by name, so a type map without one of these columns
                        ' throws here. Assignments made before the throw keep their values and the
                        ' rest keep their placeholders, but the insert still runs.
                        insertCmd.Parameters.Item("@DocumentDesc").Value = DocumentDesc
                        insertCmd.Parameters.Item("@DocumentType").Value = DocumentType
                        insertCmd.Parameters.Item("@IncludedDate").Value = IncludedDate
                        insertCmd.Parameters.Item("@FileURL").Value = DocFileURL
                        insertCmd.Parameters.Item("@isAttachment").Value = IsAttachment
                        insertCmd.Parameters.Item("@AttachmentOrdinalNumber").Value = AttachmentOrdinalNumber
                        insertCmd.Parameters.Item("@DocumentID").Value = CurrPrimeID
                    Catch ex As Exception
                        CourtDocumentHub.LogError(ex, FileName & vbCrLf & TblName)
                    End Try

                    ' The insert runs on the same connection, so the reader is closed first.
                    CourtDocumentHub.CloseObject(READER)
                    Try
                        ' A failed insert is only logged, and the method still returns True.
                        insertCmd.ExecuteNonQuery()

                    Catch ex As Exception
                        CourtDocumentHub.LogError(ex, FileName & vbCrLf & TblName)
                    End Try


                Else
                    CourtDocumentHub.CloseObject(READER)
                    If IsOverwrite Then

                        ' These assignments sit outside the inner Try, so a missing parameter
                        ' skips the update and is logged by the enclosing Catch.
                        updateCmd.Parameters.Item("@DocumentDesc").Value = DocumentDesc
                        updateCmd.Parameters.Item("@DocumentType").Value = DocumentType
                        updateCmd.Parameters.Item("@IncludedDate").Value = IncludedDate
                        updateCmd.Parameters.Item("@FileURL").Value = DocFileURL
                        updateCmd.Parameters.Item("@isAttachment").Value = IsAttachment
                        updateCmd.Parameters.Item("@AttachmentOrdinalNumber").Value = AttachmentOrdinalNumber
                        ' Replaces the zero that was bound to the key parameter when the UPDATE
                        ' was built.
                        updateCmd.Parameters.Item("@" & mPrimeColumn).Value = CurrPrimeID


                        Try
                            Dim rowsaffected As Integer = updateCmd.ExecuteNonQuery()
                        Catch ex As Exception
                            CourtDocumentHub.LogError(ex, FileName & vbCrLf & TblName)
                        End Try
                    End If
                End If

            Catch ex As Exception
                ' Reader, insert and update failures are logged here without changing the return
                ' value.
                CourtDocumentHub.LogError(ex, FileName & vbCrLf & TblName)
            End Try

            ' The reader is closed again in case an exception left it open.
            CourtDocumentHub.CloseObject(READER)

            ' Only the local references are released; the shared connection stays open for later
            ' imports.
            insertCmd = Nothing
            COMMS = Nothing

            updateCmd = Nothing

            mColumns = Nothing
            columnTypes = Nothing

            ' True means the file was parsed and processing reached the end, even if the insert or
            ' update failed and was logged.
            Return True

        Catch ex As Exception
            ' Any unhandled failure, including a bad XML file, a non-numeric document ID or a
            ' missing key type, is logged with the file and table name. The file stream is then
            ' closed if it is still open.
            CourtDocumentHub.LogError(ex, FileName & vbCrLf & TblName)
            CourtDocumentHub.CloseObject(xmlStream)
            Return False
        End Try
    End Function

End Class
End Namespace
