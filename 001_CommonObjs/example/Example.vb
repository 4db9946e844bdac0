Imports CommonObjs

''' <summary>
''' CommonObjs as a caller uses it: the folder to list is kept in an XML config file beside the
''' program (Config_Class), and its subfolders, two levels deep, are walked with FS_Folders_Class.
''' Usage: Example.exe [folder]; without a folder, the one saved last time (or the current one).
''' </summary>
Module Example
    Sub Main(ByVal thisArgs() As String)
        Dim aConfig As New Config_Class(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "example.xml"))
        Dim aStartFolder As String = aConfig.GetValue("StartFolder", IO.Directory.GetCurrentDirectory)
        If thisArgs.Length > 0 Then aStartFolder = thisArgs(0)

        Dim aWalker As New FS_Folders_Class
        Dim aFolder As FS_Folders_Class.SubFolder_Type
        If Not aWalker.Read_Subfolders(aStartFolder, 2) Then
            Console.WriteLine("Folder not found: " & aStartFolder)
            Return
        End If
        aConfig.SetValue("StartFolder", aStartFolder)
        aConfig.SaveConfigFile()
        While aWalker.Get_Next_Folder(aFolder)
            Console.WriteLine(New String(" "c, aFolder.FolderDepth * 2) & aFolder.Foldername)
        End While
        Console.WriteLine(aWalker.Anz_Subfolders & " folders")
    End Sub
End Module
