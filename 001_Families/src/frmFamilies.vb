' The families screen (frmKingdomDisplay's Button1): every family that the case matched, of all
' kingdoms, as one bar chart drawn by ModChart; the check box smooths the bars by family size.
Public Class frmFamilies
    Inherits System.Windows.Forms.Form

    Friend WithEvents Chart1 As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox

    Public Sub New()
        Chart1 = New System.Windows.Forms.DataVisualization.Charting.Chart
        CheckBox1 = New CheckBox
        Chart1.Dock = DockStyle.Fill
        CheckBox1.Text = "Smooth by family size"
        CheckBox1.Dock = DockStyle.Bottom
        Controls.AddRange(New Control() {Chart1, CheckBox1})
        Text = "Families"
        StartPosition = FormStartPosition.CenterParent
        ShowInTaskbar = False
        ClientSize = New Size(800, 500)
    End Sub

    Private Sub frmFamilies_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        DrawChart()
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        DrawChart()
    End Sub

    Private Sub DrawChart()
        Dim aFound() As FamilyCtr = Array.FindAll(aSFamilyResults, Function(f) Not IsNothing(f.aLinkWord) AndAlso f.aLinkWord.Count > 0)
        NManhattanBarUC_Load(Chart1, aFound, New FamilyCtr() {}, New FamilyCtr() {}, New FamilyCtr() {}, CheckBox1.Checked)
        Chart1.Invalidate()
    End Sub

    ''' <summary>
    ''' Weights a bar of kingdom k as the remedies screen does: by the kingdom's share of the matched
    ''' words (nKingdomModifier 0) or by one kingdom's override (1 plant, 2 mineral, 3 animal); any
    ''' other kingdom or modifier leaves the value as it is.
    ''' </summary>
    Public Function ModifyPAM(ByVal k As String, ByVal lvbni1 As Single, ByVal nTot As Integer) As Single
        Select Case nKingdomModifier & k
            Case "0p"
                Return lvbni1 * (nPWd / nTot) * nPMod
            Case "0m"
                Return lvbni1 * (nMWd / nTot) * nMMod
            Case "0a"
                Return lvbni1 * (nAWd / nTot) * nAMod
            Case "1p"
                Return lvbni1 * nPOR
            Case "2m"
                Return lvbni1 * nMOR
            Case "3a"
                Return lvbni1 * nAOR
            Case Else
                Return lvbni1
        End Select
    End Function
End Class
