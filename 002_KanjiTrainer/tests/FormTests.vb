Imports System.IO

''' <summary>
''' The tests drive each form through its controls, mostly by setting text and calling PerformClick.
''' They then check control text, the main form's loaded words and the saved XML files.
''' </summary>
Public Class FormTests

    ' A dictionary made in the editor loads in the main form and opens again in the editor.
    <Fact>
    Public Sub EditorSavesADictionaryThatLoads()
        Dim aDir As String = NewTempDir()
        Dim aMain As MainFrm = StartMainFrm(aDir)
        Dim aFrm As New CreateDictFrm
        aFrm.Show()
        aFrm.TextBox1.Text = "Made"
        ' Button1 takes the name from TextBox1 when it starts the new dictionary, so "Made" is
        ' typed first. SaveDictFile copies TextBox1 again before writing.
        aFrm.Button1.PerformClick()
        aFrm.TextBox2.Text = "水"
        aFrm.TextBox3.Text = "水"
        ' The combo holds KanjiType2Str texts in enum order, so choosing "noun" by text sets the
        ' SelectedIndex that KanjiFromInput casts to KanjiType.
        aFrm.ComboBox1.SelectedItem = "noun"
        ' KanjiFromInput takes each non-blank, trimmed line as one reading. Each translation line
        ' is split at its first colon, so "en: water" gives code "en" and text "water".
        aFrm.TextBox4.Text = "みず" & vbNewLine & "すい"
        aFrm.TextBox5.Text = "en: water" & vbNewLine & "de: Wasser"
        aFrm.Button4.PerformClick()
        ' The boxes are not cleared after Add, so the word "x" takes the first word's type,
        ' readings and translations as well.
        aFrm.TextBox2.Text = "x"
        aFrm.TextBox3.Text = "x"
        aFrm.Button4.PerformClick()
        ' Change the second word, add a third and remove it again.
        aFrm.ListView1.Items(1).Selected = True
        ' Selecting row 1 copies Kanjis(1) back into the boxes, which shows that list rows and
        ' dictionary entries share the same index.
        Assert.Equal("x", aFrm.TextBox2.Text)
        aFrm.TextBox2.Text = "飲"
        aFrm.TextBox3.Text = "飲む"
        aFrm.ComboBox1.SelectedItem = "verb"
        aFrm.TextBox4.Text = "のむ"
        aFrm.TextBox5.Text = "en: drink"
        ' Change replaces Kanjis(1) in place, so the order stays 水 then 飲む.
        aFrm.Button5.PerformClick()
        ' The same input is added as a third word at index 2 and then removed by its row, leaving
        ' two words.
        aFrm.Button4.PerformClick()
        aFrm.ListView1.Items(2).Selected = True
        aFrm.Button6.PerformClick()
        Dim aFile As String = Path.Combine(aDir, "made.xml")
        ' Called directly, which skips the SaveFileDialog that Button3 would show.
        aFrm.SaveDictFile(aFile)
        aFrm.Dispose()

        aMain.LoadDictFiles({aFile})
        ' The merged words are expected in file order, which the index-based checks below rely on.
        Dim aWords As List(Of Kanji) = Dicts(aMain).MergedKanjis.Cast(Of Kanji).ToList
        Assert.Equal({"水", "飲む"}, aWords.Select(Function(k) k.FullName).ToArray)
        Assert.Equal("Made", aWords(0).Dict.Name)
        Assert.Equal({"みず", "すい"}, aWords(0).Readings.Cast(Of String).ToArray)
        Assert.Equal("Wasser", aWords(0).Translation("de"))
        Assert.Equal("water", aWords(0).Translation("en"))
        Assert.Equal(Kanji.KanjiType.VERB, aWords(1).Type)
        Assert.Equal("drink", aWords(1).Translation("en"))

        ' OpenDict replaces the editor's dictionary only when the XML reads and LoadDict succeeds,
        ' so a fresh form shows exactly this file.
        aFrm = New CreateDictFrm
        aFrm.OpenDict(aFile)
        Assert.Equal("Made", aFrm.TextBox1.Text)
        ' Each row reads FullName|Reading|type text; a word with two readings shows them separated
        ' by two spaces, as expected here.
        Assert.Equal({"水|みず  すい|noun", "飲む|のむ|verb"}, aFrm.ListView1.Items.Cast(Of ListViewItem).Select(Function(i) String.Join("|", i.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text))).ToArray)
        ' A dictionary opened and saved again keeps its ratings.
        Dim aNature As String = WriteFile(aDir, "a.xml", NatureDict)
        aFrm.OpenDict(aNature)
        aFrm.Show()
        ' A rated word changed keeps its rating.
        aFrm.ListView1.Items(0).Selected = True
        ' The selection handler ends every translation line with vbNewLine, so the appended text
        ' becomes a third line and a new "fr" translation.
        aFrm.TextBox5.Text &= "fr: montagne"
        ' Change reuses the old XML node and copies a non-zero KnownValue, so the word's rating
        ' survives the rewrite.
        aFrm.Button5.PerformClick()
        aFrm.SaveDictFile(aNature)
        Assert.Contains("montagne", File.ReadAllText(aNature))
        ' Both ratings read from the opened file must still be in it after saving.
        Assert.Contains("knownval=""2""", File.ReadAllText(aNature))
        Assert.Contains("knownval=""-1""", File.ReadAllText(aNature))
        aFrm.Dispose()
        aMain.Dispose()
    End Sub

    ''' <summary>
    ''' AnalyseFrm over the main form's dictionaries, made and filled as File > View analyse does.
    ''' </summary>
    Private Function ShowAnalyse(ByVal thisMain As MainFrm) As AnalyseFrm
        Dim aFrm As New AnalyseFrm(Dicts(thisMain))
        aFrm.Dicts = Dicts(thisMain)
        aFrm.LoadDicts()
        aFrm.Show()
        Return aFrm
    End Function

    ''' <summary>
    ''' Reads one sub-item column row by row in the list's current order, so sorting can be checked.
    ''' </summary>
    Private Function Column(ByVal thisFrm As AnalyseFrm, ByVal thisIndex As Integer) As String()
        Return thisFrm.ListView1.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(thisIndex).Text).ToArray
    End Function

    <Fact>
    Public Sub AnalyseListsSortsAndResetsRatings()
        Dim aDir As String = NewTempDir()
        Dim aMain As MainFrm = StartMainFrm(aDir)
        Dim aFiles() As String = {WriteFile(aDir, "a.xml", NatureDict), WriteFile(aDir, "b.xml", VerbsDict)}
        aMain.LoadDictFiles(aFiles)
        Dim aFrm As AnalyseFrm = ShowAnalyse(aMain)
        ' The ratings come ascending at first; the lowest, -1, belongs to 火山, whose reading かざん
        ' heads column 1.
        Assert.Equal({"-1", "0", "1", "2"}, Column(aFrm, 2))
        Assert.Equal("かざん", Column(aFrm, 1)(0))
        ' The Replace turns one of the two possible orders into the other, so the check holds
        ' whichever translation comes first; entries are joined by ", " and CRLF.
        Assert.Equal("de: Vulkan, " & vbCrLf & "en: volcano", Column(aFrm, 3)(0).Replace("en: volcano, " & vbCrLf & "de: Vulkan", "de: Vulkan, " & vbCrLf & "en: volcano"))
        ' The click handler is private, so it is called by name with the column index.
        CallPrivate(aFrm, "ListView1_ColumnClick", aFrm.ListView1, New ColumnClickEventArgs(2))
        Assert.Equal({"2", "1", "0", "-1"}, Column(aFrm, 2))
        CallPrivate(aFrm, "ListView1_ColumnClick", aFrm.ListView1, New ColumnClickEventArgs(0))
        ' A later click on column 0 is expected to leave the rating order as it was.
        Assert.Equal({"2", "1", "0", "-1"}, Column(aFrm, 2))

        ' Exactly one box, titled "Reset ratings", is expected; after it every rating is 0, in the
        ' list and in every loaded file.
        Assert.Equal({"Reset ratings"}, AnswerBoxes(Sub() aFrm.Button2.PerformClick()))
        Assert.Equal({"0", "0", "0", "0"}, Column(aFrm, 2))
        For Each aFile As String In aFiles
            Assert.DoesNotContain("knownval=""-1""", File.ReadAllText(aFile))
            Assert.Contains("knownval=""0""", File.ReadAllText(aFile))
        Next
        aFrm.Dispose()
        aMain.Dispose()
    End Sub

    ' Name, reading and translation are searched; the type filter narrows the result.
    <Fact>
    Public Sub SearchByTextAndType()
        Dim aDir As String = NewTempDir()
        Dim aMain As MainFrm = StartMainFrm(aDir)
        aMain.LoadDictFiles({WriteFile(aDir, "a.xml", NatureDict), WriteFile(aDir, "b.xml", VerbsDict)})
        Dim aFrm As New AnalyseFrm(Dicts(aMain))
        aFrm.Show()
        ' The result is sorted, so the checks do not depend on the order in which matches are
        ' listed.
        Dim aSearch = Function(thisText As String, thisType As String) As String()
                          aFrm.TextBox1.Text = thisText
                          aFrm.ComboBox1.SelectedItem = thisType
                          aFrm.Button1.PerformClick()
                          Return Column(aFrm, 0).OrderBy(Function(s) s).ToArray
                      End Function
        ' A name match finds substrings: 山 matches both 山 and 火山.
        Assert.Equal({"山", "火山"}, aSearch("山", "All"))
        Assert.Equal({"火山"}, aSearch("かざん", "All"))
        ' Translations match regardless of case: "VOLCANO" finds "volcano".
        Assert.Equal({"火山"}, aSearch("VOLCANO", "All"))
        Assert.Equal({"食べる"}, aSearch("essen", "All"))
        ' The same text with the noun filter leaves out the verb 食べる.
        Assert.Empty(aSearch("essen", "noun"))
        ' Empty text with a type lists every word of that type.
        Assert.Equal({"食べる"}, aSearch("", "verb"))
        aFrm.Dispose()
        aMain.Dispose()
    End Sub

    <Fact>
    Public Sub TypeGameSolvesWordsInBothModes()
        Dim aDir As String = NewTempDir()
        Dim aMain As MainFrm = StartMainFrm(aDir)
        aMain.LoadDictFiles({WriteFile(aDir, "a.xml", NatureDict), WriteFile(aDir, "b.xml", VerbsDict)})
        ' As File > Type game makes it.
        Dim aFrm As New TypeGameFrm
        aFrm.DictRes = Dicts(aMain)
        aFrm.RefreshList()
        aFrm.NextKanji()
        aFrm.Show()
        ' Only visible tiles count, because a solved tile is hidden rather than removed.
        Dim aTiles = Function() aFrm.Panel1.Controls.Cast(Of Control).Where(Function(c) c.Visible).Select(Function(c) c.Text).OrderBy(Function(s) s).ToArray
        ' Remove stones: one tile per kanji character of every word.
        Assert.True(aFrm.MenuItem9.Checked)
        ' One tile per kanji: 山 (1) + 火 (1) + 火山 (2) + 食べる (1, the hiragana give none) makes 5.
        Assert.Equal({"山", "山", "火", "火", "食"}, aTiles())
        Assert.Equal("4 Kanjis left.", aFrm.Label5.Text)
        Dim aWord As GameKanji = CType(GetField(aFrm, "myActKanji"), GameKanji)
        Assert.Equal(aWord.Kanji.Translation("en"), aFrm.Label3.Text)
        ' ReplaceHiragana with "" leaves only the kanji, which are clicked in order.
        For Each aChar As Char In Kanji.ReplaceHiragana(aWord.Kanji.FullName, "")
            aFrm.Panel1.Controls.Cast(Of Control).First(Function(c) c.Visible AndAlso c.Text = aChar).Focus()
            CType(aFrm.Panel1.Controls.Cast(Of Control).First(Function(c) c.Visible AndAlso c.Text = aChar), Button).PerformClick()
        Next
        Assert.Equal(GameKanji.GameKanjiState.REMOVED, aWord.State)
        Assert.Equal("3 Kanjis left.", aFrm.Label5.Text)
        ' Solving hides that word's tiles, for example 5 - 2 = 3 for 火山.
        Assert.Equal(5 - Kanji.ReplaceHiragana(aWord.Kanji.FullName, "").Length, aTiles().Length)

        ' Keep stones: each character once, and the tiles stay after a word is solved.
        aFrm.MenuItem10.PerformClick()
        ' NextKanji rebuilds the panel in keep mode with each character once: 山, 火, 食.
        aFrm.NextKanji()
        Assert.Equal({"山", "火", "食"}, aTiles())
        aWord = CType(GetField(aFrm, "myActKanji"), GameKanji)
        For Each aChar As Char In Kanji.ReplaceHiragana(aWord.Kanji.FullName, "")
            CType(aFrm.Panel1.Controls.Cast(Of Control).First(Function(c) c.Text = aChar), Button).PerformClick()
        Next
        Assert.Equal("3 Kanjis left.", aFrm.Label5.Text)
        Assert.Equal({"山", "火", "食"}, aTiles())

        ' Past the last word a tile click changes nothing.
        Dim aLeft As ArrayList = CType(GetField(aFrm, "myToLearnKanjiList"), ArrayList)
        aWord = CType(GetField(aFrm, "myActKanji"), GameKanji)
        ' The private list is left holding only the current word, so solving it empties the list.
        aLeft.Clear()
        aLeft.Add(aWord)
        For Each aChar As Char In Kanji.ReplaceHiragana(aWord.Kanji.FullName, "")
            CType(aFrm.Panel1.Controls.Cast(Of Control).First(Function(c) c.Text = aChar), Button).PerformClick()
        Next
        Assert.Empty(aLeft)
        CType(aFrm.Panel1.Controls(0), Button).PerformClick()
        ' After the last word a tile click leaves Label4 showing the solved word.
        Assert.Equal(aWord.Kanji.FullName, aFrm.Label4.Text)
        aFrm.Close()
        ' Closing the form is expected to store the keep-stones mode as "ks".
        Assert.Equal("ks", MainClass.myConfig.GetValue("GameMode", "rs"))
        aMain.Dispose()
    End Sub

    ' The word, then its spaced reading and translation; pause holds it; the tray menu sets
    ' the interval and restores the main form.
    <Fact>
    Public Sub TrayModeCyclesWords()
        Dim aDir As String = NewTempDir()
        Dim aMain As MainFrm = StartMainFrm(aDir)
        MainClass.myConfig.GetValue("TrayModeIntSec", "10")
        ' A 1-second interval lets words change within the waits below.
        MainClass.myConfig.SetValue("TrayModeIntSec", "1")
        aMain.LoadDictFiles({WriteFile(aDir, "a.xml", NatureDict)})
        ' The test host's StartupPath holds no pause.ico and play.ico, so their error box is closed.
        AnswerBoxes(Sub() aMain.MenuItem23.PerformClick())
        Assert.False(aMain.Visible)
        Dim aTray As TrayModeFrm = CType(GetField(aMain, "myTrayModeFrm"), TrayModeFrm)
        ' The labels are set on the form's own thread.
        Dim aThreads As New List(Of Integer)
        ' Records the thread of each Label3 change, to check that every change runs on the thread
        ' that owns the form.
        AddHandler aTray.Label3.TextChanged, Sub() aThreads.Add(Threading.Thread.CurrentThread.ManagedThreadId)
        Assert.True(WaitFor(Function() aTray.Label1.Text <> "" AndAlso aTray.Label3.Text <> ""))
        Dim aKanji As Kanji = CType(GetField(aTray, "myActKanji"), Kanji)
        Assert.Equal(aKanji.FullName, aTray.Label1.Text)
        ' The reading is shown one character at a time, separated by spaces: "やま" becomes "や ま".
        Assert.Equal(String.Join(" ", aKanji.Reading.Select(Function(c) c.ToString)), aTray.Label2.Text)
        Assert.Equal(aKanji.Translation("en"), aTray.Label3.Text)
        Assert.True(WaitFor(Function() aTray.Label1.Text <> aKanji.FullName))
        Assert.NotEmpty(aThreads)
        Assert.All(aThreads, Sub(thisId) Assert.Equal(Threading.Thread.CurrentThread.ManagedThreadId, thisId))

        ' Button1 pauses the display, so the text read across the following waits must not change.
        aTray.Button1.PerformClick()
        WaitFor(Function() False, 2)
        Dim aShown As String = aTray.Label1.Text & aTray.Label3.Text
        WaitFor(Function() False, 2)
        Assert.Equal(aShown, aTray.Label1.Text & aTray.Label3.Text)

        Dim aMenu As Menu.MenuItemCollection = aMain.myIcon.ContextMenu.MenuItems
        ' Menu item 1 asks for the interval; the answer "3" is stored as given.
        AnswerBoxes(Sub() aMenu(1).PerformClick(), "3")
        Assert.Equal("3", MainClass.myConfig.GetValue("TrayModeIntSec", "10"))
        ' Zero and text that is not a number are ignored.
        For Each aIgnored As String In {"0", "x"}
            AnswerBoxes(Sub() aMenu(1).PerformClick(), aIgnored)
            Assert.Equal("3", MainClass.myConfig.GetValue("TrayModeIntSec", "10"))
        Next
        ' Menu item 0 shows the main form again and hides the tray icon.
        aMenu(0).PerformClick()
        Assert.True(aMain.Visible)
        Assert.False(aMain.myIcon.Visible)
        ' Restore disposes the tray form, which stops its thread.
        Assert.True(WaitFor(Function() Not CType(GetField(aTray, "myShowDelayThread"), Threading.Thread).IsAlive))
        aMain.Dispose()
    End Sub

End Class
