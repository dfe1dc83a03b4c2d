' Wraps a TextControl to open documents, save them (as a new file, in place, or with passwords and
' permissions) and load a document into the current selection. The TextControl property must be
' assigned before any other method, since each one works on that control. After each load or save,
' the file and stream type reported by the LoadSettings or SaveSettings object are copied into the
' fields, and IsSpecialFormat then compares the stored stream type to choose the format that
' SaveProtectedDocument and LoadIntoSelection use. The CSS settings, passwords and permissions are
' kept here and copied into the SaveSettings on each save.
Imports TXTextControl
Imports System.IO
Public Class DocumentManager
    Private _filePath As String = TextLookup.a("")
    ''' <summary>
    ''' Stream type of the last loaded or saved file; it starts at the enum's zero value, so
    ''' IsSpecialFormat is False until a load or save records a type.
    ''' </summary>
    Private _streamType As TXTextControl.StreamType
    Private _textControl As TXTextControl.TextControl
    ''' <summary>
    ''' Cleared after a successful open or save and set by LoadIntoSelection; this class never reads
    ''' it.
    ''' </summary>
    Private _isModified As Boolean
    Private _cssFileName As String = TextLookup.a("")
    Private _cssSaveMode As TXTextControl.CssSaveMode
    Private _masterPassword As String = TextLookup.a("")
    Private _userPassword As String = TextLookup.a("")
    ''' <summary>
    ''' Default permissions passed to SaveProtectedDocument unless changed through the property.
    ''' </summary>
    Private _permissions As TXTextControl.DocumentAccessPermissions = CType(255, TXTextControl.DocumentAccessPermissions)
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Write-only: until it is set, _textControl is Nothing and every document method fails when it
    ''' calls into the control.
    ''' </summary>
    Public WriteOnly Property TextControl() As TXTextControl.TextControl
        Set(ByVal Value As TXTextControl.TextControl)
            Me._textControl = Value
        End Set
    End Property

    Public Property FilePath() As String
        Get
            Return Me._filePath
        End Get
        Set(ByVal value As String)
            Me._filePath = value
        End Set
    End Property

    ''' <summary>
    ''' Compares only the stored stream type with a fixed value; the result picks the stream type in
    ''' SaveProtectedDocument and LoadIntoSelection.
    ''' </summary>
    Public ReadOnly Property IsSpecialFormat() As Boolean
        Get
            Return Me._streamType = CType(128, TXTextControl.StreamType)
        End Get
    End Property

    Public Property IsModified() As Boolean
        Get
            Return Me._isModified
        End Get
        Set(ByVal value As Boolean)
            Me._isModified = value
        End Set
    End Property

    Public Property CssFileName() As String
        Get
            Return Me._cssFileName
        End Get
        Set(ByVal value As String)
            Me._cssFileName = value
        End Set
    End Property

    Public Property CssSaveMode() As TXTextControl.CssSaveMode
        Get
            Return Me._cssSaveMode
        End Get
        Set(ByVal value As TXTextControl.CssSaveMode)
            Me._cssSaveMode = value
        End Set
    End Property

    Public Property MasterPassword() As String
        Get
            Return Me._masterPassword
        End Get
        Set(ByVal value As String)
            Me._masterPassword = value
        End Set
    End Property

    Public Property UserPassword() As String
        Get
            Return Me._userPassword
        End Get
        Set(ByVal value As String)
            Me._userPassword = value
        End Set
    End Property

    Public Property DocumentAccessPermissions() As TXTextControl.DocumentAccessPermissions
        Get
            Return Me._permissions
        End Get
        Set(ByVal value As TXTextControl.DocumentAccessPermissions)
            Me._permissions = value
        End Set
    End Property

    ''' <summary>
    ''' The dialog's filter index picks the stream type; whether a file really loaded is read
    ''' afterwards from loadSettings.LoadedFile, not from the dialog result.
    ''' </summary>
    Public Sub OpenDocument()
        ' information about the loaded file
        Dim loadSettings As New TXTextControl.LoadSettings()
        Try
            ' load the chosen file
            Dim openDialog As New OpenFileDialog()
            openDialog.Filter = TextLookup.a("ᓀᓘᓛᓍᒉᒭᓘᓌᓞᓖᓎᓗᓝᓥᒓᒗᓍᓘᓌᓥᒻᒽᒯᒉᒭᓘᓌᓞᓖᓎᓗᓝᓥᒓᒗᓛᓝᓏᓥᒽᓎᓡᓝᒉᓏᓒᓕᓎᓥᒓᒗᓝᓡᓝ")
            openDialog.FilterIndex = 1
            openDialog.InitialDirectory = AppState.sAppPath
            ' FilterIndex is 1-based: 1 loads RTF, 2 HTML, 3 the internal Unicode format; any
            ' other index loads nothing.
            If openDialog.ShowDialog() = Windows.Forms.DialogResult.OK And openDialog.FileName.Length > 0 Then
                Select Case openDialog.FilterIndex
                    Case 1
                        _textControl.Load(openDialog.FileName, TXTextControl.StreamType.RichTextFormat, loadSettings)
                    Case 2
                        _textControl.Load(openDialog.FileName, TXTextControl.StreamType.HTMLFormat, loadSettings)
                    Case 3
                        _textControl.Load(openDialog.FileName, TXTextControl.StreamType.InternalUnicodeFormat, loadSettings)
                End Select
            End If
            If loadSettings.LoadedFile <> TextLookup.a("") Then Me._filePath = loadSettings.LoadedFile
            ' Runs after every open attempt without an error, even when the dialog was cancelled.
            _textControl.ViewMode = CType(3, TXTextControl.ViewMode)
        Catch ex As Exception
            ' On failure the message is shown and a second load is tried with the HTML stream type
            ' and no file name, reusing loadSettings so that a successful fallback is picked up by
            ' the check below.
            Try
                MsgBox(ex.Message)
                _textControl.Load(TXTextControl.StreamType.HTMLFormat, loadSettings)
            Catch ex2 As Exception
                MsgBox(ex2.Message)
            End Try
        End Try

        ' check if a file has been loaded
        If loadSettings.LoadedFile <> TextLookup.a("") Then
            ' State changes only when the control reports a loaded file; margins and page size
            ' come from the loaded document, not from the previous one.
            Me._filePath = loadSettings.LoadedFile
            Me._streamType = loadSettings.LoadedStreamType
            Me._isModified = False
            ' assign the new values to the TextControl
            _textControl.PageMargins = loadSettings.PageMargins
            _textControl.PageSize = loadSettings.PageSize
            Me._cssFileName = loadSettings.CssFileName
            ' Each newly opened document starts with the zero-valued CssSaveMode, whatever mode
            ' was set before.
            Me._cssSaveMode = CType(0, TXTextControl.CssSaveMode)
            ' display the name of the loaded file
            AppState.sFilename = Path.GetFileNameWithoutExtension(Me._filePath)
            ' The control's parent window title shows a fixed prefix plus the file name without
            ' its extension, e.g. "report" for C:\docs\report.rtf.
            _textControl.Parent.Text = TextLookup.a("ᒯᓊᓖᓒᓕᓒᓎᓜᒣᒉ") & AppState.sFilename
        Else
            ' On cancel or failure the name is cleared and the title reverts to the bare prefix.
            AppState.sFilename = TextLookup.a("")
            _textControl.Parent.Text = TextLookup.a("ᒯᓊᓖᓒᓕᓒᓎᓜ")
        End If
    End Sub

    Public Sub SaveDocumentAs()
        ' information about the saved file
        Dim sname As New TXTextControl.SaveSettings()
        ' Page layout is taken from the control and CSS options from the fields, so values set
        ' through the properties reach the saved file.
        sname.PageMargins = _textControl.PageMargins
        sname.PageSize = _textControl.PageSize
        sname.CssFileName = Me._cssFileName
        sname.CssSaveMode = Me._cssSaveMode

        ' save the new file
        Dim saveDialog As New SaveFileDialog()
        saveDialog.Filter = TextLookup.a("ᓀᓘᓛᓍᒉᒭᓘᓌᓞᓖᓎᓗᓝᓥᒓᒗᓍᓘᓌᓥᒻᒽᒯᒉᒭᓘᓌᓞᓖᓎᓗᓝᓥᒓᒗᓛᓝᓏᓥᒽᓎᓡᓝᒉᓏᓒᓕᓎᓥᒓᒗᓝᓡᓝ")
        saveDialog.FilterIndex = 1
        saveDialog.InitialDirectory = AppState.sAppPath
        If saveDialog.ShowDialog() = Windows.Forms.DialogResult.OK And saveDialog.FileName.Length > 0 Then
            ' Same index-to-format mapping as OpenDocument; on cancel nothing is saved, SavedFile
            ' reports no file, and the fields stay unchanged.
            Select Case saveDialog.FilterIndex
                Case 1
                    _textControl.Save(saveDialog.FileName, TXTextControl.StreamType.RichTextFormat, sname)
                Case 2
                    _textControl.Save(saveDialog.FileName, TXTextControl.StreamType.HTMLFormat, sname)
                Case 3
                    _textControl.Save(saveDialog.FileName, TXTextControl.StreamType.InternalUnicodeFormat, sname)
            End Select
        End If
        ' check if a file has been saved
        If sname.SavedFile <> TextLookup.a("") Then
            Me._filePath = sname.SavedFile
            Me._streamType = sname.SavedStreamType
            Me._isModified = False
        End If
    End Sub

    ''' <summary>
    ''' Uses the Save overload without a file name, with RichTextFormat as the stream type; the file
    ''' and format actually written are read back from sname.
    ''' </summary>
    Public Sub SaveDocument()
        Dim sname As New TXTextControl.SaveSettings()
        sname.PageMargins = _textControl.PageMargins
        sname.PageSize = _textControl.PageSize
        sname.CssFileName = Me._cssFileName
        sname.CssSaveMode = Me._cssSaveMode

        _textControl.Save(TXTextControl.StreamType.RichTextFormat, sname)

        If sname.SavedFile <> TextLookup.a("") Then
            ' If the saved format differs from the recorded one, the control is cleared and
            ' reloaded from the written file so its contents match that format.
            If Me._streamType <> sname.SavedStreamType Then
                _textControl.ResetContents()
                _textControl.Load(sname.SavedFile, sname.SavedStreamType)
            End If
            Me._filePath = sname.SavedFile
            Me._streamType = sname.SavedStreamType
            Me._isModified = False
        End If
    End Sub

    ''' <summary>
    ''' Only passwords and permissions go into the settings; path, stream type and the modified flag
    ''' are left as they were.
    ''' </summary>
    Public Sub SaveProtectedDocument()
        Dim sname As New TXTextControl.SaveSettings()
        sname.UserPassword = Me._userPassword
        sname.MasterPassword = Me._masterPassword
        sname.DocumentAccessPermissions = Me._permissions
        ' The stream type passed to Save depends only on the format recorded by the last open or
        ' save.
        If Me.IsSpecialFormat Then
            _textControl.Save(CType(895, TXTextControl.StreamType), sname)
        Else
            _textControl.Save(CType(768, TXTextControl.StreamType), sname)
        End If

    End Sub

    ''' <summary>
    ''' Inserts a document at the selection instead of replacing the whole text, so the path and
    ''' stream type stay unchanged.
    ''' </summary>
    Public Sub LoadIntoSelection()
        ' information about the loaded file
        Dim loadSettings As New TXTextControl.LoadSettings()

        ' load a document into the selected text portion
        If Me.IsSpecialFormat Then
            _textControl.Selection.Load(CType(17, TXTextControl.StreamType), loadSettings)
        Else
            _textControl.Selection.Load(CType(127, TXTextControl.StreamType), loadSettings)
        End If

        ' check if a file has been loaded
        If loadSettings.LoadedFile <> TextLookup.a("") Then
            ' The document now differs from its file on disk, so it is marked modified.
            Me._isModified = True
        End If
    End Sub

End Class
