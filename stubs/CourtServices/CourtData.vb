' Part of the stand-in for the court's SOAP web services: builds each reply (the XML text the
' proxies return as a String) from the data folder, with the element names that the program's
' parsers read (CourtDocumentHub.IsResponseSuccessful, GetDocumentIdsFromXml,
' SaveDocumentFromXmlStream, SaveDocumentFilesFromXml; XtraForm1 SaveTableXmlToDatabase, SaveDocumentXmlToDatabase).
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml

Public Class CourtData
    ' MessageId values of a refused call. 1868 is the one the program takes as "nothing to
    ' report" (IsResponseSuccessful fails without an error text), used when a known case has no
    ' file for the operation.
    Const UnknownCase As String = "1", UnknownDocument As String = "2", UnknownTable As String = "3", BadRequest As String = "4", NoData As String = "1868"

    Private ReadOnly Root As String

    Private Class Refusal
        Inherits Exception
        Public ReadOnly Id As String
        Public Sub New(id As String, text As String)
            MyBase.New(text)
            Me.Id = id
        End Sub
    End Class

    Public Sub New(folder As String)
        Root = Path.GetFullPath(folder)
    End Sub

    ''' <summary>
    ''' The reply to one call: &lt;RootResponse&gt;&lt;ResponseHeader&gt;&lt;RequestId/&gt;[MessageId,
    ''' MessageDesc]&lt;/ResponseHeader&gt;body&lt;/RootResponse&gt;, where Root is the request's root
    ''' element less a trailing "Request". note tells the console log what was served.
    ''' </summary>
    Public Function Answer(operation As String, message As String, ByRef note As String) As String
        Dim request As New XmlDocument
        Dim replyName As String = "Response"
        Dim requestId As String = ""
        Dim body As String = ""
        Dim headerLast As Boolean = False
        Try
            Try
                request.LoadXml(message)
            Catch ex As XmlException
                Throw New Refusal(BadRequest, "the request is not XML: " & ex.Message)
            End Try
            Dim rootName As String = request.DocumentElement.Name
            replyName = If(rootName.EndsWith("Request") AndAlso rootName.Length > 7, rootName.Substring(0, rootName.Length - 7), rootName) & "Response"
            requestId = FirstText(request, "RequestId")
            Select Case operation
                Case "GetDocument"
                    body = DocumentReply(request, note)
                Case "GetSystemTable"
                    Dim table As String = FirstText(request, "TableName")
                    Dim file As String = Path.Combine(Root, "SystemTables", table & ".xml")
                    If Not IsPlainName(table) OrElse Not IO.File.Exists(file) Then Throw New Refusal(UnknownTable, "unknown system table '" & table & "'")
                    ' The rows go straight under the root and before the header: XtraForm1's bank
                    ' table import reads the reply as a DataSet and takes Tables(0) as the table.
                    body = ReadBody(file, False)
                    headerLast = True
                    note = "SystemTables/" & table & ".xml"
                Case Else
                    Dim caseFolder As String = FindCase(request)
                    Dim file As String = Path.Combine(If(caseFolder = "", Root, caseFolder), operation & ".xml")
                    If Not IO.File.Exists(file) Then Throw New Refusal(NoData, "no data for " & operation)
                    body = ReadBody(file, True)
                    note = file.Substring(Root.Length + 1)
            End Select
            Return Reply(replyName, requestId, body, headerLast, "", "")
        Catch ex As Refusal
            note = "refused: " & ex.Id & " - " & ex.Message
            Return Reply(replyName, requestId, "", False, ex.Id, ex.Message)
        End Try
    End Function

    Private Function Reply(name As String, requestId As String, body As String, headerLast As Boolean, messageId As String, messageDesc As String) As String
        Dim header As String = "<ResponseHeader><RequestId>" & Escape(requestId) & "</RequestId>"
        If messageId <> "" Then header &= "<MessageId>" & messageId & "</MessageId><MessageDesc>" & Escape(messageDesc) & "</MessageDesc>"
        header &= "</ResponseHeader>"
        Return "<?xml version=""1.0"" encoding=""utf-8""?><" & name & ">" & If(headerLast, body & header, header & body) & "</" & name & ">"
    End Function

    ''' <summary>
    ''' The case folder that the request's CaseIdentification names, "" when the request names
    ''' no case. A folder is named like the program's CaseDisplayIdentifier ("1-10-1234-05-18",
    ''' "2-52-3-123-99", '_' also allowed), split the way CourtDocumentHub.BuildRequestHeaderXml
    ''' splits it, or after the plain CaseID the request may carry instead.
    ''' </summary>
    Private Function FindCase(request As XmlDocument) As String
        Dim found As XmlNodeList = request.GetElementsByTagName("CaseIdentification")
        If found.Count = 0 Then Return ""
        Dim ident As XmlElement = found(0)
        For Each folder As String In Directory.GetDirectories(Root)
            Dim name As String = Path.GetFileName(folder)
            If name = "SystemTables" Then Continue For
            If ident("CaseID") IsNot Nothing Then
                If Same(ident("CaseID"), name) Then Return folder
                Continue For
            End If
            Dim p() As String = name.Split("-"c, "_"c)
            If p.Length <> 5 Then Continue For
            Dim newId As XmlElement = ident("NewCaseIdentification")
            Dim oldId As XmlElement = ident("OldCaseIdentification")
            If newId IsNot Nothing AndAlso Val(p(0)) = 1 Then
                If Same(newId("NumeratorGroupID"), p(1)) AndAlso Same(newId("CaseNumber"), p(2)) AndAlso
                   Same(newId("CaseMonth"), p(3)) AndAlso Same(newId("CaseYear"), FullYear(p(4))) Then Return folder
            ElseIf oldId IsNot Nothing AndAlso Val(p(0)) <> 1 Then
                If Same(oldId("PreviousCourtID"), p(1)) AndAlso Same(oldId("PreviousCaseTypeID"), p(2)) AndAlso
                   Same(oldId("PreviousCaseNumber"), p(3)) AndAlso Same(oldId("PreviousCaseYear"), FullYear(p(4))) Then Return folder
            End If
        Next
        Dim parts = ident.SelectNodes(".//*[not(*)]").Cast(Of XmlNode)().Select(Function(n) n.InnerText.Trim())
        Throw New Refusal(UnknownCase, "unknown case " & String.Join("-", parts))
    End Function

    ' Two-digit years as BuildRequestHeaderXml writes them: 00-50 are 20xx, the rest 19xx.
    Private Shared Function FullYear(year As String) As String
        Dim n As Integer
        If year.Length = 4 OrElse Not Integer.TryParse(year, n) Then Return year
        Return CStr(If(n <= 50, 2000 + n, 1900 + n))
    End Function

    ' Numbers compare by value ("05" = "5"), anything else as written.
    Private Shared Function Same(element As XmlElement, value As String) As Boolean
        If element Is Nothing Then Return False
        Dim a As String = element.InnerText.Trim(), x As Long, y As Long
        If Long.TryParse(a, x) AndAlso Long.TryParse(value, y) Then Return x = y
        Return a = value
    End Function

    ''' <summary>
    ''' GetDocument: the file docs/&lt;DocumentID&gt;.&lt;ext&gt; of the named case (of any case
    ''' when the request names none), with the optional docs/&lt;DocumentID&gt;.meta.xml whose
    ''' elements describe it (DocumentDesc, DocumentType, IncludedDate, ...).
    ''' </summary>
    Private Function DocumentReply(request As XmlDocument, ByRef note As String) As String
        Dim id As String = FirstText(request, "DocumentID")
        If Not IsPlainName(id) Then Throw New Refusal(BadRequest, "no DocumentID in the request")
        Dim caseFolder As String = FindCase(request)
        Dim folders() As String = If(caseFolder = "", Directory.GetDirectories(Root), {caseFolder})
        Dim file As String = Nothing
        For Each folder As String In folders
            Dim docs As String = Path.Combine(folder, "docs")
            If Not Directory.Exists(docs) Then Continue For
            For Each candidate As String In Directory.GetFiles(docs, id & ".*")
                ' "77.meta.xml" has the name "77.meta", so only the document itself matches.
                If Path.GetFileNameWithoutExtension(candidate) = id Then file = candidate
            Next
            If file IsNot Nothing Then Exit For
        Next
        If file Is Nothing Then Throw New Refusal(UnknownDocument, "unknown document " & id)
        note = file.Substring(Root.Length + 1)

        Dim content As Byte() = IO.File.ReadAllBytes(file)
        Dim info As New FileInfo(file)
        Dim meta As String = Path.Combine(Path.GetDirectoryName(file), id & ".meta.xml")
        Dim given As New HashSet(Of String)
        Dim extra As String = ""
        If IO.File.Exists(meta) Then
            extra = ReadBody(meta, False)
            Dim check As New XmlDocument
            check.LoadXml("<r>" & extra & "</r>")
            For Each e As XmlNode In check.DocumentElement.ChildNodes
                given.Add(e.Name)
            Next
        End If
        ' Field order matters: SaveDocumentXmlToDatabase reads the first seven of these names after
        ' ResponseData, and SaveDocumentFromXmlStream needs DocumentID and DocumentExtension before
        ' DocumentContent.
        Dim sb As New StringBuilder
        sb.Append("<ResponseData><Document><DocumentID>").Append(Escape(id)).Append("</DocumentID>")
        sb.Append(extra)
        If Not given.Contains("DocumentDesc") Then sb.Append("<DocumentDesc>").Append(Escape(info.Name)).Append("</DocumentDesc>")
        If Not given.Contains("IncludedDate") Then sb.Append("<IncludedDate>").Append(info.LastWriteTime.ToString("yyyy-MM-ddTHH:mm:ss")).Append("</IncludedDate>")
        If Not given.Contains("FileURL") Then sb.Append("<FileURL></FileURL>")
        If Not given.Contains("isAttachment") Then sb.Append("<isAttachment>false</isAttachment>")
        If Not given.Contains("AttachmentOrdinalNumber") Then sb.Append("<AttachmentOrdinalNumber>0</AttachmentOrdinalNumber>")
        ' SaveDocumentFilesFromXml reads the file from the fourth child of the envelope's
        ' grandchild: DocumentEnvelope/*[1]/*[1]/*[4].
        sb.Append("<DocumentEnvelope><Message><Envelope>")
        sb.Append("<DocumentOrdinal>1</DocumentOrdinal>")
        sb.Append("<DocumentSize>").Append(content.Length).Append("</DocumentSize>")
        Using sha As SHA256 = SHA256.Create()
            sb.Append("<DocumentHash>").Append(BitConverter.ToString(sha.ComputeHash(content)).Replace("-", "")).Append("</DocumentHash>")
        End Using
        sb.Append("<DocumentFile><DocumentOriginName>").Append(Escape(info.Name)).Append("</DocumentOriginName>")
        sb.Append("<DocumentExtension>").Append(Escape(info.Extension.TrimStart("."c))).Append("</DocumentExtension>")
        sb.Append("<DocumentCreationDate>").Append(info.LastWriteTime.ToString("yyyy-MM-ddTHH:mm:ss")).Append("</DocumentCreationDate>")
        sb.Append("<DocumentContent>").Append(Convert.ToBase64String(content)).Append("</DocumentContent></DocumentFile>")
        sb.Append("</Envelope></Message></DocumentEnvelope></Document></ResponseData>")
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' A data file's elements, checked to be well-formed (an ill-formed file is a fault, not a
    ''' reply). With wrap, they go inside ResponseData unless the file is one ResponseData element.
    ''' </summary>
    Private Function ReadBody(file As String, wrap As Boolean) As String
        Dim text As String = Regex.Replace(IO.File.ReadAllText(file), "^\s*<\?xml[^>]*\?>", "")
        Dim check As New XmlDocument
        Try
            check.LoadXml("<r>" & text & "</r>")
        Catch ex As XmlException
            Throw New InvalidDataException(file & " is not well-formed XML: " & ex.Message)
        End Try
        Dim elements = check.DocumentElement.SelectNodes("*")
        If Not wrap OrElse (elements.Count = 1 AndAlso elements(0).Name = "ResponseData") Then Return text
        Return "<ResponseData>" & text & "</ResponseData>"
    End Function

    Private Shared Function FirstText(doc As XmlDocument, name As String) As String
        Dim found As XmlNodeList = doc.GetElementsByTagName(name)
        Return If(found.Count = 0, "", found(0).InnerText.Trim())
    End Function

    Private Shared Function IsPlainName(name As String) As Boolean
        Return Regex.IsMatch(name, "^[\w\-]+$")
    End Function

    Private Shared Function Escape(text As String) As String
        Return Security.SecurityElement.Escape(text)
    End Function
End Class
