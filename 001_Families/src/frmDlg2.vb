' The guided case dialog (toolbar Guided Case): the user picks reference words under the four
' headings that LoadGuidedWords writes the case under; OK puts them in aTPWords, aPSWords, aFWords
' and aRWords and sets nCaseMode to 1. Cancel changes nothing.
Public Class frmDlg2
    Inherits System.Windows.Forms.Form

    Friend WithEvents lstTP As System.Windows.Forms.CheckedListBox
    Friend WithEvents lstPS As System.Windows.Forms.CheckedListBox
    Friend WithEvents lstF As System.Windows.Forms.CheckedListBox
    Friend WithEvents lstR As System.Windows.Forms.CheckedListBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    Public Sub New()
        Dim tlp As New TableLayoutPanel
        tlp.Dock = DockStyle.Fill
        tlp.ColumnCount = 2
        tlp.RowCount = 2
        tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50))
        tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50))
        tlp.RowStyles.Add(New RowStyle(SizeType.Percent, 50))
        tlp.RowStyles.Add(New RowStyle(SizeType.Percent, 50))
        lstTP = AddList(tlp, "Themes and Problems")
        lstPS = AddList(tlp, "Perception of their situation")
        lstF = AddList(tlp, "How they feel about things")
        lstR = AddList(tlp, "How they react to their situations and problems")

        Dim pnl As New Panel
        pnl.Dock = DockStyle.Bottom
        pnl.Height = 40
        btnOK = New Button
        btnOK.Text = "OK"
        btnOK.SetBounds(392, 8, 88, 26)
        btnCancel = New Button
        btnCancel.Text = "Cancel"
        btnCancel.SetBounds(488, 8, 88, 26)
        btnCancel.DialogResult = DialogResult.Cancel
        pnl.Controls.AddRange(New Control() {btnOK, btnCancel})
        Controls.Add(tlp)
        Controls.Add(pnl)
        AcceptButton = btnOK
        CancelButton = btnCancel
        Text = "Guided Case"
        StartPosition = FormStartPosition.CenterParent
        ShowInTaskbar = False
        ClientSize = New Size(588, 460)
    End Sub

    Private Function AddList(ByVal tlp As TableLayoutPanel, ByVal sHeading As String) As CheckedListBox
        Dim grp As New GroupBox
        Dim lst As New CheckedListBox
        grp.Text = sHeading
        grp.Dock = DockStyle.Fill
        lst.Dock = DockStyle.Fill
        lst.IntegralHeight = False
        lst.CheckOnClick = True
        lst.Sorted = True
        grp.Controls.Add(lst)
        tlp.Controls.Add(grp)
        Return lst
    End Function

    Private Sub frmDlg2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        FillList(lstTP, 0, aTPWords)
        FillList(lstPS, 1, aPSWords)
        FillList(lstF, 2, aFWords)
        FillList(lstR, 3, aRWords)
    End Sub

    ''' <summary>
    ''' Lists each reference expression (field 1 of the word records) once. A record that carries
    ''' category fields after the expression is listed under heading nCat only when field 2 + nCat
    ''' is set (neither empty nor "0"); one without them is listed under every heading. The words
    ''' already chosen for the heading come checked.
    ''' </summary>
    Private Sub FillList(ByVal lst As CheckedListBox, ByVal nCat As Integer, ByVal aChosen As ArrayList)
        Dim seen As New HashSet(Of String)
        lst.Items.Clear()
        If aSWord Is Nothing Then Exit Sub
        For Each sRecord As String In aSWord
            Dim sField() As String = sRecord.Split(":"c)
            If sField.Length < 2 OrElse sField(1).Trim.Length = 0 Then Continue For
            If sField.Length > 2 + nCat AndAlso (sField(2 + nCat).Trim.Length = 0 Or sField(2 + nCat).Trim = "0") Then Continue For
            If seen.Add(sField(1).Trim.ToLower) Then lst.Items.Add(sField(1).Trim.ToLower)
        Next
        For Each s As String In aChosen
            Dim n As Integer = lst.Items.IndexOf(s.ToLower)
            If n > -1 Then lst.SetItemChecked(n, True)
        Next
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        TakeChecked(lstTP, aTPWords)
        TakeChecked(lstPS, aPSWords)
        TakeChecked(lstF, aFWords)
        TakeChecked(lstR, aRWords)
        nCaseMode = 1
        DialogResult = DialogResult.OK
    End Sub

    Private Sub TakeChecked(ByVal lst As CheckedListBox, ByVal aWords As ArrayList)
        aWords.Clear()
        For Each s As String In lst.CheckedItems
            aWords.Add(s)
        Next
    End Sub
End Class
