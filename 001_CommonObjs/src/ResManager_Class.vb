' Loads strings from an embedded resource set and fills the product name and version placeholders
' in them from the running application.
Imports System.Reflection
Imports System.Resources
Imports System.Windows.Forms

Public Class ResManager_Class
    Private MyResMan As ResourceManager

    Public Function GetStr(ByVal MyName As String) As String
        Return MyResMan.GetString(MyName).Replace("[Productname]", Application.ProductName).Replace("[ProductVersion]", Application.ProductVersion)
    End Function

    Public Sub New(ByVal MyName As String, Optional ByVal ThisBaseName As String = "")
        If (ThisBaseName.Length = 0) Then ThisBaseName = Application.ProductName
        ' Example: product "Foo" and name "Texts" give base name "Foo.Texts", looked up in the
        ' assembly of this object's runtime type.
        MyResMan = New ResourceManager(ThisBaseName & "." & MyName, Me.GetType.Assembly)
        MyResMan.IgnoreCase = True
    End Sub

End Class
