Imports System.Windows.Forms

'Sort the items in a ListView by the clicked column
Public Class ListViewColumnSorter
    Implements IComparer
    'Specify the column to be sorted
    Private ColumnToSort As Int32

    'Specify the order you want to sort in
    Private OrderOfSort As SortOrder

    'Class constructor stores the column to be sorted and the sort order
    Public Sub New(ByVal column_number As Integer, _
       ByVal sort_order As SortOrder)
        'Store the column
        ColumnToSort = column_number

        'Store the sort order
        OrderOfSort = sort_order
    End Sub


    'This method is inherited from the IComparer interface, and it handles the comparison logic for sorting items in the ListView
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim listviewX As ListViewItem
        Dim listviewY As ListViewItem

        listviewX = DirectCast(x, ListViewItem)
        listviewY = DirectCast(y, ListViewItem)

        If ColumnToSort = 0 Then
            'Compare the two items using their titles
            Dim tmp1 As String
            If listviewX.SubItems.Count <= ColumnToSort Then
                tmp1 = ""
            Else
                tmp1 = listviewX.SubItems(ColumnToSort).Text
            End If
            Dim tmp2 As String
            If listviewY.SubItems.Count <= ColumnToSort Then
                tmp2 = ""
            Else
                tmp2 = listviewY.SubItems(ColumnToSort).Text
            End If
            If OrderOfSort = SortOrder.Ascending Then
                'This sorts alphabetically
                Return String.Compare(tmp1, tmp2)
            Else
                Return String.Compare(tmp2, tmp1)
            End If

        ElseIf ColumnToSort >= 1 Then
            'Compare the other columns using floats
            'It tries to convert everything into a float and sort that way. Values containing letters are kept as text
            Dim tmp1 As Object
            If listviewX.SubItems.Count <= ColumnToSort Then
                tmp1 = 0
            Else
                If IsNumeric(listviewX.SubItems(ColumnToSort).Text) Then
                    tmp1 = CSng(listviewX.SubItems(ColumnToSort).Text)
                Else
                    tmp1 = listviewX.SubItems(ColumnToSort).Text
                End If
            End If
            Dim tmp2 As Object
            If listviewY.SubItems.Count <= ColumnToSort Then
                tmp2 = 0
            Else
                If IsNumeric(listviewY.SubItems(ColumnToSort).Text) Then
                    tmp2 = CSng(listviewY.SubItems(ColumnToSort).Text)
                Else
                    tmp2 = listviewY.SubItems(ColumnToSort).Text
                End If
            End If
            If IsNumeric(tmp1) And IsNumeric(tmp2) Then
                'This deals with numbers
                If OrderOfSort = SortOrder.Ascending Then
                    Return CSng(tmp1).CompareTo(CSng(tmp2))
                Else
                    Return CSng(tmp2).CompareTo(CSng(tmp1))
                End If
            Else
                'No number - Sorts alphabetically
                If OrderOfSort = SortOrder.Ascending Then
                    Return String.Compare(CStr(tmp1), CStr(tmp2))
                Else
                    Return String.Compare(CStr(tmp2), CStr(tmp1))
                End If
            End If
        End If
    End Function
End Class

'Class to sort alphabetically using the first letter
Friend Class FirstCharComparer
    Implements IComparer

    Friend Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim tmp1 As String = x
        Dim tmp2 As String = y
        Return Left(tmp1, 1).CompareTo(Left(tmp2, 1))
    End Function
End Class
