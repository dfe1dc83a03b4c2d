' One kingdom's analysis (a kingdom button in frmKingdomDisplay): each of its families that the case
' matched, with its score and matched words.
Public Class frmKingdomAnalysis
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set by the caller before showing; with afcTemp Nothing the list stays empty.
    ''' </summary>
    Friend afcTemp() As FamilyCtr
    Friend sKingdomName As String = ""
    Friend WithEvents ListView1 As System.Windows.Forms.ListView

    Public Sub New()
        ListView1 = New ListView
        ListView1.View = View.Details
        ListView1.FullRowSelect = True
        ListView1.GridLines = True
        ListView1.Dock = DockStyle.Fill
        ListView1.Columns.Add("Family", 160)
        ListView1.Columns.Add("Count", 60, HorizontalAlignment.Right)
        ListView1.Columns.Add("Words in current case", 360)
        Controls.Add(ListView1)
        StartPosition = FormStartPosition.CenterParent
        ShowInTaskbar = False
        ClientSize = New Size(600, 300)
    End Sub

    Private Sub frmKingdomAnalysis_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Text = sKingdomName & " Kingdom"
        If IsNothing(afcTemp) Then Exit Sub
        For Each fc As FamilyCtr In afcTemp
            ' Only a missing link-word list skips a family; an empty one is still shown with no
            ' words and, when bTotalCount is off, a count of 0.
            If IsNothing(fc.aLinkWord) Then Continue For
            ' bTotalCount picks TotalCount over the number of matched words; the words are joined
            ' with commas, e.g. "fear, anger".
            ListView1.Items.Add(New ListViewItem(New String() {fc.Word, If(bTotalCount, fc.TotalCount, fc.aLinkWord.Count).ToString, _
                String.Join(", ", fc.aLinkWord.Cast(Of MatchWord).Select(Function(mw) mw.sWord))}))
        Next
    End Sub
End Class
