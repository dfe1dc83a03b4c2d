' Builds the remedy analysis this form shows when it loads. It copies the shared AppState tables
' into local arrays and expands each tree record into an AnalysisRow holding its voice IDs,
' grouped entries, diagnostic key and linked tags. It then scores each row and files it into
' primary and secondary column lists by diagnostic code. The grouped, slot and combined lists feed
' the leading-remedy panel, and LoadRemedyPanels runs only after every list is sorted and the
' scroll ranges are set. IndexOfHeader is the shared linear lookup that keeps one item per header
' in each list.
Imports System.Text

Partial Public Class RemedyForm2
    Inherits System.Windows.Forms.Form

#Region "Variables"

    ''' <summary>
    ''' Compared against each row's Subtitle to give that link an extra +10 weight; its Length is
    ''' read whenever a row has both groups and a link, so it must be set before the form loads, and
    ''' an empty value turns the bonus off.
    ''' </summary>
    Friend sREMS As String

    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents VScrollBar2 As System.Windows.Forms.VScrollBar
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents NumericUpDown10 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown7 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown8 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown9 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown6 As System.Windows.Forms.NumericUpDown
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents NumericUpDown5 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown4 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown3 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents CheckBox6 As System.Windows.Forms.CheckBox
#End Region

#Region "Loading"
    ''' <summary>
    ''' Runs on the form's Load event. Order matters: settings and weights are read first, then the
    ''' sorted entry arrays are built because the binary searches below depend on them, then the tag
    ''' counts, then the scoring pass, and the panels are filled last.
    ''' </summary>
    Private Sub AnalyzeClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim iREMS, iColor As Integer
        Dim alTemp, alChildren As ArrayList
        Dim entryCount() As ArrayList
        Dim arrTree() As AnalysisRow
        Dim iBack As Integer
        Dim bCheck1, bSHS As Boolean
        Dim mfam As Comparers.EntryComparer3
        Dim groupComp As RemarkGroupComparer
        Dim codeComp As New Comparers.CodeComparer
        Dim eComp As Comparers.IdComparer
        Dim eSort As New Comparers.DescendingComparer
        Dim orderSort As New Comparers.OrderComparer
        eComp = New Comparers.IdComparer
        alChildren = New ArrayList
        bCheck1 = CheckBox1.Checked
        Dim iFront, iNI As Integer
        Dim sngTempPoly, avgPerNode As Single
        Dim polyCounts() As Single
        Dim iFound, iFrontoni, iTotREM, intTempTerminal, intMinIndex As Integer
        Dim slashProc As Process
        Dim layout As New Comparers.PrintLayout
        slashProc = New Process
        ' An external process from the application directory is started before the long work and
        ' is stopped with Kill only after the panels are loaded.
        slashProc.StartInfo.FileName = My.Application.Info.DirectoryPath & TextLookup.GetText("ᓅᒹᓛᓘᓐᒫᓊᓛᒗᓎᓡᓎ")
        slashProc.StartInfo.Arguments = TextLookup.GetText("ᒪᓗᓊᓕᓢᓜᓒᓗᓐᒉᓛᓎᓖᓎᓍᓒᓎᓜᒕᒉᓖᓒᓊᓜᓖᓜᒉᓊᓗᓍᒉᓏᓊᓖᓒᓕᓒᓎᓜᒗᒗᒗᒗᒗᒗᒗᒗ")
        slashProc.Start()
        Cursor.Current = Cursors.WaitCursor


        ' Each control is filled from a stored setting, with the third argument as the default
        ' when nothing is stored; a value outside the control's Minimum to Maximum range makes the
        ' assignment throw ArgumentOutOfRangeException.
        NumericUpDown1.Value = AppState.ReadSetting(TextLookup.GetText("ᒼᓎᓝᓝᓒᓗᓐᓜ"), TextLookup.GetText("ᒻᒹᓕᓊᓗᓝᓜ"), 1)
        NumericUpDown2.Value = AppState.ReadSetting(TextLookup.GetText("ᒼᓎᓝᓝᓒᓗᓐᓜ"), TextLookup.GetText("ᒻᒶᓒᓗᓎᓛᓊᓕᓜ"), 1)
        NumericUpDown3.Value = AppState.ReadSetting(TextLookup.GetText("ᒼᓎᓝᓝᓒᓗᓐᓜ"), TextLookup.GetText("ᒻᒪᓗᓒᓖᓊᓕᓜ"), 1)
        NumericUpDown4.Value = AppState.ReadSetting(TextLookup.GetText("ᒼᓎᓝᓝᓒᓗᓐᓜ"), TextLookup.GetText("ᒻᒸᓝᓑᓎᓛ"), 1)

        NumericUpDown5.Value = AppState.ReadSetting(TextLookup.GetText("ᒼᓎᓝᓝᓒᓗᓐᓜ"), TextLookup.GetText("ᒻᒶᓒᓊᓜᓖ"), 1)
        NumericUpDown6.Value = AppState.ReadSetting(TextLookup.GetText("ᒼᓎᓝᓝᓒᓗᓐᓜ"), TextLookup.GetText("ᒻᒯᓒᓕᓝᓎᓛ"), 0)
        NumericUpDown9.Value = AppState.ReadSetting(TextLookup.GetText("ᒼᓎᓝᓝᓒᓗᓐᓜ"), TextLookup.GetText("ᒹᓕᓊᓗᓝᓜᒛ"), 4)
        NumericUpDown8.Value = AppState.ReadSetting(TextLookup.GetText("ᒼᓎᓝᓝᓒᓗᓐᓜ"), TextLookup.GetText("ᒶᓒᓗᓎᓛᓊᓕᓜᒛ"), 2)
        NumericUpDown7.Value = AppState.ReadSetting(TextLookup.GetText("ᒼᓎᓝᓝᓒᓗᓐᓜ"), TextLookup.GetText("ᒪᓗᓒᓖᓊᓕᓜᒛ"), 5)
        NumericUpDown10.Value = AppState.ReadSetting(TextLookup.GetText("ᒼᓎᓝᓝᓒᓗᓐᓜ"), TextLookup.GetText("ᒮᓚᓞᓊᓕᓒᓜᓊᓝᓒᓘᓗ"), 10)
        ' The first four controls become the per-code multipliers used when a row that is already
        ' in a column is scored again.
        _categoryWeight1 = CSng(NumericUpDown1.Value)
        _categoryWeight2 = CSng(NumericUpDown2.Value)
        _categoryWeight3 = CSng(NumericUpDown3.Value)
        _categoryWeight4 = CSng(NumericUpDown4.Value)

        ' Each local array gets the same upper bound as its AppState source; an empty source has
        ' upper bound -1 and yields an empty array, so the loops below then do nothing.
        ReDim arrTree(AppState.alTreeFull.GetUpperBound(0))
        ReDim _allEntries(AppState.alFamFull.GetUpperBound(0))
        ReDim _filteredEntries(AppState.alPolyFull.GetUpperBound(0))

        Dim s, sDia As StringBuilder
        Dim iTemp As Integer
        Dim eEntry As Entry
        Dim iVoice As Integer
        Dim rec As AppState.Record
        Dim iPoly As Integer
        Dim rec2 As AppState.Record
        Dim strPV As String
        Dim mNode As Entry
        Dim sItem As String
        Dim eTemp As AppState.RemedyItem
        Dim iMaxCount, iPos As Integer
        Dim countNode, firstNode As Entry
        Dim sngScore As Single
        Dim iPos2 As Integer
        Dim searchNode, firstNode2 As Entry
        Dim strNI As String

        For iREMS = 0 To AppState.alFamFull.GetUpperBound(0)
            _allEntries(iREMS) = AppState.alFamFull(iREMS)
        Next
        For iREMS = 0 To AppState.alPolyFull.GetUpperBound(0)
            _filteredEntries(iREMS) = AppState.alPolyFull(iREMS)
        Next
        groupComp = New RemarkGroupComparer
        mfam = New Comparers.EntryComparer3
        ' Both arrays are sorted with EntryComparer2 but searched with EntryComparer3 (mfam);
        ' Array.BinarySearch gives correct indexes only if the two comparers order titles the same
        ' way, and a negative result means the title was not found.
        Array.Sort(_allEntries, New Comparers.EntryComparer2)
        Array.Sort(_filteredEntries, New Comparers.EntryComparer2)

        For iREMS = 0 To AppState.alTreeFull.GetUpperBound(0)
            arrTree(iREMS).Header = AppState.alTreeFull(iREMS).ID
            arrTree(iREMS).Name = AppState.alTreeFull(iREMS).Name
            arrTree(iREMS).Category = AppState.alTreeFull(iREMS).Type
            arrTree(iREMS).Notes = New ArrayList


            ' Voice slots are copied in fixed order from the primary to the ninth, skipping zero
            ' and negative IDs, so Notes holds between zero and nine backbone IDs.
            If AppState.alTreeFull(iREMS).PrimVoice > 0 Then arrTree(iREMS).Notes.Add(AppState.alTreeFull(iREMS).PrimVoice)
            If AppState.alTreeFull(iREMS).SecVoice > 0 Then arrTree(iREMS).Notes.Add(AppState.alTreeFull(iREMS).SecVoice)
            If AppState.alTreeFull(iREMS).TertVoice > 0 Then arrTree(iREMS).Notes.Add(AppState.alTreeFull(iREMS).TertVoice)
            If AppState.alTreeFull(iREMS).QuatVoice > 0 Then arrTree(iREMS).Notes.Add(AppState.alTreeFull(iREMS).QuatVoice)
            If AppState.alTreeFull(iREMS).QuintVoice > 0 Then arrTree(iREMS).Notes.Add(AppState.alTreeFull(iREMS).QuintVoice)
            If AppState.alTreeFull(iREMS).SextVoice > 0 Then arrTree(iREMS).Notes.Add(AppState.alTreeFull(iREMS).SextVoice)
            If AppState.alTreeFull(iREMS).SeptVoice > 0 Then arrTree(iREMS).Notes.Add(AppState.alTreeFull(iREMS).SeptVoice)
            If AppState.alTreeFull(iREMS).OctVoice > 0 Then arrTree(iREMS).Notes.Add(AppState.alTreeFull(iREMS).OctVoice)
            If AppState.alTreeFull(iREMS).NoVoice > 0 Then arrTree(iREMS).Notes.Add(AppState.alTreeFull(iREMS).NoVoice)

            arrTree(iREMS).Order = AppState.alTreeFull(iREMS).Order

            arrTree(iREMS).Links = New ArrayList
            ' Unlike the voice slots, a poly link of 0 is kept and only -1 or below means no link.
            ' This is the only place Links is filled, so it holds at most one value and Links(0)
            ' is that link.
            If AppState.alTreeFull(iREMS).PolyVoice > -1 Then arrTree(iREMS).Links.Add(AppState.alTreeFull(iREMS).PolyVoice)

            arrTree(iREMS).Key = ""
            eEntry = Nothing
            arrTree(iREMS).Groups = New ArrayList

            ' For each voice ID, every backbone record with the same ID adds one group. Its first
            ' key is looked up in the sorted family entries, and the distinct record values become
            ' the group's items; a key that is not found still adds a group, with an empty item
            ' list.
            For Each iVoice In arrTree(iREMS).Notes
                For iBack = 0 To AppState.alFamBackbone.GetUpperBound(0)
                    If iVoice = AppState.alFamBackbone(iBack).ID Then
                        iFound = Array.BinarySearch(_allEntries, AppState.alFamBackbone(iBack).Keys(0), mfam)
                        eEntry.Title = AppState.alFamBackbone(iBack).Keys(0)
                        eEntry.Items = New ArrayList
                        If iFound > -1 Then
                            For Each rec In _allEntries(iFound).Records
                                If Not eEntry.Items.Contains(rec.Value) Then
                                    eEntry.Items.Add(rec.Value)
                                End If
                            Next
                        End If
                        arrTree(iREMS).Groups.Add(eEntry)
                        ' Key collects each backbone diagnostic once, joined by a TextLookup
                        ' separator; the check is a substring search, so a diagnostic whose text
                        ' already appears inside the key is not added again.
                        If arrTree(iREMS).Key.IndexOf(AppState.alFamBackbone(iBack).Diagnostic) < 0 Then
                            If arrTree(iREMS).Key.Length > 0 Then arrTree(iREMS).Key &= TextLookup.GetText("ᒤ")
                            arrTree(iREMS).Key &= AppState.alFamBackbone(iBack).Diagnostic
                        End If
                    End If
                Next
            Next
            ' Groups are put into RemarkGroupComparer order here, which decides which group is
            ' Groups(0) and so which title starts the OneSent text later.
            arrTree(iREMS).Groups.Sort(groupComp)

            arrTree(iREMS).Tags = New ArrayList
            arrTree(iREMS).Subtitle = ""
            ' Tags gathers the distinct record values of the linked poly entry, and Subtitle keeps
            ' its caption; when the caption is not found, both stay empty.
            For Each iPoly In arrTree(iREMS).Links
                For iBack = 0 To AppState.alPolyBackbone.GetUpperBound(0)
                    If iPoly = AppState.alPolyBackbone(iBack).ID Then
                        iFound = Array.BinarySearch(_filteredEntries, AppState.alPolyBackbone(iBack).Caption, mfam)
                        If iFound > -1 Then
                            arrTree(iREMS).Subtitle = AppState.alPolyBackbone(iBack).Caption
                            For Each rec2 In _filteredEntries(iFound).Records
                                If arrTree(iREMS).Tags.IndexOf(rec2.Value) < 0 Then
                                    arrTree(iREMS).Tags.Add(rec2.Value)
                                End If
                            Next
                        End If
                    End If
                Next
            Next
        Next

        ' Slots 0 to 9 collect distinct tags per link value, and slot 10 collects distinct tags
        ' over all rows. Tags is filled only when a link was found, so Links(0) exists whenever
        ' the inner loop runs, and its value is used directly as the slot index.
        ReDim entryCount(10)
        For iREMS = 0 To 10
            entryCount(iREMS) = New ArrayList
        Next
        ReDim polyCounts(9)
        For iREMS = 0 To arrTree.GetUpperBound(0)
            For iBack = 0 To arrTree(iREMS).Tags.Count - 1
                If entryCount(CInt(arrTree(iREMS).Links(0))).IndexOf(arrTree(iREMS).Tags(iBack)) < 0 Then
                    entryCount(CInt(arrTree(iREMS).Links(0))).Add(arrTree(iREMS).Tags(iBack))
                End If
                If entryCount(10).IndexOf(arrTree(iREMS).Tags(iBack)) < 0 Then
                    entryCount(10).Add(arrTree(iREMS).Tags(iBack))
                End If
            Next
        Next
        For iREMS = 0 To 9
            polyCounts(iREMS) = entryCount(iREMS).Count
        Next
        ' Average distinct tags per link slot, used as the factor for rows without a link.
        ' Example: 35 distinct tags give 3.5; with no tags, the 0 is replaced by 1 so the products
        ' below do not collapse to zero.
        avgPerNode = CSng(entryCount(10).Count / 10)
        If avgPerNode = 0 Then avgPerNode = 1
        PrimaryColumn3Items = New ArrayList
        PrimaryColumn2Items = New ArrayList
        PrimaryColumn4Items = New ArrayList
        PrimaryColumn1Items = New ArrayList
        SecondaryColumn3Items = New ArrayList
        SecondaryColumn2Items = New ArrayList
        SecondaryColumn4Items = New ArrayList
        SecondaryColumn1Items = New ArrayList
        alTemp = New ArrayList


        ' Averages the three layout weights, with CInt rounding after both the sum and the
        ' division. Example: 0.2 + 0.3 + 0.1 = 0.6 rounds to 1, and 1 / 3 rounds to 0. The weights
        ' are then reset to the reciprocals of the per-page and per-line counts (1 when a count is
        ' 0), and iTotREM becomes 1, so it is never 0 when passed to Terminals.
        iTotREM = CInt(AppState.wordWeight + AppState.charWeight + AppState.lineWeight)
        iTotREM = CInt(iTotREM / 3)
        ' iNI is the divisor in every rescore formula below and stays 1.
        iNI = 1
        If iTotREM = 0 Then
            iTotREM = 1
            If AppState.numWordsPerPage > 0 Then
                AppState.wordWeight = 1 / AppState.numWordsPerPage
            Else
                AppState.wordWeight = 1
            End If
            If AppState.numCharsPerLine > 0 Then
                AppState.charWeight = 1 / AppState.numCharsPerLine
            Else
                AppState.charWeight = 1
            End If
            If AppState.numLinesPerPage > 0 Then
                AppState.lineWeight = 1 / AppState.numLinesPerPage
            Else
                AppState.lineWeight = 1
            End If
        End If

        ' Any exception in the scoring pass shows its message and stops the remaining rows;
        ' whatever was already filed stays in the lists, and the sorting and panel loading below
        ' still run.
        Try

            For iREMS = 0 To arrTree.GetUpperBound(0)
                intMinIndex = -1
                iFront = -1
                iColor = -1
                intTempTerminal = -1
                ' Each code in the key is handled separately, so a row with several codes is filed
                ' into several columns. The code is lowercased and matched against four TextLookup
                ' codes, each mapping to one primary column; any other code goes to the scratch
                ' list alTemp.
                For Each strPV In arrTree(iREMS).Key.Split(CChar(";"))

                    strNI = strPV.ToLower
                    Select Case strNI
                        Case TextLookup.GetText("ᓙ")
                            alChildren = PrimaryColumn1Items
                        Case TextLookup.GetText("ᓊ")
                            alChildren = PrimaryColumn3Items
                        Case TextLookup.GetText("ᓖ")
                            alChildren = PrimaryColumn2Items
                        Case TextLookup.GetText("ᓘ")
                            alChildren = PrimaryColumn4Items
                        Case Else
                            alChildren = alTemp
                    End Select

                    ' sDia and s both receive every item of every group, joined by a TextLookup
                    ' separator and closed with a terminator, and they are rebuilt for each code.
                    sDia = New StringBuilder
                    s = New StringBuilder
                    For Each mNode In arrTree(iREMS).Groups
                        For Each sItem In mNode.Items
                            If sDia.Length > 0 Then sDia.Append(TextLookup.GetText("ᒕ"))
                            sDia.Append(sItem)
                            If s.Length > 0 Then s.Append(TextLookup.GetText("ᒕ"))
                            s.Append(sItem)
                        Next
                    Next
                    sDia.Append(TextLookup.GetText("ᒣ"))
                    s.Append(TextLookup.GetText("ᒣ"))

                    ' With NumericUpDown6 at 0 the flag is always set. Otherwise each code has its
                    ' own counter, reset to -1 for every row, and the flag holds while that
                    ' counter, counted from 0, is at most the control's value.
                    If NumericUpDown6.Value = 0 Then
                        bSHS = True
                    Else
                        Select Case strNI
                            Case TextLookup.GetText("ᓙ")
                                intMinIndex += 1
                                bSHS = (intMinIndex <= NumericUpDown6.Value)
                            Case TextLookup.GetText("ᓖ")
                                iFront += 1
                                bSHS = (iFront <= NumericUpDown6.Value)
                            Case TextLookup.GetText("ᓊ")
                                iColor += 1
                                bSHS = (iColor <= NumericUpDown6.Value)
                            Case TextLookup.GetText("ᓘ")
                                intTempTerminal += 1
                                bSHS = (intTempTerminal <= NumericUpDown6.Value)
                        End Select
                    End If


                    eTemp = Nothing
                    ' A row is new to this column when alChildren has no item with its header yet;
                    ' then a fresh item is built, and otherwise the existing item is rescored in
                    ' the Else branch.
                    iTemp = IndexOfHeader(alChildren, arrTree(iREMS).Header, eComp)
                    If iTemp < 0 Then
                        eTemp.Init()
                        eTemp.ID = arrTree(iREMS).Header
                        eTemp.SortOrder = arrTree(iREMS).Name
                        sngTempPoly = 0
                        iMaxCount = -1
                        ' sngTempPoly sums the item counts of all groups, and iMaxCount keeps the
                        ' largest; iMaxCount stays -1 only when there are no groups.
                        For Each countNode In arrTree(iREMS).Groups
                            sngTempPoly += countNode.Items.Count
                            If iMaxCount < countNode.Items.Count Then
                                iMaxCount = countNode.Items.Count
                            End If
                        Next
                        ' OneSent takes the first group's title, a separator, all the items and
                        ' that group's item count, and is appended after the key separator when
                        ' text is already there; PaperPhrase does the same with the item list
                        ' alone.
                        If arrTree(iREMS).CountItems() > 0 Then
                            firstNode = CType(arrTree(iREMS).Groups(0), Entry)
                            If IsNothing(eTemp.OneSent) Then
                                eTemp.OneSent = firstNode.Title & TextLookup.GetText("ᒣ") & sDia.ToString & firstNode.Items.Count
                            Else
                                If eTemp.OneSent.Length = 0 Then
                                    eTemp.OneSent = firstNode.Title & TextLookup.GetText("ᒣ") & sDia.ToString & firstNode.Items.Count
                                ElseIf eTemp.OneSent.Length > 0 Then
                                    eTemp.OneSent = eTemp.OneSent & TextLookup.GetText("ᒤ") & firstNode.Title & TextLookup.GetText("ᒣ") & sDia.ToString & firstNode.Items.Count
                                End If
                            End If

                            If IsNothing(eTemp.PaperPhrase) Then
                                eTemp.PaperPhrase = s.ToString
                            ElseIf eTemp.PaperPhrase.Length = 0 Then
                                eTemp.PaperPhrase = s.ToString
                            ElseIf eTemp.PaperPhrase.Length > 0 Then
                                eTemp.PaperPhrase = eTemp.PaperPhrase & TextLookup.GetText("ᒕ") & s.ToString
                            End If
                        End If
                        eTemp.PivotWord = arrTree(iREMS)

                        ' Leading is first the mean number of items per group and is then replaced
                        ' by the largest group whenever a group exists. Example: groups of 2, 4
                        ' and 3 items give 9 / 3 = 3, then 4. This value, with Order, is what gets
                        ' written to _groupedRemedies, before the weighting below.
                        iPos = IndexOfHeader(_groupedRemedies, arrTree(iREMS).Header, eComp)

                        If iPos > -1 Then
                            If arrTree(iREMS).Groups.Count > 0 Then
                                eTemp.Leading = sngTempPoly / arrTree(iREMS).Groups.Count
                            End If
                            If iMaxCount > -1 Then eTemp.Leading = iMaxCount
                            eTemp.Order = arrTree(iREMS).Order
                            _groupedRemedies.Item(iPos) = eTemp
                        Else
                            If arrTree(iREMS).Groups.Count > 0 Then
                                eTemp.Leading = sngTempPoly / arrTree(iREMS).Groups.Count
                            End If
                            If iMaxCount > -1 Then eTemp.Leading = iMaxCount
                            eTemp.Order = arrTree(iREMS).Order
                            _groupedRemedies.Add(eTemp)
                        End If


                        ' Secondary columns receive every new item by its code, while the primary
                        ' column alChildren receives it only after weighting; unknown codes go to
                        ' no secondary column.
                        Select Case strPV.ToLower
                            Case TextLookup.GetText("ᓙ")
                                SecondaryColumn1Items.Add(eTemp)
                            Case TextLookup.GetText("ᓊ")
                                SecondaryColumn3Items.Add(eTemp)
                            Case TextLookup.GetText("ᓖ")
                                SecondaryColumn2Items.Add(eTemp)
                            Case TextLookup.GetText("ᓘ")
                                SecondaryColumn4Items.Add(eTemp)
                        End Select

                        ' No groups gives avgPerNode. A link whose Subtitle equals sREMS
                        ' multiplies the mean items per group by that link's tag count plus 10.
                        ' Any other link multiplies the largest group by the tag count, and no
                        ' link multiplies it by avgPerNode. Example: groups of 2, 4 and 3 with 6
                        ' tags give 3 × 16 = 48 for the matching link, or 4 × 6 = 24 otherwise.
                        ' Weight stores the multiplier on the row.
                        If arrTree(iREMS).Groups.Count = 0 Then
                            eTemp.Leading = avgPerNode
                            arrTree(iREMS).Weight = avgPerNode
                        ElseIf arrTree(iREMS).Links.Count > 0 Then
                            If sREMS.Length > 0 AndAlso String.Compare(sREMS, arrTree(iREMS).Subtitle) = 0 Then
                                eTemp.Leading = sngTempPoly / arrTree(iREMS).Groups.Count * (polyCounts(CInt(arrTree(iREMS).Links(0))) + 10)
                                arrTree(iREMS).Weight = polyCounts(CInt(arrTree(iREMS).Links(0))) + 10
                            Else
                                eTemp.Leading = sngTempPoly / arrTree(iREMS).Groups.Count * polyCounts(CInt(arrTree(iREMS).Links(0)))
                                If iMaxCount > -1 Then eTemp.Leading = iMaxCount * polyCounts(CInt(arrTree(iREMS).Links(0)))
                                arrTree(iREMS).Weight = polyCounts(CInt(arrTree(iREMS).Links(0)))
                            End If
                        Else
                            eTemp.Leading = sngTempPoly / arrTree(iREMS).Groups.Count * avgPerNode
                            If iMaxCount > -1 Then eTemp.Leading = iMaxCount * avgPerNode
                            arrTree(iREMS).Weight = avgPerNode
                        End If
                        ' Front mirrors the final Leading. alChildren is re-sorted with
                        ' DescendingComparer after each addition, which is why lookups use
                        ' IndexOfHeader rather than a binary search.
                        eTemp.Front = eTemp.Leading
                        eTemp.PivotWord = arrTree(iREMS)
                        alChildren.Add(eTemp)
                        alChildren.Sort(eSort)

                        ' _allSlots holds one item per header across all codes; a later code for
                        ' the same row replaces the earlier item without re-sorting here.
                        iPos = IndexOfHeader(_allSlots, arrTree(iREMS).Header, eComp)
                        If iPos > -1 Then
                            _allSlots.Item(iPos) = eTemp
                        Else
                            eTemp.Order = arrTree(iREMS).Order
                            _allSlots.Add(eTemp)
                        End If

                    Else
                        eTemp = CType(alChildren.Item(iTemp), AppState.RemedyItem)

                        ' The score takes sngTempPoly before it is recomputed below and scales it
                        ' by the code's weight from NumericUpDown1 to 4 (or 1 for other codes). It
                        ' is then multiplied by 10, divided by iNI and passed through Terminals
                        ' with iTotREM.
                        Select Case strPV.ToLower
                            Case TextLookup.GetText("ᓙ")
                                sngScore = (sngTempPoly * _categoryWeight1 * 10) / iNI
                            Case TextLookup.GetText("ᓖ")
                                sngScore = (sngTempPoly * _categoryWeight2 * 10) / iNI
                            Case TextLookup.GetText("ᓊ")
                                sngScore = (sngTempPoly * _categoryWeight3 * 10) / iNI
                            Case TextLookup.GetText("ᓘ")
                                sngScore = (sngTempPoly * _categoryWeight4 * 10) / iNI
                            Case Else
                                sngScore = (sngTempPoly * 10) / iNI
                        End Select

                        sngScore = Terminals(strPV.ToLower, sngScore, iTotREM)

                        ' sngTempPoly is recomputed here as the total record count for each
                        ' group's title in _allEntries, not the distinct item count used for new
                        ' items; titles that are not found add nothing.
                        sngTempPoly = 0
                        For Each searchNode In arrTree(iREMS).Groups
                            iFrontoni = Array.BinarySearch(_allEntries, searchNode.Title, mfam)
                            If iFrontoni > -1 Then
                                sngTempPoly += _allEntries(iFrontoni).Records.Count
                            End If
                        Next
                        If arrTree(iREMS).CountItems() > 0 Then
                            firstNode2 = CType(arrTree(iREMS).Groups(0), Entry)
                            If IsNothing(eTemp.OneSent) Then
                                eTemp.OneSent = firstNode2.Title & TextLookup.GetText("ᒣ") & sDia.ToString & firstNode2.Items.Count
                            Else
                                If eTemp.OneSent.Length = 0 Then
                                    eTemp.OneSent = firstNode2.Title & TextLookup.GetText("ᒣ") & sDia.ToString & firstNode2.Items.Count
                                ElseIf eTemp.OneSent.Length > 0 Then
                                    eTemp.OneSent = eTemp.OneSent & TextLookup.GetText("ᒤ") & firstNode2.Title & TextLookup.GetText("ᒣ") & sDia.ToString & firstNode2.Items.Count
                                End If
                            End If

                            If IsNothing(eTemp.PaperPhrase) Then
                                eTemp.PaperPhrase = s.ToString
                            ElseIf eTemp.PaperPhrase.Length = 0 Then
                                eTemp.PaperPhrase = s.ToString
                            ElseIf eTemp.PaperPhrase.Length > 0 Then
                                eTemp.PaperPhrase = eTemp.PaperPhrase & TextLookup.GetText("ᒕ") & s.ToString
                            End If
                        End If

                        ' If the header is already in _groupedRemedies, its item is replaced.
                        ' Otherwise Leading is reset to total records per group before the item is
                        ' added. Both paths re-sort the list in descending order.
                        iPos2 = IndexOfHeader(_groupedRemedies, arrTree(iREMS).Header, eComp)
                        If iPos2 > -1 Then
                            _groupedRemedies.Item(iPos2) = eTemp
                            _groupedRemedies.Sort(eSort)
                        Else
                            If arrTree(iREMS).Groups.Count > 0 Then
                                eTemp.Leading = sngTempPoly / arrTree(iREMS).Groups.Count
                            End If
                            eTemp.Order = arrTree(iREMS).Order
                            _groupedRemedies.Add(eTemp)
                            _groupedRemedies.Sort(eSort)
                        End If

                        ' The existing Leading is multiplied again by the same link or average
                        ' factor, so each later match of the header in this column compounds it.
                        ' Example: Leading 4 with 6 tags becomes 24, then 144. Values of -1 or
                        ' below are left as they are.
                        If arrTree(iREMS).Groups.Count = 0 Then
                            eTemp.Leading = avgPerNode
                            arrTree(iREMS).Weight = avgPerNode
                        ElseIf arrTree(iREMS).Links.Count > 0 Then
                            If sREMS.Length > 0 AndAlso String.Compare(sREMS, arrTree(iREMS).Subtitle) = 0 Then
                                If eTemp.Leading > -1 Then
                                    eTemp.Leading = eTemp.Leading * (polyCounts(CInt(arrTree(iREMS).Links(0))) + 10)
                                End If
                            Else
                                If eTemp.Leading > -1 Then
                                    eTemp.Leading = eTemp.Leading * polyCounts(CInt(arrTree(iREMS).Links(0)))
                                End If
                            End If
                        Else
                            If eTemp.Leading > -1 Then
                                eTemp.Leading = eTemp.Leading * avgPerNode
                            End If
                        End If

                        eTemp.Front = eTemp.Leading
                        ' The updated item is written back at iTemp before the Sort, because
                        ' sorting moves positions and iTemp would no longer point to it.
                        alChildren.Item(iTemp) = eTemp
                        alChildren.Sort(eSort)

                        ' Unlike new items, a header missing from _allSlots is added only when the
                        ' row has groups.
                        iPos2 = IndexOfHeader(_allSlots, arrTree(iREMS).Header, eComp)
                        If iPos2 > -1 Then
                            _allSlots.Item(iPos2) = eTemp
                            _allSlots.Sort(eSort)
                        ElseIf arrTree(iREMS).Groups.Count > 0 Then
                            eTemp.Order = arrTree(iREMS).Order
                            _allSlots.Add(eTemp)
                            _allSlots.Sort(eSort)
                        End If
                    End If
                Next
            Next

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try

        ' All eight column lists end in OrderComparer order, replacing the descending score order
        ' used while they were built.
        PrimaryColumn3Items.Sort(orderSort)
        PrimaryColumn2Items.Sort(orderSort)
        PrimaryColumn4Items.Sort(orderSort)
        PrimaryColumn1Items.Sort(orderSort)
        SecondaryColumn3Items.Sort(orderSort)
        SecondaryColumn2Items.Sort(orderSort)
        SecondaryColumn4Items.Sort(orderSort)
        SecondaryColumn1Items.Sort(orderSort)

        ' The scroll range is the length of the longest secondary column; the primary columns are
        ' not counted.
        VScrollBar2.Maximum = SecondaryColumn3Items.Count
        If VScrollBar2.Maximum < SecondaryColumn2Items.Count Then VScrollBar2.Maximum = SecondaryColumn2Items.Count
        If VScrollBar2.Maximum < SecondaryColumn1Items.Count Then VScrollBar2.Maximum = SecondaryColumn1Items.Count
        If VScrollBar2.Maximum < SecondaryColumn4Items.Count Then VScrollBar2.Maximum = SecondaryColumn4Items.Count

        ' CInt rounds halves to even, so a Panel2 width of 301 gives 150.
        Panel4.Width = CInt(Panel2.Width / 2)
        ' CheckBox6 picks the source for the leading list, either the grouped remedies or the
        ' slots; AddRange appends, so items already in _allItems are kept.
        If CheckBox6.Checked Then
            _allItems.AddRange(_groupedRemedies)
        Else
            _allItems.AddRange(_allSlots)
        End If
        _allItems.Sort(orderSort)
        ' Each leading-remedy row is 50 pixels high, with one row kept back. Example: Height 300
        ' gives 300 \ 50 - 1 = 5 rows, and 40 items give 40 \ 5 + 5 = 13. A panel under 100 high
        ' is taken as one row.
        vscLRems.Maximum = _allItems.Count \ Math.Max(1, pnlLeadingRems.Height \ 50 - 1) + 5
        ' Panels are loaded only once all lists and scroll ranges are final; after that, the
        ' process started at the beginning is stopped and the cursor is restored.
        LoadRemedyPanels()
        slashProc.Kill()
        Me.Cursor = Cursors.Default


    End Sub

    ''' <summary>
    ''' Linear search that returns the first index whose item the IdComparer treats as equal to
    ''' header, or -1 if there is none. It works whatever order the list is in, which matters
    ''' because the lists here are re-sorted by other comparers.
    ''' </summary>
    Private Function IndexOfHeader(ByVal list As ArrayList, ByVal header As Object, ByVal comp As Comparers.IdComparer) As Integer
        For i As Integer = 0 To list.Count - 1
            If comp.Compare(list(i), header) = 0 Then Return i
        Next
        Return -1
    End Function
#End Region

End Class
