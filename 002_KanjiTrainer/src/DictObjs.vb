' Loads kanji entries from XML documents into Kanji objects, merges several loaded dictionaries
' into one pool, links kanjis that share characters, and hands them out one at a time for
' practice. DictResource reads an XML document into its kanji list, and can rebuild and save that
' XML. DictResourceContainer keeps DictResources by name and rebuilds the merged list and
' relations on every add or clear. StartRnd must run before NextKanji or TempKanjiCount, because
' the practice pool is Nothing until then. Each long loop reports progress through the optional
' IProgressUpdater.
Option Explicit On 

Imports CommonObjs
Imports System.Xml

Public Class DictResourceContainer
    ''' <summary>
    ''' Keyed by DictResource.Name, so two dictionaries with the same name cannot both be loaded.
    ''' </summary>
    Private myLoadedDictRes As New Hashtable
    Private myMergedKanjis As New ArrayList
    ''' <summary>
    ''' The practice pool NextKanji draws from. It stays Nothing until StartRnd copies the merged
    ''' list into it.
    ''' </summary>
    Private myTempLearnKanjis As ArrayList
    Private myRPU As IProgressUpdater

    Public WriteOnly Property ReadProgressUpdater() As IProgressUpdater
        Set(ByVal Value As IProgressUpdater)
            myRPU = Value
        End Set
    End Property
    Public ReadOnly Property LoadedDictRes() As Hashtable
        Get
            Return myLoadedDictRes
        End Get
    End Property
    Public ReadOnly Property TotalKanjiCount() As Integer
        Get
            Return myMergedKanjis.Count
        End Get
    End Property
    Public ReadOnly Property TempKanjiCount() As Integer
        Get
            Return myTempLearnKanjis.Count
        End Get
    End Property

    ''' <summary>
    ''' Builds a new shuffled copy on each call by repeatedly taking a random index from a clone and
    ''' removing it. With three items it draws from 0..2, then 0..1, then 0. The merged list itself
    ''' is not reordered. The seed is the current millisecond, so two calls in the same millisecond
    ''' give the same order.
    ''' </summary>
    Public ReadOnly Property MergedRandomKanjis() As ArrayList
        Get
            Dim aCloned As ArrayList
            Dim myRnd As New Random(Date.Now.Millisecond)
            Dim aReturn As New ArrayList
            Dim aIndex As Integer

            aCloned = CType(myMergedKanjis.Clone, ArrayList)
            While aCloned.Count > 0
                aIndex = myRnd.Next(0, aCloned.Count)
                aReturn.Add(aCloned.Item(aIndex))
                aCloned.RemoveAt(aIndex)
            End While
            Return aReturn
        End Get
    End Property
    ''' <summary>
    ''' Returns the live list rather than a copy. Changes made by callers last until the next
    ''' ReloadDicts clears and refills it.
    ''' </summary>
    Public ReadOnly Property MergedKanjis() As ArrayList
        Get
            Return myMergedKanjis
        End Get
    End Property


    ''' <summary>
    ''' A dictionary whose name is already loaded is ignored without notice. Every successful add
    ''' rebuilds the whole merged list and all relations.
    ''' </summary>
    Public Sub AddDict(ByVal thisDict As DictResource)
        If myLoadedDictRes.ContainsKey(thisDict.Name) Then
            Exit Sub
        End If

        myLoadedDictRes.Add(thisDict.Name, thisDict)
        ReloadDicts()
    End Sub

    Public Sub ClearDicts()
        myLoadedDictRes.Clear()
        ReloadDicts()
    End Sub

    ''' <summary>
    ''' Refills the merged list in Hashtable enumeration order, which need not match the order the
    ''' dictionaries were added. The progress count restarts at 1 for each dictionary. Relations are
    ''' recreated afterwards because the pool they scan has changed.
    ''' </summary>
    Private Sub ReloadDicts()

        Dim aCnt As Integer

        myMergedKanjis.Clear()

        For Each ThisDict As DictResource In myLoadedDictRes.Values
            aCnt = 1
            For Each ThisKanji As Kanji In ThisDict.Kanjis
                If myRPU Is Nothing = False Then myRPU.UpdateProgress("Adding Kanjis", aCnt, ThisDict.Kanjis.Count)
                myMergedKanjis.Add(ThisKanji)
                aCnt += 1
            Next
        Next
        CreateRelations()

    End Sub

    Public Sub StartRnd()
        myTempLearnKanjis = CType(myMergedKanjis.Clone, ArrayList)
    End Sub
    ''' <summary>
    ''' An empty pool returns thisAddKanji, or Nothing if none was given. Otherwise a kanji is
    ''' picked and removed, and thisAddKanji is appended only after the pick, so it can never come
    ''' back in the same call.
    ''' </summary>
    Public Function NextKanji(ByVal thisAddKanji As Kanji, ByVal thisMixMode As MixMode) As Kanji

        Dim aNum As Integer
        Dim aReturnKanji As Kanji
        Dim aRnd As New Random

        If myTempLearnKanjis.Count = 0 And Not thisAddKanji Is Nothing Then
            Return thisAddKanji
        ElseIf myTempLearnKanjis.Count = 0 Then
            Return Nothing
        Else
            Select Case thisMixMode
                Case MixMode.NONE
                    aNum = aRnd.Next(0, myTempLearnKanjis.Count)
                    aReturnKanji = CType(myTempLearnKanjis.Item(aNum), Kanji)
                    myTempLearnKanjis.RemoveAt(aNum)
                Case MixMode.UNKNOWN_FIRST, MixMode.KNOWN_FIRST
                    Dim aValue As Integer
                    Dim aIndizes As New ArrayList
                    Dim aIndex As Integer
                    Dim aKanji As Kanji

                    ' The search starts from 100 for lowest-first and from -100 for highest-first.
                    ' The loop below then moves it to the pool's actual minimum or maximum
                    ' KnownValue.
                    aValue = IIf(thisMixMode = MixMode.UNKNOWN_FIRST, 100, -100)
                    For Each aKanji In myTempLearnKanjis
                        Select Case thisMixMode
                            Case MixMode.UNKNOWN_FIRST
                                If aKanji.KnownValue < aValue Then aValue = aKanji.KnownValue
                            Case MixMode.KNOWN_FIRST
                                If aKanji.KnownValue > aValue Then aValue = aKanji.KnownValue
                        End Select
                    Next
                    ' Collects every pool index holding the extreme value, so ties are broken at
                    ' random. For example, values 2,0,0,5 in UNKNOWN_FIRST give aValue 0 and
                    ' candidates 1 and 2.
                    For aIndex = 0 To myTempLearnKanjis.Count - 1
                        aKanji = CType(myTempLearnKanjis.Item(aIndex), Kanji)
                        If aKanji.KnownValue = aValue Then aIndizes.Add(aIndex)
                    Next
                    aNum = aRnd.Next(0, aIndizes.Count)
                    aNum = CInt(aIndizes.Item(aNum))
                    aReturnKanji = CType(myTempLearnKanjis.Item(aNum), Kanji)
                    myTempLearnKanjis.RemoveAt(aNum)

            End Select

            If Not thisAddKanji Is Nothing Then myTempLearnKanjis.Add(thisAddKanji)

            Return aReturnKanji
        End If
    End Function


    ''' <summary>
    ''' Selects how NextKanji picks a kanji: pure random, or random among those with the lowest or
    ''' the highest KnownValue.
    ''' </summary>
    Public Enum MixMode
        NONE = 0
        UNKNOWN_FIRST = 1
        KNOWN_FIRST = 2
    End Enum

    ''' <summary>
    ''' Scans every kanji against every other for each character of its full name, so the cost grows
    ''' with the square of the pool size.
    ''' </summary>
    Public Sub CreateRelations()
        Dim aCnt As Integer
        aCnt = 1
        For Each ThisKanji As Kanji In myMergedKanjis
            If myRPU Is Nothing = False Then
                myRPU.UpdateProgress("Creating relations", aCnt, myMergedKanjis.Count)
            End If
            CreateRelationsSingle(ThisKanji)
            aCnt += 1
        Next
    End Sub
    ''' <summary>
    ''' For each character of FullName that is neither hiragana nor "-", every other merged kanji
    ''' whose FullName contains that character is passed to AddRelation. A kanji sharing two such
    ''' characters is passed twice.
    ''' </summary>
    Private Sub CreateRelationsSingle(ByRef thisKanji As Kanji)
        Dim aChar As Char
        Dim aRelKanji As Kanji

        For Each aChar In thisKanji.FullName.ToCharArray
            If Kanji.IsHiragana(aChar) = False And Not aChar = "-" Then
                For Each aRelKanji In myMergedKanjis
                    ' Compares by reference, so only the kanji itself is skipped, even if another
                    ' entry has equal values.
                    If Not aRelKanji Is thisKanji Then
                        If InStr(aRelKanji.FullName, CStr(aChar)) > 0 Then
                            thisKanji.AddRelation(aRelKanji)
                        End If
                    End If
                Next
            End If
        Next
    End Sub

    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal thisRPU As IProgressUpdater)
        MyBase.New()
        ReadProgressUpdater = thisRPU
    End Sub
End Class

Public Class DictResource
    Private myKanjis As New ArrayList
    Private myName As String
    Private myXML As New XMLWrapperClass
    Private myLoadedFilePath As String = ""
    Private myRPU As IProgressUpdater

    Public WriteOnly Property ReadProgressUpdater() As IProgressUpdater
        Set(ByVal Value As IProgressUpdater)
            myRPU = Value
        End Set
    End Property
    Public Property LoadedFilePath() As String
        Get
            Return myLoadedFilePath
        End Get
        Set(ByVal Value As String)
            myLoadedFilePath = Value
        End Set
    End Property
    Public ReadOnly Property Kanjis() As ArrayList
        Get
            Return myKanjis
        End Get
    End Property
    Public Property Name() As String
        Get
            Return myName
        End Get
        Set(ByVal Value As String)
            myName = Value
        End Set
    End Property
    ''' <summary>
    ''' Replaces the current kanji list with the contents of the given document and keeps the
    ''' wrapper for the parameterless SaveDict. Each root child becomes a Kanji built from its name,
    ''' fullname and type attributes, with missing values defaulted. It always returns True.
    ''' </summary>
    Public Function LoadDict(ByVal thisXML As XMLWrapperClass, ByVal thisLoadedFromFilePath As String) As Boolean
        Dim aCnt As Integer
        Dim aNode, aTranslationsNode, aReadingsNode, aTransNode, aReadingNode As XmlNode

        myLoadedFilePath = thisLoadedFromFilePath
        myXML = thisXML
        myKanjis.Clear()
        With Me
            .myName = XMLWrapperClass.CheckGetAttributeValue(thisXML.XMLDoc.DocumentElement, "name", "unnamed")

            aCnt = 1

            For Each aNode In thisXML.XMLDoc.DocumentElement
                If myRPU Is Nothing = False Then myRPU.UpdateProgress("Loading " & thisLoadedFromFilePath, aCnt, thisXML.XMLDoc.DocumentElement.ChildNodes.Count)
                Dim aKanji As New Kanji(aNode, Me, XMLWrapperClass.CheckGetAttributeValue(aNode, "name", "unnamed"), XMLWrapperClass.CheckGetAttributeValue(aNode, "fullname", "unnamed"), XMLWrapperClass.CheckGetAttributeValue(aNode, "type", ""))
                aReadingsNode = XMLWrapperClass.CheckGetElement(aNode, "READINGS")
                aTranslationsNode = XMLWrapperClass.CheckGetElement(aNode, "TRANSLATIONS")
                For Each aReadingNode In aReadingsNode.ChildNodes
                    aKanji.AddReading(aReadingNode.InnerText)
                Next
                For Each aTransNode In aTranslationsNode.ChildNodes
                    ' A translation without a lang attribute is filed under "en".
                    aKanji.AddTranslation(XMLWrapperClass.CheckGetAttributeValue(aTransNode, "lang", "en"), aTransNode.InnerText)
                Next
                ' Val reads only a leading number, so a missing or non-numeric knownval gives 0.
                aKanji.KnownValue = Val(XMLWrapperClass.CheckGetAttributeValue(aNode, "knownval", "0"))

                myKanjis.Add(aKanji)
                aCnt += 1
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Saves the wrapper as it stands. Edits to the kanji list reach the file only after
    ''' BuildXMLStructure has rebuilt the document.
    ''' </summary>
    Public Sub SaveDict()
        If myXML.SaveXML_File("") = False Then
            MsgBox("Error saving file " & myXML.FilePath, MsgBoxStyle.Exclamation, "Error")
        End If
    End Sub
    ''' <summary>
    ''' Replaces the stored wrapper with a fresh KANJIS document aimed at LoadedFilePath. It writes
    ''' the same elements and attributes that LoadDict reads, so a saved file loads back with the
    ''' same names, readings, translations and known values.
    ''' </summary>
    Public Sub BuildXMLStructure()
        Dim aNode, aKanjiNode, aTranslationsNode, aReadingsNode As XmlNode
        Dim aTransNode As XmlNode
        Dim aKanji As Kanji
        Dim aReading As String
        Dim aSinglTrans, aLang As String

        myXML = New XMLWrapperClass
        aNode = myXML.InitNewXMLDocument("KANJIS", "utf-8")
        myXML.FilePath = myLoadedFilePath
        XMLWrapperClass.AddAttribute(aNode, "name", myName, "", "")

        For Each aKanji In myKanjis
            aKanjiNode = XMLWrapperClass.AddElement(aNode, "KANJI", "", "")
            XMLWrapperClass.AddAttribute(aKanjiNode, "name", aKanji.Name, "fullname", aKanji.FullName)
            XMLWrapperClass.AddAttribute(aKanjiNode, "type", Kanji.KanjiType2Str(aKanji.Type), "knownval", aKanji.KnownValue.ToString)
            aReadingsNode = XMLWrapperClass.AddElement(aKanjiNode, "READINGS", "", "")
            For Each aReading In aKanji.Readings
                XMLWrapperClass.AddElement(aReadingsNode, "READING", aReading, "")
            Next
            aTranslationsNode = XMLWrapperClass.AddElement(aKanjiNode, "TRANSLATIONS", "", "")
            For Each aLang In aKanji.Translations.Keys
                aSinglTrans = aKanji.Translations.Item(aLang)
                aTransNode = XMLWrapperClass.AddElement(aTranslationsNode, "TRANSLATION", aSinglTrans, "")
                XMLWrapperClass.AddAttribute(aTransNode, "lang", aLang, "", "")
            Next
        Next

    End Sub
    ''' <summary>
    ''' Changes the wrapper's file path before saving, so later parameterless saves also go to this
    ''' path. LoadedFilePath itself is left unchanged.
    ''' </summary>
    Public Sub SaveDict(ByVal thisToFilePath As String)
        myXML.FilePath = thisToFilePath
        If myXML.SaveXML_File("") = False Then
            MsgBox("Error saving file " & myXML.FilePath, MsgBoxStyle.Exclamation, "Error")
        End If
    End Sub

    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Sets the updater that LoadDict notifies once for each child node it reads.
    ''' </summary>
    Public Sub New(ByVal thisRPU As IProgressUpdater)
        MyBase.New()
        ReadProgressUpdater = thisRPU
    End Sub

End Class
