<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmKingdomDisplay
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim ChartArea1 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea
        Dim Series1 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series
        Dim DataPoint1 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(0.0R, "1,1,1,1")
        Dim DataPoint2 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(2.0R, "2,2,2,2")
        Dim Title1 As System.Windows.Forms.DataVisualization.Charting.Title = New System.Windows.Forms.DataVisualization.Charting.Title
        Dim ChartArea2 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea
        Dim Series2 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series
        Dim DataPoint3 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(1.0R, 1.0R)
        Dim DataPoint4 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(2.0R, 2.0R)
        Dim Title2 As System.Windows.Forms.DataVisualization.Charting.Title = New System.Windows.Forms.DataVisualization.Charting.Title
        Dim ChartArea3 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea
        Dim Series3 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series
        Dim DataPoint5 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(5.0R, "2,7")
        Dim DataPoint6 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(2.0R, "1,2")
        Dim DataPoint7 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(3.0R, "3,2")
        Dim DataPoint8 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(1.0R, "1,3")
        Dim Title3 As System.Windows.Forms.DataVisualization.Charting.Title = New System.Windows.Forms.DataVisualization.Charting.Title
        Dim ChartArea4 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea
        Dim Series4 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series
        Dim Title4 As System.Windows.Forms.DataVisualization.Charting.Title = New System.Windows.Forms.DataVisualization.Charting.Title
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmKingdomDisplay))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.chtOther = New System.Windows.Forms.DataVisualization.Charting.Chart
        Me.chtAnimal = New System.Windows.Forms.DataVisualization.Charting.Chart
        Me.chtPlant = New System.Windows.Forms.DataVisualization.Charting.Chart
        Me.chtMineral = New System.Windows.Forms.DataVisualization.Charting.Chart
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.chtOther, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chtAnimal, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chtPlant, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chtMineral, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.Inset
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Button2, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Button1, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.chtOther, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.chtAnimal, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.chtPlant, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.chtMineral, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(847, 556)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'Button2
        '
        Me.Button2.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.Button2.FlatAppearance.BorderSize = 0
        Me.Button2.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Button2.Image = My.Resources.Resources.back
        Me.Button2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button2.Location = New System.Drawing.Point(5, 507)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(190, 44)
        Me.Button2.TabIndex = 10
        Me.Button2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.Button1.FlatAppearance.BorderSize = 0
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.Location = New System.Drawing.Point(652, 507)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(190, 44)
        Me.Button1.TabIndex = 9
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button1.UseVisualStyleBackColor = True
        '
        'chtOther
        '
        Me.chtOther.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        ChartArea1.Area3DStyle.Enable3D = True
        ChartArea1.Area3DStyle.PointGapDepth = 1
        ChartArea1.Area3DStyle.Rotation = -4
        ChartArea1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        ChartArea1.Name = "ChartArea1"
        ChartArea1.Position.Auto = False
        ChartArea1.Position.Height = 82.0!
        ChartArea1.Position.Width = 94.0!
        ChartArea1.Position.X = 3.0!
        ChartArea1.Position.Y = 13.0!
        Me.chtOther.ChartAreas.Add(ChartArea1)
        Me.chtOther.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chtOther.Location = New System.Drawing.Point(427, 256)
        Me.chtOther.Name = "chtOther"
        Series1.ChartArea = "ChartArea1"
        Series1.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Doughnut
        Series1.CustomProperties = "PyramidMinPointHeight=5, PyramidLabelStyle=Outside, PyramidPointGap=1"
        Series1.EmptyPointStyle.IsValueShownAsLabel = True
        Series1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Series1.IsValueShownAsLabel = True
        Series1.IsVisibleInLegend = False
        Series1.IsXValueIndexed = True
        Series1.Name = "Series1"
        DataPoint1.Label = "Rosa"
        DataPoint2.Label = "Aster"
        Series1.Points.Add(DataPoint1)
        Series1.Points.Add(DataPoint2)
        Series1.YValuesPerPoint = 4
        Series1.YValueType = System.Windows.Forms.DataVisualization.Charting.ChartValueType.Double
        Me.chtOther.Series.Add(Series1)
        Me.chtOther.Size = New System.Drawing.Size(415, 243)
        Me.chtOther.TabIndex = 3
        Me.chtOther.Text = "Chart1"
        Title1.DockedToChartArea = "ChartArea1"
        Title1.Name = "Other Kingdom"
        Title1.Visible = False
        Me.chtOther.Titles.Add(Title1)
        '
        'chtAnimal
        '
        Me.chtAnimal.BackColor = System.Drawing.Color.LightPink
        ChartArea2.AlignmentOrientation = System.Windows.Forms.DataVisualization.Charting.AreaAlignmentOrientations.All
        ChartArea2.Area3DStyle.LightStyle = System.Windows.Forms.DataVisualization.Charting.LightStyle.Realistic
        ChartArea2.AxisX.MajorGrid.Enabled = False
        ChartArea2.AxisY.LabelStyle.Enabled = False
        ChartArea2.AxisY.MajorGrid.Enabled = False
        ChartArea2.AxisY.MajorGrid.Interval = 1.0R
        ChartArea2.AxisY.MajorTickMark.Interval = 1.0R
        ChartArea2.AxisY.MinorGrid.Interval = 1.0R
        ChartArea2.AxisY.MinorTickMark.Interval = 1.0R
        ChartArea2.BackColor = System.Drawing.Color.LightPink
        ChartArea2.Name = "ChartArea1"
        ChartArea2.Position.Auto = False
        ChartArea2.Position.Height = 82.0!
        ChartArea2.Position.Width = 94.0!
        ChartArea2.Position.X = 3.0!
        ChartArea2.Position.Y = 13.0!
        Me.chtAnimal.ChartAreas.Add(ChartArea2)
        Me.chtAnimal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chtAnimal.Location = New System.Drawing.Point(5, 256)
        Me.chtAnimal.Name = "chtAnimal"
        Series2.ChartArea = "ChartArea1"
        Series2.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Bar
        Series2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Series2.Name = "Series2"
        DataPoint3.CustomProperties = "PieLabelStyle=Outside, LabelsRadialLineSize=0"
        DataPoint3.IsValueShownAsLabel = False
        DataPoint3.Label = "Label 1"
        DataPoint3.LabelAngle = 0
        DataPoint3.LabelToolTip = ""
        DataPoint3.MarkerSize = 5
        DataPoint4.CustomProperties = "PieLabelStyle=Outside, LabelsRadialLineSize=0, LabelsHorizontalLineSize=0"
        DataPoint4.IsValueShownAsLabel = True
        DataPoint4.Label = "Label 2"
        Series2.Points.Add(DataPoint3)
        Series2.Points.Add(DataPoint4)
        Me.chtAnimal.Series.Add(Series2)
        Me.chtAnimal.Size = New System.Drawing.Size(414, 243)
        Me.chtAnimal.TabIndex = 2
        Me.chtAnimal.Text = "Chart1"
        Title2.Alignment = System.Drawing.ContentAlignment.MiddleLeft
        Title2.DockedToChartArea = "ChartArea1"
        Title2.Name = "Animal Kingdom"
        Me.chtAnimal.Titles.Add(Title2)
        '
        'chtPlant
        '
        Me.chtPlant.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        ChartArea3.Area3DStyle.Inclination = 15
        ChartArea3.Area3DStyle.LightStyle = System.Windows.Forms.DataVisualization.Charting.LightStyle.Realistic
        ChartArea3.Area3DStyle.Rotation = 15
        ChartArea3.AxisX.IsLabelAutoFit = False
        ChartArea3.AxisX.LabelStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        ChartArea3.AxisX.LabelStyle.IsStaggered = True
        ChartArea3.AxisX.MajorGrid.Enabled = False
        ChartArea3.AxisY.LabelStyle.Enabled = False
        ChartArea3.AxisY.MajorGrid.Enabled = False
        ChartArea3.AxisY.MajorTickMark.Enabled = False
        ChartArea3.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        ChartArea3.Name = "ChartArea1"
        ChartArea3.Position.Auto = False
        ChartArea3.Position.Height = 82.0!
        ChartArea3.Position.Width = 94.0!
        ChartArea3.Position.X = 3.0!
        ChartArea3.Position.Y = 13.0!
        Me.chtPlant.ChartAreas.Add(ChartArea3)
        Me.chtPlant.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chtPlant.Location = New System.Drawing.Point(427, 5)
        Me.chtPlant.Name = "chtPlant"
        Series3.ChartArea = "ChartArea1"
        Series3.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Bubble
        Series3.MarkerStyle = System.Windows.Forms.DataVisualization.Charting.MarkerStyle.Circle
        Series3.Name = "Series1"
        Series3.Points.Add(DataPoint5)
        Series3.Points.Add(DataPoint6)
        Series3.Points.Add(DataPoint7)
        Series3.Points.Add(DataPoint8)
        Series3.YValuesPerPoint = 2
        Me.chtPlant.Series.Add(Series3)
        Me.chtPlant.Size = New System.Drawing.Size(415, 243)
        Me.chtPlant.TabIndex = 1
        Me.chtPlant.Text = "Chart1"
        Title3.Alignment = System.Drawing.ContentAlignment.MiddleLeft
        Title3.DockedToChartArea = "ChartArea1"
        Title3.Name = "Plant Kingdom"
        Me.chtPlant.Titles.Add(Title3)
        '
        'chtMineral
        '
        Me.chtMineral.BackColor = System.Drawing.Color.PaleTurquoise
        ChartArea4.AxisX.IsLabelAutoFit = False
        ChartArea4.AxisX.LabelStyle.IsStaggered = True
        ChartArea4.AxisX.MajorGrid.Enabled = False
        ChartArea4.AxisY.IsLabelAutoFit = False
        ChartArea4.AxisY.LabelStyle.Enabled = False
        ChartArea4.AxisY.LabelStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        ChartArea4.AxisY.MajorGrid.Enabled = False
        ChartArea4.AxisY.MajorTickMark.Enabled = False
        ChartArea4.BackColor = System.Drawing.Color.PaleTurquoise
        ChartArea4.Name = "ChartArea1"
        ChartArea4.Position.Auto = False
        ChartArea4.Position.Height = 80.0!
        ChartArea4.Position.Width = 94.0!
        ChartArea4.Position.X = 3.0!
        ChartArea4.Position.Y = 13.0!
        Me.chtMineral.ChartAreas.Add(ChartArea4)
        Me.chtMineral.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chtMineral.Location = New System.Drawing.Point(5, 5)
        Me.chtMineral.Name = "chtMineral"
        Series4.ChartArea = "ChartArea1"
        Series4.CustomProperties = "DrawingStyle=Wedge"
        Series4.Name = "Series1"
        Me.chtMineral.Series.Add(Series4)
        Me.chtMineral.Size = New System.Drawing.Size(414, 243)
        Me.chtMineral.TabIndex = 0
        Me.chtMineral.Text = "Chart1"
        Title4.Alignment = System.Drawing.ContentAlignment.MiddleLeft
        Title4.DockedToChartArea = "ChartArea1"
        Title4.Name = "Mineral Kingdom"
        Me.chtMineral.Titles.Add(Title4)
        '
        'frmKingdomDisplay
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(847, 556)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmKingdomDisplay"
        Me.Text = "Analysis"
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.chtOther, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chtAnimal, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chtPlant, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chtMineral, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents chtOther As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents chtAnimal As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents chtPlant As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents chtMineral As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
End Class
