' Shows a scrollable detail popup for whichever entry is clicked in one of two four-column list
' panels, and also holds the grade-based list merging, synonym lookup, resize, option and print
' handlers of the form. On mouse-up, ShowRemedyPopup picks an item from a column list and parks it
' in Panel6.Tag; PaintRemedyPopup then draws that item, scrolled by VScrollBar3. A 10-pixel close
' box at Panel6's top right is drawn by the paint handler and hit-tested by ClosePopupOnClick, so
' both must keep the same geometry. CombineHighestGrades and ResolveSynonym return values without
' touching the popup.
Imports System.Text

Partial Public Class RemedyForm
    Inherits System.Windows.Forms.Form

    Private Sub ShowRemedyPopup(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Panel4.MouseUp, Panel5.MouseUp
        Dim items As ArrayList
        Dim panelWidth, fontHeight As Single
        Dim index, scrollOffset As Integer
        panelWidth = CType(sender, Panel).Width
        fontHeight = CType(sender, Panel).Font.Height
        ' A zero font height would make the row division below infinite, so it falls back to 1.
        If fontHeight = 0.0 Then fontHeight = 1.0!
        ' The Tag value "Original" selects the first panel's scroll bar and lists; any other Tag
        ' selects the second set.
        If sender.Tag = "Original" Then
            scrollOffset = VScrollBar1.Value
            ' The usable width excludes the scroll bar strip, so clicks over the strip give a
            ' column ratio of 1 or more, match no Case below, and leave Panel6.Tag unchanged.
            panelWidth -= VScrollBar1.Width
        Else
            scrollOffset = VScrollBar2.Value
            panelWidth -= VScrollBar2.Width
        End If
        ' The popup is moved into the clicked panel and opens at the click height, or is pinned to
        ' the panel bottom when it would otherwise overflow.
        Panel6.Parent = sender
        If e.Y + Panel6.Height > sender.Height Then
            Panel6.SetBounds(0, sender.Height - Panel6.Height, panelWidth, Panel6.Height)
        Else
            Panel6.SetBounds(0, e.Y, panelWidth, Panel6.Height)
        End If
        ' The Integer assignment rounds the result. With font height 16 and scroll offset 3, e.Y
        ' 30 gives 1.875 - 0.5 = 1.375, so row 4; e.Y 40 gives exactly 2, so row 5.
        index = e.Y / fontHeight - 0.5 + scrollOffset
        If index < 0 Then index = 0
        ' The click's fraction of the usable width picks one of four equal columns, each backed by
        ' its own list for each panel.
        Select Case e.X / panelWidth
            Case Is < 0.25F
                If sender.Tag = "Original" Then
                    items = _firstQuarterPrimary
                Else
                    items = _exportRows
                End If
                If index >= 0 And index < items.Count Then
                    Panel6.Tag = items.Item(index)
                Else
                    Panel6.Tag = Nothing
                End If
            Case Is < 0.5F
                If sender.Tag = "Original" Then
                    items = _blueItemsFirst
                Else
                    items = _blueItemsSecond
                End If
                If index >= 0 And index < items.Count Then
                    Panel6.Tag = items.Item(index)
                Else
                    Panel6.Tag = Nothing
                End If
            Case Is < 0.75F
                If sender.Tag = "Original" Then
                    items = _redItemsFirst
                Else
                    items = _redItemsSecond
                End If
                If index >= 0 And index < items.Count Then
                    Panel6.Tag = items.Item(index)
                Else
                    Panel6.Tag = Nothing
                End If
            Case Is < 1.0!
                If sender.Tag = "Original" Then
                    items = _lastQuarterPrimary
                Else
                    items = _favoriteItems
                End If
                If index >= 0 And index < items.Count Then
                    Panel6.Tag = items.Item(e.Y / fontHeight - 0.5 + scrollOffset)
                Else
                    Panel6.Tag = Nothing
                End If
        End Select
        ' Every new selection restarts the popup at its first line.
        VScrollBar3.Value = 0
        ' A click past the end of a list leaves Tag empty, so the popup stays hidden.
        Panel6.Visible = Panel6.Tag IsNot Nothing
        Panel6.Refresh()
    End Sub

    Private Sub ClosePopupOnClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Panel6.MouseUp
        ' Hides the popup only when the click falls in the 10 by 10 box at the top right, just
        ' left of VScrollBar3, where the red X is painted.
        If e.X > sender.Width - 10 - VScrollBar3.Width And e.Y < 10 Then sender.Visible = False
    End Sub

    Private Sub PaintRemedyPopup(ByVal sender As Object, ByVal e As PaintEventArgs) Handles Panel6.Paint
        Dim sectionIndex, partIndex As Integer
        Dim textBrush As SolidBrush = Nothing
        Dim popupFont As Font
        Dim boldFont As Font = Nothing
        Dim item As AppState.RemedyItem
        Dim parts(), sections() As String
        Dim details As StringBuilder
        Dim y As Integer
        Dim ex As Exception
        Try
            textBrush = New SolidBrush(Color.Black)
            popupFont = sender.Font
            boldFont = New Font(popupFont, FontStyle.Bold)
            ' Each scroll step moves the content up one font height; starting y negative scrolls
            ' every line drawn below.
            y = -VScrollBar3.Value * popupFont.Height
            Using framePen As New Pen(textBrush)
                e.Graphics.DrawRectangle(framePen, New Rectangle(0, 0, CInt(sender.Width - 1), CInt(sender.Height - 1)))
            End Using
            item = CType(sender.Tag, AppState.RemedyItem)
            e.Graphics.DrawString(item.Name & "  ID:" & item.Id & "  SpNr:" & CInt(item.Grade).ToString, boldFont, textBrush, 0, y)
            ' Details is a ";"-separated list of sections, each "heading:part:part…". For
            ' "A:x:y;B:z" the popup shows bold "A" over "x; y", then bold "B" over "z".
            sections = item.Details.Split(CChar(";"))
            For sectionIndex = 0 To sections.GetUpperBound(0)
                parts = sections(sectionIndex).Split(CChar(":"))
                ' Section text is drawn two font heights below y, leaving room for the bold header
                ' line.
                e.Graphics.DrawString(parts(0), boldFont, textBrush, New RectangleF(0, y + sender.Font.Height * 2, sender.Width - VScrollBar3.Width, sender.Height))
                y += e.Graphics.MeasureString(parts(0), boldFont, sender.Width - VScrollBar3.Width).Height
                details = New StringBuilder
                For partIndex = 1 To parts.GetUpperBound(0)
                    If details.Length > 0 Then details.Append("; ")
                    details.Append(parts(partIndex))
                Next

                ' Any "<BR>" markers inside the body become "; " so the body stays on one run of
                ' wrapped text.
                e.Graphics.DrawString(details.ToString.Replace("<BR>", "; "), popupFont, textBrush, New RectangleF(5, y + sender.Font.Height * 2, sender.Width - VScrollBar3.Width - 5, sender.Height))
                y += e.Graphics.MeasureString(details.ToString.Replace("<BR>", "; "), boldFont, sender.Width - VScrollBar3.Width).Height
            Next
            ' Each brush is disposed before the variable takes a new one; the last one is released
            ' in Finally.
            textBrush.Dispose()
            textBrush = New SolidBrush(Color.Red)
            e.Graphics.FillRectangle(textBrush, New Rectangle(sender.Width - 10 - VScrollBar3.Width, 0, 10, 10))
            textBrush.Dispose()
            textBrush = New SolidBrush(Color.White)
            e.Graphics.DrawString("X", sender.Font, textBrush, New RectangleF(CSng(sender.Width - 10 - VScrollBar3.Width), 0 - 2, 10, sender.Font.Height))
        Catch ex

        Finally
            If textBrush IsNot Nothing Then textBrush.Dispose()
            ' Only the bold copy is disposed here; popupFont is the panel's own font.
            If boldFont IsNot Nothing Then boldFont.Dispose()
        End Try

    End Sub

    Private Sub ResizeListPanels(ByVal sender As Object, ByVal e As EventArgs) Handles Panel2.Resize
        ' Keeps Panel2 just below the chart top by one button height and gives Panel4 half of
        ' Panel2's width.
        Panel2.Top = Chart1.Top + Button1.Height
        Panel4.Width = CInt(sender.Width / 2)
    End Sub

    Private Sub RefreshPopupOnScroll(ByVal sender As Object, ByVal e As EventArgs) Handles VScrollBar3.ValueChanged
        ' The paint offset depends on VScrollBar3.Value, so each scroll change repaints the popup.
        Panel6.Refresh()
    End Sub

    Private Sub RecalculateOnOptionClick(ByVal sender As Object, ByVal e As EventArgs) Handles CheckBox2.Click, CheckBox4.Click, CheckBox5.Click
        If Not _isLoaded Then
            ' Reruns RefreshResults as if Button1 were clicked, but only while _isLoaded is False.
            RefreshResults(Button1, New EventArgs)
        End If
    End Sub

    ''' <summary>
    ''' Each of the three lists must be sorted in the order IdComparer uses, since every lookup is a
    ''' BinarySearch by Name. The candidates come back in their input order, and the three lists are
    ''' changed in place.
    ''' </summary>
    Private Function CombineHighestGrades(ByRef firstList As ArrayList, ByRef secondList As ArrayList, ByRef thirdList As ArrayList, ByVal candidates As ArrayList) As ArrayList
        Dim firstMatch As Integer
        Dim result As ArrayList
        Dim candidate As AppState.RemedyItem
        Dim comparer As Comparers.IdComparer = New Comparers.IdComparer
        result = New ArrayList
        Dim secondMatch, thirdMatch As Integer
        For Each candidate In candidates
            ' A missing name counts as grade -1, so a candidate found in no list is kept unmarked
            ' whenever its grade is 0 or more.
            If firstList.BinarySearch(candidate.Name, comparer) > -1 Then
                firstMatch = CType(firstList.Item(firstList.BinarySearch(candidate.Name, comparer)), AppState.RemedyItem).Grade
            Else
                firstMatch = -1
            End If
            If secondList.BinarySearch(candidate.Name, comparer) > -1 Then
                secondMatch = CType(secondList.Item(secondList.BinarySearch(candidate.Name, comparer)), AppState.RemedyItem).Grade
            Else
                secondMatch = -1
            End If
            If thirdList.BinarySearch(candidate.Name, comparer) > -1 Then
                thirdMatch = CType(thirdList.Item(thirdList.BinarySearch(candidate.Name, comparer)), AppState.RemedyItem).Grade
            Else
                thirdMatch = -1
            End If
            ' A candidate must beat every match strictly. With grade 3 against a grade-2 match in
            ' firstList, the candidate stays unmarked and the firstList entry is marked; at grade
            ' 2 against 2 the candidate itself is marked.
            If candidate.Grade > firstMatch And candidate.Grade > secondMatch And candidate.Grade > thirdMatch Then
                result.Add(candidate)
                If thirdMatch > -1 Then
                    thirdMatch = thirdList.BinarySearch(candidate.Name, comparer)
                    If thirdMatch > -1 Then
                        candidate = CType(thirdList.Item(thirdMatch), AppState.RemedyItem)
                        candidate.MarkDuplicate()
                        ' The marked item is written back into the list at the same position.
                        thirdList.Item(thirdMatch) = candidate
                    End If
                End If

                If secondMatch > -1 Then
                    secondMatch = secondList.BinarySearch(candidate.Name, comparer)
                    If secondMatch > -1 Then
                        candidate = CType(secondList.Item(secondMatch), AppState.RemedyItem)
                        candidate.MarkDuplicate()
                        secondList.Item(secondMatch) = candidate
                    End If
                End If

                If firstMatch > -1 Then
                    firstMatch = firstList.BinarySearch(candidate.Name, comparer)
                    If firstMatch > -1 Then
                        candidate = CType(firstList.Item(firstMatch), AppState.RemedyItem)
                        candidate.MarkDuplicate()
                        firstList.Item(firstMatch) = candidate
                    End If
                End If
            Else
                ' A candidate that ties or loses is still returned, only marked as a duplicate.
                candidate.MarkDuplicate()
                result.Add(candidate)
            End If
        Next
        Return result
    End Function

    Public Function ResolveSynonym(ByVal remedyName As String) As String
        If AppState.SynonymsEnabled Then
            Dim index As Integer
            Dim comparer As Comparers.UpperKeyComparer = New Comparers.UpperKeyComparer
            ' A name that is itself a key in SynonymGroups (found case-insensitively through
            ' UpperKeyComparer) is kept when its lower-case form is already in SelectedNames.
            If AppState.SynonymGroups.BinarySearch(remedyName.ToUpper, comparer) > -1 AndAlso AppState.SelectedNames.IndexOf(remedyName.ToLower) > -1 Then Return remedyName
            For index = 0 To AppState.SynonymGroups.Count - 1
                ' Each group is a "<BR>"-joined string whose first entry is the main name. The
                ' index must be above 0, so only a later entry of a group matches. For
                ' "ABC<BR>XYZ", input "xyz" resolves to "ABC" when "abc" is selected.
                If Array.IndexOf(AppState.SynonymGroups.Item(index).Split(New String() {"<BR>"}, StringSplitOptions.None), remedyName.ToUpper) > 0 Then
                    If AppState.SelectedNames.IndexOf(AppState.SynonymGroups.Item(index).Split(New String() {"<BR>"}, StringSplitOptions.None)(0).ToLower) > -1 Then Return AppState.SynonymGroups.Item(index).Split(New String() {"<BR>"}, StringSplitOptions.None)(0)
                End If
            Next
        End If
        ' With synonyms off, or with no selected main name found, the input is returned unchanged.
        Return remedyName
    End Function

    Private Sub PrintWithDialog(ByVal sender As Object, ByVal e As EventArgs) Handles Button4.Click
        Dim dialog As New PrintDialog
        dialog.Document = PrintDocument1
        ' Page-range selection is turned off, so the dialog offers only whole-document printing.
        dialog.AllowSomePages = False
        If dialog.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            PrintDocument1.Print()
        End If
    End Sub
End Class
