''' <summary>
''' Shows the merged kanji of a DictResourceContainer in a ListView ordered by their known-value
''' rating, and lets the user filter them or reset every rating. LoadDicts is the single path that
''' fills the list: it tags each row with its Kanji and attaches ListSorter, which reads the rating
''' from that tag and the direction from the ListView's Sorting property. Clicking the rating column
''' only flips Sorting. The search button builds a temporary container of matches and passes it to
''' LoadDicts. The reset button zeroes ratings, saves each affected dictionary, and reloads the full
''' set from myDicts.
''' </summary>
Public Class AnalyseFrm

    Public Sub New(ByVal thisDict As KanjiTrainer.DictResourceContainer)
        Me.myDicts = thisDict
        Me.InitializeComponent()
    End Sub

    Private myDicts As DictResourceContainer
    ''' <summary>
    ''' Orders rows by the KnownValue of the Kanji stored in each item's Tag, so it relies on
    ''' LoadDicts having set Tag on every row.
    ''' </summary>
    Private Class ListSorter
        Implements IComparer

        Private myListView As ListView

        ''' <summary>
        ''' Checks the ListView's Sorting on every call, so changing Sorting reverses the order the
        ''' next time the list sorts without creating a new sorter; any value other than Ascending
        ''' sorts high ratings first.
        ''' </summary>
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Select Case myListView.Sorting
                Case SortOrder.Ascending
                    Return Comparer.Default.Compare(x.Tag.KnownValue, y.Tag.KnownValue)
                Case Else 'desc
                    Return Comparer.Default.Compare(y.Tag.KnownValue, x.Tag.KnownValue)
            End Select
        End Function

        Public Sub New(ByVal thisListview As ListView)
            Me.myListView = thisListview
        End Sub

    End Class
    ''' <summary>
    ''' Both buttons are enabled only when the container has at least one merged kanji; the
    ''' constructor stores the container without changing the buttons.
    ''' </summary>
    Public WriteOnly Property Dicts() As DictResourceContainer
        Set(ByVal thisDicts As DictResourceContainer)
            Me.myDicts = thisDicts
            Me.Button1.Enabled = Me.myDicts.MergedKanjis.Count > 0
            Me.Button2.Enabled = Me.myDicts.MergedKanjis.Count > 0
        End Set
    End Property

    Public Sub LoadDicts()
        Me.LoadDicts(Me.myDicts)
    End Sub


    ''' <summary>
    ''' The sorter is removed before filling so rows are just appended as added; it is attached and
    ''' Sort runs once all rows exist. Subitem order fixes the columns: 0 name, 1 readings, 2
    ''' rating, 3 translations.
    ''' </summary>
    Public Sub LoadDicts(ByVal thisDicts As DictResourceContainer)
        Me.ListView1.Items.Clear()
        Me.ListView1.ListViewItemSorter = Nothing
        For Each aKanji As Kanji In thisDicts.MergedKanjis
            Dim myItem As ListViewItem = Me.ListView1.Items.Add(aKanji.FullName)
            myItem.Tag = aKanji
            myItem.SubItems.Add(aKanji.Reading)
            myItem.SubItems.Add(aKanji.KnownValue)
            myItem.SubItems.Add(aKanji.Translation)
        Next
        Me.ListView1.ListViewItemSorter = New ListSorter(Me.ListView1)
        Me.ListView1.Sort()
    End Sub

    Private Sub ListView1_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView1.ColumnClick
        ' Column 2 is the KnownValue subitem added in LoadDicts; clicks on other columns change
        ' nothing.
        If e.Column = 2 Then 'Click on rating
            If Me.ListView1.Sorting = SortOrder.Ascending Then
                Me.ListView1.Sorting = SortOrder.Descending
            Else
                Me.ListView1.Sorting = SortOrder.Ascending
            End If
        End If
    End Sub

    ''' <summary>
    ''' A kanji matches when its type equals the combo text (or "All") and the lowercased search
    ''' text occurs in its full name, its readings, or any translation. An empty search keeps every
    ''' kanji of the chosen type. Results go into a new container, so myDicts itself is never
    ''' filtered.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim strSearch As String = Me.TextBox1.Text.ToLower
        Dim SearchRet As New DictResourceContainer
        For Each aKanji As Kanji In Me.myDicts.MergedKanjis
            'Store all Result kanji in SearchRet
            If Me.ComboBox1.Text = "All" OrElse Me.ComboBox1.Text = Kanji.KanjiType2Str(aKanji.Type) Then
                If strSearch = "" OrElse InStr(LCase(aKanji.FullName), strSearch) <> 0 OrElse InStr(LCase(aKanji.Reading), strSearch) <> 0 Then
                    SearchRet.MergedKanjis.Add(aKanji)
                Else 'Search translations
                    For Each strTrans As String In aKanji.Translations.Values
                        If InStr(LCase(strTrans), strSearch) <> 0 Then
                            SearchRet.MergedKanjis.Add(aKanji)
                            ' Stops at the first matching translation so a kanji is added only
                            ' once.
                            Exit For
                        End If
                    Next
                End If
            End If
        Next
        'Load all the search-result-kanjis
        Me.LoadDicts(SearchRet)
    End Sub

    ''' <summary>
    ''' Setting KnownValue to 0 also updates each kanji's XML node. The hashtable, keyed by
    ''' dictionary name, ensures each dictionary is saved once even when it owns many kanji. The
    ''' reload uses myDicts, so any search filter is dropped.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim DictHash As New Hashtable
        If MsgBox("Reset all ratings ?", MsgBoxStyle.OKCancel, "Reset ratings") = MsgBoxResult.Cancel Then
            Exit Sub
        End If
        For Each aKanji As Kanji In Me.myDicts.MergedKanjis
            aKanji.KnownValue = 0
            If Not DictHash.ContainsKey(aKanji.Dict.Name) Then
                DictHash.Add(aKanji.Dict.Name, aKanji.Dict)
            End If
        Next
        For Each strKey As String In DictHash.Keys
            CType(DictHash(strKey), DictResource).SaveDict()
        Next
        Me.LoadDicts(Me.myDicts)
    End Sub

    ''' <summary>
    ''' The entries are the same KanjiType2Str strings that Button1_Click compares against, so the
    ''' filter matches kanji types exactly; index 0 selects "All".
    ''' </summary>
    Private Sub AnalyseFrm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.ComboBox1.Items.Clear()
        Me.ComboBox1.Items.Add("All")
        Me.ComboBox1.Items.Add(Kanji.KanjiType2Str(Kanji.KanjiType.NOUN))
        Me.ComboBox1.Items.Add(Kanji.KanjiType2Str(Kanji.KanjiType.VERB))
        Me.ComboBox1.Items.Add(Kanji.KanjiType2Str(Kanji.KanjiType.ADJECTIVE))
        Me.ComboBox1.Items.Add(Kanji.KanjiType2Str(Kanji.KanjiType.COUNTER))
        Me.ComboBox1.Items.Add(Kanji.KanjiType2Str(Kanji.KanjiType.OTHER))
        Me.ComboBox1.SelectedIndex = 0
    End Sub
End Class
