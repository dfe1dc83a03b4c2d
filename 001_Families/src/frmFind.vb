Public Class frmFind

    ''' <summary>
    ''' The remedy abbreviation asked for. OK also hands it to frmRemedies through sFindRx.
    ''' </summary>
    Friend sRemedyName As String = ""

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        sRemedyName = TextBox1.Text.Trim
        sFindRx = sRemedyName
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
