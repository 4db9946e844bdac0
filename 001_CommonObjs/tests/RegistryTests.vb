Imports Microsoft.Win32

''' <summary>
''' Mono keeps a registry of its own, so these run against it.
''' </summary>
Public Class RegistryTests

    ' Settings under the program key; a missing one writes its default back.
    <Fact>
    Public Sub SettingsSavedReadAndDeleted()
        Dim aProgramKey As String = "Software\CommonObjsTests_" & Guid.NewGuid.ToString("N")
        Dim aReg As New Reg_Class(aProgramKey)
        aReg.SaveMySetting("Opts", "Color", "red")
        Assert.Equal("red", aReg.GetMySetting("Opts", "Color", "blue"))
        Assert.Equal("7", aReg.GetMySetting("\Opts", "Size", "7"))
        Assert.Equal("7", aReg.fWertLesen(aProgramKey & "\Opts", "Size"))
        Assert.Null(aReg.fWertLesen(aProgramKey & "\None", "Size"))

        aReg.fWerteLoeschen(aProgramKey & "\Opts", "")
        Assert.Null(Registry.LocalMachine.OpenSubKey(aProgramKey & "\Opts"))
        Registry.LocalMachine.DeleteSubKey(aProgramKey)
    End Sub

    ' Cached values are served from the cache until UpdateRegKeys rereads them.
    <Fact>
    Public Sub CacheServesValuesUntilUpdated()
        Dim aProgramKey As String = "Software\CommonObjsTests_" & Guid.NewGuid.ToString("N")
        Dim aReg As New Reg_Class(aProgramKey)
        aReg.EnableCache = True
        aReg.ToCacheProgrammKey = aProgramKey
        aReg.SaveMySetting("", "Mode", "a")
        Registry.LocalMachine.OpenSubKey(aProgramKey, True).SetValue("Mode", "b")
        Assert.Equal("a", aReg.GetMySetting("", "Mode"))
        Assert.True(aReg.UpdateRegKeys())
        Assert.Equal("b", aReg.GetMySetting("", "Mode"))
        Assert.False(aReg.UpdateRegKeys())

        ' Values cached from two subkeys; one subkey is deleted and the other's value changed.
        Dim aSubkeys As New Reg_Class(aProgramKey)
        aSubkeys.EnableCache = True
        aSubkeys.SaveMySetting("One", "Width", "1")
        aSubkeys.SaveMySetting("Two", "Height", "2")
        Registry.LocalMachine.DeleteSubKey(aProgramKey & "\One")
        Registry.LocalMachine.OpenSubKey(aProgramKey & "\Two", True).SetValue("Height", "3")
        For Each aChanged As Boolean In {True, False}
            Dim aUpdate As Task(Of Boolean) = Task.Run(Function() aSubkeys.UpdateRegKeys())
            Assert.True(aUpdate.Wait(10000), "UpdateRegKeys does not return")
            Assert.Equal(aChanged, aUpdate.Result)
        Next
        Registry.LocalMachine.DeleteSubKeyTree(aProgramKey)
    End Sub

    ' The program's start builds MyReg, and keys listed in MyRegKeys are read and written.
    <Fact>
    Public Sub MainClassStartsRegistryAccess()
        MainClass.main()
        Assert.NotNull(MainClass_Super.MyReg)
        Assert.EndsWith("\", MainClass_Super.AppPath)
        Dim aKey As New MainClassInit_Super.MyRegValueType With {.Reg_KeySubfolder = "Test" & Guid.NewGuid.ToString("N"), .Reg_KeyName = "Last"}
        MainClass_Super.MyRegKeys(0) = aKey
        Assert.Equal("none", MainClass_Super.GetRegKey(MainClass.MyRegKeysEnum.RK_Nothing, "none"))
        MainClass_Super.SetRegKey(MainClass.MyRegKeysEnum.RK_Nothing, "set")
        Assert.Equal("set", MainClass_Super.GetRegKey(MainClass.MyRegKeysEnum.RK_Nothing, "none"))
        Assert.Equal("set", Registry.LocalMachine.OpenSubKey(MainClass_Super.RegKey & "\" & aKey.Reg_KeySubfolder).GetValue("Last"))
        Registry.LocalMachine.DeleteSubKey(MainClass_Super.RegKey & "\" & aKey.Reg_KeySubfolder)
    End Sub

End Class
