' Paints a scrollable detail view for one remedy entry: a bold header, then each family with its
' matched word count and words, then the remedy's miasm names, then a word-count summary line, and
' last a small red close box marked X. The entry is read from the panel's Tag as an LVBuilder
' whose ob member holds the RemData. Family words are found by binary search in alSFamilyResults
' with clsWdCompare.FamilyFinder, so that array must be sorted in the order that comparer defines.
' Any exception is caught and ignored, so a failing paint leaves the panel partly drawn.
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class frmRemedies
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Redraws the whole content on every paint, moving nTop down by each block's measured height
    ''' so that later blocks stack below earlier ones.
    ''' </summary>
    Private Sub Panel6_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel6.Paint
        Try
            Dim brush As New SolidBrush(Color.Black)

            Dim font As Font = sender.font

            ' The scrollbar counts in text lines: for example, a value of 3 with a 15-pixel font
            ' starts drawing at -45, so the first three lines are scrolled out of view.
            Dim nTop As Integer = -VScrollBar3.Value * font.Height
            Dim lv As LVBuilder
            Dim nFam As Integer
            Dim n As Integer

            Using pen As New Pen(brush)
                e.Graphics.DrawRectangle(pen, New Rectangle(0, 0, sender.width - 1, sender.height - 1))
            End Using

            ' Modes 1 and 3 share this layout; mode 2 below draws the same layout but reads each
            ' family entry directly as a name string.
            If RadioButton1.Checked = True Or RadioButton3.Checked Then
                lv = sender.tag
                Dim bold As New Font(font, FontStyle.Bold)

                e.Graphics.DrawString(lv.si0 & ": " & lv.si1 & ", " & CSng(lv.ni1).ToString, bold, brush, 0, nTop)

                Dim aPos() As String = lv.tag.Split(";")

                Dim remDat As RemData = lv.ob
                Dim sWords As String

                Dim sWordsMiasm As String
                Dim famFinder As New clsWdCompare.FamilyFinder

                Dim sizeF As SizeF
                Dim famdata As FamData

                For Each famdata In remDat.asFamData

                    ' BinarySearch returns a negative index when the name is absent, in which case
                    ' sWords stays empty and only the family name is drawn.
                    nFam = Array.BinarySearch(alSFamilyResults, famdata.sFamName, famFinder)

                    sWords = ""
                    If nFam > -1 Then

                        ' With two link words "a" and "b", this builds "Word count = 2: a: b".
                        sWords = "Word count = " & alSFamilyResults(nFam).aLinkWord.Count.ToString

                        For Each word As MatchWord In alSFamilyResults(nFam).aLinkWord
                            sWords = sWords & ": " & word.sWord
                        Next

                    End If

                    ' Body rows sit two font heights below nTop, leaving room for the header drawn
                    ' at nTop itself.
                    e.Graphics.DrawString(famdata.sFamName, bold, brush, New RectangleF(5, nTop + sender.font.Height * 2, sender.width - VScrollBar3.Width - 5, sender.height))

                    ' The name's wrapped width decides where the word list starts, so the words
                    ' are drawn in the remaining width to the right of the name.
                    sizeF = e.Graphics.MeasureString(famdata.sFamName, bold, sender.width - VScrollBar3.Width)
                    e.Graphics.DrawString(sWords, font, brush, New RectangleF(5 + sizeF.Width, nTop + sender.font.Height * 2, sender.width - VScrollBar3.Width - 5 - sizeF.Width, sender.height))

                    ' Advances by the wrapped height of the word list, or of the name if taller, so
                    ' the next family starts below the last wrapped line.
                    nTop += Math.Max(sizeF.Height, e.Graphics.MeasureString(sWords, bold, sender.width - VScrollBar3.Width - sizeF.Width).Height)
                Next

                ' Adds one blank line of space between the family list and the miasm section.
                nTop += e.Graphics.MeasureString(vbCrLf, bold, sender.width - VScrollBar3.Width).Height

                sWordsMiasm = "Miasm: "

                Dim sMiasm As String
                Dim nMiasm As Integer

                For Each sMiasm In remDat.aMiasm
                    nMiasm = -1

                    ' Linear lookup from miasm ID to display name; if no ID matches, the raw ID
                    ' text is drawn instead.
                    For n = 0 To aSMiasm.GetUpperBound(0)
                        If sMiasm = aSMiasm(n).MiasmID Then
                            sMiasm = aSMiasm(n).MiasmName
                            Exit For
                        End If
                    Next

                    ' The "Miasm: " label is repeated in front of every miasm row.
                    e.Graphics.DrawString(sWordsMiasm, bold, brush, New RectangleF(5, nTop + sender.font.Height * 2, sender.width - VScrollBar3.Width - 5, sender.height))
                    sizeF = e.Graphics.MeasureString(sWordsMiasm, bold, sender.width - VScrollBar3.Width)

                    e.Graphics.DrawString(sMiasm, font, brush, New RectangleF(5 + sizeF.Width, nTop + sender.font.Height * 2, sender.width - VScrollBar3.Width - 5 - sizeF.Width, sender.height))
                    nTop += e.Graphics.MeasureString(sMiasm, bold, sender.width - VScrollBar3.Width - sizeF.Width).Height
                Next

                'Write average word count

                If remDat.aMiasm.Count = 0 Then
                    ' With no miasms the score is labelled as an average over all miasms;
                    ' otherwise it is the count for the remedy's miasm.
                    sWordsMiasm = "Average word count for all miasms: " & remDat.nMiasmAveScore
                Else
                    sWordsMiasm = "Word count for this miasm: " & remDat.nMiasmAveScore
                End If

                If remDat.aMiasm.Count > 0 Then
                    Dim sWord As String

                    For Each sWord In remDat.aMWds

                        ' The string always starts with the label text, so a separator is placed
                        ' before every word: a score of 4 with words x and y gives "Word count for
                        ' this miasm: 4; x; y".
                        If sWordsMiasm.Length > 0 Then
                            sWordsMiasm &= "; "
                        End If
                        sWordsMiasm &= sWord

                    Next


                    ' The trailing line break adds a line's worth of height to the measurement
                    ' below, so the summary block is followed by extra space.
                    sWordsMiasm &= vbCrLf
                End If


                e.Graphics.DrawString(sWordsMiasm, font, brush, New RectangleF(5, nTop + sender.font.Height * 2, sender.width - VScrollBar3.Width - 5, sender.height))
                nTop += e.Graphics.MeasureString(sWordsMiasm, bold, sender.width - VScrollBar3.Width).Height
                bold.Dispose()
            ElseIf RadioButton2.Checked Then

                ' Same header and layout as the first branch, except that asFamData entries are
                ' used directly as family names.
                lv = sender.tag
                Dim bold As New Font(font, FontStyle.Bold)

                e.Graphics.DrawString(lv.si0 & ": " & lv.si1 & ", " & CSng(lv.ni1).ToString, bold, brush, 0, nTop)

                Dim aPos() As String = lv.tag.Split(";")

                Dim objRem As RemData = lv.ob
                Dim sFam As String
                Dim sWords As String
                Dim sWordsMiasm As String

                Dim famFinder As New clsWdCompare.FamilyFinder
                Dim sizeF As SizeF


                For Each sFam In objRem.asFamData

                    ' The family name string itself is the search key, compared with the same
                    ' FamilyFinder as in the first branch.
                    nFam = Array.BinarySearch(alSFamilyResults, sFam, famFinder)

                    sWords = ""

                    If nFam > -1 Then

                        sWords = "Word count = " & alSFamilyResults(nFam).aLinkWord.Count.ToString


                        For Each word As MatchWord In alSFamilyResults(nFam).aLinkWord
                            sWords = sWords & ": " & word.sWord
                        Next
                    End If

                    e.Graphics.DrawString(sFam, bold, brush, New RectangleF(5, nTop + sender.font.Height * 2, sender.width - VScrollBar3.Width - 5, sender.height))

                    sizeF = e.Graphics.MeasureString(sFam, bold, sender.width - VScrollBar3.Width)
                    e.Graphics.DrawString(sWords, font, brush, New RectangleF(5 + sizeF.Width, nTop + sender.font.Height * 2, sender.width - VScrollBar3.Width - 5 - sizeF.Width, sender.height))
                    nTop += Math.Max(sizeF.Height, e.Graphics.MeasureString(sWords, bold, sender.width - VScrollBar3.Width - sizeF.Width).Height)
                Next

                nTop += e.Graphics.MeasureString(vbCrLf, bold, sender.width - VScrollBar3.Width).Height

                ' From here on the miasm rows and the summary are built exactly as in the first
                ' branch.
                sWordsMiasm = "Miasm: "

                Dim sMiasm As String
                Dim nMiasm As Integer

                For Each sMiasm In objRem.aMiasm
                    nMiasm = -1

                    For n = 0 To aSMiasm.GetUpperBound(0)
                        If sMiasm = aSMiasm(n).MiasmID Then
                            sMiasm = aSMiasm(n).MiasmName
                            Exit For
                        End If
                    Next

                    e.Graphics.DrawString(sWordsMiasm, bold, brush, New RectangleF(5, nTop + sender.font.Height * 2, sender.width - VScrollBar3.Width - 5, sender.height))
                    sizeF = e.Graphics.MeasureString(sWordsMiasm, bold, sender.width - VScrollBar3.Width)

                    e.Graphics.DrawString(sMiasm, font, brush, New RectangleF(5 + sizeF.Width, nTop + sender.font.Height * 2, sender.width - VScrollBar3.Width - 5 - sizeF.Width, sender.height))
                    nTop += e.Graphics.MeasureString(sMiasm, bold, sender.width - VScrollBar3.Width - sizeF.Width).Height
                Next

                'Write average word count

                If objRem.aMiasm.Count = 0 Then
                    sWordsMiasm = "Average word count for all miasms: " & objRem.nMiasmAveScore
                Else
                    sWordsMiasm = "Word count for this miasm: " & objRem.nMiasmAveScore
                End If

                If objRem.aMiasm.Count > 0 Then
                    Dim sWord As String

                    For Each sWord In objRem.aMWds

                        If sWordsMiasm.Length > 0 Then
                            sWordsMiasm &= "; "
                        End If
                        sWordsMiasm &= sWord

                    Next


                    sWordsMiasm &= vbCrLf
                End If


                e.Graphics.DrawString(sWordsMiasm, font, brush, New RectangleF(5, nTop + sender.font.Height * 2, sender.width - VScrollBar3.Width - 5, sender.height))
                nTop += e.Graphics.MeasureString(sWordsMiasm, bold, sender.width - VScrollBar3.Width).Height
                bold.Dispose()
            End If

            'Fill symbol close for list control
            brush.Dispose()
            ' Draws the 10x10 close marker in the top-right corner, just left of the scrollbar; it
            ' is drawn at a fixed position, so it does not move when the content scrolls.
            brush = New SolidBrush(Color.Red)
            e.Graphics.FillRectangle(brush, New Rectangle(sender.width - 10 - VScrollBar3.Width, 0, 10, 10))

            brush.Dispose()
            brush = New SolidBrush(Color.White)
            ' The glyph is raised by 2 pixels so the X sits inside the 10-pixel red square.
            e.Graphics.DrawString("X", sender.font, brush, New RectangleF(sender.width - 10 - VScrollBar3.Width, -2, 10, sender.font.height))
            brush.Dispose()

        Catch ex As Exception

        End Try

    End Sub


End Class
