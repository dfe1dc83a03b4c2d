' When either remedies panel gets a mouse release, the form works out the clicked line and which
' quarter of the panel's width was hit. It then picks the list for that quarter and panel and
' shows the detail panel Panel6 at the click, tagged with the chosen item under a coloured button.
' Panel4 uses VScrollBar1 and the lists without the M suffix, and the other panel uses VScrollBar2
' and the M lists. A release in Panel6's top-right corner hides it again.
Partial Public Class frmRemedies
    Inherits System.Windows.Forms.Form


    Friend WithEvents VScrollBar3 As System.Windows.Forms.VScrollBar
    Friend WithEvents Button1 As System.Windows.Forms.Button

    Private Sub PanelRem_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Panel5.MouseUp, Panel4.MouseUp
        Dim aRem As New ArrayList
        Dim fLineHeight As Single
        Dim c As Color
        Dim iFirstVisibleLine As Integer
        Dim iLineVis As Integer
      
        Dim fPanelWidth As Single = sender.width
        fLineHeight = CType(sender, Panel).Font.Height
        ' A zero font height would make the line division below divide by zero.
        If fLineHeight = 0 Then fLineHeight = 1

        If sender.name = "Panel4" Then
            iFirstVisibleLine = VScrollBar1.Value
            fPanelWidth = fPanelWidth - VScrollBar1.Width
        Else
            iFirstVisibleLine = VScrollBar2.Value
            fPanelWidth = fPanelWidth - VScrollBar2.Width
        End If
        ' Panel6 is moved into whichever panel was clicked, so its bounds below are in that
        ' panel's coordinates.
        sender.controls.add(Panel6)
        ' Keeps Panel6 inside the panel: with height 200, Panel6 height 80 and a click at Y 150,
        ' 230 > 200, so its top goes to 120.
        If e.Y + Panel6.Height > sender.height Then
            Panel6.SetBounds(0, sender.height - Panel6.Height, fPanelWidth, Panel6.Height)
        Else
            Panel6.SetBounds(0, e.Y, fPanelWidth, Panel6.Height)
        End If
        ' Flooring the quotient maps each pixel band to one line.
        ' With a 16-pixel font, e.Y = 40 gives floor(2.5) = 2, plus the first visible line.
        iLineVis = CInt(Math.Floor(e.Y / fLineHeight)) + iFirstVisibleLine
        If iLineVis < 0 Then iLineVis = 0
        ' With a usable width of 400 and X 150, this is 0.375, which picks the second list and
        ' dark blue.
        Dim l As Single = e.X / fPanelWidth
        If l < 0.25 Then
            If sender.name = "Panel4" Then
                aRem = aPRem
            Else
                aRem = aPRemM
            End If
            If iLineVis >= 0 And iLineVis < aRem.Count Then
                Panel6.Tag = aRem.Item(iLineVis)
            Else
                Panel6.Tag = Nothing
            End If
            c = Color.DarkGreen
        ElseIf l < 0.5 Then
            If sender.name = "Panel4" Then
                aRem = aMRem
            Else
                aRem = aMRemM
            End If
            If iLineVis >= 0 And iLineVis < aRem.Count Then
                Panel6.Tag = aRem.Item(iLineVis)
            Else
                Panel6.Tag = Nothing
            End If
            c = Color.DarkBlue
        ElseIf l < 0.75 Then
            If sender.name = "Panel4" Then
                aRem = aARem
            Else
                aRem = aARemM
            End If
            If iLineVis >= 0 And iLineVis < aRem.Count Then
                Panel6.Tag = aRem.Item(iLineVis)
            Else
                Panel6.Tag = Nothing
            End If
            c = Color.DarkRed
        ElseIf l < 1 Then
            If sender.name = "Panel4" Then
                aRem = aORem
            Else
                aRem = aORemM
            End If
            If iLineVis >= 0 And iLineVis < aRem.Count Then
                Panel6.Tag = aRem.Item(iLineVis)
            Else
                Panel6.Tag = Nothing
            End If
            c = Color.DarkOrange
        End If
        ' An out-of-range line leaves the button's earlier text in place.
        If iLineVis < aRem.Count Then Button1.Text = CType(aRem.Item(iLineVis), LVBuilder).si0
        Button1.BackColor = c
        VScrollBar3.Value = 0
        Panel6.Visible = True
        Panel6.Refresh()
    End Sub

    Private Sub Panel6_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Panel6.MouseUp
        ' The hit zone is the top 10 pixels, from 10 pixels left of VScrollBar3 to the right edge.
        If e.X > sender.width - 10 - VScrollBar3.Width And e.Y < 10 Then
            sender.visible = False
        End If
    End Sub


End Class
