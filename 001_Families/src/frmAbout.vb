' The program's about box (Help menu, About).
Public Class frmAbout
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button

    Public Sub New()
        Label1 = New Label
        Button1 = New Button
        Label1.Text = My.Application.Info.Title & "  version " & My.Application.Info.Version.ToString & vbCrLf & vbCrLf & _
            "Case analysis by remedy families and miasms." & vbCrLf & _
            "The Insight books need a licence with the Sankaran system."
        ' The label spans x 12 to 348, leaving a 12-pixel margin on each side of the 360-wide
        ' client area.
        Label1.SetBounds(12, 12, 336, 72)
        Button1.Text = "OK"
        ' 136 centres the 88-wide button: (360 - 88) / 2 = 136.
        Button1.SetBounds(136, 92, 88, 26)
        Button1.DialogResult = DialogResult.OK
        Controls.AddRange(New Control() {Label1, Button1})
        ' The one button is both accept and cancel button, so Enter and Esc both close the box
        ' with DialogResult.OK.
        AcceptButton = Button1
        CancelButton = Button1
        Text = "About " & My.Application.Info.Title
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        ClientSize = New Size(360, 130)
    End Sub
End Class
