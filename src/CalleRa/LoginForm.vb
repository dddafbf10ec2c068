Imports System.Net.Mail
Imports System.Text.RegularExpressions
Imports CertificateBinding

Namespace CalleRa
''' <summary>
''' Login form that checks the user against the NetMUsers table on MainConnection. On success it
''' copies the user's settings into CourtDocumentHub and opens XtraForm1. The form also handles
''' registration and password-renewal requests by email.
''' </summary>
Public Class LoginForm
    Private Const INTERNET_CONNECTION_CONFIGURED As Integer = 64
    ''' <summary>
    ''' Declares the wininet.dll connectivity check, which returns zero when the machine has no
    ''' connection. It is only called on Win32NT platforms.
    ''' </summary>
    Private Declare Function InternetGetConnectedState Lib "wininet.dll" (ByRef lpdwFlags As Integer, ByVal dwReserved As Integer) As Integer

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        DoLogin()
    End Sub

    ''' <summary>
    ''' Runs the whole login sequence: input and culture checks, a connectivity probe, the
    ''' credential query, copying settings into CourtDocumentHub, binding the license, recording the
    ''' entry, and reading the version date. CurrentStep acts as the result: when it ends as 0 the
    ''' form stays open, and any other value hides the form and opens the main form.
    ''' </summary>
    Private Sub DoLogin()
        Dim strSQL As String = ""
        If txtUserName.Text = "" Or txtPassword.Text = "" Then
            MessageBox.Show("חובה לקלוט שם משתמש ( אימייל ההרשמה ) וססמא")
            Return
        End If
        Dim regionCulture As String
        regionCulture = Threading.Thread.CurrentThread.CurrentCulture.Name
        ' CompareMethod.Text makes the match case-insensitive, so "HE-il" passes, but any other
        ' culture such as "en-US" stops the login before any network access.
        If StrComp(regionCulture, "he-IL", CompareMethod.Text) <> 0 Then
            MessageBox.Show("חובה לעבוד עם אזור זמן ישראל, נא לתקן הגדרה בלוח הבקרה")
            Return
        End If
        Dim myDataReader As OleDb.OleDbDataReader
        Try
            Dim lReturn As Integer
            ' Non-NT platforms cannot call the wininet function, so they fall back to the hub's
            ' own check, mapped to 1 or 0 so both paths share the tests below.
            If Environment.OSVersion.Platform = PlatformID.Win32NT Then
                lReturn = InternetGetConnectedState(INTERNET_CONNECTION_CONFIGURED, 0)
            Else
                lReturn = If(CourtDocumentHub.HasInternetAccess, 1, 0)
            End If
            ' When offline, CurrentStep is set to 1 so the check at the end still opens the main
            ' form without any credential check. IsStarted stays False in that case.
            If lReturn = 0 Then
                ' No connection at all
                MessageBox.Show("אין קישוריות להרשאות משתמש באינטרנט, ניתן רק לצפות בנתונים קיימים")
                CourtDocumentHub.IsStarted = False
                CourtDocumentHub.CurrentStep = 1
            Else
                ' Only an exact 1 enters the login path. Any other nonzero value skips both
                ' branches and leaves CurrentStep as it was.
                If lReturn = 1 Then  ' Has connection
                    If Not CourtDocumentHub.EnsureMainConnection() Then
                        MessageBox.Show("אין קישוריות להרשאות משתמש באינטרנט, לא ניתן לעבוד במערכת")
                        CourtDocumentHub.CurrentStep = 0
                        CourtDocumentHub.IsStarted = False
                        Return
                    End If
                    ' Passed communication, send log-in request to log-in table
                    Dim myCommand As New OleDb.OleDbCommand
                    myCommand.CommandType = CommandType.Text
                    myCommand.Connection = CourtDocumentHub.MainConnection
                    ' OleDb binds the ? placeholders by position, not by name, so the two
                    ' parameters below must be added in the same order as the placeholders.
                    myCommand.CommandText = "SELECT * FROM NetMUsers WHERE ([UserName]=? AND [UserPassword]=?)"

                    myCommand.Parameters.AddWithValue("@UserName", txtUserName.Text)
                    myCommand.Parameters.AddWithValue("@UserPassword", txtPassword.Text)
                    myDataReader = myCommand.ExecuteReader
                    ' An empty result covers both an unknown user name and a wrong password; the
                    ' Else branch reports them together.
                    If myDataReader.HasRows Then
                        ' Get permission
                        myDataReader.Read()
                        If IsDBNull(myDataReader.GetValue(myDataReader.GetOrdinal("Permission"))) Then
                            CourtDocumentHub.CurrentStep = 0
                        Else
                            ' Permission becomes CurrentStep directly, so a stored 0 denies entry
                            ' just as a null does, through the check after the Try block.
                            CourtDocumentHub.CurrentStep = myDataReader.GetValue(myDataReader.GetOrdinal("Permission"))
                        End If
                        CourtDocumentHub.ClientId = myDataReader.GetValue(myDataReader.GetOrdinal("ClientID"))
                        CourtDocumentHub.SuidGroupName = myDataReader.GetValue(myDataReader.GetOrdinal("GroupName"))
                        CourtDocumentHub.ServerSectionName = myDataReader.GetValue(myDataReader.GetOrdinal("UserStation"))
                        Dim strServerType As String
                        strServerType = CourtDocumentHub.ClientId
                        ' Client IDs listed in these cases force the SQL Server flag regardless of
                        ' the row. Only IDs outside the lists use the row's IsMSSQL column, with
                        ' null read as False.
                        Select Case strServerType
                            Case "81011", "81014", "81016", "81601", "81813", "82268", "83312", "83620"
                                CourtDocumentHub.UseSqlServer = False
                            Case "83513", "83729", "84909"
                                CourtDocumentHub.UseSqlServer = False
                            Case "81284", "81476", "83314", "83570", "83632", "81032", "82926", "82937", "84475", "84595"
                                CourtDocumentHub.UseSqlServer = True
                            Case Else
                                If IsDBNull(myDataReader.GetValue(myDataReader.GetOrdinal("IsMSSQL"))) Then
                                    CourtDocumentHub.UseSqlServer = False
                                Else
                                    CourtDocumentHub.UseSqlServer = myDataReader.GetValue(myDataReader.GetOrdinal("IsMSSQL"))
                                End If
                        End Select
                        If IsDBNull(myDataReader.GetValue(myDataReader.GetOrdinal("PassDocsToTikOnlyOnce"))) Then
                            CourtDocumentHub.PassDocsToTikOnlyOnce = False
                        Else
                            CourtDocumentHub.PassDocsToTikOnlyOnce = myDataReader.GetValue(myDataReader.GetOrdinal("PassDocsToTikOnlyOnce"))
                        End If
                        ' IsLCN7 reads the ClientId assigned just above, so ClientId must be set
                        ' before this call.
                        CourtDocumentHub.UseExtendedCaseNumbers = IsLCN7()

                        If IsDBNull(myDataReader.GetValue(myDataReader.GetOrdinal("NetMDocsInBaseFolder"))) Then
                            CourtDocumentHub.DocsInBaseFolder = False
                        Else
                            CourtDocumentHub.DocsInBaseFolder = myDataReader.GetValue(myDataReader.GetOrdinal("NetMDocsInBaseFolder"))
                        End If
                        If IsDBNull(myDataReader.GetValue(myDataReader.GetOrdinal("IsNotMDocsRelate"))) Then
                            CourtDocumentHub.IsNotMDocsRelated = False
                        Else
                            CourtDocumentHub.IsNotMDocsRelated = myDataReader.GetValue(myDataReader.GetOrdinal("IsNotMDocsRelate"))
                        End If

                        If IsDBNull(myDataReader.GetValue(myDataReader.GetOrdinal("SubscribeUntil"))) Then
                            ' A null SubscribeUntil becomes 1 January 1901 rather than Nothing, so
                            ' later date comparisons always get a real date.
                            CourtDocumentHub.LastSyncTime = DateSerial(1901, 1, 1)
                        Else
                            CourtDocumentHub.LastSyncTime = myDataReader.GetValue(myDataReader.GetOrdinal("SubscribeUntil"))
                        End If

                        Dim strRegLicence As String
                        If IsDBNull(myDataReader.GetValue(myDataReader.GetOrdinal("UserLicenseID"))) Then
                            strRegLicence = ""
                        Else
                            strRegLicence = myDataReader.GetValue(myDataReader.GetOrdinal("UserLicenseID"))
                        End If
                        ' A stored license ties the account to one machine. Unless in debug mode,
                        ' it must equal the UserLicenseID saved in this user's registry settings,
                        ' or the login is refused. An empty stored license skips the check and a
                        ' new one is generated further down.
                        If strRegLicence <> "" Then
                            If Not CourtDocumentHub.IsDebugMode Then
                                ' If wrong license is given then deny access
                                If strRegLicence <> GetSetting(UCase("Bingo32"), "General", "UserLicenseID", "") Then
                                    CourtDocumentHub.CurrentStep = 0
                                    MessageBox.Show("רשיון השימוש למשתמש הנוכחי, יחודי למחשב אחר, נא לפנות להוצאה")
                                    CourtDocumentHub.IsStarted = False
                                    Exit Sub
                                End If
                            End If
                        End If
                        If CourtDocumentHub.UseSqlServer Then
                            ' A return value of 1 from LoadSqlSettingsFromIni means the SQL
                            ' settings could not be loaded. The login is then refused after all
                            ' the other checks have passed.
                            If CourtDocumentHub.LoadSqlSettingsFromIni() = 1 Then
                                CourtDocumentHub.CurrentStep = 0
                                MessageBox.Show("אין קובץ הגדרות למשתמש לעבודה בתוכנה עם MSSQL")
                                CourtDocumentHub.IsStarted = False
                                Exit Sub
                            End If
                        End If
                        CourtDocumentHub.IsStarted = True
                        ' An unchecked box blanks both saved values, so unticking it also erases
                        ' credentials remembered by an earlier login. The password is stored only
                        ' after passing through ProtectSetting, and LoginForm_Load reverses that
                        ' with UnprotectSetting.
                        If CheckBox1.Checked Then
                            SaveSetting(UCase("Bingo32"), "General", "NetMUserName", txtUserName.Text)
                            SaveSetting(UCase("Bingo32"), "General", "NetMPassword", CourtDocumentHub.ProtectSetting(txtPassword.Text))
                        Else
                            SaveSetting(UCase("Bingo32"), "General", "NetMUserName", "")
                            SaveSetting(UCase("Bingo32"), "General", "NetMPassword", "")
                        End If

                        Dim myCommand1 As New OleDb.OleDbCommand
                        myCommand1.CommandType = CommandType.Text
                        myCommand1.Connection = CourtDocumentHub.MainConnection
                        myCommand1.Parameters.AddWithValue("@UserName", txtUserName.Text)
                        myCommand1.Parameters.AddWithValue("@UserPassword", txtPassword.Text)
                        ' All four UPDATE variants write LastEntrence, UserLicenseID and
                        ' AppVersion. RegisterDate is also set when it is still null, so it is
                        ' recorded only on the first successful login.
                        If strRegLicence <> "" Then
                            If IsDBNull(myDataReader.GetValue(myDataReader.GetOrdinal("RegisterDate"))) Then
                                myCommand1.CommandText = "UPDATE NetMUsers SET RegisterDate=GETDATE(), LastEntrence=GETDATE(), UserLicenseID=?, AppVersion=? WHERE ([UserName]=? AND [UserPassword]=?)"
                            Else
                                myCommand1.CommandText = "UPDATE NetMUsers SET LastEntrence=GETDATE(), UserLicenseID=?, AppVersion=? WHERE ([UserName]=? AND [UserPassword]=?)"
                            End If
                        Else
                            ' The first login without a stored license creates a GUID. It is
                            ' written to both the database row and the registry, so later logins
                            ' from this machine pass the license comparison above.
                            strRegLicence = Guid.NewGuid().ToString()
                            If IsDBNull(myDataReader.GetValue(myDataReader.GetOrdinal("RegisterDate"))) Then
                                myCommand1.CommandText = "UPDATE NetMUsers SET RegisterDate=GETDATE(), LastEntrence=GETDATE(), UserLicenseID=?, AppVersion=? WHERE ([UserName]=? AND [UserPassword]=?)"
                            Else
                                myCommand1.CommandText = "UPDATE NetMUsers SET LastEntrence=GETDATE(), UserLicenseID=?, AppVersion=? WHERE ([UserName]=? AND [UserPassword]=?)"
                            End If
                        End If
                        ' Inserting at positions 0 and 1 puts the license and version before the
                        ' user name and password, matching the placeholder order in every UPDATE
                        ' text chosen above.
                        myCommand1.Parameters.Insert(0, New OleDb.OleDbParameter("@UserLicenseID", strRegLicence))
                        myCommand1.Parameters.Insert(1, New OleDb.OleDbParameter("@AppVersion", Application.ProductVersion))
                        SaveSetting(UCase("Bingo32"), "General", "UserLicenseID", strRegLicence)
                        Call CourtDocumentHub.CloseObject(myDataReader)
                        myCommand = Nothing
                        Dim lRowsAffected As Integer
                        Try
                            ' A failed UPDATE is only logged and does not undo the login, because
                            ' IsStarted and CurrentStep are already set.
                            lRowsAffected = myCommand1.ExecuteNonQuery()
                        Catch ex As Exception
                            CourtDocumentHub.LogError(ex, "")
                        End Try
                        myCommand1 = Nothing

                    Else
                        CourtDocumentHub.CurrentStep = 0
                        MessageBox.Show("אין הרשאות למשתמש לעבודה בתוכנה" & vbCrLf _
                                        & "יתכן ששם המשתמש או הססמא אינם נכונים")
                        CourtDocumentHub.IsStarted = False
                    End If
                    Call CourtDocumentHub.CloseObject(myDataReader)

                    'Check last version
                    Try
                        Dim myCommand1 As New OleDb.OleDbCommand
                        myCommand1.CommandType = CommandType.Text
                        myCommand1.Connection = CourtDocumentHub.MainConnection
                        ' Reads the highest AppVersion stored across all users and turns it into
                        ' MinimumDate below.
                        myCommand1.CommandText = "SELECT max(AppVersion) As AppVersion FROM [NetMUsers]"

                        myDataReader = myCommand1.ExecuteReader
                        If myDataReader.HasRows Then
                            myDataReader.Read()
                            Dim strAppVersion As String = myDataReader.GetValue(myDataReader.GetOrdinal("AppVersion"))
                            Dim strArrAppVersion() As String = Split(strAppVersion, ".", -1, CompareMethod.Text)
                            If UBound(strArrAppVersion) > 2 Then
                                CourtDocumentHub.MinimumDate = DateSerial(2000 + CInt(strArrAppVersion(0)), CInt(strArrAppVersion(1)), CInt(strArrAppVersion(2)))
                            End If
                        End If
                        myCommand1 = Nothing
                        Call CourtDocumentHub.CloseObject(myDataReader)
                    Catch ex As Exception
                        CourtDocumentHub.LogError(ex, "")
                    End Try
                    myCommand = Nothing
                    ' The shared connection is closed once the login queries are done, so later
                    ' users of MainConnection must reopen it, for example through
                    ' EnsureMainConnection.
                    Call CourtDocumentHub.CloseObject(CourtDocumentHub.MainConnection)
                End If
            End If
        Catch ex As Exception
            CourtDocumentHub.LogError(ex, "")
        End Try
        ' Every refusal path sets CurrentStep to 0. An exception caught above leaves CurrentStep
        ' at whatever value it had reached.
        If CourtDocumentHub.CurrentStep = 0 Then
            Exit Sub
        End If
        Me.Hide()
        CourtDocumentHub.MainForm = New XtraForm1
        CourtDocumentHub.MainForm.Show()
    End Sub

    ''' <summary>
    ''' Returns True only when ClientId is one of the listed IDs and an LCN7.txt file exists in
    ''' AppDirectory. For example, ClientId "84475" with no such file gives False. AppDirectory is
    ''' set in LoginForm_Load when not in debug mode.
    ''' </summary>
    Private Function IsLCN7() As Boolean
        Dim ServerType As String
        ServerType = CourtDocumentHub.ClientId
        Select Case ServerType
            Case "81347", "81803", "82888", "84466", "84475", "84563", "84569", "84629", "84655", "84656", "84662"
                If System.IO.File.Exists(CourtDocumentHub.AppDirectory & "\LCN7.txt") Then
                    Return True
                Else
                    Return False
                End If
            Case Else
                Return False

        End Select
    End Function

    ''' <summary>
    ''' Adds a new NetMUsers row for the typed user name, or tells the user the name is already
    ''' registered. The check looks at the name only, so a different password does not create a
    ''' second row.
    ''' </summary>
    Private Sub RegisterUser()
        Dim myDataReader As OleDb.OleDbDataReader
        Dim strSQL As String = ""
        Try
            If Not CourtDocumentHub.EnsureMainConnection() Then
                MessageBox.Show("אין קישוריות להרשאות משתמש באינטרנט, לא ניתן להרשם כעת" & vbCrLf _
                                & vbCrLf _
                                & "או שלא הותקנה חבילת הקישור ל SQLServer - sqlClient", "פרטים לגבי שגיאה בתהליך", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                CourtDocumentHub.IsStarted = False
                Exit Sub
            End If


            Dim myCommand As New OleDb.OleDbCommand
            myCommand.CommandType = CommandType.Text
            myCommand.Connection = CourtDocumentHub.MainConnection
            myCommand.CommandText = "SELECT * FROM NetMUsers WHERE [UserName]=?"
            myCommand.Parameters.AddWithValue("@UserName", txtUserName.Text)
            myDataReader = myCommand.ExecuteReader

            If Not myDataReader.HasRows Then
                Dim strTN As String
                ' The new row's ClientID comes from a value saved in this machine's registry
                ' settings; if that setting is missing, the default "" is used.
                strTN = GetSetting(UCase("Bingo32"), "General", "ZaldarexGlobNum", "")
                ' New users get Permission -1 and Kategory 0. The same command object is reused,
                ' so its parameters are cleared before the three positional ones for this INSERT
                ' are added.
                myCommand.CommandText = "INSERT INTO NetMUsers (ClientID,UserName,UserPassword,Permission,Kategory,RegisterDate) Values (?,?,?,-1,0,GETDATE())"
                Call CourtDocumentHub.CloseObject(myDataReader)
                myCommand.Parameters.Clear()
                myCommand.Parameters.AddWithValue("@ClientID", strTN)
                myCommand.Parameters.AddWithValue("@UserName", txtUserName.Text)
                myCommand.Parameters.AddWithValue("@UserPassword", txtPassword.Text)
                Try
                    ' The INSERT runs through ExecuteReader. A failure is logged inside this inner
                    ' Try, so the reader and the connection below are still closed.
                    myDataReader = myCommand.ExecuteReader
                Catch ex As Exception
                    CourtDocumentHub.LogError(ex, "")
                End Try
            Else
                MessageBox.Show("הינך רשום במערכת, נא פנה להוצאה")
            End If
            Call CourtDocumentHub.CloseObject(myDataReader)
            myCommand = Nothing
            Call CourtDocumentHub.CloseObject(CourtDocumentHub.MainConnection)

        Catch ex As Exception
            CourtDocumentHub.LogError(ex, "")
        End Try
    End Sub


    Private Sub LoginForm_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        Using borderPen As New Pen(Color.Gold, 2)
            ' Drawing at Width-1 and Height-1 keeps the right and bottom edges of the gold border
            ' inside the form's area.
            e.Graphics.DrawRectangle(borderPen, 0, 0, Me.Width - 1, Me.Height - 1)
        End Using
    End Sub

    ''' <summary>
    ''' Restores remembered credentials and sets AppDirectory, which IsLCN7 depends on. A saved user
    ''' name also ticks the remember box, so the next DoLogin keeps saving both values.
    ''' </summary>
    Private Sub LoginForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            txtUserName.Text = GetSetting(UCase("Bingo32"), "General", "NetMUserName", "")
            txtPassword.Text = CourtDocumentHub.UnprotectSetting(GetSetting(UCase("Bingo32"), "General", "NetMPassword", ""))
            If txtUserName.Text <> "" Then
                CheckBox1.Checked = True
            End If
            ' IsDebugMode is forced to False here, so the Else branch runs and AppDirectory is
            ' always set from the executable's folder.
            CourtDocumentHub.IsDebugMode = False
            If CourtDocumentHub.IsDebugMode Then
                txtPassword.Text = "<DEBUG_PASSWORD>"
                txtUserName.Text = "admin@publisher.example"
            Else
                CourtDocumentHub.AppDirectory = New System.IO.FileInfo(Application.ExecutablePath).DirectoryName
            End If
        Catch ex As Exception
            CourtDocumentHub.LogError(ex, "")
        End Try
    End Sub

    Private Sub PictureBox2_Click(sender As Object, e As EventArgs) Handles PictureBox2.Click
        MessageBox.Show("שם המשתמש הוא כתובת האימייל הרשומה בהוצאה, שאיתה נרשמת למערכת")
    End Sub

    Private Sub PictureBox3_Click(sender As Object, e As EventArgs) Handles PictureBox3.Click
        MessageBox.Show("הססמא היא הססמה שקיבלת מההוצאה, בעת שנירשמת למערכת")
    End Sub

    ''' <summary>
    ''' Pressing Enter in the password box runs the same DoLogin as Button1.
    ''' </summary>
    Private Sub txtPassword_KeyDown(sender As Object, e As KeyEventArgs) Handles txtPassword.KeyDown
        If e.KeyCode = Keys.Enter Then
            DoLogin()
        End If
    End Sub

    ''' <summary>
    ''' Sends a registration request by email and then calls RegisterUser. The insert is only tried
    ''' if Send did not throw, because an exception jumps straight to the log.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        If Not EmailValidation() Then
            Exit Sub
        End If
        If txtUserName.Text = "" Or txtPassword.Text = "" Then
            MessageBox.Show("חובה לקלוט שם משתמש ( אימייל הרשמה ) וססמא מוצעת לצורך הרישום למערכת")
            Exit Sub
        End If
        Try
            ' SMTP on port 587 with EnableSsl uses STARTTLS before the credentials are sent.
            Dim MySmtpClient As New SmtpClient
            Dim mMailMSG As New MailMessage
            MySmtpClient.Credentials = New System.Net.NetworkCredential("<SMTP_USER>", "<SMTP_PASSWORD>")
            MySmtpClient.Port = 587
            MySmtpClient.Host = "smtp.gmail.com"
            MySmtpClient.EnableSsl = True
            mMailMSG = New MailMessage

            mMailMSG.From = New System.Net.Mail.MailAddress("support@publisher.example")
            mMailMSG.To.Add("admin@publisher.example")
            mMailMSG.Subject = "בקשה להרשם למערכת CalleRa"
            ' The mail body contains the typed user name and proposed password, one per line.
            mMailMSG.Body = "מבקש להרשם למערכת נט המשפט" & vbCrLf _
                             & txtUserName.Text & vbCrLf _
                             & txtPassword.Text
            MySmtpClient.Send(mMailMSG)
            RegisterUser()
            MsgBox("האימייל נשלח, נא המתן לאישור ההרשמה שישלח לכתובת המייל שצוינה בבקשה")
        Catch ex As Exception
            CourtDocumentHub.LogError(ex, "")
        End Try

    End Sub

    Private Function EmailValidation() As Boolean
        Dim expression As String
        Dim dd As Boolean
        expression = "^([0-9a-zA-Z]([-\.\w]*[0-9a-zA-Z])*@([0-9a-zA-Z][-\w]*[0-9a-zA-Z]\.)+[a-zA-Z]{2,9})$"
        dd = Regex.IsMatch(txtUserName.Text, expression)
        If dd = True Then
            Return True
        Else
            MsgBox("כתובת אימייל אינה תקינה", MsgBoxStyle.Exclamation, "כתובת לא תקינה")
            Return False
        End If
    End Function

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Try
            Dim sUrl As String
            sUrl = "http://www.publisher.example/Help/UCalleRa.Pdf"
            ' StartWithShell receives the help document URL. Any failure is only logged.
            CourtDocumentHub.StartWithShell(sUrl)
        Catch ex As Exception
            CourtDocumentHub.LogError(ex, "")
        End Try

    End Sub

    ''' <summary>
    ''' Sends a password-renewal request by email with the same checks and mail settings as Button4,
    ''' but it does not call RegisterUser. A failure is shown to the user in a message box instead
    ''' of being logged.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        If Not EmailValidation() Then
            Exit Sub
        End If
        If txtUserName.Text = "" Or txtPassword.Text = "" Then
            MessageBox.Show("חובה לקלוט שם משתמש ( אימייל הרשמה ) וססמא מוצעת לצורך הרישום למערכת")
            Exit Sub
        End If
        Try
            Dim MySmtpClient As New SmtpClient
            Dim mMailMSG As New MailMessage
            MySmtpClient.Credentials = New System.Net.NetworkCredential("<SMTP_USER>", "<SMTP_PASSWORD>")
            MySmtpClient.Port = 587
            MySmtpClient.Host = "smtp.gmail.com"
            MySmtpClient.EnableSsl = True
            mMailMSG = New MailMessage

            mMailMSG.From = New System.Net.Mail.MailAddress("support@publisher.example")
            mMailMSG.To.Add("admin@publisher.example")
            mMailMSG.Subject = "בקשה לחידוש ססמא CalleRa"
            mMailMSG.Body = "מבקש להרשם למערכת נט המשפט" & vbCrLf _
                             & txtUserName.Text & vbCrLf _
                             & txtPassword.Text
            MySmtpClient.Send(mMailMSG)
            MsgBox("האימייל נשלח, נא המתן לאישור הבקשה שישלח לכתובת המייל שצוינה בבקשה")
        Catch ex As Exception
            MsgBox(ex.ToString())
        End Try
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Me.Close()
    End Sub

End Class
End Namespace
