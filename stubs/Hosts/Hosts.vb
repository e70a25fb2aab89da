' Stand-in for two outside services, on this machine only:
' - http://127.0.0.1:8081/ : the paid online-report upload service. The subscription is not paid here, so every
'   upload is refused with the service's answer "Expired"; the request's fields are logged to upload.log.
' - http://127.0.0.1:8082/ : the SMS gateway. Each request's number (to), sender and text are appended to sms.log.
' Usage: Hosts.exe [log folder]
Module Hosts

    Sub Main(ByVal args As String())
        Dim folder As String = If(args.Length > 0, args(0), ".")
        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://127.0.0.1:8081/")
        listener.Prefixes.Add("http://127.0.0.1:8082/")
        listener.Start()
        Do
            Dim context As HttpListenerContext = listener.GetContext()
            Dim fields As Specialized.NameValueCollection = HttpUtility.ParseQueryString(context.Request.Url.Query)
            Using reader As New StreamReader(context.Request.InputStream)
                Dim body As String = reader.ReadToEnd()
                If body <> "" Then fields.Add(HttpUtility.ParseQueryString(body))
            End Using
            Dim answer As String
            If context.Request.Url.Port = 8081 Then
                File.AppendAllText(Path.Combine(folder, "upload.log"), fields("lid") & vbTab & fields("fname") & vbTab & Len(fields("fct")) & vbLf)
                answer = "Expired"
            Else
                File.AppendAllText(Path.Combine(folder, "sms.log"), fields("to") & vbTab & fields("sender") & vbTab & fields("text") & vbLf)
                answer = "OK"
            End If
            Dim bytes As Byte() = Encoding.UTF8.GetBytes(answer)
            context.Response.OutputStream.Write(bytes, 0, bytes.Length)
            context.Response.Close()
        Loop
    End Sub

End Module
