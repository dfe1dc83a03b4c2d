Imports System.IO

' The help window: shows the help document named in sDoc. The WinHelp files are not shipped;
' each document comes as plain text of the same name with the extension .txt, beside the program.
Public Class frmHelp
    Inherits System.Windows.Forms.Form

    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' The document to show, e.g. sAppPath & "Main.hlp"; a name without a folder is looked up in
    ''' sAppPath.
    ''' </summary>
    Friend sDoc As String = ""

    Public Sub New()
        TextBox1 = New TextBox
        TextBox1.Multiline = True
        TextBox1.ReadOnly = True
        TextBox1.ScrollBars = ScrollBars.Vertical
        TextBox1.Dock = DockStyle.Fill
        TextBox1.Font = New Font("Arial", 10)
        Controls.Add(TextBox1)
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(520, 420)
    End Sub

    Private Sub frmHelp_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sFile As String = Path.ChangeExtension(sDoc, ".txt")
        If Not Path.IsPathRooted(sFile) Then sFile = sAppPath & sFile
        Text = "Help: " & Path.GetFileNameWithoutExtension(sFile)
        If File.Exists(sFile) Then
            TextBox1.Text = File.ReadAllText(sFile).Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf)
        Else
            TextBox1.Text = "The help document " & Path.GetFileName(sDoc) & " is not installed."
        End If
        TextBox1.Select(0, 0)
    End Sub
End Class
