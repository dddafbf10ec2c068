' Finds a client certificate, either from a file or from the current user's personal store, and
' keeps it in the module-level ActiveCertificate. Each CalleRa service method then attaches that
' certificate to its outgoing call. TryInitializeCertificate has to succeed first, because each
' service method checks ActiveCertificate and returns an empty or False result when it is Nothing.
' Requests travel as XML strings, such as the one BuildCaseRequestXml builds, and replies come
' back as return values. The responseXml parameters are passed by value, so nothing written to
' them reaches the caller. The certificate and service methods catch their failures and report
' them through succeeded, errorMessage or the returned text.
Imports System.Security.Cryptography.X509Certificates

Namespace CertificateBinding
    ''' <summary>
    ''' Because this is a Module, its members are shared, so ActiveCertificate is one value for the
    ''' whole program. Loading a certificate anywhere changes the certificate that every later
    ''' service call sends.
    ''' </summary>
    Module CertificateHelper
#Region "X509Certificate2 Image - Using Byte()"

        Private X509Certificate2Image As X509Certificate2
#End Region
        ''' <summary>
        ''' LoadCertificateFile and EnsureCertificateLoaded set this, and only the outer Catch of
        ''' FetchCaseSubmission clears it. While it is Nothing, no service method contacts a
        ''' service.
        ''' </summary>
        Public ActiveCertificate As X509Certificate2

        ''' <summary>
        ''' Returns True only when the file exists and the X509Certificate2 constructor accepts it.
        ''' A missing path returns False without touching ActiveCertificate. If the constructor
        ''' throws, the exception is caught and the result is also False, and the assignment never
        ''' happens, so a certificate loaded earlier stays in ActiveCertificate.
        ''' </summary>
        Public Function LoadCertificateFile(certificatePath As String) As Boolean
            Try
                If IO.File.Exists(certificatePath) Then
                    ActiveCertificate = New X509Certificate2(certificatePath)
                    If ActiveCertificate Is Nothing Then
                        Return False
                    Else
                        Return True
                    End If
                Else
                    Return False
                End If
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Searches the store only when no certificate is held yet, so a certificate already loaded
        ''' from a file or by an earlier search is reused. errorMessage is written only by
        ''' SelectCertificateFromStore, and only when it fails.
        ''' </summary>
        Private Function EnsureCertificateLoaded(ByRef errorMessage As String) As Boolean
            If ActiveCertificate Is Nothing Then
                ActiveCertificate = SelectCertificateFromStore(errorMessage)
            End If
            If Not ActiveCertificate Is Nothing Then
                Return True
            Else
                Return False
            End If
        End Function
        Public Function TryInitializeCertificate(ByRef errorMessage As String) As Boolean
            Try
                ' A certificate file, when one is set, takes precedence as in GetXMLDataFile3.
                If LoadCertificateFile(CourtDocumentHub.CertificateFilePath) Then Return True

                ' The Boolean from EnsureCertificateLoaded is ignored, and ActiveCertificate is
                ' tested directly, which gives the same answer. A failed LoadCertificateFile
                ' leaves ActiveCertificate alone, so a certificate from an earlier successful load
                ' survives and the store is not searched again.
                EnsureCertificateLoaded(errorMessage)
                If Not ActiveCertificate Is Nothing Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                ' Exceptions that escape the calls above are both returned through errorMessage
                ' and logged.
                errorMessage = ex.Message
                CourtDocumentHub.LogError(ex, "")
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Returns a qualifying certificate from the current user's personal store, or Nothing with
        ''' errorMessage set. Each branch returns as soon as it finds a match, so at most one
        ''' certificate comes back even when several qualify.
        ''' </summary>
        Public Function SelectCertificateFromStore(ByRef errorMessage As String) As X509Certificate2
            Try
                Dim store As New X509Store(StoreName.My, StoreLocation.CurrentUser)
                ' OpenExistingOnly makes a missing store throw instead of being created, and that
                ' exception reaches the Catch at the end of this method.
                store.Open(OpenFlags.OpenExistingOnly)
                Dim certificateFound As Boolean = False
                ' The client ID chooses between two strategies. "82937" lets the user pick
                ' from a dialog, and every other value scans the store silently by serial number.
                Select Case CourtDocumentHub.ClientId
                    Case "82937"
                        Dim allCertificates As X509Certificate2Collection = store.Certificates
                        ' The dialog offers only certificates that are time-valid at this moment.
                        ' The user may select several, and the loop returns the first selected one
                        ' that passes the remaining checks, in collection order.
                        Dim validCertificates As X509Certificate2Collection = allCertificates.Find(X509FindType.FindByTimeValid, Date.Now, False)
                        Dim selectedCertificates As X509Certificate2Collection = X509Certificate2UI.SelectFromCollection(validCertificates, "בחירת הרשאה", "בחר הרשאה מתאימה לעבודה בנט המשפט מהרשימה הנוכחית", X509SelectionFlag.MultiSelection)
                        For Each certificate As X509Certificate2 In selectedCertificates
                            Dim privateKey As System.Security.Cryptography.RSACryptoServiceProvider = Nothing
                            ' Subject.Contains is a substring test, so any subject that includes
                            ' the UserId text anywhere passes this check.
                            If certificate.Subject.Contains(CourtDocumentHub.UserId) Then
                                If certificate.HasPrivateKey = True Then
                                    ' The key is assigned to an RSACryptoServiceProvider variable,
                                    ' so a key of another type raises an exception during
                                    ' conversion. The outer Catch turns that exception into
                                    ' errorMessage and a Nothing return.
                                    privateKey = certificate.PrivateKey
                                    If privateKey.CspKeyContainerInfo.HardwareDevice = True Then
                                        ' Date.Today is midnight. Example: if NotBefore is 09:00
                                        ' today and the time is now 10:00, FindByTimeValid with
                                        ' Date.Now keeps the certificate, but midnight is earlier
                                        ' than NotBefore, so the certificate is rejected until
                                        ' tomorrow. This branch returns without calling
                                        ' BindPinToCertificate.
                                        If Date.Compare(Date.Today, certificate.NotBefore) >= 0 And Date.Compare(Date.Today, certificate.NotAfter) <= 0 Then
                                            Return certificate
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    Case Else
                        Dim privateKey As System.Security.Cryptography.RSACryptoServiceProvider = Nothing
                        Dim certificateIndex As Integer = 0
                        ' Scans every certificate in the store, in store order, with no time
                        ' filter in advance. The date test runs only after the serial number
                        ' matches, so an expired certificate with the right serial number produces
                        ' the expiry message, not the not-found message.
                        For Each certificate As X509Certificate2 In store.Certificates
                            If certificate.Subject.Contains(CourtDocumentHub.UserId) Then
                                If certificate.HasPrivateKey = True Then
                                    privateKey = certificate.PrivateKey
                                    ' On a platform other than Win32NT the hardware-device
                                    ' requirement is dropped. Because Or evaluates both operands,
                                    ' CspKeyContainerInfo is still read there, and the key
                                    ' conversion above still applies.
                                    If privateKey.CspKeyContainerInfo.HardwareDevice = True Or Environment.OSVersion.Platform <> PlatformID.Win32NT Then
                                        ' Here no dialog is shown. A certificate qualifies only if
                                        ' its serial number equals CertificateSerialNumber, on top of
                                        ' the subject, private-key and hardware checks.
                                        If certificate.SerialNumber = CourtDocumentHub.CertificateSerialNumber Then
                                            ' Example with Date.Today at midnight: if NotBefore is
                                            ' 09:00 today, it is later than Today, so the card is
                                            ' reported expired for the whole day. If NotAfter is
                                            ' 09:00 today, it is not earlier than Today, so the
                                            ' card still passes after 09:00 today.
                                            If Date.Compare(certificate.NotBefore, Date.Today) > 0 Or Date.Compare(certificate.NotAfter, Date.Today) < 0 Then
                                                errorMessage = "תוקף הכרטיס פג : " & CourtDocumentHub.UserId
                                                ' Returning here ends the scan, so a later store
                                                ' entry with the same serial number is never
                                                ' examined.
                                                Return Nothing
                                            Else
                                                ' The certificate is passed to BindPinToCertificate
                                                ' together with SmartCardPin before it is
                                                ' returned, so the caller never receives it before
                                                ' that call has run.
                                                CertificateKeyBinder.BindPinToCertificate(certificate, CourtDocumentHub.SmartCardPin)
                                                Return certificate
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next
                End Select
                ' Every match returns earlier, so any path that reaches this point found nothing.
                ' That includes a cancelled dialog and a selection in which no certificate
                ' qualified. The not-found message names UserId.
                If certificateFound = False Then
                    errorMessage = "לא נמצא סרטיפיקט לתעודת זהות : " & CourtDocumentHub.UserId
                    Return Nothing
                End If
            Catch ex As Exception
                ' Errors from opening the store, from the dialog or from converting a private key
                ' end here. They are logged as well as returned through errorMessage.
                errorMessage = ex.Message
                CourtDocumentHub.LogError(ex, "")
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Returns the first certificate in the current user's personal store whose subject matches
        ''' a fixed subject string, or Nothing. The empty Catch swallows the "Unable to find"
        ''' exception and any store error, so Nothing is the only failure signal and nothing is
        ''' logged. The result is not stored in ActiveCertificate.
        ''' </summary>
        Public Function FindNamedCertificate() As X509Certificate2
            Dim foundCertificate As X509Certificate2 = Nothing
            Try

                Dim store As X509Store = New X509Store(StoreName.My, StoreLocation.CurrentUser)

                store.Open(OpenFlags.OpenExistingOnly)

                'List the certificates present in My Store.
                Dim matchingCertificates As X509Certificate2Collection = store.Certificates.Find(X509FindType.FindBySubjectName, "CN=Sample Holder ID_000000000", False)
                If matchingCertificates.Count = 0 Then
                    Throw New Exception("Unable to find certificate!")
                Else
                    ' read (https://msdn.microsoft.com/en-us/library/system.security.cryptography.x509certificates.x509certificate2collection.find(v=vs.110).aspx)
                    foundCertificate = matchingCertificates(0)
                End If

                store.Close()
            Catch ex As Exception
            End Try
            Return foundCertificate
        End Function

#Region "System Tables"
        ''' <summary>
        ''' Builds the request by string concatenation. Values go in unescaped, so callers must pass
        ''' text without XML markup characters. The result has RequestHeader and, when caseNumber is
        ''' not empty, RequestData as sibling top-level elements with no enclosing root. An empty
        ''' caseNumber yields the header alone.
        ''' </summary>
        Public Function BuildCaseRequestXml(requestId As String, userType As String, userId As String, caseNumber As String, caseMonth As String, caseYear As String) As String
            Dim requestXml As String = ""
            requestXml &= "<RequestHeader>"
            requestXml &= "<RequestId>" & requestId & "</RequestId>"
            requestXml &= "<UserType>" & userType & "</UserType>"
            requestXml &= "<UserId>" & userId & "</UserId>"
            requestXml &= "</RequestHeader>"

            If caseNumber <> "" Then
                requestXml &= "<RequestData>"
                requestXml &= "<CaseIdentification>"
                ' If either part is empty, the number goes in a plain CaseID element. Example:
                ' caseNumber 55, month 4 and year 19 instead produce NewCaseIdentification
                ' containing NumeratorGroupID 1, CaseNumber 55, CaseMonth 4 and CaseYear 19.
                If caseMonth = "" Or caseYear = "" Then
                    requestXml &= "<CaseID>" & caseNumber & "</CaseID>"
                Else
                    requestXml &= "<NewCaseIdentification>"
                    requestXml &= "<NumeratorGroupID>1</NumeratorGroupID>"
                    requestXml &= "<CaseNumber>" & caseNumber & "</CaseNumber>"
                    requestXml &= "<CaseMonth>" & caseMonth & "</CaseMonth>"
                    requestXml &= "<CaseYear>" & caseYear & "</CaseYear>"
                    requestXml &= "</NewCaseIdentification>"
                End If
                requestXml &= "</CaseIdentification>"
                requestXml &= "</RequestData>"
            End If
            Return requestXml
        End Function

        ''' <summary>
        ''' Sends requestXml with ActiveCertificate attached and returns the raw reply. An exception
        ''' from the call is logged, and its message becomes the return value with succeeded False.
        ''' Callers must therefore check succeeded before parsing the result as XML. The proxy is
        ''' created before the certificate check.
        ''' </summary>
        Public Function GetSystemTable(responseXml As String, requestXml As String, ByRef succeeded As Boolean) As String
            Try
                Dim systemTableService As New CalleRa.SystemTables.SystemTableSI
                If Not ActiveCertificate Is Nothing Then
                    systemTableService.ClientCertificates.Add(ActiveCertificate)
                    Dim result As String = systemTableService.GetSystemTable(requestXml)
                    succeeded = True
                    Return result
                Else
                    succeeded = False
                    Return ""
                End If
            Catch ex As Exception
                succeeded = False
                CourtDocumentHub.LogError(ex, "")
                Return ex.Message
            End Try
        End Function
#End Region


#Region "Case Parties"
        ''' <summary>
        ''' Failures are split between two Catch blocks. An exception from adding the certificate or
        ''' from GetCaseParties is caught by the inner one and yields an unlogged empty string. Only
        ''' exceptions from creating or disposing the proxy reach the outer one, which logs them and
        ''' returns their message. In both cases succeeded is False.
        ''' </summary>
        Public Function FetchCaseParties(responseXml As String, requestXml As String, ByRef succeeded As Boolean) As String
            Try


                If Not ActiveCertificate Is Nothing Then
                    Using casePartiesService As New CalleRa.CaseParties.CasePartiesSI
                        Try
                            casePartiesService.ClientCertificates.Add(ActiveCertificate)
                            responseXml = casePartiesService.GetCaseParties(requestXml)
                            succeeded = True
                        Catch ex As Exception
                            responseXml = ""
                            succeeded = False
                        End Try
                        casePartiesService.Dispose()
                    End Using
                Else
                    responseXml = ""
                    succeeded = False
                End If

            Catch ex As Exception
                responseXml = ex.Message
                CourtDocumentHub.LogError(ex, "")
                succeeded = False
            End Try
            Return responseXml
        End Function
#End Region


#Region "Decision"
        ''' <summary>
        ''' Uses the same two-level failure handling as FetchCaseParties, with the decision proxy's
        ''' GetDecisionList.
        ''' </summary>
        Public Function FetchDecisionList(responseXml As String, requestXml As String, ByRef succeeded As Boolean) As String
            Try
                If Not ActiveCertificate Is Nothing Then
                    Using decisionService As New CalleRa.Decision.DecisionSI
                        Try
                            decisionService.ClientCertificates.Add(ActiveCertificate)
                            responseXml = decisionService.GetDecisionList(requestXml)
                            succeeded = True
                        Catch ex As Exception
                            responseXml = ""
                            succeeded = False
                        End Try
                        decisionService.Dispose()
                    End Using
                Else
                    responseXml = ""
                    succeeded = False
                End If
            Catch ex As Exception
                responseXml = ex.Message
                CourtDocumentHub.LogError(ex, "")
                succeeded = False
            End Try
            Return responseXml
        End Function
#End Region

#Region "Sittings"
        ''' <summary>
        ''' Uses the same pattern with the meeting proxy. An empty return with succeeded False can
        ''' mean either no certificate or a failed call, and this method does not distinguish the
        ''' two.
        ''' </summary>
        Public Function FetchSittingsByCaseId(responseXml As String, requestXml As String, ByRef succeeded As Boolean) As String
            Try
                If Not ActiveCertificate Is Nothing Then
                    Using meetingService As New CalleRa.Meeting.MeetingSI
                        Try
                            meetingService.ClientCertificates.Add(ActiveCertificate)
                            responseXml = meetingService.GetSittingsByCaseID(requestXml)
                            succeeded = True
                        Catch ex As Exception
                            responseXml = ""
                            succeeded = False
                        End Try
                        meetingService.Dispose()
                    End Using
                Else
                    responseXml = ""
                    succeeded = False
                End If
            Catch ex As Exception
                responseXml = ex.Message
                CourtDocumentHub.LogError(ex, "")
                succeeded = False
            End Try
            Return responseXml
        End Function
#End Region
#Region "Process List"
        ''' <summary>
        ''' Uses the same DecisionSI proxy type as FetchDecisionList, calling GetProcessList. Its
        ''' failure handling matches FetchCaseParties.
        ''' </summary>
        Public Function FetchProcessList(responseXml As String, requestXml As String, ByRef succeeded As Boolean) As String
            Try
                If Not ActiveCertificate Is Nothing Then
                    Using processService As New CalleRa.Decision.DecisionSI
                        Try
                            processService.ClientCertificates.Add(ActiveCertificate)
                            responseXml = processService.GetProcessList(requestXml)
                            succeeded = True
                        Catch ex As Exception
                            responseXml = ""
                            succeeded = False
                        End Try
                        processService.Dispose()
                    End Using
                Else
                    responseXml = ""
                    succeeded = False
                End If
            Catch ex As Exception
                responseXml = ex.Message
                CourtDocumentHub.LogError(ex, "")
                succeeded = False
            End Try
            Return responseXml
        End Function
#End Region

#Region "Protocol List"
        Public Function FetchProtocolList(responseXml As String, requestXml As String, ByRef succeeded As Boolean) As String
            Try
                If Not ActiveCertificate Is Nothing Then
                    Using protocolListService As New CalleRa.ProtocolList.ProtocolListSI
                        Try
                            protocolListService.ClientCertificates.Add(ActiveCertificate)
                            ' The timeout is set before the call so that it applies to
                            ' GetProtocolList. Among the list fetches, only this one changes it.
                            protocolListService.Timeout = 1000000
                            responseXml = protocolListService.GetProtocolList(requestXml)
                            succeeded = True
                        Catch ex As Exception
                            responseXml = ""
                            succeeded = False
                        End Try
                        protocolListService.Dispose()
                    End Using
                Else
                    responseXml = ""
                    succeeded = False
                End If
            Catch ex As Exception
                responseXml = ex.Message
                CourtDocumentHub.LogError(ex, "")
                succeeded = False
            End Try
            Return responseXml
        End Function


#End Region
#Region "Get Document"

        ''' <summary>
        ''' Reports success twice, through the Boolean return and through succeeded, and every path
        ''' sets the two to the same value. The document comes back through documentXml, and
        ''' responseXml is not used. On failure documentXml keeps whatever the caller passed in.
        ''' </summary>
        Public Function FetchDocument(responseXml As String, requestXml As String, ByRef succeeded As Boolean, ByRef documentXml As String) As Boolean
            Dim documentLoaded As Boolean
            Try
                If Not ActiveCertificate Is Nothing Then
                    Using documentService As New CalleRa.Document.DocumentSI
                        ' Here the certificate is added outside the inner Try. An exception at
                        ' this step therefore goes to the outer Catch and is logged without
                        ' requestXml.
                        documentService.ClientCertificates.Add(ActiveCertificate)
                        Try
                            documentService.Timeout = 1000000
                            ' Decompression and the raised timeout are both set on this proxy
                            ' before GetDocument runs, so they apply to that call.
                            documentService.EnableDecompression = True
                            documentXml = documentService.GetDocument(requestXml)
                            succeeded = True
                            documentLoaded = True
                        Catch ex As Exception
                            ' Unlike the inner Catch blocks of the other fetch methods, this one
                            ' logs, and the log text includes the full requestXml.
                            CourtDocumentHub.LogError(ex, "WSGetDocumentRequest : Line : 354 " & requestXml)
                            documentLoaded = False
                            succeeded = False
                        End Try
                        documentService.Dispose()
                    End Using
                Else
                    documentLoaded = False
                    succeeded = False
                End If
            Catch ex As Exception
                documentLoaded = False
                CourtDocumentHub.LogError(ex, "")
                succeeded = False
            End Try
            Return documentLoaded
        End Function
#End Region

#Region "Financial"
        ''' <summary>
        ''' Follows GetSystemTable's handling: a failed call is logged, and its message is returned
        ''' with succeeded False.
        ''' </summary>
        Public Function CalculateMotionFee(responseXml As String, requestXml As String, ByRef succeeded As Boolean) As String
            Try
                Dim financialService As New CalleRa.Financial.FinancialSI
                If Not ActiveCertificate Is Nothing Then
                    financialService.ClientCertificates.Add(ActiveCertificate)
                    Dim result As String = financialService.CalcMotionFee(requestXml)
                    succeeded = True
                    Return result
                Else
                    succeeded = False
                    Return ""
                End If
            Catch ex As Exception
                succeeded = False
                CourtDocumentHub.LogError(ex, "")
                Return ex.Message
            End Try
        End Function

        ''' <summary>
        ''' Same pattern as CalculateMotionFee, calling CalcOpenCaseFee on a new financial proxy.
        ''' </summary>
        Public Function CalculateOpenCaseFee(responseXml As String, requestXml As String, ByRef succeeded As Boolean) As String
            Try
                Dim financialService As New CalleRa.Financial.FinancialSI
                If Not ActiveCertificate Is Nothing Then
                    financialService.ClientCertificates.Add(ActiveCertificate)
                    Dim result As String = financialService.CalcOpenCaseFee(requestXml)
                    succeeded = True
                    Return result
                Else
                    succeeded = False
                    Return ""
                End If
            Catch ex As Exception
                succeeded = False
                CourtDocumentHub.LogError(ex, "")
                Return ex.Message
            End Try
        End Function
#End Region


#Region "Submissions"

        ''' <summary>
        ''' Handles failures like FetchCaseParties, with one difference. An exception reaching the
        ''' outer Catch also sets ActiveCertificate to Nothing. After that, every service call
        ''' returns empty until TryInitializeCertificate loads a certificate again.
        ''' </summary>
        Public Function FetchCaseSubmission(responseXml As String, requestXml As String, ByRef succeeded As Boolean) As String
            Try
                If Not ActiveCertificate Is Nothing Then
                    Using caseSubmissionService As New CalleRa.CaseSubmission.CaseSubmissionSI
                        Try
                            caseSubmissionService.ClientCertificates.Add(ActiveCertificate)
                            responseXml = caseSubmissionService.GetCaseSubmission(requestXml)
                            succeeded = True
                        Catch ex As Exception
                            responseXml = ""
                            succeeded = False
                        End Try
                        caseSubmissionService.Dispose()
                    End Using
                Else
                    responseXml = ""
                    succeeded = False
                End If
            Catch ex As Exception
                responseXml = ex.Message
                ActiveCertificate = Nothing
                CourtDocumentHub.LogError(ex, "")
                succeeded = False
            End Try
            Return responseXml
        End Function
#End Region
#Region "Optional Submissions"

        ''' <summary>
        ''' Follows GetSystemTable's pattern with the optional-submissions proxy. A failed call is
        ''' logged and its message returned.
        ''' </summary>
        Public Function CreateOptionalSubmissions(responseXml As String, requestXml As String, ByRef succeeded As Boolean) As String
            Try

                Dim optionalSubmissionsService As New CalleRa.OptionalSubmissions.OptionalSubmissionsSI
                If Not ActiveCertificate Is Nothing Then
                    optionalSubmissionsService.ClientCertificates.Add(ActiveCertificate)
                    Dim result As String = optionalSubmissionsService.CreateOptionalSubmissions(requestXml)
                    succeeded = True
                    Return result
                Else
                    succeeded = False
                    Return ""
                End If
            Catch ex As Exception
                succeeded = False
                CourtDocumentHub.LogError(ex, "")

                Return ex.Message
            End Try
        End Function

#End Region

#Region "Power Of Attorney"
        ''' <summary>
        ''' Follows the same single-Catch pattern as GetSystemTable with the power-of-attorney
        ''' proxy.
        ''' </summary>
        Public Function CreatePowerOfAttorney(responseXml As String, requestXml As String, ByRef succeeded As Boolean) As String
            Try
                Dim powerOfAttorneyService As New CalleRa.PowerOfAttorney.PowerOfAttorneySI
                If Not ActiveCertificate Is Nothing Then
                    powerOfAttorneyService.ClientCertificates.Add(ActiveCertificate)
                    Dim result As String = powerOfAttorneyService.CreatePowerOfAttorney(requestXml)
                    succeeded = True
                    Return result
                Else
                    succeeded = False
                    Return ""
                End If
            Catch ex As Exception
                CourtDocumentHub.LogError(ex, "")
                succeeded = False

                Return ex.Message
            End Try
        End Function

#End Region
#Region "Power Of Attorney For Batch"
        ''' <summary>
        ''' Has no succeeded flag. A missing certificate returns an empty string, an exception
        ''' returns its message, and a successful call returns the reply. The return value alone
        ''' therefore does not show which of these happened. batchSize is passed straight to the
        ''' proxy.
        ''' </summary>
        Public Function CreatePowerOfAttorneyForBatch(responseXml As String, requestXml As String, batchSize As Integer) As String
            Try
                Dim powerOfAttorneyService As New CalleRa.PowerOfAttorney.PowerOfAttorneySI
                If Not ActiveCertificate Is Nothing Then
                    powerOfAttorneyService.ClientCertificates.Add(ActiveCertificate)
                    Dim result As String = powerOfAttorneyService.CreatePowerOfAttorneyForBatch(requestXml, batchSize)
                    Return result
                Else

                    Return ""
                End If
            Catch ex As Exception
                CourtDocumentHub.LogError(ex, "")
                Return ex.Message
            End Try
        End Function

#End Region
#Region "Create Case"
        ''' <summary>
        ''' Follows GetSystemTable's pattern with the case proxy. Check succeeded before treating
        ''' the return as a reply.
        ''' </summary>
        Public Function CreateCase(responseXml As String, requestXml As String, ByRef succeeded As Boolean) As String
            Try

                Dim caseService As New CalleRa.Case.CaseSI
                If Not ActiveCertificate Is Nothing Then
                    caseService.ClientCertificates.Add(ActiveCertificate)
                    Dim result As String = caseService.CreateCase(requestXml)
                    succeeded = True
                    Return result
                Else

                    succeeded = False
                    Return ""
                End If
            Catch ex As Exception
                CourtDocumentHub.LogError(ex, "")
                succeeded = False

                Return ex.Message
            End Try
        End Function

#End Region
#Region "Create New Motion"
        ''' <summary>
        ''' Follows the same pattern with the motion proxy, calling CreateNewMotion.
        ''' </summary>
        Public Function CreateNewMotion(responseXml As String, requestXml As String, ByRef succeeded As Boolean) As String
            Try


                Dim motionService As New CalleRa.Motion.MotionSI
                If Not ActiveCertificate Is Nothing Then
                    motionService.ClientCertificates.Add(ActiveCertificate)
                    Dim result As String = motionService.CreateNewMotion(requestXml)
                    succeeded = True
                    Return result
                Else
                    succeeded = False
                    Return ""
                End If
            Catch ex As Exception
                CourtDocumentHub.LogError(ex, "")
                succeeded = False

                Return ex.Message
            End Try
        End Function

#End Region

#Region "Plea List"
        ''' <summary>
        ''' Uses the same two-level failure handling as FetchCaseParties, with the pleas-list proxy.
        ''' </summary>
        Public Function FetchPleaList(responseXml As String, requestXml As String, ByRef succeeded As Boolean) As String
            Try
                If Not ActiveCertificate Is Nothing Then
                    Using pleaListService As New CalleRa.PleasList.PleasListSI
                        Try
                            pleaListService.ClientCertificates.Add(ActiveCertificate)
                            responseXml = pleaListService.GetPleaList(requestXml)
                            succeeded = True
                        Catch ex As Exception
                            responseXml = ""
                            succeeded = False
                        End Try
                        pleaListService.Dispose()
                    End Using
                Else

                    responseXml = ""
                    succeeded = False
                End If


            Catch ex As Exception
                CourtDocumentHub.LogError(ex, "")


                responseXml = ex.Message
                succeeded = False
            End Try
            Return responseXml
        End Function
#End Region
        ''' <summary>
        ''' OpenMode.Output creates the file or replaces its contents, so afterwards the file holds
        ''' only CStr(value) followed by a line break. FreeFile supplies a file number that is not
        ''' in use, and FileClose releases it for later calls.
        ''' </summary>
        Public Sub WriteLineToFile(filePath As String, value As Object)
            Dim fileNumber As Integer = FreeFile()
            FileOpen(fileNumber, filePath, OpenMode.Output)
            PrintLine(fileNumber, CStr(value))
            FileClose(fileNumber)
        End Sub
    End Module
End Namespace
