''' <summary>
''' Shows a scrollable four-column grid of distinct, upper-cased keys taken from AppState.aSWord
''' entries whose third colon field is "1". It lets the user toggle cells on and off and passes the
''' chosen keys on when the form is confirmed. Load builds and sorts lineKeys, docks gridPanel into
''' Panel3 and wires its paint, click and wheel handlers. Painting and hit testing both map a cell
''' to lineKeys through index = column + 4 * row, where VScrollBar1.Value is the first visible row.
''' Selections are kept in the shared AppState.SelectedTiles as "column|row" strings, and Button1
''' turns them back into keys in AppState.SelectedLines before opening MainForm.
''' </summary>
Public Class ItemPickerForm
    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    ''' <summary>
    ''' Created in code, not by the designer, so it is added to Panel3 and its events are attached
    ''' by hand in Load.
    ''' </summary>
    Dim gridPanel As New DoubleBufferedPanel
    ''' <summary>
    ''' Holds distinct, upper-cased, sorted keys. Their order fixes which cell shows which key, and
    ''' the first-letter jump in KeyUp depends on that order.
    ''' </summary>
    Dim lineKeys As New ArrayList
    ''' <summary>
    ''' Timer intervals in milliseconds, chosen in the repeat timer ticks depending on whether the
    ''' timer is running.
    ''' </summary>
    Dim fastRepeatInterval As Integer = 62
    Dim slowRepeatInterval As Integer = 400

    ''' <summary>
    ''' Draws the help text to the right of Panel2, the selected-tile count in the top-right corner
    ''' and an image in the top-left corner. It restores the caller's smoothing mode at the end.
    ''' </summary>
    Private Sub Panel1_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles Panel1.Paint

        Dim oldMode As Drawing.Drawing2D.SmoothingMode = e.Graphics.SmoothingMode
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed

        ' sender is a late-bound Object, so ClientRectangle and Font are resolved at run time.
        Dim area As Rectangle = sender.ClientRectangle
        Dim helpText As String = "The lines will be placed in distinct buckets based on the letter it starts with. " & _
        "The search tool that uses the first letter it gets to find the beginning of the list of words which begin " & _
        "with that letter. then each following letter is used to narrow down the search. As there is only a relatively " & _
        "small amount of words which start with each letter, and the further each letter is into the word, the fewer " & _
        "possibilities there are, the actual amount of searching consists of a very small percentage of the total number " & _
        "of lines, even with the largest lines. then, regardless of how many lines get added, the search will continue to work " & _
        "as quickly as it does for small files.  "

        helpText = helpText & "i need something to fill up a bit of space to make it look right." & _
        "or just to mak it look like i know what i'm doing!" & _
        "Actually you scroll past many words as it is faster but those words probably need to go to a word help tag " & _
        "As that number does not change once a word is selected, it is usefull to let the user know what their specific " & _
        "selection is. It is the name of the shortcut and the expression.  "
        ' The layout rectangle starts at Panel2's right edge and spans the rest of the width, so
        ' the text wraps in the space beside Panel2.
        e.Graphics.DrawString(helpText, sender.Font, New SolidBrush(AppState.TextColour), New RectangleF(Panel2.Right, Panel2.Top, area.Width - Panel2.Right, area.Bottom))


        Dim format As New StringFormat
        format.Alignment = StringAlignment.Far
        format.LineAlignment = StringAlignment.Near

        ' The Far/Near format puts the count at the top right, and it is drawn only while at least
        ' one tile is selected.
        If AppState.SelectedTiles.Count > 0 Then
            e.Graphics.DrawString("You have selected" & AppState.SelectedTiles.Count, sender.Font, New SolidBrush(AppState.TextColour), area, format)
        End If

        ' The first image of ImageList3 is drawn scaled to 32 by 32 at the panel origin.
        e.Graphics.DrawImage(AppState.fm.ImageList3.Images(0), New Rectangle(New Point(0, 0), New Size(32, 32)))

        e.Graphics.SmoothingMode = oldMode

    End Sub

    ''' <summary>
    ''' Turns a click into a "column|row" key and toggles that key in SelectedTiles. Cells are a
    ''' quarter of the width and a twelfth of the height, so twelve rows are visible. On an 800 by
    ''' 600 panel scrolled to row 3, a click at (450, 130) gives column 2 and row 2 + 3 = 5, which
    ''' makes the key "2|5".
    ''' </summary>
    Private Sub GridPanel_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim column, row As Integer
        Dim key As String = ""
        Dim cellWidth, cellHeight As Integer

        ' The / division returns a Double, which is rounded when it is stored in the Integer.
        cellWidth = sender.width / 4
        cellHeight = sender.height / 12
        ' Clamps the column so a click at the far right edge cannot produce a fifth column.
        column = Math.Min(e.X \ cellWidth, 3)
        ' The row is absolute, offset by the scroll position, so a key stays tied to the same item
        ' after scrolling.
        row = e.Y \ cellHeight + VScrollBar1.Value
        key = column.ToString & "|" & row.ToString
        ' If the key is already present it is removed and the method exits, which deselects the
        ' cell. Otherwise the key is appended below. Both panels are refreshed, one for the
        ' highlight and one for the count.
        For index As Integer = 0 To AppState.SelectedTiles.Count - 1
            If AppState.SelectedTiles(index) = key Then
                AppState.SelectedTiles.RemoveAt(index)
                sender.Refresh()
                Panel1.Refresh()
                Exit Sub
            End If
        Next
        AppState.SelectedTiles.Add(key)
        sender.Refresh()
        Panel1.Refresh()
    End Sub

    ''' <summary>
    ''' Starts at item VScrollBar1.Value * 4 and draws four cells per row. Each cell is checked
    ''' against the key count, so painting stops at the last key. A cell is highlighted when
    ''' SelectedTiles holds its "column|row" key, the same scheme the click handler writes. Any
    ''' exception ends painting without a message.
    ''' </summary>
    Private Sub GridPanel_Paint(ByVal sender As Object, ByVal e As PaintEventArgs)
        Dim row, itemIndex As Integer
        Dim cellWidth As Integer = 320
        Dim cellHeight As Integer = 120
        Try
            cellWidth = sender.width / 4
            cellHeight = sender.height / 12
            itemIndex = VScrollBar1.Value * 4
            ' The bound is the last row that can hold a key. With 10 keys, rows 0 to 2 are
            ' visited, and row 2 stops after items 8 and 9.
            For row = VScrollBar1.Value To lineKeys.Count \ 4
                If itemIndex > lineKeys.Count - 1 Then Exit Sub
                DrawCell(sender, e, lineKeys(itemIndex), New Rectangle(0, (row - VScrollBar1.Value) * cellHeight, cellWidth, cellHeight), AppState.SelectedTiles.Contains("0|" & row.ToString))
                itemIndex += 1
                If itemIndex > lineKeys.Count - 1 Then Exit Sub
                DrawCell(sender, e, lineKeys(itemIndex), New Rectangle(cellWidth, (row - VScrollBar1.Value) * cellHeight, cellWidth, cellHeight), AppState.SelectedTiles.Contains("1|" & row.ToString))
                itemIndex += 1
                If itemIndex > lineKeys.Count - 1 Then Exit Sub
                DrawCell(sender, e, lineKeys(itemIndex), New Rectangle(cellWidth * 2, (row - VScrollBar1.Value) * cellHeight, cellWidth, cellHeight), AppState.SelectedTiles.Contains("2|" & row.ToString))
                itemIndex += 1
                If itemIndex > lineKeys.Count - 1 Then Exit Sub
                DrawCell(sender, e, lineKeys(itemIndex), New Rectangle(cellWidth * 3, (row - VScrollBar1.Value) * cellHeight, cellWidth, cellHeight), AppState.SelectedTiles.Contains("3|" & row.ToString))
                itemIndex += 1
                If itemIndex > lineKeys.Count - 1 Then Exit Sub
                ' Stops once the current row's top edge lies below the panel.
                If (row - VScrollBar1.Value) * cellHeight > sender.height Then Exit Sub
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Draws one cell: a rounded fill, yellow when selected and white otherwise, and an inner black
    ''' outline inset by 2 pixels. A selected cell also gets a red check mark near its top-right
    ''' corner. The key text is then drawn centred in black.
    ''' </summary>
    Private Sub DrawCell(ByVal panel As DoubleBufferedPanel, ByVal e As PaintEventArgs, ByVal text As String, ByVal cell As Rectangle, ByVal selected As Boolean)
        Dim format As New StringFormat
        format.Alignment = StringAlignment.Far
        format.LineAlignment = StringAlignment.Near

        'if selected is True then draw it with a different back color to indicate it is selected
        If selected = True Then
            FillRoundedRect(e.Graphics, cell, 30, Brushes.Yellow)
            DrawRoundedRect(e.Graphics, New Rectangle(cell.Left + 2, cell.Top + 2, cell.Width - 4, cell.Height - 4), 20, Pens.Black)
            Dim checkPath As New Drawing2D.GraphicsPath
            Try
                ' The check mark is two strokes: down from (right-20, top+10) to (right-15,
                ' top+15), then up to (right-10, top+5).
                checkPath.AddLine(New Point(cell.Right - 20, cell.Top + 10), New Point(cell.Right - 15, cell.Top + 15))
                checkPath.AddLine(New Point(cell.Right - 15, cell.Top + 15), New Point(cell.Right - 10, cell.Top + 5))
                e.Graphics.DrawPath(New Pen(Color.Red, 3), checkPath)
            Catch ex As Exception
            End Try
        Else
            FillRoundedRect(e.Graphics, cell, 30, Brushes.White)
            DrawRoundedRect(e.Graphics, New Rectangle(cell.Left + 2, cell.Top + 2, cell.Width - 4, cell.Height - 4), 20, Pens.Black)
        End If

        ' These override the Far/Near values set above, so only centred alignment reaches
        ' DrawString.
        format.Alignment = StringAlignment.Center
        format.LineAlignment = StringAlignment.Center

        ' A 2-pixel white frame is drawn on the exact cell bounds, over the outer edge of the
        ' rounded fill.
        e.Graphics.DrawRectangle(New Pen(Color.White, 2), cell)
        e.Graphics.DrawString(text, panel.Font, New SolidBrush(Color.Black), cell, format)
    End Sub

    ''' <summary>
    ''' Up and Down move one row, kept within 0 to Maximum. A letter or digit key then jumps to the
    ''' first key starting with that character.
    ''' </summary>
    Private Sub ItemPickerForm_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyUp
        Select Case e.KeyValue
            Case Keys.Down
                If VScrollBar1.Value < VScrollBar1.Maximum Then VScrollBar1.Value += 1
                gridPanel.Refresh()
            Case Keys.Up
                If VScrollBar1.Value > 0 Then VScrollBar1.Value -= 1
                gridPanel.Refresh()
        End Select

        'look for any keys which are letters or numbers and jump the list to that portion of the list
        Dim keyText As String = e.KeyCode.ToString
        ' KeyCode text is "A" for letters and "D5" for top-row digits, so the D is stripped.
        ' Keypad names such as "NumPad5" match neither pattern and are ignored.
        If keyText Like "D[0-9]" Then keyText = keyText.Substring(1)
        If keyText Like "[0-9a-zA-Z]" Then
            ' The search returns some matching index, not necessarily the first one. Because
            ' lineKeys is upper-cased and letter KeyCodes are upper-case, the comparisons line up.
            Dim index As Integer = lineKeys.BinarySearch(keyText, New FirstCharComparer)
            If index >= 0 Then
                ' Walks back past every earlier key with the same first character. If keys 8 to 12
                ' start with "M" and the search returns 10, the loop stops at 7, and index becomes
                ' 8 below.
                While index >= 0 AndAlso lineKeys(index).Substring(0, 1) = keyText
                    index -= 1
                End While
                index += 1
                ' The scroll value counts rows, so index 8 scrolls to row 2.
                VScrollBar1.Value = index \ 4
                gridPanel.Refresh()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Fills the primary screen's working area, builds lineKeys, then creates and wires the grid.
    ''' </summary>
    Private Sub ItemPickerForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Me.SetBounds(0, 0, Screen.PrimaryScreen.WorkingArea.Width, Screen.PrimaryScreen.WorkingArea.Height)

        'create an index from all of the keys in the entire table which are lines

        For Each entry As String In AppState.aSWord
            ' Each entry must have at least three colon-separated fields. Field 2 selects the
            ' entry and field 1 is the key.
            If entry.Split(":")(2) = "1" Then
                ' Both sides are upper-cased, so keys differing only in case are stored once.
                If lineKeys.Contains(entry.Split(":")(1).ToUpper) = False Then  ' if the key is already in the list, don't add it again
                    lineKeys.Add(entry.Split(":")(1).ToUpper)
                End If
            End If
        Next
        ' Sorting is required before the BinarySearch in KeyUp.
        lineKeys.Sort()

        Panel2.Refresh()

        Panel3.Controls.Add(gridPanel)
        gridPanel.Dock = DockStyle.Fill
        ' AddHandler is needed because gridPanel is a plain field without WithEvents.
        AddHandler gridPanel.Paint, AddressOf GridPanel_Paint
        AddHandler gridPanel.MouseClick, AddressOf GridPanel_MouseClick
        AddHandler gridPanel.MouseWheel, AddressOf GridPanel_MouseWheel
        gridPanel.BackColor = Color.White
        gridPanel.Font = New Font("Arial", 12)
        gridPanel.BringToFront()

        ' With 8 keys this gives Maximum 3, one step past row 1, the last occupied row.
        VScrollBar1.Maximum = CInt(lineKeys.Count \ 4) + 1

    End Sub
    ''' <summary>
    ''' Moves up one row, never below 0, and redraws.
    ''' </summary>
    Private Sub ScrollUp()
        If VScrollBar1.Value > 0 Then VScrollBar1.Value -= 1
        gridPanel.Refresh()
    End Sub
    ''' <summary>
    ''' Moves down one row, never past Maximum, and redraws.
    ''' </summary>
    Private Sub ScrollDown()
        If VScrollBar1.Value < VScrollBar1.Maximum Then VScrollBar1.Value += 1
        gridPanel.Refresh()
    End Sub
    ''' <summary>
    ''' Leaves the form by one of three routes. When AppState.agg is True it closes and shows
    ''' OptionsDialog modally. With an owner, it shows the owner again before closing. Otherwise it
    ''' only closes.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button2.Click
        'close this form
        If AppState.agg = True Then
            Me.Close()
            Me.ShowInTaskbar = False
            Dim dialog As New OptionsDialog
            dialog.ShowDialog()
        ElseIf IsNothing(Me.Owner) = False Then
            Me.Owner.Show()
            Me.Close()
        Else
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Disables the up timer, then runs its tick once directly, so pressing the button scrolls one
    ''' row immediately.
    ''' </summary>
    Private Sub Button3_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button3.MouseDown
        tmrUpRepeat.Enabled = False
        tmrUpRepeat_Tick(tmrUpRepeat, EventArgs.Empty)
    End Sub

    Private Sub Button3_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button3.MouseUp
        tmrUpRepeat.Enabled = False
    End Sub
    ''' <summary>
    ''' Centres "Up" and draws a 3-pixel chevron on each side of the centre. With a 200 by 40
    ''' button, the left chevron runs (60,20) to (65,15) to (72,19).
    ''' </summary>
    Private Sub Button3_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles Button3.Paint

        Dim area As Rectangle = sender.ClientRectangle
        Dim arrowPath As Drawing2D.GraphicsPath
        Dim format As New StringFormat
        format.Alignment = StringAlignment.Center
        format.LineAlignment = StringAlignment.Center
        e.Graphics.DrawString("Up", sender.Font, New SolidBrush(AppState.TextColour), area, format)
        arrowPath = New Drawing2D.GraphicsPath
        Try
            arrowPath.AddLine(New Point(area.Width / 2 - 40, area.Height / 2), New Point(area.Width / 2 - 35, area.Height / 2 - 5))
            arrowPath.AddLine(New Point(area.Width / 2 - 35, area.Height / 2 - 5), New Point(area.Width / 2 - 28, area.Height / 2 - 1))
            e.Graphics.DrawPath(New Pen(AppState.TextColour, 3), arrowPath)

            arrowPath = New Drawing2D.GraphicsPath
            arrowPath.AddLine(New Point(area.Width / 2 + 30, area.Height / 2), New Point(area.Width / 2 + 35, area.Height / 2 - 5))
            arrowPath.AddLine(New Point(area.Width / 2 + 35, area.Height / 2 - 5), New Point(area.Width / 2 + 42, area.Height / 2 - 1))
            e.Graphics.DrawPath(New Pen(AppState.TextColour, 3), arrowPath)
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Mirrors Button3 for downward scrolling.
    ''' </summary>
    Private Sub Button4_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button4.MouseDown
        tmrDnRepeat.Enabled = False
        tmrDnRepeat_Tick(tmrDnRepeat, EventArgs.Empty)
    End Sub

    Private Sub Button4_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button4.MouseUp
        tmrDnRepeat.Enabled = False
    End Sub

    ''' <summary>
    ''' Same layout as Button3_Paint, but the +5 offsets make both chevrons point downward.
    ''' </summary>
    Private Sub Button4_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles Button4.Paint
        Dim area As Rectangle = sender.ClientRectangle
        Dim arrowPath As Drawing2D.GraphicsPath
        Dim format As New StringFormat
        format.Alignment = StringAlignment.Center
        format.LineAlignment = StringAlignment.Center
        e.Graphics.DrawString("Down", sender.Font, New SolidBrush(AppState.TextColour), area, format)
        arrowPath = New Drawing2D.GraphicsPath
        Try
            arrowPath.AddLine(New Point(area.Width / 2 - 40, area.Height / 2), New Point(area.Width / 2 - 35, area.Height / 2 + 5))
            arrowPath.AddLine(New Point(area.Width / 2 - 35, area.Height / 2 + 5), New Point(area.Width / 2 - 28, area.Height / 2 - 1))
            e.Graphics.DrawPath(New Pen(AppState.TextColour, 3), arrowPath)

            arrowPath = New Drawing2D.GraphicsPath
            arrowPath.AddLine(New Point(area.Width / 2 + 30, area.Height / 2), New Point(area.Width / 2 + 35, area.Height / 2 + 5))
            arrowPath.AddLine(New Point(area.Width / 2 + 35, area.Height / 2 + 5), New Point(area.Width / 2 + 42, area.Height / 2 - 1))
            e.Graphics.DrawPath(New Pen(AppState.TextColour, 3), arrowPath)
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Fills a rounded rectangle from four corner quarter-pies and three rectangles: a top strip
    ''' between the corners, a full-width middle band and a bottom strip. For a 100 by 60 box with
    ''' diameter 30, the strips are 70 by 15 at the top and bottom and 100 by 30 in the middle.
    ''' </summary>
    Public Sub FillRoundedRect(ByVal g As Graphics, ByVal bounds As Rectangle, ByVal diameter As Integer, ByVal fill As Brush)


        Dim oldMode As Drawing2D.SmoothingMode = g.SmoothingMode
        g.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed

        g.FillPie(fill, bounds.X, bounds.Y, diameter, diameter, 180, 90)
        g.FillPie(fill, bounds.X + bounds.Width - diameter, bounds.Y, diameter, diameter, 270, 90)
        g.FillPie(fill, bounds.X, bounds.Y + bounds.Height - diameter, diameter, diameter, 90, 90)
        g.FillPie(fill, bounds.X + bounds.Width - diameter, bounds.Y + bounds.Height - diameter, diameter, diameter, 0, 90)

        g.FillRectangle(fill, bounds.X + diameter \ 2, bounds.Y, bounds.Width - diameter, diameter \ 2)
        g.FillRectangle(fill, bounds.X, bounds.Y + diameter \ 2, bounds.Width, bounds.Height - diameter)
        g.FillRectangle(fill, bounds.X + diameter \ 2, bounds.Y + bounds.Height - diameter \ 2, bounds.Width - diameter, diameter \ 2)

        g.SmoothingMode = oldMode

    End Sub
    ''' <summary>
    ''' Traces the outline with four 90-degree arcs and four straight edges. The right and bottom
    ''' edges sit at X+Width and Y+Height.
    ''' </summary>
    Public Sub DrawRoundedRect(ByVal g As Graphics, ByVal bounds As Rectangle, ByVal diameter As Integer, ByVal outline As Pen)


        g.DrawArc(outline, bounds.X, bounds.Y, diameter, diameter, 180, 90)
        g.DrawLine(outline, bounds.X + diameter \ 2, bounds.Y, bounds.X + bounds.Width - diameter \ 2, bounds.Y)

        g.DrawArc(outline, bounds.X + bounds.Width - diameter, bounds.Y, diameter, diameter, 270, 90)
        g.DrawLine(outline, bounds.X, bounds.Y + diameter \ 2, bounds.X, bounds.Y + bounds.Height - diameter \ 2)
        g.DrawLine(outline, bounds.X + bounds.Width, bounds.Y + diameter \ 2, bounds.X + bounds.Width, bounds.Y + bounds.Height - diameter \ 2)

        g.DrawLine(outline, bounds.X + diameter \ 2, bounds.Y + bounds.Height, bounds.X + bounds.Width - diameter \ 2, bounds.Y + bounds.Height)

        g.DrawArc(outline, bounds.X, bounds.Y + bounds.Height - diameter, diameter, diameter, 90, 90)
        g.DrawArc(outline, bounds.X + bounds.Width - diameter, bounds.Y + bounds.Height - diameter, diameter, diameter, 0, 90)
    End Sub

    ''' <summary>
    ''' Draws a 30 by 30 white circle with a blue outline at the origin. The italic X is centred in
    ''' the whole client area, not in the circle.
    ''' </summary>
    Private Sub Panel2_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles Panel2.Paint
        Dim circle As New Rectangle(New Point(0, 0), New Size(30, 30))
        Dim format As New StringFormat
        e.Graphics.FillEllipse(Brushes.White, circle)
        e.Graphics.DrawEllipse(New Pen(Color.Blue), circle)
        format.Alignment = StringAlignment.Center
        format.LineAlignment = StringAlignment.Center
        e.Graphics.DrawString("X", New Font("Arial", 24, FontStyle.Italic), Brushes.Blue, sender.ClientRectangle, format)
    End Sub
    ''' <summary>
    ''' Rebuilds SelectedLines from the tiles using index = column + 4 * row, so "2|5" maps to key
    ''' 22. Tiles past the last key are skipped. The form then closes and MainForm is shown modally.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click

        'create a collection for showing the selected lines for this project
        AppState.SelectedLines = New ArrayList
        Dim entry As String
        Dim index As Integer
        Dim builder As System.Text.StringBuilder
        If AppState.SelectedTiles.Count > 0 Then
            builder = New System.Text.StringBuilder
            For Each entry In AppState.SelectedTiles
                index = CInt(entry.Split("|")(0)) + 4 * CInt(entry.Split("|")(1))
                If index < lineKeys.Count Then AppState.SelectedLines.Add(lineKeys(index) & "")
            Next
        End If

        Me.Close()
        Me.ShowInTaskbar = False
        Dim mainWindow As New MainForm
        mainWindow.ShowDialog()
    End Sub

    Private Sub GridPanel_MouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Panel3.MouseWheel
        Dim newValue As Double

        ' One notch is 120 units, so each notch moves one row, and scrolling the wheel up
        ' (positive Delta) lowers the value.
        newValue = VScrollBar1.Value - e.Delta / 120
        ' A result outside 0 to Maximum is ignored rather than clamped, so from row 0 an upward
        ' notch does nothing.
        If newValue > VScrollBar1.Maximum Then
            Exit Sub
        ElseIf newValue < 0 Then
            Exit Sub
        Else
            VScrollBar1.Value -= e.Delta / 120
        End If
        gridPanel.Refresh()

    End Sub

    ''' <summary>
    ''' Scrolls up one row and picks the next interval depending on whether the timer is running,
    ''' then stops the timer. When called from MouseDown the timer is already disabled, so the slow
    ''' interval is chosen.
    ''' </summary>
    Private Sub tmrUpRepeat_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrUpRepeat.Tick
        ScrollUp()

        If tmrUpRepeat.Enabled Then
            tmrUpRepeat.Interval = fastRepeatInterval
        Else
            tmrUpRepeat.Interval = slowRepeatInterval
        End If

        tmrUpRepeat.Stop()
    End Sub

    ''' <summary>
    ''' Same as the up tick, but scrolls down.
    ''' </summary>
    Private Sub tmrDnRepeat_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrDnRepeat.Tick
        ScrollDown()

        If tmrDnRepeat.Enabled Then
            tmrDnRepeat.Interval = fastRepeatInterval
        Else
            tmrDnRepeat.Interval = slowRepeatInterval
        End If

        tmrDnRepeat.Stop()
    End Sub

    ''' <summary>
    ''' Redraws the grid whenever the scroll value changes, including when the user drags the scroll
    ''' bar.
    ''' </summary>
    Private Sub VScrollBar1_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles VScrollBar1.ValueChanged
        gridPanel.Refresh()
    End Sub
End Class
