' Draws the frequency lists as stacked colored bands and turns clicks on a band back into the item
' behind it. Each Paint handler walks its ArrayList of LVBuilder items, starting at the index
' given by its own scrollbar, and draws rows on a 50-pixel pitch from y = 20, colored by the first
' letter of RemData.sKingdom. Each MouseUp handler inverts that layout: (e.Y - 20) \ 50 plus the
' scrollbar value gives the clicked index. A right click places the shared Panel6 as a popup with
' Button1 showing the row's name and color, and a left click opens a frmRemedyAnalysis window.
' Both handlers rely on the same list and scrollbar, so the row math must change in both together.
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.TabStrip
Imports DevComponents.DotNetBar.SuperTabStrip
Partial Public Class frmRemedies
    Inherits System.Windows.Forms.Form

#Region "Topof Page Drawing"

    ''' <summary>
    ''' Paints the visible part of alPoly as 49-pixel-high bands, one per item, stopping once a band
    ''' starts below the panel.
    ''' </summary>
    Private Sub FLPPoly_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles FLPPoly.Paint

        ' sender is typed Object, so font, width and height are resolved by late binding at run
        ' time.
        Dim sFonFly As String = sender.font.name
        Dim iFonSzFly As Single = sender.font.size
        ' The name line uses a font two points larger than the panel's font, and the other three
        ' texts use the panel's own size.
        Dim fonBig As Font = New Font(sFonFly, iFonSzFly + 2)
        Dim fonSm As Font = New Font(sFonFly, iFonSzFly)
        Dim brW As New SolidBrush(Color.White)
        Dim sf As New StringFormat
        Dim skng As String = ""
        ' Starting at -30 and adding 50 before each row puts the first band at y = 20, the second
        ' at 70, and so on, which is the offset the MouseUp handlers subtract.
        Dim y As Integer = -30
        Dim LVB As LVBuilder
        Dim RD As RemData
        Dim c As Color
        Try

            ' Rows before the scrollbar value are skipped, so scrolling moves whole 50-pixel rows.
            For I As Integer = vscPoly.Value To alPoly.Count - 1

                LVB = CType(alPoly(I), LVBuilder)
                ' The StringFormat is shared across rows and the previous row left it at Far
                ' alignment, so it is reset before each name is drawn.
                sf.Alignment = StringAlignment.Center
                sf.LineAlignment = StringAlignment.Near


                y += 50


                ' Height 49 leaves a one-pixel gap between bands, and the width stops short of the
                ' scrollbar's width.
                Dim rect As New Rectangle(0, y, CType(sender.width - vscPoly.Width, Integer), 49)

                RD = CType(LVB.ob, RemData)

                ' An empty kingdom yields an empty key, which falls to the default color below
                ' rather than failing in Substring.
                If RD.sKingdom.Length > 0 Then
                    skng = CType(LVB.ob, RemData).sKingdom.Substring(0, 1)
                Else
                    skng = ""
                End If

                ' Only the first letter counts: A, M, O and P get dark red, blue, orange and
                ' green, and anything else, including an empty key, gets deep sky blue.
                Select Case skng
                    Case "A"
                        c = Color.DarkRed
                    Case "M"
                        c = Color.DarkBlue
                    Case "O"
                        c = Color.DarkOrange
                    Case "P"
                        c = Color.DarkGreen
                    Case Else
                        c = Color.DeepSkyBlue
                End Select

                Using brC As New SolidBrush(c)
                    e.Graphics.FillRectangle(brC, rect)
                End Using

                ' Four texts share the band: the name at top center, ni1 at the center, the part
                ' of tag before the first colon at bottom left, and sMiasm at bottom right.
                e.Graphics.DrawString(LVB.si0, fonBig, brW, rect, sf)
                sf.LineAlignment = StringAlignment.Center
                sf.Alignment = StringAlignment.Center

                e.Graphics.DrawString(LVB.ni1.ToString, fonSm, brW, rect, sf)

                sf.LineAlignment = StringAlignment.Far
                sf.Alignment = StringAlignment.Near

                ' A tag without a colon draws nothing at bottom left; for a tag like "x:y" only
                ' "x" is shown.
                If LVB.tag.IndexOf(":") > -1 Then
                    e.Graphics.DrawString(LVB.tag.Split(":"c)(0), fonSm, brW, rect, sf)
                End If

                sf.Alignment = StringAlignment.Far

                e.Graphics.DrawString(CType(LVB.ob, RemData).sMiasm, fonSm, brW, rect, sf)
                ' The test runs after the row is drawn, so the last band may be clipped at the
                ' bottom edge.
                If y > sender.height Then Exit For
            Next I
        Catch ex As Exception

        Finally
            ' Any exception ends the loop with nothing shown for later rows, and these disposals
            ' still run so the fonts and brush are released on every paint.
            fonBig.Dispose()
            fonSm.Dispose()
            brW.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Maps a click on the alFreq panel to an item, then shows the Panel6 popup on a right click or
    ''' opens an analysis window on a left click.
    ''' </summary>
    Private Sub FLPFreq_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles FLPFreq.MouseUp

        ' Inverts the paint layout: with vscFreq.Value = 3 and e.Y = 125, (125 - 20) \ 50 = 2, so
        ' idx = 5, the third visible band. The \ operator truncates toward zero, so clicks at y 0
        ' to 19 also give row 0.
        Dim idx As Integer = vscFreq.Value + (e.Y - 20) \ 50
        Dim c As Color
        Dim sKingdom As String = ""

        ' Clicks below the last row or before the list is built leave without doing anything.
        If alFreq Is Nothing OrElse idx < 0 OrElse idx >= alFreq.Count Then Exit Sub

        Select Case e.Button
            Case MouseButtons.Right

                Dim wd As Single = pnlLeadingRems.Width

                Dim shgt As Single = CType(sender, Panel).Font.Height

                If shgt = 0 Then shgt = 1

                ' Select Case True takes the first checked option; if neither radio button is
                ' checked, Panel6 keeps its current parent.
                Select Case True
                    Case RadioButton1.Checked
                        pnlLeadingRems.Controls.Add(Panel6)
                    Case RadioButton3.Checked
                        pnlByRemedyFreq.Controls.Add(Panel6)
                End Select

                Panel6.BringToFront()

                ' Keeps the popup inside pnlLeadingRems' height: with height 400, Panel6 height
                ' 150 and e.Y = 300, 450 > 400 so its top is set to 250.
                If (e.Y + Panel6.Height) > pnlLeadingRems.Height Then
                    Panel6.SetBounds(0, pnlLeadingRems.Height - Panel6.Height, CType(wd, Integer), Panel6.Height)
                Else
                    Panel6.SetBounds(0, e.Y, CType(wd, Integer), Panel6.Height)
                End If

                ' The whole LVBuilder is stored on Panel6, and Panel6.Tag.ob below reaches its
                ' RemData through late binding.
                Panel6.Tag = alFreq(idx)

                Button1.Text = CType(Panel6.Tag, LVBuilder).si0
                sKingdom = ""

                If CType(Panel6.Tag.ob, RemData).sKingdom.Length > 0 Then
                    sKingdom = CType(Panel6.Tag.ob, RemData).sKingdom.Substring(0, 1)
                Else
                    sKingdom = ""
                End If

                ' Same kingdom-to-color mapping as the Paint handlers, so the popup button matches
                ' the clicked band.
                Select Case sKingdom
                    Case "A"
                        c = Color.DarkRed
                    Case "M"
                        c = Color.DarkBlue
                    Case "O"
                        c = Color.DarkOrange
                    Case "P"
                        c = Color.DarkGreen
                    Case Else
                        c = Color.DeepSkyBlue
                End Select

                Button1.BackColor = c
                ' The popup's scrollbar is rewound so each newly selected item starts from the
                ' top.
                VScrollBar3.Value = 0

                ' Refresh repaints Panel6 at once, after its Tag, button and scrollbar have been
                ' updated.
                Panel6.Visible = True
                Panel6.Refresh()

            Case MouseButtons.Left
                ' Each left click creates a new non-modal window; sRemedyName is set before Show
                ' and also appended to the title.
                Dim f As New frmRemedyAnalysis
                f.sRemedyName = CType(alFreq(idx), LVBuilder).si0
                f.Text += " " & f.sRemedyName
                f.Show()
        End Select

    End Sub

    ''' <summary>
    ''' Same band layout as the alPoly painter, driven by vscFreq and alFreq, so the row pitch must
    ''' match FLPFreq_MouseUp.
    ''' </summary>
    Private Sub FLPFreq_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles FLPFreq.Paint

        Dim sFonFly As String = sender.font.name
        Dim iFonSzFly As Single = sender.font.size
        Dim fonBig As Font = New Font(sFonFly, iFonSzFly + 2)
        Dim fonSm As Font = New Font(sFonFly, iFonSzFly)
        Dim brW As New SolidBrush(Color.White)
        Dim sf As New StringFormat
        Dim skng As String = ""
        Dim y As Integer = -30
        Dim LVB As LVBuilder
        Dim RD As RemData
        Dim c As Color

        Try

            ' A missing alFreq makes Count throw, and the empty Catch below then leaves the panel
            ' unpainted.
            For I As Integer = vscFreq.Value To alFreq.Count - 1

                LVB = CType(alFreq(I), LVBuilder)
                sf.Alignment = StringAlignment.Center
                sf.LineAlignment = StringAlignment.Near

                y += 50

                ' The band width subtracts vscPoly's width, not vscFreq's.
                Dim rect As New Rectangle(0, y, CType(sender.width - vscPoly.Width, Integer), 49)

                RD = CType(LVB.ob, RemData)

                If RD.sKingdom.Length > 0 Then
                    skng = CType(LVB.ob, RemData).sKingdom.Substring(0, 1)
                Else
                    skng = ""
                End If

                Select Case skng
                    Case "A"
                        c = Color.DarkRed
                    Case "M"
                        c = Color.DarkBlue
                    Case "O"
                        c = Color.DarkOrange
                    Case "P"
                        c = Color.DarkGreen
                    Case Else
                        c = Color.DeepSkyBlue
                End Select

                Using brC As New SolidBrush(c)
                    e.Graphics.FillRectangle(brC, rect)
                End Using

                e.Graphics.DrawString(LVB.si0, fonBig, brW, rect, sf)
                sf.LineAlignment = StringAlignment.Center
                sf.Alignment = StringAlignment.Center

                e.Graphics.DrawString(LVB.ni1.ToString, fonSm, brW, rect, sf)

                sf.LineAlignment = StringAlignment.Far
                sf.Alignment = StringAlignment.Near

                If LVB.tag.IndexOf(":") > -1 Then
                    e.Graphics.DrawString(LVB.tag.Split(":"c)(0), fonSm, brW, rect, sf)
                End If

                sf.Alignment = StringAlignment.Far

                ' sMiasm is drawn right-aligned on the bottom line, sharing that line with the tag
                ' prefix at the left.
                e.Graphics.DrawString(CType(LVB.ob, RemData).sMiasm, fonSm, brW, rect, sf)

                If y > sender.height Then
                    Exit For
                End If
            Next I
        Catch ex As Exception

        Finally
            fonBig.Dispose()
            fonSm.Dispose()
            brW.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Same click handling as FLPFreq_MouseUp, with alInfreq and vscInfreq supplying the items and
    ''' scroll offset.
    ''' </summary>
    Private Sub FLPInfreq_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles FLPInfreq.MouseUp

        ' With vscInfreq.Value = 0 and e.Y = 70, (70 - 20) \ 50 = 1, giving the second item.
        Dim idx As Integer = vscInfreq.Value + (e.Y - 20) \ 50
        Dim c As Color
        Dim sKingdom As String = ""

        ' The index is checked before either button branch, so both branches may read
        ' alInfreq(idx) directly.
        If alInfreq Is Nothing OrElse idx < 0 OrElse idx >= alInfreq.Count Then Exit Sub

        Select Case e.Button
            Case MouseButtons.Right

                Dim wd As Single = pnlLeadingRems.Width

                Dim shgt As Single = CType(sender, Panel).Font.Height

                If shgt = 0 Then shgt = 1

                ' Panel6 is one shared control; adding it here moves it out of whichever panel
                ' held it before.
                Select Case True
                    Case RadioButton1.Checked
                        pnlLeadingRems.Controls.Add(Panel6)
                    Case RadioButton3.Checked
                        pnlByRemedyFreq.Controls.Add(Panel6)
                End Select

                Panel6.BringToFront()

                If (e.Y + Panel6.Height) > pnlLeadingRems.Height Then
                    Panel6.SetBounds(0, pnlLeadingRems.Height - Panel6.Height, CType(wd, Integer), Panel6.Height)
                Else
                    Panel6.SetBounds(0, e.Y, CType(wd, Integer), Panel6.Height)
                End If

                Panel6.Tag = alInfreq(idx)

                Button1.Text = CType(Panel6.Tag, LVBuilder).si0
                sKingdom = ""

                If CType(Panel6.Tag.ob, RemData).sKingdom.Length > 0 Then
                    sKingdom = CType(Panel6.Tag.ob, RemData).sKingdom.Substring(0, 1)
                Else
                    sKingdom = ""
                End If

                Select Case sKingdom
                    Case "A"
                        c = Color.DarkRed
                    Case "M"
                        c = Color.DarkBlue
                    Case "O"
                        c = Color.DarkOrange
                    Case "P"
                        c = Color.DarkGreen
                    Case Else
                        c = Color.DeepSkyBlue
                End Select

                Button1.BackColor = c
                VScrollBar3.Value = 0

                Panel6.Visible = True
                Panel6.Refresh()

            Case MouseButtons.Left
                Dim f As New frmRemedyAnalysis
                f.sRemedyName = CType(alInfreq(idx), LVBuilder).si0
                f.Text += " " & f.sRemedyName
                f.Show()
        End Select
    End Sub

    ''' <summary>
    ''' Paints alInfreq the same way, beginning at vscInfreq.Value, with rows at y = 20, 70, 120 and
    ''' so on.
    ''' </summary>
    Private Sub FLPinfreq_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles FLPInfreq.Paint

        Dim sFonFly As String = sender.font.name
        Dim iFonSzFly As Single = sender.font.size
        Dim fonBig As Font = New Font(sFonFly, iFonSzFly + 2)
        Dim fonSm As Font = New Font(sFonFly, iFonSzFly)
        Dim brW As New SolidBrush(Color.White)
        Dim sf As New StringFormat
        Dim skng As String = ""
        Dim y As Integer = -30
        Dim LVB As LVBuilder
        Dim RD As RemData
        Dim c As Color

        Try

            ' The loop ends at the list's end or at the first band starting below the panel,
            ' whichever comes first.
            For I As Integer = vscInfreq.Value To alInfreq.Count - 1

                LVB = CType(alInfreq(I), LVBuilder)
                sf.Alignment = StringAlignment.Center
                sf.LineAlignment = StringAlignment.Near

                y += 50

                Dim rect As New Rectangle(0, y, CType(sender.width - vscPoly.Width, Integer), 49)

                RD = CType(LVB.ob, RemData)

                If RD.sKingdom.Length > 0 Then
                    skng = CType(LVB.ob, RemData).sKingdom.Substring(0, 1)
                Else
                    skng = ""
                End If

                Select Case skng
                    Case "A"
                        c = Color.DarkRed
                    Case "M"
                        c = Color.DarkBlue
                    Case "O"
                        c = Color.DarkOrange
                    Case "P"
                        c = Color.DarkGreen
                    Case Else
                        c = Color.DeepSkyBlue
                End Select

                Using brC As New SolidBrush(c)
                    e.Graphics.FillRectangle(brC, rect)
                End Using

                e.Graphics.DrawString(LVB.si0, fonBig, brW, rect, sf)
                sf.LineAlignment = StringAlignment.Center
                sf.Alignment = StringAlignment.Center

                e.Graphics.DrawString(LVB.ni1.ToString, fonSm, brW, rect, sf)

                sf.LineAlignment = StringAlignment.Far
                sf.Alignment = StringAlignment.Near

                If LVB.tag.IndexOf(":") > -1 Then
                    e.Graphics.DrawString(LVB.tag.Split(":"c)(0), fonSm, brW, rect, sf)
                End If

                sf.Alignment = StringAlignment.Far

                e.Graphics.DrawString(CType(LVB.ob, RemData).sMiasm, fonSm, brW, rect, sf)

                If y > sender.height Then
                    Exit For
                End If
            Next I
        Catch ex As Exception

        Finally
            fonBig.Dispose()
            fonSm.Dispose()
            brW.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Click handler for the alRare panel, using vscRare for the offset and following the same
    ''' rules as the other MouseUp handlers.
    ''' </summary>
    Private Sub FLPRare_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles FLPRare.MouseUp

        ' The 20 and 50 here must stay equal to the paint start offset and row pitch, or clicks
        ' select the wrong item.
        Dim idx As Integer = vscRare.Value + (e.Y - 20) \ 50
        Dim c As Color
        Dim sKingdom As String = ""

        If alRare Is Nothing OrElse idx < 0 OrElse idx >= alRare.Count Then Exit Sub

        Select Case e.Button
            Case MouseButtons.Right

                Dim wd As Single = pnlLeadingRems.Width

                Dim shgt As Single = CType(sender, Panel).Font.Height

                If shgt = 0 Then shgt = 1

                Select Case True
                    Case RadioButton1.Checked
                        pnlLeadingRems.Controls.Add(Panel6)
                    Case RadioButton3.Checked
                        pnlByRemedyFreq.Controls.Add(Panel6)
                End Select

                Panel6.BringToFront()

                ' Clamping uses pnlLeadingRems' height even when Panel6 was placed in
                ' pnlByRemedyFreq.
                If (e.Y + Panel6.Height) > pnlLeadingRems.Height Then
                    Panel6.SetBounds(0, pnlLeadingRems.Height - Panel6.Height, CType(wd, Integer), Panel6.Height)
                Else
                    Panel6.SetBounds(0, e.Y, CType(wd, Integer), Panel6.Height)
                End If

                ' Panel6 now refers to an alRare item, replacing any item set by an earlier click
                ' on another list.
                Panel6.Tag = alRare(idx)

                Button1.Text = CType(Panel6.Tag, LVBuilder).si0
                sKingdom = ""

                If CType(Panel6.Tag.ob, RemData).sKingdom.Length > 0 Then
                    sKingdom = CType(Panel6.Tag.ob, RemData).sKingdom.Substring(0, 1)
                Else
                    sKingdom = ""
                End If

                Select Case sKingdom
                    Case "A"
                        c = Color.DarkRed
                    Case "M"
                        c = Color.DarkBlue
                    Case "O"
                        c = Color.DarkOrange
                    Case "P"
                        c = Color.DarkGreen
                    Case Else
                        c = Color.DeepSkyBlue
                End Select

                Button1.BackColor = c
                VScrollBar3.Value = 0

                Panel6.Visible = True
                Panel6.Refresh()

            Case MouseButtons.Left
                ' The window gets only the name si0, not the LVBuilder or its RemData.
                Dim f As New frmRemedyAnalysis
                f.sRemedyName = CType(alRare(idx), LVBuilder).si0
                f.Text += " " & f.sRemedyName
                f.Show()
        End Select
    End Sub

#End Region

End Class
