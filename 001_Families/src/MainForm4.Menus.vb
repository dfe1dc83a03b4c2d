' Menu event handlers for a form that hosts TextControl1, a ruler, a status bar and two switchable
' bars, plus helpers that search a list by name. Popup handlers run each time a menu opens and set
' Checked and Enabled from the control's current state. Click handlers then act on that state, and
' several table and list actions depend on the popup having disabled them when they cannot apply.
' Prompts, captions and process arguments all pass through TextLookup.a. The search helpers at the
' end return indices of list entries whose name matches a text case-insensitively, either directly
' or after suffixes are appended in either direction.
Imports TXTextControl

Partial Public Class MainForm4
 Inherits System.Windows.Forms.Form

 ''' <summary>
 ''' Renames whichever DocumentTarget sits at the current input position, offering its present name
 ''' as the default answer.
 ''' </summary>
 Private Sub RenameDocumentTarget(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEdit_Target.Click

  Try

   '//get the DocumentTarget at the current input position
   Dim field As DocumentTarget = TextControl1.DocumentTargets.GetItem()

   ' GetItem yields Nothing when no target is at the input position, so the handler then does
   ' nothing and shows no prompt.
   If IsNothing(field) = False Then
    '//ask for the new name of the target
    Dim key As String = InputBox(TextLookup.a("ᒮᓗᓝᓎᓛᒉᓊᒉᓗᓊᓖᓎᒉᓏᓘᓛᒉᓝᓑᓒᓜᒉᓝᓊᓛᓐᓎᓝᒣ"), TextLookup.a(""), field.Name)

    ' The name is committed only when the answer differs from the lookup result on the right;
    ' otherwise the target keeps its old name.
    If key <> TextLookup.a("") Then
     '//commit the new value
     field.Name = key
    End If
   End If

  Catch Exception As Exception
   ' Any exception from the lookup or the rename is shown in a message box rather than propagated
   ' out of the Click event.
   MsgBox(Exception.Message)
  End Try

 End Sub

 ''' <summary>
 ''' Runs on Popup, so the checks are recomputed from live state each time the menu opens; the
 ''' toggle handlers below flip visibility without touching these checks.
 ''' </summary>
 Private Sub UpdateViewMenu(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuView.Popup
  '//set checked property for individual items
  mnuView_Normal.Checked = TextControl1.ViewMode = ViewMode.Normal
  mnuView_PageLayout.Checked = TextControl1.ViewMode = ViewMode.PageView
  mnuView_Toolbar.Checked = _currentBar.Visible
  mnuView_ButtonBar.Checked = _buttonBar2.Visible
  mnuView_Ruler.Checked = TxRulerBar1.Visible
 End Sub

 Private Sub SetNormalView(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuView_Normal.Click
  '//set the view mode to normal view
  TextControl1.ViewMode = ViewMode.Normal
 End Sub

 Private Sub SetPageLayoutView(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuView_PageLayout.Click
  '//set the view mode to page layout view
  TextControl1.ViewMode = ViewMode.PageView
 End Sub

 ''' <summary>
 ''' Ensures headers and footers exist, applies one style to the whole set, and moves the cursor
 ''' into the first-page header, or else the ordinary header.
 ''' </summary>
 Private Sub EditHeadersAndFooters(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuView_HeadersAndFooters.Click
  Try
   '//if no HeadersAndFooters exist, create headers and footers
   If TextControl1.HeadersAndFooters.Count() = 0 Then
    ' The four types are flags combined with Or, so a single Add creates all of them, and only
    ' when the collection is empty; an existing set is left as it is.
    TextControl1.HeadersAndFooters.Add(HeaderFooterType.Header Or HeaderFooterType.FirstPageHeader Or HeaderFooterType.Footer Or HeaderFooterType.FirstPageFooter)
   End If

   '//set the style of headers and footers
   TextControl1.HeadersAndFooters.Styles = CType(32768, HeaderFooterStyles)


   '//try to set cursor to the first page header
   Dim section As HeaderFooter = TextControl1.HeadersAndFooters.GetItem(HeaderFooterType.FirstPageHeader)
   '//if there is no first page header take the header
   If IsNothing(section) Then
    section = TextControl1.HeadersAndFooters.GetItem(HeaderFooterType.Header)
   End If

   ' When neither a first-page header nor a header is found, nothing is activated and no error is
   ' raised.
   If IsNothing(section) = False Then
    '//activate the header or footer
    section.Activate()
   End If
  Catch Exception As Exception
   MsgBox(Exception.Message)
  End Try
 End Sub

 ''' <summary>
 ''' UpdateViewMenu reads this same Visible property, so the menu check follows the flip the next
 ''' time the menu opens.
 ''' </summary>
 Private Sub ToggleToolbar(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuView_Toolbar.Click
  '//show or hide the toolbar
  _currentBar.Visible = Not _currentBar.Visible
 End Sub

 Private Sub ToggleButtonBar(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuView_ButtonBar.Click
  '//show or hide the button bar
  _buttonBar2.Visible = Not _buttonBar2.Visible
 End Sub

 Private Sub ToggleStatusBar(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuView_StatusBar.Click
  '//show or hide the status bar
  lp.Visible = Not lp.Visible
 End Sub

 Private Sub ToggleRuler(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuView_Ruler.Click
  '//show or hide the ruler
  TxRulerBar1.Visible = Not TxRulerBar1.Visible
 End Sub

 ''' <summary>
 ''' Uses exact equality, so a zoom factor that is not one of these eight values, say 110, leaves
 ''' every item unchecked.
 ''' </summary>
 Private Sub UpdateZoomMenu(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuView_Zoom.Popup
  '//check the current zoom factor
  mnuView_Zoom_25.Checked = (TextControl1.ZoomFactor = 25)
  mnuView_Zoom_50.Checked = (TextControl1.ZoomFactor = 50)
  mnuView_Zoom_75.Checked = (TextControl1.ZoomFactor = 75)
  mnuView_Zoom_100.Checked = (TextControl1.ZoomFactor = 100)
  mnuView_Zoom_125.Checked = (TextControl1.ZoomFactor = 125)
  mnuView_Zoom_150.Checked = (TextControl1.ZoomFactor = 150)
  mnuView_Zoom_175.Checked = (TextControl1.ZoomFactor = 175)
  mnuView_Zoom_200.Checked = (TextControl1.ZoomFactor = 200)
 End Sub

 ''' <summary>
 ''' The zoom is picked by the caption of the clicked item, so changing a caption breaks the match.
 ''' The sender must be a MenuItem. Text that matches no Case leaves the zoom unchanged.
 ''' </summary>
 Private Sub SetZoomFromMenu(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuView_Zoom_25.Click, mnuView_Zoom_50.Click, mnuView_Zoom_75.Click, mnuView_Zoom_100.Click, mnuView_Zoom_150.Click, mnuView_Zoom_200.Click, mnuView_Zoom_175.Click, mnuView_Zoom_125.Click
  '//set the zoom factor
  Select Case DirectCast(sender, MenuItem).Text
   ' Each caption is paired with a factor, and UpdateZoomMenu checks items by those same numbers,
   ' so a caption or factor changed here must also be changed there.
   Case TextLookup.a("ᒛᒞᒎ")
    TextControl1.ZoomFactor = 25
   Case TextLookup.a("ᒞᒙᒎ")
    TextControl1.ZoomFactor = 50
   Case TextLookup.a("ᒠᒞᒎ")
    TextControl1.ZoomFactor = 75
   Case TextLookup.a("ᒚᒙᒙᒎ")
    TextControl1.ZoomFactor = 100
   Case TextLookup.a("ᒚᒛᒞᒎ")
    TextControl1.ZoomFactor = 125
   Case TextLookup.a("ᒚᒞᒙᒎ")
    TextControl1.ZoomFactor = 150
   Case TextLookup.a("ᒚᒠᒞᒎ")
    TextControl1.ZoomFactor = 175
   Case TextLookup.a("ᒛᒙᒙᒎ")
    TextControl1.ZoomFactor = 200
   Case TextLookup.a("ᒜᒙᒙᒎ")
    TextControl1.ZoomFactor = 300
  End Select
 End Sub

 ''' <summary>
 ''' Each item is enabled only when its collection reports CanAdd; if either query throws, the
 ''' exception is swallowed and the items keep their previous Enabled state.
 ''' </summary>
 Private Sub UpdateInsertMenu(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuInsert.Popup
  '//check if entries can be added
  Try
   mnuInsert_Hyperlink.Enabled = TextControl1.HypertextLinks.CanAdd
   mnuInsert_Target.Enabled = TextControl1.DocumentTargets.CanAdd
  Catch Exception As Exception

  End Try
 End Sub

 ''' <summary>
 ''' Loading is delegated to _session; only its failure is handled here, by showing the message.
 ''' </summary>
 Private Sub InsertFile(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuInsert_File.Click
  Try
   _session.LoadIntoSelection()
  Catch Exception As Exception
   MsgBox(Exception.Message)
  End Try
 End Sub

 ''' <summary>
 ''' Builds an Image object without setting any source and adds it left-aligned; with no Try block
 ''' here, an exception from Add leaves this Click handler unhandled.
 ''' </summary>
 Private Sub InsertImage(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuInsert_Image.Click
  '//create a new image object
  Dim newImage As New TXTextControl.Image

  '//insert the new image
  TextControl1.Images.Add(newImage, TXTextControl.HorizontalAlignment.Left, -1, CType(3, ImageInsertionMode))
 End Sub

 ''' <summary>
 ''' The frame always starts at a fixed 2000 by 1000 size, measured in the control's own units,
 ''' whatever the page size.
 ''' </summary>
 Private Sub InsertTextFrame(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuInsert_TextFrame.Click
  '//create a new TextFrame object
  Dim frame As TextFrame = New TextFrame(New Size(2000, 1000))

  '//insert the new TextFrame
  TextControl1.TextFrames.Add(frame, TXTextControl.HorizontalAlignment.Left, -1, CType(3, TextFrameInsertionMode))
 End Sub

 ''' <summary>
 ''' Opens the hyperlink dialog modally on top of this form's text control.
 ''' </summary>
 Private Sub ShowHyperlinkDialog(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuInsert_Hyperlink.Click
  Try
   '//find the item that should be edited
   TextControl1.HypertextLinks.GetItem()

   '//show the Hyperlink Settings form
   Dim frmHyperlinkSettings As New HyperlinkDialog
   ' The control must be assigned before ShowDialog, because the dialog runs modally and only sees
   ' what it was given beforehand.
   frmHyperlinkSettings.ur = TextControl1

   '//show the dialog
   frmHyperlinkSettings.ShowDialog()
  Catch exception As Exception
   MsgBox(exception.Message)
  End Try
 End Sub

 ''' <summary>
 ''' Asks for a name and adds a new DocumentTarget carrying it at the current position.
 ''' </summary>
 Private Sub InsertDocumentTarget(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuInsert_Target.Click
  Try
   '//get the Name value for the new target
   Dim key As String = InputBox(TextLookup.a("ᒽᓊᓛᓐᓎᓝᒉᓗᓊᓖᓎᒣ"), TextLookup.a("ᒲᓗᓜᓎᓛᓝᒉᒽᓊᓛᓐᓎᓝ"), TextLookup.a(""))

   ' An answer equal to the lookup result on the right adds nothing; the same key is then passed
   ' both to the constructor and to Name.
   If key <> TextLookup.a("") Then
    '//create a new DocumentTarget object
    Dim newTarget As DocumentTarget = New DocumentTarget(key)
    newTarget.Name = key

    '//add the new target
    TextControl1.DocumentTargets.Add(newTarget)
   End If
  Catch exception As Exception
   MsgBox(exception.Message)
  End Try
 End Sub

 ''' <summary>
 ''' Writes the looked-up string into the selection, replacing whatever text the selection covers.
 ''' </summary>
 Private Sub InsertPageBreak(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuInsert_PageBreak.Click
  TextControl1.Selection.Text = TextLookup.a("ᑵ")
 End Sub

 ''' <summary>
 ''' Enables the Image and TextFrame items only when such an object is at the input position, and
 ''' mirrors the marker-line setting in a check.
 ''' </summary>
 Private Sub UpdateFormatMenu(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormat.Popup
  '//check if items are enabled
  mnuFormat_Image.Enabled = Not IsNothing(TextControl1.Images.GetItem)
  mnuFormat_TextFrame.Enabled = Not IsNothing(TextControl1.TextFrames.GetItem)

  mnuFormat_TextFrameMarkerLines.Checked = TextControl1.TextFrameMarkerLines

  Try
   ' VB's Or does not short-circuit, so both lookups always run; if either throws, the Catch
   ' leaves the item's previous Enabled value in place.
   mnuFormat_HeadersAndFooters.Enabled = Not IsNothing(TextControl1.HeadersAndFooters.GetItem(HeaderFooterType.Header)) Or Not IsNothing(TextControl1.HeadersAndFooters.GetItem(HeaderFooterType.Footer))
  Catch Exception As Exception

  End Try
 End Sub

 Private Sub ShowFontDialog(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormat_Character.Click
  TextControl1.FontDialog()
 End Sub

 Private Sub ShowParagraphDialog(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormat_Paragraph.Click
  TextControl1.ParagraphFormatDialog()
 End Sub

 Private Sub ShowTabDialog(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormat_Tabs.Click
  TextControl1.TabDialog()
 End Sub

 ''' <summary>
 ''' Not binds looser than = but tighter than And, so each test reads as not None and level within
 ''' range; a numbered list at level 3 enables both, while level 10 disables Increase and level 1
 ''' disables Decrease.
 ''' </summary>
 Private Sub UpdateBulletLevelMenu(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormat_BulletsAndNumbering.Popup
  '//indent list items
  mnuFormat_BulletsAndNumbering_IncreaseLevel.Enabled = Not TextControl1.Selection.ListFormat.Type = ListType.None And TextControl1.Selection.ListFormat.Level < 10
  mnuFormat_BulletsAndNumbering_DecreaseLevel.Enabled = Not TextControl1.Selection.ListFormat.Type = ListType.None And TextControl1.Selection.ListFormat.Level > 1
 End Sub

 Private Sub ShowListFormatDialog(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormat_BulletsAndNumbering_Attributes.Click
  TextControl1.ListFormatDialog()
 End Sub

 ''' <summary>
 ''' Has no bounds check of its own and relies on UpdateBulletLevelMenu having disabled the item at
 ''' level 10 or outside a list.
 ''' </summary>
 Private Sub IncreaseListLevel(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormat_BulletsAndNumbering_IncreaseLevel.Click
  ' Level and LeftIndent move together by one HangingIndent, so a Decrease after an Increase
  ' returns to the same indent as long as HangingIndent has not changed; LeftIndent 720 with
  ' hanging 360 becomes 1080.
  TextControl1.Selection.ListFormat.Level += 1
  TextControl1.Selection.ListFormat.LeftIndent += TextControl1.Selection.ListFormat.HangingIndent
 End Sub

 ''' <summary>
 ''' Mirrors IncreaseListLevel and relies on the popup having disabled it at level 1 or outside a
 ''' list.
 ''' </summary>
 Private Sub DecreaseListLevel(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormat_BulletsAndNumbering_DecreaseLevel.Click
  TextControl1.Selection.ListFormat.Level -= 1
  TextControl1.Selection.ListFormat.LeftIndent -= TextControl1.Selection.ListFormat.HangingIndent
 End Sub


 ''' <summary>
 ''' This handler and the four below first switch the selection to a numbered list and then choose
 ''' the numbering format.
 ''' </summary>
 Private Sub ApplyArabicNumbers(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormat_BulletsAndNumbering_ArabicNumbers.Click
  TextControl1.Selection.ListFormat.Type = ListType.Numbered
  TextControl1.Selection.ListFormat.NumberFormat = NumberFormat.ArabicNumbers
 End Sub

 Private Sub ApplyCapitalLetters(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormat_BulletsAndNumbering_CapitalLetters.Click
  TextControl1.Selection.ListFormat.Type = ListType.Numbered
  TextControl1.Selection.ListFormat.NumberFormat = NumberFormat.CapitalLetters
 End Sub

 Private Sub ApplyLetters(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormat_BulletsAndNumbering_Letters.Click
  TextControl1.Selection.ListFormat.Type = ListType.Numbered
  TextControl1.Selection.ListFormat.NumberFormat = NumberFormat.Letters
 End Sub

 Private Sub ApplyRomanNumbers(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormat_BulletsAndNumbering_RomanNumbers.Click
  TextControl1.Selection.ListFormat.Type = ListType.Numbered
  TextControl1.Selection.ListFormat.NumberFormat = NumberFormat.RomanNumbers
 End Sub

 Private Sub ApplySmallRomanNumbers(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormat_BulletsAndNumbering_SmallRomanNumbers.Click
  TextControl1.Selection.ListFormat.Type = ListType.Numbered
  TextControl1.Selection.ListFormat.NumberFormat = NumberFormat.SmallRomanNumbers
 End Sub

 ''' <summary>
 ''' Only the list type changes here, so any numbering format set earlier stays on the ListFormat.
 ''' </summary>
 Private Sub ApplyBulletList(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormat_BulletsAndNumbering_Bullets.Click
  TextControl1.Selection.ListFormat.Type = ListType.Bulleted
 End Sub

 Private Sub ShowFormattingStylesDialog(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormat_Styles.Click
  '//show the formatting styles dialog
  TextControl1.FormattingStylesDialog()
 End Sub

 Private Sub ShowImageAttributesDialog(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormat_Image.Click
  TextControl1.ImageAttributesDialog()
 End Sub

 Private Sub ShowTextFrameAttributesDialog(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormat_TextFrame.Click
  TextControl1.TextFrameAttributesDialog()
 End Sub

 Private Sub ToggleTextFrameMarkerLines(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormat_TextFrameMarkerLines.Click
  TextControl1.TextFrameMarkerLines = Not TextControl1.TextFrameMarkerLines
 End Sub


 ''' <summary>
 ''' This handler and the two below share RTBColourText and differ only in the code they pass, 0, 1
 ''' or 2.
 ''' </summary>
 Private Sub ColourText(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormat_TextColor.Click
  RTBColourText(0)
 End Sub

 Private Sub ColourDocumentBackground(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormat_DocumentBackgroundColor.Click
  RTBColourText(1)
 End Sub

 Private Sub ColourTextBackground(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormat_TextBackgroundColor.Click
  RTBColourText(2)
 End Sub

 ''' <summary>
 ''' Properties and Split are enabled only when a table is at the input position, and Split
 ''' additionally needs the table's CanSplit.
 ''' </summary>
 Private Sub UpdateTableMenu(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTable.Popup
  '//check if items are enabled
  Dim currentTable As Table = TextControl1.Tables.GetItem
  mnuTable_Properties.Enabled = Not IsNothing(currentTable)

  mnuTable_GridLines.Checked = TextControl1.Tables.GridLines

  If IsNothing(currentTable) Then
   mnuTable_Split.Enabled = False
  Else
   mnuTable_Split.Enabled = currentTable.CanSplit
  End If
 End Sub

 ''' <summary>
 ''' The column and row insert items depend on a current table; without one all four are disabled,
 ''' whatever CanAdd would report.
 ''' </summary>
 Private Sub UpdateTableInsertMenu(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTable_Insert.Popup
  '//check if entries can be added
  mnuTable_Insert_Table.Enabled = TextControl1.Tables.CanAdd

  Dim currentTable As Table = TextControl1.Tables.GetItem
  If IsNothing(currentTable) Then
   mnuTable_Insert_ColumnToTheLeft.Enabled = False
   mnuTable_Insert_ColumnToTheRight.Enabled = False
   mnuTable_Insert_RowAbove.Enabled = False
   mnuTable_Insert_RowBelow.Enabled = False
  Else
   mnuTable_Insert_ColumnToTheLeft.Enabled = currentTable.Columns.CanAdd
   mnuTable_Insert_ColumnToTheRight.Enabled = currentTable.Columns.CanAdd
   mnuTable_Insert_RowAbove.Enabled = currentTable.Rows.CanAdd
   mnuTable_Insert_RowBelow.Enabled = currentTable.Rows.CanAdd
  End If
 End Sub

 ''' <summary>
 ''' The control is assigned to the dialog's va member before ShowDialog so that the modal form has
 ''' it from the start.
 ''' </summary>
 Private Sub ShowTableDialog(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTable_Insert_Table.Click
  '//show the table creation form
  Dim frmCreateTable As New ProjectForm17
  frmCreateTable.va = TextControl1
  frmCreateTable.ShowDialog()
 End Sub

 ''' <summary>
 ''' Calls GetItem() without checking for Nothing and relies on UpdateTableInsertMenu having
 ''' disabled the item when no table is current.
 ''' </summary>
 Private Sub InsertColumnBefore(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTable_Insert_ColumnToTheLeft.Click
  TextControl1.Tables.GetItem().Columns.Add(TableAddPosition.Before)
 End Sub

 Private Sub InsertColumnAfter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTable_Insert_ColumnToTheRight.Click
  TextControl1.Tables.GetItem().Columns.Add(TableAddPosition.After)
 End Sub

 Private Sub InsertRowAbove(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTable_Insert_RowAbove.Click
  ' The count 1 adds exactly one row, before or after the current one; the handler below does the
  ' same after it.
  TextControl1.Tables.GetItem.Rows.Add(TableAddPosition.Before, 1)
 End Sub

 Private Sub InsertRowBelow(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTable_Insert_RowBelow.Click
  TextControl1.Tables.GetItem.Rows.Add(TableAddPosition.After, 1)
 End Sub

 ''' <summary>
 ''' Like the insert popup, this one disables all three items when no table is at the input
 ''' position.
 ''' </summary>
 Private Sub UpdateTableDeleteMenu(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTable_Delete.Popup
  '//check if entries can be removed
  Dim currentTable As Table = TextControl1.Tables.GetItem
  If IsNothing(currentTable) Then
   mnuTable_Delete_Table.Enabled = False
   mnuTable_Delete_Column.Enabled = False
   mnuTable_Delete_Rows.Enabled = False
  Else
   mnuTable_Delete_Table.Enabled = currentTable.Columns.CanRemove
   mnuTable_Delete_Column.Enabled = currentTable.Columns.CanRemove
   mnuTable_Delete_Rows.Enabled = currentTable.Rows.CanRemove
  End If
 End Sub

 Private Sub DeleteTable(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTable_Delete_Table.Click
  TextControl1.Tables.Remove()
 End Sub

 Private Sub DeleteColumn(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTable_Delete_Column.Click
  ' Relies on UpdateTableDeleteMenu having disabled the item when there is no current table; this
  ' applies to the row and split handlers too.
  TextControl1.Tables.GetItem().Columns.Remove()
 End Sub

 Private Sub DeleteRows(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTable_Delete_Rows.Click
  TextControl1.Tables.GetItem().Rows.Remove()
 End Sub

 Private Sub SplitTableBefore(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTable_Split_Above.Click
  TextControl1.Tables.GetItem().Split(TableAddPosition.Before)
 End Sub

 Private Sub SplitTableAfter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTable_Split_Below.Click
  TextControl1.Tables.GetItem().Split(TableAddPosition.After)
 End Sub

 ''' <summary>
 ''' Row and cell are looked up only inside a current table; otherwise they stay Nothing, and the
 ''' matching items are disabled.
 ''' </summary>
 Private Sub UpdateTableSelectMenu(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTable_Select.Popup
  Dim currentTable As Table = Nothing
  Dim row As TableRow = Nothing
  Dim cell As TableCell = Nothing

  currentTable = TextControl1.Tables.GetItem
  If IsNothing(currentTable) = False Then
   row = currentTable.Rows.GetItem
   cell = currentTable.Cells.GetItem
  End If

  mnuTable_Select_Table.Enabled = Not IsNothing(currentTable)
  mnuTable_Select_Row.Enabled = Not IsNothing(row)
  mnuTable_Select_Cell.Enabled = Not IsNothing(cell)
 End Sub


 Private Sub SelectTable(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTable_Select_Table.Click
  ' Each chained GetItem in the three select handlers assumes UpdateTableSelectMenu found a
  ' non-Nothing object.
  TextControl1.Tables.GetItem.Select()
 End Sub

 Private Sub SelectRow(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTable_Select_Row.Click
  TextControl1.Tables.GetItem.Rows.GetItem.Select()
 End Sub

 Private Sub SelectCell(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTable_Select_Cell.Click
  TextControl1.Tables.GetItem.Cells.GetItem.Select()
 End Sub

 ''' <summary>
 ''' UpdateTableMenu reads GridLines on its next popup, so the check tracks this toggle.
 ''' </summary>
 Private Sub ToggleTableGridLines(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTable_GridLines.Click
  TextControl1.Tables.GridLines = Not TextControl1.Tables.GridLines
 End Sub

 Private Sub ShowTableFormatDialog(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTable_Properties.Click
  TextControl1.TableFormatDialog()
 End Sub

 Private Sub ArrangeWindowsCascade(sender As System.Object, e As System.EventArgs) Handles mnuWindow_Cascade.Click
  ' Dereferences MdiParent, so the three Window handlers need this form shown as an MDI child.
  Me.MdiParent.LayoutMdi(MdiLayout.Cascade)
 End Sub

 Private Sub ArrangeWindowsTileHorizontal(sender As System.Object, e As System.EventArgs) Handles mnuWindow_Tile.Click
  Me.MdiParent.LayoutMdi(MdiLayout.TileHorizontal)
 End Sub

 Private Sub ArrangeWindowsIcons(sender As System.Object, e As System.EventArgs) Handles mnuWindow_ArrangeIcons.Click
  Me.MdiParent.LayoutMdi(MdiLayout.ArrangeIcons)
 End Sub

 Private Sub ShowAboutBox(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAbout.Click
  ' A form shown with ShowDialog is not disposed when it closes, so Dispose releases it once the
  ' modal call returns.
  Dim objAbout As New AboutDialog()
  objAbout.ShowDialog()
  objAbout.Dispose()
 End Sub


 Private Sub OpenWebsite(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSupport.Click
  Dim search As New System.Diagnostics.Process
  ' Starts an external process, taking the program name and its argument from TextLookup.a; the
  ' support handler below differs only in the argument.
  search = System.Diagnostics.Process.Start(TextLookup.a("ᒲᒮᓡᓙᓕᓘᓛᓎᒗᓎᓡᓎ"), TextLookup.a("ᓠᓠᓠᒗᓖᓒᓌᓌᓊᓗᓝᒗᓌᓘᓖᒘᓜᓞᓙᓙᓘᓛᓝ"))
 End Sub

 Private Sub OpenSupportPage(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuVision.Click
  Dim search As New System.Diagnostics.Process
  search = System.Diagnostics.Process.Start(TextLookup.a("ᒲᒮᓡᓙᓕᓘᓛᓎᒗᓎᓡᓎ"), TextLookup.a("ᓠᓠᓠᒗᓖᓒᓌᓌᓊᓗᓝᒗᓌᓘᓖᒘᓒᓜᓒᓜᓟᓒᓜᓒᓘᓗ"))
 End Sub

 ''' <summary>
 ''' Appends to matches the index of every RemedyItem whose ait matches text, case-insensitively,
 ''' directly or with a suffix added to either side; matches must already exist, is not cleared, and
 ''' can receive one index several times when several checks succeed.
 ''' </summary>
 Public Sub FindMatchingNames(ar As ArrayList, text As String, options As Comparers.IdComparer, ByRef matches As ArrayList)

  Dim num As Integer = -1
  Dim i As Integer
  Dim s As String

  For i = 0 To ar.Count - 1

   ' Every element of ar must be an AppState.RemedyItem, or DirectCast throws for that element and
   ' the loop stops there.
   s = DirectCast(ar(i), AppState.RemedyItem).ait

   ' The suffix set depends on the item's ending: for that ending the last character is also
   ' replaced, while other items get a wider set appended unchanged.
   If s.EndsWith(TextLookup.a("ᓎ")) Then
    If String.Compare(s, text, True) = 0 Then
     matches.Add(i)
    End If
    If String.Compare(s + TextLookup.a("ᓜ"), text, True) = 0 Then
     matches.Add(i)
    End If
    If String.Compare(s + TextLookup.a("ᓍ"), text, True) = 0 Then
     matches.Add(i)
    End If
    ' Drops the final character of s before appending, so this form compares a stem rather than
    ' the full name.
    If String.Compare(s.Substring(0, s.Length - 1) + TextLookup.a("ᓒᓗᓐ"), text, True) = 0 Then
     matches.Add(i)
    End If
   Else
    If String.Compare(s, text, True) = 0 Then
     matches.Add(i)
    End If
    If String.Compare(s + TextLookup.a("ᓎᓜ"), text, True) = 0 Then
     matches.Add(i)
    End If
    If String.Compare(s + TextLookup.a("ᓜ"), text, True) = 0 Then
     matches.Add(i)
    End If
    If String.Compare(s + TextLookup.a("ᓎᓍ"), text, True) = 0 Then
     matches.Add(i)
    End If
    If String.Compare(s + TextLookup.a("ᓒᓗᓐ"), text, True) = 0 Then
     matches.Add(i)
    End If
   End If

   ' Repeats the suffix rules the other way round, extending text and comparing it with s, so
   ' matching works whichever side holds the shorter form.
   If text.EndsWith(TextLookup.a("ᓎ")) Then
    If String.Compare(text + TextLookup.a("ᓜ"), s, True) = 0 Then
     matches.Add(i)
    End If
    If String.Compare(text + TextLookup.a("ᓍ"), s, True) = 0 Then
     matches.Add(i)
    End If
    If String.Compare(text.Substring(0, text.Length - 1) + TextLookup.a("ᓒᓗᓐ"), s, True) = 0 Then
     matches.Add(i)
    End If
   Else
    If String.Compare(text + TextLookup.a("ᓎᓜ"), s, True) = 0 Then
     matches.Add(i)
    End If
    If String.Compare(text + TextLookup.a("ᓜ"), s, True) = 0 Then
     matches.Add(i)
    End If
    If String.Compare(text + TextLookup.a("ᓎᓍ"), s, True) = 0 Then
     matches.Add(i)
    End If
    If String.Compare(text + TextLookup.a("ᓒᓗᓐ"), s, True) = 0 Then
     matches.Add(i)
    End If
   End If
  Next

 End Sub

 ''' <summary>
 ''' Adds the index of each RemedyItem whose ait equals text ignoring case, with no suffix forms; as
 ''' with FindMatchingNames, matches is only ever appended to.
 ''' </summary>
 Public Sub FindExactMatches(ar As ArrayList, text As String, options As Comparers.IdComparer, ByRef matches As ArrayList)

  Dim num As Integer = -1
  Dim i As Integer
  Dim s As String

  For i = 0 To ar.Count - 1

   s = DirectCast(ar(i), AppState.RemedyItem).ait

   If String.Compare(s, text, True) = 0 Then
    matches.Add(i)
   End If
  Next

 End Sub

 ''' <summary>
 ''' Builds matchPositions from the indices of RemedyItems that IsNameMatch accepts; because
 ''' IsNameMatch returns on its first success, each index appears at most once.
 ''' </summary>
 Public Sub FindMatchingIndices(ar As ArrayList, text As String, options As Comparers.IdComparer, ByRef matchPositions() As Integer)

  Dim num As Integer = -1
  Dim i As Integer
  Dim s As String

  For i = 0 To ar.Count - 1

   s = DirectCast(ar(i), AppState.RemedyItem).ait

   If IsNameMatch(s, text) Then
    num += 1
    ' num starts at -1, so the first hit resizes the array to one slot and writes index 0; hits at
    ' items 1 and 4 give {1, 4}. When nothing matches, the array passed in is left untouched.
    ReDim Preserve matchPositions(num)
    matchPositions(num) = i
   End If
  Next

 End Sub

 ''' <summary>
 ''' Same scan as FindMatchingIndices, but ar holds plain values converted with CStr rather than
 ''' RemedyItems.
 ''' </summary>
 Public Sub FindMatchingIndicesByText(ar As ArrayList, text As String, options As Comparers.IdComparer, ByRef matchPositions() As Integer)

  Dim num As Integer = -1
  Dim i As Integer
  Dim s As String

  For i = 0 To ar.Count - 1

   s = CStr(ar(i))

   If IsNameMatch(s, text) Then
    num += 1
    ReDim Preserve matchPositions(num)
    matchPositions(num) = i
   End If
  Next

 End Sub

 ''' <summary>
 ''' Applies the same direct and suffix comparisons as FindMatchingNames to two strings but stops at
 ''' the first success, so the order of checks affects only speed, not the result.
 ''' </summary>
 Private Function IsNameMatch(ar As String, text As String) As Boolean

  If ar.EndsWith(TextLookup.a("ᓎ")) Then
   If String.Compare(ar, text, True) = 0 Then
    Return True
   End If
   If String.Compare(ar + TextLookup.a("ᓜ"), text, True) = 0 Then
    Return True
   End If
   If String.Compare(ar + TextLookup.a("ᓍ"), text, True) = 0 Then
    Return True
   End If
   If String.Compare(ar.Substring(0, ar.Length - 1) + TextLookup.a("ᓒᓗᓐ"), text, True) = 0 Then
    Return True
   End If
  Else
   If String.Compare(ar, text, True) = 0 Then
    Return True
   End If
   If String.Compare(ar + TextLookup.a("ᓎᓜ"), text, True) = 0 Then
    Return True
   End If
   If String.Compare(ar + TextLookup.a("ᓜ"), text, True) = 0 Then
    Return True
   End If
   If String.Compare(ar + TextLookup.a("ᓎᓍ"), text, True) = 0 Then
    Return True
   End If
   If String.Compare(ar + TextLookup.a("ᓒᓗᓐ"), text, True) = 0 Then
    Return True
   End If
  End If

  ' Second pass with the roles swapped: text is extended and compared with ar.
  If text.EndsWith(TextLookup.a("ᓎ")) Then
   If String.Compare(text + TextLookup.a("ᓜ"), ar, True) = 0 Then
    Return True
   End If
   If String.Compare(text + TextLookup.a("ᓍ"), ar, True) = 0 Then
    Return True
   End If
   If String.Compare(text.Substring(0, text.Length - 1) + TextLookup.a("ᓒᓗᓐ"), ar, True) = 0 Then
    Return True
   End If
  Else
   If String.Compare(text + TextLookup.a("ᓎᓜ"), ar, True) = 0 Then
    Return True
   End If
   If String.Compare(text + TextLookup.a("ᓜ"), ar, True) = 0 Then
    Return True
   End If
   If String.Compare(text + TextLookup.a("ᓎᓍ"), ar, True) = 0 Then
    Return True
   End If
   If String.Compare(text + TextLookup.a("ᓒᓗᓐ"), ar, True) = 0 Then
    Return True
   End If
  End If
  ' Reached only when no direct or suffixed comparison matched in either direction.
  Return False

 End Function


End Class
