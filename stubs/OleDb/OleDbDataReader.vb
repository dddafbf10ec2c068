' Stand-in for System.Data.OleDb.OleDbDataReader (Jet / SQL Server OLE DB providers), own code
' written from the program's calls; reads the rows of a Mono.Data.Sqlite reader. Column types are
' reported as Jet and SQL Server report them: Mono.Data.Sqlite gives Int64 for INTEGER and Single for
' REAL, this reader gives Integer (Int32) and Double (BIGINT stays Int64). DATETIME, BIT, TEXT and
' DOUBLE come as DateTime, Boolean, String and Double, as Mono.Data.Sqlite gives them.
Imports System.Data.Common
Imports Mono.Data.Sqlite

Namespace System.Data.OleDb

    Public NotInheritable Class OleDbDataReader
        Inherits DbDataReader

        Private ReadOnly _inner As SqliteDataReader
        Private ReadOnly _command As SqliteCommand

        Friend Sub New(ByVal inner As SqliteDataReader, ByVal command As SqliteCommand)
            _inner = inner
            _command = command
        End Sub

        ''' <summary>Int64 to Integer and Single to Double, except for a column declared BIGINT.</summary>
        Private Shared Function MapType(ByVal t As Type, ByVal declaredType As String) As Type
            If t Is GetType(Long) AndAlso Not If(declaredType, "").ToUpperInvariant().StartsWith("BIGINT") Then Return GetType(Integer)
            If t Is GetType(Single) Then Return GetType(Double)
            Return t
        End Function

        Private Function MapValue(ByVal ordinal As Integer, ByVal v As Object) As Object
            If TypeOf v Is Long Then
                Dim l As Long = CLng(v)
                ' A Long outside the Int32 range, such as 3000000000, is returned as a Long even
                ' though GetFieldType reports Integer for the column, unlike the real reader,
                ' whose value type always matches the field type.
                If GetFieldType(ordinal) Is GetType(Integer) AndAlso l >= Integer.MinValue AndAlso l <= Integer.MaxValue Then Return CInt(l)
            ElseIf TypeOf v Is Single Then
                Return CDbl(CSng(v))
            End If
            Return v
        End Function

        Public Overrides Function GetFieldType(ByVal ordinal As Integer) As Type
            Return MapType(_inner.GetFieldType(ordinal), _inner.GetDataTypeName(ordinal))
        End Function

        Public Overrides Function GetValue(ByVal ordinal As Integer) As Object
            Return MapValue(ordinal, _inner.GetValue(ordinal))
        End Function

        Public Overrides Function GetValues(ByVal values() As Object) As Integer
            Dim n As Integer = Math.Min(values.Length, FieldCount)
            For i As Integer = 0 To n - 1
                values(i) = GetValue(i)
            Next
            Return n
        End Function

        Default Public Overrides ReadOnly Property Item(ByVal ordinal As Integer) As Object
            Get
                Return GetValue(ordinal)
            End Get
        End Property

        Default Public Overrides ReadOnly Property Item(ByVal name As String) As Object
            Get
                Return GetValue(GetOrdinal(name))
            End Get
        End Property

        ''' <summary>The provider's schema with the column types as GetFieldType reports them.</summary>
        Public Overrides Function GetSchemaTable() As DataTable
            Dim t As DataTable = _inner.GetSchemaTable()
            If t Is Nothing Then Return Nothing
            t.Columns("DataType").ReadOnly = False
            For Each row As DataRow In t.Rows
                If TypeOf row("DataType") Is Type Then
                    row("DataType") = MapType(DirectCast(row("DataType"), Type), Convert.ToString(row("DataTypeName")))
                End If
            Next
            t.AcceptChanges()
            Return t
        End Function

        Public Overrides Function Read() As Boolean
            Return _inner.Read()
        End Function

        Public Overrides Function NextResult() As Boolean
            Return _inner.NextResult()
        End Function

        ''' <summary>Closing the reader also ends its SQLite command.</summary>
        Public Overrides Sub Close()
            If Not _inner.IsClosed Then _inner.Close()
            _command.Dispose()
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then Close()
            MyBase.Dispose(disposing)
        End Sub

        Public Overrides ReadOnly Property HasRows As Boolean
            Get
                Return _inner.HasRows
            End Get
        End Property

        Public Overrides ReadOnly Property IsClosed As Boolean
            Get
                Return _inner.IsClosed
            End Get
        End Property

        Public Overrides ReadOnly Property RecordsAffected As Integer
            Get
                Return _inner.RecordsAffected
            End Get
        End Property

        Public Overrides ReadOnly Property Depth As Integer
            Get
                Return 0
            End Get
        End Property

        Public Overrides ReadOnly Property FieldCount As Integer
            Get
                Return _inner.FieldCount
            End Get
        End Property

        Public Overrides Function GetName(ByVal ordinal As Integer) As String
            Return _inner.GetName(ordinal)
        End Function

        ''' <summary>Without regard to case; an unknown name throws, as in OLE DB.</summary>
        Public Overrides Function GetOrdinal(ByVal name As String) As Integer
            Dim i As Integer = _inner.GetOrdinal(name)
            If i < 0 Then Throw New IndexOutOfRangeException(name)
            Return i
        End Function

        Public Overrides Function GetDataTypeName(ByVal ordinal As Integer) As String
            Return _inner.GetDataTypeName(ordinal)
        End Function

        Public Overrides Function IsDBNull(ByVal ordinal As Integer) As Boolean
            Return _inner.IsDBNull(ordinal)
        End Function

        Public Overrides Function GetEnumerator() As IEnumerator
            Return New DbEnumerator(Me)
        End Function

        ''' <summary>
        ''' From here each typed getter converts GetValue's result with Convert, so a column of
        ''' another type is still converted (GetInt32 on a Double 2.7 gives 3, GetBoolean on an
        ''' Integer 1 gives True), where the real OleDbDataReader throws InvalidCastException when
        ''' the column's type differs from the one asked for.
        ''' </summary>
        Public Overrides Function GetBoolean(ByVal ordinal As Integer) As Boolean
            Return Convert.ToBoolean(GetValue(ordinal))
        End Function

        Public Overrides Function GetByte(ByVal ordinal As Integer) As Byte
            Return Convert.ToByte(GetValue(ordinal))
        End Function

        Public Overrides Function GetBytes(ByVal ordinal As Integer, ByVal dataOffset As Long, ByVal buffer() As Byte, ByVal bufferOffset As Integer, ByVal length As Integer) As Long
            Return _inner.GetBytes(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function

        Public Overrides Function GetChar(ByVal ordinal As Integer) As Char
            Return Convert.ToChar(GetValue(ordinal))
        End Function

        Public Overrides Function GetChars(ByVal ordinal As Integer, ByVal dataOffset As Long, ByVal buffer() As Char, ByVal bufferOffset As Integer, ByVal length As Integer) As Long
            Return _inner.GetChars(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function

        Public Overrides Function GetDateTime(ByVal ordinal As Integer) As DateTime
            Return Convert.ToDateTime(GetValue(ordinal))
        End Function

        Public Overrides Function GetDecimal(ByVal ordinal As Integer) As Decimal
            Return Convert.ToDecimal(GetValue(ordinal))
        End Function

        Public Overrides Function GetDouble(ByVal ordinal As Integer) As Double
            Return Convert.ToDouble(GetValue(ordinal))
        End Function

        Public Overrides Function GetFloat(ByVal ordinal As Integer) As Single
            Return Convert.ToSingle(GetValue(ordinal))
        End Function

        Public Overrides Function GetGuid(ByVal ordinal As Integer) As Guid
            Return _inner.GetGuid(ordinal)
        End Function

        Public Overrides Function GetInt16(ByVal ordinal As Integer) As Short
            Return Convert.ToInt16(GetValue(ordinal))
        End Function

        Public Overrides Function GetInt32(ByVal ordinal As Integer) As Integer
            Return Convert.ToInt32(GetValue(ordinal))
        End Function

        Public Overrides Function GetInt64(ByVal ordinal As Integer) As Long
            Return Convert.ToInt64(GetValue(ordinal))
        End Function

        ''' <summary>
        ''' Convert.ToString turns DBNull into an empty string, so a null column gives "" here,
        ''' where the real reader throws InvalidCastException.
        ''' </summary>
        Public Overrides Function GetString(ByVal ordinal As Integer) As String
            Return Convert.ToString(GetValue(ordinal))
        End Function
    End Class

End Namespace
