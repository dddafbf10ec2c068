' Stand-in for the court's SOAP web services (the *SI.asmx services called by the proxies under
' src/CalleRa/<Service>/). Written from those proxies and the program's reply parsers: an
' HttpListener on 127.0.0.1 that takes SOAP 1.1 document/literal calls exactly as the proxies send
' them and answers each one from a data folder (see CourtData.vb and README.md).
' Usage: mono CourtServices.exe DATA_FOLDER [PORT]   (PORT defaults to 8731)
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Threading
Imports System.Xml

Module Program
    Const SoapNs As String = "http://schemas.xmlsoap.org/soap/envelope/"
    Const ServiceNs As String = "http://tempuri.org/"
    Public Const BasePath As String = "/NGCS.SoftwareCompaniesInterfaces.SI/"

    ' The operations of each service as they appear on the wire (the SOAP body element; the
    ' proxy's CreatePowerOfAttorney is sent as SubmitPowerOfAttorney), by the service's file name.
    ' The file names are matched without regard to case: the program's URLs spell some "Si".
    ReadOnly Services As New Dictionary(Of String, String())(StringComparer.OrdinalIgnoreCase) From {
        {"CaseSI.asmx", {"CreateCase"}},
        {"CasePartiesSI.asmx", {"GetCaseParties"}},
        {"CaseSubmissionSI.asmx", {"GetCaseSubmission", "SubmitDocInSubmissionTask"}},
        {"DecisionSI.asmx", {"GetDecisionList", "GetProcessList"}},
        {"DocumentSI.asmx", {"GetDocument"}},
        {"FinancialSI.asmx", {"CalcMotionFee", "CalcOpenCaseFee"}},
        {"MeetingSI.asmx", {"GetSittingsByCaseID"}},
        {"MotionSI.asmx", {"CreateNewMotion"}},
        {"OptionalSubmissionsSI.asmx", {"GetOptionalSubmissions", "CreateOptionalSubmissions"}},
        {"PleasListSI.asmx", {"GetPleaList"}},
        {"PowerOfAttorneySI.asmx", {"SubmitPowerOfAttorney", "CreatePowerOfAttorneyForBatch"}},
        {"ProtocolListSI.asmx", {"GetProtocolList"}},
        {"SystemTableSI.asmx", {"GetSystemTable"}}}

    Private Data As CourtData

    Function Main(args() As String) As Integer
        If args.Length < 1 OrElse Not Directory.Exists(args(0)) Then
            Console.Error.WriteLine("usage: mono CourtServices.exe DATA_FOLDER [PORT]")
            Return 2
        End If
        Dim port As Integer = If(args.Length > 1, CInt(args(1)), 8731)
        Data = New CourtData(args(0))
        Dim listener As New HttpListener
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        listener.Start()
        Console.WriteLine("CourtServices listening on http://127.0.0.1:" & port & BasePath & " (data: " & Path.GetFullPath(args(0)) & ")")
        Do
            Dim context As HttpListenerContext = listener.GetContext()
            ThreadPool.QueueUserWorkItem(Sub() Serve(context))
        Loop
    End Function

    Private Sub Serve(context As HttpListenerContext)
        Dim status As Integer = 200
        Dim answer As Byte()
        Dim note As String = ""
        Try
            Dim service As String = context.Request.Url.AbsolutePath
            Dim operations() As String = Nothing
            If Not service.StartsWith(BasePath, StringComparison.OrdinalIgnoreCase) OrElse
               Not Services.TryGetValue(service.Substring(BasePath.Length), operations) Then
                Throw New InvalidOperationException("no service at " & service)
            End If
            If context.Request.HttpMethod <> "POST" Then Throw New InvalidOperationException("only SOAP POST is served")
            Dim received As New XmlDocument
            received.Load(context.Request.InputStream)
            Dim ns As New XmlNamespaceManager(received.NameTable)
            ns.AddNamespace("s", SoapNs)
            Dim request As XmlElement = received.SelectSingleNode("/s:Envelope/s:Body/*", ns)
            If request Is Nothing OrElse request.NamespaceURI <> ServiceNs OrElse Array.IndexOf(operations, request.LocalName) < 0 Then
                Throw New InvalidOperationException("unknown operation for " & service)
            End If
            Dim action As String = (context.Request.Headers("SOAPAction") & "").Trim(""""c)
            If action <> ServiceNs & request.LocalName Then Throw New InvalidOperationException("SOAPAction '" & action & "' does not match " & request.LocalName)
            ' Every operation's first part is the request XML text (message, request, requestXML...).
            Dim message As XmlNode = request.SelectSingleNode("*")
            Dim reply As String = Data.Answer(request.LocalName, If(message Is Nothing, "", message.InnerText), note)
            answer = Envelope(request.LocalName, reply, False)
            note = request.LocalName & " " & note
        Catch ex As Exception
            status = 500
            answer = Envelope("", ex.Message, True)
            note = "fault: " & ex.Message
        End Try
        Console.WriteLine(note)
        Try
            context.Response.StatusCode = status
            context.Response.ContentType = "text/xml; charset=utf-8"
            context.Response.ContentLength64 = answer.Length
            context.Response.OutputStream.Write(answer, 0, answer.Length)
            context.Response.Close()
        Catch ex As Exception
            Console.WriteLine("reply not sent: " & ex.Message)
        End Try
    End Sub

    ' The wrapped literal reply <OpResponse xmlns="http://tempuri.org/"><OpResult>text</OpResult>,
    ' or a SOAP 1.1 fault, which the proxies raise as an exception.
    Private Function Envelope(operation As String, text As String, isFault As Boolean) As Byte()
        Dim buffer As New MemoryStream
        Dim settings As New XmlWriterSettings With {.Encoding = New UTF8Encoding(False), .NewLineHandling = NewLineHandling.Entitize}
        Using w As XmlWriter = XmlWriter.Create(buffer, settings)
            w.WriteStartDocument()
            w.WriteStartElement("soap", "Envelope", SoapNs)
            w.WriteAttributeString("xmlns", "xsi", Nothing, "http://www.w3.org/2001/XMLSchema-instance")
            w.WriteAttributeString("xmlns", "xsd", Nothing, "http://www.w3.org/2001/XMLSchema")
            w.WriteStartElement("Body", SoapNs)
            If isFault Then
                w.WriteStartElement("Fault", SoapNs)
                w.WriteElementString("faultcode", "", "soap:Server")
                w.WriteElementString("faultstring", "", text)
            Else
                w.WriteStartElement(operation & "Response", ServiceNs)
                w.WriteElementString(operation & "Result", ServiceNs, text)
            End If
            w.WriteEndDocument()
        End Using
        Return buffer.ToArray()
    End Function
End Module
