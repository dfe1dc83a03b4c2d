' Stand-in for the TX Text Control bars (TXTextControl.RulerBar, ButtonBar, StatusBar) and the
' find/replace dialog that TextControl.Find shows.
Namespace TXTextControl

    ''' <summary>A ruler in inches at the connected text control's zoom, across (Top) or down (Left).</summary>
    Public Class RulerBar
        Inherits Control

        Friend TextControl As TextControl
        Private m_Alignment As RulerBarAlignment

        Public Sub New()
            SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer, True)
        End Sub

        Public Property Alignment As RulerBarAlignment
            Get
                Return m_Alignment
            End Get
            Set(ByVal value As RulerBarAlignment)
                m_Alignment = value
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' Draws only tick marks and whole-inch numbers. The library's ruler also shows the
        ''' paragraph's indents and tab stops and lets the user drag them; this one cannot be used
        ''' to change the text.
        ''' </summary>
        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim vertical As Boolean = (m_Alignment = RulerBarAlignment.Left)
            Dim quarter As Single = e.Graphics.DpiX * If(TextControl Is Nothing, 100, TextControl.ZoomFactor) / 400.0F
            Dim depth As Integer = If(vertical, Width, Height)
            For i As Integer = 1 To CInt(If(vertical, Height, Width) / quarter)
                Dim p As Single = i * quarter
                Dim tick As Single = If(i Mod 4 = 0, depth / 2.0F, depth / 4.0F)
                If vertical Then
                    e.Graphics.DrawLine(Pens.Gray, depth - tick, p, depth, p)
                Else
                    e.Graphics.DrawLine(Pens.Gray, p, depth - tick, p, depth)
                End If
                If i Mod 4 = 0 Then e.Graphics.DrawString((i \ 4).ToString(), Font, Brushes.Black, If(vertical, 1, p + 1), If(vertical, p + 1, 1))
            Next
        End Sub
    End Class

    ''' <summary>Bold, italic and underline buttons for the selection of the connected text control.</summary>
    Public Class ButtonBar
        Inherits Control

        Friend TextControl As TextControl

        ''' <summary>
        ''' Only bold, italic and underline toggle buttons are made. The library's button bar also
        ''' offers font name and size boxes and paragraph alignment.
        ''' </summary>
        Public Sub New()
            Dim x As Integer = 2
            For Each style As FontStyle In New FontStyle() {FontStyle.Bold, FontStyle.Italic, FontStyle.Underline}
                Dim b As New Button()
                b.Text = style.ToString().Substring(0, 1)
                b.Font = New Font(SystemFonts.DefaultFont, style)
                b.Tag = style
                b.SetBounds(x, 2, 24, 24)
                AddHandler b.Click, AddressOf StyleClick
                Controls.Add(b)
                x += 26
            Next
        End Sub

        Private Sub StyleClick(ByVal sender As Object, ByVal e As EventArgs)
            If TextControl Is Nothing Then Exit Sub
            Dim f As Font = If(TextControl.SelectionFont, TextControl.Font)
            TextControl.SelectionFont = New Font(f, f.Style Xor CType(CType(sender, Button).Tag, FontStyle))
            TextControl.NoteChange()
            TextControl.Focus()
        End Sub
    End Class

    ''' <summary>The program declares a status bar but places none.</summary>
    Public Class StatusBar
        Inherits Control
    End Class

    ''' <summary>Modeless find (and replace) dialog; Find Next wraps to the top once.</summary>
    Friend Class SearchDialog
        Inherits Form

        Friend ReadOnly FindBox As New TextBox()
        Friend ReadOnly ReplaceBox As New TextBox()
        Private ReadOnly m_tx As TextControl

        Friend Sub New(ByVal tx As TextControl, ByVal withReplace As Boolean)
            m_tx = tx
            Text = If(withReplace, "Replace", "Find")
            FormBorderStyle = FormBorderStyle.FixedToolWindow
            ShowInTaskbar = False
            StartPosition = FormStartPosition.CenterParent
            ClientSize = New Size(330, If(withReplace, 68, 38))
            FindBox.SetBounds(8, 8, 210, 22)
            Controls.Add(FindBox)
            AddButton("Find Next", 8, AddressOf FindNext)
            AcceptButton = CType(Controls(1), Button)
            If withReplace Then
                ReplaceBox.SetBounds(8, 38, 210, 22)
                Controls.Add(ReplaceBox)
                AddButton("Replace", 38, AddressOf ReplaceNext)
            End If
        End Sub

        Private Sub AddButton(ByVal caption As String, ByVal top As Integer, ByVal handler As EventHandler)
            Dim b As New Button()
            b.Text = caption
            b.SetBounds(226, top - 1, 96, 24)
            AddHandler b.Click, handler
            Controls.Add(b)
        End Sub

        Private Sub FindNext(ByVal sender As Object, ByVal e As EventArgs)
            If m_tx.Find(FindBox.Text, m_tx.SelectionStart + m_tx.SelectionLength, FindOptions.None) < 0 AndAlso _
               m_tx.Find(FindBox.Text, 0, FindOptions.None) < 0 Then
                MessageBox.Show(Me, "'" & FindBox.Text & "' was not found.", Text)
            End If
        End Sub

        ''' <summary>Replaces the selection when it is the search text, then finds the next one.</summary>
        Private Sub ReplaceNext(ByVal sender As Object, ByVal e As EventArgs)
            If String.Compare(m_tx.SelectedText, FindBox.Text, True) = 0 AndAlso FindBox.Text <> "" Then m_tx.SelectedText = ReplaceBox.Text
            FindNext(sender, e)
        End Sub
    End Class

End Namespace
