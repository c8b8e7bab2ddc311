' Stand-in for the COM component Scripting.FileSystemObject and its TextStream, which can't be had
' here: only the members that FormMain calls.
Namespace Scripting
   <ProgId("Scripting.FileSystemObject")> _
   Public Class FileSystemObject
      Public Function FileExists(ByVal path As String) As Boolean
         Return File.Exists(path)
      End Function

      ' Mode 1 reads, 2 writes over, 8 appends; create makes a missing file.
      Public Function OpenTextFile(ByVal path As String, ByVal mode As Integer, Optional ByVal create As Boolean = False) As TextStream
         Return New TextStream(path, mode, create)
      End Function
   End Class

   ' Holds no file open, since the form never closes it: the lines are read at the opening, and
   ' each written line goes through at once.
   Public Class TextStream
      Private ReadOnly path As String
      Private ReadOnly lines As New Queue(Of String)

      Public Sub New(ByVal path As String, ByVal mode As Integer, ByVal create As Boolean)
         Me.path = path
         If Not File.Exists(path) And Not create Then Throw New FileNotFoundException("File not found", path)
         If mode = 2 Or Not File.Exists(path) Then File.WriteAllText(path, "")
         If mode = 1 Then lines = New Queue(Of String)(File.ReadAllLines(path))
      End Sub

      Public Function ReadLine() As String
         Return lines.Dequeue()
      End Function

      Public Sub WriteLine(ByVal text As String)
         File.AppendAllText(path, text & vbCrLf)
      End Sub
   End Class
End Namespace
