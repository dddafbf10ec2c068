' Stand-in for System.Data.OleDb.OleDbConnection with the Jet (Microsoft.Jet.OLEDB.4.0) and SQL
' Server (SQLNCLI11) OLE DB providers, which Mono does not have (its System.Data.OleDb throws in
' every constructor). Own code written from the program's calls. Compiled into the program when
' not on Windows; a class of the program with the same full name takes the place of the framework's.
' The databases are SQLite files opened through Mono.Data.Sqlite:
'   Provider=Microsoft.Jet.OLEDB.4.0;Data Source=<path>;...     opens the file <path> ('\' read as '/')
'   Provider=SQLNCLI11;SERVER=...;Initial Catalog=X;... (or Database=X)
'                                                              opens X.mdb in the program's folder;
'                                                              the server is never contacted.
' A file that does not exist fails to open, as a missing .mdb or catalog does; nothing is created.
' Passwords and the other keywords are ignored.
Imports System.Data.Common
Imports System.IO
Imports Mono.Data.Sqlite

Namespace System.Data.OleDb

    Public NotInheritable Class OleDbConnection
        Inherits DbConnection

        Private _connectionString As String = ""
        Private _inner As SqliteConnection
        Private _database As String = ""
        Private ReadOnly _readers As New List(Of WeakReference)

        Public Sub New()
        End Sub

        Public Sub New(ByVal connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public Overrides Property ConnectionString As String
            Get
                Return _connectionString
            End Get
            Set(ByVal value As String)
                If State <> ConnectionState.Closed Then Throw New InvalidOperationException("The connection is open.")
                _connectionString = If(value, "")
            End Set
        End Property

        Public Overrides ReadOnly Property Database As String
            Get
                Return _database
            End Get
        End Property

        Public Overrides ReadOnly Property DataSource As String
            Get
                Return FilePath()
            End Get
        End Property

        Public Overrides ReadOnly Property ServerVersion As String
            Get
                Return If(_inner Is Nothing, "", _inner.ServerVersion)
            End Get
        End Property

        Public Overrides ReadOnly Property State As ConnectionState
            Get
                Return If(_inner Is Nothing, ConnectionState.Closed, _inner.State)
            End Get
        End Property

        Friend ReadOnly Property Inner As SqliteConnection
            Get
                Return _inner
            End Get
        End Property

        ''' <summary>
        ''' The SQLite file this connection string names: the Data Source path, or for a SQL Server
        ''' string (Initial Catalog or Database given) the catalog's .mdb in the program's folder.
        ''' </summary>
        Private Function FilePath() As String
            Dim b As New DbConnectionStringBuilder()
            b.ConnectionString = _connectionString
            Dim catalog As Object = Nothing
            If Not b.TryGetValue("Initial Catalog", catalog) Then b.TryGetValue("Database", catalog)
            Dim p As String
            If catalog IsNot Nothing AndAlso CStr(catalog) <> "" Then
                _database = CStr(catalog)
                p = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, _database & ".mdb")
            Else
                Dim src As Object = Nothing
                b.TryGetValue("Data Source", src)
                p = If(src Is Nothing, "", CStr(src))
                _database = Path.GetFileNameWithoutExtension(p.Replace("\"c, "/"c))
            End If
            If Path.DirectorySeparatorChar = "/"c Then p = p.Replace("\"c, "/"c)
            Return p
        End Function

        Public Overrides Sub Open()
            If State = ConnectionState.Open Then Throw New InvalidOperationException("The connection is already open.")
            Dim p As String = FilePath()
            If p = "" Then Throw New InvalidOperationException("The connection string names no database.")
            If Not File.Exists(p) Then
                ' Windows file names ignore case: NETDATA.MDB finds NETDATA.mdb.
                Dim dir As String = Path.GetDirectoryName(Path.GetFullPath(p))
                Dim found As String = Nothing
                If Directory.Exists(dir) Then
                    found = Directory.GetFiles(dir).FirstOrDefault(Function(f) String.Equals(Path.GetFileName(f), Path.GetFileName(p), StringComparison.OrdinalIgnoreCase))
                End If
                If found Is Nothing Then Throw New FileNotFoundException("Could not find file '" & p & "'.", p)
                p = found
            End If
            _inner = New SqliteConnection("Data Source=" & p & ";FailIfMissing=True")
            _inner.Open()
        End Sub

        ''' <summary>
        ''' Closes the readers still open on this connection, then the connection, as OLE DB does.
        ''' </summary>
        Public Overrides Sub Close()
            SyncLock _readers
                For Each w As WeakReference In _readers.ToArray()
                    Dim r As OleDbDataReader = TryCast(w.Target, OleDbDataReader)
                    If r IsNot Nothing Then r.Close()
                Next
                _readers.Clear()
            End SyncLock
            If _inner IsNot Nothing Then _inner.Close()
        End Sub

        Friend Sub Track(ByVal reader As OleDbDataReader)
            SyncLock _readers
                _readers.RemoveAll(Function(w) Not w.IsAlive)
                _readers.Add(New WeakReference(reader))
            End SyncLock
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                Close()
                If _inner IsNot Nothing Then _inner.Dispose()
                _inner = Nothing
            End If
            MyBase.Dispose(disposing)
        End Sub

        Public Overrides Sub ChangeDatabase(ByVal databaseName As String)
            Throw New NotSupportedException()
        End Sub

        Protected Overrides Function BeginDbTransaction(ByVal isolationLevel As IsolationLevel) As DbTransaction
            If State <> ConnectionState.Open Then Throw New InvalidOperationException("The connection is not open.")
            Return _inner.BeginTransaction()
        End Function

        Protected Overrides Function CreateDbCommand() As DbCommand
            Return New OleDbCommand("", Me)
        End Function
    End Class

End Namespace
