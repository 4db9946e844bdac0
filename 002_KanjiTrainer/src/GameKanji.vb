''' <summary>
''' Wraps one Kanji for a game, giving it a NORMAL or REMOVED state and a list of SingleGameKanji
''' entries. Each entry pairs one character with the GameKanji it belongs to and the control that
''' displays it.
''' </summary>
Public Class GameKanji
    Public Enum GameKanjiState
        NORMAL
        REMOVED
    End Enum


    Private myState As GameKanjiState = GameKanjiState.NORMAL
    ''' <summary>
    ''' The same list instance is returned by SingleGameKanjis, so callers add and remove entries on
    ''' it directly.
    ''' </summary>
    Private mySingleGameKanjis As New ArrayList
    Private myKanji As Kanji
    Public ReadOnly Property Kanji() As Kanji
        Get
            Return Me.myKanji
        End Get
    End Property


    Public Property State() As GameKanjiState
        Get
            Return Me.myState
        End Get
        Set(ByVal Value As GameKanjiState)
            Me.myState = Value
        End Set
    End Property

    Public ReadOnly Property SingleGameKanjis() As ArrayList
        Get
            Return Me.mySingleGameKanjis
        End Get
    End Property

    Public Sub New(ByVal thisKanji As Kanji)
        Me.myKanji = thisKanji
    End Sub
    Public Class SingleGameKanji
        Public KanjiChar As Char
        Public GameKanji As GameKanji
        Public Control As Windows.Forms.Control 'Control that holds the kanji
        Public Sub New(ByVal thisChar As Char, ByVal thisGameKanji As GameKanji)
            Me.KanjiChar = thisChar
            Me.GameKanji = thisGameKanji
        End Sub
    End Class
End Class
