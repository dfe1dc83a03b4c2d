' One family's analysis (a click on its bar in frmKingdomDisplay): its description, the case words
' that matched it and the remedies of the family.
Public Class frmFamilyAnalysis
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set by the caller before the form is shown: afcTemp holds the family results and nIndex
    ''' picks the one whose matched words are listed.
    ''' </summary>
    Friend afcTemp() As FamilyCtr
    Friend sKingdomName As String = ""
    Friend sFamilyName As String = ""
    Friend nIndex As Integer
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox

    Public Sub New()
        TextBox1 = New TextBox
        ListBox1 = New ListBox
        TextBox1.Multiline = True
        TextBox1.ReadOnly = True
        TextBox1.ScrollBars = ScrollBars.Vertical
        TextBox1.Dock = DockStyle.Fill
        ListBox1.Dock = DockStyle.Bottom
        ListBox1.Height = 120
        Controls.AddRange(New Control() {TextBox1, ListBox1})
        StartPosition = FormStartPosition.CenterParent
        ShowInTaskbar = False
        ClientSize = New Size(500, 400)
    End Sub

    Private Sub frmFamilyAnalysis_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Text = sKingdomName & ": " & sFamilyName
        Dim sb As New System.Text.StringBuilder
        ' Stays -1 when no family table entry has sFamilyName as its first name.
        Dim nID As Integer = -1
        ' The loop does not stop at a match, so every entry with that first name adds its
        ' description, and nID ends as the last one's ID.
        For Each ft As FamilyTable In aSFamily
            If ft.FamilyName(0) = sFamilyName Then
                nID = ft.FamilyID
                sb.AppendLine(sFamilyName).AppendLine(ft.Description).AppendLine()
            End If
        Next
        sb.AppendLine("Themes in current case")
        ' A missing array, an index outside it or a result without link words leaves the heading
        ' with nothing under it.
        If Not IsNothing(afcTemp) AndAlso nIndex >= 0 AndAlso nIndex <= afcTemp.GetUpperBound(0) AndAlso Not IsNothing(afcTemp(nIndex).aLinkWord) Then
            For Each mw As MatchWord In afcTemp(nIndex).aLinkWord
                sb.AppendLine(mw.sWord & " (" & mw.nCount & ")")
            Next
        End If
        TextBox1.Text = sb.ToString
        ' The heading goes in as the first list item.
        ListBox1.Items.Add("Remedies in family")
        For Each rt As RemedyTable In aSRemedy
            ' A remedy is listed once if any of its nine family theme slots equals nID, however
            ' many slots match.
            If Array.IndexOf(New Integer() {rt.FamilyTheme, rt.FamilyTheme2, rt.FamilyTheme3, rt.FamilyTheme4, rt.FamilyTheme5, _
                rt.FamilyTheme6, rt.FamilyTheme7, rt.FamilyTheme8, rt.FamilyTheme9}, nID) >= 0 Then ListBox1.Items.Add(rt.Abbrev & "  " & rt.Long_Name)
        Next
    End Sub
End Class
