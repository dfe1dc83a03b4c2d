''' <summary>
''' Rebuilds a Windows Forms column chart from an array of chart items, and replaces its legend,
''' title, series and chart area on each call. Before plotting it may reset the shared AppState
''' weights, then sorts the four passed arrays in place, so callers see them reordered afterwards.
''' Each item in the structure array becomes one column. Its height comes from its members and loss,
''' is scaled by the hosting form's ScaleByAxis using the mean weight, and its colour is chosen by
''' name or by position. Past a fixed number of columns the X axis is zoomed so the view scrolls.
''' </summary>
Friend Module ChartRenderer

  ''' <summary>
  ''' The chart must sit on a RemedyForm, because the result of FindForm is used to call ScaleByAxis
  ''' for every column; an empty structure array plots nothing and applies no zoom.
  ''' </summary>
  Sub BuildColumnChart(ByVal Chart As System.Windows.Forms.DataVisualization.Charting.Chart, ByVal [Structure]() As AppState.ChartItem, ByVal Members() As AppState.ChartItem, ByVal RateGains() As AppState.ChartItem, ByVal Masteries() As AppState.ChartItem, ByVal SortList As Boolean)
    Dim ChartTitle As System.Windows.Forms.DataVisualization.Charting.Title
    Dim ChartSeries As System.Windows.Forms.DataVisualization.Charting.Series
    Dim ChartArea As System.Windows.Forms.DataVisualization.Charting.ChartArea
    Dim Colors() As System.Drawing.Color
    Dim x As Integer
    Dim PointIndex As Integer
    Dim F1 As RemedyForm
    Dim Number As Single
    Dim TotalWidth As Integer

    'clear the legend
    Chart.Legends.Clear()

    'add the chart title
    ChartTitle = Chart.Titles.Add(TextLookup.Lang_Str(""))
    ' The title is created hidden, so only its font is configured here.
    ChartTitle.Visible = False
    ChartTitle.Font = New System.Drawing.Font(TextLookup.Lang_Str("ᒽᓊᓑᓘᓖᓊ"), 20, FontStyle.Regular)

    'set the chart dimensions
    Chart.Width = 60
    Chart.Height = 25

    'clear any series
    Chart.Series.Clear()

    'add the series
    ChartSeries = Chart.Series.Add(TextLookup.Lang_Str("ᒫᓊᓛᒚ"))

    'clear any chart areas
    Chart.ChartAreas.Clear()

    'add the chart area
    ChartArea = Chart.ChartAreas.Add(TextLookup.Lang_Str("ᒬᓑᓊᓛᓝᒪᓛᓎᓊᒚ"))
    ' The Y axis shows no tick marks or labels and the X axis draws no grid lines, which leaves
    ' the custom labels added per point as the only axis text.
    ChartArea.AxisY.MajorTickMark.Enabled = False
    ChartArea.AxisY.LabelStyle.Enabled = False
    ChartArea.AxisX.MajorGrid.Enabled = False

    'set the series properties
    ChartSeries.ChartType = DataVisualization.Charting.SeriesChartType.Column
    ' Sets a named custom attribute on the series through its string indexer; both the attribute
    ' name and its value come from the lookup table.
    ChartSeries(TextLookup.Lang_Str("ᒭᓛᓊᓠᓒᓗᓐᒼᓝᓢᓕᓎ")) = TextLookup.Lang_Str("ᒬᓢᓕᓒᓗᓍᓎᓛ")

    ' UpperBound is -1 for an empty array, which makes the colour array empty and skips the
    ' plotting loop.
    Dim UpperBound As Integer = [Structure].GetUpperBound(0)

    'create a color for each structure
    ReDim Colors(UpperBound)

    ' FindForm returns the form that contains the chart; it is kept here for the ScaleByAxis calls
    ' below.
    F1 = Chart.FindForm

    Dim AvgWt As Single
    Dim AvgCapt As Single
    Dim AvgRateGain As Single
    Dim AvgDmgAvd As Single

    'calculate the sort weighting
    AvgWt = AppState.ARWingCostWt + AppState.ARWingRateGainWt + AppState.ARWingMasteryWt
    ' AvgWt is a Single, so the mean keeps its fraction for the zero test. Weights 0.2, 0.3 and 0.1
    ' average 0.2, and only a mean of 0 triggers the reset below.
    AvgWt = AvgWt / 3
    ' When the mean is zero, it falls back to 1 and each weight is rebuilt as the reciprocal of
    ' its stored maximum, or as 0 when that maximum is not positive; for example, a maximum of 4
    ' captures gives a cost weight of 0.25. These writes go to AppState, so they persist into
    ' later calls.
    If AvgWt = 0 Then
      AvgWt = 1
      If AppState.ARWingMaxCaptures > 0 Then
        AppState.ARWingCostWt = 1 / AppState.ARWingMaxCaptures
      Else
        AppState.ARWingCostWt = 0
      End If
      If AppState.ARWingMaxAvoids > 0 Then
        AppState.ARWingRateGainWt = 1 / AppState.ARWingMaxAvoids
      Else
        AppState.ARWingRateGainWt = 0
      End If
      If AppState.ARWingMaxDamage > 0 Then
        AppState.ARWingMasteryWt = 1 / AppState.ARWingMaxDamage
      Else
        AppState.ARWingMasteryWt = 0
      End If
    End If

    'sort the list
    If SortList = True Then
      ' The four arrays are sorted separately, so an index in one does not point to the matching
      ' item in another; only the structure array is plotted below. Sorting and then reversing
      ' gives the comparer's order from last to first.
      Dim LinkReverser1 As New Comparers.ChartSortComparer
      Array.Sort([Structure], LinkReverser1)
      Array.Reverse([Structure])
      Array.Sort(Members, LinkReverser1)
      Array.Reverse(Members)
      Array.Sort(RateGains, LinkReverser1)
      Array.Reverse(RateGains)
      Array.Sort(Masteries, LinkReverser1)
      Array.Reverse(Masteries)
    Else
      If AppState.ARWingChartCollected = True Then
        Dim LinkForwarder1 As New RankThenKeyComparer
        Array.Sort([Structure], LinkForwarder1)
        Array.Sort(Members, LinkForwarder1)
        Array.Sort(RateGains, LinkForwarder1)
        Array.Sort(Masteries, LinkForwarder1)
      Else
        Dim LinkForwarder2 As New ScoreThenKeyComparer
        Array.Sort([Structure], LinkForwarder2)
        Array.Sort(Members, LinkForwarder2)
        Array.Sort(RateGains, LinkForwarder2)
        Array.Sort(Masteries, LinkForwarder2)
      End If
    End If

    'get the average loss, avoided loss and damage from each structure member
    For Each halo As AppState.ChartItem In AppState.ARWingStructures
      ' If several items share one of these names, the last one wins; a name with no match leaves
      ' its average at 0.
      Select Case halo.MembersName
        Case TextLookup.Lang_Str("ᒹᓕᓊᓗᓝ")
          AvgCapt = halo.StructureLoss
        Case TextLookup.Lang_Str("ᒪᓗᓒᓖᓊᓕ")
          AvgRateGain = halo.StructureLoss
        Case TextLookup.Lang_Str("ᒶᓒᓗᓎᓛᓊᓕ")
          AvgDmgAvd = halo.StructureLoss
      End Select
    Next

    'create a color for each structure
    For x = 0 To UpperBound
      ' The fallback palette repeats every ten items, so item 12 gets Crimson because 12 Mod 10 =
      ' 2.
      Select Case x Mod 10
        Case 0
          Colors(x) = System.Drawing.Color.Gold
        Case 1
          Colors(x) = System.Drawing.Color.DarkOrange
        Case 2
          Colors(x) = System.Drawing.Color.Crimson
        Case 3
          Colors(x) = System.Drawing.Color.DarkOrchid
        Case 4
          Colors(x) = System.Drawing.Color.Purple
        Case 5
          Colors(x) = System.Drawing.Color.Blue
        Case 6
          Colors(x) = System.Drawing.Color.Salmon
        Case 7
          Colors(x) = System.Drawing.Color.Azure
        Case 8
          Colors(x) = System.Drawing.Color.DarkCyan
        Case 9
          Colors(x) = System.Drawing.Color.Honeydew
      End Select

      If x <= [Structure].GetUpperBound(0) Then

        ' Collected data uses Membership() and other data uses the current member count; either is
        ' multiplied by the loss, so 3 members with a loss of 2.5 give 7.5, and a structure with
        ' no member list plots 0.
        If AppState.ARWingChartCollected = True Then

          'get the average number of members in the structure
          If IsNothing([Structure](x).Members) = False Then
            Number = [Structure](x).Membership() * [Structure](x).StructureLoss
          Else
            Number = 0
          End If
        Else
          If IsNothing([Structure](x).Members) = False Then
            Number = [Structure](x).Members.Count * [Structure](x).StructureLoss
          Else
            Number = 0
          End If
        End If

        If SortList = True Then
          ' Only in sorted mode is the height further weighted by the item's OptimalRatio.
          Number = Number * [Structure](x).OptimalRatio
        End If

        'apply the supply constraints
        Number = F1.ScaleByAxis(TextLookup.Lang_Str("ᓘ"), Number, AvgWt)

        'add a point
        PointIndex = ChartSeries.Points.AddXY(x + 1, Number)

        'add a custom label so the chart displays the friendly name
        ChartArea.AxisX.CustomLabels.Add((x) + 0.5, (x) + 1.5, [Structure](x).MembersName)

        ' Points sit at X = x + 1, and each label spans x + 0.5 to x + 1.5, which centres it under
        ' its column. Names are lower-cased before matching, and unmatched names take the palette
        ' colour for their position.
        Select Case [Structure](x).MembersName.ToLower
          Case TextLookup.Lang_Str("ᓛᓎᓍ") 'red
            ChartSeries.Points(PointIndex).Color = System.Drawing.Color.Red
          Case TextLookup.Lang_Str("ᓘᓛᓊᓗᓐᓎ") '  orange
            ChartSeries.Points(PointIndex).Color = System.Drawing.Color.Orange
          Case TextLookup.Lang_Str("ᓢᓎᓕᓕᓘᓠ") '  yellow
            ChartSeries.Points(PointIndex).Color = System.Drawing.Color.Yellow
          Case TextLookup.Lang_Str("ᓐᓛᓎᓎᓗ") '   green
            ChartSeries.Points(PointIndex).Color = System.Drawing.Color.Green
          Case TextLookup.Lang_Str("ᓙᓒᓗᓔ") 'pink
            ChartSeries.Points(PointIndex).Color = System.Drawing.Color.Pink
          Case TextLookup.Lang_Str("ᓖᓊᓐᓎᓗᓝᓊ") ' magenta
            ChartSeries.Points(PointIndex).Color = System.Drawing.Color.Magenta
          Case TextLookup.Lang_Str("ᓒᓗᓍᓒᓐᓘ") '         indigo
            ChartSeries.Points(PointIndex).Color = System.Drawing.Color.Indigo
          Case TextLookup.Lang_Str("ᓝᓞᓛᓚᓞᓘᓒᓜᓎ") ' turquoise
            ChartSeries.Points(PointIndex).Color = System.Drawing.Color.Turquoise
          Case TextLookup.Lang_Str("ᓖᓒᓕᓔᓜ") ' white
            ChartSeries.Points(PointIndex).Color = System.Drawing.Color.White
          Case TextLookup.Lang_Str("ᓟᓒᓘᓕᓎᓝ") ' violet
            ChartSeries.Points(PointIndex).Color = System.Drawing.Color.Violet
          Case Else
            ChartSeries.Points(PointIndex).Color = Colors(x)
        End Select

      End If
    Next

    ' The view holds ten X units before zooming: with 12 items UpperBound is 11, which exceeds 10,
    ' so the view is zoomed to 0–10 and the rest scroll; 11 items give an UpperBound of 10 and no
    ' zoom.
    TotalWidth = 10

    'enable the scroll bar if there are many structures configured
    If TotalWidth < UpperBound Then
      ChartArea.AxisX.ScaleView.Zoom(0, TotalWidth)
    End If

  End Sub

End Module
