' Draws and handles clicks for the owner-drawn remedy lists on this form, and scrolls them to a
' remedy picked in a search dialog. The infrequent and rare panels paint 50-pixel tiles starting
' at their scroll bar's value, and their click handlers map a click back to a tile with the same
' arithmetic, so tile height and the 20-pixel offset must change together in paint and click code.
' A left click opens a RemarkViewForm for the clicked remedy; a right click reuses the shared
' Panel6 popup, storing the clicked item in Panel6.Tag and colouring Button1 by the item's rubric
' key. Scroll events only repaint, and the find handler moves scroll bar values and records the
' match in _currentIndex before starting Timer1.
Partial Public Class RemedyForm2
    Inherits Form

    ''' <summary>
    ''' Runs on mouse release over the infrequent-remedy panel and maps the click to an entry of
    ''' _frequentItems using the tile layout drawn by InfreqPanelPaint.
    ''' </summary>
    Private Sub InfreqPanelMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles FLPInfreq.MouseUp
        ' Tiles start at y = 20 and are 50 pixels tall, so the row offset is (e.Y - 20) \ 50 added
        ' to the first visible index. Example: vscInfreq.Value = 3 and e.Y = 145 give 3 + 125 \ 50
        ' = 5. Because \ truncates toward zero, clicks in the top 20 pixels also give offset 0.
        Dim remedyPos As Integer = vscInfreq.Value + ((e.Y - 20) \ 50)
        ' Clicks below the last drawn tile fall past the end of the list and are ignored.
        If remedyPos > _frequentItems.Count - 1 Then Exit Sub

        Select Case e.Button
            Case System.Windows.Forms.MouseButtons.Left
                Dim infoForm As RemarkViewForm = New RemarkViewForm
                infoForm.FileName = CType(_frequentItems(remedyPos), AppState.RemedyItem).Title
                ' The window caption becomes its existing text, then a lookup separator, then the
                ' remedy title used as the file name.
                infoForm.Text = infoForm.Text & TextLookup.GetText("ᒉ") & infoForm.FileName
                infoForm.Show()

            ' Right click shows the shared Panel6 popup for the clicked remedy instead of opening
            ' a new form.
            Case System.Windows.Forms.MouseButtons.Right
                Dim btnWidth As Single = Me.pnlLeadingRems.Width
                Dim fontHeight As Single = CType(sender, System.Windows.Forms.Panel).Font.Height
                Dim retVal As String
                Dim remType As Color
                If fontHeight = 0 Then fontHeight = 1

                ' Panel6 is moved into whichever container is visible for the selected view; if
                ' neither radio button is checked it stays with its current parent.
                Select Case True
                    Case RadioButton1.Checked = True 'Rubric Hierarchy
                        pnlLeadingRems.Controls.Add(Panel6)
                    Case RadioButton3.Checked = True 'By Remedy Frequency
                        pnlByRemedyFreq.Controls.Add(Panel6)
                End Select

                Panel6.BringToFront()

                ' Keeps the popup inside the panel height: with a height of 400, Panel6 at 120
                ' tall and e.Y = 350, 470 exceeds 400, so the popup top is set to 280 rather than
                ' 350.
                If e.Y + Panel6.Height > pnlLeadingRems.Height Then
                    Panel6.SetBounds(0, pnlLeadingRems.Height - Panel6.Height, btnWidth, Panel6.Height)
                Else
                    Panel6.SetBounds(0, e.Y, btnWidth, Panel6.Height)
                End If
                ' Tag holds the selected item so that Button1 and the popup's other handlers can
                ' work on it later.
                Panel6.Tag = _frequentItems(remedyPos)
                Button1.Text = CType(Panel6.Tag, AppState.RemedyItem).Title

                retVal = ""

                ' Reads, by late binding, the property named by the lookup text from the tagged
                ' item and takes the first character of its Key; an empty Key leaves the text
                ' empty, which falls to the default colour.
                If CType(CallByName(Panel6.Tag, TextLookup.GetText("ᓘᓋ"), CallType.Get), AnalysisRow).Key.Length > 0 Then
                    retVal = CType(CallByName(Panel6.Tag, TextLookup.GetText("ᓘᓋ"), CallType.Get), AnalysisRow).Key.Substring(0, 1)
                Else
                    retVal = ""
                End If

                ' The upper-cased first key character picks the button colour, the same rule
                ' InfreqPanelPaint uses for tile colours, so the popup matches the tile that was
                ' clicked.
                Select Case retVal.ToUpper
                    Case TextLookup.GetText("ᒪ")
                        remType = Color.DarkRed
                    Case TextLookup.GetText("ᒶ")
                        remType = Color.DarkBlue
                    Case TextLookup.GetText("ᒸ")
                        remType = Color.DarkOrange
                    Case TextLookup.GetText("ᒹ")
                        remType = Color.DarkGreen
                    Case Else
                        remType = Color.DeepSkyBlue
                End Select
                Button1.BackColor = remType
                ' The popup's own scroll bar goes back to the top for each newly chosen remedy.
                VScrollBar3.Value = 0

                Panel6.Visible = True
                Panel6.Refresh()

        End Select
    End Sub

    ''' <summary>
    ''' Paints _frequentItems as a column of 50-pixel tiles starting at vscInfreq.Value, stopping
    ''' once a tile passes the bottom of the panel.
    ''' </summary>
    Private Sub InfreqPanelPaint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles FLPInfreq.Paint
        Dim drawFont As Font
        Dim item As AppState.RemedyItem
        Dim fontSize As Single
        Dim tileRect As Rectangle
        Dim textFormat As StringFormat
        Dim fontName As String = CStr(sender.Font.Name)
        fontSize = CSng(sender.Font.Size)
        ' Titles use a font two points larger than the panel font; the frequency, reference and
        ' subtitle use the panel font size.
        drawFont = New System.Drawing.Font(fontName, fontSize + 2)  'Prep font for title bar;
        textFormat = New StringFormat
        Dim smallFont As New System.Drawing.Font(fontName, fontSize)  'Prep for rubric freq indicator
        Dim textBrush As New SolidBrush(Color.White)
        Dim rubricType As String, tileTop As Integer = -30, index As Integer, tileColor As System.Drawing.Color

        Try
            ' Only items from the first visible index onward are drawn, so scrolling works by
            ' changing vscInfreq.Value and repainting.
            For index = vscInfreq.Value To _frequentItems.Count - 1
                item = _frequentItems(index)
                textFormat.Alignment = StringAlignment.Center
                textFormat.LineAlignment = StringAlignment.Near
                ' tileTop starts at -30, so the first tile sits at y = 20 and later ones at 70,
                ' 120 and so on. Each tile is 49 pixels high, leaving a one-pixel gap, and the
                ' click handler relies on these offsets.
                tileTop += 50
                ' Tile width is the panel width minus the width of vscPoly.
                tileRect = New Rectangle(0, tileTop, sender.Width - vscPoly.Width, 49)
                ' The first character of the rubric key picks the tile colour; an empty key gives
                ' the default DeepSkyBlue.
                Select Case CType(item.Rubric, AnalysisRow).Key.Length > 0
                    Case True : rubricType = CType(item.Rubric, AnalysisRow).Key.Substring(0, 1)
                    Case False : rubricType = ""
                End Select
                Select Case rubricType.ToUpper
                    Case TextLookup.GetText("ᒪ") : tileColor = Color.DarkRed
                    Case TextLookup.GetText("ᒶ") : tileColor = Color.DarkBlue
                    Case TextLookup.GetText("ᒸ") : tileColor = Color.DarkOrange
                    Case TextLookup.GetText("ᒹ") : tileColor = Color.DarkGreen
                    Case Else : tileColor = Color.DeepSkyBlue
                End Select
                Using tileBrush As New SolidBrush(tileColor)
                    e.Graphics.FillRectangle(tileBrush, tileRect)
                End Using
                ' Each tile carries four texts, placed by changing the alignment of one reused
                ' StringFormat: the title at top centre, the frequency at the centre, the
                ' reference prefix at bottom left and the subtitle at bottom right.
                e.Graphics.DrawString(item.Title, drawFont, textBrush, tileRect, textFormat)
                textFormat.LineAlignment = StringAlignment.Center
                textFormat.Alignment = StringAlignment.Center
                e.Graphics.DrawString(item.Frequency.ToString, smallFont, textBrush, tileRect, textFormat)
                textFormat.LineAlignment = StringAlignment.Far
                textFormat.Alignment = StringAlignment.Near
                ' The reference is drawn only when it contains the lookup text, and only the part
                ' before its first colon is shown.
                If item.Reference.IndexOf(TextLookup.GetText("ᒣ")) > -1 Then e.Graphics.DrawString(item.Reference.Split(":"c)(0), smallFont, textBrush, tileRect, textFormat)
                textFormat.Alignment = StringAlignment.Far
                e.Graphics.DrawString(CType(item.Rubric, AnalysisRow).Subtitle, smallFont, textBrush, tileRect, textFormat)
                ' Drawing ends once a tile begins below the panel's bottom edge; the Return still
                ' runs the Finally block, which disposes the drawing objects.
                If tileTop > sender.Height Then Return
            Next
        Catch ex As Exception
            ' Any failure while drawing ends the paint silently, leaving the tiles drawn so far;
            ' the Finally block still disposes the drawing objects.
            Exit Sub
        Finally
            textBrush.Dispose()
            smallFont.Dispose()
            drawFont.Dispose()
            textFormat.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Same click handling as InfreqPanelMouseDown, applied to _polyItems2 and the rare panel's
    ''' scroll bar vscRare.
    ''' </summary>
    Private Sub RarePanelMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles FLPRare.MouseUp
        ' The offset arithmetic matches the tile layout in RarePanelPaint: first tile at y = 20,
        ' one row every 50 pixels.
        Dim remedyPos As Integer = vscRare.Value + ((e.Y - 20) \ 50)
        If remedyPos > _polyItems2.Count - 1 Then Exit Sub

        Select Case e.Button
            Case System.Windows.Forms.MouseButtons.Left
                Dim infoForm As RemarkViewForm = New RemarkViewForm
                infoForm.FileName = CType(_polyItems2(remedyPos), AppState.RemedyItem).Title
                infoForm.Text = infoForm.Text & TextLookup.GetText("ᒉ") & infoForm.FileName
                infoForm.Show()

            Case System.Windows.Forms.MouseButtons.Right
                Dim btnWidth As Single = Me.pnlLeadingRems.Width
                Dim fontHeight As Single = CType(sender, System.Windows.Forms.Panel).Font.Height
                Dim retVal As String
                Dim remType As Color
                If fontHeight = 0 Then fontHeight = 1

                Select Case True
                    Case RadioButton1.Checked = True 'Rubric Hierarchy
                        pnlLeadingRems.Controls.Add(Panel6)
                    Case RadioButton3.Checked = True 'By Remedy Frequency
                        pnlByRemedyFreq.Controls.Add(Panel6)
                End Select

                Panel6.BringToFront()

                If e.Y + Panel6.Height > pnlLeadingRems.Height Then
                    Panel6.SetBounds(0, pnlLeadingRems.Height - Panel6.Height, btnWidth, Panel6.Height)
                Else
                    Panel6.SetBounds(0, e.Y, btnWidth, Panel6.Height)
                End If
                ' The popup now refers to the rare-list entry, so later actions on Panel6 act on
                ' that item.
                Panel6.Tag = _polyItems2(remedyPos)
                Button1.Text = CType(Panel6.Tag, AppState.RemedyItem).Title

                retVal = ""

                If CType(CallByName(Panel6.Tag, TextLookup.GetText("ᓘᓋ"), CallType.Get), AnalysisRow).Key.Length > 0 Then
                    retVal = CType(CallByName(Panel6.Tag, TextLookup.GetText("ᓘᓋ"), CallType.Get), AnalysisRow).Key.Substring(0, 1)
                Else
                    retVal = ""
                End If

                Select Case retVal.ToUpper
                    Case TextLookup.GetText("ᒪ")
                        remType = Color.DarkRed
                    Case TextLookup.GetText("ᒶ")
                        remType = Color.DarkBlue
                    Case TextLookup.GetText("ᒸ")
                        remType = Color.DarkOrange
                    Case TextLookup.GetText("ᒹ")
                        remType = Color.DarkGreen
                    Case Else
                        remType = Color.DeepSkyBlue
                End Select
                Button1.BackColor = remType
                VScrollBar3.Value = 0

                Panel6.Visible = True
                Panel6.Refresh()

        End Select
    End Sub

    ''' <summary>
    ''' Paints _polyItems2 with the same tile layout, colours and text placement as
    ''' InfreqPanelPaint, starting from vscRare.Value.
    ''' </summary>
    Private Sub RarePanelPaint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles FLPRare.Paint
        Dim drawFont As Font
        Dim item As AppState.RemedyItem
        Dim fontSize As Single
        Dim tileRect As Rectangle
        Dim textFormat As StringFormat
        Dim fontName As String = CStr(sender.Font.Name)
        fontSize = CSng(sender.Font.Size)
        drawFont = New System.Drawing.Font(fontName, fontSize + 2)  'Prep font for title bar;
        textFormat = New StringFormat
        Dim smallFont As New System.Drawing.Font(fontName, fontSize)  'Prep for rubric freq indicator
        Dim textBrush As New SolidBrush(Color.White)
        Dim rubricType As String, tileTop As Integer = -30, index As Integer, tileColor As System.Drawing.Color

        Try
            ' The loop begins at the scroll bar value, so the tile at y = 20 is always item
            ' vscRare.Value.
            For index = vscRare.Value To _polyItems2.Count - 1
                item = _polyItems2(index)
                textFormat.Alignment = StringAlignment.Center
                textFormat.LineAlignment = StringAlignment.Near
                tileTop += 50
                tileRect = New Rectangle(0, tileTop, sender.Width - vscPoly.Width, 49)
                Select Case CType(item.Rubric, AnalysisRow).Key.Length > 0
                    Case True : rubricType = CType(item.Rubric, AnalysisRow).Key.Substring(0, 1)
                    Case False : rubricType = ""
                End Select
                Select Case rubricType.ToUpper
                    Case TextLookup.GetText("ᒪ") : tileColor = Color.DarkRed
                    Case TextLookup.GetText("ᒶ") : tileColor = Color.DarkBlue
                    Case TextLookup.GetText("ᒸ") : tileColor = Color.DarkOrange
                    Case TextLookup.GetText("ᒹ") : tileColor = Color.DarkGreen
                    Case Else : tileColor = Color.DeepSkyBlue
                End Select
                Using tileBrush As New SolidBrush(tileColor)
                    e.Graphics.FillRectangle(tileBrush, tileRect)
                End Using
                e.Graphics.DrawString(item.Title, drawFont, textBrush, tileRect, textFormat)
                textFormat.LineAlignment = StringAlignment.Center
                textFormat.Alignment = StringAlignment.Center
                e.Graphics.DrawString(item.Frequency.ToString, smallFont, textBrush, tileRect, textFormat)
                textFormat.LineAlignment = StringAlignment.Far
                textFormat.Alignment = StringAlignment.Near
                If item.Reference.IndexOf(TextLookup.GetText("ᒣ")) > -1 Then e.Graphics.DrawString(item.Reference.Split(":"c)(0), smallFont, textBrush, tileRect, textFormat)
                textFormat.Alignment = StringAlignment.Far
                e.Graphics.DrawString(CType(item.Rubric, AnalysisRow).Subtitle, smallFont, textBrush, tileRect, textFormat)
                ' Stops once tiles pass the panel bottom; the Finally block still disposes the
                ' drawing objects.
                If tileTop > sender.Height Then Return
            Next
        Catch ex As Exception
            Exit Sub
        Finally
            textBrush.Dispose()
            smallFont.Dispose()
            drawFont.Dispose()
            textFormat.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Each scroll handler only forces a repaint; the paint handlers read the scroll bar value to
    ''' choose the first item drawn.
    ''' </summary>
    Private Sub PolyScrolled(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles vscPoly.Scroll
        FLPPoly.Refresh()
    End Sub

    Private Sub FreqScrolled(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles vscFreq.Scroll
        FLPFreq.Refresh()
    End Sub

    Private Sub InfreqScrolled(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles vscInfreq.Scroll
        FLPInfreq.Refresh()
    End Sub

    Private Sub RareScrolled(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles vscRare.Scroll
        FLPRare.Refresh()
    End Sub

    Private Sub LeadingRemsScrolled(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles vscLRems.Scroll
        pnlLeadingRems.Refresh()
    End Sub

    ''' <summary>
    ''' Opens the search dialog and, on OK, finds AppState.SelectedRemedy by case-insensitive title
    ''' comparison in the lists of the current view, scrolling each list to its match.
    ''' </summary>
    Private Sub FindButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim searchList As System.Collections.ArrayList
        Dim item As AppState.RemedyItem
        Dim findForm As New ProjectForm14
        Dim index As Integer
        ' Nothing is searched unless the dialog returns OK, and the dialog is disposed either way.
        If findForm.ShowDialog = Windows.Forms.DialogResult.OK Then
            Select Case True
                Case RadioButton1.Checked = True
                    ' In the hierarchy view the items are laid out in columns of
                    ' pnlLeadingRems.Height \ 50 rows, and vscLRems scrolls by column.
                    For index = 0 To _allItems.Count - 1
                        item = _allItems(index)
                        If String.Compare(item.Title, AppState.SelectedRemedy, True) = 0 Then
                            _currentIndex = index
                            ' Turns the item index into its column. Example: a panel 400 pixels
                            ' high holds 8 rows, so a match at index 27 is in column 27 \ 8 = 3.
                            index \= (pnlLeadingRems.Height \ 50)
                            ' The scroll bar is moved only when the column plus one is still below
                            ' its Maximum; otherwise it stays where it is.
                            If index + 1 >= vscLRems.Maximum Then
                                Exit For
                            Else
                                vscLRems.Value = index
                            End If
                            Exit For
                        End If
                    Next
                Case RadioButton2.Checked = True
                    searchList = New System.Collections.ArrayList
                    ' CheckBox6 chooses the primary or secondary set of four column lists, and the
                    ' same choice is repeated for each column searched below.
                    Select Case CheckBox6.Checked
                        Case True : searchList = PrimaryColumn1Items
                        Case False : searchList = SecondaryColumn1Items
                    End Select
                    ' Each of the four lists is searched in turn, and each match overwrites
                    ' _currentIndex and VScrollBar1.Value, so a match in a later list wins: the
                    ' order is column 1, then 3, then 2, then 4.
                    For index = 0 To searchList.Count - 1
                        item = searchList(index)
                        If String.Compare(item.Title, AppState.SelectedRemedy, True) = 0 Then  'match
                            'we use the scroll method -- scrollbar value * 50 = pos on screen;
                            _currentIndex = index
                            ' A match whose index plus one reaches VScrollBar1.Maximum leaves the
                            ' scroll bar unchanged.
                            If index + 1 >= VScrollBar1.Maximum Then Exit For
                            VScrollBar1.Value = index
                            Exit For
                        End If
                    Next

                    Select Case CheckBox6.Checked
                        Case True : searchList = PrimaryColumn3Items
                        Case False : searchList = SecondaryColumn3Items
                    End Select
                    For index = 0 To searchList.Count - 1
                        item = searchList(index)
                        If String.Compare(item.Title, AppState.SelectedRemedy, True) = 0 Then  'match
                            _currentIndex = index
                            If index + 1 >= VScrollBar1.Maximum Then Exit For
                            VScrollBar1.Value = index
                            Exit For
                        End If
                    Next

                    Select Case CheckBox6.Checked
                        Case True : searchList = PrimaryColumn2Items
                        Case False : searchList = SecondaryColumn2Items
                    End Select
                    For index = 0 To searchList.Count - 1
                        item = searchList(index)
                        If String.Compare(item.Title, AppState.SelectedRemedy, True) = 0 Then  'match
                            _currentIndex = index
                            If index + 1 >= VScrollBar1.Maximum Then Exit For
                            VScrollBar1.Value = index
                            Exit For
                        End If
                    Next

                    Select Case CheckBox6.Checked
                        Case True : searchList = PrimaryColumn4Items
                        Case False : searchList = SecondaryColumn4Items
                    End Select
                    For index = 0 To searchList.Count - 1
                        item = searchList(index)
                        If String.Compare(item.Title, AppState.SelectedRemedy, True) = 0 Then  'match
                            _currentIndex = index
                            If index + 1 >= VScrollBar1.Maximum Then Exit For
                            VScrollBar1.Value = index
                            Exit For
                        End If
                    Next

                ' In the frequency view each of the four lists has its own scroll bar, set to the
                ' matching index so that the match becomes the top tile; _currentIndex ends with
                ' the index from the last list that matched, checked in the order rare,
                ' infrequent, frequent, poly.
                Case RadioButton3.Checked = True
                    For index = 0 To _polyItems2.Count - 1
                        item = _polyItems2(index)
                        If String.Compare(item.Title, AppState.SelectedRemedy, True) = 0 Then  'match
                            _currentIndex = index
                            vscRare.Value = index
                            Exit For
                        End If
                    Next
                    For index = 0 To _frequentItems.Count - 1
                        item = _frequentItems(index)
                        If String.Compare(item.Title, AppState.SelectedRemedy, True) = 0 Then  'match
                            _currentIndex = index
                            vscInfreq.Value = index
                            Exit For
                        End If
                    Next

                    For index = 0 To _freqItems.Count - 1
                        item = _freqItems(index)
                        If String.Compare(item.Title, AppState.SelectedRemedy, True) = 0 Then  'match
                            _currentIndex = index
                            vscFreq.Value = index
                            Exit For
                        End If
                    Next

                    For index = 0 To _polyItems.Count - 1
                        item = _polyItems(index)
                        If String.Compare(item.Title, AppState.SelectedRemedy, True) = 0 Then  'match
                            _currentIndex = index
                            vscPoly.Value = index
                            Exit For
                        End If
                    Next

            End Select
            ' Timer1 is started and the leading panel repainted only when a match index has been
            ' recorded.
            If _currentIndex > -1 Then
                Timer1.Enabled = True : Timer1.Start()
                pnlLeadingRems.Refresh()
            End If
        End If
        findForm.Dispose()
    End Sub

    ''' <summary>
    ''' Runs on mouse release over the leading remedies panel, which lays _allItems out in
    ''' 200-pixel-wide columns of 50-pixel rows.
    ''' </summary>
    Private Sub LeadingRemsMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlLeadingRems.MouseUp
        Dim remedyPos As Integer
        ' Row within the column, counted from the panel top with no offset, unlike the 20-pixel
        ' offset used by the tile panels.
        remedyPos = e.Y \ 50
        Dim remedyIdx As Integer
        remedyIdx = e.X \ 200 'column width
        ' Column plus scrolled columns, times rows per column, plus row. Example: panel height 400
        ' gives 8 rows; e.X = 450 is column 2 and e.Y = 120 is row 2, so with vscLRems.Value = 1
        ' the index is (2 + 1) * 8 + 2 = 26.
        remedyIdx = ((remedyIdx + vscLRems.Value) * (pnlLeadingRems.Height \ 50)) + remedyPos
        ' Clicks beyond the last item, such as empty space in the final column, are ignored.
        If remedyIdx > _allItems.Count - 1 Then Exit Sub

        Select Case e.Button
            Case System.Windows.Forms.MouseButtons.Left
                Dim infoForm As RemarkViewForm = New RemarkViewForm
                infoForm.FileName = CType(_allItems(remedyIdx), AppState.RemedyItem).Title
                infoForm.Text = infoForm.Text & TextLookup.GetText("ᒉ") & infoForm.FileName
                infoForm.Show()

            Case System.Windows.Forms.MouseButtons.Right
                Dim btnWidth As Single = Me.pnlLeadingRems.Width
                Dim fontHeight As Single = CType(sender, System.Windows.Forms.Panel).Font.Height
                Dim retVal As String
                Dim remType As Color
                If fontHeight = 0 Then fontHeight = 1

                ' As in the tile panels, Panel6 moves into the container for the selected view
                ' before being positioned.
                Select Case True
                    Case RadioButton1.Checked = True 'Rubric Hierarchy
                        pnlLeadingRems.Controls.Add(Panel6)
                    Case RadioButton3.Checked = True 'By Remedy Frequency
                        pnlByRemedyFreq.Controls.Add(Panel6)
                End Select

                Panel6.BringToFront()

                ' Kept within the panel height by the same rule as the tile panels.
                If e.Y + Panel6.Height > pnlLeadingRems.Height Then
                    Panel6.SetBounds(0, pnlLeadingRems.Height - Panel6.Height, btnWidth, Panel6.Height)
                Else
                    Panel6.SetBounds(0, e.Y, btnWidth, Panel6.Height)
                End If

                ' The popup refers to the item in _allItems, so later actions on Panel6 act on the
                ' hierarchy item.
                Panel6.Tag = _allItems(remedyIdx)
                Button1.Text = CType(Panel6.Tag, AppState.RemedyItem).Title

                retVal = ""

                If CType(CallByName(Panel6.Tag, TextLookup.GetText("ᓘᓋ"), CallType.Get), AnalysisRow).Key.Length > 0 Then
                    retVal = CType(CallByName(Panel6.Tag, TextLookup.GetText("ᓘᓋ"), CallType.Get), AnalysisRow).Key.Substring(0, 1)
                Else
                    retVal = ""
                End If

                ' Here the first key character is compared as it stands, without upper-casing,
                ' against the same four lookup texts.
                Select Case retVal
                    Case TextLookup.GetText("ᒪ")
                        remType = Color.DarkRed
                    Case TextLookup.GetText("ᒶ")
                        remType = Color.DarkBlue
                    Case TextLookup.GetText("ᒸ")
                        remType = Color.DarkOrange
                    Case TextLookup.GetText("ᒹ")
                        remType = Color.DarkGreen
                    Case Else
                        remType = Color.DeepSkyBlue
                End Select
                Button1.BackColor = remType
                VScrollBar3.Value = 0
                Panel6.Visible = True
                Panel6.Refresh()
        End Select
    End Sub

End Class
