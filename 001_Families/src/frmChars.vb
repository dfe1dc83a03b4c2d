' Paints the entries of _allItems into a panel as 199×49 coloured boxes, filling each column top
' to bottom and then moving right, starting from a row chosen by the scroll bar. The box at
' _currentIndex gets an outline, and a timer tick clears that highlight and repaints. Resizing the
' panel recomputes the scroll range from the item count. A comparer orders Entry groups by item
' count, largest first, then by title.
Imports System.Text

Partial Public Class RemedyForm2
    Inherits System.Windows.Forms.Form

    Friend WithEvents pnlLeadingRems As System.Windows.Forms.Panel
    Friend WithEvents vscLRems As System.Windows.Forms.VScrollBar
    Friend WithEvents Timer1 As System.Windows.Forms.Timer

    ''' <summary>
    ''' Analysis data attached to an item; Groups holds Entry values.
    ''' </summary>
    Private Structure AnalysisRow
        Public Header As String
        Public Name As String
        Public Category As String
        Public Notes As ArrayList
        Public Groups As ArrayList
        Public Tags As ArrayList
        Public Links As ArrayList
        Public Subtitle As String
        Public Key As String
        Public Weight As Single
        Public Order As Integer
        ''' <summary>
        ''' Sums Items.Count over Groups through the implicit return variable. Any exception, such
        ''' as Groups being Nothing or holding a non-Entry value, is swallowed, and the total
        ''' reached so far is returned.
        ''' </summary>
        Public Function CountItems() As Integer
            Try
                For Each item As Entry In Groups
                    CountItems += item.Items.Count
                Next
            Catch ex As Exception
            End Try
        End Function
    End Structure

    ''' <summary>
    ''' A titled list of items; RemarkGroupComparer sorts these.
    ''' </summary>
    Friend Structure Entry
        Public Title As String
        Public Items As ArrayList
    End Structure

    Private Sub PaintRemarks(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlLeadingRems.Paint
        ' sender is Object, so Font and Height are resolved late-bound at run time.
        Dim fontName As String = sender.Font.Name
        Dim fontSize As Single = sender.Font.Size
        Dim textFont As New Font(fontName, fontSize + 2)
        Dim item As AppState.RemedyItem
        Dim format As New StringFormat
        Dim prefix As String
        Dim rect As Rectangle
        Dim boxWidth As Integer
        Dim boxLeft As Integer = 0
        ' Starts one box above zero, so the first +50 step places the first box at the top.
        Dim boxTop As Integer = -50
        Dim startIndex As Integer 'The index of the first row
        boxWidth = 199
        startIndex = 0
        Dim pen As New Pen(Color.Yellow, 2)
        ' Skips whole columns. At height 260, 260 \ 50 = 5 boxes per column, so scroll value 3
        ' starts at item 15.
        startIndex = vscLRems.Value * (sender.Height \ 50)
        If startIndex < 0 Then
            startIndex = 0
        End If
        Try
            For i As Integer = startIndex To _allItems.Count - 1
                textFont.Dispose()
                textFont = New Font(fontName, fontSize + 2)
                item = _allItems(i)
                format.Alignment = StringAlignment.Center
                format.LineAlignment = StringAlignment.Near
                boxTop = boxTop + 50
                ' When a box's bottom would pass the panel height, drawing moves to a new column
                ' 200 pixels to the right (199 width plus a 1-pixel gap).
                If boxTop + 49 > sender.Height Then
                    boxLeft = boxLeft + boxWidth + 1
                    boxTop = 0
                End If
                rect = New Rectangle(boxLeft, boxTop, boxWidth, 49)
                Dim row As AnalysisRow = item.Analysis
                Dim fillColor As Color
                ' The first letter of Key picks the fill colour and the outline pen; an empty Key
                ' gives the default sky blue.
                If Not String.IsNullOrEmpty(row.Key) Then
                    prefix = CType(item.Analysis, AnalysisRow).Key.Substring(0, 1)
                Else
                    prefix = ""
                End If
                ' Disposes the previous pen before a new one replaces it.
                pen.Dispose()
                Select Case prefix.ToUpper()
                    Case "M"
                        fillColor = Color.DarkRed
                        pen = New Pen(Color.Yellow, 3)
                    Case "S"
                        fillColor = Color.DarkBlue
                        pen = New Pen(Color.Yellow, 3)
                    Case "O"
                        fillColor = Color.DarkOrange
                        pen = New Pen(Color.Black, 3)
                    Case "E"
                        fillColor = Color.DarkGreen
                        pen = New Pen(Color.Yellow, 3)
                    Case Else
                        fillColor = Color.DeepSkyBlue
                        pen = New Pen(Color.Black, 3)
                End Select
                Using fillBrush As New SolidBrush(fillColor)
                    e.Graphics.FillRectangle(fillBrush, rect)
                End Using
                ' The name is drawn top-centred, 2 points larger than the panel font; the score is
                ' centred in the base font.
                e.Graphics.DrawString(item.Name, textFont, Brushes.White, rect, format)
                textFont.Dispose()
                textFont = New Font(fontName, fontSize)
                format.LineAlignment = StringAlignment.Center
                format.Alignment = StringAlignment.Center
                e.Graphics.DrawString(item.Score.ToString(), textFont, Brushes.White, rect, format)
                format.LineAlignment = StringAlignment.Far
                format.Alignment = StringAlignment.Near
                ' Bottom-left text. Only the first group's title is used, because the loop exits
                ' after one pass.
                If Not IsNothing(item.Analysis) Then
                    Dim lst As New StringBuilder
                    For Each itm As Entry In CType(item.Analysis, AnalysisRow).Groups
                        If lst.Length > 0 Then
                            lst.Append(";")
                        End If
                        lst.Append(itm.Title)
                        Exit For
                    Next
                    e.Graphics.DrawString(lst.ToString(), textFont, Brushes.White, rect, format)
                ElseIf item.Remarks.IndexOf(";") > -1 Then
                    e.Graphics.DrawString(item.Remarks.Split(CChar(";"))(0), textFont, Brushes.White, rect, format)
                End If
                ' Bottom-right text is the subtitle.
                format.Alignment = StringAlignment.Far
                e.Graphics.DrawString(CType(item.Analysis, AnalysisRow).Subtitle, textFont, Brushes.White, rect, format)
                ' Only the box at _currentIndex is outlined.
                If _currentIndex = i Then
                    e.Graphics.DrawRectangle(pen, rect)
                End If
                If boxTop > sender.Height Then
                    Exit Sub
                End If
            Next
        Catch ex As Exception
        Finally
            textFont.Dispose()
            pen.Dispose()
            format.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Clears the highlight and stops the timer; Refresh repaints the panel at once so the outline
    ''' disappears.
    ''' </summary>
    Private Sub OnTimerTick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        _currentIndex = -1
        Timer1.Stop()
        Timer1.Enabled = False
        pnlLeadingRems.Refresh()
    End Sub

    Private Sub OnPanelResize(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlLeadingRems.Resize
        ' Sets the scroll range from the items per column less one. 100 items at height 260 give
        ' 99 \ 4 + 5 = 29. Heights from 50 to 99 use a divisor of one.
        vscLRems.Maximum = ((_allItems.Count - 1) \ Math.Max((pnlLeadingRems.Height \ 50) - 1, 1)) + 5
    End Sub

    ''' <summary>
    ''' Runs AppState.RTEName through the shell when it is non-empty.
    ''' </summary>
    Private Sub OnOpenLinkClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnhelp.Click
        If AppState.RTEName.Length > 0 Then
            Process.Start(AppState.RTEName)
        End If
    End Sub
End Class

''' <summary>
''' Entries with more Items sort first, and ties fall back to Title ascending. For counts 3 and 5,
''' countX.CompareTo(countY) is -1, so Compare returns 1 and x goes after y.
''' </summary>
Friend Class RemarkGroupComparer
    Implements IComparer
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim entry As RemedyForm2.Entry = CType(x, RemedyForm2.Entry)
        Dim countX As Integer = entry.Items.Count
        entry = CType(y, RemedyForm2.Entry)
        Dim countY As Integer = entry.Items.Count
        If countX.CompareTo(countY) = 0 Then
            entry = CType(x, RemedyForm2.Entry)
            Dim other As RemedyForm2.Entry = CType(y, RemedyForm2.Entry)
            Return entry.Title.CompareTo(other.Title)
        Else
            Return -(countX.CompareTo(countY))
        End If
    End Function
End Class
