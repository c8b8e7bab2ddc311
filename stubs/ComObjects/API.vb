' Stand-in for the COM component SCRIPTEZLib.API (ProgId "ScriptEZ.API"), which can't be had here:
' only the members that FormMain calls. Its server side is the stand-in in stubs/HttpServer.
Namespace SCRIPTEZLib
   <ProgId("ScriptEZ.API")> _
   Public Class API
      Const CHUNK_SIZE As Integer = 65536
      Const RAW_REMOTEFILENAME As String = "/:helper:"

      Public Function GetOpenDlgFileName(ByVal filter As String, ByVal title As String, ByVal flags As Integer) As String
         Using dlg As New OpenFileDialog()
            dlg.Filter = filter
            dlg.Title = title
            If dlg.ShowDialog() <> DialogResult.OK Then Return ""
            Return dlg.FileName.Replace("/", "\")
         End Using
      End Function

      ' A time stamp in ticks: plain digits, so that CStr under any culture keeps it.
      Public Function GetTimeStampEx(ByVal mode As Integer) As String
         Return DateTime.Now.Ticks.ToString()
      End Function

      Public Function GetTimeDiff(ByVal later As String, ByVal earlier As String) As String
         Return TimeSpan.FromTicks(CLng(later) - CLng(earlier)).ToString()
      End Function

      Public Function GetUserDefaultUILanguage() As Integer
         Return Globalization.CultureInfo.CurrentUICulture.LCID
      End Function

      Public Function GetCurrentProcessId() As Integer
         Return Process.GetCurrentProcess().Id
      End Function

      ' Shows text for the given seconds at the most; 1 when OK closed it, -1 when it timed out.
      ' Type 64 shows the information icon, 48 the exclamation.
      Public Function PopupMsgBox(ByVal text As String, ByVal seconds As Integer, ByVal title As String, ByVal type As Integer) As Integer
         Console.WriteLine(text)
         Using box As New Form(), icon As New PictureBox(), message As New Label(), ok As New Button(), timer As New Timer()
            If type = 64 Then icon.Image = SystemIcons.Information.ToBitmap()
            If type = 48 Then icon.Image = SystemIcons.Exclamation.ToBitmap()
            icon.SetBounds(12, 12, 32, 32)
            message.AutoSize = True
            message.Location = New Point(56, 12)
            message.Text = text
            ok.Text = "OK"
            ok.DialogResult = DialogResult.OK
            ok.Location = New Point(56, Math.Max(message.PreferredSize.Height, 32) + 24)
            box.Controls.AddRange(New Control() {icon, message, ok})
            box.ClientSize = New Size(Math.Max(message.PreferredSize.Width, ok.Width) + 80, ok.Bottom + 12)
            box.Text = title
            box.FormBorderStyle = FormBorderStyle.FixedDialog
            box.StartPosition = FormStartPosition.CenterScreen
            box.AcceptButton = ok
            timer.Interval = seconds * 1000
            AddHandler timer.Tick, Sub() box.Close()
            timer.Start()
            Return If(box.ShowDialog() = DialogResult.OK, 1, -1)
         End Using
      End Function

      ' Sends GET url/path and returns the open response; a failure throws.
      Public Function OpenHttpFile(ByVal url As String, ByVal path As String, ByVal mode As Integer) As Object
         Return WebRequest.Create(url & "/" & path).GetResponse()
      End Function

      Public Sub CloseHttpFile(ByVal handle As Object)
         handle.Close()
      End Sub

      Public Function HttpServerFileUpload(ByVal url As String, ByVal localFile As String, ByVal mode As Integer) As Integer
         Return Upload(url, localFile, "", "")
      End Function

      Public Function HttpServerFileUploadEx(ByVal url As String, ByVal localFile As String, ByVal remoteFolder As String, ByVal mode As Integer) As Integer
         Return Upload(url, localFile, "", remoteFolder)
      End Function

      Public Function HttpServerFileUploadAsNew(ByVal url As String, ByVal localFile As String, ByVal newName As String, ByVal mode As Integer) As Integer
         Return Upload(url, localFile, newName, "")
      End Function

      Public Function HttpServerFileUploadExAsNew(ByVal url As String, ByVal localFile As String, ByVal newName As String, ByVal remoteFolder As String, ByVal mode As Integer) As Integer
         Return Upload(url, localFile, newName, remoteFolder)
      End Function

      ' 1 when sent, 0 when the remote file is already as long as the local one, -1 on failure.
      ' The bytes go on from the remote file's length, so an interrupted upload resumes; a local
      ' path ending in "|sim" runs all but the sending.
      Private Function Upload(ByVal url As String, ByVal localFile As String, ByVal newName As String, ByVal remoteFolder As String) As Integer
         Dim simulate As Boolean = localFile.EndsWith("|sim")
         If simulate Then localFile = localFile.Substring(0, localFile.Length - 4)
         Dim remoteName As String = newName
         If remoteName = "" Then remoteName = localFile.Substring(localFile.LastIndexOfAny(New Char() {"\"c, "/"c}) + 1)
         If remoteFolder <> "" Then remoteName = remoteFolder & "/" & remoteName
         Dim escapedName As String = Uri.EscapeDataString(remoteName)
         Try
            Using local As FileStream = File.OpenRead(localFile)
               Dim offset As Long = RemoteLength(url & "/" & escapedName.Replace("%2F", "/"))
               If offset >= local.Length Then Return 0
               local.Position = offset
               Dim append As Integer = If(offset > 0, 1, 0)
               Dim chunk(CHUNK_SIZE - 1) As Byte
               Dim count As Integer = local.Read(chunk, 0, CHUNK_SIZE)
               Do While count > 0
                  If Not simulate Then SendChunk(url, "Filename=" & escapedName & "&Append=" & append & "&Contents=", chunk, count)
                  append = 1
                  count = local.Read(chunk, 0, CHUNK_SIZE)
               Loop
            End Using
            Return 1
         Catch ex As Exception
            Return -1
         End Try
      End Function

      ' The remote file's length; 0 when the server doesn't have it.
      Private Function RemoteLength(ByVal fileUrl As String) As Long
         Dim request As WebRequest = WebRequest.Create(fileUrl)
         request.Method = "HEAD"
         Try
            Using response As WebResponse = request.GetResponse()
               Return response.ContentLength
            End Using
         Catch ex As WebException When TypeOf ex.Response Is HttpWebResponse AndAlso CType(ex.Response, HttpWebResponse).StatusCode = HttpStatusCode.NotFound
            Return 0
         End Try
      End Function

      Private Sub SendChunk(ByVal url As String, ByVal fields As String, ByVal chunk As Byte(), ByVal count As Integer)
         Dim request As WebRequest = WebRequest.Create(url & RAW_REMOTEFILENAME)
         Dim head As Byte() = Text.Encoding.ASCII.GetBytes(fields)
         request.Method = "POST"
         request.ContentLength = head.Length + count
         Using body As Stream = request.GetRequestStream()
            body.Write(head, 0, head.Length)
            body.Write(chunk, 0, count)
         End Using
         request.GetResponse().Close()
      End Sub
   End Class
End Namespace
