' Holds the process-wide state and helper routines that connect local case and document stores
' with XML replies from a remote case service. Main picks command mode or the login form and sets
' AppDirectory, from which nearly every data file, INI file, response folder and log path is
' built. The Ensure*Connection functions create each shared OLE DB connection once and reopen it
' when it is closed. AddDocToListByAddIn, SaveCaseIdentification and ExecuteReaderQuery then run
' their SQL over those same connection objects. Lookup dictionaries are filled once from XML files
' under Pub and read by LookupValueById, so LoadLookupTablesFromXml must run before names are
' resolved. FetchCaseSubmissionsWithCard saves a reply file that IsResponseSuccessful,
' GetDocumentIdsFromXml and SaveDocumentFromXmlStream read back, and LogError is the shared error
' sink.
Imports System.Configuration
Imports System.IO
Imports System.Xml
Imports Newtonsoft.Json.Linq

Namespace CertificateBinding
''' <summary>
''' Module members are shared, so each field below is a single value for the whole process, read and
''' written from any form or command without locking.
''' </summary>
Module CourtDocumentHub
    Public DocsInBaseFolder As Boolean
    Public PassDocsToTikOnlyOnce As Boolean
    ''' <summary>
    ''' FetchCaseSubmissionsWithCard reads the focused grid view of this form, so it must be
    ''' assigned before that call.
    ''' </summary>
    Public MainForm As CalleRa.XtraForm1
    Public LastSyncTime As DateTime
    Public IsNotMDocsRelated As Boolean
    ''' <summary>
    ''' When True, ParseCaseFileName accepts a numeric case folder of any length after a two-digit
    ''' group folder; when False that folder must be exactly five characters long.
    ''' </summary>
    Public UseExtendedCaseNumbers As Boolean
    Public CurrentStep As Integer
    ''' <summary>
    ''' Chooses SQL Server or Jet .mdb connection strings in the Ensure functions. It also chooses
    ''' between ?-marker and @-name SQL text in SaveCaseIdentification, and between quoted and
    ''' #-delimited dates in BuildDateRangeFilter.
    ''' </summary>
    Public UseSqlServer As Boolean
    ''' <summary>
    ''' Name of the INI section that LoadSqlSettingsFromIni reads credentials from; when that
    ''' section is absent or has an empty UserID, section 000 is used instead.
    ''' </summary>
    Public ServerSectionName As String
    ''' <summary>
    ''' Each connection is created and opened on demand by its Ensure function and then reused by
    ''' every caller. A Nothing value is what triggers creation, and nothing in this module disposes
    ''' them.
    ''' </summary>
    Public MainConnection As OleDb.OleDbConnection
    Public NetDataConnection As OleDb.OleDbConnection
    Public MdocsConnection As OleDb.OleDbConnection
    Public OfficeConnection As OleDb.OleDbConnection
    Public PalaceConnection As OleDb.OleDbConnection
    Public AnafaConnection As OleDb.OleDbConnection
    ''' <summary>
    ''' In debug mode the Ensure functions use fixed SQL Server strings, LoadSqlSettingsFromIni
    ''' reads the Z-prefixed INI file, and LogError also shows each entry in a message box.
    ''' </summary>
    Public IsDebugMode As Boolean
    ''' <summary>
    ''' Filled by LoadSqlSettingsFromIni and read by BuildSqlServerConnectionString and
    ''' BuildSqlServerDataSourceString. Until the INI is loaded they are Nothing, and the built
    ''' strings carry empty values.
    ''' </summary>
    Public IniProvider As String
    Public IniDataSource As String
    Public IniUserId As String
    Public IniPassword As String

    Public IsCertificateLoaded As Boolean = False
    Public IsStarted As Boolean = False
    Public MinimumDate As DateTime = DateSerial(1901, 1, 1)
    ''' <summary>
    ''' Field-name to type-code maps, filled once by LoadFileTypeTables from the matching XML files
    ''' under Pub.
    ''' </summary>
    Public ActivityTypes As New Dictionary(Of String, Integer)
    Public DecisionTypes As New Dictionary(Of String, Integer)
    Public DocumentTypes As New Dictionary(Of String, Integer)
    Public SittingTypes As New Dictionary(Of String, Integer)
    Public PleaTypes As New Dictionary(Of String, Integer)
    Public DataTypes As New Dictionary(Of String, Integer)
    Public EntityDataTypes As New Dictionary(Of String, Integer)
    Public ProtocolTypes As New Dictionary(Of String, Integer)
    ''' <summary>
    ''' Id-to-name and name-to-id maps filled once by LoadLookupTablesFromXml. LookupValueById reads
    ''' the id-to-name maps and turns a missing key into an empty string after logging it.
    ''' </summary>
    Public PreviousCourtNames As New Dictionary(Of Integer, String)
    Public PreviousCaseTypeNames As New Dictionary(Of Integer, String)
    Public PreviousCourtIds As New Dictionary(Of String, Integer)
    Public PreviousCaseTypeIds As New Dictionary(Of String, Integer)
    Public DocumentTypeNames As New Dictionary(Of Integer, String)
    Public SittingTypeNames As New Dictionary(Of Integer, String)
    Public SittingStatusNames As New Dictionary(Of Integer, String)
    Public CaseDocsDirs As New Dictionary(Of String, String)

    ''' <summary>
    ''' Windows Forms needs its UI thread in a single-threaded apartment, and this attribute on Main
    ''' sets that before any form or COM-based control is created.
    ''' </summary>
    <STAThread>
    Public Sub Main()
        Try
            ' Element 0 is the executable path, so a length above 1 means at least one real
            ' argument was passed and command mode is used.
            Dim Args As String() = Environment.GetCommandLineArgs()

            If Args.Length > 1 Then
                ' A Windows Forms process has no console; AllocConsole gives it one, so command
                ' output is visible. Off Windows the console is already there.
                If Environment.OSVersion.Platform = PlatformID.Win32NT Then AllocConsole()
                ' The whole array, executable path included, is passed on; this branch does not
                ' set AppDirectory before the call.
                DocumentCommands.RunCommand(Args)
            Else
                Application.EnableVisualStyles()
                Application.SetCompatibleTextRenderingDefault(False)
                ' Every path built in this module appends a backslash segment to this folder, so
                ' it must be set before any connection, lookup load or log write.
                AppDirectory = New System.IO.FileInfo(System.Windows.Forms.Application.ExecutablePath).DirectoryName
                ' Run returns only when the login form closes, and Main then ends.
                Application.Run(New CalleRa.LoginForm)
            End If
        Catch ex As Exception
            ' Any exception from startup or from command mode reaches this handler and is written
            ' by LogError rather than leaving Main.
            LogError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Platform call into kernel32. AllocConsole returns False when the process already has a
    ''' console, and SetLastError lets Marshal.GetLastWin32Error report the cause. Main calls it
    ''' only on Windows.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("kernel32.dll",
       EntryPoint:="AllocConsole",
       CharSet:=System.Runtime.InteropServices.CharSet.Auto,
       SetLastError:=True)>
    Private Function AllocConsole() As Boolean
    End Function

    ''' <summary>
    ''' LogError adds this tag to every entry, so a value set before a step appears in each entry
    ''' written while that step runs.
    ''' </summary>
    Private _LogTag As String
    Public Property LogTag As String
        Get
            Return _LogTag
        End Get
        Set(ByVal Value As String)
            _LogTag = Value
        End Set
    End Property
    Private _AppDirectory As String
    Public Property AppDirectory As String
        Get
            Return _AppDirectory
        End Get
        Set(ByVal Value As String)
            _AppDirectory = Value
        End Set
    End Property
    Private _AuxiliaryValue As String
    Public Property AuxiliaryValue As String
        Get
            Return _AuxiliaryValue
        End Get
        Set(ByVal Value As String)
            _AuxiliaryValue = Value
        End Set
    End Property
    ''' <summary>
    ''' Appended to every SQL Server catalog name built here, the debug strings included, and to the
    ''' daily log file name. Each ClientId value therefore gets its own databases and its own log
    ''' files.
    ''' </summary>
    Private _ClientId As String
    Public Property ClientId As String
        Get
            Return _ClientId
        End Get
        Set(ByVal Value As String)
            _ClientId = Value
        End Set
    End Property
    ''' <summary>
    ''' Besides the card check, this value is sent as the UserId of the request header built in
    ''' FetchCaseSubmissionsWithCard.
    ''' </summary>
    Private _UserId As String
    Public Property UserId As String
        Get
            Return _UserId
        End Get
        Set(ByVal Value As String)
            _UserId = Value
        End Set
    End Property
    Private _NetMListFolder As String
    Public Property NetMListFolder As String
        Get
            Return _NetMListFolder
        End Get
        Set(ByVal Value As String)
            _NetMListFolder = Value
        End Set
    End Property
    Private _CertificateFilePath As String
    Public Property CertificateFilePath As String
        Get
            Return _CertificateFilePath
        End Get
        Set(ByVal Value As String)
            _CertificateFilePath = Value
        End Set
    End Property
    ''' <summary>
    ''' FetchCaseSubmissionsWithCard refuses to run unless UserId, SmartCardPin and
    ''' CertificateSerialNumber are all non-empty.
    ''' </summary>
    Private _SmartCardPin As String
    Public Property SmartCardPin As String
        Get
            Return _SmartCardPin
        End Get
        Set(ByVal Value As String)
            _SmartCardPin = Value
        End Set
    End Property
    Private _CertificateSerialNumber As String
    Public Property CertificateSerialNumber As String
        Get
            Return _CertificateSerialNumber
        End Get
        Set(ByVal Value As String)
            _CertificateSerialNumber = Value
        End Set
    End Property
    Private _SuidGroupName As String
    Public Property SuidGroupName As String
        Get
            Return _SuidGroupName
        End Get
        Set(ByVal Value As String)
            _SuidGroupName = Value
        End Set
    End Property
    Private _ClientName As String
    Public Property ClientName As String
        Get
            Return _ClientName
        End Get
        Set(ByVal Value As String)
            _ClientName = Value
        End Set
    End Property
    Private _SmartCardSerial As String
    Public Property SmartCardSerial As String
        Get
            Return _SmartCardSerial
        End Get
        Set(ByVal Value As String)
            _SmartCardSerial = Value
        End Set
    End Property
    ''' <summary>
    ''' Only local interface state is checked and no host is contacted, so an interface that is up
    ''' but has no route still gives True.
    ''' </summary>
    Public ReadOnly Property HasInternetAccess As Boolean
        Get
            ' Mono counts loopback as a network; only an interface other than loopback that is up counts.
            Return System.Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces().Any(Function(n) n.NetworkInterfaceType <> System.Net.NetworkInformation.NetworkInterfaceType.Loopback AndAlso n.OperationalStatus = System.Net.NetworkInformation.OperationalStatus.Up)
        End Get
    End Property
    Private _ExtraLabel As String
    Public Property ExtraLabel As String
        Get
            Return _ExtraLabel
        End Get
        Set(ByVal Value As String)
            _ExtraLabel = Value
        End Set
    End Property

    ''' <summary>
    ''' Encrypts the CalleRa.My.MySettings section of the exe config with the DPAPI provider, once.
    ''' An already protected or locked section is left as it is. ForceSave writes the section even
    ''' though no setting changed.
    ''' </summary>
    Private Sub ProtectConfig()
        ' ConfigurationUserLevel.None opens the configuration file beside the executable, not a
        ' per-user file.
        Dim appConfig As Configuration = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None)

        Dim appSettings As ConfigurationSectionGroup = appConfig.GetSectionGroup("applicationSettings")
        ' Get the settings section.
        Dim appConnStrings As ConfigurationSection = appSettings.Sections("CalleRa.My.MySettings")

        ' If the section is not protected, protect it.
        If appConnStrings IsNot Nothing Then
            If Not appConnStrings.SectionInformation.IsProtected() Then
                If Not appConnStrings.ElementInformation.IsLocked Then
                    ' Protect the section using the DataProtectionConfigurationProvider.
                    appConnStrings.SectionInformation.ProtectSection(
                            "DataProtectionConfigurationProvider")

                    ' Save the current configuration.
                    appConnStrings.SectionInformation.ForceSave = True
                    ' Full mode writes every property of the section, not only the ones that
                    ' changed.
                    appConfig.Save(ConfigurationSaveMode.Full)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the shared NETDATA connection, creating it on first use. The connection string is
    ''' fixed at creation, so later changes to UseSqlServer, IsDebugMode or ClientId have
    ''' no effect while NetDataConnection is set. Returns True only when the connection ends up
    ''' open; errors are logged and return False.
    ''' </summary>
    Public Function EnsureNetDataConnection() As Boolean
        Try
            If NetDataConnection Is Nothing Then
                Dim cnstr As String
                ' In debug mode the SQL Server string is fixed in code instead of coming from the
                ' INI settings; ClientId is still appended to the catalog name.
                If IsDebugMode Then
                    If UseSqlServer Then
                        cnstr = "Provider=SQLNCLI11;SERVER=tcp:192.168.1.1\SQLEXPRESS2014,49682;Initial Catalog=NETDATA" & ClientId & ";DataTypeCompatibility=80;MARS Connection=True;User ID=db_user;Password=YOUR_PASSWORD;"
                    Else
                        Dim mdbPath As String = AppDirectory & "\NETDATA.mdb"

                        ' When the file is missing a message is shown and no connection object is
                        ' kept, so the next call repeats the check.
                        If File.Exists(mdbPath) = False Then
                            MessageBox.Show("חסר קובץ נתונים הכרחי למערכת" & vbNewLine & mdbPath)
                            Return False
                        End If
                        ' Share Deny None lets other processes open the same .mdb while this
                        ' connection holds it, and Persist Security Info=False keeps credentials
                        ' out of the string once the connection is open.
                        cnstr = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & mdbPath & ";Persist Security Info=False;Mode= Share Deny None"
                    End If
                Else
                    If UseSqlServer Then
                        ' Needs LoadSqlSettingsFromIni to have run first; the catalog becomes
                        ' NETDATA followed by ClientId.
                        cnstr = BuildSqlServerConnectionString("NETDATA")
                    Else
                        Dim mdbPath As String = AppDirectory & "\NETDATA.mdb"

                        If File.Exists(mdbPath) = False Then
                            MessageBox.Show("חסר קובץ נתונים הכרחי למערכת" & vbNewLine & mdbPath)
                            Return False
                        End If
                        cnstr = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & mdbPath & ";Persist Security Info=False;Mode= Share Deny None"
                    End If
                End If
                ' The constructor only stores the string; opening happens on the next line.
                NetDataConnection = New OleDb.OleDbConnection(cnstr)
            End If
            ' A connection closed elsewhere, for example through CloseObject, is reopened here, so
            ' callers may close it after use and later calls still work.
            If NetDataConnection.State <> ConnectionState.Open Then NetDataConnection.Open()
            If NetDataConnection.State = ConnectionState.Open Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            LogError(ex)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Same pattern as EnsureNetDataConnection for the MDOCS catalog or MDOCS.mdb. The connection
    ''' is built once from the flags current at the first call, reopened if it is closed, and False
    ''' is returned on a missing file or any error.
    ''' </summary>
    Public Function EnsureMdocsConnection() As Boolean
        Try
            If MdocsConnection Is Nothing Then
                Dim cnstr As String
                If IsDebugMode Then
                    If UseSqlServer Then
                        cnstr = "Provider=SQLNCLI11;SERVER=tcp:192.168.1.1\SQLEXPRESS2014,49682;Initial Catalog=MDOCS" & ClientId & ";DataTypeCompatibility=80;MARS Connection=True;User ID=db_user;Password=YOUR_PASSWORD;"
                    Else
                        Dim mdbPath As String = AppDirectory & "\MDOCS.mdb"

                        If File.Exists(mdbPath) = False Then
                            MessageBox.Show("חסר קובץ נתונים הכרחי למערכת" & vbNewLine & mdbPath)
                            Return False
                        End If
                        cnstr = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & mdbPath & ";Persist Security Info=False;Mode= Share Deny None"
                    End If
                Else
                    If UseSqlServer Then
                        cnstr = BuildSqlServerConnectionString("MDOCS")
                    Else
                        Dim mdbPath As String = AppDirectory & "\MDOCS.mdb"

                        If File.Exists(mdbPath) = False Then
                            MessageBox.Show("חסר קובץ נתונים הכרחי למערכת" & vbNewLine & mdbPath)
                            Return False
                        End If

                        cnstr = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & mdbPath & ";Persist Security Info=False;Mode= Share Deny None"
                    End If
                End If
                MdocsConnection = New OleDb.OleDbConnection(cnstr)
            End If
            If MdocsConnection.State <> ConnectionState.Open Then MdocsConnection.Open()
            If MdocsConnection.State = ConnectionState.Open Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            LogError(ex)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Same pattern for the OFFICE catalog or OFFICE.mdb.
    ''' </summary>
    Public Function EnsureOfficeConnection() As Boolean
        Try
            If OfficeConnection Is Nothing Then
                Dim cnstr As String
                If IsDebugMode Then
                    If UseSqlServer Then
                        cnstr = "Provider=SQLNCLI11;SERVER=tcp:192.168.1.1\SQLEXPRESS2014,49682;Initial Catalog=OFFICE" & ClientId & ";DataTypeCompatibility=80;MARS Connection=True;User ID=db_user;Password=YOUR_PASSWORD;"
                    Else
                        Dim mdbPath As String = AppDirectory & "\OFFICE.mdb"
                        If File.Exists(mdbPath) = False Then
                            MessageBox.Show("חסר קובץ נתונים הכרחי למערכת" & vbNewLine & mdbPath)
                            Return False
                        End If
                        cnstr = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & mdbPath & ";Persist Security Info=False;Mode= Share Deny None"
                    End If
                Else
                    If UseSqlServer Then
                        cnstr = BuildSqlServerConnectionString("OFFICE")
                    Else
                        Dim mdbPath As String = AppDirectory & "\OFFICE.mdb"
                        If File.Exists(mdbPath) = False Then
                            MessageBox.Show("חסר קובץ נתונים הכרחי למערכת" & vbNewLine & mdbPath)
                            Return False
                        End If
                        cnstr = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & mdbPath & ";Persist Security Info=False;Mode= Share Deny None"
                    End If
                End If
                OfficeConnection = New OleDb.OleDbConnection(cnstr)
            End If
            If OfficeConnection.State <> ConnectionState.Open Then OfficeConnection.Open()
            If OfficeConnection.State = ConnectionState.Open Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            LogError(ex)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Same pattern for the PALACE catalog or PALACE.mdb.
    ''' </summary>
    Public Function EnsurePalaceConnection() As Boolean
        Try
            If PalaceConnection Is Nothing Then
                Dim cnstr As String
                If IsDebugMode Then
                    If UseSqlServer Then
                        cnstr = "Provider=SQLNCLI11;SERVER=tcp:192.168.1.1\SQLEXPRESS2014,49682;Initial Catalog=PALACE" & ClientId & ";DataTypeCompatibility=80;MARS Connection=True;User ID=db_user;Password=YOUR_PASSWORD;"
                    Else
                        Dim mdbPath As String = AppDirectory & "\PALACE.mdb"

                        If File.Exists(mdbPath) = False Then
                            MessageBox.Show("חסר קובץ נתונים הכרחי למערכת" & vbNewLine & mdbPath)
                            Return False
                        End If
                        cnstr = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & mdbPath & ";Persist Security Info=False;Mode= Share Deny None"
                    End If
                Else
                    If UseSqlServer Then
                        cnstr = BuildSqlServerConnectionString("PALACE")
                    Else
                        Dim mdbPath As String = AppDirectory & "\PALACE.mdb"

                        If File.Exists(mdbPath) = False Then
                            MessageBox.Show("חסר קובץ נתונים הכרחי למערכת" & vbNewLine & mdbPath)
                            Return False
                        End If
                        cnstr = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & mdbPath & ";Persist Security Info=False;Mode= Share Deny None"
                    End If
                End If
                PalaceConnection = New OleDb.OleDbConnection(cnstr)
            End If
            If PalaceConnection.State <> ConnectionState.Open Then PalaceConnection.Open()
            If PalaceConnection.State = ConnectionState.Open Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            LogError(ex)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Registers one file under AppDirectory as a new row in the MDOCS DOCS table. Case details
    ''' come from NETDATA when the file name is a known document number, and from the folder layout
    ''' otherwise. Returns 0 when the row was added or already existed, 3 for an empty name, 4 for a
    ''' path outside AppDirectory, 1 when the file is missing, 2 when MDOCS cannot be opened, and 99
    ''' on any other error.
    ''' </summary>
    Public Function AddDocToListByAddIn(ByVal CaseDisplayIdentifier As String, ByVal fullname As String, ByVal curr_met As String) As Integer
        ' Declared outside the Try so the handler can put the parsed number into its log entry.
        Dim DocNumLoginSys As Long
        Try
            If fullname = "" Then
                Return 3
            End If

            ' Compares only the first Len(AppDirectory) characters, ignoring case. With
            ' AppDirectory C:\App, c:\app\Docs\a.pdf passes and D:\Docs\a.pdf returns 4.
            If StrComp(AppDirectory, Mid(fullname, 1, Len(AppDirectory)), vbTextCompare) <> 0 Then
                Return 4
            End If
            ' Paths found by Directory.GetFiles join names with the platform's separator ("/" off
            ' Windows); the stored path and the folder layout below are read with "\".
            fullname = AppDirectory & Replace(Mid(fullname, Len(AppDirectory) + 1), Path.DirectorySeparatorChar, "\")

            ' A missing file returns 1 before any database is touched.
            If File.Exists(fullname) = False Then
                Return 1
            End If

            If EnsureMdocsConnection() = False Then
                Return 2
            End If

            Dim myCommand As New OleDb.OleDbCommand
            ' The stored key is the path relative to AppDirectory with its leading backslash.
            ' C:\App\Docs\DOC00012\12345.pdf gives \Docs\DOC00012\12345.pdf.
            Dim LastOne As String = Mid$(fullname, (Len(AppDirectory) + 1))

            ' OLE DB binds ? markers by position, so the parameter name added below is only a
            ' label.
            myCommand.CommandText = "SELECT FullName FROM DOCS WHERE [FullName]=?"
            myCommand.Connection = MdocsConnection
            myCommand.CommandType = CommandType.Text
            myCommand.Parameters.Add("@FullName", OleDb.OleDbType.VarChar, 255).Value = LastOne
            Dim reader As OleDb.OleDbDataReader = myCommand.ExecuteReader

            ' When a row with the same relative path exists, the work ends here and the function
            ' still returns 0, so two calls for one file add a single row.
            If Not reader.HasRows Then
                ' WHERE 1=0 returns the column schema with no rows. That is enough for Fill to
                ' build typed columns and for the command builder to derive an INSERT.
                Dim MDocDataAdapter As New OleDb.OleDbDataAdapter("SELECT * FROM DOCS WHERE 1=0", MdocsConnection)
                MDocDataAdapter.AcceptChangesDuringUpdate = True
                MDocDataAdapter.AcceptChangesDuringFill = True

                'this is the bit that allows updates
                Dim MDocDataSet As New DataSet

                ' The second argument is only the DataTable name inside the DataSet; the code
                ' reads Tables(0) anyway.
                MDocDataAdapter.Fill(MDocDataSet, "SELECT * FROM DOCS WHERE 1=0")

                ' The builder generates the INSERT that Update runs later; GetInsertCommand makes
                ' it build that command now from the adapter's SELECT.
                Dim MDoccb As New OleDb.OleDbCommandBuilder(MDocDataAdapter)
                MDoccb.GetInsertCommand()
                Dim emptyDate As DateTime = New DateTime(1901, 1, 1, 0, 0, 0)
                Dim MDocDatarow As DataRow = MDocDataSet.Tables(0).NewRow

                Dim dateTimeToPas As DateTime
                ' Every column starts with a typed default so that none is sent as DBNull. Text
                ' gets an empty string, Int16 and Int32 get 0, dates get emptyDate and Booleans
                ' get False. A column of any other type pops up a message box with its type name
                ' and stays DBNull.
                For Each col As DataColumn In MDocDataSet.Tables(0).Columns
                    Select Case col.DataType.Name
                        Case "String"
                            MDocDatarow(col.ColumnName) = ""
                        Case "Int16", "Int32"
                            MDocDatarow(col.ColumnName) = 0
                        Case "DateTime"
                            MDocDatarow(col.ColumnName) = emptyDate
                        Case "Boolean"
                            MDocDatarow(col.ColumnName) = 0
                        Case Else
                            MessageBox.Show(col.DataType.Name)
                    End Select
                Next
                ' Rebuilding the value from its parts drops fractional seconds before storage. A
                ' document found in NETDATA later replaces this value with its IncludedDate.
                dateTimeToPas = File.GetLastWriteTime(fullname)
                MDocDatarow("DateCreated") = New DateTime(dateTimeToPas.Year, dateTimeToPas.Month, dateTimeToPas.Day, dateTimeToPas.Hour, dateTimeToPas.Minute, dateTimeToPas.Second)
                dateTimeToPas = DateTime.Now
                MDocDatarow("DateIn") = New DateTime(dateTimeToPas.Year, dateTimeToPas.Month, dateTimeToPas.Day, dateTimeToPas.Hour, dateTimeToPas.Minute, dateTimeToPas.Second)
                ' Worked through for C:\App\Docs\DOC00012\12345.pdf: FULLNAME is
                ' \Docs\DOC00012\12345.pdf, ShortName is 12345.pdf, DirPath is \Docs\DOC00012\
                ' with its trailing backslash, and DocType is pdf. In a name with no dot, InStrRev
                ' returns 0, so DocType becomes the whole short name.
                MDocDatarow("FULLNAME") = Mid$(fullname, (Len(AppDirectory) + 1))

                MDocDatarow("ShortName") = Mid$(fullname, InStrRev(fullname, "\", -1, CompareMethod.Binary) + 1)
                MDocDatarow("DirPath") = Mid(MDocDatarow("FULLNAME").ToString(), 1, InStrRev(MDocDatarow("FULLNAME").ToString(), "\", -1, CompareMethod.Binary))
                MDocDatarow("DirMone") = 0
                MDocDatarow("DocType") = Mid(CStr(MDocDatarow("ShortName")), InStrRev(CStr(MDocDatarow("ShortName")), ".", -1, CompareMethod.Binary) + 1)
                MDocDatarow("IsMemo") = True
                MDocDatarow("IsJumpMemo") = False

                MDocDatarow("Metapel") = curr_met

                MDocDatarow("Teur") = ""
                MDocDatarow("SecTeur") = ""
                MDocDatarow("Body") = ""
                ' Source 9 and PARTOF 0 or 6 are only starting values. When a case identifier is
                ' known after the NETDATA lookups, Source becomes 99 and PARTOF becomes 6.
                If CaseDisplayIdentifier <> "" Then MDocDatarow("PARTOF") = 6 Else MDocDatarow("PARTOF") = 0
                MDocDatarow("Status") = 2
                MDocDatarow("Source") = 9
                Dim TempFileName As String = Mid(fullname, InStrRev(fullname, "\", -1, CompareMethod.Binary) + 1)

                ' The part before the first dot is read as a document number, so 12345.pdf gives
                ' 12345. A file name with no dot is read whole.
                If InStr(TempFileName, ".", CompareMethod.Binary) > 0 Then TempFileName = Mid(TempFileName, 1, InStr(TempFileName, ".", CompareMethod.Binary) - 1)
                ' Up to ten numeric characters pass this test.
                If IsNumeric(TempFileName) And Len(TempFileName) <= 10 Then
                    ' 12345.pdf gives 12345. Names such as report.pdf, or eleven or more digits,
                    ' give 0 and skip the Document lookups.
                    DocNumLoginSys = Convert.ToInt64(TempFileName)
                Else
                    DocNumLoginSys = 0
                End If
                ' The NETDATA steps only add detail. If that connection cannot be opened, the row
                ' is still inserted with its defaults and its path-derived values.
                If EnsureNetDataConnection() Then
                    ' The number is joined into the SQL as a Long, so only digits reach the text,
                    ' while the case identifier goes through a parameter. When both are known, the
                    ' row must match both.
                    If DocNumLoginSys > 0 And CaseDisplayIdentifier <> "" Then
                        Dim myCommand1 As New OleDb.OleDbCommand
                        myCommand1.CommandText = "SELECT * FROM [Document] WHERE [CaseDisplayIdentifier]=? AND [DocumentID]=" & DocNumLoginSys
                        myCommand1.Parameters.Add("@CaseDisplayIdentifier", OleDb.OleDbType.VarChar).Value = CaseDisplayIdentifier
                        myCommand1.Connection = NetDataConnection
                        Dim reader1 As OleDb.OleDbDataReader = myCommand1.ExecuteReader
                        If reader1.HasRows Then
                            ' If several rows match, each pass overwrites the same fields, so the
                            ' last row read wins.
                            Do While reader1.Read
                                MDocDatarow("DocumentID") = reader1("DocumentID")
                                MDocDatarow("DocumentDesc") = reader1("DocumentDesc")
                                MDocDatarow("DocumentType") = reader1("DocumentType")
                                MDocDatarow("isAttachment") = IIf(reader1("isAttachment"), 1, 0)
                                MDocDatarow("isAttachment") = reader1("isAttachment")
                                MDocDatarow("AttachmentOrdinalNumber") = reader1("AttachmentOrdinalNumber")
                                MDocDatarow("Teur") = Mid(reader1("DocumentDesc"), 1, 120)
                                ' Both descriptions are cut to fixed lengths of 120 and 130
                                ' characters. The type name needs LoadLookupTablesFromXml to have
                                ' run; an unknown type gives an empty string through
                                ' LookupValueById.
                                MDocDatarow("SecTeur") = Mid(LookupValueById("rt_DocumentType", reader1("DocumentType")), 1, 130)

                                dateTimeToPas = CDate(reader1("IncludedDate"))
                                MDocDatarow("IncludedDate") = New DateTime(dateTimeToPas.Year, dateTimeToPas.Month, dateTimeToPas.Day, dateTimeToPas.Hour, dateTimeToPas.Minute, dateTimeToPas.Second)
                                MDocDatarow("DateCreated") = New DateTime(dateTimeToPas.Year, dateTimeToPas.Month, dateTimeToPas.Day, dateTimeToPas.Hour, dateTimeToPas.Minute, dateTimeToPas.Second)
                                MDocDatarow("DateUpdated") = New DateTime(dateTimeToPas.Year, dateTimeToPas.Month, dateTimeToPas.Day, dateTimeToPas.Hour, dateTimeToPas.Minute, dateTimeToPas.Second)
                                MDocDatarow("DateAccessed") = New DateTime(dateTimeToPas.Year, dateTimeToPas.Month, dateTimeToPas.Day, dateTimeToPas.Hour, dateTimeToPas.Minute, dateTimeToPas.Second)
                            Loop
                        End If
                        myCommand1 = Nothing
                        CloseObject(reader1)
                    ElseIf DocNumLoginSys > 0 Then
                        Dim myCommand1 As New OleDb.OleDbCommand
                        myCommand1.CommandText = "SELECT * FROM [Document] WHERE [DocumentID]=" & DocNumLoginSys
                        myCommand1.Connection = NetDataConnection
                        Dim reader1 As OleDb.OleDbDataReader = myCommand1.ExecuteReader
                        If reader1.HasRows Then
                            Do While reader1.Read
                                ' The parameter is ByVal, so this assignment is seen only inside
                                ' this call.
                                CaseDisplayIdentifier = reader1("CaseDisplayIdentifier")
                                MDocDatarow("DocumentID") = reader1("DocumentID")
                                MDocDatarow("DocumentDesc") = reader1("DocumentDesc")
                                MDocDatarow("DocumentType") = reader1("DocumentType")
                                MDocDatarow("isAttachment") = IIf(reader1("isAttachment"), 1, 0)
                                MDocDatarow("isAttachment") = reader1("isAttachment")
                                MDocDatarow("AttachmentOrdinalNumber") = reader1("AttachmentOrdinalNumber")
                                MDocDatarow("Teur") = Mid(reader1("DocumentDesc"), 1, 120)
                                MDocDatarow("SecTeur") = Mid(LookupValueById("rt_DocumentType", reader1("DocumentType")), 1, 130)

                                dateTimeToPas = CDate(reader1("IncludedDate"))
                                MDocDatarow("IncludedDate") = New DateTime(dateTimeToPas.Year, dateTimeToPas.Month, dateTimeToPas.Day, dateTimeToPas.Hour, dateTimeToPas.Minute, dateTimeToPas.Second)
                                MDocDatarow("DateCreated") = New DateTime(dateTimeToPas.Year, dateTimeToPas.Month, dateTimeToPas.Day, dateTimeToPas.Hour, dateTimeToPas.Minute, dateTimeToPas.Second)
                                MDocDatarow("DateUpdated") = New DateTime(dateTimeToPas.Year, dateTimeToPas.Month, dateTimeToPas.Day, dateTimeToPas.Hour, dateTimeToPas.Minute, dateTimeToPas.Second)
                                MDocDatarow("DateAccessed") = New DateTime(dateTimeToPas.Year, dateTimeToPas.Month, dateTimeToPas.Day, dateTimeToPas.Hour, dateTimeToPas.Minute, dateTimeToPas.Second)
                            Loop
                        End If
                        myCommand1 = Nothing
                        CloseObject(reader1)
                    End If
                End If

                ' And evaluates both sides, so EnsureNetDataConnection runs even when the
                ' identifier is empty. The block is entered only with a non-empty identifier and
                ' an open connection.
                If CaseDisplayIdentifier <> "" And EnsureNetDataConnection() Then
                    MDocDatarow("Source") = 99
                    MDocDatarow("PARTOF") = 6
                    ' Any failure while reading the case row is swallowed here. The defaults stay
                    ' in place, so the path-based fallback below can still fill CLIENT_NUM and the
                    ' case fields.
                    Try
                        Dim reader1 As OleDb.OleDbDataReader
                        Dim myCommand1 As New OleDb.OleDbCommand
                        myCommand1.CommandText = "SELECT * FROM [CaseIdentification] WHERE [CaseDisplayIdentifier]=?"
                        myCommand1.Parameters.Add("@CaseDisplayIdentifier", OleDb.OleDbType.VarChar).Value = CaseDisplayIdentifier
                        myCommand1.Connection = NetDataConnection
                        reader1 = myCommand1.ExecuteReader
                        If reader1.HasRows Then
                            ' Only the first matching case row is read.
                            reader1.Read()

                            ' NETDATA column names differ from the DOCS ones: TikType fills SUG,
                            ' CODE fills NUM and TikName fills LTName. Each DBNull becomes an
                            ' empty string, or 0 for IDTik.
                            If IsDBNull(reader1.GetValue(reader1.GetOrdinal("CLIENT_NUM"))) Then
                                MDocDatarow("CLIENT_NUM") = ""
                            Else
                                MDocDatarow("CLIENT_NUM") = reader1.GetValue(reader1.GetOrdinal("CLIENT_NUM"))
                            End If

                            If IsDBNull(reader1.GetValue(reader1.GetOrdinal("TikType"))) Then
                                MDocDatarow("SUG") = ""
                            Else
                                MDocDatarow("SUG") = reader1.GetValue(reader1.GetOrdinal("TikType"))
                            End If

                            If IsDBNull(reader1.GetValue(reader1.GetOrdinal("IDTik"))) Then
                                MDocDatarow("IDTik") = 0
                            Else
                                MDocDatarow("IDTik") = reader1.GetValue(reader1.GetOrdinal("IDTik"))
                            End If

                            If IsDBNull(reader1.GetValue(reader1.GetOrdinal("TIK"))) Then
                                MDocDatarow("TIK") = ""
                            Else
                                MDocDatarow("TIK") = reader1.GetValue(reader1.GetOrdinal("TIK"))
                            End If

                            If IsDBNull(reader1.GetValue(reader1.GetOrdinal("CODE"))) Then
                                MDocDatarow("NUM") = ""
                            Else
                                MDocDatarow("NUM") = reader1.GetValue(reader1.GetOrdinal("CODE"))
                            End If

                            If IsDBNull(reader1.GetValue(reader1.GetOrdinal("Metapel"))) Then
                                MDocDatarow("Metapel") = ""
                            Else
                                MDocDatarow("Metapel") = reader1.GetValue(reader1.GetOrdinal("Metapel"))
                            End If

                            If IsDBNull(reader1.GetValue(reader1.GetOrdinal("TikName"))) Then
                                MDocDatarow("LTName") = ""
                            Else
                                MDocDatarow("LTName") = reader1.GetValue(reader1.GetOrdinal("TikName"))
                            End If
                        End If

                        CloseObject(reader1)
                        myCommand1 = Nothing
                    Catch ex As Exception
                    End Try
                End If
                ' An empty client number, whether left from the defaults or read as NULL from
                ' NETDATA, sends the row to ParseCaseFileName, which reads the case from the
                ' folder names.
                If CStr(MDocDatarow("CLIENT_NUM")) = "" Then
                    Dim CLIENT_NUM As String = ""
                    Dim SUG As String = ""
                    Dim IDTIK As Integer = 0
                    Dim TIK As String = ""
                    Dim NUM As String = ""

                    ' True does not guarantee a decoded case. A path whose DOC folder or depth
                    ' does not match still returns True with empty outputs, and those empty values
                    ' are stored.
                    If ParseCaseFileName(fullname, CLIENT_NUM, SUG, IDTIK, TIK, NUM) Then
                        MDocDatarow("CLIENT_NUM") = CLIENT_NUM
                        MDocDatarow("SUG") = SUG
                        MDocDatarow("IDTik") = IDTIK
                        MDocDatarow("TIK") = TIK
                        MDocDatarow("NUM") = NUM
                    Else
                        ' CLIENT_NUM holds whatever the parser had set before it returned False,
                        ' and SUG is forced to F.
                        MDocDatarow("CLIENT_NUM") = CLIENT_NUM
                        MDocDatarow("SUG") = "F"
                        MDocDatarow("IDTik") = 0
                        MDocDatarow("TIK") = ""
                        MDocDatarow("NUM") = ""
                    End If
                End If
                ' The new row has state Added, so Update runs only the generated INSERT for it.
                MDocDataSet.Tables(0).Rows.Add(MDocDatarow)

                MDocDataAdapter.Update(MDocDataSet.Tables(0))
                MDocDataSet.Clear()
                MDocDataAdapter.Dispose()

                MDocDataSet = Nothing
                MDocDataAdapter = Nothing
            End If
            myCommand = Nothing
            CloseObject(reader)
            reader = Nothing

            ' 0 covers both a newly added row and a file that was already registered.
            Return 0
        Catch ex As Exception
            ' The log entry carries the case identifier, the parsed number and the normalized
            ' path.
            LogError(ex, "AddDocToListByAddIn " & CaseDisplayIdentifier & " " & DocNumLoginSys & " " & fullname)
            Return 99
        End Try

    End Function

    ''' <summary>
    ''' Derives client and case fields from the folders under the first DOCS segment of a path.
    ''' Ko(0) is that segment, Ko(1) must be DOC plus five digits and gives CLIENT_NUM, and Ko(2)
    ''' and Ko(3) choose SUG. For \Docs\DOC00012\30\12345\a.pdf the result is CLIENT_NUM 00012, SUG
    ''' T, IDTik 30 and TIK 12345. For \Docs\DOC00012\a.pdf it is SUG F. Returns False only when
    ''' there is no DOCS segment or an error occurs.
    ''' </summary>
    Public Function ParseCaseFileName(ByVal fullname As String, ByRef CLIENT_NUM As String, ByRef SUG As String, ByRef IDTik As Integer, ByRef TIK As String, ByRef NUM As String) As Boolean
        Dim Ko() As String, KoCo As Integer
        ' Number of digits expected after DOC in the client folder name.
        Dim PreDocLn As Integer = 5
        Try
            Dim pathParts() As String, partIndex As Integer

            pathParts = Split(fullname, "\")
            For partIndex = 0 To UBound(pathParts)
                ' Once the first DOCS segment is found, KoCo is positive, so every later segment
                ' is collected too, file name included. UCase makes the DOCS match ignore case.
                If UCase$(pathParts(partIndex)) = "DOCS" Or KoCo > 0 Then
                    ReDim Preserve Ko(KoCo)
                    Ko(KoCo) = pathParts(partIndex)
                    KoCo = KoCo + 1
                End If
            Next

            ' Outputs are reset after the scan, so a caller gets empty values rather than its own
            ' inputs when nothing is decoded.
            CLIENT_NUM = ""
            SUG = ""
            IDTik = 0
            TIK = ""
            NUM = ""

            If KoCo = 0 Then
                Return False
            End If

            ' Fewer than three collected segments, such as a path ending at the DOC folder, skips
            ' every check and returns True with empty outputs.
            If UBound(Ko) >= 2 Then
                ' A second segment that is not DOC plus five digits also leaves everything empty
                ' and still returns True.
                If Len(Ko(1)) = 3 + PreDocLn Then
                    If UCase$(Left$(Ko(1), 3)) = "DOC" And IsNumeric(Right$(Ko(1), PreDocLn)) Then
                        CLIENT_NUM = Right$(Ko(1), PreDocLn)

                        ' Exactly three segments means the file sits directly in the client
                        ' folder, which gives SUG F.
                        If UBound(Ko) = 2 Then
                            SUG = "F"
                        Else
                            ' This case needs a two-digit numeric folder from 26 to 99, then a
                            ' numeric case folder, then at least one more segment; it gives SUG T.
                            ' A group of 25 or below gives F.
                            If Len(Ko(2)) = 2 And IsNumeric(Ko(2)) And UBound(Ko) >= 4 And IsNumeric(Ko(3)) Then
                                If Convert.ToInt16(Ko(2)) > 25 And Convert.ToInt16(Ko(2)) < 100 Then
                                    If UseExtendedCaseNumbers Or Len(Ko(3)) = 5 Then
                                        SUG = "T"
                                        IDTik = Convert.ToInt16(Ko(2))
                                        TIK = Ko(3)
                                        NUM = ""
                                    Else
                                        SUG = "F"
                                    End If
                                Else
                                    SUG = "F"
                                End If
                            ElseIf Len(Ko(2)) = 1 And Not IsNumeric(Ko(2)) And UBound(Ko) >= 4 And IsNumeric(Ko(3)) Then
                                If InStr("NWGLH", Ko(2)) > 0 Then
                                    If InStr("NWG", Ko(2)) > 0 Then
                                        If Len(Ko(3)) = 5 Then
                                            SUG = Ko(2)
                                            IDTik = 0
                                            TIK = Ko(3)
                                            NUM = ""
                                        Else
                                            SUG = "F"
                                        End If
                                    ElseIf InStr("LH", Ko(2)) > 0 Then
                                        If Len(Ko(3)) = 10 And IsNumeric(Ko(3)) Then
                                            SUG = Ko(2)
                                            IDTik = 0
                                            TIK = ""
                                            NUM = Ko(3)
                                        Else
                                            SUG = "F"
                                        End If
                                    End If
                                Else
                                    SUG = "F"
                                End If
                            Else
                                SUG = "F"
                            End If
                        End If
                    End If
                End If
            End If
            Return True
        Catch ex As Exception
            ' Any conversion error returns False, with whatever outputs were already set.
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Reads a date by fixed character positions, not by culture. Three layouts:
    ''' yyyy-MM-ddTHH:mm:ss, with the time kept only when includeTime is True; yyyyMMdd followed by
    ''' -M; and yyyy-MM-dd. Empty text or text shorter than 10 characters returns the default
    ''' DateTime; an invalid part does too, after logging.
    ''' </summary>
    Private Function GetDateFromString(ByVal str As String, ByVal includeTime As Boolean) As DateTime
        ' In the T layout, characters 1-4 give the year, 6-7 the month and 9-10 the day. With
        ' includeTime, characters 12-13, 15-16 and 18-19 give hour, minute and second. Anything
        ' after position 19, such as a zone suffix, is ignored.
        Try
            ' Returning Nothing from a DateTime function yields the default value,
            ' DateTime.MinValue, not a null.
            If str = "" Then Return Nothing
            If Len(str) < 10 Then Return Nothing

            If Mid(str, 11, 1) = "T" Then
                If includeTime Then
                    Return New DateTime(CInt(Val(Mid(str, 1, 4))), CInt(Val(Mid(str, 6, 2))), CInt(Val(Mid(str, 9, 2))), CInt(Val(Mid(str, 12, 2))), CInt(Val(Mid(str, 15, 2))), CInt(Val(Mid(str, 18, 2))))
                Else
                    Return New DateTime(CInt(Val(Mid(str, 1, 4))), CInt(Val(Mid(str, 6, 2))), CInt(Val(Mid(str, 9, 2))))
                End If
            End If

            ' In this layout the digits run together: year 1-4, month 5-6, day 7-8, with -M at
            ' positions 9-10.
            If Mid(str, 9, 2) = "-M" Then
                Return New DateTime(CInt(Val(Mid(str, 1, 4))), CInt(Val(Mid(str, 5, 2))), CInt(Val(Mid(str, 7, 2))))
            Else
                ' Val stops at the first character it cannot read, so a stray suffix after the day
                ' is ignored. A zero or out-of-range part makes the constructor throw into the
                ' handler below.
                Return New DateTime(CInt(Val(Mid(str, 1, 4))), CInt(Val(Mid(str, 6, 2))), CInt(Val(Mid(str, 9, 2))))
            End If

        Catch ex As Exception
            LogError(ex)
        End Try
    End Function

    ''' <summary>
    ''' A password kept in the user's settings is stored encrypted for the current user (DPAPI),
    ''' as Base64. An empty password stays empty.
    ''' </summary>
    Public Function ProtectSetting(ByVal value As String) As String
        If value = "" Then Return ""
        ' The text is taken as UTF-8 bytes and encrypted with no extra entropy in CurrentUser
        ' scope, so the stored value decrypts only under the same Windows user account.
        Return Convert.ToBase64String(System.Security.Cryptography.ProtectedData.Protect(System.Text.Encoding.UTF8.GetBytes(value), Nothing, System.Security.Cryptography.DataProtectionScope.CurrentUser))
    End Function

    ''' <summary>
    ''' Reads a password stored by ProtectSetting. A value saved in plain text before, which does
    ''' not decrypt, is read as it is.
    ''' </summary>
    Public Function UnprotectSetting(ByVal value As String) As String
        Try
            Return System.Text.Encoding.UTF8.GetString(System.Security.Cryptography.ProtectedData.Unprotect(Convert.FromBase64String(value), Nothing, System.Security.Cryptography.DataProtectionScope.CurrentUser))
        Catch ex As Exception
            ' Bad Base64, a value encrypted for another user, and a Nothing input all end here and
            ' come back unchanged.
            Return value
        End Try
    End Function

    ''' <summary>
    ''' Converts text into the value of an OLE DB parameter according to a VariableDatatypes code.
    ''' Numeric and Boolean text that fails to parse becomes 0 or False rather than an error, so the
    ''' result is False only on an unexpected exception.
    ''' </summary>
    Public Function SetParameterValue(ByRef param As OleDb.OleDbParameter, ByVal ftype As Integer, ByVal pvalue As String) As Boolean
        Try
            Select Case ftype
                Case VariableDatatypes.ENUMERATOR, VariableDatatypes.INTEGER
                    Dim aInt As Integer = 0
                    ' Text that is not an integer, such as 12a, stores 0 instead of raising an
                    ' error.
                    If Int32.TryParse(pvalue, aInt) Then
                        param.Value = Convert.ToInt32(pvalue)
                    Else
                        param.Value = 0
                    End If
                Case VariableDatatypes.DOUBLE
                    Dim aDouble As Double = 0
                    ' Double parsing uses the current culture, so the decimal separator accepted
                    ' depends on the machine's regional settings.
                    If Double.TryParse(pvalue, aDouble) Then
                        param.Value = Convert.ToDouble(pvalue)
                    Else
                        param.Value = 0
                    End If
                Case VariableDatatypes.DATETIME
                    Dim aDATE As DateTime
                    ' TryParse only decides whether the text looks like a date. The stored value
                    ' comes from GetDateFromString's fixed character positions, so the text is
                    ' expected in one of its layouts. Text that is not a date stores an empty
                    ' string.
                    If DateTime.TryParse(pvalue, aDATE) Then
                        param.Value = GetDateFromString(pvalue, True)
                    Else
                        param.Value = ""
                    End If
                Case VariableDatatypes.LOGICAL
                    Dim aBool As Boolean
                    If Boolean.TryParse(pvalue, aBool) Then
                        param.Value = Convert.ToBoolean(pvalue)
                    Else
                        param.Value = False
                    End If
                ' A FILE code leaves the parameter value untouched.
                Case VariableDatatypes.FILE
                Case Else
                    ' Any other code stores the trimmed text; a Nothing value throws here, and the
                    ' function returns False.
                    param.Value = pvalue.Trim
            End Select

            Return True
        Catch ex As Exception
            LogError(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Both bounds are inclusive. Both dates become text through the default Date-to-String
    ''' conversion, which follows the current culture; SQL Server gets them in quotes, and Jet gets
    ''' them between # signs.
    ''' </summary>
    Public Function BuildDateRangeFilter(ByVal ColumnName As String, ByVal startDate As Date, ByVal FinishDate As Date) As String
        If UseSqlServer Then
            Return "([" & ColumnName & "]>='" & startDate & "' AND [" & ColumnName & "]<='" & FinishDate & "')"
        Else
            Return "([" & ColumnName & "]>=#" & startDate & "# AND [" & ColumnName & "]<=#" & FinishDate & "#)"
        End If

    End Function

    ''' <summary>
    ''' The file path is fixed, not relative to AppDirectory, and does not depend on UseSqlServer or
    ''' ClientId.
    ''' </summary>
    Public Function EnsureAnafaConnection() As Boolean
        Try
            If AnafaConnection Is Nothing Then
                Dim strConnectionString As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=F:\Anafa32\MAIN.mdb;Jet OLEDB:Database Password=YOUR_DB_PASSWORD"
                AnafaConnection = New OleDb.OleDbConnection(strConnectionString)
            End If
            ' ExportCaseIdentificationToXml closes this connection after each export, and this
            ' line opens it again on the next call.
            If AnafaConnection.State <> ConnectionState.Open Then AnafaConnection.Open()
            If AnafaConnection.State = ConnectionState.Open Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            LogError(ex)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Always SQL Server with a fixed string; the INI settings, UseSqlServer and ClientId
    ''' are not used.
    ''' </summary>
    Public Function EnsureMainConnection() As Boolean
        Try
            If MainConnection Is Nothing Then
                Dim strConnectionString As String = "Provider=SQLNCLI11;SERVER=tcp:203.0.113.10\mssqlserver,50841;Initial Catalog=MAIN;DataTypeCompatibility=80;User Id=sa;Password=YOUR_PASSWORD;"
                MainConnection = New OleDb.OleDbConnection(strConnectionString)
            End If
            If MainConnection.State <> ConnectionState.Open Then MainConnection.Open()
            If MainConnection.State = ConnectionState.Open Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            LogError(ex)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Reads SQL Server settings into IniProvider, IniDataSource, IniUserId and IniPassword.
    ''' Returns 2 after loading, or 1 with a message when the file is missing. A missing MSSQL or
    ''' 000 section raises an exception that is not caught here.
    ''' </summary>
    Public Function LoadSqlSettingsFromIni() As Integer
        Dim iniFilepath As String
        If IsDebugMode Then
            iniFilepath = AppDirectory & "\Def\ZMSSQLSetting.INI"
        Else
            iniFilepath = AppDirectory & "\Def\MSSQLSetting.INI"
        End If
        If File.Exists(iniFilepath) Then
            Dim inioptions As New MadMilkman.Ini.IniOptions
            ' The file is read as UTF-8.
            inioptions.Encoding = System.Text.Encoding.UTF8
            Dim iniFile As MadMilkman.Ini.IniFile = New MadMilkman.Ini.IniFile(inioptions)
            iniFile.Load(iniFilepath)

            Dim section As MadMilkman.Ini.IniSection = iniFile.Sections("MSSQL")
            IniProvider = section.Keys("Provider").Value
            IniDataSource = section.Keys("DataSource").Value
            ' With ServerSectionName 012, a section 012 with a non-empty UserID supplies both user
            ' and password. If that section is missing, or its UserID is empty, both come from
            ' section 000.
            Dim sectionToCopy As MadMilkman.Ini.IniSection = iniFile.Sections(ServerSectionName)
            If Not sectionToCopy Is Nothing Then
                IniUserId = sectionToCopy.Keys("UserID").Value
                If IniUserId <> "" Then
                    IniPassword = sectionToCopy.Keys("PassWord").Value
                Else
                    Dim section1 As MadMilkman.Ini.IniSection = iniFile.Sections("000")
                    IniUserId = section1.Keys("UserID").Value
                    IniPassword = section1.Keys("PassWord").Value
                End If
            Else
                Dim section1 As MadMilkman.Ini.IniSection = iniFile.Sections("000")
                IniUserId = section1.Keys("UserID").Value
                IniPassword = section1.Keys("PassWord").Value
            End If

            iniFile = Nothing
            Return 2
        Else
            MessageBox.Show("חסר הקובץ : " & vbNewLine & iniFilepath)
            Return 1
        End If
    End Function

    ''' <summary>
    ''' Builds an OLE DB connection string from the INI values. The catalog gets ClientId
    ''' appended: MDOCS with suffix _T becomes Database=MDOCS_T. Password is left out when empty.
    ''' </summary>
    Public Function BuildSqlServerConnectionString(ByVal catalog As String) As String
        Dim cnstr As String = ""

        cnstr = "Provider=" & IniProvider & ";"
        cnstr = cnstr & "SERVER=" & IniDataSource & ";"
        cnstr = cnstr & "Database=" & catalog & ClientId & ";"
        cnstr = cnstr & "MARS Connection=True;"
        cnstr = cnstr & "Connect Timeout=30;"
        cnstr = cnstr & "DataTypeCompatibility=80;"
        ' User ID is written even when it is empty; only the password is optional.
        cnstr = cnstr & "User ID=" & IniUserId & ";"
        If IniPassword <> "" Then
            cnstr = cnstr & "Password=" & IniPassword & ";"
        End If
        Return cnstr
    End Function

    ''' <summary>
    ''' Same values as BuildSqlServerConnectionString, but with Data Source and Initial Catalog keys
    ''' and no Provider entry.
    ''' </summary>
    Public Function BuildSqlServerDataSourceString(ByVal catalog As String) As String
        Dim cnstr As String = ""

        cnstr = "Data Source=" & IniDataSource & ";"
        cnstr = cnstr & "Initial Catalog=" & catalog & ClientId & ";"
        cnstr = cnstr & "MARS Connection=True;"
        cnstr = cnstr & "Connect Timeout=30;"
        cnstr = cnstr & "DataTypeCompatibility=80;"
        cnstr = cnstr & "User ID=" & IniUserId & ";"
        If IniPassword <> "" Then
            cnstr = cnstr & "Password=" & IniPassword & ";"
        End If
        Return cnstr
    End Function

    ''' <summary>
    ''' Inserts or updates the CaseIdentification row for one case identifier from JSON fields.
    ''' Returns 1 after the insert path and 2 after the update path, even when the statement itself
    ''' fails and is only logged. Returns 0 when NETDATA cannot be opened or the JSON lacks a
    ''' required field.
    ''' </summary>
    Public Function SaveCaseIdentification(ByVal CaseDisplayIdentifier As String, ByVal JsonData As JToken) As Integer
        Dim rdr As OleDb.OleDbDataReader
        Try
            If EnsureNetDataConnection() = False Then
                MessageBox.Show("אין קישוריות לבסיס הנתונים")
                Return 0
            End If

            Dim IsDateNull As Boolean = False

            ' The existence check builds literal SQL with single quotes doubled. This reader stays
            ' open until the method ends, while the insert or update runs on the same connection.
            rdr = ExecuteReaderQuery("SELECT * FROM CaseIdentification WHERE [CaseDisplayIdentifier]='" & Replace(CaseDisplayIdentifier, "'", "''") & "'")
            If rdr.HasRows = False Then
                Dim myCommand As New OleDb.OleDbCommand
                myCommand.CommandType = CommandType.Text

                myCommand.Connection = NetDataConnection
                myCommand.Parameters.Add("@CaseDisplayIdentifier", OleDb.OleDbType.VarChar).Value = CaseDisplayIdentifier
                ' CaseName, CaseTypeShortName, CourtName and CaseStatusName are required. A
                ' missing key makes CType return Nothing, and reading Value then throws, which the
                ' outer handler turns into 0. CaseName is stored in the TikName column.
                myCommand.Parameters.Add("@TikName", OleDb.OleDbType.VarChar).Value = CType(JsonData("CaseName"), JValue).Value
                myCommand.Parameters.Add("@CaseTypeShortName", OleDb.OleDbType.VarChar).Value = CType(JsonData("CaseTypeShortName"), JValue).Value
                myCommand.Parameters.Add("@CourtName", OleDb.OleDbType.VarChar).Value = CType(JsonData("CourtName"), JValue).Value
                myCommand.Parameters.Add("@CaseStatusName", OleDb.OleDbType.VarChar).Value = CType(JsonData("CaseStatusName"), JValue).Value
                ' The two dates are written together or not at all. If the open date is missing or
                ' null, the close date is not read. If the close date is missing or null, the open
                ' date parameter is removed again, so an open date with a null close date writes
                ' neither date.
                If JsonData("CaseOpenDate") IsNot Nothing Then
                    If CType(JsonData("CaseOpenDate"), JValue).Value IsNot Nothing Then
                        myCommand.Parameters.Add("@CaseOpenDate", OleDb.OleDbType.DBTimeStamp).Value = CType(JsonData("CaseOpenDate"), JValue).Value
                    Else
                        IsDateNull = True
                    End If
                Else
                    IsDateNull = True
                End If

                ' A missing or null interest name is stored as an empty string, so this parameter
                ' is present in every statement.
                If JsonData("CaseInterestName") IsNot Nothing Then
                    If CType(JsonData("CaseInterestName"), JValue).Value IsNot Nothing Then
                        myCommand.Parameters.Add("@CaseInterestName", OleDb.OleDbType.VarChar).Value = CType(JsonData("CaseInterestName"), JValue).Value
                    Else
                        myCommand.Parameters.Add("@CaseInterestName", OleDb.OleDbType.VarChar).Value = ""
                    End If
                Else
                    myCommand.Parameters.Add("@CaseInterestName", OleDb.OleDbType.VarChar).Value = ""
                End If

                If IsDateNull = False Then
                    If JsonData("CaseCloseDate") IsNot Nothing Then
                        If CType(JsonData("CaseCloseDate"), JValue).Value IsNot Nothing Then
                            myCommand.Parameters.Add("@CaseCloseDate", OleDb.OleDbType.DBTimeStamp).Value = CType(JsonData("CaseCloseDate"), JValue).Value
                        Else
                            IsDateNull = True
                        End If
                    Else
                        IsDateNull = True
                    End If
                End If

                If IsDateNull AndAlso myCommand.Parameters.Contains("@CaseOpenDate") Then
                    myCommand.Parameters.RemoveAt("@CaseOpenDate")
                End If

                ' Both texts list the columns in the order the parameters were added. OLE DB binds
                ' by position, so that order, not the @names, decides which value lands in which
                ' column.
                If IsDateNull = False Then
                    If UseSqlServer Then
                        myCommand.CommandText = "insert into [CaseIdentification] (CaseDisplayIdentifier, TikName, CaseTypeShortName, CourtName, CaseStatusName, CaseOpenDate, CaseInterestName, CaseCloseDate) Values (?, ?, ?, ?, ?, ?, ?, ?)"
                    Else
                        myCommand.CommandText = "insert into [CaseIdentification] ([CaseDisplayIdentifier], [TikName], [CaseTypeShortName], [CourtName], [CaseStatusName], [CaseOpenDate], [CaseInterestName], [CaseCloseDate]) Values (@CaseDisplayIdentifier, @TikName, @CaseTypeShortName, @CourtName, @CaseStatusName, @CaseOpenDate, @CaseInterestName, @CaseCloseDate)"
                    End If
                Else
                    If UseSqlServer Then
                        myCommand.CommandText = "insert into [CaseIdentification] (CaseDisplayIdentifier, TikName, CaseTypeShortName, CourtName, CaseStatusName, CaseInterestName) Values (?, ?, ?, ?, ?, ?)"
                    Else
                        myCommand.CommandText = "insert into [CaseIdentification] ([CaseDisplayIdentifier], [TikName], [CaseTypeShortName], [CourtName], [CaseStatusName], [CaseInterestName]) Values (@CaseDisplayIdentifier, @TikName, @CaseTypeShortName, @CourtName, @CaseStatusName, @CaseInterestName)"
                    End If
                End If

                Try
                    ' A row count of 0 shows a message and an exception is logged; in both cases
                    ' the method still returns 1.
                    Dim ret As Integer = myCommand.ExecuteNonQuery
                    If ret <= 0 Then
                        MessageBox.Show("לא עודכנו נתונים לבסיס הנתונים")
                    End If
                Catch ex As Exception
                    LogError(ex)
                End Try

                myCommand = Nothing

                CloseObject(rdr)

                Return 1
            Else
                Dim myCommand As New OleDb.OleDbCommand
                myCommand.CommandType = CommandType.Text

                myCommand.Connection = NetDataConnection
                ' The identifier parameter is not added yet, because its marker comes last, in the
                ' WHERE clause.
                myCommand.Parameters.Add("@TikName", OleDb.OleDbType.VarChar).Value = CType(JsonData("CaseName"), JValue).Value
                myCommand.Parameters.Add("@CaseTypeShortName", OleDb.OleDbType.VarChar).Value = CType(JsonData("CaseTypeShortName"), JValue).Value
                myCommand.Parameters.Add("@CourtName", OleDb.OleDbType.VarChar).Value = CType(JsonData("CourtName"), JValue).Value
                myCommand.Parameters.Add("@CaseStatusName", OleDb.OleDbType.VarChar).Value = CType(JsonData("CaseStatusName"), JValue).Value
                If JsonData("CaseOpenDate") IsNot Nothing Then
                    If CType(JsonData("CaseOpenDate"), JValue).Value IsNot Nothing Then
                        myCommand.Parameters.Add("@CaseOpenDate", OleDb.OleDbType.DBTimeStamp).Value = CType(JsonData("CaseOpenDate"), JValue).Value
                    Else
                        IsDateNull = True
                    End If
                Else
                    IsDateNull = True
                End If

                If JsonData("CaseInterestName") IsNot Nothing Then
                    If CType(JsonData("CaseInterestName"), JValue).Value IsNot Nothing Then
                        myCommand.Parameters.Add("@CaseInterestName", OleDb.OleDbType.VarChar).Value = CType(JsonData("CaseInterestName"), JValue).Value
                    Else
                        myCommand.Parameters.Add("@CaseInterestName", OleDb.OleDbType.VarChar).Value = ""
                    End If
                Else
                    myCommand.Parameters.Add("@CaseInterestName", OleDb.OleDbType.VarChar).Value = ""
                End If

                If IsDateNull = False Then
                    If JsonData("CaseCloseDate") IsNot Nothing Then
                        If CType(JsonData("CaseCloseDate"), JValue).Value IsNot Nothing Then
                            myCommand.Parameters.Add("@CaseCloseDate", OleDb.OleDbType.DBTimeStamp).Value = CType(JsonData("CaseCloseDate"), JValue).Value
                        Else
                            IsDateNull = True
                        End If
                    Else
                        IsDateNull = True
                    End If
                End If

                If IsDateNull AndAlso myCommand.Parameters.Contains("@CaseOpenDate") Then
                    myCommand.Parameters.RemoveAt("@CaseOpenDate")
                End If

                If IsDateNull = False Then
                    If UseSqlServer Then
                        myCommand.CommandText = "UPDATE [CaseIdentification] Set TikName=?, CaseTypeShortName=?, CourtName=?, CaseStatusName=?, CaseOpenDate=?, CaseInterestName=?, CaseCloseDate=? WHERE [CaseDisplayIdentifier]=?"
                    Else
                        myCommand.CommandText = "UPDATE [CaseIdentification] SET TikName=@TikName, CaseTypeShortName=@CaseTypeShortName, CourtName=@CourtName, CaseStatusName=@CaseStatusName, CaseOpenDate=@CaseOpenDate, CaseInterestName=@CaseInterestName, CaseCloseDate=@CaseCloseDate WHERE [CaseDisplayIdentifier]=@CaseDisplayIdentifier"
                    End If
                Else
                    If UseSqlServer Then
                        myCommand.CommandText = "UPDATE [CaseIdentification] Set TikName=?, CaseTypeShortName=?, CourtName=?, CaseStatusName=?, CaseInterestName=? WHERE [CaseDisplayIdentifier]=?"
                    Else
                        myCommand.CommandText = "UPDATE [CaseIdentification] SET TikName=@TikName, CaseTypeShortName=@CaseTypeShortName, CourtName=@CourtName, CaseStatusName=@CaseStatusName, CaseInterestName=@CaseInterestName WHERE [CaseDisplayIdentifier]=@CaseDisplayIdentifier"
                    End If
                End If
                ' Added after the SET values so that its position matches the final marker in
                ' WHERE.
                myCommand.Parameters.Add("@CaseDisplayIdentifier", OleDb.OleDbType.VarChar).Value = CaseDisplayIdentifier

                Try
                    Dim ret As Integer = myCommand.ExecuteNonQuery
                    If ret <= 0 Then
                        MessageBox.Show("לא עודכנו נתונים לבסיס הנתונים")
                    End If
                Catch ex As Exception
                    LogError(ex)
                End Try

                myCommand = Nothing

                CloseObject(rdr)

                Return 2
            End If
        Catch ex As Exception
            ' rdr may still be Nothing here; CloseObject ignores a Nothing argument.
            CloseObject(rdr)
            LogError(ex)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Runs one SQL text on NETDATA and hands back an open reader that the caller must close, since
    ''' the connection is shared. Returns Nothing when the connection cannot be opened or the query
    ''' fails.
    ''' </summary>
    Public Function ExecuteReaderQuery(ByVal sql As String) As OleDb.OleDbDataReader
        Dim objcommand As OleDb.OleDbCommand
        Dim rdr As OleDb.OleDbDataReader
        Try
            If EnsureNetDataConnection() = False Then
                Return Nothing
            End If

            If Not NetDataConnection Is Nothing Then
                objcommand = New OleDb.OleDbCommand
                objcommand.CommandText = sql
                objcommand.Connection = NetDataConnection
                If NetDataConnection.State <> ConnectionState.Open Then NetDataConnection.Open()

                rdr = objcommand.ExecuteReader
            Else
                rdr = Nothing
            End If
            Return rdr
        Catch ex As Exception
            LogError(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Closes, through late binding, any object that has a Close method, such as readers,
    ''' connections and streams. Errors from Close are ignored, and a Nothing argument does nothing.
    ''' </summary>
    Public Sub CloseObject(ByVal obj As Object)
        Try
            If Not obj Is Nothing Then
                Try
                    obj.Close()
                Catch ex As Exception
                End Try

                obj = Nothing
            End If
        Catch ex As Exception
            LogError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the court, case-type, document-type, sitting-status and sitting-type lookups from five
    ''' XML files under Pub. On any read or parse error it logs and returns False; rows added before
    ''' the error stay in the dictionaries.
    ''' </summary>
    Public Function LoadLookupTablesFromXml() As Boolean
        Try
            ' Only PreviousCourtNames is tested, so a second call after a load returns True
            ' without reading any file.
            If PreviousCourtNames.Count > 0 Then
                Return True
            End If

            ' Only this first file gets a missing-file message; a later missing file throws and is
            ' logged.
            If Not File.Exists(AppDirectory & "\Pub\rt_PreviousCourt.Xml") Then
                MessageBox.Show("חסר הקובץ : " & vbNewLine & AppDirectory & "\Pub\rt_PreviousCourt.Xml")
                Return False
            End If
            Dim caseTypeText As String = ""

            Dim X As XDocument = XDocument.Load(AppDirectory & "\Pub\rt_PreviousCourt.Xml")
            Dim root As XElement = X.Root
            PreviousCourtNames.Clear()
            PreviousCourtIds.Clear()
            For Each _e As XElement In root.Elements("Row")
                ' Each Row has a RowKey and a Value. Keys go through Convert.ToInt16, and a
                ' repeated key makes Add throw, which ends the whole load.
                PreviousCourtNames.Add(Convert.ToInt16(_e.Element("RowKey").Value), _e.Element("Value").Value)

                ' For row key 52 the name-to-id map stores the name with spaces around its hyphen,
                ' so a lookup by that spelling finds id 52. The id-to-name map keeps the file's
                ' spelling.
                If Convert.ToInt16(_e.Element("RowKey").Value) = 52 Then
                    PreviousCourtIds.Add(Replace(_e.Element("Value").Value, "תל אביב-יפו", "תל אביב - יפו"), Convert.ToInt16(_e.Element("RowKey").Value))
                Else
                    PreviousCourtIds.Add(_e.Element("Value").Value, Convert.ToInt16(_e.Element("RowKey").Value))
                End If
            Next

            ' RemoveAll empties the parsed tree before the next file is loaded into X.
            root.RemoveAll()
            root = Nothing

            X = XDocument.Load(AppDirectory & "\Pub\rt_PreviousCaseType.Xml")
            root = X.Root
            PreviousCaseTypeNames.Clear()
            PreviousCaseTypeIds.Clear()
            For Each _e As XElement In root.Elements("Row")
                PreviousCaseTypeNames.Add(Convert.ToInt16(_e.Element("RowKey").Value), _e.Element("Value").Value)

                caseTypeText = _e.Element("Value").Value
                Try
                    ' The name-to-id map is keyed by the first space-separated word of the name: a
                    ' value of AB XYZ is stored under AB. A repeated first word throws and is
                    ' logged, which skips only that row's reverse entry.
                    Dim caseTypeWords() As String = Split(caseTypeText, " ", -1, CompareMethod.Text)
                    PreviousCaseTypeIds.Add(caseTypeWords(0).Trim, Convert.ToInt16(_e.Element("RowKey").Value))
                Catch ex As Exception
                    LogError(ex)
                End Try
            Next

            root.RemoveAll()
            root = Nothing
            X = XDocument.Load(AppDirectory & "\Pub\rt_DocumentType.Xml")
            root = X.Root
            DocumentTypeNames.Clear()
            For Each _e As XElement In root.Elements("Row")
                DocumentTypeNames.Add(Convert.ToInt16(_e.Element("RowKey").Value), _e.Element("Value").Value)
            Next

            root.RemoveAll()
            root = Nothing
            X = XDocument.Load(AppDirectory & "\Pub\SittingStatus.Xml")
            root = X.Root
            SittingStatusNames.Clear()
            ' This file uses SittingStatus elements with StatusID and StatusDescription, not the
            ' Row layout.
            For Each _e As XElement In root.Elements("SittingStatus")
                SittingStatusNames.Add(Convert.ToInt16(_e.Element("StatusID").Value), _e.Element("StatusDescription").Value)
            Next
            root.RemoveAll()
            root = Nothing
            X = Nothing
            X = XDocument.Load(AppDirectory & "\Pub\SittingType.Xml")
            root = X.Root
            SittingTypeNames.Clear()
            For Each _e As XElement In root.Elements("SittingType")
                ' SittingType elements carry SittingTypeID and Description.
                SittingTypeNames.Add(Convert.ToInt16(_e.Element("SittingTypeID").Value), _e.Element("Description").Value)
            Next

            root.RemoveAll()
            root = Nothing
            Return True
        Catch ex As Exception
            LogError(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Fills eight name-to-type-code maps, one per XML file under Pub, whose elements each carry
    ''' fname and ftype. Only ActivityTypes is checked to skip a repeated load. A repeated fname or
    ''' a missing file ends the load with False after logging.
    ''' </summary>
    Public Function LoadFileTypeTables() As Boolean
        Try
            If ActivityTypes.Count > 0 Then
                Return True
            End If
            Dim X As XDocument = XDocument.Load(AppDirectory & "\Pub\Activity.Xml")
            Dim root As XElement = X.Root
            ActivityTypes.Clear()
            For Each _e As XElement In root.Elements("Activity")
                ActivityTypes.Add(_e.Element("fname").Value, Convert.ToInt16(_e.Element("ftype").Value))
            Next
            root.RemoveAll()
            X = XDocument.Load(AppDirectory & "\Pub\Decision.Xml")
            root = X.Root
            DecisionTypes.Clear()
            For Each _e As XElement In root.Elements("Decision")
                DecisionTypes.Add(_e.Element("fname").Value, Convert.ToInt16(_e.Element("ftype").Value))
            Next
            root.RemoveAll()

            X = XDocument.Load(AppDirectory & "\Pub\Document.Xml")
            root = X.Root
            DocumentTypes.Clear()
            For Each _e As XElement In root.Elements("Document")
                DocumentTypes.Add(_e.Element("fname").Value, Convert.ToInt16(_e.Element("ftype").Value))
            Next
            root.RemoveAll()

            X = XDocument.Load(AppDirectory & "\Pub\Sitting.Xml")
            root = X.Root
            SittingTypes.Clear()
            For Each _e As XElement In root.Elements("Sitting")
                SittingTypes.Add(_e.Element("fname").Value, Convert.ToInt16(_e.Element("ftype").Value))
            Next
            root.RemoveAll()
            X = XDocument.Load(AppDirectory & "\Pub\Plea.Xml")
            root = X.Root
            PleaTypes.Clear()
            For Each _e As XElement In root.Elements("Plea")
                PleaTypes.Add(_e.Element("fname").Value, Convert.ToInt16(_e.Element("ftype").Value))
            Next
            root.RemoveAll()
            X = XDocument.Load(AppDirectory & "\Pub\Data.Xml")
            root = X.Root
            DataTypes.Clear()
            For Each _e As XElement In root.Elements("Data")
                DataTypes.Add(_e.Element("fname").Value, Convert.ToInt16(_e.Element("ftype").Value))
            Next
            root.RemoveAll()
            X = XDocument.Load(AppDirectory & "\Pub\EntityData.Xml")
            root = X.Root
            EntityDataTypes.Clear()
            For Each _e As XElement In root.Elements("EntityData")
                EntityDataTypes.Add(_e.Element("fname").Value, Convert.ToInt16(_e.Element("ftype").Value))
            Next
            root.RemoveAll()
            X = XDocument.Load(AppDirectory & "\Pub\Protocol.Xml")
            root = X.Root
            ProtocolTypes.Clear()
            For Each _e As XElement In root.Elements("Protocol")
                ProtocolTypes.Add(_e.Element("fname").Value, Convert.ToInt16(_e.Element("ftype").Value))
            Next
            root.RemoveAll()

            Return True
        Catch ex As Exception
            LogError(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reads the column definitions of CaseIdentification (fname, ftype, fsize) from ALLTBL in the
    ''' database opened by EnsureAnafaConnection, and writes them with their schema to an XML file.
    ''' A failed query is only logged; the result is False only when the connection cannot be
    ''' opened.
    ''' </summary>
    Public Function ExportCaseIdentificationToXml() As Boolean
        If Not EnsureAnafaConnection() Then
            Return False
        Else
            Dim Cmd As New OleDb.OleDbCommand
            Dim Table As New DataTable
            Dim TableName As String = "CaseIdentification"
            Try
                Cmd.CommandText = "SELECT fname, ftype, fsize FROM ALLTBL WHERE TMDB='NETDATA' AND TBNAME='" & TableName & "'"
                Cmd.Connection = AnafaConnection
                ' Load pulls every row from the reader and then closes it.
                Table.Load(Cmd.ExecuteReader())
                Table.TableName = TableName
                ' The second argument, True, writes the schema ahead of the data.
                Table.WriteXml("f:\" & TableName & ".Xml", True)
            Catch ex As Exception
                LogError(ex)
            End Try
            Table = Nothing
            Cmd = Nothing
            ' The shared connection is closed after each export, and EnsureAnafaConnection reopens
            ' it next time.
            CloseObject(AnafaConnection)
            Return True
        End If
    End Function

    ''' <summary>
    ''' Resolves a name by id from the dictionaries filled by LoadLookupTablesFromXml. An unknown
    ''' table name returns an empty string. An unknown id throws KeyNotFoundException, which is
    ''' logged, and also gives an empty string.
    ''' </summary>
    Public Function LookupValueById(ByVal tablename As String, ByVal idx As Integer, Optional ByVal rowKeyColName As String = "RowKey", Optional ByVal ValueColName As String = "Value", Optional ByVal findFirst As Boolean = False) As String
        LookupValueById = ""
        Try
            Select Case tablename
                Case "SittingType"
                    LookupValueById = SittingTypeNames(idx)
                Case "SittingStatus"
                    LookupValueById = SittingStatusNames(idx)
                Case "rt_DocumentType"
                    LookupValueById = DocumentTypeNames(idx)
                Case "rt_PreviousCaseType"
                    LookupValueById = PreviousCaseTypeNames(idx)
                Case "rt_PreviousCourt"
                    LookupValueById = PreviousCourtNames(idx)
                Case Else
                    LookupValueById = ""
            End Select
        Catch ex As Exception
            LogError(ex)
            LookupValueById = ""
        End Try
    End Function

    Public Sub SaveDocumentFilesFromXml(ByVal propertyResponseFile As String, ByVal DocumentID As String, ByVal CasePath As String, ByVal OverWriteExistingFile As Boolean)
        Dim xmldoc As XmlDocument = New XmlDocument
        Dim documentNodes As XmlNodeList
        Dim envelopeNodes As XmlNodeList
        Dim i As Integer, envelopeIndex As Integer

        Dim originName As String
        Dim documentContent As String
        Dim extension As String
        Dim FileURL As String = ""
        Dim currentDocumentId As String = ""

        Try
            Using fs As IO.FileStream = New IO.FileStream(propertyResponseFile, IO.FileMode.Open, IO.FileAccess.Read)
                xmldoc.Load(fs)
            End Using
        Catch ex As Exception
            LogError(ex, "SaveFilesFromXML - LineNo. 1517 " & propertyResponseFile)
        End Try

        envelopeNodes = xmldoc.GetElementsByTagName("DocumentEnvelope")
        documentNodes = xmldoc.GetElementsByTagName("Document")
        Try
            For i = 0 To documentNodes.Count - 1
                currentDocumentId = documentNodes(i)("DocumentID").InnerText
                FileURL = documentNodes(i)("FileURL").InnerText
                If Not Directory.Exists(CasePath) Then Directory.CreateDirectory(CasePath)
                CasePath = CasePath & IIf(Right(CasePath, 1) = "\", "", "\")
                For envelopeIndex = 0 To envelopeNodes.Count - 1
                    originName = envelopeNodes(envelopeIndex).ChildNodes(0).ChildNodes(0).ChildNodes(3)("DocumentOriginName").InnerText
                    extension = envelopeNodes(envelopeIndex).ChildNodes(0).ChildNodes(0).ChildNodes(3)("DocumentExtension").InnerText
                    documentContent = ""
                    Try
                        documentContent = envelopeNodes(envelopeIndex).ChildNodes(0).ChildNodes(0).ChildNodes(3)("DocumentContent").InnerText
                    Catch ex As Exception
                        LogError(ex, "SaveFilesFromXML - DocumentID : " & currentDocumentId & " LineNo. 1539 " & propertyResponseFile)
                    End Try

                    documentContent = Nothing

                    Exit For
                Next
            Next
            envelopeNodes = Nothing
            documentNodes = Nothing
        Catch ex As Exception
            LogError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Extracts one document from a saved reply. The base64 DocumentContent is decoded into
    ''' DocumentID.DocumentExtension in the reply file's own folder, and that file is then copied to
    ''' CasePath through SaveAsFile. DocumentID and DocumentExtension must come before
    ''' DocumentContent in the XML, because the name is built when the content element is reached.
    ''' CasePath is joined without a separator, so it must end with a backslash.
    ''' </summary>
    Public Function SaveDocumentFromXmlStream(ByVal propertyResponseFile As String, ByVal DocumentID As String, ByVal CasePath As String, ByVal OverWriteExistingFile As Boolean) As Boolean
        Dim FullFileName As String = ""
        Dim StrExtension As String = ""
        Dim StrFileURL As String = ""
        Dim StrDocumentID As String = ""
        Dim fs As System.IO.FileStream = Nothing

        Try
            fs = New System.IO.FileStream(propertyResponseFile, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim reader As XmlReader = Nothing
            reader = XmlReader.Create(fs)

            ' Move to the Document element
            reader.ReadToFollowing("Document")

            ' The subtree reader is not kept; the loop below reads on from the Document element to
            ' the end of the file.
            reader.ReadSubtree()

            ' Create a byte array buffer for feeding to the stream
            Dim buffer(8192) As Byte

            Dim nbytesInChunk As Integer = 0
            Do While (reader.Read())
                If reader.NodeType = XmlNodeType.Element Then
                    Select Case reader.Name
                        Case "DocumentID"
                            StrDocumentID = reader.ReadString()
                        Case "FileURL"
                            StrFileURL = reader.ReadString()
                        Case "DocumentOriginName"
                            FullFileName = reader.ReadString()
                        Case "DocumentExtension"
                            StrExtension = reader.ReadString()
                        Case "DocumentCreationDate"
                        Case "DocumentContent"
                            ' The folder part of the reply path, without its trailing backslash;
                            ' the decoded file is written into the same folder as the reply.
                            Dim PhisicalPath As String = Mid(propertyResponseFile, 1, InStrRev(propertyResponseFile, "\", -1, CompareMethod.Binary) - 1)
                            Dim DocumentFileName As String = StrDocumentID & "." & StrExtension
                            ' The name comes from the reply, so it must be a bare file name.
                            ' Otherwise the stream is closed and False returned before anything is
                            ' written.
                            If Not IsPlainFileName(DocumentFileName) Then
                                fs.Close()
                                Return False
                            End If

                            If Not Directory.Exists(PhisicalPath) Then Directory.CreateDirectory(PhisicalPath)

                            FullFileName = PhisicalPath & "\" & DocumentFileName
                            ' FileMode.Create truncates a file left over from an earlier run.
                            Using fs1 As System.IO.FileStream = New System.IO.FileStream(FullFileName,
                                                                                     System.IO.FileMode.Create,
                                                                                     System.IO.FileAccess.Write,
                                                                                     System.IO.FileShare.Write)
                                Dim writer As BinaryWriter
                                writer = New System.IO.BinaryWriter(fs1)

                                ' Each call decodes up to one buffer of bytes and returns 0 at the
                                ' end of the element, which ends the loop.
                                nbytesInChunk = reader.ReadElementContentAsBase64(buffer, 0, buffer.Length)
                                While (nbytesInChunk > 0)
                                    writer.Write(buffer, 0, nbytesInChunk)
                                    nbytesInChunk = reader.ReadElementContentAsBase64(buffer, 0, buffer.Length)
                                End While

                                fs1.Close()
                                writer.Close()
                            End Using
                    End Select
                End If
            Loop

            fs.Close()
            fs = Nothing
            reader = Nothing

            ' The name check is repeated because the copy target is built from the same id and
            ' extension.
            If File.Exists(FullFileName) AndAlso IsPlainFileName(StrDocumentID & "." & StrExtension) Then
                If SaveAsFile(FullFileName, CasePath & StrDocumentID & "." & StrExtension, OverWriteExistingFile) Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If

        Catch ex As Exception
            CloseObject(fs)
            LogError(ex, "SaveFilesFromXML - LineNo. 1517 " & propertyResponseFile)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Accepts only a bare file name. 12345.pdf passes. An empty name or one made only of dots
    ''' fails the first test, and a separator or other invalid character fails the second. The third
    ''' test rejects any name that Path.GetFileName would shorten.
    ''' </summary>
    Private Function IsPlainFileName(ByVal name As String) As Boolean
        If String.IsNullOrEmpty(name) OrElse name.Trim("."c) = "" Then Return False
        If name.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0 Then Return False
        Return String.Equals(Path.GetFileName(name), name, StringComparison.Ordinal)
    End Function

    ''' <summary>
    ''' Copies LocalFullFilename to SaveAsNewName and reports whether the target exists afterwards.
    ''' Without overwrite, an existing target is kept and counts as success. With overwrite, the
    ''' target is deleted first; if that delete fails, the old file stays and the result is also
    ''' True.
    ''' </summary>
    Private Function SaveAsFile(ByVal LocalFullFilename As String, ByVal SaveAsNewName As String, ByVal OverWriteExistingFile As Boolean) As Boolean
        Try
            If OverWriteExistingFile = True Or Not File.Exists(SaveAsNewName) Then
                If File.Exists(LocalFullFilename) Then
                    Try
                        If OverWriteExistingFile = True Then
                            If File.Exists(SaveAsNewName) Then
                                File.Delete(SaveAsNewName)
                            End If
                        End If
                    Catch ex As Exception
                        LogError(ex, "SaveAsFile - LineNo. 1734")
                    End Try
                    Try
                        If Not File.Exists(SaveAsNewName) Then FileCopy(LocalFullFilename, SaveAsNewName)
                    Catch ex As Exception
                        LogError(ex, "SaveAsFile - LineNo. 17421")
                    End Try
                End If
            End If
            If File.Exists(SaveAsNewName) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            LogError(ex, "SaveAsFile - LineNo. 1751")
            Return False
        End Try
    End Function

    Private Sub SaveAsFile(ByVal LocalPhisicalPath As String, ByVal LocalFullFilename As String, ByVal newContent As String, ByVal SaveAsNewName As String, ByVal OverWriteExistingFile As Boolean)
        Try
            If Not Directory.Exists(LocalPhisicalPath) Then Directory.CreateDirectory(LocalPhisicalPath)
            If OverWriteExistingFile = True Or Not File.Exists(SaveAsNewName) Then
                Try
                    If OverWriteExistingFile = True Then
                        If File.Exists(LocalPhisicalPath & "\" & LocalFullFilename) Then
                            File.Delete(LocalPhisicalPath & "\" & LocalFullFilename)
                        End If
                    End If
                Catch ex As Exception
                    LogError(ex, "SaveAsFile - LineNo. 1581")
                End Try

                If Not File.Exists(LocalPhisicalPath & "\" & LocalFullFilename) Then
                    Try
                        Dim b As Byte() = Convert.FromBase64String(newContent)
                        Dim str As New FileStream(LocalPhisicalPath & "\" & LocalFullFilename, FileMode.CreateNew)
                        str.Write(b, 0, b.Length)
                        str.Close()
                        b = Nothing
                    Catch ex As Exception
                        LogError(ex, "SaveAsFile - LineNo. 1597")
                    End Try
                End If

                If File.Exists(LocalPhisicalPath & "\" & LocalFullFilename) Then
                    Try
                        If OverWriteExistingFile = True Then
                            If File.Exists(SaveAsNewName) Then
                                File.Delete(SaveAsNewName)
                            End If
                        End If
                        If Not File.Exists(SaveAsNewName) Then FileCopy(LocalPhisicalPath & "\" & LocalFullFilename, SaveAsNewName)
                    Catch ex As Exception
                        LogError(ex, "SaveAsFile - LineNo. 1613")
                    End Try
                End If
            End If
            newContent = Nothing
        Catch ex As Exception
            LogError(ex, "SaveAsFile - LineNo. 1622")
        End Try

    End Sub

    ''' <summary>
    ''' Requests the submissions of the first selected case in the main grid, using the smart-card
    ''' certificate. It checks the stored card details and the certificate, and builds the request
    ''' with BuildRequestHeaderXml. The XML reply is saved under NetM\CaseDatayyyyMMdd\case\.
    ''' Returns True only when IsResponseSuccessful finds no message in the reply header.
    ''' </summary>
    Public Function FetchCaseSubmissionsWithCard() As Boolean
        Dim Ferr As String = ""
        Dim requestStamp As Long
        Dim baseDate As Date = #1/1/2015#
        Dim currentTime As Date = Date.Now
        Dim elapsedTicks As Long = currentTime.Ticks - baseDate.Ticks
        Dim elapsed As TimeSpan = New TimeSpan(elapsedTicks)
        ' Whole seconds since the fixed base date. The value prefixes the saved file name, so two
        ' requests for the same case in the same second write the same file, and the later one
        ' replaces it.
        requestStamp = CLng(elapsed.TotalSeconds)

        Dim ws As CalleRa.WSObj
        If UserId = "" Or SmartCardPin = "" Or CertificateSerialNumber = "" Then
            MessageBox.Show("לא מוגדרים פרטי כרטיס חכם, תעודת זהות וססמא")
            Return False
        Else
            ws = New CalleRa.WSObj(UserId, SmartCardPin, CertificateSerialNumber)
        End If

        ' On failure IsGoodCert fills Ferr with the text shown to the user.
        If ws.IsGoodCert(Ferr) = False Then
            MessageBox.Show(Ferr)
            ws = Nothing
            Return False
        End If

        Dim MetNumber As String = ""
        Dim GridView As DevExpress.XtraGrid.Views.Grid.GridView
        ' The focused view is cast to a GridView, so MainForm must be set and its grid must show a
        ' plain grid view.
        GridView = CType(MainForm.GridControl1.FocusedView, DevExpress.XtraGrid.Views.Grid.GridView)

        Dim RowCount As Integer
        Dim Selidx() As Integer

        RowCount = GridView.DataRowCount
        If RowCount = 0 Then
            MessageBox.Show("לפני בדיקת כרטיס יש להוסיף מספר תיק למערכת")
            ws = Nothing
            Return False
        End If

        ' Group rows have negative handles, so the first selected data row wins. With no selected
        ' data row, MetNumber stays empty.
        Selidx = GridView.GetSelectedRows
        For Each r As Integer In Selidx
            If r >= 0 Then
                ' A DBNull cell becomes an empty string and is treated as missing.
                MetNumber = GridView.GetRowCellValue(r, "CaseDisplayIdentifier").ToString()
                Exit For
            End If
        Next
        If MetNumber = "" Then
            MessageBox.Show("לא הוגדר מספר תיק כראוי")
            ws = Nothing
            Return False
        End If

        ' Request id 1 and the user id go into the header. The case identifier becomes a
        ' RequestData block only when it has five dash-separated parts.
        Dim headerXml As String = BuildRequestHeaderXml("1", UserId, MetNumber)
        Dim requestXml As String = "<?xml version=""1.0"" encoding=""utf-8""?>"
        requestXml = requestXml & "<GetSubbmissionsByCase>"
        requestXml = requestXml & headerXml
        requestXml = requestXml & "</GetSubbmissionsByCase>"
        Dim GoodResponse As Boolean
        ' WSGetCaseSubmission reports success through GoodResponse. On failure its returned text
        ' is shown to the user; on success it is loaded as XML.
        Dim RetXmlString As String = ws.WSGetCaseSubmission("", requestXml, GoodResponse)
        If GoodResponse = False Then
            MessageBox.Show(RetXmlString & vbNewLine & "יתכן שהכרטיס החכם אינו בתוקף או אינו מורשה בתיק" & vbNewLine & "או שאתר נט המשפט אינו זמין")
            ws = Nothing
            Return False
        End If
        ' The dated folder name is 16 characters long, the form DeleteOldNetmFolders looks for
        ' when it removes old replies.
        Dim CaseDataPath As String = AppDirectory & "\NetM\CaseData" & Format(Date.Today, "yyyyMMdd") & "\" & MetNumber & "\"
        If Not Directory.Exists(CaseDataPath) Then Directory.CreateDirectory(CaseDataPath)

        ' Dashes in the case identifier become underscores: stamp 300000000 and case
        ' 1-7-12345-03-45 give 300000000_1_1_7_12345_03_45.Xml.
        Dim FileNameToSave As String = CaseDataPath & requestStamp & "_1_" & Replace(MetNumber, "-", "_") & ".Xml"
        If GoodResponse Then
            Dim fileData As New XmlDocument()
            ' LoadXml throws on text that is not XML, and nothing here catches it, so the
            ' exception reaches the caller. The file is saved before the header is checked and
            ' stays on disk in either case.
            fileData.LoadXml(RetXmlString)
            fileData.Save(FileNameToSave)
            fileData = Nothing

            If Not IsResponseSuccessful(FileNameToSave, Ferr) Then
                ws = Nothing
                ' The comparison ignores case; for this transport error, an extra explanatory line
                ' is added to the message.
                If StrComp(Ferr, "The request was aborted: Could not create SSL/TLS secure channel.", CompareMethod.Text) = 0 Then
                    MessageBox.Show(Ferr & vbNewLine & MetNumber & vbNewLine & "הסרטיפיקט שנבחר לביצוע ההתממשקות לנט המשפט שגוי" & vbNewLine & "נא לבחור סרטיפיקט אחר")
                Else
                    MessageBox.Show(Ferr & vbNewLine & MetNumber)
                End If

                Return False
            Else
                Return True
            End If
        Else
            ws = Nothing
            Return False
        End If
    End Function

    ''' <summary>
    ''' Removes dated reply folders under NetM. Folders named CaseData plus eight digits that are
    ''' dated before two days ago are deleted with their contents. With today as day D, the folders
    ''' for D, D-1 and D-2 stay and D-3 goes. Returns False when NetM is missing or a delete fails.
    ''' </summary>
    Public Function DeleteOldNetmFolders() As Boolean
        Dim NetmPath As String = AppDirectory & "\NetM"
        If Not Directory.Exists(NetmPath) Then
            Return False
        End If

        Dim MinDate As Date = DateAdd("d", -2, Date.Today)

        Dim dirInfo = New DirectoryInfo(NetmPath)
        Dim DirDate As Date
        Dim DirName As String
        Try
            For Each subdir As DirectoryInfo In dirInfo.GetDirectories()
                ' And evaluates all three tests, and the prefix match ignores case.
                If Len(subdir.Name) = 16 And
                    StrComp(Left(subdir.Name, 8), "CaseData", CompareMethod.Text) = 0 And
                    IsNumeric(Right(subdir.Name, 8)) Then
                    DirName = Right(subdir.Name, 8)
                    ' DateSerial rolls over out-of-range parts instead of throwing, so a month of
                    ' 13 reads as January of the next year.
                    DirDate = DateSerial(CInt(Val(Mid$(DirName, 1, 4))), CInt(Val(Mid$(DirName, 5, 2))), CInt(Val(Mid$(DirName, 7, 2))))
                    If Date.Compare(DirDate, MinDate) < 0 Then
                        ' An exception stops the loop; folders deleted before it stay deleted.
                        System.IO.Directory.Delete(subdir.FullName, True)
                    End If
                End If
            Next
            Return True
        Catch ex As Exception
            LogError(ex, "DeleteNetmOldFiles")
            Return False
        End Try

    End Function

    Public Function CanDownloadDocument(ByVal CaseDisplayIdentifier As String, ByVal LivelOfficeId As Long, ByVal tmp_id As Long, ByVal tmp_metapel As String, ByVal tmp_password As String) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Opens a document or web address as the Windows shell does. Mono's Process.Start never hands
    ''' a file or address on to xdg-open, so off Windows xdg-open is started by name.
    ''' </summary>
    Public Sub StartWithShell(ByVal target As String)
        If Environment.OSVersion.Platform = PlatformID.Win32NT Then
            Process.Start(target)
        Else
            ' Quoting keeps a path with spaces as one argument to xdg-open.
            Process.Start("xdg-open", """" & target & """")
        End If
    End Sub

    ''' <summary>
    ''' Appends an entry to ErrorLogs\Log_day_ClientId.txt under AppDirectory. The entry holds the
    ''' caller text if given, the calling method's name and LogTag. When an exception is passed, it
    ''' also holds that exception's stack trace and message. The entry is framed by START and END
    ''' lines with timestamps.
    ''' </summary>
    Public Sub LogError(ByVal exception As Exception, Optional ByVal caller As String = "")
        Try
            ' Frame 1 is the method that called LogError, so a call from EnsureMdocsConnection
            ' records that name.
            Dim st As StackFrame = New StackFrame(1)
            Dim methodName As String = st.GetMethod().Name
            Dim logstring As String = ""
            If exception Is Nothing Then
                logstring = caller & CStr(IIf(caller <> "", vbNewLine, "")) & methodName & vbNewLine & LogTag
            Else
                logstring = caller & CStr(IIf(caller <> "", vbNewLine, "")) & methodName & vbNewLine & LogTag & vbNewLine & exception.StackTrace & vbNewLine &
                exception.Message
            End If

            ' One file per day and ClientId, for example Log_dd-MM-yyyy_.txt when the
            ' suffix is empty.
            Dim logFile As String = "Log_" & Date.Now.ToString("dd-MM-yyyy") & "_" & ClientId & ".txt"
            Dim path As String
            If Not Directory.Exists(AppDirectory & "\ErrorLogs") Then
                Directory.CreateDirectory(AppDirectory & "\ErrorLogs")
            End If
            path = AppDirectory & "\ErrorLogs\" & logFile

            ' Both branches write the same three lines; the first appends to an existing file, and
            ' the second creates a new one.
            If IO.File.Exists(path) Then
                Using sw As IO.StreamWriter = New IO.StreamWriter(path, True)
                    sw.WriteLine("-------------------START-------------" & Date.Now.ToString)
                    sw.WriteLine(logstring)
                    sw.WriteLine("-------------------END-------------" & Date.Now.ToString)
                End Using
            Else
                Dim sw As IO.StreamWriter = IO.File.CreateText(path)
                sw.WriteLine("-------------------START-------------" & Date.Now.ToString)
                sw.WriteLine(logstring)
                sw.WriteLine("-------------------END-------------" & Date.Now.ToString)
                sw.Close()
            End If

            If IsDebugMode Then
                MessageBox.Show(logstring)
            End If
        Catch ex As Exception
            ' A failure while logging, such as an unwritable folder, is shown in a message box
            ' instead of being thrown to the caller.
            MessageBox.Show(ex.StackTrace & vbNewLine & vbNewLine & ex.Message, "פרטים לגבי שגיאה בתהליך", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Reads RequestId, MessageId and MessageDesc from the ResponseHeader of a saved reply. Returns
    ''' True when neither MessageId nor MessageDesc has text, so a file with no ResponseHeader
    ''' counts as success. For MessageId 1868 the result is still False, but ErrDesc is left as it
    ''' was. Any other message sets ErrDesc to the id and description joined by a dash.
    ''' </summary>
    Public Function IsResponseSuccessful(ByVal FullFileName As String, ByRef ErrDesc As String) As Boolean
        Dim fieldsRead As Integer = 0
        Dim fs As FileStream = Nothing
        Try
            Dim requestId As String = ""
            Dim messageId As String = ""
            Dim messageDescription As String = ""

            fs = New FileStream(FullFileName, FileMode.Open, FileAccess.Read)
            Dim reader As XmlReader = Nothing
            reader = XmlReader.Create(fs)

            reader.ReadToFollowing("ResponseHeader")
            reader.ReadSubtree()
            ' Reading stops once three of the named fields have been read.
            Do While (reader.Read() And fieldsRead < 3)
                Select Case reader.Name
                    Case "RequestId"
                        requestId = reader.ReadString()
                        fieldsRead = fieldsRead + 1
                    Case "MessageId"
                        messageId = reader.ReadString()
                        fieldsRead = fieldsRead + 1
                    Case "MessageDesc"
                        messageDescription = reader.ReadString()
                        fieldsRead = fieldsRead + 1
                End Select
            Loop

            fs.Close()
            fs = Nothing
            reader = Nothing

            If messageId <> "" Or messageDescription <> "" Then
                If messageId <> "1868" Then
                    ErrDesc = messageId & " - " & messageDescription
                End If
                Return False
            End If
            Return True
        Catch ex As Exception
            CloseObject(fs)
            LogError(ex, "IsNotErrResponce : LineNo : 1366 " & FullFileName)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Collects document ids from a saved reply for one section type. Activity reads
    ''' SubmissionTaskDocumentID under each Document element. Decision, Plea, EntityData and
    ''' Protocol read DocumentID under elements of that name. Returns Nothing, not an empty list,
    ''' when no id is found, when srchVal is unknown or when the file cannot be read. Empty ids are
    ''' skipped and repeated ids are kept.
    ''' </summary>
    Public Function GetDocumentIdsFromXml(ByVal FullFileName As String, ByVal srchVal As String) As List(Of String)
        Try
            Dim responseDoc As New XmlDocument
            Dim sectionNodes As XmlNodeList
            Dim documentId As String
            Dim RetList As List(Of String) = Nothing
            Dim i As Integer = 0
            Using fs As New FileStream(FullFileName, FileMode.Open, FileAccess.Read)
                responseDoc.Load(fs)
            End Using
            Select Case srchVal
                Case "Activity"
                    sectionNodes = responseDoc.GetElementsByTagName("Document")
                    If sectionNodes.Count > 0 Then
                        For i = 0 To sectionNodes.Count - 1
                            documentId = ""
                            Try
                                ' A Document without this child throws NullReferenceException,
                                ' which is logged, and the element is skipped.
                                documentId = sectionNodes(i)("SubmissionTaskDocumentID").InnerText.Trim
                            Catch ex As Exception
                                LogError(ex)
                            End Try

                            If documentId <> "" Then
                                If RetList Is Nothing Then
                                    RetList = New List(Of String)
                                End If
                                RetList.Add(documentId)
                            End If
                        Next
                    End If
                Case "Decision"
                    sectionNodes = responseDoc.GetElementsByTagName("Decision")
                    For Each element As XmlElement In sectionNodes
                        documentId = ""
                        Try
                            documentId = element("DocumentID").InnerText.Trim
                        Catch ex As Exception
                            LogError(ex)
                        End Try

                        If documentId <> "" Then
                            If RetList Is Nothing Then
                                RetList = New List(Of String)
                            End If
                            RetList.Add(documentId)
                        End If
                    Next
                Case "Plea"
                    sectionNodes = responseDoc.GetElementsByTagName("Plea")
                    If sectionNodes.Count > 0 Then
                        For i = 0 To sectionNodes.Count - 1
                            documentId = ""
                            Try
                                documentId = sectionNodes(i)("DocumentID").InnerText.Trim
                            Catch ex As Exception
                                LogError(ex)
                            End Try

                            If documentId <> "" Then
                                If RetList Is Nothing Then
                                    RetList = New List(Of String)
                                End If
                                RetList.Add(documentId)
                            End If
                        Next
                    End If
                Case "EntityData"
                    sectionNodes = responseDoc.GetElementsByTagName("EntityData")
                    If sectionNodes.Count > 0 Then
                        For i = 0 To sectionNodes.Count - 1
                            documentId = ""
                            Try
                                documentId = sectionNodes(i)("DocumentID").InnerText.Trim
                            Catch ex As Exception
                                LogError(ex)
                            End Try

                            If documentId <> "" Then
                                If RetList Is Nothing Then
                                    RetList = New List(Of String)
                                End If
                                RetList.Add(documentId)
                            End If
                        Next
                    End If
                Case "Protocol"
                    sectionNodes = responseDoc.GetElementsByTagName("Protocol")
                    For Each element As XmlElement In sectionNodes
                        documentId = ""
                        Try
                            documentId = element("DocumentID").InnerText.Trim
                        Catch ex As Exception
                            LogError(ex)
                        End Try

                        If documentId <> "" Then
                            If RetList Is Nothing Then
                                RetList = New List(Of String)
                            End If
                            RetList.Add(documentId)
                        End If
                    Next
            End Select

            responseDoc = Nothing
            sectionNodes = Nothing
            Return RetList
        Catch ex As Exception
            LogError(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Builds the RequestHeader and, when MetNumber has five dash-separated parts, a RequestData
    ''' block that identifies the case. Values are joined as they are, without XML escaping. A first
    ''' part of 1 gives NewCaseIdentification. Any other first part gives OldCaseIdentification with
    ''' court, case type, year and number.
    ''' </summary>
    Public Function BuildRequestHeaderXml(ByVal requestId As String, ByVal LawyerID As String, ByVal MetNumber As String) As String
        ' With Resume Next, a failing statement shows a message and execution goes on at the next
        ' statement. A bad year part therefore leaves that year element out, and the rest is still
        ' built.
        On Error GoTo HandleError
        Dim RetStr As String = "<RequestHeader>"

        RetStr = RetStr & "<RequestId>" & requestId & "</RequestId>"
        RetStr = RetStr & "<UserType>תז</UserType>"
        RetStr = RetStr & "<UserId>" & LawyerID & "</UserId>"

        RetStr = RetStr & "</RequestHeader>"

        Dim caseParts() As String = Split(MetNumber, "-")

        ' Any other number of parts returns the header alone.
        If UBound(caseParts) = 4 Then
            RetStr = RetStr & "<RequestData>"

            RetStr = RetStr & "<CaseIdentification>"
            ' For 1-7-12345-03-45 the parts give NumeratorGroupID 7, CaseNumber 12345, CaseMonth
            ' 03 and CaseYear 2045.
            If Val(caseParts(0)) = 1 Then
                RetStr = RetStr & "<NewCaseIdentification>"
                RetStr = RetStr & "<NumeratorGroupID>" & caseParts(1) & "</NumeratorGroupID>"
                RetStr = RetStr & "<CaseNumber>" & caseParts(2) & "</CaseNumber>"
                RetStr = RetStr & "<CaseMonth>" & caseParts(3) & "</CaseMonth>"
                ' A four-character year is copied as it is. A shorter year from 0 to 50 is read as
                ' 2000 plus its value, and one above 50 as 1900 plus its value, so 45 gives 2045
                ' and 75 gives 1975.
                If Len(caseParts(4)) = 4 Then
                    RetStr = RetStr & "<CaseYear>" & caseParts(4) & "</CaseYear>"
                Else
                    If Convert.ToInt16(caseParts(4)) >= 0 And Convert.ToInt16(caseParts(4)) <= 50 Then
                        RetStr = RetStr & "<CaseYear>" & (2000 + Convert.ToInt16(caseParts(4))) & "</CaseYear>"
                    Else
                        RetStr = RetStr & "<CaseYear>" & (1900 + Convert.ToInt16(caseParts(4))) & "</CaseYear>"
                    End If

                End If

                RetStr = RetStr & "</NewCaseIdentification>"
            Else
                RetStr = RetStr & "<OldCaseIdentification>"
                ' In the old layout, part 1 is the court id, part 2 the case type id, part 3 the
                ' case number and part 4 the year. 2-52-3-444-99 gives court 52, type 3, number
                ' 444 and year 1999.
                RetStr = RetStr & "<PreviousCourtID>" & caseParts(1) & "</PreviousCourtID>"
                RetStr = RetStr & "<PreviousCaseTypeID>" & caseParts(2) & "</PreviousCaseTypeID>"
                If Len(caseParts(4)) = 4 Then
                    RetStr = RetStr & "<PreviousCaseYear>" & caseParts(4) & "</PreviousCaseYear>"
                Else
                    If Convert.ToInt16(caseParts(4)) >= 0 And Convert.ToInt16(caseParts(4)) <= 50 Then
                        RetStr = RetStr & "<PreviousCaseYear>" & (2000 + Convert.ToInt16(caseParts(4))) & "</PreviousCaseYear>"
                    Else
                        RetStr = RetStr & "<PreviousCaseYear>" & (1900 + Convert.ToInt16(caseParts(4))) & "</PreviousCaseYear>"
                    End If

                End If

                RetStr = RetStr & "<PreviousCaseNumber>" & caseParts(3) & "</PreviousCaseNumber>"
                RetStr = RetStr & "</OldCaseIdentification>"

            End If
            RetStr = RetStr & "</CaseIdentification>"

            RetStr = RetStr & "</RequestData>"
        End If

        BuildRequestHeaderXml = RetStr
        Exit Function
HandleError:
        MessageBox.Show(Err.Number & "-" & Erl() & "-GetHeaderRequest-" & Err.Description)
        Resume Next
    End Function

    Public Class CaseDocumentInfo
        Public CaseDisplayIdentifier As String
        Public OverwriteExisting As Boolean
    End Class

    ''' <summary>
    ''' Each constant holds a service address followed by an angle-bracketed suffix, and the suffix
    ''' is part of the string value.
    ''' </summary>
    Public NotInheritable Class CourtServiceEndpoints
        Public Const CaseServiceUrl As String = "https://secure.court.gov.il/NGCS.SoftwareCompaniesInterfaces.SI/CaseSI.asmx<.Case_CaseSI>"
        Public Const CasePartiesServiceUrl As String = "https://secure.court.gov.il/NGCS.SoftwareCompaniesInterfaces.SI/CasePartiesSi.asmx<.CaseParties_CasePartiesSI>"
        Public Const CaseSubmissionServiceUrl As String = "https://secure.court.gov.il/NGCS.SoftwareCompaniesInterfaces.SI/CaseSubmissionSI.asmx<.CaseSubmission_CaseSubmissionSI>"
        Public Const DecisionServiceUrl As String = "https://secure.court.gov.il/NGCS.SoftwareCompaniesInterfaces.SI/DecisionSI.asmx<.Decision_DecisionSI>"
        Public Const DocumentServiceUrl As String = "https://secure.court.gov.il/NGCS.SoftwareCompaniesInterfaces.SI/DocumentSI.asmx<.Document_DocumentSI>"
        Public Const FinancialServiceUrl As String = "https://secure.court.gov.il/NGCS.SoftwareCompaniesInterfaces.SI/FinancialSI.asmx<.Financial_FinancialSI>"
        Public Const MeetingServiceUrl As String = "https://secure.court.gov.il/NGCS.SoftwareCompaniesInterfaces.SI/MeetingSI.asmx<.Meeting_MeetingSI>"
        Public Const MotionServiceUrl As String = "https://secure.court.gov.il/NGCS.SoftwareCompaniesInterfaces.SI/MotionSI.asmx<.Motion_MotionSI>"
        Public Const OptionalSubmissionsServiceUrl As String = "https://secure.court.gov.il/NGCS.SoftwareCompaniesInterfaces.SI/OptionalSubmissionsSI.asmx<.OptionalSubmissions_OptionalSubmissionsSI>"
        Public Const PleasListServiceUrl As String = "https://secure.court.gov.il/NGCS.SoftwareCompaniesInterfaces.SI/PleasListSI.asmx<.PleasList_PleasListSI>"
        Public Const PowerOfAttorneyServiceUrl As String = "https://secure.court.gov.il/NGCS.SoftwareCompaniesInterfaces.SI/PowerOfAttorneySI.asmx<.PowerOfAttorney_PowerOfAttorneySI>"
        Public Const SystemTablesServiceUrl As String = "https://secure.court.gov.il/NGCS.SoftwareCompaniesInterfaces.SI/SystemTableSI.asmx<.SystemTables_SystemTableSI>"
        Public Const ProtocolListServiceUrl As String = "https://secure.court.gov.il/NGCS.SoftwareCompaniesInterfaces.SI/ProtocolListSI.asmx<.ProtocolList_ProtocolListSI>"
    End Class

    ''' <summary>
    ''' Type codes read by SetParameterValue; the values are not consecutive, and 2, 5 and 6 have no
    ''' member.
    ''' </summary>
    Public Enum VariableDatatypes
        LOGICAL = 1
        ENUMERATOR = 3
        [INTEGER] = 4
        [DOUBLE] = 7
        DATETIME = 8
        FILE = 9
    End Enum

    Public Enum OptionIndex
        First = 0
        Second = 1
        Third = 2
        Fourth = 3
        Fifth = 4
    End Enum

End Module
End Namespace
