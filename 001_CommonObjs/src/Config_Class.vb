''' <summary>
''' Keeps string settings in a Hashtable that is filled from an XML file when the object is built
''' and written back on request. The constructor reads the key and value attributes of each child of
''' the CONFIG element. GetValue returns a stored value, or stores and returns the default it was
''' given. SetValue only changes keys that already exist. Both methods that change the table set a
''' changed flag, and SaveConfigFile rewrites the whole file only while that flag is set.
''' </summary>
Public Class Config_Class
    Private MyBasePath As String

    Private MyConfigValues As Hashtable
    Private MyValuesChanged As Boolean

    ''' <summary>
    ''' Unknown keys are ignored without an error, so a new key has to be created first through
    ''' GetValue with a default value.
    ''' </summary>
    Public Sub SetValue(ByVal MyKey As String, ByVal MyValue As String)
        If KeyExists(MyKey) Then
            MyConfigValues(MyKey) = MyValue
            MyValuesChanged = True
        End If
    End Sub

    ''' <summary>
    ''' Reading a missing key stores it. For example, GetValue("Lang", "en") on an empty table adds
    ''' Lang=en, returns "en" and makes the next SaveConfigFile write that item.
    ''' </summary>
    Public Function GetValue(ByVal MyKey As String, ByVal MyDefaultValue As String) As String
        If KeyExists(MyKey) Then
            Return MyConfigValues(MyKey)
        Else
            MyValuesChanged = True
            MyConfigValues.Add(MyKey, MyDefaultValue)
            Return MyDefaultValue
        End If
    End Function

    Public Function KeyExists(ByVal MyKey As String) As Boolean
        Return MyConfigValues.ContainsKey(MyKey)
    End Function

    Public Sub SaveConfigFile()
        If MyValuesChanged Then
            Dim MyXMLWrapperClass As New XMLWrapperClass
            Dim ConfigNode As Xml.XmlNode
            Dim LineNode As Xml.XmlNode
            Dim ThisKey As String

            If System.IO.File.Exists(MyBasePath) Then
                System.IO.File.Delete(MyBasePath)
            End If

            ConfigNode = MyXMLWrapperClass.InitNewXMLDocument("CONFIG", "utf-8")
            ' The ITEM elements come out in the Hashtable's own enumeration order, not in the
            ' order the keys were added.
            For Each ThisKey In MyConfigValues.Keys
                LineNode = XMLWrapperClass.AddElement(ConfigNode, "ITEM", "", "")
                XMLWrapperClass.AddAttribute(LineNode, "key", ThisKey, "value", MyConfigValues(ThisKey))
            Next

            MyXMLWrapperClass.SaveXML_File(MyBasePath)

            MyValuesChanged = False
        End If
    End Sub

    Private Sub InitConfigFile()
        Dim myXMLWrapper As New XMLWrapperClass
        Dim MyNode As Xml.XmlNode
        Dim ItemNode As Xml.XmlNode

        If System.IO.File.Exists(MyBasePath) Then
            myXMLWrapper.ReadXML_File(MyBasePath)

            MyNode = myXMLWrapper.XMLDoc("CONFIG")
            For Each ItemNode In MyNode.ChildNodes
                ' Hashtable.Add throws on a key it already holds, so a file with two ITEM elements
                ' for the same key fails here.
                MyConfigValues.Add(XMLWrapperClass.CheckGetAttributeValue(ItemNode, "key", ""), XMLWrapperClass.CheckGetAttributeValue(ItemNode, "value", ""))
            Next
        End If

        ' Loading the file does not count as a change, so saving right after construction writes
        ' nothing.
        MyValuesChanged = False
    End Sub

    Public Sub New(ByVal ThisBasePath As String)
        MyConfigValues = New Hashtable
        MyBasePath = ThisBasePath

        InitConfigFile()
    End Sub

End Class
