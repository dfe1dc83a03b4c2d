' A document editor window built on a TX Text Control, with zoom-in and zoom-out buttons, a zoom
' combo box and a find box. On load it sets the caption to _filePath and fills the zoom list. It
' then asks AppState.Get_Extension about that path and a work file under AppState.AppPath. On
' success it loads the work file, deletes it and picks a view mode by the lowercased file name.
' Every zoom change is written back to the combo text as "N%", and the combo handlers parse that
' text back into ZoomFactor.
Imports System.IO
Imports TXTextControl

Partial Public Class DocumentEditorForm

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Read by the Load handler for both the caption and the file-name match, so callers must
    ''' assign it before the form loads.
    ''' </summary>
    Friend _filePath As String


    Private Sub DocumentEditorForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Text = _filePath

        Me.ComboBoxItem1.Items.Add("25%")
        Me.ComboBoxItem1.Items.Add("50%")
        Me.ComboBoxItem1.Items.Add("75%")
        Me.ComboBoxItem1.Items.Add("100%")
        Me.ComboBoxItem1.Items.Add("125%")
        Me.ComboBoxItem1.Items.Add("150%")
        Me.ComboBoxItem1.Items.Add("175%")
        Me.ComboBoxItem1.Items.Add("200%")

        ' Shows the current zoom in the same "N%" form that the combo handlers strip back to a
        ' number.
        Me.ComboBoxItem1.ControlText = Me.TextControl1.ZoomFactor & "%"

        Me.Refresh()

        ' The wait cursor covers the whole load and is reset after the Select.
        Cursor.Current = Cursors.WaitCursor

        'load chosen file

        If AppState.Get_Extension(Me._filePath, AppState.AppPath + TextLookup.GetString("ᒸᓞᓝᓙᓞᓝᒗᓍᓎᓌ"), -1, -1, -1) Then

            ' One settings object is passed to Load and read afterwards, so its PageSize reflects
            ' the document just loaded.
            Dim tx_settings As TXTextControl.LoadSettings = New LoadSettings
            ' Names matching none of the cases leave the editor empty and the work file undeleted.
            Select Case System.IO.Path.GetFileName(Me._filePath.ToLower)

                Case TextLookup.GetString("ᓜᓊᓗᓔᓒᓗᓜᓒᒗᓎᓗᓌ"), TextLookup.GetString("ᓜᓊᓗᓔᓜᓎᓗᓜᒗᓎᓗᓌ"), TextLookup.GetString("ᓜᓊᓗᓔᓌᓑᓊᓛᒗᓎᓗᓌ")

                    Me.Bar1.Visible = True

                    ' Tries the internal Unicode format first and retries as RTF if that throws; a
                    ' failure of the RTF load escapes this handler.
                    Try
                        'load
                        TextControl1.Load(AppState.AppPath + TextLookup.GetString("ᒸᓞᓝᓙᓞᓝᒗᓍᓎᓌ"), TXTextControl.StreamType.InternalUnicodeFormat, tx_settings)
                    Catch
                        Me.TextControl1.Load(AppState.AppPath + TextLookup.GetString("ᒸᓞᓝᓙᓞᓝᒗᓍᓎᓌ"), TXTextControl.StreamType.RichTextFormat, tx_settings)
                    End Try

                    ' Copies the page size filled into tx_settings by the load onto the control.
                    Me.TextControl1.PageSize = New Drawing.Size(tx_settings.PageSize.Width, tx_settings.PageSize.Height)

                    'delete file
                    If System.IO.File.Exists(AppState.AppPath + TextLookup.GetString("ᒸᓞᓝᓙᓞᓝᒗᓍᓎᓌ")) Then
                        System.IO.File.Delete(AppState.AppPath + TextLookup.GetString("ᒸᓞᓝᓙᓞᓝᒗᓍᓎᓌ"))
                    End If

                    ' This group of names opens in print layout; the other case uses page view.
                    Me.TextControl1.ViewMode = ViewMode.PrintLayout

                Case TextLookup.GetString("ᓜᓊᓗᓔᓜᓌᓑᓎᒗᓎᓗᓌ")

                    Me.Bar1.Visible = True
                    ' Set before loading, but replaced at the next page-size assignment once the
                    ' document is in.
                    Me.TextControl1.PageSize = New Drawing.Size(1169, 827)


                    Try
                        'load
                        TextControl1.Load(AppState.AppPath + TextLookup.GetString("ᒸᓞᓝᓙᓞᓝᒗᓍᓎᓌ"), TXTextControl.StreamType.InternalUnicodeFormat, tx_settings)
                    Catch
                        Me.TextControl1.Load(AppState.AppPath + TextLookup.GetString("ᒸᓞᓝᓙᓞᓝᒗᓍᓎᓌ"), TXTextControl.StreamType.RichTextFormat, tx_settings)
                    End Try

                    'get page settings
                    Me.TextControl1.PageSize = New Drawing.Size(tx_settings.PageSize.Width, tx_settings.PageSize.Height)

                    'delete file
                    If System.IO.File.Exists(AppState.AppPath + TextLookup.GetString("ᒸᓞᓝᓙᓞᓝᒗᓍᓎᓌ")) Then
                        System.IO.File.Delete(AppState.AppPath + TextLookup.GetString("ᒸᓞᓝᓙᓞᓝᒗᓍᓎᓌ"))
                    End If

                    Me.TextControl1.ViewMode = ViewMode.PageView

            End Select
        End If


        Cursor.Current = Cursors.Default
        Me.Show()

    End Sub


    Private Sub TextControl1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextControl1.KeyDown
        ' The equality test means Ctrl alone; Ctrl+Shift+F does not match.
        If Control.ModifierKeys = Keys.Control AndAlso e.KeyCode = Keys.F Then
            ' Late-bound call: invokes, on the sending control, the method whose name the lookup
            ' returns.
            CallByName(sender, TextLookup.GetString("ᓏᓒᓗᓍ"), CallType.Method)
        End If
    End Sub


    ''' <summary>
    ''' Steps up by 25 within 25 to 200, e.g. 100 becomes 125; at 200 or any unlisted value the zoom
    ''' stays as is.
    ''' </summary>
    Private Sub ButtonItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItem1.Click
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
        ' Keeps the combo text in step with the new zoom.
        Me.ComboBoxItem1.ControlText = Me.TextControl1.ZoomFactor & "%"
    End Sub

    ''' <summary>
    ''' Steps down by 25, e.g. 100 becomes 75; 25 and any unlisted value such as 60 fall to 25.
    ''' </summary>
    Private Sub ButtonItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItem2.Click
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

        Me.ComboBoxItem1.ControlText = Me.TextControl1.ZoomFactor & "%"
    End Sub

    ''' <summary>
    ''' Searches past the current selection start so the match already selected is not found again;
    ''' position 0 is searched from itself so a match at the very start is not skipped.
    ''' </summary>
    Private Sub ButtonItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItem3.Click
        If Me.TextBoxItem1.ControlText.Length > 0 Then
            If Me.TextControl1.Selection.Start = 0 Then
                Me.TextControl1.Find(Me.TextBoxItem1.ControlText, Me.TextControl1.Selection.Start, TXTextControl.FindOptions.None)
            Else
                Me.TextControl1.Find(Me.TextBoxItem1.ControlText, Me.TextControl1.Selection.Start + 1, TXTextControl.FindOptions.None)
            End If
        Else
            ' With an empty box the parameterless Find overload is used.
            Me.TextControl1.Find()
        End If
    End Sub

    Private Sub TextBoxItem1_InputTextChanged(ByVal sender As Object) Handles TextBoxItem1.InputTextChanged
        If Me.TextBoxItem1.ControlText.Length > 0 Then
            ' Changing the search text moves the start to 0, so the next search begins at the top
            ' of the document.
            Me.TextControl1.Selection.Start = 0
        End If
    End Sub


    ''' <summary>
    ''' Takes the text before "%" (or the whole text) and converts it to Integer implicitly, e.g.
    ''' "150%" gives 150; text that does not convert throws, is caught and leaves the zoom
    ''' unchanged.
    ''' </summary>
    Private Sub ComboBoxItem1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxItem1.TextChanged
        Dim z_factor As Integer
        Try
            If Me.ComboBoxItem1.ControlText.IndexOf("%") > -1 Then
                z_factor = Me.ComboBoxItem1.ControlText.Substring(0, Me.ComboBoxItem1.ControlText.IndexOf("%"))
            Else
                z_factor = Me.ComboBoxItem1.ControlText
            End If
        Catch
            Exit Sub
        End Try
        Me.TextControl1.ZoomFactor = z_factor
    End Sub

    ''' <summary>
    ''' Same parsing as the TextChanged handler, applied when the combo is clicked.
    ''' </summary>
    Private Sub ComboBoxItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxItem1.Click
        Dim z_factor As Integer
        Try
            If Me.ComboBoxItem1.ControlText.IndexOf("%") > -1 Then
                z_factor = Me.ComboBoxItem1.ControlText.Substring(0, Me.ComboBoxItem1.ControlText.IndexOf("%"))
            Else
                z_factor = Me.ComboBoxItem1.ControlText
            End If
        Catch
            Exit Sub
        End Try
        Me.TextControl1.ZoomFactor = z_factor
    End Sub
End Class
