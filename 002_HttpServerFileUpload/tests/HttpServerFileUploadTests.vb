Namespace HttpServerFileUpload
   ' What HttpServerFileUpload does, against the upload server stand-in on a free loopback port:
   ' the form created and shown as the program shows it, or the program run under Mono with its
   ' arguments. One class, so that the tests don't run at once.
   Public Class HttpServerFileUploadTests
      Implements IDisposable

      ''' <summary>
      ''' Folder of the test assembly. Start looks up both HttpServer.exe and
      ''' HttpServerFileUpload.exe here, and the journal sits beside them.
      ''' </summary>
      Private ReadOnly bin As String = AppDomain.CurrentDomain.BaseDirectory
      ''' <summary>
      ''' The constructor deletes this file, so each test starts with no remembered server. Two
      ''' tests expect it to hold exactly url &amp; vbCrLf afterwards.
      ''' </summary>
      Private ReadOnly journal As String = Path.Combine(bin, "HttpSite.jnl")
      ''' <summary>
      ''' A fresh random folder under the temp path, which the server serves. xUnit builds a new
      ''' class instance for each test, so no two tests share a folder.
      ''' </summary>
      Private ReadOnly remote As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
      ''' <summary>
      ''' The local file lives in a sibling folder, so it never shows up in
      ''' Directory.GetFiles(remote). The spaces in both names exercise argument quoting and URL
      ''' escaping.
      ''' </summary>
      Private ReadOnly localFile As String = Path.Combine(remote & " local", "My File.bin")
      ''' <summary>
      ''' The upper bound is 150000, so this holds 150001 bytes. Sent in 65536-byte chunks, that is
      ''' 65536 + 65536 + 18929.
      ''' </summary>
      Private ReadOnly contents(150000) As Byte
      Private ReadOnly url As String
      Private ReadOnly server As Process

      Public Sub New()
         Directory.CreateDirectory(remote)
         Directory.CreateDirectory(Path.GetDirectoryName(localFile))
         ' Seed 1 gives the same bytes on every run. Call is needed to use a method of a new
         ' object as a statement.
         Call New Random(1).NextBytes(contents)
         File.WriteAllBytes(localFile, contents)
         ' File.Delete does not throw when the file is missing, so a first run passes here too.
         File.Delete(journal)
         ' Port 0 lets the system pick a free loopback port. The probe is stopped so the server
         ' can bind that port.
         Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
         probe.Start()
         Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
         probe.Stop()
         url = "http://localhost:" & port
         ' The folder is quoted because the temp path may contain spaces.
         server = Start("HttpServer.exe", """" & remote & """ " & port)
         ' The server prints its first line only after its listener has started. Reading that line
         ' blocks until requests can be accepted, so the first test request does not find the port
         ' closed.
         server.StandardOutput.ReadLine()
      End Sub

      ''' <summary>
      ''' ReportsAFailureWhenTheServerCannotBeReached has already killed the server. Calling Kill on
      ''' a process that has exited throws, hence the HasExited check.
      ''' </summary>
      Public Sub Dispose() Implements IDisposable.Dispose
         If Not server.HasExited Then server.Kill()
         Directory.Delete(remote, True)
         Directory.Delete(Path.GetDirectoryName(localFile), True)
      End Sub

      ''' <summary>
      ''' Standard output is redirected so that the constructor can wait for the server's first line
      ''' and Run can read what the popups printed.
      ''' </summary>
      Private Function Start(ByVal program As String, ByVal arguments As String) As Process
         Dim info As New ProcessStartInfo("mono", """" & Path.Combine(bin, program) & """ " & arguments)
         info.UseShellExecute = False
         info.RedirectStandardOutput = True
         ' Makes Mono match paths regardless of case and accept backslashes as separators.
         info.EnvironmentVariables("MONO_IOMAP") = "all"
         ' CreateObject loads every assembly of this folder, which an install's folder lacks: a larger
         ' nursery keeps that from collecting, and so closing, what the program leaves open.
         info.EnvironmentVariables("MONO_GC_PARAMS") = "nursery-size=16m"
         Return Process.Start(info)
      End Function

      ' Runs the program with the local file, the given URL and the rest, and returns what its
      ' popups printed.
      Private Function Run(ByVal site As String, ByVal rest As String) As String
         ' The local file and the site are quoted. The rest goes in as given, so tests can pass
         ' switches and names, quoted or not.
         Dim upload As Process = Start("HttpServerFileUpload.exe", """" & localFile & """ """ & site & """ " & rest)
         ' A run that has not exited within 60 seconds fails the test instead of hanging it.
         Assert.True(upload.WaitForExit(60000))
         Return upload.StandardOutput.ReadToEnd()
      End Function

      Private Sub PutRemote(ByVal name As String, ByVal data As Byte())
         ' Creates the parent folders for names such as "sub/dir/My File.bin".
         Directory.CreateDirectory(Path.GetDirectoryName(Path.Combine(remote, name)))
         File.WriteAllBytes(Path.Combine(remote, name), data)
      End Sub

      Private Function ReadRemote(ByVal name As String) As Byte()
         Return File.ReadAllBytes(Path.Combine(remote, name))
      End Function

      ''' <summary>
      ''' Raises Click through the protected OnClick, as a mouse click would, without the form
      ''' needing focus. For a CheckBox, OnClick also toggles Checked.
      ''' </summary>
      Private Shared Sub Click(ByVal box As Control)
         GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(box, New Object() {EventArgs.Empty})
      End Sub

      <Fact>
      Public Sub OpensItsWindowWithVersionProcessIdAndOptionsMenu()
         Using form As New FormMain()
            form.Show()
            Assert.NotNull(form.BackgroundImage)
            Assert.Equal("HttpServer site:", form.Controls("HttpLabel").Text)
            Assert.Equal("Browse for a file...", form.Controls("Browse").Text)
            ' The title must end in " - v<dotted version> (<id>)". The id is this test process's
            ' own, since the form runs in-process.
            Assert.Matches(" - v\d+(\.\d+)+ \(" & Process.GetCurrentProcess().Id & "\)$", form.Text)
            Assert.StartsWith("Command line options:", form.ContextMenuStrip.Items(0).Text)
         End Using
      End Sub

      <Fact>
      Public Sub ShowsFrenchLabelsUnderAFrenchUILanguage()
         Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentUICulture
         ' LCID 3084 is French (Canada).
         Threading.Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo(3084)
         Try
            Using form As New FormMain()
               form.Show()
               Assert.Equal("Aller chercher un fichier...", form.Controls("Browse").Text)
               Assert.Equal("Test seulement", form.Controls("CheckSimulateUpload").Text)
               Assert.Equal("Remplacer fichier distant", form.Controls("OverwriteCheckBox").Text)
            End Using
         Finally
            ' Restored so that later code on this thread sees the original UI culture.
            Threading.Thread.CurrentThread.CurrentUICulture = culture
         End Try
      End Sub

      <Fact>
      Public Sub OverwriteAndTestingOnlyExcludeEachOtherWhenClicked()
         Using form As New FormMain()
            form.Show()
            Dim overwrite As CheckBox = form.Controls("OverwriteCheckBox"), testing As CheckBox = form.Controls("CheckSimulateUpload")
            ' The sequence: checking "testing" leaves "overwrite" off; checking "overwrite" clears
            ' "testing"; unchecking "overwrite" leaves both off.
            Click(testing)
            Assert.True(testing.Checked)
            Assert.False(overwrite.Checked)
            Click(overwrite)
            Assert.True(overwrite.Checked)
            Assert.False(testing.Checked)
            Click(overwrite)
            Assert.False(overwrite.Checked)
            Assert.False(testing.Checked)
         End Using
      End Sub

      <Fact>
      Public Sub BrowseUploadsTheChosenFileAndCancelLeavesTheWindow()
         ' A Windows Forms timer, whose Tick runs in the message loop of the modal open-file
         ' dialog. This lets the test answer that dialog while PerformClick blocks.
         Using form As New FormMain(), chooser As New Timer()
            form.Show()
            ' The test host's own arguments reach the form as its command line: undo what they set.
            form.Controls("HttpTextBox").Text = url
            ' Cleared so that the upload keeps the local file's name.
            form.new_filename = ""
            ' Answers the open file dialog: Cancel, then the local file.
            Dim choose As Boolean = False
            ' One second gives the dialog time to open before the timer looks for it.
            chooser.Interval = 1000
            AddHandler chooser.Tick, Sub()
                                        chooser.Stop()
                                        ' The open-file dialog is taken to be the last form
                                        ' opened.
                                        Dim dialog As Form = Application.OpenForms(Application.OpenForms.Count - 1)
                                        If Not choose Then dialog.CancelButton.PerformClick() : Return
                                        ' The first combo box whose text is still empty is taken
                                        ' as the file-name box.
                                        dialog.Controls.OfType(Of ComboBox)().First(Function(box) box.Text = "").Text = localFile
                                        dialog.AcceptButton.PerformClick()
                                     End Sub
            chooser.Start()
            CType(form.Controls("Browse"), Button).PerformClick()
            ' After Cancel the window stays and nothing reaches the server.
            Assert.True(form.Visible)
            Assert.Empty(Directory.GetFiles(remote))
            choose = True
            chooser.Start()
            CType(form.Controls("Browse"), Button).PerformClick()
            ' After a chosen file is uploaded, the window is expected to be gone.
            Assert.False(form.Visible)
            Assert.Equal(contents, ReadRemote("My File.bin"))
            Assert.Equal(url & vbCrLf, File.ReadAllText(journal))
         End Using
      End Sub

      <Fact>
      Public Sub PutsTheFileAndTheDeleteIntoTheFolderAfterTheGreaterThanSign()
         ' The remote copy (200001 bytes) is longer than the local file (150001). A resuming
         ' upload would therefore find nothing to send, and the contents only match if the remote
         ' copy is deleted first.
         PutRemote("sub/dir/My File.bin", New Byte(200000) {})
         ' The part after ">" names the remote folder, so the file must land in sub/dir.
         Run(url & ">sub/dir", "/overwrite")
         Assert.Equal(contents, ReadRemote("sub/dir/My File.bin"))
      End Sub

      <Fact>
      Public Sub OverwriteDeletesTheRemoteCopyThenUploads()
         PutRemote("My File.bin", New Byte(200000) {})
         Assert.StartsWith("Taken time: ", Run(url, "/overwrite"))
         Assert.Equal(contents, ReadRemote("My File.bin"))
      End Sub

      <Fact>
      Public Sub ResumeCompletesAShorterRemoteCopyAndKeepsAFullOne()
         ' Worked case: the server reports 70000 bytes, so the upload goes on from byte 70000. It
         ' sends 80001 bytes, as 65536 and then 14465. A second run finds 150001 >= 150001 and
         ' reports that the file already exists.
         PutRemote("My File.bin", contents.Take(70000).ToArray())
         Assert.DoesNotContain("File already exists !", Run(url, "/resume"))
         Assert.Equal(contents, ReadRemote("My File.bin"))
         Assert.StartsWith("File already exists !", Run(url, "/resume"))
         Assert.Equal(contents, ReadRemote("My File.bin"))
      End Sub

      <Fact>
      Public Sub TestDeletesAndWritesNothing()
         ' With /test, the 70000-byte remote copy must come out unchanged, neither deleted nor
         ' extended.
         PutRemote("My File.bin", contents.Take(70000).ToArray())
         Assert.StartsWith("Taken time: ", Run(url, "/test"))
         Assert.Equal(contents.Take(70000).ToArray(), ReadRemote("My File.bin"))
      End Sub

      <Fact>
      Public Sub ANameThatIsNoSwitchIsTheNewRemoteName()
         PutRemote("My File.bin", contents)
         ' Longer than the local file, so matching contents afterwards show it was replaced, not
         ' resumed.
         PutRemote("New Name.bin", New Byte(200000) {})
         Run(url, """New Name.bin""")
         Assert.Equal(contents, ReadRemote("New Name.bin"))
         ' Other.bin is run with /test and must not appear. Third.bin, run with /resume, must.
         Run(url, "Other.bin /test")
         Run(url, "Third.bin /resume")
         Assert.Equal(New String() {"My File.bin", "New Name.bin", "Third.bin"}, Directory.GetFiles(remote).Select(AddressOf Path.GetFileName).OrderBy(Function(name) name))
      End Sub

      <Fact>
      Public Sub ReportsAFailureWhenTheServerCannotBeReached()
         ' With the server gone the connection is refused, and the program must report a failure
         ' rather than hang.
         server.Kill()
         server.WaitForExit()
         Assert.StartsWith("Uploading process failed:", Run(url, "/resume"))
      End Sub

      <Fact>
      Public Sub KeepsTheWindowWithoutALocalFileOrWithASingleArgument()
         ' First argument set: a local file that does not exist, with a URL. Second: only the
         ' local file.
         For Each arguments As String In New String() {"""" & localFile & ".missing"" " & url, """" & localFile & """"}
            Dim upload As Process = Start("HttpServerFileUpload.exe", arguments)
            ' Still running after 8 seconds means the program kept its window instead of uploading
            ' and exiting.
            Assert.False(upload.WaitForExit(8000))
            upload.Kill()
         Next
         Assert.Empty(Directory.GetFiles(remote))
      End Sub

      <Fact>
      Public Sub KeepsTheLastServerForTheNextStart()
         ' Both runs use /test, so nothing is written. The journal must still hold the plain URL
         ' once, without the ">sub" part.
         Run(url & ">sub", "/test")
         Run(url, "/test")
         Assert.Equal(url & vbCrLf, File.ReadAllText(journal))
         Using form As New FormMain()
            Dim shown As New List(Of String)
            ' Records every text the box takes, in order, starting while the form is shown.
            AddHandler form.Controls("HttpTextBox").TextChanged, Sub(box, e) shown.Add(box.Text)
            form.Show()
            ' The box gets the journal's server first; the test host's own arguments come after.
            Assert.Equal(url, shown(0))
         End Using
      End Sub
   End Class
End Namespace
