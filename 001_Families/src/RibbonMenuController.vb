Imports DevComponents.DotNetBar

''' <summary>
''' Connects a DotNetBar bar to a MainForm4; both public fields must be set before either method is
''' called.
''' </summary>
Public Class RibbonMenuController

    Public Document As MainForm4
    Public Ribbon As DevComponents.DotNetBar.Bar
    Sub UpdateMenuState()

        Dim Disabled As Boolean = IsNothing(Document.ActiveMdiChild)
        Dim bi As ButtonItem
        ' Each name must exist on the bar, otherwise GetItem gives Nothing and the next line
        ' throws.
        bi = Ribbon.GetItem(" New")
        bi.Enabled = True
        bi = Ribbon.GetItem("PageSetup")
        bi.Enabled = True
        bi = Ribbon.GetItem("Print")
        bi.Enabled = True
        bi = Ribbon.GetItem("")
        bi.Enabled = True
        bi = Ribbon.GetItem("Save")
        ' Save, Cut, Copy and Paste take their state from flags on the document, while New,
        ' PageSetup and Print are always enabled.
        bi.Enabled = Document.SaveEnable
        bi = Ribbon.GetItem("")
        bi.Enabled = Document.SaveEnable
        bi = Ribbon.GetItem("Cut")
        bi.Enabled = Document.CutEnable
        bi = Ribbon.GetItem("Copy")
        bi.Enabled = Document.CopyEnable
        bi = Ribbon.GetItem("Paste")
        bi.Enabled = Document.PasteEnable
    End Sub

    Sub ExecuteMenuCommand(ByVal ButtonX As Integer)

        ' Maps a button index to a document command: 0 is New, 1 Print, 2 PageSetup, 3 to 7
        ' formatting, 8 drucken, 9 Cut, 10 Paste and 11 Undo; any other value does nothing.
        Select Case ButtonX
            Case 0
                Document.toolNew()

            Case 1
                Document.toolPrint()
            Case 2
                Document.PageSetup()
            Case 3
                Document.toolFontSize()
            Case 4
                Document.toolFontFormat()
            Case 5
                Document.toolFont()
            Case 6
                Document.toolBullet()
            Case 7
                Document.toolColor()
            Case 8
                Document.drucken()
            Case 9
                Document.toolCut()
            Case 10
                Document.toolPaste()
            Case 11
                ' Undo is always called with the argument 0.
                Document.toolUndo(0)
        End Select
    End Sub

End Class
