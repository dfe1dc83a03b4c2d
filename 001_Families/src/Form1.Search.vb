' Extends the main form with handlers for TextControl1 (tables, editing, highlighted exclusion
' ranges, caret moves) and with a type-ahead picker built from TextBox1, ListBox1, ListBox2,
' Panel3 and Timer1. Typing in TextBox1 filters ListBox1 into ListBox2 and shows Panel3, keys
' pressed in TextBox1 move the ListBox2 selection, and that selection scrolls ListBox1 to match.
' Enter, a double-click or a drop appends the chosen item to the document. Word-search helpers
' return the positions of LVBuilder entries whose si0 equals a word or one of its simple
' inflections. State is shared through form fields: aExclude holds highlighted ranges, bchanging
' blocks re-entry into the filter, bEdited records edits, and nCaseMode chooses what
' LoadGuidedWords writes.
Imports System.Text
Imports System.Windows.Forms.DataVisualization.Charting
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs as the Select submenu opens and enables each item only when the caret is inside a
    ''' table, row or cell. The three click handlers below call Select with no null check, so they
    ''' depend on this gating.
    ''' </summary>
    Private Sub mnuTable_Select_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTable_Select.Popup
        Dim table As TXTextControl.Table = Nothing
        Dim row As TXTextControl.TableRow = Nothing
        Dim cell As TXTextControl.TableCell = Nothing

        ' GetItem with no argument returns the table at the current input position, or Nothing
        ' when the caret is outside any table; row and cell are only looked up when a table was
        ' found.
        table = Me.TextControl1.Tables.GetItem()
        If Not IsNothing(table) Then
            row = table.Rows.GetItem()
            cell = table.Cells.GetItem()
        End If
        Me.mnuTable_Select_Table.Enabled = Not IsNothing(table)
        Me.mnuTable_Select_Row.Enabled = Not IsNothing(row)
        Me.mnuTable_Select_Cell.Enabled = Not IsNothing(cell)
    End Sub

    Private Sub mnuTable_Select_Table_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTable_Select_Table.Click
        Dim table As TXTextControl.Table
        table = Me.TextControl1.Tables.GetItem()
        table.Select()
    End Sub

    Private Sub mnuTable_Select_Row_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTable_Select_Row.Click
        Dim table As TXTextControl.Table
        Dim row As TXTextControl.TableRow

        table = Me.TextControl1.Tables.GetItem()
        row = table.Rows.GetItem()

        row.Select()
    End Sub

    Private Sub mnuTable_Select_Cell_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTable_Select_Cell.Click
        Dim table As TXTextControl.Table
        Dim cell As TXTextControl.TableCell

        table = Me.TextControl1.Tables.GetItem()
        cell = table.Cells.GetItem()

        cell.Select()
    End Sub

    Private Sub mnuTable_GridLines_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTable_GridLines.Click
        ' Toggles the on-screen grid lines for every table in the control.
        Me.TextControl1.Tables.GridLines = Not Me.TextControl1.Tables.GridLines
    End Sub

    Private Sub mnuTable_Properties_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTable_Properties.Click
        Me.TextControl1.TableFormatDialog()
    End Sub

    Private Sub mnuWindow_Cascade_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuWindow_Cascade.Click
        ' The window commands arrange this form's sibling MDI children through the parent form.
        MdiParent.LayoutMdi(MdiLayout.Cascade)
    End Sub

    Private Sub mnuWindow_Tile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuWindow_Tile.Click
        MdiParent.LayoutMdi(MdiLayout.TileHorizontal)
    End Sub

    Private Sub mnuWindow_ArrangeIcons_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuWindow_ArrangeIcons.Click
        MdiParent.LayoutMdi(MdiLayout.ArrangeIcons)
    End Sub

    Private Sub mnuAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAbout.Click
        Dim frm As New frmAbout
        ' Shown modally, so Dispose runs only after the dialog has closed.
        frm.ShowDialog()
        frm.Dispose()
    End Sub

    Private Sub mnuSupport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSupport.Click
        Dim p As New Process

        ' Opens a fixed help page by starting the browser executable named in the call.
        p = Process.Start("IExplore.exe", "www.vendor.example/support")
    End Sub

    Private Sub mnuVision_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuVision.Click
        Dim p As New Process

        p = Process.Start("IExplore.exe", "www.vendor.example/vision")
    End Sub

    ''' <summary>
    ''' Scans every entry in order and appends the index i of each entry whose si0 matches sTemp as
    ''' the same word or a simple inflected form, comparing case-insensitively. The first block
    ''' treats si0 as the stem and sTemp as the derived form; the second swaps them. Example: si0
    ''' "bake" with sTemp "baking" matches through "bak" &amp; "ing".
    ''' </summary>
    Public Sub StemBinarySearchLVB(ByVal alist As ArrayList, ByVal sTemp As String, ByVal lvf As clsWdCompare.LVFinder, ByRef aNum As ArrayList)
        Dim i As Integer
        Dim nF As Integer = -1
        Dim lvb As LVBuilder
        Dim ss1 As String
        For i = 0 To alist.Count - 1
            lvb = CType(alist(i), LVBuilder)
            ss1 = lvb.si0
            If ss1.EndsWith("e") Then
                If String.Compare(ss1, sTemp, True) = 0 Then aNum.Add(i)
                If String.Compare(ss1 & "s", sTemp, True) = 0 Then aNum.Add(i)
                If String.Compare(ss1 & "d", sTemp, True) = 0 Then aNum.Add(i)
                ' Reached only when ss1 ends in "e", so it has at least one character to drop
                ' before "ing" is added.
                If String.Compare(ss1.Substring(0, ss1.Length - 1) & "ing", sTemp, True) = 0 Then aNum.Add(i)
            Else
                If String.Compare(ss1, sTemp, True) = 0 Then aNum.Add(i)
                If String.Compare(ss1 & "es", sTemp, True) = 0 Then aNum.Add(i)
                If String.Compare(ss1 & "s", sTemp, True) = 0 Then aNum.Add(i)
                If String.Compare(ss1 & "ed", sTemp, True) = 0 Then aNum.Add(i)
                If String.Compare(ss1 & "ing", sTemp, True) = 0 Then aNum.Add(i)
            End If
            If sTemp.EndsWith("e") Then
                If String.Compare(sTemp & "s", ss1, True) = 0 Then aNum.Add(i)
                If String.Compare(sTemp & "d", ss1, True) = 0 Then aNum.Add(i)
                If String.Compare(sTemp.Substring(0, sTemp.Length - 1) & "ing", ss1, True) = 0 Then aNum.Add(i)
            Else
                If String.Compare(sTemp & "es", ss1, True) = 0 Then aNum.Add(i)
                If String.Compare(sTemp & "s", ss1, True) = 0 Then aNum.Add(i)
                If String.Compare(sTemp & "ed", ss1, True) = 0 Then aNum.Add(i)
                If String.Compare(sTemp & "ing", ss1, True) = 0 Then aNum.Add(i)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Scans every entry in order and appends each index whose si0 equals sTemp when case is
    ''' ignored; no inflected forms are tried.
    ''' </summary>
    Public Sub BinarySearchLVB(ByVal alist As ArrayList, ByVal sTemp As String, ByVal lvf As clsWdCompare.LVFinder, ByRef aNum As ArrayList)
        Dim i As Integer
        Dim nF As Integer = -1
        Dim lvb As LVBuilder
        For i = 0 To alist.Count - 1
            lvb = CType(alist(i), LVBuilder)
            If String.Compare(lvb.si0, sTemp, True) = 0 Then
                aNum.Add(i)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Array overload of the stem search, delegating the word test to Wordsmatch. Each hit grows
    ''' aNum by one with ReDim Preserve, and nF starts at -1, so the first hit sizes it to one
    ''' element. The passed array is replaced by reference and holds exactly the hit indices; with
    ''' no hit it is left as passed.
    ''' </summary>
    Public Sub StemBinarySearchLVB(ByVal alist As ArrayList, ByVal sTemp As String, ByVal lvf As clsWdCompare.LVFinder, ByRef aNum() As Integer)
        Dim i As Integer
        Dim nF As Integer = -1
        Dim lvb As LVBuilder
        Dim ss1 As String

        For i = 0 To alist.Count - 1
            lvb = CType(alist(i), LVBuilder)
            ss1 = lvb.si0
            If Wordsmatch(ss1, sTemp) Then
                nF += 1
                ReDim Preserve aNum(nF)
                aNum(nF) = i
            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns True when one word equals the other, ignoring case, or the other is it plus "s"/"d"
    ''' (stems ending in "e", which lose the "e" before "ing") or plus "es"/"s"/"ed"/"ing" (other
    ''' stems). Both directions are tried. Example: s1 "walked", s2 "walk" fails the first block,
    ''' then "walk" &amp; "ed" matches s1.
    ''' </summary>
    Private Function Wordsmatch(ByVal s1 As String, ByVal s2 As String) As Boolean
        If s1.EndsWith("e") Then
            If String.Compare(s1, s2, True) = 0 Then Return True
            If String.Compare(s1 & "s", s2, True) = 0 Then Return True
            If String.Compare(s1 & "d", s2, True) = 0 Then Return True
            If String.Compare(s1.Substring(0, s1.Length - 1) & "ing", s2, True) = 0 Then Return True

        Else
            If String.Compare(s1, s2, True) = 0 Then Return True
            If String.Compare(s1 & "es", s2, True) = 0 Then Return True
            If String.Compare(s1 & "s", s2, True) = 0 Then Return True
            If String.Compare(s1 & "ed", s2, True) = 0 Then Return True
            If String.Compare(s1 & "ing", s2, True) = 0 Then Return True
        End If
        If s2.EndsWith("e") Then
            If String.Compare(s2 & "s", s1, True) = 0 Then Return True
            If String.Compare(s2 & "d", s1, True) = 0 Then Return True
            ' s2 ends in "e" here, so dropping its last character before adding "ing" cannot fail.
            If String.Compare(s2.Substring(0, s2.Length - 1) & "ing", s1, True) = 0 Then Return True
        Else
            If String.Compare(s2 & "es", s1, True) = 0 Then Return True
            If String.Compare(s2 & "s", s1, True) = 0 Then Return True
            If String.Compare(s2 & "ed", s1, True) = 0 Then Return True
            If String.Compare(s2 & "ing", s1, True) = 0 Then Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Array overload of the exact search; aNum is grown one element per hit exactly as in the stem
    ''' version.
    ''' </summary>
    Public Sub BinarySearchLVB(ByVal alist As ArrayList, ByVal sTemp As String, ByVal lvf As clsWdCompare.LVFinder, ByRef aNum() As Integer)
        Dim i As Integer
        Dim nF As Integer = -1
        Dim lvb As LVBuilder
        For i = 0 To alist.Count - 1
            lvb = CType(alist(i), LVBuilder)
            If String.Compare(lvb.si0, sTemp, True) = 0 Then
                nF += 1
                ReDim Preserve aNum(nF)
                aNum(nF) = i
            End If
        Next
    End Sub
    Private Sub TextControl1_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextControl1.Changed
        ' Any change to the document marks it as edited.
        bEdited = True
    End Sub

    ''' <summary>
    ''' Sizes both ListView2 columns to 40% of ListView1's width (500 pixels gives 200 each).
    ''' Exceptions, such as a missing column, are discarded.
    ''' </summary>
    Private Sub ListView2_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView2.Resize
        Try
            Me.ListView2.Columns(0).Width = Me.ListView1.Width * 0.4
            Me.ListView2.Columns(1).Width = Me.ListView1.Width * 0.4
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Start and length of one highlighted exclusion range in TextControl1's text.
    ''' </summary>
    Private Structure nExclude
        Dim nStart As Integer
        Dim nLength As Integer
    End Structure
    ''' <summary>
    ''' Marks the current selection as an exclusion range drawn white on blue. If it overlaps a
    ''' stored range, that range's colours are reset to the control defaults and its aExclude entry
    ''' is replaced by the new range, so overlapping ranges never pile up; only the first overlap
    ''' found is replaced. Otherwise the range is added. The selection is then cleared so the
    ''' highlight stays visible. An empty selection does nothing.
    ''' </summary>
    Private Sub ExcludeText()
        If Me.TextControl1.Selection.Length = 0 Then Exit Sub
        Dim i As Integer
        Dim n As nExclude
        Dim nEx As nExclude

        n.nStart = Me.TextControl1.Selection.Start
        n.nLength = Me.TextControl1.Selection.Length

        For i = 0 To aExclude.Count - 1
            If Over(CType(aExclude(i), nExclude), n) Then
                Me.TextControl1.Selection.Start = aExclude(i).nStart
                Me.TextControl1.Selection.Length = aExclude(i).nLength
                Me.TextControl1.Selection.ForeColor() = Me.TextControl1.ForeColor
                Me.TextControl1.Selection.TextBackColor = Me.TextControl1.TextBackColor
                aExclude(i) = n

                Me.TextControl1.Selection.Start = n.nStart
                Me.TextControl1.Selection.Length = n.nLength
                Me.TextControl1.Selection.ForeColor() = Color.White
                Me.TextControl1.Selection.TextBackColor = Color.Blue
                Me.TextControl1.Selection.Start = 0
                Me.TextControl1.Selection.Length = 0
                Exit Sub
            End If
        Next

        Me.TextControl1.Selection.ForeColor() = Color.White
        Me.TextControl1.Selection.TextBackColor = Color.Blue
        aExclude.Add(n)
        Me.TextControl1.Selection.Start = 0
        Me.TextControl1.Selection.Length = 0
    End Sub
    ''' <summary>
    ''' Tests whether two ranges share any character. The first test covers obj starting inside nEx:
    ''' nEx 5+4 covers 5..8, obj at 7 gives 4 &gt; 2, so True. The second covers nEx starting inside
    ''' obj: obj 3+3 covers 3..5, nEx at 5 gives 5 &lt; 6, so True. A range that begins right after
    ''' another, like obj at 9 with nEx 5+4, gives 4 &gt; 4, so False.
    ''' </summary>
    Private Function Over(ByVal nEx As nExclude, ByVal obj As nExclude) As Boolean
        If nEx.nStart <= obj.nStart And nEx.nLength > obj.nStart - nEx.nStart Then Return True
        If nEx.nStart > obj.nStart And nEx.nStart < obj.nStart + obj.nLength Then Return True
        Return False
    End Function
    Private Sub mnuCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCopy.Click
        'Copy command handler
        Me.TextControl1.Copy()
    End Sub

    Private Sub mnuCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCut.Click
        'Cut comand handeler
        Me.TextControl1.Cut()
    End Sub

    Private Sub mnuPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPaste.Click
        'Paste command handler
        Me.TextControl1.Paste()
    End Sub

    Private Sub mnuExclude_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExclude.Click
        'exclude command handler
        ExcludeText()
    End Sub
    ''' <summary>
    ''' Moves the caret in steps of nDir from its current position until a space character is
    ''' reached. If an end of the text comes first, it stops at Count or at 0 instead.
    ''' </summary>
    Private Sub MoveToSpace(ByVal nDir As Integer)
        Dim nPos As Integer
        nPos = Me.TextControl1.InputPosition.TextPosition + nDir
        Do While CStr(Me.TextControl1.TextChars.Item(nPos).Char) <> " "
            nPos += nDir
            If nPos >= Me.TextControl1.TextChars.Count Then
                nPos = Me.TextControl1.TextChars.Count
                Exit Do
            End If
            If nPos <= 0 Then
                nPos = 0
                Exit Do
            End If
        Loop
        Me.TextControl1.InputPosition = New TXTextControl.InputPosition(nPos)
    End Sub
    ''' <summary>
    ''' Moves the caret nDir lines while keeping the current page and column.
    ''' </summary>
    Private Sub MoveToLine(ByVal nDir As Integer)
        Dim nLine As Integer
        nLine = Me.TextControl1.InputPosition.Line + nDir
        Me.TextControl1.InputPosition = New TXTextControl.InputPosition(Me.TextControl1.InputPosition.Page, _
        nLine, Me.TextControl1.InputPosition.Column)
    End Sub
    ''' <summary>
    ''' Finds the run of entries in aArray whose number before the first ":" equals nID. The array
    ''' must be sorted in the order the IDFinder comparer uses. The binary search lands on any entry
    ''' of the run, and the two loops walk outward to its ends. Example: "1:a","3:b","3:c","5:d"
    ''' with nID 3 gives nF 1, nL 2. A miss gives nF 0, nL -1, so a For nF To nL loop runs zero
    ''' times.
    ''' </summary>
    Private Sub FindFirstLast(ByVal aArray() As String, ByVal nID As Integer, ByRef nF As Integer, ByRef nL As Integer)
        Dim nX As Integer
        Dim nY As Integer
        Dim lvf As New clsWdCompare.IDFinder
        nX = Array.BinarySearch(aArray, nID, lvf)
        If nX < 0 Then
            nF = 0 : nL = -1
        Else
            nY = nX
            Do While CInt(aArray(nY).Split(":")(0)) = nID
                nY -= 1
                If nY < 0 Then Exit Do
            Loop
            Do While CInt(aArray(nX).Split(":")(0)) = nID
                nX += 1
                If nX > aArray.GetUpperBound(0) Then Exit Do
            Loop
            nF = nY + 1
            nL = nX - 1
        End If
    End Sub
    ''' <summary>
    ''' Same search as FindFirstLast, but nL is passed by value, so only nF reaches the caller.
    ''' </summary>
    Private Sub FindFirstLastM(ByVal aArray() As String, ByVal nID As Integer, ByRef nF As Integer, ByVal nL As Integer)
        Dim nX As Integer
        Dim nY As Integer
        Dim lvf As New clsWdCompare.IDFinder
        nX = Array.BinarySearch(aArray, nID, lvf)
        If nX < 0 Then
            nF = 0 : nL = -1
        Else
            nY = nX
            Do While CInt(aArray(nY).Split(":")(0)) = nID
                nY -= 1
                If nY < 0 Then Exit Do
            Loop
            Do While CInt(aArray(nX).Split(":")(0)) = nID
                nX += 1
                If nX > aArray.GetUpperBound(0) Then Exit Do
            Loop
            nF = nY + 1
            nL = nX - 1
        End If
    End Sub
    ''' <summary>
    ''' Linear, case-insensitive search on sRoot that returns the first matching index, or -1. An
    ''' empty array also gives -1, because its upper bound is -1.
    ''' </summary>
    Private Function FindMiasmData(ByVal sWord As String, ByVal lnMct() As MatchWord) As Integer
        Dim n As Integer
        For n = 0 To lnMct.GetUpperBound(0)
            If String.Compare(lnMct(n).sRoot, sWord, True) = 0 Then Return n
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Lets the arrow, page and Home/End keys drive ListBox2 while focus stays in TextBox1. Page
    ''' keys move 10 rows and clamp at the ends. Up stops at the first row, while Down past the last
    ''' row wraps to row 0. With no selection (-1), Down picks row 0. Enter appends the selected
    ''' item to the document on a new line.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Prior
                    If Me.ListBox2.SelectedIndex > 9 Then
                        Me.ListBox2.SelectedIndex -= 10
                    Else
                        Me.ListBox2.SelectedIndex = 0
                    End If
                Case Keys.Next
                    If Me.ListBox2.SelectedIndex < Me.ListBox2.Items.Count - 10 Then
                        Me.ListBox2.SelectedIndex += 10
                    Else
                        Me.ListBox2.SelectedIndex = Me.ListBox2.Items.Count - 1
                    End If
                Case Keys.Up
                    If Me.ListBox2.SelectedIndex > 0 Then
                        Me.ListBox2.SelectedIndex -= 1
                    ElseIf Me.ListBox2.Items.Count > 0 Then
                        Me.ListBox2.SelectedIndex = 0
                    End If
                Case Keys.Down
                    If Me.ListBox2.SelectedIndex < Me.ListBox2.Items.Count - 1 Then
                        Me.ListBox2.SelectedIndex += 1
                    ElseIf Me.ListBox2.Items.Count > 0 Then
                        Me.ListBox2.SelectedIndex = 0
                    End If
                Case Keys.Home
                    Me.ListBox2.SelectedIndex = 0
                Case Keys.End
                    Me.ListBox2.SelectedIndex = Me.ListBox2.Items.Count - 1
                Case 13
                    If Me.ListBox2.SelectedIndex > -1 Then
                        Me.TextControl1.Text &= vbCrLf & Me.ListBox2.SelectedItem.ToString
                    End If

            End Select
        Catch ex As Exception
            Me.ListBox1.SelectedIndex = 0
        End Try
    End Sub
    ''' <summary>
    ''' On Backspace, the selection start moves one character left and its length grows by one, so
    ''' the selection covers the preceding character. At position 0 nothing changes.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Select Case Asc(e.KeyChar)
            Case 8
                If Me.TextBox1.SelectionStart > 0 Then
                    Me.TextBox1.SelectionStart -= 1
                    Me.TextBox1.SelectionLength += 1
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Rebuilds ListBox2 from ListBox1 items that contain the typed text as a case-sensitive
    ''' substring; empty text keeps every item. bchanging stops re-entry while the lists are
    ''' refilled. Timer1 is started so that Panel3 is hidden again on its first tick.
    ''' </summary>
    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        If bchanging Then Exit Sub
        bchanging = True
        Me.ListBox2.Items.Clear()
        Dim i As Integer

        For i = 0 To Me.ListBox1.Items.Count - 1
            If Me.ListBox1.Items(i).ToString.IndexOf(Me.TextBox1.Text) > -1 Then Me.ListBox2.Items.Add(Me.ListBox1.Items(i).ToString)
        Next
        Me.Timer1.Start()
        ' Fewer than 7 matches fit the panel to the rows plus one spare row and a 2-pixel margin
        ' (3 rows of 13 pixels give 54); otherwise it is fixed at 188.
        If Me.ListBox2.Items.Count < 7 Then
            Me.Panel3.Height = (Me.ListBox2.Items.Count + 1) * Me.ListBox2.ItemHeight + 2
        Else
            Me.Panel3.Height = 188
        End If
        Me.Panel3.Visible = True
        bchanging = False
    End Sub

    Private Sub ListBox_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.DoubleClick, ListBox2.DoubleClick
        ' Shared by both list boxes through late binding on sender, so the handler works for
        ' whichever list was double-clicked.
        If sender.SelectedIndex > -1 Then
            Me.TextControl1.Text &= vbCrLf & sender.SelectedItem.ToString
        End If
    End Sub

    Private Sub TextControl1_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TextControl1.DragEnter
        ' Accepts any dragged data as a copy.
        e.Effect = DragDropEffects.Copy
    End Sub

    Private Sub TextControl1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TextControl1.DragDrop
        ' Appends ListBox1's selected item, not the dragged data, so a drag started from ListBox2
        ' depends on ListBox2 having already synced ListBox1's selection.
        If Me.ListBox1.SelectedIndex > -1 Then
            Me.TextControl1.Text &= vbCrLf & Me.ListBox1.SelectedItem.ToString
        End If
    End Sub

    Private Sub ListBox_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListBox1.MouseMove, ListBox2.MouseMove
        If e.Button <> Windows.Forms.MouseButtons.None Then
            ' Any held mouse button starts a drag that carries the list box itself as its data.
            sender.DoDragDrop(sender, DragDropEffects.Copy)
        End If
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Stopped on the first tick, so the timer acts as a one-shot delay that hides the popup.
        Me.Timer1.Stop()
        Me.Panel3.Visible = False
    End Sub

    Private Sub ListBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox2.SelectedIndexChanged
        Dim n As Integer
        ' FindString matches the first ListBox1 item that begins with the text, ignoring case.
        ' That item is scrolled to the top and selected.
        n = Me.ListBox1.FindString(Me.ListBox2.Text)
        If n > -1 Then
            Me.ListBox1.TopIndex = n
            Me.ListBox1.SelectedIndex = n
        End If
    End Sub

    ''' <summary>
    ''' In mode 1, the mode's toolbar button is checked and the document is replaced by one section
    ''' per non-empty word list. Each section is an angle-bracketed heading followed by its words,
    ''' one per line, capitalised. Trim removes the final line break before the section's own
    ''' closing one is added. Mode 2 only checks its button, and other modes do nothing.
    ''' </summary>
    Private Sub LoadGuidedWords()
        Dim bb As DevComponents.DotNetBar.ButtonItem
        If nCaseMode = 1 Then
            bb = CType(fm.DotNetBarManager1.GetItem("ButtonItem21"), DevComponents.DotNetBar.ButtonItem)
            bb.Checked = True
            Me.TextControl1.Text = ""

            If aTPWords.Count > 0 Then
                Dim sbTP As New StringBuilder
                Dim s As String
                For Each s In aTPWords
                    sbTP.Append(Capitalised(s) & vbCrLf)
                Next
                Me.TextControl1.Text &= vbCrLf & "<Themes and Problems>" & vbCrLf & sbTP.ToString.Trim & vbCrLf
            End If

            If aPSWords.Count > 0 Then
                Dim sbPS As New StringBuilder
                Dim s As String
                For Each s In aPSWords
                    sbPS.Append(Capitalised(s) & vbCrLf)
                Next
                Me.TextControl1.Text &= vbCrLf & "<Perception of their situation>" & vbCrLf & sbPS.ToString.Trim & vbCrLf
            End If

            If aFWords.Count > 0 Then
                Dim sbF As New StringBuilder
                Dim s As String
                For Each s In aFWords
                    sbF.Append(Capitalised(s) & vbCrLf)
                Next
                Me.TextControl1.Text &= vbCrLf & "<How they feel about things>" & vbCrLf & sbF.ToString.Trim & vbCrLf
            End If

            If aRWords.Count > 0 Then
                Dim sbR As New StringBuilder
                Dim s As String
                For Each s In aRWords
                    sbR.Append(Capitalised(s) & vbCrLf)
                Next
                Me.TextControl1.Text &= vbCrLf & "<How they react to their situations and problems>" & vbCrLf & sbR.ToString.Trim & vbCrLf
            End If

        ElseIf nCaseMode = 2 Then
            bb = CType(fm.DotNetBarManager1.GetItem("ButtonItem22"), DevComponents.DotNetBar.ButtonItem)
            bb.Checked = True
        End If
    End Sub
    Private Function Capitalised(ByVal s As String) As String
        ' The first character becomes upper case and the rest lower case ("hOUSE" gives "House").
        ' s needs at least one character for Substring(0, 1).
        Return s.Substring(0, 1).ToUpper & s.Substring(1).ToLower
    End Function


End Class
