Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports Families
Imports TXTextControl

''' <summary>
''' Form1's menus as the program builds them: each test shows a new Form1 and clicks its items.
''' Modal dialogs are answered by a timer that runs inside their message loop.
''' </summary>
Public Class Form1MenuTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new class instance for each test, so every test gets a fresh Form1.
    ''' </summary>
    Private ReadOnly fm1 As New Form1()

    ''' <summary>
    ''' Showing the form and pumping messages creates its controls and runs its start-up before any
    ''' item is clicked.
    ''' </summary>
    Public Sub New()
        fm1.Show()
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Dispose, not Close: Form1_Closing ends the program.
        fm1.Dispose()
    End Sub

    ''' <summary>
    ''' OnPopup is protected; raising it runs the form's Popup handler, which sets the items'
    ''' Enabled and Checked state without the menu ever opening.
    ''' </summary>
    Private Shared Sub Popup(ByVal item As MenuItem)
        GetType(MenuItem).GetMethod("OnPopup", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(item, New Object() {EventArgs.Empty})
    End Sub

    ''' <summary>Runs answer on the next modal dialog that opens.</summary>
    Private Shared Sub AnswerDialog(ByVal answer As Action(Of Form))
        ' Must be called before the click that opens the dialog, because PerformClick does not
        ' return until the dialog closes. The timer still ticks inside the dialog's own message
        ' loop.
        Dim t As New Timer()
        t.Interval = 50
        AddHandler t.Tick, _
            Sub()
                Dim dlg As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Modal)
                If dlg Is Nothing Then Exit Sub
                ' The timer is disposed before answering so that it fires only once, and a nested
                ' AnswerDialog started inside answer is not confused with it.
                t.Dispose()
                answer(dlg)
            End Sub
        t.Start()
    End Sub

    ''' <summary>Types fileName into the next file dialog and presses Open or Save.</summary>
    Private Shared Sub AnswerFileDialog(ByVal fileName As String)
        AnswerDialog(Sub(dlg)
                         ' The file-name box is the dialog's editable combo box.
                         dlg.Controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = fileName
                         ' One button serves both dialog kinds, so it is found by either caption.
                         dlg.Controls.OfType(Of Button)().First(Function(b) b.Text = "Open" OrElse b.Text = "Save").PerformClick()
                     End Sub)
    End Sub

    <Fact>
    Public Sub EditMenuCopiesPastesUndoesAndRedoes()
        Dim tx As TextControl = fm1.TextControl1
        ' Inserting at the caret of the empty control makes the whole text "fear of dogs".
        tx.Selection.Text = "fear of dogs"
        tx.Selection.Start = 0
        tx.Selection.Length = 4
        fm1.mnuEdit_Copy.PerformClick()
        ' The caret goes to the end so the copied "fear" is appended to the text.
        tx.Selection.Start = tx.TextLength
        fm1.mnuEdit_Paste.PerformClick()
        Assert.Equal("fear of dogsfear", tx.Text)
        ' Undo removes only the paste, and Redo puts it back.
        fm1.mnuEdit_Undo.PerformClick()
        Assert.Equal("fear of dogs", tx.Text)
        fm1.mnuEdit_Redo.PerformClick()
        Assert.Equal("fear of dogsfear", tx.Text)
    End Sub

    <Fact>
    Public Sub EditPopupEnablesItemsByTheControlsState()
        ' On an empty control there is nothing to undo and nothing selected to copy.
        Popup(fm1.mnuEdit)
        Assert.False(fm1.mnuEdit_Undo.Enabled)
        Assert.False(fm1.mnuEdit_Copy.Enabled)
        Assert.False(fm1.mnuEdit_Target.Enabled)
        fm1.TextControl1.Selection.Text = "grief"
        fm1.TextControl1.SelectAll()
        Popup(fm1.mnuEdit)
        ' Typing enables Undo; Redo stays off because nothing has been undone yet.
        Assert.True(fm1.mnuEdit_Undo.Enabled)
        Assert.False(fm1.mnuEdit_Redo.Enabled)
        Assert.True(fm1.mnuEdit_Cut.Enabled)
        Assert.True(fm1.mnuEdit_Copy.Enabled)
    End Sub

    <Fact>
    Public Sub FileMenuOpensACaseAndSavesItUnderAnotherName()
        ' A GUID in the name keeps parallel or repeated runs from sharing a file.
        Dim sCase As String = Path.Combine(Path.GetTempPath(), "case" & Guid.NewGuid().ToString("N") & ".txt")
        Dim sSaved As String = Path.ChangeExtension(sCase, ".doc")
        File.WriteAllText(sCase, "restless at night")
        Try
            AnswerFileDialog(sCase)
            fm1.mnuFile_Open.PerformClick()
            Assert.Equal("restless at night", fm1.TextControl1.Text)
            ' The title shows the case's file name without its extension.
            Assert.Equal("Families: " & Path.GetFileNameWithoutExtension(sCase), fm1.Text)

            fm1.TextControl1.Selection.Start = fm1.TextControl1.TextLength
            fm1.TextControl1.Selection.Text = " and anxious"
            AnswerFileDialog(sSaved)
            fm1.mnuFile_SaveAs.PerformClick()
            Assert.Equal("Families: " & Path.GetFileNameWithoutExtension(sSaved), fm1.Text)

            fm1.mnuFile_New.PerformClick()
            Assert.Equal("", fm1.TextControl1.Text)
        Finally
            File.Delete(sCase)
        End Try
        Try
            ' The saved case reads back through the same Open item.
            Dim fm2 As New Form1()
            fm2.Show()
            AnswerFileDialog(sSaved)
            fm2.mnuFile_Open.PerformClick()
            Assert.Equal("restless at night and anxious", fm2.TextControl1.Text)
            fm2.Dispose()
        Finally
            File.Delete(sSaved)
        End Try
    End Sub

    <Fact>
    Public Sub ChangedTextStaysMarkedWhenOpenOrSaveIsCancelled()
        Dim bEdited As FieldInfo = GetType(Form1).GetField("bEdited", BindingFlags.NonPublic Or BindingFlags.Instance)
        fm1.TextControl1.Selection.Text = "restless at night"
        ' No to saving the changes, then Cancel in the open dialog: the text stays as it was.
        AnswerDialog(Sub(dlg)
                         dlg.Controls.OfType(Of Button)().First(Function(b) b.Text = "No").PerformClick()
                         AnswerDialog(Sub(fileDlg) fileDlg.Controls.OfType(Of Button)().First(Function(b) b.Text = "Cancel").PerformClick())
                     End Sub)
        fm1.mnuFile_Open.PerformClick()
        Assert.Equal("restless at night", fm1.TextControl1.Text)
        ' Cancelling the open keeps both the text and its changed mark.
        Assert.True(CBool(bEdited.GetValue(fm1)))
        ' Saving a case that has no file name asks for one; cancelling that also keeps the mark.
        AnswerDialog(Sub(fileDlg) fileDlg.Controls.OfType(Of Button)().First(Function(b) b.Text = "Cancel").PerformClick())
        fm1.mnuFile_Save.PerformClick()
        Assert.True(CBool(bEdited.GetValue(fm1)))
    End Sub

    <Fact>
    Public Sub PageSetupKeepsTheMarginsWhenOKIsPressedAgain()
        Dim aMargins As New List(Of String)
        For i As Integer = 1 To 2
            AnswerDialog(Sub(dlg) dlg.Controls.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick())
            fm1.mnuFile_PageSetup.PerformClick()
            With fm1.TextControl1.PageMargins
                aMargins.Add(String.Join(",", .Left, .Top, .Right, .Bottom))
            End With
        Next
        ' The margins set by the first OK are shown again by the dialog, so a second OK leaves
        ' them unchanged.
        Assert.Equal(aMargins(0), aMargins(1))
    End Sub

    <Fact>
    Public Sub TableMenuInsertsATableAndChangesItsRowsAndColumns()
        Popup(fm1.mnuTable_Insert)
        ' With no table at the caret, only inserting a table is possible.
        Assert.True(fm1.mnuTable_Insert_Table.Enabled)
        Assert.False(fm1.mnuTable_Insert_RowBelow.Enabled)

        AnswerDialog(Sub(dlg)
                         Dim ud As NumericUpDown() = dlg.Controls.OfType(Of NumericUpDown)().ToArray()
                         ' The first two spin boxes, in control order, set the rows and the
                         ' columns.
                         ud(0).Value = 3
                         ud(1).Value = 2
                         dlg.Controls.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
                     End Sub)
        fm1.mnuTable_Insert_Table.PerformClick()
        ' GetItem returns the table at the caret, or Nothing when there is none.
        Dim table As Table = fm1.TextControl1.Tables.GetItem()
        Assert.Equal(3, table.Rows.Count)
        Assert.Equal(2, table.Columns.Count)

        Popup(fm1.mnuTable_Insert)
        Assert.True(fm1.mnuTable_Insert_RowBelow.Enabled)
        fm1.mnuTable_Insert_RowBelow.PerformClick()
        fm1.mnuTable_Insert_ColumnToTheLeft.PerformClick()
        ' One row below and one column to the left give 3+1 rows and 2+1 columns.
        Assert.Equal(4, table.Rows.Count)
        Assert.Equal(3, table.Columns.Count)
        fm1.mnuTable_Delete_Rows.PerformClick()
        Assert.Equal(3, table.Rows.Count)

        fm1.mnuTable_Delete_Table.PerformClick()
        Assert.Null(fm1.TextControl1.Tables.GetItem())
        Popup(fm1.mnuTable_Delete)
        Assert.False(fm1.mnuTable_Delete_Rows.Enabled)
        Popup(fm1.mnuTable)
        Assert.False(fm1.mnuTable_Split.Enabled)
    End Sub

    <Fact>
    Public Sub FormatMenuNumbersAndBulletsTheSelection()
        Dim tx As TextControl = fm1.TextControl1
        tx.Text = "sad" & vbLf & "weepy"
        tx.SelectAll()
        fm1.mnuFormat_BulletsAndNumbering_RomanNumbers.PerformClick()
        ' Carriage returns are stripped so that only the list prefixes and the tabs are compared.
        Assert.Equal("I." & vbTab & "sad" & vbLf & "II." & vbTab & "weepy", tx.Text.Replace(vbCr, ""))

        Popup(fm1.mnuFormat_BulletsAndNumbering)
        Assert.True(fm1.mnuFormat_BulletsAndNumbering_IncreaseLevel.Enabled)
        ' The list is at level 1, so it can go up a level but not down.
        Assert.False(fm1.mnuFormat_BulletsAndNumbering_DecreaseLevel.Enabled)
        fm1.mnuFormat_BulletsAndNumbering_IncreaseLevel.PerformClick()
        Assert.Equal(2, tx.Selection.ListFormat.Level)

        fm1.mnuFormat_BulletsAndNumbering_Bullets.PerformClick()
        Assert.Equal(ListType.Bulleted, tx.Selection.ListFormat.Type)
        ' Switching to bullets keeps the level of 2 set just before.
        Assert.Equal(2, tx.Selection.ListFormat.Level)
    End Sub

    <Fact>
    Public Sub ViewMenuSetsZoomAndViewMode()
        fm1.mnuView_Zoom_150.PerformClick()
        Assert.Equal(150, fm1.TextControl1.ZoomFactor)
        Popup(fm1.mnuView_Zoom)
        ' The Checked marks are set when the menu pops up, which is why Popup is raised first.
        Assert.True(fm1.mnuView_Zoom_150.Checked)
        Assert.False(fm1.mnuView_Zoom_100.Checked)

        fm1.mnuView_PageLayout.PerformClick()
        Popup(fm1.mnuView)
        Assert.Equal(ViewMode.PageView, fm1.TextControl1.ViewMode)
        Assert.True(fm1.mnuView_PageLayout.Checked)
        Assert.False(fm1.mnuView_Normal.Checked)
    End Sub

End Class
