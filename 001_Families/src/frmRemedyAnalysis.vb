' Shows a remedy's HTML page in a browser and, when one is found, that remedy's keynote text from
' another program's install folder. Load builds every path from sAppPath and sRemedyName, so the
' name must be set before the form loads. The install folder comes from a registry value, with
' fixed folders on drive C and then D as fallbacks. A user keynote file is preferred over the
' default one. Under Mono, ShowPageText puts a plain-text box in the browser's place.
Imports System.Text.RegularExpressions
Public Class frmRemedyAnalysis

    ''' <summary>
    ''' Base file name shared by the .htm page and both keynote files.
    ''' </summary>
    Friend sRemedyName As String = ""
    Private Sub frmRemedyAnalysis_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If IO.File.Exists(sAppPath & "FamsData\Remedies\" & sRemedyName & ".htm") Then
            WebBrowser1.Navigate(New Uri(sAppPath & "FamsData\Remedies\" & sRemedyName & ".htm"))
            ' Mono's WebBrowser has no engine here and stays blank, so the page is shown as text.
            If Type.GetType("Mono.Runtime") IsNot Nothing Then ShowPageText(sAppPath & "FamsData\Remedies\" & sRemedyName & ".htm")
        End If

        Dim s As String = ""
        RichTextBox1.Visible = False
        Label1.Visible = False
        ' Reading the registry can throw, so the catch falls back to the same fixed folders.
        Try
            If My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Miccant Ltd\ISIS Vision", "InstallDir", Nothing) Is Nothing Then
                If IO.File.Exists("C:\ISISVision\ISISVision.exe") Then
                    s = "C:\ISISVision\"
                ElseIf IO.File.Exists("D:\ISISVision\ISISVision.exe") Then
                    s = "D:\ISISVision\"
                End If
            Else
                s = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Miccant Ltd\ISIS Vision", "InstallDir", Nothing)
                If s.EndsWith("\") = False Then s = s & "\"
            End If

            'try other locations
            If s.Length = 0 OrElse Not IO.File.Exists(s & "ISISVision.exe") Then
                If IO.File.Exists("C:\ISISVision\ISISVision.exe") Then
                    s = "C:\ISISVision\"
                ElseIf IO.File.Exists("D:\ISISVision\ISISVision.exe") Then
                    s = "D:\ISISVision\"
                End If
            End If

        Catch ex As Exception
            If IO.File.Exists("C:\ISISVision\ISISVision.exe") Then
                s = "C:\ISISVision\"
            ElseIf IO.File.Exists("D:\ISISVision\ISISVision.exe") Then
                s = "D:\ISISVision\"
            End If
        End Try

        'try to load up the keynotes
        If s.Length > 0 Then
            If s.EndsWith("\") = False Then s = s & "\"
            ' LoadFile with only a path reads the file as RTF; the label and box stay hidden
            ' unless a keynote loads.
            If IO.File.Exists(s & "My Keynotes\" & sRemedyName & ".user.key") Then
                RichTextBox1.LoadFile(s & "My Keynotes\" & sRemedyName & ".user.key")
                RichTextBox1.Visible = True
                Label1.Visible = True
            ElseIf IO.File.Exists(s & "My Keynotes\" & sRemedyName & ".key") Then
                RichTextBox1.LoadFile(s & "My Keynotes\" & sRemedyName & ".key")
                RichTextBox1.Visible = True
                Label1.Visible = True
            Else
                RichTextBox1.Visible = False
                Label1.Visible = False
            End If
        Else
            RichTextBox1.Visible = False
            Label1.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Puts the page's text, without markup, in a read-only box in the browser's place.
    ''' </summary>
    Private Sub ShowPageText(ByVal sFile As String)
        Dim rtb As New RichTextBox
        Dim s As String = IO.File.ReadAllText(sFile)
        ' Singleline lets the head match span lines; every whitespace run becomes one space.
        s = Regex.Replace(s, "<head.*?</head>|\s+", " ", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        ' Block-ending tags become newlines and swallow the spaces around them, so "a <br/> b"
        ' becomes "a", newline, "b".
        s = Regex.Replace(s, "\s*<(br|/p|/h\d|/li|/tr|/div)\b[^>]*>\s*", vbLf, RegexOptions.IgnoreCase)
        ' Tags are stripped before decoding, so an encoded "&lt;b&gt;" stays as literal text.
        rtb.Text = Net.WebUtility.HtmlDecode(Regex.Replace(s, "<[^>]*>", "")).Trim
        rtb.ReadOnly = True
        rtb.Dock = DockStyle.Fill
        TableLayoutPanel1.Controls.Remove(WebBrowser1)
        TableLayoutPanel1.Controls.Add(rtb, 0, 0)
    End Sub

End Class
