' Reads the program's data sets into shared AppState arrays, then builds result indexes and
' per-record link counts from them. It first loads numbered sections one at a time: each
' AppState.a call made with a section number is followed by reading the file at the second path,
' and the section number chooses which parser fills which array. If anything in that loop throws,
' it makes a single AppState.a call with -1 arguments and parses one combined file split on '%',
' where each part names its own section. It then fills aSFamilyResults and aSMiasmResults, sorts
' the arrays, counts link lines per family and per miasm id, and sorts the link arrays again with
' LineComparer. The file at the second path is deleted in the Finally block once the Try blocks
' have run.
#Region " Option Statements "

Option Explicit On
Option Strict On
Option Infer Off

#End Region

#Region " MainForm4 "

Partial Public Class MainForm4
    Inherits System.Windows.Forms.Form

#Region " Private Methods "

    ''' <summary>
    ''' Runs on every KeyDown in TextBox1, and each run rebuilds every AppState array named below
    ''' from scratch, replacing whatever an earlier key press loaded.
    ''' </summary>
    Private Sub LoadData() Handles TextBox1.KeyDown

        ' j is the record index inside a section and is reused by every later loop, including the
        ' counting loops, so its value after a loop is not kept.
        Dim j As Integer
        Dim br As System.IO.BinaryReader
        Dim sr As System.IO.FileStream
        ' i first holds the section number (1 to 7), is later set from each fallback part, and is
        ' then reused as the miasm index.
        Dim i As Integer
        ' ns.a receives the first read of each section and ns.b the second; only ns.b is parsed.
        Dim ns As AppState.ContentSnapshot
        ' LastPerson and PersonCount drive run-length counting over sorted link lines: LastPerson
        ' holds the key of the current run, with -1 meaning no run yet, and PersonCount the length
        ' of that run.
        Dim LastPerson As Integer, PersonCount As Integer

        Try

            Try

#Region " Load Data "

                ' If the first path does not exist, a message is shown and End stops the whole
                ' application, so nothing below runs.
                If (Not System.IO.File.Exists(AppState.sAppPath & TextLookup.a("ᒯᓊᓖᓒᓕᓒᓎᓜᒗᓎᓗᓌ"))) Then
                    MsgBox(TextLookup.a("ᒾᓗᓊᓋᓕᓎᒉᓝᓘᒉᓕᓘᓊᓍᒉᓎᓜᓜᓎᓗᓝᓒᓊᓕᒉᓏᓒᓕᓎᓜ"))
                    End
                End If

                i = 1

                Try

                    ' The loop goes on while AppState.a returns True for section i with last
                    ' argument 0. After each True result, the file at the second path is opened
                    ' and read in full.
                    Do While AppState.a(AppState.sAppPath & TextLookup.a("ᒯᓊᓖᓒᓕᓒᓎᓜᒗᓎᓗᓌ"), AppState.sAppPath & TextLookup.a("ᒸᓞᓝᓙᓞᓝᒗᓍᓎᓌ"), i, 0, 0)

                        sr = New System.IO.FileStream(AppState.sAppPath & TextLookup.a("ᒸᓞᓝᓙᓞᓝᒗᓍᓎᓌ"), System.IO.FileMode.Open)
                        ' Encoding.Default is the system ANSI code page, so each byte becomes one
                        ' character; a file written in another encoding would come out as
                        ' different characters.
                        br = New System.IO.BinaryReader(sr, System.Text.Encoding.Default)

                        ' ReadChars is given the stream length in bytes, which matches the
                        ' character count only for a one-byte-per-character encoding such as the
                        ' one chosen above.
                        ns.a = New String(br.ReadChars(CInt(br.BaseStream.Length())))

                        ' Both the reader and the stream are closed before the next AppState.a
                        ' call, which uses the same second path.
                        br.Close()
                        sr.Close()

                        ' A second call for the same section with last argument 1; only if it
                        ' returns True is the file read again, and that content is what the
                        ' parsers below use.
                        If AppState.a(AppState.sAppPath & TextLookup.a("ᒯᓊᓖᓒᓕᓒᓎᓜᒗᓎᓗᓌ"), AppState.sAppPath & TextLookup.a("ᒸᓞᓝᓙᓞᓝᒗᓍᓎᓌ"), i, 0, 1) Then

                            sr = New System.IO.FileStream(AppState.sAppPath & TextLookup.a("ᒸᓞᓝᓙᓞᓝᒗᓍᓎᓌ"), System.IO.FileMode.Open)
                            br = New System.IO.BinaryReader(sr, System.Text.Encoding.Default)

                            ns.b = New String(br.ReadChars(CInt(br.BaseStream.Length())))
                            br.Close()
                            sr.Close()

                        Else

                            ' When the second call returns False, ns.b takes TextLookup.a's result
                            ' instead and the parser for section i runs on that.
                            ns.b = TextLookup.a("")

                        End If

                        ' Sections map as 1 families, 2 words, 3 links, 4 miasms, 5 miasm words, 6
                        ' miasm links, 7 remedies. A section number above 7 matches no case and is
                        ' skipped, and the loop ends only when AppState.a returns False.
                        Select Case i

                            Case 1

                                Dim myEntity As String()
                                ' Records are separated by '#' and fields by ':'. String.Split
                                ' always returns at least one element, so even empty content
                                ' yields one record.
                                myEntity = ns.b.Split("#"c)

                                ' One slot is created per '#'-separated record. On empty content
                                ' that single record fails CInt on its blank first field, which
                                ' throws and sends control to the fallback Catch.
                                ReDim AppState.aSFamily(myEntity.GetUpperBound(0))
                                Dim k As Integer = -1

                                For j = 0 To myEntity.GetUpperBound(0)

                                    ' k advances with j on every record, so at the end of the loop
                                    ' it equals j's last value.
                                    k += 1

                                    AppState.aSFamily(k).a()
                                    ' A family record needs at least seven ':' fields. For
                                    ' example, "12:n0:n1:n2:m:Y:x" gives FamilyID 12, three names,
                                    ' Kingdom "m", flag "Y" and b "x"; fewer fields throw
                                    ' IndexOutOfRangeException.
                                    AppState.aSFamily(k).FamilyID = CInt(myEntity(j).Split(":"c)(0))
                                    AppState.aSFamily(k).FamilyName(0) = myEntity(j).Split(":"c)(1)
                                    AppState.aSFamily(k).FamilyName(1) = myEntity(j).Split(":"c)(2)
                                    AppState.aSFamily(k).FamilyName(2) = myEntity(j).Split(":"c)(3)
                                    AppState.aSFamily(k).Kingdom = myEntity(j).Split(":"c)(4)
                                    ' The third argument True makes the comparison
                                    ' case-insensitive, so both cases of the looked-up letter set
                                    ' Sankarans.
                                    If (String.Compare(myEntity(j).Split(":"c)(5), TextLookup.a("ᓢ"), True) = 0) Then
                                        AppState.aSFamily(k).Sankarans = True
                                    Else
                                        AppState.aSFamily(k).Sankarans = False
                                    End If
                                    AppState.aSFamily(k).b = myEntity(j).Split(":"c)(6)

                                Next

                                If (k < (j - 1)) Then
                                    ReDim Preserve AppState.aSFamily(k)
                                End If

                            Case 2

                                ' Every occurrence of the looked-up two-character sequence is
                                ' removed before splitting on '#'.
                                AppState.aSWord = ns.b.Replace(TextLookup.a("ᑶᑳ"), TextLookup.a("")).Split("#"c)
                                For j = 0 To AppState.aSWord.GetUpperBound(0)
                                    ' Only entries that end with the looked-up character are
                                    ' trimmed. Trim strips whitespace from both ends, not just
                                    ' that one character.
                                    If AppState.aSWord(j).EndsWith(TextLookup.a("ᒉ")) Then
                                        AppState.aSWord(j) = AppState.aSWord(j).Trim()
                                    End If
                                Next

                            Case 3
                                ' Link lines are kept as raw strings; their leading ':' field is
                                ' the family key used by the counting loop further down.
                                AppState.aSLink = ns.b.Replace(TextLookup.a("ᑶᑳ"), TextLookup.a("")).Split("#"c)

                            Case 4

                                Dim i2 As String()
                                i2 = ns.b.Split("#"c)

                                ReDim AppState.aSMiasm(i2.GetUpperBound(0))
                                For j = 0 To i2.GetUpperBound(0)
                                    ' A miasm record needs at least two ':' fields: the id and the
                                    ' name. The third field is optional, and when it is missing b
                                    ' keeps the default from ReDim.
                                    AppState.aSMiasm(j).a = CInt(i2(j).Split(":"c)(0))
                                    AppState.aSMiasm(j).MiasmName = i2(j).Split(":"c)(1)
                                    If (i2(j).Split(":"c).GetUpperBound(0) >= 2) Then
                                        AppState.aSMiasm(j).b = i2(j).Split(":"c)(2)
                                    End If
                                Next

                            Case 5

                                ' Miasm words and miasm links are stored as split, with no removal
                                ' of the sequence that sections 2 and 3 strip.
                                AppState.aSMWord = ns.b.Split("#"c)

                            Case 6

                                AppState.aSMLink = ns.b.Split("#"c)

                            Case 7

                                Dim i2 As String()
                                i2 = ns.b.Split("#"c)

                                ' A remedy record needs at least fifteen ':' fields, indexes 0 to
                                ' 14, or it throws. Fields 15 and 16 are optional.
                                ReDim AppState.aSRemedy(i2.GetUpperBound(0))

                                For j = 0 To i2.GetUpperBound(0)
                                    AppState.aSRemedy(j).RemedyID = CInt(i2(j).Split(":"c)(0))
                                    AppState.aSRemedy(j).Abbrev = i2(j).Split(":"c)(1)
                                    AppState.aSRemedy(j).b = i2(j).Split(":"c)(2)
                                    AppState.aSRemedy(j).c = i2(j).Split(":"c)(3)
                                    ' Each of fields 4 to 13 is converted only when IsNumeric
                                    ' accepts it, and otherwise becomes -1. For example, an empty
                                    ' field 5 makes FamilyTheme -1, because IsNumeric("") is
                                    ' False.
                                    If (IsNumeric(i2(j).Split(":"c)(4))) Then
                                        AppState.aSRemedy(j).Statetype = CInt(i2(j).Split(":"c)(4))
                                    Else
                                        AppState.aSRemedy(j).Statetype = -1
                                    End If
                                    If (IsNumeric(i2(j).Split(":"c)(5))) Then
                                        AppState.aSRemedy(j).FamilyTheme = CInt(i2(j).Split(":"c)(5))
                                    Else
                                        AppState.aSRemedy(j).FamilyTheme = -1
                                    End If
                                    If (IsNumeric(i2(j).Split(":"c)(6))) Then
                                        AppState.aSRemedy(j).d = CInt(i2(j).Split(":"c)(6))
                                    Else
                                        AppState.aSRemedy(j).d = -1
                                    End If
                                    If (IsNumeric(i2(j).Split(":"c)(7))) Then
                                        AppState.aSRemedy(j).e = CInt(i2(j).Split(":"c)(7))
                                    Else
                                        AppState.aSRemedy(j).e = -1
                                    End If
                                    If (IsNumeric(i2(j).Split(":"c)(8))) Then
                                        AppState.aSRemedy(j).f = CInt(i2(j).Split(":"c)(8))
                                    Else
                                        AppState.aSRemedy(j).f = -1
                                    End If
                                    If (IsNumeric(i2(j).Split(":"c)(9))) Then
                                        AppState.aSRemedy(j).g = CInt(i2(j).Split(":"c)(9))
                                    Else
                                        AppState.aSRemedy(j).g = -1
                                    End If
                                    If (IsNumeric(i2(j).Split(":"c)(10))) Then
                                        AppState.aSRemedy(j).h = CInt(i2(j).Split(":"c)(10))
                                    Else
                                        AppState.aSRemedy(j).h = -1
                                    End If
                                    If (IsNumeric(i2(j).Split(":"c)(11))) Then
                                        AppState.aSRemedy(j).i = CInt(i2(j).Split(":"c)(11))
                                    Else
                                        AppState.aSRemedy(j).i = -1
                                    End If
                                    If (IsNumeric(i2(j).Split(":"c)(12))) Then
                                        AppState.aSRemedy(j).j = CInt(i2(j).Split(":"c)(12))
                                    Else
                                        AppState.aSRemedy(j).j = -1
                                    End If
                                    If (IsNumeric(i2(j).Split(":"c)(13))) Then
                                        AppState.aSRemedy(j).k = CInt(i2(j).Split(":"c)(13))
                                    Else
                                        AppState.aSRemedy(j).k = -1
                                    End If
                                    AppState.aSRemedy(j).Sensation = i2(j).Split(":"c)(14)

                                    ' With exactly sixteen fields, German_Sensation is set but
                                    ' sSize keeps its ReDim default of Nothing, so the weight
                                    ' block below leaves l unset.
                                    If (i2(j).Split(":"c).GetUpperBound(0) >= 15) Then
                                        AppState.aSRemedy(j).German_Sensation = i2(j).Split(":"c)(15)
                                    End If
                                    If (i2(j).Split(":"c).GetUpperBound(0) >= 16) Then
                                        AppState.aSRemedy(j).sSize = i2(j).Split(":"c)(16)
                                    End If

                                    ' Each code has a short and a long form that give the same
                                    ' weight l: 4, 3, 2 or 1. Unknown codes also get 1. l is not
                                    ' set when sSize is empty.
                                    If (Not String.IsNullOrEmpty(AppState.aSRemedy(j).sSize)) Then
                                        Select Case AppState.aSRemedy(j).sSize
                                            Case TextLookup.a("ᒹ"), TextLookup.a("ᒹᓘᓕᓢᓌᓛᓎᓜᓝ")
                                                AppState.aSRemedy(j).l = 4
                                            Case TextLookup.a("ᒯ"), TextLookup.a("ᒯᓛᓎᓚᓞᓎᓗᓝ")
                                                AppState.aSRemedy(j).l = 3
                                            Case TextLookup.a("ᒲ"), TextLookup.a("ᒲᓗᓏᓛᓎᓚᓞᓎᓗᓝ")
                                                AppState.aSRemedy(j).l = 2
                                            Case TextLookup.a("ᒼ"), TextLookup.a("ᒼᓖᓊᓕᓕ")
                                                AppState.aSRemedy(j).l = 1
                                            Case TextLookup.a("ᒽ"), TextLookup.a("ᒽᓒᓗᓢ")
                                                AppState.aSRemedy(j).l = 1
                                            Case Else
                                                AppState.aSRemedy(j).l = 1
                                        End Select
                                    End If

                                Next

                        End Select

                        ' Moves on to the next section number for the next AppState.a call.
                        i += 1

                    Loop

                Catch loadEx As Exception

                    Try

                        ' In the fallback, a single call with all -1 arguments comes before
                        ' reading the file at the second path once; every section is parsed from
                        ' that one read.
                        AppState.a(AppState.sAppPath & TextLookup.a("ᒯᓊᓖᓒᓕᓒᓎᓜᒗᓎᓗᓌ"), AppState.sAppPath & TextLookup.a("ᒸᓞᓝᓙᓞᓝᒗᓍᓎᓌ"), -1, -1, -1)

                        sr = New System.IO.FileStream(AppState.sAppPath & TextLookup.a("ᒸᓞᓝᓙᓞᓝᒗᓍᓎᓌ"), System.IO.FileMode.Open)
                        br = New System.IO.BinaryReader(sr, System.Text.Encoding.Default)

                        Dim parts As String()
                        ' One looked-up sequence is replaced by another before the text is split
                        ' on '%'. Each resulting part holds a single section.
                        parts = New String(br.ReadChars(CInt(br.BaseStream.Length()))).Replace(TextLookup.a("ᒻᒮᒶᒮᒭᓂᒉᒷᒪᒶᒮ"), TextLookup.a("ᒎ")).Split("%"c)
                        br.Close()
                        sr.Close()

                        For Each part As String In parts

                            ' Parts that are empty or only whitespace, such as the piece before
                            ' the first '%', are skipped.
                            If (part.Trim().Length > 0) Then

                                ' The part's second character is the zero-based section digit. For
                                ' example, "x3..." gives CDbl("3") + 1 = 4, the miasm parser. A
                                ' non-digit throws, which ends the whole fallback at parseEx, and
                                ' digits above 6 match no case.
                                i = CInt(CDbl(part.Substring(1, 1)) + 1)
                                ' The section body starts at the third character, with the
                                ' looked-up marker removed and the ends trimmed.
                                ns.b = part.Substring(2).Replace(TextLookup.a("ᒥᒮᒷᒭᒧ"), TextLookup.a("")).Trim()

                                Select Case i

                                    Case 1

                                        Dim myEntity As String()
                                        ' The same family parse as in the section loop, with the
                                        ' same seven-field minimum.
                                        myEntity = ns.b.Split("#"c)

                                        ReDim AppState.aSFamily(myEntity.GetUpperBound(0))
                                        Dim k As Integer = -1

                                        For j = 0 To myEntity.GetUpperBound(0)

                                            k += 1

                                            AppState.aSFamily(k).a()
                                            AppState.aSFamily(k).FamilyID = CInt(myEntity(j).Split(":"c)(0))
                                            AppState.aSFamily(k).FamilyName(0) = myEntity(j).Split(":"c)(1)
                                            AppState.aSFamily(k).FamilyName(1) = myEntity(j).Split(":"c)(2)
                                            AppState.aSFamily(k).FamilyName(2) = myEntity(j).Split(":"c)(3)
                                            AppState.aSFamily(k).Kingdom = myEntity(j).Split(":"c)(4)
                                            If (String.Compare(myEntity(j).Split(":"c)(5), TextLookup.a("ᓢ"), True) = 0) Then
                                                AppState.aSFamily(k).Sankarans = True
                                            Else
                                                AppState.aSFamily(k).Sankarans = False
                                            End If
                                            AppState.aSFamily(k).b = myEntity(j).Split(":"c)(6)

                                        Next

                                        If (k < (j - 1)) Then
                                            ReDim Preserve AppState.aSFamily(k)
                                        End If

                                    Case 2

                                        ' The same word and link handling as in the section loop,
                                        ' including removal of the same sequence.
                                        AppState.aSWord = ns.b.Replace(TextLookup.a("ᑶᑳ"), TextLookup.a("")).Split("#"c)
                                        For j = 0 To AppState.aSWord.GetUpperBound(0)
                                            If AppState.aSWord(j).EndsWith(TextLookup.a("ᒉ")) Then
                                                AppState.aSWord(j) = AppState.aSWord(j).Trim()
                                            End If
                                        Next

                                    Case 3
                                        AppState.aSLink = ns.b.Replace(TextLookup.a("ᑶᑳ"), TextLookup.a("")).Split("#"c)

                                    Case 4

                                        ' The same miasm parse as in the section loop: two
                                        ' required fields and an optional third.
                                        Dim i2 As String()
                                        i2 = ns.b.Split("#"c)

                                        ReDim AppState.aSMiasm(i2.GetUpperBound(0))
                                        For j = 0 To i2.GetUpperBound(0)
                                            AppState.aSMiasm(j).a = CInt(i2(j).Split(":"c)(0))
                                            AppState.aSMiasm(j).MiasmName = i2(j).Split(":"c)(1)
                                            If (i2(j).Split(":"c).GetUpperBound(0) >= 2) Then
                                                AppState.aSMiasm(j).b = i2(j).Split(":"c)(2)
                                            End If
                                        Next

                                    Case 5

                                        AppState.aSMWord = ns.b.Split("#"c)

                                    Case 6

                                        AppState.aSMLink = ns.b.Split("#"c)

                                    Case 7

                                        Dim i2 As String()
                                        i2 = ns.b.Split("#"c)

                                        ' The same remedy parse as in the section loop: fifteen
                                        ' required fields, -1 for non-numeric fields 4 to 13, and
                                        ' optional fields 15 and 16.
                                        ReDim AppState.aSRemedy(i2.GetUpperBound(0))

                                        For j = 0 To i2.GetUpperBound(0)
                                            AppState.aSRemedy(j).RemedyID = CInt(i2(j).Split(":"c)(0))
                                            AppState.aSRemedy(j).Abbrev = i2(j).Split(":"c)(1)
                                            AppState.aSRemedy(j).b = i2(j).Split(":"c)(2)
                                            AppState.aSRemedy(j).c = i2(j).Split(":"c)(3)
                                            If (IsNumeric(i2(j).Split(":"c)(4))) Then
                                                AppState.aSRemedy(j).Statetype = CInt(i2(j).Split(":"c)(4))
                                            Else
                                                AppState.aSRemedy(j).Statetype = -1
                                            End If
                                            If (IsNumeric(i2(j).Split(":"c)(5))) Then
                                                AppState.aSRemedy(j).FamilyTheme = CInt(i2(j).Split(":"c)(5))
                                            Else
                                                AppState.aSRemedy(j).FamilyTheme = -1
                                            End If
                                            If (IsNumeric(i2(j).Split(":"c)(6))) Then
                                                AppState.aSRemedy(j).d = CInt(i2(j).Split(":"c)(6))
                                            Else
                                                AppState.aSRemedy(j).d = -1
                                            End If
                                            If (IsNumeric(i2(j).Split(":"c)(7))) Then
                                                AppState.aSRemedy(j).e = CInt(i2(j).Split(":"c)(7))
                                            Else
                                                AppState.aSRemedy(j).e = -1
                                            End If
                                            If (IsNumeric(i2(j).Split(":"c)(8))) Then
                                                AppState.aSRemedy(j).f = CInt(i2(j).Split(":"c)(8))
                                            Else
                                                AppState.aSRemedy(j).f = -1
                                            End If
                                            If (IsNumeric(i2(j).Split(":"c)(9))) Then
                                                AppState.aSRemedy(j).g = CInt(i2(j).Split(":"c)(9))
                                            Else
                                                AppState.aSRemedy(j).g = -1
                                            End If
                                            If (IsNumeric(i2(j).Split(":"c)(10))) Then
                                                AppState.aSRemedy(j).h = CInt(i2(j).Split(":"c)(10))
                                            Else
                                                AppState.aSRemedy(j).h = -1
                                            End If
                                            If (IsNumeric(i2(j).Split(":"c)(11))) Then
                                                AppState.aSRemedy(j).i = CInt(i2(j).Split(":"c)(11))
                                            Else
                                                AppState.aSRemedy(j).i = -1
                                            End If
                                            If (IsNumeric(i2(j).Split(":"c)(12))) Then
                                                AppState.aSRemedy(j).j = CInt(i2(j).Split(":"c)(12))
                                            Else
                                                AppState.aSRemedy(j).j = -1
                                            End If
                                            If (IsNumeric(i2(j).Split(":"c)(13))) Then
                                                AppState.aSRemedy(j).k = CInt(i2(j).Split(":"c)(13))
                                            Else
                                                AppState.aSRemedy(j).k = -1
                                            End If
                                            AppState.aSRemedy(j).Sensation = i2(j).Split(":"c)(14)

                                            If (i2(j).Split(":"c).GetUpperBound(0) >= 15) Then
                                                AppState.aSRemedy(j).German_Sensation = i2(j).Split(":"c)(15)
                                            End If
                                            If (i2(j).Split(":"c).GetUpperBound(0) >= 16) Then
                                                AppState.aSRemedy(j).sSize = i2(j).Split(":"c)(16)
                                            End If

                                            ' The same weight mapping from sSize to l as in the
                                            ' section loop.
                                            If (Not String.IsNullOrEmpty(AppState.aSRemedy(j).sSize)) Then
                                                Select Case AppState.aSRemedy(j).sSize
                                                    Case TextLookup.a("ᒹ"), TextLookup.a("ᒹᓘᓕᓢᓌᓛᓎᓜᓝ")
                                                        AppState.aSRemedy(j).l = 4
                                                    Case TextLookup.a("ᒯ"), TextLookup.a("ᒯᓛᓎᓚᓞᓎᓗᓝ")
                                                        AppState.aSRemedy(j).l = 3
                                                    Case TextLookup.a("ᒲ"), TextLookup.a("ᒲᓗᓏᓛᓎᓚᓞᓎᓗᓝ")
                                                        AppState.aSRemedy(j).l = 2
                                                    Case TextLookup.a("ᒼ"), TextLookup.a("ᒼᓖᓊᓕᓕ")
                                                        AppState.aSRemedy(j).l = 1
                                                    Case TextLookup.a("ᒽ"), TextLookup.a("ᒽᓒᓗᓢ")
                                                        AppState.aSRemedy(j).l = 1
                                                    Case Else
                                                        AppState.aSRemedy(j).l = 1
                                                End Select
                                            End If

                                        Next

                                End Select

                            End If

                        Next

                    Catch parseEx As Exception

                        ' A parse failure in the fallback is only reported. Control then reaches
                        ' the index setup, which runs on whatever arrays exist at that point.
                        MsgBox(parseEx.Message & TextLookup.a("ᒉᓒᓗᒉᒰᓎᓝᒻᓎᓏᓎᓛᓎᓗᓌᓎ"))

                    End Try

                End Try

#End Region

#Region " Set Up Type Indexes "

                ' The type index is built parallel to aSFamily, so it has one entry per aSFamily record, in
                ' aSFamily's current order.
                ReDim AppState.aSFamilyResults(AppState.aSFamily.GetUpperBound(0))

                ' Each entry copies the first family name and gets a new, empty ArrayList.
                For j = 0 To AppState.aSFamily.GetUpperBound(0)
                    AppState.aSFamilyResults(j).Word = AppState.aSFamily(j).FamilyName(0)
                    AppState.aSFamilyResults(j).aLinkWord = New ArrayList()
                    ' Kingdom is lowercased and matched against four single-character lookups,
                    ' each choosing a different AppState weight. Any other value, including an
                    ' empty Kingdom, gets 1.0.
                    Select Case AppState.aSFamily(j).Kingdom.ToLower()
                        Case TextLookup.a("ᓙ")
                            AppState.aSFamilyResults(j).nFactor = AppState.agj
                        Case TextLookup.a("ᓊ")
                            AppState.aSFamilyResults(j).nFactor = AppState.agl
                        Case TextLookup.a("ᓖ")
                            AppState.aSFamilyResults(j).nFactor = AppState.agk
                        Case TextLookup.a("ᓘ")
                            AppState.aSFamilyResults(j).nFactor = AppState.agm
                        Case Else
                            AppState.aSFamilyResults(j).nFactor = 1.0F
                    End Select
                Next

                ' aSMiasmResults entries all get weight 1.0 and an empty list, with one entry per aSMiasm record.
                ReDim AppState.aSMiasmResults(AppState.aSMiasm.GetUpperBound(0))
                ' i is reused here as the miasm index; the section number it held is no longer
                ' needed.
                For i = 0 To AppState.aSMiasm.GetUpperBound(0)
                    AppState.aSMiasmResults(i).Word = AppState.aSMiasm(i).MiasmName
                    AppState.aSMiasmResults(i).aLinkWord = New ArrayList()
                    AppState.aSMiasmResults(i).nFactor = 1.0F
                Next

                ' These sorts reorder the arrays in place using the Comparers classes.
                Array.Sort(AppState.aSFamily, New Comparers.RecordItemComparer())
                Array.Sort(AppState.aSMiasm, New Comparers.PairEntryComparer())
                ' aSFamilyResults and aSMiasmResults were filled in the load order of aSFamily and aSMiasm. After these sorts,
                ' aSFamilyResults(j) and aSMiasmResults(i) no longer line up by index with aSFamily(j) and aSMiasm(i).
                Array.Sort(AppState.aSRemedy, New Comparers.ItemRecordComparer())
                ' Sorting aSLink here puts equal leading keys next to each other, which the counting
                ' loop below depends on.
                Array.Sort(AppState.aSLink)

                Dim m2 As Integer

                LastPerson = -1

                ' Example: sorted aSLink "3:a", "3:b", "5:c". The first line starts run 3 with
                ' count 1, and the second raises it to 2. At "5:c" the key changes, so the first
                ' family with FamilyID 3 gets 2, and run 5 starts at 1.
                For j = 0 To AppState.aSLink.GetUpperBound(0)
                    ' The leading field is parsed with CDbl for the comparison and with CInt when
                    ' stored. A line whose first field is not numeric throws and goes to the outer
                    ' Catch.
                    If (LastPerson <> CDbl(AppState.aSLink(j).Split(":"c)(0))) Then

                        ' LastPerson is -1 only before the first run, so there is no finished run
                        ' to store yet.
                        If (LastPerson > -1) Then
                            ' Only the first aSFamily record with a matching FamilyID gets the count.
                            ' Records with no entries keep their earlier nWordCount.
                            For m2 = 0 To AppState.aSFamily.GetUpperBound(0)
                                If (AppState.aSFamily(m2).FamilyID = LastPerson) Then
                                    AppState.aSFamily(m2).nWordCount = PersonCount
                                    Exit For
                                End If
                            Next
                        End If

                        LastPerson = CInt(AppState.aSLink(j).Split(":"c)(0))
                        PersonCount = 1
                    Else
                        PersonCount += 1
                    End If
                Next
                ' The loop stores a count only when the key changes, so the final run's count is
                ' written here after the loop.
                For m2 = 0 To AppState.aSFamily.GetUpperBound(0)
                    If (AppState.aSFamily(m2).FamilyID = LastPerson) Then
                        AppState.aSFamily(m2).nWordCount = PersonCount
                        Exit For
                    End If
                Next

                LastPerson = -1
                ' Reset before counting aSMLink, so the aSLink totals do not carry over.
                PersonCount = 0
                ' Sorting aSMLink here puts equal leading keys next to each other, which the counting
                ' loop below depends on.
                Array.Sort(AppState.aSMLink)
                ' The same run-length counting as for aSLink, but it matches runs against
                ' aSMiasm.a and writes aSMiasm(m2).nWordCount.
                For j = 0 To AppState.aSMLink.GetUpperBound(0)
                    If (LastPerson <> CDbl(AppState.aSMLink(j).Split(":"c)(0))) Then
                        If (LastPerson > -1) Then
                            For m2 = 0 To AppState.aSMiasm.GetUpperBound(0)
                                If (AppState.aSMiasm(m2).a = LastPerson) Then
                                    AppState.aSMiasm(m2).nWordCount = PersonCount
                                    Exit For
                                End If
                            Next
                        End If

                        LastPerson = CInt(AppState.aSMLink(j).Split(":"c)(0))
                        PersonCount = 1
                    Else

                        PersonCount += 1
                    End If

                Next
                ' Stores the count for the last aSMLink group.
                For m2 = 0 To AppState.aSMiasm.GetUpperBound(0)
                    If (AppState.aSMiasm(m2).a = LastPerson) Then
                        AppState.aSMiasm(m2).nWordCount = PersonCount
                        Exit For
                    End If
                Next

                ' Repaints the form once the counts have been written.
                Me.Refresh()

                ' The default string sort was needed only to group equal keys for counting. The
                ' link arrays then end up in LineComparer's order.
                Dim nt As New Comparers.LineComparer
                Array.Sort(AppState.aSLink, nt)
                Array.Sort(AppState.aSMLink, nt)

#End Region

            Catch ex As Exception

                ' Any error not caught earlier, including one in the index and counting setup, is
                ' shown with the looked-up suffix. LoadData then returns without rethrowing,
                ' leaving the AppState arrays partly rebuilt.
                MsgBox(ex.Message & TextLookup.a("ᒉᓒᓗᒉᒰᓎᓝᒻᓎᓏᓎᓛᓎᓗᓌᓎ"))

            End Try

        Finally

            ' The file read from the second path is deleted here. File.Delete does not throw when
            ' that file does not exist.
            System.IO.File.Delete(AppState.sAppPath & TextLookup.a("ᒸᓞᓝᓙᓞᓝᒗᓍᓎᓌ"))

        End Try

    End Sub

#End Region

End Class

#End Region
