' Custom painting for the remedies form, showing remedies in four kingdom columns: Plants,
' Minerals, Animals and Others. Panel3 draws the column headings and a miasm status line chosen by
' CheckBox6. Panel4 and Panel5 share one paint handler, which picks its scroll bar and its four
' lists by the panel's name. Every column is a quarter of the panel width minus the scroll-bar
' width. Moving a scroll bar repaints its panel, and the scroll bar's Value is the index of the
' first visible row.
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class frmRemedies
    Inherits System.Windows.Forms.Form

    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents VScrollBar1 As System.Windows.Forms.VScrollBar
    Friend WithEvents Panel3 As System.Windows.Forms.Panel

    ''' <summary>
    ''' Draws a close glyph in the top-right corner: a red 10x10 square with a 1-pixel right margin,
    ''' crossed by two white diagonals inset from its edges. sender is used late-bound, so its width
    ''' is read at paint time.
    ''' </summary>
    Private Sub Panel2_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel2.Paint
        e.Graphics.FillRectangle(New SolidBrush(System.Drawing.Color.Red), New RectangleF(sender.width - 11, 0, 10, 10))

        e.Graphics.DrawLine(New Pen(Color.White), sender.width - 9, 2, sender.width - 2, 8)
        e.Graphics.DrawLine(New Pen(Color.White), sender.width - 9, 8, sender.width - 2, 2)
    End Sub

    Private Sub Panel3_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel3.Paint
        Dim sf As New StringFormat()
        ' Columns span the width left of the scroll bar, so the heading cells use the same quarter
        ' split as the list panels below. For example, width 420 and bar 20 give w 400, with cells
        ' at x 0, 100, 200 and 300.
        Dim w As Single = CSng(Panel3.Width - VScrollBar1.Width)
        Dim r As RectangleF
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Near

        Dim ForeColor As Brush = New SolidBrush(Color.Blue)
        ' Blue band over the top third. The status text starts at 0.33 of the height, just below
        ' it.
        e.Graphics.FillRectangle(ForeColor, New RectangleF(0, 0, sender.width, sender.height / 3))

        ForeColor.Dispose()
        ForeColor = New SolidBrush(Color.White)


        Dim fExisting As Font = CType(sender.font, Font)
        ForeColor.Dispose()
        ForeColor = New SolidBrush(Color.FromArgb(142, 253, 146))
        ' Kingdom cells start about two thirds down. Their height of half the panel runs past the
        ' bottom edge, and the excess is clipped. For example, height 60 gives cells from y 39.6
        ' to the bottom.
        e.Graphics.FillRectangle(ForeColor, New RectangleF(0, CSng(sender.height * 0.66), CSng(w * 0.25), CSng(sender.height / 2)))
        ForeColor.Dispose()
        ForeColor = New SolidBrush(Color.FromArgb(132, 193, 255))
        e.Graphics.FillRectangle(ForeColor, New RectangleF(CSng(w * 0.25), CSng(sender.height * 0.66), CSng(w * 0.25), CSng(sender.height / 2)))
        ForeColor.Dispose()
        ForeColor = New SolidBrush(Color.FromArgb(255, 157, 157))
        e.Graphics.FillRectangle(ForeColor, New RectangleF(CSng(w * 0.5), CSng(sender.height * 0.66), CSng(w * 0.25), CSng(sender.height / 2)))
        ForeColor.Dispose()
        ForeColor = New SolidBrush(Color.FromArgb(255, 216, 255))
        e.Graphics.FillRectangle(ForeColor, New RectangleF(CSng(w * 0.75), CSng(sender.height * 0.66), CSng(w * 0.25), CSng(sender.height / 2)))


        ForeColor.Dispose()
        ForeColor = New SolidBrush(Color.Black)
        ' The status line depends on CheckBox6, so it changes only when Panel3 is repainted.
        If Me.CheckBox6.Checked = True Then
            e.Graphics.DrawString("Not Applying Miasms", sender.font, ForeColor, New RectangleF(0, CSng(sender.height * 0.33), CSng(w), CSng(sender.height / 2)), sf)
        Else
            e.Graphics.DrawString("Applying Miasms", sender.font, ForeColor, New RectangleF(0, CSng(sender.height * 0.33), CSng(w), CSng(sender.height / 2)), sf)
        End If
        ' Labels are drawn after the cell fills so the text sits on top. Each label is centred in
        ' its own quarter.
        e.Graphics.DrawString("Plants", sender.font, ForeColor, New RectangleF(0, CSng(sender.height * 0.67), CSng(w * 0.25), CSng(sender.height / 2)), sf)
        e.Graphics.DrawString("Minerals", sender.font, ForeColor, New RectangleF(CSng(w * 0.25), CSng(sender.height * 0.67), CSng(w * 0.25), CSng(sender.height / 2)), sf)
        e.Graphics.DrawString("Animals", sender.font, ForeColor, New RectangleF(CSng(w * 0.5), CSng(sender.height * 0.67), CSng(w * 0.25), CSng(sender.height / 2)), sf)
        e.Graphics.DrawString("Others", sender.font, ForeColor, New RectangleF(CSng(w * 0.75), CSng(sender.height * 0.67), CSng(w * 0.25), CSng(sender.height / 2)), sf)


        ForeColor.Dispose()
        ForeColor = New SolidBrush(Color.Red)
        ' Repeats the Panel2 close glyph so this header shows the same corner button.
        e.Graphics.FillRectangle(ForeColor, New RectangleF(sender.width - 11, 0, 10, 10))

        Dim crossPen As New Pen(Color.White)
        e.Graphics.DrawLine(crossPen, sender.width - 9, 2, sender.width - 2, 8)
        e.Graphics.DrawLine(crossPen, sender.width - 9, 8, sender.width - 2, 2)
        crossPen.Dispose()
        ForeColor.Dispose()
        sf.Dispose()
    End Sub


    ''' <summary>
    ''' Paints one scrollable four-column remedy list. Panel4 uses VScrollBar1 and the
    ''' aPRem/aMRem/aARem/aORem lists, and any other sender uses VScrollBar2 and the lists ending in
    ''' M. Each item's si0 text goes in its kingdom column, one font-height row per item.
    ''' </summary>
    Private Sub PanelRem_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel5.Paint, Panel4.Paint
        Dim ftf As New clsWdCompare.FamTabFinder
        Dim fExisting As Font = CType(sender.Font, Font)
        Dim rftf As New clsWdCompare.RemTabFinder
        Dim sf As New StringFormat()
        sf.Alignment = StringAlignment.Center
        Dim vs As VScrollBar
        ' The choice is made by Name, so renaming either panel would send Panel4 to the second set
        ' of lists.
        If sender.name = "Panel4" Then vs = VScrollBar1 Else vs = VScrollBar2
        Dim w As Single = sender.width - vs.Width

        Dim aRem As ArrayList
        Dim ColorRem As Brush
        Dim colorTitle As Brush = New SolidBrush(Color.FromArgb(255, 182, 253, 186))
        ' Column backgrounds are filled first, across the full height, so the rows drawn later
        ' stay visible over them.
        e.Graphics.FillRectangle(colorTitle, New RectangleF(0, 0, CSng(w * 0.25), sender.height))
        colorTitle.Dispose()
        colorTitle = New SolidBrush(Color.FromArgb(255, 172, 233, 255))
        e.Graphics.FillRectangle(colorTitle, New RectangleF(CSng(w * 0.25), 0, CSng(w * 0.25), sender.height))
        colorTitle.Dispose()
        colorTitle = New SolidBrush(Color.FromArgb(255, 255, 197, 197))
        e.Graphics.FillRectangle(colorTitle, New RectangleF(CSng(w * 0.5), 0, CSng(w * 0.25), sender.height))
        colorTitle.Dispose()
        colorTitle = New SolidBrush(Color.FromArgb(255, 235, 236, 255))
        e.Graphics.FillRectangle(colorTitle, New RectangleF(CSng(w * 0.75), 0, CSng(w * 0.25), sender.height))
        colorTitle.Dispose()
        Dim ForeColor As Brush = New SolidBrush(Color.Black)
        ' The per-column row counters start at -1 and are incremented before use, so the first
        ' item in each column is row 0.
        Dim k As Integer = -1
        Dim r As Integer = -1
        Dim i As Integer = -1
        Dim m As Integer = -1
        Dim j As Integer

        If sender.name = "Panel4" Then
            aRem = aPRem
        Else
            aRem = aPRemM
        End If
        Dim lvb As LVBuilder
        Dim lvb0 As LVBuilder
        If aRem.Count > 0 Then lvb0 = CType(aRem(0), LVBuilder) : j = CInt(lvb0.ni1) Else j = 0
        ColorRem = New SolidBrush(Color.FromArgb(255, 132, 255, 136))
        For Each lvb In aRem
            k += 1
            ' Row y is (index - scroll value) * font height. With font height 15 and Value 3, item
            ' 5 lands at y 30, and items 0 to 2 fall above the panel and are clipped.
            e.Graphics.DrawString(lvb.si0, fExisting, ForeColor, New RectangleF(0, CSng((k - vs.Value) * fExisting.Height), CSng(w * 0.25), fExisting.Height), sf)
        Next

        ' The same scroll value offsets all four columns, so they scroll together.
        If sender.name = "Panel4" Then
            aRem = aMRem
        Else
            aRem = aMRemM
        End If
        If aRem.Count > 0 Then lvb0 = CType(aRem(0), LVBuilder) : j = CInt(lvb0.ni1) Else j = 0
        ColorRem.Dispose()
        ColorRem = New SolidBrush(Color.FromArgb(255, 152, 213, 255))
        For Each lvb In aRem
            i += 1
            e.Graphics.DrawString(lvb.si0, fExisting, ForeColor, New RectangleF(CSng(w * 0.25), CSng((i - vs.Value) * fExisting.Height), CSng(w * 0.25), fExisting.Height), sf)
        Next

        If sender.name = "Panel4" Then
            aRem = aARem
        Else
            aRem = aARemM
        End If
        If aRem.Count > 0 Then lvb0 = CType(aRem(0), LVBuilder) : j = CInt(lvb0.ni1) Else j = 0
        ColorRem.Dispose()
        ColorRem = New SolidBrush(Color.FromArgb(255, 255, 167, 167))
        For Each lvb In aRem
            r += 1
            e.Graphics.DrawString(lvb.si0, fExisting, ForeColor, New RectangleF(CSng(w * 0.5), CSng((r - vs.Value) * fExisting.Height), CSng(w * 0.25), fExisting.Height), sf)
        Next

        If sender.name = "Panel4" Then
            aRem = aORem
        Else
            aRem = aORemM
        End If
        If aRem.Count > 0 Then lvb0 = CType(aRem(0), LVBuilder) : j = CInt(lvb0.ni1) Else j = 0
        ColorRem.Dispose()
        ColorRem = New SolidBrush(Color.FromArgb(255, 215, 216, 255))
        For Each lvb In aRem
            m += 1
            e.Graphics.DrawString(lvb.si0, fExisting, ForeColor, New RectangleF(CSng(w * 0.75), CSng((m - vs.Value) * fExisting.Height), CSng(w * 0.25), fExisting.Height), sf)
        Next

        ' The border is drawn last so no column fill covers it. Its right and bottom edges fall
        ' one pixel outside the client area.
        Dim borderPen As New Pen(ForeColor)
        e.Graphics.DrawRectangle(borderPen, New Rectangle(0, 0, CInt(sender.width), CInt(sender.height)))
        borderPen.Dispose()
        ForeColor.Dispose()
        ColorRem.Dispose()
    End Sub

    ''' <summary>
    ''' Refresh repaints Panel4 at once, so the new scroll Value becomes its first visible row.
    ''' </summary>
    Private Sub VScrollBar1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VScrollBar1.ValueChanged
        Panel4.Refresh()

    End Sub

    ''' <summary>
    ''' Scrolling the second list repaints Panel5 and also hides Panel6.
    ''' </summary>
    Private Sub VScrollBar2_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VScrollBar2.ValueChanged
        Panel5.Refresh()
        Panel6.Visible = False

    End Sub


End Class
