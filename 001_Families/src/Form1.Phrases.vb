Imports System.IO
Imports DevComponents.DotNetBar

Partial Public Class Form1

    ' The phrase bar, joined from the twin's LoadMenuItems and the digit keys of its HandleKeyDown
    ' (MainForm4.EventHandlers.vb). The phrase file's name is hidden in the twin and is kept as it stands there.
    Friend Const sPhraseFile As String = "ᒯᓊᓖᓒᓕᓒᓎᓜᒗᓍᓊᓝ"

    ''' <summary>The bar that holds LabelItem1 ("Case phrases").</summary>
    Friend Function PhraseBar() As Bar
        For Each oBar As Bar In DotNetBarManager1.Bars
            If oBar.GetItem("LabelItem1") IsNot Nothing Then Return oBar
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Adds one button to the phrase bar for each line of the phrase file in sAppPath, captioned
    ''' with the line; its Tag is the line, which DotNetBar_ItemClick inserts.
    ''' </summary>
    Public Sub LoadMenuItems()
        Dim oBar As Bar = PhraseBar()
        If oBar IsNot Nothing AndAlso File.Exists(sAppPath & sPhraseFile) Then
            Dim fileNumber As Short = CShort(FreeFile())
            FileOpen(fileNumber, sAppPath & sPhraseFile, OpenMode.Input)
            Do While Not EOF(fileNumber)
                Dim line As String = LineInput(fileNumber)
                Dim item As New ButtonItem
                item.Tag = line
                item.ButtonStyle = eButtonStyle.TextOnlyAlways
                item.Text = line
                oBar.Items.Add(item)
            Loop
            oBar.Stretch = True
            oBar.DockOffset = 200
            FileClose(fileNumber)
        End If
    End Sub

    ''' <summary>
    ''' Alt, Ctrl or Ctrl + Alt with a digit key clicks the phrase button of that digit, plus 10 with
    ''' Ctrl and 20 with Ctrl + Alt: the buttons follow LabelItem1 in the phrase file's order.
    ''' </summary>
    Friend Sub PhraseKeyDown(ByVal e As KeyEventArgs)
        Dim oBar As Bar = PhraseBar()
        If e.KeyCode < Keys.D0 Or e.KeyCode > Keys.D9 Or oBar Is Nothing Then Exit Sub
        Dim nItem As Integer = oBar.Items.IndexOf(oBar.GetItem("LabelItem1")) + 1 + (e.KeyCode - Keys.D0)
        If e.Control Then nItem += If(e.Alt, 20, 10)
        If nItem < oBar.Items.Count Then
            DotNetBar_ItemClick(oBar.Items(nItem), New EventArgs)
            e.Handled = True
        End If
    End Sub

End Class
