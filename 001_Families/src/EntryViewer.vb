' Shows one entry for the key in _currentKey, which must be set with _sections before the form
' loads. The Load handler builds two strings in Txts: the capitalized family text found by binary
' search, and the distinct definitions joined with a separator. It then measures the same four
' text blocks that the Paint handler draws, so the scrollbar range fits the content. Scrolling
' repaints the panel with every block shifted up by the scroll value.
Option Explicit On

Imports System.Text
Imports System.Drawing
Imports System.Windows.Forms
Public Class EntryViewer
    ''' <summary>
    ''' This key is used for the binary search, is matched against each result's Word, is drawn as
    ''' the heading and is part of the file path opened in the browser.
    ''' </summary>
    Friend _currentKey As String = TextLookup.a("")
    ''' <summary>
    ''' Must not be Nothing when the form loads, because GetUpperBound is called on it; every
    ''' aLinkWord entry is cast to AppState.Record.
    ''' </summary>
    Friend _sections() As AppState.ChartItem = Nothing
    ''' <summary>
    ''' This serves as the loop counter for both loops in the Load handler, so after loading it
    ''' keeps whatever value the last loop left.
    ''' </summary>
    Friend _sectionIndex As Integer
    ''' <summary>
    ''' Txts(0) holds the family text and Txts(1) the joined definitions; they are filled during
    ''' Load and read on every Paint.
    ''' </summary>
    Private Txts(1) As String
    Public Sub New()
        'Aqui cargamos los valores iniciales del  formulario

        InitializeComponent()
    End Sub
    Private Sub Main(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Txts(0) = TextLookup.a("")
        Txts(1) = TextLookup.a("")
        Dim j As Integer
        Dim Length As Integer
        Dim Font As Drawing.Font
        Dim bs_comparer As Comparers.CodeComparer
        Dim Graph As Drawing.Graphics
        Dim TextArea As Drawing.Rectangle
        Dim WindowTitle As String = TextLookup.a("ᒴᓒᓗᓐᓍᓘᓖᒉᒽᓑᓎᓖᓎᓜ")
        Dim Index As Integer
        Dim Definition As String
        Dim Def As AppState.Record
        bs_comparer = New Comparers.CodeComparer
        ' BinarySearch needs AppState.aSFamily sorted in the order CodeComparer defines. A negative
        ' result means no match, and Txts(0) then stays empty.
        Index = Array.BinarySearch(AppState.aSFamily, _currentKey, bs_comparer)
        If Index > -1 Then
            If AppState.aSFamily(Index).b.Length > 0 Then
                ' Only the first character is upper-cased, so "abc" becomes "Abc". The length
                ' check is needed because Substring(1) would throw on an empty string.
                Txts(0) = AppState.aSFamily(Index).b.Substring(0, 1).ToUpper + AppState.aSFamily(Index).b.Substring(1)
            Else
                Txts(0) = TextLookup.a("")
            End If
        End If
        Dim Definitions As New StringBuilder
        'Here we get all the alternative definitions which we checked before
        For _sectionIndex = 0 To AppState.aSFamilyResults.GetUpperBound(0)
            ' Only the first aSFamilyResults item matching the key with a non-null text is used, because both
            ' branches below leave the loop.
            If AppState.aSFamilyResults(_sectionIndex).Word = _currentKey AndAlso Not IsNothing(AppState.aSFamilyResults(_sectionIndex).c) Then
                Definition = AppState.aSFamilyResults(_sectionIndex).c
                ' IndexOf is a substring test, so a definition contained anywhere in the text
                ' already built is treated as a duplicate and not added.
                If Definitions.ToString.IndexOf(Definition) <> -1 Then Exit For
                If Definitions.Length > 0 Then Definitions.Append(TextLookup.a("ᒕᒉ"))
                Definitions.Append(Definition)
                Exit For
            End If
        Next
        ' Adds each linked record's text from every section unless it already appears as a
        ' substring; for example, with "big cat" already present, "cat" is skipped.
        For _sectionIndex = 0 To _sections.GetUpperBound(0)
            For j = 0 To _sections(_sectionIndex).aLinkWord.Count - 1
                Def = CType(_sections(_sectionIndex).aLinkWord(j), AppState.Record)
                Definition = Def.a
                If Definitions.ToString.IndexOf(Definition) = -1 Then
                    If Definitions.Length > 0 Then Definitions.Append(TextLookup.a("ᒕᒉ"))
                    Definitions.Append(Definition)
                End If
            Next
        Next
        If Definitions.Length > 0 Then
            Txts(1) = Definitions.ToString.Substring(0, 1).ToUpper + Definitions.ToString.Substring(1)
        End If
        ' This measurement must match DefinitionPanel's fonts, indents and wrap widths, or the
        ' scroll range will not fit what is drawn. Only the measured heights are summed; the Y
        ' values are not used.
        Graph = Panel1.CreateGraphics
        Font = New Drawing.Font(TextLookup.a("ᒽᓊᓑᓘᓖᓊ"), 14, Drawing.FontStyle.Bold)
        TextArea.X = 0
        TextArea.Y = 0
        ' Here sender is the form, while in the Paint handler it is Panel1, so the wrap widths
        ' come from different controls.
        TextArea.Width = CInt(sender.Width - 12)
        TextArea.Height = 20
        Length = CInt(Graph.MeasureString(_currentKey, Font, TextArea.Width).Height)
        Font.Dispose()
        Font = New Drawing.Font(TextLookup.a("ᒽᓊᓑᓘᓖᓊ"), 12, Drawing.FontStyle.Regular)
        TextArea.X = 10
        TextArea.Width = TextArea.Width - 10
        TextArea.Y = TextArea.Height
        Length = CInt(Length + Graph.MeasureString(Txts(0), Font, TextArea.Width).Height)
        Font.Dispose()
        Font = New Drawing.Font(TextLookup.a("ᒽᓊᓑᓘᓖᓊ"), 12, Drawing.FontStyle.Bold)
        TextArea.X = 0
        TextArea.Y = TextArea.Y + TextArea.Height
        Length = CInt(Length + Graph.MeasureString(TextLookup.a("ᒴᓒᓗᓐᓍᓘᓖᒉᓠᓘᓛᓍᓜᒉᓊᓗᓍᒉᓎᓡᓙᓛᓎᓜᓜᓒᓘᓗᓜᒉᓏᓘᓞᓗᓍᒉᓒᓗᒉᓌᓞᓛᓛᓎᓗᓝᒉᓌᓊᓜᓎᒣ"), Font, TextArea.Width).Height)
        Font.Dispose()
        Font = New Drawing.Font(TextLookup.a("ᒽᓊᓑᓘᓖᓊ"), 12, Drawing.FontStyle.Regular)
        TextArea.Y = TextArea.Y + TextArea.Height
        TextArea.X = 10
        Length = CInt(Length + Graph.MeasureString(Txts(1), Font, TextArea.Width).Height)
        Font.Dispose()
        Graph.Dispose()
        ' A 20% margin is added; for example, 500 pixels of text becomes 600, and with a 400-pixel
        ' panel the Maximum is 200.
        Length = CInt(Length * 1.2)
        If Length - Panel1.Height > 0 Then
            VScrollBar1.Maximum = (Length - Panel1.Height)
        Else
            VScrollBar1.Visible = False 'No need for scrollbar if there is no text to scroll up
        End If
        VScrollBar1.Value = 0
        ' The page opens only if the file built from the application path and the key exists;
        ' otherwise the browser stays empty.
        If IO.File.Exists(AppState.sAppPath + TextLookup.a("ᒯᓊᓖᓜᒭᓊᓝᓊᓅ") + _currentKey + TextLookup.a("ᒗᓑᓝᓖ")) Then
            WebBrowser1.Navigate(New Uri(AppState.sAppPath + TextLookup.a("ᒯᓊᓖᓜᒭᓊᓝᓊᓅ") + _currentKey + TextLookup.a("ᒗᓑᓝᓖ")))
        End If
        ' Leaves a 32-pixel margin on the left, the right and the top of the primary screen's
        ' working area.
        Me.SetBounds(32, 32, Screen.PrimaryScreen.WorkingArea.Width - 64, Screen.PrimaryScreen.WorkingArea.Height - 32)
        'the visible part of the form is set to the optimum
    End Sub
    'This prints the definitions to the panel if the need arises
    Private Sub DefinitionPanel(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint
        'Again ... in lack of a better solution we simply print the content
        Dim Font As New Drawing.Font(TextLookup.a("ᒽᓊᓑᓘᓖᓊ"), 14, Drawing.FontStyle.Bold)
        Dim TextArea As Drawing.Rectangle
        TextArea.X = 0
        ' Starting at minus the scroll value shifts every block up together, so the blocks stay
        ' one below another.
        TextArea.Y = -VScrollBar1.Value
        TextArea.Width = CInt(sender.Width - 12)
        TextArea.Height = 20
        ' Each block's height is measured at its wrap width, so the next block begins directly
        ' below it.
        TextArea.Height = CInt(e.Graphics.MeasureString(_currentKey, Font, TextArea.Width).Height)
        e.Graphics.DrawString(_currentKey, Font, Brushes.Black, TextArea)
        Font.Dispose()
        Font = New Drawing.Font(TextLookup.a("ᒽᓊᓑᓘᓖᓊ"), 12, Drawing.FontStyle.Regular)
        TextArea.X = 10
        TextArea.Width = TextArea.Width - 10
        TextArea.Y = TextArea.Y + TextArea.Height
        TextArea.Height = CInt(e.Graphics.MeasureString(Txts(0), Font, TextArea.Width).Height)
        e.Graphics.DrawString(Txts(0), Font, Brushes.Black, TextArea)
        Font.Dispose()
        Font = New Drawing.Font(TextLookup.a("ᒽᓊᓑᓘᓖᓊ"), 12, Drawing.FontStyle.Bold)
        TextArea.X = 0
        TextArea.Y = TextArea.Y + TextArea.Height
        TextArea.Height = CInt(e.Graphics.MeasureString(TextLookup.a("ᒴᓒᓗᓐᓍᓘᓖᒉᓠᓘᓛᓍᓜᒉᓊᓗᓍᒉᓎᓡᓙᓛᓎᓜᓜᓒᓘᓗᓜᒉᓏᓘᓞᓗᓍᒉᓒᓗᒉᓌᓞᓛᓛᓎᓗᓝᒉᓌᓊᓜᓎᒣ"), Font, TextArea.Width).Height)
        e.Graphics.DrawString(TextLookup.a("ᒴᓒᓗᓐᓍᓘᓖᒉᓠᓘᓛᓍᓜᒉᓊᓗᓍᒉᓎᓡᓙᓛᓎᓜᓜᓒᓘᓗᓜᒉᓏᓘᓞᓗᓍᒉᓒᓗᒉᓌᓞᓛᓛᓎᓗᓝᒉᓌᓊᓜᓎᒣ"), Font, Brushes.Black, TextArea)
        Font.Dispose()
        Font = New Drawing.Font(TextLookup.a("ᒽᓊᓑᓘᓖᓊ"), 12, Drawing.FontStyle.Regular)
        TextArea.Y = TextArea.Y + TextArea.Height
        TextArea.X = 10
        TextArea.Height = CInt(e.Graphics.MeasureString(Txts(1), Font, TextArea.Width).Height)
        e.Graphics.DrawString(Txts(1), Font, Brushes.Black, TextArea)
        Font.Dispose()
    End Sub
    'This is what happens when we click on a definition
    Private Sub DefinitionClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim frmDefinition As New RemarkViewForm
        ' The sender is read late-bound, so it must expose a Text property; that text becomes the
        ' file name shown.
        frmDefinition.FileName = sender.Text
        frmDefinition.Show()
    End Sub
    'Following functions manage the design part of the form
    Private Sub WebBrowser1_DocumentCompleted(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles WebBrowser1.DocumentCompleted
        ' Restores the normal cursor that was set while the page was loading.
        Cursor.Current = System.Windows.Forms.Cursors.Default
        Me.Refresh()
    End Sub
    Private Sub WebBrowser1_Navigating(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserNavigatingEventArgs) Handles WebBrowser1.Navigating
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Me.Refresh()
    End Sub
    Private Sub VScrollBar1_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles VScrollBar1.Scroll
        ' Refresh repaints the panel straight away, so DefinitionPanel redraws using the new
        ' scroll value.
        Panel1.Refresh()
    End Sub
End Class
