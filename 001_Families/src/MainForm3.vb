' Draws a column chart of the entries in _chartPoints and lets the user inspect a bar or pass its
' label on to another form. On load, and again when RadioButton12 or RadioButton13 is checked, the
' weight of each row in AppState.RemedyRows is reset: either to a share based on how rarely the
' row's remedy occurs in AppState.UniqueRemList, or to a flat 1. DefineBars then rebuilds the
' series, colours the bars in a ten-colour cycle and copies the bar labels into ten radio buttons,
' whose Tag values Button1 and Button5 read. Clicking a bar fills zRemsCategory and ppRemText;
' MeasureDetailHeight and PicRemedies_Paint both lay out those fields with fonts built from
' MainFont. Option Strict Off lets the handlers call members such as HitTest, Width and Checked on
' an untyped sender.
Option Strict Off

Public Class MainForm3
    Inherits System.Windows.Forms.Form

    Dim iCurRow As Integer = 0
    ''' <summary>
    ''' Load sorts and charts this array, so it must be assigned before the form is shown; a chart
    ''' point's PointIndex is used directly as an index into it.
    ''' </summary>
    Friend _chartPoints() As AppState.ChartItem
    ''' <summary>
    ''' Cleared only by Button2, just before the form closes.
    ''' </summary>
    Friend _keepRunning As Boolean = True
    ''' <summary>
    ''' Applied as the form's bounds in Load, after the window state is set to maximized.
    ''' </summary>
    Friend _formBounds As Drawing.Rectangle
    ''' <summary>
    ''' Replaced by Button4 and saved there; the detail panel's paint and measuring code build a
    ''' regular and a bold copy from it each time.
    ''' </summary>
    Private MainFont As Font
    ''' <summary>
    ''' Heading of the detail panel, built from the clicked bar's label; it must be set before
    ''' MeasureDetailHeight runs, because that method reads its Length.
    ''' </summary>
    Private zRemsCategory As String
    ''' <summary>
    ''' Element 0 holds the name found in UniqueRemList for the clicked bar; element 1 holds the
    ''' comma-separated names of that bar's remedies.
    ''' </summary>
    Private ppRemText(1) As String

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub MainForm3_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.WindowState = FormWindowState.Maximized
        Me.SetBounds(_formBounds.X, _formBounds.Y, _formBounds.Width, _formBounds.Height)

        ' The saved font setting is loaded into MainFont; the Try below keeps a failed font
        ' assignment from stopping the load.
        AppState.LoadFontSetting(TextLookup.GetString("ᒪᓗᓊᓕᓢᓜᓒᓜᒉᓏᓘᓗᓝ"), MainFont)

        Try
            Button4.Font = MainFont
            ListBox2.Font = MainFont
        Catch ex As Exception
        End Try

        ' Three display preferences are read from one settings section, each with a default of 1
        ' when no value is stored.
        AppState.DB1_HD = AppState.GetPrefs(TextLookup.GetString("ᒼᓎᓝᓝᓒᓗᓐᓜ"), TextLookup.GetString("ᒹᓕᓊᓗᓝᒉᓖᓘᓍ"), 1)
        AppState.DB1_ShowSingleRubric = AppState.GetPrefs(TextLookup.GetString("ᒼᓎᓝᓝᓒᓗᓐᓜ"), TextLookup.GetString("ᒶᓒᓗᓎᓛᓊᓕᒉᓖᓘᓍ"), 1)
        AppState.DB1_ShowCategoryName = AppState.GetPrefs(TextLookup.GetString("ᒼᓎᓝᓝᓒᓗᓐᓜ"), TextLookup.GetString("ᒪᓗᓒᓖᓊᓕᒉᓖᓘᓍ"), 1)

        Dim pointer As Integer
        Dim iNoDrugs() As AppState.Record
        Dim mWeight As Single
        Dim iRow As Integer
        ' This weighting code matches RadioButton12_CheckedChanged and
        ' RadioButton13_CheckedChanged; change all three together so the first chart and later
        ' redraws agree.
        If RadioButton12.Checked = True Then

            ' iNoDrugs runs parallel to UniqueRemList: index i holds that entry's Total and
            ' SpcCode, so findNameInArray can look up a total by code.
            ReDim iNoDrugs(UBound(AppState.UniqueRemList))
            ' works out total weight of drugs for all drugs occuring in the list
            For iRow = 0 To UBound(AppState.UniqueRemList)
                iNoDrugs(iRow).Wt = AppState.UniqueRemList(iRow).Total
                iNoDrugs(iRow).Drug = AppState.UniqueRemList(iRow).SpcCode
                mWeight += AppState.UniqueRemList(iRow).Total
            Next

            ' works out new weight for each row in the remedy list based on how many times the drug in that row occurs in total for that category
            For iRow = 0 To UBound(AppState.RemedyRows)
                ' Each row's weight becomes the grand total divided by its remedy's total. With
                ' totals 2, 3 and 5, mWeight is 10, so rows for the first remedy get 5 and rows
                ' for the last get 2. Rows with no match, or with a zero total, keep the weight
                ' they had.
                pointer = findNameInArray(AppState.RemedyRows(iRow).remedy, iNoDrugs)
                If pointer > -1 Then
                    If iNoDrugs(pointer).Wt > 0 Then
                        AppState.RemedyRows(iRow).weight = mWeight / iNoDrugs(pointer).Wt
                    End If
                End If
            Next

        ElseIf RadioButton13.Checked = True Then

            'straight count, where a drug counts as one each, whether twice in the same case or two cases
            For iRow = 0 To UBound(AppState.RemedyRows)
                AppState.RemedyRows(iRow).weight = 1
            Next

        End If
        ' Sorting before the chart is built keeps bar i, its label and _chartPoints(i) in step,
        ' which the mouse handlers depend on.
        Array.Sort(_chartPoints, New Comparers.EntryComparer2)
        DefineBars(Chart1, _chartPoints, "", False, 10)

        Chart1.Refresh()
        Chart1.Update()
        DefineBars(Chart1, _chartPoints, "", False, 10)

        Chart1.Refresh()
        ' DefineBars is called with useAxis False, which clears the titles and adds none, so
        ' ChartTitles takes its branch that adds a new title.
        ChartTitles()

        Chart1.Refresh()
        ' The repertory button is enabled only when AppState.hdExists is set; Button5 checks the
        ' flag again before it acts.
        Button5.Enabled = AppState.hdExists

    End Sub

    Private Sub Chart1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Chart1.MouseMove
        Dim hit As DataVisualization.Charting.HitTestResult
        Try
            hit = sender.HitTest(e.X, e.Y)
            ' Only data points get a tooltip; hits on axes, titles or empty space leave the
            ' current tooltip and cursor as they are.
            If hit.ChartElementType <> DataVisualization.Charting.ChartElementType.DataPoint Then
                Exit Sub
            End If
            If hit.PointIndex > -1 Then
                ' The tooltip joins the point's remedy and category. Any error from a late-bound
                ' call or an index is swallowed, so moving the mouse never raises an error.
                ToolTip1.SetToolTip(Chart1, _chartPoints(hit.PointIndex).remedy + TextLookup.GetString("ᒣᒉ") + _chartPoints(hit.PointIndex).category)
                Cursor.Current = Cursors.Hand
            Else
                Cursor.Current = Cursors.Default
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Chart1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Chart1.MouseUp
        Dim ppRem() As AppState.ChartItem
        Dim idx As Integer
        Dim hit As DataVisualization.Charting.HitTestResult
        Dim selectedRemCat As String
        Dim i As Integer
        Dim codeCmp As Comparers.CodeComparer
        Dim nameCmp As Comparers.NameComparer
        Dim iHitPtr As Integer
        Dim sDrugCode As String
        Dim sCats As System.Text.StringBuilder
        Dim localText As String
        Try
            ' Only a left-button release on a data point opens the detail panel.
            If e.Button = System.Windows.Forms.MouseButtons.Left Then

                hit = sender.HitTest(e.X, e.Y)
                If hit.ChartElementType <> DataVisualization.Charting.ChartElementType.DataPoint Then
                    Exit Sub
                End If

                If hit.PointIndex > -1 Then
                    selectedRemCat = _chartPoints(hit.PointIndex).remedy
                    localText = selectedRemCat

                    Panel1.Refresh()
                End If

                zRemsCategory = ""
                ppRem = Nothing
                ppRem = _chartPoints
                idx = hit.PointIndex

                If idx > -1 Then
                    sDrugCode = ppRem(hit.PointIndex).remedy
                    zRemsCategory = sDrugCode + TextLookup.GetString("ᑶᑳᒶᓒᓊᓜᓖᒉᒽᓑᓎᓖᓎᓜ")
                    codeCmp = New Comparers.CodeComparer
                    ListBox2.Items.Clear()

                    nameCmp = New Comparers.NameComparer
                    ' The binary search only works if UniqueRemList is already sorted in the order
                    ' NameComparer uses; a negative result, including for a name that is present
                    ' but out of order, means no detail panel is shown.
                    iHitPtr = System.Array.BinarySearch(AppState.UniqueRemList, sDrugCode, nameCmp)
                    ListBox2.Items.Clear()
                    If iHitPtr > -1 Then
                        zRemsCategory = sDrugCode + TextLookup.GetString("ᑶᑳᒶᓒᓊᓜᓖᒉᒽᓑᓎᓖᓎᓜ")
                        If AppState.UniqueRemList(iHitPtr).SpcName.Length > 0 Then
                            ppRemText(0) = AppState.UniqueRemList(iHitPtr).SpcName
                        Else
                            ppRemText(0) = ""
                        End If

                        sCats = New System.Text.StringBuilder
                        ' The names are joined with a comma and a space; a bar with remedies named
                        ' A, B and C gives "A, B, C".
                        For i = 0 To ppRem(idx).remedies.Count - 1
                            If sCats.Length > 0 Then sCats.Append(ChrW(44) + Space(1))
                            sCats.Append(CType(ppRem(idx).remedies(i), AppState.Record).Name)
                        Next
                        ppRemText(1) = sCats.ToString
                        ' Only the height changes. The text fields must be filled before this call
                        ' because MeasureDetailHeight measures them.
                        PicRemedies.SetBounds(0, 0, 0, CInt(MeasureDetailHeight()), BoundsSpecified.Height)

                        ' Populate listbox with remedy source suggestions
                        ListBox2.Items.Clear()
                        ' The list box gets the SpcName of every AppState.MM row whose RemCode
                        ' equals the found entry's SpcID, in MM order.
                        For i = 0 To UBound(AppState.MM)
                            If AppState.MM(i).RemCode = AppState.UniqueRemList(iHitPtr).SpcID Then
                                ListBox2.Items.Add(AppState.MM(i).SpcName)
                            End If
                        Next

                        PicRemedies.Visible = True
                        PicRemedies.BringToFront()
                        PicRemedies.Refresh()
                        ' The panel height is the text height plus ListBox2.Height, so pinning the
                        ' list to the bottom leaves the painted text above it.
                        ListBox2.Top = PicRemedies.Height - ListBox2.Height
                    End If

                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim reps As RemedyForm2
        Dim selectedRemCat As String = ""

        ' Select Case True picks the first checked radio button. Its Tag holds the bar label that
        ' DefineBars stored; RadioButton11, or no checked button, gives an empty category.
        Select Case True
            Case RadioButton1.Checked : selectedRemCat = RadioButton1.Tag
            Case RadioButton2.Checked : selectedRemCat = RadioButton2.Tag
            Case RadioButton3.Checked : selectedRemCat = RadioButton3.Tag
            Case RadioButton4.Checked : selectedRemCat = RadioButton4.Tag
            Case RadioButton5.Checked : selectedRemCat = RadioButton5.Tag
            Case RadioButton6.Checked : selectedRemCat = RadioButton6.Tag
            Case RadioButton7.Checked : selectedRemCat = RadioButton7.Tag
            Case RadioButton8.Checked : selectedRemCat = RadioButton8.Tag
            Case RadioButton9.Checked : selectedRemCat = RadioButton9.Tag
            Case RadioButton10.Checked : selectedRemCat = RadioButton10.Tag
            Case RadioButton11.Checked : selectedRemCat = ""
        End Select
        reps = New RemedyForm2
        reps._selectedCategory = selectedRemCat
        reps._rareEntries = _chartPoints
        ' The form is modal; once it closes, every radio button is cleared so the next action
        ' starts with no selection.
        reps.ShowDialog()
        reps.Dispose()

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

    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        _keepRunning = False
        Me.Close()
        GC.Collect()
    End Sub

    Private Sub Chart1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Chart1.Resize

        Chart1.Update()
        ' Width / 11.5 is a Double that is rounded when it is stored in an Integer. A width of
        ' 1150 gives 100, placing the ten buttons at 100, 200, up to 1000.
        Dim i As Integer = sender.Width / 11.5

        RadioButton1.Left = i + 0
        RadioButton2.Left = i * 2

        RadioButton3.Left = i * 3
        RadioButton4.Left = i * 4
        RadioButton5.Left = i * 5
        RadioButton6.Left = i * 6
        RadioButton7.Left = i * 7
        RadioButton8.Left = i * 8
        RadioButton9.Left = i * 9
        RadioButton10.Left = i * 10

    End Sub

    Private Sub PrefForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Dim i As Integer = Me.Width

    End Sub

    Private Sub Panel1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint
        ' The brush, font and format created here are disposed at the end of each paint.
        Dim sb As New SolidBrush(Drawing.Color.Black)
        Dim f As Font

        Dim newRectangle As Rectangle = Panel1.ClientRectangle
        Dim drawFormat As StringFormat = New StringFormat()
        drawFormat.Alignment = StringAlignment.Center
        f = New Font("Arial", 16)
        Dim s As String = ""

        s = TextLookup.GetString("ᒹᓕᓎᓊᓜᓎᒉᓜᓎᓕᓎᓌᓝᒉᓝᓑᓎᒉᓖᓒᓊᓜᓖᒉᓢᓘᓞᒉᓠᓒᓜᓑᒉᓝᓘᒉᓎᓖᓙᓑᓊᓜᓒᓜᓎᒉᓊᓗᓍᒉᓌᓘᓗᓝᓒᓗᓞᓎᒗ")
        ' The message is centred horizontally across the whole client area of Panel1.
        e.Graphics.DrawString(s, f, sb, newRectangle, drawFormat)
        f.Dispose()
        sb.Dispose()
        drawFormat.Dispose()
    End Sub

    Private Sub PicRemedies_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicRemedies.MouseUp
        ' toggle Pnluse
        If e.Y < 20 And e.X > sender.Width - 20 Then
            sender.Visible = False
        ElseIf e.Y < 20 And e.X > sender.Width - 40 Then
            pnlPref.Visible = Not pnlPref.Visible
        End If
    End Sub

    Private Sub PicRemedies_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PicRemedies.Paint

        ' Both fonts are rebuilt from MainFont on every paint and disposed in Finally, so a font
        ' change shows up on the next repaint.
        Dim small As New Font(MainFont.Name, MainFont.Size, MainFont.Style)

        Dim smallBold As New Font(MainFont.Name, MainFont.Size, FontStyle.Bold)

        Try
            Dim TopText As Single

            e.Graphics.DrawString(zRemsCategory, smallBold, Brushes.Black, New RectangleF(0, 0, sender.Width, sender.Height))

            e.Graphics.DrawString(ppRemText(0), small, Brushes.Black, New RectangleF(0, small.Height * 2, sender.Width, sender.Height))

            ' TopText adds up the measured heights of the blocks drawn so far, each wrapped to the
            ' panel width, so the next heading starts below them. A 20-pixel heading and an
            ' 18-pixel name place the next text at 38.
            TopText = e.Graphics.MeasureString(zRemsCategory, smallBold, sender.Width).Height + e.Graphics.MeasureString(ppRemText(0), small, sender.Width).Height

            e.Graphics.DrawString(TextLookup.GetString("ᒽᓑᓎᓖᓎᓜᒉᓒᓗᒉᓌᓞᓛᓛᓎᓗᓝᒉᓌᓊᓜᓎ"), smallBold, Brushes.Black, New RectangleF(0, TopText, sender.Width, sender.Height))

            TopText += e.Graphics.MeasureString(TextLookup.GetString("ᒽᓑᓎᓖᓎᓜᒉᓒᓗᒉᓌᓞᓛᓛᓎᓗᓝᒉᓌᓊᓜᓎ"), smallBold, sender.Width).Height

            e.Graphics.DrawString(ppRemText(1), small, Brushes.Black, New RectangleF(0, TopText, sender.Width, sender.Height))

            TopText += e.Graphics.MeasureString(ppRemText(1), small, sender.Width).Height

            ' Under this last heading, the list box that Chart1_MouseUp placed at the bottom of
            ' the panel shows the matching source names.
            e.Graphics.DrawString(TextLookup.GetString("ᒻᓎᓖᓎᓍᓒᓎᓜᒉᓒᓗᒉᓏᓊᓖᓒᓕᓢ"), smallBold, Brushes.Black, New RectangleF(0, TopText, sender.Width, sender.Height))

            ' The icon fills the slot that PicRemedies_MouseUp treats as the pnlPref toggle.
            ' LoadEmbeddedImage returns a new bitmap, so it is disposed here after drawing.
            Using img As Drawing.Image = LoadEmbeddedImage()
                e.Graphics.DrawImage(img, New Rectangle(sender.Width - 40, 0, 20, 20))
            End Using
            ' The red square with a white cross marks the close area that PicRemedies_MouseUp
            ' checks.
            e.Graphics.FillRectangle(Brushes.Red, New RectangleF(sender.Width - 21, 0, 20, 20))

            Using whitePen As New Pen(Drawing.Color.White, 2)
                e.Graphics.DrawLine(whitePen, sender.Width - 19, 3, sender.Width - 3, 18)
                e.Graphics.DrawLine(whitePen, sender.Width - 19, 18, sender.Width - 3, 3)
            End Using

        Catch ex As Exception

        Finally
            small.Dispose()
            smallBold.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Works out the panel height needed for the same text blocks PicRemedies_Paint draws, using
    ''' the same fonts and the panel width for wrapping, plus ListBox2.Height. Empty text blocks are
    ''' skipped, while both fixed headings are always counted. Headings of 20 pixels, an empty name,
    ''' a 40-pixel list and a 100-pixel list box give 20 + 20 + 40 + 20 + 100 = 200.
    ''' </summary>
    Public Function MeasureDetailHeight() As Single

        Dim small As New Font(MainFont.Name, MainFont.Size, MainFont.Style)
        Dim smallBold As New Font(MainFont.Name, MainFont.Size, FontStyle.Bold)
        Dim remHt As Single
        ' A graphics object for the panel is created only to measure text and is disposed before
        ' returning.
        Dim g As Graphics = PicRemedies.CreateGraphics
        If zRemsCategory.Length > 0 Then
            remHt = g.MeasureString(zRemsCategory, smallBold, PicRemedies.Width).Height
        End If

        If ppRemText(0).Length > 0 Then
            remHt += g.MeasureString(ppRemText(0), small, PicRemedies.Width).Height
        End If
        remHt += g.MeasureString(TextLookup.GetString("ᒽᓑᓎᓖᓎᓜᒉᓒᓗᒉᓌᓞᓛᓛᓎᓗᓝᒉᓌᓊᓜᓎ"), smallBold, PicRemedies.Width).Height

        If ppRemText(1).Length > 0 Then
            remHt += g.MeasureString(ppRemText(1), small, PicRemedies.Width).Height
        End If

        remHt += g.MeasureString(TextLookup.GetString("ᒻᓎᓖᓎᓍᓒᓎᓜᒉᓒᓗᒉᓏᓊᓖᓒᓕᓢ"), smallBold, PicRemedies.Width).Height

        g.Dispose()
        small.Dispose()
        smallBold.Dispose()

        Return ListBox2.Height + remHt

    End Function

    ''' <summary>
    ''' Any failure returns Nothing. A resource name that is not found gives a Nothing stream, and
    ''' reading its Length then throws.
    ''' </summary>
    Public Function LoadEmbeddedImage() As Drawing.Image
        Try
            Dim Str As IO.Stream

            ' Open the embedded resource stream.
            Str = Me.GetType().Assembly.GetManifestResourceStream(TextLookup.GetString("ᒯᓊᓖᓒᓕᓒᓎᓜᒗᓘᓙᓝᓒᓘᓗᓜᒜᒛᒗᓐᓒᓏ"))

            ' Read in the bytes of the resource.
            Dim Bytes(Str.Length) As Byte
            Str.Read(Bytes, 0, Str.Length)

            ' Read leaves the stream at its end, so it is rewound before decoding.
            ' The decoded image is copied so the stream can be closed once it is read.
            Str.Position = 0
            Using Str
                Using img As Drawing.Image = Drawing.Image.FromStream(Str)
                    Return New Drawing.Bitmap(img)
                End Using
            End Using

        Catch
            Return Nothing
        End Try

    End Function

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        ' The help path is passed to the shell only when it is not empty.
        If AppState.HelpPath.Length > 0 Then
            System.Diagnostics.Process.Start(AppState.HelpPath)
        End If

    End Sub

    Private Sub Button4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button4.Click

        Dim dlg As New FontDialog
        Dim newStyle As FontStyle = Nothing
        Try
            newStyle = FontStyle.Regular
            ' FontStyle values are separate bit flags, so adding them works like Or: Bold (1) plus
            ' Italic (2) gives 3. Strikeout is not carried over.
            If sender.Font.Bold Then
                newStyle += FontStyle.Bold
            End If

            If sender.Font.Italic Then
                newStyle += FontStyle.Italic
            End If

            If sender.Font.Underline Then
                newStyle += FontStyle.Underline
            End If
            dlg.Font = New Font(CStr(sender.Font.Name), CSng(sender.Font.Size), newStyle)
            dlg.ShowColor = False
            ' The dialog only offers sizes from 8 to 18 points.
            dlg.MinSize = 8
            dlg.MaxSize = 18

            If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                newStyle = FontStyle.Regular
                If dlg.Font.Bold Then newStyle += FontStyle.Bold
                If dlg.Font.Italic Then newStyle += FontStyle.Italic
                If dlg.Font.Underline Then newStyle += FontStyle.Underline
                sender.Font = New Font(dlg.Font.Name, dlg.Font.Size, newStyle)
            End If

            ' This runs even if the dialog was cancelled. In that case dlg.Font is still the font
            ' built from the button above, so MainFont is set to the button's current font and
            ' saved.
            newStyle = FontStyle.Regular
            If dlg.Font.Bold Then newStyle += FontStyle.Bold
            If dlg.Font.Italic Then newStyle += FontStyle.Italic
            If dlg.Font.Underline Then newStyle += FontStyle.Underline

            MainFont = New Font(dlg.Font.Name, dlg.Font.Size, newStyle)
            ListBox2.Font = MainFont
            ' The detail panel is resized for the new font, and the Finally block repaints it
            ' whether or not an error occurred.
            PicRemedies.SetBounds(0, 0, 0, CInt(MeasureDetailHeight()), BoundsSpecified.Height)

            AppState.SaveFontSetting(TextLookup.GetString("ᒪᓗᓊᓕᓢᓜᓒᓜᒉᓏᓘᓗᓝ"), MainFont)

        Catch
        Finally
            PicRemedies.Refresh()
            If Not IsNothing(dlg) Then dlg.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the single column series from ptsList; bar i is drawn at x = i + 1. When useAxis is
    ''' True, a hidden title is added. pointsMaximum sets how many x units stay in view. Errors are
    ''' swallowed, so a failure can leave the chart partly built.
    ''' </summary>
    Private Sub DefineBars(ByVal Chart1 As DataVisualization.Charting.Chart, ByVal ptsList() As AppState.ChartItem, ByVal sTitle As String, Optional ByVal useAxis As Boolean = True, Optional ByVal pointsMaximum As Integer = 10)

        Dim i As Integer
        Dim pointIndex As Integer
        Dim iSer As DataVisualization.Charting.Series
        Dim cha As DataVisualization.Charting.ChartArea
        Dim colors() As Drawing.Color
        Dim ht As Single
        Dim maxHt As Integer

        Try
            Dim ttle As DataVisualization.Charting.Title
            Chart1.Titles.Clear()

            If useAxis _
           Then
                ttle = Chart1.Titles.Add(sTitle)
                ttle.Visible = False
                ttle.Font = New Font(TextLookup.GetString("ᒽᓒᓖᓎᓜᒉᒷᓎᓠᒉᒻᓘᓖᓊᓗ"), 20, FontStyle.Italic)
            End If

            If Chart1.ChartAreas.Count > 0 _
           Then
                cha = Chart1.ChartAreas(0)
            Else
                ' The first existing chart area is reused; one is created only if the chart has
                ' none.
                cha = Chart1.ChartAreas.Add("ChartArea1")
            End If

            Chart1.Series.Clear()
            cha.AxisX.CustomLabels.Clear()
            cha.AxisX.MajorGrid.Enabled = False
            cha.AxisX.LabelStyle.Font = New Font(TextLookup.GetString("ᒶᒼᒉᒼᓊᓗᓜᒉᒼᓎᓛᓒᓏ"), 10)
            cha.AxisY.MajorTickMark.Enabled = False

            iSer = Chart1.Series.Add(TextLookup.GetString("ᒫᓊᓛᒚ"))
            iSer.ChartType = DataVisualization.Charting.SeriesChartType.Column
            iSer.BorderColor = System.Drawing.Color.Black
            iSer.BorderWidth = 1
            iSer.Name = ""
            ' colors runs parallel to ptsList, so each point's colour is picked by its own index.
            ReDim colors(UBound(ptsList))

            For i = 0 To UBound(ptsList)
                ' Colours and radio buttons repeat every ten points, and later points overwrite
                ' earlier ones. With 12 points, RadioButton1 ends up with point 10, RadioButton2
                ' with point 11, and RadioButton3 to RadioButton10 with points 2 to 9.
                Select Case i Mod 10  ' get value from 0 to 9
                    Case 0 : colors(i) = Drawing.Color.Gold : RadioButton1.BackColor = Drawing.Color.Gold : RadioButton1.Text = ptsList(i).remedy : RadioButton1.Tag = ptsList(i).remedy
                    Case 1 : colors(i) = Drawing.Color.DarkOrange : RadioButton2.BackColor = Drawing.Color.DarkOrange : RadioButton2.Text = ptsList(i).remedy : RadioButton2.Tag = ptsList(i).remedy
                    Case 2 : colors(i) = Drawing.Color.Crimson : RadioButton3.BackColor = Drawing.Color.Crimson : RadioButton3.Text = ptsList(i).remedy : RadioButton3.Tag = ptsList(i).remedy
                    Case 3 : colors(i) = Drawing.Color.DarkOrchid : RadioButton4.BackColor = Drawing.Color.DarkOrchid : RadioButton4.Text = ptsList(i).remedy : RadioButton4.Tag = ptsList(i).remedy
                    Case 4 : colors(i) = Drawing.Color.Purple : RadioButton5.BackColor = Drawing.Color.Purple : RadioButton5.Text = ptsList(i).remedy : RadioButton5.Tag = ptsList(i).remedy
                    Case 5 : colors(i) = Drawing.Color.Blue : RadioButton6.BackColor = Drawing.Color.Blue : RadioButton6.Text = ptsList(i).remedy : RadioButton6.Tag = ptsList(i).remedy
                    Case 6 : colors(i) = Drawing.Color.Salmon : RadioButton7.BackColor = Drawing.Color.Salmon : RadioButton7.Text = ptsList(i).remedy : RadioButton7.Tag = ptsList(i).remedy
                    Case 7 : colors(i) = Drawing.Color.CornflowerBlue : RadioButton8.BackColor = Drawing.Color.CornflowerBlue : RadioButton8.Text = ptsList(i).remedy : RadioButton8.Tag = ptsList(i).remedy
                    Case 8 : colors(i) = Drawing.Color.DarkCyan : RadioButton9.BackColor = Drawing.Color.DarkCyan : RadioButton9.Text = ptsList(i).remedy : RadioButton9.Tag = ptsList(i).remedy
                    Case 9 : colors(i) = Drawing.Color.Green : RadioButton10.BackColor = Drawing.Color.Green : RadioButton10.Text = ptsList(i).remedy : RadioButton10.Tag = ptsList(i).remedy
                End Select
            Next

            For i = 0 To UBound(ptsList)

                ' In one mode the height is count() times weight; in the other it is the number of
                ' items in remedies times weight. A point whose remedies is Nothing gets a height
                ' of 0 in both modes.
                If AppState.DB1_CategoryOrRemedy Then
                    If Not IsNothing(ptsList(i).remedies) Then
                        ht = ptsList(i).count() * ptsList(i).weight
                    Else
                        ht = 0
                    End If
                Else
                    If Not IsNothing(ptsList(i).remedies) Then
                        ht = (ptsList(i).remedies.Count) * ptsList(i).weight
                    Else
                        ht = 0
                    End If
                End If
                pointIndex = iSer.Points.AddXY(i + 1, ht)
                ' maxHt is an Integer, so a height of 3.6 is stored as 4 and the axis maximum
                ' below becomes 5.
                If ht > maxHt Then maxHt = ht
                iSer.Points.Item(pointIndex).Color = colors(i)
                ' Each label spans from i + 0.5 to i + 1.5, which centres it under the bar at x =
                ' i + 1.
                cha.AxisX.CustomLabels.Add(i + 0.5, i + 1.5, ptsList(i).remedy)
            Next
            cha.AxisY.Maximum = maxHt + 1

            If iSer.Points.Count > pointsMaximum Then

                ' With more points than pointsMaximum, the X view is zoomed to 0 to pointsMaximum,
                ' leaving the later bars outside the visible range.
                cha.AxisX.ScaleView.Zoom(0, pointsMaximum)

            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub RadioButton11_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton11.CheckedChanged
        If RadioButton11.Checked Then
            ' The button's image is removed while it is checked and put back from resources when
            ' it is unchecked.
            RadioButton11.Image = Nothing
        Else
            RadioButton11.Image = My.Resources.Resources.GetBitmapF()
        End If
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        If AppState.hdExists Then
            ' The repertory form opens only if all four data files exist under UserAppDataPath;
            ' otherwise a different message is shown than when hdExists is False.
            If IO.File.Exists(AppState.UserAppDataPath + TextLookup.GetString("ᒼᓊᓗᓔᓒᓗᓜᓒᒗᓎᓗᓌ")) And _
               IO.File.Exists(AppState.UserAppDataPath + TextLookup.GetString("ᒼᓊᓗᓔᓜᓎᓗᓜᒗᓎᓗᓌ")) And _
               IO.File.Exists(AppState.UserAppDataPath + TextLookup.GetString("ᒼᓊᓗᓔᓜᓌᓑᓎᒗᓎᓗᓌ")) And _
               IO.File.Exists(AppState.UserAppDataPath + TextLookup.GetString("ᒼᓊᓗᓔᓌᓑᓊᓛᒗᓎᓗᓌ")) Then
                ' The splash stays visible while RepertoryForm is constructed and is hidden before
                ' that form is shown.
                AppState.frmSplash.Show()
                AppState.frmSplash.Refresh()
                Dim frm As New RepertoryForm
                AppState.frmSplash.Hide()

                Dim newvalue As String = ""
                Select Case True
                    Case RadioButton1.Checked : newvalue = RadioButton1.Tag
                    Case RadioButton2.Checked : newvalue = RadioButton2.Tag
                    Case RadioButton3.Checked : newvalue = RadioButton3.Tag
                    Case RadioButton4.Checked : newvalue = RadioButton4.Tag
                    Case RadioButton5.Checked : newvalue = RadioButton5.Tag
                    Case RadioButton6.Checked : newvalue = RadioButton6.Tag
                    Case RadioButton7.Checked : newvalue = RadioButton7.Tag
                    Case RadioButton8.Checked : newvalue = RadioButton8.Tag
                    Case RadioButton9.Checked : newvalue = RadioButton9.Tag
                    Case RadioButton10.Checked : newvalue = RadioButton10.Tag
                    Case RadioButton11.Checked : newvalue = ""
                End Select
                ' _initialState is set only when a bar button is selected; with RadioButton11 or
                ' no selection, the form keeps its own initial state.
                If newvalue.Length > 0 Then
                    frm._initialState = newvalue

                End If
                frm.ShowDialog()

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
                MsgBox(AppState.GetWord(TextLookup.GetString("ᒽᓑᓎᒉᒼᓊᓗᓔᓊᓛᓊᓗᒉᒼᓢᓜᓝᓎᓖᒉᓏᓘᓛᒉᒯᓊᓖᓒᓕᓒᓎᓜᒉᓍᓘᓎᓜᒉᓗᓘᓝᒉᓊᓙᓙᓎᓊᓛᒉᓝᓘᒉᓋᓎᒉᓒᓗᓜᓝᓊᓕᓕᓎᓍᒉᓘᓗᒉᓢᓘᓞᓛᒉᓜᓢᓜᓝᓎᓖ")))
            End If

        Else
            MsgBox(AppState.GetWord(TextLookup.GetString("ᒽᓑᓎᒉᒼᓊᓗᓔᓊᓛᓊᓗᒉᒼᓢᓜᓝᓎᓖᒉᓏᓘᓛᒉᒯᓊᓖᓒᓕᓒᓎᓜᒉᓍᓘᓎᓜᒉᓗᓘᓝᒉᓊᓙᓙᓎᓊᓛᒉᓝᓘᒉᓋᓎᒉᓊᓌᓝᓒᓟᓊᓝᓎᓍᒉᓘᓗᒉᓢᓘᓞᓛᒉᓜᓢᓜᓝᓎᓖ")))
        End If
    End Sub

    Private Sub RadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged, RadioButton2.CheckedChanged, RadioButton3.CheckedChanged, RadioButton4.CheckedChanged, RadioButton5.CheckedChanged, RadioButton6.CheckedChanged, RadioButton7.CheckedChanged, RadioButton8.CheckedChanged, RadioButton9.CheckedChanged, RadioButton10.CheckedChanged
        ' A checked button shows its Tag followed by an extra label; an unchecked one goes back to
        ' the plain Tag that DefineBars stored.
        If sender.Checked Then
            sender.Text = sender.Tag & TextLookup.GetString("ᑶᑳ") & TextLookup.GetString("ᒼᓎᓕᓎᓌᓝᓎᓍ")
        Else
            sender.Text = sender.Tag
        End If
    End Sub

    Private Sub ChartTitles()
        Dim s1 As String = TextLookup.GetString("ᒶᒲᒪᒼᒶᒼᒉᒪᒷᒪᒵᓂᒼᒲᒼ")
        Dim s2 As String = TextLookup.GetString("ᒱᓎᓛᓎᒉᓒᓜᒉᓊᓗᒉᓊᓗᓊᓕᓢᓜᓒᓜᒉᓘᓏᒉᓝᓑᓎᒉᓖᓒᓊᓜᓖᓜᒉᓒᓗᒉᓝᓑᓎᒉᓌᓊᓜᓎᒗ")
        ' Every call in this form comes after DefineBars with useAxis False, which leaves no
        ' titles, so a new combined title is added. The Else branch, which writes to two existing
        ' titles, runs only if titles are already there.
        If Chart1.Titles.Count = 0 Then
            Dim ttle As DataVisualization.Charting.Title
            ttle = Chart1.Titles.Add(s1 + TextLookup.GetString("ᑶᑳ") + s2)
            ttle.Visible = True
            ttle.Font = New Font(TextLookup.GetString("ᒿᓎᓛᓍᓊᓗᓊ"), 20, FontStyle.Regular)

        Else
            Chart1.Titles(0).Text = s1
            Chart1.Titles(1).Text = s2
        End If
    End Sub

    ''' <summary>
    ''' A linear, case-insensitive search on Drug that returns the first matching index, or -1 when
    ''' nothing matches.
    ''' </summary>
    Private Function findNameInArray(ByVal sName As String, ByVal arr() As AppState.Record) As Integer
        For i As Integer = 0 To UBound(arr)
            If String.Compare(arr(i).Drug, sName, True) = 0 Then
                Return i
            End If
        Next
        Return -1
    End Function

    Private Sub RadioButton12_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton12.CheckedChanged
        Dim iRow As Integer
        Dim pointer As Integer
        Dim iNoDrugs() As AppState.Record
        Dim mWeight As Single
        ' CheckedChanged also fires on the button being unchecked; only the newly checked one
        ' reweights the rows and rebuilds the chart, so the chart is rebuilt once per switch.
        If sender.Checked Then
            ReDim iNoDrugs(UBound(AppState.UniqueRemList))
            ' works out total weight of drugs for all drugs occuring in the list
            For iRow = 0 To UBound(AppState.UniqueRemList)
                iNoDrugs(iRow).Wt = AppState.UniqueRemList(iRow).Total
                iNoDrugs(iRow).Drug = AppState.UniqueRemList(iRow).SpcCode
                mWeight += AppState.UniqueRemList(iRow).Total
            Next

            ' works out new weight for each row in the remedy list based on how many times the drug in that row occurs in total for that category
            For iRow = 0 To UBound(AppState.RemedyRows)
                ' The weighting is the same as in Load: grand total divided by the remedy's own
                ' total, with unmatched or zero-total rows left as they were.
                pointer = findNameInArray(AppState.RemedyRows(iRow).remedy, iNoDrugs)
                If pointer > -1 Then
                    If iNoDrugs(pointer).Wt > 0 Then
                        AppState.RemedyRows(iRow).weight = mWeight / iNoDrugs(pointer).Wt
                    End If
                End If
            Next
            DefineBars(Chart1, _chartPoints, "", False, 10)
            Chart1.Refresh()
            ChartTitles()
            Chart1.Refresh()
        End If
    End Sub

    Private Sub RadioButton13_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton13.CheckedChanged
        If sender.Checked Then
            'straight count, where a drug counts as one each, whether twice in the same case or two cases
            For iRow As Integer = 0 To UBound(AppState.RemedyRows)
                ' With every weight set to 1, each bar's height is its raw count.
                AppState.RemedyRows(iRow).weight = 1
            Next
            DefineBars(Chart1, _chartPoints, "", False, 10)
            Chart1.Refresh()
            ChartTitles()
            Chart1.Refresh()
        End If
    End Sub
End Class
