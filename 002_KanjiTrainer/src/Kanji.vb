''' <summary>
''' Holds one dictionary entry: its names, type, readings, translations per language, related kanji,
''' and a learning rating bound to its XML node. The rating setter writes back into that node, which
''' is how a later save of the owning DictResource keeps the rating. Shared helpers convert type
''' strings and test characters against the hiragana block.
''' </summary>
Public Class Kanji
    Public Enum KanjiType
        NOUN
        VERB
        ADJECTIVE
        COUNTER
        OTHER
    End Enum
    Private myDict As DictResource
    Private myName As String
    Private myFullname As String
    Private myType As KanjiType
    Private myReadings As New ArrayList
    Private myTranslations As New Hashtable
    Private myXMLKanjiNode As System.Xml.XmlNode
    ''' <summary>
    ''' Filled only through AddRelation, which skips kanji already in the list.
    ''' </summary>
    Private myRelations As New ArrayList(0)
    Private myKnownValue As Integer = 0


    Public ReadOnly Property XMLKanjiNode() As System.Xml.XmlNode
        Get
            Return Me.myXMLKanjiNode
        End Get
    End Property

    Public ReadOnly Property Relations() As ArrayList
        Get
            Return Me.myRelations
        End Get
    End Property

    ''' <summary>
    ''' Clamped to the range -3 to 3 before it is stored, e.g. 5 becomes 3 and -7 becomes -3. The
    ''' clamped value is then passed as the "knownval" attribute of the kanji's XML node.
    ''' </summary>
    Public Property KnownValue() As Integer
        Get
            Return Me.myKnownValue
        End Get
        Set(ByVal Value As Integer)
            If Value > 3 Then Value = 3
            If Value < -3 Then Value = -3
            Me.myKnownValue = Value
            CommonObjs.XMLWrapperClass.AddAttribute(Me.myXMLKanjiNode, "knownval", Me.myKnownValue.ToString, "", "")
        End Set
    End Property

    Public ReadOnly Property Dict() As DictResource
        Get
            Return Me.myDict
        End Get
    End Property

    Public ReadOnly Property Name() As String
        Get
            Return Me.myName
        End Get
    End Property

    Public ReadOnly Property FullName() As String
        Get
            Return Me.myFullname
        End Get
    End Property

    Public ReadOnly Property Readings() As ArrayList
        Get
            Return Me.myReadings
        End Get
    End Property

    ''' <summary>
    ''' Joins the readings with two spaces and trims the trailing ones, e.g. readings "a" and "b"
    ''' give "a  b"; no readings give an empty string.
    ''' </summary>
    Public ReadOnly Property Reading() As String
        Get
            Dim strRet As String = ""
            For Each strReading As String In Me.myReadings
                strRet &= strReading & "  "
            Next
            Return strRet.TrimEnd(" ")
        End Get
    End Property

    Public ReadOnly Property Translations() As Hashtable
        Get
            Return Me.myTranslations
        End Get
    End Property

    ''' <summary>
    ''' Falls back to the combined all-language text when the requested language has no entry.
    ''' </summary>
    Public ReadOnly Property Translation(ByVal thisPrefLang As String) As String
        Get
            If Me.myTranslations.ContainsKey(thisPrefLang) Then
                Return Me.myTranslations(thisPrefLang)
            Else
                Return Me.Translation
            End If
        End Get
    End Property

    ''' <summary>
    ''' Builds one "lang: text, " line per language ending in CrLf, then strips the final CrLf,
    ''' space and comma. For a single entry en=water the result is "en: water". Inner lines keep
    ''' their separators, and the language order follows the hashtable's enumeration.
    ''' </summary>
    Public ReadOnly Property Translation() As String
        Get
            Dim strRet As String = ""
            For Each strLanguage As String In Me.myTranslations.Keys
                strRet &= strLanguage & ": " & Me.myTranslations(strLanguage) & ", " & ControlChars.CrLf
            Next
            Return strRet.TrimEnd(ControlChars.Cr, ControlChars.Lf).TrimEnd(" ").TrimEnd(",")
        End Get
    End Property

    Public ReadOnly Property Type() As KanjiType
        Get
            Return Me.myType
        End Get
    End Property

    Public Sub New(ByVal thisXMLNode As System.Xml.XmlNode, ByVal thisDict As DictResource, ByVal thisName As String, ByVal thisFullName As String, ByVal thisType As KanjiType)
        Me.myXMLKanjiNode = thisXMLNode
        Me.myDict = thisDict
        Me.myName = thisName
        Me.myFullname = thisFullName
        Me.myType = thisType
    End Sub

    Public Sub New(ByVal thisXMLNode As System.Xml.XmlNode, ByVal thisDict As DictResource, ByVal thisName As String, ByVal thisFullName As String, ByVal thisType As String)
        Me.New(thisXMLNode, thisDict, thisName, thisFullName, Kanji.Str2KanjiType(thisType))
    End Sub

    ''' <summary>
    ''' Matching ignores case, and any unrecognised string, including "other", maps to OTHER, so
    ''' KanjiType2Str output always converts back to the same type.
    ''' </summary>
    Public Shared Function Str2KanjiType(ByVal thisStr As String) As KanjiType
        Select Case LCase(thisStr)
            Case "adj"
                Return KanjiType.ADJECTIVE
            Case "noun"
                Return KanjiType.NOUN
            Case "verb"
                Return KanjiType.VERB
            Case "counter"
                Return KanjiType.COUNTER
            Case Else
                Return KanjiType.OTHER
        End Select
    End Function

    Public Shared Function KanjiType2Str(ByVal thisType As KanjiType) As String
        Select Case thisType
            Case KanjiType.ADJECTIVE
                Return "adj"
            Case KanjiType.NOUN
                Return "noun"
            Case KanjiType.VERB
                Return "verb"
            Case KanjiType.COUNTER
                Return "counter"
            Case KanjiType.OTHER
                Return "other"
        End Select
    End Function

    Public Sub AddReading(ByVal thisReading As String)
        Me.myReadings.Add(thisReading)
    End Sub

    ''' <summary>
    ''' Hashtable.Add throws if the same language is added twice for one kanji.
    ''' </summary>
    Public Sub AddTranslation(ByVal thisLang As String, ByVal thisTrans As String)
        Me.myTranslations.Add(thisLang, thisTrans)
    End Sub

    ''' <summary>
    ''' Each hiragana character is replaced by thisReplaceChar, and all other characters are kept in
    ''' order.
    ''' </summary>
    Public Shared Function ReplaceHiragana(ByVal thisStr As String, Optional ByVal thisReplaceChar As String = "-") As String
        Dim strRet As String
        For Each C As Char In thisStr.ToCharArray()
            If IsHiragana(C) Then
                strRet &= thisReplaceChar
            Else
                strRet &= C
            End If
        Next
        Return strRet
    End Function

    ''' <summary>
    ''' An empty string has no non-hiragana characters, so it returns True.
    ''' </summary>
    Public Shared Function IsAllHiragana(ByVal thisStr As String) As Boolean
        For Each C As Char In thisStr.ToCharArray()
            If Not IsHiragana(C) Then
                Return False
            End If
        Next
        Return True
    End Function

    Public Shared Function IsHiragana(ByVal thisChar As Char) As Boolean
        ' Both bounds are exclusive, so the characters at exactly U+3040 and U+309F do not count
        ' as hiragana.
        Return thisChar > ChrW(&H3040) And thisChar < ChrW(&H309F)
    End Function

    Public Sub AddRelation(ByVal thisKanji As Kanji)
        If Me.myRelations.Contains(thisKanji) Then Exit Sub
        Me.myRelations.Add(thisKanji)
    End Sub
End Class
