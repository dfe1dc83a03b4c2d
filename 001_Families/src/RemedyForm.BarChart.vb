Partial Public Class RemedyForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' az is the sender, typed Object, so Width, Height and Font are resolved at run time.
    ''' </summary>
    Private Sub PaintBarChart(ByVal az As Object, ByVal ba As PaintEventArgs) Handles Panel3.Paint
        Dim brush1 As SolidBrush
        Dim font1 As Font
        Dim format1 As New StringFormat
        ' Each group's width is Panel4 minus its scroll bar, and each block is a quarter of it.
        ' With a width of 420 and a bar of 20, blocks are 100 wide at x 0, 100, 200 and 300.
        Dim float1 As Single = Panel4.Width - VScrollBar1.Width
        format1.Alignment = StringAlignment.Center
        format1.LineAlignment = StringAlignment.Near
        brush1 = New SolidBrush(Color.Blue)
        Dim pen1 As Pen
        ba.Graphics.FillRectangle(brush1, New RectangleF(0, 0, az.Width, az.Height / 3))
        brush1.Dispose()
        brush1 = New SolidBrush(Color.White)
        font1 = az.Font
        Using titleFont As New Font(font1.Name, font1.Size + 2, FontStyle.Bold)
            ba.Graphics.DrawString(TextLookup.a("ᒵᓎᓊᓍᓒᓗᓐᒉᒻᓎᓖᓎᓍᓒᓎᓜ"), titleFont, brush1, New RectangleF(0, 0, az.Width, az.Height / 2), format1)
        End Using
        brush1.Dispose()
        brush1 = New SolidBrush(Color.FromArgb(142, 253, 146))
        ' Blocks start at 0.66 of the height and are half the height tall. Painting is clipped to
        ' the panel, so only the lower third shows.
        ba.Graphics.FillRectangle(brush1, New RectangleF(0, az.Height * 0.66, float1 * 0.25, az.Height / 2))
        ba.Graphics.FillRectangle(brush1, New RectangleF(az.Width * 0.5, az.Height * 0.66, float1 * 0.25, az.Height / 2))
        brush1.Dispose()
        brush1 = New SolidBrush(Color.FromArgb(132, 193, 255))
        ba.Graphics.FillRectangle(brush1, New RectangleF(float1 * 0.25, az.Height * 0.66, float1 * 0.25, az.Height / 2))
        ba.Graphics.FillRectangle(brush1, New RectangleF(az.Width * 0.5 + float1 * 0.25, az.Height * 0.66, float1 * 0.25, az.Height / 2))
        brush1.Dispose()
        brush1 = New SolidBrush(Color.FromArgb(255, 157, 157))
        ba.Graphics.FillRectangle(brush1, New RectangleF(float1 * 0.5, az.Height * 0.66, float1 * 0.25, az.Height / 2))
        ba.Graphics.FillRectangle(brush1, New RectangleF(az.Width * 0.5 + float1 * 0.5, az.Height * 0.66, float1 * 0.25, az.Height / 2))
        brush1.Dispose()
        brush1 = New SolidBrush(Color.FromArgb(255, 216, 255))
        ba.Graphics.FillRectangle(brush1, New RectangleF(float1 * 0.75, az.Height * 0.66, float1 * 0.25, az.Height / 2))
        ba.Graphics.FillRectangle(brush1, New RectangleF(az.Width * 0.5 + float1 * 0.75, az.Height * 0.66, float1 * 0.25, az.Height / 2))
        brush1.Dispose()
        brush1 = New SolidBrush(Color.Black)
        ba.Graphics.DrawString(TextLookup.a("ᓀᓒᓝᓑᓘᓞᓝᒉᒶᓒᓊᓜᓖᓜ"), az.Font, brush1, New RectangleF(0, az.Height * 0.33, float1, az.Height / 2), format1)
        ba.Graphics.DrawString(TextLookup.a("ᒹᓕᓊᓗᓝᓜ"), az.Font, brush1, New RectangleF(0, az.Height * 0.67, float1 * 0.25, az.Height / 2), format1)
        ba.Graphics.DrawString(TextLookup.a("ᒶᓒᓗᓎᓛᓊᓕᓜ"), az.Font, brush1, New RectangleF(float1 * 0.25, az.Height * 0.67, float1 * 0.25, az.Height / 2), format1)
        ba.Graphics.DrawString(TextLookup.a("ᒪᓗᓒᓖᓊᓕᓜ"), az.Font, brush1, New RectangleF(float1 * 0.5, az.Height * 0.67, float1 * 0.25, az.Height / 2), format1)
        ba.Graphics.DrawString(TextLookup.a("ᒸᓝᓑᓎᓛᓜ"), az.Font, brush1, New RectangleF(float1 * 0.75, az.Height * 0.67, float1 * 0.25, az.Height / 2), format1)
        ba.Graphics.DrawString(TextLookup.a("ᒪᓙᓙᓕᓢᓒᓗᓐᒉᒶᓒᓊᓜᓖᓜ"), az.Font, brush1, New RectangleF(az.Width * 0.5, az.Height * 0.33, float1, az.Height / 2), format1)
        ba.Graphics.DrawString(TextLookup.a("ᒹᓕᓊᓗᓝᓜ"), az.Font, brush1, New RectangleF(az.Width * 0.5, az.Height * 0.67, float1 * 0.25, az.Height / 2), format1)
        ba.Graphics.DrawString(TextLookup.a("ᒶᓒᓗᓎᓛᓊᓕᓜ"), az.Font, brush1, New RectangleF(az.Width * 0.5 + float1 * 0.25, az.Height * 0.67, float1 * 0.25, az.Height / 2), format1)
        ba.Graphics.DrawString(TextLookup.a("ᒪᓗᓒᓖᓊᓕᓜ"), az.Font, brush1, New RectangleF(az.Width * 0.5 + float1 * 0.5, az.Height * 0.67, float1 * 0.25, az.Height / 2), format1)
        ba.Graphics.DrawString(TextLookup.a("ᒸᓝᓑᓎᓛᓜ"), az.Font, brush1, New RectangleF(az.Width * 0.5 + float1 * 0.75, az.Height * 0.67, float1 * 0.25, az.Height / 2), format1)
        ' The close mark is a 10-pixel square one pixel in from the top-right corner, crossed by
        ' the two lines below.
        ba.Graphics.FillRectangle(Brushes.Red, New RectangleF(az.Width - 11, 0, 10, 10))
        ba.Graphics.DrawLine(Pens.White, az.Width - 9, 2, az.Width - 2, 8)
        ba.Graphics.DrawLine(Pens.White, az.Width - 9, 8, az.Width - 2, 2)
        ' A value of -1 or below means nothing is selected, so no outline is drawn.
        If _activeAxis > -1 Then
            ' Outline colours follow the fill order: green, blue, red, violet.
            Select Case _activeAxis
                Case 0
                    pen1 = New Pen(Color.Green, 4)
                Case 1
                    pen1 = New Pen(Color.Blue, 4)
                Case 2
                    pen1 = New Pen(Color.Red, 4)
                Case 3
                    pen1 = New Pen(Color.Violet, 4)
                ' This reuses brush1, which is still the black caption brush from the label
                ' section.
                Case Else
                    pen1 = New Pen(brush1, 4)
            End Select
            ' The outline's x is a quarter width times the index, so indexes 0 to 3 frame the
            ' matching block. The second group uses the same offset from mid-width.
            ba.Graphics.DrawRectangle(pen1, New Rectangle(CInt(float1 * 0.25 * _activeAxis), az.Height * 0.67, CInt(float1 * 0.25), az.Height / 3))
            ba.Graphics.DrawRectangle(pen1, New Rectangle(az.Width * 0.5 + float1 * 0.25 * _activeAxis, az.Height * 0.67, CInt(float1 * 0.25), az.Height / 3))
            pen1.Dispose()
        End If
        brush1.Dispose()
        format1.Dispose()
    End Sub
End Class
