' Stand-in for the maker's decode and authorisation web service (PelvirioWebData.asmx), which
' 003_ObvoVia's SOAP client PelvirioWebData calls. It answers SOAP 1.1 document/literal wrapped
' requests on localhost from decodes.csv beside this program (operation, arguments joined by |,
' result); what the table lacks comes back empty, or false for TrackTelMeFareFinder. The licence
' checks isPCCAuthorised and isPCCAuthorisedWithResponse always refuse.
' Run: mono PelvirioWebDataService.exe [address]; it serves until the process is stopped.
Imports System.Net
Imports System.Security
Imports System.Xml

Public Module PelvirioWebDataService
    Public Const DefaultAddress As String = "http://localhost:8731/PelvirioWebData.asmx"
    Private Const SoapNs As String = "http://schemas.xmlsoap.org/soap/envelope/"
    Private table As Dictionary(Of String, String)

    Public Sub Main(ByVal args() As String)
        Dim listener As HttpListener = Start(If(args.Length > 0, args(0), DefaultAddress))
        Console.WriteLine("Listening on " & listener.Prefixes.First())
        Serve(listener)
    End Sub

    ''' <summary>
    ''' Opens a listener on localhost at the address's port and path.
    ''' </summary>
    Public Function Start(ByVal address As String) As HttpListener
        Dim uri As New Uri(address)
        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://localhost:" & uri.Port & uri.AbsolutePath.TrimEnd("/"c) & "/")
        listener.Start()
        Return listener
    End Function

    ''' <summary>
    ''' Answers requests one by one until the listener is stopped (Stop: Mono's Close leaves
    ''' IsListening true).
    ''' </summary>
    Public Sub Serve(ByVal listener As HttpListener)
        Do While listener.IsListening
            Dim context As HttpListenerContext
            Try
                context = listener.GetContext()
            Catch ex As Exception When Not listener.IsListening
                Exit Do
            End Try
            Using response As HttpListenerResponse = context.Response
                Dim body As Byte() = Text.Encoding.UTF8.GetBytes(Answer(context.Request.InputStream, response))
                response.ContentType = "text/xml; charset=utf-8"
                response.OutputStream.Write(body, 0, body.Length)
            End Using
        Loop
    End Sub

    ''' <summary>
    ''' The response envelope for one request envelope; a request it cannot read gets a SOAP fault.
    ''' </summary>
    Private Function Answer(ByVal request As IO.Stream, ByVal response As HttpListenerResponse) As String
        Dim inner As String
        Try
            Dim doc As New XmlDocument()
            doc.Load(request)
            Dim operation As XmlElement = doc.GetElementsByTagName("Body", SoapNs)(0).ChildNodes.OfType(Of XmlElement)().First()
            Dim op As String = operation.LocalName
            ' The in/out values of GetFlightClassAndCabinName come back; every other operation returns {Op}Result.
            Dim names As String() = If(op = "GetFlightClassAndCabinName", {"flightClassName", "cabinName"}, {op & "Result"})
            Dim args As String = String.Join("|", operation.ChildNodes.OfType(Of XmlElement)().Where(Function(e) Not names.Contains(e.LocalName)).Select(Function(e) e.InnerText))
            Dim result As String = Nothing
            If op = "isPCCAuthorised" OrElse op = "isPCCAuthorisedWithResponse" Then
                result = "Not authorised: " & args
            ElseIf Not Decodes().TryGetValue(op & "," & args, result) Then
                result = If(op = "TrackTelMeFareFinder", "false", String.Join("|", names.Select(Function(n) String.Empty)))
            End If
            Dim values As String() = result.Split("|"c)
            inner = "<" & op & "Response xmlns=""" & operation.NamespaceURI & """>" &
                String.Concat(names.Select(Function(n, i) "<" & n & ">" & SecurityElement.Escape(values(i)) & "</" & n & ">")) &
                "</" & op & "Response>"
        Catch ex As Exception
            response.StatusCode = 500
            inner = "<soap:Fault><faultcode>soap:Client</faultcode><faultstring>" & SecurityElement.Escape(ex.Message) & "</faultstring></soap:Fault>"
        End Try
        Return "<?xml version=""1.0"" encoding=""utf-8""?><soap:Envelope xmlns:soap=""" & SoapNs & """><soap:Body>" & inner & "</soap:Body></soap:Envelope>"
    End Function

    ''' <summary>
    ''' decodes.csv beside this program, keyed by "operation,arguments".
    ''' </summary>
    Private Function Decodes() As Dictionary(Of String, String)
        If table Is Nothing Then
            Dim dataFile As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "decodes.csv")
            table = IO.File.ReadAllLines(dataFile).Skip(1).Select(Function(line) line.Split({","c}, 3)).ToDictionary(Function(f) f(0) & "," & f(1), Function(f) f(2))
        End If
        Return table
    End Function
End Module
