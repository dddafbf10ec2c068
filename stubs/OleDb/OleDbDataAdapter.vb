' Stand-in for System.Data.OleDb.OleDbDataAdapter and OleDbCommandBuilder (Jet / SQL Server OLE DB
' providers), own code written from the program's calls. Fill and Update are System.Data.Common's,
' run over OleDbCommand; the builder makes its INSERT / UPDATE / DELETE from the SELECT's schema with
' "?" markers and [bracketed] names, and hands them to the adapter's Update when the adapter has
' none of its own.
Imports System.Data.Common

Namespace System.Data.OleDb

    Public NotInheritable Class OleDbDataAdapter
        Inherits DbDataAdapter

        Friend Builder As OleDbCommandBuilder

        Public Sub New()
        End Sub

        Public Sub New(ByVal selectCommandText As String, ByVal selectConnection As OleDbConnection)
            SelectCommand = New OleDbCommand(selectCommandText, selectConnection)
        End Sub

        Protected Overrides Sub OnRowUpdating(ByVal value As RowUpdatingEventArgs)
            If Builder IsNot Nothing Then Builder.OnRowUpdating(value)
            MyBase.OnRowUpdating(value)
        End Sub
    End Class

    Public NotInheritable Class OleDbCommandBuilder
        Inherits DbCommandBuilder

        Public Sub New(ByVal adapter As OleDbDataAdapter)
            QuotePrefix = "["
            QuoteSuffix = "]"
            DataAdapter = adapter
        End Sub

        Friend Sub OnRowUpdating(ByVal e As RowUpdatingEventArgs)
            RowUpdatingHandler(e)
        End Sub

        Protected Overrides Sub SetRowUpdatingHandler(ByVal adapter As DbDataAdapter)
            Dim a As OleDbDataAdapter = DirectCast(adapter, OleDbDataAdapter)
            If a.Builder Is Me Then a.Builder = Nothing Else a.Builder = Me
        End Sub

        ''' <summary>Each parameter gets the OleDbType of its column's .NET type.</summary>
        Protected Overrides Sub ApplyParameterInfo(ByVal parameter As DbParameter, ByVal row As DataRow, ByVal statementType As StatementType, ByVal whereClause As Boolean)
            Dim t As Type = TryCast(row("DataType"), Type)
            Dim p As OleDbParameter = DirectCast(parameter, OleDbParameter)
            If t Is GetType(Boolean) Then
                p.OleDbType = OleDbType.Boolean
            ElseIf t Is GetType(DateTime) Then
                p.OleDbType = OleDbType.Date
            ElseIf t Is GetType(Integer) OrElse t Is GetType(Short) OrElse t Is GetType(Byte) Then
                p.OleDbType = OleDbType.Integer
            ElseIf t Is GetType(Double) OrElse t Is GetType(Single) OrElse t Is GetType(Decimal) Then
                p.OleDbType = OleDbType.Double
            ElseIf t Is GetType(Byte()) Then
                p.OleDbType = OleDbType.LongVarBinary
            ElseIf t Is GetType(String) Then
                p.OleDbType = OleDbType.VarChar
            End If
        End Sub

        Protected Overrides Function GetParameterName(ByVal parameterOrdinal As Integer) As String
            Return "p" & parameterOrdinal
        End Function

        Protected Overrides Function GetParameterName(ByVal parameterName As String) As String
            Return "@" & parameterName
        End Function

        Protected Overrides Function GetParameterPlaceholder(ByVal parameterOrdinal As Integer) As String
            Return "?"
        End Function
    End Class

End Namespace
