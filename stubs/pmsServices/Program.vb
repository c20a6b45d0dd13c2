' Stand-in for the three outside services the library calls (not to be had here), on one small
' web server on 127.0.0.1:
' - the mail service (POST .../sendmail, a multipart form with licno, email, Subject, Content and
'   an optional File): writes the message to mail-N.txt in the outbox folder and the attachment
'   beside it; a message without an email address is refused (400);
' - the SMS/OTP SOAP service (POST .../pmsWebService.asmx, methods asWSSendClientSMS_NEW and
'   asGetOTP): records the call's parameters in sms-N.txt or otp-N.txt and answers "OK";
' - the cloud file server (GET /DB/PMSCLOUD/<registration>/<file>): serves the file from the files
'   folder with its Content-Length, 404 when it is missing.
' Usage: pmsServices.exe PORT OUTBOX_FOLDER FILES_FOLDER. It stops when its standard input closes.
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Xml

Module Program
    Private outbox As String
    Private files As String
    Private count As Integer

    Function Main(ByVal args As String()) As Integer
        outbox = args(1)
        files = args(2)
        Directory.CreateDirectory(outbox)
        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://127.0.0.1:" & args(0) & "/")
        listener.Start()
        Console.WriteLine("listening")
        Dim worker As New Threading.Thread(Sub()
                                               While listener.IsListening
                                                   Try
                                                       Handle(listener.GetContext())
                                                   Catch ex As Exception
                                                   End Try
                                               End While
                                           End Sub) With {.IsBackground = True}
        worker.Start()
        Console.In.ReadToEnd()
        listener.Stop()
        Return 0
    End Function

    Private Function NextName(ByVal kind As String) As String
        Return Path.Combine(outbox, kind & "-" & Threading.Interlocked.Increment(count) & ".txt")
    End Function

    Private Sub Answer(ByVal ctx As HttpListenerContext, ByVal status As Integer, ByVal body As String, Optional ByVal type As String = "text/plain")
        Dim bytes() As Byte = Encoding.UTF8.GetBytes(body)
        ctx.Response.StatusCode = status
        ctx.Response.ContentType = type
        ctx.Response.ContentLength64 = bytes.Length
        ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
        ctx.Response.Close()
    End Sub

    Private Sub Handle(ByVal ctx As HttpListenerContext)
        Dim url As String = ctx.Request.Url.AbsolutePath
        If ctx.Request.HttpMethod = "GET" AndAlso url.StartsWith("/DB/PMSCLOUD/") Then
            Dim file As String = Path.Combine(files, Uri.UnescapeDataString(url.TrimStart("/"c)))
            If Not IO.File.Exists(file) Then
                Answer(ctx, 404, "not found")
                Return
            End If
            Dim bytes() As Byte = IO.File.ReadAllBytes(file)
            ctx.Response.ContentType = "application/octet-stream"
            ctx.Response.ContentLength64 = bytes.Length
            ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
            ctx.Response.Close()
            Return
        End If
        Dim body() As Byte
        Using ms As New MemoryStream()
            ctx.Request.InputStream.CopyTo(ms)
            body = ms.ToArray()
        End Using
        If url.EndsWith("/sendmail") Then
            Mail(ctx, body)
        ElseIf url.EndsWith(".asmx") Then
            Soap(ctx, body)
        Else
            Answer(ctx, 404, "not found")
        End If
    End Sub

    ' The parts of a multipart/form-data body: field name to text, and the file part.
    Private Sub Mail(ByVal ctx As HttpListenerContext, ByVal body() As Byte)
        Dim boundary As String = "--" & ctx.Request.ContentType.Split(New String() {"boundary="}, StringSplitOptions.None)(1).Trim(""""c)
        Dim text As String = Encoding.GetEncoding(28591).GetString(body)
        Dim fields As New Dictionary(Of String, String)
        Dim fileName As String = Nothing, fileData As String = Nothing
        For Each part As String In text.Split(New String() {boundary}, StringSplitOptions.None)
            Dim split As Integer = part.IndexOf(vbCrLf & vbCrLf)
            If split < 0 Then Continue For
            Dim head As String = part.Substring(0, split)
            Dim value As String = part.Substring(split + 4)
            If value.EndsWith(vbCrLf) Then value = value.Substring(0, value.Length - 2)
            Dim name As String = RegularExpressions.Regex.Match(head, "name=""?([^"";\r\n]+)").Groups(1).Value
            Dim fname As RegularExpressions.Match = RegularExpressions.Regex.Match(head, "filename=""?([^"";\r\n]+)")
            If fname.Success Then
                fileName = Path.GetFileName(fname.Groups(1).Value)
                fileData = value
            Else
                fields(name) = Encoding.UTF8.GetString(Encoding.GetEncoding(28591).GetBytes(value))
            End If
        Next
        Dim email As String = Nothing
        If Not fields.TryGetValue("email", email) OrElse email = "" Then
            Answer(ctx, 400, "email missing")
            Return
        End If
        Dim lines As New StringBuilder()
        For Each k In {"licno", "email", "Subject", "Content"}
            lines.AppendLine(k & ": " & If(fields.ContainsKey(k), fields(k), ""))
        Next
        If fileName IsNot Nothing Then
            lines.AppendLine("File: " & fileName)
            File.WriteAllBytes(Path.Combine(outbox, fileName), Encoding.GetEncoding(28591).GetBytes(fileData))
        End If
        File.WriteAllText(NextName("mail"), lines.ToString())
        Answer(ctx, 200, "OK")
    End Sub

    ' A SOAP call: the method element's children are recorded, the answer is "OK".
    Private Sub Soap(ByVal ctx As HttpListenerContext, ByVal body() As Byte)
        Dim doc As New XmlDocument()
        doc.LoadXml(Encoding.UTF8.GetString(body))
        Dim method As XmlNode = doc.DocumentElement.GetElementsByTagName("Body", "http://schemas.xmlsoap.org/soap/envelope/")(0).FirstChild
        Dim lines As New StringBuilder()
        For Each p As XmlNode In method.ChildNodes
            lines.AppendLine(p.LocalName & ": " & p.InnerText)
        Next
        File.WriteAllText(NextName(If(method.LocalName = "asGetOTP", "otp", "sms")), lines.ToString())
        Answer(ctx, 200, "<?xml version=""1.0"" encoding=""utf-8""?><soap:Envelope xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/""><soap:Body><" & method.LocalName & "Response xmlns=""" & method.NamespaceURI & """><" & method.LocalName & "Result>OK</" & method.LocalName & "Result></" & method.LocalName & "Response></soap:Body></soap:Envelope>", "text/xml; charset=utf-8")
    End Sub
End Module
