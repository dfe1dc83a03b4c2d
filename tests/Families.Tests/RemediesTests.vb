Imports System.Reflection
Imports Families

''' <summary>
''' The remedy screens over the shipped sample base: the ranking in its three views and with the
''' miasms switch, Find, the printed page and a remedy's page.
''' </summary>
Public Class RemediesTests

    ''' <summary>
    ''' Loads the sample base as the program's start does and puts in the results of a made-up
    ''' case whose text holds the words afraid, sudden, anger, hurt, alone, hurry and restless.
    ''' </summary>
    Private Shared Sub LoadCase()
        sAppPath = AppDomain.CurrentDomain.BaseDirectory.TrimEnd(IO.Path.DirectorySeparatorChar) & IO.Path.DirectorySeparatorChar
        nLangNum = 1
        GetType(Form1).GetMethod("GetReference", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(fm, Nothing)
        aSFamilyResults = {Found("Solanaceae", "afraid", "anger", "sudden"), Found("Compositae", "hurt", "alone"),
            Found("Natrum series", "alone"), Found("Snakes", "anger"), Found("Spiders", "hurry", "restless")}
        aSMiasmResults = {Found("Acute", "afraid", "sudden"), Found("Typhoid", "hurt"), Found("Sycotic", "alone"),
            Found("Tubercular", "hurry", "restless")}
    End Sub

    Private Shared Function Found(ByVal sName As String, ByVal ParamArray asWords() As String) As FamilyCtr
        Dim r As New FamilyCtr With {.Word = sName, .aLinkWord = New ArrayList}
        For Each s As String In asWords
            r.aLinkWord.Add(New MatchWord With {.sRoot = s, .sWord = s, .nCount = 1})
        Next
        Return r
    End Function

    ''' <summary>
    ''' Opens the ranking for the case, as frmMiasms' Button1 does with the chosen miasm.
    ''' </summary>
    Private Shared Function OpenRanking(ByVal sMiasm As String) As frmRemedies
        LoadCase()
        Dim frm As New frmRemedies
        frm.sMiasm = sMiasm
        frm.Show()
        Return frm
    End Function

    Private Shared Function Field(ByVal frm As frmRemedies, ByVal sName As String) As Object
        Return GetType(frmRemedies).GetField(sName, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm)
    End Function

    Private Shared Function Names(ByVal frm As frmRemedies, ByVal sList As String) As String()
        Return CType(Field(frm, sList), ArrayList).Cast(Of LVBuilder).Select(Function(b) b.si0).ToArray
    End Function

    <Fact>
    Public Sub LeadingRemedies_RankEachRemedyOnceByScore_WithAndWithoutMiasms()
        Using frm As frmRemedies = OpenRanking("")
            Assert.True(frm.pnlLeadingRems.Visible)
            Assert.Equal(-1, CInt(Field(frm, "nSearch")))
            ' Family words times the words of the remedy's miasm: Bell. 3 x 2, Tarent. 2 x 2, ...
            Assert.Equal({"Bell.", "Stram.", "Tarent.", "Col-r.", "Arn.", "Lach.", "Calen.", "Caps.", "Ferr.", "Naja", "Nat-m.", "Psor.", "Tub."}, Names(frm, "aRemList"))
            frm.CheckBox6.Checked = True
            Assert.Equal({"Bell.", "Caps.", "Col-r.", "Stram.", "Arn.", "Calen.", "Tarent.", "Lach.", "Naja", "Nat-m.", "Ferr.", "Psor.", "Tub."}, Names(frm, "aRemList"))
            ' A window so low that the ranking's panel holds less than two 50 px rows.
            frm.Height -= frm.pnlLeadingRems.Height - 75
            frm.CheckBox6.Checked = False
            Assert.Equal("Bell.", Names(frm, "aRemList")(0))
        End Using
    End Sub

    <Fact>
    Public Sub ChosenMiasm_PutsItsRemedyFirst()
        Using frm As frmRemedies = OpenRanking("Tubercular")
            Dim lvb As LVBuilder = CType(CType(Field(frm, "aRemList"), ArrayList)(0), LVBuilder)
            Assert.Equal("Tarent.", lvb.si0)
            ' Its two family words times the chosen miasm's two words plus ten.
            Assert.Equal(24.0F, lvb.ni1)
        End Using
    End Sub

    <Fact>
    Public Sub ByKingdom_ListsTheRemediesOfEachKingdom()
        Using frm As frmRemedies = OpenRanking("")
            frm.RadioButton2.Checked = True
            Assert.True(frm.Panel2.Visible)
            Assert.False(frm.pnlLeadingRems.Visible)
            Assert.Equal({"Bell.", "Stram.", "Col-r.", "Arn.", "Calen.", "Caps."}, Names(frm, "aPRem"))
            Assert.Equal({"Ferr.", "Nat-m."}, Names(frm, "aMRem"))
            Assert.Equal({"Tarent.", "Lach.", "Naja"}, Names(frm, "aARemM"))
            Assert.Equal({"Col-r.", "Psor.", "Tub."}, Names(frm, "aORemM"))
            ' A click on the top pixel row of the fourth line opens the fourth remedy.
            Dim nLine As Integer = frm.Panel4.Font.Height
            GetType(Control).GetMethod("OnMouseUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm.Panel4, {New MouseEventArgs(MouseButtons.Left, 1, 5, 3 * nLine, 0)})
            Assert.Equal("Arn.", frm.Button1.Text)
        End Using
    End Sub

    <Fact>
    Public Sub SettingsInTheIni_FilterEachKingdom_AndWeighItsRemedies()
        Dim sIni As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd(IO.Path.DirectorySeparatorChar) & IO.Path.DirectorySeparatorChar & "Families.ini"
        IO.File.WriteAllText(sIni, "[Settings]" & vbCrLf & "RFilter=1" & vbCrLf & "RPlants=2" & vbCrLf)
        Try
            Using frm As frmRemedies = OpenRanking("")
                Assert.Equal({"Bell."}, Names(frm, "aPRem"))
                Assert.Equal({"Tarent."}, Names(frm, "aARemM"))
                ' Bell. 3 x 2 family and miasm words, doubled; Tarent. 2 x 2 stays.
                Assert.Equal({"Bell.", "Stram.", "Col-r.", "Arn.", "Tarent."}, Names(frm, "aRemList").Take(5))
                Assert.Equal(12.0F, CType(CType(Field(frm, "aRemList"), ArrayList)(0), LVBuilder).ni1)
            End Using
        Finally
            IO.File.Delete(sIni)
        End Try
    End Sub

    <Fact>
    Public Sub ByRemedyFrequency_GroupsTheRankingBySize()
        Using frm As frmRemedies = OpenRanking("")
            frm.RadioButton3.Checked = True
            Assert.True(frm.pnlByRemedyFreq.Visible)
            Assert.Equal({"Bell.", "Arn.", "Lach.", "Nat-m."}, Names(frm, "alPoly"))
            Assert.Equal({"Stram.", "Tarent.", "Caps.", "Ferr.", "Tub."}, Names(frm, "alFreq"))
            Assert.Equal({"Calen.", "Naja", "Psor."}, Names(frm, "alInfreq"))
            Assert.Equal({"Col-r."}, Names(frm, "alRare"))
        End Using
    End Sub

    <Fact>
    Public Sub Find_FramesTheRemedyAndScrollsToIt()
        Using frm As frmRemedies = OpenRanking("")
            ' Three tiles a column, so the thirteenth remedy is in the fifth column.
            frm.ClientSize = New Size(1000, 280)
            ' Answers the Find dialog as a user would, once it is up.
            Dim answer As EventHandler = Sub(s, e)
                                             Dim f As frmFind = Application.OpenForms.OfType(Of frmFind).FirstOrDefault
                                             If f Is Nothing OrElse Not f.Visible Then Return
                                             f.TextBox1.Text = "tub."
                                             f.Button1.PerformClick()
                                         End Sub
            AddHandler Application.Idle, answer
            Try
                frm.Button5.PerformClick()
            Finally
                RemoveHandler Application.Idle, answer
            End Try
            Assert.Equal("tub.", sFindRx)
            Assert.Equal(12, CInt(Field(frm, "nSearch")))
            Assert.Equal(4, frm.vscLRems.Value)
            Assert.True(frm.Timer1.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub PrintPage_DrawsTheRankingByKingdom()
        Using frm As frmRemedies = OpenRanking("")
            ' The page as the printer would get it, drawn by PrintDocument1's own PrintPage handler.
            Dim preview As New Printing.PreviewPrintController
            frm.PrintDocument1.PrintController = preview
            frm.PrintDocument1.Print()
            Dim bmp As Bitmap = CType(preview.GetPreviewPageInfo()(0).Image, Bitmap)
            ' The four kingdom columns of both halves (without and with miasms), each marking its
            ' leading remedies in the kingdom's colour, on a page with one-inch margins.
            Dim aMark() As Color = {Color.FromArgb(132, 255, 136), Color.FromArgb(152, 213, 255), Color.FromArgb(255, 167, 167), Color.FromArgb(215, 216, 255)}
            Dim nHalf As Single = (bmp.Width - 200) / 2.0F
            For nCol As Integer = 0 To 7
                Dim x As Integer = CInt(100 + (nCol \ 4) * nHalf + (nCol Mod 4) * nHalf / 4 + 5)
                Assert.True(Enumerable.Range(100, bmp.Height - 200).Any(Function(y) bmp.GetPixel(x, y).ToArgb = aMark(nCol Mod 4).ToArgb), "column " & nCol)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub RemedyAnalysis_ShowsTheShippedPage()
        sAppPath = AppDomain.CurrentDomain.BaseDirectory.TrimEnd(IO.Path.DirectorySeparatorChar) & IO.Path.DirectorySeparatorChar
        Using frm As New frmRemedyAnalysis
            frm.sRemedyName = "Bell."
            frm.Show()
            Dim page As Control = frm.TableLayoutPanel1.GetControlFromPosition(0, 0)
            If Type.GetType("Mono.Runtime") Is Nothing Then
                Assert.Same(frm.WebBrowser1, page)
            Else
                Assert.Contains("Belladonna", page.Text)
                Assert.DoesNotContain("<", page.Text)
            End If
            Assert.False(frm.RichTextBox1.Visible)
        End Using
    End Sub

End Class
