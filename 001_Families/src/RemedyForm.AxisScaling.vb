' Scales one coordinate value by a per-axis factor picked by the application's axis mode, and
' draws and handles a small close box on a panel. ScaleByAxis reads the shared AppState.AxisMode
' and the form's _activeAxis. PaintMarkers paints a red square with a white cross in Panel2's
' top-right corner. The mouse-up handler hides Panel2 and refreshes Chart1 when that corner is
' hit, and otherwise starts a drag of the panel.
Imports System.Data.OleDb
Imports System.Drawing.Imaging
Imports TXTextControl


Partial Public Class RemedyForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Mode 1 scales only the axis matching the first lookup key by _axisScaleX, mode 2 the second
    ''' by _axisScaleY, and mode 3 the third by _axisScaleZ. For example, mode 2 with value 4 and
    ''' _axisScaleY 1.5 returns 6 for the second key.
    ''' </summary>
    Public Function ScaleByAxis(ByVal axisName As String, ByVal value As Single, ByVal index As Integer) As Single
        ' An _activeAxis of -1 turns scaling off in any mode, and so do mode 0 and unlisted modes.
        If AppState.AxisMode = 0 Or _activeAxis = -1 Then
            Select Case axisName
                Case TextLookup.GetText("ᓙ") : Return value
                Case TextLookup.GetText("ᓖ") : Return value
                Case TextLookup.GetText("ᓊ") : Return value
                Case TextLookup.GetText("ᓘ") : Return value
                Case Else : Return value
            End Select
        ElseIf AppState.AxisMode = 1 Then
            Select Case axisName
                Case TextLookup.GetText("ᓙ") : Return value * _axisScaleX
                Case TextLookup.GetText("ᓖ") : Return value
                Case TextLookup.GetText("ᓊ") : Return value
                Case TextLookup.GetText("ᓘ") : Return value
                Case Else : Return value
            End Select
        ElseIf AppState.AxisMode = 2 Then
            Select Case axisName
                Case TextLookup.GetText("ᓙ") : Return value
                Case TextLookup.GetText("ᓖ") : Return value * _axisScaleY
                Case TextLookup.GetText("ᓊ") : Return value
                Case TextLookup.GetText("ᓘ") : Return value
                Case Else : Return value
            End Select
        ElseIf AppState.AxisMode = 3 Then
            Select Case axisName
                Case TextLookup.GetText("ᓙ") : Return value
                Case TextLookup.GetText("ᓖ") : Return value
                Case TextLookup.GetText("ᓊ") : Return value * _axisScaleZ
                Case TextLookup.GetText("ᓘ") : Return value
                Case Else : Return value
            End Select
        Else
            Select Case axisName
                Case TextLookup.GetText("ᓙ") : Return value
                Case TextLookup.GetText("ᓖ") : Return value
                Case TextLookup.GetText("ᓊ") : Return value
                Case TextLookup.GetText("ᓘ") : Return value
                Case Else : Return value
            End Select
        End If
    End Function

    Private Sub PaintMarkers(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel2.Paint
        Dim graphicsTarget As Graphics = e.Graphics
        Dim redBrush As New SolidBrush(Color.Red)
        ' The square is 10 by 10 and sits one pixel in from the right edge. Because sender is
        ' typed Object, Width is resolved at run time.
        Dim closeBox As New RectangleF(sender.Width - 11, 0, 10, 10)
        graphicsTarget.FillRectangle(redBrush, closeBox)
        redBrush.Dispose()

        ' The two diagonals run from Width-9 to Width-2 and from y 2 to 8, so the white X stays
        ' inside the red square.
        e.Graphics.DrawLine(Pens.White, sender.Width - 9, 2, sender.Width - 2, 8)
        e.Graphics.DrawLine(Pens.White, sender.Width - 9, 8, sender.Width - 2, 2)
    End Sub

    Private Sub PanelCloseBox_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel2.MouseUp, Panel3.MouseUp

        ' This hit test matches the painted square: Y under 10 and X within the last 10 pixels.
        If e.Y < 10 And e.X > sender.Width - 10 Then
            Me.Panel2.Visible = False
            Me.Chart1.Refresh()
            Exit Sub
        End If
        ' With DragDropEffects.None, no drop target can accept this drag.
        sender.DoDragDrop(sender, DragDropEffects.None)

    End Sub

End Class
