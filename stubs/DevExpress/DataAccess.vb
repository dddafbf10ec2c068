' Stand-in for the DevExpress SQL data source CalleRa uses (DevExpress.DataAccess.Sql): Fill runs
' each query on the program's named connection string through the program's OleDb classes (found
' by name at run time, since on this machine they are compiled into the program) and keeps one
' table per query, named after it.

Imports System.Configuration
Imports System.Data.Common

Namespace DevExpress.DataAccess.Sql

    Public MustInherit Class SqlQuery
        Public Property Name As String = ""

        Friend MustOverride Function GetSql() As String
    End Class

    Public Class CustomSqlQuery
        Inherits SqlQuery

        Public Property Sql As String = ""

        Friend Overrides Function GetSql() As String
            Return Sql
        End Function
    End Class

    Public Class Table
        Public Property Name As String = ""
        Public Property MetaSerializable As String = ""
    End Class

    Public Class AllColumns
        Public Property Table As Table
    End Class

    ''' <summary>SELECT * over the first of its tables (the program selects all columns of one table).</summary>
    Public Class SelectQuery
        Inherits SqlQuery

        Public ReadOnly Property Tables As New List(Of Table)
        Public ReadOnly Property Columns As New List(Of AllColumns)

        Friend Overrides Function GetSql() As String
            Dim t = If(Tables.Count > 0, Tables(0), Columns.Select(Function(c) c.Table).FirstOrDefault(Function(x) x IsNot Nothing))
            If t Is Nothing Then Throw New InvalidOperationException("Query " & Name & " names no table.")
            Return "SELECT * FROM [" & t.Name & "]"
        End Function
    End Class

    Public Class SqlQueryCollection
        Inherits ObjectModel.Collection(Of SqlQuery)

        Public Sub AddRange(queries As SqlQuery())
            For Each q In queries
                Add(q)
            Next
        End Sub
    End Class

    ''' <summary>Runs its queries on the connection string ConnectionName of the program's configuration.</summary>
    Public Class SqlDataSource
        Inherits Component

        Private ReadOnly _results As New Dictionary(Of String, DataTable)(StringComparer.OrdinalIgnoreCase)
        Private _filled As Boolean

        Public Property ConnectionName As String = ""
        Public Property Name As String = ""
        Public Property ResultSchemaSerializable As String = ""
        Public ReadOnly Property Queries As New SqlQueryCollection

        Public Sub New()
        End Sub

        Public Sub New(container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        ''' <summary>Runs every query; each result goes into the table named after its query (kept, so bound grids follow).</summary>
        Public Sub Fill()
            _filled = True
            Dim setting = ConfigurationManager.ConnectionStrings(ConnectionName)
            If setting Is Nothing Then Throw New InvalidOperationException("No connection string named '" & ConnectionName & "' in the configuration.")
            Using conn = OpenConnection(setting.ConnectionString)
                For Each q In Queries
                    Dim fresh As New DataTable(q.Name)
                    Using cmd = conn.CreateCommand()
                        cmd.CommandText = q.GetSql()
                        Using reader = cmd.ExecuteReader()
                            For i = 0 To reader.FieldCount - 1
                                fresh.Columns.Add(reader.GetName(i), reader.GetFieldType(i))
                            Next
                            Dim values(reader.FieldCount - 1) As Object
                            While reader.Read()
                                reader.GetValues(values)
                                fresh.Rows.Add(values)
                            End While
                        End Using
                    End Using
                    fresh.AcceptChanges()
                    Dim table As DataTable = Nothing
                    If _results.TryGetValue(q.Name, table) Then
                        table.Clear()
                        table.Merge(fresh, False, MissingSchemaAction.Add)
                        table.AcceptChanges()
                    Else
                        _results(q.Name) = fresh
                    End If
                Next
            End Using
        End Sub

        ''' <summary>The result table of a query (by name; the first when none is given), filling once if never filled.</summary>
        Friend Function ResultTable(member As String) As DataTable
            If Not _filled Then
                Try
                    Fill()
                Catch ex As Exception
                    Diagnostics.Trace.WriteLine("SqlDataSource " & Name & ": " & ex.Message)
                End Try
            End If
            Dim t As DataTable = Nothing
            If Not String.IsNullOrEmpty(member) AndAlso _results.TryGetValue(member, t) Then Return t
            If String.IsNullOrEmpty(member) AndAlso Queries.Count > 0 AndAlso _results.TryGetValue(Queries(0).Name, t) Then Return t
            Return Nothing
        End Function

        Private Shared Function OpenConnection(connectionString As String) As DbConnection
            ' XpoProvider names the database kind for this component only; the OleDb provider does not know it.
            Dim cs = Text.RegularExpressions.Regex.Replace(connectionString, "(?i)(^|;)\s*XpoProvider\s*=[^;]*", "$1").TrimStart(";"c)
            Dim type = FindOleDbConnectionType()
            If type Is Nothing Then Throw New InvalidOperationException("No System.Data.OleDb.OleDbConnection class is loaded.")
            Dim conn = DirectCast(Activator.CreateInstance(type, New Object() {cs}), DbConnection)
            conn.Open()
            Return conn
        End Function

        ''' <summary>The program's own OleDbConnection class when it has one, else the framework's.</summary>
        Private Shared Function FindOleDbConnectionType() As Type
            Const name = "System.Data.OleDb.OleDbConnection"
            Dim fallback As Type = Nothing
            For Each asm In AppDomain.CurrentDomain.GetAssemblies()
                Dim t As Type = Nothing
                Try
                    t = asm.GetType(name, False)
                Catch
                End Try
                If t Is Nothing OrElse Not GetType(DbConnection).IsAssignableFrom(t) Then Continue For
                If asm.GetName().Name = "System.Data" Then fallback = t Else Return t
            Next
            Return If(fallback, GetType(System.Data.OleDb.OleDbConnection))
        End Function
    End Class

End Namespace
