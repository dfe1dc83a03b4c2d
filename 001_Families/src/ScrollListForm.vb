' Lets the user pick families from a scrollable four-column grid of names and then passes the
' picks to the next form. On load, names come from the AppState.FamilienDaten entries whose field
' at index 4 is "N"; they are uppercased, deduplicated and sorted into arraySpin, and grid cell
' (column c, row r) shows arraySpin(4 * r + c). VScrollBar1.Value is the first visible row. Arrow
' keys, letter keys, the wheel and two auto-repeating buttons change it, and each of these paths
' ends in a repaint of FamilieNav. A click toggles a "column:row" key in AppState.FamiliePaket;
' the paint code reads these keys for highlighting, and Button1 turns them back into names in
' AppState.FamiliePaketNutzerListe.
Imports System.Text

Partial Public Class ScrollListForm

    ''' <summary>
    ''' Grid surface created in code; ScrollListForm_Load places it in Panel3 and attaches its
    ''' paint, click and wheel handlers.
    ''' </summary>
    Dim FamilieNav As New DoubleBufferedPanel
    ''' <summary>
    ''' Sorted, distinct, uppercase family names. The index arithmetic in the paint, click, key and
    ''' Button1 code assumes four entries per row in this order.
    ''' </summary>
    Dim arraySpin As New ArrayList

    ' Geschwindigkeit der Auto-Wiederholen-Funktion
    Private wORep As Integer = 62
    ''' <summary>
    ''' Delay in milliseconds before the first repeat of a held scroll button; wORep above is the
    ''' delay between later repeats.
    ''' </summary>
    Private wOFirst As Integer = 400

    ''' <summary>
    ''' Draws the info text to the right of Panel2 and, when any families are chosen, their count at
    ''' the top right. It also draws image 2 of AppState.Partner.ImageList3 in a 32 by 32 square at
    ''' the top left.
    ''' </summary>
    Private Sub Panel1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint

        Dim oldMode As Drawing2D.SmoothingMode = e.Graphics.SmoothingMode
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed

        Dim r As Rectangle = sender.rectangle
        Dim infoText As String = "Die Audio-, Video- und Bilddateien stellen die " _
                             & "Arbeitsmaterialien dar, die als einzelne " _
                             & "Familien-Karten auf der unteren Fläche " _
                             & "angezeigt werden. Diese Arbeitsmaterialien " _
                             & "wurden von den verschiedenen Experten " _
                             & "überprüft, sodass Sie gut zu einander passen " _
                             & "und somit das Spiel zusammen einen Sinn ergibt."

        Using textBrush As New SolidBrush(AppState.textSchriftfarbe)
            ' The text box starts at Panel2's right edge and spans the rest of r's width, so the
            ' text wraps beside the question-mark circle that Panel2 draws.
            e.Graphics.DrawString(infoText, sender.font, textBrush, New Rectangle(Panel2.Right, Panel2.Top, r.Width - Panel2.Right, r.Bottom))
        End Using

        Dim s As New StringFormat
        s.Alignment = StringAlignment.Far
        s.LineAlignment = StringAlignment.Near
        If AppState.FamiliePaket.Count > 0 Then
            Using textBrush As New SolidBrush(AppState.textSchriftfarbe)
                e.Graphics.DrawString("Auswahl einer Familie aus  " & AppState.FamiliePaket.Count, sender.font, textBrush, r, s)
            End Using
        End If

        e.Graphics.DrawImage(AppState.Partner.ImageList3.Images(2), New Rectangle(New Point(0, 0), New Size(32, 32)))

        ' Restores the previous smoothing mode so later painting on the same Graphics is
        ' unaffected.
        e.Graphics.SmoothingMode = oldMode

    End Sub

    ''' <summary>
    ''' Toggles the selection of the cell under the mouse, using the same cell sizes as
    ''' FamilieNav_Paint. With an 800 by 600 panel, v1 is 200 and v2 is 50. A click at (450, 130)
    ''' while VScrollBar1.Value is 3 gives column 2 and row 2 + 3 = 5, so the key is "2:5".
    ''' </summary>
    Private Sub FamilieNav_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        Dim i As Integer
        Dim k As Integer

        Dim s As String = ""

        ' Width / 4 is a Double that is rounded to the nearest Integer, so a width of 803 gives
        ' 201. The row height is a twelfth of the panel height, which makes twelve rows visible.
        Dim v1 As Integer = sender.Width / 4
        Dim v2 As Integer = sender.height / 12

        i = e.X \ v1
        k = (e.Y \ v2) + VScrollBar1.Value

        s = i.ToString & ":" & k.ToString

        ' A key already in FamiliePaket is removed and the method returns, so a second click
        ' deselects a cell; otherwise the key is added below. Both panels are repainted so the
        ' highlight and the count in Panel1 stay in step.
        For j = 0 To AppState.FamiliePaket.Count - 1
            If AppState.FamiliePaket(j) = s Then
                AppState.FamiliePaket.RemoveAt(j)
                sender.Refresh()
                Panel1.Refresh()
                Exit Sub
            End If
        Next

        AppState.FamiliePaket.Add(s)
        sender.Refresh()
        Panel1.Refresh()

    End Sub

    ''' <summary>
    ''' Paints the visible rows, four cells each, starting at row VScrollBar1.Value, and passes each
    ''' cell's "column:row" selection state to returnFamilieChar. Any exception raised while
    ''' painting is caught and discarded.
    ''' </summary>
    Private Sub FamilieNav_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)

        Try

            Dim i As Integer
            Dim k As Integer
            Dim z As Integer


            Dim v1 As Integer = sender.Width / 4
            Dim v2 As Integer = sender.height / 12

            ' k is the arraySpin index of the first visible cell, because each row holds four
            ' entries.
            k = VScrollBar1.Value * 4


            ' z is the absolute row number used in the selection keys, and row z is drawn at y =
            ' (z - Value) * v2. With 10 names, rows 0 to 2 exist, and row 2 holds only indexes 8
            ' and 9.
            For z = VScrollBar1.Value To arraySpin.Count \ 4

                ' A bounds check comes before each cell, so a partial last row ends the paint as
                ' soon as the names run out.
                If k > arraySpin.Count - 1 Then Exit Sub
                returnFamilieChar(sender, e, arraySpin(k), New Rectangle(0, (z - VScrollBar1.Value) * v2, v1, v2), AppState.FamiliePaket.Contains("0:" & z.ToString))

                k = k + 1
                If k > arraySpin.Count - 1 Then Exit Sub
                returnFamilieChar(sender, e, arraySpin(k), New Rectangle(v1, (z - VScrollBar1.Value) * v2, v1, v2), AppState.FamiliePaket.Contains("1:" & z.ToString))

                k = k + 1
                If k > arraySpin.Count - 1 Then Exit Sub
                returnFamilieChar(sender, e, arraySpin(k), New Rectangle(v1 * 2, (z - VScrollBar1.Value) * v2, v1, v2), AppState.FamiliePaket.Contains("2:" & z.ToString))

                k = k + 1
                If k > arraySpin.Count - 1 Then Exit Sub
                returnFamilieChar(sender, e, arraySpin(k), New Rectangle(v1 * 3, (z - VScrollBar1.Value) * v2, v1, v2), AppState.FamiliePaket.Contains("3:" & z.ToString))
                k = k + 1
                If k > arraySpin.Count - 1 Then Exit Sub

                ' Stops once a row has been drawn whose top lies below the panel's bottom, instead
                ' of visiting every remaining row.
                If (z - VScrollBar1.Value) * v2 > sender.height Then Exit Sub

            Next

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Draws one grid cell. When select1 is True it draws a yellow rounded fill, a black inner
    ''' outline and a red tick near the top-right corner; otherwise it draws a white fill with the
    ''' same outline. It then adds a white 2-pixel border on the cell edge and the name centred in
    ''' black in the panel's font.
    ''' </summary>
    Private Sub returnFamilieChar(ByVal v As DoubleBufferedPanel, ByVal e As System.Windows.Forms.PaintEventArgs, ByVal Text As String, ByVal rec As Rectangle, ByVal select1 As Boolean)

        Dim s As New StringFormat
        s.Alignment = StringAlignment.Far
        s.LineAlignment = StringAlignment.Near


        If select1 = True Then
            FillRoundedRect(e.Graphics, rec, 30, Brushes.Yellow)
            ' The outline is inset by 2 pixels on each side and uses a smaller corner diameter of
            ' 20 so it sits inside the fill, whose corner diameter is 30.
            DrawRoundedRect(e.Graphics, New Rectangle(rec.Left + 2, rec.Top + 2, rec.Width - 4, rec.Height - 4), 20, Pens.Black)

            Dim gp As New Drawing2D.GraphicsPath
            Try

                ' The tick runs from 20 pixels left of the right edge down 5 pixels, then up to 10
                ' pixels left of the edge and 5 pixels below the top.
                gp.AddLine(New Point(rec.Right - 20, rec.Top + 10), New Point(rec.Right - 15, rec.Top + 15))
                gp.AddLine(New Point(rec.Right - 15, rec.Top + 15), New Point(rec.Right - 10, rec.Top + 5))
                Using tickPen As New Pen(Color.Red, 3)
                    e.Graphics.DrawPath(tickPen, gp)
                End Using

            Catch ex As Exception

            End Try
            ' The path is disposed outside the Try so it is released even if drawing throws.
            gp.Dispose()

        Else
            FillRoundedRect(e.Graphics, rec, 30, Brushes.White)
            DrawRoundedRect(e.Graphics, New Rectangle(rec.Left + 2, rec.Top + 2, rec.Width - 4, rec.Height - 4), 20, Pens.Black)
        End If

        ' This overwrites the alignment set above, so the name is always drawn centred.
        s.Alignment = StringAlignment.Center
        s.LineAlignment = StringAlignment.Center

        Using borderPen As New Pen(Color.White, 2)
            e.Graphics.DrawRectangle(borderPen, rec)
        End Using
        e.Graphics.DrawString(Text, v.Font, Brushes.Black, rec, s)


    End Sub

    ''' <summary>
    ''' Arrow keys (KeyValue 40 for down, 38 for up) move one row within 0 to Maximum. Letter keys
    ''' jump to the row of the first name that starts with that letter.
    ''' </summary>
    Private Sub ScrollListForm_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp

        Select Case e.KeyValue
            Case 40
                If VScrollBar1.Value < VScrollBar1.Maximum Then VScrollBar1.Value += 1
                FamilieNav.Refresh()
            Case 38
                If VScrollBar1.Value > 0 Then VScrollBar1.Value -= 1
                FamilieNav.Refresh()

        End Select


        ' Only key names matching "A*" or "N*" reach the search. BinarySearch with
        ' FirstCharComparer gives a non-negative index when the comparer finds a match, and that
        ' match need not be the first. The loop therefore walks back while the first character
        ' equals the key name, then steps forward one. If entries 6 to 9 match and the search
        ' returns 8, the loop stops at 5, i becomes 6, and row 6 \ 4 = 1 is shown.
        If e.KeyCode.ToString Like "A*" Or e.KeyCode.ToString Like "N*" Then
            Dim i As Integer = arraySpin.BinarySearch(e.KeyCode.ToString, New FirstCharComparer)
            If i >= 0 Then
                Do
                    If Mid(CStr(arraySpin(i)), 1, 1) = e.KeyCode.ToString Then i = i - 1 Else Exit Do
                Loop While i >= 0
                i = i + 1
                VScrollBar1.Value = i \ 4
                FamilieNav.Refresh()
            End If
        End If


    End Sub

    ''' <summary>
    ''' Sizes the form to the primary screen's working area, builds arraySpin and attaches
    ''' FamilieNav to Panel3 with its handlers.
    ''' </summary>
    Private Sub ScrollListForm_Load(ByVal f As Object, _
    ByVal ByValstr As System.EventArgs) Handles MyBase.Load

        With Me
            .SetBounds(0, 0, Screen.PrimaryScreen.WorkingArea.Width, Screen.PrimaryScreen.WorkingArea.Height)
        End With

        For Each str As String In AppState.FamilienDaten

            ' Entries are colon-separated. Only entries whose field at index 4 is "N" are used,
            ' and field 1 in uppercase becomes the displayed name.
            If str.Split(":")(4) = "N" Then

                If Not arraySpin.Contains(str.Split(":")(1).ToUpper) Then arraySpin.Add(str.Split(":")(1).ToUpper)
            End If
        Next

        ' The letter-key BinarySearch needs a sorted list, and the grid positions stored in
        ' FamiliePaket refer to this order.
        arraySpin.Sort()

        Panel2.Refresh()

        Panel3.Controls.Add(FamilieNav)

        FamilieNav.Dock = DockStyle.Fill
        AddHandler FamilieNav.Paint, AddressOf FamilieNav_Paint
        AddHandler FamilieNav.MouseClick, AddressOf FamilieNav_MouseClick
        ' Wheel events on the grid reuse Panel3's handler, so the wheel also scrolls while the
        ' pointer is over the grid.
        AddHandler FamilieNav.MouseWheel, AddressOf Panel3_MouseWheel
        FamilieNav.BackColor = Color.White
        FamilieNav.Font = New Font("Microsoft Sans Serif", 12)
        FamilieNav.BringToFront()

        ' Allows one scroll position per full row of four names, plus one, so 10 names give a
        ' Maximum of 3.
        VScrollBar1.Maximum = arraySpin.Count \ 4 + 1

    End Sub

    ''' <summary>
    ''' Moves up one row unless already at the top; the up-repeat timer calls it.
    ''' </summary>
    Private Sub BlttIauf()

        If (VScrollBar1.Value > 0) Then VScrollBar1.Value -= 1

        FamilieNav.Refresh()

    End Sub

    ''' <summary>
    ''' Moves down one row unless already at Maximum; the down-repeat timer calls it.
    ''' </summary>
    Private Sub BlttIdown()

        If (VScrollBar1.Value < VScrollBar1.Maximum) Then VScrollBar1.Value += 1

        FamilieNav.Refresh()


    End Sub

    ''' <summary>
    ''' Closes this form and shows MainForm modally, so the call blocks here until MainForm is
    ''' closed.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        Me.Close()
        Me.ShowInTaskbar = False
        Dim blätter As New MainForm
        blätter.ShowDialog()


    End Sub

    ''' <summary>
    ''' Starts auto-repeat. Disabling the timer first makes the direct Tick call scroll once and
    ''' then start the timer with the longer first delay, wOFirst.
    ''' </summary>
    Private Sub Button3_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button3.MouseDown
        tmrUpRepeat.Enabled = False
        tmrUpRepeat_Tick(tmrUpRepeat, EventArgs.Empty)
    End Sub

    Private Sub Button3_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button3.MouseUp
        tmrUpRepeat.Enabled = False
    End Sub

    ''' <summary>
    ''' Draws "blättern" centred, with an upward chevron on each side. The left chevron spans 40 to
    ''' 28 pixels left of centre, and the right one spans 30 to 42 pixels right of it.
    ''' </summary>
    Private Sub Button3_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Button3.Paint

        Dim zv As Rectangle = sender.rectangle
        Dim s As New StringFormat
        s.Alignment = StringAlignment.Center
        s.LineAlignment = StringAlignment.Center
        Using textBrush As New SolidBrush(AppState.textSchriftfarbe)
            e.Graphics.DrawString("blättern", sender.font, textBrush, zv, s)
        End Using

        Dim arrowPen As New Pen(AppState.textSchriftfarbe, 3)
        Dim graph As New Drawing2D.GraphicsPath
        Try

            graph.AddLine(New Point(zv.Width / 2 - 40, zv.Height / 2), New Point(zv.Width / 2 - 35, zv.Height / 2 - 5))
            graph.AddLine(New Point(zv.Width / 2 - 35, zv.Height / 2 - 5), New Point(zv.Width / 2 - 28, zv.Height / 2 - 1))

            e.Graphics.DrawPath(arrowPen, graph)

            ' The first path is disposed and replaced so the second chevron is a separate path and
            ' is not joined to the first.
            graph.Dispose()
            graph = New Drawing2D.GraphicsPath
            graph.AddLine(New Point(zv.Width / 2 + 30, zv.Height / 2), New Point(zv.Width / 2 + 35, zv.Height / 2 - 5))
            graph.AddLine(New Point(zv.Width / 2 + 35, zv.Height / 2 - 5), New Point(zv.Width / 2 + 42, zv.Height / 2 - 1))

            e.Graphics.DrawPath(arrowPen, graph)


        Catch ex As Exception

        End Try
        graph.Dispose()
        arrowPen.Dispose()


    End Sub


    ''' <summary>
    ''' Starts auto-repeat the same way as Button3_MouseDown, but scrolls down through tmrDnRepeat.
    ''' </summary>
    Private Sub Button4_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button4.MouseDown

        tmrDnRepeat.Enabled = False
        tmrDnRepeat_Tick(tmrDnRepeat, EventArgs.Empty)

    End Sub

    Private Sub Button4_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button4.MouseUp

        tmrDnRepeat.Enabled = False

    End Sub

    ''' <summary>
    ''' Same layout as Button3_Paint, with the text "weiter" and chevrons pointing down; their
    ''' middle point lies 5 pixels below centre instead of above.
    ''' </summary>
    Private Sub Button4_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Button4.Paint

        Dim zv As Rectangle = sender.rectangle
        Dim s As New StringFormat
        s.Alignment = StringAlignment.Center
        s.LineAlignment = StringAlignment.Center

        Using textBrush As New SolidBrush(AppState.textSchriftfarbe)
            e.Graphics.DrawString("weiter", sender.font, textBrush, zv, s)
        End Using

        Dim arrowPen As New Pen(AppState.textSchriftfarbe, 3)
        Dim graph As New Drawing2D.GraphicsPath
        Try

            graph.AddLine(New Point(zv.Width / 2 - 40, zv.Height / 2), New Point(zv.Width / 2 - 35, zv.Height / 2 + 5))
            graph.AddLine(New Point(zv.Width / 2 - 35, zv.Height / 2 + 5), New Point(zv.Width / 2 - 28, zv.Height / 2 - 1))

            e.Graphics.DrawPath(arrowPen, graph)

            graph.Dispose()
            graph = New Drawing2D.GraphicsPath
            graph.AddLine(New Point(zv.Width / 2 + 30, zv.Height / 2), New Point(zv.Width / 2 + 35, zv.Height / 2 + 5))
            graph.AddLine(New Point(zv.Width / 2 + 35, zv.Height / 2 + 5), New Point(zv.Width / 2 + 42, zv.Height / 2 - 1))

            e.Graphics.DrawPath(arrowPen, graph)


        Catch ex As Exception

        End Try
        graph.Dispose()
        arrowPen.Dispose()

    End Sub

    ''' <summary>
    ''' Fills a rectangle with rounded corners of diameter w: four quarter pies at the corners, then
    ''' a top strip between them, a full-width middle band and a bottom strip. For a 100 by 40
    ''' rectangle with w of 30, the strips are 70 wide and 15 high, and the middle band is 10 high
    ''' at y + 15.
    ''' </summary>
    Sub FillRoundedRect(ByVal g As Graphics, ByVal rec As Rectangle, ByVal w As Integer, ByVal b As Brush)

        Dim oldMode As Drawing2D.SmoothingMode = g.SmoothingMode
        g.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed

        g.FillPie(b, rec.X, rec.Y, w, w, 180, 90)
        g.FillPie(b, rec.X + rec.Width - w, rec.Y, w, w, 270, 90)
        g.FillPie(b, rec.X, rec.Y + rec.Height - w, w, w, 90, 90)
        g.FillPie(b, rec.X + rec.Width - w, rec.Y + rec.Height - w, w, w, 0, 90)

        g.FillRectangle(b, rec.X + w \ 2, rec.Y, rec.Width - w, w \ 2)
        g.FillRectangle(b, rec.X, rec.Y + w \ 2, rec.Width, rec.Height - w)
        g.FillRectangle(b, rec.X + w \ 2, rec.Y + rec.Height - w \ 2, rec.Width - w, w \ 2)

        g.SmoothingMode = oldMode

    End Sub

    ''' <summary>
    ''' Outlines the same shape as FillRoundedRect with four quarter arcs and four straight edges,
    ''' each edge stopping w \ 2 short of the corners.
    ''' </summary>
    Sub DrawRoundedRect(ByVal g As Graphics, ByVal rec As Rectangle, ByVal w As Integer, ByVal p As Pen)

        g.DrawArc(p, rec.X, rec.Y, w, w, 180, 90)
        g.DrawLine(p, rec.X + w \ 2, rec.Y, rec.X + rec.Width - w \ 2, rec.Y)
        g.DrawArc(p, rec.X + rec.Width - w, rec.Y, w, w, 270, 90)
        g.DrawLine(p, rec.X, rec.Y + w \ 2, rec.X, rec.Y + rec.Height - w \ 2)
        g.DrawLine(p, rec.X + rec.Width, rec.Y + w \ 2, rec.X + rec.Width, rec.Y + rec.Height - w \ 2)
        g.DrawLine(p, rec.X + w \ 2, rec.Y + rec.Height, rec.X + rec.Width - w \ 2, rec.Y + rec.Height)

        g.DrawArc(p, rec.X, rec.Y + rec.Height - w, w, w, 90, 90)
        g.DrawArc(p, rec.X + rec.Width - w, rec.Y + rec.Height - w, w, w, 0, 90)

    End Sub

    ''' <summary>
    ''' Draws a 30 by 30 white circle with a blue rim, and a blue italic question mark centred in
    ''' the sender's rectangle.
    ''' </summary>
    Private Sub Panel2_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel2.Paint

        Dim rec As Rectangle
        Dim s As New StringFormat

        rec = New Rectangle(New Point(0, 0), New Size(30, 30))
        e.Graphics.FillEllipse(Brushes.White, rec)
        e.Graphics.DrawEllipse(Pens.Blue, rec)

        s.Alignment = StringAlignment.Center
        s.LineAlignment = StringAlignment.Center

        Using questionFont As New Font("Microsoft Sans Serif", 24, FontStyle.Italic)
            e.Graphics.DrawString("?", questionFont, Brushes.Blue, sender.rectangle, s)
        End Using

    End Sub

    ''' <summary>
    ''' Converts the selected keys back to names in AppState.FamiliePaketNutzerListe, which is
    ''' replaced with an empty list even when nothing is selected. It then closes this form and
    ''' shows ItemSelectorForm modally.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click

        AppState.FamiliePaketNutzerListe = New ArrayList

        If AppState.FamiliePaket.Count > 0 Then
            Dim param As New StringBuilder

            For Each item As String In AppState.FamiliePaket

                ' Each entry is split on ":" into two numbers. The first is added to four times
                ' the second, so "2:6" gives arraySpin index 26. Every label is passed on with a
                ' trailing "|".
                Dim conv As Integer = CInt(item.Split(":")(0)) + 4 * CInt(item.Split(":")(1))
                AppState.FamiliePaketNutzerListe.Add(arraySpin(conv) & "|")

            Next
        End If

        Me.Close()
        Me.ShowInTaskbar = False
        Dim fbildungsserver As New ItemSelectorForm
        fbildungsserver.ShowDialog()


    End Sub

    ''' <summary>
    ''' Scrolls the grid by wheel notches. It is attached to Panel3 here and to FamilieNav in
    ''' ScrollListForm_Load.
    ''' </summary>
    Private Sub Panel3_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel3.MouseWheel

        ' One wheel notch reports a Delta of 120. Wheel up lowers the value, and a change that
        ' would leave the range 0 to Maximum is ignored.
        Dim wert As Double = VScrollBar1.Value - (e.Delta / 120)

        If wert > VScrollBar1.Maximum Then
        ElseIf wert < 0 Then
        Else

            ' Delta / 120 is a Double and is rounded when taken from the Integer value.
            VScrollBar1.Value -= (e.Delta / 120)
            FamilieNav.Refresh()

        End If

    End Sub

    ''' <summary>
    ''' Scrolls up once and restarts the timer. Button3_MouseDown calls it with the timer disabled,
    ''' so the next tick waits wOFirst. Later ticks find the timer enabled, so they follow every
    ''' wORep milliseconds until Button3_MouseUp disables it.
    ''' </summary>
    Private Sub tmrUpRepeat_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrUpRepeat.Tick

        BlttIauf()

        If tmrUpRepeat.Enabled Then
            ' Intervall zum Wiederholen
            tmrUpRepeat.Interval = wORep
        Else
            ' Intervall vor der ersten Wiederholung
            tmrUpRepeat.Interval = wOFirst
        End If

        tmrUpRepeat.Start()

    End Sub

    ''' <summary>
    ''' Downward counterpart of tmrUpRepeat_Tick, driven by Button4.
    ''' </summary>
    Private Sub tmrDnRepeat_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrDnRepeat.Tick

        BlttIdown()

        If tmrDnRepeat.Enabled Then
            ' Intervall zum Wiederholen
            tmrDnRepeat.Interval = wORep
        Else
            ' Intervall vor der ersten Wiederholung
            tmrDnRepeat.Interval = wOFirst
        End If

        tmrDnRepeat.Start()

    End Sub

    ''' <summary>
    ''' Repaints the grid whenever the scroll position changes, including when the user drags the
    ''' bar itself.
    ''' </summary>
    Private Sub VScrollBar1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VScrollBar1.ValueChanged

        FamilieNav.Refresh()

    End Sub
End Class
