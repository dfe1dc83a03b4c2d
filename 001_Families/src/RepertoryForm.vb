' Shows two lists taken from shared AppState arrays, one of states and one of families, and fills
' a third list with the remedies that match whichever of them is selected. Load reads a
' colon-separated translation table and an INI file in the startup folder for language, font and
' gradient settings. It then fills the lists and selects their first entries. Either selection
' handler rebuilds _familyId and _stateId and starts tmrAnim, whose ticks move two arrows down the
' form and, once they pass lstRemedy, filter aSRemedy through MatchesSelection. Mouse-up handlers
' set the texts that the Paint handlers of the info boxes and tooltip draw, a Timer1-driven panel
' edits the list font that is saved on close, and printing and copying share one BitBlt capture
' held in _formBitmap.
Option Explicit On
Imports System.Drawing.Printing

Friend Class RepertoryForm

    ''' <summary>
    ''' Ansi marshalling passes the strings as ANSI. lpReturnedString must be a pre-filled String
    ''' buffer that the API writes into, and the return value is the number of characters copied
    ''' without the terminating null, which ReadIniString and ReadIniInt use to cut the buffer.
    ''' </summary>
    Public Declare Ansi Function GetPrivateProfileStringA Lib "kernel32" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer

    ''' <summary>
    ''' Writes one key under a section of the INI file; SaveFontPreferences is its only caller in
    ''' this class.
    ''' </summary>
    Public Declare Ansi Function WritePrivateProfileStringA Lib "kernel32" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer

    ''' <summary>
    ''' Copies a block of pixels from one device context to another; CaptureFormBitmap calls it with
    ''' the SRCCOPY raster code.
    ''' </summary>
    Private Declare Function BitBlt Lib "gdi32" (ByVal hDestDC As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hSrcDC As IntPtr, ByVal xSrc As Integer, ByVal ySrc As Integer, ByVal dwRop As Integer) As Integer

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Holds one font setting in the shape LoadFontPreferences reads and SaveFontPreferences
    ''' writes; the same value styles all three lists and the ssFont0 preview.
    ''' </summary>
    Public Structure FontPreferences
        Friend FontFamily As String
        Friend FontSize As Single
        Friend Bold As Boolean
        Friend Italic As Boolean
        Friend Underline As Boolean
        Friend FontColor As Color
    End Structure

    ''' <summary>
    ''' The steps run in a fixed order. The translation table and language index must be in place
    ''' before TranslateControls or any TranslateText call, and the lists must be filled before
    ''' their first entries are selected to start the first animation. The wait cursor set first is
    ''' restored at the end.
    ''' </summary>
    Private Sub RepertoryForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        'Load the translation file
        LoadDataFile()
        ' The default 1 is used when the key is missing. TranslateText later reads table column
        ' _languageIndex - 1, so 1 selects column 0.
        _languageIndex = ReadIniInt("ᒼᓎᓝᓝᓒᓗᓐᓜ", "ᒵᓊᓗᓐᓞᓊᓐᓎ", 1)
        'we force it to be at least 1
        If _languageIndex = 0 Then _languageIndex = 1
        If _languageIndex = 2 Then _saveGraphicName = "ᒰᓎᓛᓖᓊᓗᒉᒼᓎᓗᓜᓊᓝᓒᓘᓗ"
        'translate form
        TranslateControls(Me)

        Dim index As Integer

        ' TranslateControls walks only Controls collections, so this bar item's text is translated
        ' here directly by fetching the item by name.
        Dim preferencesItem As DevComponents.DotNetBar.ButtonItem = CType(Me.DotNetBarManager1.GetItem("ᒫᓞᓝᓝᓘᓗᒲᓝᓎᓖᒚ"), DevComponents.DotNetBar.ButtonItem)
        preferencesItem.Text = TranslateText("ᒹᓛᓎᓏᓎᓛᓎᓗᓌᓎᓜ")
        'load the font preferences
        LoadFontPreferences("ᒲᓗᓜᓒᓐᓑᓝᓜ", _fontPreferences)
        'initialize the colors for the panel background
        LoadGradientColors()
        'hide the preferences panel
        pnlPref.Height = 0
        ' The panel starts collapsed and in front of the other controls, so when Timer1 later
        ' grows it, it overlays the lists instead of sliding behind them.
        pnlPref.BringToFront()
        Me.DotNetBarManager1.Bars.Item("ᓋᓊᓛᒛ").DockOffset = 160

        Dim familyComparer As Comparers.CodeComparer
        Dim stateComparer As Comparers.NameComparer
        Dim found As Integer
        ' Nothing converts to FontStyle.Regular (0). Each flag is a separate bit added at most
        ' once, so + gives the same result as Or; for example Bold (1) plus Underline (4) gives 5.
        Dim style As Drawing.FontStyle = Nothing
        If _fontPreferences.Bold Then style = style + FontStyle.Bold
        If _fontPreferences.Italic Then style = style + FontStyle.Italic
        If _fontPreferences.Underline Then style = style + FontStyle.Underline

        ' All three lists share the preference font and colour, and only the background tint
        ' differs per list.
        lstState.Font = New Font(_fontPreferences.FontFamily, _fontPreferences.FontSize, style)
        lstState.BackColor = System.Drawing.ColorTranslator.FromOle(RGB(235, 235, 255))
        lstState.ForeColor = _fontPreferences.FontColor
        lstfamily.Font = New Font(_fontPreferences.FontFamily, _fontPreferences.FontSize, style)
        lstfamily.BackColor = System.Drawing.ColorTranslator.FromOle(RGB(255, 255, 235))
        lstfamily.ForeColor = _fontPreferences.FontColor
        lstRemedy.Font = New Font(_fontPreferences.FontFamily, _fontPreferences.FontSize, style)
        lstRemedy.BackColor = System.Drawing.ColorTranslator.FromOle(RGB(255, 235, 235))
        lstRemedy.ForeColor = _fontPreferences.FontColor
        ' The states are taken in reverse of EntryComparer order. Every Array.BinarySearch below
        ' requires aSMiasm to be sorted for NameComparer and aSFamily for CodeComparer; an unsorted array
        ' can report a present entry as missing.
        Array.Sort(AppState.aSMiasmResults, New Comparers.EntryComparer)
        ' Reversing after the sort leaves the results in descending EntryComparer order, which
        ' becomes the order the states are added to lstState.
        Array.Reverse(AppState.aSMiasmResults)
        stateComparer = New Comparers.NameComparer
        For index = 0 To AppState.aSMiasmResults.GetUpperBound(0) 'start with the state
            ' Entries without aLinkWord are skipped. A state is listed only if it also exists in aSMiasm.
            If Not IsNothing(AppState.aSMiasmResults(index).aLinkWord) Then 'make sure the key is filled in
                'this state entry
                found = Array.BinarySearch(AppState.aSMiasm, AppState.aSMiasmResults(index).Word, stateComparer)
                ' BinarySearch returns a negative number when the word is absent, so only
                ' non-negative results count as found.
                If found > -1 Then
                    lstState.Items.Add(AppState.aSMiasmResults(index).Word)
                End If
            End If
        Next index
        'lets add the families
        familyComparer = New Comparers.CodeComparer
        ' Family results are read in their stored order; unlike the states they are not sorted
        ' here.
        For index = 0 To AppState.aSFamilyResults.GetUpperBound(0)
            If Not IsNothing(AppState.aSFamilyResults(index).aLinkWord) Then 'make sure the key is filled in
                found = Array.BinarySearch(AppState.aSFamily, AppState.aSFamilyResults(index).Word, familyComparer)
                If found > -1 Then
                    ' A family is listed only when its aSFamily entry exists and its Sankarans flag is set.
                    If AppState.aSFamily(found).Sankarans Then
                        lstfamily.Items.Add(AppState.aSFamilyResults(index).Word)
                    End If
                End If
            End If
        Next index
        ' Choosing the first family and calling the handler directly sets _familyId and restarts
        ' the arrow animation from offset 0 before the form appears.
        If lstfamily.Items.Count > 0 Then
            lstfamily.SelectedIndex = 0
            lstfamily_SelectedIndexChanged(lstfamily, New System.EventArgs)
        End If
        ' The state handler recomputes both ids from the current selections of both lists, so
        ' after this call the first family and the first state are both in effect.
        If lstState.Items.Count > 0 Then
            lstState.SelectedIndex = 0
            lstState_SelectedIndexChanged(lstState, New System.EventArgs)
        End If
        Try
            With pnlPref
                ' Top uses the same formula as pnlPref_MouseUp, so opening and closing the panel
                ' start from the same line. The panel sits 5 pixels in from the form's right edge.
                .Left = Me.Width - .Width - 5
                .Top = Me.ClientSize.Height - Me.DotNetBarManager1.Bars(0).Top - 20
                .Height = 0
            End With
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        ' The caption is a fixed literal, with AppState.sFilename appended when that is non-empty.
        If Not AppState.sFilename.Length = 0 Then Me.Text = "ᒯᓊᓖᓒᓕᓒᓎᓜᒉᒖᒉᒼᓊᓗᓔᓊᓛᓊᓗᒉᒼᓢᓜᓝᓎᓖᒣᒉ" & AppState.sFilename Else Me.Text = "ᒯᓊᓖᓒᓕᓒᓎᓜᒉᒖᒉᒼᓊᓗᓔᓊᓛᓊᓗᒉᒼᓢᓜᓝᓎᓖ"
        ' A caller can set _initialState before the form loads. The first list entry equal to it,
        ' ignoring case, becomes the only selected state, and the selection change lets the state
        ' handler recompute the ids for it.
        If _initialState.Length > 0 Then
            lstState.SelectedItems.Clear()
            For index = 0 To lstState.Items.Count - 1
                If String.Compare(_initialState, lstState.Items.Item(index).ToString, True) = 0 Then
                    lstState.SelectedItems.Add(lstState.Items.Item(index))
                    Exit For
                End If
            Next
        End If
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Moving over the bare form hides the remedy tooltip that lstRemedy_MouseUp opened.
    ''' </summary>
    Private Sub RepertoryForm_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        picTooltip1.Visible = False
    End Sub

    ''' <summary>
    ''' Draws three translated headers centred over the lists: the state and family headers at the
    ''' top edge and the remedy header just above lstRemedy. While tmrAnim runs it also draws two 20
    ''' by 29 arrow boxes at _animTop. One leaves the right edge of lstState and moves right by
    ''' _animOffset, and the other leaves the left edge of lstfamily and moves left by the same
    ''' amount.
    ''' </summary>
    Private Sub RepertoryForm_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Dim lineIndex As Short
        Dim headerFont As System.Drawing.Font
        Dim headerFormat As New System.Drawing.StringFormat
        headerFont = New System.Drawing.Font("ᒽᓊᓑᓘᓖᓊ", 9)
        headerFormat.Alignment = StringAlignment.Center
        headerFormat.LineAlignment = StringAlignment.Center
        Dim caption As String = TranslateText("ᒶᓒᓊᓜᓖᓊᓝᓒᓌ")
        Dim arrowX As Short
        Dim headerBounds As RectangleF = New RectangleF(lstState.Left, 0, lstState.Width, headerFont.Height)
        e.Graphics.DrawString(caption, headerFont, _textBrush, headerBounds, headerFormat)
        caption = TranslateText("ᒯᓊᓖᓒᓕᓢᒽᓑᓎᓖᓎᓜ")
        headerBounds = New RectangleF(lstfamily.Left, 0, lstfamily.Width, headerFont.Height)
        e.Graphics.DrawString(caption, headerFont, _textBrush, headerBounds, headerFormat)
        caption = TranslateText("ᒶᓊᓝᓌᓑᓎᓜ")
        headerBounds = New RectangleF(lstRemedy.Left, lstRemedy.Top - headerFont.Height, lstRemedy.Width, headerFont.Height)
        e.Graphics.DrawString(caption, headerFont, _textBrush, headerBounds, headerFormat)
        If tmrAnim.Enabled Then
            'arrow moving from the state list
            arrowX = lstState.Left + lstState.Width
            Dim arrowPen As New Pen(Color.DarkMagenta)
            e.Graphics.DrawRectangle(arrowPen, _animOffset + arrowX, _animTop, 20, 29)
            For lineIndex = 0 To 6
                e.Graphics.DrawLine(arrowPen, _animOffset + arrowX + 4, _animTop + 5 + lineIndex * 3, _animOffset + arrowX + 12, _animTop + 5 + lineIndex * 3)
            Next
            'arrow moving from the family list
            arrowX = lstfamily.Left
            e.Graphics.DrawRectangle(arrowPen, -_animOffset + arrowX, _animTop, 20, 29)
            For lineIndex = 0 To 6
                e.Graphics.DrawLine(arrowPen, -_animOffset + arrowX - 5, _animTop + 5 + lineIndex * 3, -_animOffset + arrowX - 17, _animTop + 5 + lineIndex * 3)
            Next
            arrowPen.Dispose()
        End If
        ' The font and format are created on every paint and released here.
        If Not IsNothing(headerFormat) Then headerFormat.Dispose()
        If Not IsNothing(headerFont) Then headerFont.Dispose()
    End Sub

    ''' <summary>
    ''' Restarts the arrow animation and empties lstRemedy, which tmrAnim_Tick refills once the
    ''' arrows reach it. Both ids are reset to -1 and rebuilt from whatever is selected in both
    ''' lists, so this handler and lstState_SelectedIndexChanged give the same result. Any exception
    ''' is swallowed, leaving the ids as far as they got.
    ''' </summary>
    Private Sub lstfamily_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstfamily.SelectedIndexChanged
        Try
            tmrAnim.Enabled = True
            _animOffset = 0 : _animTop = lstState.Top
            lstRemedy.Items.Clear()
            'clear the current item selection
            _familyId = -1 : _stateId = -1
            'lets process the family selection being displayed in the listbox
            If lstfamily.SelectedIndex > -1 Then
                'lets find its index so we can get the correct connections to
                'state and remedy.
                Dim familyComparer As New Comparers.CodeComparer
                Dim found As Integer
                found = Array.BinarySearch(AppState.aSFamily, lstfamily.SelectedItem, familyComparer)
                If found > -1 Then
                    ' _familyId stays -1 when the selected text is not found in aSFamily.
                    _familyId = AppState.aSFamily(found).FamilyID
                End If
            End If
            If lstState.SelectedIndex > -1 Then
                'lets find its index so we can get the correct connections to
                'state and remedy.
                Dim stateComparer As New Comparers.NameComparer
                Dim found As Integer
                found = Array.BinarySearch(AppState.aSMiasm, lstState.SelectedItem, stateComparer)
                If found > -1 Then
                    ' The state id is the a value of the matched aSMiasm entry; tmrAnim_Tick
                    ' compares it with each remedy's Statetype.
                    _stateId = AppState.aSMiasm(found).a
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Builds the family detail box: _selectedFamily becomes its caption, _familyText the text
    ''' Panel2 paints, and ListBox1 holds the abbreviations of the linked remedies. IndexFromPoint
    ''' gives -1 when the release is not over an item, and then nothing changes.
    ''' </summary>
    Private Sub lstfamily_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstfamily.MouseUp
        Dim itemIndex As Integer
        Try
            itemIndex = lstfamily.IndexFromPoint(e.X, e.Y)
        Catch
            Exit Sub
        End Try
        If itemIndex > -1 Then
            Dim remedyIndex As Integer
            Dim familyComparer As Comparers.CodeComparer
            Dim found As Integer
            Dim familyName As String

            ' sender is late bound here; the item text itself is the value searched for in
            ' aSFamily.
            familyName = sender.Items(itemIndex)
            _selectedFamily = familyName
            familyComparer = New Comparers.CodeComparer
            found = Array.BinarySearch(AppState.aSFamily, familyName, familyComparer)
            ListBox1.Items.Clear()
            If found > -1 Then
                ' A non-empty b overrides the per-language text in FamilyName.
                If AppState.aSFamily(found).b.Length > 0 Then
                    _familyText = AppState.aSFamily(found).b
                Else
                    ' FamilyName holds one text per language, so language index 1 reads element 0.
                    _familyText = AppState.aSFamily(found).FamilyName(_languageIndex - 1)
                End If
                ' This is the same test as the family-only branch of MatchesSelection, but the
                ' results keep aSRemedy order and use raw abbreviations without CapitalizeWord.
                For remedyIndex = 0 To AppState.aSRemedy.GetUpperBound(0)
                    'find a match
                    If AppState.aSRemedy(remedyIndex).FamilyTheme = AppState.aSFamily(found).FamilyID Or AppState.aSRemedy(remedyIndex).d = AppState.aSFamily(found).FamilyID Or AppState.aSRemedy(remedyIndex).e = AppState.aSFamily(found).FamilyID Or AppState.aSRemedy(remedyIndex).f = AppState.aSFamily(found).FamilyID Or AppState.aSRemedy(remedyIndex).g = AppState.aSFamily(found).FamilyID Or AppState.aSRemedy(remedyIndex).h = AppState.aSFamily(found).FamilyID Or AppState.aSRemedy(remedyIndex).i = AppState.aSFamily(found).FamilyID Or AppState.aSRemedy(remedyIndex).j = AppState.aSFamily(found).FamilyID Or AppState.aSRemedy(remedyIndex).k = AppState.aSFamily(found).FamilyID Then
                        ListBox1.Items.Add(AppState.aSRemedy(remedyIndex).Abbrev)
                    End If
                Next
            End If
            ' Showing a hidden box paints it, while a visible one needs Refresh to repaint with
            ' the new family.
            With PicFamilies
                If Not .Visible Then 'If the picturebox is not visible
                    .Visible = True 'Display it
                Else
                    .Refresh() 'Redraw it
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Builds the tooltip text for the clicked remedy: abbreviation, a space, a translated caption,
    ''' a fixed separator literal, then the text chosen below. If the name is not found, _remedyText
    ''' keeps its earlier value and the tooltip still opens with it.
    ''' </summary>
    Private Sub lstRemedy_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstRemedy.MouseUp
        Dim itemIndex As Integer
        Try
            itemIndex = lstRemedy.IndexFromPoint(e.X, e.Y)
        Catch
            Exit Sub
        End Try
        If itemIndex > -1 Then
            Dim found As Integer
            Dim remedyComparer As Comparers.PrintLayout
            Dim remedyName As String
            remedyName = sender.Items(itemIndex)
            remedyComparer = New Comparers.PrintLayout
            ' lstRemedy shows names passed through CapitalizeWord. An entry is found only if
            ' PrintLayout matches those names against aSRemedy, and aSRemedy is sorted for that comparer.
            found = Array.BinarySearch(AppState.aSRemedy, remedyName, remedyComparer)
            If found > -1 Then
                ' Prefers Sensation as the detail text and falls back to b when Sensation is empty.
                If AppState.aSRemedy(found).Sensation.Length > 0 Then
                    _remedyText = AppState.aSRemedy(found).Abbrev & "ᒉ" & TranslateText("ᒿᓒᓝᓊᓕᒉᒼᓎᓗᓜᓊᓝᓒᓘᓗ") & "ᑶᑳᒉᒖᒉᒖᒉᒖᒉᒖᒉᒖᒉᒖᒉᒖᒉᒖᒉᒖᒉᒖᒉᒖᒉᒖᒉᒖᒉᒖᒉᑶᑳ" & AppState.aSRemedy(found).Sensation
                Else
                    _remedyText = AppState.aSRemedy(found).Abbrev & "ᒉ" & TranslateText("ᒿᓒᓝᓊᓕᒉᒼᓎᓗᓜᓊᓝᓒᓘᓗ") & "ᑶᑳᒉᒖᒉᒖᒉᒖᒉᒖᒉᒖᒉᒖᒉᒖᒉᒖᒉᒖᒉᒖᒉᒖᒉᒖᒉᒖᒉᒖᒉᑶᑳ" & AppState.aSRemedy(found).b
                End If
            End If

            With picTooltip1
                If Not .Visible Then 'If the picturebox is not visible
                    .Visible = True 'Display it
                Else
                    .Refresh() 'Redraw it
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Same id rebuild as lstfamily_SelectedIndexChanged. Only the order of clearing lstRemedy and
    ''' resetting the animation differs, which does not change the result.
    ''' </summary>
    Private Sub lstState_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstState.SelectedIndexChanged
        Try
            tmrAnim.Enabled = True
            lstRemedy.Items.Clear()
            _animOffset = 0 : _animTop = lstState.Top
            'clear the current item selection
            _familyId = -1 : _stateId = -1
            'lets process the family selection being displayed in the listbox
            If lstfamily.SelectedIndex > -1 Then
                'lets find its index so we can get the correct connections to
                'state and remedy.
                Dim familyComparer As New Comparers.CodeComparer
                Dim found As Integer
                found = Array.BinarySearch(AppState.aSFamily, lstfamily.SelectedItem, familyComparer)
                If found > -1 Then
                    _familyId = AppState.aSFamily(found).FamilyID
                End If
            End If
            If lstState.SelectedIndex > -1 Then
                'lets find its index so we can get the correct connections to
                'state and remedy.
                Dim stateComparer As New Comparers.NameComparer
                Dim found As Integer
                found = Array.BinarySearch(AppState.aSMiasm, lstState.SelectedItem, stateComparer)
                If found > -1 Then
                    _stateId = AppState.aSMiasm(found).a
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Builds the state detail box the way lstfamily_MouseUp does for families: _selectedState is
    ''' picMiasms' caption, _stateText is the text for Panel1, and ListBox2 holds the remedies whose
    ''' Statetype equals the state's a value. Unlike FamilyName, MiasmName is a single string with
    ''' no per-language choice.
    ''' </summary>
    Private Sub lstState_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstState.MouseUp
        Dim itemIndex As Integer
        Try
            itemIndex = lstState.IndexFromPoint(e.X, e.Y)
        Catch
            Exit Sub
        End Try
        If itemIndex > -1 Then
            Dim remedyIndex As Integer
            Dim stateComparer As Comparers.NameComparer
            Dim found As Integer
            Dim stateName As String
            stateName = sender.Items(itemIndex)
            _selectedState = stateName
            stateComparer = New Comparers.NameComparer
            found = Array.BinarySearch(AppState.aSMiasm, stateName, stateComparer)
            ListBox2.Items.Clear()
            If found > -1 Then
                If AppState.aSMiasm(found).b.Length > 0 Then
                    _stateText = AppState.aSMiasm(found).b
                Else
                    _stateText = AppState.aSMiasm(found).MiasmName
                End If
                For remedyIndex = 0 To AppState.aSRemedy.GetUpperBound(0)
                    'find a match
                    If AppState.aSRemedy(remedyIndex).Statetype = AppState.aSMiasm(found).a Then
                        ListBox2.Items.Add(AppState.aSRemedy(remedyIndex).Abbrev)
                    End If

                Next
            End If
            With picMiasms
                If Not .Visible Then 'If the picturebox is not visible
                    .Visible = True 'Display it
                Else
                    .Refresh() 'Redraw it
                End If
            End With
        End If
    End Sub

    Private Sub picTooltip1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picTooltip1.MouseMove
    End Sub

    ''' <summary>
    ''' Text wraps to the box width minus 6 pixels, and the box height is set to the wrapped height
    ''' plus 4, so the tooltip grows or shrinks to fit. Changing Height repaints the box, and the
    ''' inequality check stops that after one round: text 46 pixels tall sets the height to 50, and
    ''' the next paint finds 50 and leaves it.
    ''' </summary>
    Private Sub picTooltip1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picTooltip1.Paint
        Dim textArea As RectangleF
        With sender
            textArea.X = 2
            textArea.Y = 2
            textArea.Width = .Width - 6 'Distance between right side and text start
            Dim tooltipFont As New Font("ᒽᓊᓑᓘᓖᓊ", 9)
            textArea.Height = e.Graphics.MeasureString(_remedyText, tooltipFont, textArea.Width).Height
            If .Height <> textArea.Height + 4 Then .Height = textArea.Height + 4
            e.Graphics.DrawString(_remedyText, tooltipFont, _textBrush, textArea)
            tooltipFont.Dispose()
        End With
    End Sub

    ''' <summary>
    ''' Each tick first tests the position left by the previous tick. Once _animTop passes
    ''' lstRemedy.Top, the timer stops and the remedy list is filled; otherwise only the arrows
    ''' move.
    ''' </summary>
    Private Sub tmrAnim_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrAnim.Tick
        Dim index As Integer
        Dim remedyName As String
        Try
            If _animTop > lstRemedy.Top Then
                tmrAnim.Enabled = False
                ' Both ids at -1 add up to -2 and leave the list empty. With one id at -1 and the
                ' other 0 or more, the sum is at least -1 and the fill runs.
                If (_stateId + _familyId) >= -1 Then
                    For index = 0 To AppState.aSRemedy.GetUpperBound(0) 'Look in the table for a match
                        If MatchesSelection(index) Then 'if match between a list of remedys to family/state
                            ' CapitalizeWord turns a stored abbreviation such as "ABC" into "Abc"
                            ' before display, and lstRemedy_MouseUp later searches with that form.
                            remedyName = CapitalizeWord(AppState.aSRemedy(index).Abbrev) 'process the remedy name
                            lstRemedy.Items.Add(remedyName) 'add it to the list
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
        Finally
            ' Reposition the arrows
            _animOffset = _animOffset + 2
            ' The Finally part runs on every tick, including the one that stops the timer. That
            ' last Refresh paints the form without arrows, because RepertoryForm_Paint draws them
            ' only while tmrAnim is enabled. The offset grows by 2 per tick and the top follows a
            ' parabola of it, so the arrows move sideways at a steady rate while falling faster.
            ' For example, with lstRemedy.Top at 300, offset 122 gives 5 + 0.02 * 14884 = 302.68,
            ' stored as 303, and the next tick stops the timer.
            _animTop = 5 + 0.02 * (_animOffset * _animOffset)
            Me.Refresh()
        End Try
    End Sub

    ''' <summary>
    ''' Saves under the same key Load reads from, so font changes made in the panel carry over to
    ''' the next opening.
    ''' </summary>
    Private Sub RepertoryForm_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        SaveFontPreferences("ᒲᓗᓜᓒᓐᓑᓝᓜ", _fontPreferences)
    End Sub

    ''' <summary>
    ''' A release inside the 10-pixel square at the panel's top-right corner, where pnlPref_Paint
    ''' draws the close button, collapses the panel at once and stops any slide Timer1 was running.
    ''' </summary>
    Private Sub pnlPref_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlPref.MouseUp
        If e.X >= sender.Width - 10 And e.Y <= 10 Then
            pnlPref.Height = 0
            pnlPref.Top = Me.ClientSize.Height - Me.DotNetBarManager1.Bars(0).Top - 20
            Timer1.Stop()
        End If
    End Sub

    Private Sub pnlPref_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlPref.Paint
        Dim closeFont As System.Drawing.Font
        closeFont = New System.Drawing.Font("ᒪᓛᓒᓊᓕ", 8)
        ' The gradient fills the panel first so that the close button is drawn over it.
        DrawGradientBackground(sender, e)

        'Lets draw the close button
        e.Graphics.FillRectangle(New SolidBrush(Color.Red), sender.Width - 11, 0, 10, 10)
        e.Graphics.DrawLine(New Pen(Color.White, 2), sender.Width - 10, 1, sender.Width - 2, 8)
        e.Graphics.DrawLine(New Pen(Color.White, 2), sender.Width - 10, 8, sender.Width - 2, 1)
        closeFont.Dispose()

    End Sub

    ''' <summary>
    ''' Refreshes the ssFont0 preview from the current preferences, then starts Timer1 to slide the
    ''' panel in 10-pixel steps. A panel with height above 0 is open and closes with direction 1,
    ''' and a collapsed one opens with direction -1.
    ''' </summary>
    Private Sub TogglePreferencesPanel()
        Dim style As Drawing.FontStyle
        With ssFont0
            style = Drawing.FontStyle.Regular
            If _fontPreferences.Bold Then style = style + FontStyle.Bold
            If _fontPreferences.Italic Then style = style + FontStyle.Italic
            If _fontPreferences.Underline Then style = style + FontStyle.Underline
            .Font = New Font(_fontPreferences.FontFamily, _fontPreferences.FontSize, style)
        End With
        ssFont0.ForeColor = _fontPreferences.FontColor
        ssFont0.Text = TranslateText("ᒯᓘᓗᓝ")
        If pnlPref.Height > 0 Then
            'hide
            _panelDirection = 1
            _panelStep = 10
        Else
            'show
            _panelDirection = -1
            _panelStep = 10
        End If
        Timer1.Start()
    End Sub

    ''' <summary>
    ''' Opens a FontDialog seeded with the preview's font and colour, and OK applies the choice to
    ''' the preview. The preferences are then copied from the preview whether or not OK was pressed,
    ''' so Cancel copies back the preview's unchanged values, and the three lists are restyled from
    ''' them. Only bold, italic and underline go into the style, so a strikeout chosen in the dialog
    ''' is dropped. The values reach the INI file only when the form closes.
    ''' </summary>
    Private Sub ssFont0_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ssFont0.Click 'This handles only the click of ssFont0

        Dim fontIndex As Int16
        fontIndex = sender.Tag

        Dim currentColor As Drawing.Color
        Dim colorDlg As ColorDialog
        Dim fontDlg As New FontDialog
        colorDlg = New ColorDialog
        Dim style As Drawing.FontStyle
        style = Drawing.FontStyle.Regular
        If sender.Font.Bold Then style = style + FontStyle.Bold
        If sender.Font.Italic Then style = style + FontStyle.Italic
        If sender.Font.Underline Then style = style + FontStyle.Underline
        currentColor = CType(sender.ForeColor, System.Drawing.Color)
        fontDlg.Font = New Font(CStr(sender.Font.Name), CSng(sender.Font.Size), style)
        fontDlg.Color = currentColor
        fontDlg.ShowColor = True
        If fontDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            style = Drawing.FontStyle.Regular
            If fontDlg.Font.Bold Then style = style + FontStyle.Bold
            If fontDlg.Font.Italic Then style = style + FontStyle.Italic
            If fontDlg.Font.Underline Then style = style + FontStyle.Underline
            sender.Font = New Font(fontDlg.Font.Name, fontDlg.Font.Size, style)
            sender.ForeColor = fontDlg.Color
        End If
        With sender
            _fontPreferences.Bold = .Font.Bold
            _fontPreferences.Italic = .Font.Italic
            _fontPreferences.Underline = .Font.Underline
            _fontPreferences.FontFamily = .Font.Name
            _fontPreferences.FontSize = .Font.Size
            _fontPreferences.FontColor = .ForeColor
        End With
        style = Drawing.FontStyle.Regular
        If _fontPreferences.Bold Then style = style + FontStyle.Bold
        If _fontPreferences.Italic Then style = style + FontStyle.Italic
        If _fontPreferences.Underline Then style = style + FontStyle.Underline
        lstState.Font = New Font(_fontPreferences.FontFamily, _fontPreferences.FontSize, style)
        lstState.ForeColor = _fontPreferences.FontColor
        lstfamily.Font = New Font(_fontPreferences.FontFamily, _fontPreferences.FontSize, style)
        lstfamily.ForeColor = _fontPreferences.FontColor
        lstRemedy.Font = New Font(_fontPreferences.FontFamily, _fontPreferences.FontSize, style)
        lstRemedy.ForeColor = _fontPreferences.FontColor
        lstfamily.Refresh()
        lstRemedy.Refresh()
        lstState.Refresh()
        fontDlg.Dispose()
        colorDlg.Dispose()
    End Sub

    ''' <summary>
    ''' Opening (direction -1) moves Top up by 10 and Height up by 10, so the bottom edge stays put;
    ''' closing does the reverse. From height 0, opening stops after five ticks at 50, the first
    ''' value at or above 48. Closing from 50 stops after five ticks at 0.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        If _panelDirection = -1 Then
            pnlPref.Top = pnlPref.Top + (_panelDirection * _panelStep)
            pnlPref.Height = pnlPref.Height - (_panelDirection * _panelStep)
        Else
            pnlPref.Height = pnlPref.Height - (_panelDirection * (_panelStep))
            pnlPref.Top = pnlPref.Top + (_panelDirection * _panelStep)
        End If
        If _panelDirection = -1 Then
            If pnlPref.Height >= 48 Then
                Timer1.Stop()
            End If
        Else
            If pnlPref.Height <= 0 Then
                Timer1.Stop()
            End If
        End If
        pnlPref.Refresh()

    End Sub

    ''' <summary>
    ''' Dispatches on the clicked item's name. Four of the names open files under AppState.sAppPath
    ''' in a DocumentEditorForm through OpenDocument.
    ''' </summary>
    Private Sub DotNetBarManager1_ItemClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DotNetBarManager1.ItemClick
        Select Case sender.Name
            Case "ᒫᓞᓝᓝᓘᓗᒲᓝᓎᓖᒚ" 'font
                TogglePreferencesPanel()
            Case "ᒫᓞᓝᓝᓘᓗᒲᓝᓎᓖᒛ"
                OpenDocument(AppState.sAppPath & "ᒼᓊᓗᓔᓒᓗᓜᓒᒗᓎᓗᓌ")
            Case "ᒫᓞᓝᓝᓘᓗᒲᓝᓎᓖᒜ"
                OpenDocument(AppState.sAppPath & "ᒼᓊᓗᓔᓜᓎᓗᓜᒗᓎᓗᓌ")
            Case "ᒫᓞᓝᓝᓘᓗᒲᓝᓎᓖᒝ"
                OpenDocument(AppState.sAppPath & "ᒼᓊᓗᓔᓜᓌᓑᓎᒗᓎᓗᓌ")
            Case "ᒫᓞᓝᓝᓘᓗᒲᓝᓎᓖᒞ" 'print
                PrintForm()
            Case "ᒫᓞᓝᓝᓘᓗᒲᓝᓎᓖᒟ" 'copy
                CopyToClipboard()
            Case "ᒫᓞᓝᓝᓘᓗᒲᓝᓎᓖᒠ"
                OpenDocument(AppState.sAppPath & "ᒼᓊᓗᓔᓌᓑᓊᓛᒗᓎᓗᓌ")
        End Select
    End Sub

    ''' <summary>
    ''' The second argument keeps the bitmap on the clipboard after the application exits.
    ''' </summary>
    Private Sub CopyToClipboard()
        _formBitmap = CaptureFormBitmap(Me)
        System.Windows.Forms.Clipboard.SetDataObject(_formBitmap, True)
    End Sub

    ''' <summary>
    ''' The capture has to happen before Print, because PrintDocument1_PrintPage draws whatever
    ''' _formBitmap holds.
    ''' </summary>
    Public Sub PrintForm()
        _formBitmap = CaptureFormBitmap(Me)
        PrintDocument1.Print()
    End Sub

    ''' <summary>
    ''' Prints a single page, since HasMorePages is left False. The file name is centred at the top
    ''' margin, and one font line below it the captured form is scaled to the margin width with its
    ''' aspect ratio kept. For example, an 800 by 600 capture with margins 650 units apart prints
    ''' 650 wide and 600 * 650 / 800 = 487.5 high.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        Dim marginTop As Integer
        Dim marginLeft As Integer
        Dim marginRight As Integer
        Dim marginBottom As Integer
        Dim lineOffset As Integer
        Dim imageWidth As Single
        Dim imageHeight As Single
        Dim printFont As System.Drawing.Font
        marginLeft = e.MarginBounds.Left
        marginTop = e.MarginBounds.Top
        marginRight = e.MarginBounds.Right
        marginBottom = e.MarginBounds.Bottom
        imageWidth = marginRight - marginLeft
        imageHeight = (_formBitmap.Height * (marginRight - marginLeft)) / _formBitmap.Width
        Dim textBrush As New SolidBrush(Color.Black)
        printFont = New Font("ᒽᓊᓑᓘᓖᓊ", 9)
        ' lineOffset is never assigned, so it is 0 and the title's top is marginTop. The x
        ' position centres the measured title between the left and right margins.
        If AppState.sFilename.Length > 0 Then e.Graphics.DrawString(AppState.sFilename, printFont, textBrush, marginLeft + ((marginRight - marginLeft) - e.Graphics.MeasureString(AppState.sFilename, printFont).Width) / 2, marginTop - (printFont.Height * lineOffset))
        e.Graphics.DrawImage(_formBitmap, marginLeft, marginTop + printFont.Height, imageWidth, imageHeight)

    End Sub

    ''' <summary>
    ''' Translates the form caption and the text of its direct children and their children; deeper
    ''' controls are not visited. An exception inside the loop stops translation of the remaining
    ''' controls.
    ''' </summary>
    Sub TranslateControls(ByVal target As System.Windows.Forms.Form)
        Dim child As System.Windows.Forms.Control, grandChild As System.Windows.Forms.Control
        Try
            target.Text = TranslateText((target.Text))
        Catch
            'An empty text.
        End Try
        'Other controls
        Try
            For Each child In target.Controls
                child.Text = TranslateText(child.Text)
                For Each grandChild In child.Controls
                    grandChild.Text = TranslateText(grandChild.Text)
                Next grandChild
            Next child
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Reads the table from the startup folder. The first line is split on ':' and its last index
    ''' gives the column count; every later line becomes one row, with field n in column n, missing
    ''' fields left Nothing and extra fields ignored. Rows are the second dimension because ReDim
    ''' Preserve can only grow the last one. For example, header "x:y:z" gives columns 0 to 2, and a
    ''' line "p:q" fills columns 0 and 1 of its row. A missing or empty file leaves _translations
    ''' unset, and TranslateText then falls back to the source text.
    ''' </summary>
    Public Sub LoadDataFile()
        Dim row As Integer
        Dim column As Integer
        Dim fileNumber As Integer
        Try
            fileNumber = FreeFile()
            FileOpen(fileNumber, System.Windows.Forms.Application.StartupPath & "ᓅᒵᓘᓌᒭᓊᓝᓊᒗᓍᓊᓝ", OpenMode.Input, OpenAccess.Read, OpenShare.Default)
            If EOF(fileNumber) = False Then
                Dim columnCount As Integer
                Dim fields() As String
                Dim line As String
                line = LineInput(fileNumber)
                _translationHeader = line.Split(":"c)
                columnCount = _translationHeader.GetUpperBound(0)
                ReDim _translations(columnCount, 0)
                ' row starts at -1 so the first data line lands in row 0, which the ReDim above
                ' already created; a file with only a header keeps that single row empty.
                row = -1
                Do Until EOF(fileNumber)
                    line = LineInput(fileNumber)
                    fields = line.Split(":"c)
                    row = row + 1
                    ReDim Preserve _translations(columnCount, row)
                    For column = 0 To columnCount
                        If column <= fields.GetUpperBound(0) Then
                            _translations(column, row) = fields(column)
                        End If
                    Next column
                Loop

            End If
        Catch
            Exit Sub
        Finally
            FileClose(fileNumber)

        End Try
    End Sub

    ''' <summary>
    ''' Runs a binary search over column 0 using StrComp in text mode, which ignores case, so the
    ''' file's data lines must be sorted in that order or a present key can be reported missing. On
    ''' a hit it returns the same row's column _languageIndex - 1, so column 0 is both the search
    ''' key and the text for language 1. Empty input, one fixed literal, a miss or any exception
    ''' return the source unchanged.
    ''' </summary>
    Public Function TranslateText(ByVal source As String) As String

        Try
            'we look in the array to find the translated equivalent.

            Dim low As Integer
            Dim high As Integer
            Dim foundIndex As Integer ' index of the matching row
            Dim middle As Integer

            If source.Length = 0 Then
                TranslateText = source
                Exit Function
            ElseIf source = "ᒖ" Then
                TranslateText = source
                Exit Function
            Else
                foundIndex = -1
                'we search the entry in the first column
                low = 0
                high = _translations.GetUpperBound(1)

                Do While low <= high
                    ' Example with keys "apple", "berry", "cherry" and source "Cherry": middle 1
                    ' compares lower so low becomes 2, then middle 2 matches and foundIndex is 2.
                    middle = (low + high) \ 2  'get pivot mid array
                    'we check if element corresponds
                    Select Case StrComp(_translations(0, middle), source, CompareMethod.Text)

                        Case 0 'We found a match
                            foundIndex = middle 'set the current index
                            Exit Do

                        Case -1 'the table entry is lower, we increment the lower bound
                            low = middle + 1

                        Case 1 'the table entry is greater, we decrement the upper bound
                            high = middle - 1
                    End Select
                Loop

                If foundIndex >= 0 And foundIndex <= _translations.GetUpperBound(1) Then
                    If _languageIndex > 0 Then
                        TranslateText = _translations(_languageIndex - 1, foundIndex)
                    Else
                        TranslateText = _translations(0, foundIndex)
                    End If
                Else
                    TranslateText = source
                End If
            End If
        Catch
            TranslateText = source
        End Try


    End Function

    ''' <summary>
    ''' The 255-space buffer lets the API write up to 254 characters plus a null. The returned count
    ''' trims the padding, so longer values come back cut short, and a missing key yields
    ''' defaultValue.
    ''' </summary>
    Public Function ReadIniString(ByVal section As String, ByVal key As String, ByVal defaultValue As String) As String
        Dim length As Integer
        Dim buffer As String
        Dim bufferSize As Integer
        buffer = Space(255)
        bufferSize = 255
        length = GetPrivateProfileStringA(section, key, defaultValue, buffer, bufferSize, System.Windows.Forms.Application.StartupPath & "ᓅᒯᓊᓖᓒᓕᓒᓎᓜᒗᓒᓗᓒ")
        ReadIniString = buffer.Substring(0, length)
    End Function

    ''' <summary>
    ''' Reads the same way as ReadIniString, with the Integer default passed as its text. The result
    ''' is converted with CLng and stored as Integer, and non-numeric text makes the conversion
    ''' throw to the caller.
    ''' </summary>
    Public Function ReadIniInt(ByVal section As String, ByVal key As String, ByVal defaultValue As Integer) As Integer
        Dim length As Integer
        Dim buffer As String
        Dim bufferSize As Integer
        buffer = Space(255)
        bufferSize = Len(buffer)
        length = GetPrivateProfileStringA(section, key, defaultValue, buffer, bufferSize, System.Windows.Forms.Application.StartupPath & "ᓅᒯᓊᓖᓒᓕᓒᓎᓜᒗᓒᓗᓒ")
        ReadIniInt = CLng(buffer.Substring(0, length))
    End Function

    ''' <summary>
    ''' The setting is one line of seven fields split on ';': a fixed marker, family name, size,
    ''' bold, colour as an ARGB integer, italic and underline, in the order SaveFontPreferences
    ''' writes them. A wrong marker or field count falls back to the built-in defaults, and any
    ''' conversion error in the Try reloads every field from those defaults.
    ''' </summary>
    Public Sub LoadFontPreferences(ByVal key As String, ByRef preferences As FontPreferences) 'definefont
        Dim parts() As String
        Dim defaults As System.Text.StringBuilder
        Dim setting As String
        Dim decimalSearch As String
        Dim decimalReplace As String
        defaults = New System.Text.StringBuilder
        defaults.Append("ᒷᓊᓖᓎᒤᒪᓛᓒᓊᓕᒤ")
        defaults.Append("ᒚᒙᒤᒯᓊᓕᓜᓎᒤ" & System.Drawing.Color.Black.ToArgb & "ᒤ")
        defaults.Append("ᒯᓊᓕᓜᓎᒤᒯᓊᓕᓜᓎ")
        setting = ReadIniString("ᒯᓘᓗᓝᒉᒼᓎᓝᓝᓒᓗᓐᓜ", key, defaults.ToString)
        parts = setting.Split(";"c)
        Try
            If (parts(0) <> "ᒷᓊᓖᓎ") Or (parts.GetUpperBound(0) <> 6) Then parts = defaults.ToString().Split(";"c)
            preferences.FontFamily = parts(1)
            ' Tests the current culture's text for 0.5 for two literals. When it holds one,
            ' occurrences of the other in the stored size are replaced by it, so the size text
            ' matches how the current culture writes 0.5 before it is converted.
            decimalSearch = CDbl(0.5).ToString

            If decimalSearch.IndexOf("ᒗ") > -1 Then
                decimalSearch = "ᒕ"
                decimalReplace = "ᒗ"
            ElseIf decimalSearch.IndexOf("ᒕ") > -1 Then
                decimalSearch = "ᒗ"
                decimalReplace = "ᒕ"
            Else
                decimalSearch = decimalSearch.Substring(1, 0)
                decimalReplace = decimalSearch
            End If

            If parts(2).IndexOf(decimalSearch) > -1 Then parts(2) = parts(2).Replace(decimalSearch, decimalReplace)
            preferences.FontSize = parts(2)
            ' A stored size of 0 becomes 10.
            If preferences.FontSize = 0 Then preferences.FontSize = 10
            ' These fields hold the text of a Boolean; any other text throws, and the Catch
            ' reloads the defaults.
            preferences.Bold = parts(3)
            preferences.FontColor = System.Drawing.Color.FromArgb(parts(4))
            preferences.Italic = parts(5)
            preferences.Underline = parts(6)


        Catch
            parts = defaults.ToString().Split(";"c)
            preferences.FontFamily = parts(1)
            preferences.FontSize = parts(2)
            preferences.Bold = parts(3)
            preferences.FontColor = System.Drawing.Color.FromArgb(parts(4))
            preferences.Italic = parts(5)
            preferences.Underline = parts(6)
        End Try

    End Sub

    ''' <summary>
    ''' Writes the same seven-field line that LoadFontPreferences parses, with the size and Booleans
    ''' in the current culture's text form.
    ''' </summary>
    Public Sub SaveFontPreferences(ByVal key As String, ByVal preferences As FontPreferences)
        Dim setting As System.Text.StringBuilder
        Dim result As Integer
        setting = New System.Text.StringBuilder
        setting.Append("ᒷᓊᓖᓎᒤ" & preferences.FontFamily & "ᒤ")
        setting.Append(preferences.FontSize & "ᒤ" & preferences.Bold & "ᒤ" & preferences.FontColor.ToArgb)
        setting.Append("ᒤ" & preferences.Italic & "ᒤ" & preferences.Underline)
        result = WritePrivateProfileStringA("ᒯᓘᓗᓝᒉᒼᓎᓝᓝᓒᓗᓐᓜ", key, setting.ToString(), System.Windows.Forms.Application.StartupPath & "ᓅᒯᓊᓖᓒᓕᓒᓎᓜᒗᓒᓗᓒ")

    End Sub

    ''' <summary>
    ''' DBNull maps to a fixed literal; any other value is returned through implicit conversion to
    ''' String.
    ''' </summary>
    Public Function ToSafeString(ByVal value As Object) As String

        If IsDBNull(value) Then
            Return "ᒖ"
        Else
            Return value
        End If
    End Function

    ''' <summary>
    ''' Paints a vertical gradient from _gradientStart at the top to _gradientEnd at the bottom over
    ''' the sender's whole area. The fill runs only when width and height are both positive.
    ''' </summary>
    Public Sub DrawGradientBackground(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim gradientBrush As System.Drawing.Drawing2D.LinearGradientBrush
        Dim area As System.Drawing.Rectangle = New Rectangle(0, 0, sender.Width, sender.Height)

        gradientBrush = New System.Drawing.Drawing2D.LinearGradientBrush(area, _gradientStart, _gradientEnd, System.Drawing.Drawing2D.LinearGradientMode.Vertical)
        If area.Width > 0 And area.Height > 0 Then e.Graphics.FillRectangle(gradientBrush, area)
        If Not IsNothing(gradientBrush) Then gradientBrush.Dispose()

    End Sub

    ''' <summary>
    ''' The setting holds up to four ARGB integers split on ';', and the default string gives
    ''' cornflower blue, white, gold and white. Each colour is parsed in its own Try, so one bad
    ''' entry does not affect the rest. A missing entry, a parse error or an ARGB of 0 gives that
    ''' slot's default.
    ''' </summary>
    Public Sub LoadGradientColors()
        Dim colors() As String
        colors = ReadIniString("ᒭᓒᓜᓙᓕᓊᓢ", "ᒬᓘᓕᓘᓞᓛᓜ", _
            System.Drawing.Color.CornflowerBlue.ToArgb & _
            "ᒤ" & System.Drawing.Color.White.ToArgb & _
            "ᒤ" & System.Drawing.Color.Gold.ToArgb & _
            "ᒤ" & System.Drawing.Color.White.ToArgb).Split(";"c)
        Try
            _gradientStart = System.Drawing.Color.FromArgb(colors(0))
            If _gradientStart.ToArgb() = 0 Then _gradientStart = System.Drawing.Color.CornflowerBlue
        Catch
            _gradientStart = System.Drawing.Color.CornflowerBlue
        End Try

        Try
            If colors.GetUpperBound(0) >= 1 Then _gradientEnd = System.Drawing.Color.FromArgb(colors(1))
            If _gradientEnd.ToArgb() = 0 Then _gradientEnd = System.Drawing.Color.White
        Catch
            _gradientEnd = System.Drawing.Color.White
        End Try

        Try
            If colors.GetUpperBound(0) >= 2 Then _accentColor = System.Drawing.Color.FromArgb(colors(2))
            If _accentColor.ToArgb() = 0 Then _accentColor = System.Drawing.Color.Gold
        Catch
            _accentColor = System.Drawing.Color.Gold
        End Try

        Try
            ' The fourth colour is read only when there are exactly four entries; with five or
            ' more it keeps its default of white.
            If colors.GetUpperBound(0) = 3 Then _accentTextColor = System.Drawing.Color.FromArgb(colors(3))
            If _accentTextColor.ToArgb() = 0 Then _accentTextColor = System.Drawing.Color.White
        Catch
            _accentTextColor = System.Drawing.Color.White
        End Try
    End Sub

    ''' <summary>
    ''' Upper-cases the first character and lower-cases the rest, so "aBC" gives "Abc". An empty
    ''' string comes back as is, and Nothing returns a fixed one-character literal.
    ''' </summary>
    Public Function CapitalizeWord(ByVal word As String) As String
        'capitalize first letter
        Try
            If IsNothing(word) Then Return "ᒗ"
            If word.Length = 0 Then Return word
            Return word.Substring(0, 1).ToUpper & word.Substring(1).ToLower
        Catch ex As Exception
            Return word
        End Try
    End Function

    ''' <summary>
    ''' Shared by all three lists. The first selected item names a file under a fixed folder of
    ''' AppState.sAppPath with a fixed extension, and that file is opened through its shell
    ''' association only if it exists.
    ''' </summary>
    Private Sub List_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstRemedy.DoubleClick, lstfamily.DoubleClick, lstState.DoubleClick
        Dim itemName As String

        If sender.SelectedItems.Count > 0 Then
            itemName = sender.SelectedItems(0)
            If System.IO.File.Exists(AppState.sAppPath & "ᒹᓊᓐᓎᓜᓅ" & itemName & "ᒗᓑᓝᓖ") Then
                Process.Start(AppState.sAppPath & "ᒹᓊᓐᓎᓜᓅ" & itemName & "ᒗᓑᓝᓖ")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Decides whether remedy row index fits the current selection. With no family, only the state
    ''' column Statetype is tested. With no state, the family id may sit in any of the nine family columns
    ''' (FamilyTheme, d to k). With both, the state must match and so must one of those nine columns. Both
    ''' at -1 is kept out by the check in tmrAnim_Tick.
    ''' </summary>
    Private Function MatchesSelection(ByVal index As Integer) As Boolean
        If _familyId = -1 Then
            Return AppState.aSRemedy(index).Statetype = _stateId
        Else
            If _stateId = -1 Then
                Return AppState.aSRemedy(index).FamilyTheme = _familyId Or AppState.aSRemedy(index).d = _familyId Or AppState.aSRemedy(index).e = _familyId Or AppState.aSRemedy(index).f = _familyId Or AppState.aSRemedy(index).g = _familyId Or AppState.aSRemedy(index).h = _familyId Or AppState.aSRemedy(index).i = _familyId Or AppState.aSRemedy(index).j = _familyId Or AppState.aSRemedy(index).k = _familyId
            Else
                ' Example with state 4 and family 7: a row with Statetype 4 and g = 7 matches,
                ' while a row with Statetype 4 and no 7 in any of those nine fields does not.
                Return AppState.aSRemedy(index).Statetype = _stateId And (AppState.aSRemedy(index).FamilyTheme = _familyId Or AppState.aSRemedy(index).d = _familyId Or AppState.aSRemedy(index).e = _familyId Or AppState.aSRemedy(index).f = _familyId Or AppState.aSRemedy(index).g = _familyId Or AppState.aSRemedy(index).h = _familyId Or AppState.aSRemedy(index).i = _familyId Or AppState.aSRemedy(index).j = _familyId Or AppState.aSRemedy(index).k = _familyId)
            End If
        End If
    End Function

    ''' <summary>
    ''' With no state selected, _stateId becomes -1, so the next fill lists remedies by family
    ''' alone.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        'deselect all the items on the state list
        lstState.ClearSelected()
        lstfamily_SelectedIndexChanged(lstfamily, New System.EventArgs)
    End Sub

    ''' <summary>
    ''' With no family selected, _familyId becomes -1, so the next fill lists remedies by state
    ''' alone.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        'deselect all the items on the family list
        lstfamily.ClearSelected()
        lstState_SelectedIndexChanged(lstState, New System.EventArgs)
    End Sub

    ''' <summary>
    ''' The red square with its white cross marks the 10-pixel close area that InfoPanel_MouseUp
    ''' tests.
    ''' </summary>
    Private Sub PicFamilies_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PicFamilies.Paint
        e.Graphics.DrawString(_selectedFamily, New System.Drawing.Font("ᒽᓊᓑᓘᓖᓊ", 9), New SolidBrush(Color.Black), 0, 0)
        e.Graphics.FillRectangle(New SolidBrush(Color.Red), New RectangleF(sender.Width - 11, 0, 10, 10))
        e.Graphics.DrawLine(New Pen(Color.White), sender.Width - 9, 2, sender.Width - 2, 8)
        e.Graphics.DrawLine(New Pen(Color.White), sender.Width - 9, 8, sender.Width - 2, 2)
    End Sub

    ''' <summary>
    ''' Wraps _familyText to the panel width minus 6 pixels in the panel's own font. Unlike the
    ''' tooltip, the panel is not resized, so text taller than the panel is cut off at its edge.
    ''' </summary>
    Private Sub Panel2_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel2.Paint
        Dim textArea As RectangleF
        textArea.X = 2
        textArea.Y = 2
        textArea.Width = sender.Width - 6 'Distance between right side and text start
        textArea.Height = e.Graphics.MeasureString(_familyText, sender.Font, textArea.Width).Height
        e.Graphics.DrawString(_familyText, sender.Font, _textBrush, textArea)
    End Sub

    Private Sub picMiasms_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picMiasms.Paint
        e.Graphics.DrawString(_selectedState, New System.Drawing.Font("ᒽᓊᓑᓘᓖᓊ", 9), New SolidBrush(Color.Black), 0, 0)
        e.Graphics.FillRectangle(New SolidBrush(Color.Red), New RectangleF(sender.Width - 11, 0, 10, 10))
        e.Graphics.DrawLine(New Pen(Color.White), sender.Width - 9, 2, sender.Width - 2, 8)
        e.Graphics.DrawLine(New Pen(Color.White), sender.Width - 9, 8, sender.Width - 2, 2)
    End Sub

    ''' <summary>
    ''' Same layout as Panel2_Paint, applied to _stateText.
    ''' </summary>
    Private Sub Panel1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint
        Dim textArea As RectangleF
        textArea.X = 2
        textArea.Y = 2
        textArea.Width = sender.Width - 6 'Distance between right side and text start
        textArea.Height = e.Graphics.MeasureString(_stateText, sender.Font, textArea.Width).Height
        e.Graphics.DrawString(_stateText, sender.Font, _textBrush, textArea)
    End Sub

    ''' <summary>
    ''' Hides whichever info box was clicked when the release falls in its top-right 10-pixel
    ''' square; for a box 200 pixels wide that is x 191 to 199 and y 0 to 9.
    ''' </summary>
    Private Sub InfoPanel_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicFamilies.MouseUp, picMiasms.MouseUp
        If e.Y < 10 And e.X > sender.Width - 10 Then sender.Visible = False
    End Sub

    Private Sub RepertoryForm_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        ' Whenever this form becomes visible, AppState.fb is hidden.
        If sender.Visible Then AppState.fb.Hide()
    End Sub

    ''' <summary>
    ''' Opens the file modally in a DocumentEditorForm, with _filePath set before the dialog is
    ''' shown. A missing file instead produces a message that starts with its path.
    ''' </summary>
    Private Sub OpenDocument(ByVal filePath As String)
        If System.IO.File.Exists(filePath) Then
            Dim editor As New DocumentEditorForm
            editor._filePath = filePath
            editor.ShowDialog()
        Else
            MsgBox(filePath & "ᑶᑳᒬᓊᓗᓗᓘᓝᒉᓏᓒᓗᓍᒉᓝᓑᓒᓜᒉᓋᓘᓘᓔᒗᒉᒲᓝᒉᓒᓜᒉᓜᓝᓒᓕᓕᒉᓞᓗᓍᓎᓛᒉᓍᓎᓟᓎᓕᓘᓙᓖᓎᓗᓝ")
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim about As AboutForm
        about = New AboutForm
        about.ub = "ᒼᓊᓗᓔᓊᓛᓊᓗᒗᓑᓕᓙ"
        about.Show()
    End Sub


    ''' <summary>
    ''' Copies the form's client area into a new bitmap the size of the whole window. The source
    ''' origin is shifted left by the frame border width and up by the border height plus the
    ''' caption height, so the client area lands where it sits inside the window. The device
    ''' contexts are released before their Graphics objects are disposed. On an error a message is
    ''' shown, and the returned bitmap may be Nothing.
    ''' </summary>
    Public Function CaptureFormBitmap(ByVal target As Form) As System.Drawing.Bitmap
        Dim sourceHdc As System.IntPtr
        Dim targetHdc As System.IntPtr
        Dim capture As System.Drawing.Bitmap = Nothing
        Dim sourceGraphics As System.Drawing.Graphics = Nothing
        Dim targetGraphics As System.Drawing.Graphics = Nothing
        Try
            sourceGraphics = target.CreateGraphics
            Dim formSize As System.Drawing.Size = target.Size

            capture = New System.Drawing.Bitmap(formSize.Width, formSize.Height, sourceGraphics)
            targetGraphics = System.Drawing.Graphics.FromImage(capture)

            sourceHdc = sourceGraphics.GetHdc()
            targetHdc = targetGraphics.GetHdc()

            BitBlt(targetHdc, 0, 0, formSize.Width, formSize.Height, sourceHdc, -1 * System.Windows.Forms.SystemInformation.FrameBorderSize.Width, _
                   -1 * (System.Windows.Forms.SystemInformation.FrameBorderSize.Height + System.Windows.Forms.SystemInformation.CaptionHeight), &HCC0020) 'SRCCOPY

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            If sourceGraphics IsNot Nothing Then
                sourceGraphics.ReleaseHdc(sourceHdc)
                sourceGraphics.Dispose()
            End If
            If targetGraphics IsNot Nothing Then
                targetGraphics.ReleaseHdc(targetHdc)
                targetGraphics.Dispose()
            End If
        End Try

        Return capture
    End Function

    ''' <summary>
    ''' Horizontal arrow shift in pixels; tmrAnim_Tick adds 2 per tick and derives _animTop from it.
    ''' </summary>
    Private _animOffset As Short
    Private _animTop As Short
    ''' <summary>
    ''' -1 means no family is selected; otherwise it holds the FamilyID that MatchesSelection looks
    ''' for in each remedy.
    ''' </summary>
    Private _familyId As Integer
    ''' <summary>
    ''' -1 means no state is selected; otherwise it is compared with each remedy's Statetype.
    ''' </summary>
    Private _stateId As Integer
    Private _familyText As String 'Translated text displayed in the family panel
    Private _stateText As String 'Translated text displayed in the state panel
    Private _remedyText As String 'RxName
    ''' <summary>
    ''' 1 closes pnlPref and -1 opens it; Timer1_Tick multiplies it by _panelStep to move Top and
    ''' Height.
    ''' </summary>
    Private _panelDirection As Integer
    Private _panelStep As Integer
    Private _saveGraphicName As String = "ᒼᓎᓗᓜᓊᓝᓒᓘᓗ" 'Save graphic name
    Private _fontPreferences As FontPreferences
    ''' <summary>
    ''' One more than the translation-table column used for output; Load raises a 0 read from the
    ''' INI file to 1.
    ''' </summary>
    Private _languageIndex As Integer
    Private _spareText1 As String
    Private _spareText2 As String
    Private _spareText3 As String
    Private _spareText4 As String
    ''' <summary>
    ''' Set by CaptureFormBitmap through CopyToClipboard and PrintForm, and read by
    ''' PrintDocument1_PrintPage.
    ''' </summary>
    Private _formBitmap As System.Drawing.Bitmap
    Private _translationHeader() As String
    Private _translations(,) As String ' translation table using row index to keep relation between languages.
    ''' <summary>
    ''' Filled by LoadGradientColors; the first two colours drive DrawGradientBackground.
    ''' </summary>
    Private _gradientStart As System.Drawing.Color
    Private _gradientEnd As System.Drawing.Color
    Private _accentColor As System.Drawing.Color
    Private _accentTextColor As System.Drawing.Color
    Private _textBrush As SolidBrush = New SolidBrush(Color.Black)
    Private _selectedFamily As String
    Private _selectedState As String
    ''' <summary>
    ''' Set by the caller before the form loads; the empty default leaves the first state selected.
    ''' </summary>
    Friend _initialState As String = ""
End Class
