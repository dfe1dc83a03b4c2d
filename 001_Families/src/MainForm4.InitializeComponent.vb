Imports System.Drawing.Printing
Imports TXTextControl
Imports DevComponents.DotNetBar
Imports System.Threading
Imports System.ComponentModel

Partial Public Class MainForm4
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' ImageList1-3, DotNetBarManager1, MainMenu1, ToolTip1 and Timer1 are built with this
    ''' container, so disposing it disposes them; the other controls go through the Controls
    ''' collection.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
	''' <summary>
	''' Docked Bottom with ListView2; ListView1's 33-pixel strip sits at y 406, directly above
	''' ListView2, which runs from 439 to the 470-pixel client height.
	''' </summary>
	Friend WithEvents ListView1 As System.Windows.Forms.ListView
	''' <summary>
	''' Its 775-pixel width is the client width of 1000 minus TxRulerBar2's 25 on the left and
	''' Panel2's 200 on the right.
	''' </summary>
	Friend WithEvents Panel1 As System.Windows.Forms.Panel
	''' <summary>
	''' Panel1 holds four NumericUpDowns with the same settings and is hidden. Each allows 0 to 10
	''' with two decimals and starts at 1. The Increment bits {5, 0, 0, 131072} set scale 2 in bits
	''' 16-23, so each step is 5 / 100 = 0.05.
	''' </summary>
	Friend WithEvents NumericUpDown4 As System.Windows.Forms.NumericUpDown
	Friend WithEvents NumericUpDown3 As System.Windows.Forms.NumericUpDown
	Friend WithEvents NumericUpDown2 As System.Windows.Forms.NumericUpDown
	''' <summary>
	''' Tab order runs left to right: TabIndex 0 to 3 for NumericUpDown1 to NumericUpDown4, at x 48,
	''' 152, 264 and 384.
	''' </summary>
	Friend WithEvents NumericUpDown1 As System.Windows.Forms.NumericUpDown
	''' <summary>
	''' DotNetBarManager1 draws its images from this list.
	''' </summary>
	Friend WithEvents imageList1 As System.Windows.Forms.ImageList
	''' <summary>
	''' Loaded from the form's resources with five keyed slots; InitializeComponent assigns neither
	''' this list nor ImageList3 to any control.
	''' </summary>
	Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
	''' <summary>
	''' The manager also dispatches F1, Ctrl+C/A/V/X/Z, Del and Ins. Cut, copy and paste are bound
	''' again on mnuEdit and ContextMenu1, so a key change has to be made in all three places.
	''' </summary>
	Friend WithEvents DotNetBarManager1 As DevComponents.DotNetBar.DotNetBarManager
	''' <summary>
	''' DotNetBarManager1 takes all four sites. At design time only the top (27 high) and left (132
	''' wide) have size; the right and bottom start at zero.
	''' </summary>
	Friend WithEvents barBottomDockSite As DevComponents.DotNetBar.DockSite
	Friend WithEvents barLeftDockSite As DevComponents.DotNetBar.DockSite
	Friend WithEvents barRightDockSite As DevComponents.DotNetBar.DockSite
	Friend WithEvents barTopDockSite As DevComponents.DotNetBar.DockSite
	''' <summary>
	''' Each item's Index equals its place in the AddRange array, 0 to 10 here, so adding an item
	''' means renumbering the items after it.
	''' </summary>
	Friend WithEvents mnuFile As System.Windows.Forms.MenuItem
	Friend WithEvents mnuFile_Close As System.Windows.Forms.MenuItem
	Friend WithEvents mnuFile_Save As System.Windows.Forms.MenuItem
	Friend WithEvents mnuFile_SaveAs As System.Windows.Forms.MenuItem
	Friend WithEvents MenuItem15 As System.Windows.Forms.MenuItem
	Friend WithEvents mnuFile_PageSetup As System.Windows.Forms.MenuItem
	Friend WithEvents mnuFile_PrintPreview As System.Windows.Forms.MenuItem
	Friend WithEvents mnuFile_Print As System.Windows.Forms.MenuItem
	Friend WithEvents MenuItem16 As System.Windows.Forms.MenuItem

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm4))
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.NumericUpDown4 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown3 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown2 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown()
        Me.imageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.DotNetBarManager1 = New DevComponents.DotNetBar.DotNetBarManager(Me.components)
        Me.barBottomDockSite = New DevComponents.DotNetBar.DockSite()
        Me.barLeftDockSite = New DevComponents.DotNetBar.DockSite()
        Me.barRightDockSite = New DevComponents.DotNetBar.DockSite()
        Me.barTopDockSite = New DevComponents.DotNetBar.DockSite()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.mnuFile = New System.Windows.Forms.MenuItem()
        Me.mnuFile_New = New System.Windows.Forms.MenuItem()
        Me.mnuFile_Open = New System.Windows.Forms.MenuItem()
        Me.mnuFile_Close = New System.Windows.Forms.MenuItem()
        Me.mnuFile_Save = New System.Windows.Forms.MenuItem()
        Me.mnuFile_SaveAs = New System.Windows.Forms.MenuItem()
        Me.MenuItem15 = New System.Windows.Forms.MenuItem()
        Me.mnuFile_PageSetup = New System.Windows.Forms.MenuItem()
        Me.mnuFile_PrintPreview = New System.Windows.Forms.MenuItem()
        Me.mnuFile_Print = New System.Windows.Forms.MenuItem()
        Me.MenuItem16 = New System.Windows.Forms.MenuItem()
        Me.mnuFile_Exit = New System.Windows.Forms.MenuItem()
        Me.mnuEdit = New System.Windows.Forms.MenuItem()
        Me.mnuEdit_Undo = New System.Windows.Forms.MenuItem()
        Me.mnuEdit_Redo = New System.Windows.Forms.MenuItem()
        Me.MenuItem17 = New System.Windows.Forms.MenuItem()
        Me.mnuEdit_Cut = New System.Windows.Forms.MenuItem()
        Me.mnuEdit_Copy = New System.Windows.Forms.MenuItem()
        Me.mnuEdit_Paste = New System.Windows.Forms.MenuItem()
        Me.MenuItem18 = New System.Windows.Forms.MenuItem()
        Me.mnuEdit_Delete = New System.Windows.Forms.MenuItem()
        Me.mnuEdit_SelectAll = New System.Windows.Forms.MenuItem()
        Me.MenuItem19 = New System.Windows.Forms.MenuItem()
        Me.mnuEdit_Find = New System.Windows.Forms.MenuItem()
        Me.mnuEdit_Replace = New System.Windows.Forms.MenuItem()
        Me.MenuItem20 = New System.Windows.Forms.MenuItem()
        Me.mnuEdit_Hyperlink = New System.Windows.Forms.MenuItem()
        Me.mnuEdit_Target = New System.Windows.Forms.MenuItem()
        Me.mnuView = New System.Windows.Forms.MenuItem()
        Me.mnuView_Normal = New System.Windows.Forms.MenuItem()
        Me.mnuView_PageLayout = New System.Windows.Forms.MenuItem()
        Me.MenuItem21 = New System.Windows.Forms.MenuItem()
        Me.mnuView_HeadersAndFooters = New System.Windows.Forms.MenuItem()
        Me.MenuItem22 = New System.Windows.Forms.MenuItem()
        Me.mnuView_Toolbar = New System.Windows.Forms.MenuItem()
        Me.mnuView_ButtonBar = New System.Windows.Forms.MenuItem()
        Me.mnuView_StatusBar = New System.Windows.Forms.MenuItem()
        Me.mnuView_Ruler = New System.Windows.Forms.MenuItem()
        Me.MenuItem23 = New System.Windows.Forms.MenuItem()
        Me.mnuView_Zoom = New System.Windows.Forms.MenuItem()
        Me.mnuView_Zoom_25 = New System.Windows.Forms.MenuItem()
        Me.mnuView_Zoom_50 = New System.Windows.Forms.MenuItem()
        Me.mnuView_Zoom_75 = New System.Windows.Forms.MenuItem()
        Me.mnuView_Zoom_100 = New System.Windows.Forms.MenuItem()
        Me.mnuView_Zoom_125 = New System.Windows.Forms.MenuItem()
        Me.mnuView_Zoom_150 = New System.Windows.Forms.MenuItem()
        Me.mnuView_Zoom_175 = New System.Windows.Forms.MenuItem()
        Me.mnuView_Zoom_200 = New System.Windows.Forms.MenuItem()
        Me.mnuInsert = New System.Windows.Forms.MenuItem()
        Me.mnuInsert_File = New System.Windows.Forms.MenuItem()
        Me.MenuItem24 = New System.Windows.Forms.MenuItem()
        Me.mnuInsert_Image = New System.Windows.Forms.MenuItem()
        Me.mnuInsert_TextFrame = New System.Windows.Forms.MenuItem()
        Me.MenuItem25 = New System.Windows.Forms.MenuItem()
        Me.mnuInsert_Hyperlink = New System.Windows.Forms.MenuItem()
        Me.mnuInsert_Target = New System.Windows.Forms.MenuItem()
        Me.MenuItem26 = New System.Windows.Forms.MenuItem()
        Me.mnuInsert_PageBreak = New System.Windows.Forms.MenuItem()
        Me.mnuFormat = New System.Windows.Forms.MenuItem()
        Me.mnuFormat_Character = New System.Windows.Forms.MenuItem()
        Me.mnuFormat_Paragraph = New System.Windows.Forms.MenuItem()
        Me.mnuFormat_Tabs = New System.Windows.Forms.MenuItem()
        Me.mnuFormat_BulletsAndNumbering = New System.Windows.Forms.MenuItem()
        Me.mnuFormat_BulletsAndNumbering_Attributes = New System.Windows.Forms.MenuItem()
        Me.mnuFormat_BulletsAndNumbering_IncreaseLevel = New System.Windows.Forms.MenuItem()
        Me.mnuFormat_BulletsAndNumbering_DecreaseLevel = New System.Windows.Forms.MenuItem()
        Me.MenuItem27 = New System.Windows.Forms.MenuItem()
        Me.mnuFormat_BulletsAndNumbering_ArabicNumbers = New System.Windows.Forms.MenuItem()
        Me.mnuFormat_BulletsAndNumbering_CapitalLetters = New System.Windows.Forms.MenuItem()
        Me.mnuFormat_BulletsAndNumbering_Letters = New System.Windows.Forms.MenuItem()
        Me.mnuFormat_BulletsAndNumbering_RomanNumbers = New System.Windows.Forms.MenuItem()
        Me.mnuFormat_BulletsAndNumbering_SmallRomanNumbers = New System.Windows.Forms.MenuItem()
        Me.mnuFormat_BulletsAndNumbering_Bullets = New System.Windows.Forms.MenuItem()
        Me.mnuFormat_Styles = New System.Windows.Forms.MenuItem()
        Me.mnuFormat_HeadersAndFooters = New System.Windows.Forms.MenuItem()
        Me.mnuFormat_Image = New System.Windows.Forms.MenuItem()
        Me.mnuFormat_TextFrame = New System.Windows.Forms.MenuItem()
        Me.mnuFormat_TextFrameMarkerLines = New System.Windows.Forms.MenuItem()
        Me.MenuItem28 = New System.Windows.Forms.MenuItem()
        Me.mnuFormat_TextColor = New System.Windows.Forms.MenuItem()
        Me.mnuFormat_TextBackgroundColor = New System.Windows.Forms.MenuItem()
        Me.mnuFormat_DocumentBackgroundColor = New System.Windows.Forms.MenuItem()
        Me.mnuTable = New System.Windows.Forms.MenuItem()
        Me.mnuTable_Insert = New System.Windows.Forms.MenuItem()
        Me.mnuTable_Insert_Table = New System.Windows.Forms.MenuItem()
        Me.MenuItem29 = New System.Windows.Forms.MenuItem()
        Me.mnuTable_Insert_ColumnToTheLeft = New System.Windows.Forms.MenuItem()
        Me.mnuTable_Insert_ColumnToTheRight = New System.Windows.Forms.MenuItem()
        Me.MenuItem30 = New System.Windows.Forms.MenuItem()
        Me.mnuTable_Insert_RowAbove = New System.Windows.Forms.MenuItem()
        Me.mnuTable_Insert_RowBelow = New System.Windows.Forms.MenuItem()
        Me.mnuTable_Delete = New System.Windows.Forms.MenuItem()
        Me.mnuTable_Delete_Table = New System.Windows.Forms.MenuItem()
        Me.mnuTable_Delete_Column = New System.Windows.Forms.MenuItem()
        Me.mnuTable_Delete_Rows = New System.Windows.Forms.MenuItem()
        Me.mnuTable_Split = New System.Windows.Forms.MenuItem()
        Me.mnuTable_Split_Above = New System.Windows.Forms.MenuItem()
        Me.mnuTable_Split_Below = New System.Windows.Forms.MenuItem()
        Me.mnuTable_Select = New System.Windows.Forms.MenuItem()
        Me.mnuTable_Select_Table = New System.Windows.Forms.MenuItem()
        Me.mnuTable_Select_Row = New System.Windows.Forms.MenuItem()
        Me.mnuTable_Select_Cell = New System.Windows.Forms.MenuItem()
        Me.mnuTable_GridLines = New System.Windows.Forms.MenuItem()
        Me.mnuTable_Properties = New System.Windows.Forms.MenuItem()
        Me.mnuWindow = New System.Windows.Forms.MenuItem()
        Me.mnuWindow_Cascade = New System.Windows.Forms.MenuItem()
        Me.mnuWindow_Tile = New System.Windows.Forms.MenuItem()
        Me.mnuWindow_ArrangeIcons = New System.Windows.Forms.MenuItem()
        Me.mnuHelp = New System.Windows.Forms.MenuItem()
        Me.mnuVision = New System.Windows.Forms.MenuItem()
        Me.mnuSupport = New System.Windows.Forms.MenuItem()
        Me.MenuItem37 = New System.Windows.Forms.MenuItem()
        Me.mnuAbout = New System.Windows.Forms.MenuItem()
        Me.pnlPopUp = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TxRulerBar2 = New TXTextControl.RulerBar()
        Me.TxRulerBar1 = New TXTextControl.RulerBar()
        Me.TxButtonBar1 = New TXTextControl.ButtonBar()
        Me.TextControl1 = New TXTextControl.TextControl()
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu()
        Me.mnuCopy = New System.Windows.Forms.MenuItem()
        Me.mnuCut = New System.Windows.Forms.MenuItem()
        Me.mnuPaste = New System.Windows.Forms.MenuItem()
        Me.mnuExclude = New System.Windows.Forms.MenuItem()
        Me.ListView2 = New System.Windows.Forms.ListView()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.ListBox2 = New System.Windows.Forms.ListBox()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.ImageList3 = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel1.SuspendLayout()
        CType(Me.NumericUpDown4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlPopUp.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'ListView1
        '
        Me.ListView1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ListView1.Location = New System.Drawing.Point(25, 406)
        Me.ListView1.Name = TextLookup.GetText("ᒵᓒᓜᓝᒿᓒᓎᓠᒚ")
        Me.ListView1.Size = New System.Drawing.Size(775, 33)
        Me.ListView1.TabIndex = 4
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.NumericUpDown4)
        Me.Panel1.Controls.Add(Me.NumericUpDown3)
        Me.Panel1.Controls.Add(Me.NumericUpDown2)
        Me.Panel1.Controls.Add(Me.NumericUpDown1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(25, 0)
        Me.Panel1.Name = TextLookup.GetText("ᒹᓊᓗᓎᓕᒚ")
        Me.Panel1.Size = New System.Drawing.Size(775, 20)
        Me.Panel1.TabIndex = 10
        Me.Panel1.Visible = False
        '
        'NumericUpDown4
        '
        Me.NumericUpDown4.DecimalPlaces = 2
        Me.NumericUpDown4.Increment = New Decimal(New Integer() {5, 0, 0, 131072})
        Me.NumericUpDown4.Location = New System.Drawing.Point(384, 0)
        Me.NumericUpDown4.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumericUpDown4.Name = TextLookup.GetText("ᒷᓞᓖᓎᓛᓒᓌᒾᓙᒭᓘᓠᓗᒝ")
        Me.NumericUpDown4.Size = New System.Drawing.Size(64, 20)
        Me.NumericUpDown4.TabIndex = 3
        Me.NumericUpDown4.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'NumericUpDown3
        '
        Me.NumericUpDown3.DecimalPlaces = 2
        Me.NumericUpDown3.Increment = New Decimal(New Integer() {5, 0, 0, 131072})
        Me.NumericUpDown3.Location = New System.Drawing.Point(264, 0)
        Me.NumericUpDown3.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumericUpDown3.Name = TextLookup.GetText("ᒷᓞᓖᓎᓛᓒᓌᒾᓙᒭᓘᓠᓗᒜ")
        Me.NumericUpDown3.Size = New System.Drawing.Size(64, 20)
        Me.NumericUpDown3.TabIndex = 2
        Me.NumericUpDown3.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'NumericUpDown2
        '
        Me.NumericUpDown2.DecimalPlaces = 2
        Me.NumericUpDown2.Increment = New Decimal(New Integer() {5, 0, 0, 131072})
        Me.NumericUpDown2.Location = New System.Drawing.Point(152, 0)
        Me.NumericUpDown2.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumericUpDown2.Name = TextLookup.GetText("ᒷᓞᓖᓎᓛᓒᓌᒾᓙᒭᓘᓠᓗᒛ")
        Me.NumericUpDown2.Size = New System.Drawing.Size(64, 20)
        Me.NumericUpDown2.TabIndex = 1
        Me.NumericUpDown2.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'NumericUpDown1
        '
        Me.NumericUpDown1.DecimalPlaces = 2
        Me.NumericUpDown1.Increment = New Decimal(New Integer() {5, 0, 0, 131072})
        Me.NumericUpDown1.Location = New System.Drawing.Point(48, 0)
        Me.NumericUpDown1.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumericUpDown1.Name = TextLookup.GetText("ᒷᓞᓖᓎᓛᓒᓌᒾᓙᒭᓘᓠᓗᒚ")
        Me.NumericUpDown1.Size = New System.Drawing.Size(64, 20)
        Me.NumericUpDown1.TabIndex = 0
        Me.NumericUpDown1.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'imageList1
        '
        Me.imageList1.ImageStream = CType(resources.GetObject(TextLookup.GetText("ᓒᓖᓊᓐᓎᒵᓒᓜᓝᒚᒗᒲᓖᓊᓐᓎᒼᓝᓛᓎᓊᓖ")), System.Windows.Forms.ImageListStreamer)
        Me.imageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.imageList1.Images.SetKeyName(0, TextLookup.GetText(""))
        Me.imageList1.Images.SetKeyName(1, TextLookup.GetText(""))
        Me.imageList1.Images.SetKeyName(2, TextLookup.GetText(""))
        Me.imageList1.Images.SetKeyName(3, TextLookup.GetText(""))
        Me.imageList1.Images.SetKeyName(4, TextLookup.GetText(""))
        Me.imageList1.Images.SetKeyName(5, TextLookup.GetText(""))
        Me.imageList1.Images.SetKeyName(6, TextLookup.GetText(""))
        Me.imageList1.Images.SetKeyName(7, TextLookup.GetText(""))
        Me.imageList1.Images.SetKeyName(8, TextLookup.GetText(""))
        Me.imageList1.Images.SetKeyName(9, TextLookup.GetText(""))
        Me.imageList1.Images.SetKeyName(10, TextLookup.GetText(""))
        Me.imageList1.Images.SetKeyName(11, TextLookup.GetText(""))
        Me.imageList1.Images.SetKeyName(12, TextLookup.GetText(""))
        Me.imageList1.Images.SetKeyName(13, TextLookup.GetText(""))
        '
        'ImageList2
        '
        Me.ImageList2.ImageStream = CType(resources.GetObject(TextLookup.GetText("ᒲᓖᓊᓐᓎᒵᓒᓜᓝᒛᒗᒲᓖᓊᓐᓎᒼᓝᓛᓎᓊᓖ")), System.Windows.Forms.ImageListStreamer)
        Me.ImageList2.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList2.Images.SetKeyName(0, TextLookup.GetText(""))
        Me.ImageList2.Images.SetKeyName(1, TextLookup.GetText(""))
        Me.ImageList2.Images.SetKeyName(2, TextLookup.GetText(""))
        Me.ImageList2.Images.SetKeyName(3, TextLookup.GetText(""))
        Me.ImageList2.Images.SetKeyName(4, TextLookup.GetText(""))
        '
        'DotNetBarManager1
        '
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.F1)
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlC)
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlA)
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlV)
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlX)
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlZ)
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.Del)
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.Ins)
        Me.DotNetBarManager1.BottomDockSite = Me.barBottomDockSite
        Me.DotNetBarManager1.DefinitionName = TextLookup.GetText("ᒯᓘᓛᓖᒚᒗᒭᓘᓝᒷᓎᓝᒫᓊᓛᒶᓊᓗᓊᓐᓎᓛᒚᒗᓡᓖᓕ")
        Me.DotNetBarManager1.Images = Me.imageList1
        Me.DotNetBarManager1.LeftDockSite = Me.barLeftDockSite
        Me.DotNetBarManager1.ParentForm = Me
        Me.DotNetBarManager1.RightDockSite = Me.barRightDockSite
        Me.DotNetBarManager1.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2003
        Me.DotNetBarManager1.TopDockSite = Me.barTopDockSite
        '
        'barBottomDockSite
        '
        Me.barBottomDockSite.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.barBottomDockSite.BackgroundImageAlpha = CType(255, Byte)
        Me.barBottomDockSite.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.barBottomDockSite.Location = New System.Drawing.Point(25, 406)
        Me.barBottomDockSite.Name = TextLookup.GetText("ᓋᓊᓛᒫᓘᓝᓝᓘᓖᒭᓘᓌᓔᒼᓒᓝᓎ")
        Me.barBottomDockSite.Size = New System.Drawing.Size(775, 0)
        Me.barBottomDockSite.TabIndex = 56
        Me.barBottomDockSite.TabStop = False
        '
        'barLeftDockSite
        '
        Me.barLeftDockSite.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.barLeftDockSite.BackgroundImageAlpha = CType(255, Byte)
        Me.barLeftDockSite.Dock = System.Windows.Forms.DockStyle.Left
        Me.barLeftDockSite.Location = New System.Drawing.Point(25, 100)
        Me.barLeftDockSite.Name = TextLookup.GetText("ᓋᓊᓛᒵᓎᓏᓝᒭᓘᓌᓔᒼᓒᓝᓎ")
        Me.barLeftDockSite.Size = New System.Drawing.Size(132, 306)
        Me.barLeftDockSite.TabIndex = 53
        Me.barLeftDockSite.TabStop = False
        '
        'barRightDockSite
        '
        Me.barRightDockSite.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.barRightDockSite.BackgroundImageAlpha = CType(255, Byte)
        Me.barRightDockSite.Dock = System.Windows.Forms.DockStyle.Right
        Me.barRightDockSite.Location = New System.Drawing.Point(800, 73)
        Me.barRightDockSite.Name = TextLookup.GetText("ᓋᓊᓛᒻᓒᓐᓑᓝᒭᓘᓌᓔᒼᓒᓝᓎ")
        Me.barRightDockSite.Size = New System.Drawing.Size(0, 333)
        Me.barRightDockSite.TabIndex = 54
        Me.barRightDockSite.TabStop = False
        '
        'barTopDockSite
        '
        Me.barTopDockSite.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.barTopDockSite.BackgroundImageAlpha = CType(255, Byte)
        Me.barTopDockSite.Dock = System.Windows.Forms.DockStyle.Top
        Me.barTopDockSite.Location = New System.Drawing.Point(25, 73)
        Me.barTopDockSite.Name = TextLookup.GetText("ᓋᓊᓛᒽᓘᓙᒭᓘᓌᓔᒼᓒᓝᓎ")
        Me.barTopDockSite.Size = New System.Drawing.Size(775, 27)
        Me.barTopDockSite.TabIndex = 55
        Me.barTopDockSite.TabStop = False
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile, Me.mnuEdit, Me.mnuView, Me.mnuInsert, Me.mnuFormat, Me.mnuTable, Me.mnuWindow, Me.mnuHelp})
        '
        'mnuFile
        '
        Me.mnuFile.Index = 0
        Me.mnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile_New, Me.mnuFile_Open, Me.mnuFile_Close, Me.mnuFile_Save, Me.mnuFile_SaveAs, Me.MenuItem15, Me.mnuFile_PageSetup, Me.mnuFile_PrintPreview, Me.mnuFile_Print, Me.MenuItem16, Me.mnuFile_Exit})
        Me.mnuFile.MergeType = System.Windows.Forms.MenuMerge.MergeItems
        Me.mnuFile.Text = TextLookup.GetText("ᒏᒯᓒᓕᓎ")
        Me.mnuFile_New.Index = 0
        Me.mnuFile_New.Text = TextLookup.GetText("ᒏᒷᓎᓠ")
        Me.mnuFile_Open.Index = 1
        Me.mnuFile_Open.Shortcut = System.Windows.Forms.Shortcut.CtrlO
        Me.mnuFile_Open.Text = TextLookup.GetText("ᒏᒸᓙᓎᓗ")
        Me.mnuFile_Close.Index = 2
        Me.mnuFile_Close.Text = TextLookup.GetText("ᒏᒬᓕᓘᓜᓎ")
        Me.mnuFile_Close.Visible = False
        Me.mnuFile_Save.Index = 3
        Me.mnuFile_Save.Shortcut = System.Windows.Forms.Shortcut.CtrlS
        Me.mnuFile_Save.Text = TextLookup.GetText("ᒏᒼᓊᓟᓎᒗᒗᒗ")
        Me.mnuFile_SaveAs.Index = 4
        Me.mnuFile_SaveAs.Text = TextLookup.GetText("ᒼᓊᓟᓎᒉᒏᒪᓜᒗᒗᒗ")
        Me.MenuItem15.Index = 5
        Me.MenuItem15.Text = TextLookup.GetText("ᒖ")
        Me.mnuFile_PageSetup.Index = 6
        Me.mnuFile_PageSetup.Text = TextLookup.GetText("ᒹᓊᓐᓎᒉᒼᓎᒏᓝᓞᓙᒗᒗᒗ")
        Me.mnuFile_PrintPreview.Index = 7
        Me.mnuFile_PrintPreview.Text = TextLookup.GetText("ᒹᓛᓒᓗᓝᒉᒹᓛᓎᒏᓟᓒᓎᓠᒗᒗᒗ")
        Me.mnuFile_Print.Index = 8
        Me.mnuFile_Print.Shortcut = System.Windows.Forms.Shortcut.CtrlP
        Me.mnuFile_Print.Text = TextLookup.GetText("ᒏᒹᓛᓒᓗᓝᒗᒗᒗ")
        Me.MenuItem16.Index = 9
        Me.MenuItem16.Text = TextLookup.GetText("ᒖ")
        Me.mnuFile_Exit.Index = 10
        Me.mnuFile_Exit.Shortcut = System.Windows.Forms.Shortcut.AltF4
        Me.mnuFile_Exit.Text = TextLookup.GetText("ᒮᒏᓡᓒᓝ")
        '
        'mnuEdit
        '
        Me.mnuEdit.Index = 1
        Me.mnuEdit.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuEdit_Undo, Me.mnuEdit_Redo, Me.MenuItem17, Me.mnuEdit_Cut, Me.mnuEdit_Copy, Me.mnuEdit_Paste, Me.MenuItem18, Me.mnuEdit_Delete, Me.mnuEdit_SelectAll, Me.MenuItem19, Me.mnuEdit_Find, Me.mnuEdit_Replace, Me.MenuItem20, Me.mnuEdit_Hyperlink, Me.mnuEdit_Target})
        Me.mnuEdit.Text = TextLookup.GetText("ᒏᒮᓍᓒᓝ")
        Me.mnuEdit_Undo.Index = 0
        Me.mnuEdit_Undo.Shortcut = System.Windows.Forms.Shortcut.CtrlZ
        Me.mnuEdit_Undo.Text = TextLookup.GetText("ᒏᒾᓗᓍᓘ")
        Me.mnuEdit_Redo.Index = 1
        Me.mnuEdit_Redo.Text = TextLookup.GetText("ᒏᒻᓎᓍᓘ")
        Me.MenuItem17.Index = 2
        Me.MenuItem17.Text = TextLookup.GetText("ᒖ")
        Me.mnuEdit_Cut.Index = 3
        Me.mnuEdit_Cut.Shortcut = System.Windows.Forms.Shortcut.CtrlX
        Me.mnuEdit_Cut.Text = TextLookup.GetText("ᒬᓞᒏᓝ")
        Me.mnuEdit_Copy.Index = 4
        Me.mnuEdit_Copy.Shortcut = System.Windows.Forms.Shortcut.CtrlC
        Me.mnuEdit_Copy.Text = TextLookup.GetText("ᒏᒬᓘᓙᓢ")
        Me.mnuEdit_Paste.Index = 5
        Me.mnuEdit_Paste.Shortcut = System.Windows.Forms.Shortcut.CtrlV
        Me.mnuEdit_Paste.Text = TextLookup.GetText("ᒏᒹᓊᓜᓝᓎ")
        Me.MenuItem18.Index = 6
        Me.MenuItem18.Text = TextLookup.GetText("ᒖ")
        Me.mnuEdit_Delete.Index = 7
        Me.mnuEdit_Delete.Shortcut = System.Windows.Forms.Shortcut.Del
        Me.mnuEdit_Delete.Text = TextLookup.GetText("ᒏᒭᓎᓕᓎᓝᓎ")
        Me.mnuEdit_SelectAll.Index = 8
        Me.mnuEdit_SelectAll.Shortcut = System.Windows.Forms.Shortcut.CtrlA
        Me.mnuEdit_SelectAll.Text = TextLookup.GetText("ᒏᒼᓎᓕᓎᓌᓝᒉᒪᓕᓕ")
        Me.MenuItem19.Index = 9
        Me.MenuItem19.Text = TextLookup.GetText("ᒖ")
        Me.mnuEdit_Find.Index = 10
        Me.mnuEdit_Find.Shortcut = System.Windows.Forms.Shortcut.CtrlF
        Me.mnuEdit_Find.Text = TextLookup.GetText("ᒏᒯᓒᓗᓍ")
        Me.mnuEdit_Replace.Index = 11
        Me.mnuEdit_Replace.Shortcut = System.Windows.Forms.Shortcut.CtrlH
        Me.mnuEdit_Replace.Text = TextLookup.GetText("ᒻᓎᓙᒏᓕᓊᓌᓎ")
        Me.MenuItem20.Index = 12
        Me.MenuItem20.Text = TextLookup.GetText("ᒖ")
        Me.mnuEdit_Hyperlink.Index = 13
        Me.mnuEdit_Hyperlink.Text = TextLookup.GetText("ᒱᒏᓢᓙᓎᓛᓕᓒᓗᓔᒗᒗᒗ")
        Me.mnuEdit_Target.Index = 14
        Me.mnuEdit_Target.Text = TextLookup.GetText("ᒽᒏᓊᓛᓐᓎᓝᒗᒗᒗ")
        '
        'mnuView
        '
        Me.mnuView.Index = 2
        Me.mnuView.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuView_Normal, Me.mnuView_PageLayout, Me.MenuItem21, Me.mnuView_HeadersAndFooters, Me.MenuItem22, Me.mnuView_Toolbar, Me.mnuView_ButtonBar, Me.mnuView_StatusBar, Me.mnuView_Ruler, Me.MenuItem23, Me.mnuView_Zoom})
        Me.mnuView.Text = TextLookup.GetText("ᒏᒿᓒᓎᓠ")
        Me.mnuView_Normal.Index = 0
        Me.mnuView_Normal.Text = TextLookup.GetText("ᒏᒷᓘᓛᓖᓊᓕ")
        Me.mnuView_PageLayout.Index = 1
        Me.mnuView_PageLayout.Text = TextLookup.GetText("ᒏᒹᓊᓐᓎᒉᒵᓊᓢᓘᓞᓝ")
        Me.MenuItem21.Index = 2
        Me.MenuItem21.Text = TextLookup.GetText("ᒖ")
        Me.mnuView_HeadersAndFooters.Index = 3
        Me.mnuView_HeadersAndFooters.Text = TextLookup.GetText("ᒏᒱᓎᓊᓍᓎᓛᓜᒉᓊᓗᓍᒉᒯᓘᓘᓝᓎᓛᓜ")
        Me.mnuView_HeadersAndFooters.Visible = False
        Me.MenuItem22.Index = 4
        Me.MenuItem22.Text = TextLookup.GetText("ᒖ")
        Me.MenuItem22.Visible = False
        Me.mnuView_Toolbar.Index = 5
        Me.mnuView_Toolbar.Text = TextLookup.GetText("ᒏᒽᓘᓘᓕᓋᓊᓛ")
        Me.mnuView_ButtonBar.Index = 6
        Me.mnuView_ButtonBar.Text = TextLookup.GetText("ᒏᒫᓞᓝᓝᓘᓗᒉᒫᓊᓛ")
        Me.mnuView_StatusBar.Index = 7
        Me.mnuView_StatusBar.Text = TextLookup.GetText("ᒏᒼᓝᓊᓝᓞᓜᒉᒫᓊᓛ")
        Me.mnuView_StatusBar.Visible = False
        Me.mnuView_Ruler.Index = 8
        Me.mnuView_Ruler.Text = TextLookup.GetText("ᒏᒻᓞᓕᓎᓛ")
        Me.MenuItem23.Index = 9
        Me.MenuItem23.Text = TextLookup.GetText("ᒖ")
        Me.mnuView_Zoom.Index = 10
        Me.mnuView_Zoom.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuView_Zoom_25, Me.mnuView_Zoom_50, Me.mnuView_Zoom_75, Me.mnuView_Zoom_100, Me.mnuView_Zoom_125, Me.mnuView_Zoom_150, Me.mnuView_Zoom_175, Me.mnuView_Zoom_200})
        Me.mnuView_Zoom.Text = TextLookup.GetText("ᒏᓃᓘᓘᓖ")
        Me.mnuView_Zoom_25.Index = 0
        Me.mnuView_Zoom_25.Text = TextLookup.GetText("ᒛᒞᒎ")
        Me.mnuView_Zoom_50.Index = 1
        Me.mnuView_Zoom_50.Text = TextLookup.GetText("ᒞᒙᒎ")
        Me.mnuView_Zoom_75.Index = 2
        Me.mnuView_Zoom_75.Text = TextLookup.GetText("ᒠᒞᒎ")
        Me.mnuView_Zoom_100.Index = 3
        Me.mnuView_Zoom_100.Text = TextLookup.GetText("ᒚᒙᒙᒎ")
        Me.mnuView_Zoom_125.Index = 4
        Me.mnuView_Zoom_125.Text = TextLookup.GetText("ᒚᒛᒞᒎ")
        Me.mnuView_Zoom_150.Index = 5
        Me.mnuView_Zoom_150.Text = TextLookup.GetText("ᒚᒞᒙᒎ")
        Me.mnuView_Zoom_175.Index = 6
        Me.mnuView_Zoom_175.Text = TextLookup.GetText("ᒚᒠᒞᒎ")
        Me.mnuView_Zoom_200.Index = 7
        Me.mnuView_Zoom_200.Text = TextLookup.GetText("ᒛᒙᒙᒎ")
        '
        'mnuInsert
        '
        Me.mnuInsert.Index = 3
        Me.mnuInsert.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuInsert_File, Me.MenuItem24, Me.mnuInsert_Image, Me.mnuInsert_TextFrame, Me.MenuItem25, Me.mnuInsert_Hyperlink, Me.mnuInsert_Target, Me.MenuItem26, Me.mnuInsert_PageBreak})
        Me.mnuInsert.Text = TextLookup.GetText("ᒏᒲᓗᓜᓎᓛᓝ")
        Me.mnuInsert_File.Index = 0
        Me.mnuInsert_File.Text = TextLookup.GetText("ᒏᒯᓒᓕᓎ")
        Me.MenuItem24.Index = 1
        Me.MenuItem24.Text = TextLookup.GetText("ᒖ")
        Me.mnuInsert_Image.Index = 2
        Me.mnuInsert_Image.Text = TextLookup.GetText("ᒏᒲᓖᓊᓐᓎᒗᒗᒗ")
        Me.mnuInsert_TextFrame.Index = 3
        Me.mnuInsert_TextFrame.Text = TextLookup.GetText("ᒽᓎᒏᓡᓝᒉᒯᓛᓊᓖᓎ")
        Me.MenuItem25.Index = 4
        Me.MenuItem25.Text = TextLookup.GetText("ᒖ")
        Me.mnuInsert_Hyperlink.Index = 5
        Me.mnuInsert_Hyperlink.Text = TextLookup.GetText("ᒱᒏᓢᓙᓎᓛᓕᓒᓗᓔᒗᒗᒗ")
        Me.mnuInsert_Target.Index = 6
        Me.mnuInsert_Target.Text = TextLookup.GetText("ᒏᒽᓊᓛᓐᓎᓝᒗᒗᒗ")
        Me.MenuItem26.Index = 7
        Me.MenuItem26.Text = TextLookup.GetText("ᒖ")
        Me.mnuInsert_PageBreak.Index = 8
        Me.mnuInsert_PageBreak.Text = TextLookup.GetText("ᒏᒹᓊᓐᓎᒉᒫᓛᓎᓊᓔ")
        '
        'mnuFormat
        '
        Me.mnuFormat.Index = 4
        Me.mnuFormat.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFormat_Character, Me.mnuFormat_Paragraph, Me.mnuFormat_Tabs, Me.mnuFormat_BulletsAndNumbering, Me.mnuFormat_Styles, Me.mnuFormat_HeadersAndFooters, Me.mnuFormat_Image, Me.mnuFormat_TextFrame, Me.mnuFormat_TextFrameMarkerLines, Me.MenuItem28, Me.mnuFormat_TextColor, Me.mnuFormat_TextBackgroundColor, Me.mnuFormat_DocumentBackgroundColor})
        Me.mnuFormat.Text = TextLookup.GetText("ᒯᓘᓛᒏᓖᓊᓝ")
        Me.mnuFormat_Character.Index = 0
        Me.mnuFormat_Character.Text = TextLookup.GetText("ᒏᒬᓑᓊᓛᓊᓌᓝᓎᓛᒗᒗᒗ")
        Me.mnuFormat_Paragraph.Index = 1
        Me.mnuFormat_Paragraph.Text = TextLookup.GetText("ᒏᒹᓊᓛᓊᓐᓛᓊᓙᓑᒗᒗᒗ")
        Me.mnuFormat_Tabs.Index = 2
        Me.mnuFormat_Tabs.Text = TextLookup.GetText("ᒏᒽᓊᓋᓜᒗᒗᒗ")
        Me.mnuFormat_BulletsAndNumbering.Index = 3
        Me.mnuFormat_BulletsAndNumbering.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFormat_BulletsAndNumbering_Attributes, Me.mnuFormat_BulletsAndNumbering_IncreaseLevel, Me.mnuFormat_BulletsAndNumbering_DecreaseLevel, Me.MenuItem27, Me.mnuFormat_BulletsAndNumbering_ArabicNumbers, Me.mnuFormat_BulletsAndNumbering_CapitalLetters, Me.mnuFormat_BulletsAndNumbering_Letters, Me.mnuFormat_BulletsAndNumbering_RomanNumbers, Me.mnuFormat_BulletsAndNumbering_SmallRomanNumbers, Me.mnuFormat_BulletsAndNumbering_Bullets})
        Me.mnuFormat_BulletsAndNumbering.Text = TextLookup.GetText("ᒫᓞᓕᓕᓎᓝᓜᒉᓊᓗᓍᒉᒏᒷᓞᓖᓋᓎᓛᓒᓗᓐ")
        Me.mnuFormat_BulletsAndNumbering_Attributes.Index = 0
        Me.mnuFormat_BulletsAndNumbering_Attributes.Text = TextLookup.GetText("ᒏᒪᓝᓝᓛᓒᓋᓞᓝᓎᓜᒗᒗᒗ")
        Me.mnuFormat_BulletsAndNumbering_IncreaseLevel.Index = 1
        Me.mnuFormat_BulletsAndNumbering_IncreaseLevel.Text = TextLookup.GetText("ᒏᒲᓗᓌᓛᓎᓊᓜᓎᒉᒵᓎᓟᓎᓕ")
        Me.mnuFormat_BulletsAndNumbering_DecreaseLevel.Index = 2
        Me.mnuFormat_BulletsAndNumbering_DecreaseLevel.Text = TextLookup.GetText("ᒏᒭᓎᓌᓛᓎᓊᓜᓎᒉᓕᓎᓟᓎᓕ")
        Me.MenuItem27.Index = 3
        Me.MenuItem27.Text = TextLookup.GetText("ᒖ")
        Me.mnuFormat_BulletsAndNumbering_ArabicNumbers.Index = 4
        Me.mnuFormat_BulletsAndNumbering_ArabicNumbers.Text = TextLookup.GetText("ᒏᒚᒕᒉᒛᒕᒉᒜ")
        Me.mnuFormat_BulletsAndNumbering_CapitalLetters.Index = 5
        Me.mnuFormat_BulletsAndNumbering_CapitalLetters.Text = TextLookup.GetText("ᒪᒕᒉᒏᒫᒕᒉᒬ")
        Me.mnuFormat_BulletsAndNumbering_Letters.Index = 6
        Me.mnuFormat_BulletsAndNumbering_Letters.Text = TextLookup.GetText("ᓊᒕᒉᓋᒕᒉᒏᓌ")
        Me.mnuFormat_BulletsAndNumbering_RomanNumbers.Index = 7
        Me.mnuFormat_BulletsAndNumbering_RomanNumbers.Text = TextLookup.GetText("ᒏᒲᒕᒉᒲᒲᒕᒉᒲᒲᒲᒕᒉᒲᒿ")
        Me.mnuFormat_BulletsAndNumbering_SmallRomanNumbers.Index = 8
        Me.mnuFormat_BulletsAndNumbering_SmallRomanNumbers.Text = TextLookup.GetText("ᓒᒕᒉᓒᓒᒕᒉᓒᓒᓒᒕᒉᓒᒏᓟ")
        Me.mnuFormat_BulletsAndNumbering_Bullets.Index = 9
        Me.mnuFormat_BulletsAndNumbering_Bullets.Text = TextLookup.GetText("ᒫᒏᓞᓕᓕᓎᓝᓜ")
        Me.mnuFormat_Styles.Index = 4
        Me.mnuFormat_Styles.Text = TextLookup.GetText("ᒏᒼᓝᓢᓕᓎᓜᒗᒗᒗ")
        Me.mnuFormat_HeadersAndFooters.Index = 5
        Me.mnuFormat_HeadersAndFooters.Text = TextLookup.GetText("ᒏᒱᓎᓊᓍᓎᓛᓜᒉᓊᓗᓍᒉᒯᓘᓘᓝᓎᓛᓜᒗᒗᒗ")
        Me.mnuFormat_HeadersAndFooters.Visible = False
        Me.mnuFormat_Image.Index = 6
        Me.mnuFormat_Image.Text = TextLookup.GetText("ᒏᒲᓖᓊᓐᓎᒗᒗᒗ")
        Me.mnuFormat_TextFrame.Index = 7
        Me.mnuFormat_TextFrame.Text = TextLookup.GetText("ᒽᓎᒏᓡᓝᒉᒯᓛᓊᓖᓎᒗᒗᒗ")
        Me.mnuFormat_TextFrameMarkerLines.Checked = True
        Me.mnuFormat_TextFrameMarkerLines.Index = 8
        Me.mnuFormat_TextFrameMarkerLines.Text = TextLookup.GetText("ᒽᓎᓡᓝᒉᒯᓛᓊᓖᓎᒉᒏᒶᓊᓛᓔᓎᓛᒉᒵᓒᓗᓎᓜ")
        Me.MenuItem28.Index = 9
        Me.MenuItem28.Text = TextLookup.GetText("ᒖ")
        Me.mnuFormat_TextColor.Index = 10
        Me.mnuFormat_TextColor.Text = TextLookup.GetText("ᒽᒏᓎᓡᓝᒉᒬᓘᓕᓘᓛᒗᒗᒗ")
        Me.mnuFormat_TextBackgroundColor.Index = 11
        Me.mnuFormat_TextBackgroundColor.Text = TextLookup.GetText("ᒽᓎᓡᓝᒉᒫᒏᓊᓌᓔᓐᓛᓘᓞᓗᓍᒉᒬᓘᓕᓘᓛᒗᒗᒗ")
        Me.mnuFormat_DocumentBackgroundColor.Index = 12
        Me.mnuFormat_DocumentBackgroundColor.Text = TextLookup.GetText("ᒭᓘᓌᓞᓖᓎᓗᓝᒉᒏᒫᓊᓌᓔᓐᓛᓘᓞᓘᓗᓍᒉᒬᓘᓕᓘᓛᒗᒗᒗ")
        '
        'mnuTable
        '
        Me.mnuTable.Index = 5
        Me.mnuTable.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuTable_Insert, Me.mnuTable_Delete, Me.mnuTable_Split, Me.mnuTable_Select, Me.mnuTable_GridLines, Me.mnuTable_Properties})
        Me.mnuTable.Text = TextLookup.GetText("ᒏᒽᓊᓋᓕᓎ")
        Me.mnuTable_Insert.Index = 0
        Me.mnuTable_Insert.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuTable_Insert_Table, Me.MenuItem29, Me.mnuTable_Insert_ColumnToTheLeft, Me.mnuTable_Insert_ColumnToTheRight, Me.MenuItem30, Me.mnuTable_Insert_RowAbove, Me.mnuTable_Insert_RowBelow})
        Me.mnuTable_Insert.Text = TextLookup.GetText("ᒏᒲᓗᓜᓎᓛᓝ")
        Me.mnuTable_Insert_Table.Index = 0
        Me.mnuTable_Insert_Table.Text = TextLookup.GetText("ᒏᒽᓊᓋᓕᓎᒗᒗᒗ")
        Me.MenuItem29.Index = 1
        Me.MenuItem29.Text = TextLookup.GetText("ᒖ")
        Me.mnuTable_Insert_ColumnToTheLeft.Index = 2
        Me.mnuTable_Insert_ColumnToTheLeft.Text = TextLookup.GetText("ᒬᓘᓕᓞᓖᓗᒉᓝᓘᒉᓝᓑᓎᒉᒏᒵᓎᓏᓝ")
        Me.mnuTable_Insert_ColumnToTheRight.Index = 3
        Me.mnuTable_Insert_ColumnToTheRight.Text = TextLookup.GetText("ᒬᓘᓕᓞᓖᓗᒉᓝᓘᒉᓝᓑᓎᒉᒏᒻᓒᓐᓑᓝ")
        Me.MenuItem30.Index = 4
        Me.MenuItem30.Text = TextLookup.GetText("ᒖ")
        Me.mnuTable_Insert_RowAbove.Index = 5
        Me.mnuTable_Insert_RowAbove.Text = TextLookup.GetText("ᒻᓘᓠᒉᒏᒪᓋᓘᓟᓎ")
        Me.mnuTable_Insert_RowBelow.Index = 6
        Me.mnuTable_Insert_RowBelow.Text = TextLookup.GetText("ᒻᓘᓠᒉᒏᒫᓎᓕᓘᓠ")
        Me.mnuTable_Delete.Index = 1
        Me.mnuTable_Delete.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuTable_Delete_Table, Me.mnuTable_Delete_Column, Me.mnuTable_Delete_Rows})
        Me.mnuTable_Delete.Text = TextLookup.GetText("ᒏᒭᓎᓕᓎᓝᓎ")
        Me.mnuTable_Delete_Table.Index = 0
        Me.mnuTable_Delete_Table.Text = TextLookup.GetText("ᒽᓊᓋᓕᓎ")
        Me.mnuTable_Delete_Column.Index = 1
        Me.mnuTable_Delete_Column.Text = TextLookup.GetText("ᒏᒬᓘᓕᓞᓖᓗ")
        Me.mnuTable_Delete_Rows.Index = 2
        Me.mnuTable_Delete_Rows.Text = TextLookup.GetText("ᒏᒻᓘᓠᓜ")
        Me.mnuTable_Split.Index = 2
        Me.mnuTable_Split.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuTable_Split_Above, Me.mnuTable_Split_Below})
        Me.mnuTable_Split.Text = TextLookup.GetText("ᒏᒼᓙᓕᓒᓝ")
        Me.mnuTable_Split_Above.Index = 0
        Me.mnuTable_Split_Above.Text = TextLookup.GetText("ᒏᒪᓋᓘᓟᓎ")
        Me.mnuTable_Split_Below.Index = 1
        Me.mnuTable_Split_Below.Text = TextLookup.GetText("ᒏᒫᓎᓕᓘᓠ")
        Me.mnuTable_Select.Index = 3
        Me.mnuTable_Select.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuTable_Select_Table, Me.mnuTable_Select_Row, Me.mnuTable_Select_Cell})
        Me.mnuTable_Select.Text = TextLookup.GetText("ᒼᒏᓎᓕᓎᓌᓝ")
        Me.mnuTable_Select_Table.Index = 0
        Me.mnuTable_Select_Table.Text = TextLookup.GetText("ᒏᒽᓊᓋᓕᓎ")
        Me.mnuTable_Select_Row.Index = 1
        Me.mnuTable_Select_Row.Text = TextLookup.GetText("ᒏᒻᓘᓠ")
        Me.mnuTable_Select_Cell.Index = 2
        Me.mnuTable_Select_Cell.Text = TextLookup.GetText("ᒏᒬᓎᓕᓕ")
        Me.mnuTable_GridLines.Index = 4
        Me.mnuTable_GridLines.Text = TextLookup.GetText("ᒏᒰᓛᓒᓍᒉᒵᓒᓗᓎᓜ")
        Me.mnuTable_Properties.Index = 5
        Me.mnuTable_Properties.Text = TextLookup.GetText("ᒏᒹᓛᓘᓙᓎᓛᓝᓒᓎᓜᒗᒗᒗ")
        '
        'mnuWindow
        '
        Me.mnuWindow.Index = 6
        Me.mnuWindow.MdiList = True
        Me.mnuWindow.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuWindow_Cascade, Me.mnuWindow_Tile, Me.mnuWindow_ArrangeIcons})
        Me.mnuWindow.Text = TextLookup.GetText("ᒏᓀᓒᓗᓍᓘᓠ")
        Me.mnuWindow.Visible = False
        Me.mnuWindow_Cascade.Index = 0
        Me.mnuWindow_Cascade.Text = TextLookup.GetText("ᒏᒬᓊᓜᓌᓊᓍᓎ")
        Me.mnuWindow_Tile.Index = 1
        Me.mnuWindow_Tile.Text = TextLookup.GetText("ᒏᒽᓒᓕᓎ")
        Me.mnuWindow_ArrangeIcons.Index = 2
        Me.mnuWindow_ArrangeIcons.Text = TextLookup.GetText("ᒏᒪᓛᓛᓊᓗᓐᓎᒉᒲᓌᓘᓗᓜ")
        '
        'mnuHelp
        '
        Me.mnuHelp.Index = 7
        Me.mnuHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuVision, Me.mnuSupport, Me.MenuItem37, Me.mnuAbout})
        Me.mnuHelp.Text = TextLookup.GetText("ᒏᒱᓎᓕᓙ")
        Me.mnuVision.Index = 0
        Me.mnuVision.Text = TextLookup.GetText("ᒵᓎᓊᓛᓗᒉᓊᓋᓘᓞᓝᒉᒲᒼᒲᒼᒉᒿᓒᓜᓒᓘᓗ")
        Me.mnuVision.Visible = False
        Me.mnuSupport.Index = 1
        Me.mnuSupport.Text = TextLookup.GetText("ᒼᓞᓙᓙᓘᓛᓝ")
        Me.MenuItem37.Index = 2
        Me.MenuItem37.Text = TextLookup.GetText("ᒖ")
        Me.mnuAbout.Index = 3
        Me.mnuAbout.Text = TextLookup.GetText("ᒪᓋᓘᓞᓝᒉ")
        '
        'pnlPopUp
        '
        Me.pnlPopUp.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlPopUp.Controls.Add(Me.Label1)
        Me.pnlPopUp.Controls.Add(Me.ProgressBar1)
        Me.pnlPopUp.Location = New System.Drawing.Point(288, 152)
        Me.pnlPopUp.Name = TextLookup.GetText("ᓙᓗᓕᒹᓘᓙᒾᓙ")
        Me.pnlPopUp.Size = New System.Drawing.Size(200, 48)
        Me.pnlPopUp.TabIndex = 59
        Me.pnlPopUp.Visible = False
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = TextLookup.GetText("ᒵᓊᓋᓎᓕᒚ")
        Me.Label1.Size = New System.Drawing.Size(198, 38)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = TextLookup.GetText("ᒪᓗᓊᓕᓢᓣᓒᓗᓐᒕᒉᓙᓕᓎᓊᓜᓎᒉᓠᓊᓒᓝᒉᒗᒗᒗ")
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ProgressBar1.Location = New System.Drawing.Point(0, 38)
        Me.ProgressBar1.Name = TextLookup.GetText("ᒹᓛᓘᓐᓛᓎᓜᓜᒫᓊᓛᒚ")
        Me.ProgressBar1.Size = New System.Drawing.Size(198, 8)
        Me.ProgressBar1.Step = 1
        Me.ProgressBar1.TabIndex = 10
        '
        'TxRulerBar2
        '
        Me.TxRulerBar2.Alignment = TXTextControl.RulerBarAlignment.Left
        Me.TxRulerBar2.Dock = System.Windows.Forms.DockStyle.Left
        Me.TxRulerBar2.Location = New System.Drawing.Point(0, 0)
        Me.TxRulerBar2.Name = TextLookup.GetText("ᒽᓡᒻᓞᓕᓎᓛᒫᓊᓛᒛ")
        Me.TxRulerBar2.Size = New System.Drawing.Size(25, 470)
        Me.TxRulerBar2.TabIndex = 63
        Me.TxRulerBar2.Text = TextLookup.GetText("ᒻᓞᓕᓎᓛᒫᓊᓛᒛ")
        '
        'TxRulerBar1
        '
        Me.TxRulerBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.TxRulerBar1.Location = New System.Drawing.Point(25, 48)
        Me.TxRulerBar1.Name = TextLookup.GetText("ᒽᓡᒻᓞᓕᓎᓛᒫᓊᓛᒚ")
        Me.TxRulerBar1.Size = New System.Drawing.Size(775, 25)
        Me.TxRulerBar1.TabIndex = 62
        Me.TxRulerBar1.TabStop = False
        '
        'TxButtonBar1
        '
        Me.TxButtonBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.TxButtonBar1.Location = New System.Drawing.Point(25, 20)
        Me.TxButtonBar1.Name = TextLookup.GetText("ᒽᓡᒫᓞᓝᓝᓘᓗᒫᓊᓛᒚ")
        Me.TxButtonBar1.Size = New System.Drawing.Size(775, 28)
        Me.TxButtonBar1.TabIndex = 61
        Me.TxButtonBar1.TabStop = False
        '
        'TextControl1
        '
        Me.TextControl1.AllowDrop = True
        Me.TextControl1.ContextMenu = Me.ContextMenu1
        Me.TextControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextControl1.Font = New System.Drawing.Font(TextLookup.GetText("ᒪᓛᓒᓊᓕ"), 12.0!)
        Me.TextControl1.Location = New System.Drawing.Point(25, 73)
        Me.TextControl1.Name = TextLookup.GetText("ᒽᓎᓡᓝᒬᓘᓗᓝᓛᓘᓕᒚ")
        Me.TextControl1.PageMargins.Bottom = 79
        Me.TextControl1.PageMargins.Left = 79
        Me.TextControl1.PageMargins.Right = 79
        Me.TextControl1.PageMargins.Top = 79
        Me.TextControl1.Size = New System.Drawing.Size(775, 333)
        Me.TextControl1.TabIndex = 64
        '
        'ContextMenu1
        '
        Me.ContextMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuCopy, Me.mnuCut, Me.mnuPaste, Me.mnuExclude})
        Me.mnuCopy.Index = 0
        Me.mnuCopy.Shortcut = System.Windows.Forms.Shortcut.CtrlC
        Me.mnuCopy.Text = TextLookup.GetText("ᒬᓘᓙᓢ")
        Me.mnuCut.Index = 1
        Me.mnuCut.Shortcut = System.Windows.Forms.Shortcut.CtrlX
        Me.mnuCut.Text = TextLookup.GetText("ᒬᓞᓝ")
        Me.mnuPaste.Index = 2
        Me.mnuPaste.Shortcut = System.Windows.Forms.Shortcut.CtrlV
        Me.mnuPaste.Text = TextLookup.GetText("ᒹᓊᓜᓝᓎ")
        Me.mnuExclude.Index = 3
        Me.mnuExclude.Shortcut = System.Windows.Forms.Shortcut.CtrlY
        Me.mnuExclude.Text = TextLookup.GetText("ᒮᓡᓌᓕᓞᓍᓎ")
        Me.mnuExclude.Visible = False
        '
        'ListView2
        '
        Me.ListView2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ListView2.Location = New System.Drawing.Point(25, 439)
        Me.ListView2.Name = TextLookup.GetText("ᒵᓒᓜᓝᒿᓒᓎᓠᒛ")
        Me.ListView2.Size = New System.Drawing.Size(775, 31)
        Me.ListView2.TabIndex = 65
        Me.ListView2.UseCompatibleStateImageBehavior = False
        Me.ListView2.View = System.Windows.Forms.View.Details
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.FromArgb(239, 237, 223)
        Me.Panel2.Controls.Add(Me.Panel3)
        Me.Panel2.Controls.Add(Me.ListBox1)
        Me.Panel2.Controls.Add(Me.TextBox1)
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel2.Font = New System.Drawing.Font(TextLookup.GetText("ᒶᓒᓌᓛᓘᓜᓘᓏᓝᒉᒼᓊᓗᓜᒉᒼᓎᓛᓒᓏ"), 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel2.Location = New System.Drawing.Point(800, 0)
        Me.Panel2.Name = TextLookup.GetText("ᒹᓊᓗᓎᓕᒛ")
        Me.Panel2.Size = New System.Drawing.Size(200, 470)
        Me.Panel2.TabIndex = 66
        '
        'Panel3
        '
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Controls.Add(Me.ListBox2)
        Me.Panel3.Location = New System.Drawing.Point(6, 48)
        Me.Panel3.Name = TextLookup.GetText("ᒹᓊᓗᓎᓕᒜ")
        Me.Panel3.Size = New System.Drawing.Size(189, 139)
        Me.Panel3.TabIndex = 4
        Me.Panel3.Visible = False
        '
        'ListBox2
        '
        Me.ListBox2.BackColor = System.Drawing.Color.Azure
        Me.ListBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListBox2.FormattingEnabled = True
        Me.ListBox2.IntegralHeight = False
        Me.ListBox2.ItemHeight = 18
        Me.ListBox2.Location = New System.Drawing.Point(0, 0)
        Me.ListBox2.Name = TextLookup.GetText("ᒵᓒᓜᓝᒫᓘᓡᒛ")
        Me.ListBox2.Size = New System.Drawing.Size(187, 137)
        Me.ListBox2.TabIndex = 4
        '
        'ListBox1
        '
        Me.ListBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.ItemHeight = 18
        Me.ListBox1.Location = New System.Drawing.Point(0, 42)
        Me.ListBox1.Name = TextLookup.GetText("ᒵᓒᓜᓝᒫᓘᓡᒚ")
        Me.ListBox1.Size = New System.Drawing.Size(200, 428)
        Me.ListBox1.TabIndex = 1
        '
        'TextBox1
        '
        Me.TextBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.TextBox1.Location = New System.Drawing.Point(0, 18)
        Me.TextBox1.Name = TextLookup.GetText("ᒽᓎᓡᓝᒫᓘᓡᒚ")
        Me.TextBox1.Size = New System.Drawing.Size(200, 24)
        Me.TextBox1.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label2.Location = New System.Drawing.Point(0, 0)
        Me.Label2.Name = TextLookup.GetText("ᒵᓊᓋᓎᓕᒛ")
        Me.Label2.Size = New System.Drawing.Size(195, 18)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = TextLookup.GetText("ᒼᓎᓊᓛᓌᓑᒉᓎᓡᓙᓛᓎᓜᓜᓒᓘᓗᒉᓍᓊᓝᓊᓋᓊᓜᓎ")
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 10000
        '
        'ImageList3
        '
        Me.ImageList3.ImageStream = CType(resources.GetObject(TextLookup.GetText("ᒲᓖᓊᓐᓎᒵᓒᓜᓝᒜᒗᒲᓖᓊᓐᓎᒼᓝᓛᓎᓊᓖ")), System.Windows.Forms.ImageListStreamer)
        Me.ImageList3.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList3.Images.SetKeyName(0, TextLookup.GetText("ᒚᓌᓘᓕᓘᓗᓗᓊᒗᓙᓗᓐ"))
        Me.ImageList3.Images.SetKeyName(1, TextLookup.GetText("ᒛᓌᓘᓕᓘᓗᓗᓊᒗᓙᓗᓐ"))
        Me.ImageList3.Images.SetKeyName(2, TextLookup.GetText("ᒜᓌᓘᓕᓘᓗᓗᓊᒗᓙᓗᓐ"))
        Me.ImageList3.Images.SetKeyName(3, TextLookup.GetText("ᒝᓌᓘᓕᓘᓗᓗᓊᒗᓙᓗᓐ"))
        '
        'MainForm4
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(1000, 470)
        Me.Controls.Add(Me.barLeftDockSite)
        Me.Controls.Add(Me.barTopDockSite)
        Me.Controls.Add(Me.barBottomDockSite)
        Me.Controls.Add(Me.barRightDockSite)
        Me.Controls.Add(Me.TextControl1)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.TxRulerBar1)
        Me.Controls.Add(Me.TxButtonBar1)
        Me.Controls.Add(Me.pnlPopUp)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.ListView2)
        Me.Controls.Add(Me.TxRulerBar2)
        Me.Controls.Add(Me.Panel2)
        Me.Icon = CType(resources.GetObject(TextLookup.GetText("ᒍᓝᓑᓒᓜᒗᒲᓌᓘᓗ")), System.Drawing.Icon)
        Me.Menu = Me.MainMenu1
        Me.Name = TextLookup.GetText("ᒯᓘᓛᓖᒚ")
        Me.Text = TextLookup.GetText("ᒯᓊᓖᓒᓕᓒᓎᓜᒉᓟᒜ")
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.Panel1.ResumeLayout(False)
        CType(Me.NumericUpDown4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlPopUp.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub
End Class
