' The trial dialog that CheckLimeTrial shows when no licence is activated.
Public Class frmTrial
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button

    Public Sub New()
        Label1 = New Label
        Button1 = New Button
        Label1.Text = "Families is running as a trial version." & vbCrLf & "Activate a licence to unlock the Sankaran Insight books."
        Label1.SetBounds(12, 12, 336, 48)
        Button1.Text = "Continue"
        Button1.SetBounds(136, 72, 88, 26)
        ' Clicking the button closes the form when it is shown with ShowDialog and hands
        ' DialogResult.OK back to the caller.
        Button1.DialogResult = DialogResult.OK
        Controls.AddRange(New Control() {Label1, Button1})
        ' Pressing Enter also clicks Button1, so the dialog can be dismissed from the keyboard.
        AcceptButton = Button1
        Text = "Families Trial"
        ' A fixed dialog border stops the user resizing the form.
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        MaximizeBox = False
        MinimizeBox = False
        ClientSize = New Size(360, 110)
    End Sub
End Class
