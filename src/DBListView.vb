''' <summary>
''' The list of Form1: a ListView with double buffering on, so that it does not flicker when refilled.
''' </summary>
Public Class DBListView
    Inherits ListView

    Public Sub New()
        DoubleBuffered = True
    End Sub
End Class
