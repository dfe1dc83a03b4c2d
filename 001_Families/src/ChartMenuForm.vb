''' <summary>
''' Shows a menu of four category charts and turns clicks on them into dialogs for the chosen data.
''' FillChart loads one ChartItem array into one chart. OpenCategory and the chart mouse-down
''' handler pass the same class-level arrays to the detail forms. A category reaches those forms by
''' its type string, by the name of the chart that was clicked, or by the Tag of a button that
''' AddButton places on a chart. Resize pins those buttons to each chart's corner. The two command
''' buttons open the remedy dialog after loading weights from settings, or close the form after
''' clearing _running.
''' </summary>
Public Class ChartMenuForm
    Private iChartCount As Integer = 0
    ''' <summary>
    ''' One array per category; the mouse-down handler indexes these directly with the clicked point
    ''' index, so element order must match the order in which FillChart added the points.
    ''' </summary>
    Private arPlants() As ChartItem
    Private arMinerals() As ChartItem
    Private arAnimals() As ChartItem
    Private arGenealogy() As ChartItem
    ''' <summary>
    ''' Cleared by the close button just before Close, so code elsewhere can tell that the menu has
    ''' been shut down.
    ''' </summary>
    Friend _running As Boolean = True
    Friend _bounds As Drawing.Rectangle
    Private iXFirstChart As Integer = 0
    Private CurrentFont As Font
    Private strCurrentValue As String
    Private xy(1) As String
    Private pntMouseDown As Point
    Private iMouseDownChartIndex As Integer

    Public Sub New()
        InitializeComponent()
        AddHandler Me.Load, AddressOf ChartMenuForm_Load
    End Sub

    ' oChart = Plant, Animal, Mineral, Misc
    ' strTitle = Animal, Plant, etc
    Friend Sub FillChart(ByVal ar() As ChartItem, ByVal oChart As DataVisualization.Charting.Chart, ByVal strTitle As String)
        Dim iStart As Integer
        Dim bFound As Boolean
        Dim clrPoint As Color
        Dim i As Integer, iPoint As Integer
        Dim oFont As Font
        Dim strTip As String
        Dim s As StringFormat
        Dim oArea As DataVisualization.Charting.ChartArea

        ' With no data the chart is emptied rather than filled: titles and series are removed, and
        ' an area is guaranteed so later calls still find ChartAreas(0).
        If IsNothing(ar) Then
            oChart.Titles.Clear()
            If oChart.ChartAreas.Count = 0 Then
                oChart.ChartAreas.Add("Area")
            End If
            oArea = oChart.ChartAreas(0)
            oChart.Series.Clear()
            Exit Sub
        End If

        strTip = ""
        bFound = False

        oFont = New Font("Arial", 9)
        s = New StringFormat
        s.Alignment = StringAlignment.Far

        Dim oSeries As DataVisualization.Charting.Series
        Dim f As Single
        Dim iUpper As Integer
        Dim arPct() As Integer
        Dim arValues() As Single, arPV() As Single
        Dim arLabels() As String
        Dim ex As Exception
        Try
            clrPoint = System.Drawing.Color.Blue
            iStart = ar.GetLength(0)
            oChart.Legends.Clear()
            oChart.Titles.Clear()

            If oChart.ChartAreas.Count = 0 Then
                oChart.ChartAreas.Add("Area")
            End If
            oArea = oChart.ChartAreas(0)
            iUpper = ar.GetUpperBound(0)
            ' Only series 0 is used, and its points are cleared first, so calling FillChart again
            ' replaces the data instead of appending to it.
            If oChart.Series.Count = 0 Then
                oChart.Series.Add("Series")
            End If
            oSeries = oChart.Series(0)
            oSeries.Points.Clear()

            ReDim arValues(iUpper), arPV(iUpper)

            oArea.AxisY.MinorGrid.Enabled = False
            oArea.AxisY.MajorGrid.Interval = 1
            oArea.AxisY.MinorGrid.Interval = 1

            oArea.AxisX.Title = ""

            oArea.AxisX.MinorGrid.Enabled = False
            oArea.AxisX.MajorGrid.Enabled = False
            oArea.AxisX.MajorGrid.Interval = 0
            oArea.AxisX.MinorGrid.Interval = 0

            i = 1 ' for plot def needs to 1 based
            iPoint = 0 'for arrays def needs to 0 based

            oArea.AxisX.Minimum = 0
            ReDim arPct(3)

            ' Points sit at X = 1..n, so the axis runs from 0 to n+1 to leave half a unit of room
            ' on both sides; for example, 5 items give a maximum of 6.
            oArea.AxisX.Maximum = ar.GetLength(0) + 1
            oArea.AxisY.Minimum = 0
            oArea.AxisY.TitleFont = New Font("Verdana", 9)
            oArea.AxisY.Title = ""
            oArea.AxisY.Interval = 0
            oArea.AxisX.Interval = 1
            oArea.AxisX.MajorGrid.Interval = 2
            oArea.AxisX.MinorGrid.Interval = 2
            oArea.AxisX.MajorTickMark.Interval = 1
            oArea.AxisX.MinorTickMark.Interval = 1

            oArea.AxisX.LabelStyle.Font = New Font("Arial Rounded MT Bold", 10)
            oArea.AxisY.MajorTickMark.Enabled = False

            ' Colours repeat every ten items, so item 12 gets 12 Mod 10 = 2, which is Crimson, the
            ' same as item 2.
            Dim clrArray(ar.GetUpperBound(0)) As System.Drawing.Color
            For i = 0 To ar.GetUpperBound(0)
                Select Case (i Mod 10)
                    Case 0
                        clrArray(i) = System.Drawing.Color.Gold
                    Case 1
                        clrArray(i) = System.Drawing.Color.DarkOrange
                    Case 2
                        clrArray(i) = System.Drawing.Color.Crimson
                    Case 3
                        clrArray(i) = System.Drawing.Color.DarkOrchid
                    Case 4
                        clrArray(i) = System.Drawing.Color.Purple
                    Case 5
                        clrArray(i) = System.Drawing.Color.Blue
                    Case 6
                        clrArray(i) = System.Drawing.Color.Salmon
                    Case 7
                        clrArray(i) = System.Drawing.Color.Azure
                    Case 8
                        clrArray(i) = System.Drawing.Color.DarkCyan
                    Case 9
                        clrArray(i) = System.Drawing.Color.Honeydew
                End Select
            Next
            oArea.AxisX.CustomLabels.Clear()
            ' The "Species" chart is bound in one step from parallel label and value arrays
            ' instead of point by point.
            If strTitle = "Species" Then
                oArea.Area3DStyle.Enable3D = False
                oSeries("PieLabelStyle") = "Outside"
                oSeries("PieDrawingStyle") = "Default"
                oSeries("CollectedThreshold") = CStr(5)
                oSeries("CollectedThresholdUsePercent") = CStr(1)
                Dim arData() As Double
                ' Both arrays keep one slot per item even when the value is 0 (its label stays
                ' Nothing), so point i still lines up with ar(i) in the colouring pass below.
                ReDim arData(ar.GetUpperBound(0)), arLabels(ar.GetUpperBound(0))
                For i = 0 To ar.GetUpperBound(0)
                    If bShowAverage Then
                        If Not IsNothing(ar(i).Recs) Then
                            f = ar(i).Avg
                        Else
                            f = 0
                        End If
                    Else
                        If Not IsNothing(ar(i).Recs) Then
                            f = ar(i).Recs.Count
                        Else
                            f = 0
                        End If
                    End If
                    If f > 0 Then
                        arData(i) = f
                        arLabels(i) = ar(i).Label
                    End If
                Next
                oSeries.Points.DataBindXY(arLabels, arData)

                ' A second pass colours and labels only the points with a positive value; the
                ' value is computed again the same way because it was not kept from the first
                ' pass.
                For i = 0 To ar.GetUpperBound(0)
                    If bShowAverage Then
                        If Not IsNothing(ar(i).Recs) Then
                            f = ar(i).Avg
                        Else
                            f = 0
                        End If
                    Else
                        If Not IsNothing(ar(i).Recs) Then
                            f = ar(i).Recs.Count
                        Else
                            f = 0
                        End If
                    End If
                    If f > 0 Then
                        oSeries.Points(i).Color = clrArray(i)
                        ' Each custom label spans half a unit on both sides of its point, so item
                        ' i = 0 at X = 1 is labelled over 0.5 to 1.5.
                        oArea.AxisX.CustomLabels.Add(i + 1 - 0.5, i + 1 + 0.5, ar(i).Label)
                        oSeries.Points(i).Label = ar(i).Label
                    End If
                Next
            Else
                oArea.Area3DStyle.Enable3D = False

                oArea.AxisX.ScrollBar.IsPositionedInside = True
                ' Genealogy opens scrolled to the last eight units and the other charts to the
                ' first eight. With 20 items the maximum is 21, so Genealogy shows 13 to 21.
                If strTitle = "Genealogy" Then
                    oArea.AxisX.ScrollBar.Size = 6
                    oArea.AxisX.ScaleView.Zoom(oArea.AxisX.Maximum - 8, oArea.AxisX.Maximum)
                Else
                    oArea.AxisX.ScrollBar.Size = 10
                    oArea.AxisX.ScaleView.Zoom(0, 8)
                End If
                oArea.AxisX.ScrollBar.ButtonStyle = DataVisualization.Charting.ScrollBarButtonStyles.SmallScroll
                oArea.AxisX.ScrollBar.IsPositionedInside = True
                oArea.AxisX.ScrollBar.BackColor = Color.LightGray
                oArea.AxisX.ScrollBar.ButtonColor = Color.Gray
                oArea.AxisX.ScrollBar.LineColor = Color.Black

                For i = 0 To ar.GetUpperBound(0)
                    ' Same value rule as above: the average, or the record count, and 0 when there
                    ' are no records.
                    If bShowAverage Then
                        If Not IsNothing(ar(i).Recs) Then
                            f = ar(i).Avg
                        Else
                            f = 0
                        End If
                    Else
                        If Not IsNothing(ar(i).Recs) Then
                            f = ar(i).Recs.Count
                        Else
                            f = 0
                        End If
                    End If
                    Select Case strTitle
                        Case "Species"
                            iPoint = oSeries.Points.AddXY(i + 1, f)
                            oSeries.Points.Item(iPoint).Label = ar(i).Label
                        Case "Animal"
                            iPoint = oSeries.Points.AddXY(i + 1, f)
                            oArea.AxisX.CustomLabels.Add(i + 1 - 0.5, i + 1 + 0.5, ar(i).Label)
                        Case "Plants"
                            ' Plants points are added with AddY, so no X is given; f is passed
                            ' twice, giving the point two Y values that both equal f.
                            iPoint = oSeries.Points.AddY(f, f)
                            oArea.AxisX.CustomLabels.Add(i + 1 - 0.5, i + 1 + 0.5, ar(i).Label)
                        Case "Genealogy"
                            iPoint = oSeries.Points.AddXY(i + 1, f)
                            oArea.AxisX.CustomLabels.Add(i + 1 - 0.5, i + 1 + 0.5, ar(i).Label)

                    End Select
                    ' iPoint is the index the Add call returned, so the colour goes to the point
                    ' just added. The colour is indexed by item, matching the Species branch.
                    oSeries.Points.Item(iPoint).Color = clrArray(i)
                Next
            End If
            oSeries.BorderColor = Color.Black

        Catch ex

        End Try
        oFont.Dispose()
        s.Dispose()

    End Sub

    ''' <summary>
    ''' Maps the type case-insensitively ("plant" or "plants", "genealogy" or "gend") to an array
    ''' and opens an EntryViewer modally. "environment" uses the minerals array. An unrecognised
    ''' type leaves ar as Nothing but still opens the viewer. Errors are shown in a message box.
    ''' </summary>
    Public Sub OpenCategory(ByVal strType As String)
        Dim ar() As ChartItem
        Dim f As EntryViewer
        Dim strTitle As String
        Dim ex As SystemException
        Try

            strTitle = ""
            ar = Nothing

            Select Case strType.ToLower
                Case "animal"
                    strTitle = "Animal"
                    ar = arAnimals
                Case "plant", "plants"
                    strTitle = "Plants"
                    ar = arPlants
                Case "environment"
                    strTitle = "Environment"
                    ar = arMinerals
                Case "genealogy", "gend"
                    strTitle = "Genealogy"
                    ar = arGenealogy
            End Select

            f = New EntryViewer
            ' The viewer receives the caller's string unchanged as its key, not the normalised
            ' title.
            f._currentKey = strType
            f._sections = ar
            f.ShowDialog()

        Catch ex
            MessageBox.Show(ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Shared by all four charts; sender is used late-bound as a Chart. Clicks that do not land on
    ''' a data point are ignored.
    ''' </summary>
    Private Sub oChart_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chtAnimal.MouseDown, chtMineral.MouseDown, chtOther.MouseDown, chtPlant.MouseDown
        Dim ht As DataVisualization.Charting.HitTestResult
        ht = sender.HitTest(e.X, e.Y)
        If ht.ChartElementType <> DataVisualization.Charting.ChartElementType.DataPoint Then
            Exit Sub
        End If

        ' The loading form is refreshed so that it paints before the blocking construction of
        ' MainForm2, and it is hidden once the form exists.
        frmLoading.Show()
        frmLoading.Refresh()

        Dim f As MainForm2
        f = New MainForm2
        frmLoading.Hide()
        ' The control name picks the data set, and chtOther is the chart that carries the
        ' genealogy array.
        Select Case sender.Name.ToString
            Case "chtPlant"
                f._groups = arPlants
                f._category = "Plants"
            Case "chtMineral"
                f._groups = arMinerals
                f._category = "Environment"
            Case "chtAnimal"
                f._groups = arAnimals
                f._category = "Animal"
            Case "chtOther"
                f._groups = arGenealogy
                f._category = "Genealogy"
        End Select
        ' PointIndex is used as an index into the array. This works because FillChart adds exactly
        ' one point per item in array order; for example, the third bar gives index 2.
        f._selectedCode = f._groups(ht.PointIndex).Label
        f._groupIndex = ht.PointIndex ' just in case
        f.ShowDialog()
        f.Dispose()

        ' After the modal form closes, the axes are recalculated and the chart is repainted.
        sender.ChartAreas(0).RecalculateAxesScale()
        sender.Invalidate()

    End Sub

    ''' <summary>
    ''' The button's Tag is passed through as the category type, so AddButton's tag has to be a
    ''' value that OpenCategory recognises.
    ''' </summary>
    Private Sub Button_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.OpenCategory(CStr(sender.Tag))
    End Sub

    ''' <summary>
    ''' Sizes the button to its caption measured in its own font plus 40 pixels of padding, 32
    ''' pixels high, and colours it by tag. The "Gend" tag still reaches the genealogy case because
    ''' OpenCategory lowercases it.
    ''' </summary>
    Private Sub AddButton(ByVal chart As System.Windows.Forms.DataVisualization.Charting.Chart, _
        ByVal strCaption As String, ByVal strTag As String)
        Dim btn As New Button()
        btn.Visible = True
        chart.Controls.Add(btn)
        btn.Font = New Font("Arial Rounded MT Bold", 10)
        Using g As Graphics = btn.CreateGraphics()
            btn.SetBounds(0, 0, CInt(g.MeasureString(strCaption, _
                btn.Font).Width + 40), 32)
        End Using

        ' With no anchors the button does not stay pinned to a corner as the chart resizes; the
        ' form's Resize handler puts it back at the top-left.
        btn.Anchor = AnchorStyles.None

        btn.Text = strCaption
        btn.Tag = strTag
        Select Case strTag
            Case "Plants"
                btn.BackColor = Drawing.Color.Green
                btn.ForeColor = Drawing.Color.White
            Case "Environment"
                btn.BackColor = Drawing.Color.Blue
                btn.ForeColor = Drawing.Color.White
            Case "Animal"
                btn.BackColor = Drawing.Color.Red
                btn.ForeColor = Drawing.Color.White
            Case "Gend"
                btn.BackColor = System.Drawing.Color.Gold
                btn.ForeColor = Drawing.Color.Black
        End Select
        AddHandler btn.Click, AddressOf Button_Click
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim f As RemedyForm
        frmLoading.Show()
        frmLoading.Refresh()
        f = New RemedyForm
        ' Each weight is the product of two numeric settings, each defaulting to 1, so with no
        ' settings stored every weight is 1 × 1 = 1.
        PlantWeight = GetSettingNumber("Gatherees", "3GSiteIndexPlants", 1) * GetSettingNumber("Gatherees", "3GPlantRecs", 1)
        EnvtWeight = GetSettingNumber("Gatherees", "3GSiteIndexEnvt", 1) * GetSettingNumber("Gatherees", "3GEnvtRecs", 1)
        AnimalWeight = GetSettingNumber("Gatherees", "3GSiteIndexAnimals", 1) * GetSettingNumber("Gatherees", "3GAnimalRecs", 1)
        ' iGeo is reset to 0 before the remedy dialog opens.
        iGeo = 0
        f.ShowDialog()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim iX As Integer
        iX = iXFirstChart
        _running = False
        Me.Close()
        System.GC.Collect()
    End Sub

    ''' <summary>
    ''' Moves the first child control of each chart, which is where AddButton puts its button, back
    ''' to 0,0 after every resize of the form.
    ''' </summary>
    Private Sub Panel_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Dim ptZero As New Point(0, 0)
        If chtAnimal.Controls.Count > 0 Then
            chtAnimal.Controls.Item(0).Location = ptZero
        End If
        If chtOther.Controls.Count > 0 Then
            chtOther.Controls.Item(0).Location = ptZero
        End If
        If chtPlant.Controls.Count > 0 Then
            chtPlant.Controls.Item(0).Location = ptZero
        End If
        If chtMineral.Controls.Count > 0 Then
            chtMineral.Controls.Item(0).Location = ptZero
        End If
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        ' Launches the help path through the shell only when one is set; an empty path does
        ' nothing.
        If strHelpFile.Length > 0 Then
            System.Diagnostics.Process.Start(strHelpFile)
        End If
    End Sub

End Class
