' Holds the main form's toolbar dispatch, reference scoring, tooltips, settings persistence and
' text-editing wrappers. Toolbar clicks arrive in DotNetBar_ItemClick, which routes by button name
' to file actions, to theToolBarHandler, to option flags or to text insertion in TextControl1. The
' kingdom multipliers nPlMod, nMiMod, nAnMod and nOtMod are set by the NumericUpDown handlers,
' read by BuildResultOrder when it weights matches, and written to Families.ini on close together
' with the option flags. The shared bEdited flag controls whether FileNew, RTBFileOpen and closing
' first ask to save.
Imports TXTextControl
Imports System
Imports System.Text
Imports System.Drawing
Imports DevComponents.DotNetBar
Imports System.Drawing.Printing
Imports System.ComponentModel

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    '--------------------------------------------------------------------------------
    'Reference and criteria functions
    '--------------------------------------------------------------------------------

    Private Function BuildResultOrder(ByVal nIndex As Integer, ByVal count As Integer, ByVal dcount As Integer, ByVal Source As Integer, ByRef HitCount As Single, ByRef RIndex As Integer) As String


        ' Max accumulates the weight of every match and is added to HitCount only at the end, so a
        ' call with no matches leaves HitCount and RIndex unchanged and returns an empty string.
        Dim o As Integer, q As Integer, Max As Single, sTemp As New StringBuilder
        If Source = 0 Then
            ' Each aSLink entry is split on ":" with field 1 compared to nIndex and field 0
            ' compared to a FamilyID, so an entry without a colon would raise an index error here.
            For o = 0 To aSLink.GetUpperBound(0)        'Find symptoms matched to the correct dictionary entry
                If aSLink(o).Split(":"c)(1) = nIndex Then
                    For q = 0 To aSFamily.GetUpperBound(0)
                        If aSFamily(q).FamilyID = aSLink(o).Split(":"c)(0) Then     'Add associated families to build string
                            ' Names are joined with ", " only between entries, so a single match
                            ' yields just that name.
                            If sTemp.Length > 0 Then sTemp.Append(", ")
                            sTemp.Append(aSFamily(q).FamilyName(0))
                            ' RIndex ends up as the index of the last family matched, not the
                            ' first.
                            RIndex = q
                            ' The multiplier is picked by the lowercased Kingdom code; for example
                            ' count 3 with nPlMod 2 for one "p" family plus one family of an
                            ' unlisted kingdom gives Max = 6 + 3 = 9.
                            Select Case aSFamily(q).Kingdom.ToLower
                                Case "p"
                                    Max = Max + (count * nPlMod)
                                Case "a"
                                    Max = Max + (count * nAnMod)
                                Case "m"
                                    Max = Max + (count * nMiMod)
                                Case "o"
                                    Max = Max + (count * nOtMod)
                                Case Else
                                    Max = Max + (count)
                            End Select
                        End If
                    Next
                End If
            Next

        Else
            ' Any nonzero Source takes this branch, which reads aSMLink entries in the same field
            ' layout as aSLink.
            For o = 0 To aSMLink.GetUpperBound(0)           'Find Miasms that are associated with the correct Dictionary Entry
                If aSMLink(o).Split(":"c)(1) = nIndex Then


                    For q = 0 To aSMiasm.GetUpperBound(0)
                        If aSMiasm(q).MiasmID = aSMLink(o).Split(":"c)(0) Then
                            If sTemp.Length > 0 Then sTemp.Append(", ")
                            sTemp.Append(aSMiasm(q).MiasmName)
                            ' Matches in this branch add count unweighted, since the kingdom
                            ' multipliers are not applied here.
                            Max = Max + count
                            RIndex = q
                        End If
                    Next
                End If
            Next
        End If
        ' HitCount is ByRef so the caller's running total grows across repeated calls.
        HitCount = HitCount + Max
        Return (sTemp.ToString)
    End Function

    Private Sub Noise_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim frmDlg As New frmNoise
        frmDlg.ShowDialog()
    End Sub

    ''' <summary>
    ''' The sender is used late-bound below, so properties such as checked, ImageIndex and tag are
    ''' resolved at run time on the ButtonItem.
    ''' </summary>
    Private Sub DotNetBar_ItemClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DotNetBarManager1.ItemClick
        Dim t As Type = sender.GetType
        If t.Name = "ButtonItem" Then
            Dim sName As String = DirectCast(sender, ButtonItem).Name
            Select Case sName
                Case "Open"
                    Open_Click(sender, e)
                Case "Save"
                    Save_Click(sender, e)
                Case "Paste"
                    Paste_Click(sender, e)
                Case "ButtonItem1"
                    Analyse_Click(sender, e)
                Case "ButtonItem2"
                    Noise_Click(sender, e)
                Case "ButtonItem3"
                    ' ButtonItem3 to ButtonItem14 all forward the button's ImageIndex, so the
                    ' toolbar handler picks the action from that index and the images must stay in
                    ' that order.
                    theToolBarHandler.ToolbarClickEventHandler(sender.ImageIndex) 'New
                Case "ButtonItem4"
                    theToolBarHandler.ToolbarClickEventHandler(sender.ImageIndex) 'Copy
                Case "ButtonItem5"
                    theToolBarHandler.ToolbarClickEventHandler(sender.ImageIndex) ' Cut
                Case "ButtonItem6"
                    theToolBarHandler.ToolbarClickEventHandler(sender.ImageIndex) 'Paste
                Case "ButtonItem7"
                    theToolBarHandler.ToolbarClickEventHandler(sender.ImageIndex) ' Undo
                Case "ButtonItem8"
                    theToolBarHandler.ToolbarClickEventHandler(sender.ImageIndex) ' Redo
                Case "ButtonItem9"
                    theToolBarHandler.ToolbarClickEventHandler(sender.ImageIndex) ' Find
                Case "ButtonItem10"
                    theToolBarHandler.ToolbarClickEventHandler(sender.ImageIndex) ' Print
                Case "ButtonItem11"
                    theToolBarHandler.ToolbarClickEventHandler(sender.ImageIndex) ' Print Preview
                Case "ButtonItem12"
                    theToolBarHandler.ToolbarClickEventHandler(sender.ImageIndex) ' Fg Color
                Case "ButtonItem13"
                    theToolBarHandler.ToolbarClickEventHandler(sender.ImageIndex) ' Bg Color
                Case "ButtonItem14"
                    theToolBarHandler.ToolbarClickEventHandler(sender.ImageIndex) ' Highlight
                Case "ButtonItem15"
                    ' ButtonItem15 to ButtonItem18 act as toggles: the checked state is flipped by
                    ' hand and then copied into the matching option flag that is saved on close.
                    sender.checked = Not sender.checked
                    bSynonyms = sender.checked
                Case "ButtonItem16"
                    sender.checked = Not sender.checked
                    bNoise = sender.checked
                Case "ButtonItem17"
                    sender.checked = Not sender.checked
                    bTotalCount = sender.checked
                Case "ButtonItem18"
                    sender.checked = Not sender.checked
                    bIncColour = sender.checked
                    ' Changing the colour-remedies option immediately reruns GetReference so the
                    ' shown results reflect the new setting.
                    GetReference()
                Case "ButtonItem19"
                    Dim frmHelp As New frmHelp
                    frmHelp.sDoc = sAppPath & "Main.hlp"
                    frmHelp.Show()  ' Help File
                Case "ButtonItem20"
                    ExcludeText()
                Case "ButtonItem21"     ' Freeform Case
                    ' ButtonItem21 and ButtonItem22 behave as a mutually exclusive pair, looked up
                    ' through fm rather than through sender.
                    Dim o As ButtonItem = DirectCast(fm.DotNetBarManager1.GetItem("ButtonItem22"), ButtonItem)
                    If o.Checked Then
                        ' The confirmation defaults to No, and answering No leaves both buttons
                        ' unchanged.
                        If MessageBox.Show("Changing to Guided Case will result in the loss of any words you have already identified. Is it OK to proceed?", "Freeform case", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No Then Exit Sub
                    End If
                    sender.checked = True
                    o = DirectCast(fm.DotNetBarManager1.GetItem("ButtonItem22"), ButtonItem)
                    o.Checked = False
                    Dim frmDlg As New frmDlg2
                    frmDlg.ShowDialog()
                    ' The dialog is modal, so LoadGuidedWords runs only after frmDlg2 closes.
                    LoadGuidedWords()

                Case "ButtonItem22"
                    sender.checked = True
                    Dim o As ButtonItem = DirectCast(fm.DotNetBarManager1.GetItem("ButtonItem21"), ButtonItem)
                    o.Checked = False

                Case Else
                    ' Every other ButtonItem inserts its Tag as blue bold text followed by a
                    ' space, then resets the selection format so the next typing is plain black.
                    If sName = "LabelItem1" Then Exit Sub
                    With Me.TextControl1
                        .Selection.ForeColor = Color.Blue
                        .Selection.Bold = True
                        .Selection.Text = sender.tag & " "
                        .Selection.ForeColor = Color.Black
                        .Selection.Bold = False
                    End With
            End Select
        End If
    End Sub


    'ToolTip region

    Private Sub ListView1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView1.MouseMove
        ' The row is found by probing at a quarter of the first column's width at the mouse's Y
        ' position.
        Dim i As ListViewItem = ListView1.GetItemAt(CInt(ListView1.Columns(0).Width / 4), e.Y)
        If IsNothing(i) Then
            ' If that probe misses, X positions 5, 10, 15 and so on are tried until a row is hit;
            ' a 450-pixel-wide list allows 100 probes.
            For n As Integer = 1 To CInt(sender.width / 4.5)
                i = ListView1.GetItemAt(n * 5, e.Y)
                If Not IsNothing(i) Then Exit For
            Next
        End If
        If Not IsNothing(i) Then
            Select Case e.X
                ' Columns are chosen by cumulative widths; for a Tag of "abc;def", column 2 shows
                ' "abc" and column 3 shows "def".
                Case Is < ListView1.Columns(0).Width
                    ToolTip1.SetToolTip(ListView1, "")
                Case Is < (ListView1.Columns(0).Width + ListView1.Columns(1).Width)
                    ToolTip1.SetToolTip(ListView1, "")
                Case Is < (ListView1.Columns(0).Width + ListView1.Columns(1).Width + ListView1.Columns(2).Width)
                    ToolTip1.SetToolTip(ListView1, i.Tag.split(";")(0))
                Case Is < (ListView1.Columns(0).Width + ListView1.Columns(1).Width + ListView1.Columns(2).Width + ListView1.Columns(3).Width)
                    ' A Tag without ";" leaves the current tooltip in place over column 3, and a
                    ' point past column 3 changes nothing.
                    If i.Tag.split(";").getupperbound(0) > 0 Then
                        ToolTip1.SetToolTip(ListView1, i.Tag.split(";")(1))
                    End If
            End Select
        Else
            ' Clearing the tooltip when no row is under the mouse stops a stale text from showing
            ' over empty space.
            ToolTip1.SetToolTip(ListView1, "")
        End If
    End Sub

    Private Sub Form1_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If bEdited Then

            ' The default button is No, so pressing Enter skips saving.
            If MessageBox.Show("Your text has changed.  Do you want to save your changes?", "Case changed", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                Save_Click(sender, e)
            End If
        End If
        Dim x As Integer
        ' The four kingdom multipliers and four option flags are written to Families.ini in the
        ' application path on every close.
        x = WritePrivateProfileString("Settings", "Plants", nPlMod.ToString, sAppPath & "Families.ini")
        x = WritePrivateProfileString("Settings", "Minerals", nMiMod.ToString, sAppPath & "Families.ini")
        x = WritePrivateProfileString("Settings", "Animals", nAnMod.ToString, sAppPath & "Families.ini")
        x = WritePrivateProfileString("Settings", "Other", nOtMod.ToString, sAppPath & "Families.ini")
        x = WritePrivateProfileString("Settings", "Synonyms", bSynonyms.ToString, sAppPath & "Families.ini")
        x = WritePrivateProfileString("Settings", "Noise", bNoise.ToString, sAppPath & "Families.ini")
        x = WritePrivateProfileString("Settings", "Total Count", bTotalCount.ToString, sAppPath & "Families.ini")
        x = WritePrivateProfileString("Settings", "Include colour remedies", bIncColour.ToString, sAppPath & "Families.ini")
        End
    End Sub

    ''' <summary>
    ''' Labels are drawn 20 pixels left of each NumericUpDown so they follow the controls if the
    ''' layout changes.
    ''' </summary>
    Private Sub Panel1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint
        Dim oFont As New Font("Tahoma", 9)
        Dim sBrush As New SolidBrush(Color.Black)
        e.Graphics.DrawString("Pl", oFont, sBrush, 0, 0)
        e.Graphics.DrawString("Mi", oFont, sBrush, NumericUpDown2.Left - 20, 0)
        e.Graphics.DrawString("An", oFont, sBrush, NumericUpDown3.Left - 20, 0)
        e.Graphics.DrawString("Ot", oFont, sBrush, NumericUpDown4.Left - 20, 0)
        ' The font and brush are created on each paint and disposed here to release their GDI
        ' handles.
        sBrush.Dispose()
        oFont.Dispose()
    End Sub
    Private Sub NumericUpDown1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumericUpDown1.ValueChanged
        ' Each NumericUpDown feeds one multiplier that BuildResultOrder uses to weight matches of
        ' that kingdom.
        nPlMod = sender.value

    End Sub

    Private Sub NumericUpDown2_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumericUpDown2.ValueChanged
        nMiMod = sender.value
    End Sub
    Private Sub NumericUpDown3_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumericUpDown3.ValueChanged
        nAnMod = sender.value
    End Sub
    Private Sub NumericUpDown4_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumericUpDown4.ValueChanged
        nOtMod = sender.value
    End Sub

#Region "Classic File and Edit Functions"

#Region "Toolbar properties"

    ' The main Toolbar
    Public WriteOnly Property Toolbar() As Bar
        Set(ByVal Value As Bar)
            m_MainFormToolbar = Value
        End Set
    End Property


    ' The main toolbar handler
    Public WriteOnly Property MainToolbarHandler() As ToolbarHandler
        Set(ByVal Value As ToolbarHandler)
            m_ToolbarHandler = Value
        End Set
    End Property

    ' A ButtonBar
    <CLSCompliant(False)> _
    Public WriteOnly Property buttonbar() As TXTextControl.ButtonBar
        Set(ByVal Value As TXTextControl.ButtonBar)
            m_MainFormButtonBar = Value
        End Set
    End Property

    ' A StatusBar
    <CLSCompliant(False)> _
    Public WriteOnly Property StatusBar() As TXTextControl.StatusBar
        Set(ByVal Value As TXTextControl.StatusBar)
            m_MainFormStatusBar = Value
        End Set
    End Property

#End Region

#Region "IDocumentHandler implementation"

    ' A DocumentHandler

    Public WriteOnly Property LoadFileOnCreate() As Boolean
        Set(ByVal Value As Boolean)
            m_LoadFileOnCreate = Value
        End Set
    End Property

    ' The name of the document loaded into the window
    Public Property DocumentFileName() As String
        Get
            ' The file name lives only in FileHandler1; this form keeps no copy of its own.
            Return FileHandler1.DocumentFileName
        End Get
        Set(ByVal Value As String)
            FileHandler1.DocumentFileName = Value
        End Set
    End Property

    ' Read the possible actions
    Public ReadOnly Property CanCopy() As Boolean
        Get
            Dim tmpCanCopy As Boolean
            ' Each Can property reads the live state of TextControl1 on every call.
            tmpCanCopy = TextControl1.CanCopy
            Return tmpCanCopy
        End Get
    End Property

    Public ReadOnly Property CanPaste() As Boolean
        Get
            Dim tmpCanPaste As Boolean
            tmpCanPaste = TextControl1.CanPaste
            Return tmpCanPaste
        End Get
    End Property

    Public ReadOnly Property CanUndo() As Boolean
        Get
            Dim tmpCanUndo As Boolean
            tmpCanUndo = TextControl1.CanUndo
            Return tmpCanUndo
        End Get
    End Property

    Public ReadOnly Property CanRedo() As Boolean
        Get
            Dim tmpCanRedo As Boolean
            tmpCanRedo = TextControl1.CanRedo
            Return tmpCanRedo
        End Get
    End Property

    Public Sub FileNew()
        If bEdited Then
            If MessageBox.Show("Your text has changed.  Do you want to save your changes?", "Case changed", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                Save_Click(Nothing, New System.EventArgs)
            End If
            ' bEdited is cleared whether or not the user chose to save, so the unsaved text is
            ' discarded without a second prompt.
            bEdited = False

        End If


        ' A fresh ArrayList empties the exclusion list for the new case.
        aExclude = New ArrayList 'Clear exclude list - new case

        TextControl1.Text = ""
        FileHandler1.DocumentFileName = ""
        ' Toolbar buttons are refreshed after the text and file name are cleared so their enabled
        ' state matches the empty document.
        theToolBarHandler.EnableToolbarButtons()

    End Sub

    Public Sub RTBFileOpen()
        Try
            If bEdited Then

                If MessageBox.Show("Your text has changed.  Do you want to save your changes?", "Case changed", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                    Save_Click(Nothing, New System.EventArgs)
                End If

            End If
            FileHandler1.FileOpen()
            ' bEdited is cleared only when the handler reports a non-empty file name after the
            ' open.
            If FileHandler1.DocumentFileName <> "" Then bEdited = False
            ' The exclusion list is reset after any open that does not throw.
            aExclude = New ArrayList
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Public Sub FileSave()
        Try
            ' FileSave clears the dirty flag only when it wrote a file.
            FileHandler1.DocumentDirty = True
            FileHandler1.FileSave()
            ' Because the flag is forced to true first, a flag that is still true afterwards means
            ' nothing was written, and bEdited stays set.
            If Not FileHandler1.DocumentDirty Then bEdited = False
            If FileHandler1.DocumentFileName <> "" Then
                ' After a save, the window title shows the document's file name.
                Me.Text = FileHandler1.DocumentFileName
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

#End Region

#Region "ITextComponentHandler implementation"

    Public Sub Print()
        ' The string is passed to TextControl1 as the print document title; the methods below each
        ' wrap a single TextControl1 call.
        TextControl1.Print("TX Text Control Words Document")
    End Sub

    Public Sub PrintPreview()
        TextControl1.PrintPreview("TX Text Control Words Document")
    End Sub

    Public Sub Cut()
        TextControl1.Cut()
    End Sub

    Public Sub Copy()
        TextControl1.Copy()
    End Sub

    Public Sub Paste()
        TextControl1.Paste()
    End Sub

    Public Sub RTBUndo()
        TextControl1.Undo()
    End Sub

    Public Sub Redo()
        TextControl1.Redo()
    End Sub

    Public Sub Find()
        TextControl1.Find()
    End Sub

    ' Change the back/foreground color or the backcolor of the text component
    Public Sub RTBColourText(ByVal index As Integer)
        ' The dialog starts on the selection's foreground colour whatever index is requested.
        Dim ColorDialog1 As New ColorDialog
        With ColorDialog1
            .AnyColor = True
            .Color = TextControl1.Selection.ForeColor
            If ColorDialog1.ShowDialog() = DialogResult.OK Then
                ' Index 0 colours the selected text, 1 the whole control background and 2 the
                ' background behind the selected text; any other index changes nothing.
                Select Case index
                    Case 0
                        ' set forecolor
                        TextControl1.Selection.ForeColor = .Color
                    Case 1
                        ' set backcolor
                        TextControl1.BackColor = .Color
                    Case 2
                        ' set backcolor to selection
                        TextControl1.Selection.TextBackColor = .Color
                End Select
            End If
        End With
        ' The dialog is disposed whether or not the user confirmed a colour.
        ColorDialog1.Dispose()
        ColorDialog1 = Nothing
    End Sub

#End Region

#End Region

End Class
