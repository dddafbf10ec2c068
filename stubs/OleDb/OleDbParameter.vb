' Stand-in for System.Data.OleDb.OleDbType, OleDbParameter and OleDbParameterCollection (Jet /
' SQL Server OLE DB providers), own code written from the program's calls. As in OLE DB, a parameter
' whose OleDbType was set converts its value to that type when the command runs (0 as a Date, or
' "" as an Integer, fail then), a parameter without a value fails ("no default value"), and names
' only serve to find a parameter in the collection: binding is by position.
Imports System.Data.Common

Namespace System.Data.OleDb

    ''' <summary>The OLE DB type codes the program uses.</summary>
    Public Enum OleDbType
        [Integer] = 3
        [Double] = 5
        [Date] = 7
        [Boolean] = 11
        DBTimeStamp = 135
        VarChar = 200
        LongVarBinary = 205
    End Enum

    Public NotInheritable Class OleDbParameter
        Inherits DbParameter

        Private _name As String = ""
        Private _value As Object
        Private _type As OleDbType = OleDbType.VarChar
        Private _typeSet As Boolean
        Private _size As Integer
        Private _direction As ParameterDirection = ParameterDirection.Input
        Private _isNullable As Boolean
        Private _sourceColumn As String = ""
        Private _sourceColumnNullMapping As Boolean
        Private _sourceVersion As DataRowVersion = DataRowVersion.Current

        Public Sub New()
        End Sub

        Public Sub New(ByVal name As String, ByVal value As Object)
            _name = If(name, "")
            _value = value
        End Sub

        Friend Sub New(ByVal name As String, ByVal dataType As OleDbType, ByVal size As Integer)
            _name = If(name, "")
            OleDbType = dataType
            _size = size
        End Sub

        Public Property OleDbType As OleDbType
            Get
                Return _type
            End Get
            Set(ByVal value As OleDbType)
                _type = value
                _typeSet = True
            End Set
        End Property

        ''' <summary>
        ''' With no OleDbType set, the type stays VarChar, so DbType reports AnsiString whatever the
        ''' value holds; the real OleDbParameter instead infers both types from the value (an
        ''' Integer value gives Int32) and defaults to VarWChar, which gives String.
        ''' </summary>
        Public Overrides Property DbType As DbType
            Get
                Select Case _type
                    Case OleDbType.Integer : Return DbType.Int32
                    Case OleDbType.Double : Return DbType.Double
                    Case OleDbType.Date, OleDbType.DBTimeStamp : Return DbType.DateTime
                    Case OleDbType.Boolean : Return DbType.Boolean
                    Case OleDbType.LongVarBinary : Return DbType.Binary
                    Case Else : Return DbType.AnsiString
                End Select
            End Get
            Set(ByVal value As DbType)
                ' Several DbTypes are folded together here: Int64 and Int16 become Integer, Single
                ' and Decimal become Double, and String becomes VarChar, where the real class maps
                ' them to BigInt, SmallInt, Single, Decimal and VarWChar.
                Select Case value
                    Case DbType.Int16, DbType.Int32, DbType.Int64, DbType.Byte : OleDbType = OleDbType.Integer
                    Case DbType.Double, DbType.Single, DbType.Decimal, DbType.Currency : OleDbType = OleDbType.Double
                    Case DbType.Date, DbType.DateTime, DbType.DateTime2 : OleDbType = OleDbType.Date
                    Case DbType.Boolean : OleDbType = OleDbType.Boolean
                    Case DbType.Binary : OleDbType = OleDbType.LongVarBinary
                    Case Else : OleDbType = OleDbType.VarChar
                End Select
            End Set
        End Property

        Public Overrides Sub ResetDbType()
            _type = OleDbType.VarChar
            _typeSet = False
        End Sub

        Public Overrides Property ParameterName As String
            Get
                Return _name
            End Get
            Set(ByVal value As String)
                _name = If(value, "")
            End Set
        End Property

        Public Overrides Property Value As Object
            Get
                Return _value
            End Get
            Set(ByVal value As Object)
                _value = value
            End Set
        End Property

        Public Overrides Property Size As Integer
            Get
                Return _size
            End Get
            Set(ByVal value As Integer)
                _size = value
            End Set
        End Property

        Public Overrides Property Direction As ParameterDirection
            Get
                Return _direction
            End Get
            Set(ByVal value As ParameterDirection)
                _direction = value
            End Set
        End Property

        Public Overrides Property IsNullable As Boolean
            Get
                Return _isNullable
            End Get
            Set(ByVal value As Boolean)
                _isNullable = value
            End Set
        End Property

        Public Overrides Property SourceColumn As String
            Get
                Return _sourceColumn
            End Get
            Set(ByVal value As String)
                _sourceColumn = If(value, "")
            End Set
        End Property

        Public Overrides Property SourceColumnNullMapping As Boolean
            Get
                Return _sourceColumnNullMapping
            End Get
            Set(ByVal value As Boolean)
                _sourceColumnNullMapping = value
            End Set
        End Property

        Public Overrides Property SourceVersion As DataRowVersion
            Get
                Return _sourceVersion
            End Get
            Set(ByVal value As DataRowVersion)
                _sourceVersion = value
            End Set
        End Property

        ''' <summary>
        ''' The value sent for this parameter: converted to the .NET type of OleDbType when the
        ''' type was set, as OLE DB does before handing it to the provider.
        ''' </summary>
        Friend Function BindValue() As Object
            If _value Is Nothing Then Throw New InvalidOperationException("Parameter " & _name & " has no default value.")
            If Not _typeSet OrElse TypeOf _value Is DBNull Then Return _value
            Dim target As Type
            Select Case _type
                Case OleDbType.Integer : target = GetType(Integer)
                Case OleDbType.Double : target = GetType(Double)
                Case OleDbType.Date, OleDbType.DBTimeStamp : target = GetType(DateTime)
                Case OleDbType.Boolean : target = GetType(Boolean)
                Case OleDbType.LongVarBinary : target = GetType(Byte())
                Case Else : target = GetType(String)
            End Select
            If _value.GetType() Is target Then Return _value
            If target Is GetType(String) AndAlso TypeOf _value Is Char() Then Return New String(DirectCast(_value, Char()))
            Try
                Return Convert.ChangeType(_value, target, Nothing)
            Catch ex As Exception
                Throw New InvalidCastException("Failed to convert parameter value from a " & _value.GetType().Name & " to a " & target.Name & ".", ex)
            End Try
        End Function
    End Class

    Public NotInheritable Class OleDbParameterCollection
        Inherits DbParameterCollection

        Private ReadOnly _items As New List(Of OleDbParameter)

        Friend Sub New()
        End Sub

        Public Overloads Function Add(ByVal parameterName As String, ByVal oleDbType As OleDbType) As OleDbParameter
            Return Add(parameterName, oleDbType, 0)
        End Function

        Public Overloads Function Add(ByVal parameterName As String, ByVal oleDbType As OleDbType, ByVal size As Integer) As OleDbParameter
            Dim p As New OleDbParameter(parameterName, oleDbType, size)
            _items.Add(p)
            Return p
        End Function

        Public Function AddWithValue(ByVal parameterName As String, ByVal value As Object) As OleDbParameter
            Dim p As New OleDbParameter(parameterName, value)
            _items.Add(p)
            Return p
        End Function

        Default Public Shadows Property Item(ByVal index As Integer) As OleDbParameter
            Get
                Return _items(index)
            End Get
            Set(ByVal value As OleDbParameter)
                _items(index) = value
            End Set
        End Property

        Default Public Shadows Property Item(ByVal parameterName As String) As OleDbParameter
            Get
                Return DirectCast(GetParameter(parameterName), OleDbParameter)
            End Get
            Set(ByVal value As OleDbParameter)
                SetParameter(parameterName, value)
            End Set
        End Property

        Public Overrides ReadOnly Property Count As Integer
            Get
                Return _items.Count
            End Get
        End Property

        Public Overrides ReadOnly Property SyncRoot As Object
            Get
                Return _items
            End Get
        End Property

        ''' <summary>
        ''' Nothing is added as it is, and so is a parameter already held by another collection; the
        ''' real Add throws ArgumentNullException or ArgumentException in these cases.
        ''' </summary>
        Public Overloads Overrides Function Add(ByVal value As Object) As Integer
            _items.Add(DirectCast(value, OleDbParameter))
            Return _items.Count - 1
        End Function

        Public Overrides Sub AddRange(ByVal values As Array)
            For Each v As Object In values
                Add(v)
            Next
        End Sub

        Public Overrides Sub Clear()
            _items.Clear()
        End Sub

        Public Overrides Function Contains(ByVal value As Object) As Boolean
            Return IndexOf(value) >= 0
        End Function

        Public Overrides Function Contains(ByVal value As String) As Boolean
            Return IndexOf(value) >= 0
        End Function

        Public Overrides Sub CopyTo(ByVal array As Array, ByVal index As Integer)
            DirectCast(_items, ICollection).CopyTo(array, index)
        End Sub

        Public Overrides Function GetEnumerator() As IEnumerator
            Return _items.GetEnumerator()
        End Function

        Public Overrides Function IndexOf(ByVal value As Object) As Integer
            Return _items.IndexOf(TryCast(value, OleDbParameter))
        End Function

        ''' <summary>The exact name first, then the name without regard to case.</summary>
        Public Overrides Function IndexOf(ByVal parameterName As String) As Integer
            Dim i As Integer = _items.FindIndex(Function(p) p.ParameterName = parameterName)
            If i < 0 Then i = _items.FindIndex(Function(p) String.Equals(p.ParameterName, parameterName, StringComparison.OrdinalIgnoreCase))
            Return i
        End Function

        Public Overrides Sub Insert(ByVal index As Integer, ByVal value As Object)
            _items.Insert(index, DirectCast(value, OleDbParameter))
        End Sub

        ''' <summary>
        ''' Removing a parameter that is not in the collection does nothing here, while the real
        ''' collection throws ArgumentException.
        ''' </summary>
        Public Overrides Sub Remove(ByVal value As Object)
            _items.Remove(DirectCast(value, OleDbParameter))
        End Sub

        Public Overrides Sub RemoveAt(ByVal index As Integer)
            _items.RemoveAt(index)
        End Sub

        Public Overrides Sub RemoveAt(ByVal parameterName As String)
            _items.RemoveAt(CheckedIndex(parameterName))
        End Sub

        Protected Overrides Function GetParameter(ByVal index As Integer) As DbParameter
            Return _items(index)
        End Function

        Protected Overrides Function GetParameter(ByVal parameterName As String) As DbParameter
            Return _items(CheckedIndex(parameterName))
        End Function

        Protected Overrides Sub SetParameter(ByVal index As Integer, ByVal value As DbParameter)
            _items(index) = DirectCast(value, OleDbParameter)
        End Sub

        Protected Overrides Sub SetParameter(ByVal parameterName As String, ByVal value As DbParameter)
            _items(CheckedIndex(parameterName)) = DirectCast(value, OleDbParameter)
        End Sub

        Private Function CheckedIndex(ByVal parameterName As String) As Integer
            Dim i As Integer = IndexOf(parameterName)
            If i < 0 Then Throw New IndexOutOfRangeException("An OleDbParameter with ParameterName '" & parameterName & "' is not contained by this OleDbParameterCollection.")
            Return i
        End Function
    End Class

End Namespace
