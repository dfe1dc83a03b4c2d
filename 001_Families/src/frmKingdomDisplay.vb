' Charts the families matched by an analysis in four charts, one per kingdom, and lets the user
' open detail views from them. On Load, KingdomFamilies picks each kingdom's families out of the
' shared results aSFamilyResults by looking them up in aSFamily. setupChartData turns each list
' into chart points, and AddButton puts a kingdom button on each chart. Clicking a data point
' opens frmFamilyAnalysis with the array that chart was built from, so point index and array index
' must line up. A kingdom button opens frmKingdomAnalysis through LoadPopup.
Imports TXTextControl
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Windows.Forms.DataVisualization.Charting

Public Class frmKingdomDisplay
    Dim nSelected As Integer = 0
    Dim alAnimal() As FamilyCtr
    Dim alMineral() As FamilyCtr
    Dim alOther() As FamilyCtr
    Dim alPlant() As FamilyCtr
    ''' <summary>
    ''' Starts True, and Button2 sets it False just before closing. Being Friend, it can still be
    ''' read from elsewhere in the assembly once the form has closed.
    ''' </summary>
    Friend bOnwards As Boolean = True
    ''' <summary>
    ''' Bounds the form opens at. An empty Rectangle (Width 0) leaves the designer size and position
    ''' in place.
    ''' </summary>
    Friend psPosition As Rectangle
    Private nLocation As Integer = 0
    Private fFont1 As Font
    Private slabelstring As String
    Private sDescription(1) As String
    Private nMouse As Point
    Private nBarIndex As Integer

    Public Sub New()
        InitializeComponent()
        ' Load is wired here rather than with Handles, so psPosition and the results must be set
        ' between construction and Show to take effect.
        AddHandler Load, AddressOf frmKingAnalysis_Load
    End Sub

    ''' <summary>
    ''' Puts each family that the analysis matched into its kingdom's list, strongest first, charts
    ''' the four lists (a kingdom without matches gets an empty chart) and opens at psPosition.
    ''' </summary>
    Private Sub frmKingAnalysis_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        If psPosition.Width > 0 Then Me.SetBounds(psPosition.X, psPosition.Y, psPosition.Width, psPosition.Height)
        alPlant = KingdomFamilies("p")
        alMineral = KingdomFamilies("m")
        alAnimal = KingdomFamilies("a")
        alOther = KingdomFamilies("o")
        setupChartData(alPlant, chtPlant, "Plants")
        setupChartData(alMineral, chtMineral, "Minerals")
        setupChartData(alAnimal, chtAnimal, "Animals")
        setupChartData(alOther, chtOther, "Other")
        ' Each button becomes its chart's first child control, and the Resize handler relies on
        ' finding it at Controls(0).
        AddButton(chtPlant, "Plant Kingdom", "Plant")
        AddButton(chtMineral, "Mineral Kingdom", "Mineral")
        AddButton(chtAnimal, "Animal Kingdom", "Animal")
        AddButton(chtOther, "Other", "Other")
    End Sub

    ''' <summary>The matched families of kingdom sKingdom (p, m, a, o) in descending order, or Nothing.</summary>
    Private Function KingdomFamilies(ByVal sKingdom As String) As FamilyCtr()
        Dim al As New ArrayList
        For Each fc As FamilyCtr In aSFamilyResults
            ' Families with no linked words are skipped here, so they appear in no chart.
            If IsNothing(fc.aLinkWord) OrElse fc.aLinkWord.Count = 0 Then Continue For
            For Each ft As FamilyTable In aSFamily
                ' Matches the result's Word against the first FamilyName of each table row. The
                ' kingdom is lower-cased first, so "P" and "p" both match "p". There is one
                ' addition per matching row.
                If ft.FamilyName(0) = fc.Word AndAlso ft.Kingdom.ToLower = sKingdom Then al.Add(fc)
            Next
        Next
        If al.Count = 0 Then Return Nothing
        ' bTotalCount picks the sorter, and Reverse flips whatever order it gives. setupChartData
        ' uses the same flag to decide whether values are TotalCount or the linked-word count.
        If bTotalCount Then al.Sort(New clsWdCompare.FamilyTCSorter) Else al.Sort(New clsWdCompare.FamilySorter)
        al.Reverse()
        ' ToArray with a type argument yields a typed FamilyCtr array rather than Object().
        Return CType(al.ToArray(GetType(FamilyCtr)), FamilyCtr())
    End Function

    Private Sub Chart1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chtMineral.MouseDown, chtAnimal.MouseDown, chtOther.MouseDown, chtPlant.MouseDown
        Dim result As HitTestResult
        ' sender is Object, so HitTest is late-bound and works for whichever of the four charts
        ' raised the event.
        result = sender.HitTest(e.X, e.Y)

        ' Clicks on axes, titles or blank chart area do nothing. An empty kingdom chart has its
        ' series cleared, so it never reports a data point.
        If result.ChartElementType = ChartElementType.DataPoint Then
                fb.Show()
                fb.Refresh()
                Dim fam As New frmFamilyAnalysis
                fb.Hide()
                Dim sTemp As String = sender.name.ToString
                ' The array is chosen by the chart control's Name. A name outside these four
                ' leaves fam.afcTemp unset before it is indexed below.
                Select Case sTemp
                    Case "chtPlant"
                        fam.afcTemp = alPlant
                        fam.sKingdomName = "Plant"
                    Case "chtMineral"
                        fam.afcTemp = alMineral
                        fam.sKingdomName = "Mineral"
                    Case "chtAnimal"
                        fam.afcTemp = alAnimal
                        fam.sKingdomName = "Animal"
                    Case "chtOther"
                        fam.afcTemp = alOther
                        fam.sKingdomName = "Other"
                End Select

                ' PointIndex is used directly as an array index. This works because setupChartData
                ' adds one point per element in array order: clicking the third bar gives
                ' PointIndex 2 and so afcTemp(2).Word.
                fam.sFamilyName = fam.afcTemp(result.PointIndex).Word
                fam.nIndex = result.PointIndex
                fam.ShowDialog()
                ' After the modal dialog closes, the axes are rescaled and the chart repainted.
                sender.ChartAreas(0).ReCalculateAxesScale()
                sender.Invalidate()
            End If
    End Sub
    ''' <summary>
    ''' Fills chart cht from aData. Values come from TotalCount or aLinkWord.Count depending on
    ''' bTotalCount, colours cycle by position, and a custom axis label is centred on each point.
    ''' Exceptions are caught, so a failure leaves the chart with the points added so far.
    ''' </summary>
    Friend Sub setupChartData(ByVal aData() As FamilyCtr, ByVal cht As Chart, ByVal sTitle As String)
        
        Dim nCount As Integer
        Dim SortedCard() As Single
        Dim FCounts() As Integer
        Dim bSwap As Boolean
        Dim chtColor As Drawing.Color
        Dim i, nSeries As Integer
        Dim sPtsTemp As String

        ' No families: titles and series are cleared, but a chart area is kept, so the chart shows
        ' an empty frame.
        If IsNothing(aData) Then
            cht.Titles.Clear()
            If cht.ChartAreas.Count = 0 Then
                cht.ChartAreas.Add("CA1")
            End If
            Dim ca1 As ChartArea
            ca1 = cht.ChartAreas(0)
            cht.Series.Clear()
            Exit Sub
        End If
        sPtsTemp = ""
        bSwap = False
        Dim fFont As New Drawing.Font("Arial", 9)
        Dim sf As New StringFormat
        sf.Alignment = StringAlignment.Far
        Dim ca As ChartArea
        Dim aColor() As Drawing.Color
        Dim ser As Series
        Dim fTotal As Single
        Dim nLatestIndex As Integer
        Dim nPoints As Integer
        Dim aNoOfWords() As Single
        Try
            chtColor = Color.Blue
            nCount = aData.GetLength(0)
            cht.Legends.Clear()
            cht.Titles.Clear()
            If cht.ChartAreas.Count = 0 Then
                cht.ChartAreas.Add("CA1")
            End If
            ca = cht.ChartAreas(0)
            ' nPoints is the upper bound (length - 1). The ReDims below therefore give arrays
            ' exactly one slot per family.
            nPoints = aData.GetUpperBound(0)
            If cht.Series.Count = 0 Then
                cht.Series.Add("Series1")
            End If
            ser = cht.Series(0)

            ser.Points.Clear()
            ReDim aNoOfWords(nPoints)
            ReDim SortedCard(nPoints)

            ca.AxisY.MinorGrid.Enabled = False
            ca.AxisY.MajorGrid.Interval = 1
            ca.AxisY.MinorGrid.Interval = 1
            ca.AxisX.Title = ""
            ca.AxisX.MinorGrid.Enabled = False
            ca.AxisX.MajorGrid.Enabled = False
            ca.AxisX.MajorGrid.Interval = 0
            ca.AxisX.MinorGrid.Interval = 0
            Dim nScale As Integer = 1
            nLatestIndex = 0
            ca.AxisX.Minimum = 0
            ReDim FCounts(3)
            ' Points sit at X = 1..n, so a maximum of n + 1 leaves half a slot of margin each
            ' side. For 5 families the axis runs 0 to 6.
            ca.AxisX.Maximum = aData.GetLength(0) + 1
            ca.AxisY.Minimum = 0
            ca.AxisY.TitleFont = New Font("Tahoma", 9)
            ca.AxisY.Title = ""
            ca.AxisY.Interval = 0
            ca.AxisX.Interval = 1
            ca.AxisX.MajorGrid.Interval = 2
            ca.AxisX.MinorGrid.Interval = 2
            ca.AxisX.MajorTickMark.Interval = 1
            ca.AxisX.MinorTickMark.Interval = 1

            ca.AxisX.LabelStyle.Font = New Font("MS Sans Serif", 10)
            ca.AxisY.MajorTickMark.Enabled = False

            ReDim aColor(aData.GetUpperBound(0))

            ' Colours repeat every ten items: item 12 gets 12 Mod 10 = 2, Crimson. The Mod result
            ' is always 0 to 9, so Case Else is never reached.
            For i = 0 To aData.GetUpperBound(0)
                Select Case i Mod 10
                    Case 0
                        aColor(i) = Color.Gold
                    Case 1
                        aColor(i) = Color.DarkOrange
                    Case 2
                        aColor(i) = Color.Crimson
                    Case 3
                        aColor(i) = Color.DarkOrchid
                    Case 4
                        aColor(i) = Color.Purple
                    Case 5
                        aColor(i) = Color.Blue
                    Case 6
                        aColor(i) = Color.Salmon
                    Case 7
                        aColor(i) = Color.Azure
                    Case 8
                        aColor(i) = Color.DarkCyan
                    Case 9
                        aColor(i) = Color.Honeydew
                    Case Else
                End Select

            Next

            ca.AxisX.CustomLabels.Clear()
            ' "Other" sets pie-label custom properties and binds all values at once. The other
            ' kingdoms add points one by one with a scrollable X axis.
            If sTitle = "Other" Then
                ca.Area3DStyle.Enable3D = False
                ser.Item("PieLabelStyle") = "Outside"
                ser.Item("PieDrawingStyle") = "SoftEdge"
                ser.Item("LabelsHorizontalLineSize") = 5
                ser.Item("LabelsRadialLineSize") = 1
                ' Both arrays cover every family. A family whose total is 0 keeps value 0 and a
                ' Nothing name, so the points still line up with aData.
                Dim NoWords(aData.GetUpperBound(0)) As Double
                Dim aWords(aData.GetUpperBound(0)) As String

                For i = 0 To aData.GetUpperBound(0)
                    If bTotalCount Then
                        If Not IsNothing(aData(i).aLinkWord) Then
                            fTotal = aData(i).TotalCount
                        Else
                            fTotal = 0
                        End If
                    Else
                        If Not IsNothing(aData(i).aLinkWord) Then
                            fTotal = aData(i).aLinkWord.Count
                        Else
                            fTotal = 0
                        End If
                    End If
                    If fTotal > 0 Then
                        NoWords(i) = fTotal
                        aWords(i) = aData(i).Word
                    End If
                Next
                ' DataBindXY creates one point per array element, which the colouring loop below
                ' needs when it indexes ser.Points(i) by family position.
                ser.Points.DataBindXY(aWords, NoWords)
                'setup orders data
                For i = 0 To aData.GetUpperBound(0)
                    If bTotalCount Then
                        If Not IsNothing(aData(i).aLinkWord) Then
                            fTotal = aData(i).TotalCount
                        Else
                            fTotal = 0
                        End If
                    Else
                        If Not IsNothing(aData(i).aLinkWord) Then
                            fTotal = aData(i).aLinkWord.Count
                        Else
                            fTotal = 0
                        End If
                    End If
                    If fTotal > 0 Then
                        ser.Points(i).Color = aColor(i)
                        ' The label spans i + 0.5 to i + 1.5, so it is centred on X = i + 1.
                        ca.AxisX.CustomLabels.Add(i + 0.5, i + 1.5, aData(i).Word)

                        ser.Points(i).Label = aData(i).Word
                    End If
                Next

            Else

                ca.Area3DStyle.Enable3D = False
                ca.AxisX.ScrollBar.IsPositionedInside = True
                ' The view is zoomed to 8 slots. Animals opens scrolled to the end and the others
                ' at the start. For 20 animals the maximum is 21, so the view shows 13 to 21.
                If sTitle = "Animals" Then
                    ca.AxisX.ScrollBar.Size = 6
                    ca.AxisX.ScaleView.Zoom(ca.AxisX.Maximum - 8, ca.AxisX.Maximum)


                Else
                    ca.AxisX.ScrollBar.Size = 10
                    ca.AxisX.ScaleView.Zoom(0, 8)
                End If
                ca.AxisX.ScrollBar.ButtonStyle = ScrollBarButtonStyles.SmallScroll
                ca.AxisX.ScrollBar.IsPositionedInside = True
                ca.AxisX.ScrollBar.BackColor = Color.LightGray
                ca.AxisX.ScrollBar.ButtonColor = Color.Gray
                ca.AxisX.ScrollBar.LineColor = Color.Black
                For i = 0 To aData.GetUpperBound(0)
                    If bTotalCount Then
                        If Not IsNothing(aData(i).aLinkWord) Then
                            fTotal = aData(i).TotalCount
                        Else
                            fTotal = 0
                        End If
                    Else
                        If Not IsNothing(aData(i).aLinkWord) Then
                            fTotal = aData(i).aLinkWord.Count
                        Else
                            fTotal = 0
                        End If
                    End If
                    Select Case sTitle
                        Case "Other"
                            nSeries = ser.Points.AddXY(i + 1, fTotal)
                            ser.Points(nSeries).Label = aData(i).Word

                        Case "Minerals"

                            nSeries = ser.Points.AddXY(i + 1, fTotal)

                            ca.AxisX.CustomLabels.Add(i + 0.5, i + 1.5, aData(i).Word)

                        Case "Plants"
                            ' Plants passes the total twice as Y values and gives no explicit X,
                            ' unlike the AddXY calls, which place point i at X = i + 1.
                            nSeries = ser.Points.AddY(fTotal, fTotal)
                            ca.AxisX.CustomLabels.Add(i + 0.5, i + 1.5, aData(i).Word)
                        Case "Animals"

                            nSeries = ser.Points.AddXY(i + 1, fTotal)
                            ca.AxisX.CustomLabels.Add(i + 0.5, i + 1.5, aData(i).Word)

                    End Select
                    ' nSeries is the index returned by the Add call, so the colour goes to the
                    ' point just added.
                    ser.Points(nSeries).Color = aColor(i)

                Next
            End If
            ser.BorderColor = Color.Black
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Maps a kingdom word, case-insensitively, to its family array and shows frmKingdomAnalysis
    ''' modally. An unrecognised word still opens the dialog, with afcTemp Nothing. sKingdomName
    ''' receives the word as passed, not lower-cased.
    ''' </summary>
    Public Sub LoadPopup(ByVal KingdomWord As String)
        Dim sKingdomID As String = ""
        Dim afcTemp() As FamilyCtr = Nothing
        Dim sKev As String = KingdomWord
        Dim kingd As frmKingdomAnalysis
        Try

            Select Case sKev.ToLower
                Case "mineral"
                    sKingdomID = "m"
                    afcTemp = alMineral
                Case "plant"
                    sKingdomID = "p"
                    afcTemp = alPlant
                Case "animal"
                    sKingdomID = "a"
                    afcTemp = alAnimal
                Case "other"
                    sKingdomID = "o"
                    afcTemp = alOther
            End Select
            kingd = New frmKingdomAnalysis
            kingd.sKingdomName = KingdomWord
            kingd.afcTemp = afcTemp
            kingd.ShowDialog()
        Catch ex As SystemException
        End Try
    End Sub
    Private Sub Button_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Tag holds the kingdom word that AddButton stored, for example "Plant", which LoadPopup
        ' lower-cases.
        LoadPopup(sender.tag)
    End Sub
    Private Sub AddButton(ByVal cht As Chart, ByVal sTitle As String, ByVal sTag As String)
        Dim btn As New Button
        btn.Visible = True
        cht.Controls.Add(btn)
        btn.Font = New Font("MS Sans Serif", 10)
        ' Width is the measured title width plus 40 pixels of padding, and the height is fixed at
        ' 32. Measuring uses the button's own font, so the font must be set before this.
        Using g As Graphics = btn.CreateGraphics
            btn.SetBounds(0, 0, g.MeasureString(sTitle, btn.Font).Width + 40, 32)
        End Using
        ' With Anchor None, the chart's resizing would move the button. The form's Resize handler
        ' puts it back at the top-left.
        btn.Anchor = AnchorStyles.None
        btn.Text = sTitle
        btn.Tag = sTag
        Select Case sTag
            Case "Plant"
                btn.BackColor = Color.Green
                btn.ForeColor = Color.White
            Case "Mineral"
                btn.BackColor = Color.Blue
                btn.ForeColor = Color.White
            Case "Animal"
                btn.BackColor = Color.Red
                btn.ForeColor = Color.White
            Case "Other"
                btn.BackColor = Color.Gold
                btn.ForeColor = Color.Black
        End Select
        AddHandler btn.Click, AddressOf Button_Click
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        fb.Show()
        fb.Refresh()
        Dim fam As New frmFamilies
        fb.Hide()
        ' Each weighting is the product of two settings that each default to 1. For example,
        ' KingPlant 2 with Plant override 0.5 gives nPOR = 1. nKingdomModifier is reset before
        ' frmFamilies opens modally.
        nPOR = GetDefaultSng("Settings", "KingPlant", 1) * GetDefaultSng("Settings", "Plant override", 1)
        nMOR = GetDefaultSng("Settings", "KingMin", 1) * GetDefaultSng("Settings", "Mineral override", 1)
        nAOR = GetDefaultSng("Settings", "KingAnimal", 1) * GetDefaultSng("Settings", "Animal override", 1)
        nKingdomModifier = 0
        fam.ShowDialog()
    End Sub


    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim nSel As Integer
        nSel = nLocation
        ' bOnwards is cleared before Close, so it already reads False once the form has closed.
        bOnwards = False
        Me.Close()
        GC.Collect()


    End Sub

    
    ''' <summary>
    ''' Keeps each chart's kingdom button, its first child control, pinned at (0, 0). Charts without
    ''' a child are skipped.
    ''' </summary>
    Private Sub frmKingdomDisplay_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Dim pt As New Point
        pt.X = 0
        pt.Y = 0
        If chtAnimal.Controls.Count > 0 Then
            chtAnimal.Controls(0).Location = pt
        End If
        If chtOther.Controls.Count > 0 Then
            chtOther.Controls(0).Location = pt
        End If
        If chtPlant.Controls.Count > 0 Then
            chtPlant.Controls(0).Location = pt
        End If

        If chtMineral.Controls.Count > 0 Then
            chtMineral.Controls(0).Location = pt
        End If
    End Sub
End Class
