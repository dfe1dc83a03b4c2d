<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ChartMenuForm
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ChartMenuForm))
        Dim ChartArea1 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea
        Dim Series1 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series
        Dim DataPoint8 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(0.0!, "One")
        Dim DataPoint9 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(2.0!, "Three")
        Dim Title1 As System.Windows.Forms.DataVisualization.Charting.Title = New System.Windows.Forms.DataVisualization.Charting.Title
        Dim ChartArea2 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea
        Dim Series2 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series
        Dim DataPoint10 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(1.0!, 1.0!)
        Dim DataPoint11 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(2.0!, 2.0!)
        Dim Title2 As System.Windows.Forms.DataVisualization.Charting.Title = New System.Windows.Forms.DataVisualization.Charting.Title
        Dim ChartArea3 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea
        Dim Series3 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series
        Dim DataPoint12 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(5.0!, "Five")
        Dim DataPoint13 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(2.0!, "Two")
        Dim DataPoint14 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(3.0!, "Three")
        Dim DataPoint15 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(1.0!, "One")
        Dim Title3 As System.Windows.Forms.DataVisualization.Charting.Title = New System.Windows.Forms.DataVisualization.Charting.Title
        Dim ChartArea4 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea
        Dim Series4 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series
        Dim Title4 As System.Windows.Forms.DataVisualization.Charting.Title = New System.Windows.Forms.DataVisualization.Charting.Title
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.chtOther = New System.Windows.Forms.DataVisualization.Charting.Chart
        Me.chtAnimal = New System.Windows.Forms.DataVisualization.Charting.Chart
        Me.chtPlant = New System.Windows.Forms.DataVisualization.Charting.Chart
        Me.chtMineral = New System.Windows.Forms.DataVisualization.Charting.Chart
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.btnHelp = New System.Windows.Forms.Button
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
        Me.Button2.Image = My.Resources.Resources.GetBitmapA()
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
        ChartArea1.Name = "Area"
        ChartArea1.Position.Auto = False
        ChartArea1.Position.Height = 82.0!
        ChartArea1.Position.Width = 94.0!
        ChartArea1.Position.X = 3.0!
        ChartArea1.Position.Y = 13.0!
        Me.chtOther.ChartAreas.Add(ChartArea1)
        Me.chtOther.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chtOther.Location = New System.Drawing.Point(427, 256)
        Me.chtOther.Name = "chtOther"
        Series1.ChartArea = "Area"
        Series1.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Doughnut
        Series1.CustomProperties = "LabelStyle=Outside, PieDrawingStyle=Default, CollectedThreshold=5, CollectedThre" & _
            "sholdUsePercent=True"
        Series1.EmptyPointStyle.IsValueShownAsLabel = True
        Series1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Series1.IsValueShownAsLabel = True
        Series1.IsVisibleInLegend = False
        Series1.IsXValueIndexed = True
        Series1.Name = "Series"
        DataPoint8.Label = "Eins"
        DataPoint9.Label = "Sample"
        Series1.Points.Add(DataPoint8)
        Series1.Points.Add(DataPoint9)
        Series1.YValuesPerPoint = 4
        Series1.YValueType = System.Windows.Forms.DataVisualization.Charting.ChartValueType.Double
        Me.chtOther.Series.Add(Series1)
        Me.chtOther.Size = New System.Drawing.Size(415, 243)
        Me.chtOther.TabIndex = 3
        Me.chtOther.Text = "Area"
        Title1.DockedToChartArea = "Area"
        Title1.Name = "Other"
        Title1.Visible = False
        Me.chtOther.Titles.Add(Title1)
        '
        'chtAnimal
        '
        Me.chtAnimal.BackColor = System.Drawing.Color.LightPink
        ChartArea2.AlignmentOrientation = CType((System.Windows.Forms.DataVisualization.Charting.AreaAlignmentOrientations.Horizontal Or System.Windows.Forms.DataVisualization.Charting.AreaAlignmentOrientations.Vertical), System.Windows.Forms.DataVisualization.Charting.AreaAlignmentOrientations)
        ChartArea2.Area3DStyle.LightStyle = System.Windows.Forms.DataVisualization.Charting.LightStyle.Realistic
        ChartArea2.AxisX.MajorGrid.Enabled = False
        ChartArea2.AxisY.LabelStyle.Enabled = False
        ChartArea2.AxisY.MajorGrid.Enabled = False
        ChartArea2.AxisY.MajorGrid.Interval = 1.0R
        ChartArea2.AxisY.MajorTickMark.Interval = 1.0R
        ChartArea2.AxisY.MinorGrid.Interval = 1.0R
        ChartArea2.AxisY.MinorTickMark.Interval = 1.0R
        ChartArea2.BackColor = System.Drawing.Color.LightPink
        ChartArea2.Name = "Area"
        ChartArea2.Position.Auto = False
        ChartArea2.Position.Height = 82.0!
        ChartArea2.Position.Width = 94.0!
        ChartArea2.Position.X = 3.0!
        ChartArea2.Position.Y = 13.0!
        Me.chtAnimal.ChartAreas.Add(ChartArea2)
        Me.chtAnimal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chtAnimal.Location = New System.Drawing.Point(5, 256)
        Me.chtAnimal.Name = "chtAnimal"
        Series2.ChartArea = "Area"
        Series2.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Bar
        Series2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Series2.Name = "Series"
        DataPoint10.CustomProperties = "MarkerStyle=None, MarkerExternalStyle=None, MarkerBorderColor=64, 64, 64, Marke" & _
            "rBorderStyle=NotSet, MarkerBorderWidth=3, MarkerImageTransparentColor=64, 64, 6" & _
            "4, MarkerColor=Blue"
        DataPoint10.IsValueShownAsLabel = False
        DataPoint10.Label = "One"
        DataPoint10.LabelAngle = 0
        DataPoint10.LabelToolTip = ""
        DataPoint10.MarkerSize = 5
        DataPoint11.CustomProperties = "MarkerStyle=None, MarkerExternalStyle=None, MarkerBorderColor=64, 64, 64, Marke" & _
            "rBorderStyle=NotSet, MarkerBorderWidth=3, MarkerImageTransparentColor=64, 64, 6" & _
            "4, MarkerColor=CornflowerBlue"
        DataPoint11.IsValueShownAsLabel = True
        DataPoint11.Label = "Two"
        Series2.Points.Add(DataPoint10)
        Series2.Points.Add(DataPoint11)
        Me.chtAnimal.Series.Add(Series2)
        Me.chtAnimal.Size = New System.Drawing.Size(414, 243)
        Me.chtAnimal.TabIndex = 2
        Me.chtAnimal.Text = "Area"
        Title2.Alignment = System.Drawing.ContentAlignment.MiddleLeft
        Title2.DockedToChartArea = "Area"
        Title2.Name = "Animal"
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
        ChartArea3.Name = "Area"
        ChartArea3.Position.Auto = False
        ChartArea3.Position.Height = 82.0!
        ChartArea3.Position.Width = 94.0!
        ChartArea3.Position.X = 3.0!
        ChartArea3.Position.Y = 13.0!
        Me.chtPlant.ChartAreas.Add(ChartArea3)
        Me.chtPlant.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chtPlant.Location = New System.Drawing.Point(427, 5)
        Me.chtPlant.Name = "chtPlant"
        Series3.ChartArea = "Area"
        Series3.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Bubble
        Series3.MarkerStyle = System.Windows.Forms.DataVisualization.Charting.MarkerStyle.Circle
        Series3.Name = "Series"
        Series3.Points.Add(DataPoint12)
        Series3.Points.Add(DataPoint13)
        Series3.Points.Add(DataPoint14)
        Series3.Points.Add(DataPoint15)
        Series3.YValuesPerPoint = 2
        Me.chtPlant.Series.Add(Series3)
        Me.chtPlant.Size = New System.Drawing.Size(415, 243)
        Me.chtPlant.TabIndex = 1
        Me.chtPlant.Text = "Area"
        Title3.Alignment = System.Drawing.ContentAlignment.MiddleLeft
        Title3.DockedToChartArea = "Area"
        Title3.Name = "Plant"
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
        ChartArea4.Name = "Area"
        ChartArea4.Position.Auto = False
        ChartArea4.Position.Height = 80.0!
        ChartArea4.Position.Width = 94.0!
        ChartArea4.Position.X = 3.0!
        ChartArea4.Position.Y = 13.0!
        Me.chtMineral.ChartAreas.Add(ChartArea4)
        Me.chtMineral.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chtMineral.Location = New System.Drawing.Point(5, 5)
        Me.chtMineral.Name = "chtMineral"
        Series4.ChartArea = "Area"
        Series4.CustomProperties = "LabelStyle=Disabled, PieDrawingStyle=SoftEdge"
        Series4.Name = "Series"
        Me.chtMineral.Series.Add(Series4)
        Me.chtMineral.Size = New System.Drawing.Size(414, 243)
        Me.chtMineral.TabIndex = 0
        Me.chtMineral.Text = "Area"
        Title4.Alignment = System.Drawing.ContentAlignment.MiddleLeft
        Title4.DockedToChartArea = "Area"
        Title4.Name = "Mineral"
        Me.chtMineral.Titles.Add(Title4)
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.White
        Me.ImageList1.Images.SetKeyName(0, "HelpGrobB.bmp")
        '
        'btnHelp
        '
        Me.btnHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHelp.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnHelp.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.btnHelp.FlatAppearance.BorderSize = 0
        Me.btnHelp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnHelp.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnHelp.ForeColor = System.Drawing.Color.White
        Me.btnHelp.ImageIndex = 0
        Me.btnHelp.ImageList = Me.ImageList1
        Me.btnHelp.Location = New System.Drawing.Point(795, 3)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(48, 48)
        Me.btnHelp.TabIndex = 13
        Me.btnHelp.UseVisualStyleBackColor = False
        '
        'ChartMenuForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(847, 556)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Panel"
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
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents btnHelp As System.Windows.Forms.Button
End Class
