' Finds the user's certificate in the current user's personal store and attaches it as the client
' certificate to a set of web-service proxies. IsGoodCert must run first: it loads the certificate
' through CertIsvalid and GetCert and caches it in CurCert, and every WS method reads that field.
' Each WS method builds a fresh proxy per call and returns the service reply as a string, or
' returns an empty string or exception text, with IsPassed telling success apart. GetHeaderRequest
' builds an XML header fragment, BuildFile writes a string to disk, and Dispose drops the cached
' certificate references.
Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Cryptography
Imports CertificateBinding
Imports CalleRa.SystemTables
Imports CalleRa.CaseParties
Imports CalleRa.Decision
Imports CalleRa.Meeting
Imports CalleRa.CaseSubmission
Imports CalleRa.Document
Imports CalleRa.OptionalSubmissions

Namespace CalleRa
Public Class WSObj : Implements IDisposable
    ''' <summary>
    ''' idNumber is searched for in certificate subjects, pin is bound to the card as its PIN, and
    ''' certificateSerial must equal the certificate serial.
    ''' </summary>
    Public Sub New(idNumber As String, pin As String, certificateSerial As String)
        ' Values are stored without checks, and nothing is looked up until IsGoodCert runs.
        GlobIDNum = idNumber
        Password = pin
        SerialNumber = certificateSerial
    End Sub
    Public Property GlobIDNum As String
    Public Property Password As String
    Public Property SerialNumber As String
    ''' <summary>
    ''' CurCert is the certificate shared by all WS calls. It stays Nothing until a GetCert call
    ''' succeeds, and while it is Nothing every WS method skips the service and reports failure.
    ''' </summary>
    Private Clientcert As X509Certificate2, CurCert As X509Certificate2

    ''' <summary>
    ''' Loads the certificate only while CurCert is Nothing. Once one is found, later changes to
    ''' GlobIDNum, Password or SerialNumber have no effect until Dispose clears it. A failed lookup
    ''' leaves CurCert Nothing, so the next call searches again. mErrDesc is written only on
    ''' failure, so on success it keeps whatever the caller passed in.
    ''' </summary>
    Private Function CertIsvalid(ByRef mErrDesc As String) As Boolean
        If CurCert Is Nothing Then
            CurCert = GetCert(mErrDesc)
        End If
        If CurCert IsNot Nothing Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Loads the certificate and returns True when CurCert holds one. On an exception it logs the
    ''' exception and puts its text in ErrMessage. The return value of CertIsvalid is not used
    ''' because CurCert is checked directly, which gives the same answer.
    ''' </summary>
    Public Function IsGoodCert(ByRef ErrMessage As String) As Boolean
        Try
            CertIsvalid(ErrMessage)
            If CurCert IsNot Nothing Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            CourtDocumentHub.LogError(ex, "")
            ErrMessage = ex.Message
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Accepts only a certificate with a private key held on a hardware device, so file-based keys
    ''' with the same ID and serial are rejected (on Windows; elsewhere no key reports a device).
    ''' </summary>
    Private Function GetCert(ByRef mErrMessage As String) As X509Certificate2
        Dim store As X509Store
        Dim keyContainer As RSACryptoServiceProvider = Nothing
        Try

            ' OpenExistingOnly makes Open throw when the store is absent instead of creating it,
            ' and the Catch then reports the exception text.
            store = New X509Store(StoreName.My, StoreLocation.CurrentUser)
            store.Open(OpenFlags.OpenExistingOnly)

            Dim mNum As Integer = 0
            For Each cert As X509Certificate2 In store.Certificates
                ' This is a substring match, so an ID of 123 also matches a subject holding 91234,
                ' and an empty GlobIDNum matches every subject. A GlobIDNum of Nothing makes
                ' Contains throw, which ends in the Catch. Candidates are tried in store order and
                ' the first one passing every check wins.
                If cert.Subject.Contains(GlobIDNum) Then
                    If cert.HasPrivateKey = True Then
                        ' A private key that is not an RSACryptoServiceProvider makes this cast
                        ' throw, and the Catch then returns Nothing for the whole search, even if
                        ' a later certificate would have matched.
                        keyContainer = CType(cert.PrivateKey, RSACryptoServiceProvider)
                        ' Or does not short-circuit, so HardwareDevice is read on every platform
                        ' before the platform test is combined with it.
                        If keyContainer.CspKeyContainerInfo.HardwareDevice = True Or Environment.OSVersion.Platform <> PlatformID.Win32NT Then
                            ' This is plain string equality, so case and formatting count.
                            ' X509Certificate2.SerialNumber is uppercase hex with no separators,
                            ' so a SerialNumber given in lowercase or with spaces never matches.
                            If cert.SerialNumber = SerialNumber Then
                                ' Dates are compared to today at midnight. A NotAfter of today at
                                ' 09:00 is not before midnight, so the card is accepted for the
                                ' rest of that day. A NotBefore of today at 10:00 is after
                                ' midnight, so the card is rejected all day. A matching card that
                                ' is out of date ends the search at once with an expiry message
                                ' naming the ID, and later certificates are not examined.
                                If cert.NotBefore > DateTime.Today Or cert.NotAfter < DateTime.Today Then
                                    GetCert = Nothing
                                    mErrMessage = "תוקף הכרטיס פג : " & GlobIDNum
                                    Return Nothing
                                End If
                                ' The PIN is bound only after the ID, key, serial and date checks
                                ' pass. If binding throws, the Catch returns Nothing and CurCert
                                ' stays unset.
                                CertificateKeyBinder.BindPinToCertificate(cert, Password)
                                Return cert
                            End If
                        End If
                    End If
                End If
            Next
            ' mNum stays 0 in this method, so every search that finishes the loop without
            ' returning ends here with a not-found message naming the ID.
            If mNum = 0 Then
                mErrMessage = "לא נמצא סרטיפיקט לתעודת זהות : " & GlobIDNum
                Return Nothing
            End If
        Catch ex As Exception
            CourtDocumentHub.LogError(ex, "")
            mErrMessage = ex.Message
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Builds an XML fragment by plain concatenation, so the arguments must already be valid XML
    ''' text. When mCaseID is empty or Nothing, only RequestHeader is produced, because VB treats
    ''' Nothing as "" in the &lt;&gt; comparison.
    ''' </summary>
    Public Function GetHeaderRequest(mRequestId As String, mUserType As String, mUserId As String, mCaseID As String, mCaseMonth As String, mCaseYear As String) As String
        Dim mRequ As String = ""
        mRequ = mRequ & "<RequestHeader>"
        mRequ = mRequ & "<RequestId>" & mRequestId & "</RequestId>"
        mRequ = mRequ & "<UserType>" & mUserType & "</UserType>"
        mRequ = mRequ & "<UserId>" & mUserId & "</UserId>"
        mRequ = mRequ & "</RequestHeader>"
        If mCaseID <> "" Then
            mRequ = mRequ & "<RequestData>"
            mRequ = mRequ & "<CaseIdentification>"
            ' If either the month or the year is empty, the case is identified by CaseID alone: ID
            ' 123, month "" and year 2020 give <CaseID>123</CaseID>. With month 5 and year 2020
            ' the result is NewCaseIdentification holding CaseNumber 123, CaseMonth 5, CaseYear
            ' 2020 and a NumeratorGroupID fixed at 1.
            If mCaseMonth = "" Or mCaseYear = "" Then
                mRequ = mRequ & "<CaseID>" & mCaseID & "</CaseID>"
            Else
                mRequ = mRequ & "<NewCaseIdentification>"
                mRequ = mRequ & "<NumeratorGroupID>1</NumeratorGroupID>"
                mRequ = mRequ & "<CaseNumber>" & mCaseID & "</CaseNumber>"
                mRequ = mRequ & "<CaseMonth>" & mCaseMonth & "</CaseMonth>"
                mRequ = mRequ & "<CaseYear>" & mCaseYear & "</CaseYear>"
                mRequ = mRequ & "</NewCaseIdentification>"
            End If
            mRequ = mRequ & "</CaseIdentification>"
            mRequ = mRequ & "</RequestData>"
        End If
        Return mRequ
    End Function
    ''' <summary>
    ''' Shows the pattern every WS method below follows: a new proxy per call, CurCert attached, and
    ''' the reply returned as a string. Without a loaded certificate it returns "" and sets IsPassed
    ''' to False without calling the service. On an exception it logs, returns the exception text
    ''' and sets IsPassed to False, so callers must check IsPassed before treating the result as a
    ''' reply.
    ''' </summary>
    Public Function WSGetSystemTable(CertFile As String, mRequest As String, ByRef IsPassed As Boolean) As String
        Try
            Dim Client = New SystemTableSI
            If CurCert IsNot Nothing Then
                Client.ClientCertificates.Add(CurCert)
                WSGetSystemTable = Client.GetSystemTable(mRequest)
                IsPassed = True
            Else
                WSGetSystemTable = ""
                IsPassed = False
            End If

        Catch ex As Exception
            CourtDocumentHub.LogError(ex, "")
            WSGetSystemTable = ex.Message
            IsPassed = False

        End Try

    End Function
    Public Function WSGetPartiesByCase(CertFile As String, mRequest As String, ByRef IsPassed As Boolean) As String
        Try
            Dim Client = New CasePartiesSI
            If CurCert IsNot Nothing Then
                Client.ClientCertificates.Add(CurCert)
                WSGetPartiesByCase = Client.GetCaseParties(mRequest)
                IsPassed = True
            Else
                WSGetPartiesByCase = ""
                IsPassed = False
            End If

        Catch ex As Exception
            CourtDocumentHub.LogError(ex, "")
            WSGetPartiesByCase = ex.Message
            IsPassed = False
        End Try
    End Function
    Public Function WSGetDecisionList(CertFile As String, mRequest As String, ByRef IsPassed As Boolean) As String
        Try
            Dim Client = New DecisionSI
            If CurCert IsNot Nothing Then
                Client.ClientCertificates.Add(CurCert)
                WSGetDecisionList = Client.GetDecisionList(mRequest)
                IsPassed = True
            Else
                WSGetDecisionList = ""
                IsPassed = False
            End If
        Catch ex As Exception
            CourtDocumentHub.LogError(ex, "")
            WSGetDecisionList = ex.Message
            IsPassed = False
        End Try
    End Function
    Public Function WSGetMeetingList(CertFile As String, mRequest As String, ByRef IsPassed As Boolean) As String
        Try
            Dim Client = New MeetingSI
            If CurCert IsNot Nothing Then
                Client.ClientCertificates.Add(CurCert)
                WSGetMeetingList = Client.GetSittingsByCaseID(mRequest)
                IsPassed = True
            Else
                WSGetMeetingList = ""
                IsPassed = False
            End If
        Catch ex As Exception
            CourtDocumentHub.LogError(ex, "")
            WSGetMeetingList = ex.Message
            IsPassed = False
        End Try
    End Function

    ''' <summary>
    ''' Uses the DecisionSI proxy, the same client type as WSGetDecisionList, but calls its
    ''' GetProcessList operation.
    ''' </summary>
    Public Function WSGetProcessList(CertFile As String, mRequest As String, ByRef IsPassed As Boolean) As String
        Try
            Dim Client = New DecisionSI
            If CurCert IsNot Nothing Then
                Client.ClientCertificates.Add(CurCert)
                WSGetProcessList = Client.GetProcessList(mRequest)
                IsPassed = True
            Else
                WSGetProcessList = ""
                IsPassed = False
            End If
        Catch ex As Exception
            CourtDocumentHub.LogError(ex, "")
            WSGetProcessList = ex.Message
            IsPassed = False
        End Try
    End Function
    Public Function WSGetDocumentRequest(CertFile As String, mRequest As String, ByRef IsPassed As Boolean) As String
        Try
            Dim Client = New DocumentSI
            If CurCert IsNot Nothing Then
                Client.ClientCertificates.Add(CurCert)
                WSGetDocumentRequest = Client.GetDocument(mRequest)
                IsPassed = True
            Else
                WSGetDocumentRequest = ""
                IsPassed = False
            End If
        Catch ex As Exception
            CourtDocumentHub.LogError(ex, "")
            WSGetDocumentRequest = ex.Message
            IsPassed = False
        End Try
    End Function
    ''' <summary>
    ''' Fee calculation goes through the FinancialSI proxy, and WSCalcOpenCaseFee below uses the
    ''' same proxy type with CalcOpenCaseFee.
    ''' </summary>
    Public Function WSCalcMotionFee(CertFile As String, mRequest As String, ByRef IsPassed As Boolean) As String
        Try
            Dim Client = New CalleRa.Financial.FinancialSI
            If CurCert IsNot Nothing Then
                Client.ClientCertificates.Add(CurCert)
                WSCalcMotionFee = Client.CalcMotionFee(mRequest)
                IsPassed = True
            Else
                WSCalcMotionFee = ""
                IsPassed = False
            End If
        Catch ex As Exception
            CourtDocumentHub.LogError(ex, "")
            WSCalcMotionFee = ex.Message
            IsPassed = False
        End Try
    End Function
    Public Function WSCalcOpenCaseFee(CertFile As String, mRequest As String, ByRef IsPassed As Boolean) As String
        Try
            Dim Client = New CalleRa.Financial.FinancialSI
            If CurCert IsNot Nothing Then
                Client.ClientCertificates.Add(CurCert)
                WSCalcOpenCaseFee = Client.CalcOpenCaseFee(mRequest)
                IsPassed = True
            Else
                WSCalcOpenCaseFee = ""
                IsPassed = False
            End If
        Catch ex As Exception
            CourtDocumentHub.LogError(ex, "")
            WSCalcOpenCaseFee = ex.Message
            IsPassed = False
        End Try
    End Function

    Public Function WSGetCaseSubmission(CertFile As String, mRequest As String, ByRef IsPassed As Boolean) As String
        Try
            Dim Client = New CaseSubmissionSI
            If CurCert IsNot Nothing Then
                Client.ClientCertificates.Add(CurCert)
                WSGetCaseSubmission = Client.GetCaseSubmission(mRequest)
                IsPassed = True
            Else
                WSGetCaseSubmission = ""
                IsPassed = False
            End If
        Catch ex As Exception
            CourtDocumentHub.LogError(ex, "")
            WSGetCaseSubmission = ex.Message
            IsPassed = False
        End Try
    End Function
    Public Function WSCreateOptionalSubmissions(CertFile As String, mRequest As String, ByRef IsPassed As Boolean) As String
        Try
            Dim Client = New OptionalSubmissionsSI
            If CurCert IsNot Nothing Then
                Client.ClientCertificates.Add(CurCert)
                WSCreateOptionalSubmissions = Client.CreateOptionalSubmissions(mRequest)
                IsPassed = True
            Else
                WSCreateOptionalSubmissions = ""
                IsPassed = False
            End If
        Catch ex As Exception
            CourtDocumentHub.LogError(ex, "")
            WSCreateOptionalSubmissions = ex.Message
            IsPassed = False
        End Try
    End Function
    Public Function WSCreatePowerOfAttorney(CertFile As String, mRequest As String, ByRef IsPassed As Boolean) As String
        Try
            Dim Client = New PowerOfAttorney.PowerOfAttorneySI
            If CurCert IsNot Nothing Then
                Client.ClientCertificates.Add(CurCert)
                WSCreatePowerOfAttorney = Client.CreatePowerOfAttorney(mRequest)
                IsPassed = True
            Else
                WSCreatePowerOfAttorney = ""
                IsPassed = False
            End If
        Catch ex As Exception
            CourtDocumentHub.LogError(ex, "")
            WSCreatePowerOfAttorney = ex.Message
            IsPassed = False
        End Try
    End Function
    ''' <summary>
    ''' There is no IsPassed flag, so "" for a missing certificate, exception text and a service
    ''' reply all arrive in the same return string. interfaceID is passed straight to the service.
    ''' </summary>
    Public Function WSCreatePowerOfAttorneyForBatch(CertFile As String, mRequest As String, interfaceID As Integer) As String
        Try
            Dim Client = New PowerOfAttorney.PowerOfAttorneySI
            If CurCert IsNot Nothing Then
                Client.ClientCertificates.Add(CurCert)
                WSCreatePowerOfAttorneyForBatch = Client.CreatePowerOfAttorneyForBatch(mRequest, interfaceID)
            Else
                WSCreatePowerOfAttorneyForBatch = ""
            End If
        Catch ex As Exception
            CourtDocumentHub.LogError(ex, "")
            WSCreatePowerOfAttorneyForBatch = ex.Message
        End Try
    End Function
    Public Function WSCreateCase(CertFile As String, mRequest As String, ByRef IsPassed As Boolean) As String
        Try
            Dim Client = New [Case].CaseSI
            If CurCert IsNot Nothing Then
                Client.ClientCertificates.Add(CurCert)

                WSCreateCase = Client.CreateCase(mRequest)
                IsPassed = True
            Else
                WSCreateCase = ""
                IsPassed = False
            End If
        Catch ex As Exception
            CourtDocumentHub.LogError(ex, "")
            WSCreateCase = ex.Message
            IsPassed = False
        End Try
    End Function
    Public Function WSCreateNewMotion(CertFile As String, mRequest As String, ByRef IsPassed As Boolean) As String
        Try
            Dim Client = New Motion.MotionSI
            If CurCert IsNot Nothing Then
                Client.ClientCertificates.Add(CurCert)
                WSCreateNewMotion = Client.CreateNewMotion(mRequest)
                IsPassed = True
            Else
                WSCreateNewMotion = ""
                IsPassed = False
            End If
        Catch ex As Exception
            CourtDocumentHub.LogError(ex, "")
            WSCreateNewMotion = ex.Message
            IsPassed = False
        End Try
    End Function
    Public Function WSGetPleasListByCase(CertFile As String, mRequest As String, ByRef IsPassed As Boolean) As String
        Try
            Dim Client = New PleasList.PleasListSI
            If CurCert IsNot Nothing Then
                Client.ClientCertificates.Add(CurCert)
                WSGetPleasListByCase = Client.GetPleaList(mRequest)
                IsPassed = True
            Else
                WSGetPleasListByCase = ""
                IsPassed = False
            End If
        Catch ex As Exception
            CourtDocumentHub.LogError(ex, "")
            WSGetPleasListByCase = ex.Message
            IsPassed = False
        End Try
    End Function
    ''' <summary>
    ''' Creates mFileName or overwrites it. StrData is converted with CStr, so a non-string value is
    ''' written in its string form, and PrintLine adds a line terminator after it. FreeFile supplies
    ''' the next unused VB file number.
    ''' </summary>
    Public Sub BuildFile(mFileName As String, StrData As Object)
        Dim Flob = FreeFile()
        FileOpen(Flob, mFileName, OpenMode.Output)
        PrintLine(Flob, CStr(StrData))
        FileClose(Flob)
    End Sub
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                Clientcert = Nothing
                CurCert = Nothing
            End If
        End If
        ' disposedValue is set even when disposing is False, so any later call with either flag
        ' does nothing.
        Me.disposedValue = True
    End Sub

#Region "IDisposable Support"
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
End Namespace
