Imports System.Data.OleDb
Imports System.Math
Imports System.Drawing.Drawing2D

Partial Public Class frmRemedies
    Inherits System.Windows.Forms.Form

    Private nPA As Single
    Private nMA As Single
    Private nAA As Single
    Private nOA As Single
    Private aARem As ArrayList
    Private aMRem As ArrayList
    Private aORem As ArrayList
    Private aPRem As ArrayList
    Private aARemM As ArrayList
    Private aMRemM As ArrayList
    Private aORemM As ArrayList
    Private aPRemM As ArrayList
    ''' <summary>
    ''' Selected miasm name. When it is empty, no remedy gets the +10 miasm bonus.
    ''' </summary>
    Friend sMiasm As String
    Private alSFamilyResults() As Module1.FamilyCtr
    Private alSMiasmResults() As Module1.FamilyCtr
    Private aRemList As New ArrayList
    Private aRemListW As New ArrayList
    Private aRemListWO As New ArrayList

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
    Friend WithEvents pnlLeadingRems As System.Windows.Forms.Panel
    Friend WithEvents CheckBox6 As System.Windows.Forms.CheckBox
    Friend WithEvents vscLRems As System.Windows.Forms.VScrollBar

    '===================================================================================
    Private Sub frmRemedies_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Idx As Integer, nACount As Integer, alRems As ArrayList, aList As ArrayList
        Dim aFamData As FamData
        Dim aRemData() As RemData, i As Integer
        Dim bInclude As Boolean
        Dim FT As New clsWdCompare.FamTabFinder
        Dim PRT As New clsWdCompare.RemTabFinder
        Dim NA As New clsWdCompare.LVFinder
        Dim LVfl As New clsWdCompare.LVSorter
        Dim LVSor2 As New clsWdCompare.LVSorter2
        Dim ff As clsWdCompare.FamilyFinder
        Dim fdSort As FamDataSort
        Dim nScore, nFSc As Single
        Dim fMids() As Single
        Dim iRes, FTidx, nPCount, nMCount, nOCount As Integer
        Dim Idx1, idx2, idx3 As Integer

        aList = New ArrayList
        bInclude = CheckBox1.Checked
        Dim nFamToRemScore As Single, n As Integer

        ' The progress helper runs as a separate process and is ended at the end of Load, also
        ' when an exception is thrown.
        Dim sp As New Process
        sp.StartInfo.FileName = My.Application.Info.DirectoryPath & "\ProgBar.exe"
        sp.StartInfo.Arguments = "Analysing remedies, miasms and families........"
        sp.Start()
        Try
            Cursor.Current = Cursors.WaitCursor
            '............................................................................
            NumericUpDown1.Value = GetDefaultSng("Settings", "RPlants", 1)
            NumericUpDown2.Value = GetDefaultSng("Settings", "RMinerals", 1)
            NumericUpDown3.Value = GetDefaultSng("Settings", "RAnimals", 1)
            NumericUpDown4.Value = GetDefaultSng("Settings", "ROther", 1)
            NumericUpDown5.Value = GetDefaultSng("Settings", "RMiasm", 1)

            NumericUpDown6.Value = GetDefaultSng("Settings", "RFilter", 0)
            NumericUpDown9.Value = GetDefaultSng("Settings", "Plants2", 4)
            NumericUpDown8.Value = GetDefaultSng("Settings", "Minerals2", 2)
            NumericUpDown7.Value = GetDefaultSng("Settings", "Animals2", 5)
            NumericUpDown10.Value = GetDefaultSng("Settings", "Equalisation", 10)

            ' The weights are read back from the controls, so they hold the values just loaded.
            nPA = NumericUpDown1.Value 'Plant Remedy Weighting Factor
            nMA = NumericUpDown2.Value 'Mineral Remedy Weighting Factor
            nAA = NumericUpDown3.Value 'Animal Remedy Weighting Factor
            nOA = NumericUpDown4.Value 'Other Remedy Weighting Factor

            ReDim aRemData(aSRemedy.GetUpperBound(0))
            ReDim alSFamilyResults(aSFamilyResults.GetUpperBound(0))
            ReDim alSMiasmResults(aSMiasmResults.GetUpperBound(0))
            '.........................................
            For Idx = 0 To aSFamilyResults.GetUpperBound(0)
                alSFamilyResults(Idx) = aSFamilyResults(Idx)
            Next
            For Idx = 0 To aSMiasmResults.GetUpperBound(0)
                alSMiasmResults(Idx) = aSMiasmResults(Idx)
            Next
            fdSort = New FamDataSort
            ff = New clsWdCompare.FamilyFinder
            Array.Sort(alSFamilyResults, New clsWdCompare.MiasmAlphaSorter)
            Array.Sort(alSMiasmResults, New clsWdCompare.MiasmAlphaSorter)
            '...........Set up arrays holding the Remedy data................
            'this array is not bound to the ListView
            '........ sort the array of Results (LW names) to maintain word order
            For Idx = 0 To aSRemedy.GetUpperBound(0) 'setup the RemData array
                With aRemData(Idx)
                    .RemAbb = aSRemedy(Idx).Abbrev
                    .Common = aSRemedy(Idx).Common_name
                    .Long_Name = aSRemedy(Idx).Long_Name
                    .aFam = New ArrayList
                    If aSRemedy(Idx).FamilyTheme > 0 Then .aFam.Add(aSRemedy(Idx).FamilyTheme)
                    If aSRemedy(Idx).FamilyTheme2 > 0 Then .aFam.Add(aSRemedy(Idx).FamilyTheme2)
                    If aSRemedy(Idx).FamilyTheme3 > 0 Then .aFam.Add(aSRemedy(Idx).FamilyTheme3)
                    If aSRemedy(Idx).FamilyTheme4 > 0 Then .aFam.Add(aSRemedy(Idx).FamilyTheme4)
                    If aSRemedy(Idx).FamilyTheme5 > 0 Then .aFam.Add(aSRemedy(Idx).FamilyTheme5)
                    If aSRemedy(Idx).FamilyTheme6 > 0 Then .aFam.Add(aSRemedy(Idx).FamilyTheme6)
                    If aSRemedy(Idx).FamilyTheme7 > 0 Then .aFam.Add(aSRemedy(Idx).FamilyTheme7)
                    If aSRemedy(Idx).FamilyTheme8 > 0 Then .aFam.Add(aSRemedy(Idx).FamilyTheme8)
                    If aSRemedy(Idx).FamilyTheme9 > 0 Then .aFam.Add(aSRemedy(Idx).FamilyTheme9)
                    .nSize = aSRemedy(Idx).nSize
                    .aMiasm = New ArrayList
                    If aSRemedy(Idx).Statetype > -1 Then .aMiasm.Add(aSRemedy(Idx).Statetype)
                    .sKingdom = ""
                    aFamData = New FamData()
                    .asFamData = New ArrayList
                    For Each nFamID As Integer In .aFam
                        For i = 0 To aSFamily.GetUpperBound(0) 'add firstly the words from the family on leadingrems
                            If nFamID = aSFamily(i).FamilyID Then
                                ' alSFamilyResults must already be sorted before this search. A
                                ' negative result keeps the family, but with an empty word list.
                                iRes = Array.BinarySearch(alSFamilyResults, aSFamily(i).FamilyName(0), ff)
                                aFamData.sFamName = aSFamily(i).FamilyName(0)
                                aFamData.aWords = New ArrayList
                                If iRes > -1 Then
                                    For Each sWd As Module1.MatchWord In alSFamilyResults(iRes).aLinkWord
                                        ' A word matched more than once is kept once per family.
                                        If Not aFamData.aWords.Contains(sWd.sWord) Then aFamData.aWords.Add(sWd.sWord)
                                    Next
                                End If
                                .asFamData.Add(aFamData)
                                ' Each kingdom is kept once, joined with ";".
                                If .sKingdom.IndexOf(aSFamily(i).Kingdom) < 0 Then
                                    If .sKingdom.Length > 0 Then aRemData(Idx).sKingdom &= ";"
                                    aRemData(Idx).sKingdom &= aSFamily(i).Kingdom
                                End If
                            End If
                        Next
                    Next
                    ' This sort decides which family is asFamData(0), the one named in the tag.
                    .asFamData.Sort(fdSort)
                    '............Over the Miasm(s) of the Remedy build an array.....................
                    .aMWds = New ArrayList : .sMiasm = "" 'miasm words
                    For Each nMiasmID As Integer In .aMiasm
                        For i = 0 To aSMiasm.GetUpperBound(0)
                            If nMiasmID = aSMiasm(i).MiasmID Then
                                ' The same ordering rule applies as for families. A miasm with no
                                ' matched words leaves sMiasm empty and adds no words.
                                iRes = Array.BinarySearch(alSMiasmResults, aSMiasm(i).MiasmName, ff)
                                If iRes > -1 Then
                                    aRemData(Idx).sMiasm = aSMiasm(i).MiasmName
                                    For Each sWd As Module1.MatchWord In alSMiasmResults(iRes).aLinkWord
                                        If .aMWds.IndexOf(sWd.sWord) < 0 Then
                                            .aMWds.Add(sWd.sWord)
                                        End If
                                    Next
                                End If
                            End If
                        Next
                    Next
                End With
            Next : 'for all remedies
            'calculate the averages for each miasm plus another array element for all miasms
            ' calculate the average miasm score by finding the average size of each miasm and
            ' comparing them to the size of all miasms
            Dim aMMasm() As ArrayList
            ' Slots 0 to 9 hold the distinct words of each miasm and slot 10 the distinct words of all
            ' miasms together.
            ReDim aMMasm(10)
            For Idx = 0 To 10
                aMMasm(Idx) = New ArrayList
            Next
            ReDim fMids(9)
            For Idx = 0 To aRemData.GetUpperBound(0)
                For i = 0 To aRemData(Idx).aMWds.Count - 1
                    ' aMiasm(0) is the remedy's Statetype and indexes aMMasm and fMids directly, so
                    ' any remedy with miasm words needs a Statetype from 0 to 9.
                    If aMMasm(aRemData(Idx).aMiasm(0)).IndexOf(aRemData(Idx).aMWds(i)) < 0 Then
                        aMMasm(aRemData(Idx).aMiasm(0)).Add(aRemData(Idx).aMWds(i))
                    End If
                    If aMMasm(10).IndexOf(aRemData(Idx).aMWds(i)) < 0 Then
                        aMMasm(10).Add(aRemData(Idx).aMWds(i))
                    End If
                Next
            Next
            For Idx = 0 To 9
                ' Each word was added once per miasm, so the count is the number of distinct matched
                ' words.
                fMids(Idx) = aMMasm(Idx).Count 'Miasm sizes as the Median for each miasm - but just use count for total words since words added once only
            Next
            ' Average distinct words per miasm over ten miasms, e.g. 35 words give 3.5. It is forced
            ' to 1 when there are none, so the products below cannot zero every score.
            nFSc = aMMasm(10).Count / 10 ' average score per miasm using Medians ' all words count / no. of miasms
            If nFSc = 0 Then nFSc = 1
            '..........................................................................
            'sort out remedy miasms
            aARem = New ArrayList : aMRem = New ArrayList : aORem = New ArrayList : aPRem = New ArrayList
            aARemM = New ArrayList : aMRemM = New ArrayList : aORemM = New ArrayList : aPRemM = New ArrayList
            'sort out kingdoms
            alRems = New ArrayList()
            Dim MWeight As Integer
            MWeight = nPWd + nMWd + nAWd
            ' MWeight is an Integer, so the average is rounded, e.g. 2 + 2 + 3 gives 7 / 3, stored as
            ' 2.
            MWeight /= 3
            n = 1
            ' A zero average becomes 1. Each kingdom weight is then the reciprocal of its modifier, or
            ' 1 when the modifier is not positive.
            If MWeight = 0 Then
                MWeight = 1
                If nPMod > 0 Then nPWd = 1 / nPMod Else nPWd = 1
                If nMMod > 0 Then nMWd = 1 / nMMod Else nMWd = 1
                If nAMod > 0 Then nAWd = 1 / nAMod Else nAWd = 1
            End If
            ' Any exception ends the loop for all remaining remedies and a message is shown. The lists keep
            ' what was built before it, and the form still loads.
            Try
                '.........................................................
                For Idx = 0 To aRemData.GetUpperBound(0)
                    ' Kingdom counters restart for each remedy and begin at -1, so the first entry of
                    ' a kingdom counts as 0 against the filter.
                    nPCount = -1 : nMCount = -1 : nACount = -1 : nOCount = -1
                    ' An empty sKingdom still yields one empty item, so a remedy without families
                    ' lands once in alRems.
                    For Each Km As String In aRemData(Idx).sKingdom.Split(";"c)
                        Select Case Km.ToLower
                            Case "p" : aList = aPRem
                            Case "a" : aList = aARem
                            Case "m" : aList = aMRem
                            Case "o" : aList = aORem
                            Case Else : aList = alRems
                        End Select
                        Dim sRWds As New System.Text.StringBuilder
                        Dim sRSyn As New System.Text.StringBuilder
                        For Each rFD As FamData In aRemData(Idx).asFamData
                            For Each sWd As String In rFD.aWords
                                If sRWds.Length > 0 Then sRWds.Append(",")
                                sRWds.Append(sWd)
                                If sRSyn.Length > 0 Then sRSyn.Append(",")
                                sRSyn.Append(sWd)
                            Next
                        Next
                        ' The trailing ":" separates the word list from the count appended in the tag.
                        sRWds.Append(":")
                        sRSyn.Append(":")
                        'can we climb into the aTab for SearchKingdom and increment kingdom results until we are above the Filter level
                        If NumericUpDown6.Value = 0 Then
                            bInclude = True
                        Else
                            Select Case Km.ToLower
                                Case "p" : nPCount += 1 : bInclude = (nPCount <= NumericUpDown6.Value)
                                Case "m" : nMCount += 1 : bInclude = (nMCount <= NumericUpDown6.Value)
                                Case "a" : nACount += 1 : bInclude = (nACount <= NumericUpDown6.Value)
                                Case "o" : nOCount += 1 : bInclude = (nOCount <= NumericUpDown6.Value)
                                Case Else : bInclude = True
                            End Select
                        End If
                        If Not bInclude Then Continue For
                        Dim lvB As New LVBuilder
                        ' BinarySearch finds the entry only when the list is ordered the way NA
                        ' compares. A negative result means a new entry is built.
                        Idx1 = aList.BinarySearch(aRemData(Idx).RemAbb, NA)
                        If Idx1 < 0 Then 'element missing in AList
                            lvB.Initialize()
                            lvB.si0 = aRemData(Idx).RemAbb
                            lvB.si1 = aRemData(Idx).Common 'eg Remedies
                            '--------------------------------------------------------------------> Score each Rem word count score
                            nScore = 0 'word count score
                            Dim nSizeWds As Integer = -1
                            For Each aFD1 As FamData In aRemData(Idx).asFamData
                                nScore += aFD1.aWords.Count
                                If nSizeWds < aFD1.aWords.Count Then nSizeWds = aFD1.aWords.Count
                            Next
                            '.................... get the score for each remedy's family array > isn't this what we get from the Kingdom filter?
                            If aRemData(Idx).WordCount() > 0 Then 'will try the first one as that is all we need
                                Dim aFamQ As FamData = DirectCast(aRemData(Idx).asFamData(0), FamData) 'we have family and words
                                '.....................add tag value to lv item
                                If IsNothing(lvB.tag) Then
                                    ' The tag holds the first family's name, the words of all the
                                    ' remedy's families, then that first family's word count, e.g.
                                    ' "F:a,b,c:2". Further entries are joined with ";".
                                    lvB.tag = aFamQ.sFamName & ":" & sRWds.ToString & aFamQ.aWords.Count
                                ElseIf lvB.tag.Length = 0 Then
                                    lvB.tag = aFamQ.sFamName & ":" & sRWds.ToString & aFamQ.aWords.Count
                                ElseIf lvB.tag.Length > 0 Then
                                    lvB.tag &= ";" & aFamQ.sFamName & ":" & sRWds.ToString & aFamQ.aWords.Count
                                End If
                                If IsNothing(lvB.syn) Then
                                    lvB.syn = sRSyn.ToString
                                ElseIf lvB.syn.Length = 0 Then
                                    lvB.syn = sRSyn.ToString
                                ElseIf lvB.syn.Length > 0 Then
                                    lvB.syn &= "," & sRSyn.ToString
                                End If
                            End If
                            lvB.ob = aRemData(Idx)
                            'also build LVBuilder for the unfiltered list of remedies
                            idx2 = FindRemIndex(aRemListWO, aRemData(Idx).RemAbb, NA)
                            If idx2 > -1 Then
                                If aRemData(Idx).asFamData.Count > 0 Then lvB.ni1 = nScore / aRemData(Idx).asFamData.Count
                                ' Whenever the remedy has a family, this overwrites the average above.
                                ' ni1 is then the largest family word count, e.g. 5 for families of 3
                                ' and 5 words.
                                If nSizeWds > -1 Then lvB.ni1 = nSizeWds
                                lvB.nSize = aRemData(Idx).nSize
                                aRemListWO(idx2) = lvB
                            Else
                                If aRemData(Idx).asFamData.Count > 0 Then lvB.ni1 = nScore / aRemData(Idx).asFamData.Count
                                If nSizeWds > -1 Then lvB.ni1 = nSizeWds
                                lvB.nSize = aRemData(Idx).nSize
                                aRemListWO.Add(lvB)
                            End If
                            'sort out remedy miasms - a remedy may be in two miasms
                            Select Case Km.ToLower
                                Case "p" : aPRemM.Add(lvB) 'miasm list?
                                Case "a" : aARemM.Add(lvB)
                                Case "m" : aMRemM.Add(lvB)
                                Case "o" : aORemM.Add(lvB)
                            End Select
                            'weight the score with the miasm average if there is a match else the whole average
                            If aRemData(Idx).asFamData.Count = 0 Then
                                lvB.ni1 = nFSc
                                aRemData(Idx).nMiasmAveScore = nFSc
                            ElseIf aRemData(Idx).aMiasm.Count > 0 Then
                                ' String.Compare here is case-sensitive. A remedy's sMiasm is set only
                                ' when its miasm had matched words, so an unmatched miasm never counts
                                ' as the selected one.
                                If sMiasm.Length > 0 AndAlso String.Compare(sMiasm, aRemData(Idx).sMiasm) = 0 Then
                                    ' The selected miasm gets its size plus 10. Families of 3 and 5
                                    ' words with a 12-word miasm give 8 / 2 * 22 = 88. Unlike the
                                    ' branch below, this keeps the average family size.
                                    lvB.ni1 = nScore / aRemData(Idx).asFamData.Count * (fMids(aRemData(Idx).aMiasm(0)) + 10)
                                    aRemData(Idx).nMiasmAveScore = fMids(aRemData(Idx).aMiasm(0)) + 10
                                Else
                                    lvB.ni1 = nScore / aRemData(Idx).asFamData.Count * fMids(aRemData(Idx).aMiasm(0))
                                    ' This uses the largest family instead, so the same remedy without
                                    ' the selection scores 5 * 12 = 60.
                                    If nSizeWds > -1 Then lvB.ni1 = nSizeWds * fMids(aRemData(Idx).aMiasm(0))
                                    aRemData(Idx).nMiasmAveScore = fMids(aRemData(Idx).aMiasm(0))
                                    'fMids is an array of average miasm size holding the number of words for each miasm
                                End If
                            Else
                                ' Remedies with families but no miasm are scaled by the overall
                                ' average, e.g. 5 * 3.5 = 17.5.
                                lvB.ni1 = nScore / aRemData(Idx).asFamData.Count * nFSc
                                If nSizeWds > -1 Then lvB.ni1 = nSizeWds * nFSc
                                aRemData(Idx).nMiasmAveScore = nFSc
                            End If
                            ' The kingdom's weight from the settings: RPlants 2 doubles a plant remedy's score.
                            Select Case Km.ToLower
                                Case "p" : lvB.ni1 *= nPA
                                Case "m" : lvB.ni1 *= nMA
                                Case "a" : lvB.ni1 *= nAA
                                Case "o" : lvB.ni1 *= nOA
                            End Select
                            ' ni2 keeps a copy of the final score.
                            lvB.ni2 = lvB.ni1
                            lvB.ob = aRemData(Idx)
                            'sort aRemList with if disabled remedies at the end but to not change then during operation
                            aList.Add(lvB)
                            ' The list is re-sorted with LVfl after each add, so its order follows the
                            ' weighted score.
                            aList.Sort(LVfl)
                            'by adding the above sort the order of the list becomes a best fit order according to the weighting factors
                            'a list based upon the orginal search will only appear once
                            idx2 = FindRemIndex(aRemListW, aRemData(Idx).RemAbb, NA)
                            ' In this single-line If, every statement after Else belongs to Else, so
                            ' nSize is set only when the remedy is added, not when an existing entry
                            ' is replaced.
                            If idx2 > -1 Then aRemListW(idx2) = lvB Else lvB.nSize = aRemData(Idx).nSize : aRemListW.Add(lvB)
                        Else 'remedy already found initially that means: 1 - we want to refine the search or 2 - more than one kingdom
                            lvB = DirectCast(aList(Idx1), LVBuilder) : 'lvData
                            nScore = 0 'reset word count score
                            ' nScore becomes the total matched words of the remedy's families that are
                            ' found in alSFamilyResults. Families that are not found add nothing.
                            For Each aFD1 As FamData In aRemData(Idx).asFamData
                                FTidx = Array.BinarySearch(alSFamilyResults, aFD1.sFamName, ff)
                                If FTidx > -1 Then nScore += alSFamilyResults(FTidx).aLinkWord.Count 'the sum of words in a Rem to a family

                            Next
                            '.................... get the score for each remedy's family array > isn't this what we get from the Kingdom filter?
                            If aRemData(Idx).WordCount() > 0 Then 'will try the first one as that is all we need
                                Dim aFamQ As FamData = DirectCast(aRemData(Idx).asFamData(0), FamData) 'we have family and words
                                '.....................add tag value to lv item
                                If IsNothing(lvB.tag) Then
                                    lvB.tag = aFamQ.sFamName & ":" & sRWds.ToString & aFamQ.aWords.Count
                                ElseIf lvB.tag.Length = 0 Then
                                    lvB.tag = aFamQ.sFamName & ":" & sRWds.ToString & aFamQ.aWords.Count
                                ElseIf lvB.tag.Length > 0 Then
                                    lvB.tag &= ";" & aFamQ.sFamName & ":" & sRWds.ToString & aFamQ.aWords.Count
                                End If
                                If IsNothing(lvB.syn) Then
                                    lvB.syn = sRSyn.ToString
                                ElseIf lvB.syn.Length = 0 Then
                                    lvB.syn = sRSyn.ToString
                                ElseIf lvB.syn.Length > 0 Then
                                    lvB.syn &= "," & sRSyn.ToString
                                End If
                            End If
                            ' The unfiltered list gets the same entry and is re-sorted.
                            idx3 = aRemListWO.BinarySearch(aRemData(Idx).RemAbb, NA)
                            If idx3 > -1 Then 'lvB has the still initial result
                                aRemListWO(idx3) = lvB
                                aRemListWO.Sort(LVfl)
                            Else
                                If aRemData(Idx).asFamData.Count > 0 Then lvB.ni1 = nScore / aRemData(Idx).asFamData.Count
                                lvB.nSize = aRemData(Idx).nSize
                                aRemListWO.Add(lvB)
                                aRemListWO.Sort(LVfl)
                            End If
                            Select Case Km.ToLower 'set up weightings
                                ' The weight is the kingdom factor times ten, e.g. nScore 6 with nPA
                                ' 1.5 gives 90.
                                Case "p" : nFamToRemScore = nScore * nPA * 10 / n
                                Case "m" : nFamToRemScore = nScore * nMA * 10 / n
                                Case "a" : nFamToRemScore = nScore * nAA * 10 / n
                                Case "o" : nFamToRemScore = nScore * nOA * 10 / n
                                Case Else : nFamToRemScore = nScore * 10 / n
                            End Select
                            nFamToRemScore = ModifyPAM(Km.ToLower, nFamToRemScore, MWeight) 'this modifies the first and second choice
                            lvB.ni1 = nFamToRemScore
                            If aRemData(Idx).aMiasm.Count = 0 Then
                                lvB.ni1 = nFSc
                                aRemData(Idx).nMiasmAveScore = nFSc
                            ElseIf aRemData(Idx).aMiasm.Count > 0 Then
                                If sMiasm.Length > 0 AndAlso String.Compare(sMiasm, aRemData(Idx).sMiasm) = 0 Then
                                    ' Only non-negative scores are scaled by the miasm size.
                                    If lvB.ni1 > -1 Then lvB.ni1 = lvB.ni1 * (fMids(aRemData(Idx).aMiasm(0)) + 10)
                                Else
                                    If lvB.ni1 > -1 Then lvB.ni1 = lvB.ni1 * fMids(aRemData(Idx).aMiasm(0))
                                End If
                            Else
                                If lvB.ni1 > -1 Then lvB.ni1 = lvB.ni1 * nFSc
                            End If
                            lvB.ni2 = lvB.ni1
                            aList(Idx1) = lvB
                            aList.Sort(LVfl)
                            idx3 = aRemListW.BinarySearch(aRemData(Idx).RemAbb, NA)
                            If idx3 > -1 Then
                                aRemListW(idx3) = lvB : aRemListW.Sort(LVfl)
                            ElseIf aRemData(Idx).asFamData.Count > 0 Then
                                ' A remedy with no families is not added to the filterable list.
                                lvB.nSize = aRemData(Idx).nSize : aRemListW.Add(lvB) : aRemListW.Sort(LVfl)
                            End If
                        End If
                    Next 'family
                Next 'each remedy
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            End Try

            ' The final order of every list comes from LVSor2, whatever order LVfl gave while
            ' building.
            aARem.Sort(LVSor2) : aMRem.Sort(LVSor2) : aORem.Sort(LVSor2) : aPRem.Sort(LVSor2)
            aARemM.Sort(LVSor2) : aMRemM.Sort(LVSor2) : aORemM.Sort(LVSor2) : aPRemM.Sort(LVSor2)
            ' RFilter keeps that many leading remedies of each kingdom; 0 keeps them all.
            For Each al As ArrayList In {aARem, aMRem, aORem, aPRem, aARemM, aMRemM, aORemM, aPRemM}
                If NumericUpDown6.Value > 0 And al.Count > NumericUpDown6.Value Then al.RemoveRange(CInt(NumericUpDown6.Value), al.Count - CInt(NumericUpDown6.Value))
            Next
            '.....................................adjust the scroll bar
            VScrollBar2.Maximum = aARemM.Count
            If VScrollBar2.Maximum < aMRemM.Count Then VScrollBar2.Maximum = aMRemM.Count
            If VScrollBar2.Maximum < aPRemM.Count Then VScrollBar2.Maximum = aPRemM.Count
            If VScrollBar2.Maximum < aORemM.Count Then VScrollBar2.Maximum = aORemM.Count

            Panel4.Width = Panel2.Width / 2
            '.................................................................... add the sorted list into the display model
            If CheckBox6.Checked Then
                aRemList.AddRange(aRemListWO)  'this does not include the selected family words score
            Else
                aRemList.AddRange(aRemListW) 'this is the filterable list and includes insize disabled items at the end
            End If
            aRemList.Sort(LVSor2)
            ' Rows are taken as 50 px with one held back. A 400 px panel shows 7, so 70 remedies give
            ' 70 \ 7 + 5 = 15. Below 100 px one row is taken.
            vscLRems.Maximum = aRemList.Count \ Math.Max(1, pnlLeadingRems.Height \ 50 - 1) + 5
            LoadFLPs()
        Finally
            sp.Kill()
        End Try
        Cursor = Cursors.Default
    End Sub

    Private Function FindRemIndex(ByVal aL As ArrayList, ByVal oAbb As Object, ByVal cmp As System.Collections.IComparer) As Integer
        For i As Integer = 0 To aL.Count - 1
            If cmp.Compare(aL(i), oAbb) = 0 Then Return i
        Next
        Return -1
    End Function
End Class
