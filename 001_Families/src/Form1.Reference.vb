' Loads the program's reference tables for families, words, links, miasms, word/link lists and
' remedies from the encrypted Families.enc file into the shared form-level arrays. GetReference
' first asks Decrypt for one numbered section at a time and parses each section into its table. If
' anything throws during that loop, it decrypts the whole file at once and parses the same seven
' sections out of one text block. Afterwards it builds the aSFamilyResults and aSMiasmResults
' arrays, sorts the tables, and counts link rows per family and per miasm into nWordCount. The
' Output.dec temporary file is deleted on every exit path.
Imports System.Text
Imports System.IO
Imports System.Drawing.Printing
Imports DevComponents.DotNetBar
Imports Microsoft.Win32

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills aSFamily, aSWord, aSLink, aSMiasm, aSMWord, aSMLink and aSRemedy, then derives
    ''' aSFamilyResults, aSMiasmResults and the nWordCount of each family and miasm. Any error in
    ''' the tail section is reported in a message box and the load stops there.
    ''' </summary>
    Private Sub GetReference()

        Dim fd As New FamilyData
        Dim nCount As Int32

        Try
            ' Without the encrypted source nothing can load, so End terminates the whole
            ' application at once rather than returning to the caller.
            If Not File.Exists(sAppPath & "Families.enc") Then
                MsgBox("Unable to load essential files")
                End
            End If

            Dim oReader As BinaryReader
            Dim oFS As FileStream
            Dim sString As String
            Dim a() As String
            Dim sarr As String()
            Dim i As Int32
            Dim nIDD As Int32
            Dim t As Int32
            Dim nw2 As Int32

            Try
                nCount = 1
                ' Sections are numbered from 1, and the loop runs as long as Decrypt returns True
                ' for the next number. A False return ends loading normally. An exception anywhere
                ' inside the loop, such as a record with too few fields, abandons it and moves to
                ' the whole-file fallback in the Catch, which parses every section again.
                While Decrypt(sAppPath & "Families.enc", sAppPath & "Output.dec", nCount, 0, 0)

                    oFS = New FileStream(sAppPath & "Output.dec", FileMode.Open)
                    oReader = New BinaryReader(oFS, System.Text.Encoding.Default)
                    ' Reads the entire decrypted file as characters using the system default
                    ' encoding. The reader and stream are closed before the next Decrypt call
                    ' writes Output.dec again.
                    fd.Node = New String(oReader.ReadChars(oReader.BaseStream.Length))
                    oReader.Close()
                    oFS.Close()


                    ' This is a second decryption of the same section number with a last argument
                    ' of 1, and its output supplies the text that is parsed below. If it returns
                    ' False, Words is empty and the section parses as a single empty record.
                    If Decrypt(sAppPath & "Families.enc", sAppPath & "Output.dec", nCount, 0, 1) Then

                        oFS = New FileStream(sAppPath & "Output.dec", FileMode.Open)
                        oReader = New BinaryReader(oFS, System.Text.Encoding.Default)
                        fd.Words = New String(oReader.ReadChars(oReader.BaseStream.Length))
                        oReader.Close()
                        oFS.Close()
                    Else
                        fd.Words = ""
                    End If

                    ' Each section number fills one table: 1 families, 2 words, 3 links, 4 miasms,
                    ' 5 and 6 plain string lists, 7 remedies. Numbers above 7 match no case and
                    ' are skipped while the loop keeps going.
                    Select Case nCount
                        Case 1
                            ' Records are separated by # and fields by :. For example,
                            ' "12:NameA:NameB:NameC:p:Y:text" gives FamilyID 12, three names,
                            ' Kingdom "p", Sankarans True and Description "text". Any record with
                            ' fewer than seven fields throws and triggers the fallback.
                            a = fd.Words.Split("#")
                            ReDim aSFamily(a.GetUpperBound(0))
                            Dim nID As Int32 = -1
                            Dim aKing() As Char = ",.".ToCharArray

                            For nIDD = 0 To a.GetUpperBound(0)
                                nID = nID + 1

                                aSFamily(nID).initialize()
                                aSFamily(nID).FamilyID = a(nIDD).Split(":")(0)
                                aSFamily(nID).FamilyName(0) = a(nIDD).Split(":")(1)
                                aSFamily(nID).FamilyName(1) = a(nIDD).Split(":")(2)
                                aSFamily(nID).FamilyName(2) = a(nIDD).Split(":")(3)
                                aSFamily(nID).Kingdom = a(nIDD).Split(":")(4)

                                ' The comparison ignores case, so both "y" and "Y" set the flag,
                                ' and any other value clears it.
                                If String.Compare(a(nIDD).Split(":")(5), "y", True) = 0 Then
                                    aSFamily(nID).Sankarans = True
                                Else
                                    aSFamily(nID).Sankarans = False
                                End If

                                aSFamily(nID).Description = a(nIDD).Split(":")(6)

                            Next nIDD

                            If nID < nIDD - 1 Then
                                ReDim Preserve aSFamily(nID)
                            End If
                        Case 2
                            ' Line breaks are stripped before splitting, so a record may span
                            ' lines. Entries ending in a space are trimmed, which also removes
                            ' their leading spaces.
                            aSWord = fd.Words.Replace(vbCrLf, "").Split("#")

                            For nIDD = 0 To aSWord.GetUpperBound(0)
                                If aSWord(nIDD).EndsWith(" ") Then
                                    aSWord(nIDD) = aSWord(nIDD).Trim
                                End If
                            Next nIDD
                        Case 3
                            ' Each link entry starts with a numeric family ID before the first
                            ' colon. The grouping count further down relies on that ID.
                            aSLink = fd.Words.Replace(vbCrLf, "").Split("#")
                        Case 4
                            a = fd.Words.Split("#")
                            ReDim aSMiasm(a.GetUpperBound(0))

                            For nIDD = 0 To a.GetUpperBound(0)
                                ' Only the ID and name are required. The description is read only
                                ' when a third field exists, so "3:Name" leaves Description unset.
                                aSMiasm(nIDD).MiasmID = a(nIDD).Split(":")(0)
                                aSMiasm(nIDD).MiasmName = a(nIDD).Split(":")(1)
                                If a(nIDD).Split(":").GetUpperBound(0) >= 2 Then
                                    aSMiasm(nIDD).Description = a(nIDD).Split(":")(2)
                                End If
                            Next nIDD
                        Case 5
                            ' Unlike sections 2 and 3, these lists keep any line breaks inside
                            ' their entries.
                            a = fd.Words.Split("#")
                            aSMWord = a
                        Case 6
                            a = fd.Words.Split("#")
                            aSMLink = a
                        Case 7
                            a = fd.Words.Split("#")
                            ' Remedy records need at least 15 fields (indexes 0 to 14), otherwise
                            ' indexing throws. Fields 15 and 16 are optional.
                            ReDim aSRemedy(a.GetUpperBound(0))

                            For nIDD = 0 To a.GetUpperBound(0)
                                aSRemedy(nIDD).RemedyID = a(nIDD).Split(":")(0)
                                aSRemedy(nIDD).Abbrev = a(nIDD).Split(":")(1)
                                aSRemedy(nIDD).Long_Name = a(nIDD).Split(":")(2)
                                aSRemedy(nIDD).Common_name = a(nIDD).Split(":")(3)

                                ' Fields 4 to 13 are stored through implicit numeric conversion
                                ' when IsNumeric accepts them, and as -1 otherwise. For example,
                                ' field 5 "7" gives FamilyTheme 7, while an empty or "x" value
                                ' gives -1.
                                If IsNumeric(a(nIDD).Split(":")(4)) Then
                                    aSRemedy(nIDD).Statetype = a(nIDD).Split(":")(4)
                                Else
                                    aSRemedy(nIDD).Statetype = -1
                                End If
                                If IsNumeric(a(nIDD).Split(":")(5)) Then
                                    aSRemedy(nIDD).FamilyTheme = a(nIDD).Split(":")(5)
                                Else
                                    aSRemedy(nIDD).FamilyTheme = -1
                                End If
                                If IsNumeric(a(nIDD).Split(":")(6)) Then
                                    aSRemedy(nIDD).FamilyTheme2 = a(nIDD).Split(":")(6)
                                Else
                                    aSRemedy(nIDD).FamilyTheme2 = -1
                                End If
                                If IsNumeric(a(nIDD).Split(":")(7)) Then
                                    aSRemedy(nIDD).FamilyTheme3 = a(nIDD).Split(":")(7)
                                Else
                                    aSRemedy(nIDD).FamilyTheme3 = -1
                                End If
                                If IsNumeric(a(nIDD).Split(":")(8)) Then
                                    aSRemedy(nIDD).FamilyTheme4 = a(nIDD).Split(":")(8)
                                Else
                                    aSRemedy(nIDD).FamilyTheme4 = -1
                                End If
                                If IsNumeric(a(nIDD).Split(":")(9)) Then
                                    aSRemedy(nIDD).FamilyTheme5 = a(nIDD).Split(":")(9)
                                Else
                                    aSRemedy(nIDD).FamilyTheme5 = -1
                                End If
                                If IsNumeric(a(nIDD).Split(":")(10)) Then
                                    aSRemedy(nIDD).FamilyTheme6 = a(nIDD).Split(":")(10)
                                Else
                                    aSRemedy(nIDD).FamilyTheme6 = -1
                                End If
                                If IsNumeric(a(nIDD).Split(":")(11)) Then
                                    aSRemedy(nIDD).FamilyTheme7 = a(nIDD).Split(":")(11)
                                Else
                                    aSRemedy(nIDD).FamilyTheme7 = -1
                                End If
                                If IsNumeric(a(nIDD).Split(":")(12)) Then
                                    aSRemedy(nIDD).FamilyTheme8 = a(nIDD).Split(":")(12)
                                Else
                                    aSRemedy(nIDD).FamilyTheme8 = -1
                                End If
                                If IsNumeric(a(nIDD).Split(":")(13)) Then
                                    aSRemedy(nIDD).FamilyTheme9 = a(nIDD).Split(":")(13)
                                Else
                                    aSRemedy(nIDD).FamilyTheme9 = -1
                                End If

                                aSRemedy(nIDD).Sensation = a(nIDD).Split(":")(14)

                                If a(nIDD).Split(":").GetUpperBound(0) >= 15 Then
                                    aSRemedy(nIDD).German_Sensation = a(nIDD).Split(":")(15)
                                End If

                                If a(nIDD).Split(":").GetUpperBound(0) >= 16 Then
                                    aSRemedy(nIDD).sSize = a(nIDD).Split(":")(16)
                                End If

                                If Not String.IsNullOrEmpty(aSRemedy(nIDD).sSize) Then
                                    Select Case aSRemedy(nIDD).sSize
                                        Case "P", "Polycrest"
                                            aSRemedy(nIDD).nSize = 4
                                        Case "F", "Frequent"
                                            aSRemedy(nIDD).nSize = 3
                                        Case "I", "Infrequent"
                                            aSRemedy(nIDD).nSize = 2
                                        Case "S", "Small"
                                            aSRemedy(nIDD).nSize = 1
                                        Case "T", "Tiny"
                                            aSRemedy(nIDD).nSize = 1
                                        Case Else
                                            aSRemedy(nIDD).nSize = 1
                                    End Select
                                End If
                            Next nIDD
                    End Select

                    nCount = nCount + 1
                End While
            Catch eX As Exception

                'shift to text file method
                Try
                    ' In the fallback, Decrypt is called once with -1 for every numeric argument
                    ' and its output is read as one text. Each "REMEDY NAME" marker becomes %, and
                    ' the text is split on %. Any % already present in the text therefore also
                    ' splits a chunk.
                    Decrypt(sAppPath & "Families.enc", sAppPath & "Output.dec", -1, -1, -1)
                    oFS = New FileStream(sAppPath & "Output.dec", FileMode.Open)
                    oReader = New BinaryReader(oFS, System.Text.Encoding.Default)
                    sarr = New String((oReader.ReadChars(oReader.BaseStream.Length))).Replace("REMEDY NAME", "%").Split("%")

                    oReader.Close()
                    oFS.Close()

                    For Each sString In sarr
                        If sString.Trim.Length > 0 Then

                            ' The section number is the chunk's second character plus one. For
                            ' example, a chunk whose second character is "3" gives nCount 4 and is
                            ' parsed as miasms. A non-digit there throws and ends the fallback at
                            ' the inner Catch.
                            nCount = CInt(sString.Substring(1, 1) + 1)
                            ' The record text starts after the first two characters. Every "<END>"
                            ' marker is removed and surrounding whitespace is trimmed before the
                            ' same per-section parsing as above.
                            fd.Words = sString.Substring(2).Replace("<END>", "").Trim()

                            Select Case nCount
                                Case 1
                                    a = fd.Words.Split("#")
                                    ReDim aSFamily(a.GetUpperBound(0))
                                    Dim nID As Int32 = -1
                                    Dim aKing() As Char = ",.".ToCharArray

                                    For nIDD = 0 To a.GetUpperBound(0)
                                        nID = nID + 1

                                        aSFamily(nID).initialize()
                                        aSFamily(nID).FamilyID = a(nIDD).Split(":")(0)
                                        aSFamily(nID).FamilyName(0) = a(nIDD).Split(":")(1)
                                        aSFamily(nID).FamilyName(1) = a(nIDD).Split(":")(2)
                                        aSFamily(nID).FamilyName(2) = a(nIDD).Split(":")(3)
                                        aSFamily(nID).Kingdom = a(nIDD).Split(":")(4)

                                        If String.Compare(a(nIDD).Split(":")(5), "y", True) = 0 Then
                                            aSFamily(nID).Sankarans = True
                                        Else
                                            aSFamily(nID).Sankarans = False
                                        End If

                                        aSFamily(nID).Description = a(nIDD).Split(":")(6)

                                    Next nIDD

                                    ' The remaining cases repeat the section parsing of the
                                    ' Decrypt loop, so changes to a record format must be made in
                                    ' both places.
                                    If nID < nIDD - 1 Then
                                        ReDim Preserve aSFamily(nID)
                                    End If
                                Case 2
                                    aSWord = fd.Words.Replace(vbCrLf, "").Split("#")

                                    For nIDD = 0 To aSWord.GetUpperBound(0)
                                        If aSWord(nIDD).EndsWith(" ") Then
                                            aSWord(nIDD) = aSWord(nIDD).Trim
                                        End If
                                    Next nIDD
                                Case 3
                                    aSLink = fd.Words.Replace(vbCrLf, "").Split("#")
                                Case 4
                                    a = fd.Words.Split("#")
                                    ReDim aSMiasm(a.GetUpperBound(0))

                                    For nIDD = 0 To a.GetUpperBound(0)
                                        aSMiasm(nIDD).MiasmID = a(nIDD).Split(":")(0)
                                        aSMiasm(nIDD).MiasmName = a(nIDD).Split(":")(1)
                                        If a(nIDD).Split(":").GetUpperBound(0) >= 2 Then
                                            aSMiasm(nIDD).Description = a(nIDD).Split(":")(2)
                                        End If
                                    Next nIDD
                                Case 5
                                    a = fd.Words.Split("#")
                                    aSMWord = a
                                Case 6
                                    a = fd.Words.Split("#")
                                    aSMLink = a
                                Case 7
                                    a = fd.Words.Split("#")
                                    ReDim aSRemedy(a.GetUpperBound(0))

                                    For nIDD = 0 To a.GetUpperBound(0)
                                        aSRemedy(nIDD).RemedyID = a(nIDD).Split(":")(0)
                                        aSRemedy(nIDD).Abbrev = a(nIDD).Split(":")(1)
                                        aSRemedy(nIDD).Long_Name = a(nIDD).Split(":")(2)
                                        aSRemedy(nIDD).Common_name = a(nIDD).Split(":")(3)

                                        If IsNumeric(a(nIDD).Split(":")(4)) Then
                                            aSRemedy(nIDD).Statetype = a(nIDD).Split(":")(4)
                                        Else
                                            aSRemedy(nIDD).Statetype = -1
                                        End If
                                        If IsNumeric(a(nIDD).Split(":")(5)) Then
                                            aSRemedy(nIDD).FamilyTheme = a(nIDD).Split(":")(5)
                                        Else
                                            aSRemedy(nIDD).FamilyTheme = -1
                                        End If
                                        If IsNumeric(a(nIDD).Split(":")(6)) Then
                                            aSRemedy(nIDD).FamilyTheme2 = a(nIDD).Split(":")(6)
                                        Else
                                            aSRemedy(nIDD).FamilyTheme2 = -1
                                        End If
                                        If IsNumeric(a(nIDD).Split(":")(7)) Then
                                            aSRemedy(nIDD).FamilyTheme3 = a(nIDD).Split(":")(7)
                                        Else
                                            aSRemedy(nIDD).FamilyTheme3 = -1
                                        End If
                                        If IsNumeric(a(nIDD).Split(":")(8)) Then
                                            aSRemedy(nIDD).FamilyTheme4 = a(nIDD).Split(":")(8)
                                        Else
                                            aSRemedy(nIDD).FamilyTheme4 = -1
                                        End If
                                        If IsNumeric(a(nIDD).Split(":")(9)) Then
                                            aSRemedy(nIDD).FamilyTheme5 = a(nIDD).Split(":")(9)
                                        Else
                                            aSRemedy(nIDD).FamilyTheme5 = -1
                                        End If
                                        If IsNumeric(a(nIDD).Split(":")(10)) Then
                                            aSRemedy(nIDD).FamilyTheme6 = a(nIDD).Split(":")(10)
                                        Else
                                            aSRemedy(nIDD).FamilyTheme6 = -1
                                        End If
                                        If IsNumeric(a(nIDD).Split(":")(11)) Then
                                            aSRemedy(nIDD).FamilyTheme7 = a(nIDD).Split(":")(11)
                                        Else
                                            aSRemedy(nIDD).FamilyTheme7 = -1
                                        End If
                                        If IsNumeric(a(nIDD).Split(":")(12)) Then
                                            aSRemedy(nIDD).FamilyTheme8 = a(nIDD).Split(":")(12)
                                        Else
                                            aSRemedy(nIDD).FamilyTheme8 = -1
                                        End If
                                        If IsNumeric(a(nIDD).Split(":")(13)) Then
                                            aSRemedy(nIDD).FamilyTheme9 = a(nIDD).Split(":")(13)
                                        Else
                                            aSRemedy(nIDD).FamilyTheme9 = -1
                                        End If

                                        aSRemedy(nIDD).Sensation = a(nIDD).Split(":")(14)

                                        If a(nIDD).Split(":").GetUpperBound(0) >= 15 Then
                                            aSRemedy(nIDD).German_Sensation = a(nIDD).Split(":")(15)
                                        End If

                                        If a(nIDD).Split(":").GetUpperBound(0) >= 16 Then
                                            aSRemedy(nIDD).sSize = a(nIDD).Split(":")(16)
                                        End If

                                        If Not String.IsNullOrEmpty(aSRemedy(nIDD).sSize) Then
                                            Select Case aSRemedy(nIDD).sSize
                                                Case "P", "Polycrest"
                                                    aSRemedy(nIDD).nSize = 4
                                                Case "F", "Frequent"
                                                    aSRemedy(nIDD).nSize = 3
                                                Case "I", "Infrequent"
                                                    aSRemedy(nIDD).nSize = 2
                                                Case "S", "Small"
                                                    aSRemedy(nIDD).nSize = 1
                                                Case "T", "Tiny"
                                                    aSRemedy(nIDD).nSize = 1
                                                Case Else
                                                    aSRemedy(nIDD).nSize = 1
                                            End Select
                                        End If
                                    Next nIDD
                            End Select

                        End If
                    Next sString

                Catch exe As Exception
                    ' A failure here is only reported. Tables filled before the error stay as they
                    ' are and execution continues below. If a table was never filled, the next
                    ' step throws and the outer Catch reports it instead.
                    MsgBox(exe.Message & " in GetReference")
                End Try
            End Try

            ' The results arrays are built from aSFamily and aSMiasm in their loaded order, before
            ' the sorts below. Each entry takes the first family name and gets a fresh, empty
            ' ArrayList.
            ReDim aSFamilyResults(aSFamily.GetUpperBound(0))
            For nCount = 0 To aSFamily.GetUpperBound(0)
                aSFamilyResults(nCount).Word = aSFamily(nCount).FamilyName(0)
                aSFamilyResults(nCount).aLinkWord = New ArrayList
                ' The kingdom code is lowercased first, so "P" and "p" both take nPlMod. An
                ' unknown code gets a neutral factor of 1.
                Select Case aSFamily(nCount).Kingdom.ToLower
                    Case "p"
                        aSFamilyResults(nCount).nFactor = nPlMod
                    Case "a"
                        aSFamilyResults(nCount).nFactor = nAnMod
                    Case "m"
                        aSFamilyResults(nCount).nFactor = nMiMod
                    Case "o"
                        aSFamilyResults(nCount).nFactor = nOtMod
                    Case Else
                        aSFamilyResults(nCount).nFactor = 1
                End Select
            Next nCount
            ' Every miasm gets the neutral factor 1, since miasms have no kingdom.
            ReDim aSMiasmResults(aSMiasm.GetUpperBound(0))
            For nCount = 0 To aSMiasm.GetUpperBound(0)
                aSMiasmResults(nCount).Word = aSMiasm(nCount).MiasmName
                aSMiasmResults(nCount).aLinkWord = New ArrayList
                aSMiasmResults(nCount).nFactor = 1
            Next nCount

            ' The three record tables are put in the order defined by the clsWdCompare comparers.
            ' The ID lookups below scan linearly, so they do not depend on this order.
            Array.Sort(aSFamily, New clsWdCompare.FamTabSorter)
            Array.Sort(aSMiasm, New clsWdCompare.MiasmTabSorter)
            Array.Sort(aSRemedy, New clsWdCompare.RemTabSorter)

            ' The plain string sort brings link rows that begin with the same text before the
            ' first colon next to each other. The run counting below depends on that. The rows are
            ' re-sorted with IDSorter only after counting.
            Array.Sort(aSLink)
            Dim i2 As Int32
            ' -1 means "no group started yet", which keeps the first row from saving a count for a
            ' nonexistent previous family.
            i = -1

            For i2 = 0 To aSLink.GetUpperBound(0)

                ' The leading ID text is compared with the Int32 i through implicit conversion.
                ' For rows "5:a", "5:b", "7:c": the first sets i to 5 and nw2 to 1, and the second
                ' raises nw2 to 2. The third saves 2 on family 5 and starts 7 at 1. The final loop
                ' then saves 1 on family 7.
                If i <> aSLink(i2).Split(":")(0) Then
                    If i > -1 Then
                        'save the word count for the previous one
                        ' Attach new wordcount to array
                        For t = 0 To aSFamily.GetUpperBound(0)
                            ' Only the first family with a matching ID receives the count.
                            ' Families with no link rows keep their existing nWordCount.
                            If aSFamily(t).FamilyID = i Then
                                aSFamily(t).nWordCount = nw2
                                Exit For
                            End If
                        Next t
                    End If

                    i = aSLink(i2).Split(":")(0)
                    nw2 = 1
                Else
                    nw2 = nw2 + 1
                End If
            Next i2
            ' Attach new wordcount to array
            For t = 0 To aSFamily.GetUpperBound(0)
                If aSFamily(t).FamilyID = i Then
                    aSFamily(t).nWordCount = nw2
                    Exit For
                End If
            Next t

            ' The counters are reset so the miasm pass starts with no open group and no
            ' carried-over count from the family pass.
            i = -1
            nw2 = 0

            ' This is the same run-length count as above, applied to aSMLink rows by their leading
            ' miasm ID. It writes nWordCount on the first matching aSMiasm entry.
            For i2 = 0 To aSMLink.GetUpperBound(0)
                If i <> aSMLink(i2).Split(":")(0) Then
                    If i > -1 Then
                        'save the word count for the previous one

                        ' Attach new wordcount to array
                        For t = 0 To aSMiasm.GetUpperBound(0)
                            If aSMiasm(t).MiasmID = i Then
                                aSMiasm(t).nWordCount = nw2
                                Exit For
                            End If
                        Next t
                    End If
                    i = aSMLink(i2).Split(":")(0)
                    nw2 = 1
                Else
                    nw2 = nw2 + 1
                End If
            Next i2
            ' Attach new wordcount to array
            For t = 0 To aSMiasm.GetUpperBound(0)
                If aSMiasm(t).MiasmID = i Then
                    aSMiasm(t).nWordCount = nw2
                    Exit For
                End If
            Next t

            ' Repaints the form before the two link lists are re-sorted.
            Refresh()
            Dim ids As New clsWdCompare.IDSorter
            ' One IDSorter instance orders both link lists now that the counting no longer needs
            ' the plain string order.
            Array.Sort(aSLink, ids)
            Array.Sort(aSMLink, ids)

        Catch exe As Exception
            MsgBox(exe.Message & " in GetReference")



        Finally
            ' Runs on success, on reported errors, and after the fallback, so the decrypted
            ' Output.dec never remains in the application folder once this method returns.
            File.Delete(sAppPath & "Output.dec")
        End Try

    End Sub

End Class
