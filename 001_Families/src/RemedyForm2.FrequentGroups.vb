' Sorts the form's remedy items into four groups by their Level and draws two of those groups,
' Level 4 and Level 3, as scrolling stacks of coloured tiles. LoadRemedyPanels must run first. It
' rebuilds the shared group lists, gives each group panel its title and sets the scroll bar ranges
' that the paint and mouse handlers read. Each paint handler draws from its scroll bar's Value
' downward in 50-pixel rows, and the matching mouse handler maps a click back to a row with the
' same Value and offset, so the two must keep the same row height. A left click opens a remark
' viewer for the remedy, and a right click places Panel6 at the click's height as a detail view
' coloured like the tile.
Partial Public Class RemedyForm2
    Inherits System.Windows.Forms.Form


#Region " Windows Form Designer generated code "

    Friend WithEvents FLPRare As System.Windows.Forms.Panel
    Friend WithEvents FLPInfreq As System.Windows.Forms.Panel
    Friend WithEvents FLPFreq As System.Windows.Forms.Panel
    Friend WithEvents FLPPoly As System.Windows.Forms.Panel
    Friend WithEvents GroupBox1 As System.Windows.Forms.Panel
    Friend WithEvents vscFreq As System.Windows.Forms.VScrollBar
    Friend WithEvents vscRare As System.Windows.Forms.VScrollBar
    Friend WithEvents vscInfreq As System.Windows.Forms.VScrollBar
    Friend WithEvents vscPoly As System.Windows.Forms.VScrollBar

#End Region

    ''' <summary>
    ''' Rebuilds the group lists from _allItems and resets the scroll ranges. pnlLeadingRems stays
    ''' hidden until its new range and Value are set, and the cursor shows busy meanwhile.
    ''' </summary>
    Public Sub LoadRemedyPanels()
        Cursor.Current = Cursors.WaitCursor

        pnlLeadingRems.Visible = False

        ' itemPanels grows by one slot per item through ReDim Preserve. panelIndex and the four
        ' counts start at -1, so after n additions each holds n minus one, the last index.
        Dim itemPanels As Control() = New Control() {}
        Dim titleFont As Font, titleLabel As Label
        Dim panelIndex As Integer = -1
        Dim polyCount As Integer = -1
        Dim freqCount As Integer = -1
        Dim infreqCount As Integer = -1
        Dim rareCount As Integer = -1
        Dim itemPanel As Panel, item As AppState.RemedyItem

        ' The lists are replaced on each call, so the paint and mouse handlers see only the items
        ' from this load.
        _polyItems = New ArrayList : _freqItems = New ArrayList : _frequentItems = New ArrayList : _polyItems2 = New ArrayList

        'Get the leading remedies
        For Each item In _allItems
            ' Each item gets a 160 by 50 panel that carries the item in its Tag. The panel is
            ' drawn by DrawRemedyItem and its clicks go to AppHost.
            itemPanel = New Panel
            itemPanel.Tag = item
            itemPanel.Visible = True
            itemPanel.SetBounds(0, 0, 160, 50, BoundsSpecified.Size)
            AddHandler itemPanel.Paint, AddressOf DrawRemedyItem
            AddHandler itemPanel.MouseUp, AddressOf AppHost

            panelIndex += 1
            ReDim Preserve itemPanels(panelIndex)
            itemPanels(panelIndex) = itemPanel

            ' Levels 4 to 1 map to _polyItems, _freqItems, _frequentItems and _polyItems2 in that
            ' order. An item with any other Level still gets a panel but joins no group.
            Select Case item.Level
                Case 4 : _polyItems.Add(item) : polyCount = polyCount + 1
                Case 3 : _freqItems.Add(item) : freqCount = freqCount + 1
                Case 2 : _frequentItems.Add(item) : infreqCount = infreqCount + 1
                Case 1 : _polyItems2.Add(item) : rareCount = rareCount + 1
            End Select
        Next

        titleLabel = New Label
        ' One bold 12-point font is shared by all four title labels.
        titleFont = New Font("楷体_GB2312", 12, FontStyle.Bold)

        ' A title is added only when the group panel holds exactly one control. Once the title is
        ' added the count is two, so calling LoadRemedyPanels again adds no second title. The
        ' first title reuses the label made above, and each of the others makes a new one.
        If FLPPoly.Controls.Count = 1 Then
            titleLabel.Font = titleFont
            titleLabel.Text = "多次调整药物"
            titleLabel.TextAlign = ContentAlignment.MiddleCenter
            titleLabel.Dock = DockStyle.Top
            FLPPoly.Controls.Add(titleLabel)
        End If

        If FLPFreq.Controls.Count = 1 Then
            titleLabel = New Label
            titleLabel.Font = titleFont
            titleLabel.Text = "经常调整药物"
            titleLabel.TextAlign = ContentAlignment.MiddleCenter
            titleLabel.Dock = DockStyle.Top
            FLPFreq.Controls.Add(titleLabel)
        End If

        If FLPInfreq.Controls.Count = 1 Then
            titleLabel = New Label
            titleLabel.Font = titleFont
            titleLabel.Text = "偶尔调整药物"
            titleLabel.TextAlign = ContentAlignment.MiddleCenter
            titleLabel.Dock = DockStyle.Top
            FLPInfreq.Controls.Add(titleLabel)
        End If

        If FLPRare.Controls.Count = 1 Then
            titleLabel = New Label
            titleLabel.Font = titleFont
            titleLabel.Text = "极少调整药物"
            titleLabel.TextAlign = ContentAlignment.MiddleCenter
            titleLabel.Dock = DockStyle.Top
            FLPRare.Controls.Add(titleLabel)
        End If

        ' A group with zero or one item sets its scroll bar Maximum to 0.
        vscPoly.Maximum = Math.Max(0, polyCount)
        ' Example: three Level 3 items leave freqCount at 2, so Value can run from 0 to 2 and the
        ' top row shown is at most the last item.
        vscFreq.Maximum = Math.Max(0, freqCount)
        vscInfreq.Maximum = Math.Max(0, infreqCount)
        vscRare.Maximum = Math.Max(0, rareCount)
        If Me._allItems.Count > 0 Then
            ' Rows visible are panel height \ 50, less one. Example: height 300 gives 5 rows, and
            ' 23 items give 23 \ 5 + 5 = 9. Below 100 pixels one row is assumed.
            vscLRems.Maximum = (_allItems.Count \ Math.Max(1, (pnlLeadingRems.Height \ 50) - 1)) + 5
        Else
            vscLRems.Maximum = 0
        End If

        ' Value is reset after Maximum changes so that it stays inside the new range.
        vscLRems.Value = 0   'Now populate the leading remedies
        pnlLeadingRems.Visible = True

        ' Refresh repaints these panels at once instead of waiting for the next paint message.
        Panel4.Refresh() : Panel5.Refresh()

        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Keeps the radio-button group centred near the bottom of Panel8 whenever Panel8 resizes.
    ''' Width and Height are read late-bound from sender. The "/" results are Doubles rounded to
    ''' Integer, so (501 - 300) / 2 = 100.5 becomes 100 by round-half-to-even.
    ''' </summary>
    Private Sub ResizeGroupBox(ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles Panel8.Resize

        GroupBox1.SetBounds((sender.Width - GroupBox1.Width) / 2, _
                    sender.Height - GroupBox1.Height - 32, 0, 0, BoundsSpecified.Location)
        ' Each of the three radio buttons takes a third of the group width. For example, a width
        ' of 301 gives 100.33, which rounds to 100.
        RadioButton1.Width = GroupBox1.Width / 3
        RadioButton2.Width = GroupBox1.Width / 3
        RadioButton3.Width = GroupBox1.Width / 3
        ' Button5 is a 32-pixel square centred horizontally on the bottom edge. Its top meets the
        ' bottom of GroupBox1, which ends 32 pixels above the bottom.
        Me.Button5.SetBounds((sender.Width - 32) / 2, sender.Height - 32, 32, 32, BoundsSpecified.All)
    End Sub

    Private Sub PolyMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles FLPPoly.MouseUp
        ' Rows start at y 20 and are 50 pixels tall, as in PolyItems painting. Example: with Value
        ' 2, a click at y 75 gives 2 + 55 \ 50 = 3. Because \ truncates toward zero, clicks at y 0
        ' to 19 also map to the top row.
        Dim index As Integer = vscPoly.Value + ((e.Y - 20) \ 50)
        Dim buttonColor As Color
        Dim fontHeight As Single
        Dim key As String
        Dim panelWidth As Single
        Dim viewer As RemarkViewForm

        ' Clicks below the last item, or any click on an empty group, give an index outside the
        ' list and are ignored.
        If index < 0 OrElse index >= _polyItems.Count Then Exit Sub

        Select Case e.Button
            Case Windows.Forms.MouseButtons.Left
                ' The viewer receives the remedy name as its FileName and shows that name after a
                ' colon in its title.
                viewer = New RemarkViewForm() : viewer.FileName = DirectCast(_polyItems(index), AppState.RemedyItem).RemedyName
                viewer.Text = viewer.Text & ":" & viewer.FileName
                viewer.Show()
            Case Windows.Forms.MouseButtons.Right

                panelWidth = pnlLeadingRems.Width
                fontHeight = DirectCast(sender, Panel).Font.Height
                If fontHeight = 0 Then fontHeight = 1

                ' Select Case True runs the first branch whose button is checked. RadioButton1
                ' moves Panel6 into pnlLeadingRems and RadioButton3 moves it into pnlByRemedyFreq.
                ' With neither checked, Panel6 stays in its current parent.
                Select Case True

                    Case RadioButton1.Checked
                        pnlLeadingRems.Controls.Add(Panel6)

                    Case Me.RadioButton3.Checked
                        pnlByRemedyFreq.Controls.Add(Panel6)

                End Select

                Panel6.BringToFront()
                ' Panel6 opens at the click's height but is clamped so its bottom stays within
                ' pnlLeadingRems. Example: with a height of 400, a Panel6 of 150 and a click at
                ' 300, 450 > 400, so its top becomes 250.
                If e.Y + Panel6.Height > pnlLeadingRems.Height Then
                    Panel6.SetBounds(0, pnlLeadingRems.Height - Panel6.Height, panelWidth, Panel6.Height)
                Else
                    Panel6.SetBounds(0, e.Y, panelWidth, Panel6.Height)
                End If

                ' Panel6.Tag holds the chosen item. Button1 shows its name in the same colour the
                ' tile was painted with.
                Panel6.Tag = _polyItems(index)
                Me.Button1.Text = DirectCast(Panel6.Tag, AppState.RemedyItem).RemedyName
                key = ""
                If DirectCast(Panel6.Tag, AppState.RemedyItem).Analysis.Key.Length > 0 Then
                    key = DirectCast(Panel6.Tag, AppState.RemedyItem).Analysis.Key.Substring(0, 1)
                Else
                    key = ""
                End If
                ' The first character of Analysis.Key, uppercased, picks the colour. An empty key
                ' or any other letter gives DeepSkyBlue.
                Select Case key.ToUpper
                    Case "D" : buttonColor = Color.DarkRed
                    Case "S" : buttonColor = Color.DarkBlue
                    Case "W" : buttonColor = Color.DarkOrange
                    Case "M" : buttonColor = Color.DarkGreen
                    Case Else : buttonColor = Color.DeepSkyBlue
                End Select
                Me.Button1.BackColor = buttonColor
                ' The detail view's scroll bar starts from the top for each newly chosen item.
                VScrollBar3.Value = 0
                Panel6.Visible = True
                Panel6.Refresh()

        End Select
    End Sub

    ''' <summary>
    ''' Draws one tile for each _polyItems entry, starting at index vscPoly.Value.
    ''' </summary>
    Private Sub PaintPolyItems(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.PaintEventArgs) Handles FLPPoly.Paint
        Dim drawFont As Font
        Dim item As AppState.RemedyItem
        Dim itemColor As Color
        Dim itemRect As Rectangle
        Dim sf As StringFormat
        Dim key As String
        Dim top As Integer
        Dim i As Integer

        Dim fontName As String = sender.Font.Name
        Dim fontSize As Single = sender.Font.Size
        ' Item names use a font 2 points larger than the panel's. Score, status and subtitle use a
        ' panel-size font that is created on the first item, so an empty group creates none.
        drawFont = New Font(fontName, fontSize + 2)

        sf = New StringFormat()
        Dim whiteBrush As SolidBrush = New SolidBrush(Color.White)
        Dim smallFont As Font = Nothing

        ' top starts at -30 and grows by 50 before each tile, so tiles sit at y 20, 70, 120, which
        ' is the offset PolyMouseUp subtracts.
        top = -30
        Try
            For i = vscPoly.Value To _polyItems.Count - 1
                item = _polyItems(i)

                sf.Alignment = StringAlignment.Center
                sf.LineAlignment = StringAlignment.Near

                top += 50

                ' Tiles are 49 pixels tall, leaving a 1-pixel gap, and stop short of the scroll
                ' bar's width on the right.
                itemRect = New Rectangle(0, top, sender.Width - vscPoly.Width, 49)

                If item.Analysis.Key.Length > 0 Then
                    key = item.Analysis.Key.Substring(0, 1)
                Else
                    key = ""
                End If
                Select Case key.ToUpper
                    Case "D" : itemColor = Color.DarkRed
                    Case "S" : itemColor = Color.DarkBlue
                    Case "W" : itemColor = Color.DarkOrange
                    Case "M" : itemColor = Color.DarkGreen
                    Case Else : itemColor = Color.DeepSkyBlue
                End Select

                Using fillBrush As New SolidBrush(itemColor)
                    e.Graphics.FillRectangle(fillBrush, itemRect)
                End Using
                ' Four texts share one rectangle and are placed by alignment: name at top centre,
                ' score at middle centre, status at bottom left and subtitle at bottom right.
                e.Graphics.DrawString(item.RemedyName, drawFont, whiteBrush, itemRect, sf)

                If smallFont Is Nothing Then smallFont = New Font(fontName, fontSize)

                sf.LineAlignment = StringAlignment.Center
                sf.Alignment = StringAlignment.Center
                e.Graphics.DrawString(item.Score.ToString(), smallFont, whiteBrush, itemRect, sf)

                sf.LineAlignment = StringAlignment.Far
                sf.Alignment = StringAlignment.Near
                ' Status is drawn only when it contains "D", and only the part before the first
                ' colon. With no colon, the whole string shows.
                If item.Status.IndexOf("D") > -1 Then _
                e.Graphics.DrawString(item.Status.Split(New Char() {":"c})(0), smallFont, whiteBrush, itemRect, sf)

                sf.Alignment = StringAlignment.Far

                e.Graphics.DrawString(item.Analysis.Subtitle, smallFont, whiteBrush, itemRect, sf)

                ' Drawing ends after the first tile whose top passes the panel's height, so a long
                ' list costs only the visible rows plus one.
                If top > sender.Height Then Exit For ' Optimization

            Next
        Catch ex As Exception
        Finally
            ' An exception in the loop ends this paint pass without being reported. The Finally
            ' still releases every font, brush and format created above.
            drawFont.Dispose()
            If smallFont IsNot Nothing Then smallFont.Dispose()
            whiteBrush.Dispose()
            sf.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same row mapping, bounds check and left and right click handling as PolyMouseUp,
    ''' applied to _freqItems and vscFreq.
    ''' </summary>
    Private Sub FreqMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles FLPFreq.MouseUp
        Dim index As Integer = vscFreq.Value + ((e.Y - 20) \ 50)
        Dim buttonColor As Color
        Dim fontHeight As Single
        Dim key As String
        Dim panelWidth As Single
        Dim viewer As RemarkViewForm

        If index < 0 OrElse index >= _freqItems.Count Then Exit Sub

        Select Case e.Button
            Case Windows.Forms.MouseButtons.Left
                viewer = New RemarkViewForm() : viewer.FileName = DirectCast(_freqItems(index), AppState.RemedyItem).RemedyName
                viewer.Text = viewer.Text & ":" & viewer.FileName
                viewer.Show()
            Case Windows.Forms.MouseButtons.Right

                panelWidth = pnlLeadingRems.Width
                fontHeight = DirectCast(sender, Panel).Font.Height
                If fontHeight = 0 Then fontHeight = 1

                Select Case True

                    Case RadioButton1.Checked
                        pnlLeadingRems.Controls.Add(Panel6)

                    Case Me.RadioButton3.Checked
                        pnlByRemedyFreq.Controls.Add(Panel6)

                End Select

                Panel6.BringToFront()
                If e.Y + Panel6.Height > pnlLeadingRems.Height Then
                    Panel6.SetBounds(0, pnlLeadingRems.Height - Panel6.Height, panelWidth, Panel6.Height)
                Else
                    Panel6.SetBounds(0, e.Y, panelWidth, Panel6.Height)
                End If

                ' The Tag ties the detail panel to the chosen Level 3 item for Panel6's own
                ' handlers.
                Panel6.Tag = _freqItems(index)
                Me.Button1.Text = DirectCast(Panel6.Tag, AppState.RemedyItem).RemedyName
                key = ""
                If DirectCast(Panel6.Tag, AppState.RemedyItem).Analysis.Key.Length > 0 Then
                    key = DirectCast(Panel6.Tag, AppState.RemedyItem).Analysis.Key.Substring(0, 1)
                Else
                    key = ""
                End If
                Select Case key.ToUpper
                    Case "D" : buttonColor = Color.DarkRed
                    Case "S" : buttonColor = Color.DarkBlue
                    Case "W" : buttonColor = Color.DarkOrange
                    Case "M" : buttonColor = Color.DarkGreen
                    Case Else : buttonColor = Color.DeepSkyBlue
                End Select
                Me.Button1.BackColor = buttonColor
                VScrollBar3.Value = 0
                Panel6.Visible = True : Panel6.Refresh()

        End Select
    End Sub

    ''' <summary>
    ''' Uses the same tile layout, colours and text placement as PaintPolyItems, for _freqItems
    ''' scrolled by vscFreq.Value.
    ''' </summary>
    Private Sub PaintFreqItems(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.PaintEventArgs) Handles FLPFreq.Paint
        Dim drawFont As Font
        Dim item As AppState.RemedyItem
        Dim itemColor As Color
        Dim itemRect As Rectangle
        Dim sf As StringFormat
        Dim key As String
        Dim top As Integer
        Dim i As Integer

        Dim fontName As String = sender.Font.Name
        Dim fontSize As Single = sender.Font.Size
        drawFont = New Font(fontName, fontSize + 2)

        sf = New StringFormat()
        Dim whiteBrush As SolidBrush = New SolidBrush(Color.White)
        Dim smallFont As Font = Nothing

        ' The same -30 start keeps these rows aligned with the 20-pixel offset in FreqMouseUp.
        top = -30
        Try
            For i = vscFreq.Value To _freqItems.Count - 1
                item = _freqItems(i)

                sf.Alignment = StringAlignment.Center
                sf.LineAlignment = StringAlignment.Near

                top += 50

                itemRect = New Rectangle(0, top, sender.Width - vscPoly.Width, 49)

                If item.Analysis.Key.Length > 0 Then
                    key = item.Analysis.Key.Substring(0, 1)
                Else
                    key = ""
                End If
                Select Case key.ToUpper
                    Case "D" : itemColor = Color.DarkRed
                    Case "S" : itemColor = Color.DarkBlue
                    Case "W" : itemColor = Color.DarkOrange
                    Case "M" : itemColor = Color.DarkGreen
                    Case Else : itemColor = Color.DeepSkyBlue
                End Select

                Using fillBrush As New SolidBrush(itemColor)
                    e.Graphics.FillRectangle(fillBrush, itemRect)
                End Using
                e.Graphics.DrawString(item.RemedyName, drawFont, whiteBrush, itemRect, sf)

                If smallFont Is Nothing Then smallFont = New Font(fontName, fontSize)

                sf.LineAlignment = StringAlignment.Center
                sf.Alignment = StringAlignment.Center
                e.Graphics.DrawString(item.Score.ToString(), smallFont, whiteBrush, itemRect, sf)

                sf.LineAlignment = StringAlignment.Far
                sf.Alignment = StringAlignment.Near
                If item.Status.IndexOf("D") > -1 Then _
                e.Graphics.DrawString(item.Status.Split(New Char() {":"c})(0), smallFont, whiteBrush, itemRect, sf)

                sf.Alignment = StringAlignment.Far

                e.Graphics.DrawString(item.Analysis.Subtitle, smallFont, whiteBrush, itemRect, sf)

                ' Stops after the first tile drawn below the panel's visible height.
                If top > sender.Height Then Exit For ' Optimization

            Next
        Catch ex As Exception
        Finally
            ' Runs even when an exception ends the loop early, so no drawing object outlives the
            ' paint pass.
            drawFont.Dispose()
            If smallFont IsNot Nothing Then smallFont.Dispose()
            whiteBrush.Dispose()
            sf.Dispose()
        End Try
    End Sub

End Class
