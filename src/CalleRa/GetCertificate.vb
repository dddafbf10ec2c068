Imports System.IO
Imports System.Security
Imports System.Security.AccessControl
Imports System.Threading
Imports System.Net.Mail
Imports System.Security.Cryptography.PKCS
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports System.Text
Imports System.Security.Principal
Imports CertificateBinding

Namespace CalleRa
Public Class GetCertificate


    ''' <summary>
    ''' Each field is read from the per-user settings under the application name UCase("Bingo32"),
    ''' i.e. "BINGO32", section "General", and the password is stored encoded, so it goes through
    ''' UnprotectSetting before it is shown. A missing key yields the "" default, which leaves the
    ''' box empty.
    ''' </summary>
    Private Sub GetCertificate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtUserID.Text = GetSetting(UCase("Bingo32"), "General", "GlobUserID", "")
        txtPassword.Text = CourtDocumentHub.UnprotectSetting(GetSetting(UCase("Bingo32"), "General", "GlobPassword", ""))
        txtSerialNumber.Text = GetSetting(UCase("Bingo32"), "General", "GlobSerialNumber", "")
        txtRound.Text = GetSetting(UCase("Bingo32"), "General", "CertRoundNumber", "")
        txtDir.Text = GetSetting(UCase("Bingo32"), "General", "NetMListDir", "")
        txtCerFile.Text = GetSetting(UCase("Bingo32"), "General", "CertificateFileName", "")
        txtPeriod.Text = GetSetting(UCase("Bingo32"), "General", "RoundPeriodInMinute", "")
        txtStartHour.Text = GetSetting(UCase("Bingo32"), "General", "RoundStartAt", "")
        txtEndHour.Text = GetSetting(UCase("Bingo32"), "General", "RoundEndAt", "")
        ' An empty round number falls back to "1", so the Test button then picks the first
        ' matching smart-card certificate.
        If txtRound.Text = "" Then txtRound.Text = "1"
    End Sub
    ''' <summary>
    ''' Finds the user's certificate in the CurrentUser personal store, proves the private key works
    ''' with a sign-and-verify round trip, and then asks CourtDocumentHub to fetch data with the
    ''' card. The settings are saved only when both of these steps succeed.
    ''' </summary>
    Private Sub btnTest_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnTest.Click
        Dim userStore As New X509Store(StoreName.My, StoreLocation.CurrentUser)
        userStore.Open(OpenFlags.OpenExistingOnly)
        Dim RsaSystem As RSACryptoServiceProvider = Nothing
        Dim RoundCount As Integer

        ' Both the user ID and the PIN are required, because the ID selects the certificate by
        ' subject and the PIN is handed to CourtDocumentHub.
        If txtUserID.Text = "" Or txtPassword.Text = "" Then
            MessageBox.Show("יש להגדיר פרטים : מספר זהות בעל הכרטיס וססמא לכרטיס החכם")
            Exit Sub
        End If
        Cursor = Cursors.WaitCursor

        ' This flag becomes True for any subject match, even one later skipped as a software key.
        ' The "not found" message therefore appears only when no certificate with a private key
        ' names the user.
        Dim isCertFound = False
        For Each certificate As X509Certificate2 In userStore.Certificates

            If certificate.HasPrivateKey = False Then
                Continue For
            End If

            If certificate.Subject.Contains(txtUserID.Text) = True Then
                isCertFound = True
                RsaSystem = CType(certificate.PrivateKey, RSACryptoServiceProvider)
                ' Only hardware-backed keys are counted as rounds on Windows NT. On other
                ' platforms this CSP check is bypassed and every matching certificate counts.
                If RsaSystem.CspKeyContainerInfo.HardwareDevice = True Or Environment.OSVersion.Platform <> PlatformID.Win32NT Then
                    RoundCount = RoundCount + 1
                    ' RoundCount is compared with Val of the round box. With "2", the first
                    ' hardware match makes RoundCount 1 and is skipped, and the second makes it 2
                    ' and is used. Non-numeric text gives Val 0, so nothing is selected. Because
                    ' RoundCount keeps rising, only one certificate per click reaches the signing
                    ' code.
                    If RoundCount = Val(txtRound.Text) Then
                        txtSerialNumber.Text = certificate.SerialNumber

                        ' The test message is fixed; only whether its signature verifies matters.
                        ' The SHA-1 hash computed here is the input that the formatter signs and
                        ' the deformatter checks.
                        Dim csp As RSACryptoServiceProvider = CType(certificate.PrivateKey, RSACryptoServiceProvider)
                        Dim Message As Byte() = Encoding.Default.GetBytes("Hello World ... !")
                        Dim HashValue = SHA1.Create().ComputeHash(Message)

                        '// sign hash
                        Dim Signature As Byte() = csp.SignData(Message, New SHA1Managed())

                        ' This PKCS#1 signature over the precomputed hash replaces the one from
                        ' SignData. Verification then uses only the certificate's public key, so
                        ' success shows the private key, which may be on the card, matches the
                        ' certificate.
                        Dim RsaSignatureFormatter As New RSAPKCS1SignatureFormatter(certificate.PrivateKey)
                        'Set the hash algorithm to SHA1.
                        RsaSignatureFormatter.SetHashAlgorithm("SHA1")
                        'Create a signature for HashValue and assign it to Signature.
                        Signature = RsaSignatureFormatter.CreateSignature(HashValue)

                        'Create an RSAPKCS1SigntureDeformatter object and pass it the 
                        'public key to transfer the key information.
                        Dim RsaDeformatter As New RSAPKCS1SignatureDeformatter(certificate.PublicKey.Key)
                        'Set the hash algorithm to SHA1.
                        RsaDeformatter.SetHashAlgorithm("SHA1")
                        'Verify the signature and display the result.
                        Dim sgnOk As Boolean = RsaDeformatter.VerifySignature(HashValue, Signature)

                        ' The hub state is set before FetchCaseSubmissionsWithCard is called,
                        ' since that call works from UserId, SmartCardPin and
                        ' CertificateSerialNumber rather than from the text boxes.
                        If sgnOk = True Then
                            MessageBox.Show("כרטיס וססמא תקינים")
                            CourtDocumentHub.UserId = txtUserID.Text
                            CourtDocumentHub.SmartCardPin = txtPassword.Text
                            CourtDocumentHub.CertificateSerialNumber = txtSerialNumber.Text
                            If CourtDocumentHub.FetchCaseSubmissionsWithCard() = True Then
                                MessageBox.Show("הכרטיס נבדק להורדת נתונים מול נט המשפט והוא תקין")
                                ' Persisting here stores the serial number chosen by the round,
                                ' together with the round itself, so the Load handler restores the
                                ' same card selection next time.
                                SaveSetting(UCase("Bingo32"), "General", "GlobUserID", txtUserID.Text)
                                SaveSetting(UCase("Bingo32"), "General", "GlobPassword", CourtDocumentHub.ProtectSetting(txtPassword.Text))
                                SaveSetting(UCase("Bingo32"), "General", "GlobSerialNumber", txtSerialNumber.Text)
                                SaveSetting(UCase("Bingo32"), "General", "CertRoundNumber", txtRound.Text)
                                SaveSetting(UCase("Bingo32"), "General", "NetMListDir", txtDir.Text)
                                MessageBox.Show("פרטי הזיהוי נשמרו במערכת")
                            End If
                        Else
                            MessageBox.Show("החתימה אינה תקינה")
                        End If
                    End If
                End If
            End If
        Next
        Cursor = Cursors.Default
        If isCertFound = False Then
            MessageBox.Show("נראה שלא נמצא כרטיס חכם בקורא או שאינו מוגדר")
        End If
    End Sub
    ''' <summary>
    ''' Saves every field, then reloads the ID, PIN, list folder and certificate path from the
    ''' settings into CourtDocumentHub. WSObj.IsGoodCert decides whether the serial number and round
    ''' are also stored and the form closes.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click

        If txtUserID.Text = "" Or txtPassword.Text = "" Then
            MessageBox.Show("יש להגדיר פרטים : מספר זהות וססמא")
        Else

            SaveSetting(UCase("Bingo32"), "General", "GlobUserID", txtUserID.Text)
            SaveSetting(UCase("Bingo32"), "General", "GlobPassword", CourtDocumentHub.ProtectSetting(txtPassword.Text))
            SaveSetting(UCase("Bingo32"), "General", "NetMListDir", txtDir.Text)
            SaveSetting(UCase("Bingo32"), "General", "CertificateFileName", txtCerFile.Text)
            SaveSetting(UCase("Bingo32"), "General", "RoundPeriodInMinute", txtPeriod.Text)
            SaveSetting(UCase("Bingo32"), "General", "RoundStartAt", txtStartHour.Text)
            SaveSetting(UCase("Bingo32"), "General", "RoundEndAt", txtEndHour.Text)

            ' The values are read back from the settings rather than from the text boxes. The PIN
            ' therefore goes through ProtectSetting and UnprotectSetting before the hub receives
            ' it.
            CourtDocumentHub.UserId = GetSetting(UCase("Bingo32"), "General", "GlobUserID", "")
            CourtDocumentHub.SmartCardPin = CourtDocumentHub.UnprotectSetting(GetSetting(UCase("Bingo32"), "General", "GlobPassword", ""))
            CourtDocumentHub.NetMListFolder = GetSetting(UCase("Bingo32"), "General", "NetMListDir", "")
            CourtDocumentHub.CertificateFilePath = GetSetting(UCase("Bingo32"), "General", "CertificateFileName", "")
            Dim strUserRet As String = ""
            Dim oWs As WSObj = New WSObj(txtUserID.Text, txtPassword.Text, txtSerialNumber.Text)
            ' On failure IsGoodCert fills strUserRet with the text shown to the user. The serial
            ' number and round stay unsaved and the form remains open for correction.
            If oWs.IsGoodCert(strUserRet) = False Then
                MessageBox.Show(strUserRet)
                oWs = Nothing
            Else
                SaveSetting(UCase("Bingo32"), "General", "GlobSerialNumber", txtSerialNumber.Text)
                SaveSetting(UCase("Bingo32"), "General", "CertRoundNumber", txtRound.Text)
                MessageBox.Show("פרטי הזיהוי נשמרו במערכת")
                Me.Close()
            End If
        End If

    End Sub
    Private Sub btnBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Dim fbd As FolderBrowserDialog = New FolderBrowserDialog()

        fbd.ShowNewFolderButton = True
        If (fbd.ShowDialog() = DialogResult.OK) Then
            txtDir.Text = fbd.SelectedPath
        End If
        fbd = Nothing
    End Sub
    Private Sub btnBrowseForCerfile_Click(sender As Object, e As EventArgs) Handles btnBrowseForCerfile.Click
        Dim openFileDialog1 As OpenFileDialog
        openFileDialog1 = New OpenFileDialog()
        openFileDialog1.Title = "Open File Dialog"
        openFileDialog1.InitialDirectory = "C:\"
        openFileDialog1.Filter = "Cer files (*.cer)|*.cer|All files (*.*)|*.*"
        ' FilterIndex is 1-based, so 2 selects "All files" as the initial filter.
        openFileDialog1.FilterIndex = 2
        openFileDialog1.RestoreDirectory = True

        If openFileDialog1.ShowDialog() = DialogResult.OK Then
            txtCerFile.Text = (openFileDialog1.FileName)
        End If
        openFileDialog1 = Nothing
    End Sub
    ''' <summary>
    ''' Lets the user pick a text log from the ErrorLogs folder under the application directory and
    ''' emails it as an attachment. The send is asynchronous, and the result is reported later by
    ''' SmtpClient_OnCompleted.
    ''' </summary>
    Private Sub btnSendErrorLog_Click(sender As Object, e As EventArgs) Handles btnSendErrorLog.Click
        Try
            Using openFileDialog1 As OpenFileDialog = New OpenFileDialog()
                Dim FNameToSend As String = ""

                openFileDialog1.Title = "Open File Dialog"
                openFileDialog1.InitialDirectory = CourtDocumentHub.AppDirectory & "\ErrorLogs"
                openFileDialog1.Filter = "html files (*.txt)|*.txt"
                openFileDialog1.FilterIndex = 2
                openFileDialog1.RestoreDirectory = True
                openFileDialog1.Multiselect = False

                If openFileDialog1.ShowDialog() = DialogResult.OK Then
                    FNameToSend = openFileDialog1.FileName
                End If
                ' If the dialog is cancelled, FNameToSend stays "" and File.Exists returns False,
                ' so nothing is sent.
                If File.Exists(FNameToSend) Then
                    Try

                        Dim smtpObj As New SmtpClient
                        Dim msg As MailMessage = New MailMessage()

                        smtpObj.Credentials = New Net.NetworkCredential("admin@sender.example", "YOUR_SMTP_PASSWORD")
                        ' Port 587 with EnableSsl makes SmtpClient upgrade the connection with
                        ' STARTTLS before authenticating.
                        smtpObj.Port = 587
                        smtpObj.Host = "smtp.office365.com"
                        smtpObj.EnableSsl = True

                        'use a identifier for the message as the client's userState parameter.
                        Dim userState As Object = msg

                        'wire-up the handler for the clients OnSendCompleted event.
                        AddHandler smtpObj.SendCompleted, AddressOf SmtpClient_OnCompleted

                        ' A fresh MailMessage replaces the first one. userState is pointed at this
                        ' message before sending, so the completion handler receives the message
                        ' that was actually sent.
                        msg = New MailMessage()
                        msg.From = New MailAddress("support@sender.example")
                        msg.To.Add(("support@helpdesk.example"))

                        Dim attachment As New Attachment(FNameToSend)
                        msg.Attachments.Add(attachment)

                        msg.Subject = "שגיאת ריצה CalleRa-" & CourtDocumentHub.ClientId
                        msg.Body = "-------------------START-------------" & DateTime.Now.ToString & vbCrLf & "מצורף קובץ שגיאות ריצה" + vbCrLf + "-------------------END-------------" & DateTime.Now.ToString


                        'enqueue the asynchronous operation
                        userState = msg
                        ' SendAsync returns at once and the click handler ends. The client and
                        ' message are disposed in the completion handler, not here, because
                        ' disposing them now would cut off the send.
                        smtpObj.SendAsync(msg, userState)
                    Catch EmailCatch As Exception
                        MessageBox.Show(EmailCatch.Message)
                    End Try

                End If

            End Using
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs when SendAsync finishes. It recovers the MailMessage from UserState, reports
    ''' cancellation, error or success, and then disposes the message and the SmtpClient passed in
    ''' as sender.
    ''' </summary>
    Sub SmtpClient_OnCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

        ' Get the unique identifier for this asynchronous operation.
        Dim msg As MailMessage = CType(e.UserState, MailMessage)

        ' The subject is captured before Dispose so the cancellation text can use it.
        Dim strSubject = msg.Subject

        If e.Cancelled Then
            MessageBox.Show("Send canceled for mail with subject : " & strSubject)
        End If
        If Not (e.Error Is Nothing) Then
            MessageBox.Show("Error : " & ControlChars.Cr & ControlChars.Lf & e.Error.ToString)
        Else
            MessageBox.Show("אימייל נשלח בהצלחה")
        End If
        ' The message releases its attachment, the log file, and the client its connection.
        msg.Dispose()
        CType(sender, SmtpClient).Dispose()

    End Sub

    Private Sub btnCheckWrite_Click(sender As Object, e As EventArgs) Handles btnCheckWrite.Click
        ' Only a positive result is reported. A False result shows nothing, and exceptions other
        ' than SecurityException from CanAccessFolder reach this handler unhandled.
        If CanAccessFolder(CourtDocumentHub.AppDirectory) = True Then
            MessageBox.Show("Good User Security Permissions")
        End If
    End Sub

    ''' <summary>
    ''' Returns True when the current user may write at folderPath. Windows NT answers from the ACL
    ''' write rules, and other platforms use a probe file.
    ''' </summary>
    Private Shared Function CanAccessFolder(folderPath As String) As Boolean
        ' Get the Access control list for the specific file
        Try
            If Environment.OSVersion.Platform <> PlatformID.Win32NT Then
                ' Windows access rules are not kept here: a file written and removed there tells.
                Try
                    ' The probe goes in the directory that Path.GetDirectoryName returns for
                    ' folderPath, with a random name so no existing file is touched. Only
                    ' UnauthorizedAccessException maps to False; other IO errors propagate.
                    Dim probe As String = Path.Combine(Path.GetDirectoryName(folderPath), Path.GetRandomFileName())
                    File.WriteAllText(probe, "")
                    File.Delete(probe)
                    Return True
                Catch ex As UnauthorizedAccessException
                    Return False
                End Try
            End If

            Dim acl As FileSystemSecurity
            ' An existing file is judged by its own ACL. Otherwise the ACL of the directory
            ' returned by GetDirectoryName is read.
            If File.Exists(folderPath) Then
                acl = File.GetAccessControl(folderPath)
            Else
                acl = Directory.GetAccessControl(Path.GetDirectoryName(folderPath))
            End If

            ' Gets Access rules
            Dim rules =
            acl.GetAccessRules(True, True, GetType(NTAccount))

            ' Gets the current Windows account
            Dim currentuser = New WindowsPrincipal(WindowsIdentity.GetCurrent())

            ' if denied, immediate return
            ' if allowed, store and check other groups
            ' otherwise (no rules), let it go to the exception / false

            Dim isAllow = False

            ' Rules include explicit and inherited entries. A single applicable Deny write rule
            ' returns False at once, while Allow only sets the flag, so an empty or non-matching
            ' rule set ends as False.
            For Each rule As FileSystemAccessRule In rules
                ' If not write rule, skip
                If (rule.FileSystemRights And FileSystemRights.Write) = 0 Then Continue For

                ' Identities that could not be translated to NTAccount remain as SID strings
                ' starting with "S-1-". They must be checked with a SecurityIdentifier, because
                ' IsInRole on a string expects an account or group name.
                If rule.IdentityReference.Value.StartsWith("S-1-") Then
                    Dim sid = New SecurityIdentifier(rule.IdentityReference.Value)
                    If Not currentuser.IsInRole(sid) Then Continue For
                Else
                    If Not currentuser.IsInRole(rule.IdentityReference.Value) _
                    Then Continue For
                End If

                If rule.AccessControlType = AccessControlType.Deny Then Return False

                If rule.AccessControlType = AccessControlType.Allow Then _
                isAllow = True
            Next

            Return isAllow
        Catch ex As SecurityException
            MessageBox.Show(ex.Message)
        End Try

        ' Reached only after a SecurityException, so a denied ACL read counts as no write access.
        Return False
    End Function
End Class
End Namespace
