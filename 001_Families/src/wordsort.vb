Option Explicit On 

''' <summary>
''' Orders boxed StressWord values by sWord using the culture-aware String.CompareTo, so x's sWord
''' must not be Nothing.
''' </summary>
Class StressWordSort
    Implements IComparer

    Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
            Implements System.Collections.IComparer.Compare

        Dim SW As StressWord
        SW = CType(x, StressWord)
        Dim s1 As String = SW.sWord
        SW = CType(y, StressWord)
        Dim s2 As String = SW.sWord
        Return s1.CompareTo(s2)
    End Function
End Class

''' <summary>
''' Compares a StressWord in x with a String key in y, ordering it the same way as StressWordSort.
''' </summary>
Class StressWordFind
    Implements IComparer

    Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
            Implements System.Collections.IComparer.Compare

        Dim SW As StressWord
        SW = CType(x, StressWord)
        Dim s1 As String = SW.sWord
        Return s1.CompareTo(CStr(y))
    End Function
End Class
