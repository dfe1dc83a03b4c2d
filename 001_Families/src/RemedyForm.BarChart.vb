' Draws a fixed two-group bar chart on the panel's Paint event: a blue title band, then two rows
' of four coloured cells, one group on the left and a second group starting at half the panel
' width. It then adds black captions, a red box with a white cross in the top-right corner, and a
' 4-pixel outline around the cell selected by _activeAxis in both groups. Cell widths come from
' another panel's width minus a scroll bar's width, not from this panel. Each brush is disposed
' before the variable is reassigned, and the last one is kept until the outline is drawn.
Partial Public Class RemedyForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' sender is typed Object, so Width, Height and Font are resolved at run time.
    ''' </summary>
    Private Sub PaintBarChart(ByVal sender As Object, ByVal e As PaintEventArgs) Handles Panel3.Paint
        Dim brush As SolidBrush
        Dim panelFont As Font
        Dim format As New StringFormat
        ' The slot width is a quarter of groupWidth, so if Panel4 is 420 wide and the scroll bar
        ' is 20 wide, each cell is 100 wide.
        Dim groupWidth As Single = Panel4.Width - VScrollBar1.Width
        ' Text is centred horizontally and sits at the top of its rectangle, so a rectangle taller
        ' than the text still puts the caption at its upper edge.
        format.Alignment = StringAlignment.Center
        format.LineAlignment = StringAlignment.Near
        brush = New SolidBrush(Color.Blue)
        Dim outlinePen As Pen
        ' The band covers the top third of the panel, and the title is drawn in white over it.
        e.Graphics.FillRectangle(brush, New RectangleF(0, 0, sender.Width, sender.Height / 3))
        brush.Dispose()
        brush = New SolidBrush(Color.White)
        panelFont = sender.Font
        ' Using disposes the derived bold font, while the panel's own font is only read and never
        ' disposed here.
        Using titleFont As New Font(panelFont.Name, panelFont.Size + 2, FontStyle.Bold)
            e.Graphics.DrawString(TextLookup.a("ᒵᓎᓊᓍᓒᓗᓐᒉᒻᓎᓖᓎᓍᓒᓎᓜ"), titleFont, brush, New RectangleF(0, 0, sender.Width, sender.Height / 2), format)
        End Using
        brush.Dispose()
        ' Each colour fills the same slot in both groups: slot i starts at i * groupWidth * 0.25
        ' on the left and at Width * 0.5 plus that offset on the right. The cells start at 0.66 of
        ' the height and are half the height tall, so they run past the bottom edge and are
        ' clipped there.
        brush = New SolidBrush(Color.FromArgb(142, 253, 146))
        e.Graphics.FillRectangle(brush, New RectangleF(0, sender.Height * 0.66, groupWidth * 0.25, sender.Height / 2))
        e.Graphics.FillRectangle(brush, New RectangleF(sender.Width * 0.5, sender.Height * 0.66, groupWidth * 0.25, sender.Height / 2))
        brush.Dispose()
        brush = New SolidBrush(Color.FromArgb(132, 193, 255))
        e.Graphics.FillRectangle(brush, New RectangleF(groupWidth * 0.25, sender.Height * 0.66, groupWidth * 0.25, sender.Height / 2))
        e.Graphics.FillRectangle(brush, New RectangleF(sender.Width * 0.5 + groupWidth * 0.25, sender.Height * 0.66, groupWidth * 0.25, sender.Height / 2))
        brush.Dispose()
        brush = New SolidBrush(Color.FromArgb(255, 157, 157))
        e.Graphics.FillRectangle(brush, New RectangleF(groupWidth * 0.5, sender.Height * 0.66, groupWidth * 0.25, sender.Height / 2))
        e.Graphics.FillRectangle(brush, New RectangleF(sender.Width * 0.5 + groupWidth * 0.5, sender.Height * 0.66, groupWidth * 0.25, sender.Height / 2))
        brush.Dispose()
        brush = New SolidBrush(Color.FromArgb(255, 216, 255))
        e.Graphics.FillRectangle(brush, New RectangleF(groupWidth * 0.75, sender.Height * 0.66, groupWidth * 0.25, sender.Height / 2))
        e.Graphics.FillRectangle(brush, New RectangleF(sender.Width * 0.5 + groupWidth * 0.75, sender.Height * 0.66, groupWidth * 0.25, sender.Height / 2))
        brush.Dispose()
        brush = New SolidBrush(Color.Black)
        ' The group headings start at one third of the height and span the full groupWidth, while
        ' the cell captions start at 0.67 of the height and span one slot.
        e.Graphics.DrawString(TextLookup.a("ᓀᓒᓝᓑᓘᓞᓝᒉᒶᓒᓊᓜᓖᓜ"), sender.Font, brush, New RectangleF(0, sender.Height * 0.33, groupWidth, sender.Height / 2), format)
        e.Graphics.DrawString(TextLookup.a("ᒹᓕᓊᓗᓝᓜ"), sender.Font, brush, New RectangleF(0, sender.Height * 0.67, groupWidth * 0.25, sender.Height / 2), format)
        e.Graphics.DrawString(TextLookup.a("ᒶᓒᓗᓎᓛᓊᓕᓜ"), sender.Font, brush, New RectangleF(groupWidth * 0.25, sender.Height * 0.67, groupWidth * 0.25, sender.Height / 2), format)
        e.Graphics.DrawString(TextLookup.a("ᒪᓗᓒᓖᓊᓕᓜ"), sender.Font, brush, New RectangleF(groupWidth * 0.5, sender.Height * 0.67, groupWidth * 0.25, sender.Height / 2), format)
        e.Graphics.DrawString(TextLookup.a("ᒸᓝᓑᓎᓛᓜ"), sender.Font, brush, New RectangleF(groupWidth * 0.75, sender.Height * 0.67, groupWidth * 0.25, sender.Height / 2), format)
        e.Graphics.DrawString(TextLookup.a("ᒪᓙᓙᓕᓢᓒᓗᓐᒉᒶᓒᓊᓜᓖᓜ"), sender.Font, brush, New RectangleF(sender.Width * 0.5, sender.Height * 0.33, groupWidth, sender.Height / 2), format)
        e.Graphics.DrawString(TextLookup.a("ᒹᓕᓊᓗᓝᓜ"), sender.Font, brush, New RectangleF(sender.Width * 0.5, sender.Height * 0.67, groupWidth * 0.25, sender.Height / 2), format)
        e.Graphics.DrawString(TextLookup.a("ᒶᓒᓗᓎᓛᓊᓕᓜ"), sender.Font, brush, New RectangleF(sender.Width * 0.5 + groupWidth * 0.25, sender.Height * 0.67, groupWidth * 0.25, sender.Height / 2), format)
        e.Graphics.DrawString(TextLookup.a("ᒪᓗᓒᓖᓊᓕᓜ"), sender.Font, brush, New RectangleF(sender.Width * 0.5 + groupWidth * 0.5, sender.Height * 0.67, groupWidth * 0.25, sender.Height / 2), format)
        e.Graphics.DrawString(TextLookup.a("ᒸᓝᓑᓎᓛᓜ"), sender.Font, brush, New RectangleF(sender.Width * 0.5 + groupWidth * 0.75, sender.Height * 0.67, groupWidth * 0.25, sender.Height / 2), format)
        ' A 10 by 10 red square sits 1 pixel in from the right edge, with two white diagonals
        ' drawn inside it.
        e.Graphics.FillRectangle(Brushes.Red, New RectangleF(sender.Width - 11, 0, 10, 10))
        e.Graphics.DrawLine(Pens.White, sender.Width - 9, 2, sender.Width - 2, 8)
        e.Graphics.DrawLine(Pens.White, sender.Width - 9, 8, sender.Width - 2, 2)
        ' The pen colour matches the slot colour, and slot n is outlined at n quarters of
        ' groupWidth; for example, with a slot width of 100, axis 2 outlines x = 200 and Width *
        ' 0.5 + 200.
        If _activeAxis > -1 Then
            Select Case _activeAxis
                Case 0
                    outlinePen = New Pen(Color.Green, 4)
                Case 1
                    outlinePen = New Pen(Color.Blue, 4)
                Case 2
                    outlinePen = New Pen(Color.Red, 4)
                Case 3
                    outlinePen = New Pen(Color.Violet, 4)
                ' This reuses brush, which is still the black caption brush from the label
                ' section.
                Case Else
                    outlinePen = New Pen(brush, 4)
            End Select
            e.Graphics.DrawRectangle(outlinePen, New Rectangle(CInt(groupWidth * 0.25 * _activeAxis), sender.Height * 0.67, CInt(groupWidth * 0.25), sender.Height / 3))
            e.Graphics.DrawRectangle(outlinePen, New Rectangle(sender.Width * 0.5 + groupWidth * 0.25 * _activeAxis, sender.Height * 0.67, CInt(groupWidth * 0.25), sender.Height / 3))
            outlinePen.Dispose()
        End If
        ' The black brush is only disposed here, after the outline step, because the Case Else
        ' branch builds its pen from it.
        brush.Dispose()
        format.Dispose()
    End Sub
End Class
