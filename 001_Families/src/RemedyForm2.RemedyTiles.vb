' Drives the form's remedy tiles. Two radio buttons switch between a leading-remedies view and a
' by-frequency view, and a checkbox refills the shared _allItems list from one of two sources,
' sorts it, rebuilds the panels and resets the scroll range. DrawRemedyItem paints a tile, and
' AppHost handles mouse clicks on a tile; neither has a Handles clause, and both read the
' AppState.RemedyItem stored in the sender's Tag. Each of the three Handles procedures starts
' Libraries\RHero.exe, does its work, and then kills the process if it is still running before
' disposing it.
Partial Public Class RemedyForm2
    Inherits System.Windows.Forms.Form

    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton

    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining Or System.Runtime.CompilerServices.MethodImplOptions.NoOptimization)>
    Private Sub OnToolEnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        ' Because sender is typed as Object, Checked is late-bound. The body runs only for the
        ' button that has just become checked, so the matching unchecked event of the pair does
        ' nothing.
        If sender.Checked Then
            Dim oProcess As New Process()
            ' The path is built from the application's own folder, so the helper must sit in a
            ' Libraries subfolder beside the executable.
            oProcess.StartInfo.FileName = My.Application.Info.DirectoryPath & "\Libraries\RHero.exe"
            oProcess.StartInfo.Arguments = "FIRST-AID PLANS"
            oProcess.Start()
            ' Inside this branch sender.Checked is True, so Panel2 and pnlByRemedyFreq are hidden
            ' and pnlLeadingRems is shown.
            Panel2.Visible = Not sender.Checked
            pnlByRemedyFreq.Visible = Not sender.Checked
            pnlLeadingRems.Visible = sender.Checked
            Panel8.Refresh()
            ' Checking HasExited first means Kill is called only while the helper is still
            ' running.
            If Not oProcess.HasExited Then oProcess.Kill()
            oProcess.Dispose()
            ' Button5 is enabled only in the leading-remedies view; the frequency view handler
            ' disables it.
            Button5.Enabled = True
        End If
    End Sub

    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining Or System.Runtime.CompilerServices.MethodImplOptions.NoOptimization)>
    Private Sub OnToolDisabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton3.CheckedChanged
        If sender.Checked Then
            Dim oProcess As New Process()
            oProcess.StartInfo.FileName = My.Application.Info.DirectoryPath & "\Libraries\RHero.exe"
            oProcess.StartInfo.Arguments = "FIRST-AID PLANS"
            oProcess.Start()
            Panel2.Visible = Not sender.Checked
            ' Bringing the panel to the front before showing it makes it draw above sibling panels
            ' that share its area.
            pnlByRemedyFreq.BringToFront()
            pnlByRemedyFreq.Visible = sender.Checked
            pnlLeadingRems.Visible = Not sender.Checked
            Panel8.Refresh()
            If Not oProcess.HasExited Then oProcess.Kill()
            oProcess.Dispose()
            Button5.Enabled = False
        End If
    End Sub

    Private Sub DrawRemedyItem(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim oFont As System.Drawing.Font
        Dim bJ As AppState.RemedyItem
        Dim tltW As Single
        Dim fRemType As String
        ' The font name and size come from the tile panel. The remedy name is drawn two points
        ' larger than that size, and the score and details at the panel's own size.
        fRemType = sender.Font.Name

        tltW = sender.Font.Size
        oFont = New Font(fRemType, tltW + 2)
        bJ = sender.Tag
        Dim oStrFmt As New System.Drawing.StringFormat()
        Dim rfix As String
        Dim foreC As System.Drawing.Color

        Try
            oStrFmt.Alignment = StringAlignment.Center
            ' Tile colour comes from the first character of the row key. A key starting with "V"
            ' gives DarkGreen, and an empty key leaves rfix empty, which falls through to
            ' DeepSkyBlue.
            If CType(bJ.Row, AnalysisRow).Key.Length > 0 Then
                rfix = CType(bJ.Row, AnalysisRow).Key.Substring(0, 1)
            Else
                rfix = ""
            End If
            Select Case rfix
                Case "S"
                    foreC = Color.DarkRed
                Case "I"
                    foreC = Color.DarkBlue
                Case "E"
                    foreC = Color.DarkOrange
                Case "V"
                    foreC = Color.DarkGreen
                Case Else
                    foreC = Color.DeepSkyBlue
            End Select
            With e.Graphics
                Using oBack As New SolidBrush(foreC)
                    .FillRectangle(oBack, sender.ClientRectangle)
                End Using
            End With
            ' Only Alignment has been set so far, so the name is centred horizontally along the
            ' top edge.
            e.Graphics.DrawString(bJ.RemedyName, oFont, Brushes.White, sender.ClientRectangle, oStrFmt)
            ' Disposing the larger font before replacing it leaves only the current font for
            ' Finally to dispose.
            oFont.Dispose()
            oFont = New Font(fRemType, tltW)
            oStrFmt.LineAlignment = StringAlignment.Center
            oStrFmt.Alignment = StringAlignment.Center
            e.Graphics.DrawString(bJ.Score.ToString, oFont, Brushes.White, sender.ClientRectangle, oStrFmt)
            oStrFmt.LineAlignment = StringAlignment.Far
            oStrFmt.Alignment = StringAlignment.Near
            ' When Details contains a hyphen, the text before its first colon is drawn at the
            ' bottom left, so "A-B:C" draws "A-B". The subtitle then goes at the bottom right.
            If bJ.Details.IndexOf("-") > -1 Then
                e.Graphics.DrawString(bJ.Details.Split(":"c)(0), oFont, Brushes.White, sender.ClientRectangle, oStrFmt)
            End If
            oStrFmt.Alignment = StringAlignment.Far
            e.Graphics.DrawString(CType(bJ.Row, AnalysisRow).Subtitle, oFont, Brushes.White, sender.ClientRectangle, oStrFmt)
        Catch ex As Exception

        Finally
            ' Finally disposes whichever font is current, even when the swallowed Catch has cut
            ' drawing short.
            oFont.Dispose()
            oStrFmt.Dispose()
        End Try
    End Sub

    Private Sub AppHost(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' A right click opens Panel6 as an overlay on the clicked tile. A left click opens a
        ' RemarkViewForm for the tile's remedy.
        Select Case e.Button
            Case MouseButtons.Right
                Dim tgWg As ArrayList
                Dim foreC As Color
                Dim lblH As Single
                Dim rfix As String
                Dim cntWid As Single
                tgWg = New ArrayList
                cntWid = pnlLeadingRems.Width
                lblH = CType(sender, Panel).Font.Height
                If lblH = 0 Then lblH = 1
                ' Select Case True takes the first checked radio button and re-parents Panel6 into
                ' that view's panel. If neither button is checked, Panel6 keeps its current
                ' parent.
                Select Case True
                    Case RadioButton1.Checked
                        pnlLeadingRems.Controls.Add(Panel6)
                    Case RadioButton3.Checked
                        pnlByRemedyFreq.Controls.Add(Panel6)
                End Select
                Panel6.BringToFront()
                ' This keeps Panel6 inside pnlLeadingRems' height. With a height of 400, Panel6 at
                ' 150 and the tile top at 300, 450 exceeds 400, so Panel6 is placed at 250.
                If sender.Top + Panel6.Height > pnlLeadingRems.Height Then
                    Panel6.SetBounds(0, pnlLeadingRems.Height - Panel6.Height, cntWid, Panel6.Height)
                Else
                    Panel6.SetBounds(0, sender.Top, cntWid, Panel6.Height)
                End If
                ' Panel6 carries the same RemedyItem as the tile, so its own controls can read the
                ' selected remedy from its Tag.
                Panel6.Tag = sender.Tag
                Button1.Text = CType(Panel6.Tag, AppState.RemedyItem).RemedyName
                rfix = ""
                If CType(Panel6.Tag.Row, AnalysisRow).Key.Length > 0 Then
                    rfix = CType(Panel6.Tag.Row, AnalysisRow).Key.Substring(0, 1)
                Else
                    rfix = ""
                End If
                Select Case rfix
                    Case "S"
                        foreC = Color.DarkRed
                    Case "I"
                        foreC = Color.DarkBlue
                    Case "E"
                        foreC = Color.DarkOrange
                    Case "V"
                        foreC = Color.DarkGreen
                    Case Else
                        foreC = Color.DeepSkyBlue
                End Select
                ' The button's colour follows the same key-prefix scheme as DrawRemedyItem, so it
                ' matches the tile.
                Button1.BackColor = foreC
                ' The overlay's scroll position starts at the top for every newly selected tile.
                VScrollBar3.Value = 0
                Panel6.Visible = True
                Panel6.Refresh()
            Case MouseButtons.Left
                Dim oRemDisp As RemarkViewForm
                oRemDisp = New RemarkViewForm
                ' The form is shown non-modally with the remedy name as FileName, and that name is
                ' also appended to its caption.
                oRemDisp.FileName = CType(sender.Tag, AppState.RemedyItem).RemedyName
                oRemDisp.Text += " " & oRemDisp.FileName
                oRemDisp.Show()
        End Select
    End Sub

    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining Or System.Runtime.CompilerServices.MethodImplOptions.NoOptimization)>
    Private Sub ReloadRemedies(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox6.CheckedChanged
        ' The helper is started before the Try so that Finally always reaches it, even if the
        ' reload throws.
        Dim oProcess As New Process()
        oProcess.StartInfo.FileName = My.Application.Info.DirectoryPath & "\Libraries\RHero.exe"
        oProcess.StartInfo.Arguments = "KENT-REPERTORY PERMANENT-REV-FRAMEWORK"
        oProcess.Start()
        Try
            ' Clearing the list first stops repeated toggles from stacking duplicate entries.
            Me._allItems.Clear()
            If CheckBox6.Checked Then
                CheckBox6.Text = "Cases assigned remedies&not assigned remedies"
                ' When checked, the list takes the grouped remedies and Panel4 fills the area.
                ' When unchecked, it takes _allSlots and Panel5 is shown instead.
                Me._allItems.AddRange(Me._groupedRemedies)
                Panel4.Visible = True
                Panel4.Dock = DockStyle.Fill
                Panel5.Dock = DockStyle.Fill
                Panel5.Visible = False
            Else
                CheckBox6.Text = "Cases assigned remedies&selected remedy"
                Me._allItems.AddRange(Me._allSlots)
                Panel4.Visible = False
                Panel5.Visible = True
                Panel5.Dock = DockStyle.Fill
            End If
            ' Sorting comes before the Panel3 refresh and LoadRemedyPanels, so both see the list
            ' in OrderComparer order.
            Me._allItems.Sort(New Comparers.OrderComparer())

            Panel3.Refresh()

            LoadRemedyPanels()

            If Me._allItems.Count > 0 Then
                ' Integer division throughout. Example: a 300-pixel panel gives 300 \ 50 - 1 = 5 rows,
                ' so 23 items give 23 \ 5 + 5 = 9. Below 100 pixels high, the divisor is held at one.
                vscLRems.Maximum = _allItems.Count \ Math.Max(1, pnlLeadingRems.Height \ 50 - 1) + 5
            Else
                ' An empty list gives no scroll range.
                vscLRems.Maximum = 0
            End If
            ' Resetting Value to zero keeps it inside the new Maximum and returns the view to the
            ' first row.
            vscLRems.Value = 0
            If pnlByRemedyFreq.Visible Then
                pnlByRemedyFreq.Refresh()
            End If
        Finally
            If Not oProcess.HasExited Then oProcess.Kill()
            oProcess.Dispose()
        End Try
    End Sub

End Class
