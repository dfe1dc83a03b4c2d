' On load, shows the GIF named by FileName from the ChartMessages folder under
' AppState.ImagesPath, then looks for a matching rich text message. The message folder comes from
' a registry value when that folder holds ChartMessages\ReadMe.txt, and otherwise from the first
' of two fixed drive folders that holds a ReadMe.txt. The text box and its label are shown only
' when an .rtf file is found. FileName must be set before the form loads.
Imports System.IO

Public Class RemarkViewForm
    ''' <summary>
    ''' Base name without extension, used for both the .gif and the .rtf lookup.
    ''' </summary>
    Friend FileName As String = ""

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If File.Exists(AppState.ImagesPath & "ChartMessages\" & FileName & ".gif") Then
            Me.WebBrowser1.Navigate(New Uri(AppState.ImagesPath & "ChartMessages\" & FileName & ".gif"))
        End If

        Dim messagesPath As String = ""

        ' Both start hidden, so they stay hidden on every path that finds no text file, including
        ' after an exception.
        RichTextBox1.Visible = False
        Label1.Visible = False

        Try
            ' With no registry value, the fixed folders are used; the paths chosen here already
            ' end in ChartMessages\.
            If My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Quaneno\Pictures", "ChartMessagesTextPath", Nothing) Is Nothing Then
                If File.Exists("C:\Quaneno\Pictures\ChartMessages\ReadMe.txt") Then
                    messagesPath = "C:\Quaneno\Pictures\ChartMessages\"
                ElseIf File.Exists("C:\Pictures\ChartMessages\ReadMe.txt") Then
                    messagesPath = "C:\Pictures\ChartMessages\"
                End If
            Else
                messagesPath = CStr(My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Quaneno\Pictures", "ChartMessagesTextPath", Nothing))

                ' Adds the trailing separator so the subfolder appends cleanly: "D:\Pics" becomes
                ' "D:\Pics\" and is checked as "D:\Pics\ChartMessages\ReadMe.txt".
                If Not messagesPath.EndsWith("\") Then
                    messagesPath = messagesPath & "\"
                End If
            End If

            ' The folder is accepted only if it contains ChartMessages\ReadMe.txt; otherwise the
            ' fixed folders are tried again, and if neither has a ReadMe the path keeps its
            ' current value.
            If messagesPath.Length = 0 OrElse Not File.Exists(messagesPath & "ChartMessages\ReadMe.txt") Then
                If File.Exists("C:\Quaneno\Pictures\ChartMessages\ReadMe.txt") Then
                    messagesPath = "C:\Quaneno\Pictures\ChartMessages\"
                ElseIf File.Exists("C:\Pictures\ChartMessages\ReadMe.txt") Then
                    messagesPath = "C:\Pictures\ChartMessages\"
                End If
            Else
                ' Every accepted branch ends with the path pointing inside a ChartMessages folder.
                messagesPath = messagesPath & "ChartMessages\"
            End If
        Catch ex As Exception
            If File.Exists("C:\Quaneno\Pictures\ChartMessages\ReadMe.txt") Then
                messagesPath = "C:\Quaneno\Pictures\ChartMessages\"
            ElseIf File.Exists("C:\Pictures\ChartMessages\ReadMe.txt") Then
                messagesPath = "C:\Pictures\ChartMessages\"
            End If
        End Try

        If messagesPath.Length > 0 Then
            If Not messagesPath.EndsWith("\") Then
                messagesPath = messagesPath & "\"
            End If

            ' Tries FileName with ".rtf" first, then FileName exactly as given, both under
            ' RichTextFiles.
            If File.Exists(messagesPath & "RichTextFiles\" & FileName & ".rtf") Then
                Me.RichTextBox1.LoadFile(messagesPath & "RichTextFiles\" & FileName & ".rtf")
                Me.RichTextBox1.Visible = True
                Me.Label1.Visible = True
            ElseIf File.Exists(messagesPath & "RichTextFiles\" & FileName) Then
                Me.RichTextBox1.LoadFile(messagesPath & "RichTextFiles\" & FileName)
                Me.RichTextBox1.Visible = True
                Me.Label1.Visible = True
            Else
                Me.RichTextBox1.Visible = False
                Me.Label1.Visible = False
            End If
        Else
            Me.RichTextBox1.Visible = False
            Me.Label1.Visible = False
        End If
    End Sub
End Class
