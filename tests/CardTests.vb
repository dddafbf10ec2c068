Imports System.Net
Imports System.Net.Sockets
Imports System.Text.RegularExpressions
Imports System.Threading
Imports System.Xml

''' <summary>
''' The smart-card settings window (GetCertificate), the store search the import starts with
''' (TryInitializeCertificate) and document signing (DocumentSigner), with the stand-in card
''' (stubs/smartcard/make-card.sh) in the CurrentUser\My store.
''' </summary>
Public Class CardTests
    ''' <summary>
    ''' make-card.sh is given Id, so the certificate subject carries it; no certificate is made for
    ''' WrongId.
    ''' </summary>
    Const Id As String = "200000009", WrongId As String = "299999991"
    ''' <summary>
    ''' Five levels up from the application executable, where the stubs folder is found.
    ''' </summary>
    Private Shared ReadOnly Repo As String = Path.GetFullPath(Path.Combine(StartTests.AppExe, "..", "..", "..", "..", ".."))
    ''' <summary>
    ''' Shared because xUnit makes a new instance per test; an instance field would rerun the script
    ''' each time.
    ''' </summary>
    Private Shared _serial As String

    ''' <summary>Makes and installs the stand-in card once; returns its serial.</summary>
    Private Shared Function Serial() As String
        ' Only Nothing triggers the script; an empty match is kept and not retried.
        If _serial Is Nothing Then
            ' Reading the output to the end also waits for the script to finish before the serial
            ' is parsed.
            Dim make = Process.Start(New ProcessStartInfo(Path.Combine(Repo, "stubs", "smartcard", "make-card.sh"), Id & " " & Path.Combine(Path.GetTempPath(), "callera-card-tests")) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            _serial = Regex.Match(make.StandardOutput.ReadToEnd(), "Serial:\s*(\w+)").Groups(1).Value
        End If
        Return _serial
    End Function

    ''' <summary>The card values the main window loads from the settings: ID, PIN and serial.</summary>
    Private Shared Sub UseCard()
        ' The store-search and signing tests set all four on the shared hub before calling in.
        CourtDocumentHub.ClientId = "12345"
        CourtDocumentHub.UserId = Id
        CourtDocumentHub.SmartCardPin = "1234"
        CourtDocumentHub.CertificateSerialNumber = Serial()
    End Sub

    ''' <summary>The window as a user opens it, after LoginForm's check, with ID and PIN typed.</summary>
    Private Shared Function OpenWindow(userId As String) As GetCertificate
        ' Serial first so the card exists before the window loads. Fields are typed after Show
        ' because a shown window fills them from saved settings, which would replace earlier
        ' typing.
        Serial()
        NewAppDirectory()
        CourtDocumentHub.CurrentStep = 3
        CourtDocumentHub.ClientId = "12345"
        Dim w As New GetCertificate
        w.Show()
        w.txtUserID.Text = userId
        w.txtPassword.Text = "1234"
        Return w
    End Function

    ''' <summary>Answers the next file dialog with path (Mono's dialog: name box, then Open).</summary>
    Private Shared Sub PickFile(path As String)
        ' The timer ticks on the UI thread while the modal dialog runs, so it must be armed before
        ' the click that opens it. It stops itself before typing, so the path goes into the
        ' editable combo box once and Open is pressed.
        Dim t As New Windows.Forms.Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               ' A copy, since pressing Open can close a form during the loop.
                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   Dim open = f.Controls.OfType(Of Button).FirstOrDefault(Function(b) b.Text = "Open")
                                   If f.Visible AndAlso open IsNot Nothing Then
                                       t.Stop()
                                       f.Controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = path
                                       open.PerformClick()
                                   End If
                               Next
                           End Sub
        t.Start()
    End Sub

    <Fact>
    Public Sub TestFindsTheCardCallsTheCourtAndSavesTheValues()
        ' Port 0 lets the system pick a free port; the listener is stopped so the court process
        ' can bind it.
        Dim port = New TcpListener(IPAddress.Loopback, 0)
        port.Start()
        Dim address = "http://127.0.0.1:" & CType(port.LocalEndpoint, IPEndPoint).Port
        port.Stop()
        Dim court = Process.Start(New ProcessStartInfo("mono", String.Format("""{0}"" ""{1}"" {2}", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CourtServices.exe"), Path.Combine(Repo, "stubs", "CourtServices", "sample"), address.Split(":"c)(2))) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' Waits for the first output line, so no request goes out before the service is listening.
        court.StandardOutput.ReadLine()
        ' The configured URL names the court itself: it is pointed at the stand-in started here.
        My.MySettings.Default("CalleRa_CaseSubmission_CaseSubmissionSI") = address & "/NGCS.SoftwareCompaniesInterfaces.SI/CaseSubmissionSI.asmx"
        Dim w = OpenWindow(Id)
        ' Cleared so the last assert can pass only if the test saved the serial.
        SaveSetting("BINGO32", "General", "GlobSerialNumber", "")
        ' The case the court is asked about: the first row of the main window's grid.
        CourtDocumentHub.EnsureNetDataConnection()
        Dim cmd = CourtDocumentHub.NetDataConnection.CreateCommand()
        ' Inserted before the main window is made, so it is the grid's first row.
        cmd.CommandText = "INSERT INTO CaseIdentification (CaseDisplayIdentifier) VALUES ('1-10-1234-05-18')"
        cmd.ExecuteNonQuery()
        CourtDocumentHub.MainForm = New XtraForm1
        CourtDocumentHub.MainForm.Show()
        ' Windows and the court process are released even when the click throws.
        Try
            WithDialogs(Sub() w.btnTest.PerformClick())
        Finally
            CourtDocumentHub.MainForm.Dispose()
            w.Dispose()
            court.Kill()
        End Try
        Assert.Equal({"כרטיס וססמא תקינים", "הכרטיס נבדק להורדת נתונים מול נט המשפט והוא תקין", "פרטי הזיהוי נשמרו במערכת"}, Shown)
        ' Single requires exactly one reply file for the case under NetM, in any subfolder.
        Dim reply = Directory.GetFiles(Path.Combine(CourtDocumentHub.AppDirectory, "NetM"), "*_1_1_10_1234_05_18.Xml", SearchOption.AllDirectories).Single()
        Assert.Contains("<SubmissionTaskID>9001</SubmissionTaskID>", File.ReadAllText(reply))
        Assert.Equal(Serial(), GetSetting("BINGO32", "General", "GlobSerialNumber", ""))
    End Sub

    <Fact>
    Public Sub AWrongIdFindsNoCertificate()
        Dim w = OpenWindow(WrongId)
        ' No card is found for WrongId; Save with the right serial still fails, since no
        ' certificate carries that ID.
        WithDialogs(Sub() w.btnTest.PerformClick())
        Assert.Equal({"נראה שלא נמצא כרטיס חכם בקורא או שאינו מוגדר"}, Shown)
        w.txtSerialNumber.Text = Serial()
        WithDialogs(Sub() w.btnSave.PerformClick())
        Assert.Equal({"לא נמצא סרטיפיקט לתעודת זהות : " & WrongId}, Shown)
        w.Dispose()
    End Sub

    <Fact>
    Public Sub SaveKeepsTheValuesForTheNextStart()
        Dim w = OpenWindow(Id)
        w.txtSerialNumber.Text = Serial()
        w.txtPeriod.Text = "30"
        WithDialogs(Sub() w.btnSave.PerformClick())
        Assert.Equal({"פרטי הזיהוי נשמרו במערכת"}, Shown)
        Dim again As New GetCertificate
        again.Show()
        ' A fresh window must show the four saved values, yet the stored PIN must differ from the
        ' typed text.
        Dim kept = {again.txtUserID.Text, again.txtPassword.Text, again.txtSerialNumber.Text, again.txtPeriod.Text}
        again.Dispose()
        Assert.Equal({Id, "1234", Serial(), "30"}, kept)
        Assert.NotEqual("1234", GetSetting("BINGO32", "General", "GlobPassword", ""))
    End Sub

    <Fact>
    Public Sub SendErrorLogMailsTheChosenLog()
        Dim w = OpenWindow(Id)
        ' A unique name lets the search pick this test's mail among others in the folder.
        Dim log = "Log_" & Guid.NewGuid().ToString("N") & ".txt"
        Directory.CreateDirectory(Path.Combine(CourtDocumentHub.AppDirectory, "ErrorLogs"))
        File.WriteAllText(Path.Combine(CourtDocumentHub.AppDirectory, "ErrorLogs", log), "an error")
        PickFile(Path.Combine(CourtDocumentHub.AppDirectory, "ErrorLogs", log))
        WithDialogs(Sub()
                        w.btnSendErrorLog.PerformClick()
                        ' The click can return before sending ends; messages are pumped until a
                        ' dialog text arrives or 30 seconds pass.
                        Dim until = Date.Now.AddSeconds(30)
                        While Shown.Count = 0 AndAlso Date.Now < until
                            Application.DoEvents()
                            Thread.Sleep(50)
                        End While
                    End Sub)
        w.Dispose()
        Assert.Equal({"אימייל נשלח בהצלחה"}, Shown)
        Dim mailDir = If(Environment.GetEnvironmentVariable("CALLERA_MAIL_DIR"), "/tmp/callera-mail")
        Assert.Contains(Directory.GetFiles(mailDir, "*.eml"), Function(m) File.ReadAllText(m).Contains("filename=" & log))
    End Sub

    <Fact>
    Public Sub CheckWriteTellsTheFolderIsWritable()
        Dim w = OpenWindow(Id)
        WithDialogs(Sub() w.btnCheckWrite.PerformClick())
        w.Dispose()
        Assert.Equal({"Good User Security Permissions"}, Shown)
    End Sub

    <Fact>
    Public Sub TheImportFindsTheCardInTheStore()
        UseCard()
        ' Cleared so the search must find the card in the store instead of reusing an earlier
        ' certificate.
        CertificateHelper.ActiveCertificate = Nothing
        Dim err = ""
        ' err becomes the assert message if the search fails.
        Assert.True(CertificateHelper.TryInitializeCertificate(err), err)
        Assert.Equal("CN=Test Holder ID_" & Id, CertificateHelper.ActiveCertificate.Subject)
    End Sub

    <Fact>
    Public Sub SigningAPdfWritesAnSgnThatVerifiesAndFailsWhenChanged()
        UseCard()
        Dim dir = NewAppDirectory()
        Dim pdf = Path.Combine(dir, "report.pdf")
        File.Copy(Path.Combine(Repo, "stubs", "CourtServices", "sample", "1-10-1234-05-18", "docs", "5001.pdf"), pdf)
        Dim signed = ""
        WithDialogs(Sub() signed = DocumentSigner.SignFile(pdf, ""))
        Assert.Equal(pdf & ".sgn", signed)
        Assert.True(DocumentSigner.VerifySignature(pdf & ".sgn"))
        ' Keeping whitespace on load and save leaves the replaced content as the only change, so
        ' the failed check comes from it.
        Dim envelope As New XmlDocument With {.PreserveWhitespace = True}
        envelope.Load(pdf & ".sgn")
        ' The origin name is the file name without extension, and the content is the base64 of the
        ' PDF bytes.
        Assert.Equal("report", envelope.GetElementsByTagName("DocumentOriginName")(0).InnerText)
        Assert.Equal(Convert.ToBase64String(File.ReadAllBytes(pdf)), envelope.GetElementsByTagName("DocumentContent")(0).InnerText)
        envelope.GetElementsByTagName("DocumentContent")(0).InnerText = Convert.ToBase64String({1, 2, 3})
        envelope.Save(pdf & ".sgn")
        Assert.False(DocumentSigner.VerifySignature(pdf & ".sgn"))
    End Sub

    <Fact>
    Public Sub SigningAFileOpenElsewhereWritesNoSignature()
        UseCard()
        Dim pdf = Path.Combine(NewAppDirectory(), "report.pdf")
        File.WriteAllText(pdf, "%PDF-1.4")
        ' "?" rather than "" so the assert proves SignFile itself returned empty.
        Dim signed = "?"
        ' FileShare.None keeps the file locked while SignFile runs.
        Using File.Open(pdf, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
            WithDialogs(Sub() signed = DocumentSigner.SignFile(pdf, ""))
        End Using
        Assert.Equal("", signed)
        Assert.False(File.Exists(pdf & ".sgn"))
    End Sub
End Class
