' Prints the remedy chart and supports the form's font, banner, close and help buttons. The print
' handler draws a title, a blue banner and two halves, each split into four quarter-width columns
' filled from eight form-level ArrayLists of AppState.RemedyItem, with rows cut off at the bottom
' margin. In each column, rows whose Esymptomcolor matches that of the column's first item get a
' tinted background, and _activeAxis can add a thick outline around one column. ChooseFont stores
' the chosen font in BaseFont and the settings, then resizes PicRemedies to the height that
' MeasureHeaderHeight computes from BaseFont and ListBox2.
Partial Public Class RemedyForm
    Inherits System.Windows.Forms.Form

#Region "Variables"

    'collections holding the items for the columns of both halves of the chart

#End Region


    'Printing the image plus text
    Private Sub DrawPrintPage( _
        ByVal sender As Object,
        ByVal e As Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage

        ' Col is pointed at a different one of the eight lists before each of the eight column
        ' loops (four per half), so it never carries data from one column to the next.
        Dim Col As ArrayList

        Dim NewPatient As New Comparers.CodeComparer

        Dim ExistingFont As Font
        ' Printing uses a fixed Verdana 10 rather than BaseFont, and every header offset and row
        ' height below is a multiple of this font's Height.
        ExistingFont = New Font("Verdana", 10)
        Dim TitleFont As New Font(ExistingFont.Name, ExistingFont.Size + 2, FontStyle.Bold)

        ' Rect is the For Each variable in all four column loops, so each list element is
        ' converted to AppState.RemedyItem as it is read and any other element type throws.
        Dim Rect As AppState.RemedyItem

        Dim X, Y, Width, Height As Integer
        Dim DefaultPen As New Comparers.PrintLayout
        Dim StrFormat As New StringFormat
        Dim HalfWidth As Single
        StrFormat.Alignment = StringAlignment.Center
        StrFormat.LineAlignment = StringAlignment.Near

        ' Width and Height receive the right and bottom edges, not sizes, so Width - X is the
        ' printable width; for example Left 100 and Right 750 give 650.
        X = e.MarginBounds.Left
        Y = e.MarginBounds.Top
        Width = e.MarginBounds.Right
        Height = e.MarginBounds.Bottom
        ' Each half is split into four columns of HalfWidth * 0.25; a 650 margin width gives
        ' HalfWidth 325 and columns 81.25 wide at offsets 0, 81.25, 162.5 and 243.75 from the
        ' start of the half.
        HalfWidth = e.MarginBounds.Width / 2


        Dim BrushBlack As New SolidBrush(Color.Black)
        'Draw the patient name
        If Not IsNothing(AppState.Title) Then
            ' The title rectangle starts one font height above the top margin, so the title is
            ' printed inside the margin, centred across the full width.
            e.Graphics.DrawString(AppState.Title, TitleFont, BrushBlack, New RectangleF(X, Y - ExistingFont.Height, Width - X, ExistingFont.Height), StrFormat)
        End If

        ' One brush is recoloured before each fill instead of creating new brushes, so its colour
        ' must be set back to black before any text is drawn.
        BrushBlack.Color = Color.Blue
        e.Graphics.FillRectangle(BrushBlack, New RectangleF(X, Y, Width - X, ExistingFont.Height + 4))

        BrushBlack.Color = Color.White
        e.Graphics.DrawString("Prescribed Remedy and Repertorisation Symptom", TitleFont, BrushBlack, New RectangleF(X, Y, Width - X, ExistingFont.Height + 4), StrFormat)

        'Draw the color header
        BrushBlack.Color = Color.FromArgb(142, 253, 146)
        ' These fills share a row with the column captions drawn later at Y + 2 * Height + 4, so
        ' the captions are drawn over the coloured cells; each colour is drawn once for the left
        ' half and once for the right.
        e.Graphics.FillRectangle(BrushBlack, New RectangleF(X, Y + (ExistingFont.Height * 2) + 4, HalfWidth * 0.25, ExistingFont.Height + 4))
        e.Graphics.FillRectangle(BrushBlack, New RectangleF(X + HalfWidth, Y + (ExistingFont.Height * 2) + 4, HalfWidth * 0.25, ExistingFont.Height + 4))


        BrushBlack.Color = Color.FromArgb(132, 193, 255)
        e.Graphics.FillRectangle(BrushBlack, New RectangleF(X + (HalfWidth * 0.25), Y + (ExistingFont.Height * 2) + 4, HalfWidth * 0.25, ExistingFont.Height + 4))
        e.Graphics.FillRectangle(BrushBlack, New RectangleF(X + HalfWidth + (HalfWidth * 0.25), Y + (ExistingFont.Height * 2) + 4, HalfWidth * 0.25, ExistingFont.Height + 4))


        BrushBlack.Color = Color.FromArgb(255, 157, 157)
        e.Graphics.FillRectangle(BrushBlack, New RectangleF(X + (HalfWidth * 0.5), Y + (ExistingFont.Height * 2) + 4, HalfWidth * 0.25, ExistingFont.Height + 4))
        e.Graphics.FillRectangle(BrushBlack, New RectangleF(X + HalfWidth + (HalfWidth * 0.5), Y + (ExistingFont.Height * 2) + 4, HalfWidth * 0.25, ExistingFont.Height + 4))

        BrushBlack.Color = Color.FromArgb(255, 216, 255)
        e.Graphics.FillRectangle(BrushBlack, New RectangleF(X + (HalfWidth * 0.75), Y + (ExistingFont.Height * 2) + 4, HalfWidth * 0.25, ExistingFont.Height + 4))
        e.Graphics.FillRectangle(BrushBlack, New RectangleF(X + HalfWidth + (HalfWidth * 0.75), Y + (ExistingFont.Height * 2) + 4, HalfWidth * 0.25, ExistingFont.Height + 4))


        'Draw the captions of both halves
        BrushBlack.Color = Color.Black

        ' Each half's caption spans the full HalfWidth in the row between the banner and the
        ' column captions.
        e.Graphics.DrawString(TextLookup.a("ᓀᓒᓝᓑᓘᓞᓝᒉᒶᓒᓊᓜᓖᓜ"), ExistingFont, BrushBlack, New RectangleF(X, Y + ExistingFont.Height + 4, HalfWidth, ExistingFont.Height + 4), StrFormat)
        e.Graphics.DrawString("Count", ExistingFont, BrushBlack, New RectangleF(X, Y + (ExistingFont.Height * 2) + 4, HalfWidth * 0.25, ExistingFont.Height + 4), StrFormat)
        e.Graphics.DrawString("Symptom", ExistingFont, BrushBlack, New RectangleF(X + (HalfWidth * 0.25), Y + (ExistingFont.Height * 2) + 4, HalfWidth * 0.25, ExistingFont.Height + 4), StrFormat)
        e.Graphics.DrawString("Code", ExistingFont, BrushBlack, New RectangleF(X + (HalfWidth * 0.5), Y + (ExistingFont.Height * 2) + 4, HalfWidth * 0.25, ExistingFont.Height + 4), StrFormat)
        e.Graphics.DrawString("Part", ExistingFont, BrushBlack, New RectangleF(X + (HalfWidth * 0.75), Y + (ExistingFont.Height * 2) + 4, HalfWidth * 0.25, ExistingFont.Height + 4), StrFormat)


        e.Graphics.DrawString(TextLookup.a("ᒪᓙᓙᓕᓢᓒᓗᓐᒉᒶᓒᓊᓜᓖᓜ"), ExistingFont, BrushBlack, New RectangleF(X + HalfWidth, Y + ExistingFont.Height + 4, HalfWidth, ExistingFont.Height + 4), StrFormat)
        e.Graphics.DrawString("Count", ExistingFont, BrushBlack, New RectangleF(X + HalfWidth, Y + (ExistingFont.Height * 2) + 4, HalfWidth * 0.25, ExistingFont.Height + 4), StrFormat)
        e.Graphics.DrawString("Symptom", ExistingFont, BrushBlack, New RectangleF(X + HalfWidth + (HalfWidth * 0.25), Y + (ExistingFont.Height * 2) + 4, HalfWidth * 0.25, ExistingFont.Height + 4), StrFormat)
        e.Graphics.DrawString("Code", ExistingFont, BrushBlack, New RectangleF(X + HalfWidth + (HalfWidth * 0.5), Y + (ExistingFont.Height * 2) + 4, HalfWidth * 0.25, ExistingFont.Height + 4), StrFormat)
        e.Graphics.DrawString("Part", ExistingFont, BrushBlack, New RectangleF(X + HalfWidth + (HalfWidth * 0.75), Y + (ExistingFont.Height * 2) + 4, HalfWidth * 0.25, ExistingFont.Height + 4), StrFormat)


        ' The body starts four font heights below the top margin; with a Height of 16 the caption
        ' row covers top+36 to top+56 and the rows begin at top+64.
        Y = Y + (ExistingFont.Height * 4)


        'Draw the colored columns of both halves

        Dim ixup As Integer
        ' BrushPartColor tints the rows that match a column's reference colour and is recoloured
        ' before each column.
        Dim BrushPartColor As New SolidBrush(Color.FromArgb(255, 132, 255, 136))
        ' PenSolidWidth4 outlines the active column; its colour is set again in every half, just
        ' before drawing.
        Dim PenSolidWidth4 As New Pen(Color.Green, 4)

        ' ixup 0 draws the left half and 1 the right; every x position adds ixup * HalfWidth.
        For ixup = 0 To 1

            BrushBlack.Color = Color.FromArgb(255, 182, 253, 186)
            ' Each pale column background runs from the body top to the bottom margin and is drawn
            ' before the rows so that the text stays on top.
            e.Graphics.FillRectangle(BrushBlack, New RectangleF(X + (ixup * HalfWidth), Y, HalfWidth * 0.25, e.MarginBounds.Bottom - Y))

            BrushBlack.Color = Color.FromArgb(255, 172, 233, 255)
            e.Graphics.FillRectangle(BrushBlack, New RectangleF(X + (ixup * HalfWidth) + (HalfWidth * 0.25), Y, HalfWidth * 0.25, e.MarginBounds.Bottom - Y))

            BrushBlack.Color = Color.FromArgb(255, 255, 197, 197)
            e.Graphics.FillRectangle(BrushBlack, New RectangleF(X + (ixup * HalfWidth) + (HalfWidth * 0.5), Y, HalfWidth * 0.25, e.MarginBounds.Bottom - Y))

            BrushBlack.Color = Color.FromArgb(255, 235, 236, 255)
            e.Graphics.FillRectangle(BrushBlack, New RectangleF(X + (ixup * HalfWidth) + (HalfWidth * 0.75), Y, HalfWidth * 0.25, e.MarginBounds.Bottom - Y))

            BrushBlack.Color = Color.Black


            'Printing the Symptoms

            Dim TopLeftThreeIndex As Integer
            Dim TopLeft1Index As Integer
            Dim TopLeft4Index As Integer
            Dim TopLeft2Index As Integer

            Dim TopLeftThreeStringColor As Integer

            ' The row counters restart at -1 for each half and are incremented at the top of each
            ' iteration, so the first item is drawn in row 0.
            TopLeftThreeIndex = -1
            TopLeft1Index = -1
            TopLeft4Index = -1
            TopLeft2Index = -1


            If ixup = 0 Then
                ' The left half's first column comes from _firstQuarterPrimary and the right
                ' half's from _exportRows.
                Col = _firstQuarterPrimary
            Else
                Col = _exportRows
            End If

            'Selecting the symptom Color Index:
            '1) Check if First item is there or not'
            '2) Enter the value of TopLeftThreeStringColor accordingly'
            If Col.Count > 0 Then
                ' The first item's Esymptomcolor becomes the reference colour; an empty list gets
                ' 0, and its loop then draws nothing.
                TopLeftThreeStringColor = CType(Col(0), AppState.RemedyItem).Esymptomcolor
            Else
                TopLeftThreeStringColor = 0
            End If


            'setting the color for the color transition now
            BrushPartColor.Color = Color.FromArgb(255, 132, 255, 136)

            For Each Rect In Col

                ' A row is drawn only if its bottom edge, Y + (index + 1) * Height, is within the
                ' bottom margin; with Y 164, Height 16 and bottom 1000, index 51 ends at 996 and
                ' fits, while index 52 ends at 1012 and ends the loop, so the rest of the list is
                ' not drawn.
                TopLeftThreeIndex = TopLeftThreeIndex + 1

                'Drawing only as many rows as fit on the page
                'Drawing 1st column

                If Y + ((TopLeftThreeIndex + 1) * ExistingFont.Height) > e.MarginBounds.Bottom Then

                    Exit For

                Else


                    If Rect.Esymptomcolor = TopLeftThreeStringColor Then

                        ' The tint is shifted one pixel right and down so that it stays inside the
                        ' column's grid edge.
                        e.Graphics.FillRectangle(BrushPartColor, New RectangleF(X + (ixup * HalfWidth) + 1, Y + 1 + (TopLeftThreeIndex * (ExistingFont.Height)), _
                                                  HalfWidth * 0.25, ExistingFont.Height))

                    End If

                    ' Every column prints only Scolumn3 of its item, centred in the quarter-width
                    ' cell.
                    e.Graphics.DrawString(Rect.Scolumn3, ExistingFont, BrushBlack, New RectangleF(X + (ixup * HalfWidth), Y + (TopLeftThreeIndex * ExistingFont.Height), _
                                                   HalfWidth * 0.25, ExistingFont.Height), StrFormat)

                End If


            Next

            'Drawing 2nd column
            If ixup = 0 Then
                ' The second column of each half draws from the blue lists.
                Col = _blueItemsFirst
            Else
                Col = _blueItemsSecond
            End If

            If Col.Count > 0 Then
                TopLeftThreeStringColor = CType(Col(0), AppState.RemedyItem).Esymptomcolor
            Else
                TopLeftThreeStringColor = 0
            End If

            BrushPartColor.Color = Color.FromArgb(255, 152, 213, 255)

            For Each Rect In Col

                TopLeft1Index = TopLeft1Index + 1

                ' The same bottom-margin test as in the first column, using this column's own
                ' counter.
                If Y + ((TopLeft1Index + 1) * ExistingFont.Height) > e.MarginBounds.Bottom Then

                    Exit For

                Else

                    If Rect.Esymptomcolor = TopLeftThreeStringColor Then

                        e.Graphics.FillRectangle(BrushPartColor, New RectangleF(X + (ixup * HalfWidth) + (HalfWidth * 0.25) + 1, Y + 1 + (TopLeft1Index * (ExistingFont.Height)), _
                                                  HalfWidth * 0.25, ExistingFont.Height))


                    End If

                    e.Graphics.DrawString(Rect.Scolumn3, ExistingFont, BrushBlack, New RectangleF(X + (ixup * HalfWidth) + (HalfWidth * 0.25), Y + (TopLeft1Index * ExistingFont.Height), _
                                                  HalfWidth * 0.25, ExistingFont.Height), StrFormat)
                End If

            Next

            'Choosing the list:
            'if ixup=0 then list being taken is for left else right
            If ixup = 0 Then
                ' The third column of each half draws from the red lists.
                Col = _redItemsFirst
            Else
                Col = _redItemsSecond
            End If

            'Selecting the symptom Color Index:
            '1) Check if First item is there or not'
            '2) Enter the value of TopLeftThreeStringColor accordingly'

            If Col.Count > 0 Then
                TopLeftThreeStringColor = CType(Col(0), AppState.RemedyItem).Esymptomcolor
            Else
                TopLeftThreeStringColor = 0
            End If

            ' This red tint is a stronger shade of the column's background fill, so the matching
            ' rows stand out.
            BrushPartColor.Color = Color.FromArgb(255, 255, 167, 167)

            For Each Rect In Col

                TopLeft2Index = TopLeft2Index + 1

                'Drawing the 3rd column'


                If Y + ((TopLeft2Index + 1) * ExistingFont.Height) > e.MarginBounds.Bottom Then

                    Exit For

                Else


                    If Rect.Esymptomcolor = TopLeftThreeStringColor Then
                        e.Graphics.FillRectangle(BrushPartColor, New RectangleF(X + (ixup * HalfWidth) + (HalfWidth * 0.5) + 1, Y + 1 + (TopLeft2Index * (ExistingFont.Height)), _
                                                   HalfWidth * 0.25, ExistingFont.Height))


                    End If

                    e.Graphics.DrawString(Rect.Scolumn3, ExistingFont, BrushBlack, New RectangleF(X + (ixup * HalfWidth) + (HalfWidth * 0.5), Y + (TopLeft2Index * ExistingFont.Height), _
                                                   HalfWidth * 0.25, ExistingFont.Height), StrFormat)
                End If


            Next

            If ixup = 0 Then
                ' The fourth column draws from _lastQuarterPrimary on the left and _favoriteItems
                ' on the right.
                Col = _lastQuarterPrimary
            Else
                Col = _favoriteItems
            End If

            'Selecting the symptom Color Index:
            '1) Check if First item is there or not'
            '2) Enter the value of TopLeftThreeStringColor accordingly'

            If Col.Count > 0 Then
                TopLeftThreeStringColor = CType(Col(0), AppState.RemedyItem).Esymptomcolor
            Else
                TopLeftThreeStringColor = 0
            End If

            ' This violet tint is a stronger shade of the fourth column's background.
            BrushPartColor.Color = Color.FromArgb(255, 215, 216, 255)

            For Each Rect In Col

                TopLeft4Index = TopLeft4Index + 1


                'Drawing the 4th column'
                If Y + ((TopLeft4Index + 1) * ExistingFont.Height) > e.MarginBounds.Bottom Then

                    Exit For

                Else
                    'Instead of point, drawing the rectangle


                    If Rect.Esymptomcolor = TopLeftThreeStringColor Then
                        e.Graphics.FillRectangle(BrushPartColor, New RectangleF(X + (ixup * HalfWidth) + (HalfWidth * 0.75) + 1, Y + 1 + (TopLeft4Index * (ExistingFont.Height)), _
                                                   HalfWidth * 0.25, ExistingFont.Height))


                    End If

                    e.Graphics.DrawString(Rect.Scolumn3, ExistingFont, BrushBlack, New RectangleF(X + (ixup * HalfWidth) + (HalfWidth * 0.75), Y + (TopLeft4Index * ExistingFont.Height), _
                                                   HalfWidth * 0.25, ExistingFont.Height), StrFormat)


                End If
            Next

            'Drawing the left and right rectangles now
            Using OutlinePen As New Pen(BrushBlack)
                ' The outline around the whole half is drawn after the rows, in the brush's
                ' current black, and the Using block disposes the pen once the rectangle is drawn.
                e.Graphics.DrawRectangle(OutlinePen, New Rectangle(X + (ixup * HalfWidth), Y, HalfWidth, e.MarginBounds.Bottom - Y))
            End Using


            'Setting the color of the rectangle
            If Not _activeAxis = -1 Then
                ' _activeAxis values 0 to 3 choose the column and give it the same hue as that
                ' column's header; -1 skips the outline.
                Select Case _activeAxis

                    Case 0

                        PenSolidWidth4.Color = Color.Green

                    Case 1

                        PenSolidWidth4.Color = Color.Blue

                    Case 2

                        PenSolidWidth4.Color = Color.Red

                    Case 3
                        PenSolidWidth4.Color = Color.Violet


                    Case Else

                        PenSolidWidth4.Color = BrushBlack.Color

                End Select


                ' The x offset HalfWidth * 0.25 * _activeAxis picks the column, so the same column
                ' is outlined in both halves; for X 100, right half, HalfWidth 325 and axis 2, x
                ' is 100 + 325 + 162.5 = 587.5, which becomes 588 when converted to Integer.
                e.Graphics.DrawRectangle(PenSolidWidth4, _
                                            New Rectangle(X + (ixup * HalfWidth) + (HalfWidth * 0.25 * _activeAxis), Y, HalfWidth * 0.25 _
                                                          , e.MarginBounds.Bottom - Y))
            End If

        Next

        'Destroy objects
        BrushBlack.Dispose()
        ' The brushes, pen and fonts are created again on every page, so they are disposed before
        ' the handler returns.
        BrushPartColor.Dispose()
        PenSolidWidth4.Dispose()
        TitleFont.Dispose()
        ExistingFont.Dispose()

    End Sub


    'Function to change the font
    Private Sub ChooseFont(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim MyfontDialog As New FontDialog
        Dim FntStyle As FontStyle


        Try
            ' The dialog first shows the sender's current font, rebuilt from its Bold, Italic and
            ' Underline flags.
            FntStyle = FontStyle.Regular

            ' CallByName reads a property of the sender late-bound, and the returned object's
            ' Bold, Italic and Underline flags add to the style.
            If CallByName(sender, TextLookup.a("ᒯᓘᓗᓝ"), CallType.Get).Bold Then
                FntStyle = FntStyle + FontStyle.Bold
            End If

            If CallByName(sender, TextLookup.a("ᒯᓘᓗᓝ"), CallType.Get).Italic Then
                FntStyle = FntStyle + FontStyle.Italic
            End If

            If CallByName(sender, TextLookup.a("ᒯᓘᓗᓝ"), CallType.Get).Underline Then
                FntStyle = FntStyle + FontStyle.Underline
            End If

            ' Size is read through a direct late-bound call on sender.Font, while the family name
            ' is read through CallByName.
            MyfontDialog.Font = New Font(CStr(CallByName(sender, TextLookup.a("ᒯᓘᓗᓝ"), CallType.Get).FontFamily.Name), CSng(sender.Font.Size), FntStyle)
            MyfontDialog.ShowColor = False
            ' The dialog only allows sizes from 8 to 18 points.
            MyfontDialog.MinSize = 8
            MyfontDialog.MaxSize = 18

            If MyfontDialog.ShowDialog = Windows.Forms.DialogResult.OK Then


                ' Only an OK result replaces the sender's font.
                FntStyle = FontStyle.Regular

                If MyfontDialog.Font.Bold Then
                    FntStyle = FntStyle + FontStyle.Bold
                End If

                If MyfontDialog.Font.Italic Then
                    FntStyle = FntStyle + FontStyle.Italic
                End If

                If MyfontDialog.Font.Underline Then
                    FntStyle = FntStyle + FontStyle.Underline
                End If

                sender.Font = New Font(MyfontDialog.Font.Name, MyfontDialog.Font.Size, FntStyle)

            End If

            ' This runs for both OK and Cancel; after Cancel, MyfontDialog.Font still holds the
            ' font built from the sender, so BaseFont follows the sender either way.
            FntStyle = FontStyle.Regular

            If MyfontDialog.Font.Bold Then
                FntStyle = FntStyle + FontStyle.Bold
            End If

            If MyfontDialog.Font.Italic Then
                FntStyle = FntStyle + FontStyle.Italic
            End If

            If MyfontDialog.Font.Underline Then
                FntStyle = FntStyle + FontStyle.Underline
            End If


            ' BaseFont sets ListBox2's font and is the font that MeasureHeaderHeight measures
            ' with, so it must be set before the resize below.
            BaseFont = New Font(MyfontDialog.Font.Name, MyfontDialog.Font.Size, FntStyle)
            ListBox2.Font = BaseFont


            ' BoundsSpecified.Height makes SetBounds change only the height, so the zero x, y and
            ' width are ignored.
            PicRemedies.SetBounds(0, 0, 0, MeasureHeaderHeight, BoundsSpecified.Height)

            'To save the selected font in the settings
            AppState.SetINIValue("ImageFont", BaseFont)

        Catch Excep As Exception
            ' Any failure, including a sender without the property read late-bound above, is shown
            ' in a message box instead of being rethrown.
            MsgBox(Excep.Message, MsgBoxStyle.Exclamation)
        Finally

            ' The picture is refreshed in Finally so it repaints even when an exception was
            ' reported above.
            PicRemedies.Refresh()
            ' Disposing in Finally frees the dialog whether or not an exception was reported.
            If Not IsNothing(MyfontDialog) Then MyfontDialog.Dispose()

        End Try


    End Sub


    'Load the photo back
    Public Function LoadBanner() As Image

        ' Every failure is caught and returns Nothing, so callers must handle a missing image.
        Dim CurrentImage As Image

        Try

            Dim MyStream As IO.Stream
            ' GetManifestResourceStream returns Nothing when the resource is absent; the next line
            ' then throws and the Catch returns Nothing.
            MyStream = Me.GetType().Assembly.GetManifestResourceStream("Families.Back.gif")

            Dim ByteMyImage() As Byte
            ReDim ByteMyImage(MyStream.Length)
            MyStream.Read(ByteMyImage, 0, MyStream.Length)
            ' The stream is rewound after the read so that Image.FromStream decodes from the first
            ' byte.
            MyStream.Position = 0

            CurrentImage = Image.FromStream(MyStream)


        Catch Excep As Exception
            CurrentImage = Nothing
        End Try

        Return CurrentImage

    End Function

    ''' <summary>
    ''' Adds up the wrapped heights of the title, both InfoLines, and two fixed captions, all
    ''' measured at PicRemedies.Width, then adds ListBox2.Height; an empty title or info line adds
    ''' nothing.
    ''' </summary>
    Public Function MeasureHeaderHeight() As Integer


        ' A regular copy and a bold copy of BaseFont are made, with the bold one used for the
        ' title and the fixed captions.
        Dim ExistingFont As New Font(BaseFont.Name, BaseFont.Size, BaseFont.Style)
        Dim ExistingFont1 As New Font(BaseFont.Name, BaseFont.Size, FontStyle.Bold)

        Dim SngSymptomsHt As Single
        ' A Graphics from the picture box gives screen measurements and is disposed once measuring
        ' is done.
        Dim MeasureGraphics As Graphics = PicRemedies.CreateGraphics

        If TitleText.Length > 0 Then
            SngSymptomsHt = MeasureGraphics.MeasureString(TitleText, ExistingFont1, PicRemedies.Width).Height
        End If

        If InfoLines(0).Length > 0 Then
            SngSymptomsHt = SngSymptomsHt + MeasureGraphics.MeasureString(InfoLines(0), ExistingFont, PicRemedies.Width).Height
        End If

        SngSymptomsHt = SngSymptomsHt + MeasureGraphics.MeasureString("Prescribed Remedy and Repertorisation Symptom", ExistingFont1, PicRemedies.Width).Height

        If InfoLines(1).Length > 0 Then
            SngSymptomsHt = SngSymptomsHt + MeasureGraphics.MeasureString(InfoLines(1), ExistingFont, PicRemedies.Width).Height
        End If

        SngSymptomsHt = SngSymptomsHt + MeasureGraphics.MeasureString("Repertorisation Chart Symptom", ExistingFont1, PicRemedies.Width).Height
        MeasureGraphics.Dispose()
        ExistingFont.Dispose()
        ExistingFont1.Dispose()

        ' The Single total is converted to Integer on return; ListBox2 at 200 plus 87.4 of text
        ' gives 287.4, returned as 287.
        Return ListBox2.Height + SngSymptomsHt

    End Function

    Private Sub CloseForm(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Me.Close()
    End Sub

    Private Sub OpenLink(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click

        ' An empty HelpFile path opens nothing; otherwise Process.Start gives the path to the
        ' shell, which opens it with the program associated with it.
        If Not AppState.HelpFile.Length = 0 Then

            System.Diagnostics.Process.Start(AppState.HelpFile)

        End If

    End Sub

End Class
