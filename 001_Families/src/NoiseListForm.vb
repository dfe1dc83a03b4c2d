Public Class NoiseListForm

    ''' <summary>
    ''' lstNoise is sorted, so the words appear in alphabetical order whatever the order of
    ''' AppState.arNoise.
    ''' </summary>
    Private Sub FrmNoise_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lstNoise.Items.Clear()

        Dim i As Integer
        For i = 0 To AppState.arNoise.Count - 1
            lstNoise.Items.Add(AppState.arNoise.Item(i))
        Next

    End Sub

    Private Sub ToolBar1_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        'Evaluates which button is clicked on the toolbar
        Select Case e.Button.Text
            ' These cases match the button captions, so changing a button's Text in the designer
            ' stops its action from running.
            Case "Back"
                'update noise array list
                AppState.WriteNoise(Me)
                'update file and global array list
                AppState.UpdateNoise()
                'Close form
                Me.Close()
            Case "Insert"
                ' An empty text box is ignored without any message.
                If TextBox1.Text.Length > 0 Then
                    'If word is not already in noise list
                    If lstNoise.Items.IndexOf(TextBox1.Text.ToLower) <= -1 Then
                        'Add new word to the list
                        lstNoise.Items.Add(TextBox1.Text.ToLower)

                        'Write the noise list and update the global arraylist
                        AppState.WriteNoise(Me)

                        AppState.UpdateNoise()

                        'Repopulate the listbox
                        lstNoise.Items.Clear()
                        ' The listbox is reloaded from AppState.arNoise after UpdateNoise, so it
                        ' shows the shared list as it now stands.
                        Dim i As Integer
                        For i = 0 To AppState.arNoise.Count - 1
                            lstNoise.Items.Add(AppState.arNoise.Item(i))
                        Next
                    Else
                        MsgBox("Noise word already exists")
                    End If
                End If
            ' This branch writes nothing to AppState, so the removal reaches the shared list only
            ' through a later WriteNoise call.
            Case "Delete"
                'If the listbox has items selected when the toolbar button clicked
                If lstNoise.SelectedIndices.Count > 0 Then

                    'Prompt user to insure they want to delete the selected word(s)
                    Dim answer As MsgBoxResult
                    answer = MsgBox("Are you sure you want to delete all selected" & _
                        " noise words?", MsgBoxStyle.YesNo)

                    'If they want to delete
                    If answer = MsgBoxResult.Yes Then

                        'remove word from listbox
                        lstNoise.Items.RemoveAt(lstNoise.SelectedIndex)

                    End If
                End If
        End Select
    End Sub
End Class
