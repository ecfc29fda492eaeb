Namespace My
    ' The start: names Form1 as the main form of the application that the compiler supplies.
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.LatentChecker.Form1
        End Sub
    End Class
End Namespace
