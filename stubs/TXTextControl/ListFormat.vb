' Stand-in for the TX Text Control list format (TXTextControl.ListFormat) of the selection. The
' RichTextBox has no numbered lists, so a list is written into the text: each paragraph of the
' selection starts with (level - 1) tabs, its bullet or number, and a tab ("1.", "a.", "IV.", a dot).
' The format is read back from the first paragraph of the selection. Indents are in twips.
Imports System.Text.RegularExpressions

Namespace TXTextControl

    Public Class ListFormat
        ' A middle dot, which survives every format the control writes.
        Private Shared ReadOnly Bullet As String = ChrW(&HB7)
        Private Shared ReadOnly ListText As New Regex("^(\t*)(" & Bullet & "|[0-9]+\.|[A-Za-z]{1,8}\.)\t")

        Private Const TwipsPerPixel As Integer = 15
        Private ReadOnly m_tx As TextControl

        Friend Sub New(ByVal tx As TextControl)
            m_tx = tx
        End Sub

        Public Property Type As ListType
            Get
                Dim m As Match = ListText.Match(FirstParagraph())
                If Not m.Success Then Return ListType.None
                Return If(m.Groups(2).Value = Bullet, ListType.Bulleted, ListType.Numbered)
            End Get
            Set(ByVal value As ListType)
                Dim level As Integer = Me.Level
                Rewrite(Function(m As Match, n As Integer) If(value = ListType.None, "", Tabs(level) & If(value = ListType.Bulleted, Bullet, Number(TXTextControl.NumberFormat.ArabicNumbers, n)) & vbTab))
                m_tx.SelectionHangingIndent = If(value = ListType.None, 0, 360 \ TwipsPerPixel)
            End Set
        End Property

        ''' <summary>Renumbers the selection's paragraphs 1, 2, 3 ... in the given format.</summary>
        Public WriteOnly Property NumberFormat As NumberFormat
            Set(ByVal value As NumberFormat)
                Rewrite(Function(m As Match, n As Integer) m.Groups(1).Value & Number(value, n) & vbTab)
            End Set
        End Property

        ''' <summary>1 to 10; a paragraph that is no list item is at level 1.</summary>
        Public Property Level As Integer
            Get
                Dim m As Match = ListText.Match(FirstParagraph())
                Return If(m.Success, m.Groups(1).Length + 1, 1)
            End Get
            Set(ByVal value As Integer)
                Dim tabsText As String = Tabs(Math.Max(1, Math.Min(value, 10)))
                Rewrite(Function(m As Match, n As Integer) If(m.Success, tabsText & m.Groups(2).Value & vbTab, ""))
            End Set
        End Property

        Public Property LeftIndent As Integer
            Get
                Return m_tx.SelectionIndent * TwipsPerPixel
            End Get
            Set(ByVal value As Integer)
                m_tx.SelectionIndent = Math.Max(0, value \ TwipsPerPixel)
                m_tx.NoteChange()
            End Set
        End Property

        Public ReadOnly Property HangingIndent As Integer
            Get
                Return m_tx.SelectionHangingIndent * TwipsPerPixel
            End Get
        End Property

        Private Shared Function Tabs(ByVal level As Integer) As String
            Return New String(ControlChars.Tab, level - 1)
        End Function

        Private Shared Function Number(ByVal format As NumberFormat, ByVal n As Integer) As String
            Select Case format
                Case TXTextControl.NumberFormat.Letters, TXTextControl.NumberFormat.CapitalLetters
                    Dim s As String = ""
                    Do
                        s = ChrW(AscW("a"c) + (n - 1) Mod 26) & s
                        n = (n - 1) \ 26
                    Loop While n > 0
                    Return If(format = TXTextControl.NumberFormat.Letters, s, s.ToUpper()) & "."
                Case TXTextControl.NumberFormat.RomanNumbers, TXTextControl.NumberFormat.SmallRomanNumbers
                    Dim values As Integer() = {1000, 900, 500, 400, 100, 90, 50, 40, 10, 9, 5, 4, 1}
                    Dim digits As String() = {"M", "CM", "D", "CD", "C", "XC", "L", "XL", "X", "IX", "V", "IV", "I"}
                    Dim s As String = ""
                    For i As Integer = 0 To values.Length - 1
                        While n >= values(i)
                            s &= digits(i)
                            n -= values(i)
                        End While
                    Next
                    Return If(format = TXTextControl.NumberFormat.RomanNumbers, s, s.ToLower()) & "."
                Case Else
                    Return n.ToString() & "."
            End Select
        End Function

        Private Function FirstParagraph() As String
            Dim text As String = m_tx.Text
            Dim start As Integer = ParagraphStart(text, m_tx.SelectionStart)
            Dim lineEnd As Integer = text.IndexOf(ControlChars.Lf, start)
            Return text.Substring(start, If(lineEnd < 0, text.Length, lineEnd) - start)
        End Function

        Private Shared Function ParagraphStart(ByVal text As String, ByVal pos As Integer) As Integer
            If pos <= 0 Then Return 0
            Return text.LastIndexOf(ControlChars.Lf, Math.Min(pos, text.Length) - 1) + 1
        End Function

        ''' <summary>
        ''' Replaces the list text of each paragraph in the selection by what makeText gives for its
        ''' old list text match and its 1-based number, keeping the rest of the paragraph and its
        ''' formatting, then selects the paragraphs. All of it is one undo step.
        ''' </summary>
        Private Sub Rewrite(ByVal makeText As Func(Of Match, Integer, String))
            Dim text As String = m_tx.Text
            Dim selStart As Integer = m_tx.SelectionStart
            Dim selEnd As Integer = selStart + m_tx.SelectionLength
            Dim first As Integer = ParagraphStart(text, selStart)
            Dim starts As New List(Of Integer)
            starts.Add(first)
            Dim nextBreak As Integer = text.IndexOf(ControlChars.Lf, first)
            While nextBreak >= 0 AndAlso nextBreak + 1 < selEnd
                starts.Add(nextBreak + 1)
                nextBreak = text.IndexOf(ControlChars.Lf, nextBreak + 1)
            End While
            Dim blockEnd As Integer = If(nextBreak < 0, text.Length, nextBreak)
            Dim lastEnd As Integer = blockEnd
            m_tx.InBatch = True
            For i As Integer = starts.Count - 1 To 0 Step -1
                Dim m As Match = ListText.Match(text.Substring(starts(i), blockEnd - starts(i)))
                Dim newText As String = makeText(m, i + 1)
                m_tx.Select(starts(i), m.Length)
                m_tx.SelectedText = newText
                blockEnd = starts(i) - 1
                lastEnd += newText.Length - m.Length
            Next
            m_tx.InBatch = False
            m_tx.Select(first, lastEnd - first)
            m_tx.NoteChange()
        End Sub
    End Class

End Namespace
