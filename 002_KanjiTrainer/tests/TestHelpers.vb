Imports System.IO
Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Dictionary files, a config.xml in a temp folder and the main form as MainClass.main makes it.
''' </summary>
Friend Module TestHelpers

    ' 山 and 火山 share 山; 火 and 火山 share 火; 食べる shares nothing (べる is hiragana).
    Friend Const NatureDict As String = "<KANJIS name=""Nature"">" &
        "<KANJI name=""山"" fullname=""山"" type=""noun"" knownval=""2""><READINGS><READING>やま</READING><READING>さん</READING></READINGS>" &
        "<TRANSLATIONS><TRANSLATION lang=""en"">mountain</TRANSLATION><TRANSLATION lang=""de"">Berg</TRANSLATION></TRANSLATIONS></KANJI>" &
        "<KANJI name=""火山"" fullname=""火山"" type=""noun"" knownval=""-1""><READINGS><READING>かざん</READING></READINGS>" &
        "<TRANSLATIONS><TRANSLATION lang=""en"">volcano</TRANSLATION><TRANSLATION lang=""de"">Vulkan</TRANSLATION></TRANSLATIONS></KANJI></KANJIS>"
    ''' <summary>
    ''' Across both dictionaries the knownval attributes take the four values -1, 0, 1 and 2, one
    ''' per entry.
    ''' </summary>
    Friend Const VerbsDict As String = "<KANJIS name=""Verbs"">" &
        "<KANJI name=""食"" fullname=""食べる"" type=""verb"" knownval=""0""><READINGS><READING>たべる</READING></READINGS>" &
        "<TRANSLATIONS><TRANSLATION lang=""en"">eat</TRANSLATION><TRANSLATION lang=""de"">essen</TRANSLATION></TRANSLATIONS></KANJI>" &
        "<KANJI name=""火"" fullname=""火"" type=""noun"" knownval=""1""><READINGS><READING>ひ</READING></READINGS>" &
        "<TRANSLATIONS><TRANSLATION lang=""en"">fire</TRANSLATION><TRANSLATION lang=""de"">Feuer</TRANSLATION></TRANSLATIONS></KANJI></KANJIS>"

    Friend Function NewTempDir() As String
        ' The GUID in "N" format is 32 hex digits without hyphens, so each call gets its own new
        ' folder under the system temp path and no test sees another's files.
        Dim aDir As String = Path.Combine(Path.GetTempPath(), "kt_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(aDir)
        Return aDir
    End Function

    Friend Function WriteFile(ByVal thisDir As String, ByVal thisName As String, ByVal thisContent As String) As String
        Dim aPath As String = Path.Combine(thisDir, thisName)
        File.WriteAllText(aPath, thisContent)
        Return aPath
    End Function

    ''' <summary>
    ''' Points MainClass.myConfig at a config.xml in thisDir, then creates and shows the main form
    ''' as MainClass.main does.
    ''' </summary>
    Friend Function StartMainFrm(ByVal thisDir As String) As MainFrm
        ' The config is set before the form is built, so any MainFrm code that reads
        ' MainClass.myConfig during construction or Show already sees the file in thisDir.
        MainClass.myConfig = New Config_Class(Path.Combine(thisDir, "config.xml"))
        MainClass.myMainFrm = New MainFrm
        MainClass.myMainFrm.Show()
        ' Show raises Load at once, but other work, such as painting and the Shown event, arrives
        ' as queued messages; DoEvents runs them before the caller inspects the form.
        Application.DoEvents()
        Return MainClass.myMainFrm
    End Function

    Friend Function GetField(ByVal thisObj As Object, ByVal thisName As String) As Object
        ' Only private or friend instance fields declared on the object's own type are found. If
        ' the name does not match, GetField returns Nothing and the GetValue call throws.
        Return thisObj.GetType.GetField(thisName, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(thisObj)
    End Function

    Friend Function CallPrivate(ByVal thisObj As Object, ByVal thisName As String, ParamArray thisArgs() As Object) As Object
        ' With no extra arguments, thisArgs is an empty array. An exception thrown by the called
        ' method reaches the caller wrapped in a TargetInvocationException.
        Return thisObj.GetType.GetMethod(thisName, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(thisObj, thisArgs)
    End Function

    ''' <summary>
    ''' CType throws InvalidCastException if the field holds another type, and passes Nothing
    ''' through unchanged.
    ''' </summary>
    Friend Function Dicts(ByVal thisFrm As MainFrm) As DictResourceContainer
        Return CType(GetField(thisFrm, "myDicts"), DictResourceContainer)
    End Function

    Friend Function ActKanji(ByVal thisFrm As MainFrm) As Kanji
        Return CType(GetField(thisFrm, "myActKanji"), Kanji)
    End Function

End Module
