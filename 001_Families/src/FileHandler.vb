' Opens, saves, exports and inserts documents for a TX Text Control editor and tracks what is
' loaded in it. The TextControl property must be set before any of the file methods are called,
' because each one works through m_TextControl. FileOpen, FileSave and FileSaveAs record the file
' name, stream type and a clean dirty flag only when the load or save reports a file. InXMLMode
' reads that recorded stream type and decides which type masks Export and Insert pass to the
' control.
Imports System.IO
Imports TXTextControl

Public Class FileHandler

#Region "Private members"

    ''' <summary>
    ''' Stream type masks passed to the control's Save or Load overloads that take a mask. The XML
    ''' mode set applies when InXMLMode is true, and the default set applies otherwise.
    ''' </summary>
    Private Const DefaultExportTypes As Integer = 768

    Private Const DefaultSaveTypes As Integer = 127

    Private Const DefaultInsertTypes As Integer = 127

    Private Const XMLModeSaveTypes As Integer = 128
    Private Const XMLModeExportTypes As Integer = 895

    Private Const XMLModeInsertTypes As Integer = 17

    ''' <summary>
    ''' Holds the file most recently loaded or saved. It is empty until a load or save reports a
    ''' file.
    ''' </summary>
    Private m_DocumentFileName As String = ""
    ''' <summary>
    ''' Holds the stream type from the last successful load or save. InXMLMode compares it with
    ''' XMLModeSaveTypes.
    ''' </summary>
    Private m_DocumentStreamType As StreamType
    Private m_TextControl As TextControl
    Private m_DocumentDirty As Boolean
    Private m_CSSFileName As String = ""
    Private m_CSSSaveMode As CssSaveMode
    Private m_PDFMasterPassword As String = ""
    Private m_PDFUserPassword As String = ""
    ''' <summary>
    ''' These PDF settings are applied only by Export.
    ''' </summary>
    Private m_PDFDocumentAccessPermissions As DocumentAccessPermissions = DocumentAccessPermissions.AllowAll

#End Region

#Region "Public members"

    ''' <summary>
    ''' Write-only, and it must be assigned before any file method runs, because every method
    ''' dereferences m_TextControl.
    ''' </summary>
    <CLSCompliant(False)> _
    Public WriteOnly Property TextControl() As TextControl
        Set(ByVal value As TextControl)
            m_TextControl = value
        End Set
    End Property

    Public Property DocumentFileName() As String
        Get
            Return m_DocumentFileName
        End Get
        Set(ByVal Value As String)
            m_DocumentFileName = Value
        End Set
    End Property

    ''' <summary>
    ''' True only when the last load or save produced exactly the XMLModeSaveTypes value.
    ''' </summary>
    Public ReadOnly Property InXMLMode() As Boolean
        Get
            Return (m_DocumentStreamType = XMLModeSaveTypes)
        End Get
    End Property

    Public Property DocumentDirty() As Boolean
        Get
            Return m_DocumentDirty
        End Get
        Set(ByVal value As Boolean)
            m_DocumentDirty = value
        End Set
    End Property

    Public Property CSSFileName() As String
        Get
            Return m_CSSFileName
        End Get
        Set(ByVal Value As String)
            m_CSSFileName = Value
        End Set
    End Property

    <CLSCompliant(False)> _
    Public Property CSSSaveMode() As CssSaveMode
        Get
            Return m_CSSSaveMode
        End Get
        Set(ByVal Value As CssSaveMode)
            m_CSSSaveMode = Value
        End Set
    End Property

    Public Property PDFMasterPassword() As String
        Get
            Return m_PDFMasterPassword
        End Get
        Set(ByVal Value As String)
            m_PDFMasterPassword = Value
        End Set
    End Property

    Public Property PDFUserPassword() As String
        Get
            Return m_PDFUserPassword
        End Get
        Set(ByVal Value As String)
            m_PDFUserPassword = Value
        End Set
    End Property

    <CLSCompliant(False)> _
    Public Property PDFDocumentAccessPermissions() As DocumentAccessPermissions
        Get
            Return m_PDFDocumentAccessPermissions
        End Get
        Set(ByVal Value As DocumentAccessPermissions)
            m_PDFDocumentAccessPermissions = Value
        End Set
    End Property


    Public Sub FileOpen()
        Dim ls As New LoadSettings()

        Try


            ' The filter order decides the format: index 1 loads MSWord, 2 loads RichTextFormat
            ' and 3 loads PlainText.
            Dim openFileDialog As New OpenFileDialog()
            openFileDialog.Filter = "Word Document|*.doc|RTF Document|*.rtf|Text file|*.txt"
            openFileDialog.FilterIndex = 1
            openFileDialog.InitialDirectory = sAppPath
            If (openFileDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK =
                True) And (openFileDialog.FileName.Length > 0) Then

                Select Case openFileDialog.FilterIndex
                    Case 1
                        m_TextControl.Load(openFileDialog.FileName, StreamType.MSWord, ls)

                    Case 2
                        m_TextControl.Load(openFileDialog.FileName, StreamType.RichTextFormat, ls)
                    Case 3
                        m_TextControl.Load(openFileDialog.FileName, StreamType.PlainText, ls)
                End Select

            End If
            ' If the dialog was cancelled, ls.LoadedFile is still unset at this point, and the
            ' check further down decides the outcome.
            m_DocumentFileName = ls.LoadedFile
            m_TextControl.ViewMode = ViewMode.FloatingText

        Catch ex1 As Exception
            Try
                MsgBox(ex1.Message)
                ' After reporting the error, this retries with the overload that takes no file
                ' name and uses the same LoadSettings, so a successful retry still fills ls for
                ' the check below.
                m_TextControl.Load(StreamType.RichTextFormat, ls)
            Catch ex2 As Exception
                MsgBox(ex2.Message)
            End Try

        End Try

        ' This runs whether the dialog load succeeded, the retry succeeded, or nothing was loaded.
        ' An empty LoadedFile resets the window title to the plain name.
        If (ls.LoadedFile <> "") Then
            m_DocumentFileName = ls.LoadedFile
            m_DocumentStreamType = ls.LoadedStreamType
            m_DocumentDirty = False

            m_TextControl.PageMargins = ls.PageMargins
            m_TextControl.PageSize = ls.PageSize

            m_CSSFileName = ls.CssFileName
            ' The CSS save mode is reset on every successful open, so any previously chosen mode
            ' does not carry over to the new document.
            m_CSSSaveMode = CssSaveMode.None

            ' For example, a loaded file Smith.doc gives sFilename "Smith" and the parent title
            ' "Families: Smith".
            sFilename = Path.GetFileNameWithoutExtension(m_DocumentFileName)
            m_TextControl.Parent.Text = "Families: " & sFilename
        Else
            sFilename = ""
            m_TextControl.Parent.Text = "Families"
        End If
    End Sub

    Public Sub FileSave()
        ' Page layout and CSS settings are copied from the control so that the saved file keeps
        ' them.
        Dim ss As New SaveSettings


        ss.PageMargins = m_TextControl.PageMargins
        ss.PageSize = m_TextControl.PageSize


        ss.CssFileName = m_CSSFileName
        ss.CssSaveMode = m_CSSSaveMode


        Dim openFileDialog As New SaveFileDialog()

        openFileDialog.Filter = "Word Document|*.doc|RTF Document|*.rtf|Text file|*.txt"
        openFileDialog.FilterIndex = 1
        openFileDialog.InitialDirectory = sAppPath
        If (openFileDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK =
            True) And (openFileDialog.FileName.Length > 0) Then

            ' This uses the same index-to-format mapping as FileOpen. A cancelled dialog leaves
            ' ss.SavedFile empty, and the state below is then left unchanged.
            Select Case openFileDialog.FilterIndex
                Case 1
                    Me.m_TextControl.Save(openFileDialog.FileName, StreamType.MSWord, ss)

                Case 2
                    m_TextControl.Save(openFileDialog.FileName, StreamType.RichTextFormat, ss)
                Case 3
                    m_TextControl.Save(openFileDialog.FileName, StreamType.PlainText, ss)
            End Select
        End If


        If (ss.SavedFile <> "") Then
            m_DocumentFileName = ss.SavedFile
            m_DocumentStreamType = ss.SavedStreamType
            m_DocumentDirty = False
        End If
    End Sub

    Public Sub FileSaveAs()
        Dim ss As New SaveSettings


        ss.PageMargins = m_TextControl.PageMargins
        ss.PageSize = m_TextControl.PageSize


        ss.CssFileName = m_CSSFileName
        ss.CssSaveMode = m_CSSSaveMode

        ' This uses the overload without a file name and passes MSWord as the stream type.
        m_TextControl.Save(StreamType.MSWord, ss)

        If (ss.SavedFile <> "") Then

            ' When the saved format differs from the current one, the control is cleared and
            ' reloaded from the saved file, so the editor shows the content as it was stored in
            ' that format.
            If (m_DocumentStreamType <> ss.SavedStreamType) Then
                m_TextControl.ResetContents()
                m_TextControl.Load(ss.SavedFile, ss.SavedStreamType)
            End If
            m_DocumentFileName = ss.SavedFile
            m_DocumentStreamType = ss.SavedStreamType
            m_DocumentDirty = False

        End If
    End Sub

    ''' <summary>
    ''' Export uses the PDF password and permission settings. It does not change the file name,
    ''' stream type or dirty flag.
    ''' </summary>
    Public Sub Export()
        Dim ss As New SaveSettings()

        ss.UserPassword = m_PDFUserPassword
        ss.MasterPassword = m_PDFMasterPassword
        ss.DocumentAccessPermissions = m_PDFDocumentAccessPermissions

        If (Me.InXMLMode) Then
            m_TextControl.Save(XMLModeExportTypes, ss)
        Else
            m_TextControl.Save(DefaultExportTypes, ss)
        End If
    End Sub


    Public Sub Insert()
        Dim ls As New LoadSettings()

        If (Me.InXMLMode) Then
            m_TextControl.Selection.Load(XMLModeInsertTypes, ls)
        Else
            m_TextControl.Selection.Load(DefaultInsertTypes, ls)
        End If

        ' An inserted file changes the document, so the dirty flag is set. A cancelled insert
        ' leaves the flag as it was.
        If (ls.LoadedFile <> "") Then
            DocumentDirty = True
        End If
    End Sub

#End Region

End Class
