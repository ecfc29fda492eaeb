''' <summary>
''' Help window with no members; each Form1 help click opens a new one.
''' </summary>
Public Class HelpForm

End Class
