Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports Families

' The start path: licence check, reference base and INI settings. Module1's fields are shared, so
' these tests stay in one class (run one after another). Touching Module1 constructs Form1.
Public Class StartTests
    Implements IDisposable

    ''' <summary>
    ''' Read when the instance is built, so Dispose can put the shared path back.
    ''' </summary>
    Private ReadOnly sOldPath As String = Module1.sAppPath
    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test gets its own empty temporary
    ''' folder.
    ''' </summary>
    Private ReadOnly sDir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()) & Path.DirectorySeparatorChar

    Public Sub New()
        Directory.CreateDirectory(sDir)
        ' With sAppPath on an empty folder, each settings test starts with no Families.ini.
        Module1.sAppPath = sDir
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Module1.sAppPath = sOldPath
        ' Deletes the folder recursively, together with any Families.ini a test wrote.
        Directory.Delete(sDir, True)
    End Sub

    <Fact>
    Public Sub GetReference_FillsTheTablesFromTheShippedSample()
        ' Overrides the temporary folder with the output directory holding the sample files;
        ' Dispose still restores the old path.
        Module1.sAppPath = AppDomain.CurrentDomain.BaseDirectory.TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
        Module1.nLangNum = 1
        ' Without the native stand-in GetReference would stop in a message box; this fails instead.
        Module1.Decrypt("", "", 0, 0, 0)

        GetType(Form1).GetMethod("GetReference", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Module1.fm, Nothing)

        ' Eight families, two in each of four kingdoms; sorting makes the check independent of
        ' file order.
        Assert.Equal({"A", "A", "M", "M", "O", "O", "P", "P"}, Module1.aSFamily.Select(Function(f) f.Kingdom).OrderBy(Function(k) k))
        Dim snakes As Module1.FamilyTable = Module1.aSFamily.Single(Function(f) f.FamilyID = 3001)
        Assert.Equal({"Snakes", "Schlangen", "Serpentes"}, snakes.FamilyName)
        Assert.True(snakes.Sankarans)
        Assert.Equal(2, snakes.nWordCount)
        Assert.Equal(3, Module1.aSFamily.Single(Function(f) f.FamilyID = 1001).nWordCount)
        Assert.Equal(8, Module1.aSFamilyResults.Length)
        Assert.Equal(14, Module1.aSWord.Length)
        ' The entry at index 13 starts with that index.
        Assert.Equal("13:red", Module1.aSWord(13))
        Assert.Equal(19, Module1.aSLink.Length)

        ' Miasm IDs 0 to 9 each appear exactly once.
        Assert.Equal(Enumerable.Range(0, 10), Module1.aSMiasm.Select(Function(m) m.MiasmID).OrderBy(Function(n) n))
        Assert.Equal(2, Module1.aSMiasm.Single(Function(m) m.MiasmName = "Tubercular").nWordCount)
        Assert.Equal(14, Module1.aSMWord.Length)
        Assert.Equal(17, Module1.aSMLink.Length)

        Assert.Equal(13, Module1.aSRemedy.Length)
        Dim colour As Module1.RemedyTable = Module1.aSRemedy.Single(Function(r) r.Abbrev = "Col-r.")
        Assert.Equal(2, colour.Statetype)
        ' The three theme fields of one remedy are compared together as an array.
        Assert.Equal({6001, 1001, 0}, {colour.FamilyTheme, colour.FamilyTheme2, colour.FamilyTheme9})
        Assert.Equal("Brennend und hell", colour.German_Sensation)
        Assert.Equal(1, colour.nSize)
        Assert.Equal(4, Module1.aSRemedy.Single(Function(r) r.Abbrev = "Bell.").nSize)
        ' Loading leaves no Output.dec behind in the application folder.
        Assert.False(File.Exists(Module1.sAppPath & "Output.dec"))
    End Sub

    <Fact>
    Public Sub CheckLimeTrial_RefusedLicenceShowsTheTrialAndGrantsNothing()
        ' Both flags start True, so the assertions show that CheckLimeTrial cleared them.
        Module1.isLimeActivated = True
        Module1.bSankSys = True
        Dim bShown As Boolean
        ' The trial dialog is modal; the timer ticks inside its message loop and closes it.
        Using closer As New System.Windows.Forms.Timer With {.Interval = 50}
            AddHandler closer.Tick, Sub()
                                        Dim trial As Form = Application.OpenForms.OfType(Of frmTrial)().FirstOrDefault(Function(f) f.Visible)
                                        If trial Is Nothing Then Return
                                        bShown = True
                                        trial.Close()
                                    End Sub
            closer.Start()
            ' Returns only after the timer has closed the trial dialog.
            Module1.CheckLimeTrial()
        End Using

        Assert.True(bShown)
        Assert.False(Module1.isLimeActivated)
        Assert.False(Module1.bSankSys)
    End Sub

    <Fact>
    Public Sub Settings_MissingFileGivesTheDefaults()
        ' With no ini file, each getter returns the default it was given.
        Assert.Equal(1.0F, Module1.GetDefaultSng("Settings", "Plants", 1))
        Assert.True(Module1.GetDefaultBool("Settings", "Synonyms", True))
        Assert.Equal(7, Module1.GetDefaultLng("Settings", "RFilter", 7))
        Assert.Equal("Name;Arial", Module1.GetDefaultStr("Font Settings", "Analysis font", "Name;Arial"))
    End Sub

    <Fact>
    Public Sub Settings_WrittenValuesAreReadBackPerSection()
        Dim sIni As String = sDir & "Families.ini"
        ' The same key is written to two sections with opposite values; reading them back shows
        ' the sections are kept apart.
        Module1.WritePrivateProfileString("Settings", "Noise", False.ToString, sIni)
        Module1.WritePrivateProfileString("Other", "Noise", True.ToString, sIni)
        Module1.WritePrivateProfileString("Settings", "RFilter", "3", sIni)
        ' Writing an existing key replaces its value, so only one RFilter line stays in the file.
        Module1.WritePrivateProfileString("Settings", "RFilter", "5", sIni)

        Assert.False(Module1.GetDefaultBool("Settings", "Noise", True))
        Assert.True(Module1.GetDefaultBool("Other", "Noise", False))
        Assert.Equal(5, Module1.GetDefaultLng("Settings", "RFilter", 0))
        Assert.Equal(1, File.ReadAllLines(sIni).Count(Function(l) l.StartsWith("RFilter=")))
    End Sub

    <Fact>
    Public Sub GetDefaultSng_ReadsEitherDecimalSeparator()
        Dim sIni As String = sDir & "Families.ini"
        ' One value uses a point and the other a comma as the decimal separator.
        Module1.WritePrivateProfileString("Settings", "Plants", "1.5", sIni)
        Module1.WritePrivateProfileString("Settings", "Animals", "2,5", sIni)
        Dim oldCulture As CultureInfo = Thread.CurrentThread.CurrentCulture
        Try
            ' These two cultures use different decimal separators, yet both values must read as
            ' 1.5 and 2.5.
            For Each sCulture As String In {"de-DE", "en-GB"}
                Thread.CurrentThread.CurrentCulture = New CultureInfo(sCulture)
                Assert.Equal(1.5F, Module1.GetDefaultSng("Settings", "Plants", 1))
                Assert.Equal(2.5F, Module1.GetDefaultSng("Settings", "Animals", 1))
            Next
        Finally
            ' Restored in the Finally so later tests on this thread keep the original culture.
            Thread.CurrentThread.CurrentCulture = oldCulture
        End Try
    End Sub

    <Fact>
    Public Sub FontSettings_AreSavedAndLoaded()
        ' Bold and Italic are combined to check that both style flags survive the round trip
        ' through Families.ini.
        Module1.SaveFontSettings("Analysis font", New Font("Arial", 12.5F, FontStyle.Bold Or FontStyle.Italic))
        Dim fnt As Font = Nothing

        Module1.LoadFontSettings("Analysis font", fnt)

        Assert.Equal(12.5F, fnt.Size)
        Assert.Equal(FontStyle.Bold Or FontStyle.Italic, fnt.Style)
    End Sub

    <Fact>
    Public Sub LoadFontSettings_MalformedEntryFallsBackToTenPointRegular()
        ' An entry of this shape loads as 10 point Regular instead of 12 point.
        Module1.WritePrivateProfileString("Font Settings", "Analysis font", "Arial;12;True", sDir & "Families.ini")
        Dim fnt As Font = Nothing

        Module1.LoadFontSettings("Analysis font", fnt)

        Assert.Equal(10.0F, fnt.Size)
        Assert.Equal(FontStyle.Regular, fnt.Style)
    End Sub

End Class
