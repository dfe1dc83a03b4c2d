Imports System.IO
Imports DevComponents.DotNetBar

Partial Public Class Form1

    ' The phrase bar, joined from the twin's LoadMenuItems and the digit keys of its HandleKeyDown
    ' (MainForm4.3.vb). The phrase file's name is hidden in the twin and is kept as it stands there.
    Friend Const sPhraseFile As String = "ᒯᓊᓖᓒᓕᓒᓎᓜᒗᓍᓊᓝ"

    ''' <summary>The bar that holds LabelItem1 ("Case phrases").</summary>
    Friend Function PhraseBar() As Bar
        For Each oBar As Bar In DotNetBarManager1.Bars
            If oBar.GetItem("LabelItem1") IsNot Nothing Then Return oBar
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Adds one button to the phrase bar for each line of the phrase file in sAppPath; its Tag is
    ''' the line, which DotNetBar_ItemClick inserts. Lines 1 to 10 are captioned with Alt and the
    ''' digits 0 to 9, lines 11 to 20 with Ctrl, lines 21 to 30 with Ctrl + Alt; later lines have no key.
    ''' </summary>
    Public Sub LoadMenuItems()
        Dim lineCount As Integer
        Dim oBar As Bar = PhraseBar()
        If oBar IsNot Nothing AndAlso File.Exists(sAppPath & sPhraseFile) Then
            Dim fileNumber As Short = CShort(FreeFile())
            FileOpen(fileNumber, sAppPath & sPhraseFile, OpenMode.Input)
            Do While Not EOF(fileNumber)
                lineCount = lineCount + 1
                Dim line As String = LineInput(fileNumber)
                Dim item As New ButtonItem
                item.Tag = line
                item.ButtonStyle = eButtonStyle.TextOnlyAlways
                Select Case lineCount
                    Case 1 To 10
                        item.Text = "Alt + " & (lineCount - 1).ToString() & " " & line
                    Case 11 To 20
                        item.Text = "Ctrl + " & (lineCount - 11).ToString() & " " & line
                    Case 21 To 30
                        item.Text = "Ctrl + Alt + " & (lineCount - 21).ToString() & " " & line
                    Case Else
                        item.Text = line
                End Select
                oBar.Items.Add(item)
            Loop
            oBar.Stretch = True
            oBar.DockOffset = 200
            FileClose(fileNumber)
        End If
    End Sub

    ''' <summary>
    ''' Alt, Ctrl or Ctrl + Alt with a digit key clicks the phrase button captioned with that key.
    ''' </summary>
    Friend Sub PhraseKeyDown(ByVal e As KeyEventArgs)
        Dim sPrefix As String
        If e.KeyCode < Keys.D0 Or e.KeyCode > Keys.D9 Or PhraseBar() Is Nothing Then Exit Sub
        If e.Alt And e.Control Then
            sPrefix = "Ctrl + Alt + "
        ElseIf e.Alt Then
            sPrefix = "Alt + "
        ElseIf e.Control Then
            sPrefix = "Ctrl + "
        Else
            Exit Sub
        End If
        For Each bi As BaseItem In PhraseBar().Items
            If bi.Text.StartsWith(sPrefix & (e.KeyCode - Keys.D0).ToString & " ") Then
                DotNetBar_ItemClick(bi, New EventArgs)
                e.Handled = True
                Exit For
            End If
        Next
    End Sub

End Class
