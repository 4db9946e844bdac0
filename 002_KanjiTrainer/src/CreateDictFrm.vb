Imports CommonObjs

''' <summary>
''' Opens a dictionary file or starts a new one, adds, changes and removes its words, and saves it
''' as a file that File > Load dict file(s) reads.
''' </summary>
Public Class CreateDictFrm

    Private myDict As New DictResource

    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()
        ' Listed in the enum's order, so the selected index is the KanjiType.
        For Each aType As Kanji.KanjiType In [Enum].GetValues(GetType(Kanji.KanjiType))
            Me.ComboBox1.Items.Add(Kanji.KanjiType2Str(aType))
        Next
        Me.ComboBox1.SelectedIndex = 0
    End Sub

    Public Sub OpenDict(ByVal thisFilePath As String)
        Dim aReader As New XMLWrapperClass
        If aReader.ReadXML_File(thisFilePath) Then
            Dim aDict As New DictResource
            If aDict.LoadDict(aReader, thisFilePath) Then
                myDict = aDict
                Me.TextBox1.Text = myDict.Name
                ListKanjis()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The name in the name box is written into the file, which is built anew from the words.
    ''' </summary>
    Public Sub SaveDictFile(ByVal thisFilePath As String)
        myDict.Name = Me.TextBox1.Text
        myDict.BuildXMLStructure()
        myDict.SaveDict(thisFilePath)
    End Sub

    Private Sub ListKanjis()
        Me.ListView1.Items.Clear()
        For Each aKanji As Kanji In myDict.Kanjis
            Dim aItem As ListViewItem = Me.ListView1.Items.Add(aKanji.FullName)
            aItem.SubItems.Add(aKanji.Reading)
            aItem.SubItems.Add(Kanji.KanjiType2Str(aKanji.Type))
        Next
    End Sub

    ''' <summary>
    ''' Builds a word from the input boxes: readings one a line, translations as "code: text" a
    ''' line.
    ''' </summary>
    Private Function KanjiFromInput(ByVal thisXMLNode As System.Xml.XmlNode) As Kanji
        Dim aKanji As New Kanji(thisXMLNode, myDict, Me.TextBox2.Text, Me.TextBox3.Text, CType(Me.ComboBox1.SelectedIndex, Kanji.KanjiType))
        For Each aLine As String In Me.TextBox4.Lines
            If aLine.Trim.Length > 0 Then aKanji.AddReading(aLine.Trim)
        Next
        For Each aLine As String In Me.TextBox5.Lines
            Dim aParts() As String = aLine.Split(New Char() {":"c}, 2)
            If aParts.Length = 2 Then aKanji.AddTranslation(aParts(0).Trim, aParts(1).Trim)
        Next
        Return aKanji
    End Function

    ' New
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        myDict = New DictResource
        myDict.Name = Me.TextBox1.Text
        ListKanjis()
    End Sub

    ' Open...
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim aOpenDialog As New OpenFileDialog
        aOpenDialog.Filter = "XML Files |*.xml"
        aOpenDialog.InitialDirectory = Application.StartupPath & "\dict"
        If aOpenDialog.ShowDialog(Me) = DialogResult.OK Then
            OpenDict(aOpenDialog.FileName)
        End If
    End Sub

    ' Save...
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim aSaveDialog As New SaveFileDialog
        aSaveDialog.Filter = "XML Files |*.xml"
        aSaveDialog.InitialDirectory = Application.StartupPath & "\dict"
        aSaveDialog.FileName = myDict.LoadedFilePath
        If aSaveDialog.ShowDialog(Me) = DialogResult.OK Then
            SaveDictFile(aSaveDialog.FileName)
        End If
    End Sub

    ' Add
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        myDict.Kanjis.Add(KanjiFromInput(Nothing))
        ListKanjis()
    End Sub

    ' Change: the word keeps its place, its XML node and its rating (a word added here has neither).
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        If Me.ListView1.SelectedIndices.Count = 0 Then Exit Sub
        Dim aIndex As Integer = Me.ListView1.SelectedIndices(0)
        Dim aOld As Kanji = CType(myDict.Kanjis(aIndex), Kanji)
        myDict.Kanjis(aIndex) = KanjiFromInput(aOld.XMLKanjiNode)
        If aOld.KnownValue <> 0 Then CType(myDict.Kanjis(aIndex), Kanji).KnownValue = aOld.KnownValue
        ListKanjis()
    End Sub

    ' Remove
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        If Me.ListView1.SelectedIndices.Count = 0 Then Exit Sub
        myDict.Kanjis.RemoveAt(Me.ListView1.SelectedIndices(0))
        ListKanjis()
    End Sub

    ''' <summary>
    ''' Puts the selected word into the input boxes, ready to be changed.
    ''' </summary>
    Private Sub ListView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
        If Me.ListView1.SelectedIndices.Count = 0 Then Exit Sub
        Dim aKanji As Kanji = CType(myDict.Kanjis(Me.ListView1.SelectedIndices(0)), Kanji)
        Me.TextBox2.Text = aKanji.Name
        Me.TextBox3.Text = aKanji.FullName
        Me.ComboBox1.SelectedIndex = aKanji.Type
        Me.TextBox4.Text = String.Join(vbNewLine, CType(aKanji.Readings.ToArray(GetType(String)), String()))
        Dim aTranslations As String = ""
        For Each aLang As String In aKanji.Translations.Keys
            aTranslations &= aLang & ": " & aKanji.Translations(aLang) & vbNewLine
        Next
        Me.TextBox5.Text = aTranslations
    End Sub

End Class
