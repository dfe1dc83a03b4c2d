Partial Class Form1
    Inherits System.Windows.Forms.Form

#Region " Vom Windows Form Designer generierter Code "
#End Region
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
    Friend WithEvents mnuTable As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTable_Insert As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTable_Insert_Table As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem29 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTable_Insert_ColumnToTheLeft As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTable_Insert_ColumnToTheRight As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem30 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTable_Insert_RowAbove As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTable_Insert_RowBelow As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTable_Delete As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTable_Delete_Table As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTable_Delete_Column As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTable_Delete_Rows As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTable_Split As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTable_Split_Above As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTable_Split_Below As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTable_Select As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTable_Select_Table As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTable_Select_Row As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTable_Select_Cell As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTable_GridLines As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTable_Properties As System.Windows.Forms.MenuItem
    Friend WithEvents mnuWindow As System.Windows.Forms.MenuItem
    Friend WithEvents mnuWindow_Cascade As System.Windows.Forms.MenuItem
    Friend WithEvents mnuWindow_Tile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuWindow_ArrangeIcons As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.MenuItem
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem37 As System.Windows.Forms.MenuItem
    Friend WithEvents pnlPopUp As System.Windows.Forms.Panel
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
