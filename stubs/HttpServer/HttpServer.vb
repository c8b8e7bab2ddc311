' Stand-in for the HTTP upload server that HttpServerFileUpload uploads to, which can't be had
' here: mono HttpServer.exe <folder> [port] serves that folder on localhost until stopped.
'   HEAD or GET /<path>            the file's length (GET sends its bytes too); 404 when absent
'   GET /:filedelete:?<path>       deletes the file
'   POST /:helper:                 "Filename=<URL-encoded path>&Append=<0|1>&Contents=<bytes>"
'                                  writes (0) or appends (1) the bytes
Module HttpServer
   Sub Main(ByVal args As String())
      Dim folder As String = args(0)
      Dim port As String = If(args.Length > 1, args(1), "51000")
      Dim listener As New HttpListener()
      listener.Prefixes.Add("http://localhost:" & port & "/")
      listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
      listener.Start()
      Console.WriteLine("Serving " & folder & " on http://localhost:" & port & "/")
      Do
         Dim context As HttpListenerContext = listener.GetContext()
         Dim request As HttpListenerRequest = context.Request
         Dim response As HttpListenerResponse = context.Response
         Dim body As New MemoryStream()
         request.InputStream.CopyTo(body)
         Dim name As String = Uri.UnescapeDataString(request.Url.AbsolutePath.Substring(1))
         Console.WriteLine(request.HttpMethod & " " & request.Url.PathAndQuery & " " & body.Length)
         Try
            If name = ":filedelete:" Then
               File.Delete(Path.Combine(folder, Uri.UnescapeDataString(request.Url.Query.Substring(1))))
            ElseIf name = ":helper:" Then
               Receive(folder, body.ToArray())
            ElseIf File.Exists(Path.Combine(folder, name)) Then
               Dim contents As Byte() = File.ReadAllBytes(Path.Combine(folder, name))
               response.ContentLength64 = contents.Length
               If request.HttpMethod = "GET" Then response.OutputStream.Write(contents, 0, contents.Length)
            Else
               response.StatusCode = 404
            End If
         Catch ex As Exception
            Console.WriteLine(ex.Message)
            response.StatusCode = 500
         End Try
         response.Close()
      Loop
   End Sub

   ' Writes or appends the bytes after "&Contents=" to the file that the fields before it name.
   Private Sub Receive(ByVal folder As String, ByVal body As Byte())
      Dim text As String = System.Text.Encoding.GetEncoding(28591).GetString(body)
      Dim start As Integer = text.IndexOf("&Contents=")
      Dim fields As New Dictionary(Of String, String)
      For Each pair As String In text.Substring(0, start).Split("&"c)
         fields(pair.Split("="c)(0)) = Uri.UnescapeDataString(pair.Substring(pair.IndexOf("=") + 1))
      Next
      Dim target As String = Path.Combine(folder, fields("Filename"))
      Directory.CreateDirectory(Path.GetDirectoryName(target))
      Using stream As New FileStream(target, If(fields("Append") = "1", FileMode.Append, FileMode.Create))
         stream.Write(body, start + 10, body.Length - start - 10)
      End Using
   End Sub
End Module
