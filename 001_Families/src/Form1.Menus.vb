' Handles Form1's activation, its keyboard shortcuts, the double-click on the word list, and the
' File, Edit, View, Insert, Format and Table menus of the TX Text Control editor. Most click
' handlers pass straight on to TextControl1, or to Form1 helpers such as FileNew, RTBFileOpen,
' FileSave and RTBUndo. Each Popup handler sets Enabled and Checked from the control's state just
' before its menu opens. Several click handlers, among them the table column, row and split items,
' call GetItem() with no null check, so they depend on that popup having disabled them when the
' caret is not in a table. State shared with the rest of the form includes theToolBarHandler,
' FileHandler1, m_ActiveHeaderFooter, bEdited and sFilename.
Imports TXTextControl

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ' The handlers of Form1's menus, toolbar buttons, keys and list. The View, Insert, Format and
    ' Table bodies and the KeyDown and toolbar-width bodies come from the twin MainForm4
    ' (MainForm4.Menus.vb and MainForm4.EventHandlers.vb).

#Region "Form, keys and list"

    ''' <summary>
    ''' Runs on every activation, so the bar widths are matched and the toolbar buttons refreshed
    ''' each time the form regains focus, not only on the first showing.
    ''' </summary>
    Private Sub Form1_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' The two left bars are found by an item that each holds: Analyse and the phrases' label.
        Dim barAnalysis As DevComponents.DotNetBar.Bar = Nothing
        ' PhraseBar can give Nothing, which is why both bars are checked before any width is
        ' touched.
        Dim barPhrases As DevComponents.DotNetBar.Bar = PhraseBar()
        ' If more than one bar held ButtonItem1, the last one found would be the one kept.
        For Each oBar As DevComponents.DotNetBar.Bar In DotNetBarManager1.Bars
            If oBar.GetItem("ButtonItem1") IsNot Nothing Then barAnalysis = oBar
        Next
        If Not IsNothing(barAnalysis) AndAlso Not IsNothing(barPhrases) Then
            ' The phrase bar is put on the first dock line and refreshed before its Width is
            ' compared below.
            barPhrases.DockLine = 0
            barPhrases.Refresh()
            ' Only the narrower of the two left bars is widened, so they end up the same width.
            If barPhrases.Width > barAnalysis.Width Then
                ' For example, a phrase bar 180 wide and an analysis bar 150 wide leave both at
                ' 180.
                barAnalysis.Width = barPhrases.Width
            Else
                barPhrases.Width = barAnalysis.Width
            End If
        End If
        ' The toolbar can be Nothing, so the button refresh only runs once it exists.
        If Not IsNothing(theToolBarHandler.MainFormToolbar) Then theToolBarHandler.EnableToolbarButtons()
    End Sub

    Private Sub Form1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' The branch order matters here. The plain Ctrl+arrow tests ignore Shift, so
        ' Ctrl+Shift+Right and Ctrl+Shift+Left must be caught first. Their empty branches keep
        ' those keys away from the word jump and from PhraseKeyDown. Ctrl+L and Ctrl+K do not test
        ' Shift, so adding Shift still toggles the lists.
        If e.Control And e.KeyCode = System.Windows.Forms.Keys.L Then
            ListView1.Visible = Not ListView1.Visible
            ' The height is reset on every toggle, even when the list is being hidden. CInt rounds
            ' halves to even, so a client height of 806 gives 201.5 and then 202, where
            ' AnalyseCase's integer division gives 201.
            ListView1.Height = CInt(ClientSize.Height / 4)
        ElseIf e.Control And e.KeyCode = System.Windows.Forms.Keys.K Then
            ListView2.Visible = Not ListView2.Visible
            ' If ListView2 has fewer than two columns, the index throws and the resize is simply
            ' skipped.
            Try
                ' Both columns take 40% of ListView1's width, not ListView2's; a ListView1 500
                ' wide gives two columns of 200.
                ListView2.Columns(0).Width = CInt(ListView1.Width * 0.4)
                ListView2.Columns(1).Width = CInt(ListView1.Width * 0.4)
            Catch ex As Exception
            End Try
        ElseIf e.Control And e.Shift And e.KeyCode = System.Windows.Forms.Keys.Right Then
        ElseIf e.Control And e.Shift And e.KeyCode = System.Windows.Forms.Keys.Left Then
        ElseIf e.Control And e.KeyCode = System.Windows.Forms.Keys.Right Then
            ' MoveToSpace reads the character after the caret, so there must be one.
            If TextControl1.InputPosition.TextPosition + 1 < TextControl1.TextChars.Count Then MoveToSpace(1)
            ' The key is marked handled even at the end of the text, where the caret does not
            ' move.
            e.Handled = True
        ElseIf e.Control And e.KeyCode = System.Windows.Forms.Keys.Left Then
            ' At the start of the text there is nothing to move back over, so no jump is made.
            If TextControl1.InputPosition.TextPosition > 0 Then MoveToSpace(-1)
            e.Handled = True
        ElseIf e.Control And e.KeyCode = System.Windows.Forms.Keys.Down Then
            ' The line moves have no bounds check here, unlike the word jumps above.
            MoveToLine(1)
            e.Handled = True
        ElseIf e.Control And e.KeyCode = System.Windows.Forms.Keys.Up Then
            MoveToLine(-1)
            e.Handled = True
        ElseIf e.Alt Or e.Control Then
            ' Alt, Ctrl and Ctrl + Alt with a digit insert a phrase.
            PhraseKeyDown(e)
        End If
    End Sub

    ''' <summary>
    ''' BeginInvoke queues the refresh instead of running it inside this handler.
    ''' </summary>
    Private Sub TextControl1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextControl1.KeyDown
        ' A key can change what can be copied, pasted, undone or redone; the toolbar follows once
        ' the key has been handled.
        If Not IsNothing(theToolBarHandler.MainFormToolbar) Then BeginInvoke(New MethodInvoker(AddressOf theToolBarHandler.EnableToolbarButtons))
    End Sub

    ''' <summary>Selects the next place in the case text where the double-clicked word stands.</summary>
    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        ' Without a selected row there is no word to look for.
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        Dim sWord As String = ListView1.SelectedItems(0).Text
        ' The search starts just past the current selection, so repeated double-clicks step
        ' through the occurrences. With the word at 10 and 50 and the selection at 50, length 5,
        ' the search from 55 fails and the search from 0 selects the one at 10.
        If TextControl1.Find(sWord, TextControl1.Selection.Start + TextControl1.Selection.Length, FindOptions.None) < 0 Then
            TextControl1.Find(sWord, 0, FindOptions.None)
        End If
        ' Focus goes back to the text so the found selection is shown.
        TextControl1.Focus()
    End Sub

    Private Sub Open_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        RTBFileOpen()
    End Sub

    Private Sub Save_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        FileSave()
    End Sub

    Private Sub Paste_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' This pastes straight into the control, while the Edit menu's Paste goes through the
        ' form's own Paste method.
        TextControl1.Paste()
    End Sub

#End Region

#Region "File"

    ''' <summary>
    ''' New and Close share one handler, so closing the case leaves a new empty document.
    ''' </summary>
    Private Sub mnuFile_New_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_New.Click, mnuFile_Close.Click
        FileNew()
    End Sub

    Private Sub mnuFile_Open_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_Open.Click
        RTBFileOpen()
    End Sub

    Private Sub mnuFile_Save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_Save.Click
        ' The Save menu and the toolbar's Save both end in FileSave.
        Save_Click(sender, e)
    End Sub

    Private Sub mnuFile_SaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_SaveAs.Click
        Try
            ' FileSaveAs clears the dirty flag only when it wrote a file.
            FileHandler1.DocumentDirty = True
            ' Forcing the flag to True first means a flag that is still True afterwards shows the
            ' save did not happen, even for a document that was clean before.
            FileHandler1.FileSaveAs()
            If Not FileHandler1.DocumentDirty Then
                bEdited = False
                ' The title uses the name without its folder or extension; case1.rtf gives
                ' "Families: case1".
                sFilename = IO.Path.GetFileNameWithoutExtension(FileHandler1.DocumentFileName)
                Me.Text = "Families: " & sFilename
            End If
        Catch ex As Exception
            ' Any failure is shown to the user, and the title and bEdited stay as they were.
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub mnuFile_PageSetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_PageSetup.Click
        Dim oPageSetup As New PageSetup
        ' The dialog is tied to TextControl1, so the page settings apply to its document.
        oPageSetup.ShowDialog(TextControl1)
    End Sub

    Private Sub mnuFile_PrintPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_PrintPreview.Click
        PrintPreview()
    End Sub

    Private Sub mnuFile_Print_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_Print.Click
        Print()
    End Sub

    Private Sub mnuFile_Exit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_Exit.Click
        Me.Close()
    End Sub

#End Region

#Region "Edit"

    Private Sub mnuEdit_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEdit.Popup
        ' These flags are read fresh each time the menu opens, so the items follow the current
        ' selection and clipboard.
        mnuEdit_Undo.Enabled = CanUndo
        mnuEdit_Redo.Enabled = CanRedo
        mnuEdit_Cut.Enabled = CanCopy
        mnuEdit_Copy.Enabled = CanCopy
        mnuEdit_Paste.Enabled = CanPaste
        ' GetItem() with no argument looks at the input position, so Hyperlink is enabled only
        ' when the caret is in a link.
        mnuEdit_Hyperlink.Enabled = Not IsNothing(TextControl1.HypertextLinks.GetItem())
        mnuEdit_Target.Enabled = Not IsNothing(TextControl1.DocumentTargets.GetItem())
    End Sub

    Private Sub mnuEdit_Undo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEdit_Undo.Click
        RTBUndo()
    End Sub

    Private Sub mnuEdit_Redo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEdit_Redo.Click
        Redo()
    End Sub

    Private Sub mnuEdit_Cut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEdit_Cut.Click
        Cut()
    End Sub

    Private Sub mnuEdit_Copy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEdit_Copy.Click
        Copy()
    End Sub

    Private Sub mnuEdit_Paste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEdit_Paste.Click
        Paste()
    End Sub

    ''' <summary>Deletes the selection, or the character after the caret when nothing is selected.</summary>
    Private Sub mnuEdit_Delete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEdit_Delete.Click
        ' With nothing selected, the selection is widened to the one character after the caret,
        ' and that character is removed.
        If TextControl1.Selection.Length = 0 Then TextControl1.Selection.Length = 1
        TextControl1.Selection.Text = ""
    End Sub

    Private Sub mnuEdit_SelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEdit_SelectAll.Click
        TextControl1.SelectAll()
    End Sub

    Private Sub mnuEdit_Find_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEdit_Find.Click
        Find()
    End Sub

    Private Sub mnuEdit_Replace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEdit_Replace.Click
        TextControl1.Replace()
    End Sub

    ''' <summary>Changes the target address of the current hyperlink.</summary>
    Private Sub mnuEdit_Hyperlink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEdit_Hyperlink.Click
        Dim link As HypertextLink = TextControl1.HypertextLinks.GetItem()
        ' The menu item is normally disabled outside a link, but the check also covers a call made
        ' while the caret is elsewhere.
        If IsNothing(link) Then Exit Sub
        Dim sTarget As String = InputBox("Link to:", "Edit Hyperlink", link.Target)
        ' InputBox returns an empty string on Cancel, so a link's address can never be set to
        ' empty this way.
        If sTarget <> "" Then link.Target = sTarget
    End Sub

    Private Sub mnuEdit_Target_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEdit_Target.Click
        Try
            '//get the DocumentTarget at the current input position
            Dim field As DocumentTarget = TextControl1.DocumentTargets.GetItem()

            If IsNothing(field) = False Then
                '//ask for the new name of the target
                Dim key As String = InputBox(mnuEdit_Target.Text, "", field.Name)

                ' An empty answer, including Cancel, leaves the name unchanged.
                If key <> "" Then
                    '//commit the new value
                    field.Name = key
                End If
            End If

        Catch Exception As Exception
            MsgBox(Exception.Message)
        End Try
    End Sub

#End Region

#Region "View"

    Private Sub mnuView_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuView.Popup
        '//set checked property for individual items
        mnuView_Normal.Checked = TextControl1.ViewMode = ViewMode.Normal
        mnuView_PageLayout.Checked = TextControl1.ViewMode = ViewMode.PageView
        ' The toolbar and status bar may not exist; AndAlso stops Visible being read from Nothing.
        mnuView_Toolbar.Checked = Not IsNothing(theToolBarHandler.MainFormToolbar) AndAlso theToolBarHandler.MainFormToolbar.Visible
        mnuView_ButtonBar.Checked = TxButtonBar1.Visible
        mnuView_StatusBar.Checked = Not IsNothing(m_MainFormStatusBar) AndAlso m_MainFormStatusBar.Visible
        mnuView_Ruler.Checked = TxRulerBar1.Visible
    End Sub

    Private Sub mnuView_Normal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuView_Normal.Click
        '//set the view mode to normal view
        TextControl1.ViewMode = ViewMode.Normal
    End Sub

    Private Sub mnuView_PageLayout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuView_PageLayout.Click
        '//set the view mode to page layout view
        TextControl1.ViewMode = ViewMode.PageView
    End Sub

    Private Sub mnuView_HeadersAndFooters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuView_HeadersAndFooters.Click
        Try
            '//if no HeadersAndFooters exist, create headers and footers
            If TextControl1.HeadersAndFooters.Count() = 0 Then
                ' The four header and footer types are combined as flags and added in one call,
                ' and only when none exist, so repeated clicks do not add them again.
                TextControl1.HeadersAndFooters.Add(HeaderFooterType.Header Or HeaderFooterType.FirstPageHeader Or HeaderFooterType.Footer Or HeaderFooterType.FirstPageFooter)
            End If

            '//set the style of headers and footers
            TextControl1.HeadersAndFooters.Styles = CType(32768, HeaderFooterStyles)

            '//try to set cursor to the first page header
            Dim section As HeaderFooter = TextControl1.HeadersAndFooters.GetItem(HeaderFooterType.FirstPageHeader)
            '//if there is no first page header take the header
            If IsNothing(section) Then
                ' A document without a first-page header falls back to the ordinary header.
                section = TextControl1.HeadersAndFooters.GetItem(HeaderFooterType.Header)
            End If

            If IsNothing(section) = False Then
                '//activate the header or footer
                section.Activate()
                ' The activated section is kept in m_ActiveHeaderFooter, the same field that the
                ' Format menu's header item overwrites.
                m_ActiveHeaderFooter = section
            End If
        Catch Exception As Exception
            MsgBox(Exception.Message)
        End Try
    End Sub

    Private Sub mnuView_Toolbar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuView_Toolbar.Click
        '//show or hide the toolbar
        If Not IsNothing(theToolBarHandler.MainFormToolbar) Then theToolBarHandler.MainFormToolbar.Visible = Not theToolBarHandler.MainFormToolbar.Visible
    End Sub

    Private Sub mnuView_ButtonBar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuView_ButtonBar.Click
        '//show or hide the button bar
        TxButtonBar1.Visible = Not TxButtonBar1.Visible
    End Sub

    Private Sub mnuView_StatusBar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuView_StatusBar.Click
        '//show or hide the status bar
        If Not IsNothing(m_MainFormStatusBar) Then m_MainFormStatusBar.Visible = Not m_MainFormStatusBar.Visible
    End Sub

    Private Sub mnuView_Ruler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuView_Ruler.Click
        '//show or hide the rulers
        TxRulerBar1.Visible = Not TxRulerBar1.Visible
        ' The second ruler copies the first one's new state, so both show or hide together even if
        ' they were out of step before.
        TxRulerBar2.Visible = TxRulerBar1.Visible
    End Sub

    Private Sub mnuView_Zoom_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuView_Zoom.Popup
        '//check the current zoom factor
        mnuView_Zoom_25.Checked = (TextControl1.ZoomFactor = 25)
        ' Only exact matches are checked, so a zoom of 110 leaves every item unchecked.
        mnuView_Zoom_50.Checked = (TextControl1.ZoomFactor = 50)
        mnuView_Zoom_75.Checked = (TextControl1.ZoomFactor = 75)
        mnuView_Zoom_100.Checked = (TextControl1.ZoomFactor = 100)
        mnuView_Zoom_125.Checked = (TextControl1.ZoomFactor = 125)
        mnuView_Zoom_150.Checked = (TextControl1.ZoomFactor = 150)
        mnuView_Zoom_175.Checked = (TextControl1.ZoomFactor = 175)
        mnuView_Zoom_200.Checked = (TextControl1.ZoomFactor = 200)
    End Sub

    ''' <summary>The zoom is read from the clicked item's caption, "25%" to "200%".</summary>
    Private Sub mnuView_Zoom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuView_Zoom_25.Click, mnuView_Zoom_50.Click, mnuView_Zoom_75.Click, mnuView_Zoom_100.Click, mnuView_Zoom_150.Click, mnuView_Zoom_200.Click, mnuView_Zoom_175.Click, mnuView_Zoom_125.Click
        '//set the zoom factor
        TextControl1.ZoomFactor = CInt(DirectCast(sender, MenuItem).Text.TrimEnd("%"c))
    End Sub

#End Region

#Region "Insert"

    Private Sub mnuInsert_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuInsert.Popup
        '//check if entries can be added
        Try
            ' If these checks throw, the error is ignored and both items keep their previous
            ' Enabled state.
            mnuInsert_Hyperlink.Enabled = TextControl1.HypertextLinks.CanAdd
            mnuInsert_Target.Enabled = TextControl1.DocumentTargets.CanAdd
        Catch Exception As Exception

        End Try
    End Sub

    Private Sub mnuInsert_File_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuInsert_File.Click
        Try
            ' Errors from the insert, such as an unreadable file, are shown in a message box.
            FileHandler1.Insert()
        Catch Exception As Exception
            MsgBox(Exception.Message)
        End Try
    End Sub

    Private Sub mnuInsert_Image_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuInsert_Image.Click
        '//create a new image object
        Dim newImage As New TXTextControl.Image

        '//insert the new image
        TextControl1.Images.Add(newImage, TXTextControl.HorizontalAlignment.Left, -1, CType(3, ImageInsertionMode))
    End Sub

    Private Sub mnuInsert_TextFrame_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuInsert_TextFrame.Click
        '//create a new TextFrame object
        Dim frame As TextFrame = New TextFrame(New Size(2000, 1000))

        '//insert the new TextFrame
        TextControl1.TextFrames.Add(frame, TXTextControl.HorizontalAlignment.Left, -1, CType(3, TextFrameInsertionMode))
    End Sub

    ''' <summary>Asks for the link's text (the selection by default) and its address.</summary>
    Private Sub mnuInsert_Hyperlink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuInsert_Hyperlink.Click
        Try
            ' The selection is offered as the link's text; an empty answer or Cancel in either box
            ' stops before anything is added.
            Dim sText As String = InputBox("Text to display:", "Insert Hyperlink", TextControl1.Selection.Text)
            If sText = "" Then Exit Sub
            Dim sTarget As String = InputBox("Link to:", "Insert Hyperlink", "")
            If sTarget = "" Then Exit Sub
            ' The link is only added once both its text and its address are non-empty.
            TextControl1.HypertextLinks.Add(New HypertextLink(sText, sTarget))
        Catch exception As Exception
            MsgBox(exception.Message)
        End Try
    End Sub

    Private Sub mnuInsert_Target_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuInsert_Target.Click
        Try
            '//get the Name value for the new target
            Dim key As String = InputBox(mnuInsert_Target.Text, "", "")

            ' An empty name, including Cancel, adds no target.
            If key <> "" Then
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

    Private Sub mnuInsert_PageBreak_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuInsert_PageBreak.Click
        ' A form feed is the page break.
        TextControl1.Selection.Text = ControlChars.FormFeed
    End Sub

#End Region

#Region "Format"

    Private Sub mnuFormat_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormat.Popup
        '//check if items are enabled
        mnuFormat_Image.Enabled = Not IsNothing(TextControl1.Images.GetItem)
        mnuFormat_TextFrame.Enabled = Not IsNothing(TextControl1.TextFrames.GetItem)

        ' The check mark mirrors the control's current marker-line setting each time the menu
        ' opens.
        mnuFormat_TextFrameMarkerLines.Checked = TextControl1.TextFrameMarkerLines

        Try
            ' Or, unlike OrElse, evaluates both lookups. If either throws, the item keeps its last
            ' Enabled state.
            mnuFormat_HeadersAndFooters.Enabled = Not IsNothing(TextControl1.HeadersAndFooters.GetItem(HeaderFooterType.Header)) Or Not IsNothing(TextControl1.HeadersAndFooters.GetItem(HeaderFooterType.Footer))
        Catch Exception As Exception

        End Try
    End Sub

    Private Sub mnuFormat_Character_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormat_Character.Click
        TextControl1.FontDialog()
    End Sub

    Private Sub mnuFormat_Paragraph_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormat_Paragraph.Click
        TextControl1.ParagraphFormatDialog()
    End Sub

    Private Sub mnuFormat_Tabs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormat_Tabs.Click
        TextControl1.TabDialog()
    End Sub

    ''' <summary>Activates the page header, or the footer when there is no header.</summary>
    Private Sub mnuFormat_HeadersAndFooters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormat_HeadersAndFooters.Click
        ' The header wins over the footer. The chosen section replaces whatever
        ' m_ActiveHeaderFooter held from the View menu.
        m_ActiveHeaderFooter = TextControl1.HeadersAndFooters.GetItem(HeaderFooterType.Header)
        If IsNothing(m_ActiveHeaderFooter) Then m_ActiveHeaderFooter = TextControl1.HeadersAndFooters.GetItem(HeaderFooterType.Footer)
        If Not IsNothing(m_ActiveHeaderFooter) Then m_ActiveHeaderFooter.Activate()
    End Sub

    Private Sub mnuFormat_BulletsAndNumbering_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormat_BulletsAndNumbering.Popup
        '//indent list items
        mnuFormat_BulletsAndNumbering_IncreaseLevel.Enabled = Not TextControl1.Selection.ListFormat.Type = ListType.None And TextControl1.Selection.ListFormat.Level < 10
        ' Inside a list, Increase is enabled for levels 1 to 9 and Decrease for levels 2 and up;
        ' at level 10 only Decrease is available, and outside a list neither is.
        mnuFormat_BulletsAndNumbering_DecreaseLevel.Enabled = Not TextControl1.Selection.ListFormat.Type = ListType.None And TextControl1.Selection.ListFormat.Level > 1
    End Sub

    Private Sub mnuFormat_BulletsAndNumbering_Attributes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormat_BulletsAndNumbering_Attributes.Click
        TextControl1.ListFormatDialog()
    End Sub

    Private Sub mnuFormat_BulletsAndNumbering_IncreaseLevel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormat_BulletsAndNumbering_IncreaseLevel.Click
        TextControl1.Selection.ListFormat.Level += 1
        ' Each level step also shifts the left indent by one hanging indent; a left indent of 360
        ' with a hanging indent of 360 becomes 720.
        TextControl1.Selection.ListFormat.LeftIndent += TextControl1.Selection.ListFormat.HangingIndent
    End Sub

    Private Sub mnuFormat_BulletsAndNumbering_DecreaseLevel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormat_BulletsAndNumbering_DecreaseLevel.Click
        ' This undoes IncreaseLevel exactly, as long as the hanging indent has not changed in
        ' between.
        TextControl1.Selection.ListFormat.Level -= 1
        TextControl1.Selection.ListFormat.LeftIndent -= TextControl1.Selection.ListFormat.HangingIndent
    End Sub

    Private Sub mnuFormat_BulletsAndNumbering_ArabicNumbers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormat_BulletsAndNumbering_ArabicNumbers.Click
        ' The type is set to Numbered first, so the number format also turns a paragraph that is
        ' not yet a list into a numbered one.
        TextControl1.Selection.ListFormat.Type = ListType.Numbered
        TextControl1.Selection.ListFormat.NumberFormat = NumberFormat.ArabicNumbers
    End Sub

    Private Sub mnuFormat_BulletsAndNumbering_CapitalLetters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormat_BulletsAndNumbering_CapitalLetters.Click
        TextControl1.Selection.ListFormat.Type = ListType.Numbered
        TextControl1.Selection.ListFormat.NumberFormat = NumberFormat.CapitalLetters
    End Sub

    Private Sub mnuFormat_BulletsAndNumbering_Letters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormat_BulletsAndNumbering_Letters.Click
        TextControl1.Selection.ListFormat.Type = ListType.Numbered
        TextControl1.Selection.ListFormat.NumberFormat = NumberFormat.Letters
    End Sub

    Private Sub mnuFormat_BulletsAndNumbering_RomanNumbers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormat_BulletsAndNumbering_RomanNumbers.Click
        TextControl1.Selection.ListFormat.Type = ListType.Numbered
        TextControl1.Selection.ListFormat.NumberFormat = NumberFormat.RomanNumbers
    End Sub

    Private Sub mnuFormat_BulletsAndNumbering_SmallRomanNumbers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormat_BulletsAndNumbering_SmallRomanNumbers.Click
        TextControl1.Selection.ListFormat.Type = ListType.Numbered
        TextControl1.Selection.ListFormat.NumberFormat = NumberFormat.SmallRomanNumbers
    End Sub

    Private Sub mnuFormat_BulletsAndNumbering_Bullets_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormat_BulletsAndNumbering_Bullets.Click
        ' Only the type changes, and the number format is left as it was.
        TextControl1.Selection.ListFormat.Type = ListType.Bulleted
    End Sub

    Private Sub mnuFormat_Styles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormat_Styles.Click
        '//show the formatting styles dialog
        TextControl1.FormattingStylesDialog()
    End Sub

    Private Sub mnuFormat_Image_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormat_Image.Click
        TextControl1.ImageAttributesDialog()
    End Sub

    Private Sub mnuFormat_TextFrame_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormat_TextFrame.Click
        TextControl1.TextFrameAttributesDialog()
    End Sub

    Private Sub mnuFormat_TextFrameMarkerLines_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormat_TextFrameMarkerLines.Click
        TextControl1.TextFrameMarkerLines = Not TextControl1.TextFrameMarkerLines
    End Sub

    Private Sub mnuFormat_TextColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormat_TextColor.Click
        ' The argument picks which colour changes: 0 for the text here, 1 for the document
        ' background and 2 for the text background, as the three Format items pass them.
        RTBColourText(0)
    End Sub

    Private Sub mnuFormat_DocumentBackgroundColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormat_DocumentBackgroundColor.Click
        RTBColourText(1)
    End Sub

    Private Sub mnuFormat_TextBackgroundColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormat_TextBackgroundColor.Click
        RTBColourText(2)
    End Sub

#End Region

#Region "Table"

    Private Sub mnuTable_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTable.Popup
        '//check if items are enabled
        Dim currentTable As Table = TextControl1.Tables.GetItem
        ' GetItem gives Nothing when the caret is not in a table, and every table item below is
        ' enabled only from a table that was found.
        mnuTable_Properties.Enabled = Not IsNothing(currentTable)

        mnuTable_GridLines.Checked = TextControl1.Tables.GridLines

        If IsNothing(currentTable) Then
            mnuTable_Split.Enabled = False
        Else
            ' Split is also disabled inside a table that cannot be split at the caret.
            mnuTable_Split.Enabled = currentTable.CanSplit
        End If
    End Sub

    Private Sub mnuTable_Insert_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTable_Insert.Popup
        '//check if entries can be added
        mnuTable_Insert_Table.Enabled = TextControl1.Tables.CanAdd

        Dim currentTable As Table = TextControl1.Tables.GetItem
        If IsNothing(currentTable) Then
            mnuTable_Insert_ColumnToTheLeft.Enabled = False
            mnuTable_Insert_ColumnToTheRight.Enabled = False
            mnuTable_Insert_RowAbove.Enabled = False
            mnuTable_Insert_RowBelow.Enabled = False
        Else
            ' The column and row items are enabled only inside a table, because their click
            ' handlers call GetItem() without checking for Nothing.
            mnuTable_Insert_ColumnToTheLeft.Enabled = currentTable.Columns.CanAdd
            mnuTable_Insert_ColumnToTheRight.Enabled = currentTable.Columns.CanAdd
            mnuTable_Insert_RowAbove.Enabled = currentTable.Rows.CanAdd
            mnuTable_Insert_RowBelow.Enabled = currentTable.Rows.CanAdd
        End If
    End Sub

    ''' <summary>Asks for the rows and columns of the new table and inserts it at the caret.</summary>
    Private Sub mnuTable_Insert_Table_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTable_Insert_Table.Click
        ' The dialog is built in code. Using disposes the form and its controls once the dialog
        ' closes, whichever button ended it.
        Using frmCreateTable As New Form, udRows As New NumericUpDown, udColumns As New NumericUpDown, btnOK As New Button, btnCancel As New Button
            frmCreateTable.Text = "Insert Table"
            frmCreateTable.FormBorderStyle = FormBorderStyle.FixedDialog
            frmCreateTable.StartPosition = FormStartPosition.CenterParent
            frmCreateTable.ClientSize = New Size(220, 100)
            ' The two NumericUpDowns must come first in this array, because the loop below pairs
            ' aControls(0) and aControls(1) with the Rows and Columns labels.
            Dim aControls() As Control = {udRows, udColumns, btnOK, btnCancel}
            For i As Integer = 0 To 1
                Dim oLabel As New Label
                oLabel.Text = If(i = 0, "Rows:", "Columns:")
                ' Rows sit 28 pixels apart, which puts the Rows label at y 12 and the Columns
                ' label at y 40.
                oLabel.SetBounds(10, 12 + i * 28, 70, 20)
                frmCreateTable.Controls.Add(oLabel)
                With CType(aControls(i), NumericUpDown)
                    .SetBounds(90, 10 + i * 28, 60, 20)
                    ' Each count runs from 1 to 100 and starts at 2, so a 2 by 2 table is the
                    ' default.
                    .Minimum = 1
                    .Maximum = 100
                    .Value = 2
                End With
            Next
            btnOK.Text = "OK"
            ' Because the buttons carry a DialogResult, clicking either one closes the dialog with
            ' that result, with no Click handler needed.
            btnOK.DialogResult = DialogResult.OK
            btnOK.SetBounds(50, 70, 75, 24)
            btnCancel.Text = "Cancel"
            btnCancel.DialogResult = DialogResult.Cancel
            btnCancel.SetBounds(135, 70, 75, 24)
            frmCreateTable.Controls.AddRange(aControls)
            ' Enter acts as OK and Escape as Cancel.
            frmCreateTable.AcceptButton = btnOK
            frmCreateTable.CancelButton = btnCancel
            If frmCreateTable.ShowDialog(Me) = DialogResult.OK Then
                ' NumericUpDown values are Decimal, so they are converted to Integer for
                ' Tables.Add.
                TextControl1.Tables.Add(CInt(udRows.Value), CInt(udColumns.Value))
            End If
        End Using
    End Sub

    Private Sub mnuTable_Insert_ColumnToTheLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTable_Insert_ColumnToTheLeft.Click
        ' GetItem() is not checked here; the Insert popup has already disabled this item outside a
        ' table.
        TextControl1.Tables.GetItem().Columns.Add(TableAddPosition.Before)
    End Sub

    Private Sub mnuTable_Insert_ColumnToTheRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTable_Insert_ColumnToTheRight.Click
        TextControl1.Tables.GetItem().Columns.Add(TableAddPosition.After)
    End Sub

    Private Sub mnuTable_Insert_RowAbove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTable_Insert_RowAbove.Click
        TextControl1.Tables.GetItem.Rows.Add(TableAddPosition.Before, 1)
    End Sub

    Private Sub mnuTable_Insert_RowBelow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTable_Insert_RowBelow.Click
        TextControl1.Tables.GetItem.Rows.Add(TableAddPosition.After, 1)
    End Sub

    Private Sub mnuTable_Delete_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTable_Delete.Popup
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

    Private Sub mnuTable_Delete_Table_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTable_Delete_Table.Click
        TextControl1.Tables.Remove()
    End Sub

    Private Sub mnuTable_Delete_Column_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTable_Delete_Column.Click
        ' As with the insert items, this relies on the Delete popup having disabled it outside a
        ' table.
        TextControl1.Tables.GetItem().Columns.Remove()
    End Sub

    Private Sub mnuTable_Delete_Rows_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTable_Delete_Rows.Click
        TextControl1.Tables.GetItem().Rows.Remove()
    End Sub

    Private Sub mnuTable_Split_Above_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTable_Split_Above.Click
        ' Split is reached only when the Table popup found a table that can be split.
        TextControl1.Tables.GetItem().Split(TableAddPosition.Before)
    End Sub

    Private Sub mnuTable_Split_Below_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTable_Split_Below.Click
        TextControl1.Tables.GetItem().Split(TableAddPosition.After)
    End Sub

#End Region

End Class
