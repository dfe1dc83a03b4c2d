' The small "please wait" window shown while a slow form is being built.
Public Class frmBusy
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label1 As System.Windows.Forms.Label

    Public Sub New()
        Label1 = New Label
        Label1.Text = "Please wait..."
        Label1.TextAlign = ContentAlignment.MiddleCenter
        Label1.Dock = DockStyle.Fill
        Controls.Add(Label1)
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        StartPosition = FormStartPosition.CenterScreen
        ShowInTaskbar = False
        TopMost = True
        ClientSize = New Size(200, 60)
    End Sub
End Class
