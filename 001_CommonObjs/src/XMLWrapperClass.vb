Imports System
Imports System.Math
Imports System.Xml
Imports System.IO

''' <summary>
''' Holds one XmlDocument and the file path last used to read or save it.
''' </summary>
Public Class XMLWrapperClass
    Public XMLDoc As New XmlDocument
    Private myFilePath As String
    Public Property FilePath() As String
        Get
            Return myFilePath
        End Get
        Set(ByVal MyValue As String)
            myFilePath = MyValue
        End Set
    End Property

    'Read XML From A File
    Function ReadXML_File(ByVal ThisFilePath As String, Optional ByRef MyParseExeption As Exception = Nothing) As Boolean
        Try
            ' The path is stored before loading. It is kept even when loading fails and is used by
            ' a later SaveXML_File with no argument.
            myFilePath = ThisFilePath
            XMLDoc.Load(myFilePath)
            ReadXML_File = True
        Catch ex As Exception
            ReadXML_File = False
            ' Failures are not rethrown. The caller sees False and gets the exception here.
            MyParseExeption = ex
        End Try
    End Function

    'Read XML From a String
    Function ReadXML_Str(ByVal ThisXML As String, Optional ByRef MyParseExeption As Exception = Nothing) As Boolean
        Try
            XMLDoc.LoadXml(ThisXML)
            ReadXML_Str = True
        Catch ex As Exception
            ReadXML_Str = False
            MyParseExeption = ex
        End Try
    End Function

    'Write XML file from a Xml Parser object
    Function SaveXML_File(Optional ByVal thisFilePath As String = "") As Boolean
        Try
            ' An empty argument reuses the stored path. If no path was ever set, Save fails and
            ' False is returned.
            If thisFilePath.Length > 0 Then myFilePath = thisFilePath
            ' Save overwrites an existing file; a document it refuses leaves the file as it was.
            XMLDoc.Save(myFilePath)
            SaveXML_File = True
        Catch ex As Exception
            Err.Clear()
            SaveXML_File = False
        End Try
    End Function

    'Create a new Document and Returns its MainNode
    Function InitNewXMLDocument(ByVal MainNodeName As String, Optional ByVal MyEncoding As String = "utf-8") As XmlNode
        ' A document holds only one declaration and one root element. Calling this twice on the
        ' same document throws.
        XMLDoc.AppendChild(XMLDoc.CreateXmlDeclaration("1.0", MyEncoding, ""))
        Return XMLDoc.AppendChild(XMLDoc.CreateNode(XmlNodeType.Element, MainNodeName, ""))
    End Function

    'Tries to Get the Object with this name, if not exists it returns Nothing
    Shared Function CheckGetElement(ByRef MyRootNode As XmlNode, ByVal MyName As String) As XmlNode
        Try
            ' Returns the first child element with this name, or Nothing when there is none. A
            ' Nothing root also yields Nothing.
            CheckGetElement = MyRootNode(MyName)
        Catch ex As Exception
            CheckGetElement = Nothing
        End Try
    End Function

    'Tries to Get an Attribute object with this name, from a Node Object, if not exists it returns Nothing
    Shared Function CheckGetAttribute(ByRef MyRootNode As XmlNode, ByVal MyAttName As String) As XmlAttribute
        Try
            ' Nodes that are not elements have no Attributes, and the resulting exception returns
            ' Nothing.
            Return MyRootNode.Attributes.GetNamedItem(MyAttName)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    'Tries to Get an Attribute value, from a given Node object and Attrib name, if not exists it returns an empty string
    Shared Function CheckGetAttributeValue(ByRef MyRootNode As XmlNode, ByVal MyAttName As String, Optional ByVal MyDefaultValue As String = "") As String
        Try
            Dim myAttrib As XmlAttribute = MyRootNode.Attributes.GetNamedItem(MyAttName)
            If myAttrib Is Nothing Then Return MyDefaultValue
            Return myAttrib.Value
        Catch ex As Exception
            Return MyDefaultValue
        End Try
    End Function

    'Add a new Element, returns the New XmlNode created
    Shared Function AddElement(ByRef MyRootNode As XmlNode, ByVal MyElementName As String, Optional ByVal MyElementValue As String = "", Optional ByVal MyElementInnerXML As String = "") As XmlNode
        ' MyRootNode must not be the XmlDocument itself, because its OwnerDocument is Nothing.
        Dim myNewNode As XmlNode = MyRootNode.OwnerDocument.CreateNode(XmlNodeType.Element, MyElementName, "")
        If MyElementValue.Length > 0 Then myNewNode.InnerText = MyElementValue
        ' When both are given, InnerXml replaces the text set above.
        If MyElementInnerXML.Length > 0 Then myNewNode.InnerXml = MyElementInnerXML
        MyRootNode.AppendChild(myNewNode)
        Return myNewNode
    End Function

    'Type of object that returns an Element Atrribute's name and Values
    Structure MyXMLAttribType
        Dim MyName As String
        Dim MyValue As String
    End Structure

    'Add a new Attribute object, can add up to 1 additional attribute, it's to compact the add attributes lines
    Shared Function AddAttribute(ByVal MyNode As XmlNode, ByVal MyAttribName As String, ByVal MyAttribValue As String, Optional ByVal MyAttribName2 As String = "", Optional ByVal MyAttribValue2 As String = "") As XmlAttribute
        Dim myAttrib As XmlAttribute
        myAttrib = MyNode.OwnerDocument.CreateAttribute(MyAttribName)
        myAttrib.Value = MyAttribValue
        ' An attribute with the same name replaces the existing one.
        MyNode.Attributes.Append(myAttrib)
        If Len(MyAttribName2) > 0 Then
            myAttrib = MyNode.OwnerDocument.CreateAttribute(MyAttribName2)
            myAttrib.Value = MyAttribValue2
            MyNode.Attributes.Append(myAttrib)
        End If
        ' Returns the second attribute when one was added, otherwise the first.
        Return myAttrib
    End Function
End Class
