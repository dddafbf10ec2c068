' Imports one court case from the remote service into local folders and the database, and shows
' the import's progress and result on the form. GetXMLDataFile3 takes the BackgroundWorker and its
' DoWork arguments. It makes sure a certificate is ready, then sends seven requests in a fixed
' order. It saves each request and reply as XML files, passes good replies to
' SaveTableXmlToDatabase and DownloadDocuments, and finally records success or the gathered error
' text in CaseIdentification. State shared through CourtDocumentHub (IsCertificateLoaded,
' CaseDocsDirs, NetDataConnection) carries over between calls. Progress codes it reports are
' turned into label text by ShowImportProgress, and EndImport reports the outcome and reloads the
' grid and tree.
Imports System.Data.OleDb
Imports System.IO
Imports System.Xml
Imports CertificateBinding
Namespace CalleRa
Partial Public Class XtraForm1
	Inherits DevExpress.XtraEditors.XtraForm

	''' <summary>
	''' Returns False when setup fails: file tables, smart card details, certificate, connection, or
	''' a refused first request. Returns True after all seven requests have run, whatever their own
	''' results were. If cancellation is pending before the requests, e.Cancel is set and the
	''' function reaches its end without a Return, so it yields the default False.
	''' </summary>
	Public Function GetXMLDataFile3(mCaseDisplayIdentifier As String, OnlyOne As Boolean, IsOverwrite As Boolean, worker As System.ComponentModel.BackgroundWorker, e As System.ComponentModel.DoWorkEventArgs) As Boolean
		Dim result, replyPath As String
		Dim succeeded As Boolean
		Dim SearchServiceUrl As String = ""
		Dim requestHeader As String = ""
		Dim TotalSeconds As Long
		Dim TotalSecondsYear As Long
		Dim doc1, doc3, doc7, doc9, doc11, doc15, doc17 As String
		Dim LastExcMessage As String = ""
		Dim str As String = ""
		Dim ListDocs As List(Of String)
		Dim strDocs As String = ""
		' TotalSeconds counts seconds from a fixed start of 2015-01-01. It stamps the request
		' header and every saved file name, so runs at different seconds do not collide. For
		' example, one day after that start it is 86400.
		Dim st As DateTime = New Date(2015, 1, 1)
		Dim dt As Date = DateTime.Now
		Dim elapsedTicks As Long = dt.Ticks - st.Ticks
		Dim elapsed As New TimeSpan(elapsedTicks)
		' Without the file type tables nothing can be imported, so the user is told and the method
		' stops before any folder or request is made.
		If CourtDocumentHub.LoadFileTypeTables() = False Then
			MessageBox.Show("בעיה בקבצי התקנה ראשוניים")
			Return False
		End If
		' TimeSpan.TotalSeconds is a Double; assigning it to a Long rounds away the fractional
		' second.
		TotalSeconds = elapsed.TotalSeconds
		Dim stYear As DateTime
		' TotalSecondsYear counts from January 1 of the current year, so one minute after midnight
		' on that day it is 60.
		stYear = New Date(Year(Date.Today), 1, 1)
		Dim sinceYearStart As TimeSpan
		sinceYearStart = dt - stYear
		TotalSecondsYear = sinceYearStart.TotalSeconds

		' A certificate file on disk is tried first on every call. When it loads, the smart card
		' details below are not needed.
		If File.Exists(CourtDocumentHub.CertificateFilePath) Then
			If CertificateHelper.LoadCertificateFile(CourtDocumentHub.CertificateFilePath) Then
				CourtDocumentHub.IsCertificateLoaded = True
			End If
		End If
		If CourtDocumentHub.IsCertificateLoaded = False Then
			' Both the user id and the PIN must be set before the smart card path is tried.
			If CourtDocumentHub.UserId = "" Or CourtDocumentHub.SmartCardPin = "" Then
				MessageBox.Show("לא מוגדרים פרטי כרטיס חכם, תעודת זהות וססמא")
				Return False
			End If
		End If
		If CourtDocumentHub.IsCertificateLoaded = False Then
			' On failure TryInitializeCertificate fills LastExcMessage, which is shown through
			' progress code 10. On success the flag stays set, so later calls skip this block
			' until a refused session clears it.
			If Not CertificateHelper.TryInitializeCertificate(LastExcMessage) Then
				worker.ReportProgress(10, LastExcMessage)
				Return False
			Else
				worker.ReportProgress(11, "")
				CourtDocumentHub.IsCertificateLoaded = True
			End If
		End If

		Dim InitDir As String = CourtDocumentHub.AppDirectory & "\DOCS\NETM\" & mCaseDisplayIdentifier & ""
		' One folder per day and case, e.g. AppDirectory\NetM\CaseData followed by the yyyyMMdd
		' date, then \12-3\. Runs on the same day share it and are kept apart by TotalSeconds in
		' the file names.
		Dim destDirectory As String = CourtDocumentHub.AppDirectory & "\NetM\CaseData" & DateTime.Today.ToString("yyyyMMdd") & "\" & mCaseDisplayIdentifier & "\"

		' CreateDirectory also builds any missing parent folders.
		If Not System.IO.Directory.Exists(InitDir) Then
			System.IO.Directory.CreateDirectory(InitDir)
		End If
		If Not System.IO.Directory.Exists(destDirectory) Then
			System.IO.Directory.CreateDirectory(destDirectory)
		End If
		' NetDataConnection is used by the CaseIdentification update at the end, so a failed
		' connection stops the import before any request is sent.
		If Not CourtDocumentHub.EnsureNetDataConnection() Then
			Return False
		End If
		Try
			worker.ReportProgress(4, mCaseDisplayIdentifier & "")

			' If building the header throws, the error is logged and requestHeader stays "". The
			' requests below are still built with it.
			requestHeader = CourtDocumentHub.BuildRequestHeaderXml(TotalSeconds, CourtDocumentHub.UserId, mCaseDisplayIdentifier)
		Catch ex As Exception
			CourtDocumentHub.LogError(ex, "LineNo : 1160")
		End Try
		Dim caseDocsDir As String = ""
		Try
			' CaseDocsDirs caches the documents folder per case, so GetDocumentsDirectory runs only
			' the first time a case is seen. If the lookup throws, caseDocsDir stays "".
			If Not CourtDocumentHub.CaseDocsDirs.ContainsKey(mCaseDisplayIdentifier) Then
				caseDocsDir = GetDocumentsDirectory(mCaseDisplayIdentifier)
				CourtDocumentHub.CaseDocsDirs.Add(mCaseDisplayIdentifier, caseDocsDir)
			Else
				caseDocsDir = CourtDocumentHub.CaseDocsDirs(mCaseDisplayIdentifier)
			End If
		Catch ex As Exception
			CourtDocumentHub.LogError(ex, "LineNo : 1221")
		End Try
		' Trim keeps a whitespace-only folder from counting as a real folder in the check below.
		caseDocsDir = caseDocsDir.Trim

		' An empty folder is still reported, so the label from a previous case is cleared.
		If caseDocsDir = "" Then
			worker.ReportProgress(0, "")
		Else
			' Without DocsInBaseFolder, a fixed subfolder name is appended to the case folder in the
			' progress text.
			If CourtDocumentHub.DocsInBaseFolder Then
				worker.ReportProgress(0, caseDocsDir)
			Else
				worker.ReportProgress(0, caseDocsDir & "נט המשפט\")
			End If
		End If
		' Cancellation is checked only here in this method. Once the requests start, all seven are
		' attempted.
		If worker.CancellationPending Then
			e.Cancel = True
		Else
			Dim doc As New XmlDocument

			Try
				' Each request is an XML declaration plus one root element wrapping the shared
				' header. With an empty header it is still well-formed and parses below.
				doc1 = "<?xml version=""1.0"" encoding=""utf-8""?>"
				doc1 &= "<GetSubbmissionsByCase>"
				doc1 &= requestHeader
				doc1 &= "</GetSubbmissionsByCase>"
				' The first reply also checks the session. If succeeded comes back
				' False, IsCertificateLoaded is cleared so the next call sets up the certificate again,
				' and none of the later six requests run. Later steps that get a False token only
				' skip saving and processing their reply.
				result = CertificateHelper.FetchCaseSubmission(SearchServiceUrl, doc1, succeeded)
				If Not succeeded Then
					worker.ReportProgress(12, result + "יתכן שהכרטיס החכם אינו בתוקף או אינו מורשה בתיק")
					CourtDocumentHub.IsCertificateLoaded = False
					Return False
				End If
				worker.ReportProgress(5, "")
				doc = New XmlDocument
				doc.LoadXml(doc1)
				' Files are named Request-<TotalSeconds>_<kind>_<case>.Xml for the request and
				' <TotalSeconds>_<kind>_<case>.Xml for the reply, with dashes in the case id
				' turned into underscores. With TotalSeconds 86400 and case 12-3 this gives
				' Request-86400_1_12_3.Xml and 86400_1_12_3.Xml.
				doc.Save(destDirectory & "Request-" & TotalSeconds & "_1_" & Replace(mCaseDisplayIdentifier, "-", "_") & ".Xml")
				doc = Nothing
				replyPath = destDirectory & TotalSeconds & "_1_" & Replace(mCaseDisplayIdentifier, "-", "_") & ".Xml"
				' Always True at this point, since a False result returned above.
				If succeeded Then
					doc = New XmlDocument
					doc.LoadXml(result)
					doc.Save(replyPath)
					doc = Nothing
					' IsResponseSuccessful reads the saved reply file. A refusal with an empty
					' message adds nothing to str, so the case can still be recorded as imported
					' without errors.
					If Not CourtDocumentHub.IsResponseSuccessful(replyPath, LastExcMessage) Then
						If LastExcMessage <> "" Then str = "Activity" + "-" + LastExcMessage
					Else
						' The same section name selects the table for SaveTableXmlToDatabase and
						' the id list for GetDocumentIdsFromXml.
						SaveTableXmlToDatabase(mCaseDisplayIdentifier, TotalSeconds, TotalSecondsYear, replyPath, "Activity", IsOverwrite, worker, e)
						ListDocs = CourtDocumentHub.GetDocumentIdsFromXml(replyPath, "Activity")
						If ListDocs IsNot Nothing Then
							If ListDocs.Count > 0 Then
								' A non-empty result from DownloadDocuments is added to str, so it
								' marks the case WithErrores at the end. The kind number "1" is
								' passed along with the folder and timestamps.
								strDocs = DownloadDocuments(ListDocs, requestHeader, destDirectory, TotalSeconds, TotalSecondsYear, mCaseDisplayIdentifier, IsOverwrite, "1", caseDocsDir, worker, e)
							End If
							ListDocs.Clear()
						End If
						If strDocs <> "" Then
							str = "Activity" + "-" + "Docs-" + strDocs
						End If
					End If
				Else

				End If
			Catch ex As Exception
				CourtDocumentHub.LogError(ex, "Activity")
			End Try
			Try
				doc3 = "<?xml version=""1.0"" encoding=""utf-8""?>"
				doc3 &= "<GetDecisionRequest>"
				doc3 &= requestHeader
				doc3 &= "</GetDecisionRequest>"
				result = CertificateHelper.FetchDecisionList(SearchServiceUrl, doc3, succeeded)
				' Any "\message" in the reply becomes "/message" before parsing, so text like
				' <\message> turns into a closing tag.
				result = Replace(result, "\message", "/message")
				doc = New XmlDocument
				doc.LoadXml(doc3)
				doc.Save(destDirectory & "Request-" & TotalSeconds & "_3_" & Replace(mCaseDisplayIdentifier, "-", "_") & ".Xml")
				doc = Nothing
				replyPath = destDirectory & TotalSeconds & "_3_" & Replace(mCaseDisplayIdentifier, "-", "_") & ".Xml"
				' From this request on, an unsuccessful fetch only skips saving and processing
				' this reply; the next request still runs.
				If succeeded Then
					doc = New XmlDocument
					doc.LoadXml(result)
					doc.Save(replyPath)
					doc = Nothing
					If Not CourtDocumentHub.IsResponseSuccessful(replyPath, LastExcMessage) Then
						' Errors are joined with a line break only after the first one, e.g.
						' "Activity-x" then "Decision-y" gives "Activity-x" CRLF "Decision-y".
						If LastExcMessage <> "" Then str = str & IIf(str <> "", vbCrLf, "") & "Decision" & "-" & LastExcMessage
					Else
						SaveTableXmlToDatabase(mCaseDisplayIdentifier, TotalSeconds, TotalSecondsYear, replyPath, "Decision", IsOverwrite, worker, e)
						' strDocs is reset for each section so the previous section's document
						' result is not reported again.
						strDocs = ""
						ListDocs = CourtDocumentHub.GetDocumentIdsFromXml(replyPath, "Decision")
						If ListDocs IsNot Nothing Then
							If ListDocs.Count > 0 Then
								strDocs = DownloadDocuments(ListDocs, requestHeader, destDirectory, TotalSeconds, TotalSecondsYear, mCaseDisplayIdentifier, IsOverwrite, "3", caseDocsDir, worker, e)
							End If
							ListDocs.Clear()
						End If
						If strDocs <> "" Then
							str = str & IIf(str <> "", vbCrLf, "") & "Decision-Docs" & "-" & strDocs
						End If
					End If
				Else

				End If
			Catch ex As Exception
				CourtDocumentHub.LogError(ex, "Decision")
			End Try
			Try
				doc7 = "<?xml version=""1.0"" encoding=""utf-8""?>"
				doc7 &= "<GetPartiesByCase>"
				doc7 &= requestHeader
				doc7 &= "</GetPartiesByCase>"
				result = CertificateHelper.FetchCaseParties(SearchServiceUrl, doc7, succeeded)
				result = Replace(result, "\message", "/message")
				doc = New XmlDocument
				doc.LoadXml(doc7)
				doc.Save(destDirectory & "Request-" & TotalSeconds & "_7_" & Replace(mCaseDisplayIdentifier, "-", "_") & ".Xml")
				doc = Nothing
				replyPath = destDirectory & TotalSeconds & "_7_" & Replace(mCaseDisplayIdentifier, "-", "_") & ".Xml"
				If succeeded Then
					doc = New XmlDocument
					doc.LoadXml(result)
					doc.Save(replyPath)
					doc = Nothing
					If Not CourtDocumentHub.IsResponseSuccessful(replyPath, LastExcMessage) Then
						If LastExcMessage <> "" Then str = str & IIf(str <> "", vbCrLf, "") & "Data" & "-" & LastExcMessage
					Else
						' Parties replies go under the section name "Data", which is also the
						' error label.
						SaveTableXmlToDatabase(mCaseDisplayIdentifier, TotalSeconds, TotalSecondsYear, replyPath, "Data", IsOverwrite, worker, e)
						strDocs = ""
						ListDocs = CourtDocumentHub.GetDocumentIdsFromXml(replyPath, "Data")
						If ListDocs IsNot Nothing Then
							If ListDocs.Count > 0 Then
								strDocs = DownloadDocuments(ListDocs, requestHeader, destDirectory, TotalSeconds, TotalSecondsYear, mCaseDisplayIdentifier, IsOverwrite, "7", caseDocsDir, worker, e)
							End If
							ListDocs.Clear()
						End If
						If strDocs <> "" Then
							str = str & IIf(str <> "", vbCrLf, "") & "Data-Docs" & "-" & strDocs
						End If
					End If
				Else

				End If
			Catch ex As Exception
				CourtDocumentHub.LogError(ex, "Data")
			End Try
			Try
				doc9 = "<?xml version=""1.0"" encoding=""utf-8""?>"
				doc9 &= "<GetPleasListByCase>"
				doc9 &= requestHeader
				doc9 &= "</GetPleasListByCase>"
				result = CertificateHelper.FetchPleaList(SearchServiceUrl, doc9, succeeded)
				result = Replace(result, "\message", "/message")
				doc = New XmlDocument
				doc.LoadXml(doc9)
				doc.Save(destDirectory & "Request-" & TotalSeconds & "_9_" & Replace(mCaseDisplayIdentifier, "-", "_") & ".Xml")
				doc = Nothing
				replyPath = destDirectory & TotalSeconds & "_9_" & Replace(mCaseDisplayIdentifier, "-", "_") & ".Xml"
				If succeeded Then
					doc = New XmlDocument
					doc.LoadXml(result)
					doc.Save(replyPath)
					doc = Nothing
					If Not CourtDocumentHub.IsResponseSuccessful(replyPath, LastExcMessage) Then
						If LastExcMessage <> "" Then str = str & IIf(str <> "", vbCrLf, "") & "Plea" & "-" & LastExcMessage
					Else
						SaveTableXmlToDatabase(mCaseDisplayIdentifier, TotalSeconds, TotalSecondsYear, replyPath, "Plea", IsOverwrite, worker, e)
						strDocs = ""
						ListDocs = CourtDocumentHub.GetDocumentIdsFromXml(replyPath, "Plea")
						If ListDocs IsNot Nothing Then
							If ListDocs.Count > 0 Then
								strDocs = DownloadDocuments(ListDocs, requestHeader, destDirectory, TotalSeconds, TotalSecondsYear, mCaseDisplayIdentifier, IsOverwrite, "9", caseDocsDir, worker, e)
							End If
							ListDocs.Clear()
						End If
						If strDocs <> "" Then
							str = str & IIf(str <> "", vbCrLf, "") & "Plea-Docs" & "-" & strDocs
						End If
					End If
				Else

				End If
			Catch ex As Exception
				CourtDocumentHub.LogError(ex, "Plea")
			End Try
			Try
				doc11 = "<?xml version=""1.0"" encoding=""utf-8""?>"
				doc11 &= "<GetProcessListRequest>"
				doc11 &= requestHeader
				doc11 &= "</GetProcessListRequest>"
				result = CertificateHelper.FetchProcessList(SearchServiceUrl, doc11, succeeded)
				result = Replace(result, "\message", "/message")
				doc = New XmlDocument
				doc.LoadXml(doc11)
				doc.Save(destDirectory & "Request-" & TotalSeconds & "_11_" & Replace(mCaseDisplayIdentifier, "-", "_") & ".Xml")
				doc = Nothing
				replyPath = destDirectory & TotalSeconds & "_11_" & Replace(mCaseDisplayIdentifier, "-", "_") & ".Xml"
				If succeeded Then
					doc = New XmlDocument
					doc.LoadXml(result)
					doc.Save(replyPath)
					doc = Nothing
					If Not CourtDocumentHub.IsResponseSuccessful(replyPath, LastExcMessage) Then
						If LastExcMessage <> "" Then str = str & IIf(str <> "", vbCrLf, "") & "EntityData" & "-" & LastExcMessage
					Else
						' Process list replies use the section name "EntityData".
						SaveTableXmlToDatabase(mCaseDisplayIdentifier, TotalSeconds, TotalSecondsYear, replyPath, "EntityData", IsOverwrite, worker, e)
						strDocs = ""
						ListDocs = CourtDocumentHub.GetDocumentIdsFromXml(replyPath, "EntityData")
						If ListDocs IsNot Nothing Then
							If ListDocs.Count > 0 Then
								strDocs = DownloadDocuments(ListDocs, requestHeader, destDirectory, TotalSeconds, TotalSecondsYear, mCaseDisplayIdentifier, IsOverwrite, "11", caseDocsDir, worker, e)
							End If
							ListDocs.Clear()
						End If
						If strDocs <> "" Then
							str = str & IIf(str <> "", vbCrLf, "") & "EntityData-Docs" & "-" & strDocs
						End If
					End If
				Else

				End If
			Catch ex As Exception
				CourtDocumentHub.LogError(ex, "EntityData")
			End Try
			Try
				doc15 = "<?xml version=""1.0"" encoding=""utf-8""?>"
				doc15 &= "<GetSittingsByCaseID>"
				doc15 &= requestHeader
				doc15 &= "</GetSittingsByCaseID>"
				result = CertificateHelper.FetchSittingsByCaseId(SearchServiceUrl, doc15, succeeded)
				result = Replace(result, "\message", "/message")
				doc = New XmlDocument
				doc.LoadXml(doc15)
				doc.Save(destDirectory & "Request-" & TotalSeconds & "_15_" & Replace(mCaseDisplayIdentifier, "-", "_") & ".Xml")
				doc = Nothing
				replyPath = destDirectory & TotalSeconds & "_15_" & Replace(mCaseDisplayIdentifier, "-", "_") & ".Xml"
				If succeeded Then
					doc = New XmlDocument
					doc.LoadXml(result)
					doc.Save(replyPath)
					doc = Nothing
					If Not CourtDocumentHub.IsResponseSuccessful(replyPath, LastExcMessage) Then
						If LastExcMessage <> "" Then str = str & IIf(str <> "", vbCrLf, "") & "Sitting" & "-" & LastExcMessage
					Else
						' Sittings are always saved with overwrite True, whatever IsOverwrite
						' holds, and no documents are downloaded for them.
						SaveTableXmlToDatabase(mCaseDisplayIdentifier, TotalSeconds, TotalSecondsYear, replyPath, "Sitting", True, worker, e)
					End If
				Else

				End If
			Catch ex As Exception
				CourtDocumentHub.LogError(ex, "Sitting")
			End Try
			Try
				doc17 = "<?xml version=""1.0"" encoding=""utf-8""?>"
				doc17 &= "<GetProtocolListRequest>"
				doc17 &= requestHeader
				doc17 &= "</GetProtocolListRequest>"
				result = CertificateHelper.FetchProtocolList(SearchServiceUrl, doc17, succeeded)
				result = Replace(result, "\message", "/message")
				doc = New XmlDocument
				doc.LoadXml(doc17)
				doc.Save(destDirectory & "Request-" & TotalSeconds & "_17_" & Replace(mCaseDisplayIdentifier, "-", "_") & ".Xml")
				doc = Nothing
				replyPath = destDirectory & TotalSeconds & "_17_" & Replace(mCaseDisplayIdentifier, "-", "_") & ".Xml"
				If succeeded Then
					doc = New XmlDocument
					doc.LoadXml(result)
					doc.Save(replyPath)
					doc = Nothing
					If Not CourtDocumentHub.IsResponseSuccessful(replyPath, LastExcMessage) Then
						If LastExcMessage <> "" Then str = str & IIf(str <> "", vbCrLf, "") & "Protocol" & "-" & LastExcMessage
					Else
						SaveTableXmlToDatabase(mCaseDisplayIdentifier, TotalSeconds, TotalSecondsYear, replyPath, "Protocol", IsOverwrite, worker, e)
						strDocs = ""
						ListDocs = CourtDocumentHub.GetDocumentIdsFromXml(replyPath, "Protocol")
						If ListDocs IsNot Nothing Then
							If ListDocs.Count > 0 Then
								strDocs = DownloadDocuments(ListDocs, requestHeader, destDirectory, TotalSeconds, TotalSecondsYear, mCaseDisplayIdentifier, IsOverwrite, "17", caseDocsDir, worker, e)
							End If
							ListDocs.Clear()
						End If
						If strDocs <> "" Then
							str = str & IIf(str <> "", vbCrLf, "") & "Protocol-Docs" & "-" & strDocs
						End If
					End If

				Else

				End If
			Catch ex As Exception
				CourtDocumentHub.LogError(ex, "Protocol")
			End Try
			Try
				Dim updateSql As String
				' An empty str means a clean import: LastImport is stamped and ErrMessage cleared.
				' Otherwise ErrDate is stamped and the collected text is stored.
				If str = "" Then
					If CourtDocumentHub.UseSqlServer Then
						updateSql = "UPDATE [CaseIdentification] SET [LastImport]=?, ErrMessage=?, [WithErrores]=? WHERE [CaseDisplayIdentifier]=?"
					Else
						updateSql = "UPDATE [CaseIdentification] SET [LastImport]=@LastImport, ErrMessage=@ErrMessage, WithErrores=@WithErrores WHERE [CaseDisplayIdentifier]=@CaseDisplayIdentifier"
					End If
				Else
					If CourtDocumentHub.UseSqlServer Then
						updateSql = "UPDATE [CaseIdentification] SET [ErrDate]=?, ErrMessage=?, [WithErrores]=? WHERE [CaseDisplayIdentifier]=?"
					Else

						updateSql = "UPDATE [CaseIdentification] SET [ErrDate]=@ErrDate, ErrMessage=@ErrMessage, WithErrores=@WithErrores WHERE [CaseDisplayIdentifier]=@CaseDisplayIdentifier"

					End If
				End If
				' OleDb binds parameters by position, not by name, so the parameters below must be
				' added in the same order as the placeholders in both SQL forms.
				Dim updateCmd As New OleDbCommand(updateSql, CourtDocumentHub.NetDataConnection)
				If str = "" Then
					updateCmd.Parameters.Add("@LastImport", OleDbType.Date).Value = Now
					updateCmd.Parameters.Add("@ErrMessage", OleDbType.VarChar).Value = ""
					updateCmd.Parameters.Add("@WithErrores", OleDbType.Boolean).Value = False
				Else
					updateCmd.Parameters.Add("@ErrDate", OleDbType.Date).Value = Now
					updateCmd.Parameters.Add("@ErrMessage", OleDbType.VarChar).Value = str
					updateCmd.Parameters.Add("@WithErrores", OleDbType.Boolean).Value = True
				End If
				' A Nothing case id is sent as an empty string rather than as no value.
				updateCmd.Parameters.Add("@CaseDisplayIdentifier", OleDbType.VarChar).Value = If(mCaseDisplayIdentifier, "")
				Dim rowsAffected As Integer = updateCmd.ExecuteNonQuery()
				' Zero matched rows, such as a case id missing from CaseIdentification, is only
				' logged; the method still returns True.
				If Not rowsAffected > 0 Then
					CourtDocumentHub.LogError(Nothing, "GetXMLDataFile3 לא עודכנו נתונים לבסיס הנתונים " & mCaseDisplayIdentifier)
				End If
				updateCmd = Nothing
			Catch ex As Exception
				CourtDocumentHub.LogError(ex, "CaseIdentification")
			End Try
			' Code 2 with empty text clears the progress label, and code 3 marks the case as
			' finished on screen.
			worker.ReportProgress(2, "")
			worker.ReportProgress(3, "")
			Return True

		End If

	End Function

	''' <summary>
	''' Shows bgWorker's progress reports: 0 case folder, 1 document id, 2 "n / m", 3 case done,
	''' 4 case id, 5 session accepted, 6 status text, 7 "current-max", 8 document registration
	''' result, 9 "document - text", 10 certificate error, 11 certificate loaded, 12 session refused.
	''' </summary>
	Private Sub ShowImportProgress(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles bgWorker.ProgressChanged
		Dim text As String = CStr(e.UserState)
		Select Case e.ProgressPercentage
			Case 0
				LTikDir.Text = text
			Case 1
				LProcess.Visible = True
				LProcess.Text = "מוריד מסמך : " & text
			Case 2
				LProgress.Text = text
			Case 3
				' Code 3 stamps the finish time and hides the document line shown by code 1.
				LEntityatWork.Text = "עדכון התיק הסתיים : " & Date.Now
				LMsg.Text = ""
				LProcess.Visible = False
			Case 4
				LEntityatWork.Text = "מעדכן תיק : " & text
			Case 5
				LMsg.Text = "התקבלה תשובה מנט המשפט"
			Case 6, 9, 10, 12
				LMsg.Text = text
			Case 7
				' Code 7 expects "current-max", e.g. "3-10" gives Maximum 10 and Value 3. Maximum
				' is set first so a Value above the old maximum is not rejected.
				Dim parts() As String = Split(text, "-")
				ProgressBar2.Maximum = CInt(parts(1))
				ProgressBar2.Value = CInt(parts(0))
			Case 8
				LProcess.Text = "רישום מסמך : " & text
			Case 11
				LMsg.Text = "התעודה נטענה"
		End Select
	End Sub

	''' <summary>
	''' Tells that the case update ended, was stopped or failed, then reloads the case list and the
	''' case tree on screen so the imported rows and documents show. During a walk over all cases
	''' nothing is reloaded, so the rows stay under the walk's index; the walk reloads at its end.
	''' </summary>
	Private Sub EndImport(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgWorker.RunWorkerCompleted
		If e.Error IsNot Nothing Then
			LMsg.Text = "העדכון נכשל : " & e.Error.Message
		ElseIf e.Cancelled Then
			LMsg.Text = "העדכון נעצר על ידי המשתמש"
		Else
			' e.Result is shown with one decimal, so 12.34 appears as 12.3.
			LProgress.Text = String.Format("{0:0.0} שניות", e.Result)
		End If
		If _isRunning Then Exit Sub
		LoadCaseGrid()
		' The tree is rebuilt only when TreeList1.Tag holds a value, which is passed to InitTree.
		If TreeList1.Tag IsNot Nothing Then InitTree(TreeList1.Tag, True)
	End Sub

End Class
End Namespace
