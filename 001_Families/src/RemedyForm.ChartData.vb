' Loads saved settings into the form's controls, sorts the result records into four typed groups
' and draws a column chart from three of them. HandleFormLoad reads the settings first because
' ArrangeChartData depends on NumericUpDown6, NumericUpDown10, CheckBox1 and CheckBox9.
' ArrangeChartData reallocates the group arrays and sets AppState.nKingdomModifier and
' _activeAxis. After it returns, the load handler sets each item's ais and builds the chart. The
' group arrays and UseWeighting are shared with HandleKeyShortcuts, whose Ctrl+S toggles
' UseWeighting and rebuilds the chart from the arrays as they stand, without arranging them again.
Partial Public Class RemedyForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Receives keys before the focused control only because HandleFormLoad sets KeyPreview. Each
    ''' Escape press hides just the first visible item in the order Panel6, Panel2, PicRemedies.
    ''' Hiding PicRemedies hands focus back to Chart1 so the next keys reach the chart.
    ''' </summary>
    Private Sub HandleKeyShortcuts(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        If e.KeyCode = Keys.Escape Then

            'Hides Panel if it is visible
            If Panel6.Visible = True Then
                Panel6.Visible = False
            ElseIf Panel2.Visible = True Then
                Panel2.Visible = False
            ElseIf PicRemedies.Visible = True Then
                PicRemedies.Visible = False
                Chart1.Focus()
                Chart1.Select()
            End If

            'Shows or hides Left Panel
        ElseIf e.Control And e.KeyCode = Keys.L Then

            ' Ctrl+L flips Panel1's visibility on each press.
            If Panel1.Visible Then
                'Hides Panel
                Panel1.Visible = False
            Else
                'Shows Panel
                Panel1.Visible = True
            End If

        ElseIf e.Control And e.KeyCode = Keys.S Then

            ' Ctrl+S only flips UseWeighting and redraws. The groups and their ais values stay as
            ' HandleFormLoad left them.
            UseWeighting = Not UseWeighting

            ' Existing series are cleared first, so the rebuilt chart starts from an empty series
            ' collection.
            Chart1.Series.Clear()

            'Create Chart Series
            ChartRenderer.BuildColumnChart(Chart1, AppState.aSFamilyResults, GroupThreeItems, GroupTwoItems, FirstGroup, UseWeighting)

            Chart1.Refresh()

        End If
    End Sub

    Private Sub HandleFormLoad(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The initial UseWeighting value comes from the "Colors"/"ShowLabels" setting and defaults
        ' to True.
        UseWeighting = AppState.a("Colors", "ShowLabels", True)

        'Retrieve fonts for remedies and organs
        AppState.a("Fonts", BaseFont)
        ' Any exception while applying BaseFont is swallowed, and the two controls keep their
        ' designer fonts.
        Try
            Button5.Font = BaseFont
            ListBox2.Font = BaseFont
        Catch ex As Exception
            'do nothing
        End Try

        ' The wait cursor stays until the chart is built and is reset near the end of this
        ' handler.
        Cursor.Current = Cursors.WaitCursor

        ' HandleKeyShortcuts depends on this to see keys pressed while a child control has focus.
        KeyPreview = True

        'Reads settings
        NumericUpDown1.Value = AppState.GetDefaultSng("Settings", "Inst", 1)
        NumericUpDown2.Value = AppState.GetDefaultSng("Settings", "Cons", 1)
        NumericUpDown3.Value = AppState.GetDefaultSng("Settings", "Comm", 1)
        NumericUpDown4.Value = AppState.GetDefaultSng("Settings", "Patients", 1)
        NumericUpDown5.Value = AppState.GetDefaultSng("Settings", "Symptoms", 1)
        ' NumericUpDown6 (per-type record limit) and NumericUpDown10 (divisor) must hold their
        ' saved values before ArrangeChartData runs.
        NumericUpDown6.Value = AppState.GetDefaultSng("Settings", "Store", 0)

        NumericUpDown9.Value = AppState.GetDefaultSng("Settings", "Instants", 4)
        NumericUpDown8.Value = AppState.GetDefaultSng("Settings", "Constants", 2)
        NumericUpDown7.Value = AppState.GetDefaultSng("Settings", "Common", 5)

        NumericUpDown10.Value = AppState.GetDefaultSng("Settings", "FlowerPrices", 10)

        ' CheckBox1 decides whether ArrangeChartData also divides the type sums by a record count.
        CheckBox1.Checked = AppState.a("Settings", "Sort Store", False)

        ' Must run before the ais loops, because it ReDims and refills all four group arrays.
        ArrangeChartData()

        Dim IntLoop, co, iThree, iTwo As Integer
        Dim nameComparer As New Comparers.CodeComparer

        'link frequencies to extracts

        Dim BinarySearchResult As Integer 'Stores result from binary search method 
        ' Sets ais = ahb / nWordCount from the matching vocabulary record, for example 100 / 4 = 25. A
        ' missing record, or an nWordCount of zero or less, gives 1. Array.BinarySearch needs aSFamily sorted
        ' in CodeComparer order, or records that exist read as missing.
        For IntLoop = 0 To FourthGroup.GetUpperBound(0)
            'Locates Extracts by name in remedy file
            BinarySearchResult = Array.BinarySearch(AppState.aSFamily, FourthGroup(IntLoop).Word, nameComparer)
            'If Extract Found 
            If BinarySearchResult > -1 Then
                If AppState.aSFamily(BinarySearchResult).nWordCount > 0 Then 'Avoid div/0
                    FourthGroup(IntLoop).ais = AppState.ahb / AppState.aSFamily(BinarySearchResult).nWordCount
                Else
                    FourthGroup(IntLoop).ais = 1
                End If
            Else 'Extract Not Found
                FourthGroup(IntLoop).ais = 1
            End If
        Next
        ' Applies the same ais rule to the three groups that BuildColumnChart receives.
        For iThree = 0 To GroupThreeItems.GetUpperBound(0)
            BinarySearchResult = Array.BinarySearch(AppState.aSFamily, GroupThreeItems(iThree).Word, nameComparer)
            If BinarySearchResult > -1 Then
                If AppState.aSFamily(BinarySearchResult).nWordCount > 0 Then 'Avoid div/0
                    GroupThreeItems(iThree).ais = AppState.ahb / AppState.aSFamily(BinarySearchResult).nWordCount
                Else
                    GroupThreeItems(iThree).ais = 1
                End If
            Else
                GroupThreeItems(iThree).ais = 1
            End If
        Next
        For iTwo = 0 To GroupTwoItems.GetUpperBound(0)
            BinarySearchResult = Array.BinarySearch(AppState.aSFamily, GroupTwoItems(iTwo).Word, nameComparer)
            If BinarySearchResult > -1 Then
                If AppState.aSFamily(BinarySearchResult).nWordCount > 0 Then 'Avoid div/0
                    GroupTwoItems(iTwo).ais = AppState.ahb / AppState.aSFamily(BinarySearchResult).nWordCount
                Else
                    GroupTwoItems(iTwo).ais = 1
                End If
            Else
                GroupTwoItems(iTwo).ais = 1
            End If
        Next
        ' An empty group still holds one element after ArrangeChartData trims it, so each loop
        ' runs at least once.
        For co = 0 To FirstGroup.GetUpperBound(0)
            BinarySearchResult = Array.BinarySearch(AppState.aSFamily, FirstGroup(co).Word, nameComparer)
            If BinarySearchResult > -1 Then
                If AppState.aSFamily(BinarySearchResult).nWordCount > 0 Then 'Avoid div/0
                    FirstGroup(co).ais = AppState.ahb / AppState.aSFamily(BinarySearchResult).nWordCount
                Else
                    FirstGroup(co).ais = 1
                End If
            Else
                FirstGroup(co).ais = 1
            End If
        Next

        ' The window is maximized before the chart is built, so the first render uses the
        ' full-screen size.
        WindowState = FormWindowState.Maximized

        'Make Chart
        ChartRenderer.BuildColumnChart(Chart1, AppState.aSFamilyResults, GroupThreeItems, GroupTwoItems, FirstGroup, UseWeighting)
        Chart1.Refresh()

        'Add Patient ID if it exists
        If AppState.sFilename.Length > 0 Then
            ' The title shows AppState.sFilename whenever it is non-empty.
            Text = "Meridians - " & AppState.sFilename
        Else
            Text = "Meridians"
        End If

        ' Brings these buttons to the front so they stay drawn above the chart and panels.
        Button1.BringToFront()
        Button2.BringToFront()

        Cursor.Current = Cursors.Default

        _isLoaded = False

    End Sub

    ''' <summary>
    ''' Fills FirstGroup, GroupTwoItems, GroupThreeItems and FourthGroup from
    ''' AppState.aSFamilyResults by each record's single-letter Kingdom (f, w, k or i) in
    ''' AppState.aSFamily. With CheckBox9 checked, it first sums vocabulary word counts per type,
    ''' normalises and rescales those sums, adds each record's share to its nFactor, and sorts the
    ''' groups. It then sets the axis defaults and resolves AppState.nKingdomModifier.
    ''' </summary>
    Private Sub ArrangeChartData()
        Dim IntLoop As Integer
        Dim nFourthCount, nFirstCount, BinarySearchResult As Integer
        Dim fConstantFactor, fCommonFactor As Single
        Dim nFirstLinks As Integer
        Dim fFourthWords As Single
        Dim nScale, nFourthScale As Integer
        Dim fThirdWords As Single
        Dim fInstantFactor, fSecondWords, fAllWords As Single
        Dim fFirstWords As Single
        Dim nFourthLinks, TotalFrequency, nSecondLinks As Integer

        ' The three AppState frequencies are summed and converted with CInt, and a total of 0
        ' becomes 1.
        TotalFrequency = CInt(AppState.agq + AppState.agr + AppState.ags)
        If TotalFrequency = 0 Then
            TotalFrequency = 1
        End If

        ' Counters start at -1 so the first increment yields index 0. They are reset to -1 before
        ' the distribution pass.
        nFourthCount = -1
        nFirstCount = -1
        IntLoop = -1

        Dim nSecondCount As Integer = -1
        Dim nThirdCount As Integer = -1
        Dim kingdomCode As String

        ' Each group is sized to hold every result and trimmed to its real count after
        ' distribution.
        ReDim GroupThreeItems(AppState.aSFamilyResults.GetUpperBound(0))
        ReDim GroupTwoItems(AppState.aSFamilyResults.GetUpperBound(0))
        ReDim FourthGroup(AppState.aSFamilyResults.GetUpperBound(0))
        ReDim FirstGroup(AppState.aSFamilyResults.GetUpperBound(0))

        Dim TempString As String

        Dim nameComparer As New Comparers.CodeComparer

        Dim bInclude As Boolean
        Dim nThirdLinks As Integer

        If CheckBox9.Checked Then

            For IntLoop = 0 To AppState.aSFamilyResults.GetUpperBound(0)

                'We find the remedy in the vocabulary
                BinarySearchResult = Array.BinarySearch(AppState.aSFamily, AppState.aSFamilyResults(IntLoop).Word, nameComparer)

                If BinarySearchResult > -1 Then 'If remedy was found make changes 

                    ' When NumericUpDown6 is 0, every found record counts. Otherwise each type's
                    ' own counter is compared with it, so only the earliest records of that type
                    ' in aSFamilyResults order are summed.
                    If NumericUpDown6.Value = 0 Then
                        bInclude = True
                    Else
                        ' A Kingdom other than f, w, k or i leaves bInclude at the value set for
                        ' the previous record.
                        TempString = AppState.aSFamily(BinarySearchResult).Kingdom.ToLower
                        ' If record falls within one of the categories as below, add it to the total

                        If TempString = CStr("f") Then
                            ' For example, with NumericUpDown6 at 2, the first three f records
                            ' give counters 0, 1 and 2. Only the first two pass the < 2 test.
                            nFirstCount += 1
                            bInclude = nFirstCount < NumericUpDown6.Value
                        ElseIf TempString = CStr("w") Then
                            nSecondCount += 1
                            bInclude = nSecondCount < NumericUpDown6.Value
                        ElseIf TempString = CStr("k") Then
                            nThirdCount += 1
                            bInclude = nThirdCount < NumericUpDown6.Value
                        ElseIf TempString = CStr("i") Then
                            nFourthCount += 1
                            bInclude = nFourthCount < NumericUpDown6.Value
                        End If

                    End If


                    If bInclude Then
                        fAllWords += AppState.aSFamily(BinarySearchResult).nWordCount
                        kingdomCode = AppState.aSFamily(BinarySearchResult).Kingdom.ToLower
                        If kingdomCode = CStr("f") Then
                            fFirstWords += AppState.aSFamily(BinarySearchResult).nWordCount
                        ElseIf kingdomCode = CStr("w") Then
                            fSecondWords += AppState.aSFamily(BinarySearchResult).nWordCount
                        ElseIf kingdomCode = CStr("k") Then
                            fThirdWords += AppState.aSFamily(BinarySearchResult).nWordCount
                        ElseIf kingdomCode = CStr("i") Then
                            fFourthWords += AppState.aSFamily(BinarySearchResult).nWordCount
                        End If
                    End If
                End If

            Next

            ' The total is divided by aSFamily's upper bound (its length minus one) and then by
            ' NumericUpDown10. For example, 600 / 99 / 10 gives about 0.606.
            fAllWords /= AppState.aSFamily.GetUpperBound(0)
            fAllWords /= CSng(NumericUpDown10.Value)

            nSecondCount = -1
            nFirstCount = -1
            nFourthCount = -1
            nThirdCount = -1

            ' Only the first three sums are normalised by fAllWords. fFourthWords keeps its raw
            ' total until the rescaling below.
            fFirstWords /= fAllWords
            fSecondWords /= fAllWords
            fThirdWords /= fAllWords

            ' With CheckBox1 checked, the sums are also divided by the aSFamilyResults record count when
            ' NumericUpDown6 is 0, or by NumericUpDown6 otherwise.
            If CheckBox1.Checked = True Then
                If NumericUpDown6.Value = 0 Then
                    fFirstWords /= AppState.aSFamilyResults.GetLength(0)
                    fSecondWords /= AppState.aSFamilyResults.GetLength(0)
                    fThirdWords /= AppState.aSFamilyResults.GetLength(0)
                    fFourthWords /= AppState.aSFamilyResults.GetLength(0)
                Else
                    fFirstWords /= CSng(NumericUpDown6.Value)
                    fSecondWords /= CSng(NumericUpDown6.Value)
                    fThirdWords /= CSng(NumericUpDown6.Value)
                    fFourthWords /= CSng(NumericUpDown6.Value)
                End If
            End If

        End If

        'Frequencies calculated
        For IntLoop = 0 To AppState.alKingdom.GetUpperBound(0)

            ' Picks each factor by its Word. If a name repeats, the last match wins, and a name
            ' that is absent leaves its factor at 0.
            TempString = AppState.alKingdom(IntLoop).Word

            If TempString = CStr("Instant") Then
                fInstantFactor = AppState.alKingdom(IntLoop).nFactor
            ElseIf TempString = CStr("Common") Then
                fCommonFactor = AppState.alKingdom(IntLoop).nFactor
            ElseIf TempString = CStr("Constant") Then
                fConstantFactor = AppState.alKingdom(IntLoop).nFactor
            End If
        Next

        ' A factor of zero or less sets the matching sum to 0, which also stops the rescaling
        ' loops for that type.
        If fInstantFactor > 0 Then
            fFirstWords /= fInstantFactor
        Else
            fFirstWords = 0
        End If

        If fConstantFactor > 0 Then
            fSecondWords /= fConstantFactor
        Else
            fSecondWords = 0
        End If

        If fCommonFactor > 0 Then
            fThirdWords /= fCommonFactor
        Else
            fThirdWords = 0
        End If

        If CheckBox9.Checked Then

            nScale = 1

            ' Raises nScale by powers of ten until each non-zero sum times nScale is at least 1.
            ' Each loop continues from the scale the previous one reached, and one shared scale
            ' keeps the three sums in proportion. For example, fFirstWords 0.004 goes through
            ' 0.04, 0.4 and 4, leaving nScale at 1000.
            Do While (fFirstWords * nScale) < 1 And fFirstWords > 0
                nScale *= 10
            Loop
            Do While (fThirdWords * nScale) < 1 And fThirdWords > 0
                nScale *= 10
            Loop
            Do While (fSecondWords * nScale) < 1 And fSecondWords > 0
                nScale *= 10
            Loop

            fThirdWords *= nScale
            fSecondWords *= nScale
            fFirstWords *= nScale

        End If

        nFourthScale = 1

        ' Grows nFourthScale until each non-zero sum times it reaches fFourthWords, then
        ' multiplies fFourthWords by 10 / nFourthScale. For example, fFirstWords 4 and
        ' fFourthWords 250 step 4, 40, 400, stopping at 100 and giving 250 * 10 / 100 = 25. With
        ' CheckBox9 unchecked all sums are 0, so the loops do not run and fFourthWords ends at 0.
        Do While (fFirstWords * nFourthScale) < fFourthWords And fFirstWords > 0
            nFourthScale *= 10
        Loop
        Do While (fThirdWords * nFourthScale) < fFourthWords And fThirdWords > 0
            nFourthScale *= 10
        Loop
        Do While (fSecondWords * nFourthScale) < fFourthWords And fSecondWords > 0
            nFourthScale *= 10
        Loop

        If nFourthScale > 0 Then
            fFourthWords = CSng(fFourthWords * (10.0 / nFourthScale))
        End If

        ' Copies each found record into its group in aSFamilyResults order. Records missing from
        ' aSFamily, or with another Kingdom letter, go into no group.
        For IntLoop = 0 To AppState.aSFamilyResults.GetUpperBound(0)
            'Locates Extracts by name in remedy file
            BinarySearchResult = Array.BinarySearch(AppState.aSFamily, AppState.aSFamilyResults(IntLoop).Word, nameComparer)

            'If Extract Found 
            If BinarySearchResult > -1 Then

                'Select Case Type of Extract
                Select Case AppState.aSFamily(BinarySearchResult).Kingdom.ToUpper

                    Case CStr("K")

                        nThirdLinks += AppState.aSFamilyResults(IntLoop).aLinkWord.Count

                        nThirdCount += 1
                        GroupThreeItems(nThirdCount) = AppState.aSFamilyResults(IntLoop)

                    Case CStr("W")

                        nSecondLinks += AppState.aSFamilyResults(IntLoop).aLinkWord.Count

                        nSecondCount += 1
                        GroupTwoItems(nSecondCount) = AppState.aSFamilyResults(IntLoop)

                    Case CStr("I")

                        nFourthLinks += AppState.aSFamilyResults(IntLoop).aLinkWord.Count

                        nFourthCount += 1
                        FourthGroup(nFourthCount) = AppState.aSFamilyResults(IntLoop)

                    Case CStr("F")
                        nFirstLinks += AppState.aSFamilyResults(IntLoop).aLinkWord.Count

                        nFirstCount += 1
                        FirstGroup(nFirstCount) = AppState.aSFamilyResults(IntLoop)

                End Select
                ' The weight goes to the element just stored above, so this relies on the group
                ' counter having been incremented in the same pass. Records with nWordCount of zero or
                ' less add nothing.
                If CheckBox9.Checked Then
                    If AppState.aSFamily(BinarySearchResult).nWordCount > 0 Then
                        Select Case AppState.aSFamily(BinarySearchResult).Kingdom.ToLower
                            Case CStr("f")
                                ' Adds the record's word count divided by its type's scaled sum.
                                ' For example, nWordCount 20 with fFirstWords 4 adds 5 to nFactor.
                                FirstGroup(nFirstCount).nFactor += CSng(AppState.aSFamily(BinarySearchResult).nWordCount / fFirstWords)
                            Case CStr("w")
                                GroupTwoItems(nSecondCount).nFactor += CSng(AppState.aSFamily(BinarySearchResult).nWordCount / fSecondWords)
                            Case CStr("k")
                                GroupThreeItems(nThirdCount).nFactor += CSng(AppState.aSFamily(BinarySearchResult).nWordCount / fThirdWords)
                            Case CStr("i")
                                FourthGroup(nFourthCount).nFactor += CSng(AppState.aSFamily(BinarySearchResult).nWordCount / fFourthWords)
                        End Select
                    End If
                End If
            End If
        Next
        ' A group that received nothing is trimmed to one element at index 0, which holds whatever
        ' the ReDim left there rather than a real record.
        If nThirdCount = -1 Then
            nThirdCount = 0
        End If
        ' ReDim Preserve keeps the first nThirdCount + 1 entries, which are exactly the records
        ' stored in this pass.
        ReDim Preserve GroupThreeItems(nThirdCount)
        If nSecondCount = -1 Then
            nSecondCount = 0
        End If
        ReDim Preserve GroupTwoItems(nSecondCount)
        If nFourthCount = -1 Then
            nFourthCount = 0
        End If
        ReDim Preserve FourthGroup(nFourthCount)
        If nFirstCount = -1 Then
            nFirstCount = 0
        End If
        ReDim Preserve FirstGroup(nFirstCount)

        ' Groups are only sorted when the weighting sums were built. Otherwise they stay in aSFamilyResults
        ' order. AppState.bTotalCount picks which comparer is used for all four.
        If CheckBox9.Checked Then

            If AppState.bTotalCount Then

                Dim rankComparer As New RankThenKeyComparer
                Array.Sort(FourthGroup, rankComparer)
                Array.Sort(GroupTwoItems, rankComparer)
                Array.Sort(GroupThreeItems, rankComparer)
                Array.Sort(FirstGroup, rankComparer)

            Else

                Dim TempStorage As New ScoreThenKeyComparer
                Array.Sort(FourthGroup, TempStorage)
                Array.Sort(GroupTwoItems, TempStorage)
                Array.Sort(GroupThreeItems, TempStorage)
                Array.Sort(FirstGroup, TempStorage)

            End If

        End If

        'These variables store default values for pop up window to work out frequencies
        _axisScaleX = AppState.GetDefaultSng("Settings", "Instants", 1)
        ' Reads the same setting keys as NumericUpDown9, 8 and 7 in HandleFormLoad, but with a
        ' default of 1 for each instead of 4, 2 and 5.
        _axisScaleY = AppState.GetDefaultSng("Settings", "Constants", 1)
        _axisScaleZ = AppState.GetDefaultSng("Settings", "Common", 1)

        'Sets up organ with greatest frequency
        If AppState.nKingdomModifier = 0 Then 'Organ with Greatest Number of Remedies

            ' An nKingdomModifier of 0 is replaced with the type whose frequency is strictly largest: 1 for
            ' Instant, 2 for Constant, 3 for Common. A tie leaves it at 0. An nKingdomModifier that is already
            ' set maps to _activeAxis as nKingdomModifier - 1.
            If fInstantFactor > fConstantFactor And fInstantFactor > fCommonFactor Then
                AppState.nKingdomModifier = 1
                ' Whenever nKingdomModifier starts at 0, _activeAxis ends at -1 even if a type is
                ' chosen here. Only a later call maps the chosen value to 0 to 2.
                _activeAxis = -1
            ElseIf fConstantFactor > fInstantFactor And fConstantFactor > fCommonFactor Then
                AppState.nKingdomModifier = 2
                _activeAxis = -1
            ElseIf fCommonFactor > fConstantFactor And fCommonFactor > fInstantFactor Then
                AppState.nKingdomModifier = 3
                _activeAxis = -1
            Else
                AppState.nKingdomModifier = 0
                _activeAxis = -1
            End If

            'Synchronise Organ Pop Up Menu with main graph
        ElseIf AppState.nKingdomModifier = 1 Then
            _activeAxis = 0
        ElseIf AppState.nKingdomModifier = 2 Then
            _activeAxis = 1
        ElseIf AppState.nKingdomModifier = 3 Then
            _activeAxis = 2
        Else
            ' Any nKingdomModifier outside 0 to 3 leaves _activeAxis at -1.
            _activeAxis = -1
        End If

    End Sub

    'Refresh Chart
    Private Sub RefreshChart(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize, Chart1.MouseDown
        ' Repaints the chart on every form resize and on every mouse press on the chart.
        Chart1.Refresh()
    End Sub

    'Exit Menu if Menu is Trying to Open
    Private Sub HideFormWhenChecked(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        ' Reads Visible on the untyped sender through late binding. AppState.fb is hidden each
        ' time this form becomes visible, and nothing happens when the form is hidden.
        If sender.Visible Then
            AppState.fb.Hide()
        End If
    End Sub

End Class
