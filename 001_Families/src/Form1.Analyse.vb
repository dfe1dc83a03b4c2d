Imports System.Text.RegularExpressions

Partial Public Class Form1

    ''' <summary>
    ''' The toolbar's Analyse item. After the analysis the kingdom charts show; closing them goes on
    ''' to the miasm chart, whose back button returns to the kingdom charts, whose back button
    ''' returns to the case. Each window opens where the one before it was.
    ''' </summary>
    Private Sub Analyse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Not AnalyseCase() Then
            MsgBox(GetLocalString("None of the words in the case were found in the reference."))
            Exit Sub
        End If
        Dim psPosition As Rectangle = Me.Bounds
        Do
            Using fKingdoms As New frmKingdomDisplay
                fKingdoms.psPosition = psPosition
                fKingdoms.ShowDialog()
                psPosition = If(fKingdoms.WindowState = FormWindowState.Normal, fKingdoms.Bounds, fKingdoms.RestoreBounds)
                If Not fKingdoms.bOnwards Then Exit Do
            End Using
            Using fMiasms As New frmMiasms
                fMiasms.alMiasm = aSMiasmResults
                fMiasms.psPosition = psPosition
                fMiasms.ShowDialog()
                psPosition = If(fMiasms.WindowState = FormWindowState.Normal, fMiasms.Bounds, fMiasms.RestoreBounds)
                If fMiasms.bOnwards Then Exit Do
            End Using
        Loop
    End Sub

    ''' <summary>
    ''' Matches the case text, less the excluded ranges and (Noise on) the noise words, against the
    ''' reference words and the miasm words; with Synonyms on a case word also stands for its
    ''' synonyms in aCross ("word,synonym,..."). Fills ListView1 (word, count, number of families,
    ''' number of miasms; Tag "families;miasms"), ListView2 (family, score), aSFamilyResults and
    ''' aSMiasmResults (matched words, peaks, kingdom weights; colour families only when included),
    ''' alKingdom and the kingdom word totals. Returns False when nothing matched.
    ''' </summary>
    Private Function AnalyseCase() As Boolean
        Dim i As Integer
        Dim aNum() As Integer
        Dim lvf As New clsWdCompare.LVFinder
        Dim hsNoise As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        If bNoise Then
            For Each sNoiseWord As String In sNoise
                hsNoise.Add(sNoiseWord.Trim)
            Next
        End If

        ' Excluded ranges are blanked out before the text is split into words.
        Dim sbText As New System.Text.StringBuilder(TextControl1.Text)
        For Each nEx As nExclude In aExclude
            For i = nEx.nStart To Math.Min(nEx.nStart + nEx.nLength, sbText.Length) - 1
                sbText(i) = " "c
            Next
        Next
        sFullText = sbText.ToString
        Dim asTokens As List(Of String) = CaseWords(sFullText, hsNoise)

        ' aWordList: each case word once (si0) with its count (ni1); a synonym reached through a
        ' case word carries that word in syn.
        aWordList = New ArrayList
        For Each sTok As String In asTokens
            aNum = Nothing
            BinarySearchLVB(aWordList, sTok, lvf, aNum)
            If aNum Is Nothing Then
                Dim lvbNew As New LVBuilder
                lvbNew.Initialize()
                lvbNew.si0 = sTok
                lvbNew.ni1 = 1
                aWordList.Add(lvbNew)
            Else
                Dim lvbOld As LVBuilder = aWordList(aNum(0))
                lvbOld.ni1 += 1
                aWordList(aNum(0)) = lvbOld
            End If
        Next
        If bSynonyms Then
            For Each sLine As String In aCross
                Dim asSyn() As String = sLine.ToLower.Split(","c)
                aNum = Nothing
                StemBinarySearchLVB(aWordList, asSyn(0).Trim, lvf, aNum)
                If aNum Is Nothing OrElse asSyn(0).Trim.Length = 0 Then Continue For
                Dim lvbCase As LVBuilder = aWordList(aNum(0))
                For Each sSyn As String In asSyn.Skip(1)
                    Dim aHave() As Integer = Nothing
                    BinarySearchLVB(aWordList, sSyn.Trim, lvf, aHave)
                    If aHave Is Nothing AndAlso sSyn.Trim.Length > 0 Then
                        Dim lvbSyn As New LVBuilder
                        lvbSyn.Initialize()
                        lvbSyn.si0 = sSyn.Trim
                        lvbSyn.ni1 = lvbCase.ni1
                        lvbSyn.syn = lvbCase.si0
                        aWordList.Add(lvbSyn)
                    End If
                Next
            Next
        End If

        ' The results start afresh, weighted by the kingdom weights now set.
        Dim dFamily As New Dictionary(Of String, FamilyTable)
        For Each ft As FamilyTable In aSFamily
            dFamily(ft.FamilyName(0)) = ft
        Next
        For i = 0 To aSFamilyResults.GetUpperBound(0)
            aSFamilyResults(i).aLinkWord = New ArrayList
            aSFamilyResults(i).srchWord = ""
            aSFamilyResults(i).nPeak = 0
            aSFamilyResults(i).nFactor = KingdomWeight(dFamily(aSFamilyResults(i).Word).Kingdom)
        Next
        For i = 0 To aSMiasmResults.GetUpperBound(0)
            aSMiasmResults(i).aLinkWord = New ArrayList
            aSMiasmResults(i).srchWord = ""
            aSMiasmResults(i).nPeak = 0
            aSMiasmResults(i).nFactor = 1
        Next

        ' One row per matched expression: si0 the expression, ni1 the weighted hits that order the
        ' rows, ni2 its count in the case, si1 its families, tag its miasms.
        Dim alRows As New ArrayList
        For nSource As Integer = 0 To 1
            For Each sRecord As String In If(nSource = 0, aSWord, aSMWord)
                Dim asField() As String = sRecord.Split(":"c)
                If asField.Length < 2 OrElse Not IsNumeric(asField(0)) Then Continue For
                Dim sExpr As String = asField(1).Trim
                Dim sFound As String = ""
                Dim nCount As Integer = CountInCase(sExpr, asTokens, hsNoise, sFound)
                If nCount = 0 Then Continue For
                Dim nHit As Single = 0
                Dim nLast As Integer
                Dim asName As New List(Of String)
                For Each sName As String In BuildResultOrder(CInt(asField(0)), nCount, 0, nSource, nHit, nLast).Split(New String() {", "}, StringSplitOptions.RemoveEmptyEntries)
                    If nSource = 0 AndAlso Not IncludeColours(bIncColour, dFamily(sName).FamilyID) Then Continue For
                    asName.Add(sName)
                    Dim aResults() As FamilyCtr = If(nSource = 0, aSFamilyResults, aSMiasmResults)
                    Dim r As Integer = Array.FindIndex(aResults, Function(fc) fc.Word = sName)
                    aResults(r).aLinkWord.Add(New MatchWord With {.sRoot = sFound, .sWord = sExpr, .nCount = nCount})
                    aResults(r).srchWord &= If(aResults(r).srchWord.Length > 0, ", ", "") & sExpr
                Next
                aNum = Nothing
                BinarySearchLVB(alRows, sExpr, lvf, aNum)
                Dim lvbRow As New LVBuilder
                lvbRow.Initialize()
                If aNum IsNot Nothing Then lvbRow = alRows(aNum(0))
                lvbRow.si0 = sExpr
                lvbRow.ni1 += nHit
                lvbRow.ni2 = nCount
                If nSource = 0 Then lvbRow.si1 = String.Join(", ", asName) Else lvbRow.tag = String.Join(", ", asName)
                If aNum Is Nothing Then alRows.Add(lvbRow) Else alRows(aNum(0)) = lvbRow
            Next
        Next

        ' nPeak: the share of the family's (miasm's) reference words that the case holds.
        For i = 0 To aSFamilyResults.GetUpperBound(0)
            Dim nWords As Integer = dFamily(aSFamilyResults(i).Word).nWordCount
            If nWords > 0 Then aSFamilyResults(i).nPeak = aSFamilyResults(i).aLinkWord.Count / nWords
        Next
        For i = 0 To aSMiasmResults.GetUpperBound(0)
            For Each mt As MiasmTable In aSMiasm
                If mt.MiasmName = aSMiasmResults(i).Word AndAlso mt.nWordCount > 0 Then aSMiasmResults(i).nPeak = aSMiasmResults(i).aLinkWord.Count / mt.nWordCount
            Next
        Next

        ' Per kingdom: its weight and every word matched in its families.
        alKingdom = New FamilyCtr() {New FamilyCtr With {.Word = "Plant"}, New FamilyCtr With {.Word = "Mineral"}, _
            New FamilyCtr With {.Word = "Animal"}, New FamilyCtr With {.Word = "Other"}}
        For i = 0 To alKingdom.GetUpperBound(0)
            alKingdom(i).nFactor = KingdomWeight(alKingdom(i).Word.Substring(0, 1))
            alKingdom(i).aLinkWord = New ArrayList
            For Each fc As FamilyCtr In aSFamilyResults
                If dFamily(fc.Word).Kingdom.ToLower = alKingdom(i).Word.Substring(0, 1).ToLower Then alKingdom(i).aLinkWord.AddRange(fc.aLinkWord)
            Next
        Next
        nPWd = alKingdom(0).aLinkWord.Count
        nMWd = alKingdom(1).aLinkWord.Count
        nAWd = alKingdom(2).aLinkWord.Count

        alRows.Sort(New clsWdCompare.LVSorter2)
        ListView1.Items.Clear()
        For Each lvbRow As LVBuilder In alRows
            Dim lvi As New ListViewItem(New String() {lvbRow.si0, lvbRow.ni2.ToString, _
                lvbRow.si1.Split(","c).Count(Function(s) s.Length > 0).ToString, lvbRow.tag.Split(","c).Count(Function(s) s.Length > 0).ToString})
            lvi.Tag = lvbRow.si1 & ";" & lvbRow.tag
            ListView1.Items.Add(lvi)
        Next
        ListView2.Items.Clear()
        For Each fc As FamilyCtr In aSFamilyResults.Where(Function(f) f.aLinkWord.Count > 0).OrderByDescending(Function(f) Score(f)).ThenBy(Function(f) f.Word)
            ListView2.Items.Add(New ListViewItem(New String() {fc.Word, Score(fc).ToString("0.##")}))
        Next
        ListView1.Height = ClientSize.Height \ 4
        ListView2.Height = ClientSize.Height \ 5
        ListView1.Visible = True
        ListView2.Visible = True
        Return alRows.Count > 0
    End Function

    ''' <summary>The family's bar: its matched words, or with Total Count their occurrences, times its kingdom weight.</summary>
    Private Function Score(ByVal fc As FamilyCtr) As Single
        Return If(bTotalCount, fc.TotalCount, fc.aLinkWord.Count) * fc.nFactor
    End Function

    Private Function KingdomWeight(ByVal sKingdom As String) As Single
        Select Case sKingdom.ToLower
            Case "p"
                Return nPlMod
            Case "a"
                Return nAnMod
            Case "m"
                Return nMiMod
            Case "o"
                Return nOtMod
            Case Else
                Return 1
        End Select
    End Function

    ''' <summary>The words of a text, lower case, without the noise words.</summary>
    Private Function CaseWords(ByVal sText As String, ByVal hsNoise As HashSet(Of String)) As List(Of String)
        Return Regex.Split(sText.ToLower, "[^\p{L}\p{N}']+").Where(Function(s) s.Length > 0 AndAlso Not hsNoise.Contains(s)).ToList
    End Function

    ''' <summary>
    ''' How often the expression occurs in the case: a single word through its stems in aWordList,
    ''' a phrase word by word along the case. sFound gets the case word that matched.
    ''' </summary>
    Private Function CountInCase(ByVal sExpr As String, ByVal asTokens As List(Of String), ByVal hsNoise As HashSet(Of String), ByRef sFound As String) As Integer
        Dim asExpr As List(Of String) = CaseWords(sExpr, hsNoise)
        Dim nCount As Integer = 0
        If asExpr.Count = 1 Then
            Dim aNum() As Integer = Nothing
            StemBinarySearchLVB(aWordList, asExpr(0), New clsWdCompare.LVFinder, aNum)
            If aNum Is Nothing Then Return 0
            Dim lvb As LVBuilder = aWordList(aNum(0))
            sFound = If(lvb.syn.Length > 0, lvb.syn, lvb.si0)
            For Each n As Integer In aNum
                nCount += CType(aWordList(n), LVBuilder).ni1
            Next
        ElseIf asExpr.Count > 1 Then
            For p As Integer = 0 To asTokens.Count - asExpr.Count
                Dim j As Integer = 0
                Do While j < asExpr.Count AndAlso Wordsmatch(asTokens(p + j), asExpr(j))
                    j += 1
                Loop
                If j = asExpr.Count Then nCount += 1
            Next
            sFound = String.Join(" ", asExpr)
        End If
        Return nCount
    End Function

End Class
