' Keeps a main form's toolbar in step with the form's edit state and turns toolbar clicks, given
' by index, into calls on the form's commands. Both public fields must be assigned before either
' method runs, since the constructor leaves them Nothing.
Imports DevComponents.DotNetBar

Public Class ToolbarHandler

    Public MainForm As Form1
    Public MainFormToolbar As Bar

    Sub New()
    End Sub

    Public Sub EnableToolbarButtons()
        Dim [nothing] As Boolean = IsNothing(MainForm.ActiveMdiChild)
        Dim tbtn As ButtonItem
        ' Buttons are looked up by name, so each name must exist on the toolbar as a ButtonItem or
        ' setting Enabled fails.
        tbtn = MainFormToolbar.GetItem("ButtonItem5")
        tbtn.Enabled = True
        tbtn = MainFormToolbar.GetItem("ButtonItem7")
        tbtn.Enabled = True
        tbtn = MainFormToolbar.GetItem("ButtonItem8")
        tbtn.Enabled = True
        tbtn = MainFormToolbar.GetItem("ButtonItem15")
        tbtn.Enabled = True
        ' ButtonItem9 and ButtonItem10 both follow CanCopy, so they are always enabled or disabled
        ' together.
        tbtn = MainFormToolbar.GetItem("ButtonItem9")
        tbtn.Enabled = MainForm.CanCopy
        tbtn = MainFormToolbar.GetItem("ButtonItem10")
        tbtn.Enabled = MainForm.CanCopy
        tbtn = MainFormToolbar.GetItem("ButtonItem12")
        tbtn.Enabled = MainForm.CanPaste
        tbtn = MainFormToolbar.GetItem("ButtonItem13")
        tbtn.Enabled = MainForm.CanUndo
        tbtn = MainFormToolbar.GetItem("ButtonItem14")
        tbtn.Enabled = MainForm.CanRedo
    End Sub
    Public Sub ToolbarClickEventHandler(ByVal Index As Integer)
        ' An index outside 0 to 13 matches no case and does nothing.
        Select Case Index
            Case 0
                MainForm.FileNew()
            Case 1
                MainForm.RTBFileOpen()
            Case 2
                MainForm.FileSave()
            Case 3
                MainForm.PrintPreview()
            Case 4
                MainForm.Print()
            Case 5
                MainForm.Cut()
            Case 6
                MainForm.Copy()
            Case 7
                MainForm.Paste()
            Case 8
                MainForm.RTBUndo()
            Case 9
                MainForm.Redo()
            Case 10 'Find
                MainForm.Find()
            ' Indexes 11 to 13 pass 0, 1 and 2 to RTBColourText, so Index 12 calls
            ' RTBColourText(1).
            Case 11
                MainForm.RTBColourText(0)
            Case 12
                MainForm.RTBColourText(1)
            Case 13
                MainForm.RTBColourText(2)
        End Select
    End Sub

End Class
