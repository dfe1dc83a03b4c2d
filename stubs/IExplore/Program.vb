' Stands in for the web browser IExplore.exe, which the program starts with a web address (Help
' menu: Support, Vision). No browser or network is to be had, so it only shows the address.
Module Program

    Sub Main(ByVal args() As String)
        Dim sAddress As String = String.Join(" ", args)
        Dim frm As New Form
        Dim lbl As New Label
        Dim txt As New TextBox
        lbl.Text = "No web browser is available here. The address to open is:"
        lbl.SetBounds(12, 12, 456, 20)
        txt.Text = sAddress
        txt.ReadOnly = True
        txt.SetBounds(12, 36, 456, 20)
        frm.Controls.AddRange(New Control() {lbl, txt})
        frm.Text = If(sAddress.Length > 0, sAddress, "about:blank")
        frm.StartPosition = FormStartPosition.CenterScreen
        frm.ClientSize = New Size(480, 70)
        Application.Run(frm)
    End Sub

End Module
