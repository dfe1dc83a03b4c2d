' Paints a summary panel with a title, info lines, a people count and two 20-pixel corner buttons,
' and handles clicks on those buttons to hide the panel or toggle the preferences panel. Clicking
' a chart data point opens a modal detail form whose category comes from the first of four item
' groups that contains that point's word. Two helpers scale each remedy item's aiu by its number
' of distinct codes and count entries whose last colon field is a positive number. The paint and
' click handlers share the corner layout, so changing one means changing the other.
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class RemedyForm
    Inherits System.Windows.Forms.Form

    Private Sub PaintRemedySummary(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PicRemedies.Paint
        Dim normalFont As New Font(BaseFont.Name, BaseFont.Size, BaseFont.Style)
        Dim boldFont As New Font(BaseFont.Name, BaseFont.Size, FontStyle.Bold)
        Dim whitePen As New Pen(Color.White, 2)
        Dim top As Single, caption As String, count As Single
        ' Text is stacked top to bottom by adding each measured height, wrapped to the panel
        ' width, to top. Any exception is swallowed, so the panel keeps whatever was drawn before
        ' it, and Finally always disposes the fonts and pen.
        Try
            e.Graphics.DrawString(TitleText, boldFont, Brushes.Black, New RectangleF(0, 0, sender.Width, sender.Height))
            e.Graphics.DrawString(InfoLines(0), normalFont, Brushes.Black, New RectangleF(0, normalFont.Height * 2, sender.Width, sender.Height))
            top = e.Graphics.MeasureString(TitleText, boldFont, sender.Width).Height + e.Graphics.MeasureString(InfoLines(0), normalFont, sender.Width).Height
            ' The number of people is the count of comma-separated parts in InfoLines(1): "a,b,c"
            ' gives 3, and an empty string still gives 1.
            caption = "There were " & InfoLines(1).Split(",").GetLength(0)
            If Not IsNothing(AppState.aSFamilyResults) Then
                ' Modes 2 to 4 scale the link-word count by nFactor of alKingdom entries 0 to 2,
                ' and mode 1 uses the raw count. Any other mode leaves count at 0. For example, 5
                ' link words in mode 3 with nFactor 2 gives 10.
                Select Case DisplayMode
                    Case 4
                        count = AppState.aSFamilyResults(SelectedIndex).aLinkWord.Count * AppState.alKingdom(2).nFactor
                    Case 3
                        count = AppState.aSFamilyResults(SelectedIndex).aLinkWord.Count * AppState.alKingdom(1).nFactor
                    Case 2
                        count = AppState.aSFamilyResults(SelectedIndex).aLinkWord.Count * AppState.alKingdom(0).nFactor
                    Case 1
                        count = AppState.aSFamilyResults(SelectedIndex).aLinkWord.Count
                End Select
                ' Weighting multiplies the mode-adjusted count again by the selected result's ais.
                If UseWeighting = True Then count = count * AppState.aSFamilyResults(SelectedIndex).ais
                caption = caption & " " & count & " people:"
            Else
                caption = caption & " people:"
            End If
            e.Graphics.DrawString(caption, boldFont, Brushes.Black, New RectangleF(0, top, sender.Width, sender.Height))
            top = top + e.Graphics.MeasureString(caption, boldFont, sender.Width).Height
            e.Graphics.DrawString(InfoLines(1), normalFont, Brushes.Black, New RectangleF(0, top, sender.Width, sender.Height))
            top = top + e.Graphics.MeasureString(InfoLines(1), normalFont, sender.Width).Height
            e.Graphics.DrawString("People at risk identified in the graph above are connected by red lines:", boldFont, Brushes.Black, New RectangleF(0, top, sender.Width, sender.Height))
            Using banner As Image = LoadBanner()
                e.Graphics.DrawImage(banner, New Rectangle(sender.Width - 40, 0, 20, 20))
            End Using
            ' The red square with a white cross is the close button at the far right, and the
            ' banner image sits in the 20 pixels just left of it. Both match the regions tested in
            ' HandleRemedyPanelClick.
            e.Graphics.FillRectangle(Brushes.Red, New RectangleF((sender.Width - 21), 0, 20, 20))
            e.Graphics.DrawLine(whitePen, (sender.Width - 19), 3, (sender.Width - 3), 18)
            e.Graphics.DrawLine(whitePen, (sender.Width - 19), 18, (sender.Width - 3), 3)
        Catch
        Finally
            normalFont.Dispose()
            boldFont.Dispose()
            whitePen.Dispose()
        End Try
    End Sub

    Private Sub HandleRemedyPanelClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicRemedies.MouseUp
        ' The close region lies inside the wider X > Width-40 range, so it must be tested first.
        ' In the other order, a click on close would toggle pnlPref instead of hiding the panel.
        If e.Y < 20 And e.X > sender.Width - 20 Then
            sender.Visible = False
        ElseIf e.Y < 20 And e.X > sender.Width - 40 Then
            pnlPref.Visible = Not pnlPref.Visible
        End If
    End Sub

    Private Sub OpenChartPoint(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Chart1.MouseDown
        Dim detailForm As MainForm2, hit As HitTestResult, firstItem, secondItem, thirdItem, fourthItem As AppState.ChartItem
        hit = sender.HitTest(e.X, e.Y)
        ' Clicks on axes, labels or empty plot area are ignored.
        If hit.ChartElementType <> ChartElementType.DataPoint Then Exit Sub
        ' fb is shown only while MainForm2 is being constructed.
        AppState.fb.Show()
        AppState.fb.Refresh()
        detailForm = New MainForm2
        AppState.fb.Hide()
        detailForm._groups = AppState.aSFamilyResults
        detailForm._category = "Risk"
        ' The groups are searched in a fixed order, and each later search runs only while the
        ' category is still "Risk". The first group holding the word therefore wins, and "Risk"
        ' stays if no group holds it.
        For Each firstItem In FirstGroup
            If firstItem.Word = AppState.aSFamilyResults(hit.PointIndex).Word Then detailForm._category = "likeDR" : Exit For
        Next
        If detailForm._category = "Risk" Then
            For Each secondItem In GroupTwoItems
                If secondItem.Word = AppState.aSFamilyResults(hit.PointIndex).Word Then detailForm._category = "ccANDskip" : Exit For
            Next
        End If
        If detailForm._category = "Risk" Then
            For Each thirdItem In GroupThreeItems
                If thirdItem.Word = AppState.aSFamilyResults(hit.PointIndex).Word Then detailForm._category = "allNearbyDR" : Exit For
            Next
        End If
        If detailForm._category = "Risk" Then
            For Each fourthItem In FourthGroup
                If fourthItem.Word = AppState.aSFamilyResults(hit.PointIndex).Word Then detailForm._category = "PCRangeFound" : Exit For
            Next
        End If

        ' hit.PointIndex is used directly as an index into aSFamilyResults.
        detailForm._selectedCode = AppState.aSFamilyResults(hit.PointIndex).Word
        detailForm._groupIndex = hit.PointIndex
        ' ShowDialog blocks until the detail form closes, so the form is disposed only after use.
        detailForm.ShowDialog()
        detailForm.Dispose()
    End Sub

    ''' <summary>
    ''' Each item's d is split on ";" into sections, and only sections that contain a ":"
    ''' contribute. Every colon part is split on ",", and its distinct non-empty codes are
    ''' collected. For example, "x:a,b;y" yields x, a and b from the first section and skips "y", so
    ''' aiu is multiplied by 3. An item with no codes keeps its aiu.
    ''' </summary>
    Public Function ApplyCodeWeights(ByVal items As System.Collections.ArrayList) As System.Collections.ArrayList
        Dim result As New System.Collections.ArrayList, outer, middle, inner As Integer, sections() As String, pairs() As String, codes() As String, distinctCodes As ArrayList, item As AppState.RemedyItem
        For Each item In items
            sections = item.d.Split(";")
            distinctCodes = New ArrayList
            For outer = 0 To sections.GetUpperBound(0)
                pairs = sections(outer).Split(":")
                If pairs.GetUpperBound(0) > 0 Then
                    For middle = 0 To pairs.GetUpperBound(0)
                        codes = pairs(middle).Split(",")
                        For inner = 0 To codes.GetUpperBound(0)
                            If (distinctCodes.IndexOf(codes(inner)) < 0) And (codes(inner).Length > 0) Then distinctCodes.Add(codes(inner))
                        Next
                    Next
                End If
            Next
            If distinctCodes.Count > 0 Then item.aiu = item.aiu * distinctCodes.Count
            result.Add(item)
        Next
        Return result
    End Function

    ''' <summary>
    ''' An entry counts only if it has at least three colon fields and its last field is numeric and
    ''' above zero. "a:b:3" counts, while "a:3", "a:b:-1" and "a:b:x" do not.
    ''' </summary>
    Public Function CountPositiveScores(ByVal entries() As String) As Integer
        Dim count As Integer = 0, index As Integer
        For index = 0 To entries.GetUpperBound(0)
            If entries(index).Split(":").GetUpperBound(0) > 1 Then
                ' IsNumeric runs before the comparison below so that a non-numeric last field is
                ' skipped instead of being converted.
                If IsNumeric(entries(index).Split(":")(entries(index).Split(":").GetUpperBound(0))) Then
                    If entries(index).Split(":")(entries(index).Split(":").GetUpperBound(0)) > 0 Then
                        count = count + 1
                    End If
                End If
            End If
        Next
        Return count
    End Function
End Class
