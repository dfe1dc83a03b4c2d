' Draws two scrollable four-column lists of remedy items on Panel4 and Panel5, and opens a detail
' panel when a row is clicked. Panel4 uses VScrollBar1 and the Primary column lists, while Panel5
' uses VScrollBar2 and the Secondary lists. The choice between them is made by comparing the
' sender's Name string. PaintBars and ShowDetailPanel both map positions the same way: each
' quarter of the width, minus the scroll bar, is one column, each row is one font height tall, and
' the scroll bar's Value counts rows. Panel6 is the shared detail panel, moved into whichever list
' panel was clicked and hidden again on scrolling or a corner click.
Partial Public Class RemedyForm2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents is needed so the Handles clauses below can attach to these controls' events.
    ''' </summary>
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents VScrollBar3 As System.Windows.Forms.VScrollBar
    Friend WithEvents Button1 As System.Windows.Forms.Button

#Region "Forms and stuff"

    ''' <summary>
    ''' Paints one list panel. It draws four coloured quarter-width stripes, then the ait text of
    ''' each item centred in its column, then a black border.
    ''' </summary>
    Private Sub PaintBars(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel5.Paint, Panel4.Paint
        Dim item As AppState.RemedyItem
        Dim textBrush, accentBrush, fillBrush As System.Drawing.SolidBrush
        Dim comparer As Comparers.CodeComparer = New Comparers.CodeComparer
        Dim itemFont As Font = CType(sender.Font, Font)
        Dim layout As Comparers.PrintLayout = New Comparers.PrintLayout
        Dim centered As StringFormat = New StringFormat
        Dim firstItem As AppState.RemedyItem

        Dim column3Row, column4Row, column1Row, column2Row As Integer
        Dim startValue As Integer
        Dim items As ArrayList

        centered.Alignment = Drawing.StringAlignment.Center


        Dim bar As System.Windows.Forms.VScrollBar
        If sender.Name = "Panel4" Then
            bar = VScrollBar1
        Else
            bar = VScrollBar2
        End If
        ' The scroll bar's width is excluded so the four columns never lie under the bar.
        Dim areaWidth As Single = sender.Width - bar.Width

        fillBrush = New System.Drawing.SolidBrush(Drawing.Color.FromArgb(255, 182, 253, 186))
        e.Graphics.FillRectangle(fillBrush, New Drawing.RectangleF(0, 0, areaWidth * 1 / 4, sender.Height))
        fillBrush.Dispose()
        fillBrush = New System.Drawing.SolidBrush(Drawing.Color.FromArgb(255, 172, 233, 255))
        e.Graphics.FillRectangle(fillBrush, New Drawing.RectangleF(areaWidth * 1 / 4, 0, areaWidth * 1 / 4, sender.Height))
        fillBrush.Dispose()
        fillBrush = New System.Drawing.SolidBrush(Drawing.Color.FromArgb(255, 255, 197, 197))
        e.Graphics.FillRectangle(fillBrush, New Drawing.RectangleF(areaWidth * 2 / 4, 0, areaWidth * 1 / 4, sender.Height))
        fillBrush.Dispose()
        fillBrush = New System.Drawing.SolidBrush(Drawing.Color.FromArgb(255, 235, 236, 255))
        e.Graphics.FillRectangle(fillBrush, New Drawing.RectangleF(areaWidth * 3 / 4, 0, areaWidth * 1 / 4, sender.Height))
        fillBrush.Dispose()

        textBrush = New System.Drawing.SolidBrush(Drawing.Color.Black)

        ' Counters start at -1 because each loop adds one before drawing, so the first item lands
        ' on row 0.
        column1Row = -1
        column3Row = -1
        column2Row = -1
        column4Row = -1

        'arraylist with items
        If sender.Name = "Panel4" Then
            items = PrimaryColumn1Items
        Else
            items = SecondaryColumn1Items
        End If

        If items.Count > 0 Then
            firstItem = CType(items.Item(0), AppState.RemedyItem)
            startValue = firstItem.aiu
        Else
            startValue = 0
        End If

        accentBrush = New SolidBrush(Drawing.Color.FromArgb(255, 132, 255, 136))

        For Each item In items
            column1Row += 1
            ' Rows are shifted up by bar.Value whole rows: with Value 3 and a font height of 13,
            ' item 5 is drawn at y = (5 - 3) * 13 = 26. Items above the scroll position get
            ' negative y and fall outside the panel.
            e.Graphics.DrawString(item.ait, itemFont, textBrush, New Drawing.RectangleF(0, (column1Row - bar.Value) * itemFont.Height, areaWidth * 1 / 4, itemFont.Height), centered)
        Next item

        If sender.Name = "Panel4" Then
            items = PrimaryColumn2Items
        Else
            items = SecondaryColumn2Items
        End If

        If items.Count > 0 Then
            firstItem = CType(items.Item(0), AppState.RemedyItem)
            startValue = firstItem.aiu
        Else
            startValue = 0
        End If

        accentBrush.Dispose()
        accentBrush = New SolidBrush(Drawing.Color.FromArgb(255, 152, 213, 255))

        For Each item In items
            column2Row += 1
            e.Graphics.DrawString(item.ait, itemFont, textBrush, New Drawing.RectangleF(areaWidth * 1 / 4, (column2Row - bar.Value) * itemFont.Height, areaWidth * 1 / 4, itemFont.Height), centered)
        Next item

        If sender.Name = "Panel4" Then
            items = PrimaryColumn3Items
        Else
            items = SecondaryColumn3Items
        End If

        If items.Count > 0 Then
            firstItem = CType(items.Item(0), AppState.RemedyItem)
            startValue = firstItem.aiu
        Else
            startValue = 0
        End If

        accentBrush.Dispose()
        accentBrush = New SolidBrush(Drawing.Color.FromArgb(255, 255, 167, 167))

        For Each item In items
            column3Row += 1
            e.Graphics.DrawString(item.ait, itemFont, textBrush, New Drawing.RectangleF(areaWidth * 2 / 4, (column3Row - bar.Value) * itemFont.Height, areaWidth * 1 / 4, itemFont.Height), centered)
        Next item

        If sender.Name = "Panel4" Then
            items = PrimaryColumn4Items
        Else
            items = SecondaryColumn4Items
        End If

        If items.Count > 0 Then
            firstItem = CType(items.Item(0), AppState.RemedyItem)
            startValue = firstItem.aiu
        Else
            startValue = 0
        End If

        accentBrush.Dispose()
        accentBrush = New SolidBrush(Drawing.Color.FromArgb(255, 215, 216, 255))

        For Each item In items
            column4Row += 1
            ' Same layout as the other three loops, with the rectangle starting at three quarters
            ' of areaWidth.
            e.Graphics.DrawString(item.ait, itemFont, textBrush, New Drawing.RectangleF(areaWidth * 3 / 4, (column4Row - bar.Value) * itemFont.Height, areaWidth / 4, itemFont.Height), centered)
        Next item


        Using borderPen As New Pen(textBrush)
            e.Graphics.DrawRectangle(borderPen, New Rectangle(0, 0, sender.Width, sender.Height))
        End Using

        textBrush.Dispose()
        accentBrush.Dispose()
    End Sub
#End Region

    ''' <summary>
    ''' Scrolling changes which item sits on each row, so the panel is repainted and the detail
    ''' panel is hidden, because its Tag no longer matches the row under it.
    ''' </summary>
    Private Sub RefreshBarPanel(ByVal sender As Object, ByVal e As System.EventArgs) Handles VScrollBar1.ValueChanged
        Panel4.Refresh()
        Panel6.Visible = False
    End Sub


    ''' <summary>
    ''' Counterpart for Panel5 and VScrollBar2. It hides the same shared Panel6.
    ''' </summary>
    Private Sub RefreshMainPanelAndHideDetail(ByVal sender As Object, ByVal e As System.EventArgs) Handles VScrollBar2.ValueChanged
        Panel5.Refresh()
        Panel6.Visible = False
    End Sub

#Region "Accent Tool"

    ''' <summary>
    ''' Works out which column and row was clicked, stores that item in Panel6.Tag, shows its text
    ''' on Button1 with the column's dark accent colour, and shows Panel6 over the clicked panel.
    ''' </summary>
    Private Sub ShowDetailPanel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel5.MouseUp, Panel4.MouseUp
        'arraylist with items
        Dim items As ArrayList = New ArrayList
        Dim accent As Color
        Dim rowHeight As Single
        Dim row, scrollValue As Integer
        Dim areaWidth As Single = sender.Width
        Dim position As Single

        rowHeight = CType(sender, Panel).Font.Height
        ' Guards against a zero font height so the row division below stays finite.
        If rowHeight = 0 Then rowHeight = 1

        If sender.Name = "Panel4" Then
            scrollValue = VScrollBar1.Value
            areaWidth -= VScrollBar1.Width
        Else
            scrollValue = VScrollBar2.Value
            areaWidth -= VScrollBar2.Width
        End If

        ' Adding Panel6 to the clicked panel's controls reparents it, so the single detail panel
        ' follows whichever list was clicked.
        sender.Controls.Add(Panel6)

        ' Keeps the detail panel inside the list: with a sender height of 300, a Panel6 height of
        ' 100 and a click at y 250, the panel is placed at top 200 instead of 250.
        If e.Y + Panel6.Height > sender.Height Then
            Panel6.SetBounds(0, sender.Height - Panel6.Height, areaWidth, Panel6.Height)
        Else
            Panel6.SetBounds(0, e.Y, areaWidth, Panel6.Height)
        End If

        ' The Double result is rounded when assigned to Integer, so subtracting 0.5 turns rounding
        ' into picking the row the click fell in. With a row height of 13 and y 20, 20/13 - 0.5 =
        ' 1.04 rounds to 1, plus the scroll value.
        row = (e.Y / rowHeight) - 0.5 + scrollValue

        If row < 0 Then row = 0

        ' Fraction of the column area across, matching PaintBars' quarters. A click on the scroll
        ' bar gives 1 or more, so no branch matches. In that case items stays the new empty list,
        ' accent keeps its default value, and Tag and Button1's text keep what they held before.
        position = (e.X / areaWidth)

        If position < 0.25 Then
            If sender.Name = "Panel4" Then
                items = PrimaryColumn1Items
            Else
                items = SecondaryColumn1Items
            End If

            ' A row past the end of a short column clears Tag instead of indexing out of range.
            If row >= 0 And row < items.Count Then
                Panel6.Tag = items(row)
            Else
                Panel6.Tag = Nothing
            End If


            accent = Color.DarkGreen

        ElseIf position < 0.5 Then
            If sender.Name = "Panel4" Then
                items = PrimaryColumn2Items
            Else
                items = SecondaryColumn2Items
            End If

            If row >= 0 And row < items.Count Then
                Panel6.Tag = items(row)
            Else
                Panel6.Tag = Nothing
            End If

            accent = Color.DarkBlue

        ElseIf position < 0.75 Then
            If sender.Name = "Panel4" Then
                items = PrimaryColumn3Items
            Else
                items = SecondaryColumn3Items
            End If

            If row >= 0 And row < items.Count Then
                Panel6.Tag = items(row)
            Else
                Panel6.Tag = Nothing
            End If

            accent = Color.DarkRed

        ElseIf position < 1 Then
            If sender.Name = "Panel4" Then
                items = PrimaryColumn4Items
            Else
                items = SecondaryColumn4Items
            End If

            If row >= 0 And row < items.Count Then
                Panel6.Tag = items(row)
            Else
                Panel6.Tag = Nothing
            End If

            accent = Color.DarkOrange

        End If
        ' Button1's text is only replaced when the row exists. For an empty row it keeps the
        ' previous item's text.
        If row < items.Count Then
            Button1.Text = CType(items(row), AppState.RemedyItem).ait
        End If

        Button1.BackColor = accent
        ' Resets the detail panel's own scroll bar so each newly shown item starts at the top.
        VScrollBar3.Value = 0
        Panel6.Visible = True
        Panel6.Refresh()
    End Sub


    ''' <summary>
    ''' A mouse-up in the top-right corner of the detail panel hides it. That corner is the top 10
    ''' pixels, in the strip from 10 pixels plus VScrollBar3's width in from the right edge.
    ''' </summary>
    Private Sub HideDetailWhenNearEdge(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel6.MouseUp
        If e.X > sender.Width - 10 - VScrollBar3.Width And e.Y < 10 Then sender.Visible = False
    End Sub

#End Region

End Class
