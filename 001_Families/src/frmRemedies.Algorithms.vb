' Helpers that weight and filter remedy word entries, plus a few handlers for the form's panels
' and buttons. ValidFamilyCount counts a remedy's usable family themes by calling ValidFamily,
' which finds the family in Module1.aSFamily and then its results row through IndexOfFam in
' alSFamilyResults. ModifyPAM scales a weight by kingdom code using form-level factors chosen by
' nKingdomModifier. UniqueWords multiplies each entry's ni1 by its count of distinct synonym
' words. FilterOutRx compares one list against three others that must be sorted for LVFinder, and
' keeps an entry only where it outweighs all three.
#Region " Imports "

Imports System.Drawing.Design
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports DevComponents.DotNetBar
Imports System.Drawing.Drawing2D
Imports System.Data.SqlClient


#End Region

Partial Public Class frmRemedies
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "
    ''' <summary>
    ''' Declared WithEvents so its printing events can be wired with Handles clauses.
    ''' </summary>
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
#End Region

#Region "Declarations"
#End Region

#Region " Remedy Algorithms "


#Region " Panel2 Events "


    Private Sub Panel2_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel2.Resize
        ' Sender is used late-bound here. The width divided by 2 is rounded to even when it is
        ' converted to Integer, so 301 gives 150 and 303 gives 152.
        Panel4.Width = sender.width / 2
    End Sub
#End Region

#Region " VScroll Event Handlers "
    Private Sub VScrollBar3_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VScrollBar3.ValueChanged
        ' Refresh repaints Panel6 at once, so its drawing follows the scroll position as the value
        ' changes.
        Panel6.Refresh()
    End Sub
#End Region

#Region "  ValidFamilyCounts - for avg ingredient weights"
    ''' <summary>
    ''' Returns the number of the nine theme slots whose family passes the colour filter and has
    ''' link words. A slot whose theme is 0 or less is skipped.
    ''' </summary>
    Private Function ValidFamilyCount(ByVal aSRemedy As RemedyTable) As Integer
        Dim finder As New clsWdCompare.FamilyIDFinder
        Dim myFinder As New clsWdCompare.FamTabFinder
        Dim nFamInd As Integer

        If aSRemedy.FamilyTheme > 0 And Module1.IncludeColours(bIncColour, aSRemedy.FamilyTheme) Then '>>test to see if it has lv's?

            nFamInd += ValidFamily(aSRemedy.FamilyTheme)
        End If
        If aSRemedy.FamilyTheme2 > 0 And IncludeColours(bIncColour, aSRemedy.FamilyTheme2) Then '>>test to see if it has lv's?

            nFamInd += ValidFamily(aSRemedy.FamilyTheme2)
        End If
        If aSRemedy.FamilyTheme3 > 0 And IncludeColours(bIncColour, aSRemedy.FamilyTheme3) Then '>>test to see if it has lv's?

            nFamInd += ValidFamily(aSRemedy.FamilyTheme3)
        End If
        If aSRemedy.FamilyTheme4 > 0 And IncludeColours(bIncColour, aSRemedy.FamilyTheme4) Then '>>test to see if it has lv's?

            nFamInd += ValidFamily(aSRemedy.FamilyTheme4)
        End If
        If aSRemedy.FamilyTheme5 > 0 And IncludeColours(bIncColour, aSRemedy.FamilyTheme5) Then '>>test to see if it has lv's?

            nFamInd += ValidFamily(aSRemedy.FamilyTheme5)
        End If
        If aSRemedy.FamilyTheme6 > 0 And IncludeColours(bIncColour, aSRemedy.FamilyTheme6) Then '>>test to see if it has lv's?

            nFamInd += ValidFamily(aSRemedy.FamilyTheme6)
        End If
        If aSRemedy.FamilyTheme7 > 0 And IncludeColours(bIncColour, aSRemedy.FamilyTheme7) Then '>>test to see if it has lv's?

            nFamInd += ValidFamily(aSRemedy.FamilyTheme7)
        End If
        If aSRemedy.FamilyTheme8 > 0 And IncludeColours(bIncColour, aSRemedy.FamilyTheme8) Then '>>test to see if it has lv's?

            nFamInd += ValidFamily(aSRemedy.FamilyTheme8)
        End If
        If aSRemedy.FamilyTheme9 > 0 And IncludeColours(bIncColour, aSRemedy.FamilyTheme9) Then '>>test to see if it has lv's?

            nFamInd += ValidFamily(aSRemedy.FamilyTheme9)
        End If

        ' The result is never less than 1, so a remedy with no qualifying family counts as one.
        If nFamInd < 1 Then nFamInd = 1
        Return nFamInd


    End Function

    ''' <summary>
    ''' The result depends on nKingdomModifier. Mode 0 scales p, m and a by that kingdom's share of
    ''' nTot times its modifier. Modes 1 to 3 scale only p, m or a by its override factor. Any other
    ''' mode leaves every kingdom unchanged. Code "o" and unknown codes are always returned as
    ''' given.
    ''' </summary>
    Public Function ModifyPAM(ByVal k As String, ByVal lvbni1 As Single, ByVal nTot As Integer) As Single
        'Returns a modified ni1 depending on the nKingdomModifier
        Select Case nKingdomModifier
            Case 0  'full modification
                Select Case k
                    Case "p"
                        ' Example: lvbni1 = 2, nPWd = 3, nTot = 6 and nPMod = 1.5 give 2 * 0.5 *
                        ' 1.5 = 1.5. VB's / operator divides in floating point, so the share is
                        ' not truncated.
                        Return lvbni1 * (nPWd / nTot) * nPMod
                    Case "m"
                        Return lvbni1 * (nMWd / nTot) * nMMod
                    Case "a"
                        Return lvbni1 * (nAWd / nTot) * nAMod
                    Case "o"
                        Return lvbni1
                    Case Else
                        Return lvbni1
                End Select

            Case 1  'modify for an admin PR
                Select Case k
                    Case "p"
                        Return lvbni1 * nPOR
                    Case "m"
                        Return lvbni1
                    Case "a"
                        Return lvbni1
                    Case "o"
                        Return lvbni1
                    Case Else
                        Return lvbni1
                End Select

            Case 2  'modify for a manual PR
                Select Case k
                    Case "p"
                        Return lvbni1
                    Case "m"
                        Return lvbni1 * nMOR
                    Case "a"
                        Return lvbni1
                    Case "o"
                        Return lvbni1
                    Case Else
                        Return lvbni1
                End Select

            Case 3  'modify for an accessory PR
                Select Case k
                    Case "p"
                        Return lvbni1
                    Case "m"
                        Return lvbni1
                    Case "a"
                        Return lvbni1 * nAOR
                    Case "o"
                        Return lvbni1
                    Case Else
                        Return lvbni1
                End Select

            Case Else  'no modification for reference
                Select Case k
                    Case "p"
                        Return lvbni1
                    Case "m"
                        Return lvbni1
                    Case "a"
                        Return lvbni1
                    Case "o"
                        Return lvbni1
                    Case Else
                        Return lvbni1
                End Select
        End Select
    End Function

#End Region

#Region "  UniqueWords"
    ''' <summary>
    ''' Returns the entries in the same order with ni1 rescaled. Each entry's synonym count starts
    ''' again from zero.
    ''' </summary>
    Public Function UniqueWords(ByVal aRem As ArrayList) As ArrayList

        Dim ardltr As ArrayList = New ArrayList
        Dim aaSin() As String
        Dim lvb As LVBuilder
        Dim i As Integer, j As Integer, k As Integer
        Dim SinList() As String
        Dim aslSinList, alComm As ArrayList

        For Each lvb In aRem  'get the synonym list for each lvb
            ' syn holds groups split by ";". A group is used only if it contains ":", and then
            ' every part, including the one before the colon, is split by "," into words.
            aaSin = lvb.syn.Split(";")

            aslSinList = New ArrayList
            For i = 0 To aaSin.GetUpperBound(0)  'for each lv word
                SinList = aaSin(i).Split(":")
                If SinList.GetUpperBound(0) > 0 Then  'there is a synonym
                    For j = 0 To SinList.GetUpperBound(0)
                        Dim asw() As String = SinList(j).Split(",")
                        For k = 0 To asw.GetUpperBound(0)
                            ' Empty words and repeats within the same entry are not counted.
                            ' Example: "run:jog,sprint;walk" gives run, jog and sprint, so the
                            ' count is 3, while "walk" has no colon and is ignored.
                            If aslSinList.IndexOf(asw(k)) < 0 And asw(k).Length > 0 Then
                                aslSinList.Add(asw(k))
                            End If
                        Next
                    Next
                End If
            Next
            If aslSinList.Count > 0 Then  'transform ni1
                ' Continuing the example, an ni1 of 3 becomes 9. An entry with no qualifying
                ' synonyms keeps its ni1.
                lvb.ni1 = lvb.ni1 * aslSinList.Count
            End If
            ardltr.Add(lvb)
        Next

        Return ardltr
    End Function
#End Region

#Region "   Filter Out Rx - takes lv's out of rx's that didn't make it to the final rx"
    ''' <summary>
    ''' BinarySearch with LVFinder gives correct matches only if aarem, amrem and aprem are sorted
    ''' in the order that comparer expects. A missing key is recorded as -1.
    ''' </summary>
    Private Function FilterOutRx(ByRef aarem As ArrayList, ByRef amrem As ArrayList, ByRef aprem As ArrayList, ByVal aorem As ArrayList) As ArrayList
        Dim abni, ani, mni, pni As Integer
        Dim lvb As LVBuilder
        Dim f As New clsWdCompare.LVFinder
        Dim ardltr As ArrayList = New ArrayList

        For Each lvb In aorem
            If aarem.BinarySearch(lvb.si0, f) > -1 Then
                abni = CType(aarem(aarem.BinarySearch(lvb.si0, f)), LVBuilder).ni1
            Else
                abni = -1
            End If
            If amrem.BinarySearch(lvb.si0, f) > -1 Then
                mni = CType(amrem(amrem.BinarySearch(lvb.si0, f)), LVBuilder).ni1
            Else
                mni = -1
            End If
            If aprem.BinarySearch(lvb.si0, f) > -1 Then
                pni = CType(aprem(aprem.BinarySearch(lvb.si0, f)), LVBuilder).ni1
            Else
                pni = -1
            End If
            ' The comparison is strict, so a tie with any list sends the entry to the Else branch.
            ' Example: an ni1 of 5 against 3, absent and 4 is kept, and the matching aarem and
            ' aprem entries are reset.
            If lvb.ni1 > abni And lvb.ni1 > mni And lvb.ni1 > pni Then  'take it out of the rx
                ardltr.Add(lvb)  'add it to the single list of lv's

                ' Each index is found again and the reset entry is stored back into the list by
                ' that index.
                If pni > -1 Then 'get it out of the finallist
                    pni = aprem.BinarySearch(lvb.si0, f)
                    If pni > -1 Then
                        lvb = aprem(pni)
                        lvb.Initialize()
                        aprem(pni) = lvb
                    End If
                End If
                If mni > -1 Then 'get it out of the finallist
                    mni = amrem.BinarySearch(lvb.si0, f)
                    If mni > -1 Then
                        lvb = amrem(mni)
                        lvb.Initialize()
                        amrem(mni) = lvb
                    End If
                End If
                If abni > -1 Then 'get it out of the finallist
                    abni = aarem.BinarySearch(lvb.si0, f)
                    If abni > -1 Then
                        lvb = aarem(abni)
                        lvb.Initialize()
                        aarem(abni) = lvb
                    End If
                End If
            Else
                ' Entries that are not strictly the largest are still added, but reset with
                ' Initialize, so the result has one item for each aorem entry.
                lvb.Initialize()
                ardltr.Add(lvb)
            End If
        Next

        Return ardltr
    End Function
#End Region

#Region " ValidFamily - for avg lv ni weights"
    ''' <summary>
    ''' Only the first family with a matching FamilyID is checked. If the family is missing, has no
    ''' results row or has no link words, the function ends without a Return and yields the Integer
    ''' default of 0.
    ''' </summary>
    Private Function ValidFamily(ByVal FT As Integer) As Integer
        Dim i As Integer
        Dim iFam As Integer

        For i = 0 To Module1.aSFamily.GetUpperBound(0)
            If Module1.aSFamily(i).FamilyID = FT Then

                ' The family's first name is the key used to look it up in the results.
                iFam = Me.IndexOfFam(Module1.aSFamily(i).FamilyName(0))
                If iFam > -1 AndAlso Me.alSFamilyResults(iFam).aLinkWord.Count > 0 Then

                    Return 1
                End If
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Linear search that returns the first row whose Word equals sFam exactly, or -1 if there is
    ''' none.
    ''' </summary>
    Private Function IndexOfFam(ByVal sFam As String) As Integer
        Dim i As Integer

        For i = 0 To Me.alSFamilyResults.GetUpperBound(0)
            If Me.alSFamilyResults(i).Word = sFam Then
                Return i
            End If
        Next
        Return -1 'not a family
    End Function

#End Region

#End Region

#Region " Button Events "
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        'calls a help form
        Dim frm As New frmHelp
        ' sDoc is set before Show so the help form can load that document. The form opens
        ' modeless.
        frm.sDoc = "Remedies.hlp"
        frm.Show()

    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim prtDialog As New PrintDialog
        prtDialog.Document = Me.PrintDocument1
        ' Page ranges are turned off, so the dialog offers only whole-document printing.
        prtDialog.AllowSomePages = False

        ' Printing starts only when the user confirms with OK. Cancelling leaves PrintDocument1
        ' untouched.
        If prtDialog.ShowDialog = DialogResult.OK Then
            Me.PrintDocument1.Print()
        End If
    End Sub


#End Region

End Class
