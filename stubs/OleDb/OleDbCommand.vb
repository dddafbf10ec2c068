' Stand-in for System.Data.OleDb.OleDbCommand (Jet / SQL Server OLE DB providers), own code written
' from the program's calls; runs the command on the SQLite file of its OleDbConnection. Markers are
' bound by position as OLE DB does: each "?" and each "@name" takes the next parameter of the
' collection, whatever its name. The SQL text is changed only where SQLite differs from Jet and
' SQL Server (ToSqlite): GETDATE(), DELETE * FROM, and Access DDL (COUNTER, ADD COLUMN ... NOT NULL).
Imports System.Data.Common
Imports System.Text
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace System.Data.OleDb

    ''' <summary>
    ''' Runs the command text on the SQLite connection behind its OleDbConnection. Build rewrites
    ''' the text through ToSqlite and binds one value per marker, taking the parameters in
    ''' collection order. ExecuteReader then registers each reader with the connection, so closing
    ''' the connection also closes the reader.
    ''' </summary>
    Public NotInheritable Class OleDbCommand
        Inherits DbCommand

        Private _commandText As String = ""
        Private _commandType As CommandType = CommandType.Text
        Private _timeout As Integer = 30
        Private _connection As OleDbConnection
        Private _transaction As DbTransaction
        Private ReadOnly _parameters As New OleDbParameterCollection()
        Private _updatedRowSource As UpdateRowSource = UpdateRowSource.Both
        Private _designTimeVisible As Boolean = True

        Public Sub New()
        End Sub

        Public Sub New(ByVal cmdText As String, ByVal connection As OleDbConnection)
            _commandText = If(cmdText, "")
            _connection = connection
        End Sub

        Public Overrides Property CommandText As String
            Get
                Return _commandText
            End Get
            Set(ByVal value As String)
                _commandText = If(value, "")
            End Set
        End Property

        Public Overrides Property CommandType As CommandType
            Get
                Return _commandType
            End Get
            Set(ByVal value As CommandType)
                _commandType = value
            End Set
        End Property

        Public Overrides Property CommandTimeout As Integer
            Get
                Return _timeout
            End Get
            Set(ByVal value As Integer)
                _timeout = value
            End Set
        End Property

        Public Shadows Property Connection As OleDbConnection
            Get
                Return _connection
            End Get
            Set(ByVal value As OleDbConnection)
                _connection = value
            End Set
        End Property

        Protected Overrides Property DbConnection As DbConnection
            Get
                Return _connection
            End Get
            Set(ByVal value As DbConnection)
                _connection = DirectCast(value, OleDbConnection)
            End Set
        End Property

        Public Shadows ReadOnly Property Parameters As OleDbParameterCollection
            Get
                Return _parameters
            End Get
        End Property

        Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
            Get
                Return _parameters
            End Get
        End Property

        Protected Overrides Property DbTransaction As DbTransaction
            Get
                Return _transaction
            End Get
            Set(ByVal value As DbTransaction)
                _transaction = value
            End Set
        End Property

        Public Overrides Property UpdatedRowSource As UpdateRowSource
            Get
                Return _updatedRowSource
            End Get
            Set(ByVal value As UpdateRowSource)
                _updatedRowSource = value
            End Set
        End Property

        Public Overrides Property DesignTimeVisible As Boolean
            Get
                Return _designTimeVisible
            End Get
            Set(ByVal value As Boolean)
                _designTimeVisible = value
            End Set
        End Property

        ''' <summary>
        ''' The body is empty, so a running command is never stopped, unlike OleDbCommand, which
        ''' asks the provider to cancel it.
        ''' </summary>
        Public Overrides Sub Cancel()
        End Sub

        ''' <summary>
        ''' Does nothing in this stub; OleDbCommand prepares the command on the provider.
        ''' </summary>
        Public Overrides Sub Prepare()
        End Sub

        Protected Overrides Function CreateDbParameter() As DbParameter
            Return New OleDbParameter()
        End Function

        Public Shadows Function ExecuteReader() As OleDbDataReader
            Return ExecuteReader(CommandBehavior.Default)
        End Function

        Public Shadows Function ExecuteReader(ByVal behavior As CommandBehavior) As OleDbDataReader
            Dim c As SqliteCommand = Build()
            Dim r As OleDbDataReader
            Try
                r = New OleDbDataReader(c.ExecuteReader(behavior), c)
            Catch
                c.Dispose()
                Throw
            End Try
            _connection.Track(r)
            Return r
        End Function

        Protected Overrides Function ExecuteDbDataReader(ByVal behavior As CommandBehavior) As DbDataReader
            Return ExecuteReader(behavior)
        End Function

        Public Overrides Function ExecuteNonQuery() As Integer
            Using c As SqliteCommand = Build()
                Return c.ExecuteNonQuery()
            End Using
        End Function

        Public Overrides Function ExecuteScalar() As Object
            Using r As OleDbDataReader = ExecuteReader()
                If r.Read() AndAlso r.FieldCount > 0 Then Return r.GetValue(0)
                Return Nothing
            End Using
        End Function

        ''' <summary>
        ''' Makes the SQLite command for one run: the SQL text through ToSqlite and one value per
        ''' marker, taken from the parameters in collection order.
        ''' </summary>
        Private Function Build() As SqliteCommand
            If _connection Is Nothing Then Throw New InvalidOperationException("Connection property has not been initialized.")
            If _connection.State <> ConnectionState.Open Then Throw New InvalidOperationException("The connection's current state is closed.")
            ' Only text commands run here, while OleDbCommand also runs
            ' CommandType.StoredProcedure and TableDirect.
            If _commandType <> CommandType.Text Then Throw New NotSupportedException("Only CommandType.Text is supported.")
            Dim markers As Integer
            Dim sql As String = ToSqlite(_commandText, markers)
            If _parameters.Count < markers Then Throw New InvalidOperationException("No value given for one or more required parameters.")
            Dim c As New SqliteCommand(sql, _connection.Inner)
            c.CommandTimeout = _timeout
            ' A transaction is attached only when one was set. OleDbCommand instead throws when
            ' its connection has a pending local transaction and the command was given none; this
            ' stub skips that check.
            If TypeOf _transaction Is SqliteTransaction Then c.Transaction = DirectCast(_transaction, SqliteTransaction)
            For i As Integer = 0 To markers - 1
                Dim p As New SqliteParameter()
                p.Value = _parameters(i).BindValue()
                c.Parameters.Add(p)
            Next
            Return c
        End Function

        ''' <summary>
        ''' Jet / SQL Server text to SQLite text. Each "?" and "@name" outside quotes and [brackets]
        ''' becomes "?" and is counted in markers. GETDATE() becomes the local time; "DELETE * FROM"
        ''' loses its asterisk; in CREATE / ALTER TABLE, COUNTER becomes INTEGER (an auto-numbered
        ''' key with PRIMARY KEY), and a column added NOT NULL gets a DEFAULT, which SQLite needs.
        ''' </summary>
        Friend Shared Function ToSqlite(ByVal sql As String, ByRef markers As Integer) As String
            Dim result As New StringBuilder()
            Dim code As New StringBuilder()
            markers = 0
            Dim i As Integer = 0
            While i < sql.Length
                Dim ch As Char = sql(i)
                If ch = "'"c OrElse ch = """"c OrElse ch = "["c Then
                    result.Append(RewriteCode(code.ToString()))
                    code.Clear()
                    Dim closing As Char = If(ch = "["c, "]"c, ch)
                    Dim j As Integer = i + 1
                    While j < sql.Length
                        If sql(j) = closing Then
                            ' A doubled quote stays inside the literal.
                            If closing <> "]"c AndAlso j + 1 < sql.Length AndAlso sql(j + 1) = closing Then
                                j += 2
                                Continue While
                            End If
                            Exit While
                        End If
                        j += 1
                    End While
                    j = Math.Min(j, sql.Length - 1)
                    result.Append(sql, i, j - i + 1)
                    i = j + 1
                ElseIf ch = "?"c Then
                    markers += 1
                    code.Append("?"c)
                    i += 1
                ElseIf ch = "@"c AndAlso i + 1 < sql.Length AndAlso (Char.IsLetter(sql(i + 1)) OrElse sql(i + 1) = "_"c) Then
                    markers += 1
                    code.Append("?"c)
                    i += 1
                    While i < sql.Length AndAlso (Char.IsLetterOrDigit(sql(i)) OrElse sql(i) = "_"c)
                        i += 1
                    End While
                Else
                    code.Append(ch)
                    i += 1
                End If
            End While
            result.Append(RewriteCode(code.ToString()))
            Dim s As String = result.ToString()

            s = Regex.Replace(s, "^(\s*)DELETE\s+\*\s+FROM\b", "$1DELETE FROM", RegexOptions.IgnoreCase)
            If Regex.IsMatch(s, "^\s*(CREATE|ALTER)\s+TABLE\b", RegexOptions.IgnoreCase) Then
                s = Regex.Replace(s, "\bCOUNTER\s+PRIMARY\s+KEY\b", "INTEGER PRIMARY KEY AUTOINCREMENT", RegexOptions.IgnoreCase)
                s = Regex.Replace(s, "\bCOUNTER\b", "INTEGER", RegexOptions.IgnoreCase)
                Dim m As Match = Regex.Match(s, "\bADD\s+(COLUMN\s+)?(\[[^\]]*\]|\S+)\s+([A-Za-z]+)", RegexOptions.IgnoreCase)
                If m.Success AndAlso Regex.IsMatch(s, "\bNOT\s+NULL\b", RegexOptions.IgnoreCase) AndAlso Not Regex.IsMatch(s, "\bDEFAULT\b", RegexOptions.IgnoreCase) Then
                    Dim isText As Boolean = Regex.IsMatch(m.Groups(3).Value, "CHAR|TEXT|MEMO|STRING", RegexOptions.IgnoreCase)
                    s = Regex.Replace(s, "\bNOT\s+NULL\b", "NOT NULL DEFAULT " & If(isText, "''", "0"), RegexOptions.IgnoreCase)
                End If
            End If
            Return s
        End Function

        Private Shared Function RewriteCode(ByVal code As String) As String
            Return Regex.Replace(code, "\bGETDATE\s*\(\s*\)", "datetime('now','localtime')", RegexOptions.IgnoreCase)
        End Function
    End Class

End Namespace
