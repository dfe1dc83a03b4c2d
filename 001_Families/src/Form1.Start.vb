Imports System.IO
Imports DevComponents.DotNetBar

Partial Public Class Form1

    ' The start of the main window, joined from the twin's InitializeEditor (MainForm4.EventHandlers.vb) and
    ' adapted to this form's members.
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' sAppPath ends with a separator, since the data file names are appended to it directly.
        sAppPath = My.Application.Info.DirectoryPath & Path.DirectorySeparatorChar
        nLangNum = 1
        Me.KeyPreview = True
        ListView1.Visible = False
        ListView2.Visible = False
        ' Sending the dock site to the back and bringing the lists forward last makes the lists
        ' draw over the text control when they are shown.
        barTopDockSite.SendToBack()
        TextControl1.BringToFront()
        ListView1.BringToFront()
        ListView2.BringToFront()
        theToolBarHandler.MainForm = Me
        ' If several bars hold ButtonItem15, the last one found becomes the handler's toolbar. If
        ' none does, the handler's toolbar is left as it was.
        For Each oBar As Bar In DotNetBarManager1.Bars
            If oBar.GetItem("ButtonItem15") IsNot Nothing Then theToolBarHandler.MainFormToolbar = oBar
        Next
        TextControl1.RulerBar = TxRulerBar1
        ' This replaces the ruler bar set on the line above, so only TxRulerBar2 stays attached.
        TextControl1.RulerBar = TxRulerBar2
        TextControl1.ButtonBar = TxButtonBar1
        FileHandler1.TextControl = TextControl1

        ' The settings that Form1_Closing writes back.
        nPlMod = GetDefaultSng("Settings", "Plants", 1)
        nMiMod = GetDefaultSng("Settings", "Minerals", 1)
        nAnMod = GetDefaultSng("Settings", "Animals", 1)
        nOtMod = GetDefaultSng("Settings", "Other", 1)
        bSynonyms = GetDefaultBool("Settings", "Synonyms", True)
        bNoise = GetDefaultBool("Settings", "Noise", True)
        bTotalCount = GetDefaultBool("Settings", "Total Count", False)
        bIncColour = GetDefaultBool("Settings", "Include colour remedies", False)
        ' Each stored weight must lie within its control's Minimum and Maximum, or setting Value
        ' throws.
        NumericUpDown1.Value = CDec(nPlMod)
        NumericUpDown2.Value = CDec(nMiMod)
        NumericUpDown3.Value = CDec(nAnMod)
        NumericUpDown4.Value = CDec(nOtMod)
        ' If the item is missing, the cast yields Nothing and setting Checked throws.
        CType(DotNetBarManager1.GetItem("ButtonItem15"), ButtonItem).Checked = bSynonyms
        CType(DotNetBarManager1.GetItem("ButtonItem16"), ButtonItem).Checked = bNoise
        CType(DotNetBarManager1.GetItem("ButtonItem17"), ButtonItem).Checked = bTotalCount
        CType(DotNetBarManager1.GetItem("ButtonItem18"), ButtonItem).Checked = bIncColour

        ' These run after the settings are read, so GetReference sees the stored bIncColour.
        LoadNoise()
        LoadSynonyms()
        LoadLocalString()
        GetReference()

        ListView1.Clear()
        ListView1.GridLines = True
        ' Widths come from ListView1's width at load and total 85%. For example, 400 pixels gives
        ' 100, 80, 80 and 80.
        ListView1.Columns.Add("", CInt(ListView1.Width * 0.25), HorizontalAlignment.Left)
        ListView1.Columns.Add("", CInt(ListView1.Width * 0.2), HorizontalAlignment.Right)
        ListView1.Columns.Add("", CInt(ListView1.Width * 0.2), HorizontalAlignment.Right)
        ListView1.Columns.Add("", CInt(ListView1.Width * 0.2), HorizontalAlignment.Right)
        ListView2.Clear()
        ListView2.GridLines = True
        ' ListView2 is also sized from ListView1's width. For example, 400 pixels gives two
        ' columns of 180.
        ListView2.Columns.Add("", CInt(ListView1.Width * 0.45), HorizontalAlignment.Left)
        ListView2.Columns.Add("", CInt(ListView1.Width * 0.45), HorizontalAlignment.Right)

        ' The search list holds each reference expression once (field 1 of the word records).
        ListBox1.Sorted = True
        Dim aWords As New ArrayList
        For Each sRecord As String In aSWord
            ' Records without a colon are skipped. For "a:b:c", only "b" is kept.
            If sRecord.IndexOf(":") < 0 Then Continue For
            Dim sWord As String = sRecord.Split(":"c)(1).ToLower()
            ' After lower-casing, "Anger" and "anger" count as one entry.
            If aWords.IndexOf(sWord) < 0 Then aWords.Add(sWord)
        Next
        ListBox1.Items.AddRange(aWords.ToArray())
        LoadMenuItems()
        theToolBarHandler.EnableToolbarButtons()
        TextControl1.Focus()
    End Sub

End Class
