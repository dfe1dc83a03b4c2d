' Stand-in for the document objects of the TX Text Control library (TXTextControl.Table,
' TableRow, TableCell, Image, TextFrame, HeaderFooter, HypertextLink, DocumentTarget and the
' collections that TextControl hands out). A RichTextBox cannot hold tables, frames, headers or
' targets, so these are kept beside the text: each collection holds its objects and the current
' one (the one last inserted or selected), which is what GetItem() answers.
Imports System.ComponentModel

Namespace TXTextControl

    Public Class KeptCollection(Of T As Class)
        Friend ReadOnly Owner As TextControl
        Friend ReadOnly Items As New List(Of T)
        Friend Current As T

        Friend Sub New(ByVal owner As TextControl)
            Me.Owner = owner
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        ''' <summary>The current object, or Nothing when there is none.</summary>
        Public Function GetItem() As T
            Return Current
        End Function

        Public ReadOnly Property CanAdd As Boolean
            Get
                Return Not Owner.ReadOnly
            End Get
        End Property

        Friend Sub Keep(ByVal item As T)
            Items.Add(item)
            Current = item
            Owner.NoteChange()
        End Sub

        Friend Sub Drop(ByVal item As T)
            Items.Remove(item)
            If Current Is item Then Current = Nothing
            Owner.NoteChange()
        End Sub

        Friend Sub Clear()
            Items.Clear()
            Current = Nothing
        End Sub
    End Class

#Region "Tables"

    Public Class TableCollection
        Inherits KeptCollection(Of Table)

        Public Property GridLines As Boolean = True

        Friend Sub New(ByVal owner As TextControl)
            MyBase.New(owner)
        End Sub

        ''' <summary>
        ''' Only the row and column counts and the caret position are recorded. Nothing is put into
        ''' the text, so the table never shows on screen. The library inserts a visible table at the
        ''' caret.
        ''' </summary>
        Public Function Add(ByVal rows As Integer, ByVal columns As Integer) As Boolean
            If Not CanAdd OrElse rows < 1 OrElse columns < 1 Then Return False
            Keep(New Table(Me, rows, columns, Owner.SelectionStart))
            Return True
        End Function

        ''' <summary>Removes the current table.</summary>
        Public Function Remove() As Boolean
            If Current Is Nothing Then Return False
            Drop(Current)
            Return True
        End Function
    End Class

    Public Class Table
        Friend ReadOnly Tables As TableCollection
        Friend ReadOnly Position As Integer
        Friend RowCount, ColumnCount, CurrentRow, CurrentColumn As Integer
        Private ReadOnly m_Rows As TableRowCollection
        Private ReadOnly m_Columns As TableColumnCollection
        Private ReadOnly m_Cells As TableCellCollection

        Friend Sub New(ByVal tables As TableCollection, ByVal rows As Integer, ByVal columns As Integer, ByVal position As Integer)
            Me.Tables = tables
            Me.Position = position
            RowCount = rows
            ColumnCount = columns
            m_Rows = New TableRowCollection(Me)
            m_Columns = New TableColumnCollection(Me)
            m_Cells = New TableCellCollection(Me)
        End Sub

        Public ReadOnly Property Rows As TableRowCollection
            Get
                Return m_Rows
            End Get
        End Property

        Public ReadOnly Property Columns As TableColumnCollection
            Get
                Return m_Columns
            End Get
        End Property

        Public ReadOnly Property Cells As TableCellCollection
            Get
                Return m_Cells
            End Get
        End Property

        Public ReadOnly Property CanSplit As Boolean
            Get
                Return RowCount > 1
            End Get
        End Property

        ''' <summary>Makes this the current table and puts the caret where it was inserted.</summary>
        Public Sub [Select]()
            Tables.Current = Me
            Tables.Owner.Select(Math.Min(Position, Tables.Owner.TextLength), 0)
        End Sub

        ''' <summary>
        ''' Splits above (Before) or below (After) the current row; the rows on the far side of the
        ''' split become a new table. Nothing happens when the current row is at that edge.
        ''' </summary>
        Public Sub Split(ByVal position As TableAddPosition)
            Dim moved As Integer = If(position = TableAddPosition.Before, CurrentRow, RowCount - CurrentRow - 1)
            If moved < 1 Then Exit Sub
            RowCount -= moved
            If position = TableAddPosition.Before Then CurrentRow = 0
            Tables.Items.Insert(Tables.Items.IndexOf(Me) + If(position = TableAddPosition.Before, 0, 1), New Table(Tables, moved, ColumnCount, Me.Position))
            Tables.Owner.NoteChange()
        End Sub
    End Class

    <TypeConverter(GetType(ExpandableObjectConverter))> _
    Public Class TableRowCollection
        Private ReadOnly m_Table As Table

        Friend Sub New(ByVal table As Table)
            m_Table = table
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_Table.RowCount
            End Get
        End Property

        Public ReadOnly Property CanAdd As Boolean
            Get
                Return m_Table.Tables.CanAdd
            End Get
        End Property

        Public ReadOnly Property CanRemove As Boolean
            Get
                Return m_Table.Tables.CanAdd AndAlso m_Table.RowCount > 0
            End Get
        End Property

        ''' <summary>The current row.</summary>
        Public Function GetItem() As TableRow
            Return New TableRow(m_Table, m_Table.CurrentRow)
        End Function

        ''' <summary>Adds count rows above or below the current row.</summary>
        Public Function Add(ByVal position As TableAddPosition, ByVal count As Integer) As Boolean
            If Not CanAdd OrElse count < 1 Then Return False
            m_Table.RowCount += count
            If position = TableAddPosition.Before Then m_Table.CurrentRow += count
            m_Table.Tables.Owner.NoteChange()
            Return True
        End Function

        ''' <summary>Removes the current row; the table goes with its last row.</summary>
        Public Function Remove() As Boolean
            If Not CanRemove Then Return False
            m_Table.RowCount -= 1
            m_Table.CurrentRow = Math.Max(0, Math.Min(m_Table.CurrentRow, m_Table.RowCount - 1))
            If m_Table.RowCount = 0 Then m_Table.Tables.Drop(m_Table) Else m_Table.Tables.Owner.NoteChange()
            Return True
        End Function
    End Class

    <TypeConverter(GetType(ExpandableObjectConverter))> _
    Public Class TableColumnCollection
        Private ReadOnly m_Table As Table

        Friend Sub New(ByVal table As Table)
            m_Table = table
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_Table.ColumnCount
            End Get
        End Property

        Public ReadOnly Property CanAdd As Boolean
            Get
                Return m_Table.Tables.CanAdd
            End Get
        End Property

        Public ReadOnly Property CanRemove As Boolean
            Get
                Return m_Table.Tables.CanAdd AndAlso m_Table.ColumnCount > 0
            End Get
        End Property

        ''' <summary>Adds a column left (Before) or right (After) of the current column.</summary>
        Public Function Add(ByVal position As TableAddPosition) As Boolean
            If Not CanAdd Then Return False
            m_Table.ColumnCount += 1
            If position = TableAddPosition.Before Then m_Table.CurrentColumn += 1
            m_Table.Tables.Owner.NoteChange()
            Return True
        End Function

        ''' <summary>Removes the current column; the table goes with its last column.</summary>
        Public Function Remove() As Boolean
            If Not CanRemove Then Return False
            m_Table.ColumnCount -= 1
            m_Table.CurrentColumn = Math.Max(0, Math.Min(m_Table.CurrentColumn, m_Table.ColumnCount - 1))
            If m_Table.ColumnCount = 0 Then m_Table.Tables.Drop(m_Table) Else m_Table.Tables.Owner.NoteChange()
            Return True
        End Function
    End Class

    Public Class TableCellCollection
        Private ReadOnly m_Table As Table

        Friend Sub New(ByVal table As Table)
            m_Table = table
        End Sub

        ''' <summary>The current cell.</summary>
        Public Function GetItem() As TableCell
            Return New TableCell(m_Table, m_Table.CurrentRow, m_Table.CurrentColumn)
        End Function
    End Class

    Public Class TableRow
        Private ReadOnly m_Table As Table
        Private ReadOnly m_Row As Integer

        Friend Sub New(ByVal table As Table, ByVal row As Integer)
            m_Table = table
            m_Row = row
        End Sub

        Public Sub [Select]()
            m_Table.Select()
            m_Table.CurrentRow = m_Row
        End Sub
    End Class

    Public Class TableCell
        Private ReadOnly m_Table As Table
        Private ReadOnly m_Row, m_Column As Integer

        Friend Sub New(ByVal table As Table, ByVal row As Integer, ByVal column As Integer)
            m_Table = table
            m_Row = row
            m_Column = column
        End Sub

        Public Sub [Select]()
            m_Table.Select()
            m_Table.CurrentRow = m_Row
            m_Table.CurrentColumn = m_Column
        End Sub
    End Class

#End Region

#Region "Images and text frames"

    Public Class Image
        Public Property FileName As String = ""
        Public Property Size As Size
    End Class

    Public Class ImageCollection
        Inherits KeptCollection(Of Image)

        Friend Sub New(ByVal owner As TextControl)
            MyBase.New(owner)
        End Sub

        ''' <summary>An image without a file name asks for the picture file first.</summary>
        Public Function Add(ByVal image As Image, ByVal alignment As HorizontalAlignment, ByVal textPosition As Integer, ByVal insertionMode As ImageInsertionMode) As Boolean
            ' Only the picture's file name and size are kept. The picture is never drawn in the
            ' text. The alignment, text position and insertion mode arguments are ignored, whereas
            ' the library places the image in the document by them.
            If Not CanAdd Then Return False
            If image.FileName = "" Then
                Using dlg As New OpenFileDialog()
                    dlg.Filter = "Images|*.bmp;*.gif;*.jpg;*.jpeg;*.png;*.wmf;*.emf|All files|*.*"
                    If dlg.ShowDialog(Owner.FindForm()) <> DialogResult.OK Then Return False
                    image.FileName = dlg.FileName
                End Using
            End If
            Using picture As System.Drawing.Image = System.Drawing.Image.FromFile(image.FileName)
                image.Size = picture.Size
            End Using
            Keep(image)
            Return True
        End Function
    End Class

    Public Class TextFrame
        Public Property Size As Size

        Public Sub New(ByVal size As Size)
            Me.Size = size
        End Sub
    End Class

    Public Class TextFrameCollection
        Inherits KeptCollection(Of TextFrame)

        Friend Sub New(ByVal owner As TextControl)
            MyBase.New(owner)
        End Sub

        ''' <summary>
        ''' The frame is only kept; no frame shows in the text. The alignment, text position and
        ''' insertion mode arguments are ignored, unlike the library, which places the frame by
        ''' them.
        ''' </summary>
        Public Function Add(ByVal textFrame As TextFrame, ByVal alignment As HorizontalAlignment, ByVal textPosition As Integer, ByVal insertionMode As TextFrameInsertionMode) As Boolean
            If Not CanAdd Then Return False
            Keep(textFrame)
            Return True
        End Function
    End Class

#End Region

#Region "Headers and footers, hyperlinks, targets"

    Public Class HeaderFooter
        Private ReadOnly m_Owner As HeaderFooterCollection
        Public ReadOnly Property Type As HeaderFooterType

        Friend Sub New(ByVal owner As HeaderFooterCollection, ByVal type As HeaderFooterType)
            m_Owner = owner
            Me.Type = type
        End Sub

        ''' <summary>Makes this the current header or footer; headers show in page view only.</summary>
        Public Sub Activate()
            m_Owner.Current = Me
            m_Owner.Owner.ViewMode = ViewMode.PageView
        End Sub
    End Class

    Public Class HeaderFooterCollection
        Inherits KeptCollection(Of HeaderFooter)

        Public Property Styles As HeaderFooterStyles

        Friend Sub New(ByVal owner As TextControl)
            MyBase.New(owner)
        End Sub

        ''' <summary>Adds each kind named in types that is not there yet.</summary>
        Public Function Add(ByVal types As HeaderFooterType) As Boolean
            ' The headers and footers added here hold no text of their own. In the library each
            ' one is an editable area on the page.
            For Each kind As HeaderFooterType In [Enum].GetValues(GetType(HeaderFooterType))
                If (types And kind) <> 0 AndAlso GetItem(kind) Is Nothing Then Items.Add(New HeaderFooter(Me, kind))
            Next
            Owner.NoteChange()
            Return Items.Count > 0
        End Function

        Public Overloads Function GetItem(ByVal type As HeaderFooterType) As HeaderFooter
            Return Items.Find(Function(hf) hf.Type = type)
        End Function
    End Class

    Public Class HypertextLink
        Public Property Text As String
        Public Property Target As String

        Public Sub New(ByVal text As String, ByVal target As String)
            Me.Text = text
            Me.Target = target
        End Sub
    End Class

    Public Class HypertextLinkCollection
        Inherits KeptCollection(Of HypertextLink)

        Friend Sub New(ByVal owner As TextControl)
            MyBase.New(owner)
        End Sub

        ''' <summary>Writes the link's text at the selection and keeps the link.</summary>
        Public Function Add(ByVal link As HypertextLink) As Boolean
            ' The link's text is written as plain text with no link attached, so clicking it does
            ' nothing. The library makes it a hypertext link to the target.
            If Not CanAdd Then Return False
            Owner.SelectedText = link.Text
            Keep(link)
            Return True
        End Function
    End Class

    Public Class DocumentTarget
        Public Property Name As String

        Public Sub New(ByVal name As String)
            Me.Name = name
        End Sub
    End Class

    Public Class DocumentTargetCollection
        Inherits KeptCollection(Of DocumentTarget)

        Friend Sub New(ByVal owner As TextControl)
            MyBase.New(owner)
        End Sub

        Public Function Add(ByVal target As DocumentTarget) As Boolean
            ' The target is only kept under its name and is not marked at any place in the text.
            ' The library places it at the current input position.
            If Not CanAdd Then Return False
            Keep(target)
            Return True
        End Function
    End Class

#End Region

End Namespace
