' Stand-in for System.Windows.Forms.DataVisualization.Charting (the framework's chart control):
' the chart areas, axes, series, points and titles that the Families forms set and read.
Imports System.Collections.ObjectModel

Namespace System.Windows.Forms.DataVisualization.Charting

    Public Enum SeriesChartType
        Bar
        Column
        Bubble
        Doughnut
    End Enum

    Public Enum ChartValueType
        [Auto]
        [Double]
    End Enum

    Public Enum MarkerStyle
        None
        Circle
    End Enum

    Public Enum LightStyle
        None
        Simplistic
        Realistic
    End Enum

    <Flags()> Public Enum AreaAlignmentOrientations
        None = 0
        Vertical = 1
        Horizontal = 2
        All = 3
    End Enum

    Public Enum ScrollBarButtonStyles
        None
        SmallScroll
    End Enum

    ''' <summary>Appearance shared by a series and its points.</summary>
    Public Class DataPointCustomProperties
        Private m_Props As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Public Property Color As Color = Color.Empty
        Public Property Label As String = ""
        Public Property IsValueShownAsLabel As Boolean
        Public Property CustomProperties As String = ""
        Public Property LabelAngle As Integer
        Public Property LabelToolTip As String = ""
        Public Property MarkerSize As Integer = 5
        Public Property MarkerStyle As MarkerStyle
        Public Property BorderColor As Color = Color.Empty
        Public Property BorderWidth As Integer = 1
        Public Property Font As Font

        ''' <summary>
        ''' The indexer and the CustomProperties string are kept apart here, so a value set through
        ''' one never shows in the other; in the library both read and write the same set of custom
        ''' properties.
        ''' </summary>
        Default Public Property Item(ByVal name As String) As String
            Get
                Dim s As String = Nothing
                m_Props.TryGetValue(name, s)
                Return s
            End Get
            Set(ByVal value As String)
                m_Props(name) = value
            End Set
        End Property
    End Class

    Public Class DataPoint
        Inherits DataPointCustomProperties
        Public XValue As Double
        Public YValues() As Double = {0}
        Friend AxisLabel As String = ""

        Public Sub New()
        End Sub

        Public Sub New(ByVal xValue As Double, ByVal yValue As Double)
            Me.XValue = xValue
            YValues = New Double() {yValue}
        End Sub

        ''' <summary>yValues is a comma-separated list, e.g. "2,7".</summary>
        Public Sub New(ByVal xValue As Double, ByVal yValues As String)
            Me.XValue = xValue
            Me.YValues = Array.ConvertAll(yValues.Split(","c), Function(s) Double.Parse(s, Globalization.CultureInfo.InvariantCulture))
        End Sub
    End Class

    Public Class DataPointCollection
        Inherits Collection(Of DataPoint)

        Public Function AddXY(ByVal xValue As Double, ByVal yValue As Double) As Integer
            Add(New DataPoint(xValue, yValue))
            Return Count - 1
        End Function

        ''' <summary>The point takes X = its index + 1; further values (e.g. a bubble size) follow the Y.</summary>
        Public Function AddY(ByVal ParamArray yValue() As Double) As Integer
            Dim p As New DataPoint(Count + 1, 0)
            p.YValues = yValue
            Add(p)
            Return Count - 1
        End Function

        ''' <summary>Replaces the points; X values that are not numbers become axis labels at X = index + 1.</summary>
        Public Sub DataBindXY(ByVal xValue As IEnumerable, ByVal ParamArray yValues() As IEnumerable)
            Clear()
            Dim xs As New List(Of Object)
            For Each o As Object In xValue
                xs.Add(o)
            Next
            Dim i As Integer = 0
            ' Only the first Y source is read, so each point gets one Y value; the library's
            ' DataBindXY fills one Y value per enumerable passed.
            For Each y As Object In yValues(0)
                Dim p As New DataPoint(i + 1, Convert.ToDouble(y))
                If i < xs.Count AndAlso xs(i) IsNot Nothing Then
                    If TypeOf xs(i) Is String Then p.AxisLabel = xs(i) Else p.XValue = Convert.ToDouble(xs(i))
                End If
                Add(p)
                i += 1
            Next
        End Sub
    End Class

    Public Class Series
        Inherits DataPointCustomProperties
        Public Property Name As String = ""
        Public Property ChartArea As String = ""
        Public Property ChartType As SeriesChartType = SeriesChartType.Column
        Public Property EmptyPointStyle As New DataPointCustomProperties
        Public Property IsVisibleInLegend As Boolean = True
        Public Property IsXValueIndexed As Boolean
        Public Property YValuesPerPoint As Integer = 1
        Public Property YValueType As ChartValueType
        Public ReadOnly Property Points As New DataPointCollection

        Public Sub New()
        End Sub

        Public Sub New(ByVal name As String)
            Me.Name = name
        End Sub

        ''' <summary>Where point i sits on the X axis.</summary>
        Friend Function XOf(ByVal i As Integer) As Double
            If IsXValueIndexed Then Return i + 1
            Return Points(i).XValue
        End Function
    End Class

    Public Class SeriesCollection
        Inherits Collection(Of Series)

        Public Overloads Function Add(ByVal name As String) As Series
            Dim s As New Series(name)
            Add(s)
            Return s
        End Function
    End Class

    Public Class Grid
        Public Property Enabled As Boolean = True
        Public Property Interval As Double
    End Class

    Public Class TickMark
        Inherits Grid
    End Class

    Public Class LabelStyle
        Public Property Enabled As Boolean = True
        Public Property Font As Font
        Public Property IsStaggered As Boolean
    End Class

    Public Class CustomLabel
        Public FromPosition, ToPosition As Double
        Public Text As String
    End Class

    Public Class CustomLabelsCollection
        Inherits Collection(Of CustomLabel)

        Public Overloads Function Add(ByVal fromPosition As Double, ByVal toPosition As Double, ByVal text As String) As CustomLabel
            Dim l As New CustomLabel With {.FromPosition = fromPosition, .ToPosition = toPosition, .Text = text}
            Add(l)
            Return l
        End Function
    End Class

    Public Class AxisScrollBar
        Public Property IsPositionedInside As Boolean = True
        Public Property Size As Double = 14
        Public Property ButtonStyle As ScrollBarButtonStyles
        Public Property BackColor As Color = Color.LightGray
        Public Property ButtonColor As Color = Color.Gray
        Public Property LineColor As Color = Color.Black
    End Class

    ''' <summary>The visible part of an axis: NaN size = the whole axis.</summary>
    Public Class AxisScaleView
        Public Property Position As Double = Double.NaN
        Public Property Size As Double = Double.NaN

        Public ReadOnly Property IsZoomed As Boolean
            Get
                Return Not Double.IsNaN(Size)
            End Get
        End Property

        Public Sub Zoom(ByVal viewStart As Double, ByVal viewEnd As Double)
            Position = viewStart
            Size = viewEnd - viewStart
        End Sub
    End Class

    Public Class Axis
        ''' <summary>NaN = taken from the data.</summary>
        Public Property Minimum As Double = Double.NaN
        Public Property Maximum As Double = Double.NaN
        Public Property Interval As Double
        Public Property Title As String = ""
        Public Property TitleFont As Font
        Public Property IsLabelAutoFit As Boolean = True
        Public ReadOnly Property MajorGrid As New Grid
        Public ReadOnly Property MinorGrid As New Grid With {.Enabled = False}
        Public ReadOnly Property MajorTickMark As New TickMark
        Public ReadOnly Property MinorTickMark As New TickMark With {.Enabled = False}
        Public ReadOnly Property LabelStyle As New LabelStyle
        Public ReadOnly Property CustomLabels As New CustomLabelsCollection
        Public ReadOnly Property ScrollBar As New AxisScrollBar
        Public ReadOnly Property ScaleView As New AxisScaleView
    End Class

    Public Class ChartArea3DStyle
        Public Property Enable3D As Boolean
        Public Property PointGapDepth As Integer
        Public Property Rotation As Integer
        Public Property Inclination As Integer
        Public Property LightStyle As LightStyle
    End Class

    ''' <summary>Position and size in percent of the chart; Auto = fill the chart below its titles.</summary>
    Public Class ElementPosition
        Public Property Auto As Boolean = True
        Public Property X As Single
        Public Property Y As Single
        Public Property Width As Single
        Public Property Height As Single
    End Class

    Public Class ChartArea
        Public Property Name As String = ""
        Public Property BackColor As Color = Color.Empty
        Public Property AlignmentOrientation As AreaAlignmentOrientations = AreaAlignmentOrientations.Vertical
        Public ReadOnly Property Area3DStyle As New ChartArea3DStyle
        Public ReadOnly Property Position As New ElementPosition
        Public ReadOnly Property AxisX As New Axis
        Public ReadOnly Property AxisY As New Axis
        Friend Chart As Chart
        ' Axis ranges in use (from RecalculateAxesScale) and the layout of the last pass.
        Friend XMin, XMax, YMin, YMax, ViewMin, ViewMax As Double
        Friend AreaRect, PlotRect, ScrollRect As RectangleF

        Public Sub New()
        End Sub

        Public Sub New(ByVal name As String)
            Me.Name = name
        End Sub

        Friend Function MySeries() As List(Of Series)
            Dim l As New List(Of Series)
            If Chart Is Nothing Then Return l
            For Each s As Series In Chart.Series
                If s.ChartArea = Name OrElse (s.ChartArea = "" AndAlso Chart.ChartAreas.IndexOf(Me) = 0) Then l.Add(s)
            Next
            Return l
        End Function

        ''' <summary>Sets the axis ranges from the explicit Minimum/Maximum or else from the points.</summary>
        Public Sub RecalculateAxesScale()
            ' Only the first Y value of each point is read. The Y range starts at zero unless set,
            ' so negative values fall below the axis, and its top is the largest Y plus a tenth,
            ' rounded up (largest 9 gives 9.9, then 10). The library scales its axes from the
            ' data, negative values included, with its own rounded intervals.
            Dim xLo As Double = Double.MaxValue, xHi As Double = Double.MinValue, yHi As Double = 0
            For Each s As Series In MySeries()
                For i As Integer = 0 To s.Points.Count - 1
                    xLo = Math.Min(xLo, s.XOf(i))
                    xHi = Math.Max(xHi, s.XOf(i))
                    yHi = Math.Max(yHi, s.Points(i).YValues(0))
                Next
            Next
            If xLo > xHi Then xLo = 1 : xHi = 1
            XMin = If(Double.IsNaN(AxisX.Minimum), xLo - 1, AxisX.Minimum)
            XMax = If(Double.IsNaN(AxisX.Maximum), xHi + 1, AxisX.Maximum)
            YMin = If(Double.IsNaN(AxisY.Minimum), 0, AxisY.Minimum)
            YMax = If(Double.IsNaN(AxisY.Maximum), Math.Ceiling(yHi * 1.1), AxisY.Maximum)
            If XMax <= XMin Then XMax = XMin + 1
            If YMax <= YMin Then YMax = YMin + 1
        End Sub
    End Class

    Public Class ChartAreaCollection
        Inherits Collection(Of ChartArea)
        Private ReadOnly m_Chart As Chart

        Friend Sub New(ByVal chart As Chart)
            m_Chart = chart
        End Sub

        Public Overloads Function Add(ByVal name As String) As ChartArea
            Dim a As New ChartArea(name)
            Add(a)
            Return a
        End Function

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As ChartArea)
            item.Chart = m_Chart
            MyBase.InsertItem(index, item)
        End Sub
    End Class

    Public Class Title
        Public Property Text As String = ""
        Public Property Name As String = ""
        Public Property Visible As Boolean = True
        Public Property Font As Font
        Public Property Alignment As ContentAlignment = ContentAlignment.MiddleCenter
        Public Property DockedToChartArea As String = ""
    End Class

    Public Class TitleCollection
        Inherits Collection(Of Title)

        Public Overloads Function Add(ByVal text As String) As Title
            Dim t As New Title With {.Text = text}
            Add(t)
            Return t
        End Function
    End Class

    ''' <summary>
    ''' Empty in this stub, while the library's Legend has properties such as Name and Docking.
    ''' </summary>
    Public Class Legend
    End Class

    Public Class LegendCollection
        Inherits Collection(Of Legend)
    End Class
End Namespace
