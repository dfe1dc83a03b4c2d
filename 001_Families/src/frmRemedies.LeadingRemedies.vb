' Draws and navigates the remedy tile grids on the remedies form. Each paint handler walks an
' ArrayList of LVBuilder items from the position given by its scrollbar and draws 50-pixel tiles
' coloured by the first letter of the remedy's kingdom. The scroll handlers only trigger a
' repaint. The find button stores a match index in nSearch, scrolls to it and starts Timer1, whose
' tick clears nSearch so the highlight outline disappears. A mouse-up on the leading-remedies
' panel maps the click back to an aRemList index, then opens the Panel6 popup or an analysis
' window. FamDataSort orders family entries by word count.
Imports TXTextControl.DocumentServer
Imports System.Data.SqlClient
Imports System.Drawing.Drawing2D
Partial Public Class frmRemedies
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Index of the last remedy found by the find button; -1 means no highlight.
    ''' pnlLeadingRems_Paint outlines the tile whose index equals it, and Timer1_Tick resets it to
    ''' -1.
    ''' </summary>
    Private nSearch As Integer = -1

    Friend WithEvents Timer1 As System.Windows.Forms.Timer

    ''' <summary>
    ''' Per-remedy data carried boxed in LVBuilder.ob; the paint handlers read sKingdom for the tile
    ''' colour, sMiasm for the bottom-right label and asFamData for the family label.
    ''' </summary>
    Private Structure RemData
        Public RemAbb As String, Common As String, Long_Name As String
        Public aFam, asFamData, aMWds, aMiasm As ArrayList
        Public sMiasm, sKingdom As String, nMiasmAveScore As Single, nSize As Integer
        ''' <summary>
        ''' Sums the word counts of every FamData in asFamData. Any exception is swallowed, so a
        ''' Nothing asFamData yields 0, and a failure part-way returns the count reached so far.
        ''' </summary>
        Public Function WordCount() As Integer
            Try
                For Each fdtai As FamData In asFamData
                    WordCount += fdtai.aWords.Count
                Next
            Catch ex As Exception

            End Try
        End Function

    End Structure
    ''' <summary>
    ''' One family name with its matching words; FamDataSort orders these by word count.
    ''' </summary>
    Friend Structure FamData
        Public sFamName As String
        Public aWords As ArrayList
    End Structure
    ''' <summary>
    ''' Draws a single column of rare-remedy tiles, starting at index vscRare.Value. nHt starts at
    ''' -30, so the first tile sits at y=20 and each later tile is 50 pixels lower.
    ''' </summary>
    Private Sub FLPRare_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles FLPRare.Paint
        Dim sFontName As String = sender.font.name
        Dim nFontSize As Single = sender.font.size
        Dim BoxFont As New Font(sFontName, nFontSize + 2)
        Dim lvb As Module1.LVBuilder
        Dim sZabb As String
        Dim rx As Rectangle
        Dim _stringFormat As New StringFormat()
        Dim nHt As Integer = -30
        Dim cColor As Color
        Try
            For i As Integer = vscRare.Value To alRare.Count - 1
                ' The font is rebuilt on each pass because BoxFont is switched to the smaller size
                ' part-way through the previous item.
                BoxFont = New Font(sFontName, nFontSize + 2)
                lvb = DirectCast(alRare(i), Module1.LVBuilder)
                _stringFormat.Alignment = StringAlignment.Center
                _stringFormat.LineAlignment = StringAlignment.Near
                nHt += 50
                rx = New Rectangle(0, nHt, sender.width - vscPoly.Width, 49)
                With DirectCast(lvb.ob, RemData)
                    ' The kingdom's first letter picks the fill colour; an empty kingdom, or any
                    ' letter other than A, M, O or P, falls to DeepSkyBlue.
                    If .sKingdom.Length > 0 Then
                        sZabb = .sKingdom.Substring(0, 1)
                    Else
                        sZabb = ""
                    End If
                End With
                Select Case sZabb
                    Case "A"
                        cColor = Color.DarkRed
                    Case "M"
                        cColor = Color.DarkBlue
                    Case "O"
                        cColor = Color.DarkOrange
                    Case "P"
                        cColor = Color.DarkGreen
                    Case Else
                        cColor = Color.DeepSkyBlue
                End Select
                e.Graphics.FillRectangle(New SolidBrush(cColor), rx)
                ' Each tile gets four text layers in white: the name at top-centre in the larger
                ' font, ni1 dead centre, the tag prefix bottom-left and the miasm bottom-right.
                e.Graphics.DrawString(lvb.si0, BoxFont, New SolidBrush(Color.White), rx, _stringFormat)
                BoxFont = New Font(sFontName, nFontSize)
                _stringFormat.LineAlignment = StringAlignment.Center
                _stringFormat.Alignment = StringAlignment.Center
                e.Graphics.DrawString(lvb.ni1.ToString, BoxFont, New SolidBrush(Color.White), rx, _stringFormat)
                _stringFormat.LineAlignment = StringAlignment.Far
                _stringFormat.Alignment = StringAlignment.Near
                ' Only the part of the tag before the first colon is shown; for example "Fam:xyz"
                ' shows "Fam". Tags without a colon draw nothing here.
                If lvb.tag.IndexOf(":") > -1 Then
                    e.Graphics.DrawString(lvb.tag.Split(":")(0), BoxFont, New SolidBrush(Color.White), rx, _stringFormat)
                End If
                _stringFormat.Alignment = StringAlignment.Far
                e.Graphics.DrawString(DirectCast(lvb.ob, RemData).sMiasm, BoxFont, New SolidBrush(Color.White), rx, _stringFormat)
                ' Stops once a tile has started below the panel, so that tile is drawn clipped and
                ' nothing further is drawn.
                If nHt > sender.height Then Exit Sub
            Next
        Catch ex As Exception

        End Try
    End Sub

    Private Sub vscPoly_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles vscPoly.Scroll
        FLPPoly.Refresh()
    End Sub

    Private Sub vscFreq_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles vscFreq.Scroll
        FLPFreq.Refresh()
    End Sub

    Private Sub vscInFreq_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles vscInfreq.Scroll
        FLPInfreq.Refresh()
    End Sub

    Private Sub vscRare_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles vscRare.Scroll
        FLPRare.Refresh()
    End Sub

    Private Sub vscLRems_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles vscLRems.Scroll
        pnlLeadingRems.Refresh()
    End Sub

    ''' <summary>
    ''' Opens the find dialog and, on OK, searches the lists chosen by the radio buttons for a
    ''' case-insensitive match of sFindRx against each item's si0.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim f As New frmFind
        If f.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim f2rem As LVBuilder
            Dim i As Integer
            Select Case True
                Case RadioButton1.Checked
                    For i = 0 To aRemList.Count - 1
                        f2rem = DirectCast(aRemList(i), Module1.LVBuilder)
                        If String.Compare(f2rem.si0, sFindRx, True) = 0 Then
                            nSearch = i
                            ' Turns the item index into a column index, because vscLRems scrolls
                            ' by column. Rows per column is Height\50; with a height of 260 there
                            ' are 5 rows, so item 12 lands in column 2.
                            i = i \ (pnlLeadingRems.Height \ 50)
                            ' Leaves the scrollbar where it is when the column would reach its
                            ' Maximum, but nSearch is already set, so the highlight still shows.
                            If i + 1 >= vscLRems.Maximum Then Exit For
                            vscLRems.Value = i
                            Exit For
                        End If
                    Next
                Case RadioButton2.Checked
                    Dim aRem As New ArrayList
                    ' CheckBox6 picks which of two list variants is searched for each kingdom. The
                    ' four kingdom lists are searched in turn, and a later match overwrites both
                    ' nSearch and VScrollBar1.Value.
                    If CheckBox6.Checked Then
                        aRem = aPRem
                    Else
                        aRem = aPRemM
                    End If
                    For i = 0 To aRem.Count - 1
                        f2rem = DirectCast(aRem(i), Module1.LVBuilder)
                        If String.Compare(f2rem.si0, sFindRx, True) = 0 Then
                            nSearch = i
                            If i + 1 >= VScrollBar1.Maximum Then Exit For
                            VScrollBar1.Value = i
                            Exit For
                        End If
                    Next
                    If CheckBox6.Checked Then
                        aRem = aARem
                    Else
                        aRem = aARemM
                    End If
                    For i = 0 To aRem.Count - 1
                        f2rem = DirectCast(aRem(i), Module1.LVBuilder)
                        If String.Compare(f2rem.si0, sFindRx, True) = 0 Then
                            nSearch = i
                            If i + 1 >= VScrollBar1.Maximum Then Exit For
                            VScrollBar1.Value = i
                            Exit For
                        End If
                    Next
                    If CheckBox6.Checked Then
                        aRem = aMRem
                    Else
                        aRem = aMRemM
                    End If
                    For i = 0 To aRem.Count - 1
                        f2rem = DirectCast(aRem(i), Module1.LVBuilder)
                        If String.Compare(f2rem.si0, sFindRx, True) = 0 Then
                            nSearch = i
                            If i + 1 >= VScrollBar1.Maximum Then Exit For
                            VScrollBar1.Value = i
                            Exit For
                        End If
                    Next
                    If CheckBox6.Checked Then
                        aRem = aORem
                    Else
                        aRem = aORemM
                    End If
                    For i = 0 To aRem.Count - 1
                        f2rem = DirectCast(aRem(i), Module1.LVBuilder)
                        If String.Compare(f2rem.si0, sFindRx, True) = 0 Then
                            nSearch = i
                            If i + 1 >= VScrollBar1.Maximum Then Exit For
                            VScrollBar1.Value = i
                            Exit For
                        End If
                    Next
                ' Searches the rare, infrequent, frequent and poly lists in turn and scrolls each
                ' list's own scrollbar to its match. nSearch ends up holding the index from the
                ' last list that matched.
                Case RadioButton3.Checked
                    For i = 0 To alRare.Count - 1
                        f2rem = DirectCast(alRare(i), Module1.LVBuilder)
                        If String.Compare(f2rem.si0, sFindRx, True) = 0 Then
                            nSearch = i
                            vscRare.Value = i
                            Exit For
                        End If
                    Next
                    For i = 0 To alInfreq.Count - 1
                        f2rem = DirectCast(alInfreq(i), Module1.LVBuilder)
                        If String.Compare(f2rem.si0, sFindRx, True) = 0 Then
                            nSearch = i
                            vscInfreq.Value = i
                            Exit For
                        End If
                    Next
                    For i = 0 To alFreq.Count - 1
                        f2rem = DirectCast(alFreq(i), Module1.LVBuilder)
                        If String.Compare(f2rem.si0, sFindRx, True) = 0 Then
                            nSearch = i
                            vscFreq.Value = i
                            Exit For
                        End If
                    Next
                    For i = 0 To alPoly.Count - 1
                        f2rem = DirectCast(alPoly(i), Module1.LVBuilder)
                        If String.Compare(f2rem.si0, sFindRx, True) = 0 Then
                            nSearch = i
                            vscPoly.Value = i
                            Exit For
                        End If
                    Next
            End Select
            ' Only a successful search starts the timer and repaints; Timer1_Tick later clears the
            ' highlight.
            If nSearch > -1 Then
                Timer1.Enabled = True
                Timer1.Start()
                pnlLeadingRems.Refresh()
            End If
        End If


    End Sub

    ''' <summary>
    ''' Maps the click to an aRemList index using the same column-major layout as the paint handler.
    ''' Here icol is the row within a column and irow is the column. For example, with a height of
    ''' 250 (5 rows), vscLRems.Value 2 and a click at (450, 120): icol=2, irow=2, ind=(2+2)*5+2=22.
    ''' </summary>
    Private Sub pnlLeadingRems_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlLeadingRems.MouseUp
        Dim icol As Integer = e.Y \ 50
        Dim irow As Integer = e.X \ 200
        Dim ind As Integer = (irow + vscLRems.Value) * (pnlLeadingRems.Height \ 50) + icol
        ' Ignores clicks below the last full row of a column and clicks past the end of the list.
        If icol >= pnlLeadingRems.Height \ 50 OrElse ind > aRemList.Count - 1 Then Exit Sub
        Select Case e.Button
            Case Windows.Forms.MouseButtons.Right
                ' The popup is sized to the full width of pnlLeadingRems.
                Dim fnt As Single = pnlLeadingRems.Width
                Dim nPanw As Single = DirectCast(sender, Panel).Font.Height
                If nPanw = 0 Then nPanw = 1
                Select Case True
                    ' Panel6 is moved into whichever panel the current radio button shows, so it
                    ' appears over the visible grid.
                    Case RadioButton1.Checked
                        pnlLeadingRems.Controls.Add(Panel6)
                    Case RadioButton3.Checked
                        pnlByRemedyFreq.Controls.Add(Panel6)
                End Select
                Panel6.BringToFront()
                ' Keeps the popup inside the panel: when it would run off the bottom, it is pinned
                ' to the bottom edge instead of opening at the click point.
                If e.Y + Panel6.Height > pnlLeadingRems.Height Then
                    Panel6.SetBounds(0, pnlLeadingRems.Height - Panel6.Height, fnt, Panel6.Height)
                Else
                    Panel6.SetBounds(0, e.Y, fnt, Panel6.Height)
                End If
                ' Panel6.Tag holds the clicked LVBuilder, and Button1 shows its name in the same
                ' kingdom colour that the tile uses.
                Panel6.Tag = aRemList(ind)
                Button1.Text = DirectCast(Panel6.Tag, Module1.LVBuilder).si0
                Dim zabb As Color
                Dim sZabb As String
                sZabb = ""
                With DirectCast(Panel6.Tag.ob, RemData)
                    If .sKingdom.Length > 0 Then
                        sZabb = .sKingdom.Substring(0, 1)
                    Else
                        sZabb = ""
                    End If
                End With
                Select Case sZabb
                    Case "A"
                        zabb = Color.DarkRed
                    Case "M"
                        zabb = Color.DarkBlue
                    Case "O"
                        zabb = Color.DarkOrange
                    Case "P"
                        zabb = Color.DarkGreen
                    Case Else
                        zabb = Color.DeepSkyBlue
                End Select

                Button1.BackColor = zabb
                ' Scrolls the popup's contents back to the top for the newly chosen remedy.
                VScrollBar3.Value = 0
                Panel6.Visible = True
                Panel6.Refresh()
            Case Windows.Forms.MouseButtons.Left
                ' A left click opens a separate, non-modal analysis window for the clicked
                ' remedy's name.
                Dim f As New frmRemedyAnalysis

                f.sRemedyName = DirectCast(aRemList(ind), Module1.LVBuilder).si0

                f.Text &= " " & f.sRemedyName
                f.Show()
        End Select
    End Sub

    ''' <summary>
    ''' Draws the leading remedies column by column in 200-pixel strides (199-pixel tiles plus a
    ''' 1-pixel gap). The first index drawn is vscLRems.Value times the rows per column, and
    ''' negative results are clamped to 0.
    ''' </summary>
    Private Sub pnlLeadingRems_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlLeadingRems.Paint
        Dim sFontName As String = sender.font.name
        Dim nFontSize As Single = sender.font.size
        Dim BoxFont As New Font(sFontName, nFontSize + 2)
        Dim lvb As Module1.LVBuilder
        Dim sZabb As String
        Dim rx As Rectangle
        Dim _stringFormat As New StringFormat()
        Dim nLeft As Integer = 0
        ' Starts at -50 so the first increment places the first tile at y=0.
        Dim nHt As Integer = -50
        Dim nWd As Integer = 199
        Dim cColor As Color
        Dim nxht As Integer = 0
        Dim myPen As Pen = New Pen(Color.Yellow, 2)
        nxht = vscLRems.Value * (sender.height \ 50)
        If nxht < 0 Then nxht = 0
        Try
            For i As Integer = nxht To aRemList.Count - 1
                BoxFont = New Font(sFontName, nFontSize + 2)
                lvb = DirectCast(aRemList(i), Module1.LVBuilder)
                _stringFormat.Alignment = StringAlignment.Center
                _stringFormat.LineAlignment = StringAlignment.Near
                nHt += 50
                ' Wraps to a new column when the next tile would not fit. With a height of 260,
                ' tiles sit at 0, 50, 100, 150 and 200; the next would need 250+49>260, so it
                ' moves to the next column at y=0.
                If nHt + 49 > sender.height Then
                    nLeft += nWd + 1
                    nHt = 0
                End If
                rx = New Rectangle(nLeft, nHt, nWd, 49)
                With DirectCast(lvb.ob, RemData)
                    If .sKingdom.Length > 0 Then
                        sZabb = .sKingdom.Substring(0, 1)
                    Else
                        sZabb = ""
                    End If
                End With
                ' The highlight pen contrasts with the fill: yellow on the dark fills and black on
                ' the orange and sky-blue fills.
                Select Case sZabb.ToUpper
                    Case "A"
                        cColor = Color.DarkRed
                        myPen = New Pen(Color.Yellow, 3)
                    Case "M"
                        cColor = Color.DarkBlue
                        myPen = New Pen(Color.Yellow, 3)
                    Case "O"
                        cColor = Color.DarkOrange
                        myPen = New Pen(Color.Black, 3)
                    Case "P"
                        cColor = Color.DarkGreen
                        myPen = New Pen(Color.Yellow, 3)
                    Case Else
                        cColor = Color.DeepSkyBlue
                        myPen = New Pen(Color.Black, 3)
                End Select
                e.Graphics.FillRectangle(New SolidBrush(cColor), rx)
                e.Graphics.DrawString(lvb.si0, BoxFont, New SolidBrush(Color.White), rx, _stringFormat)
                BoxFont = New Font(sFontName, nFontSize)
                _stringFormat.LineAlignment = StringAlignment.Center
                _stringFormat.Alignment = StringAlignment.Center
                e.Graphics.DrawString(lvb.ni1.ToString, BoxFont, New SolidBrush(Color.White), rx, _stringFormat)
                _stringFormat.LineAlignment = StringAlignment.Far
                _stringFormat.Alignment = StringAlignment.Near
                ' When ob is set, the first family name in asFamData is drawn bottom-left; the
                ' loop exits after one entry, so no separator is ever added. Only items without ob
                ' fall back to the tag prefix.
                If Not IsNothing(lvb.ob) Then
                    Dim sb As New System.Text.StringBuilder
                    For Each fm As FamData In lvb.ob.asfamdata
                        If sb.Length > 0 Then sb.Append(": ")
                        sb.Append(fm.sFamName)
                        Exit For
                    Next
                    e.Graphics.DrawString(sb.ToString, BoxFont, New SolidBrush(Color.White), rx, _stringFormat)
                ElseIf lvb.tag.IndexOf(":") > -1 Then
                    e.Graphics.DrawString(lvb.tag.Split(":")(0), BoxFont, New SolidBrush(Color.White), rx, _stringFormat)
                End If
                _stringFormat.Alignment = StringAlignment.Far
                e.Graphics.DrawString(DirectCast(lvb.ob, RemData).sMiasm, BoxFont, New SolidBrush(Color.White), rx, _stringFormat)

                ' Outlines the tile found by the last search until Timer1_Tick resets nSearch.
                If nSearch = i Then
                    e.Graphics.DrawRectangle(myPen, rx)
                End If
                If nHt > sender.height Then
                    Exit Sub
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Fires once per search: it clears the highlight, stops the timer and repaints so the outline
    ''' disappears.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        nSearch = -1
        Timer1.Stop()
        Timer1.Enabled = False
        pnlLeadingRems.Refresh()
    End Sub

    ''' <summary>
    ''' Recomputes the column scrollbar's Maximum from the panel height. For example, 100 items with
    ''' a height of 260 give nRows=4 and a Maximum of 99\4+5=29; nRows is held at a minimum of 1 to
    ''' avoid dividing by zero.
    ''' </summary>
    Private Sub pnlLeadingRems_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlLeadingRems.Resize
        Dim nRows As Integer = pnlLeadingRems.Height \ 50 - 1
        If nRows < 1 Then nRows = 1
        vscLRems.Maximum = (aRemList.Count - 1) \ nRows + 5
    End Sub
End Class
''' <summary>
''' Orders FamData entries by word count, highest first, and breaks ties by family name in ascending
''' order.
''' </summary>
Class FamDataSort
    Implements IComparer
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim x1, y1 As Integer
        x1 = DirectCast(x, frmRemedies.FamData).aWords.Count
        y1 = DirectCast(y, frmRemedies.FamData).aWords.Count
        If x1.CompareTo(y1) = 0 Then
            Return DirectCast(x, frmRemedies.FamData).sFamName.CompareTo(DirectCast(y, frmRemedies.FamData).sFamName)
        Else
            ' The comparison is negated to reverse the order: for x with 5 words and y with 3,
            ' x1.CompareTo(y1) is 1, so this returns -1 and x sorts first.
            Return 0 - x1.CompareTo(y1)
        End If

    End Function
End Class
