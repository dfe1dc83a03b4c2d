Public Class frmRemedyAnalysis

    ''' <summary>
    ''' Set before the form loads; it is the base file name for the page and both keynote files.
    ''' </summary>
    Friend sRemedyName As String = ""
    Private Sub frmRemedyAnalysis_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If IO.File.Exists(sAppPath & "FamsData\Remedies\" & sRemedyName & ".htm") Then
            WebBrowser1.Navigate(New Uri(sAppPath & "FamsData\Remedies\" & sRemedyName & ".htm"))
        End If

        Dim s As String = ""
        RichTextBox1.Visible = False
        Label1.Visible = False
        Try
            ' A missing InstallDir value, or any registry failure caught below, falls back to
            ' C:\ISISVision, then D:\ISISVision.
            If My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Miccant Ltd\ISIS Vision", "InstallDir", Nothing) Is Nothing Then
                If IO.File.Exists("C:\ISISVision\ISISVision.exe") Then
                    s = "C:\ISISVision\"
                ElseIf IO.File.Exists("D:\ISISVision\ISISVision.exe") Then
                    s = "D:\ISISVision\"
                End If
            Else
                s = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Miccant Ltd\ISIS Vision", "InstallDir", Nothing)
                ' File names are appended directly, so the folder needs a trailing backslash.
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
            ' A .user.key file takes priority over the plain .key file for the same remedy.
            If IO.File.Exists(s & "My Keynotes\" & sRemedyName & ".user.key") Then
                ' LoadFile given only a path reads the file as RTF.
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


End Class
