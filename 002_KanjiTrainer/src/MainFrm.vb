' Main window of a kanji trainer: XML dictionary files are loaded into one DictResourceContainer,
' which hands out kanjis one at a time while typed answers are checked. A wrong answer lowers the
' kanji's known value and reveals one more hint per LearnState stage. A right answer raises the
' value and moves to the next kanji. Either answer saves the kanji's dictionary. Settings,
' including up to five recent dictionary sets, are read from myConfig on Load and written on
' Closing. After the dictionaries, learn mode or mix mode change, Reset must run so the random
' order restarts and a first kanji is shown.
Imports CommonObjs

Partial Public Class MainFrm
    Implements IProgressUpdater

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Hint stage of the current kanji: NextKanji sets INIT, and each wrong answer moves one stage
    ''' forward up to STAGE_3. NO_MORE_KANJIS is set when the container returns Nothing, and
    ''' CheckInput then does nothing.
    ''' </summary>
    Private Enum LearnState
        INIT
        STAGE_1
        STAGE_2
        STAGE_3
        NO_MORE_KANJIS
    End Enum

    ''' <summary>
    ''' Stored in the config as its number, so 0 is READING and 1 is WRITING when LoadSettings reads
    ''' it back with Val.
    ''' </summary>
    Private Enum LearnMode
        READING
        WRITING
    End Enum
    Public ReadOnly Property ActTransLangCode() As String
        Get
            Return myActTransLangCode
        End Get
    End Property

    Public ReadOnly Property TransLangCodes() As ArrayList
        Get
            Return myTransLangCodes
        End Get
    End Property

    ''' <summary>
    ''' Maps a label to the semicolon-joined file paths of a dictionary set. Because it is a
    ''' SortedList, entries are ordered by label text, not by when they were added.
    ''' </summary>
    Private Class RecentDicts
        Private myParentFrm As MainFrm
        Private myRecentDictContainers As New SortedList

        Public ReadOnly Property RecentDictContainers() As SortedList
            Get
                Return myRecentDictContainers
            End Get
        End Property

        ''' <summary>
        ''' An unknown label does nothing; loaded files are added to the existing container, and the
        ''' caller runs Reset afterwards.
        ''' </summary>
        Public Sub LoadDicts(ByVal thisLabel As String)
            If myRecentDictContainers.ContainsKey(thisLabel) Then
                Dim aFilePaths As String = CStr(myRecentDictContainers(thisLabel))
                myParentFrm.LoadDictFiles(aFilePaths.Split(New Char() {";"}))

            End If
        End Sub

        ''' <summary>
        ''' Builds the label from the dictionary names and the value from every loaded file path. An
        ''' empty container adds nothing, and a label already present is kept with its old paths.
        ''' </summary>
        Public Sub AddToRecentDicts(ByVal thisDictContainer As DictResourceContainer)
            If thisDictContainer.LoadedDictRes.Count = 0 Then
                Exit Sub
            End If
            Dim aLabel1 As String = ""
            Dim aLabel2 As String = ""
            For Each aDictRes As DictResource In thisDictContainer.LoadedDictRes.Values
                ' The length is checked before a name is appended, so the label can pass 30 by one
                ' name. For example, five names like "Grade1" reach 34 characters. The sixth pass
                ' appends "..." instead of its own name, and later names are skipped.
                If Len(aLabel1) > 30 And Not (aLabel1.EndsWith("...")) Then
                    aLabel1 = aLabel1.TrimEnd(",") & "..."
                ElseIf Len(aLabel1) <= 30 Then
                    aLabel1 &= aDictRes.Name & ","
                End If
                aLabel2 &= aDictRes.LoadedFilePath & ";"
            Next
            'Cutoff , at end of label
            aLabel1 = aLabel1.TrimEnd(",")
            aLabel2 = aLabel2.TrimEnd(";")

            If Not myRecentDictContainers.ContainsKey(aLabel1) Then
                ' At five entries the one whose label sorts first is dropped, not the oldest.
                If myRecentDictContainers.Count = 5 Then
                    myRecentDictContainers.RemoveAt(0)
                End If
                myRecentDictContainers.Add(aLabel1, aLabel2)
            End If

        End Sub

        ''' <summary>
        ''' Reads RecentDicts1 .. RecentDicts5 as written by SaveRecentDicts ("label|paths") and
        ''' offers each label under the parent form's Recent dicts menu. Reading registers the keys,
        ''' which lets SetValue store them again on close.
        ''' </summary>
        Public Sub LoadRecentDicts(ByVal thisConfig As Config_Class)
            ' Splitting into at most two parts keeps everything after the first "|" as the path
            ' list. A missing or malformed entry gives one part and is skipped. A label read twice
            ' would make Add throw on the duplicate key.
            For aCount As Integer = 1 To 5
                Dim aParts() As String = thisConfig.GetValue("RecentDicts" & aCount, "").Split(New Char() {"|"}, 2)
                If aParts.Length = 2 Then
                    myRecentDictContainers.Add(aParts(0), aParts(1))
                    ' The menu is filled only here, so a set added by AddToRecentDicts during this
                    ' run appears only after the next start.
                    myParentFrm.MenuItem15.MenuItems.Add(aParts(0), AddressOf myParentFrm.OnRecentDictsClick)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Keys are written in sorted order as RecentDicts1 upward. The shown code never shrinks
        ''' the list below what LoadRecentDicts read, so every slot written before is overwritten.
        ''' </summary>
        Public Sub SaveRecentDicts(ByVal thisConfig As Config_Class)
            Dim aCount As Integer = 1
            For Each aLabel As String In myRecentDictContainers.Keys
                thisConfig.SetValue("RecentDicts" & aCount, aLabel & "|" & myRecentDictContainers(aLabel))
                aCount += 1
            Next
        End Sub

        Public Sub New(ByVal thisParent As MainFrm)
            myParentFrm = thisParent
        End Sub

    End Class

    ''' <summary>
    ''' Replaced by an empty container in MenuItem7_Click; every other handler works on whatever
    ''' instance is current.
    ''' </summary>
    Private myDicts As New DictResourceContainer(Me)
    ''' <summary>
    ''' Nothing whenever no kanji is available.
    ''' </summary>
    Private myActKanji As Kanji
    Private myActState As LearnState
    ''' <summary>
    ''' Used as the key into Kanji.Translations by ShowTranslation.
    ''' </summary>
    Private myActTransLangCode As String = "en"
    ''' <summary>
    ''' Filled from the comma-separated TransLangCodes setting. MenuItem6 only warns about codes
    ''' missing from it.
    ''' </summary>
    Private myTransLangCodes As ArrayList
    Private myLearnMode As LearnMode = LearnMode.READING
    Private myMixMode As DictResourceContainer.MixMode = DictResourceContainer.MixMode.NONE
    Private myRecentDicts As New RecentDicts(Me)

    ''' <summary>
    ''' Closing raises MainFrm_Closing, which saves the settings and ends the process.
    ''' </summary>
    Private Sub MenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem4.Click
        ' Closing saves the settings.
        Me.Close()

    End Sub

    Private Sub OnLoadDictResource(ByVal thisDict As DictResource)
        myDicts.AddDict(thisDict)
    End Sub

    ''' <summary>
    ''' Reset runs even when the dialog is cancelled, so the random order restarts and the relations
    ''' list is cleared.
    ''' </summary>
    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        Dim aOpenDialog As New OpenFileDialog
        aOpenDialog.Filter = "XML Files |*.xml"
        aOpenDialog.InitialDirectory = Application.StartupPath & "\dict"
        aOpenDialog.Multiselect = True
        If aOpenDialog.ShowDialog(Me) = DialogResult.OK Then
            LoadDictFiles(aOpenDialog.FileNames)
        End If

        Reset()

    End Sub

    ''' <summary>
    ''' Each file gets its own reader. A file that cannot be read or parsed into a dictionary is
    ''' skipped without a message. Callers run Reset afterwards, since this method does not.
    ''' </summary>
    Public Sub LoadDictFiles(ByVal thisFilePaths() As String)
        Dim aReader As XMLWrapperClass
        For Each aFilePath As String In thisFilePaths
            aReader = New XMLWrapperClass
            If aReader.ReadXML_File(aFilePath) Then
                Dim aDict As New DictResource(Me)
                If aDict.LoadDict(aReader, aFilePath) Then
                    OnLoadDictResource(aDict)
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Passing the current kanji (thisKeepLast) lets the container pick relative to it, which is
    ''' what the skip button uses. Passing Nothing starts a fresh pick. The input, hints and stage
    ''' are always cleared, and the result is True only when a kanji was found.
    ''' </summary>
    Private Function NextKanji(ByVal thisKeepLast As Boolean) As Boolean
        Dim aLabelText As String = ""
        If thisKeepLast Then
            myActKanji = myDicts.NextKanji(myActKanji, myMixMode)
        Else
            myActKanji = myDicts.NextKanji(Nothing, myMixMode)
        End If

        TextBox1.Text = ""
        Label1.Text = ""
        Label2.Text = ""
        TextBox1.Enabled = True
        TextBox1.Focus()
        ' Writing mode keeps its "書いた" button for every word; reading mode shows it at STAGE_3.
        Button4.Visible = (myLearnMode = LearnMode.WRITING)
        ' Button4 is usable only while a kanji is shown.
        Button4.Enabled = (Not myActKanji Is Nothing)

        myActState = LearnState.INIT
        If Not myActKanji Is Nothing Then

            Button1.Enabled = True
            Button2.Enabled = True
            Select Case myLearnMode
                Case LearnMode.READING
                    aLabelText = myActKanji.Name
                Case LearnMode.WRITING
                    For Each aReading As String In myActKanji.Readings
                        aLabelText &= aReading & vbNewLine
                    Next
            End Select
            ' Shows the kanji's dictionary, its known value, the container's remaining count
            ' (TempKanjiCount) and the total loaded.
            StatusBar1.Text = "Kanji is from dictionary " & myActKanji.Dict.Name & ", Known value " & myActKanji.KnownValue & "       " & myDicts.TempKanjiCount & " Kanjis left, total " & myDicts.TotalKanjiCount
            If CheckBox1.Checked Then
                ShowRelations()
            End If
            NextKanji = True
        Else
            NextKanji = False
            Button1.Enabled = False
            Button2.Enabled = False
            ' "漢字" stands for an empty container, and "END" for one whose kanjis are used up.
            aLabelText = IIf(myDicts.TotalKanjiCount = 0, "漢字", "END")
            myActState = LearnState.NO_MORE_KANJIS
            If myDicts.TotalKanjiCount = 0 Then
                StatusBar1.Text = "No Kanjis loaded. Select File->Load dict file(s) from the main menu"
            Else
                StatusBar1.Text = "No more Kanjis."
            End If

        End If

        Label1.Text = aLabelText

    End Function

    ''' <summary>
    ''' Returns False by default when there is no kanji. Otherwise it is True for an exact match
    ''' with FullName, Name or any entry of Readings, whatever the learn mode.
    ''' </summary>
    Private Function CheckInput() As Boolean
        If myActState = LearnState.NO_MORE_KANJIS Then
            Exit Function
        End If
        If TextBox1.Text = myActKanji.FullName Or TextBox1.Text = myActKanji.Name Then
            Return True
        Else
            For Each aAnswer As String In myActKanji.Readings
                If TextBox1.Text = aAnswer Then
                    Return True
                End If
            Next
            Return False
        End If

    End Function

    ''' <summary>
    ''' StartRnd restarts the container's random order before the first kanji is drawn.
    ''' </summary>
    Private Sub Reset()
        myDicts.StartRnd()
        TextBox1.Text = ""
        ListBox1.Items.Clear()
        NextKanji(False)
    End Sub

    ''' <summary>
    ''' Each line holds the related kanji's full name, followed by its reading only while CheckBox2
    ''' is checked.
    ''' </summary>
    Private Sub ShowRelations()
        With ListBox1
            .Items.Clear()
            If myActKanji Is Nothing Then
                Exit Sub
            End If
            Dim aRelatedKanji As Kanji
            For Each aRelatedKanji In myActKanji.Relations
                .Items.Add(aRelatedKanji.FullName & "      " & IIf(CheckBox2.Checked, aRelatedKanji.Reading, ""))
            Next
        End With
    End Sub

    ''' <summary>
    ''' No Nothing check: it is only reached from Button1_Click, and Button1 is disabled when no
    ''' kanji is left.
    ''' </summary>
    Private Sub ShowFullName()
        Label1.Text = myActKanji.FullName
    End Sub

    Private Sub ShowTranslation()
        Label2.Text = myActKanji.Translations(myActTransLangCode)
    End Sub

    Private Sub ShowReading()
        If myActKanji Is Nothing Then
            Exit Sub
        End If

        Label2.Text = myActKanji.Reading

    End Sub

    ''' <summary>
    ''' Button4 is hidden in reading mode until STAGE_3 and stays visible in writing mode.
    ''' </summary>
    Private Sub UpdateLearnMode()
        MenuItem9.Checked = (myLearnMode = LearnMode.READING)
        MenuItem10.Checked = (myLearnMode = LearnMode.WRITING)
        Button4.Text = IIf(myLearnMode = LearnMode.READING, "見せて！", "書いた")
        Button4.Visible = (myLearnMode = LearnMode.WRITING)
        Button4.Enabled = (Not myActKanji Is Nothing)
    End Sub

    ''' <summary>
    ''' Exactly one of the three mix-mode menu items ends up checked.
    ''' </summary>
    Private Sub UpdateMixMode()
        MenuItem19.Checked = (myMixMode = DictResourceContainer.MixMode.UNKNOWN_FIRST)
        MenuItem20.Checked = (myMixMode = DictResourceContainer.MixMode.KNOWN_FIRST)
        MenuItem21.Checked = (myMixMode = DictResourceContainer.MixMode.NONE)

    End Sub

    ''' <summary>
    ''' Checks the typed answer. For example, a kanji at known value 2 answered wrong twice and then
    ''' right goes 2, 1, 0, 1. The stage moves INIT to STAGE_1 to STAGE_2, and its dictionary is
    ''' saved three times.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim aSave As Boolean = False
        ' Kept because NextKanji replaces myActKanji before the increment and the save.
        Dim aCheckedKanji As Kanji = myActKanji
        If CheckInput() Then
            ' The next kanji is chosen before the increment, so the pick still sees the old known
            ' value.
            NextKanji(False)
            aCheckedKanji.KnownValue += 1
            aSave = True
        Else
            myActKanji.KnownValue -= 1
            aSave = True
            Button1.Enabled = True
            ' Reading mode reveals the full name, then the translation, then the Button4 for the
            ' reading. Writing mode reveals the translation and then the full name. At STAGE_3
            ' further wrong answers only lower the value.
            Select Case myActState
                Case LearnState.INIT
                    myActState = LearnState.STAGE_1
                    Select Case myLearnMode
                        Case LearnMode.READING
                            Button4.Visible = False
                            ShowFullName()
                        Case LearnMode.WRITING
                            ShowTranslation()
                    End Select
                Case LearnState.STAGE_1
                    myActState = LearnState.STAGE_2
                    Select Case myLearnMode
                        Case LearnMode.READING
                            ShowTranslation()
                        Case LearnMode.WRITING
                            ShowFullName()
                    End Select
                Case LearnState.STAGE_2
                    myActState = LearnState.STAGE_3
                    Select Case myLearnMode
                        Case LearnMode.READING
                            Button4.Visible = True
                        Case LearnMode.WRITING
                            ShowFullName()
                    End Select
            End Select
        End If
        If aSave Then
            aCheckedKanji.Dict.SaveDict()
        End If
    End Sub

    ''' <summary>
    ''' The clicked menu item's text is the recent-dicts label. That text is read late-bound from
    ''' sender.
    ''' </summary>
    Private Sub OnRecentDictsClick(ByVal sender As Object, ByVal e As System.EventArgs)
        myRecentDicts.LoadDicts(CStr(sender.text))
        Reset()
    End Sub

    ''' <summary>
    ''' Enum values come back through Val, and the defaults give READING, mix mode NONE and English.
    ''' This must run before Reset in MainFrm_Load so the restored modes govern the first pick.
    ''' </summary>
    Private Sub LoadSettings()
        myLearnMode = Val(myConfig.GetValue("LearnMode", "0"))
        myMixMode = Val(myConfig.GetValue("MixMode", "0"))
        myActTransLangCode = myConfig.GetValue("TransLangCode", "en")
        myTransLangCodes = New ArrayList(myConfig.GetValue("TransLangCodes", "en,de,fr,it,es").Split(","))
        CheckBox1.Checked = (Val(myConfig.GetValue("ShowRelations", "0")) <> 0)
        myRecentDicts.LoadRecentDicts(myConfig)

    End Sub

    ''' <summary>
    ''' The current dictionary set is added to the recent list before that list is written.
    ''' SaveConfigFile runs last so every value set here reaches the file.
    ''' </summary>
    Private Sub SaveSettings()
        myConfig.SetValue("LearnMode", myLearnMode)
        myConfig.SetValue("MixMode", myMixMode)
        myConfig.SetValue("TransLangCode", myActTransLangCode)
        myConfig.SetValue("ShowRelations", Val(CheckBox1.Checked))
        myRecentDicts.AddToRecentDicts(myDicts)
        myRecentDicts.SaveRecentDicts(myConfig)
        myConfig.SaveConfigFile()

    End Sub

    ''' <summary>
    ''' Skips the current kanji without changing its known value or saving.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        NextKanji(True)
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Reset()
    End Sub

    ''' <summary>
    ''' Cancelling or entering nothing keeps the old code. An unlisted code is lowercased, warned
    ''' about and still used from the next ShowTranslation on.
    ''' </summary>
    Private Sub MenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem6.Click
        Dim aNewTransLangCode As String = InputBox("Enter language code", "Set language code", myActTransLangCode)
        If Len(aNewTransLangCode) > 0 Then
            aNewTransLangCode = aNewTransLangCode.ToLower
            If Not myTransLangCodes.Contains(aNewTransLangCode) Then
                MsgBox("Language code " & aNewTransLangCode & " is not defined !", MsgBoxStyle.Exclamation, "Info")
            End If
            myActTransLangCode = aNewTransLangCode
        End If

    End Sub

    Private Sub MenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        Dim aCreateDictFrm As New CreateDictFrm
        aCreateDictFrm.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Unloads everything: Reset then shows the "漢字" empty state.
    ''' </summary>
    Private Sub MenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem7.Click
        myDicts = New DictResourceContainer
        Reset()
    End Sub

    ''' <summary>
    ''' Tray icon, shown only while the tray mode of MenuItem23 is running.
    ''' </summary>
    Public myIcon As New NotifyIcon
    ''' <summary>
    ''' Settings come first so Reset and the menu checks use the restored modes.
    ''' CheckBox1_CheckedChanged is called directly because setting Checked raises the event only
    ''' when the value changes.
    ''' </summary>
    Private Sub MainFrm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadSettings()
        Reset()
        UpdateLearnMode()
        UpdateMixMode()
        CheckBox1_CheckedChanged(Nothing, Nothing)
        InitIcon()
    End Sub
    ''' <summary>
    ''' All three items share one handler, which tells them apart by their exact text, so captions
    ''' and the handler's strings must stay the same.
    ''' </summary>
    Private Sub InitIcon()
        Dim aContextMenu As New ContextMenu
        aContextMenu.MenuItems.Add("Restore", AddressOf Me.onNotifyIconClick)
        aContextMenu.MenuItems.Add("Set interval", AddressOf Me.onNotifyIconClick)
        aContextMenu.MenuItems.Add("Exit", AddressOf Me.onNotifyIconClick)
        myIcon.ContextMenu = aContextMenu
        myIcon.Icon = Me.Icon

    End Sub

    ''' <summary>
    ''' Returning early keeps the session from being reset when the mode is already active.
    ''' </summary>
    Private Sub MenuItem9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem9.Click
        If myLearnMode = LearnMode.READING Then
            Exit Sub
        End If
        myLearnMode = LearnMode.READING
        UpdateLearnMode()
        Reset()
    End Sub

    Private Sub MenuItem10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem10.Click
        If myLearnMode = LearnMode.WRITING Then
            Exit Sub
        End If
        myLearnMode = LearnMode.WRITING
        UpdateLearnMode()
        Reset()

    End Sub

    ''' <summary>
    ''' End stops the process right after saving, so any tray form and icon go with it.
    ''' </summary>
    Private Sub MainFrm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        SaveSettings()
        End

    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        ListBox1.Visible = CheckBox1.Checked
        CheckBox2.Visible = CheckBox1.Checked
        If CheckBox1.Checked Then
            ShowRelations()
        End If

    End Sub

    Private Sub CheckBox2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged
        ShowRelations()
    End Sub

    ''' <summary>
    ''' In reading mode it reveals the reading. In writing mode it marks the word as written and
    ''' moves on without changing the known value or saving.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Select Case myLearnMode
            Case LearnMode.READING
                ShowReading()
            Case LearnMode.WRITING
                NextKanji(False)
        End Select
    End Sub

    ''' <summary>
    ''' The container reaches AnalyseFrm both through the constructor and the Dicts property, and
    ''' LoadDicts runs before the form is shown. MenuItem14 below passes it only through the
    ''' constructor.
    ''' </summary>
    Private Sub MenuItem11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem11.Click
        Dim aAnalyseFrm As New AnalyseFrm(myDicts)
        aAnalyseFrm.Dicts = myDicts
        aAnalyseFrm.LoadDicts()
        aAnalyseFrm.ShowDialog(Me)

    End Sub

    Private Sub MenuItem14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem14.Click
        Dim aAnalyseFrm As New AnalyseFrm(myDicts)
        aAnalyseFrm.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' DictRes has to be set before RefreshList and NextKanji, which prepare the game before it is
    ''' shown.
    ''' </summary>
    Private Sub MenuItem16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem16.Click
        Dim aTypeGameFrm As New TypeGameFrm
        aTypeGameFrm.DictRes = myDicts
        aTypeGameFrm.RefreshList()
        aTypeGameFrm.NextKanji()
        aTypeGameFrm.ShowDialog(Me)

    End Sub

    ''' <summary>
    ''' Each mix-mode change resets, so the container's new ordering applies from the first kanji.
    ''' </summary>
    Private Sub MenuItem19_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem19.Click
        myMixMode = DictResourceContainer.MixMode.UNKNOWN_FIRST
        UpdateMixMode()
        Reset()

    End Sub

    Private Sub MenuItem20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem20.Click
        myMixMode = DictResourceContainer.MixMode.KNOWN_FIRST
        UpdateMixMode()
        Reset()

    End Sub

    Private Sub MenuItem21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem21.Click
        myMixMode = DictResourceContainer.MixMode.NONE
        UpdateMixMode()
        Reset()

    End Sub
    ''' <summary>
    ''' Nothing until tray mode is first started.
    ''' </summary>
    Private myTrayModeFrm As TrayModeFrm
    ''' <summary>
    ''' Exit closes the main form, which saves the settings. Restore shows the main form again, and
    ''' both dispose the tray form and hide the icon.
    ''' </summary>
    Private Sub onNotifyIconClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim aText As Object = sender.text
        If aText = "Exit" Then
            If Not myTrayModeFrm Is Nothing Then
                myTrayModeFrm.Dispose()
            End If
            myIcon.Visible = False
            Me.Close()

        ElseIf aText = "Restore" Then
            If Not myTrayModeFrm Is Nothing Then
                myTrayModeFrm.Dispose()
            End If
            myIcon.Visible = False
            Me.Show()
            Return

        ElseIf aText = "Set interval" Then
            ' The interval is stored in seconds and defaults to 10.
            Dim aTrayInterval As Integer = CInt(myConfig.GetValue("TrayModeIntSec", "10"))
            Dim aNewIntervalStr As String = InputBox("New interval", "Interval", aTrayInterval)
            ' Cancel gives an empty string and non-positive values are ignored. The config keeps
            ' the Val result while the timer gets CInt of it, so "7.5" is stored as 7.5 and
            ' applied as 8.
            If aNewIntervalStr.Length > 0 AndAlso Val(aNewIntervalStr) > 0 Then
                myConfig.SetValue("TrayModeIntSec", Val(aNewIntervalStr))
                myTrayModeFrm.TimerIntervalSec = CInt(Val(aNewIntervalStr))
            End If

        End If
    End Sub

    ''' <summary>
    ''' Tray mode needs at least one loaded kanji. The tray form gets the container's merged random
    ''' list, and the main form is hidden until Restore or Exit.
    ''' </summary>
    Private Sub MenuItem23_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem23.Click
        If myDicts.TotalKanjiCount = 0 Then
            MsgBox("No Kanjis loaded.", MsgBoxStyle.Information, "Info")
            Exit Sub
        End If
        myTrayModeFrm = New TrayModeFrm(myDicts.MergedRandomKanjis)
        myTrayModeFrm.Show()
        myIcon.Visible = True
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Writes progress as "text value / total", for example "Loading 3 / 10", into the status bar.
    ''' </summary>
    Public Sub UpdateProgress(ByVal thisStr As String, ByVal thisValue As Integer, ByVal thisTotal As Integer) Implements IProgressUpdater.UpdateProgress
        StatusBar1.Text = thisStr & " " & thisValue & " / " & thisTotal
    End Sub
End Class
