' Paints remedy tiles and sorts remedies into four frequency groups (polychrest, frequent,
' infrequent and rare), each with its own scroll bar. Toggling CheckBox6 refills aRemList from one
' of two prepared lists, sorts it and calls LoadFLPs, which builds one tile per remedy and fills
' the group lists. Right-clicking a tile or a polychrest row docks Panel6 as a detail panel, binds
' it to that remedy and colours Button1 by the remedy's kingdom. Left-clicking opens a
' frmRemedyAnalysis window for the remedy. FLPPoly_MouseUp indexes alPoly, so LoadFLPs must run
' before its clicks resolve to a remedy.
Imports TXTextControl
Imports System.Windows.Forms
Imports Families.clsWdCompare
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports DevComponents.DotNetBar
Imports System.Collections.Generic
Partial Public Class frmRemedies
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' LoadFLPs rebuilds all four lists together from aRemList by nSize (4 to 1), and
    ''' FLPPoly_MouseUp reads alPoly by row index.
    ''' </summary>
    Private alPoly As ArrayList   'holds list of polychrest remedies
    Private alFreq As ArrayList   'holds list of frequent remedies
    Private alInfreq As ArrayList   'holds list of infrequent remedies
    Private alRare As ArrayList   'holds list of rare remedies

    Friend WithEvents FLPRare As System.Windows.Forms.Panel
    Friend WithEvents FLPInfreq As System.Windows.Forms.Panel
    Friend WithEvents FLPFreq As System.Windows.Forms.Panel
    Friend WithEvents FLPPoly As System.Windows.Forms.Panel
    Friend WithEvents GroupBox1 As System.Windows.Forms.Panel
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents vscFreq As System.Windows.Forms.VScrollBar
    Friend WithEvents vscRare As System.Windows.Forms.VScrollBar
    Friend WithEvents vscInfreq As System.Windows.Forms.VScrollBar
    Friend WithEvents vscPoly As System.Windows.Forms.VScrollBar

    ''' <summary>
    ''' Paint handler for a tile whose Tag is an LVBuilder wrapping RemData; sender is late-bound,
    ''' so its font and client rectangle are read at run time. Any exception ends painting silently,
    ''' and Finally still disposes the brush, format and font.
    ''' </summary>
    Private Sub pnlRemDraw(ByVal sender As Object, ByVal e As PaintEventArgs)
        Dim f As New Font(CStr(sender.font.name), CSng(sender.font.size + 2))
        Dim b As LVBuilder = sender.tag
        Dim sf As New StringFormat
        Dim wb As New SolidBrush(Color.White)
        Try
            sf.Alignment = StringAlignment.Center
            Dim sKingdom As String
            ' Only the kingdom's first letter picks the colour: a kingdom starting with "P" gives
            ' DarkGreen, and an empty kingdom gives "", which falls to DeepSkyBlue.
            If CType(b.ob, RemData).sKingdom.Length > 0 Then
                sKingdom = CType(b.ob, RemData).sKingdom.Substring(0, 1)
            Else
                sKingdom = ""
            End If
            Dim c As Color
            Select Case sKingdom
                Case "A"
                    c = Color.DarkRed
                Case "M"
                    c = Color.DarkBlue
                Case "O"
                    c = Color.DarkOrange
                Case "P"
                    c = Color.DarkGreen
                Case Else
                    c = Color.DeepSkyBlue
            End Select
            Using cb As New SolidBrush(c)
                e.Graphics.FillRectangle(cb, sender.clientrectangle)
            End Using
            ' The name is drawn two points larger; LineAlignment is still the default Near here,
            ' so it sits top-centre.
            e.Graphics.DrawString(b.si0, f, wb, sender.clientrectangle, sf)
            ' The large font is disposed before it is replaced, so Finally has only the second
            ' font left to dispose.
            f.Dispose()
            f = New Font(CStr(sender.font.name), CSng(sender.font.size))
            sf.LineAlignment = StringAlignment.Center
            sf.Alignment = StringAlignment.Center
            e.Graphics.DrawString(b.ni1.ToString, f, wb, sender.clientrectangle, sf)
            sf.LineAlignment = StringAlignment.Far
            sf.Alignment = StringAlignment.Near
            ' The part of tag before the first colon goes bottom-left, so "x:y" draws "x"; a tag
            ' with no colon draws nothing there.
            If b.tag.IndexOf(":") > -1 Then
                e.Graphics.DrawString(b.tag.Split(":")(0), f, wb, sender.clientrectangle, sf)
            End If
            sf.Alignment = StringAlignment.Far
            e.Graphics.DrawString(CType(b.ob, RemData).sMiasm, f, wb, sender.clientrectangle, sf)
        Catch ex As Exception
        Finally
            wb.Dispose()
            sf.Dispose()
            f.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Right button opens the detail panel for this tile; left button opens an analysis window.
    ''' </summary>
    Private Sub pnlRemMseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Select Case e.Button
            Case MouseButtons.Right
                Dim aLVs As New ArrayList
                Dim w As Single = pnlLeadingRems.Width
                Dim fntHt As Single = CType(sender, Panel).Font.Height
                If fntHt = 0 Then
                    fntHt = 1
                End If
                ' Select Case True takes the first checked radio button; if neither RadioButton1
                ' nor RadioButton3 is checked, Panel6 keeps its current parent.
                Select Case True
                    Case RadioButton1.Checked
                        pnlLeadingRems.Controls.Add(Panel6)
                    Case RadioButton3.Checked
                        pnlByRemedyFreq.Controls.Add(Panel6)
                End Select
                Panel6.BringToFront()
                ' Keeps the panel's bottom inside pnlLeadingRems: with height 400, Panel6 150 and
                ' tile top 300, 450 > 400, so the panel is placed at 250.
                If (sender.top + Panel6.Height > pnlLeadingRems.Height) Then
                    Panel6.SetBounds(0, pnlLeadingRems.Height - Panel6.Height, w, Panel6.Height)
                Else
                    Panel6.SetBounds(0, sender.top, w, Panel6.Height)
                End If
                ' Panel6 shares the tile's LVBuilder, so what it shows comes from the clicked
                ' remedy.
                Panel6.Tag = sender.tag
                Dim b As LVBuilder = Panel6.Tag
                Button1.Text = b.si0

                Dim sKingdom As String = ""
                If CType(Panel6.Tag.ob, RemData).sKingdom.Length > 0 Then
                    sKingdom = CType(Panel6.Tag.ob, RemData).sKingdom.Substring(0, 1)
                Else
                    sKingdom = ""
                End If
                Dim c As Color
                Select Case sKingdom
                    Case "A"
                        c = Color.DarkRed
                    Case "M"
                        c = Color.DarkBlue
                    Case "O"
                        c = Color.DarkOrange
                    Case "P"
                        c = Color.DarkGreen
                    Case Else
                        c = Color.DeepSkyBlue
                End Select
                Button1.BackColor = c
                ' Resets the detail scroll to the top for the newly chosen remedy.
                VScrollBar3.Value = 0
                Panel6.Visible = True
                Panel6.Refresh()
            Case MouseButtons.Left
                ' Each left-click creates and shows another non-modal window.
                Dim f As New frmRemedyAnalysis
                Dim q As LVBuilder = sender.Tag
                f.sRemedyName = q.si0
                f.Text &= " " & f.sRemedyName
                f.Show()
        End Select
    End Sub
    ''' <summary>
    ''' Checked means miasms are off and uses aRemListWO with Panel4. Unchecked uses aRemListW with
    ''' Panel5. ProgBar.exe is shown while the rebuild runs and killed in Finally.
    ''' </summary>
    Private Sub CheckBox6_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox6.CheckedChanged
        Dim aProcess As New System.Diagnostics.Process
        aProcess.StartInfo.FileName = My.Application.Info.DirectoryPath & "\ProgBar.exe"
        aProcess.StartInfo.Arguments = "Analysing remedies, miasms and families........"

        ' Start sits outside the Try, so a failed launch throws before aRemList is cleared and
        ' Kill is never reached.
        aProcess.Start()
        Try
            aRemList.Clear()
            If CheckBox6.Checked Then
                CheckBox6.Text = "Miasms are off" & vbCrLf & "Click to activate"
                aRemList.AddRange(aRemListWO)
                Panel4.Visible = True
                Panel4.Dock = DockStyle.Fill
                Panel5.Dock = DockStyle.Fill
                Panel5.Visible = False
            Else
                CheckBox6.Text = "Miasms are on" & vbCrLf & "Click to deactivate"
                aRemList.AddRange(aRemListW)
                Panel4.Visible = False
                Panel5.Visible = True
                Panel5.Dock = DockStyle.Fill
            End If
            ' Sorting before LoadFLPs makes tiles and group lists follow LVSorter2's order.
            aRemList.Sort(New LVSorter2)
            Panel3.Refresh()
            LoadFLPs()
            If aRemList.Count > 0 Then
                ' Rows per page are height \ 50 - 1, at least 1: with 40 remedies and height 500,
                ' 40 \ 9 = 4, plus 5 gives 9.
                vscLRems.Maximum = aRemList.Count \ Math.Max(1, Me.pnlLeadingRems.Height \ 50 - 1) + 5
            Else
                vscLRems.Maximum = 0
            End If
            vscLRems.Value = 0
            If pnlByRemedyFreq.Visible Then
                pnlByRemedyFreq.Refresh()
            End If
        Finally
            aProcess.Kill()
            aProcess.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Hides pnlLeadingRems while it builds one 160x50 tile per remedy in aRemList, wired to
    ''' pnlRemDraw and pnlRemMseUp, and splits the remedies into the group lists.
    ''' </summary>
    Public Sub LoadFLPs()
        Cursor.Current = Cursors.WaitCursor
        pnlLeadingRems.Visible = False
        Dim aCtls(-1) As Control
        Dim lc1 As Integer = -1
        ' Counters start at -1, so each ends at its group's count minus one and serves as that
        ' scroll bar's maximum, giving one scroll step per row.
        Dim nPoly As Integer = -1, nFreq As Integer = -1, nInfreq As Integer = -1, nRare As Integer = -1
        alPoly = New ArrayList
        alFreq = New ArrayList
        alInfreq = New ArrayList
        alRare = New ArrayList
        For Each i As LVBuilder In aRemList
            Dim c As New Panel
            c.Tag = i
            c.Visible = True
            c.SetBounds(0, 0, 160, 50, BoundsSpecified.Size)
            AddHandler c.Paint, AddressOf pnlRemDraw
            AddHandler c.MouseUp, AddressOf pnlRemMseUp
            lc1 += 1
            ' The array grows by one per remedy; ReDim Preserve copies it each time.
            ReDim Preserve aCtls(lc1)
            aCtls(lc1) = c
            ' An nSize outside 1 to 4 puts the remedy in no group.
            Select Case i.nSize
                Case 4
                    alPoly.Add(i)
                    nPoly += 1
                Case 3
                    alFreq.Add(i)
                    nFreq += 1
                Case 2
                    alInfreq.Add(i)
                    nInfreq += 1
                Case 1
                    alRare.Add(i)
                    nRare += 1
            End Select
        Next
        Dim lb As New Label
        ' One bold font is shared by all four headers.
        Dim f As New Font("Tahoma", 12, FontStyle.Bold)
        ' A header is added only while the panel holds exactly one control, so later calls add no
        ' second header.
        If FLPPoly.Controls.Count = 1 Then
            lb.Font = f
            lb.Text = "Polychrest"
            lb.TextAlign = ContentAlignment.MiddleCenter
            lb.Dock = DockStyle.Top
            FLPPoly.Controls.Add(lb)
        End If

        If FLPFreq.Controls.Count = 1 Then
            lb = New Label
            lb.Font = f
            lb.Text = "Frequent"
            lb.TextAlign = ContentAlignment.MiddleCenter
            lb.Dock = DockStyle.Top
            FLPFreq.Controls.Add(lb)
        End If
        If FLPInfreq.Controls.Count = 1 Then
            lb = New Label
            lb.Font = f
            lb.Text = "Infrequent"
            lb.TextAlign = ContentAlignment.MiddleCenter
            lb.Dock = DockStyle.Top
            FLPInfreq.Controls.Add(lb)
        End If
        If FLPRare.Controls.Count = 1 Then
            lb = New Label
            lb.Font = f
            lb.Text = "Small"
            lb.TextAlign = ContentAlignment.MiddleCenter
            lb.Dock = DockStyle.Top
            FLPRare.Controls.Add(lb)
        End If
        ' The maximum is set only for two or more items; with one item or none, the previous
        ' maximum stays.
        If nPoly > 0 Then
            vscPoly.Maximum = nPoly
        End If
        If nFreq > 0 Then
            vscFreq.Maximum = nFreq
        End If
        If nInfreq > 0 Then
            vscInfreq.Maximum = nInfreq
        End If
        If nRare > 0 Then
            vscRare.Maximum = nRare
        End If
        ' Same page arithmetic as in CheckBox6_CheckedChanged, and the scroll then returns to the
        ' top.
        If aRemList.Count > 0 Then
            vscLRems.Maximum = aRemList.Count \ Math.Max(1, Me.pnlLeadingRems.Height \ 50 - 1) + 5
        Else
            vscLRems.Maximum = 0
        End If
        vscLRems.Value = 0
        pnlLeadingRems.Visible = True
        Panel4.Refresh()
        Panel5.Refresh()
        Cursor.Current = Cursors.Default
    End Sub
    ''' <summary>
    ''' Centres GroupBox1 horizontally 32 pixels above the bottom, gives each radio button a third
    ''' of its width and centres the 32x32 Button5 at the bottom edge.
    ''' </summary>
    Private Sub Panel8_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel8.Resize
        ' "/" gives a Double that is rounded to even on conversion: width 301 with GroupBox1 200
        ' gives 50.5, so X = 50.
        GroupBox1.SetBounds((sender.width - GroupBox1.Width) / 2, sender.height - GroupBox1.Height - 32, 0, 0, BoundsSpecified.Location)
        RadioButton1.Width = GroupBox1.Width / 3
        RadioButton2.Width = GroupBox1.Width / 3
        RadioButton3.Width = GroupBox1.Width / 3
        Button5.SetBounds((sender.width - 32) / 2, sender.height - 32, 32, 32, BoundsSpecified.All)
    End Sub
    ''' <summary>
    ''' Rows are 50 pixels tall below a 20 pixel offset, counted from the scroll value: with value 3
    ''' and Y 135, 115 \ 50 = 2, so row 5.
    ''' </summary>
    Private Sub FLPPoly_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles FLPPoly.MouseUp
        Dim nPos As Integer = vscPoly.Value + (e.Y - 20) \ 50
        ' Integer division truncates toward zero, so Y from 0 to 19 maps to the same row as 20 to
        ' 69. The guard exits before LoadFLPs has run or when the row is past the list's end.
        If alPoly Is Nothing OrElse nPos < 0 OrElse nPos >= alPoly.Count Then
            Exit Sub
        End If
        Select Case e.Button
            Case MouseButtons.Right
                Dim w As Single = pnlLeadingRems.Width
                Dim fntHt As Single = CType(sender, Panel).Font.Height
                If fntHt = 0 Then
                    fntHt = 1
                End If
                Select Case True
                    Case RadioButton1.Checked
                        pnlLeadingRems.Controls.Add(Panel6)
                    Case RadioButton3.Checked
                        pnlByRemedyFreq.Controls.Add(Panel6)
                End Select
                Panel6.BringToFront()
                ' Clamped like a tile's panel, but the click's Y takes the place of the tile's
                ' top.
                If (e.Y + Panel6.Height > pnlLeadingRems.Height) Then
                    Panel6.SetBounds(0, pnlLeadingRems.Height - Panel6.Height, w, Panel6.Height)

                Else
                    Panel6.SetBounds(0, e.Y, w, Panel6.Height)
                End If
                ' Binds the detail panel to the clicked polychrest remedy instead of to a tile.
                Panel6.Tag = alPoly(nPos)
                Dim b As LVBuilder = Panel6.Tag
                Button1.Text = b.si0

                Dim sKingdom As String = ""
                If CType(Panel6.Tag.ob, RemData).sKingdom.Length > 0 Then
                    sKingdom = CType(Panel6.Tag.ob, RemData).sKingdom.Substring(0, 1)
                Else
                    sKingdom = ""
                End If
                Dim c As Color
                Select Case sKingdom
                    Case "A"
                        c = Color.DarkRed
                    Case "M"
                        c = Color.DarkBlue
                    Case "O"
                        c = Color.DarkOrange
                    Case "P"
                        c = Color.DarkGreen
                    Case Else
                        c = Color.DeepSkyBlue
                End Select
                Button1.BackColor = c
                VScrollBar3.Value = 0
                Panel6.Visible = True
                Panel6.Refresh()
            Case MouseButtons.Left
                ' Opens an analysis window for the remedy in the clicked row.
                Dim f As New frmRemedyAnalysis
                Dim q As LVBuilder = alPoly.Item(nPos)
                f.sRemedyName = q.si0
                f.Text &= " " & f.sRemedyName
                f.Show()
        End Select
    End Sub
End Class
