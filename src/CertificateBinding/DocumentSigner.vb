' Wraps a file's bytes, its base name and a timestamp in a small XML document and signs it with a
' certificate's RSA key, producing an enveloping XML signature. SignFile reads the file through
' GetFileInBase64 and gets the certificate from CertificateHelper. It then saves a
' DocumentEnvelope holding the Signature and the certificate in base64, and re-opens that file
' with VerifySignature, returning the path only when the check passes. SignFile reports failures
' in message boxes built with FormatExceptionDetails instead of throwing.
Imports System.IO
Imports System.Security
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Cryptography.Xml
Imports System.Xml

Namespace CertificateBinding
Module DocumentSigner
    ''' <summary>
    ''' Returns the signed file's path. It returns "" when the source is missing, the user declines
    ''' to overwrite, the file cannot be read or verification fails, and Nothing after a caught
    ''' exception.
    ''' </summary>
    Public Function SignFile(sourceFile As String, targetFile As String) As String
        Try
            Dim pdfPath As String
            Dim signedPath As String

            pdfPath = ""
            signedPath = ""
            If System.IO.File.Exists(sourceFile) = False Then
                SignFile = ""
                Exit Function
            End If

            If System.IO.File.Exists(targetFile) = True Then
                ' A No answer to this yes/no prompt leaves the existing target untouched and
                ' returns "".
                If (MsgBox("קיים קובץ חתום בשם זה האם לשכתבו", vbQuestion + vbYesNo) = vbNo) Then
                    SignFile = ""
                    Exit Function
                End If
            End If
            pdfPath = sourceFile
            signedPath = targetFile

            Dim xmlDoc As New XmlDocument
            xmlDoc.PreserveWhitespace = True

            Dim creationTime As DateTime = Now
            ' The "o" round-trip format keeps seven fractional-second digits. Because Now is local
            ' time, it also appends the UTC offset, such as +02:00.
            Dim creationDate As String = creationTime.ToString("o")
            Dim originName As String = Path.GetFileName(pdfPath)
            ' For "C:\docs\report.pdf" this gives "report". A name with no dot is kept whole.
            If InStrRev(originName, ".") > 0 Then originName = Mid(originName, 1, InStrRev(originName, ".") - 1)
            Dim rootXml As String = ""
            Dim fileContent As String = ""

            fileContent = GetFileInBase64(pdfPath)
            ' An unreadable file was reported by GetFileInBase64 and is not signed.
            If fileContent Is Nothing Then
                SignFile = ""
                Exit Function
            End If
            rootXml = "<Root>"
            ' xmlns="" puts each element in no namespace. Only the name needs escaping, because
            ' base64 text and the round-trip date contain no XML special characters. The extension
            ' is always written as "pdf", whatever the source file is.
            rootXml &= "<DocumentOriginName xmlns=""""" & ">" & SecurityElement.Escape(originName) & "</DocumentOriginName>"
            rootXml &= "<DocumentExtension xmlns=""""" & ">" & "pdf" & "</DocumentExtension>"
            rootXml &= "<DocumentCreationDate xmlns=""""" & ">" & creationDate & "</DocumentCreationDate>"
            rootXml &= "<DocumentContent xmlns=""""" & ">" & fileContent & "</DocumentContent>"
            rootXml &= "</Root>"

            xmlDoc.LoadXml(rootXml)

            Dim certError As String = ""
            Dim certificate As X509Certificate2 = CertificateHelper.SelectCertificateFromStore(certError)
            If certificate Is Nothing Or certError <> "" Then
                Throw New System.Exception("No valid cert was found" & vbCrLf & certError)
            End If

            ' Check that there is a private key
            Dim rsaKey As RSACryptoServiceProvider = Nothing
            ' A key of another type makes DirectCast throw, which ends in the Catch below.
            rsaKey = DirectCast(certificate.PrivateKey, RSACryptoServiceProvider)
            If rsaKey Is Nothing Then Throw New System.Exception("No valid cert was found")

            'creating the XML signature

            'XML Digital Signature object.
            Dim signedXml As New SignedXml

            'Assigning the certificate's private key to SignedXml object
            signedXml.SigningKey = certificate.PrivateKey

            Dim keyXml As String = certificate.PrivateKey.ToXmlString(False)
            Dim publicKeyBytes() As Byte = certificate.PublicKey.EncodedKeyValue.RawData
            'Getting public key
            Dim publicKeyBase64 As String = Convert.ToBase64String(publicKeyBytes)

            'Create DataObject to digest & assign document as the data to be signed
            Dim dataObject As New System.Security.Cryptography.Xml.DataObject
            ' The children of Root become the content of an Object with Id SignedDoc, so the
            ' document travels inside the Signature itself. This is why xmlDoc can be cleared
            ' afterwards without losing the content.
            dataObject.Data = xmlDoc.FirstChild.ChildNodes
            dataObject.Id = "SignedDoc"
            signedXml.AddObject(dataObject)

            'Add Reference object to SignedXml object
            Dim reference As New Reference
            ' The fragment URI makes the reference digest that Object by its Id, so changing the
            ' Id above requires changing this URI too.
            reference.Uri = "#SignedDoc"
            signedXml.AddReference(reference)

            'Add KeyInfo object (containing RSA public key) to SignedXml Object
            Dim keyInfo As New KeyInfo
            ' VerifySignature later uses these public RSA values, because it calls CheckSignature
            ' without passing a key.
            Dim rsaKeyValue As New RSAKeyValue(rsaKey)

            keyInfo.AddClause(rsaKeyValue)
            signedXml.KeyInfo = keyInfo

            'Getting the signature
            signedXml.ComputeSignature()

            'Getting XML element containing the XML signature
            Dim signatureElement As System.Xml.XmlElement = signedXml.GetXml

            'Clear the XML document to append the required certificate information
            xmlDoc.RemoveAll()

            'Add certificate information to XML
            Dim x509Data As KeyInfoX509Data = New KeyInfoX509Data(certificate)
            Dim x509Element As System.Xml.XmlElement = x509Data.GetXml

            ' For a single certificate, the X509Data element's inner text is just the
            ' certificate's base64 DER bytes.
            Dim certificateXml As String = "<Certificate>" & "<CertBase64>" & x509Element.InnerText & "</CertBase64>" & "</Certificate>"

            'Add signature to XML
            xmlDoc.LoadXml("<DocumentEnvelope>" & "<SignaturePackage>" & signatureElement.OuterXml & certificateXml & "</SignaturePackage>" & "</DocumentEnvelope>")
            ' This is reached when targetFile was "": for example, "C:\docs\report.pdf" is saved
            ' as "C:\docs\report.pdf.sgn".
            If signedPath = "" Then signedPath = pdfPath & ".sgn"
            xmlDoc.Save(signedPath)
            ' The saved file is read back and checked. If the check fails, the file stays on disk
            ' but "" is returned.
            If VerifySignature(signedPath) = True Then
                SignFile = signedPath
            Else
                SignFile = ""
            End If
        Catch ex As Exception
            ' The first box shows the full report from FormatExceptionDetails, and the second adds
            ' Err.Erl with the bare message.
            MsgBox("SPF" & vbNewLine & FormatExceptionDetails(ex), , )
            MsgBox("SPF-" & Err.Erl & "-" & ex.Message, , )
        End Try
    End Function

    ''' <summary>
    ''' Returns the whole file as base64. If opening or reading fails, it shows a message box and
    ''' returns Nothing, which SignFile checks for.
    ''' </summary>
    Private Function GetFileInBase64(filePath As String) As String

        Try
            Dim fileBytes() As Byte

            Using fileStream As FileStream = File.OpenRead(filePath)
                'convert the file into byte[]
                ReDim fileBytes(fileStream.Length - 1)
                fileStream.Read(fileBytes, 0, fileBytes.Length)
            End Using

            Return Convert.ToBase64String(fileBytes)

        Catch ex As Exception
            MsgBox("GetFileInBase64-" & Err.Erl.ToString & "-" & ex.Message)
        End Try

    End Function
    ''' <summary>
    ''' Builds a multi-line report: the exception type, the HRESULT as eight hex digits, the message
    ''' and the stack trace, then the file and line of each frame that has them. For a plain
    ''' Exception, the HRESULT -2146233088 prints as 0x80131500.
    ''' </summary>
    Private Function FormatExceptionDetails(exception As Exception) As String

        Dim hResult As Integer = Runtime.InteropServices.Marshal.GetHRForException(exception)
        Dim details As String = exception.GetType().ToString + "(0x" + hResult.ToString("X8") + "): " + exception.Message + Environment.NewLine + exception.StackTrace + Environment.NewLine
        Dim trace = New StackTrace(exception, True)
        Dim frames As StackFrame() = trace.GetFrames()

        For Each frame As StackFrame In frames
            If frame.GetFileLineNumber() > 0 Then
                details += "Line:" & frame.GetFileLineNumber() & " Filename: " & Path.GetFileName(frame.GetFileName()) & Environment.NewLine
            End If
        Next
        Return details
    End Function

    ''' <summary>
    ''' Scans the current user's personal store and returns the first certificate that has a private
    ''' key, has a subject containing subjectText and is valid at this moment. It returns Nothing
    ''' when nothing matches or after an error message. InStr's default binary comparison makes the
    ''' subject match case-sensitive.
    ''' </summary>
    Private Function GetCertificateBySubject(subjectText As String) As X509Certificate2
        Try
            Dim store As New X509Store("MY", StoreLocation.CurrentUser)

            store.Open(OpenFlags.OpenExistingOnly)
            Dim certificate As X509Certificate2 = Nothing
            Dim extension As X509Extension = Nothing
            Dim oid As Oid = Nothing

            Dim counter As Integer = 0

            ' (1) Initializing certificates collection
            Dim certificates As X509Certificate2Collection = store.Certificates

            For Each certificate In certificates
                ' Skip certificates which are not valid
                ' or which do not have a private key.
                ' check 4 conditions that are part of the cert
                If certificate.HasPrivateKey And InStr(certificate.Subject, subjectText) > 0 And certificate.NotAfter >= Now And certificate.NotBefore <= Now Then
                    GetCertificateBySubject = certificate
                    store.Close()
                    Exit Function

                End If
            Next

            store.Close()
        Catch ex As Exception
            MsgBox("GetCert2-" & Err.Erl.ToString & "-" & ex.Message & vbCrLf & "לא נמצאה הרשאה לחתימה, נא לבדוק את הכרטיס החכם")
        End Try
    End Function
    ''' <summary>
    ''' Returns False for a missing file or a failed signature check. Errors while loading or
    ''' parsing the file propagate to the caller.
    ''' </summary>
    Public Function VerifySignature(signedFile As String) As Boolean

        If System.IO.File.Exists(signedFile) = False Then
            Return False
        End If

        'use in case of -XML verification-
        Dim signedXml As New SignedXml

        Dim xmlDoc As New XmlDocument
        xmlDoc.PreserveWhitespace = True

        Using reader As New XmlTextReader(signedFile)
            ' DTDs are refused and no resolver is set, so loading the file never fetches external
            ' entities.
            reader.DtdProcessing = DtdProcessing.Prohibit
            reader.XmlResolver = Nothing
            xmlDoc.Load(reader)
        End Using

        ' Elements are matched by qualified name. SignedXml writes the Signature element without a
        ' prefix, and only the first match is checked.
        Dim signatureNodes As XmlNodeList = xmlDoc.GetElementsByTagName("Signature")
        signedXml.LoadXml(DirectCast(signatureNodes(0), XmlElement))

        ' Without a key argument, CheckSignature takes the key from KeyInfo, which here is the
        ' RSAKeyValue written by SignFile. The CertBase64 element is not consulted.
        If signedXml.CheckSignature() Then
            Return True
        Else
            Return False
        End If

    End Function

End Module
End Namespace
