' Holds the application's shared state and its startup path: Main checks the license, then shows
' the main form modally. Settings come from Families.ini through the kernel32 profile-string
' calls, with typed readers for integers, singles, strings, booleans and fonts. Noise words,
' cross-references and localised strings are loaded from data files into module-level ArrayLists
' that the rest of the program reads. sAppPath must be set before any settings or data-file
' routine runs, because each one builds its path by plain concatenation. StemBinarySearch matches
' a word against a result list by simple suffix variants.
Imports System.Drawing.Printing
Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices
Imports Families.Security.WinTrust
Imports TXTextControl.DocumentServer.Spelling
Module Module1
    Friend fb As New frmBusy
    Friend aSFamilyResults() As FamilyCtr
    Friend aSMiasmResults() As FamilyCtr
    Friend sFilename As String = ""
    Friend sAppPath As String
    ''' <summary>
    ''' CheckLimeTrial reassigns this whenever it completes, so the True default only holds until
    ''' that call.
    ''' </summary>
    Friend bSankSys As Boolean = True
    ''' <summary>
    ''' GetLocalString treats 0 as column 0 and any n above 0 as column n-1, so 0 and 1 both return
    ''' the key column itself.
    ''' </summary>
    Friend nLangNum As Integer
    Friend asLang() As String
    ''' <summary>
    ''' Filled by LoadNoise from NoiseSS.dat, and that file is rewritten from a form list by
    ''' WriteNoise.
    ''' </summary>
    Friend sNoise As New ArrayList
    ''' <summary>
    ''' LoadSynonyms appends every line of XRef.dat here without clearing first, so a second call
    ''' adds each line again.
    ''' </summary>
    Friend aCross As New ArrayList
    ''' <summary>
    ''' Each element is a String() made by splitting one LocData.dat line on ':'. Column 0 is the
    ''' lookup key, and GetLocalString binary-searches on it, so the file's lines must be sorted by
    ''' that key under text comparison.
    ''' </summary>
    Friend asLocValue As New ArrayList
    ''' <summary>
    ''' ANSI profile read: it returns the number of characters copied into lpReturnedString, not
    ''' counting the terminator, and the readers below use that count to cut the padded buffer.
    ''' </summary>
    Public Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer

    Public Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
    Friend aSFamily() As FamilyTable
    Friend aSMiasm() As MiasmTable
    Friend aSRemedy() As RemedyTable
    Friend aSWord() As String
    Friend aSMWord() As String
    Friend aSLink() As String
    Friend aSMLink() As String
    Friend sFullText As String
    Friend aWordList As ArrayList
    Friend bSynonyms As Boolean
    Friend bTotalCount As Boolean
    Friend bIncColour As Boolean
    Friend bCaseMode As Boolean
    Friend nCaseMode As Integer
    Friend nPlMod As Single
    Friend nMiMod As Single
    Friend nAnMod As Single
    Friend nOtMod As Single
    Friend fEnc As System.Text.Encoding

    Friend fm As New Form1
    Friend bFull As Boolean = False
    Friend nPWd As Single
    Friend nMWd As Single
    Friend nAWd As Single
    Friend nPMod As Single
    Friend nMMod As Single
    Friend nAMod As Single
    Friend nPOR As Single
    Friend nMOR As Single
    Friend nAOR As Single
    Friend alKingdom() As Families.FamilyCtr
    Friend sFingerPrint As String
    Friend dpix As Single
    Friend dpiy As Single
    Friend nKingdomModifier As Integer
    Friend nAWords As Integer
    Friend nMWords As Integer
    Friend nPWords As Integer
    Friend nOWords As Integer
    Friend nTotalFamWords As Integer
    Friend swWord() As StressWord
    Friend isLimeActivated As Boolean
    Friend sLime() As String

    Friend aTPHighLight As New ArrayList
    Friend aPSHighLight As New ArrayList
    Friend aFHighLight As New ArrayList
    Friend aRHighLight As New ArrayList
    Friend aTPWords As New ArrayList
    Friend aPSWords As New ArrayList
    Friend aFWords As New ArrayList
    Friend aRWords As New ArrayList
    Friend sFindRx As String = ""

    Sub Main()
        ' Set before CheckLimeTrial, which makes the first TurboActivate calls.
        TurboActivate.VersionGUID = "YOUR-TURBOACTIVATE-VERSION-GUID"

        ' Runs before the form is shown, so isLimeActivated and bSankSys are assigned by the time
        ' the main form opens.
        CheckLimeTrial()
        bFull = True
        Try
            ' Exceptions from the dialog are shown in a message, then Main returns and the application exits.
            If Not fm.Visible Then fm.ShowDialog()
        Catch ex As Exception
            MsgBox(ex.Message, , "Main")
        End Try


    End Sub


#Region "Dec dll"

    ''' <summary>
    ''' Native cdecl entry points in BookDecrypt.dll. With no CharSet given, String arguments are
    ''' marshalled as ANSI and the Boolean result as a 4-byte Win32 BOOL.
    ''' </summary>
    <DllImport("BookDecrypt.dll", EntryPoint:="Decrypt", CallingConvention:=CallingConvention.Cdecl)>
    Public Function Decrypt(ByVal sSource As String, ByVal sDest As String, ByVal nChap As Integer, ByVal nSect As Integer, ByVal nPara As Integer) As Boolean
    End Function

    <DllImport("BookDecrypt.dll", EntryPoint:="DecryptMulti", CallingConvention:=CallingConvention.Cdecl)>
    Public Function DecryptMulti(ByVal sSource As String, ByVal sDest As String, ByVal sHits As String) As Boolean
    End Function

    <DllImport("BookDecrypt.dll", EntryPoint:="GetLastErrorCode", CallingConvention:=CallingConvention.Cdecl)>
    Public Function GetLastErrorCode() As Integer
    End Function

#End Region


    ''' <summary>
    ''' Initialize sets every field except ob to an empty string or zero, so the string fields read
    ''' as "" rather than Nothing.
    ''' </summary>
    Structure LVBuilder
        Dim si0 As String
        Dim ni1 As Single
        Dim ni2 As Single
        Dim ni3 As Single
        Dim ob As Object
        Dim si1 As String
        Dim tag As String
        Dim syn As String
        Dim sSize As String
        Dim nSize As Integer

        Sub Initialize()
            si0 = ""
            ni1 = 0
            ni2 = 0
            ni3 = 0
            si1 = ""
            tag = ""
            syn = ""
            sSize = ""
            nSize = 0
        End Sub

    End Structure

    Structure FamilyData
        Dim Node As String
        Dim Words As String
    End Structure

    ''' <summary>
    ''' aLinkWord holds MatchWord items, and TotalCount adds up their nCount values; for example,
    ''' two items with counts 3 and 4 give 7.
    ''' </summary>
    Structure FamilyCtr
        Dim Word As String
        Dim srchWord As String
        Dim sMatchWord As String
        Dim nFactor As Single
        Dim aLinkWord As ArrayList
        Dim nPeak As Single
        Public Function TotalCount() As Integer
            ' A new FamilyCtr has aLinkWord = Nothing, and an item may not be a MatchWord; either
            ' case throws inside the loop and the result is 0, not a partial sum.
            Try
                For i As Integer = 0 To aLinkWord.Count - 1
                    TotalCount += CType(aLinkWord(i), MatchWord).nCount
                Next
            Catch
                Return 0
            End Try
        End Function
    End Structure

    Structure MatchWord
        Dim sRoot As String
        Dim sWord As String
        Dim nCount As Integer
    End Structure

    ''' <summary>
    ''' initialize gives FamilyName three slots, indices 0 to 2, each Nothing until assigned.
    ''' </summary>
    Structure FamilyTable
        Dim FamilyID As Integer
        Dim FamilyName() As String
        Dim Kingdom As String
        Dim Sankarans As Boolean
        Dim Description As String
        Dim nWordCount As Integer
        Public Sub initialize()
            ReDim FamilyName(2)
        End Sub
    End Structure

    Structure MiasmTable
        Dim MiasmID As Integer
        Dim MiasmName As String
        Dim Description As String
        Dim nWordCount As Integer
    End Structure

    Structure RemedyTable
        Dim RemedyID As Integer
        Dim Abbrev As String
        Dim Long_Name As String
        Dim Common_name As String
        Dim Statetype As Integer
        Dim FamilyTheme As Integer
        Dim FamilyTheme2 As Integer
        Dim FamilyTheme3 As Integer
        Dim FamilyTheme4 As Integer
        Dim FamilyTheme5 As Integer
        Dim FamilyTheme6 As Integer
        Dim FamilyTheme7 As Integer
        Dim FamilyTheme8 As Integer
        Dim FamilyTheme9 As Integer
        Dim Sensation As String
        Dim German_Sensation As String
        Dim nSize As Integer
        Dim sSize As String
        ''' <summary>
        ''' Counts the non-zero theme IDs that pass IncludeColours and never returns less than 1.
        ''' Example with bIncColour False, FamilyTheme 6012 and FamilyTheme2 305: 6012\1000 = 6 is
        ''' excluded and 305 counts, giving 1. With no themes at all the result is still 1.
        ''' </summary>
        Public Function famCt() As Integer
            If FamilyTheme > 0 And IncludeColours(bIncColour, FamilyTheme) Then famCt += 1
            If FamilyTheme2 > 0 And IncludeColours(bIncColour, FamilyTheme2) Then famCt += 1
            If FamilyTheme3 > 0 And IncludeColours(bIncColour, FamilyTheme3) Then famCt += 1
            If FamilyTheme4 > 0 And IncludeColours(bIncColour, FamilyTheme4) Then famCt += 1
            If FamilyTheme5 > 0 And IncludeColours(bIncColour, FamilyTheme5) Then famCt += 1
            If FamilyTheme6 > 0 And IncludeColours(bIncColour, FamilyTheme6) Then famCt += 1
            If FamilyTheme7 > 0 And IncludeColours(bIncColour, FamilyTheme7) Then famCt += 1
            If FamilyTheme8 > 0 And IncludeColours(bIncColour, FamilyTheme8) Then famCt += 1
            If FamilyTheme9 > 0 And IncludeColours(bIncColour, FamilyTheme9) Then famCt += 1
            If famCt < 1 Then famCt = 1
        End Function

    End Structure

    ''' <summary>
    ''' The Integer default is passed as its string form. The 255-character buffer holds at most 254
    ''' characters of value. A non-numeric value throws from CLng back to the caller. Example: "12"
    ''' gives a length of 2, and "12" converts to 12.
    ''' </summary>
    Function GetDefaultLng(ByVal sAppName As String, ByVal sKeyName As String, ByVal nDefault As Integer) As Integer
        Dim nStrLen As Integer
        Dim sTemp As String = Space(255)
        nStrLen = GetPrivateProfileString(sAppName, sKeyName, nDefault, sTemp, 255, sAppPath & "Families.ini")
        Return CLng(sTemp.Substring(0, nStrLen))
    End Function

    ''' <summary>
    ''' Makes the stored decimal separator match the current culture before converting. Example
    ''' under a ',' culture: "1.5" has no ',' but has '.', so it becomes "1,5" and then 1.5. A value
    ''' that already uses the culture's separator, or has none, converts as is.
    ''' </summary>
    Function GetDefaultSng(ByVal sAppName As String, ByVal sKeyName As String, ByVal nDefault As Integer) As Single
        Dim nStrLen As Integer
        Dim sTemp As String = Space(255)
        nStrLen = GetPrivateProfileString(sAppName, sKeyName, nDefault, sTemp, 255, sAppPath & "Families.ini")
        Dim strDecSep As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        sTemp = sTemp.Substring(0, nStrLen)

        If sTemp.IndexOf(strDecSep) > -1 Then
            Return CType(sTemp, Single)
        ElseIf sTemp.IndexOf(".") > -1 Then
            Return CType(sTemp.Substring(0, nStrLen).Replace(".", strDecSep), Single)
        ElseIf sTemp.IndexOf(",") > -1 Then
            Return CType(sTemp.Substring(0, nStrLen).Replace(",", strDecSep), Single)
        Else
            Return CType(sTemp, Single)
        End If

    End Function

    ''' <summary>
    ''' Returns the value trimmed to the length the API reports, or nDefault when the key or section
    ''' is absent, cut to 254 characters at most.
    ''' </summary>
    Function GetDefaultStr(ByVal sAppName As String, ByVal sKeyName As String, ByVal nDefault As String) As String

        Dim nStrLen As Integer
        Dim sTemp As String = Space(255)
        nStrLen = GetPrivateProfileString(sAppName, sKeyName, nDefault, sTemp, 255, sAppPath & "Families.ini")
        Return sTemp.Substring(0, nStrLen)

    End Function

    ''' <summary>
    ''' The Boolean default reaches the API as "True" or "False". The value converts with VB's
    ''' string-to-Boolean rules, so "True", "False" and numeric text work and anything else throws.
    ''' </summary>
    Function GetDefaultBool(ByVal sAppName As String, ByVal sKeyName As String, ByVal nDefault As Boolean) As Boolean
        Dim nStrLen As Integer
        Dim sTemp As String = Space(255)
        nStrLen = GetPrivateProfileString(sAppName, sKeyName, nDefault, sTemp, 255, sAppPath & "Families.ini")
        Return CType(sTemp.Substring(0, nStrLen), Boolean)
    End Function

    ''' <summary>
    ''' Reads a value in the format SaveFontSettings writes,
    ''' "Name;&lt;face&gt;;&lt;size&gt;;&lt;bold&gt;;&lt;italic&gt;;&lt;underline&gt;", and replaces
    ''' fnt through the ByRef parameter.
    ''' </summary>
    Public Sub LoadFontSettings(ByVal sKeyName As String, ByRef fnt As Font)
        Dim bBold As Boolean
        Dim bI As Boolean
        Dim bUL As Boolean
        Dim sName As String
        Dim nSize As Single
        Dim sSplit() As String
        Dim sTemp As New StringBuilder
        Dim nStyle As FontStyle = FontStyle.Regular
        'default settings
        sTemp.Append("Name;Arial;10;False;False;False")

        Dim sSeg As String = GetDefaultStr("Font Settings", sKeyName, sTemp.ToString)
        sSplit = sSeg.Split(";")

        Try
            ' A value that does not start with "Name" or does not have exactly six fields is
            ' replaced by the Arial 10 default before parsing.
            If sSplit(0) <> "Name" Or sSplit.GetUpperBound(0) <> 5 Then
                sSplit = sTemp.ToString.Split(";")
            End If
            sName = sSplit(1)
            ' Formatting 0.5 in the current culture shows which decimal separator it uses ("0.5"
            ' or "0,5"), and the other separator is then swapped in. Example: "10,5" saved under a
            ' ',' culture and read under a '.' culture becomes "10.5", which is 10.5.
            Dim sDecSep As String = 0.5.ToString
            Dim sFromDecSep As String
            Dim sToDecSep As String

            If sDecSep.IndexOf(".") > -1 Then
                sFromDecSep = ","
                sToDecSep = "."
            ElseIf sDecSep.IndexOf(",") > -1 Then
                sFromDecSep = "."
                sToDecSep = ","
            Else
                ' For a separator that is neither '.' nor ',', the text between the leading 0 and
                ' the trailing 5 is taken, and no swap is made.
                sFromDecSep = sDecSep.Substring(1, sDecSep.Length - 2)
                sToDecSep = sFromDecSep
            End If

            If sSplit(2).IndexOf(sFromDecSep) > -1 Then
                sSplit(2) = sSplit(2).Replace(sFromDecSep, sToDecSep)
            End If
            nSize = CType(sSplit(2), Single)
            bBold = CType(sSplit(3), Boolean)
            bI = CType(sSplit(4), Boolean)
            bUL = CType(sSplit(5), Boolean)
            ' Bold, Italic and Underline are distinct flag bits, so adding them gives the same
            ' result as combining them with Or.
            If bBold Then nStyle += FontStyle.Bold
            If bI Then nStyle += FontStyle.Italic
            If bUL Then nStyle += FontStyle.Underline
            fnt = New Font(sName, nSize, nStyle)

        Catch
            sSplit = sTemp.ToString.Split(";")
            sName = sSplit(1)
            nSize = CType(sSplit(2), Single)
            bBold = CType(sSplit(3), Boolean)
            bI = CType(sSplit(4), Boolean)
            bUL = CType(sSplit(5), Boolean)
            If bBold Then nStyle += FontStyle.Bold
            If bI Then nStyle += FontStyle.Italic
            If bUL Then nStyle += FontStyle.Underline
            fnt = New Font(sName, nSize, nStyle)
        End Try
    End Sub

    ''' <summary>
    ''' Size is concatenated with current-culture formatting, so the decimal separator written
    ''' depends on the culture; LoadFontSettings handles that. The booleans are written as "True" or
    ''' "False".
    ''' </summary>
    Public Sub SaveFontSettings(ByVal sKeyName As String, ByVal fnt As Font)
        Dim nStrLen As Integer
        Dim sTemp As New StringBuilder
        With fnt
            sTemp.Append("Name;" & .Name & ";")
            sTemp.Append(.Size & ";" & .Bold)
            sTemp.Append(";" & .Italic & ";" & .Underline)

            nStrLen = WritePrivateProfileString("Font Settings", sKeyName, sTemp.ToString, sAppPath & "Families.ini")
        End With
    End Sub

    ''' <summary>
    ''' Clears the list first, so each call replaces its contents. A missing file leaves the list
    ''' empty. On a read error a message is shown and the words read so far are kept.
    ''' </summary>
    Public Sub LoadNoise()
        sNoise.Clear()
        If File.Exists(sAppPath & "NoiseSS.dat") Then
            Dim fs As New FileStream(sAppPath & "NoiseSS.dat", FileMode.Open)
            ' ReadString expects length-prefixed strings in the system ANSI encoding, the same
            ' format WriteNoise produces.
            Dim r As New BinaryReader(fs, System.Text.Encoding.Default)
            Try
                While r.BaseStream.Position < r.BaseStream.Length
                    sNoise.Add(r.ReadString)
                End While
            Catch ex As Exception
                MsgBox(ex.Message, , "LoadNoise 1")
            Finally
                r.Close()
                fs.Close()
            End Try
        End If
    End Sub

    Public Sub WriteNoise(ByVal fn As frmNoise)
        ' The file is deleted first because OpenOrCreate does not truncate, so a shorter list
        ' would otherwise leave old bytes after the new data.
        If File.Exists(sAppPath & "NoiseSS.dat") Then Kill(sAppPath & "NoiseSS.dat")
        Dim fs As New FileStream(sAppPath & "NoiseSS.dat", FileMode.OpenOrCreate)
        Dim w As New BinaryWriter(fs, System.Text.Encoding.Default)
        For i As Integer = 0 To fn.lstNoise.Items.Count - 1
            ' Empty items are skipped, so blank entries in the list never reach the file.
            If Len(fn.lstNoise.Items(i)) > 0 Then
                w.Write(fn.lstNoise.Items(i))
            End If
        Next
        w.Close()
        fs.Close()
    End Sub

    ''' <summary>
    ''' Reads XRef.dat line by line into aCross. If the file is missing or unreadable, a message is
    ''' shown and the lines already added remain.
    ''' </summary>
    Public Sub LoadSynonyms()
        Try
            Dim nF As Integer
            Dim i As Integer
            Try
                nF = FreeFile()
                FileOpen(nF, sAppPath & "XRef.dat", OpenMode.Input)
                i = -1
                While Not EOF(nF)
                    aCross.Add(LineInput(nF))
                End While
                FileClose(nF)
            Catch ex As Exception
                MsgBox(ex.Message, , "LoadSynonyms")
            End Try
        Finally

        End Try


    End Sub

    ''' <summary>
    ''' The first line is split on ':' into asLang. Each later line becomes one String() in
    ''' asLocValue. Any error is ignored and leaves whatever was loaded so far.
    ''' </summary>
    Public Sub LoadLocalString()
        Dim nF As Integer
        Try
            nF = FreeFile()
            FileOpen(nF, sAppPath & "LocData.dat", OpenMode.Input, OpenAccess.Read)
            If Not EOF(nF) Then
                Dim sTemp As String = LineInput(nF)
                asLang = sTemp.Split(CType(":"c, Char))
                asLocValue = New ArrayList
                While Not EOF(nF)
                    sTemp = LineInput(nF)
                    Dim sSplit() As String = sTemp.Split(CType(":"c, Char))
                    asLocValue.Add(sSplit)
                End While
            End If
        Catch
        Finally
            ' Runs even when FileOpen failed; the Finally makes sure the handle opened by FileOpen
            ' is released after a read error.
            FileClose(nF)
        End Try
    End Sub

    ''' <summary>
    ''' Looks up a localised string by binary search on column 0 using case-insensitive text
    ''' comparison. Empty input and "-" come back unchanged, as does any key that is not found.
    ''' </summary>
    Public Function GetLocalString(ByVal Searched As String) As String
        Try

            If Searched.Length = 0 Then Return Searched
            If Searched = "-" Then Return Searched
            Dim intLow As Integer = 0
            Dim intHigh As Integer = (asLocValue.Count - 1)
            Dim intMiddle As Integer
            Dim intSearch As Integer = -1
            While intLow <= intHigh
                ' StrComp returns exactly -1, 0 or 1, so the three cases cover every comparison
                ' result.
                intMiddle = (intHigh + intLow) \ 2
                Select Case StrComp(asLocValue(intMiddle)(0), Searched, CompareMethod.Text)
                    Case 0  ' Array element matches the passed string.
                        intSearch = intMiddle
                        Exit While
                    Case -1 ' Array element less than the passed string.
                        intLow = intMiddle + 1
                    Case 1  ' Array element greater than the passed string.
                        intHigh = intMiddle - 1
                End Select
            End While
            If intSearch >= 0 And intSearch <= (asLocValue.Count - 1) Then
                If nLangNum > 0 Then
                    ' Example: with nLangNum = 3, column 2 of the matched row is returned. A row
                    ' too short for that column throws, and the Catch returns the input instead.
                    Return asLocValue(intSearch)(nLangNum - 1)
                Else
                    Return asLocValue(intSearch)(0)
                End If
            Else
                Return Searched
            End If
        Catch
            Return Searched
        End Try
    End Function

    ''' <summary>
    ''' IDs from 6000 to 6999 (ID\1000 = 6) are excluded unless bInc is True. For example, 6123
    ''' gives False and 5123 gives True when bInc is False.
    ''' </summary>
    Public Function IncludeColours(ByVal bInc As Boolean, ByVal ID As Integer) As Boolean
        Return bInc Or ID \ 1000 <> 6
    End Function

    ''' <summary>
    ''' Despite its name, scans every FamilyCtr in alist in order and records the index of each one
    ''' whose Word matches sTemp, ignoring case, either directly or through a simple suffix variant
    ''' in either direction. Indices are written into aNum from position 0 upward, so matches
    ''' overwrite its earlier contents. If nothing matches, aNum is left as passed.
    ''' </summary>
    Public Sub StemBinarySearch(ByVal alist As ArrayList, ByVal sTemp As String, ByVal lvf As clsWdCompare.FamilyFinder, ByRef aNum As Integer())
        Dim intLow As Integer
        Dim intMiddle As Integer
        Dim intSearch As Integer = -1
        Dim intHigh As Integer

        Dim lWord As String
        Dim lvi As FamilyCtr
        For intMiddle = 0 To alist.Count - 1
            lvi = CType(alist(intMiddle), FamilyCtr)
            lWord = lvi.Word
            ' The list word is the root here. A root ending in "e" such as "hope" matches "hopes",
            ' "hoped" and "hoping" (the e is dropped before "ing"). Any other root such as "walk"
            ' matches "walkes", "walks", "walked" and "walking".
            If lWord.EndsWith("e") Then
                If String.Compare(lWord, sTemp, True) = 0 Then
                    intSearch += 1
                    ReDim Preserve aNum(intSearch)
                    aNum(intSearch) = intMiddle
                End If
                If String.Compare(lWord & "s", sTemp, True) = 0 Then
                    intSearch += 1
                    ReDim Preserve aNum(intSearch)
                    aNum(intSearch) = intMiddle
                End If
                If String.Compare(lWord & "d", sTemp, True) = 0 Then
                    intSearch += 1
                    ReDim Preserve aNum(intSearch)
                    aNum(intSearch) = intMiddle
                End If
                ' lWord ends with "e", so it has at least one character and the Substring call
                ' cannot go negative.
                If String.Compare(lWord.Substring(0, lWord.Length - 1) & "ing", sTemp, True) = 0 Then
                    intSearch += 1
                    ReDim Preserve aNum(intSearch)
                    aNum(intSearch) = intMiddle
                End If

            Else
                If String.Compare(lWord, sTemp, True) = 0 Then
                    intSearch += 1
                    ReDim Preserve aNum(intSearch)
                    aNum(intSearch) = intMiddle
                End If
                If String.Compare(lWord & "es", sTemp, True) = 0 Then
                    intSearch += 1
                    ReDim Preserve aNum(intSearch)
                    aNum(intSearch) = intMiddle
                End If
                If String.Compare(lWord & "s", sTemp, True) = 0 Then
                    intSearch += 1
                    ReDim Preserve aNum(intSearch)
                    aNum(intSearch) = intMiddle
                End If
                If String.Compare(lWord & "ed", sTemp, True) = 0 Then
                    intSearch += 1
                    ReDim Preserve aNum(intSearch)
                    aNum(intSearch) = intMiddle
                End If
                If String.Compare(lWord & "ing", sTemp, True) = 0 Then
                    intSearch += 1
                    ReDim Preserve aNum(intSearch)
                    aNum(intSearch) = intMiddle
                End If
            End If
            ' The same suffix rules in reverse: sTemp is treated as the root and the list word as
            ' the inflected form, so "hope" finds a list entry "hoping".
            If sTemp.EndsWith("e") Then
                If String.Compare(sTemp & "s", lWord, True) = 0 Then
                    intSearch += 1
                    ReDim Preserve aNum(intSearch)
                    aNum(intSearch) = intMiddle
                End If
                If String.Compare(sTemp & "d", lWord, True) = 0 Then
                    intSearch += 1
                    ReDim Preserve aNum(intSearch)
                    aNum(intSearch) = intMiddle
                End If
                If String.Compare(sTemp.Substring(0, sTemp.Length - 1) & "ing", lWord, True) = 0 Then
                    intSearch += 1
                    ReDim Preserve aNum(intSearch)
                    aNum(intSearch) = intMiddle
                End If
            Else
                If String.Compare(sTemp & "es", lWord, True) = 0 Then
                    intSearch += 1
                    ReDim Preserve aNum(intSearch)
                    aNum(intSearch) = intMiddle
                End If
                If String.Compare(sTemp & "s", lWord, True) = 0 Then
                    intSearch += 1
                    ReDim Preserve aNum(intSearch)
                    aNum(intSearch) = intMiddle
                End If
                If String.Compare(sTemp & "ed", lWord, True) = 0 Then
                    intSearch += 1
                    ReDim Preserve aNum(intSearch)
                    aNum(intSearch) = intMiddle
                End If
                If String.Compare(sTemp & "ing", lWord, True) = 0 Then
                    intSearch += 1
                    ReDim Preserve aNum(intSearch)
                    aNum(intSearch) = intMiddle
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same as GetDefaultStr, but the ini path comes from the executable's directory rather than
    ''' sAppPath, so the two can read different files if sAppPath points elsewhere.
    ''' </summary>
    Public Function GetStringValue(ByVal sAppName As String, ByVal sKeyName As String, ByVal sDefault As String) As String
        Dim nStrLen As Integer
        Dim sTemp As String = Space(255)
        nStrLen = GetPrivateProfileString(sAppName, sKeyName, sDefault, sTemp, 255, My.Application.Info.DirectoryPath & Path.DirectorySeparatorChar & "Families.ini")
        Dim Ret As String = sTemp.Substring(0, nStrLen)
        Return Ret
    End Function

    Structure StressWord
        Dim sWord As String
        Dim nKWeight As Integer
        Dim nFWeight As Integer
    End Structure

#Region "TurboActivate"

    ''' <summary>
    ''' Uses TurboActivate to decide between the licensed and trial modes. Genuine,
    ''' GenuineFeaturesChanged and InternetError all count as activated. NotGenuine also removes any
    ''' activation still on the machine. A licensed run then checks the DLL signature and reads the
    ''' "sankaran" feature. An unlicensed run starts the trial and, when bShow is True, shows the
    ''' trial form.
    ''' </summary>
    Friend Sub CheckLimeTrial(Optional ByVal bShow As Boolean = True)
        Dim bTrialOK As Boolean
        Dim licret As IsGenuineResult = IsGenuineResult.NotGenuine

        Try
            licret = TurboActivate.IsGenuine(0, 3, True, False)
            If licret = IsGenuineResult.InternetError Then
                Dim sMsg As String
                sMsg = "Families needs to check the validity of your license on a regular basis."
                sMsg &= vbCrLf & "Unable to check your license at this time. Probably you internet connection was not available."
                sMsg &= vbCrLf & "Families will continue to run for 14 days before it needs to check online."
                sMsg &= vbCrLf & "To ensure continued operation of Families please ensure you connect to the internet before running Families within this period."
                MessageBox.Show(sMsg)
            ElseIf licret = IsGenuineResult.NotGenuine Then
                'deactivate any stale licenses that may be floating around
                Try
                    If TurboActivate.IsActivated Then
                        TurboActivate.Deactivate(False)
                    End If
                Catch ex As Exception

                End Try
            End If
            If licret = IsGenuineResult.Genuine OrElse licret = IsGenuineResult.GenuineFeaturesChanged OrElse _
                licret = IsGenuineResult.InternetError Then
                bTrialOK = True
            End If

            ' If IsGenuine throws a TurboActivateException, this assignment is skipped, so
            ' isLimeActivated keeps its previous value, which is False on the first call.
            isLimeActivated = bTrialOK
        Catch ex As TurboActivateException
            MessageBox.Show("Failed to check if activated: " & ex.Message)
        End Try
        If isLimeActivated Then
            Dim bVerified As Boolean
            ' Checks the embedded Authenticode signature of the TurboActivate library next to the
            ' executable. If the check fails, End stops the process at once, without running any
            ' further code.
            bVerified = WinTrust.VerifyEmbeddedSignature(My.Application.Info.DirectoryPath & Path.DirectorySeparatorChar & "TurboActivate.dll")
            If Not bVerified Then
                MsgBox("Hardware protection not detected.  Contact Draleza.", )
                End
            End If
            If licret = IsGenuineResult.InternetError Then
            End If

            Dim svValue As String
            Try
                svValue = TurboActivate.GetFeatureValue("sankaran")

                ' An empty feature value gives False. Text that cannot convert to Boolean throws,
                ' and the Catch also sets False.
                If svValue.Length > 0 Then
                    bSankSys = CType(svValue, Boolean)
                Else
                    bSankSys = False
                End If
            Catch
                bSankSys = False
            End Try

        Else
            ' The trial is started with the per-user flag, and Sankaran features are turned off
            ' for trial use.
            TurboActivate.UseTrial(TurboActivate.TA_Flags.TA_USER)
            bSankSys = False
            ' Callers can pass bShow False to re-check the license without showing the trial
            ' dialog.
            If bShow Then
                Dim fTrial As New frmTrial
                fTrial.ShowDialog()

            End If
        End If
    End Sub

#End Region

End Module
