' Stand-in for the Telrotix kiosk SOAP service (kioskservice.asmx) that the client's com.telrotix and
' net.telrotix KioskService proxies call: SOAP 1.1, document/literal wrapped, namespace http://tempuri.org/.
' FotoTokInstall is a licence activation and always refuses (0).
Public Class KioskService
    Private Const ServiceNamespace As String = "http://tempuri.org/"
    Private Const SoapNamespace As String = "http://schemas.xmlsoap.org/soap/envelope/"
    Private urls As String()
    Private serverAddress As String
    Private updateRequests As New Dictionary(Of String, Integer)
    Private toolData As New DataTable("VNCToolData")
    Private dataLock As New Object

    Public Sub New(ByVal kioskUrls As String(), ByVal chatAddress As String)
        urls = kioskUrls
        serverAddress = chatAddress
        toolData.Columns.Add("HdKey", GetType(String))
        toolData.Columns.Add("Company", GetType(String))
        toolData.Columns.Add("Place", GetType(String))
    End Sub

    Public Sub start()
        For Each url As String In urls
            Dim listener As New HttpListener()
            listener.Prefixes.Add(New Uri(url).GetLeftPart(UriPartial.Authority) & "/")
            listener.Start()
            Log("kiosk service listening on " & url)
            Dim worker As New Thread(AddressOf listen)
            worker.IsBackground = True
            worker.Start(listener)
        Next
    End Sub

    Private Sub listen(ByVal state As Object)
        Dim listener As HttpListener = state
        Do
            ThreadPool.QueueUserWorkItem(AddressOf answer, listener.GetContext())
        Loop
    End Sub

    Private Sub answer(ByVal state As Object)
        Dim context As HttpListenerContext = state
        Dim request As HttpListenerRequest = context.Request
        Try
            If request.HttpMethod = "GET" AndAlso request.Url.AbsolutePath = "/banner" Then
                reply(context, 200, "text/html; charset=utf-8", "<html><body style=""margin:0;font-family:sans-serif""><b>Telrotix</b> photo services</body></html>")
            ElseIf request.HttpMethod = "POST" AndAlso Array.Exists(urls, Function(u) String.Equals(New Uri(u).AbsolutePath, request.Url.AbsolutePath, StringComparison.OrdinalIgnoreCase)) Then
                Dim doc As New XmlDocument()
                doc.Load(request.InputStream)
                Dim ns As New XmlNamespaceManager(doc.NameTable)
                ns.AddNamespace("soap", SoapNamespace)
                Dim operation As XmlElement = doc.SelectSingleNode("/soap:Envelope/soap:Body/*", ns)
                Dim result As String = invoke(operation)
                reply(context, 200, "text/xml; charset=utf-8", envelope("<" & operation.LocalName & "Response xmlns=""" & ServiceNamespace & """><" &
                      operation.LocalName & "Result>" & Security.SecurityElement.Escape(result) & "</" & operation.LocalName & "Result></" & operation.LocalName & "Response>"))
            Else
                reply(context, 404, "text/plain", "not found")
            End If
        Catch ex As Exception
            Log("kiosk fault: " & ex.Message)
            reply(context, 500, "text/xml; charset=utf-8", envelope("<soap:Fault><faultcode>soap:Server</faultcode><faultstring>" & Security.SecurityElement.Escape(ex.Message) & "</faultstring></soap:Fault>"))
        End Try
    End Sub

    ''' <summary>
    ''' Runs one operation and returns its result as text.
    ''' </summary>
    Private Function invoke(ByVal operation As XmlElement) As String
        If operation Is Nothing OrElse operation.NamespaceURI <> ServiceNamespace Then Throw New ArgumentException("no operation of " & ServiceNamespace & " in the request")
        Dim answerText As String
        SyncLock dataLock
            Select Case operation.LocalName
                Case "GetServerIP"
                    answerText = serverAddress
                Case "FotoTokInstall"
                    answerText = "0"
                Case "FotoTokUpdates"
                    ' How many times this HdKey has asked.
                    Dim hdKey As String = parameter(operation, "HdKey")
                    Dim count As Integer = 0
                    updateRequests.TryGetValue(hdKey, count)
                    updateRequests(hdKey) = count + 1
                    answerText = (count + 1).ToString()
                Case "VNCToolData"
                    ' Records the call; answers how many rows that company has.
                    Dim company As String = parameter(operation, "Company")
                    toolData.Rows.Add(parameter(operation, "HdKey"), company, parameter(operation, "Place"))
                    Dim count As Integer = 0
                    For Each row As DataRow In toolData.Rows
                        If String.Equals(row("Company"), company) Then count += 1
                    Next
                    answerText = count.ToString()
                Case Else
                    Throw New ArgumentException("unknown operation " & operation.LocalName)
            End Select
        End SyncLock
        Log("kiosk " & operation.LocalName & " -> " & answerText)
        Return answerText
    End Function

    Private Function parameter(ByVal operation As XmlElement, ByVal name As String) As String
        For Each node As XmlNode In operation.ChildNodes
            If node.LocalName = name Then Return node.InnerText
        Next
        Return ""
    End Function

    Private Function envelope(ByVal body As String) As String
        Return "<?xml version=""1.0"" encoding=""utf-8""?><soap:Envelope xmlns:soap=""" & SoapNamespace &
               """ xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema""><soap:Body>" &
               body & "</soap:Body></soap:Envelope>"
    End Function

    Private Sub reply(ByVal context As HttpListenerContext, ByVal status As Integer, ByVal contentType As String, ByVal content As String)
        Dim bytes As Byte() = Text.Encoding.UTF8.GetBytes(content)
        context.Response.StatusCode = status
        context.Response.ContentType = contentType
        context.Response.ContentLength64 = bytes.Length
        context.Response.OutputStream.Write(bytes, 0, bytes.Length)
        context.Response.Close()
    End Sub
End Class
