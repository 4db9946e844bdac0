Imports System.IO

''' <summary>
''' Each test starts the main form on its own temporary folder and drives it through its controls
''' and menu items.
''' </summary>
Public Class MainFrmTests

    <Fact>
    Public Sub StartShowsEmptyMainWindow()
        ' A start with an empty folder shows the 漢字 placeholder and the load hint.
        Dim aFrm As MainFrm = StartMainFrm(NewTempDir())
        Assert.Equal("漢字", aFrm.Label1.Text)
        Assert.Equal("No Kanjis loaded. Select File->Load dict file(s) from the main menu", aFrm.StatusBar1.Text)
        aFrm.Dispose()
    End Sub

    <Fact>
    Public Sub LoadTwoFilesMergesThemAndBuildsRelations()
        Dim aDir As String = NewTempDir()
        Dim aFrm As MainFrm = StartMainFrm(aDir)
        aFrm.LoadDictFiles({WriteFile(aDir, "a.xml", NatureDict), WriteFile(aDir, "b.xml", VerbsDict)})
        aFrm.Button3.PerformClick()
        Assert.Equal(4, Dicts(aFrm).TotalKanjiCount)
        ' The shown word is not counted, so 3 of 4 are left.
        Assert.EndsWith("3 Kanjis left, total 4", aFrm.StatusBar1.Text)
        ' ToDictionary throws on a duplicate FullName, so the loaded words must all have different
        ' names.
        Dim aByName As Dictionary(Of String, Kanji) = Dicts(aFrm).MergedKanjis.Cast(Of Kanji).ToDictionary(Function(k) k.FullName)
        ' Relations cross files; hiragana create none.
        Assert.Equal({"山", "火"}, aByName("火山").Relations.Cast(Of Kanji).Select(Function(k) k.FullName).OrderBy(Function(s) s).ToArray)
        Assert.Equal({"火山"}, aByName("火").Relations.Cast(Of Kanji).Select(Function(k) k.FullName).ToArray)
        Assert.Empty(aByName("食べる").Relations)
        aFrm.Dispose()
    End Sub

    <Fact>
    Public Sub RecentSetIsSavedOfferedAndReloaded()
        Dim aDir As String = NewTempDir()
        Dim aFrm As MainFrm = StartMainFrm(aDir)
        aFrm.LoadDictFiles({WriteFile(aDir, "a.xml", NatureDict), WriteFile(aDir, "b.xml", VerbsDict)})
        ' SaveSettings is private and called by name; the next start in the same folder reads what
        ' it wrote.
        CallPrivate(aFrm, "SaveSettings")
        aFrm.Dispose()

        aFrm = StartMainFrm(aDir)
        Assert.Equal(1, aFrm.MenuItem15.MenuItems.Count)
        Dim aLabel As String = aFrm.MenuItem15.MenuItems(0).Text
        ' The label joins the dictionary names with commas in no fixed order, so it is sorted
        ' before comparing.
        Assert.Equal({"Nature", "Verbs"}, aLabel.Split(","c).OrderBy(Function(s) s).ToArray)
        aFrm.MenuItem15.MenuItems(0).PerformClick()
        Assert.Equal(4, Dicts(aFrm).TotalKanjiCount)
        ' Clicking the recent entry loads both files and shows a word, so the placeholder is gone.
        Assert.NotEqual("漢字", aFrm.Label1.Text)
        aFrm.Dispose()
    End Sub

    ' A label longer than 30 characters ends in "..." and keeps every path; a sixth set drops
    ' the alphabetically first label, and the next start offers five.
    <Fact>
    Public Sub RecentSetsKeepFiveLabels()
        Dim aDir As String = NewTempDir()
        Dim aFrm As MainFrm = StartMainFrm(aDir)
        ' Writes a copy of NatureDict whose dictionary name is replaced by the given one.
        Dim aNamed = Function(thisName As String) WriteFile(aDir, thisName & ".xml", NatureDict.Replace("""Nature""", """" & thisName & """"))
        Dim aLong() As String = {"Longname01", "Longname02", "Longname03", "Longname04"}
        For Each aSet As String In {String.Join(",", aLong), "Alpha", "Beta", "Delta", "Gamma", "Omega"}
            ' MenuItem7 unloads everything, so each set is loaded and saved on its own.
            aFrm.MenuItem7.PerformClick()
            aFrm.LoadDictFiles(aSet.Split(","c).Select(aNamed).ToArray)
            CallPrivate(aFrm, "SaveSettings")
        Next
        aFrm.Dispose()

        aFrm = StartMainFrm(aDir)
        Dim aItems() As MenuItem = aFrm.MenuItem15.MenuItems.Cast(Of MenuItem).ToArray
        ' In sorted order Alpha < Beta < Delta < Gamma < Longname... < Omega, so the sixth set
        ' drops "Alpha".
        Assert.Equal({"Beta", "Delta", "Gamma", "Omega"}, aItems.Select(Function(m) m.Text).Where(Function(l) Not l.StartsWith("Long")).ToArray)
        Dim aLongLabel As MenuItem = aItems.Single(Function(m) m.Text.StartsWith("Long"))
        Assert.EndsWith("...", aLongLabel.Text)
        Assert.Subset(New HashSet(Of String)(aLong), New HashSet(Of String)(aLongLabel.Text.TrimEnd("."c).Split(","c)))
        ' The label is cut at a whole name: three of the four names remain, and the label ends in
        ' "...".
        Assert.Equal(3, aLongLabel.Text.Split(","c).Length)
        aLongLabel.PerformClick()
        ' The click still loads all four dictionaries, not only the three named in the label.
        Assert.Equal(aLong, Dicts(aFrm).LoadedDictRes.Keys.Cast(Of String).OrderBy(Function(n) n).ToArray)
        aFrm.Dispose()
    End Sub

    ' A file that is not XML is skipped, and a dictionary whose name is loaded already is left
    ' out, while the other files of the call load.
    <Fact>
    Public Sub LoadingSkipsBadFilesAndLoadedNames()
        Dim aDir As String = NewTempDir()
        Dim aFrm As MainFrm = StartMainFrm(aDir)
        Dim aFirst As String = WriteFile(aDir, "a.xml", NatureDict)
        ' bad.xml is skipped, and a2.xml is left out because its name, Nature, is already loaded;
        ' b.xml still loads.
        aFrm.LoadDictFiles({aFirst, WriteFile(aDir, "bad.xml", "not xml"), WriteFile(aDir, "a2.xml", NatureDict.Replace("火山", "噴火")), WriteFile(aDir, "b.xml", VerbsDict)})
        Assert.Equal({"Nature", "Verbs"}, Dicts(aFrm).LoadedDictRes.Keys.Cast(Of String).OrderBy(Function(n) n).ToArray)
        ' The first file keeps the name, and 4 is the total without a2's words.
        Assert.Equal(aFirst, CType(Dicts(aFrm).LoadedDictRes("Nature"), DictResource).LoadedFilePath)
        Assert.Equal(4, Dicts(aFrm).TotalKanjiCount)
        aFrm.Dispose()
    End Sub

    <Fact>
    Public Sub UnloadAllEmptiesTheSet()
        Dim aDir As String = NewTempDir()
        Dim aFrm As MainFrm = StartMainFrm(aDir)
        aFrm.LoadDictFiles({WriteFile(aDir, "a.xml", NatureDict)})
        aFrm.MenuItem7.PerformClick()
        Assert.Equal(0, Dicts(aFrm).TotalKanjiCount)
        Assert.Equal("漢字", aFrm.Label1.Text)
        ' Once the set is empty, the answer button is disabled.
        Assert.False(aFrm.Button1.Enabled)
        aFrm.Dispose()
    End Sub

    ' A right answer raises the rating and writes it to the file; wrong ones lower it and show
    ' one more hint each time.
    <Fact>
    Public Sub ReadingModeRatesAndHints()
        Dim aDir As String = NewTempDir()
        Dim aFile As String = WriteFile(aDir, "b.xml", VerbsDict)
        Dim aFrm As MainFrm = StartMainFrm(aDir)
        aFrm.LoadDictFiles({aFile})
        aFrm.Button3.PerformClick()
        Dim aKanji As Kanji = ActKanji(aFrm)
        Dim aValue As Integer = aKanji.KnownValue
        Assert.Equal(aKanji.Name, aFrm.Label1.Text)
        ' The first reading is accepted; the rating goes up by one and is written to the file at
        ' once.
        aFrm.TextBox1.Text = aKanji.Readings(0)
        aFrm.Button1.PerformClick()
        Assert.Equal(aValue + 1, aKanji.KnownValue)
        Assert.Contains("knownval=""" & (aValue + 1) & """", File.ReadAllText(aFile))
        Assert.NotSame(aKanji, ActKanji(aFrm))

        ' The other word: three wrong answers give full name, translation, then the solution button.
        aKanji = ActKanji(aFrm)
        aValue = aKanji.KnownValue
        ' The first wrong answer shows the full name and lowers the rating by one.
        aFrm.TextBox1.Text = "x"
        aFrm.Button1.PerformClick()
        Assert.Equal(aKanji.FullName, aFrm.Label1.Text)
        Assert.Equal(aValue - 1, aKanji.KnownValue)
        aFrm.Button1.PerformClick()
        Assert.Equal(aKanji.Translation("en"), aFrm.Label2.Text)
        Assert.False(aFrm.Button4.Visible)
        aFrm.Button1.PerformClick()
        Assert.True(aFrm.Button4.Visible)
        aFrm.Button4.PerformClick()
        Assert.Equal(aKanji.Reading, aFrm.Label2.Text)
        ' Three wrong answers lower the rating by 3, and the file holds the new value, while the
        ' word stays current.
        Assert.Contains("knownval=""" & (aValue - 3) & """", File.ReadAllText(aFile))
        Assert.Same(aKanji, ActKanji(aFrm))

        ' Skip keeps the word in the round; the round is over once both are answered.
        aFrm.Button2.PerformClick()
        Assert.Same(aKanji, ActKanji(aFrm))
        ' The full name is accepted as the answer here, which ends the round.
        aFrm.TextBox1.Text = aKanji.FullName
        aFrm.Button1.PerformClick()
        Assert.Equal("END", aFrm.Label1.Text)
        Assert.Equal("No more Kanjis.", aFrm.StatusBar1.Text)
        aFrm.Button3.PerformClick()
        Assert.NotNull(ActKanji(aFrm))
        ' A new round counts both words again, with one of them being shown.
        Assert.EndsWith("1 Kanjis left, total 2", aFrm.StatusBar1.Text)
        aFrm.Dispose()
    End Sub

    ' However many answers are given, the rating and the file's knownval stay within -3..3.
    <Fact>
    Public Sub RatingsStayWithinRange()
        Dim aDir As String = NewTempDir()
        Dim aFile As String = WriteFile(aDir, "a.xml", NatureDict)
        Dim aFrm As MainFrm = StartMainFrm(aDir)
        aFrm.LoadDictFiles({aFile})
        Dim aMountain As Kanji = Dicts(aFrm).MergedKanjis.Cast(Of Kanji).Single(Function(k) k.Name = "山")
        ' 山 starts at 2 (the highest rating in the analyse test), so three right answers give 3,
        ' 3, 3; the rating stops at 3.
        For aRound As Integer = 1 To 3
            aFrm.Button3.PerformClick()
            While ActKanji(aFrm) IsNot Nothing
                aFrm.TextBox1.Text = ActKanji(aFrm).FullName
                aFrm.Button1.PerformClick()
            End While
        Next
        Assert.Equal(3, aMountain.KnownValue)
        Assert.Contains("knownval=""3""", File.ReadAllText(aFile))

        aFrm.Button3.PerformClick()
        Dim aKanji As Kanji = ActKanji(aFrm)
        ' Seven wrong answers stop at -3 rather than going further down.
        For aWrong As Integer = 1 To 7
            aFrm.TextBox1.Text = "x"
            aFrm.Button1.PerformClick()
        Next
        Assert.Equal(-3, aKanji.KnownValue)
        Assert.Contains("knownval=""-3""", File.ReadAllText(aFile))
        aFrm.Dispose()
    End Sub

    <Fact>
    Public Sub WritingModeShowsReadingsAndMovesOn()
        Dim aDir As String = NewTempDir()
        Dim aFrm As MainFrm = StartMainFrm(aDir)
        aFrm.LoadDictFiles({WriteFile(aDir, "a.xml", NatureDict)})
        aFrm.MenuItem10.PerformClick()
        Assert.True(aFrm.MenuItem10.Checked)
        ' In writing mode Button4 is captioned 書いた and visible from the start.
        Assert.Equal("書いた", aFrm.Button4.Text)
        Assert.True(aFrm.Button4.Visible)
        Dim aKanji As Kanji = ActKanji(aFrm)
        ' Label1 lists every reading, each followed by a newline.
        Assert.Equal(String.Join("", aKanji.Readings.Cast(Of String).Select(Function(r) r & vbNewLine)), aFrm.Label1.Text)
        ' A wrong answer shows the translation first in writing mode.
        aFrm.TextBox1.Text = "x"
        aFrm.Button1.PerformClick()
        Assert.Equal(aKanji.Translation("en"), aFrm.Label2.Text)
        ' In writing mode Button4 moves on to the other word.
        aFrm.Button4.PerformClick()
        Assert.NotSame(aKanji, ActKanji(aFrm))
        aFrm.TextBox1.Text = ActKanji(aFrm).FullName
        aFrm.Button1.PerformClick()
        Assert.Equal("END", aFrm.Label1.Text)
        aFrm.Dispose()
    End Sub

    ' Unknown first picks the lowest KnownValue, known first the highest.
    <Fact>
    Public Sub MixModesPickByKnownValue()
        Dim aDir As String = NewTempDir()
        Dim aFrm As MainFrm = StartMainFrm(aDir)
        aFrm.LoadDictFiles({WriteFile(aDir, "a.xml", NatureDict), WriteFile(aDir, "b.xml", VerbsDict)})
        aFrm.MenuItem19.PerformClick()
        Assert.True(aFrm.MenuItem19.Checked)
        ' The ratings are 火山 -1, 食べる 0, 火 1 and 山 2. Unknown-first picks 火山, then 食べる after a
        ' skip.
        Assert.Equal("火山", ActKanji(aFrm).FullName)
        aFrm.Button2.PerformClick()
        Assert.Equal("食べる", ActKanji(aFrm).FullName)
        aFrm.MenuItem20.PerformClick()
        ' Known-first picks 山, then 火 after a skip.
        Assert.Equal("山", ActKanji(aFrm).FullName)
        aFrm.Button2.PerformClick()
        Assert.Equal("火", ActKanji(aFrm).FullName)
        aFrm.Dispose()
    End Sub

    <Fact>
    Public Sub RelationsListedWithOptionalReading()
        Dim aDir As String = NewTempDir()
        Dim aFrm As MainFrm = StartMainFrm(aDir)
        aFrm.LoadDictFiles({WriteFile(aDir, "a.xml", NatureDict)})
        aFrm.Button3.PerformClick()
        Assert.False(aFrm.ListBox1.Visible)
        aFrm.CheckBox1.Checked = True
        Assert.True(aFrm.ListBox1.Visible)
        Dim aOther As Kanji = CType(ActKanji(aFrm).Relations(0), Kanji)
        ' Each related word is listed with six trailing spaces; CheckBox2 appends its reading
        ' after them.
        Assert.Equal({aOther.FullName & "      "}, aFrm.ListBox1.Items.Cast(Of String).ToArray)
        aFrm.CheckBox2.Checked = True
        Assert.Equal({aOther.FullName & "      " & aOther.Reading}, aFrm.ListBox1.Items.Cast(Of String).ToArray)
        aFrm.Dispose()
    End Sub

    ' The code is lowercased; an unknown one is warned about and still used.
    <Fact>
    Public Sub TranslationLanguageCode()
        Dim aDir As String = NewTempDir()
        Dim aFrm As MainFrm = StartMainFrm(aDir)
        aFrm.LoadDictFiles({WriteFile(aDir, "a.xml", NatureDict)})
        aFrm.Button3.PerformClick()
        ' "DE" is stored lowercased as "de"; two wrong answers then show the German translation.
        Assert.Equal({"Set language code"}, AnswerBoxes(Sub() aFrm.MenuItem6.PerformClick(), "DE"))
        Assert.Equal("de", aFrm.ActTransLangCode)
        aFrm.TextBox1.Text = "x"
        aFrm.Button1.PerformClick()
        aFrm.Button1.PerformClick()
        Assert.Equal(ActKanji(aFrm).Translations("de"), aFrm.Label2.Text)

        ' An unknown code adds an "Info" box but is kept.
        Assert.Equal({"Set language code", "Info"}, AnswerBoxes(Sub() aFrm.MenuItem6.PerformClick(), "xx"))
        Assert.Equal("xx", aFrm.ActTransLangCode)
        aFrm.Dispose()
    End Sub

    <Fact>
    Public Sub SettingsAreSavedAndReadOnNextStart()
        Dim aDir As String = NewTempDir()
        Dim aFrm As MainFrm = StartMainFrm(aDir)
        aFrm.MenuItem10.PerformClick()
        aFrm.MenuItem20.PerformClick()
        AnswerBoxes(Sub() aFrm.MenuItem6.PerformClick(), "fr")
        aFrm.CheckBox1.Checked = True
        CallPrivate(aFrm, "SaveSettings")
        aFrm.Dispose()

        ' The second start in the same folder reads back the mode, order, language code and
        ' relation box.
        aFrm = StartMainFrm(aDir)
        Assert.True(aFrm.MenuItem10.Checked)
        Assert.False(aFrm.MenuItem9.Checked)
        Assert.True(aFrm.MenuItem20.Checked)
        Assert.Equal("fr", aFrm.ActTransLangCode)
        Assert.True(aFrm.CheckBox1.Checked)
        Assert.True(aFrm.ListBox1.Visible)
        aFrm.Dispose()
    End Sub

End Class
