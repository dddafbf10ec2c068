' Stand-in for the MadMilkman.Ini library (INI files), which no registry serves. Own code written
' from the program's calls: IniOptions.Encoding; IniFile(options) with Load, Save and Sections;
' IniSection(file, name) with Keys; IniKey(file, name, value) with Name and Value; the collections'
' lookup by name (Nothing when absent), Add, Count and For Each.
' Names are looked up without regard to case and the first of repeated names wins. Load keeps
' sections and "name=value" lines in file order (repeated keys too), trims names and values, and
' skips blank lines and comments (";" lines; "#" starts a key, as in "#Name#=value"). Save writes
' "[section]" and "name=value" lines, CRLF-ended, in IniOptions.Encoding (default: the system's
' ANSI code page, Encoding.Default).
Imports System.IO
Imports System.Text

Namespace MadMilkman.Ini

    Public Class IniOptions
        Public Property Encoding As Encoding = System.Text.Encoding.Default
    End Class

    Public Class IniFile
        Private ReadOnly _options As IniOptions
        Private ReadOnly _sections As New IniSectionCollection()

        Public Sub New(ByVal options As IniOptions)
            _options = If(options, New IniOptions())
        End Sub

        Public ReadOnly Property Sections As IniSectionCollection
            Get
                Return _sections
            End Get
        End Property

        Private ReadOnly Property FileEncoding As Encoding
            Get
                Return If(_options.Encoding, System.Text.Encoding.Default)
            End Get
        End Property

        ''' <summary>Replaces the content with the file's; a byte-order mark overrides the encoding.</summary>
        Public Sub Load(ByVal filePath As String)
            Dim text As String = File.ReadAllText(filePath, FileEncoding)
            _sections.Clear()
            Dim current As IniSection = Nothing
            For Each rawLine As String In text.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
                Dim line As String = rawLine.Trim()
                If line.Length = 0 OrElse line.StartsWith(";") Then Continue For
                If line.StartsWith("[") AndAlso line.IndexOf("]"c) > 0 Then
                    current = New IniSection(Me, line.Substring(1, line.LastIndexOf("]"c) - 1).Trim())
                    _sections.Add(current)
                    Continue For
                End If
                Dim equalsAt As Integer = line.IndexOf("="c)
                ' A key before the first section, or a line with no "=", has nowhere to go.
                If current Is Nothing OrElse equalsAt <= 0 Then Continue For
                current.Keys.Add(New IniKey(Me, line.Substring(0, equalsAt).Trim(), line.Substring(equalsAt + 1).Trim()))
            Next
        End Sub

        Public Sub Save(ByVal filePath As String)
            Dim output As New StringBuilder()
            For Each section As IniSection In _sections
                If output.Length > 0 Then output.Append(vbCrLf)
                output.Append("[").Append(section.Name).Append("]").Append(vbCrLf)
                For Each key As IniKey In section.Keys
                    output.Append(key.Name).Append("=").Append(key.Value).Append(vbCrLf)
                Next
            Next
            File.WriteAllText(filePath, output.ToString(), FileEncoding)
        End Sub
    End Class

    Public Class IniSection
        Friend ReadOnly Name As String
        Private ReadOnly _keys As New IniKeyCollection()

        Public Sub New(ByVal parentFile As IniFile, ByVal name As String)
            Me.Name = name
        End Sub

        Public ReadOnly Property Keys As IniKeyCollection
            Get
                Return _keys
            End Get
        End Property
    End Class

    Public Class IniKey
        Private ReadOnly _name As String

        Public Sub New(ByVal parentFile As IniFile, ByVal name As String, ByVal value As String)
            _name = name
            Me.Value = value
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return _name
            End Get
        End Property

        Public Property Value As String
    End Class

    Public Class IniSectionCollection
        Implements IEnumerable(Of IniSection)
        Private ReadOnly _items As New List(Of IniSection)

        ''' <summary>The first section of that name, or Nothing.</summary>
        Default Public ReadOnly Property Item(ByVal sectionName As String) As IniSection
            Get
                Return _items.Find(Function(s) String.Equals(s.Name, sectionName, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property

        Public Sub Add(ByVal section As IniSection)
            _items.Add(section)
        End Sub

        Friend Sub Clear()
            _items.Clear()
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of IniSection) Implements IEnumerable(Of IniSection).GetEnumerator
            Return _items.GetEnumerator()
        End Function

        Private Function GetEnumeratorUntyped() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _items.GetEnumerator()
        End Function
    End Class

    Public Class IniKeyCollection
        Implements IEnumerable(Of IniKey)
        Private ReadOnly _items As New List(Of IniKey)

        ''' <summary>The first key of that name, or Nothing.</summary>
        Default Public ReadOnly Property Item(ByVal keyName As String) As IniKey
            Get
                Return _items.Find(Function(k) String.Equals(k.Name, keyName, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return _items.Count
            End Get
        End Property

        Public Sub Add(ByVal key As IniKey)
            _items.Add(key)
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of IniKey) Implements IEnumerable(Of IniKey).GetEnumerator
            Return _items.GetEnumerator()
        End Function

        Private Function GetEnumeratorUntyped() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _items.GetEnumerator()
        End Function
    End Class

End Namespace
