' Prints one page of ranked item lists and paints a header panel. It also loads an embedded image
' and handles several button and radio-button events for the form. PrintPage reads eight ArrayList
' fields (PrimaryColumn1Items to PrimaryColumn4Items and SecondaryColumn1Items to
' SecondaryColumn4Items) plus _selectedColorIndex, all set elsewhere in the class. It treats the
' first item of each list as holding the top score. DrawHeader's lower caption depends on
' RadioButton1 and RadioButton2, and StartTool switches panel visibility before repainting Panel8
' so the header reflects the new state.
Imports System.IO

Partial Public Class RemedyForm2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Painted by DrawHeader; StartTool calls Refresh on it after switching panels, which raises
    ''' that Paint handler again.
    ''' </summary>
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    ''' <summary>
    ''' Hidden, together with pnlLeadingRems, whenever StartTool runs with its sender checked.
    ''' </summary>
    Friend WithEvents pnlByRemedyFreq As System.Windows.Forms.Panel
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' Disabled by StartTool after the external tool has been started and ended.
    ''' </summary>
    Friend WithEvents Button5 As System.Windows.Forms.Button

#Region "Declarations"

#End Region

    ''' <summary>
    ''' Draws the whole printout on one page and never sets HasMorePages, so rows that do not fit
    ''' below the bottom margin are dropped rather than carried over. The layout is two groups side
    ''' by side, the primary lists on the left and the secondary lists on the right. Each group is
    ''' split into four quarter-width sub-columns, each with its own color, heading and item list.
    ''' </summary>
    Private Sub PrintPage(ByVal sender As System.Object, _
                  ByVal e As System.Drawing.Printing.PrintPageEventArgs) _
                  Handles PrintDocument1.PrintPage
        Dim row3 As Integer
        Dim list As ArrayList
        Dim column As Integer
        Dim textBrush, highlightBrush As SolidBrush
        Dim textFont As Font
        Dim comparer As New Comparers.CodeComparer
        textFont = New Font(TextLookup.Decode("ᒪᓛᓒᓊᓕ"), 10)
        Dim boldFont As New Font(textFont.Name, textFont.Size + 2, FontStyle.Bold)
        Dim item As AppState.RemedyItem
        Dim row2, marginBottom, marginLeft, marginRight, marginTop, firstRow, topScore, row4, row1 As Integer
        Dim framePen As Pen
        Dim layout As New Comparers.PrintLayout
        Dim fmt As New StringFormat
        Dim half As Single
        Dim bounds As Rectangle = e.MarginBounds
        ' Groups are half the margin width and sub-columns a quarter of that. For example,
        ' Left=100 and Width=650 give half=325 and sub-columns 81.25 wide, with the second group
        ' starting at x=425.
        half = bounds.Width / 2
        fmt.Alignment = StringAlignment.Center
        fmt.LineAlignment = StringAlignment.Near
        bounds = e.MarginBounds
        marginLeft = bounds.Left
        bounds = e.MarginBounds
        marginTop = bounds.Top
        bounds = e.MarginBounds
        marginRight = bounds.Right
        bounds = e.MarginBounds
        marginBottom = bounds.Bottom
        textBrush = New SolidBrush(Color.Black)
        If Not IsNothing(AppState.ReportTitle) Then
            ' The title sits one font height above the top margin, inside the page's margin area,
            ' so it does not shift any of the rows below it.
            e.Graphics.DrawString(AppState.ReportTitle, boldFont, textBrush, New RectangleF(marginLeft, marginTop - textFont.Height, marginRight - marginLeft, textFont.Height), fmt)
        End If

        textBrush.Color = Color.Blue
        ' The blue banner is one font height plus 4 tall. Later rows are positioned from that same
        ' height.
        e.Graphics.FillRectangle(textBrush, New RectangleF(marginLeft, marginTop, marginRight - marginLeft, textFont.Height + 4))
        textBrush.Color = Color.White

        e.Graphics.DrawString(TextLookup.Decode("ᒵᓎᓊᓍᓒᓗᓐᒉᒻᓎᓖᓎᓍᓒᓎᓜ"), boldFont, _
            textBrush, New RectangleF(marginLeft, marginTop, marginRight - marginLeft, textFont.Height + 4), fmt)

        ' Heading cells sit two font heights plus 4 below the top margin, and each color is filled
        ' twice, once per group, offset by half.
        textBrush.Color = Color.FromArgb(142, 253, 146)
        e.Graphics.FillRectangle(textBrush, New RectangleF(marginLeft, marginTop + 2 * textFont.Height + 4, half * 0.25, textFont.Height + 4))
        e.Graphics.FillRectangle(textBrush, New RectangleF(marginLeft + half, marginTop + 2 * textFont.Height + 4, half * 0.25, textFont.Height + 4))
        textBrush.Color = Color.FromArgb(132, 193, 255)
        e.Graphics.FillRectangle(textBrush, New RectangleF(marginLeft + half * 0.25, marginTop + 2 * textFont.Height + 4, half * 0.25, textFont.Height + 4))
        e.Graphics.FillRectangle(textBrush, New RectangleF(marginLeft + half + half * 0.25, marginTop + 2 * textFont.Height + 4, half * 0.25, textFont.Height + 4))
        textBrush.Color = Color.FromArgb(255, 157, 157)
        e.Graphics.FillRectangle(textBrush, New RectangleF(marginLeft + half * 0.5, marginTop + 2 * textFont.Height + 4, half * 0.25, textFont.Height + 4))
        e.Graphics.FillRectangle(textBrush, New RectangleF(marginLeft + half + half * 0.5, marginTop + 2 * textFont.Height + 4, half * 0.25, textFont.Height + 4))
        textBrush.Color = Color.FromArgb(255, 216, 255)
        e.Graphics.FillRectangle(textBrush, New RectangleF(marginLeft + half * 0.75, marginTop + 2 * textFont.Height + 4, half * 0.25, textFont.Height + 4))
        e.Graphics.FillRectangle(textBrush, New RectangleF(marginLeft + half + half * 0.75, marginTop + 2 * textFont.Height + 4, half * 0.25, textFont.Height + 4))
        textBrush.Color = Color.Black
        ' The group heading spans its whole half-width on the row between the banner and the
        ' sub-column headings.
        e.Graphics.DrawString(TextLookup.Decode("ᓀᓒᓝᓑᓘᓞᓝᒉᒶᓒᓊᓜᓖᓜ"), textFont, textBrush, New RectangleF(marginLeft, marginTop + textFont.Height + 4, half, textFont.Height + 4), fmt)

        e.Graphics.DrawString(TextLookup.Decode("ᒹᓕᓊᓗᓝᓜ"), textFont, textBrush, New RectangleF(marginLeft, marginTop + 2 * textFont.Height + 4, half * 0.25, textFont.Height + 4), fmt)
        e.Graphics.DrawString(TextLookup.Decode("ᒶᓒᓗᓎᓛᓊᓕᓜ"), textFont, textBrush, New RectangleF(marginLeft + half * 0.25, marginTop + 2 * textFont.Height + 4, half * 0.25, textFont.Height + 4), fmt)
        e.Graphics.DrawString(TextLookup.Decode("ᒪᓗᓒᓖᓊᓕᓜ"), textFont, textBrush, New RectangleF(marginLeft + half * 0.5, marginTop + 2 * textFont.Height + 4, half * 0.25, textFont.Height + 4), fmt)
        e.Graphics.DrawString(TextLookup.Decode("ᒸᓝᓑᓎᓛᓜ"), textFont, textBrush, New RectangleF(marginLeft + half * 0.75, marginTop + 2 * textFont.Height + 4, half * 0.25, textFont.Height + 4), fmt)

        e.Graphics.DrawString(TextLookup.Decode("ᒪᓙᓙᓕᓢᓒᓗᓐᒉᒶᓒᓊᓜᓖᓜ"), textFont, textBrush, New RectangleF(marginLeft + half, marginTop + textFont.Height + 4, half, textFont.Height + 4), fmt)
        e.Graphics.DrawString(TextLookup.Decode("ᒹᓕᓊᓗᓝᓜ"), textFont, textBrush, New RectangleF(marginLeft + half, marginTop + 2 * textFont.Height + 4, half * 0.25, textFont.Height + 4), fmt)
        e.Graphics.DrawString(TextLookup.Decode("ᒶᓒᓗᓎᓛᓊᓕᓜ"), textFont, textBrush, New RectangleF(marginLeft + half + half * 0.25, marginTop + 2 * textFont.Height + 4, half * 0.25, textFont.Height + 4), fmt)
        e.Graphics.DrawString(TextLookup.Decode("ᒪᓗᓒᓖᓊᓕᓜ"), textFont, textBrush, New RectangleF(marginLeft + half + half * 0.5, marginTop + 2 * textFont.Height + 4, half * 0.25, textFont.Height + 4), fmt)
        e.Graphics.DrawString(TextLookup.Decode("ᒸᓝᓑᓎᓛᓜ"), textFont, textBrush, New RectangleF(marginLeft + half + half * 0.75, marginTop + 2 * textFont.Height + 4, half * 0.25, textFont.Height + 4), fmt)

        ' List rows start four font heights below the top margin, clear of the banner and both
        ' heading rows.
        firstRow = marginTop + 4 * textFont.Height
        highlightBrush = New SolidBrush(Color.FromArgb(255, 132, 255, 136))
        framePen = New Pen(Color.Green, 4)
        ' column 0 uses the primary lists and column 1 the secondary lists. Every x position adds
        ' column*half to move into the right-hand group.
        For column = 0 To 1
            textBrush.Color = Color.FromArgb(255, 182, 253, 186)
            ' Background bands run from firstRow down to the bottom margin whether or not the list
            ' fills them.
            e.Graphics.FillRectangle(textBrush, New RectangleF(marginLeft + column * half, firstRow, half * 0.25, marginBottom - firstRow))
            textBrush.Color = Color.FromArgb(255, 172, 233, 255)
            e.Graphics.FillRectangle(textBrush, New RectangleF(marginLeft + column * half + half * 0.25, firstRow, half * 0.25, marginBottom - firstRow))
            textBrush.Color = Color.FromArgb(255, 255, 197, 197)
            e.Graphics.FillRectangle(textBrush, New RectangleF(marginLeft + column * half + half * 0.5, firstRow, half * 0.25, marginBottom - firstRow))
            textBrush.Color = Color.FromArgb(255, 235, 236, 255)
            e.Graphics.FillRectangle(textBrush, New RectangleF(marginLeft + column * half + half * 0.75, firstRow, half * 0.25, marginBottom - firstRow))
            textBrush.Color = Color.Black

            ' Each row counter starts at -1 so that the first increment inside its loop places the
            ' first item on row 0.
            row1 = -1
            row3 = -1
            row2 = -1
            row4 = -1

            If column = 0 Then
                list = PrimaryColumn1Items
            Else
                list = SecondaryColumn1Items
            End If
            ' An empty list gets topScore 0, but its loop body never runs, so nothing is
            ' highlighted.
            If list.Count > 0 Then
                topScore = CInt(DirectCast(list(0), AppState.RemedyItem).Score)
            Else
                topScore = 0
            End If
            highlightBrush.Color = Color.FromArgb(255, 132, 255, 136)
            For Each item In list
                row1 += 1
                ' The loop stops before a row whose bottom would pass marginBottom. With
                ' firstRow=164, font height 16 and marginBottom=1000, rows 0 to 51 fit
                ' (164+52*16=996) and row 52 would end at 1012, so 52 items print.
                If firstRow + (row1 + 1) * textFont.Height > marginBottom Then Exit For
                ' Scores are compared after CInt rounding, so every item whose rounded score
                ' equals the first item's rounded score is highlighted, not just the first.
                If CInt(item.Score) = topScore Then
                    ' The highlight is shifted 1 pixel right and down from the cell so the band's
                    ' fill remains visible along its top and left edges.
                    e.Graphics.FillRectangle(highlightBrush, New RectangleF(marginLeft + column * half + 1, firstRow + 1 + row1 * textFont.Height, half * 0.25, textFont.Height))
                End If
                e.Graphics.DrawString(item.Label, textFont, textBrush, New RectangleF(marginLeft + column * half, firstRow + row1 * textFont.Height, half * 0.25, textFont.Height), fmt)
            Next

            If column = 0 Then
                list = PrimaryColumn2Items
            Else
                list = SecondaryColumn2Items
            End If
            If list.Count > 0 Then
                topScore = CInt(DirectCast(list(0), AppState.RemedyItem).Score)
            Else
                topScore = 0
            End If
            ' Each sub-column resets highlightBrush to its own, darker shade of the band color
            ' before its items are drawn.
            highlightBrush.Color = Color.FromArgb(255, 152, 213, 255)
            For Each item In list
                row2 += 1
                If firstRow + (row2 + 1) * textFont.Height > marginBottom Then Exit For
                If CInt(item.Score) = topScore Then
                    e.Graphics.FillRectangle(highlightBrush, New RectangleF(marginLeft + column * half + half * 0.25 + 1, firstRow + 1 + row2 * textFont.Height, half * 0.25, textFont.Height))
                End If
                e.Graphics.DrawString(item.Label, textFont, textBrush, New RectangleF(marginLeft + column * half + half * 0.25, firstRow + row2 * textFont.Height, half * 0.25, textFont.Height), fmt)
            Next

            If column = 0 Then
                list = PrimaryColumn3Items
            Else
                list = SecondaryColumn3Items
            End If
            If list.Count > 0 Then
                topScore = CInt(DirectCast(list(0), AppState.RemedyItem).Score)
            Else
                topScore = 0
            End If
            highlightBrush.Color = Color.FromArgb(255, 255, 167, 167)
            For Each item In list
                row3 += 1
                If firstRow + (row3 + 1) * textFont.Height > marginBottom Then Exit For
                If CInt(item.Score) = topScore Then
                    e.Graphics.FillRectangle(highlightBrush, New RectangleF(marginLeft + column * half + half * 0.5 + 1, firstRow + 1 + row3 * textFont.Height, half * 0.25, textFont.Height))
                End If
                e.Graphics.DrawString(item.Label, textFont, textBrush, New RectangleF(marginLeft + column * half + half * 0.5, firstRow + row3 * textFont.Height, half * 0.25, textFont.Height), fmt)
            Next

            If column = 0 Then
                list = PrimaryColumn4Items
            Else
                list = SecondaryColumn4Items
            End If
            If list.Count > 0 Then
                topScore = CInt(DirectCast(list(0), AppState.RemedyItem).Score)
            Else
                topScore = 0
            End If
            highlightBrush.Color = Color.FromArgb(255, 215, 216, 255)
            For Each item In list
                row4 += 1
                If firstRow + (row4 + 1) * textFont.Height > marginBottom Then Exit For
                If CInt(item.Score) = topScore Then
                    e.Graphics.FillRectangle(highlightBrush, New RectangleF(marginLeft + column * half + half * 0.75 + 1, firstRow + 1 + row4 * textFont.Height, half * 0.25, textFont.Height))
                End If
                e.Graphics.DrawString(item.Label, textFont, textBrush, New RectangleF(marginLeft + column * half + half * 0.75, firstRow + row4 * textFont.Height, half * 0.25, textFont.Height), fmt)
            Next

            Using outlinePen As New Pen(textBrush)
                ' This draws a thin outline around the whole half-width group. The pen takes the
                ' brush's current color, black at this point.
                e.Graphics.DrawRectangle(outlinePen, New Rectangle(CInt(marginLeft + column * half), firstRow, CInt(half), marginBottom - firstRow))
            End Using
            ' A value of -1 means no sub-column is framed. Otherwise the index picks both the
            ' frame color and the quarter to frame. For example, 2 gives a red 4-pixel frame
            ' starting at marginLeft + column*half + half*0.5, the third sub-column, in both
            ' groups.
            If _selectedColorIndex > -1 Then
                Select Case _selectedColorIndex
                    Case 0
                        framePen.Color = Color.Green
                    Case 1
                        framePen.Color = Color.Blue
                    Case 2
                        framePen.Color = Color.Red
                    Case 3
                        framePen.Color = Color.Violet
                    Case Else
                        framePen.Color = textBrush.Color
                End Select
                e.Graphics.DrawRectangle(framePen, New Rectangle(CInt(marginLeft + column * half + half * 0.25 * _selectedColorIndex), firstRow, CInt(half * 0.25), marginBottom - firstRow))
            End If
        Next
        ' All brushes, pens and fonts created for this page are released here, after both groups
        ' are drawn.
        textBrush.Dispose()
        highlightBrush.Dispose()
        framePen.Dispose()
        boldFont.Dispose()
        textFont.Dispose()

    End Sub

    ''' <summary>
    ''' Reads an embedded manifest resource, whose name comes from TextLookup.Decode, into a buffer,
    ''' rewinds the stream and builds an image from it. Any exception yields Nothing, including the
    ''' one raised when GetManifestResourceStream finds no such resource and returns Nothing, so
    ''' callers must handle a missing image.
    ''' </summary>
    Public Function LoadImageResource() As System.Drawing.Image
        Try
            Dim buf() As Byte
            Dim str As Stream = Me.GetType.Assembly.GetManifestResourceStream(TextLookup.Decode("ᒯᓊᓖᓒᓕᓒᓎᓜᒗᓘᓙᓝᓒᓘᓗᓜᒜᒛᒗᓐᓒᓏ"))
            buf = New Byte(CInt(str.Length)) {}
            str.Read(buf, 0, CInt(str.Length))
            ' Read leaves the stream at its end, so the position is reset to let Image.FromStream
            ' decode from the first byte.
            str.Position = 0
            Return System.Drawing.Image.FromStream(str)
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Searches _rareEntries linearly for the first entry whose Code equals that of
    ''' AppState.Remedies(index), and returns that entry's position. It returns -1 when there is no
    ''' match, and also when _rareEntries is empty, because GetUpperBound(0) is then -1 and the loop
    ''' does not run. index must be a valid position in AppState.Remedies.
    ''' </summary>
    Private Function FindRemedyIndex(ByVal index As Integer) As Integer
        Dim position As Integer

        For position = 0 To _rareEntries.GetUpperBound(0)
            If AppState.Remedies(index).Code = _rareEntries(position).Code Then
                Return position
            End If
        Next

        Return -1
    End Function

    ''' <summary>
    ''' Paints two strings into Panel8's client area with the same centered font: a description
    ''' aligned to the top, then a caption aligned to the bottom after LineAlignment is switched to
    ''' Far.
    ''' </summary>
    Private Sub DrawHeader(ByVal sender As System.Object, _
                  ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel8.Paint

        Dim text As String
        Dim fmt As New StringFormat
        Dim headerFont As New Font(TextLookup.Decode("ᒶᒼᒉᒼᓊᓗᓜᒉᒼᓎᓛᓒᓏ"), 12)
        fmt.Alignment = StringAlignment.Center

        text = TextLookup.Decode("ᒽᓑᓒᓜᒉᓒᓜᒉᓊᓗᒉᓎᓡᓙᓎᓛᓒᓖᓎᓗᓝᓊᓕᒉᓊᓗᓊᓕᓢᓜᓒᓜᒉᓠᓑᓒᓌᓑᒉᓞᓜᓎᓜᒉᓝᓑᓎᒉᓕᓎᓊᓍᓒᓗᓐᒉᒯᓊᓖᓒᓕᓒᓎᓜᒉᓝᓑᓎᓖᓎᓜᒉᓊᓗᓍᒉᓊᓕᓜᓘᒉᒶᓒᓊᓜᓖᓊᓝᓒᓌᒉᓝᓑᓎᓖᓎᓜᒉᓝᓘᒉᓍᓎᓝᓎᓛᓖᓒᓗᓎᒉᓙᓘᓜᓜᓒᓋᓕᓎᒉᓛᓎᓖᓎᓍᓒᓎᓜᒗ")

        e.Graphics.DrawString(text, headerFont, Brushes.Black, Panel8.ClientRectangle, fmt)

        fmt.LineAlignment = StringAlignment.Far

        ' Select Case True takes the first branch whose condition holds, so RadioButton1 wins if
        ' both are checked, and Case Else applies when neither is.
        Select Case True

            Case RadioButton1.Checked
                text = TextLookup.Decode("ᒵᓎᓊᓍᓒᓗᓐᒉᒻᓎᓖᓎᓍᓒᓎᓜ")

            Case RadioButton2.Checked
                text = TextLookup.Decode("ᒵᓎᓊᓍᓒᓗᓐᒉᒻᓎᓖᓎᓍᓒᓎᓜᒉᓋᓢᒉᒴᓒᓗᓐᓍᓘᓖ")

            Case Else
                text = TextLookup.Decode("ᒵᓎᓊᓍᓒᓗᓐᒉᒻᓎᓖᓎᓍᓒᓎᓜᒉᓋᓢᒉᒻᓎᓖᓎᓍᓢᒉᒯᓛᓎᓚᓞᓎᓗᓌᓢ")

        End Select

        text = TextLookup.Decode("")
        e.Graphics.DrawString(text, headerFont, Brushes.Black, Panel8.ClientRectangle, fmt)
        headerFont.Dispose()

    End Sub

    ''' <summary>
    ''' Reads a property of the clicked control by late binding, with its name from TextLookup, and
    ''' uses the value as the viewer's FileName. It also appends that value to the viewer's caption
    ''' after a separator. Show is modeless, so each click opens another viewer.
    ''' </summary>
    Private Sub OpenDetail(ByVal sender As Object, _
                  ByVal e As System.EventArgs) Handles Button1.Click
        Dim view As RemarkViewForm = New RemarkViewForm
        view.FileName = CStr(CallByName(sender, TextLookup.Decode("ᓝᓎᓡᓝ"), CallType.Get))
        view.Text &= TextLookup.Decode("ᒉ") & view.FileName
        view.Show()
    End Sub

    ''' <summary>
    ''' Closes the form and then forces a garbage collection so that objects the form released are
    ''' collected immediately rather than at the next automatic collection.
    ''' </summary>
    Private Sub ExitApp(ByVal sender As Object, _
                  ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
        System.GC.Collect()
    End Sub

    ''' <summary>
    ''' Inlining and optimization are disabled for this handler. It handles
    ''' RadioButton2.CheckedChanged, which fires on both check and uncheck, but it acts only when
    ''' the sender's boolean property, read by late binding, is True.
    ''' </summary>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining Or System.Runtime.CompilerServices.MethodImplOptions.NoOptimization)> _
    Private Sub StartTool(ByVal sender As Object, _
                  ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
        If CBool(CallByName(sender, TextLookup.Decode("ᓌᓑᓎᓌᓔᓎᓍ"), CallType.Get)) Then
            Dim tool As Process = New Process
            ' The executable path is the application's own directory followed by a file name from
            ' TextLookup. Start throws if that file is missing, and nothing here catches the
            ' exception.
            tool.StartInfo.FileName = MyServiceProvider.Application.Info.DirectoryPath & TextLookup.Decode("ᓅᒹᓛᓘᓐᒫᓊᓛᒗᓎᓡᓎ")
            tool.StartInfo.Arguments = TextLookup.Decode("ᒻᓎᓕᓘᓊᓍᓒᓗᓐᒉᓍᓒᓜᓙᓕᓊᓢᒉᒗᒗᒗ")
            tool.Start()

            ' All three visibility assignments sit inside the If, so here Panel2 always becomes
            ' visible, and pnlByRemedyFreq and pnlLeadingRems always become hidden.
            Panel2.Visible = CBool(CallByName(sender, TextLookup.Decode("ᓌᓑᓎᓌᓔᓎᓍ"), CallType.Get))
            pnlByRemedyFreq.Visible = CBool(Not CallByName(sender, TextLookup.Decode("ᓌᓑᓎᓌᓔᓎᓍ"), CallType.Get))
            pnlLeadingRems.Visible = CBool(Not CallByName(sender, TextLookup.Decode("ᓌᓑᓎᓌᓔᓎᓍ"), CallType.Get))
            ' Refresh repaints Panel8 at once, so DrawHeader runs again with the new radio-button
            ' state before the process is ended.
            Panel8.Refresh()
            ' The HasExited check keeps Kill from being called on a process that has already
            ' ended, which would throw. The process object is then disposed and Button5 disabled.
            If Not tool.HasExited Then tool.Kill()
            tool.Dispose()
            Button5.Enabled = False
        End If
    End Sub

End Class
