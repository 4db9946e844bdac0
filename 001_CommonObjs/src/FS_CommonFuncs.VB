Imports System
Imports System.IO
Imports System.Text
Imports Microsoft.Win32
Imports System.Windows.Forms

Module FS_CommonFuncs
    'Read Text content of a file
    Private MyStreamReader As StreamReader
    Private MyStreamWriter As StreamWriter
    Private MyStream As Stream
    Function GetFileContent(ByVal MyFileName As String, ByVal ThisEncoding As System.Text.Encoding) As String
        MyStreamReader = New System.IO.StreamReader(MyFileName, ThisEncoding)
        GetFileContent = MyStreamReader.ReadToEnd()
        MyStreamReader.Close()
        MyStreamReader = Nothing
    End Function

    'Write Text content to a file
    Function SetFileContent(ByVal MyFilename As String, ByRef MyContent As String, ByVal ThisEncoding As System.Text.Encoding) As Boolean
        MyStream = System.IO.File.Create(MyFilename)
        MyStreamWriter = New StreamWriter(MyStream, ThisEncoding)
        MyStreamWriter.Write(MyContent)
        MyStreamWriter.Close()
        MyStream.Close()
        MyStreamWriter = Nothing
        MyStream = Nothing
    End Function

    'Clear contents of a folder
    Function Clear_Folder(ByVal MyFolder As String) As Boolean
        On Error GoTo EndError
        Dim myFilelist() As String
        myFilelist = Directory.GetFiles(MyFolder)
        For Each MyFile As String In myFilelist
            File.Delete(MyFile)
        Next

        Clear_Folder = True
EndError:
    End Function


    '//// Copy all files inside a source folder into a destination folder ////
    Function CopyMoveFolderFiles(ByVal MySrcFolder As String, ByVal MyDestFolder As String, Optional ByVal MyCopyMoveMode As MyCopyMoveModeEnum = MyCopyMoveModeEnum.DoCopy) As Boolean
        On Error GoTo EndError1
        InExcludePathTrail(MyDestFolder, MyInExcludePathTrailModeEnum.DoIncludePathTrail)
        Dim MyFileList() As String

        MyFileList = Directory.GetFiles(MySrcFolder)
        For Each MyFile As String In MyFileList
            If MyCopyMoveMode = MyCopyMoveModeEnum.DoCopy Then
                'Copy
                File.Copy(MyFile, MyDestFolder & GetFileName(MyFile), True)
            ElseIf MyCopyMoveMode = MyCopyMoveModeEnum.DoMove Then
                'Move
                File.Move(MyFile, MyDestFolder & GetFileName(MyFile))
            End If
        Next
        CopyMoveFolderFiles = True
EndError1:
    End Function

    '//// Create Folder if not exists ////
    Function Check_Create_Folder(ByVal MyFolderPath As String) As Boolean
        If Directory.Exists(MyFolderPath) Then
            Check_Create_Folder = True
            Exit Function
        End If
        Directory.CreateDirectory(MyFolderPath)
        Check_Create_Folder = Directory.Exists(MyFolderPath)
    End Function

    '//// Delete folder and re-create it ////
    Function Check_Delete_Create_Folder(ByVal MyFolderPath As String) As Boolean
        If Directory.Exists(MyFolderPath) = True Then
            Directory.Delete(MyFolderPath, True)
        End If
        Check_Create_Folder(MyFolderPath)
        Return Directory.Exists(MyFolderPath)
    End Function

    '//// Delete File ////
    Function Check_Delete_File(ByVal MyFilePath As String) As Boolean
        If File.Exists(MyFilePath) = True Then
            File.Delete(MyfilePath)
        End If
        Return Not File.Exists(MyfilePath)
    End Function

    '//// Delete and then Move ////
    Function Check_Delete_Move_File(ByVal MyFilePath As String, ByVal DestinationDir As String) As Boolean
        Dim MyFilename As String = GetFileName(MyfilePath)
        InExcludePathTrail(DestinationDir, MyInExcludePathTrailModeEnum.DoExcludePathTrail)
        Check_Create_Folder(DestinationDir)
        File.Move(MyFilePath, DestinationDir & "\" & MyFilename)
    End Function

    '//// Delete and then Copy ////
    Function Check_Delete_Copy_File(ByVal MyFilePath As String, ByVal MyDestinationFilePath As String) As Boolean
        Check_Delete_File(MyDestinationFilePath)
        File.Copy(MyFilePath, MyDestinationFilePath, True)
    End Function

    Enum MyCopyMoveModeEnum
        DoCopy = 0
        DoMove = 1
    End Enum

    '//// Check if file already exists and renames it if necessary ////
    Function Check_Rename_File(ByVal MyFilePath As String, Optional ByVal MyNewFileName As String = "") As String
        Dim myNewFilePath, MyActualName As String
        Dim myActualFolder As String = GetFolderPath(MyfilePath)
        MyActualName = GetFileName(MyNewFileName)
        InExcludePathTrail(myActualFolder, MyInExcludePathTrailModeEnum.DoIncludePathTrail)
        If MyNewFileName.Length = 0 Then MyActualName = GetFileName(MyfilePath)
        myNewFilePath = myActualFolder & MyActualName
        If Check_Rename_File2(MyFilePath, myNewFilePath) = False Then
            Dim myc As Integer
            For myc = 1 To 99999
                myNewFilePath = myActualFolder & myc & "_" & MyActualName
                If Check_Rename_File2(MyFilePath, myNewFilePath) Then Exit For
            Next
        End If
        Check_Rename_File = myNewFilePath
    End Function

    '//// Rename file and check if destination is available ////
    Function Check_Rename_File2(ByVal MyFilePath As String, ByVal MyNewFilePath As String) As Boolean
        If File.Exists(MyNewFilePath) = True Then
            Check_Rename_File2 = False
            Exit Function
        End If
        Try
            Rename(MyFilePath, MyNewFilePath)
            Check_Rename_File2 = True
        Catch ex As Exception
            Err.Clear()
            Check_Rename_File2 = False
        End Try
    End Function

    '//// Return only the Filename from full file path ////
    Function GetFileName(ByVal MyFullFilePath As String) As String
        If InStr(MyFullFilePath, "\") > 0 Then
            GetFileName = Mid(MyFullFilePath, InStrRev(MyFullFilePath, "\") + 1)
        Else
            GetFileName = MyFullFilePath
        End If
    End Function

    '//// Returns the filepath from full filepath ////
    Function GetFolderPath(ByVal MyFullFilePath As String) As String
        If InStr(MyFullFilePath, "\") > 0 Then
            GetFolderPath = Mid(MyFullFilePath, 1, InStrRev(MyFullFilePath, "\") - 1)
        Else
            GetFolderPath = MyFullFilePath
        End If
    End Function

    '//// Returns the last foldername from full path name ////
    Function GetFoldername(ByVal MyFullFoldername As String) As String
        InExcludePathTrail(MyFullFoldername, MyInExcludePathTrailModeEnum.DoExcludePathTrail)
        If InStr(MyFullFoldername, "\") > 0 Then
            GetFoldername = Mid(MyFullFoldername, InStrRev(MyFullFoldername, "\") + 1)
        Else
            GetFoldername = MyFullFoldername
        End If
    End Function

    '//// Includes or Excludes backslash at the end of a path ////
    Enum MyInExcludePathTrailModeEnum
        DoIncludePathTrail = 0
        DoExcludePathTrail = 1
    End Enum
    Function InExcludePathTrail(ByRef MyFolder As String, Optional ByVal MyInExcludeMode As MyInExcludePathTrailModeEnum = MyInExcludePathTrailModeEnum.DoExcludePathTrail) As String
        Dim NewStr(0) As Char
        NewStr(0) = "\"
        MyFolder = MyFolder.TrimEnd(NewStr)
        Select Case MyInExcludeMode
            Case MyInExcludePathTrailModeEnum.DoIncludePathTrail
                MyFolder = MyFolder & "\"
            Case MyInExcludePathTrailModeEnum.DoExcludePathTrail
                'Already Trimmed
        End Select
        InExcludePathTrail = MyFolder
    End Function

    '//// Checks if a file is already open preventing acces to it ////
    Function FileIsOpenable(ByVal MyFile As String) As Boolean
        On Error GoTo MyError
        FileIsOpenable = False
        Dim s As IO.Stream
        s = IO.File.Open(MyFile, IO.FileMode.Append)
        s.Close()
        FileIsOpenable = True
MyError:
    End Function

    '//// Returns file's extension ////
    Function GetFileExtension(ByVal MyFilePath As String) As String
        If Len(MyFilepath) > 0 Then
            GetFileExtension = Mid(MyFilepath, InStrRev(MyFilePath, ".") + 1)
        End If
    End Function

    '//// Returns File Size as String ////
    Function GetFileSizeStr(ByVal MyFileSize As Integer) As String
        If MyFileSize < 1024 Then
            GetFileSizeStr = MyFileSize & " Bytes"
        ElseIf MyFileSize >= 1024 And MyFileSize < 1048576 Then
            GetFileSizeStr = Math.Round(MyFileSize / 1024, 1) & " KB"
        Else
            GetFileSizeStr = Math.Round(MyFileSize / 1024 / 1024, 1) & "MB"
        End If
    End Function
End Module

'Namespace CommonObjs
