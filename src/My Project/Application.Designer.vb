Namespace My
  Partial Friend Class MyApplication
    ' The compiler's My.MyApplication starts the program; this names the form it opens.
    Protected Overrides Sub OnCreateMainForm()
      Me.MainForm = Global.GarraVia.Form1
    End Sub
  End Class
End Namespace
