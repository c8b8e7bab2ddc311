' A small Windows Forms front end that uploads one local file to an HTTP server through the
' ScriptEZ COM object, either from the Browse button or unattended from command-line arguments.
' FormMain_Load reads the last server address from HttpSite.jnl and parses the arguments with
' GetCommandLine. If the named file exists, it triggers Browse_Click, which runs the upload and
' reports the result and elapsed time. Browse_Click then saves the server text back to the journal
' and closes the form. The filename, new_filename and objArgs fields carry state from Load to the
' click handler.
Imports Microsoft.VisualBasic.FileIO
Imports System.IO
Public Class FormMain
   Const SCRIPTEZ_API As String = "ScriptEZ.API"
   Const POST_VARS As String = "Filename=xxx.txt&Append=0&Contents="
   Const RAW_REMOTEFILENAME As String = "/:helper:"
   ''' <summary>
   ''' Created on demand in both FormMain_Load and Browse_Click, whichever runs first, and dropped
   ''' in FormMain_FormClosing.
   ''' </summary>
   Private WithEvents ScriptEZ As SCRIPTEZLib.API = Nothing
   ''' <summary>
   ''' An empty value makes Browse_Click ask for a file with the component's open dialog instead of
   ''' using a command-line path.
   ''' </summary>
   Public filename As String = ""
   ''' <summary>
   ''' When set, the upload calls use their AsNew variants with this remote name. It also becomes
   ''' the name in the delete request.
   ''' </summary>
   Public new_filename As String = ""
   Public objArgs As Array
   Public isConsoleCreated As Boolean = False

   '---------------------------------------------------------------------
   Public Function GetCommandLine(ByRef n As Long, Optional ByVal MaxArgs As Long = 10) As Array
      'its return value is the argument array, while n is the number of arguments
      Dim Args As Object = New Object(MaxArgs) {}
      Dim c As Object, b As Object, l As Object, inArgument As Object, k As Object
      ' s is both the argument count and the slot being filled. It is raised before the first
      ' append, so arguments land in Args(1) upward and Args(0) stays empty.
      Dim s As Object = 0
      inArgument = False
      b = Command()
      l = Len(b)
      ' i counts quotes in the current run. While it equals 1 the scan is inside quotes and spaces
      ' or tabs are kept. After the closing quote it is 2, so the next blank ends the argument.
      Dim i As Object = 0
      For k = 1 To l
         ' Get next character.
         c = Mid(b, k, 1)
         ' Test for quote character.
         If (c = """"c) Then
            i = i + 1
         End If
         ' Example: for the command tail "C:\my file.txt" srv /test, the first quote sets i to 1
         ' and the inner space is appended. The closing quote sets i to 2, and the following space
         ' ends the argument. The result is Args(1)="C:\my file.txt", Args(2)="srv",
         ' Args(3)="/test" and n=3.
         If (c <> " " And c <> vbTab) Or (i > 0 And i < 2) Then
            ' Neither a space nor a tab, or inside quotes.
            If Not inArgument Then
               ' If previous character was a space or a tab,
               ' this is the start of the next argument.
               If s = MaxArgs Then
                  ' A further argument once MaxArgs are stored ends the whole scan, so later
                  ' arguments are dropped.
                  Exit For
               Else
                  s = s + 1
                  inArgument = True
               End If
            End If
            ' Build up argument, skipping over quotes.
            Args(s) = Args(s) & Replace(c, """", "")
         Else
            inArgument = False
            ' Resetting the quote count lets the next argument open its own quoted section.
            i = 0
         End If
      Next k
      ' Resize array just enough to hold arguments.
      If s > 0 Then
         ' After this the upper bound equals the count, so valid indexes run from 1 to n.
         ReDim Preserve Args(s)
         GetCommandLine = Args
      Else
         ' With no arguments the caller gets Nothing and n is 0.
         GetCommandLine = Nothing
      End If
      n = s
   End Function

   Private Sub Browse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Browse.Click
      Dim objFile, objLogFile As Object
      Dim ts_before, ts_after, result As Object
      Dim txtfile As Object, ff As String()

      System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("FR-fr")
      ' From here any failing statement, such as a missing component or an unreadable journal, is
      ' skipped and execution continues with the next one.
      On Error Resume Next
      If ScriptEZ Is Nothing Then
         ScriptEZ = CreateObject(SCRIPTEZ_API)
      End If
      If ScriptEZ Is Nothing Then
         MsgBox("Please, download and register ScriptEZ.API component from http://scriptez.example and try again...", vbInformation)
         Exit Sub
      End If
      ' Only ask for a file when none came from the command line.
      If (filename.Length <= 0) Then
         filename = ScriptEZ.GetOpenDlgFileName("Tous fichiers (*.*)|*.*", "Ouvrir...", 95)
      End If
      If (Len(filename) > 0) Then
         Me.Visible = False
         ' The last element of ff is the bare file name, used as the remote name when no new name
         ' is given.
         ff = Split(filename, "\")
         ts_before = ScriptEZ.GetTimeStampEx(0)
         ' An upload call that raises leaves this value, so it is reported as failed.
         result = -1

         ' A server text of the form "server>folder" is split on ">". Part 0 is the server and
         ' part 1 is the remote folder, which selects the Ex calls. A ">" at position 0 does not
         ' count as a folder.
         If OverwriteCheckBox.Checked Then
            '---------- Replace file option --------------------------
            If (HttpTextBox.Text.IndexOf(">") > 0) Then
               ' Distant folder specified.
               objFile = ScriptEZ.OpenHttpFile(HttpTextBox.Text.Split(">")(0), ":filedelete:" & "?" & HttpTextBox.Text.Split(">")(1) + "/" & IIf(new_filename.Length > 0, new_filename, ff(ff.Length - 1)), 0)
               ' Before uploading in replace mode, a ":filedelete:" request for the target name is
               ' opened and closed against the same server and folder.
               ScriptEZ.CloseHttpFile(objFile)
               If (new_filename.Length <= 0) Then
                  ' Appending "|sim" to the local path is how the simulate option is passed to the
                  ' upload call.
                  result = ScriptEZ.HttpServerFileUploadEx(HttpTextBox.Text.Split(">")(0), filename + IIf(CheckSimulateUpload.Checked, "|sim", ""), HttpTextBox.Text.Split(">")(1), 1)
               Else
                  result = ScriptEZ.HttpServerFileUploadExAsNew(HttpTextBox.Text.Split(">")(0), filename + IIf(CheckSimulateUpload.Checked, "|sim", ""), new_filename, HttpTextBox.Text.Split(">")(1), 1)
               End If
            Else
               objFile = ScriptEZ.OpenHttpFile(HttpTextBox.Text, ":filedelete:" & "?" & IIf(new_filename.Length > 0, new_filename, ff(ff.Length - 1)), 0)
               ScriptEZ.CloseHttpFile(objFile)
               If (new_filename.Length <= 0) Then
                  result = ScriptEZ.HttpServerFileUpload(HttpTextBox.Text, filename + IIf(CheckSimulateUpload.Checked, "|sim", ""), 1)
               Else
                  result = ScriptEZ.HttpServerFileUploadAsNew(HttpTextBox.Text, filename + IIf(CheckSimulateUpload.Checked, "|sim", ""), new_filename, 1)
               End If
            End If
            If Not CheckSimulateUpload.Checked Then
               ' Result 0 is reported as an existing file and -1 as a failure. No message is shown
               ' for a simulated run.
               Select Case result
                  Case 0
                     ' The argument array decides whether a plain MsgBox or the component's
                     ' PopupMsgBox is used for the message.
                     If objArgs.GetLength(0) <= 0 Then
                        MsgBox("File already exists !", vbInformation)
                     Else
                        result = ScriptEZ.PopupMsgBox("File already exists !", 7, "", 64)
                     End If
                  Case -1
                     If objArgs.GetLength(0) <= 0 Then
                        MsgBox("Uploading process failed:" & vbLf & vbLf & " (1) Remote Server does not support uploading file" & vbLf & " (2) Uploading is not complete, please try again", vbExclamation)
                     Else
                        result = ScriptEZ.PopupMsgBox("Uploading process failed:" & vbLf & vbLf & " (1) Remote Server does not support uploading file" & vbLf & " (2) Uploading is not complete, please try again", 7, "", 48)
                     End If
               End Select
            End If
            ' The elapsed time between the two component timestamps is shown after every attempt,
            ' successful or not.
            ts_after = ScriptEZ.GetTimeStampEx(0)
            If objArgs.GetLength(0) <= 0 Then
               MsgBox("Taken time: " & ScriptEZ.GetTimeDiff(CStr(ts_after), CStr(ts_before)))
            Else
               result = ScriptEZ.PopupMsgBox("Taken time: " & ScriptEZ.GetTimeDiff(CStr(ts_after), CStr(ts_before)), 7, "", 0)
            End If
         Else
            ' Without replace mode the same upload calls run without the preceding delete request.
            If (HttpTextBox.Text.IndexOf(">") > 0) Then
               ' Distant folder specified.
               If (new_filename.Length <= 0) Then
                  result = ScriptEZ.HttpServerFileUploadEx(HttpTextBox.Text.Split(">")(0), filename + IIf(CheckSimulateUpload.Checked, "|sim", ""), HttpTextBox.Text.Split(">")(1), 1)
               Else
                  result = ScriptEZ.HttpServerFileUploadExAsNew(HttpTextBox.Text.Split(">")(0), filename + IIf(CheckSimulateUpload.Checked, "|sim", ""), new_filename, HttpTextBox.Text.Split(">")(1), 1)
               End If
            Else
               If (new_filename.Length <= 0) Then
                  result = ScriptEZ.HttpServerFileUpload(HttpTextBox.Text, filename + IIf(CheckSimulateUpload.Checked, "|sim", ""), 1)
               Else
                  result = ScriptEZ.HttpServerFileUploadAsNew(HttpTextBox.Text, filename + IIf(CheckSimulateUpload.Checked, "|sim", ""), new_filename, 1)
               End If
            End If
            If Not CheckSimulateUpload.Checked Then
               Select Case result
                  Case 0
                     If objArgs.GetLength(0) <= 0 Then
                        MsgBox("File already exists !", vbInformation)
                     Else
                        result = ScriptEZ.PopupMsgBox("File already exists !", 7, "", 64)
                     End If
                  Case -1
                     If objArgs.GetLength(0) <= 0 Then
                        MsgBox("Uploading process failed:" & vbLf & vbLf & " (1) Remote Server does not support uploading file" & vbLf & " (2) Uploading is not complete, please try again", vbExclamation)
                     Else
                        result = ScriptEZ.PopupMsgBox("Uploading process failed:" & vbLf & vbLf & " (1) Remote Server does not support uploading file" & vbLf & " (2) Uploading is not complete, please try again", 7, "", 48)
                     End If
               End Select
            End If
            ts_after = ScriptEZ.GetTimeStampEx(0)
            If objArgs.GetLength(0) <= 0 Then
               MsgBox("Taken time: " & ScriptEZ.GetTimeDiff(CStr(ts_after), CStr(ts_before)))
            Else
               result = ScriptEZ.PopupMsgBox("Taken time: " & ScriptEZ.GetTimeDiff(CStr(ts_after), CStr(ts_before)), 7, "", 0)
            End If
         End If
         objLogFile = CreateObject("Scripting.FileSystemObject")
         ' Mode 2 with True opens the journal for writing and creates it if needed. The server
         ' text is remembered for the next start.
         txtfile = objLogFile.OpenTextFile(My.Application.Info.DirectoryPath & "\HttpSite.jnl", 2, True)
         txtfile.WriteLine(HttpTextBox.Text)
         txtfile.Close()
         txtfile = Nothing
         ' Closing the form also releases the component in FormMain_FormClosing.
         Me.Close()

      End If
   End Sub

   Private Sub FormMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
      ' Clearing the field drops this form's reference to the COM object.
      If (ScriptEZ IsNot Nothing) Then
         ScriptEZ = Nothing
      End If
   End Sub

   Private Sub FormMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
      Dim argCount As Long, objLogFile, txtfile As Object, UserLang As Object
      On Error Resume Next
      objLogFile = CreateObject("Scripting.FileSystemObject")
      ' Mode 1 opens for reading. Only the first line is used to prefill the server box, and a
      ' missing journal is skipped by the error handler.
      txtfile = objLogFile.OpenTextFile(My.Application.Info.DirectoryPath & "\HttpSite.jnl", 1)
      HttpTextBox.Text = txtfile.ReadLine
      txtfile.Close()
      txtfile = Nothing
      If (ScriptEZ Is Nothing) Then
         ScriptEZ = CreateObject(SCRIPTEZ_API)
      End If
      UserLang = ScriptEZ.GetUserDefaultUILanguage
      ' These user interface language codes switch the three control captions to French.
      If (UserLang = 1036 Or UserLang = 2060 Or UserLang = 3084 Or UserLang = 5132 Or UserLang = 4108) Then
         Browse.Text = "Aller chercher un fichier..."
         CheckSimulateUpload.Text = "Test seulement"
         OverwriteCheckBox.Text = "Remplacer fichier distant"
      End If
      ' The title gains the executable's file version and the current process id from the
      ' component.
      Me.Text = Me.Text + " - v" + System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Windows.Forms.Application.ExecutablePath).FileVersion + " (" + ScriptEZ.GetCurrentProcessId.ToString + ")"
      objArgs = GetCommandLine(argCount, 10)
      ' At least a local file and a server are needed. Otherwise the form waits for manual use.
      If (argCount >= 2) Then
         ' Forward slashes in the path are turned into backslashes so later splitting on "\" finds
         ' the bare name.
         filename = objArgs(1).Replace("/", "\")
         HttpTextBox.Text = objArgs(2)

         ' With exactly three arguments, the third is either a switch or a new remote name. With
         ' four or more, the third is the name and the fourth the switch.
         If (argCount = 3) Then
            If (objArgs(3) = "/resume") Then OverwriteCheckBox.Checked = False
            If (objArgs(3) = "/overwrite") Then OverwriteCheckBox.Checked = True
            If (objArgs(3) = "/test") Then
               ' The test switch turns on simulation and turns off replace mode, matching the two
               ' checkbox handlers.
               CheckSimulateUpload.Checked = True
               OverwriteCheckBox.Checked = False
            End If
            If (objArgs(3) <> "/test" And objArgs(3) <> "/resume" And objArgs(3) <> "/overwrite") Then
               new_filename = objArgs(3)
            End If
         ElseIf (argCount >= 4) Then
            new_filename = objArgs(3)
            If (objArgs(4) = "/resume") Then OverwriteCheckBox.Checked = False
            If (objArgs(4) = "/overwrite") Then OverwriteCheckBox.Checked = True
            If (objArgs(4) = "/test") Then
               CheckSimulateUpload.Checked = True
               OverwriteCheckBox.Checked = False
            End If
         End If
         ' Only an existing local file starts the upload automatically. Otherwise the path is
         ' cleared so Browse asks for one.
         If (objLogFile.FileExists(filename)) Then
            Browse.PerformClick()  '--- Start uploading ---
         Else
            filename = ""
         End If

         ' HttpServerFileUpload.exe "c:\reposit\AllDoc v2.zip" "http://mydom.httpserver.com:8080" /overwrite
         ' HttpServerFileUpload.exe "c:\reposit\BigData.iso" "http://mydom.httpserver.com:8080" /resume
         ' HttpServerFileUpload.exe "c:\reposit\BenchVideo.mp4" "http://mydom.httpserver.com:8080" /test

      End If

   End Sub

   Private Sub OverwriteCheckBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OverwriteCheckBox.Click
      ' Replace and simulate exclude each other: checking replace clears simulate.
      If (OverwriteCheckBox.Checked) Then
         CheckSimulateUpload.Checked = False
      End If
   End Sub

   Private Sub CheckSimulateUpload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckSimulateUpload.Click
      ' Checking simulate clears replace, the mirror of OverwriteCheckBox_Click.
      If (CheckSimulateUpload.Checked) Then
         OverwriteCheckBox.Checked = False

      End If

   End Sub
End Class
