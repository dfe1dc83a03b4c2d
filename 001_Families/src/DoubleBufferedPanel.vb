''' <summary>
''' Panel that enables double buffering on construction, so repaints draw off-screen first and
''' flicker less.
''' </summary>
Public Class DoubleBufferedPanel
    Inherits Panel

    Public Sub New()

        MyBase.New()

        DoubleBuffered = True
    End Sub

End Class
