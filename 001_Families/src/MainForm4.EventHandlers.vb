' Handles the main form's menu clicks, keyboard shortcuts, startup and list sorting for a
' TXTextControl editor surrounded by DotNetBar bars. InitializeEditor lays out the controls, reads
' stored settings into AppState, sets up both list views and a category list box, and calls
' LoadMenuItems, which turns each line of a data file into a numbered button on one bar.
' HandleKeyDown then matches Alt, Ctrl and Ctrl+Alt key presses against those button labels and
' runs the matching item through RunMenuItem. The open and save-as handlers share the
' _hasUnsavedChanges flag and hand file work to _session, and SortByColumn marks the last sorted
' ListView1 header.
Imports System.Diagnostics
Imports TXTextControl

Imports System.IO
Partial Public Class MainForm4
    Inherits System.Windows.Forms.Form

#Region " Event Handler "

    ''' <summary>
    ''' The ListView1 header that currently carries a two-character sort marker; SortByColumn strips
    ''' the marker from it before marking the newly clicked column.
    ''' </summary>
    Private _lastClickedColumn As ColumnHeader
    Private _rulersVisible As Boolean
    Private _appState As RibbonMenuController
    Private _pendingItems As System.Collections.ArrayList
    ''' <summary>
    ''' Cleared by both the open and save-as handlers; ConfirmDiscardChanges asks its question only
    ''' while this is True.
    ''' </summary>
    Private _hasUnsavedChanges As Boolean
    ''' <summary>
    ''' Flipped by Ctrl+W in HandleKeyDown, which shows the new value in a message box.
    ''' </summary>
    Private _debugMode As Boolean
    Private _currentBar As DevComponents.DotNetBar.Bar
    Private _buttonBar2 As TXTextControl.ButtonBar
    ''' <summary>
    ''' Receives TextControl1 in InitializeEditor and performs the open and save-as work for the
    ''' menu handlers.
    ''' </summary>
    Private _session As DocumentManager

    ''' <summary>
    ''' Runs on File &gt; Open. If there are unsaved changes, it asks a Yes/No question with No as
    ''' the default button, and a Yes answer goes through the save-as path first.
    ''' </summary>
    Private Sub ConfirmDiscardChanges(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFile_Open.Click

        If _hasUnsavedChanges Then
            If MessageBox.Show(TextLookup.GetString("ᓂᓘᓞᓛᒉᓝᓎᓡᓝᒉᓑᓊᓜᒉᓌᓑᓊᓗᓐᓎᓍᒗᒉᒉᒭᓘᒉᓢᓘᓞᒉᓠᓊᓗᓝᒉᓝᓘᒉᓜᓊᓟᓎᒉᓢᓘᓞᓛᒉᓌᓑᓊᓗᓐᓎᓜᒨ"), TextLookup.GetString("ᒬᓊᓜᓎᒉᓌᓑᓊᓗᓐᓎᓍ"), _
           MessageBoxButtons.YesNo, MessageBoxIcon.Question, _
           MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then ResetModified(sender, e)
            ' The flag is cleared whether the user answered Yes or No, so a No answer discards the
            ' changes without asking again.
            _hasUnsavedChanges = False
        End If

        _session.OpenDocument()
        ' Each open starts with a fresh, empty pending list.
        _pendingItems = New ArrayList
    End Sub

    ''' <summary>
    ''' Runs on File &gt; Save As and is also called by ConfirmDiscardChanges. The flag is cleared
    ''' before SaveDocumentAs runs.
    ''' </summary>
    Private Sub ResetModified(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFile_SaveAs.Click
        _hasUnsavedChanges = False
        _session.SaveDocumentAs()

    End Sub


    Private Sub AppPaths(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPaste.Click
        TextControl1.Paste()

    End Sub

    Private Sub SyncToolbarWidths(ByVal sender As Object, ByVal e As System.EventArgs)
        DotNetBarManager1.Bars(TextLookup.GetString("ᓋᓊᓛᒜ")).DockLine = 0
        DotNetBarManager1.Bars(TextLookup.GetString("ᓋᓊᓛᒜ")).Refresh()

        Dim uterus As DevComponents.DotNetBar.Bar = DotNetBarManager1.Bars(TextLookup.GetString("ᓋᓊᓛᒚ"))
        Dim bar3 As DevComponents.DotNetBar.Bar = DotNetBarManager1.Bars(TextLookup.GetString("ᓋᓊᓛᒜ"))
        ' For example, with widths of 300 and 250, both bars end up 300 wide. InitializeEditor
        ' repeats this same comparison.
        If bar3.Width > uterus.Width Then
            uterus.Width = bar3.Width
        Else
            bar3.Width = uterus.Width
        End If

        Dim bi As DevComponents.DotNetBar.ButtonItem = CType(DotNetBarManager1.GetItem(TextLookup.GetString("ᒫᓞᓝᓝᓘᓗᒲᓝᓎᓖᒛᒚ")), DevComponents.DotNetBar.ButtonItem)
        bi.Size = New System.Drawing.Size(uterus.Width, bi.Size.Height)
        bi = CType(DotNetBarManager1.GetItem(TextLookup.GetString("ᒫᓞᓝᓝᓘᓗᒲᓝᓎᓖᒛᒛ")), DevComponents.DotNetBar.ButtonItem)
        bi.Size = New System.Drawing.Size(uterus.Width, bi.Size.Height)
        bi = CType(DotNetBarManager1.GetItem(TextLookup.GetString("ᒫᓞᓝᓝᓘᓗᒲᓝᓎᓖᒚ")), DevComponents.DotNetBar.ButtonItem)
        bi.Size = New System.Drawing.Size(uterus.Width, bi.Size.Height)

    End Sub

    ''' <summary>
    ''' The branches are tested in order, so the specific Ctrl combinations and the two empty
    ''' Ctrl+Shift+arrow branches are checked before the general Ctrl+Alt, Alt and Ctrl searches.
    ''' The empty branches keep Ctrl+Shift+Right/Left from reaching the Ctrl+Right/Left navigation.
    ''' </summary>
    Private Sub HandleKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.Control And e.KeyCode = System.Windows.Forms.Keys.W Then
            _debugMode = Not _debugMode
            MessageBox.Show(TextLookup.GetString("ᒲᓗᓌᓕᓞᓍᓎᒉᓊᓕᓕᒉᓠᓘᓛᓍᓜᒉᒑᓒᓗᓌᓕᓞᓍᓒᓗᓐᒉᓖᓞᓕᓝᓒᓙᓕᓎᓜᒒᒉᒦᒉ") & _debugMode.ToString())
        ElseIf e.Control And e.KeyCode = System.Windows.Forms.Keys.L Then
            ListView1.Visible = Not ListView1.Visible
            ' Each toggle resets the height to a quarter of the client area, for example 200
            ' pixels for an 800-pixel client height.
            ListView1.Height = CInt(ClientSize.Height / 4)
        ElseIf e.Control And e.KeyCode = System.Windows.Forms.Keys.K Then
            ListView2.Visible = Not ListView2.Visible
            Try
                ' Both ListView2 columns are sized to 40% of ListView1's width. Any exception
                ' here, such as a missing column, is ignored.
                ListView2.Columns(0).Width = CInt(ListView1.Width * 0.4)
                ListView2.Columns(1).Width = CInt(ListView1.Width * 0.4)
            Catch ex As Exception
            End Try
        ElseIf e.Control And e.Shift And e.KeyCode = System.Windows.Forms.Keys.Right Then
        ElseIf e.Control And e.Shift And e.KeyCode = System.Windows.Forms.Keys.Left Then
        ElseIf e.Control And e.KeyCode = System.Windows.Forms.Keys.Right Then
            ' Ctrl plus an arrow key moves by one step: +1 or -1 horizontally for Right and Left,
            ' and vertically for Down and Up.
            NavigateHorizontal(1)
        ElseIf e.Control And e.KeyCode = System.Windows.Forms.Keys.Left Then
            NavigateHorizontal(-1)
        ElseIf e.Control And e.KeyCode = System.Windows.Forms.Keys.Down Then
            NavigateVertical(1)
        ElseIf e.Control And e.KeyCode = System.Windows.Forms.Keys.Up Then
            NavigateVertical(-1)
        ElseIf e.Alt And e.Control Then
            Try
                For Each bi As DevComponents.DotNetBar.BaseItem In DotNetBarManager1.Bars(TextLookup.GetString("ᓋᓊᓛᒜ")).Items
                    If bi.Text.Length > 14 AndAlso bi.Text.Substring(0, 14) = TextLookup.GetString("ᒬᓝᓛᓕᒉᒔᒉᒪᓕᓝᒉᒔᒉ") & Chr(e.KeyValue) Then
                        RunMenuItem(bi, New EventArgs)
                        Exit For
                    End If
                Next
                ' The key is marked handled after the search, even if no item matched.
                e.Handled = True
            Catch ex As Exception
            End Try
        ElseIf e.Alt And e.KeyCode = System.Windows.Forms.Keys.X Then
            ' Alt+X runs a newly built button item rather than one taken from the bar.
            RunMenuItem(New DevComponents.DotNetBar.ButtonItem(TextLookup.GetString("ᒫᓞᓝᓝᓘᓗᒲᓝᓎᓖᒛᒙ")), New EventArgs)
        ElseIf e.Alt Then
            Try
                For Each bi As DevComponents.DotNetBar.BaseItem In DotNetBarManager1.Bars(TextLookup.GetString("ᓋᓊᓛᒜ")).Items
                    If bi.Text.Substring(0, 7) = TextLookup.GetString("ᒪᓕᓝᒉᒔᒉ") & Chr(e.KeyValue) Then
                        RunMenuItem(bi, New EventArgs)
                        e.Handled = True
                        Exit For
                    End If
                Next
            Catch ex As Exception
            End Try
        ElseIf e.Control Then
            Try
                For Each bi As DevComponents.DotNetBar.BaseItem In DotNetBarManager1.Bars(TextLookup.GetString("ᓋᓊᓛᒜ")).Items
                    If bi.Text.Substring(0, 8) = TextLookup.GetString("ᒬᓝᓛᓕᒉᒔᒉ") & Chr(e.KeyValue) Then
                        RunMenuItem(bi, New EventArgs)
                        e.Handled = True
                        Exit For
                    End If
                Next
            Catch ex As Exception
            End Try
        End If

    End Sub

    Private Sub InitializeEditor(ByVal sender As Object, ByVal e As System.EventArgs)
        ' KeyPreview lets the form receive key events before the focused control does.
        Me.KeyPreview = True
        ListView1.Visible = False
        ListView2.Visible = False
        barTopDockSite.SendToBack()
        TextControl1.BringToFront()
        ListView1.BringToFront()
        ListView2.BringToFront()
        ' The document can be read and selected but not edited.
        TextControl1.EditMode = TXTextControl.EditMode.ReadAndSelect
        ' Gives _appState the form and the bar it needs.
        _appState.Document = Me
        _currentBar = DotNetBarManager1.Bars(TextLookup.GetString("ᓋᓊᓛᒛ"))
        _appState.Ribbon = _currentBar
        TextControl1.RulerBar = TxRulerBar1
        TextControl1.RulerBar = TxRulerBar2
        _buttonBar2 = TxButtonBar1
        TextControl1.ButtonBar = _buttonBar2
        _session.TextControl(TextControl1)
        TextControl1.ViewMode = TXTextControl.ViewMode.SimpleControl
        AppState.LoadSettings()
        AppState.DisplayMode = AppState.ReadSetting(TextLookup.GetString("ᒼᓎᓝᓝᓒᓗᓐᓜ"), TextLookup.GetString("ᒵᓊᓗᓐᓞᓊᓐᓎ"), 1)
        AppState.ScaleFactor1 = 1.0F
        AppState.ScaleFactor2 = 1.0F
        AppState.ScaleFactor3 = 1.0F
        AppState.ScaleFactor4 = 1.0F
        AppState.MarkersEnabled = AppState.ReadSetting(TextLookup.GetString("ᒼᓎᓝᓝᓒᓗᓐᓜ"), TextLookup.GetString("ᒼᓢᓗᓘᓗᓢᓖᓜ"), True)
        _rulersVisible = AppState.ReadSetting(TextLookup.GetString("ᒼᓎᓝᓝᓒᓗᓐᓜ"), TextLookup.GetString("ᒷᓘᓒᓜᓎ"), True)
        AppState.ShowTotals = AppState.ReadSetting(TextLookup.GetString("ᒼᓎᓝᓝᓒᓗᓐᓜ"), TextLookup.GetString("ᒽᓘᓝᓊᓕᒉᒬᓘᓞᓗᓝ"), True)
        AppState.UseColorHighlight = AppState.ReadSetting(TextLookup.GetString("ᒼᓎᓝᓝᓒᓗᓐᓜ"), TextLookup.GetString("ᒲᓗᓌᓕᓞᓍᓎᒉᓌᓘᓕᓘᓞᓛᒉᓛᓎᓖᓎᓍᓒᓎᓜ"), True)
        AppState.ShowOptionsAtStartup = AppState.ReadSetting(TextLookup.GetString("ᒼᓎᓝᓝᓒᓗᓐᓜ"), TextLookup.GetString("ᒼᓑᓘᓠᒉᒬᓊᓜᓎᒉᒶᓘᓍᓎ"), True)
        AppState.CaseMode = AppState.ReadSetting(TextLookup.GetString("ᒼᓎᓝᓝᓒᓗᓐᓜ"), TextLookup.GetString("ᒬᓊᓜᓎᒉᒶᓘᓍᓎ"), 0)
        ' The spinners show the four scale factors, which were reset to 1.0 just above rather than
        ' read from settings.
        NumericUpDown1.Value = CDec(AppState.ScaleFactor1)
        NumericUpDown2.Value = CDec(AppState.ScaleFactor2)
        NumericUpDown3.Value = CDec(AppState.ScaleFactor3)
        NumericUpDown4.Value = CDec(AppState.ScaleFactor4)
        Dim uterus, bar3 As DevComponents.DotNetBar.Bar
        Dim bi As DevComponents.DotNetBar.ButtonItem = CType(DotNetBarManager1.GetItem(TextLookup.GetString("ᒫᓞᓝᓝᓘᓗᒲᓝᓎᓖᒚᒞ")), DevComponents.DotNetBar.ButtonItem)
        bi.Checked = AppState.MarkersEnabled
        bi = CType(DotNetBarManager1.GetItem(TextLookup.GetString("ᒫᓞᓝᓝᓘᓗᒲᓝᓎᓖᒚᒟ")), DevComponents.DotNetBar.ButtonItem)
        bi.Checked = _rulersVisible
        bi = CType(DotNetBarManager1.GetItem(TextLookup.GetString("ᒫᓞᓝᓝᓘᓗᒲᓝᓎᓖᒚᒠ")), DevComponents.DotNetBar.ButtonItem)
        bi.Checked = False
        bi.Visible = False
        bi = CType(DotNetBarManager1.GetItem(TextLookup.GetString("ᒫᓞᓝᓝᓘᓗᒲᓝᓎᓖᒚᒡ")), DevComponents.DotNetBar.ButtonItem)
        AppState.UseColorHighlight = False
        bi.Checked = AppState.UseColorHighlight
        bi.Visible = False
        AppState.LoadWordList()
        AppState.BuildIndex()
        ListView1.Clear()
        ListView1.AllowColumnReorder = True
        ListView1.CheckBoxes = False
        ListView1.GridLines = True
        ListView1.Sorting = Windows.Forms.SortOrder.Ascending
        ' Column widths are fractions of ListView1's current width. For example, a width of 400
        ' gives columns of 100, 80, 80 and 80.
        ListView1.Columns.Add(TextLookup.GetString("ᓀᓘᓛᓍ"), CInt(ListView1.Width * 0.25), System.Windows.Forms.HorizontalAlignment.Left)
        ListView1.Columns.Add(TextLookup.GetString("ᒬᓘᓞᓗᓝᒉᓒᓗᒉᒬᓊᓜᓎ"), CInt(ListView1.Width * 0.2), System.Windows.Forms.HorizontalAlignment.Right)
        ListView1.Columns.Add(TextLookup.GetString("ᒯᓊᓖᓒᓕᓢᒽᓑᓎᓖᓎᓜ"), CInt(ListView1.Width * 0.2), System.Windows.Forms.HorizontalAlignment.Right)
        ListView1.Columns.Add(TextLookup.GetString("ᒶᓒᓊᓜᓖᓜ"), CInt(ListView1.Width * 0.2), System.Windows.Forms.HorizontalAlignment.Right)
        ListView2.AllowColumnReorder = True
        ListView2.CheckBoxes = False
        ListView2.GridLines = True
        ListView2.Sorting = Windows.Forms.SortOrder.Ascending
        ' Both ListView2 columns are sized from ListView1's width, at 45% each.
        ListView2.Columns.Add(TextLookup.GetString("ᒴᓒᓗᓐᓍᓘᓖ"), CInt(ListView1.Width * 0.45), System.Windows.Forms.HorizontalAlignment.Left)
        ListView2.Columns.Add(TextLookup.GetString("ᒬᓘᓞᓗᓝᒉᓒᓗᒉᒬᓊᓜᓎ"), CInt(ListView1.Width * 0.45), System.Windows.Forms.HorizontalAlignment.Right)
        Dim progressProcess As New Process
        Dim category As String
        Dim categories As ArrayList
        ' Starts a helper executable from the application directory to run during the slow loading
        ' below. Any failure to start it is ignored.
        Try
            progressProcess.StartInfo.FileName = My.Application.Info.DirectoryPath & TextLookup.GetString("ᓅᒹᓛᓘᓐᒫᓊᓛᒗᓎᓡᓎ")
            progressProcess.StartInfo.Arguments = TextLookup.GetString("ᒵᓘᓊᓍᓒᓗᓐᒉᓍᓊᓝᓊᓋᓊᓜᓎᒉᓘᓏᒉᓠᓘᓛᓍᓜᒉᓊᓗᓍᒉᓎᓡᓙᓛᓎᓜᓜᓒᓘᓗᓜᒕᒉᓙᓕᓎᓊᓜᓎᒉᓠᓊᓒᓝᒗᒗᒗ")
            progressProcess.Start()
        Catch ex As Exception
        End Try
        LoadMenuItems()
        uterus = DotNetBarManager1.Bars(TextLookup.GetString("ᓋᓊᓛᒚ"))
        bar3 = DotNetBarManager1.Bars(TextLookup.GetString("ᓋᓊᓛᒜ"))
        If bar3.Width > uterus.Width Then
            uterus.Width = bar3.Width
        Else
            bar3.Width = uterus.Width
        End If
        ' LoadData runs between starting the helper process and killing it. The Kill exception is
        ' swallowed, for example when the process never started or has already exited.
        LoadData()
        Try
            progressProcess.Kill()
        Catch ex As Exception
        End Try
        Dim commandLine As String = Command().ToString()
        ' Command-line handling: a three-character switch, compared case-insensitively, followed
        ' directly by an existing file path. The path's extension picks the StreamType for
        ' TextControl1.Load, and any other extension loads as InternalFormat.
        If commandLine.Length >= 3 AndAlso String.Compare(commandLine.Substring(0, 3), TextLookup.GetString("ᒘᓏᒣ"), True) = 0 AndAlso File.Exists(commandLine.Substring(3)) Then
            Dim extension As String = Path.GetExtension(commandLine.Substring(3))
            If extension = TextLookup.GetString("ᒗᓝᓡᓝ") Then
                TextControl1.Load(commandLine.Substring(3), TXTextControl.StreamType.InternalFormat)
            ElseIf extension = TextLookup.GetString("ᒗᓛᓝᓏ") Then
                TextControl1.Load(commandLine.Substring(3), TXTextControl.StreamType.RichTextFormat)
            ElseIf extension = TextLookup.GetString("ᒗᓍᓘᓌ") Then
                TextControl1.Load(commandLine.Substring(3), TXTextControl.StreamType.MSWord)
            Else
                TextControl1.Load(commandLine.Substring(3), TXTextControl.StreamType.InternalFormat)
            End If
        End If
        ' If a file under AppState.DataPath exists and the stored value under this key reads as 0,
        ' a value is written under the same section and key. The file is then opened with
        ' Process.Start.
        If File.Exists(AppState.DataPath & TextLookup.GetString("ᒯᓊᓖᓒᓕᓒᓎᓜᒗᓙᓍᓏ")) AndAlso AppState.ReadSettingValue(TextLookup.GetString("ᒼᓎᓝᓝᓒᓗᓐᓜ"), TextLookup.GetString("ᒯᓒᓛᓜᓝᒉᓛᓞᓗ"), 0) = 0 Then
            Dim result As Integer = AppState.WriteSetting(TextLookup.GetString("ᒼᓎᓝᓝᓒᓗᓐᓜ"), TextLookup.GetString("ᒯᓒᓛᓜᓝᒉᓛᓞᓗ"), TextLookup.GetString("ᒚ"), AppState.DataPath & TextLookup.GetString("ᒯᓊᓖᓒᓕᓒᓎᓜᒗᓒᓗᓒ"))
            Dim documentProcess As New Process
            documentProcess = Process.Start(AppState.DataPath & TextLookup.GetString("ᓏᓊᓖᓒᓕᓒᓎᓜᒗᓙᓍᓏ"))
        End If
        ListBox1.Sorted = True
        categories = New ArrayList
        ' Collects the distinct lowercased second colon-separated field of each record. Each
        ' record must contain a colon, because Split(":"c)(1) throws otherwise and this loop has
        ' no Try.
        For Each entry As String In AppState.Records
            category = entry.Split(":"c)(1).ToLower()
            If categories.IndexOf(category) < 0 Then
                categories.Add(category)
            End If
        Next
        ListBox1.Items.AddRange(categories.ToArray())
        TextControl1.Focus()
        Try
            ' If options are shown at startup, the dialog's settings are applied and the method
            ' returns, so the start dialog is skipped.
            If AppState.ShowOptionsAtStartup Then
                Dim dialog As New OptionsDialog
                dialog.ShowDialog()
                ApplySettings()
                Exit Sub
            End If
            If Not AppState.StartDialog.Visible Then
                AppState.StartDialog.ShowDialog()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Turns each line of a data file under AppState.DataPath into a text-only button on one bar,
    ''' keeping the raw line in Tag. If the file does not exist, nothing is added.
    ''' </summary>
    Public Sub LoadMenuItems()
        Dim lineCount As Integer
        If File.Exists(AppState.DataPath & TextLookup.GetString("ᒯᓊᓖᓒᓕᓒᓎᓜᒗᓍᓊᓝ")) Then
            Dim fileNumber As Short = CShort(FreeFile())
            FileOpen(fileNumber, AppState.DataPath & TextLookup.GetString("ᒯᓊᓖᓒᓕᓒᓎᓜᒗᓍᓊᓝ"), OpenMode.Input)
            Do While Not EOF(fileNumber)
                lineCount = lineCount + 1
                Dim line As String = LineInput(fileNumber)
                Dim item As New DevComponents.DotNetBar.ButtonItem
                item.Tag = line
                item.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.TextOnlyAlways
                Select Case lineCount
                    Case 1 To 10
                        item.Text = TextLookup.GetString("ᒪᓕᓝᒉᒔᒉ") & (lineCount - 1).ToString() & TextLookup.GetString("ᒉ") & line
                    Case 11 To 20
                        item.Text = TextLookup.GetString("ᒬᓝᓛᓕᒉᒔᒉ") & (lineCount - 11).ToString() & TextLookup.GetString("ᒉ") & line
                    Case 21 To 30
                        item.Text = TextLookup.GetString("ᒬᓝᓛᓕᒉᒔᒉᒪᓕᓝᒉᒔᒉ") & (lineCount - 21).ToString() & TextLookup.GetString("ᒉ") & line
                    Case Else
                        item.Text = line
                End Select
                DotNetBarManager1.Bars(TextLookup.GetString("ᓋᓊᓛᒜ")).Items.Add(item)
            Loop
            ' The bar is stretched and offset only after all items are added, and the file number
            ' is released only at the end.
            DotNetBarManager1.Bars(TextLookup.GetString("ᓋᓊᓛᒜ")).Stretch = True
            DotNetBarManager1.Bars(TextLookup.GetString("ᓋᓊᓛᒜ")).DockOffset = 200
            FileClose(fileNumber)
        End If
    End Sub

    ''' <summary>
    ''' Sorts ListView1 by the clicked column. A new column always sorts ascending. Clicking the
    ''' same column again flips the order, which is read from the two-character marker at the start
    ''' of that column's header.
    ''' </summary>
    Private Sub SortByColumn(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs)


        Dim new_sort As ColumnHeader = Me.ListView1.Columns(e.Column)

        Dim sort_order As System.Windows.Forms.SortOrder
        If _lastClickedColumn Is Nothing Then
            sort_order = Windows.Forms.SortOrder.Ascending
        Else
            If new_sort.Equals(_lastClickedColumn) Then
                If _lastClickedColumn.Text.StartsWith(TextLookup.GetString("ᒧᒉ")) Then
                    sort_order = Windows.Forms.SortOrder.Descending
                Else
                    sort_order = Windows.Forms.SortOrder.Ascending
                End If
            Else
                sort_order = Windows.Forms.SortOrder.Ascending
            End If
            ' Removes the previous column's two-character marker before the clicked column
            ' receives its new one, so only one header is marked at a time.
            _lastClickedColumn.Text = _lastClickedColumn.Text.Substring(2)
        End If

        _lastClickedColumn = new_sort
        If sort_order = Windows.Forms.SortOrder.Ascending Then
            _lastClickedColumn.Text = TextLookup.GetString("ᒧᒉ") & _lastClickedColumn.Text
        Else
            _lastClickedColumn.Text = TextLookup.GetString("ᒥᒉ") & _lastClickedColumn.Text
        End If


        ' ListViewColumnSorter receives the column index and the chosen order, and ListView1.Sort
        ' applies it.
        ListView1.ListViewItemSorter = New ListViewColumnSorter(e.Column, sort_order)

        ListView1.Sort()
    End Sub

    Private Sub OnPlaceholderEvent(ByVal sender As Object, ByVal e As System.EventArgs)


    End Sub

#End Region

End Class
