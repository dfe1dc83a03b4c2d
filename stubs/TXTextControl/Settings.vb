' Stand-in for the TX Text Control settings objects (TXTextControl.PageMargins, LoadSettings,
' SaveSettings, InputPosition) that the Families program passes to and reads from the text control.
Namespace TXTextControl

    ''' <summary>Page margins in hundredths of an inch.</summary>
    Public Class PageMargins
        Public Property Left As Integer
        Public Property Top As Integer
        Public Property Right As Integer
        Public Property Bottom As Integer

        Public Sub New(ByVal left As Integer, ByVal top As Integer, ByVal right As Integer, ByVal bottom As Integer)
            Me.Left = left
            Me.Top = top
            Me.Right = right
            Me.Bottom = bottom
        End Sub
    End Class

    ''' <summary>Filled by TextControl.Load: what was loaded and the page layout it came with.</summary>
    Public Class LoadSettings
        Public Property LoadedFile As String = ""
        Public Property LoadedStreamType As StreamType
        Public Property CssFileName As String = ""
        Public Property PageMargins As PageMargins
        Public Property PageSize As Size
    End Class

    ''' <summary>Passed to TextControl.Save; Save fills SavedFile and SavedStreamType.</summary>
    Public Class SaveSettings
        Public Property SavedFile As String = ""
        Public Property SavedStreamType As StreamType
        Public Property CssFileName As String = ""
        Public Property CssSaveMode As CssSaveMode
        Public Property DocumentAccessPermissions As DocumentAccessPermissions
        Public Property MasterPassword As String = ""
        Public Property UserPassword As String = ""
        Public Property PageMargins As PageMargins
        Public Property PageSize As Size
    End Class

    ''' <summary>
    ''' A caret position: either a text position (0-based character index) or page, line (1-based)
    ''' and column (0-based character offset in the line).
    ''' </summary>
    Public Class InputPosition
        Private ReadOnly m_TextPosition As Integer = -1
        Private ReadOnly m_Page As Integer = 1
        Private ReadOnly m_Line As Integer
        Private ReadOnly m_Column As Integer

        Public Sub New(ByVal textPosition As Integer)
            m_TextPosition = textPosition
        End Sub

        Public Sub New(ByVal page As Integer, ByVal line As Integer, ByVal column As Integer)
            m_Page = page
            m_Line = line
            m_Column = column
        End Sub

        Friend Sub New(ByVal textPosition As Integer, ByVal line As Integer, ByVal column As Integer, ByVal page As Integer)
            Me.New(page, line, column)
            m_TextPosition = textPosition
        End Sub

        Public ReadOnly Property TextPosition As Integer
            Get
                Return m_TextPosition
            End Get
        End Property

        Public ReadOnly Property Page As Integer
            Get
                Return m_Page
            End Get
        End Property

        Public ReadOnly Property Line As Integer
            Get
                Return m_Line
            End Get
        End Property

        Public ReadOnly Property Column As Integer
            Get
                Return m_Column
            End Get
        End Property
    End Class

End Namespace
