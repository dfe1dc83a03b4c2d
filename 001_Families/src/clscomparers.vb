''' <summary>
''' Groups comparison objects that order or search in-memory lists of program records, each
''' implementing the non-generic IComparer so it can be handed to Sort or BinarySearch calls. The
''' Sorter classes compare two elements of the same kind. The Finder classes compare a stored
''' element x against a bare key y, such as a string or an integer, which suits a binary search over
''' a list sorted by the matching Sorter. Such a search only finds its target when the list was
''' sorted on the same field, with the same case rule, as the Finder uses. Several classes rank
''' family records by link counts and weighted totals, falling back to the word when those tie.
''' </summary>
Public Class clsWdCompare
    Public Class WordComparer
        Implements IComparer

        Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim sx As String = x
            Dim sy As String = y

            ' Both arguments are taken as strings and compared with culture-sensitive
            ' String.CompareTo, in ascending order.
            Return sx.CompareTo(sy)
        End Function
    End Class

#Region "WordFF"
    Public Class WordFinder
        Implements IComparer
        Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim work1 As Integer
            Dim work2 As Integer

            ' x is a stored "number:rest" string, and only the text before the first colon is
            ' converted to an integer, so "12:abc" compared with the key 12 gives 0.
            work1 = CInt(x.split(":")(0))
            work2 = CInt(y)
            Return work1.CompareTo(work2)
        End Function
    End Class
#End Region

#Region "Remedy Finder"
    Public Class LVFinder
        Implements IComparer

        Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim work1 As String
            Dim work2 As String

            ' x must be an LVBuilder and y the search text; both sides are lowercased, so si0
            ' "Abc" matches the key "aBC".
            work1 = DirectCast(x, Module1.LVBuilder).si0
            work2 = y
            Return work1.ToLower.CompareTo(work2.ToLower)
        End Function
    End Class
#End Region

#Region "LV Sorter"
    Public Class LVSorter
        Implements IComparer

        Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim work1 As String
            Dim work2 As String

            work1 = DirectCast(x, Module1.LVBuilder).si0
            work2 = DirectCast(y, Module1.LVBuilder).si0
            ' Ascending si0 order that keeps case, since neither side is lowercased.
            Return work1.CompareTo(work2)
        End Function
    End Class
#End Region
#Region "SourceLV Sorter2"
    Public Class LVSorter2
        Implements IComparer

        Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim work1 As Module1.LVBuilder
            Dim work2 As Module1.LVBuilder

            work1 = DirectCast(x, Module1.LVBuilder)
            work2 = DirectCast(y, Module1.LVBuilder)
            ' The result is negated, so a higher ni1 comes first: ni1 5 sorts ahead of ni1 2. Only
            ' equal ni1 values fall through to ascending si0 order.
            If work1.ni1.CompareTo(work2.ni1) <> 0 Then
                Return -work1.ni1.CompareTo(work2.ni1)
            End If
            Return work1.si0.CompareTo(work2.si0)
        End Function
    End Class
#End Region
#Region "LV Sorter"

    Public Class LVSizeSorter
        Implements IComparer

        Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim work1 As Module1.LVBuilder
            Dim work2 As Module1.LVBuilder

            work1 = DirectCast(x, Module1.LVBuilder)
            work2 = DirectCast(y, Module1.LVBuilder)
            ' Larger nSize sorts first because of the negation; equal sizes fall back to ascending
            ' si0.
            If work1.nSize.CompareTo(work2.nSize) <> 0 Then
                Return -work1.nSize.CompareTo(work2.nSize)
            End If
            Return work1.si0.CompareTo(work2.si0)
        End Function
    End Class
#End Region
#Region "FamilySorter"
    Public Class FamilySorter
        Implements IComparer

        Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim temp As Module1.FamilyCtr
            Dim m As Integer
            Dim n As Single
            Dim o As Single

            ' A missing aLinkWord list counts as zero links, so such a family sorts before any
            ' family that has links.
            If IsNothing(DirectCast(x, Module1.FamilyCtr).aLinkWord) Then
                n = 0
            Else
                n = DirectCast(x, Module1.FamilyCtr).aLinkWord.Count
            End If
            If IsNothing(DirectCast(y, Module1.FamilyCtr).aLinkWord) Then
                o = 0
            Else
                o = DirectCast(y, Module1.FamilyCtr).aLinkWord.Count
            End If

            If n <> o Then
                Return n.CompareTo(o)
            Else
                ' Reached only when link counts are equal. When both have links, TotalCount *
                ' nFactor decides, so 10 * 0.5 = 5 ranks below 4 * 2 = 8.
                If n > 0 And o > 0 Then                       'both have link
                    If DirectCast(x, Module1.FamilyCtr).TotalCount * DirectCast(x, Module1.FamilyCtr).nFactor <> DirectCast(y, Module1.FamilyCtr).TotalCount * DirectCast(y, Module1.FamilyCtr).nFactor Then
                        Return (DirectCast(x, Module1.FamilyCtr).TotalCount * DirectCast(x, Module1.FamilyCtr).nFactor).CompareTo(DirectCast(y, Module1.FamilyCtr).TotalCount * DirectCast(y, Module1.FamilyCtr).nFactor)
                    End If
                Else
                    m = 0
                    temp = CType(x, Module1.FamilyCtr)
                    ' Subtracting from zero flips the sign, so families without links are ordered
                    ' by Word in reverse, with "b" ahead of "a".
                    Return m - temp.Word.CompareTo(CType(y, Module1.FamilyCtr).Word)

                End If
            End If
            ' Linked families whose weighted totals are equal return m's default of 0 and count as
            ' equal.
            Return m
        End Function
    End Class
#End Region
#Region "FamilyTCSorter"
    Public Class FamilyTCSorter
        Implements IComparer

        Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim m As Integer
            Dim n As Integer

            ' Raw TotalCount decides first, in ascending order, then the link count, then Word in
            ' reverse order through the same zero-minus trick.
            m = DirectCast(x, Module1.FamilyCtr).TotalCount
            n = DirectCast(y, Module1.FamilyCtr).TotalCount
            If m <> n Then
                Return m.CompareTo(n)
            End If
            If DirectCast(x, Module1.FamilyCtr).aLinkWord.Count <> DirectCast(y, Module1.FamilyCtr).aLinkWord.Count Then
                Return DirectCast(x, Module1.FamilyCtr).aLinkWord.Count.CompareTo(DirectCast(y, Module1.FamilyCtr).aLinkWord.Count)
            End If
            m = 0
            Return m - DirectCast(x, Module1.FamilyCtr).Word.CompareTo(DirectCast(y, Module1.FamilyCtr).Word)
        End Function
    End Class
#End Region
#Region "MiasmSorter"
    Public Class MiasmSorter
        Implements IComparer

        Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim temp As Module1.FamilyCtr
            Dim m As Integer
            Dim n As Single
            Dim o As Single

            If IsNothing(DirectCast(x, Module1.FamilyCtr).aLinkWord) Then
                n = 0
            Else
                n = DirectCast(x, Module1.FamilyCtr).aLinkWord.Count
            End If
            If IsNothing(DirectCast(y, Module1.FamilyCtr).aLinkWord) Then
                o = 0
            Else
                o = DirectCast(y, Module1.FamilyCtr).aLinkWord.Count
            End If

            ' The primary key here is the link count scaled by nFactor, not the bare count. So 4
            ' links with factor 0.5 tie with 2 links with factor 1 and go on to the weighted total
            ' comparison.
            If n * DirectCast(x, Module1.FamilyCtr).nFactor <> o * DirectCast(y, Module1.FamilyCtr).nFactor Then
                Return (n * DirectCast(x, Module1.FamilyCtr).nFactor).CompareTo(o * DirectCast(y, Module1.FamilyCtr).nFactor)
            Else
                If n > 0 And o > 0 Then                       'both have link
                    If DirectCast(x, Module1.FamilyCtr).TotalCount * DirectCast(x, Module1.FamilyCtr).nFactor <> DirectCast(y, Module1.FamilyCtr).TotalCount * DirectCast(y, Module1.FamilyCtr).nFactor Then
                        Return (DirectCast(x, Module1.FamilyCtr).TotalCount * DirectCast(x, Module1.FamilyCtr).nFactor).CompareTo(DirectCast(y, Module1.FamilyCtr).TotalCount * DirectCast(y, Module1.FamilyCtr).nFactor)
                    End If
                Else
                    m = 0
                    temp = CType(x, Module1.FamilyCtr)
                    ' Equal scores without links on both sides order by Word in reverse.
                    Return m - temp.Word.CompareTo(CType(y, Module1.FamilyCtr).Word)

                End If
            End If
            ' Linked families with equal scaled counts and equal weighted totals fall through to
            ' 0.
            Return m
        End Function
    End Class
#End Region


    Public Class MiasmAlphaSorter
        Implements IComparer

        Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim m As String

            ' Plain ascending Word order, ignoring link counts and totals.
            m = DirectCast(x, Module1.FamilyCtr).Word
            Return m.CompareTo(DirectCast(y, Module1.FamilyCtr).Word)
        End Function
    End Class

#Region "MatchWordSorter"

    Public Class MatchWordFinder
        Implements IComparer

        Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            ' y is the bare key, converted with CStr. The comparison keeps case, the same as
            ' MatchWordSorter, so a list sorted with that class can be searched with this one.
            Return DirectCast(x, Module1.MatchWord).sWord.CompareTo(CStr(y))
        End Function
    End Class

    Public Class MatchWordSorter
        Implements IComparer

        Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Return DirectCast(x, Module1.MatchWord).sWord.CompareTo(DirectCast(y, Module1.MatchWord).sWord)
        End Function
    End Class

#End Region


#Region "Family Sorter by Alpha"
    Public Class FamilySorterByWord
        Implements IComparer
        Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            ' Ascending, case-sensitive Word order, the same rule FamilySorter and the other
            ' family sorters use only as a reversed tie-breaker.
            Return DirectCast(x, Module1.FamilyCtr).Word.CompareTo(DirectCast(y, Module1.FamilyCtr).Word)
        End Function
    End Class
#End Region

#Region "Remedy Finder"
    Public Class FamilyFinder
        Implements IComparer

        Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim work1 As String
            Dim work2 As String

            ' If x is not a FamilyCtr or its Word cannot be read, the element is treated as an
            ' empty word instead of throwing. An empty word compares below any non-empty key.
            Try
                work1 = DirectCast(x, Module1.FamilyCtr).Word
            Catch
                work1 = ""
            End Try

            work2 = y
            ' Lowercasing both sides makes the match ignore case.
            Return work1.ToLower.CompareTo(work2.ToLower)
        End Function
    End Class

    Public Class FamilyIDFinder
        Implements IComparer

        Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim work1 As Integer
            Dim work2 As Integer

            ' An element that is not a FamilyTable, or whose FamilyID cannot be read, is treated
            ' as ID 0.
            Try
                work1 = DirectCast(x, Module1.FamilyTable).FamilyID
            Catch
                work1 = 0
            End Try
            work2 = y
            Return work1.CompareTo(work2)
        End Function
    End Class
#End Region

#Region "Noise Text Remedy Finder"
    Public Class NoiseSorter
        Implements IComparer

        Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim work1 As String
            Dim work2 As String

            ' Only the text before the first comma is the key, so the element "abc,12,3" matches
            ' the key "abc".
            work1 = CStr(x).Split(",")(0)   'split the data elements
            work2 = CStr(y)
            Return work1.CompareTo(work2)
        End Function
    End Class
#End Region

#Region "FamTab Finder"

    Public Class FamTabFinder
        Implements IComparer
        Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim work1 As String
            Dim work2 As String

            ' FamilyName is indexed by nLangNum - 1, so nLangNum counts from 1. A list sorted with
            ' FamTabSorter can only be searched here under the same nLangNum value.
            work1 = DirectCast(x, Module1.FamilyTable).FamilyName(nLangNum - 1)
            work2 = y
            Return work1.CompareTo(work2)
        End Function
    End Class
#End Region

#Region "MiasmTab Finder"

    Public Class MiasmTabFinder
        Implements IComparer
        Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim work1 As String
            Dim work2 As String

            ' Case-sensitive, matching MiasmTabSorter's ordering.
            work1 = DirectCast(x, Module1.MiasmTable).MiasmName
            work2 = y
            Return work1.CompareTo(work2)
        End Function
    End Class
#End Region
#Region "FamTab Sorter"

    Public Class FamTabSorter
        Implements IComparer

        Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim work1 As String
            Dim work2 As String

            ' Both names come from the same language slot, so the order depends on nLangNum at the
            ' time of sorting.
            work1 = DirectCast(x, Module1.FamilyTable).FamilyName(nLangNum - 1)
            work2 = DirectCast(y, Module1.FamilyTable).FamilyName(nLangNum - 1)
            Return work1.CompareTo(work2)
        End Function
    End Class
#End Region
#Region "MiasmTab Sorter"

    Public Class MiasmTabSorter
        Implements IComparer

        Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim work1 As String
            Dim work2 As String

            work1 = DirectCast(x, Module1.MiasmTable).MiasmName
            work2 = DirectCast(y, Module1.MiasmTable).MiasmName
            Return work1.CompareTo(work2)
        End Function
    End Class
#End Region

#Region "RemTab Finder"

    Public Class RemTabFinder
        Implements IComparer

        Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim work1 As String
            Dim work2 As String

            ' Both Abbrev and key are lowercased, the same rule RemTabSorter applies, so searches
            ' agree with the sort order.
            work1 = DirectCast(x, Module1.RemedyTable).Abbrev
            work2 = y
            Return work1.ToLower.CompareTo(work2.ToLower)
        End Function
    End Class
#End Region

#Region "RemTab Sorter"

    Public Class RemTabSorter
        Implements IComparer

        Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim work1 As String
            Dim work2 As String

            work1 = DirectCast(x, Module1.RemedyTable).Abbrev
            work2 = DirectCast(y, Module1.RemedyTable).Abbrev
            Return work1.ToLower.CompareTo(work2.ToLower)
        End Function
    End Class
#End Region
#Region "Sort ID's"
    Public Class IDSorter
        Implements IComparer

        Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim work1 As Integer
            Dim work2 As Integer

            'Find the sec word priority
            work1 = x.Split(":")(0)
            ' Each side is a "section:chapter" string. Assigning the split text to an Integer
            ' converts it, so the parts compare as numbers: "3:7" sorts before "3:10", although as
            ' text it would come after.
            work2 = y.Split(":")(0)
            'only qualify the section if sections are different
            If work1 <> work2 Then
                Return work1.CompareTo(work2)
            End If
            'if section match, find the chapter.
            work1 = x.Split(":")(1)
            ' Reached only for equal sections. The chapter is the second colon field, so each
            ' string needs a colon at this point.
            work2 = y.Split(":")(1)
            Return work1.CompareTo(work2)
        End Function
    End Class
#End Region

#Region "ID finder"
    Public Class IDFinder
        Implements IComparer

        Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim work1 As Integer
            Dim work2 As Integer

            ' Matches on the section number alone, so a search for 3 can land on any "3:n" entry
            ' of a list sorted by IDSorter.
            work1 = x.Split(":")(0)
            work2 = y
            Return work1.CompareTo(work2)
        End Function
    End Class
#End Region

    Public Class DataSorter
        Implements IComparer

        Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim temp As Module1.FamilyCtr
            Dim n As Single
            Dim o As Single

            If IsNothing(DirectCast(x, Module1.FamilyCtr).aLinkWord) Then
                n = 0
            Else
                ' Score is links * nPeak * nFactor, so 3 links with nPeak 2 and nFactor 0.5 score
                ' 3. A missing link list scores 0.
                n = DirectCast(x, Module1.FamilyCtr).aLinkWord.Count * DirectCast(x, Module1.FamilyCtr).nPeak * DirectCast(x, Module1.FamilyCtr).nFactor
            End If
            If IsNothing(DirectCast(y, Module1.FamilyCtr).aLinkWord) Then
                o = 0
            Else
                o = DirectCast(y, Module1.FamilyCtr).aLinkWord.Count * DirectCast(y, Module1.FamilyCtr).nPeak * DirectCast(y, Module1.FamilyCtr).nFactor
            End If
            If n <> o Then
                Return n.CompareTo(o)
            End If
            ' Reached only with equal scores. When both are positive, the tie is broken by a
            ' second weighted total.
            If n > 0 And o > 0 Then                       'both have link
                Dim nSubScore1 As Single
                Dim nSubScore2 As Single
                ' nFactor appears twice, so the sub-score is TotalCount * nPeak * nFactor squared:
                ' 10 * 2 * 0.5 * 0.5 = 5.
                nSubScore1 = (DirectCast(x, Module1.FamilyCtr).TotalCount * DirectCast(x, Module1.FamilyCtr).nFactor * DirectCast(x, Module1.FamilyCtr).nPeak * DirectCast(x, Module1.FamilyCtr).nFactor)
                nSubScore2 = (DirectCast(y, Module1.FamilyCtr).TotalCount * DirectCast(y, Module1.FamilyCtr).nFactor * DirectCast(y, Module1.FamilyCtr).nPeak * DirectCast(y, Module1.FamilyCtr).nFactor)
                If nSubScore1 <> nSubScore2 Then
                    Return nSubScore1.CompareTo(nSubScore2)
                End If
            Else
                Dim dx As Integer = 0
                temp = CType(x, Module1.FamilyCtr)
                ' Equal scores that are not both positive order by Word in reverse, as in
                ' FamilySorter.
                Return dx - temp.Word.CompareTo(CType(y, Module1.FamilyCtr).Word)
            End If
            ' Equal scores and equal sub-scores count as equal.
            Return 0
        End Function
    End Class


End Class

''' <summary>
''' A Panel whose only change is turning on double buffering at construction.
''' </summary>
Public Class DBPanel
    Inherits System.Windows.Forms.Panel

    Sub New()
        MyBase.New()
        ' Double buffering draws the panel off-screen first, which reduces flicker when it
        ' repaints.
        Me.DoubleBuffered = True
    End Sub
End Class
