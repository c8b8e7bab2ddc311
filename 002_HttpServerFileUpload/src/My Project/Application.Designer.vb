Namespace My
   Partial Friend Class MyApplication
      ' The compiler's Sub Main for MyType WindowsForms runs the main form named here.
      <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
      Protected Overrides Sub OnCreateMainForm()
         Me.MainForm = Global.HttpServerFileUpload.FormMain
      End Sub
   End Class
End Namespace
