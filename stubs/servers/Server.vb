' Stand-in for the outside servers that the kiosk modules and the tray program call: one HTTP listener on
' 127.0.0.1 that hands each request to the back ends below (one file each), which answer from small
' in-memory stores seeded from the data files in data/. It is not any of the real services.
Imports System.Reflection
Imports System.Threading

Namespace StandIn
    ''' <summary>One outside service. Handle answers a request that is this service's and returns True.</summary>
    Public Interface IBackend
        Function Handle(ctx As HttpListenerContext, body As String) As Boolean
    End Interface

    Public Class Server
        Private ReadOnly Listener As New HttpListener
        Private ReadOnly Backends As New List(Of IBackend)

        ''' <summary>Starts listening on http://127.0.0.1:port/ with every back end of this assembly, and on
        ''' https://host/ (port 443, as the callers' URLs name none) for each of httpsHosts (names that resolve to
        ''' 127.0.0.1); Mono takes that certificate from ~/.config/.mono/httplistener/443.cer and .pvk.</summary>
        Public Shared Function Start(port As Integer, Optional httpsHosts As String = "") As Server
            Dim s As New Server
            For Each t In Assembly.GetExecutingAssembly().GetTypes()
                If GetType(IBackend).IsAssignableFrom(t) AndAlso t.IsClass AndAlso Not t.IsAbstract Then
                    s.Backends.Add(CType(Activator.CreateInstance(t), IBackend))
                End If
            Next
            s.Listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
            For Each h In httpsHosts.Split({","c}, StringSplitOptions.RemoveEmptyEntries)
                s.Listener.Prefixes.Add("https://" & h & ":443/")
            Next
            s.Listener.Start()
            Dim th As New Thread(AddressOf s.Serve) With {.IsBackground = True}
            th.Start()
            Return s
        End Function

        Public Sub [Stop]()
            Listener.Stop()
        End Sub

        Private Sub Serve()
            While Listener.IsListening
                Dim ctx As HttpListenerContext
                Try
                    ctx = Listener.GetContext()
                Catch ex As Exception
                    Return
                End Try
                ThreadPool.QueueUserWorkItem(Sub() Answer(ctx))
            End While
        End Sub

        Private Sub Answer(ctx As HttpListenerContext)
            Dim body = ""
            Try
                Using r As New StreamReader(ctx.Request.InputStream, Text.Encoding.UTF8)
                    body = r.ReadToEnd()
                End Using
                For Each b In Backends
                    SyncLock b
                        If b.Handle(ctx, body) Then Return
                    End SyncLock
                Next
                Http.Reply(ctx, "no such route", "text/plain", 404)
            Catch ex As Exception
                ' A request a back end can't fill gets the service's error: a SOAP fault to a SOAP call (the clients
                ' report its text), else an HTTP error with the text.
                Try
                    If body.Contains("Envelope") Then
                        Http.Reply(ctx, Http.Soap(<s:Fault xmlns:s="http://schemas.xmlsoap.org/soap/envelope/"><faultcode>s:Server</faultcode><faultstring><%= ex.Message %></faultstring></s:Fault>.ToString()), status:=500)
                    Else
                        Http.Reply(ctx, ex.Message, "text/plain", 500)
                    End If
                Catch
                End Try
            End Try
        End Sub

        ''' <summary>StandInServers.exe [--port N] [--https-hosts a,b]: serves until Enter is pressed or the process is ended.</summary>
        Public Shared Sub Main(args As String())
            Dim port = 8765
            Dim i = Array.IndexOf(args, "--port")
            If i >= 0 Then port = CInt(args(i + 1))
            Dim h = Array.IndexOf(args, "--https-hosts")
            Start(port, If(h >= 0, args(h + 1), ""))
            Console.WriteLine("stand-in servers on http://127.0.0.1:" & port & "/")
            Thread.Sleep(Timeout.Infinite)
        End Sub
    End Class

    Public Module Http
        Public Sub Reply(ctx As HttpListenerContext, text As String, Optional contentType As String = "text/xml; charset=utf-8", Optional status As Integer = 200)
            Reply(ctx, System.Text.Encoding.UTF8.GetBytes(text), contentType, status)
        End Sub

        Public Sub Reply(ctx As HttpListenerContext, bytes As Byte(), contentType As String, Optional status As Integer = 200)
            ctx.Response.StatusCode = status
            ctx.Response.ContentType = contentType
            ctx.Response.ContentLength64 = bytes.Length
            ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
            ctx.Response.Close()
        End Sub

        ''' <summary>A SOAP 1.1 envelope around the body's inner XML.</summary>
        Public Function Soap(bodyXml As String) As String
            Return "<s:Envelope xmlns:s=""http://schemas.xmlsoap.org/soap/envelope/""><s:Body>" & bodyXml & "</s:Body></s:Envelope>"
        End Function

        ''' <summary>The SOAP body's first element of a request, or Nothing.</summary>
        Public Function SoapOperation(body As String) As XElement
            If Not body.TrimStart().StartsWith("<") Then Return Nothing
            Dim doc = XDocument.Parse(body)
            Dim b = doc.Descendants().FirstOrDefault(Function(e) e.Name.LocalName = "Body")
            Return b?.Elements().FirstOrDefault()
        End Function

        ''' <summary>Today in the Persian calendar, "yyyy/MM/dd".</summary>
        Public Function PersianToday() As String
            Return DayText(Date.Today, "yyyy/MM/dd")
        End Function

        ''' <summary>A day in the form given, its yyyy, MM and dd filled in from the Persian calendar, or the Gregorian one.</summary>
        Public Function DayText(day As Date, format As String, Optional gregorian As Boolean = False) As String
            Dim c As Globalization.Calendar = New Globalization.PersianCalendar
            If gregorian Then c = New Globalization.GregorianCalendar
            Return format.Replace("yyyy", c.GetYear(day).ToString("0000")).Replace("MM", c.GetMonth(day).ToString("00")).Replace("dd", c.GetDayOfMonth(day).ToString("00"))
        End Function

        ''' <summary>A seed file of data/, each "{+N:form}" in its attribute values (form as DayText's, ":gregorian" after it for
        ''' that calendar) made the date N days after today, the day the server starts: seeded records lie where the kiosk asks.</summary>
        Public Function Seed(name As String) As XElement
            Dim x = XElement.Load(DataFile(name))
            For Each a In x.DescendantsAndSelf().Attributes().ToList()
                a.Value = Text.RegularExpressions.Regex.Replace(a.Value, "\{([+-]\d+):([^:}]+)(:gregorian)?\}",
                    Function(m) DayText(Date.Today.AddDays(Integer.Parse(m.Groups(1).Value)), m.Groups(2).Value, m.Groups(3).Success))
            Next
            Return x
        End Function

        ''' <summary>A seed file of data/ beside the server's assembly (where it was loaded from, as a test runner shadow-copies it).</summary>
        Public Function DataFile(name As String) As String
            Return Path.Combine(Path.GetDirectoryName(New Uri(GetType(Http).Assembly.CodeBase).LocalPath), "data", name)
        End Function
    End Module
End Namespace
