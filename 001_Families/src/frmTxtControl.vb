' Shows a protected document read-only in a TX Text Control viewer, with zoom and search tools on
' a DotNetBar bar. The caller sets sFilename before the form loads. On load, the form passes that
' path to Decrypt, which writes Output.dec under sAppPath. If Decrypt returns True, the form loads
' that file, choosing the page layout by file name, and then deletes it. The zoom buttons and the
' combo box each set ZoomFactor, and the button handlers write the new value back into the combo
' text.
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports DevComponents.Editors
Imports System
Imports System.IO.Path
Imports TXTextControl
Imports System.IO
Imports System.IO.Compression
Imports Microsoft.VisualBasic

Public Class frmTxtControl

    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Must be set before Load runs; it becomes the window title, the input to Decrypt and, by its
    ''' lower-cased file name, the choice of layout.
    ''' </summary>
    Friend sFilename As String


    Private Sub frmTxtControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Text = sFilename

        With ComboBoxItem1
            .Items.Add("25%")
            .Items.Add("50%")
            .Items.Add("75%")
            .Items.Add("100%")
            .Items.Add("125%")
            .Items.Add("150%")
            .Items.Add("175%")
            .Items.Add("200%")
        End With

        ' Shows the control's starting zoom, so 100 appears as "100%".
        ComboBoxItem1.ControlText = TextControl1.ZoomFactor & "%"
        Refresh()
        Cursor.Current = Cursors.WaitCursor

        ' If Decrypt returns False, or the file name matches no Case below, nothing is loaded and
        ' the form opens empty.
        If Decrypt(sFilename, sAppPath & "Output.dec", -1, -1, -1) = True Then

            Dim oLoadSet As New TXTextControl.LoadSettings


            Select Case Path.GetFileName(sFilename.ToLower)
                Case "sankinsi.enc", "sanksens.enc", "sankchar.enc"
                    Bar1.Visible = True
                    Try
                        ' Tries the Unicode internal format first.
                        TextControl1.Load(sAppPath & "Output.dec", TXTextControl.StreamType.InternalUnicodeFormat, oLoadSet)
                    Catch
                        ' Falls back to the non-Unicode internal format if the Unicode load
                        ' throws; an exception from this second load is not caught.
                        TextControl1.Load(sAppPath & "Output.dec", TXTextControl.StreamType.InternalFormat, oLoadSet)
                    End Try
                    ' Replaces the page size with the one the load reported in oLoadSet.
                    TextControl1.PageSize = New Size(oLoadSet.PageSize.Width, oLoadSet.PageSize.Height)
                    ' Deletes the intermediate file as soon as it is loaded, so it stays on disk
                    ' only while the form loads.
                    If File.Exists(sAppPath & "Output.dec") Then File.Delete(sAppPath & "Output.dec")
                    TextControl1.ViewMode = TXTextControl.ViewMode.Normal
                Case "sanksche.enc"
                    Bar1.Visible = True
                    TextControl1.PageSize = New Size(11.69 * 100, 8.27 * 100)
                    Try
                        TextControl1.Load(sAppPath & "Output.dec", TXTextControl.StreamType.InternalUnicodeFormat, oLoadSet)
                    Catch
                        TextControl1.Load(sAppPath & "Output.dec", TXTextControl.StreamType.InternalFormat, oLoadSet)
                    End Try
                    TextControl1.PageSize = New Size(oLoadSet.PageSize.Width, oLoadSet.PageSize.Height)
                    If File.Exists(sAppPath & "Output.dec") Then File.Delete(sAppPath & "Output.dec")
                    ' Unlike the other three files, this one is shown in Draft view.
                    TextControl1.ViewMode = TXTextControl.ViewMode.Draft
            End Select

        End If
        Cursor.Current = Cursors.Default
        Me.Show()
    End Sub

    Private Sub TextControl1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextControl1.KeyDown

        ' Needs Ctrl alone, so Ctrl+Shift+F does nothing; the late-bound find() runs on the
        ' sender, which is TextControl1.
        If Control.ModifierKeys = Keys.Control AndAlso e.KeyCode = Keys.F Then
            sender.find()
            Exit Sub
        End If

    End Sub

    Private Sub ButtonItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItem1.Click

        ' Steps up through 25 to 200 in steps of 25. At 200, or at an off-list zoom such as 110
        ' typed into the combo, nothing changes.
        Select Case TextControl1.ZoomFactor
            Case 25
                TextControl1.ZoomFactor = 50
            Case 50
                TextControl1.ZoomFactor = 75
            Case 75
                TextControl1.ZoomFactor = 100
            Case 100
                TextControl1.ZoomFactor = 125
            Case 125
                TextControl1.ZoomFactor = 150
            Case 150
                TextControl1.ZoomFactor = 175
            Case 175
                TextControl1.ZoomFactor = 200
        End Select
        ComboBoxItem1.ControlText = TextControl1.ZoomFactor & "%"
    End Sub

    Private Sub ButtonItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItem2.Click
        ' Steps down by 25; Case Else covers 25 and any off-list zoom, so 110 drops straight to
        ' 25.
        Select Case TextControl1.ZoomFactor
            Case 50
                TextControl1.ZoomFactor = 25
            Case 75
                TextControl1.ZoomFactor = 50
            Case 100
                TextControl1.ZoomFactor = 75
            Case 125
                TextControl1.ZoomFactor = 100
            Case 150
                TextControl1.ZoomFactor = 125
            Case 175
                TextControl1.ZoomFactor = 150
            Case 200
                TextControl1.ZoomFactor = 175
            Case Else
                TextControl1.ZoomFactor = 25
        End Select
        ComboBoxItem1.ControlText = TextControl1.ZoomFactor & "%"
    End Sub

    Private Sub ButtonItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItem3.Click
        If TextBoxItem1.ControlText.Length > 0 Then
            ' Searching from Start + 1 moves past the current match, so repeated clicks advance;
            ' at 0 the search starts at 0 so a match at the very start is found.
            If TextControl1.Selection.Start = 0 Then
                TextControl1.Find(TextBoxItem1.ControlText, TextControl1.Selection.Start, FindOptions.None)
            Else
                TextControl1.Find(TextBoxItem1.ControlText, TextControl1.Selection.Start + 1, FindOptions.None)
            End If
        Else
            ' With an empty search box, calls the parameterless Find overload instead.
            TextControl1.Find()
        End If
    End Sub

    Private Sub TextBoxItem1_InputTextChanged(ByVal sender As Object) Handles TextBoxItem1.InputTextChanged
        If TextBoxItem1.ControlText.Length > 0 Then
            ' Resets the search start whenever the search text changes, so the next search begins
            ' at the top.
            TextControl1.Selection.Start = 0
        End If
    End Sub

    Private Sub ComboBoxItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxItem1.Click
        Dim iPercent As Integer
        If ComboBoxItem1.ControlText.IndexOf("%") > -1 Then
            ' "150%" gives Substring "150", which is parsed to 150.
            If Not Integer.TryParse(ComboBoxItem1.ControlText.Substring(0, ComboBoxItem1.ControlText.IndexOf("%")), iPercent) Then Exit Sub
        Else
            ' Also accepts a bare number such as "80"; text that does not parse leaves the zoom
            ' unchanged.
            If Not Integer.TryParse(ComboBoxItem1.ControlText, iPercent) Then Exit Sub
        End If
        TextControl1.ZoomFactor = iPercent
    End Sub

    ''' <summary>
    ''' Uses the same parsing as the Click handler, so typed values apply without a click.
    ''' </summary>
    Private Sub ComboBoxItem1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxItem1.TextChanged
        Dim iPercent As Integer
        If ComboBoxItem1.ControlText.IndexOf("%") > -1 Then
            If Not Integer.TryParse(ComboBoxItem1.ControlText.Substring(0, ComboBoxItem1.ControlText.IndexOf("%")), iPercent) Then Exit Sub
        Else
            If Not Integer.TryParse(ComboBoxItem1.ControlText, iPercent) Then Exit Sub
        End If
        TextControl1.ZoomFactor = iPercent
    End Sub

End Class
