Imports System.Data.SqlClient

Module Module1
    ''' <summary>
    ''' Value type, so each assignment or boxing copies all five fields.
    ''' </summary>
    Structure StressWord
        Dim lID As Integer
        Dim sWord As String
        Dim lFreq As Integer
        Dim lTries As Integer
        Dim sCombo As String
    End Structure
End Module
