Imports System.IO

' Sankaran Insight (frmMiasms' Button5, licensed only): the case's miasms and Sankaran families,
' the remedies of the chosen miasm and/or family, and the four Insight books, opened in
' frmTxtControl. The other version's RepertoryForm is its twin (see the README).
Public Class frmInsight
    Inherits System.Windows.Forms.Form

    Friend WithEvents lstState As System.Windows.Forms.ListBox
    Friend WithEvents lstFamily As System.Windows.Forms.ListBox
    Friend WithEvents lstRemedy As System.Windows.Forms.ListBox
    Friend WithEvents txtInfo As System.Windows.Forms.TextBox
    Friend WithEvents ButtonBooks As System.Windows.Forms.FlowLayoutPanel
    ''' <summary>The miasm chosen in frmMiasms; it is selected when the form loads.</summary>
    Friend sMiasm As String = ""
    ''' <summary>
    ''' Book file names; each becomes a button captioned with the name minus its extension, and the
    ''' name, kept in Tag, is joined to sAppPath on click.
    ''' </summary>
    Private ReadOnly asBooks() As String = {"Sankinsi.enc", "Sanksens.enc", "Sanksche.enc", "Sankchar.enc"}

    ''' <summary>
    ''' Lays out a three-by-three grid: headings in an auto-sized top row, the three lists in a 65
    ''' percent row and txtInfo across all columns in the 35 percent row, with the book buttons
    ''' above the grid.
    ''' </summary>
    Public Sub New()
        lstState = New ListBox
        lstFamily = New ListBox
        lstRemedy = New ListBox
        txtInfo = New TextBox
        ButtonBooks = New FlowLayoutPanel
        Dim tlp As New TableLayoutPanel
        tlp.Dock = DockStyle.Fill
        tlp.ColumnCount = 3
        tlp.RowCount = 3
        For i As Integer = 0 To 2
            tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 33.3F))
        Next
        tlp.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        tlp.RowStyles.Add(New RowStyle(SizeType.Percent, 65))
        tlp.RowStyles.Add(New RowStyle(SizeType.Percent, 35))
        Dim asHead() As String = {"Miasms", "Families", "Remedies"}
        Dim lists() As ListBox = {lstState, lstFamily, lstRemedy}
        For i As Integer = 0 To 2
            tlp.Controls.Add(New Label With {.Text = asHead(i), .AutoSize = True}, i, 0)
            lists(i).Dock = DockStyle.Fill
            lists(i).IntegralHeight = False
            tlp.Controls.Add(lists(i), i, 1)
        Next
        ' Only the remedy list is sorted; miasms keep the order built in Load and families the
        ' order of aSFamilyResults.
        lstRemedy.Sorted = True
        txtInfo.Multiline = True
        txtInfo.ReadOnly = True
        txtInfo.ScrollBars = ScrollBars.Vertical
        txtInfo.Dock = DockStyle.Fill
        tlp.Controls.Add(txtInfo, 0, 2)
        tlp.SetColumnSpan(txtInfo, 3)
        ButtonBooks.Dock = DockStyle.Top
        ButtonBooks.AutoSize = True
        For Each sBook As String In asBooks
            Dim btn As New Button
            btn.Text = Path.GetFileNameWithoutExtension(sBook)
            btn.Tag = sBook
            ' Handlers are attached at run time because these buttons are not declared WithEvents.
            AddHandler btn.Click, AddressOf Book_Click
            ButtonBooks.Controls.Add(btn)
        Next
        ' The grid is added before the button strip; WinForms docks the last-added control first,
        ' so the strip takes the top and the grid fills the rest.
        Controls.Add(tlp)
        Controls.Add(ButtonBooks)
        Text = "Sankaran Insight"
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(620, 480)
    End Sub

    ''' <summary>
    ''' Lists the miasms that the case's words found, most found first, and the Sankaran families
    ''' found, as long as the reference base has them; then selects the miasm in sMiasm.
    ''' </summary>
    Private Sub frmInsight_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not IsNothing(aSMiasmResults) Then
            ' Sorting a clone leaves the shared aSMiasmResults in its own order.
            Dim aStates() As FamilyCtr = CType(aSMiasmResults.Clone, FamilyCtr())
            Array.Sort(aStates, New clsWdCompare.MiasmSorter)
            ' MiasmSorter orders ascending, so reversing gives the descending order.
            Array.Reverse(aStates)
            For Each fc As FamilyCtr In aStates
                ' A miasm is listed only when it has matched words and is found in aSMiasm; the
                ' binary search needs aSMiasm sorted as MiasmTabFinder compares.
                If Not IsNothing(fc.aLinkWord) AndAlso fc.aLinkWord.Count > 0 AndAlso Array.BinarySearch(aSMiasm, fc.Word, New clsWdCompare.MiasmTabFinder) > -1 Then lstState.Items.Add(fc.Word)
            Next
        End If
        If Not IsNothing(aSFamilyResults) Then
            For Each fc As FamilyCtr In aSFamilyResults
                If IsNothing(fc.aLinkWord) OrElse fc.aLinkWord.Count = 0 Then Continue For
                Dim n As Integer = Array.BinarySearch(aSFamily, fc.Word, New clsWdCompare.FamTabFinder)
                If n > -1 AndAlso aSFamily(n).Sankarans Then lstFamily.Items.Add(fc.Word)
            Next
        End If
        ' The match ignores case; setting SelectedIndex raises SelectedIndexChanged, which fills
        ' the remedy list and txtInfo at once. With no match nothing is selected.
        For i As Integer = 0 To lstState.Items.Count - 1
            If String.Compare(sMiasm, lstState.Items(i).ToString, True) = 0 Then
                lstState.SelectedIndex = i
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Shared by both lists: it reads both selections each time, so changing either list refilters
    ''' remedies against both, while txtInfo shows only the list that raised the event.
    ''' </summary>
    Private Sub List_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstState.SelectedIndexChanged, lstFamily.SelectedIndexChanged
        Dim nState As Integer = -1
        Dim nFamily As Integer = -1
        Dim n As Integer
        If lstState.SelectedIndex > -1 Then
            n = Array.BinarySearch(aSMiasm, lstState.SelectedItem, New clsWdCompare.MiasmTabFinder)
            If n > -1 Then nState = aSMiasm(n).MiasmID
            If sender Is lstState And n > -1 Then txtInfo.Text = aSMiasm(n).MiasmName & vbCrLf & aSMiasm(n).Description
        End If
        If lstFamily.SelectedIndex > -1 Then
            n = Array.BinarySearch(aSFamily, lstFamily.SelectedItem, New clsWdCompare.FamTabFinder)
            If n > -1 Then nFamily = aSFamily(n).FamilyID
            If sender Is lstFamily And n > -1 Then txtInfo.Text = lstFamily.SelectedItem & vbCrLf & aSFamily(n).Description
        End If
        ' With a miasm and a family chosen, a remedy must fit both; with one, that one.
        lstRemedy.Items.Clear()
        ' With neither list selected the remedy list stays empty.
        If nState = -1 And nFamily = -1 Then Exit Sub
        For Each r As RemedyTable In aSRemedy
            Dim bFamily As Boolean = Array.IndexOf(New Integer() {r.FamilyTheme, r.FamilyTheme2, r.FamilyTheme3, r.FamilyTheme4, r.FamilyTheme5, r.FamilyTheme6, r.FamilyTheme7, r.FamilyTheme8, r.FamilyTheme9}, nFamily) > -1
            ' -1 stands for not chosen. With miasm ID 4 and family ID 12, a remedy with Statetype
            ' 4 and FamilyTheme3 = 12 is listed, but one with Statetype 4 and no theme of 12 is
            ' not; with only the miasm chosen, every Statetype 4 remedy is listed.
            If (nState = -1 Or r.Statetype = nState) And (nFamily = -1 Or bFamily) Then lstRemedy.Items.Add(r.Abbrev)
        Next
    End Sub

    Private Sub lstRemedy_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstRemedy.SelectedIndexChanged
        ' Looks the abbreviation up in aSRemedy, which must be sorted as RemTabFinder compares;
        ' when it is not found txtInfo keeps its text.
        Dim n As Integer = Array.BinarySearch(aSRemedy, lstRemedy.SelectedItem, New clsWdCompare.RemTabFinder)
        If n > -1 Then txtInfo.Text = aSRemedy(n).Abbrev & " " & aSRemedy(n).Long_Name & vbCrLf & "Sensation: " & aSRemedy(n).Sensation
    End Sub

    Private Sub Book_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' sAppPath is prefixed directly, with no separator added.
        OpenDocument(sAppPath & sender.Tag)
    End Sub

    ''' <summary>The book is shown modally; a missing file only gives a message.</summary>
    Private Sub OpenDocument(ByVal sFile As String)
        If File.Exists(sFile) Then
            Dim frm As New frmTxtControl
            frm.sFilename = sFile
            ' Shown modally and disposed afterwards, since a form closed after ShowDialog is
            ' hidden rather than disposed.
            frm.ShowDialog()
            frm.Dispose()
        Else
            MsgBox(sFile & vbCrLf & "Cannot find this book.")
        End If
    End Sub
End Class
