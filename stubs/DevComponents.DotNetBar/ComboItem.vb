' Stands in for DevComponents.Editors.ComboItem (an entry of a DotNetBar combo box).
Namespace DevComponents.Editors

    ''' <summary>
    ''' Everything here is only stored; the library's combo box draws items with these properties.
    ''' </summary>
    Public Class ComboItem
        Public Property BackColor As Color
        Public Property FontName As String = ""
        Public Property FontSize As Single
        Public Property FontStyle As FontStyle
        Public Property ForeColor As Color
        Public Property Image As Image
        Public Property ImageIndex As Integer = -1
        Public Property ImagePosition As HorizontalAlignment
        Public Property Tag As Object
        Public Property Text As String = ""
        Public Property TextAlignment As StringAlignment
        Public Property TextLineAlignment As StringAlignment
        Public Property TextFormat As StringFormat

        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

End Namespace
