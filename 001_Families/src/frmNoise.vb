' Maintains the noise word list in sNoise through a list box that is filled from sNoise on load.
' Save adds a new word, calls WriteNoise then LoadNoise, and refills the box from sNoise. Delete
' changes only the box until Close calls WriteNoise and LoadNoise.
Option Strict Off
Option Explicit On

Public Class frmNoise
	
    Private Sub frmNoise_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'The form that maintains the Noise words list
        Dim i As Integer

        lstNoise.Items.Clear()
        For i = 0 To sNoise.Count - 1
            lstNoise.Items.Add(sNoise(i))
        Next i

    End Sub
	
    Private Sub ToolBar1_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        'Maintains the toolbar

        Dim sText As String
        Dim i As Integer

        sText = e.Button.Text

        Select Case sText
            Case "Close"
                Call WriteNoise(Me)
                Call LoadNoise()
                Me.Close()
            Case "Save"
                If TextBox1.Text.Length > 0 Then
                    ' Words are added in lowercase, so the lowercased text is checked to reject a
                    ' duplicate whatever its case.
                    If lstNoise.Items.IndexOf(TextBox1.Text.ToLower) > -1 Then
                        MsgBox("Already listed")
                        Exit Sub
                    End If

                    lstNoise.Items.Add(TextBox1.Text.ToLower)
                    Call WriteNoise(Me)
                    Call LoadNoise()
                    ' Refilling from sNoise makes the box show what LoadNoise read back.
                    lstNoise.Items.Clear()
                    For i = 0 To sNoise.Count - 1
                        lstNoise.Items.Add(sNoise(i))
                    Next i
                End If
            Case "Delete"
                If lstNoise.SelectedIndices.Count > 0 Then
                    If MsgBox("Really delete this word?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        ' Only the first selected item is removed.
                        lstNoise.Items.RemoveAt(lstNoise.SelectedIndex)
                    End If
                End If
        End Select

    End Sub
End Class
