' Prints the "Leading Remedies" page and runs the view-switching controls of the remedies form.
' PrintPage splits the printable width into a "Without Miasms" half and an "Applying Miasms" half,
' each with four kingdom columns. Each column is filled from one of eight ArrayLists of LVBuilder
' entries: aPRem, aMRem, aARem and aORem, plus their M-suffixed counterparts for the second half.
' Rows sharing the first entry's ni1 value are shaded, and the column picked by nCol is outlined.
' The three radio-button handlers swap which of three panels is visible, refresh Panel8 so its
' caption matches the checked option, and enable Button5 only for RadioButton1.
Imports TXTextControl
Imports System.Drawing.Printing

Partial Public Class frmRemedies
    Inherits System.Windows.Forms.Form

    'Highlighted column in the printable display
    Private nCol As Integer 'Current column index
    'Remedy plots - ArrayList of LVBuilder objects. 
    'Remedy with Miasm plots
    'Miasm labels
    Friend alMiasm() As FamilyCtr

    ''' <summary>
    ''' Panel8 is painted by Panel8_Paint, and each radio handler calls Refresh on it so the caption
    ''' at its bottom follows the selected view.
    ''' </summary>
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents pnlByRemedyFreq As System.Windows.Forms.Panel
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents Button5 As System.Windows.Forms.Button

    ''' <summary>
    ''' Draws everything on one page: e.HasMorePages is not set, so each column stops at the bottom
    ''' margin and entries that do not fit are left off the printout.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        'Tab Setting for Family names
        Dim ft As New clsWdCompare.FamTabFinder
        'Font to be displayed
        Dim fntDG As Font = New Font("Arial", 10)
        ' The bold font is the same family two points larger and is used for the title and the
        ' blue heading band.
        Dim fntBold As Font = New Font(fntDG.Name, fntDG.Size + 2, FontStyle.Bold)
        'Main tab holder for each entry
        Dim lvi As LVBuilder
        Dim cFam As Integer
        'Remedy tab holder
        Dim rt As New clsWdCompare.RemTabFinder

        Dim stFormat As New StringFormat(StringFormatFlags.NoClip)
        Dim clrBrush As SolidBrush
        Dim lefMargin As Integer
        Dim topMargin As Integer
        Dim rightMargin As Integer
        Dim bottomMargin As Integer
        Dim nHalf As Single
        Dim pgRect As New Rectangle
        'Work variables
        Dim nRow As Integer 'Remedy Family (Column 1)
        Dim nRow1 As Integer 'P Remedies
        Dim nRow2 As Integer 'M Remedies
        Dim nRow3 As Integer 'A Remedies
        Dim nRow4 As Integer 'O Remedies 
        Dim nFam As Integer 'Current Family/ remedy holder 
        Dim aRem As ArrayList 'Current arraylist for process
        Dim lvbFam As LVBuilder 'Current Fam holder 

        'Get half width of display
        pgRect = e.MarginBounds
        ' Each half holds four equal columns of nHalf * 0.25, and the second half is offset by
        ' nHalf; for example a margin width of 650 gives nHalf 325 and columns 81.25 wide at x
        ' offsets 0, 81.25, 162.5 and 243.75 within each half.
        nHalf = pgRect.Width / 2
        stFormat.Alignment = StringAlignment.Center
        stFormat.LineAlignment = StringAlignment.Near

        'Set Boundry limits
        pgRect = e.MarginBounds
        ' The four margins are cached as integers so the many rectangle calculations below can
        ' share them; each read of MarginBounds returns the same rectangle.
        lefMargin = pgRect.Left
        pgRect = e.MarginBounds
        topMargin = pgRect.Top
        pgRect = e.MarginBounds
        rightMargin = pgRect.Right
        pgRect = e.MarginBounds
        bottomMargin = pgRect.Bottom

        'Title line
        clrBrush = New SolidBrush(Color.Black)
        ' The file name is centred in a strip one font height above the top margin, so it sits
        ' outside the margin box; nothing is drawn when sFilename is Nothing.
        If Not IsNothing(sFilename) Then e.Graphics.DrawString(sFilename, fntBold, clrBrush, New RectangleF(lefMargin, topMargin - fntDG.Height, rightMargin - lefMargin, fntDG.Height), stFormat)

        'Block Heading
        'Dark Blue block 
        clrBrush.Color = Color.Blue
        ' Heading band at the top margin, fntDG.Height + 4 tall; the "Without Miasms"/"Applying
        ' Miasms" line comes below it, then the coloured column header row at topMargin + 2 *
        ' Height + 4.
        e.Graphics.FillRectangle(clrBrush, New RectangleF(lefMargin, topMargin, rightMargin - lefMargin, fntDG.Height + 4))
        'Heading
        clrBrush.Color = Color.White
        e.Graphics.DrawString("Leading Remedies", fntBold, clrBrush, New RectangleF(lefMargin, topMargin, rightMargin - lefMargin, fntDG.Height + 4), stFormat)

        'Col Blocks 
        ' Half Vertical 
        'Col 1 
        clrBrush.Color = Color.FromArgb(142, 253, 146) 'LightGreen
        ' Each header block is drawn twice, once at the same relative offset in each half, so the
        ' two halves line up column for column.
        e.Graphics.FillRectangle(clrBrush, New RectangleF(lefMargin, topMargin + (2 * fntDG.Height) + 4, nHalf * 0.25, fntDG.Height + 4))
        'Col 1 (miasms)
        e.Graphics.FillRectangle(clrBrush, New RectangleF(lefMargin + nHalf, topMargin + (2 * fntDG.Height) + 4, nHalf * 0.25, fntDG.Height + 4))
        'Col 2 
        clrBrush.Color = Color.FromArgb(132, 193, 255) 'Light blue
        e.Graphics.FillRectangle(clrBrush, New RectangleF(lefMargin + nHalf * 0.25, topMargin + (2 * fntDG.Height) + 4, nHalf * 0.25, fntDG.Height + 4))
        'Col 2 (miasms)
        e.Graphics.FillRectangle(clrBrush, New RectangleF(lefMargin + nHalf + nHalf * 0.25, topMargin + (2 * fntDG.Height) + 4, nHalf * 0.25, fntDG.Height + 4))
        'Col 3 
        clrBrush.Color = Color.FromArgb(255, 157, 157) 'Light salmon
        e.Graphics.FillRectangle(clrBrush, New RectangleF(lefMargin + nHalf * 0.5, topMargin + (2 * fntDG.Height) + 4, nHalf * 0.25, fntDG.Height + 4))
        'Col 3 (miasms) 
        e.Graphics.FillRectangle(clrBrush, New RectangleF(lefMargin + nHalf + nHalf * 0.5, topMargin + (2 * fntDG.Height) + 4, nHalf * 0.25, fntDG.Height + 4))
        'Col 4 
        clrBrush.Color = Color.FromArgb(255, 216, 255) 'Light violet
        e.Graphics.FillRectangle(clrBrush, New RectangleF(lefMargin + nHalf * 0.75, topMargin + (2 * fntDG.Height) + 4, nHalf * 0.25, fntDG.Height + 4))
        'Col 4 (miasms) 
        e.Graphics.FillRectangle(clrBrush, New RectangleF(lefMargin + nHalf + nHalf * 0.75, topMargin + (2 * fntDG.Height) + 4, nHalf * 0.25, fntDG.Height + 4))


        'Col Headings
        clrBrush.Color = Color.Black
        'Heading
        e.Graphics.DrawString("Without Miasms", fntDG, clrBrush, New RectangleF(lefMargin, topMargin + fntDG.Height + 4, nHalf, fntDG.Height + 4), stFormat)
        'Col 1
        e.Graphics.DrawString("Plants", fntDG, clrBrush, New RectangleF(lefMargin, topMargin + (2 * fntDG.Height) + 4, nHalf * 0.25, fntDG.Height + 4), stFormat)
        'Col 2
        e.Graphics.DrawString("Minerals", fntDG, clrBrush, New RectangleF(lefMargin + nHalf * 0.25, topMargin + (2 * fntDG.Height) + 4, nHalf * 0.25, fntDG.Height + 4), stFormat)
        'Col 3
        e.Graphics.DrawString("Animals", fntDG, clrBrush, New RectangleF(lefMargin + nHalf * 0.5, topMargin + (2 * fntDG.Height) + 4, nHalf * 0.25, fntDG.Height + 4), stFormat)
        'Col 4
        e.Graphics.DrawString("Others", fntDG, clrBrush, New RectangleF(lefMargin + nHalf * 0.75, topMargin + (2 * fntDG.Height) + 4, nHalf * 0.25, fntDG.Height + 4), stFormat)

        'Heading
        e.Graphics.DrawString("Applying Miasms", fntDG, clrBrush, New RectangleF(lefMargin + nHalf, topMargin + fntDG.Height + 4, nHalf, fntDG.Height + 4), stFormat)
        'Col 1
        e.Graphics.DrawString("Plants", fntDG, clrBrush, New RectangleF(lefMargin + nHalf, topMargin + (2 * fntDG.Height) + 4, nHalf * 0.25, fntDG.Height + 4), stFormat)
        'Col 2
        e.Graphics.DrawString("Minerals", fntDG, clrBrush, New RectangleF(lefMargin + nHalf + nHalf * 0.25, topMargin + (2 * fntDG.Height) + 4, nHalf * 0.25, fntDG.Height + 4), stFormat)
        'Col 3
        e.Graphics.DrawString("Animals", fntDG, clrBrush, New RectangleF(lefMargin + nHalf + nHalf * 0.5, topMargin + (2 * fntDG.Height) + 4, nHalf * 0.25, fntDG.Height + 4), stFormat)
        'Col 4
        e.Graphics.DrawString("Others", fntDG, clrBrush, New RectangleF(lefMargin + nHalf + nHalf * 0.75, topMargin + (2 * fntDG.Height) + 4, nHalf * 0.25, fntDG.Height + 4), stFormat)

        'Vert Adjust 
        nRow = topMargin + 4 * fntDG.Height
        'Fam Highlighter
        Dim frmBrush As New SolidBrush(Color.FromArgb(255, 132, 255, 136))
        'Col highlighter
        Dim cPen As New Pen(Color.Green, 4)
        'Col Width (half / 4 col)
        For cFam = 0 To 1
            'Display the series of four cols - without miasms first, then with miasms
            'Plant 
            clrBrush.Color = Color.FromArgb(255, 182, 253, 186)
            ' Column backgrounds run from the start of the data rows down to the bottom margin,
            ' whatever the number of entries.
            e.Graphics.FillRectangle(clrBrush, New RectangleF(lefMargin + (cFam * nHalf), nRow, nHalf * 0.25, bottomMargin - nRow))
            'Mineral 
            clrBrush.Color = Color.FromArgb(255, 172, 233, 255)
            e.Graphics.FillRectangle(clrBrush, New RectangleF(lefMargin + (cFam * nHalf) + nHalf * 0.25, nRow, nHalf * 0.25, bottomMargin - nRow))
            'Animal 
            clrBrush.Color = Color.FromArgb(255, 255, 197, 197)
            e.Graphics.FillRectangle(clrBrush, New RectangleF(lefMargin + (cFam * nHalf) + nHalf * 0.5, nRow, nHalf * 0.25, bottomMargin - nRow))
            'Other 
            clrBrush.Color = Color.FromArgb(255, 235, 236, 255)
            e.Graphics.FillRectangle(clrBrush, New RectangleF(lefMargin + (cFam * nHalf) + nHalf * 0.75, nRow, nHalf * 0.25, bottomMargin - nRow))


            ' Black is used for the entry text and, through the pen made from clrBrush, for the
            ' block outline and the Case Else highlight colour.
            clrBrush.Color = Color.Black

            ' Row counters start at -1 so the first increment puts the first entry on row 0,
            ' directly at nRow.
            nRow1 = -1
            nRow2 = -1
            nRow3 = -1
            nRow4 = -1
            ' cFam 0 takes the lists without miasms and cFam 1 the M-suffixed lists with miasms;
            ' each kingdom series below repeats this choice.
            If cFam = 0 Then
                aRem = Me.aPRem
            Else
                aRem = Me.aPRemM
            End If
            'Start with series 1 Plants 
            If aRem.Count > 0 Then
                ' The first entry's ni1 marks the leading family, and every entry with the same
                ' ni1 gets the shaded background. An empty list sets nFam to 0, and the loop then
                ' draws nothing.
                lvbFam = aRem(0)
                nFam = lvbFam.ni1
            Else
                nFam = 0
            End If
            frmBrush.Color = Color.FromArgb(255, 132, 255, 136) 'LightGreen
            For Each lvi In aRem
                ' An entry is drawn only if its bottom edge, nRow + (n + 1) * Height, stays within
                ' bottomMargin. With nRow 200, Height 16 and bottomMargin 1000, rows 0 to 49 fit
                ' (200 + 50 * 16 = 1000) and row 50 jumps to the label.
                nRow1 = nRow1 + 1
                'Check if exceeded 
                If nRow + ((nRow1 + 1) * fntDG.Height) > bottomMargin Then GoTo FoundFinishA
                ' ni1 is converted with CInt before being compared with nFam, so the match is made
                ' on integer values.
                If CInt(lvi.ni1) = nFam Then
                    ' The shading is moved 1 pixel right and down so it sits inside the column
                    ' background.
                    e.Graphics.FillRectangle(frmBrush, New RectangleF(lefMargin + (cFam * nHalf) + 1, nRow + 1 + nRow1 * fntDG.Height, nHalf * 0.25, fntDG.Height))
                End If
                ' The remedy text (si0) is centred in its column cell by stFormat and clipped to
                ' neither width nor height, because of NoClip.
                e.Graphics.DrawString(lvi.si0, fntDG, clrBrush, New RectangleF(lefMargin + (cFam * nHalf), nRow + (nRow1 * fntDG.Height), nHalf * 0.25, fntDG.Height), stFormat)
            Next
' The jump target ends the plant series early once the page is full; the other series keep their
' own counters, so they are not affected.
FoundFinishA:

            ' The minerals series follows the same steps as the plants, shifted right by one
            ' column width (nHalf * 0.25).
            If cFam = 0 Then
                aRem = Me.aMRem
            Else
                aRem = Me.aMRemM
            End If
            'Series 2 Minerals 
            If aRem.Count > 0 Then
                lvbFam = aRem(0)
                nFam = lvbFam.ni1
            Else
                nFam = 0
            End If
            frmBrush.Color = Color.FromArgb(255, 152, 213, 255) 'LightBlue
            For Each lvi In aRem
                nRow2 = nRow2 + 1
                'Check if exceeded 
                If nRow + ((nRow2 + 1) * fntDG.Height) > bottomMargin Then GoTo FoundFinishM
                If CInt(lvi.ni1) = nFam Then
                    e.Graphics.FillRectangle(frmBrush, New RectangleF(lefMargin + (cFam * nHalf) + (nHalf * 0.25) + 1, nRow + 1 + nRow2 * fntDG.Height, nHalf * 0.25, fntDG.Height))
                End If
                e.Graphics.DrawString(lvi.si0, fntDG, clrBrush, New RectangleF(lefMargin + (cFam * nHalf) + (nHalf * 0.25), nRow + (nRow2 * fntDG.Height), nHalf * 0.25, fntDG.Height), stFormat)
            Next
FoundFinishM:

            ' The animals series is shifted by two column widths (nHalf * 0.5).
            If cFam = 0 Then
                aRem = Me.aARem
            Else
                aRem = Me.aARemM
            End If
            'Series 3 Animals 
            If aRem.Count > 0 Then
                lvbFam = aRem(0)
                nFam = lvbFam.ni1
            Else
                nFam = 0
            End If
            frmBrush.Color = Color.FromArgb(255, 255, 167, 167) 'Salmon
            For Each lvi In aRem
                nRow3 = nRow3 + 1
                'Check if exceeded 
                If nRow + ((nRow3 + 1) * fntDG.Height) > bottomMargin Then GoTo FoundFinishO
                If CInt(lvi.ni1) = nFam Then
                    e.Graphics.FillRectangle(frmBrush, New RectangleF(lefMargin + (cFam * nHalf) + (nHalf * 0.5) + 1, nRow + 1 + nRow3 * fntDG.Height, nHalf * 0.25, fntDG.Height))
                End If
                e.Graphics.DrawString(lvi.si0, fntDG, clrBrush, New RectangleF(lefMargin + (cFam * nHalf) + (nHalf * 0.5), nRow + (nRow3 * fntDG.Height), nHalf * 0.25, fntDG.Height), stFormat)
            Next
FoundFinishO:

            ' The others series is shifted by three column widths (nHalf * 0.75).
            If cFam = 0 Then
                aRem = Me.aORem
            Else
                aRem = Me.aORemM
            End If
            'Series 4 Others
            If aRem.Count > 0 Then
                lvbFam = aRem(0)
                nFam = lvbFam.ni1
            Else
                nFam = 0
            End If
            frmBrush.Color = Color.FromArgb(255, 215, 216, 255) 'Plum
            For Each lvi In aRem
                nRow4 = nRow4 + 1
                'Check if exceeded 
                If nRow + ((nRow4 + 1) * fntDG.Height) > bottomMargin Then GoTo FoundFinishP
                If CInt(lvi.ni1) = nFam Then
                    e.Graphics.FillRectangle(frmBrush, New RectangleF(lefMargin + (cFam * nHalf) + (nHalf * 0.75) + 1, nRow + 1 + nRow4 * fntDG.Height, nHalf * 0.25, fntDG.Height))
                End If
                e.Graphics.DrawString(lvi.si0, fntDG, clrBrush, New RectangleF(lefMargin + (cFam * nHalf) + (nHalf * 0.75), nRow + (nRow4 * fntDG.Height), nHalf * 0.25, fntDG.Height), stFormat)
            Next
FoundFinishP:

            'Block outline
            Using bPen As New Pen(clrBrush)
                ' Outlines the whole half, with its four columns, from the data rows to the bottom
                ' margin.
                e.Graphics.DrawRectangle(bPen, New Rectangle(lefMargin + (cFam * nHalf), nRow, nHalf, bottomMargin - nRow))
            End Using
            'Show highlight family
            If Me.nCol > -1 Then
                ' An nCol of 0 to 3 outlines that column in a colour matching its kingdom, and any
                ' other non-negative value falls back to black; -1 turns the highlight off. The
                ' same column is outlined in both halves.
                Select Case nCol
                    Case 0
                        cPen.Color = Color.Green
                    Case 1
                        cPen.Color = Color.Blue
                    Case 2
                        cPen.Color = Color.Red
                    Case 3
                        cPen.Color = Color.Violet
                    Case Else
                        cPen.Color = clrBrush.Color
                End Select
                e.Graphics.DrawRectangle(cPen, New Rectangle(lefMargin + (cFam * nHalf) + (nHalf * 0.25 * Me.nCol), nRow, nHalf * 0.25, bottomMargin - nRow))
            End If
        Next
        ' Releases the GDI objects created in this handler, because a new set is made on every
        ' PrintPage call.
        clrBrush.Dispose()
        frmBrush.Dispose()
        cPen.Dispose()
        fntBold.Dispose()
        fntDG.Dispose()
    End Sub
    ''' <summary>
    ''' Reads the embedded GIF and returns it as an Image; any exception, including a missing
    ''' resource (GetManifestResourceStream then returns Nothing), makes the function return
    ''' Nothing.
    ''' </summary>
    Public Function LoadResource() As System.Drawing.Image
        'Load and return image from embedded resource
        Try
            Dim stream As System.IO.Stream = Me.GetType().Assembly.GetManifestResourceStream("Families.options32.gif")
            Dim imageData(stream.Length) As Byte

            stream.Read(imageData, 0, stream.Length)
            ' Read leaves the stream at its end, so the position is set back to 0 before
            ' Image.FromStream decodes from the same stream.
            stream.Position = 0

            Return System.Drawing.Image.FromStream(stream)

        Catch
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Linear search of alMiasm for the first label whose Word equals the MiasmName of
    ''' aSMiasm(nret); it returns that index, or -1 if none matches. ncount is never assigned, so it
    ''' is 0 and the search starts at index 0, and nret must be a valid index into aSMiasm.
    ''' </summary>
    Private Function findMModifier(ByVal nret As Integer) As Integer
        Dim ncount As Integer
        Dim i As Integer
        For i = ncount To alMiasm.GetUpperBound(0)
            If aSMiasm(nret).MiasmName = alMiasm(i).Word Then
                'Found the miasm label
                Return i
            End If
        Next
        Return -1
    End Function
    ''' <summary>
    ''' Draws two texts into the same client rectangle: the description centred near the top and,
    ''' after LineAlignment is set to Far, the current view's caption at the bottom.
    ''' </summary>
    Private Sub Panel8_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel8.Paint
        Dim sText As String
        Dim stFormat As New StringFormat
        stFormat.Alignment = StringAlignment.Center
        Dim fntPanel As New Font("MS Sans Serif", 12)

        sText = "This is an experimental analysis which uses the leading Families themes " +
            "and also Miasmatic themes to determine possible remedies."

        e.Graphics.DrawString(sText, fntPanel, Brushes.Black, Panel8.ClientRectangle, stFormat)

        stFormat.LineAlignment = StringAlignment.Far

        ' Select Case True takes the first radio button that is checked; when neither RadioButton1
        ' nor RadioButton2 is checked, the remedy-frequency caption is shown.
        Select Case True
            Case RadioButton1.Checked
                sText = "Leading Remedies"
            Case RadioButton2.Checked
                sText = "Leading Remedies by Kingdom"
            Case Else
                sText = "Leading Remedies by Remedy Frequency"
        End Select
        e.Graphics.DrawString(sText, fntPanel, Brushes.Black, Panel8.ClientRectangle, stFormat)
        fntPanel.Dispose()

    End Sub

    ''' <summary>
    ''' Uses the clicked button's caption, read by late binding through sender.text, as the remedy
    ''' name, appends it to the new form's title and shows that form without blocking this one.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        'Show info on remedy from printEntries
        Dim frmAnalysis As New frmRemedyAnalysis
        frmAnalysis.sRemedyName = sender.text
        frmAnalysis.Text += " " & frmAnalysis.sRemedyName
        frmAnalysis.Show()
    End Sub

    ''' <summary>
    ''' Closes the form and then asks for an immediate garbage collection.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
        System.GC.Collect()
    End Sub

    ''' <summary>
    ''' CheckedChanged fires for both the button being checked and the one being unchecked, so only
    ''' the newly checked button acts. This view shows Panel2, hides the other two panels and
    ''' disables Button5. ProgBar.exe is started from the application folder with a message for the
    ''' time the panels are switched, then killed.
    ''' </summary>
    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
        'Changing options for display of leading remedies - must reload data 
        If sender.checked Then
            Dim p1 As Process = New Process
            p1.StartInfo.FileName = My.Application.Info.DirectoryPath & "\ProgBar.exe"
            p1.StartInfo.Arguments = "Reloading display ..."
            p1.Start()

            ' sender.checked is True here, so the assignments show Panel2 and hide pnlByRemedyFreq
            ' and pnlLeadingRems.
            Panel2.Visible = sender.checked
            pnlByRemedyFreq.Visible = Not sender.checked
            pnlLeadingRems.Visible = Not sender.checked
            Panel8.Refresh()

            p1.Kill()
            p1.Dispose()
            Button5.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The same steps as RadioButton2, but pnlLeadingRems is shown and Button5 is enabled; this is
    ''' the only view that enables it.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        'Changing options for display of leading remedies - must reload data 
        If sender.checked Then
            Dim p1 As Process = New Process
            p1.StartInfo.FileName = My.Application.Info.DirectoryPath & "\ProgBar.exe"
            p1.StartInfo.Arguments = "Reloading display ..."
            p1.Start()

            Panel2.Visible = Not sender.checked
            pnlByRemedyFreq.Visible = Not sender.checked
            pnlLeadingRems.Visible = sender.checked
            Panel8.Refresh()

            p1.Kill()
            p1.Dispose()
            Button5.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' The same steps again, showing pnlByRemedyFreq and disabling Button5; Panel8's caption then
    ''' falls to its Case Else text.
    ''' </summary>
    Private Sub RadioButton3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton3.CheckedChanged
        'Changing options for display of leading remedies - must reload data 
        If sender.checked Then
            Dim p1 As Process = New Process
            p1.StartInfo.FileName = My.Application.Info.DirectoryPath & "\ProgBar.exe"
            p1.StartInfo.Arguments = "Reloading display ..."
            p1.Start()

            Panel2.Visible = Not sender.checked
            pnlByRemedyFreq.Visible = sender.checked
            pnlLeadingRems.Visible = Not sender.checked
            Panel8.Refresh()

            p1.Kill()
            p1.Dispose()
            Button5.Enabled = False
        End If
    End Sub

End Class
