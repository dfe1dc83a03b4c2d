''' <summary>
''' Builds a single-series cylinder column chart with one bar per item of the first FamilyCtr array.
''' The procedure first clears the chart's legends, series and areas and rebuilds them. It then
''' sorts all four arrays in place with a comparer chosen by the smoothing flag and the module-level
''' bTotalCount flag. Each bar's height is a count times the item's factor, optionally scaled by its
''' peak and then passed through the owning form's ModifyPAM. Bars whose word names a colour get
''' that colour, and the rest take a ten-colour cycle. The shared weights nPWd, nMWd and nAWd are
''' read and may be reset along the way.
''' </summary>
Module ModChart
    ''' <summary>
    ''' The chart must sit on a frmFamilies form, because the FindForm result is converted to that
    ''' type and its ModifyPAM is called for every bar. An empty aData1 gives an upper bound of -1,
    ''' so no bars are added. Only aData1 is plotted, but the caller sees all four arrays reordered.
    ''' </summary>
    Public Sub NManhattanBarUC_Load(ByVal m_Chart As DataVisualization.Charting.Chart, ByVal aData1() As FamilyCtr, ByVal aData2() As FamilyCtr, ByVal aData3() As FamilyCtr, ByVal aData4() As FamilyCtr, ByVal bApplySmooth As Boolean)
        m_Chart.Legends.Clear() 'removes legends
        Dim t As DataVisualization.Charting.Title = m_Chart.Titles.Add("")
        t.Visible = False
        t.Font = New Font("Tahoma", 20, FontStyle.Regular)

        m_Chart.Width = 60
        m_Chart.Height = 25
        m_Chart.Series.Clear()
        Dim series As DataVisualization.Charting.Series = m_Chart.Series.Add("Bar1")

        m_Chart.ChartAreas.Clear() 'to clear any other chart areas that are not in use
        Dim CA As DataVisualization.Charting.ChartArea = m_Chart.ChartAreas.Add("ChartArea1") 'adds a new chart area
        CA.AxisY.MajorTickMark.Enabled = False 'turns off ChartArea1 Y-axis tick marking
        CA.AxisY.LabelStyle.Enabled = False 'turns off ChartArea1 Y-axis labels
        CA.AxisX.MajorGrid.Enabled = False 'turns off ChartArea1 X-axis major grid lines
        series.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Column    'charts as a column chart.
        series("DrawingStyle") = "Cylinder"

        Dim Red As Single
        Dim i, iDataPoint, Data1Count As Integer
        ' This holds the upper bound and not the length, so Colors gets Data1Count + 1 slots, one
        ' per item.
        Data1Count = aData1.GetUpperBound(0)
        Dim Colors(Data1Count) As Drawing.Color

        Dim FC As frmFamilies = m_Chart.FindForm
        Dim Plant, Animal, Mineral As Single
        ' The average of the three weights is stored as an integer, so a sum of 1 gives 0.33,
        ' which becomes 0 and triggers the fallback below.
        Dim nTotalDataCount As Integer = nPWd + nMWd + nAWd
        nTotalDataCount = nTotalDataCount / 3
        ' When the average is zero, the divisor becomes 1 and each weight is rebuilt as the
        ' reciprocal of its modulus, or 0 when that modulus is not positive.
        If nTotalDataCount = 0 Then
            nTotalDataCount = 1
            If nPMod > 0 Then
                nPWd = 1 / nPMod
            Else
                nPWd = 0
            End If
            If nMMod > 0 Then
                nMWd = 1 / nMMod
            Else
                nMWd = 0
            End If
            If nAMod > 0 Then
                nAWd = 1 / nAMod
            Else
                nAWd = 0
            End If
        End If

        ' Smoothing reverses the DataSorter order, while the other two branches keep their
        ' comparer's ascending order.
        If bApplySmooth Then
            Dim ds As New clsWdCompare.DataSorter
            Array.Sort(aData1, ds)
            Array.Reverse(aData1)
            Array.Sort(aData2, ds)
            Array.Reverse(aData2)
            Array.Sort(aData3, ds)
            Array.Reverse(aData3)
            Array.Sort(aData4, ds)
            Array.Reverse(aData4)
        ElseIf bTotalCount Then
            Dim SortFamilies As New clsWdCompare.FamilyTCSorter
            Array.Sort(aData1, SortFamilies)
            Array.Sort(aData2, SortFamilies)
            Array.Sort(aData3, SortFamilies)
            Array.Sort(aData4, SortFamilies)
        Else
            Dim SortFamilies As New clsWdCompare.FamilySorter
            Array.Sort(aData1, SortFamilies)
            Array.Sort(aData2, SortFamilies)
            Array.Sort(aData3, SortFamilies)
            Array.Sort(aData4, SortFamilies)
        End If

        ' Only the Plant, Animal and Mineral entries are read, and a kingdom missing from
        ' alKingdom leaves its value at 0.
        For Each item As FamilyCtr In alKingdom
            Select Case item.Word
                Case "Plant"
                    Plant = item.nFactor
                Case "Animal"
                    Animal = item.nFactor
                Case "Mineral"
                    Mineral = item.nFactor
            End Select
        Next

        For i = 0 To Data1Count
            ' This is the fallback colour cycle, repeating every ten bars, so i = 13 gives 13 Mod
            ' 10 = 3, which is DarkOrchid.
            Select Case i Mod 10
                Case Is = 0
                    Colors(i) = Drawing.Color.Gold
                Case Is = 1
                    Colors(i) = Drawing.Color.DarkOrange
                Case Is = 2
                    Colors(i) = Drawing.Color.Crimson
                Case Is = 3
                    Colors(i) = Drawing.Color.DarkOrchid
                Case Is = 4
                    Colors(i) = Drawing.Color.Purple
                Case Is = 5
                    Colors(i) = Drawing.Color.Blue
                Case Is = 6
                    Colors(i) = Drawing.Color.Salmon
                Case Is = 7
                    Colors(i) = Drawing.Color.Azure
                Case Is = 8
                    Colors(i) = Drawing.Color.DarkCyan
                Case Is = 9
                    Colors(i) = Drawing.Color.Honeydew
            End Select
            If i <= aData1.GetUpperBound(0) Then
                ' An item with no aLinkWord gets height 0 even in total-count mode, where the
                ' TotalCount value would otherwise be used.
                If bTotalCount Then
                    If Not IsNothing(aData1(i).aLinkWord) Then
                        Red = aData1(i).TotalCount * aData1(i).nFactor
                    Else
                        Red = 0
                    End If
                Else
                    If Not IsNothing(aData1(i).aLinkWord) Then
                        Red = aData1(i).aLinkWord.Count * aData1(i).nFactor
                    Else
                        Red = 0
                    End If
                End If
                ' For example, 3 link words with nFactor 2 give 6, and smoothing with nPeak 1.5
                ' raises that to 9 before ModifyPAM adjusts it.
                If bApplySmooth Then
                    Red = Red * aData1(i).nPeak
                End If
                Red = FC.ModifyPAM("o", Red, nTotalDataCount)

                ' Bars sit at x = 1, 2, 3 and so on, so the label range i + 0.5 to i + 1.5 centres
                ' each word under its bar.
                iDataPoint = series.Points.AddXY(i + 1, Red)
                CA.AxisX.CustomLabels.Add(i + 0.5, i + 1.5, aData1(i).Word) 'added for controlling the labels on the X-axis


                ' The word is compared in lower case, so "Red" and "RED" both match; any other
                ' word falls back to the cycle colour for its index.
                Select Case aData1(i).Word.ToLower
                    Case Is = "red"
                        series.Points.Item(iDataPoint).Color = System.Drawing.Color.Red
                    Case Is = "orange"
                        series.Points.Item(iDataPoint).Color = System.Drawing.Color.Orange
                    Case Is = "yellow"
                        series.Points.Item(iDataPoint).Color = System.Drawing.Color.Yellow
                    Case Is = "green"
                        series.Points.Item(iDataPoint).Color = System.Drawing.Color.Green
                    Case Is = "pink"
                        series.Points.Item(iDataPoint).Color = System.Drawing.Color.Pink
                    Case Is = "magenta"
                        series.Points.Item(iDataPoint).Color = System.Drawing.Color.Magenta
                    Case Is = "indigo"
                        series.Points.Item(iDataPoint).Color = System.Drawing.Color.Indigo
                    Case Is = "turquoise"
                        series.Points.Item(iDataPoint).Color = System.Drawing.Color.Turquoise
                    Case Is = "milks"
                        series.Points.Item(iDataPoint).Color = System.Drawing.Color.White
                    Case Is = "violet"
                        series.Points.Item(iDataPoint).Color = System.Drawing.Color.Violet
                    Case Else
                        series.Points.Item(iDataPoint).Color = Colors(i)
                End Select
            End If
        Next
        Dim nDisplayWords As Integer = 10
        ' An upper bound above 10 means at least 12 bars, and the view is then zoomed to the x
        ' range 0 to 10 so the first bars stay readable.
        If Data1Count > nDisplayWords Then
            Call CA.AxisX.ScaleView.Zoom(0, nDisplayWords)
        End If
    End Sub
End Module
