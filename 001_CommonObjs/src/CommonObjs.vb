' Reads and writes string values under HKEY_LOCAL_MACHINE, keeps an optional in-memory cache of
' those values, and sets up a startup sequence that shares one registry helper across the program.
' Reg_Class writes with fStringSpeichern and reads with fWertLesen, and both feed the cache
' through SetCachedKey. SaveMySetting and GetMySetting put the program key in front of a
' subfolder. MainClass.main stores the startup folder and product name, then runs
' MainClassInit.DoInit, which creates the shared Reg_Class with caching on. GetRegKey and
' SetRegKey resolve an enum entry through MyRegKeys, so MyReg and MyRegKeys must both be filled
' before either is called.
Imports Microsoft.Win32
Public Class Reg_Class

    Private MyProgramKey As String
    Dim MyRegKey As RegistryKey
    Dim MyRegistry As Registry

    ''' <summary>
    ''' A cache entry is held by value, so it must be copied out, changed and stored back for an
    ''' update to stick.
    ''' </summary>
    Private Structure MyCachedRegKeyType
        Dim MyPath As String
        Dim MyKey As String
        Dim MyValue As String
    End Structure

    ''' <summary>
    ''' Entries are keyed by value name only, so two paths that use the same value name share one
    ''' entry.
    ''' </summary>
    Private MyCachedRegValues As New Hashtable
    Private MyCachedRegValue As MyCachedRegKeyType
    ''' <summary>
    ''' Path filter for the cache; when it is empty, SetCachedKey stores values from every path.
    ''' </summary>
    Private MyToCacheProgrammKey As String
    Private MyEnableCache As Boolean = False


    Public WriteOnly Property EnableCache() As Boolean
        Set(ByVal Value As Boolean)
            MyEnableCache = Value
        End Set
    End Property

    Public Property ProgramKey() As String
        Get
            ProgramKey = MyProgramKey
        End Get
        Set(ByVal Value As String)
            MyProgramKey = Value
            ' Creates the key at once so that later opens under it succeed, and closes the handle
            ' straight away.
            Dim AK As RegistryKey = Registry.LocalMachine.CreateSubKey(Value)
            AK.Close()
        End Set
    End Property

    Public WriteOnly Property ToCacheProgrammKey() As String
        Set(ByVal Value As String)
            MyToCacheProgrammKey = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns True when an entry is added or its value changes. It returns the default False when
    ''' caching is off, the path is filtered out, or the value is unchanged.
    ''' </summary>
    Private Function SetCachedKey(ByVal MyPath As String, ByVal MyKey As String, ByVal MyValue As String) As Boolean
        If MyEnableCache Then
            If (MyPath = MyToCacheProgrammKey) Or Len(MyToCacheProgrammKey) = 0 Then
                If MyCachedRegValues.ContainsKey(MyKey) Then
                    If MyValue <> MyCachedRegValues.Item(MyKey).MyValue Then
                        MyCachedRegValue = MyCachedRegValues.Item(MyKey)
                        MyCachedRegValue.MyValue = MyValue
                        MyCachedRegValues.Item(MyKey) = MyCachedRegValue
                        Return True
                    End If
                Else
                    MyCachedRegValue.MyPath = MyPath
                    MyCachedRegValue.MyKey = MyKey
                    MyCachedRegValue.MyValue = MyValue
                    MyCachedRegValues.Add(MyKey, MyCachedRegValue)
                    Return True
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' A lookup only hits when the path matches the filter exactly, and MyHasKey tells the caller
    ''' whether it did.
    ''' </summary>
    Private Function GetCachedKey(ByVal MyPath As String, ByVal MyKey As String, ByRef MyHasKey As Boolean) As String
        If MyPath = MyToCacheProgrammKey Then
            If MyCachedRegValues.ContainsKey(MyKey) Then
                MyHasKey = True
                Return MyCachedRegValues.Item(MyKey).MyValue
            Else : MyHasKey = False
                Return ""
            End If
        Else : MyHasKey = False
            Return ""
        End If
    End Function


    Public Sub fStringSpeichern(ByVal sPath As String, ByVal sValue As String, ByVal iData As String)
        'Code for Win32.RegistryKey, do NOT modify with VBasic code
        MyRegKey = Registry.LocalMachine.CreateSubKey(sPath)
        MyRegKey.SetValue(sValue, iData)
        MyRegKey.Close()

        If MyEnableCache Then
            SetCachedKey(sPath, sValue, iData)
        End If
    End Sub

    ''' <summary>
    ''' The EnableCache parameter decides whether the cache is checked first. The class-wide
    ''' MyEnableCache decides whether a registry read updates the cache, and ValueChanged receives
    ''' SetCachedKey's result.
    ''' </summary>
    Public Function fWertLesen(ByRef sPath As String, ByRef sValue As String, Optional ByVal EnableCache As Boolean = False, Optional ByRef ValueChanged As Boolean = False) As String
        'Code for Win32.RegistryKey, do NOT modify with VBasic code

        Dim MyHasKey As Boolean = False
        If EnableCache Then
            fWertLesen = GetCachedKey(sPath, sValue, MyHasKey)
        End If

        If Not MyHasKey Then


            ' If the key is missing, the result stays Nothing.
            MyRegKey = Registry.LocalMachine.OpenSubKey(sPath)

            If Not MyRegKey Is Nothing Then
                ' A missing value name gives Nothing.
                fWertLesen = MyRegKey.GetValue(sValue)
                MyRegKey.Close()

                If MyEnableCache Then
                    ValueChanged = SetCachedKey(sPath, sValue, fWertLesen)
                End If

            End If
        End If


    End Function

    Public Sub fWerteLoeschen(ByRef sPath As String, ByRef sValue As String)
        ' Removes the whole subkey at sPath, and sValue is not used.
        Registry.LocalMachine.DeleteSubKey(sPath)
    End Sub


    Public Sub SaveMySetting(ByVal Subfolder As String, ByVal SettingKey As String, ByRef Value As String)
        ' For example, "Opts" becomes "\Opts", so the path becomes ProgramKey & "\Opts".
        If Subfolder.Length > 0 Then If Left(Subfolder, 1) <> "\" Then Subfolder = "\" + Subfolder
        fStringSpeichern(MyProgramKey & Subfolder, SettingKey, Value)
    End Sub

    Public Function GetMySetting(ByVal Subfolder As String, ByVal SettingKey As String, Optional ByRef Default_Val As String = "") As String
        If Subfolder.Length > 0 Then If Left(Subfolder, 1) <> "\" Then Subfolder = "\" + Subfolder
        GetMySetting = fWertLesen(MyProgramKey & Subfolder, SettingKey, MyEnableCache)
        ' A missing or empty value is replaced by the default, and the default is written back so
        ' later reads find it.
        If Len(GetMySetting) = 0 Then
            GetMySetting = Default_Val
            fStringSpeichern(MyProgramKey & Subfolder, SettingKey, Default_Val)
        End If
    End Function

    Public Function UpdateRegKeys() As Boolean
        Dim IsEqual As Boolean = False
        UpdateRegKeys = False
        While True
            ' Each pass reads every cached entry straight from the registry. A reported change
            ' restarts the scan, so the loop ends only after a full pass with no change. The
            ' result is True if any pass saw a change.
            For Each MyCachedRegValue In MyCachedRegValues.Values
                IsEqual = False
                fWertLesen(MyCachedRegValue.MyPath, MyCachedRegValue.MyKey, False, IsEqual)
                If IsEqual Then
                    UpdateRegKeys = True
                    Continue While
                End If
            Next
            Exit While
        End While
    End Function


    Public Sub New(Optional ByVal MyProgKey As String = "")
        ProgramKey = MyProgKey
    End Sub

End Class


Public MustInherit Class MainClass_Super
    Private Shared MyAppPath As String
    Private Shared MyRegKey As String
    Public Shared MyReg As Reg_Class
    Public Shared MyRegKeys As New Hashtable
    Public Shared ReadOnly Property AppPath() As String
        Get
            Return MyAppPath
        End Get
    End Property
    Public Shared ReadOnly Property RegKey() As String
        Get
            Return MyRegKey
        End Get
    End Property

    Protected Shared Sub Main_Super(ByVal ThisRegKey As String)
        MyAppPath = Windows.Forms.Application.StartupPath
        ' A trailing backslash lets callers append file names directly.
        If Right(MyAppPath, 1) <> "\" Then MyAppPath += "\"
        MyRegKey = ThisRegKey
    End Sub

    Protected Shared Sub ExitProgram_Super()
    End Sub


    ''' <summary>
    ''' Int turns the enum into the integer key of MyRegKeys, and the fields of the MyRegValueType
    ''' entry are read late-bound.
    ''' </summary>
    Public Shared Function GetRegKey(ByVal MyRegKey As MainClass.MyRegKeysEnum, Optional ByVal MyDefaultValue As String = "") As String
        Return MyReg.GetMySetting(MyRegKeys.Item(Int(MyRegKey)).Reg_KeySubfolder, MyRegKeys.Item(Int(MyRegKey)).Reg_KeyName, MyDefaultValue)
    End Function
    Public Shared Sub SetRegKey(ByVal MyRegKey As MainClass.MyRegKeysEnum, ByVal MyValue As String)
        MyReg.SaveMySetting(MyRegKeys.Item(Int(MyRegKey)).Reg_KeySubfolder, MyRegKeys.Item(Int(MyRegKey)).Reg_KeyName, MyValue)
    End Sub
End Class

Public MustInherit Class MainClassInit_Super

    Public Structure MyRegValueType
        Dim Reg_KeySubfolder As String
        Dim Reg_KeyName As String
    End Structure

    Public MustOverride Sub DoInit()

    Protected Function GetRegValue(ByVal ThisKeySubfolder As String, ByVal ThisKeyName As String) As MyRegValueType
        GetRegValue.Reg_KeySubfolder = ThisKeySubfolder
        GetRegValue.Reg_KeyName = ThisKeyName
    End Function

    Protected MustOverride Sub InitGlobals()
    Protected MustOverride Sub InitRegKeys()
    Protected MustOverride Sub InitModules()
    Protected MustOverride Sub InitClasses()
    Protected MustOverride Sub PostInits()


End Class

Public Class MainClass
    Inherits MainClass_Super
    Public Enum MyRegKeysEnum As Integer
        RK_Nothing = 0
    End Enum
    ''' <summary>
    ''' Created when MainClass is first used, before main calls DoInit.
    ''' </summary>
    Protected Shared MyMainInit As New MainClassInit
    Public Shared Sub main()
        ' RegKey must be set here, before DoInit, because InitClasses builds MyReg from it.
        MainClass_Super.Main_Super(Windows.Forms.Application.ProductName)
        MyMainInit.DoInit()
    End Sub

End Class

Public Class MainClassInit
    Inherits MainClassInit_Super

    ''' <summary>
    ''' InitRegKeys runs inside InitGlobals, so the key table is filled before MyReg is created in
    ''' InitClasses.
    ''' </summary>
    Public Overrides Sub DoInit()
        InitGlobals()
        InitModules()
        InitClasses()
        PostInits()
    End Sub

    Protected Overrides Sub InitGlobals()
        InitRegKeys()
    End Sub

    Protected Overrides Sub InitRegKeys()
    End Sub
    Protected Overrides Sub InitModules()
    End Sub


    Protected Overrides Sub InitClasses()
        ' Constructing Reg_Class sets ProgramKey, which creates the key under HKEY_LOCAL_MACHINE.
        MainClass_Super.MyReg = New Reg_Class(MainClass_Super.RegKey)
        MainClass_Super.MyReg.EnableCache = True
    End Sub

    Protected Overrides Sub PostInits()
    End Sub


End Class
