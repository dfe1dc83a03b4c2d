' Custom painting for two panels on the form. The Panel2 Paint handler draws a small red square
' with a white X in the panel's top-right corner. The Panel3 Paint handler draws a chart header in
' layers: a blue band across the top third, then a centred caption, then four coloured
' quarter-width boxes with labels along the bottom, and finally the same corner marker. The Panel3
' layout is based on the panel width minus VScrollBar1's width.
Partial Public Class RemedyForm2
    Inherits System.Windows.Forms.Form

    Friend WithEvents VScrollBar1 As System.Windows.Forms.VScrollBar
    Friend WithEvents Panel3 As System.Windows.Forms.Panel

    Private Sub PaintStatusMarker(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel2.Paint
        Dim g As Graphics = e.Graphics
        Dim redBrush As New SolidBrush(Color.Red)
        Dim whitePen As New Pen(Color.White)
        ' Because sender is typed Object, Width is resolved by late binding at run time. The 10x10
        ' square ends one pixel short of the right edge: with a width of 200 it spans x 189 to
        ' 199.
        g.FillRectangle(redBrush, New RectangleF(sender.Width - 11, 0, 10, 10))
        ' Together with the next line, this draws the two diagonals between x Width-9 and Width-2
        ' and y 2 and 8, which form an X inside the square.
        g.DrawLine(whitePen, sender.Width - 9, 2, sender.Width - 2, 8)
        g.DrawLine(whitePen, sender.Width - 9, 8, sender.Width - 2, 2)
        ' Brushes and pens hold GDI handles, so they are disposed as soon as drawing finishes.
        redBrush.Dispose()
        whitePen.Dispose()
    End Sub

    Private Sub PaintChartBars(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel3.Paint
        Dim sf As New StringFormat
        ' Subtracting the scrollbar width keeps the quarter boxes and centred labels clear of it.
        ' For example, 400 minus 17 gives 383, so each quarter is 95.75 wide.
        Dim drawWidth As Single = Panel3.Width - VScrollBar1.Width
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Near
        Dim b = New SolidBrush(Color.Blue)
        ' The blue band uses the full sender width, not drawWidth.
        e.Graphics.FillRectangle(b, New RectangleF(0, 0, sender.Width, sender.Height / 3))
        b.Dispose()
        b = New SolidBrush(Color.White)
        Dim fnt As Font = sender.Font
        b.Dispose()
        b = New SolidBrush(Color.FromArgb(142, 253, 146))
        ' Each box starts at 66% of the height and is Height/2 tall, so the panel clips its
        ' bottom. With a height of 90, a box starts at 59.4 and would end at 104.4.
        e.Graphics.FillRectangle(b, New RectangleF(0, sender.Height() * 0.66, drawWidth * 0.25, sender.Height / 2))
        b.Dispose()
        b = New SolidBrush(Color.FromArgb(132, 193, 255))
        e.Graphics.FillRectangle(b, New RectangleF(drawWidth * 0.25, sender.Height() * 0.66, drawWidth * 0.25, sender.Height / 2))
        b.Dispose()
        b = New SolidBrush(Color.FromArgb(255, 157, 157))
        e.Graphics.FillRectangle(b, New RectangleF(drawWidth * 0.5, sender.Height() * 0.66, drawWidth * 0.25, sender.Height / 2))
        b.Dispose()
        b = New SolidBrush(Color.FromArgb(255, 216, 255))
        e.Graphics.FillRectangle(b, New RectangleF(drawWidth * 0.75, sender.Height() * 0.66, drawWidth * 0.25, sender.Height / 2))
        b.Dispose()
        b = New SolidBrush(Color.Black)

        ' The caption is centred across drawWidth and top-aligned one third of the way down.
        If CheckBox6.Checked = True Then
            e.Graphics.DrawString("Dwell time in the market basket", sender.Font, b, New RectangleF(0, sender.Height() * 0.33, drawWidth, sender.Height / 2), sf)
        Else
            e.Graphics.DrawString("Dwell time in the market basket", sender.Font, b, New RectangleF(0, sender.Height() * 0.33, drawWidth, sender.Height / 2), sf)
        End If
        ' Labels start at 67% of the height, just inside the boxes, and each is centred within its
        ' own quarter.
        e.Graphics.DrawString("No Recent Infants", sender.Font, b, New RectangleF(0, sender.Height() * 0.67, drawWidth * 0.25, sender.Height / 2), sf)
        e.Graphics.DrawString("+ Tweens", sender.Font, b, New RectangleF(drawWidth * 0.25, sender.Height() * 0.67, drawWidth * 0.25, sender.Height / 2), sf)
        e.Graphics.DrawString("+ Teens", sender.Font, b, New RectangleF(drawWidth * 0.5, sender.Height() * 0.67, drawWidth * 0.25, sender.Height / 2), sf)
        e.Graphics.DrawString("+ Young Adults", sender.Font, b, New RectangleF(drawWidth * 0.75, sender.Height() * 0.67, drawWidth * 0.25, sender.Height / 2), sf)
        b.Dispose()

        Dim g As Graphics = e.Graphics
        Dim redBrush As New SolidBrush(Color.Red)
        Dim whitePen As New Pen(Color.White)
        ' The marker is drawn last so it sits on top of the blue band.
        g.FillRectangle(redBrush, New RectangleF(sender.Width - 11, 0, 10, 10))
        g.DrawLine(whitePen, sender.Width - 9, 2, sender.Width - 2, 8)
        g.DrawLine(whitePen, sender.Width - 9, 8, sender.Width - 2, 2)
        redBrush.Dispose()
        whitePen.Dispose()
    End Sub
End Class
