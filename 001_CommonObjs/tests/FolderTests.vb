Imports System.Xml

Public Class FolderTests

    ' root/a/a1/a11, root/b; files in root (3 bytes) and a1 (5 bytes).
    Private Function MakeTree() As String
        Dim aRoot As String = Path.Combine(Path.GetTempPath(), "walk_" & Guid.NewGuid.ToString("N"))
        ' CreateDirectory makes a, a1 and a11 in one call.
        Directory.CreateDirectory(Path.Combine(aRoot, "a", "a1", "a11"))
        Directory.CreateDirectory(Path.Combine(aRoot, "b"))
        File.WriteAllText(Path.Combine(aRoot, "r.txt"), "abc")
        ' 3 plus 5 bytes gives the 8 that Total_FileSize reports.
        File.WriteAllText(Path.Combine(aRoot, "a", "a1", "f.txt"), "12345")
        Return aRoot
    End Function

    ''' <summary>
    ''' Drains the walker's list as name:depth pairs; the loop ends when Get_Next_Folder returns
    ''' False.
    ''' </summary>
    Private Function Walk(ByVal thisWalker As FS_Folders_Class) As String()
        Dim aList As New List(Of String)
        Dim aFolder As FS_Folders_Class.SubFolder_Type
        While thisWalker.Get_Next_Folder(aFolder)
            aList.Add(aFolder.Foldername & ":" & aFolder.FolderDepth)
        End While
        Return aList.ToArray
    End Function

    ' List mode, with the depth and folder limits.
    <Fact>
    Public Sub ListModeWalksAndLimits()
        Dim aRoot As String = MakeTree()
        Dim aWalker As New FS_Folders_Class
        ' With the defaults, the root is depth 0 and folders come depth-first: a, a1, a11 before
        ' b.
        Assert.True(aWalker.Read_Subfolders(aRoot))
        Assert.Equal({Path.GetFileName(aRoot) & ":0", "a:1", "a1:2", "a11:3", "b:1"}, Walk(aWalker))
        Assert.Equal(5, aWalker.Anz_Subfolders)

        ' Depth limit 1, no folder limit (-1), and True leaves out the root itself.
        aWalker.Read_Subfolders(aRoot, 1, -1, True)
        Assert.Equal({"a:1", "b:1"}, Walk(aWalker))
        aWalker.Read_Subfolders(aRoot, 0)
        Assert.Equal({Path.GetFileName(aRoot) & ":0"}, Walk(aWalker))
        ' A folder limit of 3 stops the walk after the first three folders in walk order.
        aWalker.Read_Subfolders(aRoot, -1, 3)
        Assert.Equal({Path.GetFileName(aRoot) & ":0", "a:1", "a1:2"}, Walk(aWalker))

        Assert.False(aWalker.Read_Subfolders(Path.Combine(aRoot, "missing")))
    End Sub

    ' XML mode writes FOLDER and FILE elements and counts the files.
    <Fact>
    Public Sub XmlModeWritesFoldersAndFiles()
        Dim aRoot As String = MakeTree()
        Dim aWalker As New FS_Folders_Class
        Dim aText As New StringWriter
        Dim aWriter As New XmlTextWriter(aText)
        aWriter.WriteStartElement("WALK")
        Assert.True(aWalker.Read_Subfolders(aRoot, -1, -1, False, Nothing, aWriter, True))
        aWriter.WriteEndElement()
        aWriter.Flush()
        Dim aDoc As New XmlDocument
        aDoc.LoadXml(aText.ToString)
        Assert.Equal(5, aDoc.SelectNodes("//FOLDER").Count)
        ' Root files are written before those in subfolders, so r.txt comes before f.txt.
        Assert.Equal({"r.txt", "f.txt"}, aDoc.SelectNodes("//FILE").Cast(Of XmlNode).Select(Function(n) n.Attributes("NAME").Value).ToArray)
        Assert.Equal("5", aDoc.SelectSingleNode("//FOLDER[@NAME='a1']/FILE/@SIZE").Value)
        Assert.Equal("3", aDoc.SelectSingleNode("//FOLDER[@NAME='a11']/@FOLDER_DEPTH").Value)
        Assert.Equal(2, aWalker.Anz_Files)
        Assert.Equal(8, aWalker.Total_FileSize)
        ' XML mode keeps no list.
        Assert.Empty(Walk(aWalker))

        ' Without the root folder, the caller's element stays open for the caller to close.
        aText = New StringWriter
        aWriter = New XmlTextWriter(aText)
        aWriter.WriteStartElement("WALK")
        ' Without the root, a and b are written as direct children of the caller's WALK element.
        Assert.True(aWalker.Read_Subfolders(aRoot, 1, -1, True, Nothing, aWriter))
        aWriter.WriteEndElement()
        aWriter.Flush()
        aDoc.LoadXml(aText.ToString)
        Assert.Equal({"a", "b"}, aDoc.SelectNodes("/WALK/FOLDER/@NAME").Cast(Of XmlNode).Select(Function(n) n.Value).ToArray)

        ' Sizes past 2 GB add up (a sparse file).
        Using aBig As New FileStream(Path.Combine(aRoot, "b", "big.bin"), FileMode.Create)
            ' 3L << 30 is 3221225472 bytes, past Int32's 2147483647, so the total must be kept as
            ' a Long.
            aBig.SetLength(3L << 30)
        End Using
        ' Folder b holds only big.bin, so the total is its size alone.
        Assert.True(aWalker.Read_Subfolders(Path.Combine(aRoot, "b"), -1, -1, False, Nothing, New XmlTextWriter(New StringWriter), True))
        Assert.Equal(3L << 30, aWalker.Total_FileSize)
        File.Delete(Path.Combine(aRoot, "b", "big.bin"))
    End Sub

End Class
