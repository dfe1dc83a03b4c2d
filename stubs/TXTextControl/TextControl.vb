' Stand-in for the TX Text Control word processor (TXTextControl.TextControl) that the Families
' program edits its case text in. It is a RichTextBox that holds, edits, finds, prints, loads and
' saves the document (RTF, plain text, HTML; Word and the control's own formats are written as
' RTF and read as RTF or plain text). Undo and redo keep whole-document snapshots. Tables, images,
' text frames, headers and footers, hyperlinks and targets are kept beside the text (Objects.vb).
Imports System.Drawing.Printing
Imports System.IO
Imports System.Net
Imports System.Reflection
Imports System.Text.RegularExpressions

Namespace TXTextControl

    Public Class TextControl
        Inherits RichTextBox

        ''' <summary>Raised whenever the text or its formatting changes.</summary>
        Public Event Changed As EventHandler

        Private Shared ReadOnly KnownFormats As StreamType() = {StreamType.MSWord, StreamType.RichTextFormat, StreamType.PlainText, StreamType.HTMLFormat, StreamType.InternalUnicodeFormat, StreamType.InternalFormat}
        Private Shared ReadOnly KnownFilters As String() = {"Word Document|*.doc", "RTF Document|*.rtf", "Text file|*.txt", "HTML Document|*.htm;*.html", "Text Control Document|*.tx", "Text Control Document (ANSI)|*.tx"}

        Private m_Selection As Selection
        Private m_PageMargins As New PageMargins(100, 100, 100, 100)
        Private m_PageSize As New Size(850, 1100)
        Private m_ZoomFactor As Integer = 100
        Private m_ViewMode As ViewMode
        Private m_EditMode As EditMode
        Private ReadOnly m_RulerBars As New List(Of RulerBar)
        Private m_Search As SearchDialog
        Private m_Tables As TableCollection
        Private m_Images As ImageCollection
        Private m_TextFrames As TextFrameCollection
        Private m_HeadersAndFooters As HeaderFooterCollection
        Private m_HypertextLinks As HypertextLinkCollection
        Private m_DocumentTargets As DocumentTargetCollection
        ' A document state: its RTF, its text and the caret.
        Private m_Undo, m_Redo As Stack(Of Tuple(Of String, String, Integer))
        Private m_Last As Tuple(Of String, String, Integer) = Tuple.Create("", "", 0)
        Private m_Restoring As Boolean
        ''' <summary>While True, changes make no undo steps of their own (see NoteChange).</summary>
        Friend InBatch As Boolean

        Public Sub New()
            MyBase.New()
            m_Selection = New Selection(Me)
            m_Tables = New TableCollection(Me)
            m_Images = New ImageCollection(Me)
            m_TextFrames = New TextFrameCollection(Me)
            m_HeadersAndFooters = New HeaderFooterCollection(Me)
            m_HypertextLinks = New HypertextLinkCollection(Me)
            m_DocumentTargets = New DocumentTargetCollection(Me)
            m_Undo = New Stack(Of Tuple(Of String, String, Integer))
            m_Redo = New Stack(Of Tuple(Of String, String, Integer))
            HideSelection = False
        End Sub

#Region "Document state"

        Public ReadOnly Property Selection As Selection
            Get
                Return m_Selection
            End Get
        End Property

        Public ReadOnly Property Tables As TableCollection
            Get
                Return m_Tables
            End Get
        End Property

        Public ReadOnly Property Images As ImageCollection
            Get
                Return m_Images
            End Get
        End Property

        Public ReadOnly Property TextFrames As TextFrameCollection
            Get
                Return m_TextFrames
            End Get
        End Property

        Public ReadOnly Property HeadersAndFooters As HeaderFooterCollection
            Get
                Return m_HeadersAndFooters
            End Get
        End Property

        Public ReadOnly Property HypertextLinks As HypertextLinkCollection
            Get
                Return m_HypertextLinks
            End Get
        End Property

        Public ReadOnly Property DocumentTargets As DocumentTargetCollection
            Get
                Return m_DocumentTargets
            End Get
        End Property

        Public Property TextFrameMarkerLines As Boolean

        Public ReadOnly Property TextChars As TextCharCollection
            Get
                Return New TextCharCollection(Me)
            End Get
        End Property

        ''' <summary>The default background of text: the page colour.</summary>
        Public ReadOnly Property TextBackColor As Color
            Get
                Return BackColor
            End Get
        End Property

        ''' <summary>
        ''' Mono's RichTextBox keeps one selection back colour and draws none, while its document
        ''' draws the back colour of a range formatted with one; so the selected range is formatted
        ''' there too (the .NET control has no such document and draws the colour itself).
        ''' </summary>
        Public Shadows Property SelectionBackColor As Color
            Get
                Return MyBase.SelectionBackColor
            End Get
            Set(ByVal value As Color)
                MyBase.SelectionBackColor = value
                Dim flags As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance
                Dim document As FieldInfo = GetType(TextBoxBase).GetField("document", flags)
                If document Is Nothing Then Exit Property
                Dim doc As Object = document.GetValue(Me)
                Dim first() As Object = {SelectionStart, Nothing, Nothing, 0}
                Dim last() As Object = {SelectionStart + SelectionLength, Nothing, Nothing, 0}
                doc.GetType().GetMethod("CharIndexToLineTag", flags).Invoke(doc, first)
                doc.GetType().GetMethod("CharIndexToLineTag", flags).Invoke(doc, last)
                Dim backOnly As Object = [Enum].Parse(doc.GetType().Assembly.GetType("System.Windows.Forms.FormatSpecified"), "BackColor")
                doc.GetType().GetMethod("FormatText", flags).Invoke(doc, New Object() {first(1), CInt(first(3)) + 1, last(1), CInt(last(3)) + 1, Nothing, Color.Empty, value, backOnly})
                Invalidate()
            End Set
        End Property

        ''' <summary>Setting the text replaces the whole document, kept objects included.</summary>
        Public Overrides Property Text As String
            Get
                Return MyBase.Text
            End Get
            Set(ByVal value As String)
                MyBase.Text = value
                ForgetObjects()
            End Set
        End Property

        Public Property InputPosition As InputPosition
            Get
                Dim pos As Integer = SelectionStart
                Dim line As Integer = GetLineFromCharIndex(pos)
                ' In this stub the page is always reported as 1, and the line is counted from the
                ' start of the whole document. TX Text Control reports the page the caret is
                ' actually on.
                Return New InputPosition(pos, line + 1, pos - GetFirstCharIndexFromLine(line), 1)
            End Get
            Set(ByVal value As InputPosition)
                Dim pos As Integer = value.TextPosition
                If pos < 0 Then
                    Dim lastLine As Integer = GetLineFromCharIndex(TextLength)
                    Dim line As Integer = Math.Max(0, Math.Min(value.Line - 1, lastLine))
                    Dim lineEnd As Integer = If(line < lastLine, GetFirstCharIndexFromLine(line + 1) - 1, TextLength)
                    pos = Math.Min(GetFirstCharIndexFromLine(line) + Math.Max(value.Column, 0), lineEnd)
                End If
                [Select](Math.Max(0, Math.Min(pos, TextLength)), 0)
            End Set
        End Property

        Public Property PageMargins As PageMargins
            Get
                Return m_PageMargins
            End Get
            Set(ByVal value As PageMargins)
                m_PageMargins = value
                ApplyLayout()
            End Set
        End Property

        ''' <summary>The page size in hundredths of an inch.</summary>
        Public Property PageSize As Size
            Get
                Return m_PageSize
            End Get
            Set(ByVal value As Size)
                m_PageSize = value
                ApplyLayout()
            End Set
        End Property

        ''' <summary>Zoom in percent.</summary>
        Public Shadows Property ZoomFactor As Integer
            Get
                Return m_ZoomFactor
            End Get
            Set(ByVal value As Integer)
                m_ZoomFactor = Math.Max(10, Math.Min(value, 400))
                MyBase.ZoomFactor = m_ZoomFactor / 100.0F
                ApplyLayout()
            End Set
        End Property

        ''' <summary>Page view and print layout wrap the text at the page width; the others at the window.</summary>
        Public Property ViewMode As ViewMode
            Get
                Return m_ViewMode
            End Get
            Set(ByVal value As ViewMode)
                m_ViewMode = value
                ApplyLayout()
            End Set
        End Property

        Public Property EditMode As EditMode
            Get
                Return m_EditMode
            End Get
            Set(ByVal value As EditMode)
                m_EditMode = value
                [ReadOnly] = (value = EditMode.ReadAndSelect)
            End Set
        End Property

        ''' <summary>Each ruler set is kept, so the top and the left ruler both follow the zoom.</summary>
        Public WriteOnly Property RulerBar As RulerBar
            Set(ByVal value As RulerBar)
                If value Is Nothing Then Exit Property
                m_RulerBars.Add(value)
                value.TextControl = Me
            End Set
        End Property

        Public WriteOnly Property ButtonBar As ButtonBar
            Set(ByVal value As ButtonBar)
                If value IsNot Nothing Then value.TextControl = Me
            End Set
        End Property

        Private Sub ApplyLayout()
            If m_ViewMode = ViewMode.PageView Then
                RightMargin = Math.Max(0, (m_PageSize.Width - m_PageMargins.Left - m_PageMargins.Right) * 96 \ 100 * m_ZoomFactor \ 100)
            Else
                RightMargin = 0
            End If
            m_RulerBars.ForEach(Sub(r) r.Invalidate())
        End Sub

        ''' <summary>Empties the document and drops every kept object and the undo history.</summary>
        Public Sub ResetContents()
            m_Restoring = True
            MyBase.Text = ""
            m_Restoring = False
            ForgetObjects()
            ForgetHistory()
        End Sub

        Private Sub ForgetObjects()
            If m_Tables Is Nothing Then Exit Sub
            m_Tables.Clear()
            m_Images.Clear()
            m_TextFrames.Clear()
            m_HeadersAndFooters.Clear()
            m_HypertextLinks.Clear()
            m_DocumentTargets.Clear()
        End Sub

#End Region

#Region "Edit: clipboard, undo, find"

        Public ReadOnly Property CanCopy As Boolean
            Get
                Return SelectionLength > 0
            End Get
        End Property

        Public Shadows ReadOnly Property CanPaste As Boolean
            Get
                Return Not [ReadOnly] AndAlso (Clipboard.ContainsText() OrElse Clipboard.ContainsData(DataFormats.Rtf))
            End Get
        End Property

        Public Shadows ReadOnly Property CanUndo As Boolean
            Get
                Return m_Undo.Count > 0
            End Get
        End Property

        Public Shadows ReadOnly Property CanRedo As Boolean
            Get
                Return m_Redo.Count > 0
            End Get
        End Property

        Public Shadows Sub Undo()
            If CanUndo Then Restore(m_Undo, m_Redo)
        End Sub

        Public Shadows Sub Redo()
            If CanRedo Then Restore(m_Redo, m_Undo)
        End Sub

        Private Function Snapshot() As Tuple(Of String, String, Integer)
            Return Tuple.Create(If(TextLength = 0, "", Rtf), Text, SelectionStart)
        End Function

        Private Sub Restore(ByVal source As Stack(Of Tuple(Of String, String, Integer)), ByVal target As Stack(Of Tuple(Of String, String, Integer)))
            target.Push(m_Last)
            m_Last = source.Pop()
            m_Restoring = True
            SetRtf(m_Last.Item1, False)
            ' Where the RTF does not give the text back, the text wins over the formatting.
            If Text.Replace(vbCr, "") <> m_Last.Item2.Replace(vbCr, "") Then MyBase.Text = m_Last.Item2
            m_Restoring = False
            [Select](Math.Min(m_Last.Item3, TextLength), 0)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        ''' <summary>
        ''' Puts RTF into the document or the selection. The last paragraph mark is dropped, since
        ''' the document's end stands for it (else each load would add an empty paragraph).
        ''' </summary>
        Private Sub SetRtf(ByVal data As String, ByVal intoSelection As Boolean)
            data = Regex.Replace(data, "\\par\s*}\s*$", "}")
            If intoSelection Then
                SelectedRtf = data
            ElseIf data = "" Then
                MyBase.Text = ""
            Else
                Rtf = data
            End If
        End Sub

        Private Sub ForgetHistory()
            m_Undo.Clear()
            m_Redo.Clear()
            m_Last = Snapshot()
        End Sub

        ''' <summary>Records an undo step when the document differs from the last one, and raises Changed.</summary>
        Friend Sub NoteChange()
            If m_Undo Is Nothing OrElse m_Restoring OrElse InBatch Then Exit Sub
            Dim now As Tuple(Of String, String, Integer) = Snapshot()
            If now.Item1 <> m_Last.Item1 OrElse now.Item2 <> m_Last.Item2 Then
                m_Undo.Push(m_Last)
                m_Redo.Clear()
                m_Last = now
            End If
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            MyBase.OnTextChanged(e)
            NoteChange()
        End Sub

        ''' <summary>Pastes the clipboard's RTF, or else its text.</summary>
        Public Shadows Sub Paste()
            If [ReadOnly] Then Exit Sub
            If Clipboard.ContainsData(DataFormats.Rtf) Then
                SetRtf(CStr(Clipboard.GetData(DataFormats.Rtf)), True)
            ElseIf Clipboard.ContainsText() Then
                SelectedText = Clipboard.GetText()
            End If
        End Sub

        ''' <summary>Ctrl+Z, Ctrl+Y and Ctrl+V undo, redo and paste unless a menu shortcut takes them first.</summary>
        Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
            If MyBase.ProcessCmdKey(msg, keyData) Then
                Return True
            ElseIf keyData = (Keys.Control Or Keys.Z) Then
                Undo()
                Return True
            ElseIf keyData = (Keys.Control Or Keys.Y) Then
                Redo()
                Return True
            ElseIf keyData = (Keys.Control Or Keys.V) Then
                Paste()
                Return True
            End If
            Return False
        End Function

        ''' <summary>Selects the next match at or after start (case is ignored); returns its position or -1.</summary>
        Public Overloads Function Find(ByVal text As String, ByVal start As Integer, ByVal options As FindOptions) As Integer
            ' The options argument is never read, so this stub cannot search backwards, match case
            ' or match whole words, and it always searches forward from start. TX Text Control
            ' applies the FindOptions flags to the search.
            If String.IsNullOrEmpty(text) OrElse start < 0 OrElse start > TextLength Then Return -1
            Dim pos As Integer = Me.Text.IndexOf(text, start, StringComparison.CurrentCultureIgnoreCase)
            If pos >= 0 Then
                [Select](pos, text.Length)
                ScrollToCaret()
            End If
            Return pos
        End Function

        ''' <summary>Shows the find dialog.</summary>
        Public Overloads Sub Find()
            ShowSearch(False)
        End Sub

        ''' <summary>Shows the find dialog with a replace field.</summary>
        Public Sub Replace()
            ShowSearch(True)
        End Sub

        Private Sub ShowSearch(ByVal withReplace As Boolean)
            If m_Search IsNot Nothing Then m_Search.Close()
            m_Search = New SearchDialog(Me, withReplace)
            m_Search.FindBox.Text = SelectedText
            m_Search.Show(FindForm())
        End Sub

#End Region

#Region "Load and save"

        Public Sub Load(ByVal fileName As String, ByVal format As StreamType)
            Load(fileName, format, New LoadSettings())
        End Sub

        Public Sub Load(ByVal fileName As String, ByVal format As StreamType, ByVal settings As LoadSettings)
            ReadDocument(fileName, format, False)
            FillLoadSettings(settings, fileName, format)
        End Sub

        ''' <summary>Asks for the file in an open dialog offering the given formats.</summary>
        Public Sub Load(ByVal formats As StreamType, ByVal settings As LoadSettings)
            LoadWithDialog(formats, settings, False)
        End Sub

        Friend Sub LoadWithDialog(ByVal formats As StreamType, ByVal settings As LoadSettings, ByVal intoSelection As Boolean)
            Dim type As StreamType
            Using dlg As New OpenFileDialog()
                Dim fileName As String = ChooseFile(dlg, formats, type)
                If fileName = "" Then Exit Sub
                ReadDocument(fileName, type, intoSelection)
                FillLoadSettings(settings, fileName, type)
            End Using
        End Sub

        Public Sub Save(ByVal fileName As String, ByVal format As StreamType, ByVal settings As SaveSettings)
            If format = StreamType.PlainText Then
                File.WriteAllText(fileName, Regex.Replace(Text, "\r?\n", vbCrLf))
            ElseIf format = StreamType.HTMLFormat Then
                ' Only the plain text is written, escaped inside a pre block, so all formatting is
                ' lost. TX Text Control writes the document's formatting as HTML.
                File.WriteAllText(fileName, "<html><body><pre>" & WebUtility.HtmlEncode(Text) & "</pre></body></html>")
            Else
                File.WriteAllText(fileName, Rtf)
            End If
            ' Of the settings, only SavedFile and SavedStreamType are used here. The CSS file, CSS
            ' save mode, passwords, access permissions, page margins and page size are ignored. TX
            ' Text Control applies them to the saved document where the format supports them.
            settings.SavedFile = fileName
            settings.SavedStreamType = format
        End Sub

        ''' <summary>Asks for the file in a save dialog offering the given formats.</summary>
        Public Sub Save(ByVal formats As StreamType, ByVal settings As SaveSettings)
            Dim type As StreamType
            Using dlg As New SaveFileDialog()
                Dim fileName As String = ChooseFile(dlg, formats, type)
                If fileName <> "" Then Save(fileName, type, settings)
            End Using
        End Sub

        ''' <summary>
        ''' One format offers every format with that one preselected; a set of formats offers those.
        ''' Returns the chosen file name and its format, or "" when cancelled.
        ''' </summary>
        Private Function ChooseFile(ByVal dlg As FileDialog, ByVal formats As StreamType, ByRef type As StreamType) As String
            Dim offered As New List(Of StreamType)
            Dim filters As New List(Of String)
            Dim onlyOne As Boolean = Array.IndexOf(KnownFormats, formats) >= 0
            For i As Integer = 0 To KnownFormats.Length - 1
                If onlyOne OrElse (formats And KnownFormats(i)) <> 0 Then
                    offered.Add(KnownFormats(i))
                    filters.Add(KnownFilters(i))
                End If
            Next
            If offered.Count = 0 Then Return ""
            dlg.Filter = String.Join("|", filters)
            dlg.FilterIndex = Math.Max(offered.IndexOf(formats), 0) + 1
            If dlg.ShowDialog(FindForm()) <> DialogResult.OK OrElse dlg.FileName = "" Then Return ""
            type = offered(dlg.FilterIndex - 1)
            Return dlg.FileName
        End Function

        ''' <summary>
        ''' Reads a file into the document (a new document: no undo history, no Changed event) or
        ''' into the selection. RTF content is read as RTF.
        ''' </summary>
        Friend Sub ReadDocument(ByVal fileName As String, ByVal format As StreamType, ByVal intoSelection As Boolean)
            Dim data As String = File.ReadAllText(fileName)
            Dim isRtf As Boolean = format <> StreamType.PlainText AndAlso data.TrimStart().StartsWith("{\rtf")
            If format = StreamType.HTMLFormat Then
                data = WebUtility.HtmlDecode(Regex.Replace(Regex.Replace(data, "<br\s*/?>|</p>", vbLf, RegexOptions.IgnoreCase), "<[^>]*>", ""))
            End If
            If intoSelection Then
                If isRtf Then SetRtf(data, True) Else SelectedText = data
            Else
                ResetContents()
                m_Restoring = True
                If isRtf Then SetRtf(data, False) Else MyBase.Text = data
                m_Restoring = False
                ForgetHistory()
                [Select](0, 0)
            End If
        End Sub

        Private Sub FillLoadSettings(ByVal settings As LoadSettings, ByVal fileName As String, ByVal format As StreamType)
            settings.LoadedFile = fileName
            settings.LoadedStreamType = format
            ' This stub reports the control's current margins and page size, not values read from
            ' the file, and loading never changes the page layout. TX Text Control fills these
            ' from the loaded document.
            settings.PageMargins = m_PageMargins
            settings.PageSize = m_PageSize
        End Sub

#End Region

#Region "Print"

        Public Sub Print(ByVal documentName As String)
            Using dlg As New PrintDialog()
                dlg.Document = CreatePrintDocument(documentName)
                If dlg.ShowDialog(FindForm()) = DialogResult.OK Then dlg.Document.Print()
            End Using
        End Sub

        Public Sub PrintPreview(ByVal documentName As String)
            Using dlg As New PrintPreviewDialog()
                dlg.Document = CreatePrintDocument(documentName)
                dlg.ShowDialog(FindForm())
            End Using
        End Sub

        ''' <summary>Prints the text page by page within the page size and margins.</summary>
        Private Function CreatePrintDocument(ByVal documentName As String) As PrintDocument
            Dim doc As New PrintDocument()
            Dim rest As String = ""
            doc.DocumentName = documentName
            AddHandler doc.BeginPrint, Sub(s, e) rest = Text
            AddHandler doc.QueryPageSettings, _
                Sub(s, e)
                    e.PageSettings.PaperSize = New PaperSize(documentName, m_PageSize.Width, m_PageSize.Height)
                    e.PageSettings.Margins = New Margins(m_PageMargins.Left, m_PageMargins.Right, m_PageMargins.Top, m_PageMargins.Bottom)
                End Sub
            AddHandler doc.PrintPage, _
                Sub(s, e)
                    ' Mono's print surface places text in points whatever the page unit, so a printed
                    ' page is laid out in points (hundredths of an inch times 0.72); a preview is not.
                    Dim scale As Single = If(doc.PrintController.IsPreview, 1.0F, 0.72F)
                    If scale <> 1.0F Then e.Graphics.PageUnit = GraphicsUnit.Point
                    Dim bounds As New RectangleF(e.MarginBounds.X * scale, e.MarginBounds.Y * scale, e.MarginBounds.Width * scale, e.MarginBounds.Height * scale)
                    ' Printing covers only the plain text, drawn in the control's font in black,
                    ' with a form feed taken as a page break. Character formatting, tables,
                    ' images, text frames, headers and footers are not printed, unlike TX Text
                    ' Control, which prints the formatted document.
                    Dim page As String = rest.Split(ControlChars.FormFeed)(0)
                    Dim chars, lines As Integer
                    e.Graphics.MeasureString(page, Font, bounds.Size, StringFormat.GenericTypographic, chars, lines)
                    e.Graphics.DrawString(page.Substring(0, chars), Font, Brushes.Black, bounds, StringFormat.GenericTypographic)
                    ' A form feed is a page break: the next page starts after it.
                    If chars = page.Length AndAlso chars < rest.Length Then chars += 1
                    rest = rest.Substring(chars)
                    e.HasMorePages = chars > 0 AndAlso rest.Length > 0
                End Sub
            Return doc
        End Function

#End Region

#Region "Dialogs"

        Public Sub FontDialog()
            Using dlg As New System.Windows.Forms.FontDialog()
                dlg.ShowColor = True
                dlg.Font = If(SelectionFont, Font)
                dlg.Color = SelectionColor
                If dlg.ShowDialog(FindForm()) = DialogResult.OK Then
                    SelectionFont = dlg.Font
                    SelectionColor = dlg.Color
                    NoteChange()
                End If
            End Using
        End Sub

        Public Sub ParagraphFormatDialog()
            ShowProperties("Paragraph", New ParagraphFormat(Me))
        End Sub

        Public Sub TabDialog()
            ShowProperties("Tabs", New ParagraphFormat(Me))
        End Sub

        Public Sub ListFormatDialog()
            ShowProperties("Bullets and Numbering", Selection.ListFormat)
        End Sub

        Public Sub FormattingStylesDialog()
            ShowProperties("Styles", Selection)
        End Sub

        Public Sub ImageAttributesDialog()
            ShowProperties("Image", Images.GetItem())
        End Sub

        Public Sub TableFormatDialog()
            ShowProperties("Table", Tables.GetItem())
        End Sub

        Public Sub TextFrameAttributesDialog()
            ShowProperties("Text Frame", TextFrames.GetItem())
        End Sub

        ''' <summary>Edits the object's properties in a property grid; changes apply at once.</summary>
        Private Sub ShowProperties(ByVal title As String, ByVal target As Object)
            If target Is Nothing Then Exit Sub
            Using dlg As New Form(), grid As New PropertyGrid(), ok As New Button()
                dlg.Text = title
                dlg.ClientSize = New Size(360, 320)
                dlg.StartPosition = FormStartPosition.CenterParent
                grid.Dock = DockStyle.Fill
                grid.SelectedObject = target
                ok.Text = "OK"
                ok.Dock = DockStyle.Bottom
                ok.DialogResult = DialogResult.OK
                dlg.Controls.Add(grid)
                dlg.Controls.Add(ok)
                dlg.AcceptButton = ok
                dlg.ShowDialog(FindForm())
            End Using
            NoteChange()
        End Sub

#End Region

    End Class

    ''' <summary>The current selection of a TextControl.</summary>
    Public Class Selection
        Private ReadOnly m_tx As TextControl

        Friend Sub New(ByVal tx As TextControl)
            m_tx = tx
        End Sub

        Public Property Start As Integer
            Get
                Return m_tx.SelectionStart
            End Get
            Set(ByVal value As Integer)
                m_tx.SelectionStart = value
            End Set
        End Property

        Public Property Length As Integer
            Get
                Return m_tx.SelectionLength
            End Get
            Set(ByVal value As Integer)
                m_tx.SelectionLength = value
            End Set
        End Property

        Public Property Text As String
            Get
                Return m_tx.SelectedText
            End Get
            Set(ByVal value As String)
                m_tx.SelectedText = value
            End Set
        End Property

        Public Property Bold As Boolean
            Get
                Return m_tx.SelectionFont IsNot Nothing AndAlso m_tx.SelectionFont.Bold
            End Get
            Set(ByVal value As Boolean)
                Dim f As Font = If(m_tx.SelectionFont, m_tx.Font)
                m_tx.SelectionFont = New Font(f, If(value, f.Style Or FontStyle.Bold, f.Style And Not FontStyle.Bold))
                m_tx.NoteChange()
            End Set
        End Property

        Public Property ForeColor As Color
            Get
                Return m_tx.SelectionColor
            End Get
            Set(ByVal value As Color)
                m_tx.SelectionColor = value
                m_tx.NoteChange()
            End Set
        End Property

        Public Property TextBackColor As Color
            Get
                Return m_tx.SelectionBackColor
            End Get
            Set(ByVal value As Color)
                m_tx.SelectionBackColor = value
                m_tx.NoteChange()
            End Set
        End Property

        Public ReadOnly Property ListFormat As ListFormat
            Get
                Return New ListFormat(m_tx)
            End Get
        End Property

        ''' <summary>Asks for a file and inserts it at the selection.</summary>
        Public Sub Load(ByVal formats As StreamType, ByVal settings As LoadSettings)
            m_tx.LoadWithDialog(formats, settings, True)
        End Sub
    End Class

    ''' <summary>The paragraph format of the selection, for the paragraph and tab dialogs (indents in pixels).</summary>
    Friend Class ParagraphFormat
        Private ReadOnly m_tx As TextControl

        Friend Sub New(ByVal tx As TextControl)
            m_tx = tx
        End Sub

        Public Property Alignment As System.Windows.Forms.HorizontalAlignment
            Get
                Return m_tx.SelectionAlignment
            End Get
            Set(ByVal value As System.Windows.Forms.HorizontalAlignment)
                m_tx.SelectionAlignment = value
            End Set
        End Property

        Public Property LeftIndent As Integer
            Get
                Return m_tx.SelectionIndent
            End Get
            Set(ByVal value As Integer)
                m_tx.SelectionIndent = value
            End Set
        End Property

        Public Property RightIndent As Integer
            Get
                Return m_tx.SelectionRightIndent
            End Get
            Set(ByVal value As Integer)
                m_tx.SelectionRightIndent = value
            End Set
        End Property

        Public Property HangingIndent As Integer
            Get
                Return m_tx.SelectionHangingIndent
            End Get
            Set(ByVal value As Integer)
                m_tx.SelectionHangingIndent = value
            End Set
        End Property

        ''' <summary>Tab stops as a comma-separated list of pixel positions.</summary>
        Public Property TabPositions As String
            Get
                Return String.Join(", ", If(m_tx.SelectionTabs, New Integer() {}))
            End Get
            Set(ByVal value As String)
                m_tx.SelectionTabs = Array.ConvertAll(value.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries), Function(s) CInt(s.Trim()))
            End Set
        End Property
    End Class

    ''' <summary>The characters of the document, by 0-based text position.</summary>
    Public Class TextCharCollection
        Private ReadOnly m_Text As String

        Friend Sub New(ByVal tx As TextControl)
            m_Text = tx.Text
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_Text.Length
            End Get
        End Property

        Public ReadOnly Property Item(ByVal textPosition As Integer) As TextChar
            Get
                Return New TextChar(m_Text(textPosition))
            End Get
        End Property
    End Class

    Public Class TextChar
        Private ReadOnly m_Char As Char

        Friend Sub New(ByVal c As Char)
            m_Char = c
        End Sub

        Public ReadOnly Property [Char] As Char
            Get
                Return m_Char
            End Get
        End Property
    End Class

End Namespace
