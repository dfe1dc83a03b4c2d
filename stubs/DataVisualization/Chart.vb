' Stand-in for System.Windows.Forms.DataVisualization.Charting.Chart (the framework's chart control):
' draws every series as labelled bars, scrolls a zoomed X axis and finds the bar under the mouse.
Imports System.ComponentModel

Namespace System.Windows.Forms.DataVisualization.Charting

    Public Enum ChartElementType
        [Nothing]
        DataPoint
    End Enum

    Public Class HitTestResult
        Public ChartElementType As ChartElementType = ChartElementType.Nothing
        Public PointIndex As Integer = -1
        Public Series As Series
    End Class

    Public Class Chart
        Inherits Control
        Implements ISupportInitialize

        ''' <summary>
        ''' Series with no colour of their own cycle through these five colours in order of their
        ''' index. The framework's Chart instead takes them from its Palette property, which is
        ''' BrightPastel by default.
        ''' </summary>
        Private Shared ReadOnly Palette() As Color = {Color.SteelBlue, Color.Orange, Color.SeaGreen, Color.Firebrick, Color.MediumPurple}
        Public ReadOnly Property ChartAreas As ChartAreaCollection
        Public ReadOnly Property Series As New SeriesCollection
        Public ReadOnly Property Titles As New TitleCollection
        Public ReadOnly Property Legends As New LegendCollection

        Private Structure Bar
            Dim Series As Series
            Dim Index As Integer
            Dim Rect As RectangleF
            Dim Area As ChartArea
        End Structure

        Public Sub New()
            ChartAreas = New ChartAreaCollection(Me)
            SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw, True)
            BackColor = Color.White
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            Invalidate()
        End Sub

        Private Function TitlesHeight() As Single
            Dim h As Single = 0
            For Each t As Title In Titles
                If t.Visible AndAlso t.Text <> "" Then h += (If(t.Font, Font).Height + 2) * t.Text.Split(ControlChars.Lf).Length
            Next
            Return h
        End Function

        ''' <summary>Places each area, its plot and its scroll strip, and returns the bars in view.</summary>
        Private Function PlaceBars() As List(Of Bar)
            Dim bars As New List(Of Bar)
            Dim top As Single = TitlesHeight()
            For Each ca As ChartArea In ChartAreas
                ca.RecalculateAxesScale()
                If ca.Position.Auto Then
                    ca.AreaRect = New RectangleF(0, top, Width, Math.Max(1, Height - top))
                Else
                    ca.AreaRect = New RectangleF(ca.Position.X * Width / 100, Math.Max(top, ca.Position.Y * Height / 100), ca.Position.Width * Width / 100, ca.Position.Height * Height / 100)
                End If
                Dim lblFont As Font = If(ca.AxisX.LabelStyle.Font, Font)
                Dim zoomed As Boolean = ca.AxisX.ScaleView.IsZoomed AndAlso ca.AxisX.ScaleView.Size < ca.XMax - ca.XMin
                Dim sb As Single = If(zoomed, CSng(ca.AxisX.ScrollBar.Size), 0)
                Dim bottom As Single = lblFont.Height * If(ca.AxisX.LabelStyle.IsStaggered, 2, 1) + 8 + sb
                Dim left As Single = If(ca.AxisY.LabelStyle.Enabled, 32, 6)
                Dim r As RectangleF = ca.AreaRect
                ca.PlotRect = RectangleF.FromLTRB(r.Left + left, r.Top + Font.Height + 4, r.Right - 6, r.Bottom - bottom)
                If ca.PlotRect.Height < 1 OrElse ca.PlotRect.Width < 1 Then ca.PlotRect = New RectangleF(r.Location, New SizeF(1, 1))
                ca.ScrollRect = New RectangleF(ca.PlotRect.Left, r.Bottom - sb, ca.PlotRect.Width, sb)
                ca.ViewMin = ca.XMin : ca.ViewMax = ca.XMax
                If zoomed Then
                    Dim size As Double = ca.AxisX.ScaleView.Size
                    ca.ViewMin = Math.Max(ca.XMin, Math.Min(ca.XMax - size, ca.AxisX.ScaleView.Position))
                    ca.ViewMax = ca.ViewMin + size
                End If
                Dim ser As List(Of Series) = ca.MySeries()
                Dim unit As Single = CSng(ca.PlotRect.Width / (ca.ViewMax - ca.ViewMin))
                Dim w As Single = unit * 0.8F / Math.Max(1, ser.Count)
                For k As Integer = 0 To ser.Count - 1
                    For i As Integer = 0 To ser(k).Points.Count - 1
                        Dim x As Double = ser(k).XOf(i)
                        If x < ca.ViewMin OrElse x > ca.ViewMax Then Continue For
                        Dim y As Double = Math.Max(ca.YMin, Math.Min(ca.YMax, ser(k).Points(i).YValues(0)))
                        Dim yTop As Single = YPixel(ca, y), yBase As Single = YPixel(ca, Math.Max(ca.YMin, 0))
                        Dim b As New Bar With {.Series = ser(k), .Index = i, .Area = ca}
                        b.Rect = RectangleF.FromLTRB(XPixel(ca, x) - unit * 0.4F + k * w, Math.Min(yTop, yBase), XPixel(ca, x) - unit * 0.4F + (k + 1) * w, Math.Max(yTop, yBase))
                        bars.Add(b)
                    Next
                Next
            Next
            Return bars
        End Function

        Private Shared Function XPixel(ByVal ca As ChartArea, ByVal x As Double) As Single
            Return CSng(ca.PlotRect.Left + (x - ca.ViewMin) / (ca.ViewMax - ca.ViewMin) * ca.PlotRect.Width)
        End Function

        Private Shared Function YPixel(ByVal ca As ChartArea, ByVal y As Double) As Single
            Return CSng(ca.PlotRect.Bottom - (y - ca.YMin) / (ca.YMax - ca.YMin) * ca.PlotRect.Height)
        End Function

        ''' <summary>The bar under (x, y), or ChartElementType.Nothing with PointIndex -1.</summary>
        Public Function HitTest(ByVal x As Integer, ByVal y As Integer) As HitTestResult
            ' Only DataPoint or Nothing is ever reported here. The framework's Chart also reports
            ' axes, legends, titles, grid lines and the plot area under the mouse.
            Dim res As New HitTestResult
            For Each b As Bar In PlaceBars()
                Dim r As RectangleF = b.Rect
                If r.Height < 4 Then r = RectangleF.FromLTRB(r.Left, r.Bottom - 4, r.Right, r.Bottom)
                If r.Contains(x, y) Then
                    res.ChartElementType = ChartElementType.DataPoint
                    res.PointIndex = b.Index
                    res.Series = b.Series
                End If
            Next
            Return res
        End Function

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g As Graphics = e.Graphics
            Dim bars As List(Of Bar) = PlaceBars()
            Dim top As Single = 0
            For Each t As Title In Titles
                If t.Visible AndAlso t.Text <> "" Then
                    Dim f As Font = If(t.Font, Font)
                    Dim h As Single = (f.Height + 2) * t.Text.Split(ControlChars.Lf).Length
                    Dim sf As New StringFormat With {.Alignment = If(t.Alignment = ContentAlignment.MiddleLeft, StringAlignment.Near, StringAlignment.Center)}
                    g.DrawString(t.Text, f, Brushes.Black, New RectangleF(0, top, Width, h), sf)
                    top += h
                End If
            Next
            ' Legends are never drawn, even when the Legends collection holds items. The
            ' framework's Chart draws each legend it holds.
            For Each ca As ChartArea In ChartAreas
                DrawArea(g, ca)
            Next
            Dim above As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Far}
            ' Every point is drawn as a column whatever chart type its series has. The framework's
            ' Chart draws each series according to its ChartType.
            For Each b As Bar In bars
                Dim p As DataPoint = b.Series.Points(b.Index)
                g.SetClip(b.Area.PlotRect)
                Dim c As Color = If(p.Color.IsEmpty, If(b.Series.Color.IsEmpty, Palette(Series.IndexOf(b.Series) Mod Palette.Length), b.Series.Color), p.Color)
                Using br As New SolidBrush(c)
                    g.FillRectangle(br, b.Rect)
                End Using
                If Not b.Series.BorderColor.IsEmpty AndAlso b.Rect.Height > 0 Then
                    Using pen As New Pen(b.Series.BorderColor, b.Series.BorderWidth)
                        g.DrawRectangle(pen, b.Rect.X, b.Rect.Y, b.Rect.Width, b.Rect.Height)
                    End Using
                End If
                g.ResetClip()
                Dim txt As String = p.Label
                If txt = "" AndAlso (p.IsValueShownAsLabel OrElse b.Series.IsValueShownAsLabel) Then txt = p.YValues(0).ToString("0.##")
                If txt <> "" Then
                    Dim f As Font = If(b.Series.Font, Font)
                    g.DrawString(txt, f, Brushes.Black, New RectangleF(b.Rect.Left - b.Rect.Width, b.Rect.Top - f.Height - 2, b.Rect.Width * 3, f.Height + 2), above)
                End If
            Next
        End Sub

        Private Sub DrawArea(ByVal g As Graphics, ByVal ca As ChartArea)
            Dim p As RectangleF = ca.PlotRect
            If Not ca.BackColor.IsEmpty Then
                Using br As New SolidBrush(ca.BackColor)
                    g.FillRectangle(br, ca.AreaRect)
                End Using
            End If
            ' Y grid and labels: at the axis interval, or a coarser step when that gives too many lines.
            Dim stp As Double = If(ca.AxisY.MajorGrid.Interval > 0, ca.AxisY.MajorGrid.Interval, ca.AxisY.Interval)
            Dim span As Double = ca.YMax - ca.YMin
            If stp <= 0 OrElse span / stp > 10 Then stp = Math.Max(1, Math.Ceiling(span / 5))
            Dim y As Double = ca.YMin
            Do While y <= ca.YMax + 0.000001
                Dim py As Single = YPixel(ca, y)
                If ca.AxisY.MajorGrid.Enabled Then g.DrawLine(Pens.LightGray, p.Left, py, p.Right, py)
                If ca.AxisY.LabelStyle.Enabled Then
                    g.DrawString(y.ToString("0.##"), If(ca.AxisY.LabelStyle.Font, Font), Brushes.Black, New RectangleF(ca.AreaRect.Left, py - Font.Height / 2, p.Left - ca.AreaRect.Left - 2, Font.Height), New StringFormat With {.Alignment = StringAlignment.Far})
                End If
                y += stp
            Loop
            g.DrawLine(Pens.Black, p.Left, p.Top, p.Left, p.Bottom)
            g.DrawLine(Pens.Black, p.Left, p.Bottom, p.Right, p.Bottom)
            ' X labels: the custom labels, else the text of points bound to text.
            Dim lblFont As Font = If(ca.AxisX.LabelStyle.Font, Font)
            Dim unit As Single = CSng(p.Width / (ca.ViewMax - ca.ViewMin))
            Dim labels As New List(Of CustomLabel)(ca.AxisX.CustomLabels)
            If labels.Count = 0 Then
                For Each s As Series In ca.MySeries()
                    For i As Integer = 0 To s.Points.Count - 1
                        If s.Points(i).AxisLabel <> "" Then labels.Add(New CustomLabel With {.FromPosition = s.XOf(i) - 0.5, .ToPosition = s.XOf(i) + 0.5, .Text = s.Points(i).AxisLabel})
                    Next
                Next
            End If
            Dim sf As New StringFormat With {.Alignment = StringAlignment.Center, .Trimming = StringTrimming.EllipsisCharacter, .FormatFlags = StringFormatFlags.NoWrap}
            Dim row As Integer = 0
            For Each l As CustomLabel In labels
                Dim mid As Double = (l.FromPosition + l.ToPosition) / 2
                If mid < ca.ViewMin OrElse mid > ca.ViewMax Then Continue For
                Dim w As Single = CSng((l.ToPosition - l.FromPosition) * unit * If(ca.AxisX.LabelStyle.IsStaggered, 2, 1))
                g.DrawString(l.Text, lblFont, Brushes.Black, New RectangleF(XPixel(ca, mid) - w / 2, p.Bottom + 2 + row * lblFont.Height, w, lblFont.Height), sf)
                If ca.AxisX.LabelStyle.IsStaggered Then row = 1 - row
            Next
            If ca.ScrollRect.Height > 0 Then
                Dim r As RectangleF = ca.ScrollRect
                Using br As New SolidBrush(ca.AxisX.ScrollBar.BackColor)
                    g.FillRectangle(br, r)
                End Using
                Dim range As Double = ca.XMax - ca.XMin
                Dim thumb As New RectangleF(CSng(r.Left + (ca.ViewMin - ca.XMin) / range * r.Width), r.Top, CSng((ca.ViewMax - ca.ViewMin) / range * r.Width), r.Height)
                Using br As New SolidBrush(ca.AxisX.ScrollBar.ButtonColor)
                    g.FillRectangle(br, thumb)
                End Using
                Using pen As New Pen(ca.AxisX.ScrollBar.LineColor)
                    g.DrawRectangle(pen, r.X, r.Y, r.Width, r.Height)
                End Using
            End If
        End Sub

        ''' <summary>A click on a scroll strip pages the view towards the click.</summary>
        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            ' A click can only page the view by one view width. The framework's axis scroll bar
            ' also has arrow buttons and a draggable thumb, and it raises the AxisViewChanging and
            ' AxisViewChanged events, which this stub never does.
            PlaceBars()
            For Each ca As ChartArea In ChartAreas
                If ca.ScrollRect.Height > 0 AndAlso ca.ScrollRect.Contains(e.X, e.Y) Then
                    Dim view As AxisScaleView = ca.AxisX.ScaleView
                    Dim size As Double = ca.ViewMax - ca.ViewMin
                    Dim thumbMid As Single = CSng(ca.ScrollRect.Left + ((ca.ViewMin + ca.ViewMax) / 2 - ca.XMin) / (ca.XMax - ca.XMin) * ca.ScrollRect.Width)
                    view.Position = Math.Max(ca.XMin, Math.Min(ca.XMax - size, ca.ViewMin + If(e.X < thumbMid, -size, size)))
                    Invalidate()
                End If
            Next
            MyBase.OnMouseDown(e)
        End Sub
    End Class
End Namespace
