' Shows a column chart of the miasm entries in alMiasm and lets the user pick one miasm to
' emphasise before opening a remedies dialog or an insight dialog. On load it reads the saved
' analysis font and three modifier settings. It sets each aSMiasmResults entry's nFactor according
' to whichever weighting radio button is checked. It then sorts alMiasm and builds the chart,
' which also recolours and relabels the ten selection radio buttons to match the bars. Clicking a
' bar fills the shared fields slabelstring and sDescription and the ListBox2 remedy list, then
' sizes and shows PicRemedies, whose Paint handler draws those fields. The two weighting radio
' buttons recompute nFactor and rebuild the chart, and SetHeader must run after every rebuild
' because the rebuild clears all titles.
Imports System.Windows.Forms.DataVisualization.Charting

Public Class frmMiasms
   Dim nSelected As Integer = 0
   ''' <summary>
   ''' Must be assigned before the form loads. After the sort in Load, index i of this array is
   ''' chart point i (X value i+1), so PointIndex from a hit test indexes it directly.
   ''' </summary>
   Friend alMiasm() As FamilyCtr
   ''' <summary>
   ''' Starts True. Button2 is the only code here that sets it False, so after the form closes it
   ''' tells that exit apart from any other way of closing.
   ''' </summary>
   Friend bOnwards As Boolean = True
   ''' <summary>
   ''' Must be set before the form is shown, because Load passes its position and size to SetBounds;
   ''' an unset value gives zero position and size.
   ''' </summary>
   Friend psPosition As Rectangle

   Private Sub frmMiasms_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
      WindowState = FormWindowState.Maximized
      Me.SetBounds(psPosition.X, psPosition.Y, _
                psPosition.Width, psPosition.Height)

      ' Load the font to display the information
      LoadFontSettings("Analysis font", fFont1)
      ' Any failure while applying fFont1 is swallowed, so Load continues with the designer fonts.
      Try
         Button4.Font = fFont1
         ListBox2.Font = fFont1
      Catch ex As Exception

      End Try

      ' Each modifier falls back to 1 when no setting is stored, and is kept in the shared fields
      ' nPMod, nMMod and nAMod.
      nPMod = GetDefaultSng("Settings", "Plant mod", 1)
      nMMod = GetDefaultSng("Settings", "Mineral mod", 1)
      nAMod = GetDefaultSng("Settings", "Animal mod", 1)

      Dim i As Integer, iIndex As Integer
      ' Weighting: each miasm's factor becomes the total word count of all miasms divided by its
      ' own count, so miasms with fewer words are scaled up. For example, counts 10, 30 and 60
      ' give a total of 100 and factors 10, 3.33 and 1.67. RadioButton13 resets every factor to 1,
      ' and with neither checked the factors stay as they were.
      If RadioButton12.Checked Then
         Dim sbQuality As MatchWord()
         ReDim sbQuality(aSMiasm.GetUpperBound(0))

         Dim nTotal As Single

         For i = 0 To aSMiasm.GetUpperBound(0)
            sbQuality(i).nCount = aSMiasm(i).nWordCount
            sbQuality(i).sRoot = aSMiasm(i).MiasmName
            nTotal += aSMiasm(i).nWordCount
         Next i

         For i = 0 To aSMiasmResults.GetUpperBound(0)
            ' Case-insensitive linear lookup of the result's Word among the miasm names; a result
            ' with no matching name keeps its previous nFactor.
            iIndex = FindMiasmData(aSMiasmResults(i).Word, sbQuality)
            If iIndex > -1 Then
               ' A zero word count is skipped to avoid dividing by zero, so that entry also keeps
               ' its previous factor.
               If sbQuality(iIndex).nCount > 0 Then
                  aSMiasmResults(i).nFactor = nTotal / sbQuality(iIndex).nCount
               End If
            End If
         Next
      ElseIf RadioButton13.Checked Then
         For i = 0 To aSMiasmResults.GetUpperBound(0)
            aSMiasmResults(i).nFactor = 1.0F
         Next
      End If

      ' Sorts in place, so the chart, the radio buttons and all later PointIndex lookups use this
      ' order.
      Array.Sort(alMiasm, New clsWdCompare.MiasmAlphaSorter)
      ' Called with bHead False, so the chart is left with no titles and SetHeader below adds the
      ' header.
      lNStandardBarUC_Load(Chart1, alMiasm, "", False)
      Chart1.Refresh()
      Chart1.Update()
      Call lNStandardBarUC_Load(Chart1, alMiasm, "", False)
      Chart1.Refresh()
      SetHeader()
      Chart1.Refresh()

      ' Button5 opens the insight dialog, which is available only when bSankSys is set.
      Button5.Enabled = bSankSys
   End Sub

   Private Sub Chart1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Chart1.MouseMove
      ' Create a chart HitTest object to determine what areas of the 
      ' chart were the mouse was clicked.
      Try
         ' Late-bound call on the chart that raised the event; it returns which chart element lies
         ' under the cursor.
         Dim htr As HitTestResult = sender.HitTest(e.X, e.Y)

         If htr.ChartElementType <> ChartElementType.DataPoint Then Exit Sub

         ' Display the tooltip for a data point.
         If htr.PointIndex > -1 Then
            ' Tooltip text joins the entry's Word and srchWord, looked up by the point's index
            ' into alMiasm.
            ToolTip1.SetToolTip(Chart1, alMiasm(htr.PointIndex).Word & ": " & alMiasm(htr.PointIndex).srchWord)
            Cursor.Current = System.Windows.Forms.Cursors.Hand
         Else
            Cursor.Current = Cursors.Default
         End If
      Catch ex As Exception
      End Try
   End Sub
   Private Sub Chart1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Chart1.MouseUp
      ' Only a left-button release on a data point opens the detail panel.
      If e.Button = MouseButtons.Left Then
         ' Create a chart HitTest object to determine what areas of the 
         ' chart were the mouse was clicked.
         Try
            Dim htr As HitTestResult = sender.HitTest(e.X, e.Y)

            If htr.ChartElementType <> ChartElementType.DataPoint Then Exit Sub

            Dim sValue As Object
            If htr.PointIndex > -1 Then
               sValue = alMiasm(htr.PointIndex).Word
               ' Repaints the prompt text in Panel1.
               Panel1.Refresh()
            End If

            ' Cleared first so that stale label text is never shown for a new click.
            slabelstring = ""
            Dim aKingdom() As FamilyCtr = Nothing
            aKingdom = alMiasm
            Dim n As Integer = htr.PointIndex
            With aKingdom
               If n > -1 Then
                  Dim sKingdom As String = aKingdom(htr.PointIndex).Word
                  slabelstring = sKingdom & vbNewLine & "Miasm Themes"
                  Dim theFamTabFinder As New clsWdCompare.FamTabFinder

                  ' Clear the list box.
                  ListBox2.Items.Clear()

                  ' Get miasm
                  Dim theKnFinder As New clsWdCompare.MiasmTabFinder
                  ' Array.BinarySearch needs aSMiasm to be sorted in the order MiasmTabFinder
                  ' compares; otherwise it can return a negative index even when the name is
                  ' present, and then nothing is shown.
                  Dim nn As Integer = Array.BinarySearch(aSMiasm, sKingdom, theKnFinder)
                  ' Clear the list box.
                  ListBox2.Items.Clear()
                  If nn > -1 Then
                     slabelstring = sKingdom & vbNewLine & "Miasm Themes"
                     If aSMiasm(nn).Description.Length > 0 Then
                        ' Slot 0 of sDescription holds the miasm description that
                        ' PicRemedies_Paint draws under the label.
                        sDescription(0) = aSMiasm(nn).Description
                     Else
                        sDescription(0) = ""
                     End If


                     Dim i As Integer
                     Dim sbLinks As New System.Text.StringBuilder
                     ' Joins the bar's link words with commas, for example "fear" and "anxiety"
                     ' become "fear, anxiety". The result goes into slot 1 and is drawn under the
                     ' "Themes in current case" heading.
                     For i = 0 To aKingdom(n).aLinkWord.Count - 1
                        If sbLinks.Length > 0 Then sbLinks.Append(", ")
                        sbLinks.Append(CType(aKingdom(n).aLinkWord(i), MatchWord).sWord)
                     Next i
                     If sbLinks.Length > 0 Then
                        sDescription(1) = sbLinks.ToString
                     Else
                        sDescription(1) = ""
                     End If

                     ' Only the height changes, because of BoundsSpecified.Height. It must run
                     ' after slabelstring and sDescription are filled, since SetPicRemediesheight
                     ' measures them.
                     PicRemedies.SetBounds(0, 0, 0, SetPicRemediesheight, _
                        BoundsSpecified.Height)

                     ' Add remedies
                     ListBox2.Items.Clear()
                     For i = 0 To aSRemedy.GetUpperBound(0)
                        ' Lists the abbreviation of every remedy whose Statetype equals this
                        ' miasm's MiasmID.
                        If aSRemedy(i).Statetype = aSMiasm(nn).MiasmID Then
                           ListBox2.Items.Add(aSRemedy(i).Abbrev)
                        End If
                     Next i
                     PicRemedies.Visible = True
                     PicRemedies.BringToFront()
                     PicRemedies.Refresh()
                     ' The panel height is the text height plus the list height, so this puts the
                     ' list directly below the text that Paint draws.
                     ListBox2.Top = PicRemedies.Height - ListBox2.Height
                  End If
               End If
            End With

         Catch ex As Exception
         End Try
      End If

   End Sub
   Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
      Dim sMiasm As String = ""
      ' Select Case True takes the first checked button. Its Tag holds the miasm Word written
      ' there by the chart load. RadioButton11 or no selection gives an empty string.
      Select Case True
         Case RadioButton1.Checked
            sMiasm = RadioButton1.Tag
         Case RadioButton2.Checked
            sMiasm = RadioButton2.Tag
         Case RadioButton3.Checked
            sMiasm = RadioButton3.Tag
         Case RadioButton4.Checked
            sMiasm = RadioButton4.Tag
         Case RadioButton5.Checked
            sMiasm = RadioButton5.Tag
         Case RadioButton6.Checked
            sMiasm = RadioButton6.Tag
         Case RadioButton7.Checked
            sMiasm = RadioButton7.Tag
         Case RadioButton8.Checked
            sMiasm = RadioButton8.Tag
         Case RadioButton9.Checked
            sMiasm = RadioButton9.Tag
         Case RadioButton10.Checked
            sMiasm = RadioButton10.Tag
         Case RadioButton11.Checked
            sMiasm = ""
      End Select
      ' The chosen miasm and the sorted alMiasm are handed to a modal remedies dialog.
      Dim frmRmds As New frmRemedies
      frmRmds.sMiasm = sMiasm
      frmRmds.alMiasm = alMiasm
      frmRmds.ShowDialog()
      ' All choices are cleared after the dialog closes, so the next use starts with no emphasis.
      RadioButton1.Checked = False
      RadioButton2.Checked = False
      RadioButton3.Checked = False
      RadioButton4.Checked = False
      RadioButton5.Checked = False
      RadioButton6.Checked = False
      RadioButton7.Checked = False
      RadioButton8.Checked = False
      RadioButton9.Checked = False
      RadioButton10.Checked = False
      RadioButton11.Checked = False
   End Sub

   Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
      bOnwards = False

      Me.Close()
      ' Forces a garbage collection after the form closes.
      GC.Collect()
   End Sub

   Private Sub Chart1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Chart1.Resize
      Chart1.Update()
      ' Spreads buttons 1 to 10 evenly across the chart width. The Integer assignment rounds, so a
      ' width of 1150 gives spacing 100 and buttons at 100, 200, up to 1000. RadioButton11 is not
      ' moved.
      Dim nSpacing As Integer = sender.width / 11.5
      RadioButton1.Left = nSpacing
      RadioButton2.Left = 2 * nSpacing
      RadioButton3.Left = 3 * nSpacing
      RadioButton4.Left = 4 * nSpacing
      RadioButton5.Left = 5 * nSpacing
      RadioButton6.Left = 6 * nSpacing
      RadioButton7.Left = 7 * nSpacing
      RadioButton8.Left = 8 * nSpacing
      RadioButton9.Left = 9 * nSpacing
      RadioButton10.Left = 10 * nSpacing
   End Sub

   Private Sub frmKingdoms_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
      Dim nSpacing As Integer = Width
   End Sub

   ''' <summary>
   ''' Draws the selection prompt centred in Panel1 each time the panel repaints.
   ''' </summary>
   Private Sub Panel1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint
      Dim brush As New SolidBrush(System.Drawing.Color.Black)
      Dim formFont As System.Drawing.Font = New System.Drawing.Font("Arial", 16)

      ' Create rectangle for displaying text.
      Dim stringRectangle As Rectangle = Panel1.ClientRectangle

      ' Create string to draw.
      Dim drawString As String = ""

      ' Draw string to screen.
      Dim drawFormat As New StringFormat
      drawFormat.Alignment = StringAlignment.Center
      formFont = New System.Drawing.Font("Arial", 16)

      drawString = "Please select the miasm you wish to emphasise and continue."
      e.Graphics.DrawString(drawString, formFont, brush, stringRectangle, drawFormat)
   End Sub

   Private Sub PicRemedies_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicRemedies.MouseUp
      ' Both tests cover the top 20 pixels. The rightmost 20 pixels, where Paint draws the red
      ' close box, hide the panel. The next 20 to the left, where the options image is drawn,
      ' toggle pnlPref. The narrower test must come first because the second range contains it.
      ' With a width of 300, x=285 closes, x=270 toggles and x=250 does nothing.
      If e.Y < 20 And e.X > (sender.width - 20) Then
         sender.visible = False
      ElseIf e.Y < 20 And e.X > (sender.width - 40) Then
         pnlPref.Visible = Not pnlPref.Visible
      End If
   End Sub

   ''' <summary>
   ''' Draws, top to bottom: the bold label, the description, a bold themes heading, the link words
   ''' and a bold remedies heading. The heading positions are accumulated from measured heights at
   ''' the panel width, matching SetPicRemediesheight.
   ''' </summary>
   Private Sub PicRemedies_Paint(ByVal sender As Object, _
         ByVal e As System.Windows.Forms.PaintEventArgs) Handles PicRemedies.Paint
      Dim sFont As New Font(fFont1.Name, fFont1.Size, fFont1.Style)
      Dim hdFont As New Font(fFont1.Name, fFont1.Size, FontStyle.Bold)
      Try
         Dim nHeight As Single
         e.Graphics.DrawString(slabelstring, hdFont, _
           New SolidBrush(Color.Black), _
            New RectangleF(0, 0, sender.width, sender.height))
         ' The description starts at a fixed offset of two lines of the regular font, not at the
         ' label's measured height.
         e.Graphics.DrawString(sDescription(0), sFont, _
           New SolidBrush(Color.Black), _
            New RectangleF(0, sFont.Height * 2, sender.width, sender.height))
         nHeight = e.Graphics.MeasureString(slabelstring, _
               hdFont, sender.Width).Height + _
            e.Graphics.MeasureString(sDescription(0), _
               sFont, sender.Width).Height

         e.Graphics.DrawString("Themes in current case", hdFont, _
            New SolidBrush(Color.Black), _
               New RectangleF(0, nHeight, sender.width, sender.height))
         nHeight = nHeight + e.Graphics.MeasureString("Themes in current case", _
               hdFont, sender.Width).Height

         e.Graphics.DrawString(sDescription(1), sFont, _
         New SolidBrush(Color.Black), _
            New RectangleF(0, nHeight, sender.width, sender.height))

         nHeight = nHeight + e.Graphics.measurestring(sDescription(1), _
               sFont, sender.Width).Height

         e.Graphics.DrawString("Remedies in family", hdFont, _
         New SolidBrush(Color.Black), _
            New RectangleF(0, nHeight, sender.width, sender.height))

         ' Draw Close Bitmap
         e.Graphics.DrawImage(LoadResource(), New Rectangle(sender.width - 40, 0, 20, 20))

         e.Graphics.FillRectangle(New SolidBrush(Color.Red), _
            New RectangleF(sender.width - 21, 0, 20, 20))

         ' The two diagonal white lines form an X inside the red close square.
         e.Graphics.DrawLine(New Pen(Color.White, 2), sender.width - 19, 3, sender.width - 3, 18)
         e.Graphics.DrawLine(New Pen(Color.White, 2), sender.width - 19, 18, sender.width - 3, 3)
      Catch ex As Exception
      Finally
         ' Both fonts are created per paint and disposed here whether or not drawing failed.
         sFont.Dispose()
         hdFont.Dispose()
      End Try
   End Sub
   ''' <summary>
   ''' Adds the measured heights of the same strings Paint draws, at the panel's current width,
   ''' skipping an empty label or description. It then adds ListBox2's height so the list fits
   ''' beneath the text. For example, 40 + 60 + 20 + 20 + 20 = 160 of text plus a list 200 high
   ''' gives 360.
   ''' </summary>
   Public Function SetPicRemediesheight() As Single
      Dim sFont As New Font(fFont1.Name, fFont1.Size, fFont1.Style)
      Dim hdFont As New Font(fFont1.Name, fFont1.Size, FontStyle.Bold)
      Dim nHeight As Single
      If slabelstring.Length > 0 Then
         nHeight = Me.PicRemedies.CreateGraphics().MeasureString(slabelstring, hdFont, PicRemedies.Width).Height
      End If
      If sDescription(0).Length > 0 Then
         nHeight = nHeight + Me.PicRemedies.CreateGraphics().MeasureString(sDescription(0), sFont, PicRemedies.Width).Height
      End If
      nHeight = nHeight + Me.PicRemedies.CreateGraphics().MeasureString("Themes in current case", hdFont, PicRemedies.Width).Height
      If sDescription(1).Length > 0 Then
         nHeight = nHeight + Me.PicRemedies.CreateGraphics().MeasureString(sDescription(1), sFont, PicRemedies.Width).Height
      End If
      nHeight = nHeight + Me.PicRemedies.CreateGraphics().MeasureString("Remedies in family", hdFont, PicRemedies.Width).Height
      sFont.Dispose()
      hdFont.Dispose()
      Return ListBox2.Height + nHeight
   End Function
   ''' <summary>
   ''' Reads the embedded manifest resource into a byte array and builds an image from it. Any error
   ''' returns Nothing.
   ''' </summary>
   Public Function LoadResource() As Image
      Try
         'Load content of resource to stream:
         Dim myAssembly As System.Reflection.Assembly = _
         Me.GetType().Assembly
         Dim myStream As System.IO.Stream = _
         myAssembly.GetManifestResourceStream("Families.options32.gif")

         'Create a byte array with the length of the resource-stream:
         Dim arrData(CInt(myStream.Length)) As Byte

         'Read the stream (into the byte array):
         myStream.Read(arrData, 0, CInt(myStream.Length))

         'Create an image from the byte array:
         Return Image.FromStream(New IO.MemoryStream(arrData))
      Catch ex As Exception
         'Return nothing in case of error:
         Return Nothing
      End Try
   End Function

   ''' <summary>
   ''' Two slots, both filled in Chart1_MouseUp and read by PicRemedies_Paint and
   ''' SetPicRemediesheight: slot 0 is the miasm description and slot 1 is the comma-joined link
   ''' words.
   ''' </summary>
   Dim sDescription() As String = New String(1) {} ' Will contain text for description
   ''' <summary>
   ''' Bold heading text for PicRemedies: the clicked miasm's Word plus "Miasm Themes" on a second
   ''' line.
   ''' </summary>
   Dim slabelstring As String ' Will be a string used for the label
   ''' <summary>
   ''' Analysis font, loaded in Load and replaced by Button4. It is shared by ListBox2, Button4 and
   ''' the PicRemedies text.
   ''' </summary>
   Dim fFont1 As Font ' Font name

   Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
      Dim frmHlp As New frmHelp
      ' Opens the help window without blocking, pointing it at the analysis help document.
      frmHlp.sDoc = "Analysis.hlp"
      frmHlp.Show()
   End Sub

   ''' <summary>
   ''' Lets the user choose the analysis font, starting from Button4's own font. Adding FontStyle
   ''' flags works as a bitwise OR because each flag is a distinct bit, so Bold (1) plus Italic (2)
   ''' gives 3.
   ''' </summary>
   Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
      Dim fdFont As New FontDialog
      Dim fst As FontStyle = New FontStyle()
      Try
         fst = FontStyle.Regular
         If sender.Font.Bold Then
            fst += FontStyle.Bold
         End If
         If sender.Font.Italic Then
            fst += FontStyle.Italic
         End If
         If sender.Font.Underline Then
            fst += FontStyle.Underline
         End If
         fdFont.Font = New Font(CStr(sender.Font.Name), sender.font.size, fst)

         fdFont.ShowColor = False
         ' The dialog allows only sizes 8 to 18 and hides colour choice.
         fdFont.MinSize = 8
         fdFont.MaxSize = 18
         ' Show the font diaglog
         If fdFont.ShowDialog = Windows.Forms.DialogResult.OK Then
            fst = Drawing.FontStyle.Regular
            If fdFont.Font.Bold Then
               fst += FontStyle.Bold
            End If
            If fdFont.Font.Italic Then
               fst += FontStyle.Italic
            End If
            If fdFont.Font.Underline Then
               fst += FontStyle.Underline
            End If
            sender.font = New Font(fdFont.Font.Name, fdFont.Font.Size, fst)

         End If
         ' Runs whether or not OK was pressed. After a cancel, fdFont.Font is still the starting
         ' font, so the same font is applied and saved again.
         fst = Drawing.FontStyle.Regular
         If fdFont.Font.Bold Then
            fst += FontStyle.Bold
         End If
         If fdFont.Font.Italic Then
            fst += FontStyle.Italic
         End If
         If fdFont.Font.Underline Then
            fst += FontStyle.Underline
         End If
         ' Change the font used to display the results
         fFont1 = New Font(fdFont.Font.Name, fdFont.Font.Size, fst)
         ListBox2.Font = fFont1
         ' The panel is resized because the new font changes the measured text heights.
         PicRemedies.SetBounds(0, 0, 0, SetPicRemediesheight, _
           BoundsSpecified.Height)
         ' Persists the font under the same key that Load reads.
         SaveFontSettings("Analysis font", fFont1)
      Catch ex As Exception
      Finally
         PicRemedies.Refresh()
         If Not IsNothing(fdFont) Then
            fdFont.Dispose()
         End If
      End Try

   End Sub

   ''' <summary>
   ''' Rebuilds the chart from scratch: it clears titles and series, reuses the first chart area or
   ''' adds one, and adds one column series with a point per aData entry. bHead adds a hidden
   ''' caption title, and nBar is how many bars stay visible before scrolling.
   ''' </summary>
   Private Sub lNStandardBarUC_Load(ByVal Chart As System.Windows.Forms.DataVisualization.Charting.Chart, ByVal aData() As FamilyCtr, ByVal sCaption As String, _
      Optional ByVal bHead As Boolean = True, Optional ByVal nBar As Integer = 10)
      Dim i As Integer
      Dim Serie As System.Windows.Forms.DataVisualization.Charting.Series
      Dim Chartarea As System.Windows.Forms.DataVisualization.Charting.ChartArea
      Dim colors() As System.Drawing.Color
      Dim nLinkCount As Single
      Try
         Dim nMax As Integer
         Chart.Titles.Clear()
         If bHead Then
            With Chart.Titles.Add(sCaption)
               .Visible = False
               .Font = New Font("Times New Roman", 20, FontStyle.Italic)
            End With
         End If
         If Chart.ChartAreas.Count > 0 Then
            Chartarea = Chart.ChartAreas(0)
         Else
            Chartarea = Chart.ChartAreas.Add("ChartArea1")
         End If
         Chart.Series.Clear()

         Chartarea.AxisX.MajorGrid.Enabled = False 'Hide MajorGridLines on X Axis
         Chartarea.AxisX.LabelStyle.Font = New Font("MS Sans Serif", 10)
         Chartarea.AxisY.MajorTickMark.Enabled = False

         Serie = Chart.Series.Add("Bar1")
         Serie.ChartType = DataVisualization.Charting.SeriesChartType.Column
         Serie.BorderColor = Color.Black
         Serie.BorderWidth = 1
         Serie.Name = ""
         ReDim colors(aData.GetUpperBound(0))
         For i = 0 To aData.GetUpperBound(0)
            ' Colours repeat every ten entries, and each colour is paired with one of RadioButton1
            ' to 10. With more than ten entries, a later entry overwrites its button's text and
            ' Tag, for example index 10 reuses Gold and RadioButton1.
            Select Case i Mod 10
               Case 0
                  colors(i) = Color.Gold
                  Me.RadioButton1.BackColor = Color.Gold
                  Me.RadioButton1.Text = aData(i).Word
                  Me.RadioButton1.Tag = aData(i).Word
               Case 1
                  colors(i) = Color.DarkOrange
                  Me.RadioButton2.BackColor = Color.DarkOrange
                  Me.RadioButton2.Text = aData(i).Word
                  Me.RadioButton2.Tag = aData(i).Word
               Case 2
                  colors(i) = Color.Crimson
                  Me.RadioButton3.BackColor = Color.Crimson
                  Me.RadioButton3.Text = aData(i).Word
                  Me.RadioButton3.Tag = aData(i).Word
               Case 3
                  colors(i) = Color.DarkOrchid
                  Me.RadioButton4.BackColor = Color.DarkOrchid
                  Me.RadioButton4.Text = aData(i).Word
                  Me.RadioButton4.Tag = aData(i).Word
               Case 4
                  colors(i) = Color.Purple
                  Me.RadioButton5.BackColor = Color.Purple
                  Me.RadioButton5.Text = aData(i).Word
                  Me.RadioButton5.Tag = aData(i).Word
               Case 5
                  colors(i) = Color.Blue
                  Me.RadioButton6.BackColor = Color.Blue
                  Me.RadioButton6.Text = aData(i).Word
                  Me.RadioButton6.Tag = aData(i).Word
               Case 6
                  colors(i) = Color.Salmon
                  Me.RadioButton7.BackColor = Color.Salmon
                  Me.RadioButton7.Text = aData(i).Word
                  Me.RadioButton7.Tag = aData(i).Word
               Case 7
                  colors(i) = Color.CornflowerBlue
                  Me.RadioButton8.BackColor = Color.CornflowerBlue
                  Me.RadioButton8.Text = aData(i).Word
                  Me.RadioButton8.Tag = aData(i).Word
               Case 8
                  colors(i) = Color.DarkCyan
                  Me.RadioButton9.BackColor = Color.DarkCyan
                  Me.RadioButton9.Text = aData(i).Word
                  Me.RadioButton9.Tag = aData(i).Word
               Case 9
                  colors(i) = Color.Green
                  Me.RadioButton10.BackColor = Color.Green
                  Me.RadioButton10.Text = aData(i).Word
                  Me.RadioButton10.Tag = aData(i).Word
            End Select
         Next i
         For i = 0 To aData.GetUpperBound(0)
            ' Bar value is TotalCount or the number of link words, depending on bTotalCount,
            ' scaled by nFactor. An entry with no link list plots zero.
            If bTotalCount Then
               If Not IsNothing(aData(i).aLinkWord) Then
                  nLinkCount = aData(i).TotalCount * aData(i).nFactor
               Else
                  nLinkCount = 0.0
               End If
            Else
               If Not IsNothing(aData(i).aLinkWord) Then
                  nLinkCount = aData(i).aLinkWord.Count * aData(i).nFactor
               Else
                  nLinkCount = 0.0
               End If
            End If
            ' X is i+1 so the custom label spanning i+0.5 to i+1.5 is centred under the bar.
            Dim nPnt As Integer = Serie.Points.AddXY(i + 1, nLinkCount)
            ' nMax is an Integer, so the maximum value is rounded. Values 3.4 and 7.6 give nMax 3
            ' and then 8, so the Y axis tops out at 9.
            If nMax < nLinkCount Then
               nMax = CInt(nLinkCount)
            End If

            Serie.Points(nPnt).Color = colors(i)
            Chartarea.AxisX.CustomLabels.Add(i + 0.5, i + 1.5, aData(i).Word)
         Next i
         ' Leave one spare on the graph
         Chartarea.AxisY.Maximum = nMax + 1

         ' With more than nBar points, the view is zoomed to the first nBar bars and the rest are
         ' reached by scrolling.
         If Serie.Points.Count > nBar Then
            Chartarea.AxisX.ScaleView.Zoom(0, nBar)
         End If
      Catch ex As Exception
      Finally

      End Try
   End Sub

   ''' <summary>
   ''' The button's image is shown only while it is unchecked.
   ''' </summary>
   Private Sub RadioButton11_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton11.CheckedChanged
      If RadioButton11.Checked Then
         RadioButton11.Image = Nothing
      Else
         RadioButton11.Image = My.Resources.Ignoremiasms
      End If
   End Sub

   Private Sub Button5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button5.Click
      If bSankSys Then
         ' The insight dialog opens only when all four .enc files exist in sAppPath. Otherwise a
         ' localised message explains that the feature is not installed or not activated.
         If IO.File.Exists(sAppPath & "Sankinsi.enc") And _
            IO.File.Exists(sAppPath & "Sanksens.enc") And _
            IO.File.Exists(sAppPath & "Sanksche.enc") And _
            IO.File.Exists(sAppPath & "Sankchar.enc") Then

            fb.Show()
            fb.Refresh()
            Dim frmSS As New frmInsight
            fb.Hide()

            Dim sMiasm As String = ""
            Select Case True
               Case RadioButton1.Checked
                  sMiasm = RadioButton1.Tag
               Case RadioButton2.Checked
                  sMiasm = RadioButton2.Tag
               Case RadioButton3.Checked
                  sMiasm = RadioButton3.Tag
               Case RadioButton4.Checked
                  sMiasm = RadioButton4.Tag
               Case RadioButton5.Checked
                  sMiasm = RadioButton5.Tag
               Case RadioButton6.Checked
                  sMiasm = RadioButton6.Tag
               Case RadioButton7.Checked
                  sMiasm = RadioButton7.Tag
               Case RadioButton8.Checked
                  sMiasm = RadioButton8.Tag
               Case RadioButton9.Checked
                  sMiasm = RadioButton9.Tag
               Case RadioButton10.Checked
                  sMiasm = RadioButton10.Tag
               Case RadioButton11.Checked
                  sMiasm = ""
            End Select
            ' With no emphasis chosen, frmSS.sMiasm is left at whatever the insight form gives it
            ' itself.
            If sMiasm.Length > 0 Then
               frmSS.sMiasm = sMiasm
            End If
            frmSS.ShowDialog()

            ' Clears every choice after the dialog closes, as Button1 does.
            RadioButton1.Checked = False
            RadioButton2.Checked = False
            RadioButton3.Checked = False
            RadioButton4.Checked = False
            RadioButton5.Checked = False
            RadioButton6.Checked = False
            RadioButton7.Checked = False
            RadioButton8.Checked = False
            RadioButton9.Checked = False
            RadioButton10.Checked = False
            RadioButton11.Checked = False
         Else
            MsgBox(GetLocalString("The Sankaran System for Families does not appear to be installed on your system"))
         End If
      Else
         MsgBox(GetLocalString("The Sankaran System for Families does not appear to be activated on your system"))
      End If
   End Sub

   ''' <summary>
   ''' One handler for buttons 1 to 10. It shows "Selected" under the miasm name while checked and
   ''' restores the plain name, held in Tag, when unchecked.
   ''' </summary>
   Private Sub RadioButton1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged, _
   RadioButton2.CheckedChanged, RadioButton3.CheckedChanged, RadioButton4.CheckedChanged, _
   RadioButton5.CheckedChanged, RadioButton6.CheckedChanged, RadioButton7.CheckedChanged, _
   RadioButton8.CheckedChanged, RadioButton9.CheckedChanged, RadioButton10.CheckedChanged

      If sender.checked Then
         sender.text = sender.tag & vbCrLf & _
          "Selected"
      Else
         sender.text = sender.tag
      End If
   End Sub
   Private Sub SetHeader()
      Dim sHdr As String = "MIASMS ANALYSIS"
      Dim sMessage As String = "Here is an analysis of the miasms in the case."
      ' Each chart rebuild clears all titles and adds none when bHead is False, so after a rebuild
      ' this branch adds the single two-line header.
      If Chart1.Titles.Count = 0 Then
         With Chart1.Titles.Add(sHdr & vbNewLine & sMessage)
            .Visible = True
            .Font = New Font("Verdana", 20, FontStyle.Regular)
         End With
      Else
         ' Update existing values
         ' Set the text
         Chart1.Titles(0).Text = sHdr
         Chart1.Titles(1).Text = sMessage
      End If
   End Sub
   ''' <summary>
   ''' Case-insensitive linear search of sRoot. It returns the first matching index, or -1 when none
   ''' matches or the array is empty.
   ''' </summary>
   Private Function FindMiasmData(ByVal sWord As String, ByVal lnMct() As MatchWord) As Integer
      Dim i As Integer
      For i = 0 To lnMct.GetUpperBound(0)
         If String.Compare(lnMct(i).sRoot, sWord, True) = 0 Then
            Return i
         End If
      Next i
      Return -1
   End Function

   Private Sub RadioButton12_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton12.CheckedChanged
      ' CheckedChanged also fires on unchecking; only the newly checked button recomputes. The
      ' factors are derived the same way as in Load, then the chart and header are rebuilt.
      If sender.Checked Then
         Dim sbQuality As MatchWord()
         ReDim sbQuality(aSMiasm.GetUpperBound(0))

         Dim nTotal As Single

         Dim i As Integer
         For i = 0 To aSMiasm.GetUpperBound(0)
            sbQuality(i).nCount = aSMiasm(i).nWordCount
            sbQuality(i).sRoot = aSMiasm(i).MiasmName
            nTotal += aSMiasm(i).nWordCount
         Next i

         Dim iIndex As Integer
         For i = 0 To aSMiasmResults.GetUpperBound(0)
            iIndex = FindMiasmData(aSMiasmResults(i).Word, sbQuality)
            If iIndex > -1 Then
               If sbQuality(iIndex).nCount > 0 Then
                  aSMiasmResults(i).nFactor = nTotal / sbQuality(iIndex).nCount
               End If
            End If
         Next
         Call lNStandardBarUC_Load(Chart1, alMiasm, "", False)
         Chart1.Refresh()
         SetHeader()
         Chart1.Refresh()
      End If
   End Sub

   Private Sub RadioButton13_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton13.CheckedChanged
      ' Resets every result factor to 1, then rebuilds the chart and header.
      If sender.Checked Then
         Dim i As Integer
         For i = 0 To aSMiasmResults.GetUpperBound(0)
            aSMiasmResults(i).nFactor = 1.0F
         Next
         Call lNStandardBarUC_Load(Chart1, alMiasm, "", False)
         Chart1.Refresh()
         SetHeader()
         Chart1.Refresh()
      End If
   End Sub
End Class
