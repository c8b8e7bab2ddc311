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

   ' Holds the file open from the opening until Close.
   Public Class TextStream
      Private ReadOnly reader As StreamReader
      Private ReadOnly writer As StreamWriter

      Public Sub New(ByVal path As String, ByVal mode As Integer, ByVal create As Boolean)
         If Not File.Exists(path) And Not create Then Throw New FileNotFoundException("File not found", path)
         If mode = 1 Then reader = New StreamReader(path) Else writer = New StreamWriter(path, mode = 8)
      End Sub

      Public Function ReadLine() As String
         Return reader.ReadLine()
      End Function

      Public Sub WriteLine(ByVal text As String)
         writer.Write(text & vbCrLf)
      End Sub

      Public Sub Close()
         If reader IsNot Nothing Then reader.Close()
         If writer IsNot Nothing Then writer.Close()
      End Sub
   End Class
End Namespace
