' Holds the designer-side half of a Windows Forms window: the control fields, the form's working
' collections, the constructor and disposal. The constructor runs InitializeComponent first, so
' every control field exists before any other code in the class uses it. Control fields are
' declared WithEvents, which lets handlers in the other half of the partial class attach to them
' through Handles clauses. The chart item arrays and most ArrayList fields start as Nothing and
' must be assigned before use, while three lists are created empty along with the form. Dispose
' releases the component container and then always hands off to the base form.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class RemedyForm2
    Inherits System.Windows.Forms.Form

#Region "Controls"

    ''' <summary>
    ''' Because these fields are declared WithEvents, assigning a different control to one moves its
    ''' Handles-bound handlers from the old control to the new one.
    ''' </summary>
    Friend WithEvents _panel2 As System.Windows.Forms.Panel
    Friend WithEvents _panel5 As System.Windows.Forms.Panel
    Friend WithEvents _vScrollBar2 As System.Windows.Forms.VScrollBar
    Friend WithEvents _panel4 As System.Windows.Forms.Panel
    Friend WithEvents _panel6 As System.Windows.Forms.Panel
    Friend WithEvents _vScrollBar3 As System.Windows.Forms.VScrollBar
    Friend WithEvents _vScrollBar1 As System.Windows.Forms.VScrollBar
    Friend WithEvents _panel3 As System.Windows.Forms.Panel
    Friend WithEvents _button4 As System.Windows.Forms.Button
    Friend WithEvents _button3 As System.Windows.Forms.Button
    Friend WithEvents _panel7 As System.Windows.Forms.Panel
    Friend WithEvents _checkBox5 As System.Windows.Forms.CheckBox
    Friend WithEvents _checkBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents _checkBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents _checkBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents _panel1 As System.Windows.Forms.Panel
    Friend WithEvents _checkBox9 As System.Windows.Forms.CheckBox
    Friend WithEvents _numericUpDown10 As System.Windows.Forms.NumericUpDown
    Friend WithEvents _numericUpDown7 As System.Windows.Forms.NumericUpDown
    Friend WithEvents _numericUpDown8 As System.Windows.Forms.NumericUpDown
    Friend WithEvents _numericUpDown9 As System.Windows.Forms.NumericUpDown
    Friend WithEvents _numericUpDown6 As System.Windows.Forms.NumericUpDown
    Friend WithEvents _checkBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents _numericUpDown5 As System.Windows.Forms.NumericUpDown
    Friend WithEvents _numericUpDown4 As System.Windows.Forms.NumericUpDown
    Friend WithEvents _numericUpDown3 As System.Windows.Forms.NumericUpDown
    Friend WithEvents _numericUpDown2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents _numericUpDown1 As System.Windows.Forms.NumericUpDown
    ''' <summary>
    ''' WithEvents lets a handler for this document's PrintPage event be bound with a Handles
    ''' clause.
    ''' </summary>
    Friend WithEvents _printDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents _panel8 As System.Windows.Forms.Panel
    Friend WithEvents _button1 As System.Windows.Forms.Button
    Friend WithEvents _panel9 As System.Windows.Forms.Panel
    Friend WithEvents _button2 As System.Windows.Forms.Button
    Friend WithEvents _leadingRemsPanel As System.Windows.Forms.Panel
    Friend WithEvents _pnlByRemedyFreq2 As System.Windows.Forms.Panel
    Friend WithEvents _tableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents _flpRare As System.Windows.Forms.Panel
    Friend WithEvents _flpInfreq As System.Windows.Forms.Panel
    Friend WithEvents _flpFreq As System.Windows.Forms.Panel
    Friend WithEvents _flpPoly As System.Windows.Forms.Panel
    Friend WithEvents _checkBox6 As System.Windows.Forms.CheckBox
    Friend WithEvents _groupBox1 As System.Windows.Forms.Panel
    Friend WithEvents _radioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents _radioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents _radioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents _vscFreq2 As System.Windows.Forms.VScrollBar
    Friend WithEvents _vscRare2 As System.Windows.Forms.VScrollBar
    Friend WithEvents _vscInfreq2 As System.Windows.Forms.VScrollBar
    Friend WithEvents _vscPoly2 As System.Windows.Forms.VScrollBar
    Friend WithEvents _vscLRems2 As System.Windows.Forms.VScrollBar
    Friend WithEvents _button5 As System.Windows.Forms.Button
    ''' <summary>
    ''' Windows Forms Timer raises Tick on the UI thread, so its handlers can update these controls
    ''' directly.
    ''' </summary>
    Friend WithEvents _timer1 As System.Windows.Forms.Timer
    Friend WithEvents _btnHelp As System.Windows.Forms.Button
    Friend WithEvents _imageList1 As System.Windows.Forms.ImageList

#End Region

#Region "Variables"

    ''' <summary>
    ''' The Integer and Single fields start at zero until code assigns them.
    ''' </summary>
    Private _selectedColorIndex As Integer
    Private _categoryWeight1 As Single
    Private _categoryWeight2 As Single
    Private _categoryWeight3 As Single
    Private _categoryWeight4 As Single

    ''' <summary>
    ''' These lists are declared without New, so they stay Nothing until assigned, and calling Add
    ''' on one before that throws a NullReferenceException.
    ''' </summary>
    Private PrimaryColumn3Items As ArrayList
    Private PrimaryColumn2Items As ArrayList
    Private PrimaryColumn4Items As ArrayList
    Private PrimaryColumn1Items As ArrayList
    Private SecondaryColumn3Items As ArrayList
    Private SecondaryColumn2Items As ArrayList
    Private SecondaryColumn4Items As ArrayList
    Private SecondaryColumn1Items As ArrayList

    Friend Cap As String = TextLookup.a("")
    ''' <summary>
    ''' Friend lets other code in the same assembly read or replace these arrays, and each one stays
    ''' Nothing until it is assigned.
    ''' </summary>
    Friend _rareEntries As AppState.ChartItem()
    Friend _infrequentEntries As AppState.ChartItem()
    Friend _frequentEntries As AppState.ChartItem()
    Friend _polyEntries As AppState.ChartItem()
    Friend _leadingRemEntries As AppState.ChartItem()
    ' new remedial counts arrays
    Private _allEntries As AppState.ChartItem()
    Private _filteredEntries As AppState.ChartItem()
    Private _polyItems As ArrayList
    Private _freqItems As ArrayList
    Private _frequentItems As ArrayList
    Private _polyItems2 As ArrayList
    ''' <summary>
    ''' The index starts at -1, below any valid list index, so it refers to no item until it is set.
    ''' </summary>
    Private _currentIndex As Integer = -1
    ''' <summary>
    ''' Unlike the lists above, these three are created with the form, so they start empty rather
    ''' than Nothing.
    ''' </summary>
    Private _allItems As New ArrayList
    Private _allSlots As New ArrayList
    Private _groupedRemedies As New ArrayList

#End Region

#Region "Constructor"

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub
#End Region

#Region "Designer Code"

    ' Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure MyBase.Dispose still runs if disposing the container
        ' throws.
        Try
            ' Managed components are released only on an explicit Dispose call, and when disposing
            ' is False only the base class cleans up.
            If disposing Then
                ' The container is checked before use because it may never have been created.
                If Not (_components Is Nothing) Then
                    _components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    ' Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

#End Region

End Class
