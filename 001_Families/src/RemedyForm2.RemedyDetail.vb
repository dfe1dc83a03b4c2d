' Paints the detail view for one remedy item onto a panel, reading the item from the panel's Tag
' and shifting everything up by the vertical scroll bar's value. Under a bold header line, each
' group entry is drawn with the related records found for it in the sorted _allEntries array. Next
' come the parent links, translated to unique identifiers through AppState.Munit, and finally the
' weight and tags. A small red box with a white "x" is painted in the top-right corner last, so it
' stays on top of any scrolled text.
Partial Public Class RemedyForm2
    Inherits System.Windows.Forms.Form

#Region "Ancestor"
    Private Sub PaintEntries(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel6.Paint
        ' Any exception is swallowed, so a panel whose Tag is not a RemedyItem, or a failed
        ' lookup, ends painting silently and leaves whatever was already drawn.
        Try
            Dim mySolidBrush As New SolidBrush(Color.Black)
            Dim myfont As Font
            Dim widthcount As Integer

            ' sender is late-bound, so the panel's Font, Width, Height and Tag are read without a
            ' cast. The font height is also the unit of one scroll step.
            myfont = sender.Font
            ' widthcount is the running vertical position, not a width. With VScrollBar3.Value = 3
            ' and a font height of 15 it starts at -45, so the header and the first rows sit above
            ' the visible top edge.
            widthcount = -VScrollBar3.Value * myfont.Height
            Using borderPen As New Pen(mySolidBrush)
                e.Graphics.DrawRectangle(borderPen, New Rectangle(0, 0, sender.Width - 1, sender.Height - 1))
            End Using

            ' Radio buttons 1 and 3 share this branch, which treats the relationship links as
            ' strings. RadioButton2 uses the branch below, which treats them as integers.
            If RadioButton1.Checked Or RadioButton3.Checked Then
                Dim myPerson As AppState.RemedyItem
                myPerson = sender.Tag
                Using headerFont As New System.Drawing.Font(myfont, System.Drawing.FontStyle.Bold)
                    e.Graphics.DrawString(myPerson.Persnam & ", " & myPerson.Persvon & ", " & myPerson.PersGebu.ToString, headerFont, mySolidBrush, 0, widthcount)
                End Using
                Dim myperspartner() As String = myPerson.Persspu.Split(";")
                Dim myrelationship As AnalysisRow
                myrelationship = myPerson.relationship
                Dim partnertext As String = ""
                Dim myRel As New Comparers.EntryComparer3
                Dim myfont1 As New Font(myfont, System.Drawing.FontStyle.Bold)
                ' Each group title is looked up in _allEntries and drawn in bold, followed by a
                ' list of the matching entry's related Person2ID values in the regular font on the
                ' same line.
                For Each relatedperson As Entry In myrelationship.Groups
                    Dim rel As Integer
                    ' Array.BinarySearch only gives correct results if _allEntries is already
                    ' sorted in the order EntryComparer3 defines. A negative result means no
                    ' match, which leaves partnertext empty.
                    rel = Array.BinarySearch(_allEntries, relatedperson.Title, myRel)
                    partnertext = ""
                    If rel > -1 Then
                        partnertext = "Connections to other Records. Number of records= " & _allEntries(rel).RelatedPersons.Count.ToString
                        For Each relatedperson1 As AppState.Record In _allEntries(rel).RelatedPersons
                            partnertext &= ", " & relatedperson1.Person2ID
                        Next
                    End If
                    ' Rows start two font heights below widthcount, which leaves room for the
                    ' header. Their width excludes the scroll bar so text does not run under it.
                    e.Graphics.DrawString(relatedperson.Title, myfont1, mySolidBrush, New RectangleF(5, widthcount + sender.Font.Height * 2, sender.Width - VScrollBar3.Width - 5, sender.Height))
                    ' The bold title's measured width becomes the left offset for the
                    ' related-records text. For example, a title 60 pixels wide puts that text at
                    ' x = 65.
                    Dim whatwasdrawn As SizeF = e.Graphics.MeasureString(relatedperson.Title, myfont1, sender.Width - VScrollBar3.Width)
                    e.Graphics.DrawString(partnertext, myfont, mySolidBrush, New RectangleF(5 + whatwasdrawn.Width, widthcount + sender.Font.Height * 2, sender.Width - VScrollBar3.Width - 5 - whatwasdrawn.Width, sender.Height))


                    ' The position advances by the wrapped height of the related-records text
                    ' within the width left after the title. As a result, a long list that wraps
                    ' to several lines pushes the next group down accordingly.
                    widthcount += (e.Graphics.MeasureString(partnertext, myfont1, sender.Width - VScrollBar3.Width - whatwasdrawn.Width)).Height
                Next
                ' Measuring a dummy word adds one blank line between the groups and the parents
                ' section.
                widthcount += (e.Graphics.MeasureString("line", myfont1, sender.Width - VScrollBar3.Width)).Height
                partnertext = "Parents:"
                ' Every link is drawn with the "Parents:" label in front of it, so the label
                ' repeats on each row.
                For Each internalno As String In myrelationship.Links
                    'Find the internal no saved in the relationship and find the corresponding uniqueidentitfier
                    Dim i As Integer
                    i = -1
                    ' The link is matched against iind by a linear scan over Munit. On the first
                    ' match it is replaced by that element's uid; with no match, the raw link text
                    ' is shown.
                    For index = 0 To AppState.Munit.GetUpperBound(0)
                        If internalno = AppState.Munit(index).iind Then
                            internalno = AppState.Munit(index).uid
                            Exit For
                        End If
                    Next
                    e.Graphics.DrawString(partnertext, myfont1, mySolidBrush, New RectangleF(5, widthcount + sender.Font.Height * 2, sender.Width - VScrollBar3.Width - 5, sender.Height))
                    Dim whatwasdrawn As SizeF = e.Graphics.MeasureString(partnertext, myfont1, sender.Width - VScrollBar3.Width)
                    e.Graphics.DrawString(internalno, myfont, mySolidBrush, New RectangleF(5 + whatwasdrawn.Width, widthcount + sender.Font.Height * 2, sender.Width - VScrollBar3.Width - 5 - whatwasdrawn.Width, sender.Height))
                    widthcount += (e.Graphics.MeasureString(internalno, myfont1, sender.Width - VScrollBar3.Width - whatwasdrawn.Width)).Height
                Next

                ' With no links the weight is labelled as applying to all, and the tag list is
                ' skipped.
                If myrelationship.Links.Count = 0 Then
                    partnertext = "Weight (all): " & CStr(myrelationship.Weight)
                Else
                    partnertext = "Weight: " & CStr(myrelationship.Weight)
                End If
                ' partnertext is never empty here, so every tag gets a ", " before it. For
                ' example, weight 2 with tags A and B gives "Weight: 2, A, B".
                If myrelationship.Links.Count > 0 Then
                    For Each tag As String In myrelationship.Tags
                        If partnertext.Length > 0 Then
                            partnertext &= ", "
                        End If
                        partnertext &= tag
                    Next
                    partnertext &= Environment.NewLine
                End If
                ' The weight line is drawn after the last parent row; the final widthcount update
                ' is not used by anything later in this method.
                e.Graphics.DrawString(partnertext, myfont, mySolidBrush, New RectangleF(5, widthcount + sender.Font.Height * 2, sender.Width - VScrollBar3.Width - 5, sender.Height))
                widthcount += (e.Graphics.MeasureString(partnertext, myfont1, sender.Width - VScrollBar3.Width)).Height
                myfont1.Dispose()
            ElseIf RadioButton2.Checked Then
                Dim myPerson As AppState.RemedyItem
                myPerson = sender.Tag
                Using headerFont As New System.Drawing.Font(myfont, System.Drawing.FontStyle.Bold)
                    e.Graphics.DrawString(myPerson.Persnam & ", " & myPerson.Persvon & ", " & myPerson.PersGebu.ToString, headerFont, mySolidBrush, 0, widthcount)
                End Using
                Dim myperspartner() As String = myPerson.Persspu.Split(";")
                Dim myrelationship As AnalysisRow
                myrelationship = myPerson.relationship
                Dim partnertext As String = ""
                Dim myRel As New Comparers.EntryComparer3
                Dim myfont1 As New Font(myfont, System.Drawing.FontStyle.Bold)
                Dim myperson1id As String = ""
                ' Same layout as the branch above. Here the group title is kept in myperson1id so
                ' that the lookup and both drawing calls use one variable.
                For Each relatedperson As Entry In myrelationship.Groups
                    myperson1id = relatedperson.Title
                    Dim rel As Integer
                    rel = Array.BinarySearch(_allEntries, myperson1id, myRel)
                    partnertext = ""
                    If rel > -1 Then
                        partnertext = "Connections to other Records. Number of records= " & _allEntries(rel).RelatedPersons.Count.ToString
                        For Each relatedperson1 As AppState.Record In _allEntries(rel).RelatedPersons
                            partnertext &= ", " & relatedperson1.Person2ID
                        Next
                    End If
                    e.Graphics.DrawString(myperson1id, myfont1, mySolidBrush, New RectangleF(5, widthcount + sender.Font.Height * 2, sender.Width - VScrollBar3.Width - 5, sender.Height))
                    Dim whatwasdrawn As SizeF = e.Graphics.MeasureString(myperson1id, myfont1, sender.Width - VScrollBar3.Width)
                    e.Graphics.DrawString(partnertext, myfont, mySolidBrush, New RectangleF(5 + whatwasdrawn.Width, widthcount + sender.Font.Height * 2, sender.Width - VScrollBar3.Width - 5 - whatwasdrawn.Width, sender.Height))

                    widthcount += (e.Graphics.MeasureString(partnertext, myfont1, sender.Width - VScrollBar3.Width - whatwasdrawn.Width)).Height
                Next

                widthcount += (e.Graphics.MeasureString("line", myfont1, sender.Width - VScrollBar3.Width)).Height
                partnertext = "Parents:"
                myperson1id = ""
                ' Links are enumerated as integers in this branch. The integer is compared with
                ' Munit(index).iind, and its decimal text is shown when no uid is found.
                For Each child As Integer In myrelationship.Links
                    myperson1id = child.ToString
                    Dim i = -1
                    For index = 0 To AppState.Munit.GetUpperBound(0)
                        If child = AppState.Munit(index).iind Then
                            myperson1id = AppState.Munit(index).uid
                            Exit For
                        End If
                    Next
                    e.Graphics.DrawString(partnertext, myfont1, mySolidBrush, New RectangleF(5, widthcount + sender.Font.Height * 2, sender.Width - VScrollBar3.Width - 5, sender.Height))
                    Dim whatwasdrawn As SizeF = e.Graphics.MeasureString(partnertext, myfont1, sender.Width - VScrollBar3.Width)
                    e.Graphics.DrawString(myperson1id, myfont, mySolidBrush, New RectangleF(5 + whatwasdrawn.Width, widthcount + sender.Font.Height * 2, sender.Width - VScrollBar3.Width - 5 - whatwasdrawn.Width, sender.Height))
                    widthcount += (e.Graphics.MeasureString(myperson1id, myfont1, sender.Width - VScrollBar3.Width - whatwasdrawn.Width)).Height
                Next

                If myrelationship.Links.Count = 0 Then
                    partnertext = "Weight (all): " & CStr(myrelationship.Weight)
                Else
                    partnertext = "Weight: " & CStr(myrelationship.Weight)
                End If
                If myrelationship.Links.Count > 0 Then
                    For Each tag As String In myrelationship.Tags
                        If partnertext.Length > 0 Then
                            partnertext &= ", "
                        End If
                        partnertext &= tag
                    Next
                    partnertext &= Environment.NewLine
                End If
                e.Graphics.DrawString(partnertext, myfont, mySolidBrush, New RectangleF(5, widthcount + sender.Font.Height * 2, sender.Width - VScrollBar3.Width - 5, sender.Height))
                widthcount += (e.Graphics.MeasureString(partnertext, myfont1, sender.Width - VScrollBar3.Width)).Height
                myfont1.Dispose()
            End If

            ' The black brush is released before the brush is reused for the corner marker, so
            ' each brush created here is disposed.
            mySolidBrush.Dispose()
            mySolidBrush = New SolidBrush(Color.Red)
            ' The 10-pixel red square sits just left of the scroll bar. For a panel 300 wide with
            ' a 17-pixel bar, it starts at x = 273.
            e.Graphics.FillRectangle(mySolidBrush, New Rectangle((sender.Width - 10) - VScrollBar3.Width, 0, 10, 10))
            mySolidBrush.Dispose()
            mySolidBrush = New SolidBrush(Color.White)
            ' The "x" is drawn at y = -2 so the glyph sits centred in the 10-pixel square rather
            ' than below it.
            e.Graphics.DrawString("x", sender.Font, mySolidBrush, New RectangleF((sender.Width - 10) - VScrollBar3.Width, -2, 10, sender.Font.Height))
            mySolidBrush.Dispose()
        Catch ex As Exception

        End Try
    End Sub
#End Region

End Class
