' Shows a sorted, de-duplicated list of uppercase names, taken from the AppState.fak entries whose
' fourth colon-separated field is "X", as a grid of four cells per row on a double-buffered panel,
' with twelve rows filling the panel height. Clicking a cell toggles a "column|row" key in
' AppState.itemList, and the paint routine reads the same keys to draw selected cells.
' VScrollBar1.Value is the index of the top visible row; painting and clicking both add it to the
' on-screen row. The scroll bar, arrow and letter keys, the mouse wheel and two auto-repeating
' buttons all move that value. Button1 turns the selected keys back into names in AppState.fl_list
' and opens ScrollListForm, and Button2 opens ItemPickerForm.
Imports System.Drawing.Drawing2D

Public Class MainForm


  ''' <summary>
  ''' Created here but only placed in Panel3 and wired to its paint, click and wheel handlers during
  ''' Load.
  ''' </summary>
  Private dataCanvas As New DoubleBufferedPanel
  ''' <summary>
  ''' Distinct uppercase names, sorted in Load; the item at index i sits in column i Mod 4 of row i
  ''' \ 4.
  ''' </summary>
  Private itemColl As New ArrayList
  ''' <summary>
  ''' Repeat interval in milliseconds for the scroll buttons once a press is repeating; dnTimeOut
  ''' below is the longer delay before the first repeat.
  ''' </summary>
  Private upTimeOut As Integer = 62
  Private dnTimeOut As Integer = 400

  Public Sub New()
    ' This call is required by the Windows Form Designer.
    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.
  End Sub

  ''' <summary>
  ''' Draws the help text to the right of Panel2's close glyph, the selection count right-aligned at
  ''' the top, and image 1 of ImageList3 at 32x32 in the corner, then restores the smoothing mode it
  ''' found.
  ''' </summary>
  Private Sub PaintTitleFooter(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint
    Dim old As System.Drawing.Drawing2D.SmoothingMode = e.Graphics.SmoothingMode
    e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
    Dim re As Rectangle = CType(sender.DisplayRectangle, Rectangle)
    Dim s As String = "Device: " & vbNewLine & "Same family devices are displayed." & vbNewLine & vbNewLine & "Date: " & vbNewLine & "Same dated devices are displayed." & vbNewLine & vbNewLine & "Show: " & vbNewLine & "Same showed devices are displayed." & vbNewLine & vbNewLine & "All Devs: " & vbNewLine & "All devices are displayed including currently not visible alike devices."
    s += vbNewLine & vbNewLine & "Notice: " & vbNewLine & "All filters can be used with each other eg.: Device <-> Date, Device <-> Show"
    Using br As New SolidBrush(AppState.col_fore)
      e.Graphics.DrawString(s, sender.Font, br, New Rectangle(Panel2.Right, Panel2.Top, re.Width - Panel2.Right, re.Bottom))
    End Using
    Dim sf As New StringFormat
    sf.Alignment = StringAlignment.Far
    sf.LineAlignment = StringAlignment.Near


    ' The count is drawn only when something is selected; MarkFamily refreshes Panel1 after each
    ' toggle so this stays current.
    If AppState.itemList.Count > 0 Then
      Using br As New SolidBrush(AppState.col_fore)
        e.Graphics.DrawString("Selected Items: " & AppState.itemList.Count, sender.Font, br, re, sf)
      End Using
    End If
    e.Graphics.DrawImage(AppState.frm_main.ImageList3.Images(1), New Rectangle(New Point(0, 0), New Size(32, 32)))
    e.Graphics.SmoothingMode = old
  End Sub

  ''' <summary>
  ''' Turns a click into a "column|row" key. For a canvas 800x600, column width is 200 and row
  ''' height is 50; a click at (450, 120) with scroll value 3 gives x = 2 and y = 2 + 3 = 5, so key
  ''' "2|5". Keys are stored for the absolute row, so a selection survives scrolling.
  ''' </summary>
  Private Sub MarkFamily(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Dim i As Integer
    Dim s As String = ""
    Dim column As Integer = CInt(sender.width / 4)
    Dim row As Integer = CInt(sender.height / 12)
    Dim x As Integer = e.X \ column
    Dim y As Integer = e.Y \ row + VScrollBar1.Value
    s = x.ToString & "|" & y.ToString

    ' A key already present is removed and the method returns, so a second click on a cell
    ' unselects it instead of adding a duplicate.
    For i = 0 To AppState.itemList.Count - 1
      If AppState.itemList(i) = s Then
        AppState.itemList.RemoveAt(i)
        sender.Refresh()
        Panel1.Refresh()
        Return
      End If
    Next

    AppState.itemList.Add(s)
    sender.Refresh()
    Panel1.Refresh()
  End Sub

  ''' <summary>
  ''' y is the flat index of the first visible item (top row times four), and z walks absolute rows
  ''' from the top. Each row paints up to four cells and stops as soon as the list runs out. With
  ''' scroll value 2 the top-left cell is item 8 and is checked against key "0|2". Any exception
  ''' during painting is swallowed.
  ''' </summary>
  Private Sub dataCanavsPaint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
    Try
      Dim column As Integer = CInt(sender.width / 4)
      Dim row As Integer = CInt(sender.height / 12)
      Dim y As Integer = CInt(VScrollBar1.Value * 4)
      For z As Integer = VScrollBar1.Value To itemColl.Count \ 4
        If y > itemColl.Count - 1 Then Exit Sub
        Call paintItem(sender, e, CType(itemColl(y), String), New System.Drawing.Rectangle(0, (z - VScrollBar1.Value) * row, column, row), AppState.itemList.Contains("0|" & z.ToString))
        y += 1
        If y > itemColl.Count - 1 Then Exit Sub
        Call paintItem(sender, e, CType(itemColl(y), String), New System.Drawing.Rectangle(column, (z - VScrollBar1.Value) * row, column, row), AppState.itemList.Contains("1|" & z.ToString))
        y += 1
        If y > itemColl.Count - 1 Then Exit Sub
        Call paintItem(sender, e, CType(itemColl(y), String), New System.Drawing.Rectangle(column * 2, (z - VScrollBar1.Value) * row, column, row), AppState.itemList.Contains("2|" & z.ToString))
        y += 1
        If y > itemColl.Count - 1 Then Exit Sub
        Call paintItem(sender, e, CType(itemColl(y), String), New System.Drawing.Rectangle(column * 3, (z - VScrollBar1.Value) * row, column, row), AppState.itemList.Contains("3|" & z.ToString))
        y += 1
        If y > itemColl.Count - 1 Then Exit Sub
        ' Checked after a row is drawn, so painting stops once a row's top edge lies below the
        ' panel.
        If (z - VScrollBar1.Value) * row > sender.height Then Exit Sub
      Next
    Catch ex As Exception

    End Try
  End Sub

  ''' <summary>
  ''' Selected cells get a yellow rounded fill, an inner outline inset by 2 pixels and a red tick
  ''' near the top-right corner; other cells are white with the same outline. A 2-pixel white frame
  ''' is drawn over the cell edge before the text is centred.
  ''' </summary>
  Private Sub paintItem(ByVal sender As DoubleBufferedPanel, ByVal e As System.Windows.Forms.PaintEventArgs, ByVal txt As String, ByVal re As Rectangle, ByVal checked As Boolean)
    Dim sf As New StringFormat
    sf.Alignment = StringAlignment.Far
    sf.LineAlignment = StringAlignment.Near
    If checked Then
      Call FillRoundedRect(e.Graphics, re, 30, Brushes.Yellow)
      Call DrawRoundedRect(e.Graphics, New Rectangle(re.Left + 2, re.Top + 2, re.Width - 4, re.Height - 4), 20, Pens.Black)
      Dim mark As New GraphicsPath
      Try
        mark.AddLine(New Point(re.Right - 20, re.Top + 10), New Point(re.Right - 15, re.Top + 15))
        mark.AddLine(New Point(re.Right - 15, re.Top + 15), New Point(re.Right - 10, re.Top + 5))
        Using tickPen As New Pen(Color.Red, 3)
          e.Graphics.DrawPath(tickPen, mark)
        End Using
      Catch ex As Exception

      End Try
      mark.Dispose()
    Else
      Call FillRoundedRect(e.Graphics, re, 30, Brushes.White)
      Call DrawRoundedRect(e.Graphics, New Rectangle(re.Left + 2, re.Top + 2, re.Width - 4, re.Height - 4), 20, Pens.Black)
    End If
    sf.Alignment = StringAlignment.Center
    sf.LineAlignment = StringAlignment.Center
    Using borderPen As New Pen(Color.White, 2)
      e.Graphics.DrawRectangle(borderPen, re)
    End Using
    e.Graphics.DrawString(txt, sender.Font, Brushes.Black, re, sf)
  End Sub

  ''' <summary>
  ''' Up and Down move one row, kept between 0 and Maximum. A letter key jumps to the row holding
  ''' the first name that starts with that letter.
  ''' </summary>
  Private Sub dataCanvasKeyup(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
    Dim pos As Integer


    Select Case e.KeyValue
      Case Keys.Down
        If VScrollBar1.Value < VScrollBar1.Maximum Then VScrollBar1.Value += 1
        dataCanvas.Refresh()
      Case Keys.Up
        If VScrollBar1.Value > 0 Then VScrollBar1.Value -= 1
        dataCanvas.Refresh()
    End Select

    ' Letter keys name themselves as one character, "A" to "Z", so the pattern skips keys such as
    ' F1 or Space.
    If e.KeyCode.ToString Like "[A-Z]" Then
      ' ArrayList.BinarySearch returns the index of any match, not the first one, which is why the
      ' loop below walks backwards.
      pos = itemColl.BinarySearch(e.KeyCode.ToString, New FirstCharComparer)
      If pos >= 0 Then
        ' For ANT, APE, BEE, BOA, BUG, pressing B may land on index 3. The loop steps back to 1,
        ' where the first letter differs, and the increment gives 2, so BEE's row is shown.
        Do While itemColl(pos).Substring(0, 1) = e.KeyCode.ToString
          pos -= 1
          If pos < 0 Then Exit Do
        Loop
        pos += 1
        VScrollBar1.Value = pos \ 4 'four items per row, so the row of an item is its index \ 4
        dataCanvas.Refresh()
      End If
    End If
  End Sub

  ''' <summary>
  ''' Runs on Load: sizes the form to the primary screen's working area, builds itemColl, then adds
  ''' and wires the canvas.
  ''' </summary>
  Private Sub frm_close(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
      Me.SetBounds(0, 0, System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width, System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height)

    Dim strItem As String
    For Each strItem In AppState.fak
      ' An entry "a:abc:q:X" passes the field-3 test and contributes "ABC"; Contains keeps each
      ' name once.
      If strItem.Split(CType(":", Char))(3) = "X" Then
        If Not itemColl.Contains(strItem.Split(CType(":", Char))(1).ToUpper) Then
          itemColl.Add(strItem.Split(CType(":", Char))(1).ToUpper)
        End If
      End If
    Next
    ' Sorting is required for the binary search done for letter keys.
    itemColl.Sort()

    Panel2.Refresh()
    Panel3.Controls.Add(dataCanvas)
    dataCanvas.Dock = DockStyle.Fill

    AddHandler dataCanvas.Paint, AddressOf Me.dataCanavsPaint
    AddHandler dataCanvas.MouseClick, AddressOf Me.MarkFamily
    AddHandler dataCanvas.MouseWheel, AddressOf Me.dataCanvas_MouseWheel
    dataCanvas.BackColor = Color.White
    dataCanvas.Font = New Font("Microsoft Sans Serif", 12)
    dataCanvas.BringToFront()
    ' Ten items fill rows 0 to 2, and Maximum becomes 10 \ 4 + 1 = 3.
    VScrollBar1.Maximum = Me.itemColl.Count \ 4 + 1

  End Sub

  ''' <summary>
  ''' Sets ShowInTaskbar after Close, then shows the picker modally; the call returns only when the
  ''' picker is closed.
  ''' </summary>
  Private Sub picClose(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
    Me.Close()
    Me.ShowInTaskbar = False
    Dim frm_close As New ItemPickerForm
    frm_close.ShowDialog()
  End Sub

  ''' <summary>
  ''' Shared by the key-free scroll paths; the bound check keeps Value from going below zero.
  ''' </summary>
  Private Sub upArrow()
    If VScrollBar1.Value > 0 Then VScrollBar1.Value -= 1
    dataCanvas.Refresh()
  End Sub

  Private Sub downArrow()
    If VScrollBar1.Value < VScrollBar1.Maximum Then VScrollBar1.Value += 1
    dataCanvas.Refresh()
  End Sub

  Private Sub btnUpMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button3.MouseDown
    ' The timer is disabled before the tick runs, so the first repeat waits the longer start delay.
    tmrUpRepeat.Enabled = False
    btnUp_Tick(tmrUpRepeat, EventArgs.Empty)
  End Sub

  Private Sub btnUpMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button3.MouseUp
    tmrUpRepeat.Enabled = False
  End Sub

  Private Sub btnDownMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button4.MouseDown
    tmrDnRepeat.Enabled = False
    btnDn_Tick(tmrDnRepeat, EventArgs.Empty)
  End Sub

  Private Sub btnDownMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button4.MouseUp
    tmrDnRepeat.Enabled = False
  End Sub

  ''' <summary>
  ''' Writes "Date" and two small upward chevrons beside it. With width 100 and height 30 the left
  ''' chevron runs (10,15), (15,10), (22,14); the right one is the same shape from center+30 to
  ''' center+42.
  ''' </summary>
  Private Sub btnUpPaint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Button3.Paint
    Dim r As Rectangle = CType(sender.DisplayRectangle, Rectangle)
    Dim sf As New StringFormat
    sf.Alignment = StringAlignment.Center
    sf.LineAlignment = StringAlignment.Center
    Using textBrush As New SolidBrush(AppState.col_fore)
      e.Graphics.DrawString("Date", sender.Font, textBrush, r, sf)
    End Using
    Dim arrowPen As New Pen(AppState.col_fore, 3)
    Dim path As New GraphicsPath
    Try
      path.AddLine(New Point(CInt(r.Width / 2 - 40), CInt(r.Height / 2)), New Point(CInt(r.Width / 2 - 35), CInt(r.Height / 2 - 5)))
      path.AddLine(New Point(CInt(r.Width / 2 - 35), CInt(r.Height / 2 - 5)), New Point(CInt(r.Width / 2 - 28), CInt(r.Height / 2 - 1)))
      e.Graphics.DrawPath(arrowPen, path)
      path.Dispose()
      path = New GraphicsPath
      path.AddLine(New Point(CInt(r.Width / 2 + 30), CInt(r.Height / 2)), New Point(CInt(r.Width / 2 + 35), CInt(r.Height / 2 - 5)))
      path.AddLine(New Point(CInt(r.Width / 2 + 35), CInt(r.Height / 2 - 5)), New Point(CInt(r.Width / 2 + 42), CInt(r.Height / 2 - 1)))
      e.Graphics.DrawPath(arrowPen, path)
    Catch ex As Exception

    End Try
    path.Dispose()
    arrowPen.Dispose()
  End Sub

  ''' <summary>
  ''' Same layout as btnUpPaint, but with "Show" and the chevron peaks 5 pixels below centre, so
  ''' they point down.
  ''' </summary>
  Private Sub btnDnPaint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Button4.Paint
    Dim r As Rectangle = CType(sender.DisplayRectangle, Rectangle)
    Dim sf As New StringFormat
    sf.Alignment = StringAlignment.Center
    sf.LineAlignment = StringAlignment.Center
    Using textBrush As New SolidBrush(AppState.col_fore)
      e.Graphics.DrawString("Show", sender.Font, textBrush, r, sf)
    End Using
    Dim arrowPen As New Pen(AppState.col_fore, 3)
    Dim path As New GraphicsPath
    Try
      path.AddLine(New Point(CInt(r.Width / 2 - 40), CInt(r.Height / 2)), New Point(CInt(r.Width / 2 - 35), CInt(r.Height / 2 + 5)))
      path.AddLine(New Point(CInt(r.Width / 2 - 35), CInt(r.Height / 2 + 5)), New Point(CInt(r.Width / 2 - 28), CInt(r.Height / 2 - 1)))
      e.Graphics.DrawPath(arrowPen, path)
      path.Dispose()
      path = New GraphicsPath
      path.AddLine(New Point(CInt(r.Width / 2 + 30), CInt(r.Height / 2)), New Point(CInt(r.Width / 2 + 35), CInt(r.Height / 2 + 5)))
      path.AddLine(New Point(CInt(r.Width / 2 + 35), CInt(r.Height / 2 + 5)), New Point(CInt(r.Width / 2 + 42), CInt(r.Height / 2 - 1)))
      e.Graphics.DrawPath(arrowPen, path)
    Catch ex As Exception

    End Try
    path.Dispose()
    arrowPen.Dispose()


  End Sub

  ''' <summary>
  ''' radius is used as the corner circle's diameter. For rect (0,0,200,50) and radius 30, the
  ''' corners are quarter pies in 30x30 boxes, the top strip spans x 15 to 185 with height 15, the
  ''' middle band covers the full width from y 15 to 35, and the bottom strip fills y 35 to 50.
  ''' </summary>
  Public Sub FillRoundedRect(ByVal gr As Drawing.Graphics, ByVal rect As Rectangle, ByVal radius As Integer, ByVal brush As Drawing.Brush)
    Dim old As System.Drawing.Drawing2D.SmoothingMode = gr.SmoothingMode
    gr.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
    gr.FillPie(brush, rect.X, rect.Y, radius, radius, 180, 90) ' Corner.
    gr.FillPie(brush, rect.X + rect.Width - radius, rect.Y, radius, radius, 270, 90) ' Corner.
    gr.FillPie(brush, rect.X, rect.Y + rect.Height - radius, radius, radius, 90, 90) ' Corner.
    gr.FillPie(brush, rect.X + rect.Width - radius, rect.Y + rect.Height - radius, radius, radius, 0, 90) ' Corner.
    gr.FillRectangle(brush, CInt(rect.X + radius / 2), rect.Y, rect.Width - radius, CInt(radius / 2)) ' Top side.
    gr.FillRectangle(brush, rect.X, CInt(rect.Y + radius / 2), rect.Width, rect.Height - radius) ' Left side.
    gr.FillRectangle(brush, CInt(rect.X + radius / 2), CInt(rect.Y + rect.Height - radius / 2), rect.Width - radius, CInt(radius / 2)) ' Bottom side.
    gr.SmoothingMode = old
  End Sub

  ''' <summary>
  ''' Outline counterpart of FillRoundedRect: quarter arcs in radius-sized boxes, joined by straight
  ''' sides that start and end radius/2 from each corner.
  ''' </summary>
  Public Sub DrawRoundedRect(ByVal gr As Drawing.Graphics, ByVal rect As Rectangle, ByVal radius As Integer, ByVal pen As Drawing.Pen)
    gr.DrawArc(pen, rect.X, rect.Y, radius, radius, 180, 90) ' Corner.
    gr.DrawLine(pen, CInt(rect.X + radius / 2), rect.Y, CInt(rect.X + rect.Width - radius / 2), rect.Y) ' Top.
    gr.DrawArc(pen, rect.X + rect.Width - radius, rect.Y, radius, radius, 270, 90) ' Corner.
    gr.DrawLine(pen, rect.X, CInt(rect.Y + radius / 2), rect.X, CInt(rect.Y + rect.Height - radius / 2)) ' Left.
    gr.DrawLine(pen, rect.X + rect.Width, CInt(rect.Y + radius / 2), rect.X + rect.Width, CInt(rect.Y + rect.Height - radius / 2)) ' Right.
    gr.DrawLine(pen, CInt(rect.X + radius / 2), rect.Y + rect.Height, CInt(rect.X + rect.Width - radius / 2), rect.Y + rect.Height) ' Bottom.
    gr.DrawArc(pen, rect.X, rect.Y + rect.Height - radius, radius, radius, 90, 90) ' Corner.
    gr.DrawArc(pen, rect.X + rect.Width - radius, rect.Y + rect.Height - radius, radius, radius, 0, 90) ' Corner.
  End Sub

  ''' <summary>
  ''' Paints the close glyph: a white, blue-edged 30x30 circle and an italic X centred in the panel.
  ''' </summary>
  Private Sub clsPic(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel2.Paint
    Dim sf As New StringFormat
    Dim re As New Rectangle(New Point(0, 0), New Size(30, 30))
    e.Graphics.FillEllipse(Brushes.White, re)
    e.Graphics.DrawEllipse(Pens.Blue, re)
    sf.Alignment = StringAlignment.Center
    sf.LineAlignment = StringAlignment.Center
    Using closeFont As New Font("Microsoft Sans Serif", 24, FontStyle.Italic)
      e.Graphics.DrawString("X", closeFont, Brushes.Blue, sender.DisplayRectangle, sf)
    End Using
  End Sub

  ''' <summary>
  ''' fl_list is replaced even when nothing is selected, so it ends up empty in that case. Each key
  ''' maps back to index column + 4 * row, so "2|5" becomes 22. Keys pointing past the end of
  ''' itemColl, from clicks on empty cells, are skipped.
  ''' </summary>
  Private Sub clearAll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
    AppState.fl_list = New ArrayList
    If AppState.itemList.Count > 0 Then
      Dim s As New System.Text.StringBuilder
      Dim pos As Integer
      For Each itm As String In AppState.itemList
        pos = CInt(itm.Split(CType("|", Char))(0)) + 4 * CInt(itm.Split(CType("|", Char))(1))
        If pos < itemColl.Count Then AppState.fl_list.Add(itemColl(pos) & vbCrLf)
      Next
    End If
    Me.Close()
    Me.ShowInTaskbar = False
    Dim frmOK As New ScrollListForm
    frmOK.ShowDialog()
  End Sub

  ''' <summary>
  ''' One wheel notch is a Delta of 120, so scrolling up one notch lowers Value by 1 and two notches
  ''' at once (240) by 2. Also wired to the canvas in Load.
  ''' </summary>
  Private Sub dataCanvas_MouseWheel(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel3.MouseWheel
    Dim d As Double = VScrollBar1.Value - e.Delta / 120
    ' A move that would end above Maximum or below zero is ignored entirely rather than clamped.
    If d > VScrollBar1.Maximum Then Exit Sub
    If d < 0 Then
    Else
      VScrollBar1.Value -= e.Delta / 120
      dataCanvas.Refresh()
    End If
  End Sub

  ''' <summary>
  ''' Called directly from MouseDown while the timer is off, so the next interval is the longer
  ''' start delay. Once Start has enabled the timer, every later tick finds it enabled and switches
  ''' to the short repeat interval until MouseUp stops it.
  ''' </summary>
  Private Sub btnUp_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrUpRepeat.Tick
    'a single "click" on the Up Arrow...
    Call upArrow()
    'then speed up if repeating...
    If tmrUpRepeat.Enabled = True Then
      tmrUpRepeat.Interval = upTimeOut
    Else ' or set to the original inital start delay...
      tmrUpRepeat.Interval = dnTimeOut
    End If
    tmrUpRepeat.Start()
  End Sub

  ''' <summary>
  ''' Mirrors btnUp_Tick for the down direction, using the same two intervals.
  ''' </summary>
  Private Sub btnDn_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrDnRepeat.Tick
    'a single "click" on the Dn Arrow...
    Call downArrow()
    'then speed up if repeating...
    If tmrDnRepeat.Enabled = True Then
      tmrDnRepeat.Interval = upTimeOut
    Else ' or set to the original inital start delay...
      tmrDnRepeat.Interval = dnTimeOut
    End If
    tmrDnRepeat.Start()
  End Sub

  ''' <summary>
  ''' Keeps the grid in step with any change to the scroll value, including dragging the bar itself.
  ''' </summary>
  Private Sub repaintScroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles VScrollBar1.ValueChanged
    dataCanvas.Refresh()
  End Sub

End Class
