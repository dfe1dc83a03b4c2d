' Stand-in for ProgBar.exe, the outside progress window that frmRemedies starts and ends.
' It shows its command line as a message over a running bar until its process is ended.
Public Class ProgBar
    Inherits Form

    Public Sub New(ByVal sMessage As String)
        Dim lbl As New Label
        Dim bar As New ProgressBar
        Text = "Please wait"
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        StartPosition = FormStartPosition.CenterScreen
        ShowInTaskbar = False
        TopMost = True
        ClientSize = New Size(360, 70)
        lbl.Text = sMessage
        lbl.TextAlign = ContentAlignment.MiddleCenter
        lbl.Dock = DockStyle.Fill
        bar.Style = ProgressBarStyle.Marquee
        bar.Dock = DockStyle.Bottom
        Controls.Add(lbl)
        Controls.Add(bar)
    End Sub

    <STAThread()>
    Public Shared Sub Main(ByVal args() As String)
        ' The caller passes its message unquoted, so the words arrive as separate arguments.
        Application.EnableVisualStyles()
        Application.Run(New ProgBar(String.Join(" ", args)))
    End Sub
End Class
