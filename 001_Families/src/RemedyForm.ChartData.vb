Partial Public Class RemedyForm
    Inherits System.Windows.Forms.Form

    Private Sub HandleKeyShortcuts(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        ' Each Escape press hides only the first visible one of Panel6, Panel2 and PicRemedies.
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

            If Panel1.Visible Then
                'Hides Panel
                Panel1.Visible = False
            Else
                'Shows Panel
                Panel1.Visible = True
            End If

        ElseIf e.Control And e.KeyCode = Keys.S Then

            ' Only the weighting flag changes. The groups are not rearranged, so the chart is
            ' rebuilt from the current arrays.
            UseWeighting = Not UseWeighting

            Chart1.Series.Clear()

            'Create Chart Series
            ChartRenderer.BuildColumnChart(Chart1, AppState.aSFamilyResults, GroupThreeItems, GroupTwoItems, FirstGroup, UseWeighting)

            Chart1.Refresh()

        End If
    End Sub

    Private Sub HandleFormLoad(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        UseWeighting = AppState.a("Colors", "ShowLabels", True)

        'Retrieve fonts for remedies and organs
        AppState.a("Fonts", BaseFont)
        ' If the font can't be applied, the controls not yet set keep their designer fonts, and
        ' loading goes on.
        Try
            Button5.Font = BaseFont
            ListBox2.Font = BaseFont
        Catch ex As Exception
            'do nothing
        End Try

        Cursor.Current = Cursors.WaitCursor

        ' Lets the form's KeyDown handler see shortcuts while a child control has focus.
        KeyPreview = True

        'Reads settings
        NumericUpDown1.Value = AppState.GetDefaultSng("Settings", "Inst", 1)
        ' Setting Value outside a control's Minimum..Maximum throws ArgumentOutOfRangeException,
        ' which would end the load here.
        NumericUpDown2.Value = AppState.GetDefaultSng("Settings", "Cons", 1)
        NumericUpDown3.Value = AppState.GetDefaultSng("Settings", "Comm", 1)
        NumericUpDown4.Value = AppState.GetDefaultSng("Settings", "Patients", 1)
        NumericUpDown5.Value = AppState.GetDefaultSng("Settings", "Symptoms", 1)
        NumericUpDown6.Value = AppState.GetDefaultSng("Settings", "Store", 0)

        NumericUpDown9.Value = AppState.GetDefaultSng("Settings", "Instants", 4)
        NumericUpDown8.Value = AppState.GetDefaultSng("Settings", "Constants", 2)
        NumericUpDown7.Value = AppState.GetDefaultSng("Settings", "Common", 5)

        NumericUpDown10.Value = AppState.GetDefaultSng("Settings", "FlowerPrices", 10)

        CheckBox1.Checked = AppState.a("Settings", "Sort Store", False)

        ' This must run after the settings above, because it reads NumericUpDown6, NumericUpDown10
        ' and CheckBox1. It must also run before the loops below, because it redimensions the
        ' group arrays.
        ArrangeChartData()

        Dim IntLoop, co, tempint2, sinkint As Integer
        Dim tempsa As New Comparers.CodeComparer

        'link frequencies to extracts

        Dim BinarySearchResult As Integer 'Stores result from binary search method 
        ' Sets ais = ahb / nWordCount from the matching vocabulary record, for example 100 / 4 = 25. A
        ' missing record, or an nWordCount of zero or less, gives 1. Array.BinarySearch needs aSFamily sorted
        ' in CodeComparer order, or records that exist read as missing.
        For IntLoop = 0 To FourthGroup.GetUpperBound(0)
            'Locates Extracts by name in remedy file
            BinarySearchResult = Array.BinarySearch(AppState.aSFamily, FourthGroup(IntLoop).Word, tempsa)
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
        For tempint2 = 0 To GroupThreeItems.GetUpperBound(0)
            BinarySearchResult = Array.BinarySearch(AppState.aSFamily, GroupThreeItems(tempint2).Word, tempsa)
            If BinarySearchResult > -1 Then
                If AppState.aSFamily(BinarySearchResult).nWordCount > 0 Then 'Avoid div/0
                    GroupThreeItems(tempint2).ais = AppState.ahb / AppState.aSFamily(BinarySearchResult).nWordCount
                Else
                    GroupThreeItems(tempint2).ais = 1
                End If
            Else
                GroupThreeItems(tempint2).ais = 1
            End If
        Next
        For sinkint = 0 To GroupTwoItems.GetUpperBound(0)
            BinarySearchResult = Array.BinarySearch(AppState.aSFamily, GroupTwoItems(sinkint).Word, tempsa)
            If BinarySearchResult > -1 Then
                If AppState.aSFamily(BinarySearchResult).nWordCount > 0 Then 'Avoid div/0
                    GroupTwoItems(sinkint).ais = AppState.ahb / AppState.aSFamily(BinarySearchResult).nWordCount
                Else
                    GroupTwoItems(sinkint).ais = 1
                End If
            Else
                GroupTwoItems(sinkint).ais = 1
            End If
        Next
        For co = 0 To FirstGroup.GetUpperBound(0)
            BinarySearchResult = Array.BinarySearch(AppState.aSFamily, FirstGroup(co).Word, tempsa)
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

        WindowState = FormWindowState.Maximized

        'Make Chart
        ChartRenderer.BuildColumnChart(Chart1, AppState.aSFamilyResults, GroupThreeItems, GroupTwoItems, FirstGroup, UseWeighting)
        Chart1.Refresh()

        'Add Patient ID if it exists
        If AppState.sFilename.Length > 0 Then
            Text = "Meridians - " & AppState.sFilename
        Else
            Text = "Meridians"
        End If

        Button1.BringToFront()
        Button2.BringToFront()

        Cursor.Current = Cursors.Default

        _isLoaded = False

    End Sub

    Private Sub ArrangeChartData()
        Dim IntLoop As Integer
        Dim sinkint, sinkint2, BinarySearchResult As Integer
        Dim sinksingle, tempsingle2 As Single
        Dim tempint4 As Integer
        Dim tempoutgotint As Single
        Dim TempStoreInt1, Tempstoreint3 As Integer
        Dim TempStoreInt2 As Single
        Dim tempsinglelong2, tempsinglelong3, tempsinglelong4 As Single
        Dim tempsinglelong5 As Single
        Dim tempint5, TotalFrequency, tempint7 As Integer

        TotalFrequency = CInt(AppState.agq + AppState.agr + AppState.ags)
        If TotalFrequency = 0 Then
            TotalFrequency = 1
        End If

        sinkint = -1
        sinkint2 = -1
        IntLoop = -1

        Dim VocabRemedyFrameCounter As Integer = -1
        Dim COunterInteger4 As Integer = -1
        Dim kingdomCode As String

        ' Each group is sized for every record, because any one type may hold all of them. The
        ' trims below shrink them afterwards.
        ReDim GroupThreeItems(AppState.aSFamilyResults.GetUpperBound(0))
        ReDim GroupTwoItems(AppState.aSFamilyResults.GetUpperBound(0))
        ReDim FourthGroup(AppState.aSFamilyResults.GetUpperBound(0))
        ReDim FirstGroup(AppState.aSFamilyResults.GetUpperBound(0))

        Dim TempString As String

        Dim Func As New Comparers.CodeComparer

        Dim GodKnowsWhyVariableName As Boolean
        Dim GodKnowsWhyVariableName2 As Integer

        If CheckBox9.Checked Then

            For IntLoop = 0 To AppState.aSFamilyResults.GetUpperBound(0)

                'We find the remedy in the vocabulary
                BinarySearchResult = Array.BinarySearch(AppState.aSFamily, AppState.aSFamilyResults(IntLoop).Word, Func)

                If BinarySearchResult > -1 Then 'If remedy was found make changes 

                    ' When NumericUpDown6 is 0, every found record counts. Otherwise each type's
                    ' own counter is compared with it, so only the earliest records of that type
                    ' in aSFamilyResults order are summed.
                    If NumericUpDown6.Value = 0 Then
                        GodKnowsWhyVariableName = True
                    Else
                        TempString = AppState.aSFamily(BinarySearchResult).Kingdom.ToLower
                        ' If record falls within one of the categories as below, add it to the total

                        If TempString = CStr("f") Then
                            sinkint2 += 1
                            GodKnowsWhyVariableName = sinkint2 < NumericUpDown6.Value
                        ElseIf TempString = CStr("w") Then
                            VocabRemedyFrameCounter += 1
                            GodKnowsWhyVariableName = VocabRemedyFrameCounter < NumericUpDown6.Value
                        ElseIf TempString = CStr("k") Then
                            COunterInteger4 += 1
                            GodKnowsWhyVariableName = COunterInteger4 < NumericUpDown6.Value
                        ElseIf TempString = CStr("i") Then
                            sinkint += 1
                            GodKnowsWhyVariableName = sinkint < NumericUpDown6.Value
                        End If

                    End If


                    If GodKnowsWhyVariableName Then
                        tempsinglelong4 += AppState.aSFamily(BinarySearchResult).nWordCount
                        kingdomCode = AppState.aSFamily(BinarySearchResult).Kingdom.ToLower
                        If kingdomCode = CStr("f") Then
                            tempsinglelong5 += AppState.aSFamily(BinarySearchResult).nWordCount
                        ElseIf kingdomCode = CStr("w") Then
                            tempsinglelong3 += AppState.aSFamily(BinarySearchResult).nWordCount
                        ElseIf kingdomCode = CStr("k") Then
                            TempStoreInt2 += AppState.aSFamily(BinarySearchResult).nWordCount
                        ElseIf kingdomCode = CStr("i") Then
                            tempoutgotint += AppState.aSFamily(BinarySearchResult).nWordCount
                        End If
                    End If
                End If

            Next

            ' Turns the total into a per-record level, then divides it by NumericUpDown10. For
            ' example, a total of 600 over an upper bound of 99, with 10, gives about 0.606.
            tempsinglelong4 /= AppState.aSFamily.GetUpperBound(0)
            tempsinglelong4 /= CSng(NumericUpDown10.Value)

            ' The same counters are reused below as write positions into the group arrays, so they
            ' must go back to -1 before the grouping pass.
            VocabRemedyFrameCounter = -1
            sinkint2 = -1
            sinkint = -1
            COunterInteger4 = -1

            tempsinglelong5 /= tempsinglelong4
            tempsinglelong3 /= tempsinglelong4
            TempStoreInt2 /= tempsinglelong4

            ' With CheckBox1 checked, the sums are also divided by the aSFamilyResults record count when
            ' NumericUpDown6 is 0, or by NumericUpDown6 otherwise.
            If CheckBox1.Checked = True Then
                If NumericUpDown6.Value = 0 Then
                    tempsinglelong5 /= AppState.aSFamilyResults.GetLength(0)
                    tempsinglelong3 /= AppState.aSFamilyResults.GetLength(0)
                    TempStoreInt2 /= AppState.aSFamilyResults.GetLength(0)
                    tempoutgotint /= AppState.aSFamilyResults.GetLength(0)
                Else
                    tempsinglelong5 /= CSng(NumericUpDown6.Value)
                    tempsinglelong3 /= CSng(NumericUpDown6.Value)
                    TempStoreInt2 /= CSng(NumericUpDown6.Value)
                    tempoutgotint /= CSng(NumericUpDown6.Value)
                End If
            End If

        End If

        'Frequencies calculated
        For IntLoop = 0 To AppState.alKingdom.GetUpperBound(0)

            TempString = AppState.alKingdom(IntLoop).Word

            If TempString = CStr("Instant") Then
                tempsinglelong2 = AppState.alKingdom(IntLoop).nFactor
            ElseIf TempString = CStr("Common") Then
                tempsingle2 = AppState.alKingdom(IntLoop).nFactor
            ElseIf TempString = CStr("Constant") Then
                sinksingle = AppState.alKingdom(IntLoop).nFactor
            End If
        Next

        ' A type whose frequency is zero or not listed gets a factor of 0.
        If tempsinglelong2 > 0 Then
            tempsinglelong5 /= tempsinglelong2
        Else
            tempsinglelong5 = 0
        End If

        If sinksingle > 0 Then
            tempsinglelong3 /= sinksingle
        Else
            tempsinglelong3 = 0
        End If

        If tempsingle2 > 0 Then
            TempStoreInt2 /= tempsingle2
        Else
            TempStoreInt2 = 0
        End If

        If CheckBox9.Checked Then

            TempStoreInt1 = 1

            ' Finds one shared power of ten that lifts every positive factor to at least 1, so the
            ' ratios between groups are kept. For example, factors 0.004 and 0.3 give 1000, making
            ' them 4 and 300. The > 0 test keeps a zero factor from looping forever.
            Do While (tempsinglelong5 * TempStoreInt1) < 1 And tempsinglelong5 > 0
                TempStoreInt1 *= 10
            Loop
            Do While (TempStoreInt2 * TempStoreInt1) < 1 And TempStoreInt2 > 0
                TempStoreInt1 *= 10
            Loop
            Do While (tempsinglelong3 * TempStoreInt1) < 1 And tempsinglelong3 > 0
                TempStoreInt1 *= 10
            Loop

            TempStoreInt2 *= TempStoreInt1
            tempsinglelong3 *= TempStoreInt1
            tempsinglelong5 *= TempStoreInt1

        End If

        Tempstoreint3 = 1

        Do While (tempsinglelong5 * Tempstoreint3) < tempoutgotint And tempsinglelong5 > 0
            Tempstoreint3 *= 10
        Loop
        Do While (TempStoreInt2 * Tempstoreint3) < tempoutgotint And TempStoreInt2 > 0
            Tempstoreint3 *= 10
        Loop
        Do While (tempsinglelong3 * Tempstoreint3) < tempoutgotint And tempsinglelong3 > 0
            Tempstoreint3 *= 10
        Loop

        If Tempstoreint3 > 0 Then
            tempoutgotint = CSng(tempoutgotint * (10.0 / Tempstoreint3))
        End If

        For IntLoop = 0 To AppState.aSFamilyResults.GetUpperBound(0)
            'Locates Extracts by name in remedy file
            BinarySearchResult = Array.BinarySearch(AppState.aSFamily, AppState.aSFamilyResults(IntLoop).Word, Func)

            'If Extract Found 
            If BinarySearchResult > -1 Then

                'Select Case Type of Extract
                Select Case AppState.aSFamily(BinarySearchResult).Kingdom.ToUpper

                    Case CStr("K")

                        GodKnowsWhyVariableName2 += AppState.aSFamilyResults(IntLoop).aLinkWord.Count

                        COunterInteger4 += 1
                        GroupThreeItems(COunterInteger4) = AppState.aSFamilyResults(IntLoop)

                    Case CStr("W")

                        tempint7 += AppState.aSFamilyResults(IntLoop).aLinkWord.Count

                        VocabRemedyFrameCounter += 1
                        GroupTwoItems(VocabRemedyFrameCounter) = AppState.aSFamilyResults(IntLoop)

                    Case CStr("I")

                        tempint5 += AppState.aSFamilyResults(IntLoop).aLinkWord.Count

                        sinkint += 1
                        FourthGroup(sinkint) = AppState.aSFamilyResults(IntLoop)

                    Case CStr("F")
                        tempint4 += AppState.aSFamilyResults(IntLoop).aLinkWord.Count

                        sinkint2 += 1
                        FirstGroup(sinkint2) = AppState.aSFamilyResults(IntLoop)

                End Select
                ' The weight goes to the element just stored above, so this relies on the group
                ' counter having been incremented in the same pass. Records with nWordCount of zero or
                ' less add nothing.
                If CheckBox9.Checked Then
                    If AppState.aSFamily(BinarySearchResult).nWordCount > 0 Then
                        Select Case AppState.aSFamily(BinarySearchResult).Kingdom.ToLower
                            Case CStr("f")
                                FirstGroup(sinkint2).nFactor += CSng(AppState.aSFamily(BinarySearchResult).nWordCount / tempsinglelong5)
                            Case CStr("w")
                                GroupTwoItems(VocabRemedyFrameCounter).nFactor += CSng(AppState.aSFamily(BinarySearchResult).nWordCount / tempsinglelong3)
                            Case CStr("k")
                                GroupThreeItems(COunterInteger4).nFactor += CSng(AppState.aSFamily(BinarySearchResult).nWordCount / TempStoreInt2)
                            Case CStr("i")
                                FourthGroup(sinkint).nFactor += CSng(AppState.aSFamily(BinarySearchResult).nWordCount / tempoutgotint)
                        End Select
                    End If
                End If
            End If
        Next
        ' An empty group is trimmed to one default element rather than zero length, so
        ' GetUpperBound(0) is never -1 in later loops.
        If COunterInteger4 = -1 Then
            COunterInteger4 = 0
        End If
        ReDim Preserve GroupThreeItems(COunterInteger4)
        If VocabRemedyFrameCounter = -1 Then
            VocabRemedyFrameCounter = 0
        End If
        ReDim Preserve GroupTwoItems(VocabRemedyFrameCounter)
        If sinkint = -1 Then
            sinkint = 0
        End If
        ReDim Preserve FourthGroup(sinkint)
        If sinkint2 = -1 Then
            sinkint2 = 0
        End If
        ReDim Preserve FirstGroup(sinkint2)

        ' Groups are only sorted when the weighting sums were built. Otherwise they stay in aSFamilyResults
        ' order. AppState.bTotalCount picks which comparer is used for all four.
        If CheckBox9.Checked Then

            If AppState.bTotalCount Then

                Dim TempStorage2 As New RankThenKeyComparer
                Array.Sort(FourthGroup, TempStorage2)
                Array.Sort(GroupTwoItems, TempStorage2)
                Array.Sort(GroupThreeItems, TempStorage2)
                Array.Sort(FirstGroup, TempStorage2)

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
        _axisScaleY = AppState.GetDefaultSng("Settings", "Constants", 1)
        _axisScaleZ = AppState.GetDefaultSng("Settings", "Common", 1)

        'Sets up organ with greatest frequency
        If AppState.nKingdomModifier = 0 Then 'Organ with Greatest Number of Remedies

            ' An nKingdomModifier of 0 is replaced with the type whose frequency is strictly largest: 1 for
            ' Instant, 2 for Constant, 3 for Common. A tie leaves it at 0. An nKingdomModifier that is already
            ' set maps to _activeAxis as nKingdomModifier - 1.
            If tempsinglelong2 > sinksingle And tempsinglelong2 > tempsingle2 Then
                AppState.nKingdomModifier = 1
                _activeAxis = -1
            ElseIf sinksingle > tempsinglelong2 And sinksingle > tempsingle2 Then
                AppState.nKingdomModifier = 2
                _activeAxis = -1
            ElseIf tempsingle2 > sinksingle And tempsingle2 > tempsinglelong2 Then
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
            _activeAxis = -1
        End If

    End Sub

    'Refresh Chart
    Private Sub RefreshChart(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize, Chart1.MouseDown
        Chart1.Refresh()
    End Sub

    'Exit Menu if Menu is Trying to Open
    Private Sub HideFormWhenChecked(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        ' sender is read late-bound, which needs Option Strict Off.
        If sender.Visible Then
            AppState.fb.Hide()
        End If
    End Sub

End Class
