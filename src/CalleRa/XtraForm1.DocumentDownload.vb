' Downloads court documents for a case and stores them on disk and in the database.
' DownloadDocuments builds a GetDocumentRequest XML for each document ID and saves it before
' sending it through CertificateHelper. It passes each successful response to ProccessDocumentXML,
' which writes the response to disk, checks it, saves it to the database, extracts the PDF into
' the case store and may copy it into the case folder under AppDirectory. When a PDF is already
' stored and overwrite is off, the fetch is skipped and only the copy step runs. GetSystemTable is
' a separate path that requests one named system table and saves the reply in a folder for the
' current day.
Imports System.IO
Imports System.Xml
Imports System.ComponentModel
Imports CertificateBinding

Namespace CalleRa
Partial Public Class XtraForm1
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Errors build up across the list: ret seeds each DocParam's DocErr and is read back after
    ''' processing, so later documents keep earlier messages. An empty result means no response was
    ''' reported as unsuccessful. Exit Function on cancellation never assigns the function's return
    ''' value, so a cancelled run returns Nothing rather than ret.
    ''' </summary>
    Private Function DownloadDocuments(ByVal DocumentIDList As List(Of String), ByVal RequestHeaderXml As String, XmlFilesPath As String, mRequestID As String, mImportID As Long, mCaseDisplayIdentifier As String, IsOverwrite As Boolean, TblID As String, TikDocsDir As String, worker As BackgroundWorker, e As System.ComponentModel.DoWorkEventArgs) As String
        Dim ret As String = ""
        If worker.CancellationPending Then
            e.Cancel = True
            Exit Function
        End If
        Try
            Dim mRequest As String = ""
            ' The local store for this case. The existence of <id>.Pdf here decides whether a
            ' document is fetched again.
            Dim documentPath As String = CourtDocumentHub.AppDirectory & "\DOCS\NETM\" & mCaseDisplayIdentifier & "\"
            Dim xlres As String = ""
            ' XmlFilesPath is concatenated with no separator, so it must already end with a
            ' backslash.
            If Not Directory.Exists(XmlFilesPath & "DOCS") Then
                Directory.CreateDirectory(XmlFilesPath & "DOCS")
            End If
            For Each retDocID In DocumentIDList
                ' With IsOverwrite False, document "77" is fetched only when 77.Pdf is missing
                ' from documentPath. An existing file sends it to the copy-only branch below.
                If IsOverwrite Or (Not File.Exists(documentPath & retDocID & ".Pdf")) Then
                    mRequest = "<?xml version=""1.0"" encoding=""utf-8""?>"
                    mRequest += "<GetDocumentRequest>"
                    mRequest += RequestHeaderXml
                    mRequest += "<RequestData>"
                    mRequest += "<DocumentID>" & retDocID & "</DocumentID>"
                    mRequest += "<GetAttachments>true</GetAttachments>"
                    mRequest += "</RequestData>"
                    mRequest += "</GetDocumentRequest>"

                    Dim DXml = New XmlDocument
                    ' LoadXml throws if RequestHeaderXml or the document ID breaks well-formedness. The
                    ' outer Catch then returns ret and skips the rest of the list.
                    DXml.LoadXml(mRequest)
                    ' The request is saved before it is sent. For example, mRequestID "12",
                    ' TblID "X", mCaseDisplayIdentifier "a-b" and document "77" give
                    ' "Request-12_X_5_a_b_77.Xml".
                    DXml.Save(XmlFilesPath & "DOCS\" & "Request-" & mRequestID & "_" & TblID & "_5_" & Replace(mCaseDisplayIdentifier, "-", "_") & "_" & retDocID & ".Xml")
                    DXml = Nothing
                    ' Bundles the per-document values for ProccessDocumentXML, with the current
                    ' ret as the starting DocErr.
                    Dim DocParams = New DocParam("", XmlFilesPath, mRequestID, mImportID, mCaseDisplayIdentifier, retDocID, IsOverwrite, TblID, TikDocsDir, ret)
                    ' The request file is already saved at this point, so cancelling here leaves a
                    ' request with no response on disk.
                    If worker.CancellationPending Then
                        e.Cancel = True
                        Exit Function
                    Else
                        worker.ReportProgress(1, retDocID)
                    End If
                    DocParams.mRequest = mRequest
                    Dim iStatusCode As Boolean
                    Try
                        ' iStatusCode and DocParams.FileContent are read after this call as its
                        ' results. An exception is logged and counted as a failed fetch, and the
                        ' loop goes on to the next ID.
                        CertificateHelper.FetchDocument("", mRequest, iStatusCode, DocParams.FileContent)
                    Catch ex As Exception
                        CourtDocumentHub.LogError(ex, "DocumentID : " & retDocID)
                        iStatusCode = False
                    End Try
                    ' A failed fetch adds nothing to ret. It shows up only in the log.
                    If iStatusCode Then
                        ' ProccessDocumentXML appends to DocErr by reference. Copying it back into
                        ' ret carries it into the next document's DocParam.
                        ProccessDocumentXML(DocParams.FileContent, DocParams.XmlFilesPath, DocParams.mRequestID, DocParams.mImportID, DocParams.mCaseDisplayIdentifier, DocParams.retDocID, DocParams.IsOverwrite, DocParams.TblID, DocParams.TikDocsDir, DocParams.DocErr, worker, e)
                        ret = DocParams.DocErr
                    End If
                Else
                    Try
                        If File.Exists(documentPath & retDocID & ".Pdf") Then
                            ' The copy happens only when a case folder is given and PassDocsToTikOnlyOnce
                            ' is off.
                            If TikDocsDir <> "" And Not CourtDocumentHub.PassDocsToTikOnlyOnce Then
                                If Not Directory.Exists(CourtDocumentHub.AppDirectory & TikDocsDir) Then
                                    Directory.CreateDirectory(CourtDocumentHub.AppDirectory & TikDocsDir)
                                End If
                                If Not Directory.Exists(CourtDocumentHub.AppDirectory & TikDocsDir & "נט המשפט") Then
                                    Directory.CreateDirectory(CourtDocumentHub.AppDirectory & TikDocsDir & "נט המשפט")
                                End If
                                ' With DocsInBaseFolder the PDF goes to the root of TikDocsDir, and
                                ' otherwise into the subfolder. The subfolder is created in both
                                ' cases. An existing target is never overwritten.
                                If CourtDocumentHub.DocsInBaseFolder Then
                                    If Not File.Exists(CourtDocumentHub.AppDirectory & TikDocsDir & retDocID & ".Pdf") Then
                                        File.Copy(documentPath & retDocID & ".Pdf", CourtDocumentHub.AppDirectory & TikDocsDir & retDocID & ".Pdf")
                                    End If
                                Else
                                    If Not File.Exists(CourtDocumentHub.AppDirectory & TikDocsDir & "נט המשפט\" & retDocID & ".Pdf") Then
                                        File.Copy(documentPath & retDocID & ".Pdf", CourtDocumentHub.AppDirectory & TikDocsDir & "נט המשפט\" & retDocID & ".Pdf")
                                    End If
                                End If

                            End If
                        End If
                    Catch ex As Exception
                        ' A copy failure is logged without the exception, and the loop goes on to
                        ' registration.
                        CourtDocumentHub.LogError(Nothing, "GetDocumentByID : LineNo - 2156 " & documentPath & retDocID & ".Pdf TikDocsDir : " & TikDocsDir)
                    End Try
                End If
                ' This runs whether or not the fetch succeeded. The registered path follows the
                ' same DocsInBaseFolder choice as the copy, and the hash is reported with
                ' progress code 8.
                If Not CourtDocumentHub.IsNotMDocsRelated Then
                    Try
                        ' The hash returned by AddDocToListByAddIn is reported with progress code
                        ' 8 as a string.
                        Dim DocumentHash As Integer
                        If CourtDocumentHub.DocsInBaseFolder Then
                            DocumentHash = CourtDocumentHub.AddDocToListByAddIn(mCaseDisplayIdentifier, CourtDocumentHub.AppDirectory & TikDocsDir & retDocID & ".Pdf", "")
                        Else
                            DocumentHash = CourtDocumentHub.AddDocToListByAddIn(mCaseDisplayIdentifier, CourtDocumentHub.AppDirectory & TikDocsDir & "נט המשפט\" & retDocID & ".Pdf", "")
                        End If
                        worker.ReportProgress(8, CStr(DocumentHash))
                    Catch ex As Exception
                        CourtDocumentHub.LogError(Nothing, "GetDocumentByID : LineNo - 2107 חסר הקובץ" & CourtDocumentHub.AppDirectory & TikDocsDir & "נט המשפט\" & retDocID & ".Pdf")
                        ' A missing or failing document is skipped. Continue For has the same
                        ' effect as falling through, since this is the end of the loop body.
                        Continue For
                    End Try
                End If

            Next
            Return ret
        Catch ex As Exception
            ' Any exception not caught inside the loop, such as a LoadXml failure, ends the whole
            ' list here and returns the errors gathered so far.
            CourtDocumentHub.LogError(ex, "")
            Return ret
        End Try
    End Function
    ''' <summary>
    ''' The response file name matches the request file without the "Request-" prefix, e.g.
    ''' "12_X_5_a_b_77.Xml". DocErr gets a line only when the saved response is judged unsuccessful.
    ''' FileContent is cleared by reference, so the caller's copy is dropped too.
    ''' </summary>
    Public Function ProccessDocumentXML(ByRef FileContent As String, ByVal XmlFilesPath As String, ByVal mRequestID As String, ByVal mImportID As Long, ByVal mCaseDisplayIdentifier As String, ByVal retDocID As String, ByVal IsOverwrite As Boolean, ByVal TblID As String, ByVal TikDocsDir As String, ByRef DocErr As String, worker As BackgroundWorker, e As DoWorkEventArgs)
        Dim Resaon As String = ""
        Dim _NewFileName As String = ""
        Dim documentPath As String = CourtDocumentHub.AppDirectory & "\DOCS\NETM\" & mCaseDisplayIdentifier & "\"
        _NewFileName = XmlFilesPath & "DOCS\" & mRequestID & "_" & TblID & "_5_" & Replace(mCaseDisplayIdentifier, "-", "_") & "_" & retDocID & ".Xml"
        Try
            ' The response is written as UTF-8 in chunks of 65536 bytes, since the array's upper
            ' bound is 65535. FileMode.Create replaces any earlier response file for the same
            ' document.
            Using sourcemStream As New MemoryStream(System.Text.Encoding.UTF8.GetBytes(FileContent))
                Using destfstream As New FileStream(_NewFileName, FileMode.Create, FileAccess.Write)
                    Dim bytebuffer(65535) As Byte
                    Dim bytesread As Integer = 0
                    bytesread = sourcemStream.Read(bytebuffer, 0, bytebuffer.Length)
                    While (bytesread > 0)
                        destfstream.Write(bytebuffer, 0, bytesread)
                        bytesread = sourcemStream.Read(bytebuffer, 0, bytebuffer.Length)
                    End While
                    destfstream.Close()
                End Using
                sourcemStream.Close()
            End Using
        Catch ex As Exception
            CourtDocumentHub.LogError(ex, "GetDocumentByID : LineNo - 1932 " & _NewFileName)
        End Try
        ' This check catches a failed write above. A missing file is only logged and is not added
        ' to DocErr.
        If File.Exists(_NewFileName) Then
            ' IsResponseSuccessful fills Resaon, which is used only when the response is rejected.
            If CourtDocumentHub.IsResponseSuccessful(_NewFileName, Resaon) Then
                Try
                    Dim tmpStr As String = ""
                    ' The PDF is extracted only when the database save returns True. A False
                    ' result ends processing silently.
                    If SaveDocumentXmlToDatabase(mCaseDisplayIdentifier, mRequestID, mImportID, _NewFileName, "Document", IsOverwrite, tmpStr, worker, e) Then
                        ' Progress code 6 carries the status text, with the pending count when
                        ' _pendingDocuments exists. Otherwise code 9 also reports the detail that
                        ' SaveDocumentXmlToDatabase returned in tmpStr.
                        If Not Me._pendingDocuments Is Nothing Then
                            worker.ReportProgress(6, "מייבא ומעדכן מסמך בתיק : " & retDocID & " - " & Me._pendingDocuments.Count)
                        Else
                            worker.ReportProgress(6, "מייבא ומעדכן מסמך בתיק : " & retDocID)
                            worker.ReportProgress(9, retDocID & " - " & tmpStr)
                        End If
                        ' This is taken before extraction, so the check below can tell a PDF
                        ' written by this response from one that was already there.
                        Dim _PdfFileExists As Boolean = File.Exists(documentPath & retDocID & ".Pdf")
                        If CourtDocumentHub.SaveDocumentFromXmlStream(_NewFileName, retDocID, documentPath, IsOverwrite) Then
                            Try
                                If File.Exists(documentPath & retDocID & ".Pdf") Then
                                    ' Without PassDocsToTikOnlyOnce, an existing PDF is always copied to
                                    ' the case folder. With it, the PDF is copied only if it
                                    ' did not exist before this response was saved.
                                    If TikDocsDir <> "" And (Not CourtDocumentHub.PassDocsToTikOnlyOnce Or (CourtDocumentHub.PassDocsToTikOnlyOnce And Not _PdfFileExists)) Then
                                        If Not Directory.Exists(CourtDocumentHub.AppDirectory & TikDocsDir) Then Directory.CreateDirectory(CourtDocumentHub.AppDirectory & TikDocsDir)
                                        If Not Directory.Exists(CourtDocumentHub.AppDirectory & TikDocsDir & "נט המשפט") Then Directory.CreateDirectory(CourtDocumentHub.AppDirectory & TikDocsDir & "נט המשפט")
                                        If CourtDocumentHub.DocsInBaseFolder Then
                                            If Not File.Exists(CourtDocumentHub.AppDirectory & TikDocsDir & retDocID & ".Pdf") Then
                                                File.Copy(documentPath & retDocID & ".Pdf", CourtDocumentHub.AppDirectory & TikDocsDir & retDocID & ".Pdf")
                                            End If
                                        Else
                                            If Not File.Exists(CourtDocumentHub.AppDirectory & TikDocsDir & "נט המשפט\" & retDocID & ".Pdf") Then
                                                File.Copy(documentPath & retDocID & ".Pdf", CourtDocumentHub.AppDirectory & TikDocsDir & "נט המשפט\" & retDocID & ".Pdf")
                                            End If
                                        End If
                                    End If
                                End If
                            Catch ex As Exception
                                CourtDocumentHub.LogError(Nothing, "ProccessDocumentXML : LineNo - 2322 " & documentPath & retDocID & ".Pdf TikDocsDir : " & TikDocsDir)
                            End Try
                        End If
                    End If
                Catch ex As Exception
                    CourtDocumentHub.LogError(Nothing, "ProccessDocumentXML : LineNo - 2152 חסר הקובץ" & _NewFileName)
                End Try
            Else
                ' With DocErr empty, ID "77" and reason "R", DocErr becomes "77-R". Later entries
                ' are added on new lines after a CrLf.
                DocErr = DocErr & IIf(DocErr <> "", vbCrLf, "") & retDocID & "-" & Resaon
            End If
        Else
            CourtDocumentHub.LogError(Nothing, "ProccessDocumentXML : LineNo - 2158 חסר הקובץ" & _NewFileName)
        End If

        FileContent = Nothing
        ' Runs after every document, whatever the outcome above.
        Call ReleaseMemory()
    End Function

    ''' <summary>
    ''' No return type is declared, so the result is Object. It returns False when the credentials
    ''' are missing and Nothing on every other path. It shows message boxes, so it needs a thread
    ''' that can show UI.
    ''' </summary>
    Public Function GetSystemTable(ByVal SysTbl As String)
        If CourtDocumentHub.UserId = "" Or CourtDocumentHub.SmartCardPin = "" Or CourtDocumentHub.CertificateSerialNumber = "" Then
            MessageBox.Show("לא מוגדרים פרטי כרטיס חכם, תעודת זהות וססמא")
            Return False
        End If
        Dim certfiledir As String = CourtDocumentHub.AppDirectory & "\DOCS\NETM\SystemTables\" & SysTbl
        ' Replies go into one folder per day, named CaseData plus the date as yyyyMMdd, with a
        ' SystemTables subfolder.
        Dim XmlPath As String = CourtDocumentHub.AppDirectory & "\NetM\" & "CaseData" & Date.Today.ToString("yyyyMMdd") & "\" & "SystemTables\"
        If Not Directory.Exists(certfiledir) Then
            Directory.CreateDirectory(certfiledir)
        End If
        If Not Directory.Exists(XmlPath) Then
            Directory.CreateDirectory(XmlPath)
        End If
        Dim strErr = ""
        ' The certificate must initialize before any request is sent. On failure, its error text
        ' is shown and nothing is written.
        If Not (CertificateHelper.TryInitializeCertificate(strErr)) Then
            MessageBox.Show(strErr)
            Exit Function
        End If
        Dim mRequest As String = "<?xml version=""1.0"" encoding=""utf-8""?>"
        mRequest += "<SystemTableRequest>"
        mRequest += "<RequestHeader>"
        mRequest += "<RequestId>1</RequestId>"
        mRequest += "<UserType>תז</UserType>"
        mRequest += "<UserId>" & CourtDocumentHub.UserId & "</UserId>"
        mRequest += "</RequestHeader>"
        mRequest += "<RequestData>"
        ' SysTbl is inserted as given. It also names the folder created above and the saved file.
        mRequest += "<TableName>" & SysTbl & "</TableName>"
        mRequest += "</RequestData>"
        mRequest += "</SystemTableRequest>"
        Dim certfile As String = "F:\certs\123456782.cer"
        Dim iStatusCode As Boolean
        Dim DocumentResponse As String = CertificateHelper.GetSystemTable(certfile, mRequest, iStatusCode)
        If iStatusCode = False Then
            MessageBox.Show(DocumentResponse & vbCrLf & "יתכן שהכרטיס החכם אינו בתוקף או אינו מורשה בתיק" & vbCrLf & "או שאתר נט המשפט אינו זמין")
            Exit Function
        End If
        ' Every backslash in the reply is replaced with a forward slash before it is parsed and
        ' saved.
        DocumentResponse = Replace(DocumentResponse, "\", "/")
        Dim _NewFileName As String = XmlPath & SysTbl & ".Xml"
        ' This is always True here, because a failed status has already exited above.
        If iStatusCode Then
            Dim DXml = New XmlDocument
            DXml.LoadXml(DocumentResponse)
            DXml.Save(_NewFileName)
            DXml = Nothing
        End If
    End Function
End Class
End Namespace
