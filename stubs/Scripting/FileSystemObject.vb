' Stand-in for the Windows COM object Scripting.FileSystemObject, which this machine lacks.
' CreateObject("Scripting.FileSystemObject") finds it by its ProgId in Scripting.dll beside the
' program. It holds only the members that CommonObjs.FS_Folders_Class calls, over System.IO.
Imports System.IO
Imports System.Runtime.InteropServices

<ProgId("Scripting.FileSystemObject")>
Public Class FileSystemObject
    Public Function FolderExists(ByVal thisPath As String) As Boolean
        Return Directory.Exists(thisPath)
    End Function

    Public Function GetFolder(ByVal thisPath As String) As Folder
        If Not Directory.Exists(thisPath) Then Throw New DirectoryNotFoundException(thisPath)
        Return New Folder(New DirectoryInfo(thisPath))
    End Function

    ''' <summary>
    ''' "C:" for "C:\dir"; on a file system without drive letters, "".
    ''' </summary>
    Public Function GetDriveName(ByVal thisPath As String) As String
        Return Path.GetPathRoot(thisPath).TrimEnd(Path.DirectorySeparatorChar)
    End Function
End Class

''' <summary>
''' A folder or file: name, full path, dates and FileAttributes bits (1 read-only, 2 hidden, 32
''' archive).
''' </summary>
Public MustInherit Class FileSystemItem
    Protected myInfo As FileSystemInfo

    Public ReadOnly Property Name() As String
        Get
            Return myInfo.Name
        End Get
    End Property
    Public ReadOnly Property Path() As String
        Get
            Return myInfo.FullName.TrimEnd(IO.Path.DirectorySeparatorChar)
        End Get
    End Property
    Public ReadOnly Property DateCreated() As Date
        Get
            Return myInfo.CreationTime
        End Get
    End Property
    Public ReadOnly Property DateLastModified() As Date
        Get
            Return myInfo.LastWriteTime
        End Get
    End Property
    Public ReadOnly Property DateLastAccessed() As Date
        Get
            Return myInfo.LastAccessTime
        End Get
    End Property
    Public ReadOnly Property Attributes() As Integer
        Get
            Return CInt(myInfo.Attributes)
        End Get
    End Property
End Class

Public Class Folder
    Inherits FileSystemItem

    Public Sub New(ByVal thisInfo As DirectoryInfo)
        myInfo = thisInfo
    End Sub

    Public ReadOnly Property SubFolders() As List(Of Folder)
        Get
            Return CType(myInfo, DirectoryInfo).GetDirectories().OrderBy(Function(d) d.Name).Select(Function(d) New Folder(d)).ToList
        End Get
    End Property

    Public ReadOnly Property Files() As List(Of File)
        Get
            Return CType(myInfo, DirectoryInfo).GetFiles().OrderBy(Function(f) f.Name).Select(Function(f) New File(f)).ToList
        End Get
    End Property
End Class

Public Class File
    Inherits FileSystemItem

    Public Sub New(ByVal thisInfo As FileInfo)
        myInfo = thisInfo
    End Sub

    Public ReadOnly Property Size() As Long
        Get
            Return CType(myInfo, FileInfo).Length
        End Get
    End Property
End Class
