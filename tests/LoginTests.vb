Imports System.Runtime.InteropServices
Imports System.Text

''' <summary>The login window: each outcome of Button1, register and forgot-password mail, remember me, exit.</summary>
Public Class LoginTests
    ''' <summary>
    ''' Linux flag for the network namespace: unshare uses it to make a new one, and setns uses it
    ''' to require that the descriptor refers to one.
    ''' </summary>
    Private Const CLONE_NEWNET As Integer = &H40000000
    ''' <summary>
    ''' unshare, setns, open and close are bound from the C library, so these tests depend on a libc
    ''' such as Linux provides; SetLastError keeps errno readable after a failing call.
    ''' </summary>
    <DllImport("libc", SetLastError:=True)> Private Shared Function unshare(flags As Integer) As Integer
    End Function
    <DllImport("libc", SetLastError:=True)> Private Shared Function setns(fd As Integer, nstype As Integer) As Integer
    End Function
    <DllImport("libc", SetLastError:=True)> Private Shared Function open(path As String, flags As Integer) As Integer
    End Function
    <DllImport("libc")> Private Shared Function close(fd As Integer) As Integer
    End Function

    ''' <summary>Runs action with this thread in a new network namespace that has only loopback (as `unshare -n`; needs root), then puts it back.</summary>
    Private Shared Sub WithoutNetwork(action As Action)
        ' A descriptor to the thread's current network namespace is opened before leaving it
        ' (flags 0 is read-only), since it is the way back once unshare has moved the thread.
        Dim own = open("/proc/thread-self/ns/net", 0)
        ' A nonzero result means the thread could not leave its namespace, for example without
        ' privilege, and the test fails here before action runs.
        Assert.Equal(0, unshare(CLONE_NEWNET))
        Try
            ' Namespaces belong to the calling thread, so action must do its network work
            ' synchronously on this thread to see only loopback.
            action()
        Finally
            ' Rejoining through the saved descriptor in Finally returns the thread to its own
            ' network even when action throws; the descriptor is then closed.
            setns(own, CLONE_NEWNET)
            close(own)
        End Try
    End Sub

    ''' <summary>
    ''' The fields are set after Show, so any values the form loads when shown, such as a remembered
    ''' user, are replaced by the given user and password.
    ''' </summary>
    Private Shared Function ShownLogin(user As String, password As String) As LoginForm
        Dim form As New LoginForm
        form.Show()
        Ui.NewAppDirectory()
        form.txtUserName.Text = user
        form.txtPassword.Text = password
        Return form
    End Function

    ''' <summary>The decoded bodies of the mails the stand-in kept since the given time.</summary>
    Private Shared Function MailSince(start As Date) As String
        ' The folder comes from an environment variable, with a fixed folder under /tmp when the
        ' variable is unset.
        Dim folder = If(Environment.GetEnvironmentVariable("CALLERA_MAIL_DIR"), "/tmp/callera-mail")
        Dim bodies As New StringBuilder
        ' Only .eml files written at or after start are read, which is why callers pass a start
        ' one second in the past.
        For Each eml In New DirectoryInfo(folder).GetFiles("*.eml").Where(Function(f) f.LastWriteTime >= start)
            Dim text = File.ReadAllText(eml.FullName)
            ' Multipart messages and messages without base64 text are skipped, so only single-part
            ' base64 bodies are decoded.
            If text.Contains("multipart") OrElse Not text.Contains("base64") Then Continue For
            ' The body begins at the first blank line (CRLF CRLF) that ends the headers; Trim
            ' drops those line breaks before Base64 decoding, and each decoded body becomes one
            ' line of the result.
            bodies.AppendLine(Encoding.UTF8.GetString(Convert.FromBase64String(text.Substring(text.IndexOf(vbCrLf & vbCrLf)).Trim())))
        Next
        Return bodies.ToString()
    End Function

    <Fact>
    Public Sub EmptyUserNameOrPasswordIsRefused()
        Using form = ShownLogin("dana@example.com", "")
            ' An empty password with a non-empty user name is enough to be refused, and exactly
            ' one message is expected from the click.
            Ui.WithDialogs(Sub() form.Button1.PerformClick())
            Assert.Equal({"חובה לקלוט שם משתמש ( אימייל ההרשמה ) וססמא"}, Ui.Shown)
        End Using
    End Sub

    <Fact>
    Public Sub CultureOtherThanHebrewIsRefused()
        ' The thread's culture is saved here and restored in Finally, so en-US does not carry over
        ' into later tests that run on this thread.
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")
        Try
            Using form = ShownLogin("dana@example.com", "Secret1")
                Ui.WithDialogs(Sub() form.Button1.PerformClick())
                Assert.Equal({"חובה לעבוד עם אזור זמן ישראל, נא לתקן הגדרה בלוח הבקרה"}, Ui.Shown)
            End Using
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    <Fact>
    Public Sub WithNetworkTheUserServerRefusesAndTheWindowStays()
        ' This test needs real network access; the assertion makes it fail at once where there is
        ' none.
        Assert.True(CourtDocumentHub.HasInternetAccess)
        Using form = ShownLogin("dana@example.com", "Secret1")
            Ui.WithDialogs(Sub() form.Button1.PerformClick())
            Assert.Equal({"אין קישוריות להרשאות משתמש באינטרנט, לא ניתן לעבוד במערכת"}, Ui.Shown)
            ' CurrentStep staying 0 and the window staying visible show that the refusal does not
            ' move past login.
            Assert.Equal(0, CourtDocumentHub.CurrentStep)
            Assert.True(form.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub WithoutNetworkTheMainWindowOpensForViewing()
        Using form = ShownLogin("dana@example.com", "Secret1")
            Try
                ' The click runs in a namespace with only loopback, so internet access fails and
                ' the form takes its view-only path.
                WithoutNetwork(Sub() Ui.WithDialogs(Sub() form.Button1.PerformClick()))
                Assert.Equal({"אין קישוריות להרשאות משתמש באינטרנט, ניתן רק לצפות בנתונים קיימים"}, Ui.Shown)
                ' On that path CurrentStep becomes 1, the login window hides and the main window
                ' is shown.
                Assert.Equal(1, CourtDocumentHub.CurrentStep)
                Assert.False(form.Visible)
                Assert.True(CourtDocumentHub.MainForm.Visible)
            Finally
                ' The main window outlives the login form, which Using disposes, so it is disposed
                ' separately here.
                If CourtDocumentHub.MainForm IsNot Nothing Then CourtDocumentHub.MainForm.Dispose()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub RememberedUserIsFilledInAtStart()
        ' The password is stored in its protected form, and the form must read both values back
        ' when shown and tick the check box.
        SaveSetting("BINGO32", "General", "NetMUserName", "dana@example.com")
        SaveSetting("BINGO32", "General", "NetMPassword", CourtDocumentHub.ProtectSetting("Secret1"))
        Try
            Using form As New LoginForm
                form.Show()
                Assert.Equal("dana@example.com", form.txtUserName.Text)
                Assert.Equal("Secret1", form.txtPassword.Text)
                Assert.True(form.CheckBox1.Checked)
            End Using
        Finally
            ' Both settings are cleared in Finally so later tests start with no remembered user.
            SaveSetting("BINGO32", "General", "NetMUserName", "")
            SaveSetting("BINGO32", "General", "NetMPassword", "")
        End Try
    End Sub

    <Fact>
    Public Sub RegisterChecksTheAddressThenMailsTheRequest()
        ' Eight hex digits from a new GUID make the address unique, so the mail search matches
        ' only this run's mail.
        Dim user = "reg" & Guid.NewGuid().ToString("N").Substring(0, 8) & "@example.com"
        ' One second earlier, so a mail written in the same second as the start still passes the
        ' time filter.
        Dim start = Date.Now.AddSeconds(-1)
        Using form = ShownLogin("not an address", "Secret1")
            Ui.WithDialogs(Sub() form.Button4.PerformClick())
            Assert.Equal({"כתובת אימייל אינה תקינה"}, Ui.Shown)
            form.txtUserName.Text = user
            Ui.WithDialogs(Sub() form.Button4.PerformClick())
            ' The second click, with a valid address, must produce a mail that names the address.
            Assert.Contains(user, MailSince(start))
            ' The user server is then asked to register the user, and refuses here.
            Assert.StartsWith("אין קישוריות להרשאות משתמש באינטרנט, לא ניתן להרשם כעת", Ui.Shown(0))
            Assert.Equal("האימייל נשלח, נא המתן לאישור ההרשמה שישלח לכתובת המייל שצוינה בבקשה", Ui.Shown(1))
        End Using
    End Sub

    <Fact>
    Public Sub ForgotPasswordMailsTheRequest()
        ' A unique address, for the same reason as in the register test.
        Dim user = "pw" & Guid.NewGuid().ToString("N").Substring(0, 8) & "@example.com"
        Dim start = Date.Now.AddSeconds(-1)
        Using form = ShownLogin(user, "Secret1")
            Ui.WithDialogs(Sub() form.Button2.PerformClick())
            Assert.Contains(user, MailSince(start))
            Assert.Equal({"האימייל נשלח, נא המתן לאישור הבקשה שישלח לכתובת המייל שצוינה בבקשה"}, Ui.Shown)
        End Using
    End Sub

    <Fact>
    Public Sub HelpOpensTheHelpAddressThroughTheShell()
        ' Each run has its own log path, so a file left by an earlier run cannot satisfy the wait
        ' below.
        Dim log = Path.Combine(Path.GetTempPath(), "launch-" & Guid.NewGuid().ToString("N") & ".log")
        Environment.SetEnvironmentVariable("LAUNCH_LOG", log)
        Try
            Using form = ShownLogin("", "")
                form.Button5.PerformClick()
                ' The launch is not awaited, so the test polls up to 50 times every 100 ms, about
                ' five seconds, for the log to appear.
                For i = 1 To 50
                    If File.Exists(log) Then Exit For
                    Threading.Thread.Sleep(100)
                Next
                Assert.Contains("xdg-open http://www.publisher.example/Help/UCalleRa.Pdf", File.ReadAllText(log))
            End Using
        Finally
            ' The variable is cleared in Finally so later launches do not write to this log.
            Environment.SetEnvironmentVariable("LAUNCH_LOG", Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub ExitClosesTheLoginWindow()
        ' No Using here, because the exit button itself is expected to dispose the form.
        Dim form = ShownLogin("", "")
        form.Button3.PerformClick()
        Assert.True(form.IsDisposed)
    End Sub
End Class
