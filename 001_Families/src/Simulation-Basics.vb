Imports System.Collections.Generic

#Region "Sortierklassen"

''' <summary>
''' Vergleichsfunktion zwischen zwei Modellbeschreibungen, um eine Liste von Modellen
''' nach einer bestimmten Sortierung sortieren zu können. Die Sortierung erfolgt hier absteigend nach dem Produkt aus Gewichtung und Anzahl der Einträge,
''' dann nach Anzahl der Einträge und Gewichtung, zuletzt aufsteigend nach dem Schlüssel.
''' </summary>
''' <remarks></remarks>
Friend Class ScoreThenKeyComparer
    Implements IComparer

    ''' <summary>
    ''' Both arguments must be AppState.ChartItem, or the cast throws. An item whose aLinkWord is Nothing
    ''' counts as having 0 entries.
    ''' </summary>
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim countX As Single
        If Not IsNothing(CType(x, AppState.ChartItem).aLinkWord) Then
            countX = CType(x, AppState.ChartItem).aLinkWord.Count
        Else
            countX = 0
        End If
        Dim countY As Single
        If Not IsNothing(CType(y, AppState.ChartItem).aLinkWord) Then
            countY = CType(y, AppState.ChartItem).aLinkWord.Count
        Else
            countY = 0
        End If
        Dim weightX, weightY As Single
        weightX = CType(x, AppState.ChartItem).nFactor
        weightY = CType(y, AppState.ChartItem).nFactor
        ' Subtracting the CompareTo result from 0 sorts larger values first. For example, weight
        ' 0.5 with 4 entries (2.0) comes before weight 3 with no entries (0).
        If weightX * countX <> weightY * countY Then
            Return 0 - (weightX * countX).CompareTo(weightY * countY)
        End If
        If countX <> countY Then
            Return 0 - countX.CompareTo(countY)
        End If
        If weightX <> weightY Then
            Return 0 - weightX.CompareTo(weightY)
        End If
        ' When every score ties, items are ordered ascending by Word.
        Return CType(x, AppState.ChartItem).Word.CompareTo(CType(y, AppState.ChartItem).Word)
    End Function
End Class

''' <summary>
''' Vergleichsfunktion zwischen zwei Modellbeschreibungen, um eine Liste von Modellen
''' nach einer bestimmten Sortierung sortieren zu können. Die Sortierung erfolgt hier absteigend nach dem Produkt aus Gewichtung und Rang,
''' dann nach Rang und Anzahl der Einträge, zuletzt aufsteigend nach dem Schlüssel.
''' </summary>
''' <remarks></remarks>
Friend Class RankThenKeyComparer
    Implements IComparer

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim rankX, rankY As Integer
        rankX = CType(x, AppState.ChartItem).a()
        rankY = CType(y, AppState.ChartItem).a()
        Dim weightX, weightY As Single
        weightX = CType(x, AppState.ChartItem).nFactor
        weightY = CType(y, AppState.ChartItem).nFactor
        ' For example, weight 1.5 at rank 4 (6.0) comes before weight 2 at rank 2 (4.0).
        If weightX * rankX <> weightY * rankY Then
            Return 0 - (weightX * rankX).CompareTo(weightY * rankY)
        End If
        If rankX <> rankY Then
            Return 0 - rankX.CompareTo(rankY)
        End If
        ' This comparer reads aLinkWord.Count directly, so aLinkWord must not be Nothing on either item.
        If CType(x, AppState.ChartItem).aLinkWord.Count <> CType(y, AppState.ChartItem).aLinkWord.Count Then
            Return 0 - CInt(CType(x, AppState.ChartItem).aLinkWord.Count).CompareTo(CType(y, AppState.ChartItem).aLinkWord.Count)
        Else
            Return CType(x, AppState.ChartItem).Word.CompareTo(CType(y, AppState.ChartItem).Word)
        End If
    End Function
End Class

#End Region
