Imports System.IO
Imports System.Reflection
Imports DevComponents.DotNetBar
Imports Families

''' <summary>
''' The smaller screens over the shipped sample base: help, guided case, noise words and the phrase
''' bar.
''' </summary>
Public Class ScreensTests

    ''' <summary>
    ''' The base directory with any trailing separator trimmed and then one added back, so it always
    ''' ends in exactly one separator and file names such as "NoiseSS.dat" can be appended directly.
    ''' </summary>
    Private Shared ReadOnly sDir As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar

    ''' <summary>
    ''' Points the shared sAppPath at the shipped sample and picks language 1, then calls the
    ''' private GetReference on the shared fm through reflection so the word tables are filled the
    ''' way the program fills them.
    ''' </summary>
    Private Shared Sub LoadBase()
        sAppPath = sDir
        nLangNum = 1
        GetType(Form1).GetMethod("GetReference", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(fm, Nothing)
    End Sub

    ''' <summary>
    ''' Looks the item up by name and passes it to the form's private click handler, so the test
    ''' takes the same branch as a real toolbar click.
    ''' </summary>
    Private Shared Sub ClickItem(ByVal frm As Form1, ByVal sName As String)
        GetType(Form1).GetMethod("DotNetBar_ItemClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, {frm.DotNetBarManager1.GetItem(sName), EventArgs.Empty})
    End Sub

    ''' <summary>Runs work; when a form of type T shows meanwhile, act is done on it and it is closed.</summary>
    Private Shared Function WhileShown(Of T As Form)(ByVal act As Action(Of T), ByVal work As Action) As Boolean
        ' Captured by the tick closure and also used as a guard, so act runs only once even if the
        ' form is still visible on a later tick.
        Dim bShown As Boolean
        Using closer As New Timer With {.Interval = 50}
            AddHandler closer.Tick, Sub()
                                        Dim frm As T = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible)
                                        If frm Is Nothing OrElse bShown Then Return
                                        bShown = True
                                        act(frm)
                                        frm.Close()
                                    End Sub
            ' Started before work because work may block inside a modal dialog, and the ticks must
            ' arrive within that dialog's message loop to close it.
            closer.Start()
            work()
        End Using
        ' False when no visible T appeared during work; leaving the Using disposes the timer
        ' first, so no tick fires afterwards.
        Return bShown
    End Function

    <Fact>
    Public Sub Help_TheToolbarButtonShowsTheMainDocument_AnAbsentOneIsSaidToBeMissing()
        sAppPath = sDir
        ClickItem(fm, "ButtonItem19")
        ' Single fails if the button opened no help form or if an earlier one was left open.
        Dim frm As frmHelp = Application.OpenForms.OfType(Of frmHelp)().Single()
        ' The Finally closes the form even when the assertion fails, so a leftover frmHelp cannot
        ' break Single in a later test.
        Try
            Assert.Contains("Guided Case", frm.TextBox1.Text)
        Finally
            frm.Close()
        End Try

        ' frmMiasms names its document without a folder.
        Using frmAbsent As New frmHelp With {.sDoc = "Missing.hlp"}
            frmAbsent.Show()
            Assert.Equal("The help document Missing.hlp is not installed.", frmAbsent.TextBox1.Text)
        End Using
    End Sub

    <Fact>
    Public Sub GuidedCase_PickedWordsAreWrittenUnderTheirHeadings()
        LoadBase()
        ' Emptying all four word lists means the dialog starts with nothing checked and the text
        ' holds only the three words picked below.
        For Each a As ArrayList In {aTPWords, aPSWords, aFWords, aRWords}
            a.Clear()
        Next
        ' The expected text below does not contain this, so the guided case replaces the editor's
        ' text instead of appending to it.
        fm.TextControl1.Text = "freeform text"
        CType(fm.DotNetBarManager1.GetItem("ButtonItem22"), ButtonItem).Checked = False
        Dim bShown As Boolean = WhileShown(Of frmDlg2)(Sub(dlg)
                                                          ' The sample base supplies 14 words for the themes
                                                          ' list.
                                                          Assert.Equal(14, dlg.lstTP.Items.Count)
                                                          dlg.lstTP.SetItemChecked(dlg.lstTP.Items.IndexOf("hurry"), True)
                                                          dlg.lstTP.SetItemChecked(dlg.lstTP.Items.IndexOf("afraid"), True)
                                                          dlg.lstR.SetItemChecked(dlg.lstR.Items.IndexOf("anger"), True)
                                                          dlg.btnOK.PerformClick()
                                                      End Sub, Sub() ClickItem(fm, "ButtonItem21"))

        Assert.True(bShown)
        Assert.Equal(1, nCaseMode)
        ' Hurry was checked before Afraid yet is written after it, and each word starts with a
        ' capital; only lists with picks get a heading, with a blank line between blocks. Line
        ' endings are normalised to CRLF so either kind compares equal.
        Assert.Equal(vbCrLf & "<Themes and Problems>" & vbCrLf & "Afraid" & vbCrLf & "Hurry" & vbCrLf & vbCrLf & "<How they react to their situations and problems>" & vbCrLf & "Anger" & vbCrLf,
                     fm.TextControl1.Text.Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf))
        Assert.True(CType(fm.DotNetBarManager1.GetItem("ButtonItem21"), ButtonItem).Checked)
    End Sub

    <Fact>
    Public Sub GuidedCase_CancelKeepsTheChosenWords()
        LoadBase()
        aFWords.Clear()
        aFWords.Add("grief")
        Using dlg As New frmDlg2
            dlg.Show()
            ' A word already in aFWords shows as checked when the dialog opens.
            Assert.Equal({"grief"}, dlg.lstF.CheckedItems.Cast(Of String)())
            dlg.lstF.SetItemChecked(dlg.lstF.Items.IndexOf("cold"), True)
            dlg.btnCancel.PerformClick()
        End Using
        ' Cancel leaves the shared list as it was, without the word checked afterwards.
        Assert.Equal({"grief"}, aFWords.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub Noise_SavedWordIsStoredLowerCase_AndTheAnalysisLeavesItOut()
        ' Copied before anything changes it, so the Finally can restore the list other tests rely
        ' on.
        Dim aOld As ArrayList = CType(sNoise.Clone, ArrayList)
        LoadBase()
        Try
            sNoise.Clear()
            Using dlg As New frmNoise
                dlg.Show()
                dlg.TextBox1.Text = "Anger"
                ' OnButtonClick is protected, so reflection raises the toolbar click for
                ' ToolBarButton2 as a user click would.
                GetType(ToolBar).GetMethod("OnButtonClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(dlg.ToolBar1, {New ToolBarButtonClickEventArgs(dlg.ToolBarButton2)})
                Assert.Equal({"anger"}, dlg.lstNoise.Items.Cast(Of String)())
            End Using
            ' Emptying the list and reloading it proves the word was written to disk, not merely
            ' kept in memory.
            sNoise.Clear()
            LoadNoise()
            Assert.Equal({"anger"}, sNoise.Cast(Of String)())

            Using frm As New Form1
                ' Setting the private bNoise flag makes AnalyseCase leave noise words out.
                GetType(Form1).GetField("bNoise", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(frm, True)
                frm.TextControl1.Text = "Sudden anger. Anger again."
                GetType(Form1).GetMethod("AnalyseCase", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, Nothing)
                ' Both occurrences of the word, capitalised and not, are left out, so only
                ' "sudden" remains.
                Assert.Equal({"sudden"}, frm.ListView1.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))
            End Using
        Finally
            ' Removes the file the save wrote into the test folder and puts the original noise
            ' words back.
            File.Delete(sDir & "NoiseSS.dat")
            sNoise.Clear()
            sNoise.AddRange(aOld)
        End Try
    End Sub

    <Fact>
    Public Sub Phrases_EachLineIsAButton_AndItsKeyInsertsIt()
        sAppPath = sDir
        Using frm As New Form1
            frm.LoadMenuItems()
            Dim items As List(Of BaseItem) = frm.PhraseBar().Items.ToList()
            Assert.Equal("Since childhood", items(2).Text)
            Assert.Equal("Family history:", items(11).Text)
            ' Emptied so the result holds only what the key presses insert.
            frm.TextControl1.Text = ""
            Dim onKeyDown As MethodInfo = GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance)

            ' Three modifier chords are sent; the result holds exactly the two phrases checked
            ' above, each followed by a space, so one chord adds no text.
            onKeyDown.Invoke(frm, {New KeyEventArgs(Keys.Alt Or Keys.D1)})
            onKeyDown.Invoke(frm, {New KeyEventArgs(Keys.Control Or Keys.D0)})
            onKeyDown.Invoke(frm, {New KeyEventArgs(Keys.Control Or Keys.Alt Or Keys.D0)})

            Assert.Equal("Since childhood Family history: ", frm.TextControl1.Text)
        End Using
    End Sub

End Class
