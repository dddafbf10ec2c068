' Stand-in for the OpenXmlPowerTools library, which no registry serves. Own code written from the
' program's calls, over DocumentFormat.OpenXml 2.x:
'   W.p                                     the w:p name
'   OpenXmlPart.GetXDocument()              the part's XML, read from its stream
'   OpenXmlRegex.Match(paragraphs, regex)   how many matches the paragraphs' text holds
'   TextReplacer.SearchAndReplace(doc, search, replace, matchCase)
'                                           replaces plain text in the main document part
' A paragraph's text is the text of its w:t elements in order, so a match may span runs. Tabs, breaks
' and nested paragraphs (text boxes) split it: no match crosses them, and a nested paragraph's text
' belongs to that paragraph alone.
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.Xml.Linq
Imports DocumentFormat.OpenXml.Packaging

Namespace OpenXmlPowerTools

    Public Class W
        Friend Shared ReadOnly ns As XNamespace = "http://schemas.openxmlformats.org/wordprocessingml/2006/main"
        Public Shared ReadOnly p As XName = ns + "p"
        Friend Shared ReadOnly t As XName = ns + "t"
        Friend Shared ReadOnly tab As XName = ns + "tab"
        Friend Shared ReadOnly br As XName = ns + "br"
        Friend Shared ReadOnly cr As XName = ns + "cr"
    End Class

    Public Module PtOpenXmlExtensions
        ''' <summary>A new XDocument read from the part's stream; changes to it are not written back.</summary>
        <Extension>
        Public Function GetXDocument(ByVal part As OpenXmlPart) As XDocument
            Using stream As Stream = part.GetStream(FileMode.Open, FileAccess.Read)
                Return XDocument.Load(stream)
            End Using
        End Function

        Friend Sub WriteXDocument(ByVal part As OpenXmlPart, ByVal document As XDocument)
            Using stream As Stream = part.GetStream(FileMode.Create, FileAccess.Write)
                Using writer As XmlWriter = XmlWriter.Create(stream, New XmlWriterSettings With {.Encoding = New UTF8Encoding(False)})
                    document.Save(writer)
                End Using
            End Using
        End Sub
    End Module

    ''' <summary>A paragraph's text with the w:t element each stretch of it came from.</summary>
    Friend Class ParagraphText
        ' Stands where a tab, break or nested paragraph is, so no search text matches across it.
        Private Const Barrier As Char = ChrW(&HFFFF)
        Public ReadOnly Text As String
        Public ReadOnly Pieces As New List(Of XElement)
        Public ReadOnly Starts As New List(Of Integer)

        Public Sub New(ByVal paragraph As XElement)
            Dim builder As New StringBuilder()
            For Each element As XElement In paragraph.Descendants()
                If element.Ancestors(W.p).First() IsNot paragraph Then Continue For
                If element.Name = W.t Then
                    Pieces.Add(element)
                    Starts.Add(builder.Length)
                    builder.Append(element.Value)
                ElseIf element.Name = W.tab OrElse element.Name = W.br OrElse element.Name = W.cr OrElse element.Name = W.p Then
                    builder.Append(Barrier)
                End If
            Next
            Text = builder.ToString()
        End Sub

        ''' <summary>
        ''' Puts the replacement where the match starts, in that w:t (keeping its run's formatting),
        ''' and takes the rest of the match out of the w:t elements it spans. Matches must be
        ''' replaced last first, so the offsets of earlier ones still hold.
        ''' </summary>
        Public Sub Replace(ByVal start As Integer, ByVal length As Integer, ByVal replacement As String)
            Dim [end] As Integer = start + length
            Dim placed As Boolean = False
            For index As Integer = 0 To Pieces.Count - 1
                Dim piece As XElement = Pieces(index)
                Dim pieceStart As Integer = Starts(index)
                Dim pieceText As String = piece.Value
                If pieceStart + pieceText.Length <= start OrElse pieceStart >= [end] Then Continue For
                Dim cutFrom As Integer = Math.Max(start, pieceStart) - pieceStart
                Dim cutTo As Integer = Math.Min([end], pieceStart + pieceText.Length) - pieceStart
                Dim newText As String = pieceText.Substring(0, cutFrom) & If(placed, "", replacement) & pieceText.Substring(cutTo)
                placed = True
                piece.Value = newText
                If newText.Length > 0 AndAlso (Char.IsWhiteSpace(newText(0)) OrElse Char.IsWhiteSpace(newText(newText.Length - 1))) Then
                    piece.SetAttributeValue(XNamespace.Xml + "space", "preserve")
                End If
            Next
        End Sub
    End Class

    Public Class OpenXmlRegex
        ''' <summary>
        ''' Counts the regex's matches in the text of each w:p given (or, for another element, of
        ''' each w:p inside it).
        ''' </summary>
        Public Shared Function Match(ByVal content As IEnumerable(Of XElement), ByVal regex As Regex) As Integer
            Dim count As Integer = 0
            For Each element As XElement In content
                Dim paragraphs As IEnumerable(Of XElement) = If(element.Name = W.p, {element}, element.Descendants(W.p))
                For Each paragraph As XElement In paragraphs
                    count += regex.Matches(New ParagraphText(paragraph).Text).Count
                Next
            Next
            Return count
        End Function
    End Class

    Public Class TextReplacer
        ''' <summary>
        ''' Replaces every occurrence of search (plain text; matchCase False ignores case) in the
        ''' main document part's paragraphs, also where Word split it across runs, and writes the
        ''' part back when anything changed. The package is saved by the caller; the SDK's own
        ''' tree of the part (MainDocumentPart.Document), if the caller loaded it, would overwrite
        ''' this on Save.
        ''' </summary>
        Public Shared Sub SearchAndReplace(ByVal wordDoc As WordprocessingDocument, ByVal search As String, ByVal replace As String, ByVal matchCase As Boolean)
            If String.IsNullOrEmpty(search) Then Exit Sub
            Dim options As RegexOptions = If(matchCase, RegexOptions.None, RegexOptions.IgnoreCase Or RegexOptions.CultureInvariant)
            Dim pattern As New Regex(Regex.Escape(search), options)
            Dim part As MainDocumentPart = wordDoc.MainDocumentPart
            Dim document As XDocument = part.GetXDocument()
            Dim changed As Boolean = False
            For Each paragraph As XElement In document.Descendants(W.p).ToList()
                Dim paragraphText As New ParagraphText(paragraph)
                Dim matches As MatchCollection = pattern.Matches(paragraphText.Text)
                For index As Integer = matches.Count - 1 To 0 Step -1
                    paragraphText.Replace(matches(index).Index, matches(index).Length, If(replace, ""))
                    changed = True
                Next
            Next
            If changed Then WriteXDocument(part, document)
        End Sub
    End Class

End Namespace
