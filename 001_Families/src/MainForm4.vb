' Declares the menu-item fields behind the main form's Edit, View, Insert, Format and Table menus,
' as one part of a partial form class whose other parts share these fields. Each field is declared
' WithEvents, so any method in the class with a Handles clause naming it is attached when an
' instance is assigned to the field and detached when the field is reassigned or set to Nothing.
' Until something assigns them, every field holds Nothing and no handler for it can run. Option
' Strict Off lets this part of the class use late binding and implicit narrowing conversions
' without casts.
Option Strict Off

Imports TXTextControl
Imports Families.Globals
Partial Public Class MainForm4
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Edit menu entries, from undo and redo through clipboard, deletion, selection, search and
    ''' hyperlink or target editing; Friend access lets other code in the same assembly reach these
    ''' items directly, not only the form itself.
    ''' </summary>
    Friend WithEvents mnuEdit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEdit_Undo As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEdit_Redo As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' The numbered items interleaved through each menu have no command in their names, so any
    ''' logic keyed to them must be found through their Handles clauses or by reference, not by
    ''' name.
    ''' </summary>
    Friend WithEvents MenuItem17 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEdit_Cut As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEdit_Copy As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEdit_Paste As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem18 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEdit_Delete As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEdit_SelectAll As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem19 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEdit_Find As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEdit_Replace As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem20 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEdit_Hyperlink As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEdit_Target As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' View menu entries switch between normal and page layout, toggle headers and footers, and
    ''' show or hide the toolbar, button bar, status bar and ruler.
    ''' </summary>
    Friend WithEvents mnuView As System.Windows.Forms.MenuItem
    Friend WithEvents mnuView_Normal As System.Windows.Forms.MenuItem
    Friend WithEvents mnuView_PageLayout As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem21 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuView_HeadersAndFooters As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem22 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuView_Toolbar As System.Windows.Forms.MenuItem
    Friend WithEvents mnuView_ButtonBar As System.Windows.Forms.MenuItem
    Friend WithEvents mnuView_StatusBar As System.Windows.Forms.MenuItem
    Friend WithEvents mnuView_Ruler As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem23 As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Zoom submenu; the item names give six fixed percentages from 25 to 200, and a handler that
    ''' maps an item to a zoom factor must keep that mapping in step if items are added or removed
    ''' here.
    ''' </summary>
    Friend WithEvents mnuView_Zoom As System.Windows.Forms.MenuItem
    Friend WithEvents mnuView_Zoom_25 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuView_Zoom_50 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuView_Zoom_75 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuView_Zoom_100 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuView_Zoom_150 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuView_Zoom_200 As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Insert menu entries cover files, images, text frames, hyperlinks, targets and page breaks.
    ''' </summary>
    Friend WithEvents mnuInsert As System.Windows.Forms.MenuItem
    Friend WithEvents mnuInsert_File As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem24 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuInsert_Image As System.Windows.Forms.MenuItem
    Friend WithEvents mnuInsert_TextFrame As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem25 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuInsert_Hyperlink As System.Windows.Forms.MenuItem
    Friend WithEvents mnuInsert_Target As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem26 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuInsert_PageBreak As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Format menu entries open character, paragraph, tab, style, header and footer, image and
    ''' text-frame settings, plus the three colour choices at its end.
    ''' </summary>
    Friend WithEvents mnuFormat As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFormat_Character As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFormat_Paragraph As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFormat_Tabs As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Bullets and numbering submenu: attributes, level up and down, then five numbering formats
    ''' and a plain bullet choice.
    ''' </summary>
    Friend WithEvents mnuFormat_BulletsAndNumbering As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFormat_BulletsAndNumbering_Attributes As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFormat_BulletsAndNumbering_IncreaseLevel As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFormat_BulletsAndNumbering_DecreaseLevel As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem27 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFormat_BulletsAndNumbering_ArabicNumbers As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFormat_BulletsAndNumbering_CapitalLetters As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFormat_BulletsAndNumbering_Letters As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFormat_BulletsAndNumbering_RomanNumbers As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFormat_BulletsAndNumbering_SmallRomanNumbers As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFormat_BulletsAndNumbering_Bullets As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFormat_Styles As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFormat_HeadersAndFooters As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFormat_Image As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFormat_TextFrame As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFormat_TextFrameMarkerLines As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem28 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFormat_TextColor As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFormat_TextBackgroundColor As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFormat_DocumentBackgroundColor As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Table menu entries; the Insert submenu holds the whole-table command and the left and right
    ''' column insertions declared here.
    ''' </summary>
    Friend WithEvents mnuTable As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTable_Insert As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTable_Insert_Table As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem29 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTable_Insert_ColumnToTheLeft As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTable_Insert_ColumnToTheRight As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem30 As System.Windows.Forms.MenuItem

End Class
