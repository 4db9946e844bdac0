Option Explicit On

Public Class DB_Table_Class
    Private MyTableName As String
    Private MyDBItem As DB_Item_Class
    Private MyConn As DB_Class


    Public MyExtDBItems As New Hashtable()

    ''' <summary>Sortierte Liste der Datenbank - Felder dieser Tabelle</summary>
    ''' <remarks>Die internen Referenzen auf die TableItems werden als Index in der SortedList DB_ItemList gespeichert</remarks>
    Public MyDBItems As New SortedList()
    ''' <summary>Returns the name of the table</summary>
    ''' <remarks>The Name should be Lowercase preferably</remarks>
    Public ReadOnly Property TableName() As String
        Get
            TableName = MyTableName
        End Get
    End Property
    ''' <summary>Returns the Number of defined DB-Items of this Table-Object</summary>
    Public ReadOnly Property AnzDBitems() As Integer
        Get
            AnzDBitems = MyDBItems.Count
        End Get
    End Property

    ''' <summary>
    ''' Only the first list stored under an ident is kept; later calls with the same ident are
    ''' silently ignored.
    ''' </summary>
    Public Sub Add_Ext_DB_Item(ByVal MyIdent As Object, ByVal MyDBItems As SortedList)
        If Not MyExtDBItems.ContainsKey(MyIdent) Then
            MyExtDBItems.Add(MyIdent, MyDBItems)
        End If
    End Sub

    ''' <summary>fügt einen DB-Item der Liste hinzu</summary>
    ''' <remarks>Der Parameter MyIndex zur übersicht über die Lage der Definitionen</remarks>
    Public Sub Add_DB_Item(ByRef ThisDBItems As SortedList, ByVal MyIndex As Integer, ByVal MyItemName As String, ByVal MyItemType As String, ByVal MyInitValue As String, ByVal MyAllowNull As Boolean, ByVal MyIsAutoIncrement As Boolean)
        ' Throws if MyIndex is already a key in ThisDBItems.
        ThisDBItems.Add(MyIndex, New DB_Item_Class(MyIndex, MyItemName, MyItemType, MyInitValue, MyAllowNull, MyTableName, Me, MyIsAutoIncrement))
    End Sub

    ''' <summary>Initialisiert die Feldstruktur der Tabelle aufgrund der effektiven Strukturen</summary>
    ''' <remarks>Folgende Informationen werden gesammelt:
    ''' <pre>
    '''     Bezeichnung des Feldes
    '''     Variablen - Typ
    '''     Empty - Value (Bei Array-Variablen das erste Element)
    '''     Allow NULL
    '''     Default-Wert
    '''     Länge zugewiesen wenn charakterbasiert
    ''' </pre></remarks>
    Public Sub Init_DB_Structure()
        Dim MyDefault As String
        Dim MyInitValue As String
        Dim MyIndex As Integer = 0
        Dim MyType As String
        Dim MyFieldName As String
        Dim MyFieldType As String
        Dim MyNull As Boolean
        Dim MyCurCursor As Integer
        Dim MyCursor As Integer
        Dim MyRes As DB_Result_Class

        ' The current cursor is read before CreateCursor so that both can be handed to CloseCursor
        ' at the end.
        MyCurCursor = MyConn.CurrentCursor
        MyCursor = MyConn.CreateCursor(Nothing)

        ' The list is emptied first because SortedList.Add throws on a duplicate key, so a second
        ' call would otherwise fail at index 0.
        MyDBItems.Clear()
        ' MySQL's DESC returns one row per column in table order: Field, Type, Null, Key, Default,
        ' Extra. The reads below use these positions.
        If MyConn.Execute_SQL2("desc " & MyTableName, MyRes, CommandBehavior.Default) Then
            Do While MyRes.FetchNext
                MyFieldName = MyRes.GetValue(0, TypeCode.String)
                MyFieldType = MyRes.GetValue(1, TypeCode.String)
                MyNull = False
                If UCase(MyRes.GetValue(2, TypeCode.String)) = "YES" Then MyNull = True
                MyInitValue = MyRes.GetValue(3, TypeCode.String)
                If TypeName(MyRes.GetValue(4, TypeCode.String)) <> "DBNull" Then
                    MyDefault = Format(MyRes.GetValue(4, TypeCode.String), "")
                End If
                MyType = MyRes.GetValue(5, TypeCode.String)
                ' MyIndex counts rows from 0, so the keys are 0..n-1 in column order.
                ' Auto-increment is found by substring in the Extra column, e.g. "auto_increment".
                Add_DB_Item(MyDBItems, MyIndex, MyFieldName, MyFieldType, MyDefault, MyNull, (InStr(LCase(MyType), "auto_increment") > 0))
                MyIndex += 1
            Loop
        Else
            ' A failed query shows a message instead of raising, so the object is still built with
            ' no items.
            MsgBox("Error - Table " & MyTableName & " does not exist !", MsgBoxStyle.Critical, "Error")
        End If
        MyRes.Close()
        MyConn.CloseCursor(MyCursor, MyCurCursor)
    End Sub
    ''' <summary>Gibt den Index zu einem DBItem aufgrund des Namens heraus</summary>
    ''' <param name="MyName">Name des DBItems</param>
    ''' <returns>Index des DBItems in sortierter Liste</returns>
    ''' <remarks>Ist ein solcher Name nicht vorhanden, wird ein 2 Fehler generiert</remarks>
    Public Function Get_Index(ByVal MyName As String) As Integer
        Dim TabItem As DB_Item_Class
        Dim MyI As Integer = 0

        ' Counts positions in key order. Because the keys run 0..n-1, the result equals the item's
        ' MyTableIndex. Names are compared without regard to case.
        For Each TabItem In MyDBItems.Values
            If LCase(TabItem.MyDBName) = LCase(MyName) Then
                Get_Index = MyI
                Exit Function
            End If
            MyI = MyI + 1
        Next
        ' Reached only when no name matches, including an empty table.
        Err.Raise(2)
    End Function
    ''' <summary>Alle Datenbank-Items auf EmptyValue setzen</summary>
    Public Sub EmptyAllValues()
        For Each MyDBItem In MyDBItems.Values
            MyDBItem.MyValue = MyDBItem.EmptyValue
        Next
    End Sub
    Public Sub New(ByVal MyTabName As String, ByRef ThisDBClass As DB_Class)
        MyTableName = MyTabName
        MyConn = ThisDBClass
        ' The structure is read from the database on every construction.
        Init_DB_Structure()
    End Sub
End Class
