Imports System.Reflection
Imports Families

''' <summary>
''' Analysing a made-up case over the shipped sample base: the matched words and rankings, the
''' noise, synonym, exclude and Total Count switches, the kingdom charts and the walk through the
''' kingdom and miasm windows.
''' </summary>
Public Class AnalyseTests

    ''' <summary>
    ''' The text holds five words that the sample base knows: afraid, alone, anger, hurt and sudden.
    ''' Anger appears twice, as "angered" and "Anger". Every count expected below is worked from
    ''' this text.
    ''' </summary>
    Private Const CASE_TEXT As String = "Sudden fear: she was afraid and angered. Anger again. Feels hurt and alone."

    ''' <summary>
    ''' Sets the shared globals that the analysis reads, then builds a Form1 with the sample base
    ''' loaded and noise turned off. Every test calls it, so values left by an earlier test do not
    ''' carry over.
    ''' </summary>
    Private Shared Function NewCase(ByVal sText As String) As Form1
        ' Trimming before appending gives exactly one trailing separator, whether or not
        ' BaseDirectory already ends with one.
        sAppPath = AppDomain.CurrentDomain.BaseDirectory.TrimEnd(IO.Path.DirectorySeparatorChar) & IO.Path.DirectorySeparatorChar
        nLangNum = 1
        nPlMod = 1 : nMiMod = 1 : nAnMod = 1 : nOtMod = 1
        ' Tests such as the synonym and Total Count ones set these switches to True, so each new
        ' case turns them off again.
        bSynonyms = False : bTotalCount = False : bIncColour = False
        Dim frm As New Form1
        ' GetReference is non-public, so it is called by reflection; it must run before
        ' AnalyseCase, which ranks against the base it loads.
        GetType(Form1).GetMethod("GetReference", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, Nothing)
        SetNoise(frm, False)
        frm.TextControl1.Text = sText
        Return frm
    End Function

    ''' <summary>
    ''' Writes the form's private bNoise field, which AnalyseCase reads on each run.
    ''' </summary>
    Private Shared Sub SetNoise(ByVal frm As Form1, ByVal bOn As Boolean)
        GetType(Form1).GetField("bNoise", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(frm, bOn)
    End Sub

    ''' <summary>
    ''' AnalyseCase returns False when nothing in the case matched: "Fury!" gives False without
    ''' synonyms and True with them.
    ''' </summary>
    Private Shared Function Analyse(ByVal frm As Form1) As Boolean
        Return CBool(GetType(Form1).GetMethod("AnalyseCase", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, Nothing))
    End Function

    ''' <summary>
    ''' Each row of the ranking list becomes its name and score, e.g. "Solanaceae 3".
    ''' </summary>
    Private Shared Function Ranking(ByVal frm As Form1) As String()
        Return frm.ListView2.Items.Cast(Of ListViewItem).Select(Function(i) i.Text & " " & i.SubItems(1).Text).ToArray
    End Function

    ''' <summary>
    ''' Single throws unless exactly one result carries the name; the result is the sWord of each
    ''' MatchWord linked to it.
    ''' </summary>
    Private Shared Function Words(ByVal sName As String, ByVal aResults() As FamilyCtr) As String()
        Return aResults.Single(Function(r) r.Word = sName).aLinkWord.Cast(Of MatchWord).Select(Function(m) m.sWord).ToArray
    End Function

    ''' <summary>
    ''' The chart's bars are named by custom labels on the X axis of its first area.
    ''' </summary>
    Private Shared Function Labels(ByVal cht As System.Windows.Forms.DataVisualization.Charting.Chart) As String()
        Return cht.ChartAreas(0).AxisX.CustomLabels.Select(Function(l) l.Text).ToArray
    End Function

    ''' <summary>Runs work; the first form of type T that shows meanwhile is handed to look and closed.</summary>
    Private Shared Sub WhileShown(Of T As Form)(ByVal look As Action(Of T), ByVal work As Action)
        ' The timer ticks on the UI thread, so it only fires while work pumps messages, as a shown
        ' dialog's loop does. bShown lets only the first visible form through, and the Assert
        ' fails if no form ever showed.
        Dim bShown As Boolean
        ' Using disposes the timer so it cannot go on ticking into later tests.
        Using closer As New Timer With {.Interval = 50}
            AddHandler closer.Tick, Sub()
                                        Dim f As T = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(x) x.Visible)
                                        If f Is Nothing OrElse bShown Then Return
                                        bShown = True
                                        look(f)
                                        ' Closing the form lets work return if it is waiting on
                                        ' that form.
                                        f.Close()
                                    End Sub
            closer.Start()
            work()
        End Using
        Assert.True(bShown)
    End Sub

    <Fact>
    Public Sub Analyse_FindsTheCaseWords_AndRanksFamiliesAndMiasms()
        Using frm As Form1 = NewCase(CASE_TEXT)
            Assert.True(Analyse(frm))

            ' ToDictionary throws on a repeated key, so this also checks that each word has only
            ' one row.
            Dim rows = frm.ListView1.Items.Cast(Of ListViewItem).ToDictionary(Function(i) i.Text)
            ' Sorting makes the check independent of the list's row order.
            Assert.Equal({"afraid", "alone", "anger", "hurt", "sudden"}, rows.Keys.OrderBy(Function(s) s))
            ' "angered" counts for anger through its stem.
            Assert.Equal({"anger", "2", "2", "0"}, rows("anger").SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text))
            ' The Tag holds the families, a semicolon, then the miasms; anger reaches no miasm, so
            ' nothing follows the semicolon.
            Assert.Equal("Solanaceae, Snakes;", rows("anger").Tag)
            Assert.Equal("Compositae, Natrum series;Sycotic, Leprosy", rows("alone").Tag)

            Assert.Equal({"Solanaceae 3", "Compositae 2", "Natrum series 1", "Snakes 1"}, Ranking(frm))
            Assert.Equal({"afraid", "anger", "sudden"}, Words("Solanaceae", aSFamilyResults))
            ' TotalCount counts occurrences: afraid 1 + anger 2 + sudden 1 = 4, against the 3
            ' words that rank it.
            Assert.Equal(4, aSFamilyResults.Single(Function(r) r.Word = "Solanaceae").TotalCount)
            Assert.Equal({"afraid", "sudden"}, Words("Acute", aSMiasmResults))
            Assert.Equal({"hurt"}, Words("Typhoid", aSMiasmResults))
            Assert.Empty(Words("Tubercular", aSMiasmResults))
            ' Compositae holds three words, of which the case has two.
            Assert.Equal(2.0F / 3, aSFamilyResults.Single(Function(r) r.Word = "Compositae").nPeak, 3)
        End Using
    End Sub

    <Fact>
    Public Sub Noise_LeavesTheNoiseWordsOut()
        ' sNoise is shared, so a clone is kept and the Finally puts it back for the other tests.
        Dim aOld As ArrayList = CType(sNoise.Clone, ArrayList)
        Try
            sNoise.Clear()
            sNoise.Add("anger")
            Using frm As Form1 = NewCase(CASE_TEXT)
                SetNoise(frm, True)
                Analyse(frm)
                ' With anger as noise, Solanaceae falls from 3 to 2 (afraid, sudden). Snakes,
                ' whose only word is anger, drops out.
                Assert.Equal({"Compositae 2", "Solanaceae 2", "Natrum series 1"}, Ranking(frm))
                ' Turning noise off and analysing again brings Snakes back, so the switch is read
                ' on every analysis.
                SetNoise(frm, False)
                Analyse(frm)
                Assert.Contains("Snakes 1", Ranking(frm))
            End Using
        Finally
            sNoise.Clear()
            sNoise.AddRange(aOld)
        End Try
    End Sub

    <Fact>
    Public Sub Synonyms_MatchTheReferenceWordThroughTheCaseWord()
        ' aCross is shared as well, so its entries are restored afterwards.
        Dim aOld As ArrayList = CType(aCross.Clone, ArrayList)
        Try
            aCross.Clear()
            ' One cross-reference entry that ties fury to jealous, which is one of Snakes' words.
            aCross.Add("fury,jealous")
            Using frm As Form1 = NewCase("Fury!")
                Assert.False(Analyse(frm))
                bSynonyms = True
                Assert.True(Analyse(frm))
                Assert.Equal({"Snakes 1"}, Ranking(frm))
                ' sRoot keeps the case's own word even though the match went through jealous.
                Assert.Equal("fury", CType(aSFamilyResults.Single(Function(r) r.Word = "Snakes").aLinkWord(0), MatchWord).sRoot)
            End Using
        Finally
            aCross.Clear()
            aCross.AddRange(aOld)
        End Try
    End Sub

    <Fact>
    Public Sub Exclude_LeavesTheMarkedTextOut()
        Using frm As Form1 = NewCase("afraid grief")
            ' Start 7 and length 5 cover "grief" in "afraid grief".
            frm.TextControl1.Selection.Start = 7
            frm.TextControl1.Selection.Length = 5
            frm.mnuExclude.PerformClick()
            Analyse(frm)
            ' Only afraid is left to count, so Solanaceae scores 1 and grief adds nothing to
            ' Syphilitic.
            Assert.Equal({"Solanaceae 1"}, Ranking(frm))
            Assert.Empty(Words("Syphilitic", aSMiasmResults))
        End Using
    End Sub

    <Fact>
    Public Sub TotalCount_RanksByOccurrencesInsteadOfWords()
        Using frm As Form1 = NewCase("jealous, jealous, jealous; anger, afraid, sudden")
            Analyse(frm)
            ' By words, Solanaceae has 3 (anger, afraid, sudden) and Snakes has 2 (jealous,
            ' anger).
            Assert.Equal({"Solanaceae 3", "Snakes 2"}, Ranking(frm))
            bTotalCount = True
            Analyse(frm)
            ' By occurrences, Snakes gets jealous 3 + anger 1 = 4 and passes Solanaceae's 3.
            Assert.Equal({"Snakes 4", "Solanaceae 3"}, Ranking(frm))
        End Using
    End Sub

    <Fact>
    Public Sub KingdomDisplay_ChartsEachFamilyInItsKingdom()
        Using frm As Form1 = NewCase(CASE_TEXT)
            Analyse(frm)
            ' The kingdom window reads the shared results that Analyse has just filled.
            Using fKingdoms As New frmKingdomDisplay
                fKingdoms.Show()
                Assert.Equal({"Solanaceae", "Compositae"}, Labels(fKingdoms.chtPlant))
                ' The bar heights are the family scores from the ranking, 3 and 2.
                Assert.Equal({3.0, 2.0}, fKingdoms.chtPlant.Series(0).Points.Select(Function(p) p.YValues(0)))
                Assert.Equal({"Natrum series"}, Labels(fKingdoms.chtMineral))
                Assert.Equal({"Snakes"}, Labels(fKingdoms.chtAnimal))
                ' No family of the case is in the other kingdom, so that chart gets no series at
                ' all.
                Assert.Equal(0, fKingdoms.chtOther.Series.Count)
                Assert.Equal("Plant Kingdom", fKingdoms.chtPlant.Controls(0).Text)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub KingdomDisplay_OpensTheFamilyTheKingdomAndAllFamilies()
        Using frm As Form1 = NewCase(CASE_TEXT)
            Analyse(frm)
            Using fKingdoms As New frmKingdomDisplay
                fKingdoms.Show()
                Dim sText As String = Nothing
                Dim asList() As String = Nothing
                ' A click on the first plant bar.
                Dim cht = fKingdoms.chtPlant
                ' Finds a pixel of the first bar by hit-testing every fourth pixel rather than
                ' relying on the chart layout; First throws if no pixel hits it.
                Dim pt As Point = (From x In Enumerable.Range(0, cht.Width \ 4) From y In Enumerable.Range(0, cht.Height \ 4)
                                   Let h = cht.HitTest(x * 4, y * 4) Where h.PointIndex = 0 Select New Point(x * 4, y * 4)).First
                WhileShown(Of frmFamilyAnalysis)(Sub(f)
                                                     sText = f.TextBox1.Text
                                                     asList = f.ListBox1.Items.Cast(Of String).ToArray
                                                 End Sub,
                    Sub() GetType(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(cht, {New MouseEventArgs(MouseButtons.Left, 1, pt.X, pt.Y, 0)}))
                Assert.Contains("Sudden violence and terror", sText)
                Assert.Contains("anger (2)", sText)
                Assert.Equal({"Remedies in family", "Bell.  Belladonna", "Caps.  Capsicum annuum", "Col-r.  Color ruber", "Stram.  Stramonium"}, asList)

                WhileShown(Of frmKingdomAnalysis)(Sub(f) asList = f.ListView1.Items.Cast(Of ListViewItem).Select(Function(i) String.Join("|", i.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(si) si.Text))).ToArray,
                    Sub() fKingdoms.LoadPopup("Plant"))
                Assert.Equal({"Solanaceae|3|afraid, anger, sudden", "Compositae|2|hurt, alone"}, asList)

                ' Button1 opens the chart of every family in the case, across all kingdoms.
                WhileShown(Of frmFamilies)(Sub(f) asList = Labels(f.Chart1), Sub() fKingdoms.Button1.PerformClick())
                Assert.Equal({"Natrum series", "Snakes", "Compositae", "Solanaceae"}, asList)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub AnalyseClick_ShowsTheKingdoms_ThenTheMiasms_AndBackToTheCase()
        Dim asSeen As New List(Of String)
        Dim aMiasmBars() As String = Nothing
        Dim aMiasmButtons() As String = Nothing
        Dim closeImage As Image = Nothing
        Using frm As Form1 = NewCase(CASE_TEXT)
            ' fLast stops the same window from being handled again on later ticks.
            Dim fLast As Form = Nothing
            Using closer As New Timer With {.Interval = 50}
                AddHandler closer.Tick, Sub()
                                            ' LastOrDefault takes the most recently opened of the
                                            ' visible kingdom and miasm windows.
                                            Dim f As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(x) x.Visible AndAlso (TypeOf x Is frmKingdomDisplay OrElse TypeOf x Is frmMiasms))
                                            If f Is Nothing OrElse f Is fLast Then Return
                                            fLast = f
                                            asSeen.Add(f.GetType.Name)
                                            ' Closing the first kingdom window moves the walk on
                                            ' to the miasm window; each later window is left
                                            ' through its Button2, giving the order checked below.
                                            If asSeen.Count = 1 Then
                                                f.Close()
                                            ElseIf TypeOf f Is frmMiasms Then
                                                Dim fMiasms As frmMiasms = CType(f, frmMiasms)
                                                aMiasmBars = fMiasms.Chart1.Series(0).Points.Select(Function(p, i) Labels(fMiasms.Chart1)(i) & " " & p.YValues(0)).ToArray
                                                ' Find searches nested controls too; the (0) throws
                                                ' if any of the ten buttons is missing.
                                                aMiasmButtons = Enumerable.Range(1, 10).Select(Function(n) fMiasms.Controls.Find("RadioButton" & n, True)(0).Text).ToArray
                                                closeImage = fMiasms.LoadResource()
                                                fMiasms.Button2.PerformClick()
                                            Else
                                                CType(f, frmKingdomDisplay).Button2.PerformClick()
                                            End If
                                        End Sub
                closer.Start()
                ' Analyse_Click is private, so it is invoked directly with no sender.
                GetType(Form1).GetMethod("Analyse_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, {Nothing, EventArgs.Empty})
            End Using
        End Using
        Assert.Equal({"frmKingdomDisplay", "frmMiasms", "frmKingdomDisplay"}, asSeen)
        ' the panel's close box is drawn beside this image
        Assert.NotNull(closeImage)
        ' Acute 2 comes from afraid and sudden; Typhoid 1 from hurt; Leprosy 1 and Sycotic 1 from
        ' alone, as its Tag shows.
        Assert.Equal({"Acute 2", "Cancer 0", "Leprosy 1", "Malaria 0", "Psoric 0", "Ringworm 0", "Sycotic 1", "Syphilitic 0", "Tubercular 0", "Typhoid 1"}, aMiasmBars)
        ' Each of the ten radio buttons stands for one miasm.
        Assert.Equal(aMiasmBars.Select(Function(s) s.Split(" "c)(0)), aMiasmButtons)
    End Sub
End Class
