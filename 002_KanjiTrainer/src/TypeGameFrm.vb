' Runs a drill in which the user spells a word by clicking its non-hiragana characters, shown as
' shuffled buttons. Setting DictRes builds two lists: every character button in random order, and
' the words still to learn. RefreshList lays the buttons out in the panel. NextKanji picks a
' target word, and CheckInput compares each click against that word's expected prefix. The game
' mode is read from the config in the constructor and written back on closing; it controls whether
' characters are shared between words and whether solved ones disappear.
Option Explicit On
Imports System.Drawing.Drawing2D

Public Class TypeGameFrm

    ' Properties
    ' -----------
    Public WriteOnly Property DictRes() As DictResourceContainer
        Set(ByVal Value As DictResourceContainer)
            ' The setter rebuilds both lists, but it neither draws buttons nor picks a word, so
            ' RefreshList and NextKanji must be called afterwards.
            myDictRes = Value
            CreateSingleKanjis()
        End Set
    End Property

    ' Members
    ' --------
    Private myDictRes As DictResourceContainer
    Private mySingleKanjiList As New ArrayList
    Private myToLearnKanjiList As New ArrayList
    Private myActKanji As GameKanji

    Private myGameMode As GAME_MODE


    ' Methods
    ' --------
    Public Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        Dim myGameModeStr As String
        'Add any initialization after the InitializeComponent() call
        myGameModeStr = MainClass.myConfig.GetValue("GameMode", "rs")
        If myGameModeStr = "rs" Then
            myGameMode = GAME_MODE.REMOVE_STONES
        ElseIf myGameModeStr = "ks" Then
            myGameMode = GAME_MODE.KEEP_STONES
        End If
        Me.RefreshStateMenu()
    End Sub


    ' Methods
    ' --------
    Public Sub RefreshList()
        Dim actKanji As GameKanji.SingleGameKanji
        Dim myElement As CustomButton

        If Me.myDictRes Is Nothing Then Exit Sub
        ' The panel is cleared below, so the per-button steps must stay after these checks to
        ' avoid leaving an empty list unhandled.
        If Me.myDictRes.MergedKanjis.Count = 0 Then Exit Sub

        Dim myCount As Integer = 0
        Panel1.Controls.Clear()
        Dim fontSize As Single = 18
        Dim myFont As Font = New Font(FontFamily.GenericSerif, fontSize, FontStyle.Regular)

        ' CType rounds rather than truncates. A 680-pixel panel gives (680-60+2)/62 = 10.03, so 10
        ' columns at 62-pixel steps.
        Dim columns As Integer = CType((Panel1.Width - 60 + 2) / 62, Integer)
        For row As Integer = 0 To 1000
            For col As Integer = 0 To columns - 1
                ' Each pass advances myCount until it reaches a character that needs a button, so
                ' removed characters use up no grid cell. The method returns as soon as the list
                ' is exhausted, not when the rows run out.
                Do
                    actKanji = CType(Me.mySingleKanjiList.Item(myCount), GameKanji.SingleGameKanji)
                    ' Create button only when necessary
                    If (myGameMode = GAME_MODE.KEEP_STONES) OrElse (myGameMode = GAME_MODE.REMOVE_STONES AndAlso actKanji.GameKanji.State <> GameKanji.GameKanjiState.REMOVED) Then
                        myElement = New CustomButton
                        myElement.Width = 60
                        myElement.Height = 55
                        myElement.Left = col * 62
                        myElement.Top = row * 57
                        myElement.RoundCorners = Corners.All
                        myElement.CornerRadius = 20
                        myElement.TextAlign = ContentAlignment.MiddleCenter
                        myElement.BackColor = Color.PeachPuff

                        myElement.Font = myFont

                        myElement.Text = actKanji.KanjiChar
                        AddHandler myElement.Click, AddressOf onButtonClick
                        ' The new button is recorded on the entry and written back into the list,
                        ' linking the list item to its on-screen control.
                        actKanji.Control = myElement
                        mySingleKanjiList.Item(myCount) = actKanji
                        Panel1.Controls.Add(myElement)
                        myCount += 1
                        If myCount >= Me.mySingleKanjiList.Count Then Exit Sub
                        Exit Do
                    Else
                        myCount += 1
                        If myCount >= Me.mySingleKanjiList.Count Then Exit Sub
                    End If
                Loop
            Next col
        Next row
    End Sub

    Private Sub onButtonClick(ByVal sender As Object, ByVal e As EventArgs)
        CheckInput(CType(sender.text, Char), CType(sender, Control))
    End Sub

    Private Sub CheckInput(ByVal thisStr As Char, ByVal thisControl As Control)
        Dim actKanjiStr As String
        Dim nextKanjiStr As String
        Dim tempColor As Color

        actKanjiStr = Kanji.ReplaceHiragana(myActKanji.Kanji.FullName, "")
        nextKanjiStr = Label4.Text & thisStr

        ' Check input char
        If actKanjiStr.StartsWith(nextKanjiStr, StringComparison.Ordinal) Then
            Label4.Text &= thisStr

            ' Correct Kanji
            If actKanjiStr.Length = nextKanjiStr.Length Then
                ' Show this kanji
                tempColor = Label2.ForeColor
                Label2.ForeColor = Color.Green
                ' Refresh paints the change immediately; otherwise the following Sleep would block
                ' the UI thread before the colour ever showed.
                Label2.Refresh()
                Label4.Text = myActKanji.Kanji.FullName
                Label4.Refresh()

                System.Threading.Thread.Sleep(1000)
                Label2.ForeColor = tempColor

                ' Handle action related to game mode
                Select Case myGameMode
                    Case GAME_MODE.KEEP_STONES
                        ' Do nothing
                    Case GAME_MODE.REMOVE_STONES
                        myActKanji.State = GameKanji.GameKanjiState.REMOVED
                        ' Rebuilding the grid after marking the word removed makes its buttons
                        ' disappear and the remaining ones close up.
                        Me.RefreshList()
                End Select
                ' The word is removed from the pending pool in both modes, so NextKanji never
                ' picks it again.
                myToLearnKanjiList.Remove(myActKanji)
                NextKanji()
            Else
                ' Handle action related to game mode
                Select Case myGameMode
                    Case GAME_MODE.KEEP_STONES
                        tempColor = thisControl.BackColor
                        thisControl.BackColor = Color.Green
                        thisControl.Refresh()
                        System.Threading.Thread.Sleep(150)
                        thisControl.BackColor = tempColor
                    Case GAME_MODE.REMOVE_STONES
                        ' The button is only hidden here; the word's state is unchanged, so any
                        ' later RefreshList, for example on resize, shows it again.
                        thisControl.Visible = False
                        thisControl.Refresh()
                End Select
            End If
        ' Wrong char
        Else
            tempColor = thisControl.BackColor
            thisControl.BackColor = Color.Red
            thisControl.Refresh()
            System.Threading.Thread.Sleep(200)
            thisControl.BackColor = tempColor
        End If
    End Sub

    ''' <summary>
    ''' Creates Array of Chars. This Array is Mixed with Random.
    ''' </summary>
    Private Sub CreateSingleKanjis()
        Dim aRandom As New Random
        Me.mySingleKanjiList.Clear()
        Me.myToLearnKanjiList.Clear()

        ' Each call starts from MergedRandomKanjis, so every rebuild yields a fresh shuffle.
        For Each myKanji As Kanji In Me.myDictRes.MergedRandomKanjis
            Dim actGameKanji As New GameKanji(myKanji)

            For Each myChar As Char In myKanji.FullName.ToCharArray
                If Not Kanji.IsHiragana(myChar) Then
                    ' Do not insert Kanji when it could be already inside, if game 
                    ' mode is keep stones
                    If myGameMode = GAME_MODE.REMOVE_STONES OrElse _
                       (myGameMode = GAME_MODE.KEEP_STONES And Not isInSingleKanjiList(myChar)) Then
                        ' Random.Next excludes its upper bound, so with 3 entries the position is
                        ' 0 to 2 and a new entry is never appended after the last one.
                        Dim pos As Integer = CInt(IIf(mySingleKanjiList.Count = 0, 0, aRandom.Next(0, mySingleKanjiList.Count)))
                        Dim newSingleGameKanji As New GameKanji.SingleGameKanji(myChar, actGameKanji)
                        mySingleKanjiList.Insert(pos, newSingleGameKanji)

                        actGameKanji.SingleGameKanjis.Add(newSingleGameKanji)
                    End If
                End If
            Next myChar

            ' A word is queued even if all its characters were hiragana or duplicates and it added
            ' no buttons.
            myToLearnKanjiList.Add(actGameKanji)
        Next
    End Sub

    ''' <summary>
    ''' This is a linear scan, so duplicate checks during a build grow with the square of the
    ''' character count.
    ''' </summary>
    Private Function isInSingleKanjiList(ByVal thisChar As Char)
        For Each actSingleKanji As GameKanji.SingleGameKanji In mySingleKanjiList
            If actSingleKanji.KanjiChar = thisChar Then
                Return True
            End If
        Next
        Return False
    End Function

    Private Sub TypeGameFrm_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        RefreshList()
    End Sub

    ' Methods
    ' --------
    Public Sub NextKanji()
        Dim rand As New Random
        ' Once every word is solved this returns early, leaving the labels on the last word.
        If myToLearnKanjiList.Count = 0 Then Exit Sub

        ' The pick is uniform over the words still pending, so the same word can come up again
        ' after Button1 skips it.
        Me.myActKanji = CType(Me.myToLearnKanjiList(rand.Next(0, Me.myToLearnKanjiList.Count)), GameKanji)

        Label2.Text = myActKanji.Kanji.Reading
        Label3.Text = myActKanji.Kanji.Translation(MainClass.myMainFrm.ActTransLangCode)
        Label4.Text = ""
        Label5.Text = myToLearnKanjiList.Count & " Kanjis left."
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        NextKanji()
        Panel1.Focus()
    End Sub

    ''' <summary>
    ''' The codes written here are the same "ks" and "rs" codes the constructor reads, so the chosen
    ''' mode survives a restart.
    ''' </summary>
    Private Sub TypeGameFrm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim myGameModeStr As String

        Select Case myGameMode
            Case GAME_MODE.KEEP_STONES
                myGameModeStr = "ks"
            Case GAME_MODE.REMOVE_STONES
                myGameModeStr = "rs"
        End Select

        MainClass.myConfig.SetValue("GameMode", myGameModeStr)
    End Sub

    Private Sub RefreshStateMenu()
        Select Case myGameMode
            Case GAME_MODE.KEEP_STONES
                Me.MenuItem9.Checked = False
                Me.MenuItem10.Checked = True
            Case GAME_MODE.REMOVE_STONES
                Me.MenuItem9.Checked = True
                Me.MenuItem10.Checked = False
        End Select
    End Sub

    Private Sub MenuItem9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem9.Click
        myGameMode = GAME_MODE.REMOVE_STONES
        RefreshStateMenu()
        ' Switching mode rebuilds the character list, because the duplicate rule in
        ' CreateSingleKanjis depends on the mode, and then redraws the grid.
        CreateSingleKanjis()
        RefreshList()
    End Sub

    Private Sub MenuItem10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem10.Click
        myGameMode = GAME_MODE.KEEP_STONES
        RefreshStateMenu()
        CreateSingleKanjis()
        RefreshList()
    End Sub

    ' Enums
    ' ------
    Private Enum GAME_MODE
        ''' <summary>
        ''' REMOVE_STONES must stay zero because the constructor relies on it as the fallback for
        ''' unknown config values.
        ''' </summary>
        REMOVE_STONES = 0
        KEEP_STONES = 1
    End Enum

End Class
