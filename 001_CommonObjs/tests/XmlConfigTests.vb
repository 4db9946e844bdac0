Imports System.Xml

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class XmlConfigTests

    ''' <summary>
    ''' Each call makes a new folder, so a name such as missing.xml never exists beforehand.
    ''' </summary>
    Private Function TempFile(ByVal thisName As String) As String
        Dim aDir As String = Path.Combine(Path.GetTempPath(), "co_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(aDir)
        Return Path.Combine(aDir, thisName)
    End Function

    <Fact>
    Public Sub XmlDocumentBuiltSavedAndReadBack()
        Dim aFile As String = TempFile("doc.xml")
        Dim aXml As New XMLWrapperClass
        Dim aRoot As XmlNode = aXml.InitNewXMLDocument("ROOT")
        Dim aItem As XmlNode = XMLWrapperClass.AddElement(aRoot, "ITEM", "text")
        ' AddAttribute takes name/value pairs and returns the last attribute added.
        Assert.Equal("b", XMLWrapperClass.AddAttribute(aItem, "a", "1", "b", "2").Name)
        ' Adding "a" again replaces its value: it reads back "3", and the count stays 2.
        XMLWrapperClass.AddAttribute(aItem, "a", "3")
        ' When inner XML is given, it replaces the text "ignored".
        XMLWrapperClass.AddElement(aRoot, "INNER", "ignored", "<X/>")
        Assert.True(aXml.SaveXML_File(aFile))

        Dim aRead As New XMLWrapperClass
        Assert.True(aRead.ReadXML_File(aFile))
        Dim aReadItem As XmlNode = XMLWrapperClass.CheckGetElement(aRead.XMLDoc.DocumentElement, "ITEM")
        Assert.Equal("text", aReadItem.InnerText)
        Assert.Equal("3", XMLWrapperClass.CheckGetAttributeValue(aReadItem, "a"))
        Assert.Equal("2", XMLWrapperClass.CheckGetAttribute(aReadItem, "b").Value)
        ' XmlDocument writes an empty element as "<X />".
        Assert.Equal("<X />", XMLWrapperClass.CheckGetElement(aRead.XMLDoc.DocumentElement, "INNER").InnerXml)
        Assert.Equal(2, aReadItem.Attributes.Count)

        Dim aStr As New XMLWrapperClass
        Assert.True(aStr.ReadXML_Str(aRead.XMLDoc.OuterXml))
        Assert.Equal("text", aStr.XMLDoc.DocumentElement("ITEM").InnerText)

        ' Missing pieces give Nothing or the default; bad input gives False and the exception.
        Assert.Null(XMLWrapperClass.CheckGetElement(aReadItem, "NONE"))
        ' A Nothing parent gives Nothing or the default, without an exception.
        Assert.Null(XMLWrapperClass.CheckGetElement(Nothing, "NONE"))
        Assert.Null(XMLWrapperClass.CheckGetAttribute(aReadItem, "none"))
        Assert.Equal("dflt", XMLWrapperClass.CheckGetAttributeValue(aReadItem, "none", "dflt"))
        Assert.Equal("dflt", XMLWrapperClass.CheckGetAttributeValue(Nothing, "a", "dflt"))
        Dim aError As Exception = Nothing
        ' An unclosed element fails to parse; the exception is handed back through the ByRef
        ' argument.
        Assert.False(New XMLWrapperClass().ReadXML_Str("<open>", aError))
        Assert.IsAssignableFrom(Of XmlException)(aError)
        Assert.False(New XMLWrapperClass().ReadXML_File(TempFile("missing.xml")))
        ' A document that cannot be saved leaves the file as it was.
        Dim aSaved As String = File.ReadAllText(aFile)
        ' A wrapper with no document loaded cannot save, and the existing file is left as it was.
        Assert.False(New XMLWrapperClass().SaveXML_File(aFile))
        Assert.Equal(aSaved, File.ReadAllText(aFile))
    End Sub

    <Fact>
    Public Sub ConfigKeepsRegisteredKeysAcrossReload()
        Dim aFile As String = TempFile("config.xml")
        Dim aConfig As New Config_Class(aFile)
        ' Only keys read through GetValue are registered and written on save.
        Assert.Equal("10", aConfig.GetValue("Interval", "10"))
        aConfig.SetValue("Interval", "20")
        ' Set without ever being read, NeverRead is not registered, so KeyExists is False and the
        ' saved file lacks it.
        aConfig.SetValue("NeverRead", "x")
        Assert.Equal("20", aConfig.GetValue("Interval", "10"))
        Assert.False(CBool(aConfig.KeyExists("NeverRead")))
        aConfig.SaveConfigFile()

        ' The reloaded config reads the saved 20 rather than the default.
        Dim aReloaded As New Config_Class(aFile)
        Assert.Equal("20", aReloaded.GetValue("Interval", "10"))
        Assert.False(CBool(aReloaded.KeyExists("NeverRead")))
        Assert.DoesNotContain("NeverRead", File.ReadAllText(aFile))
    End Sub

End Class
