' Declares the controls and fields of a Windows Forms window that holds lists, numeric inputs,
' check boxes, scroll bars, a chart, an image list and a print document, together with arrays of
' AppState.ChartItem, margin and axis-scale values, and several ArrayList collections. The
' constructor calls the empty Initialize before InitializeComponent. Dispose releases the designer
' component container only when disposing explicitly, and then always hands off to the base Form.
Partial Public Class RemedyForm
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses bind event procedures to these controls, and rebinds them
    ''' whenever a field is reassigned.
    ''' </summary>
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents PicRemedies As System.Windows.Forms.PictureBox
    Friend WithEvents ListBox2 As System.Windows.Forms.ListBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents NumericUpDown1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown3 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown4 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown5 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents NumericUpDown6 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown7 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown8 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown9 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents NumericUpDown10 As System.Windows.Forms.NumericUpDown
    Friend WithEvents CheckBox9 As System.Windows.Forms.CheckBox
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents VScrollBar1 As System.Windows.Forms.VScrollBar
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents VScrollBar2 As System.Windows.Forms.VScrollBar
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents VScrollBar3 As System.Windows.Forms.VScrollBar
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox5 As System.Windows.Forms.CheckBox
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents pnlPref As System.Windows.Forms.Panel
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Chart1 As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Button5 As System.Windows.Forms.Button

    Dim _ratingColumn As System.Windows.Forms.ColumnHeader

    ''' <summary>
    ''' These arrays have no size here, so each stays Nothing until it is assigned and must be
    ''' checked before indexing.
    ''' </summary>
    Friend _remedySetA() As AppState.ChartItem
    Friend FirstGroup() As AppState.ChartItem
    Friend GroupThreeItems() As AppState.ChartItem
    Friend GroupTwoItems() As AppState.ChartItem
    Friend FourthGroup() As AppState.ChartItem
    Friend _pageIndex As Integer
    ''' <summary>
    ''' Field initializers run right after MyBase.New and before Initialize, so TitleText is set by
    ''' the time the constructor body continues.
    ''' </summary>
    Dim TitleText As String = TextLookup.a("")

    ''' <summary>
    ''' A VB array bound of 1 gives two elements, InfoLines(0) and InfoLines(1).
    ''' </summary>
    Dim InfoLines(1) As String

    Dim _isLoaded As Boolean = True
    Dim _marginLeft As Single
    Dim _marginTop As Single
    Dim _chartWidth As Single
    Dim _chartHeight As Single
    ''' <summary>
    ''' These collections are declared but never created in this class, so calling Add on one before
    ''' a New assignment throws NullReferenceException.
    ''' </summary>
    Dim _redItemsFirst As Collections.ArrayList
    Dim _blueItemsFirst As Collections.ArrayList
    Dim _lastQuarterPrimary As Collections.ArrayList
    Dim _firstQuarterPrimary As Collections.ArrayList
    Dim _redItemsSecond As Collections.ArrayList
    Dim _blueItemsSecond As Collections.ArrayList
    Dim _favoriteItems As Collections.ArrayList
    Dim _exportRows As Collections.ArrayList
    Dim _activeAxis As Integer
    Dim BaseFont As System.Drawing.Font
    Dim _axisScaleX As Single
    Dim _axisScaleY As Single
    Dim _axisScaleZ As Single
    Dim SelectedIndex As Integer
    Dim DisplayMode As Integer

    Dim _remedyCache() As AppState.ChartItem
    Dim UseWeighting As Boolean = True

    Public Sub New()
        MyBase.New()

        ' Initialize runs before InitializeComponent, so every control field is still Nothing
        ' while it executes; code added there must not touch controls.
        Call Initialize()
        Call InitializeComponent()

    End Sub

    ''' <summary>
    ''' Empty, so the constructor's only effective work is InitializeComponent.
    ''' </summary>
    Public Sub Initialize()

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only on an explicit Dispose; when disposing is False
        ' this block is skipped.
        If disposing Then
            ' The guard avoids a NullReferenceException when no component container was ever
            ' created.
            If Not (_components Is Nothing) Then
                _components.Dispose()
            End If
        End If
        ' Runs whether or not disposing is True, so the base Form always releases its own
        ' resources.
        MyBase.Dispose(disposing)
    End Sub

End Class
