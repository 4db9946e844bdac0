Option Explicit On

Public Class DB_Item_Class
    ''' <summary>Index des DB_Item im lokalen Table_Array</summary>
    Public MyTableIndex As Integer
    ''' <summary>Name des Items</summary>
    Public MyDBName As String
    ''' <summary>Der aktuelle Wert im Item</summary>
    Public MyValue As String
    ''' <summary>Underlying type</summary>
    Public MyType As String
    ''' <summary>wenn TRUE dann darf der Wert NULL sein</summary>
    Public MyAllowNull As Boolean
    ''' <summary>wenn ein Feld auf ein anderes Feld einer anderen Tabelle verweißt, dann wird der Tabellen-Name hier eingetragen</summary>
    Public MyRefTableName As String
    ''' <summary>TRUE if Value is an AUTO_INCREMENT Value</summary>
    ''' <remarks>AUTO_INCREMENT is a MySQL extension to the SQL standard. It lets you automatically assign an unique number to a new row. You won't need to create a field to make the unique key and you don't need to use LAST_INSERT_ID().</remarks>
    Public MyIsAutoIncrement As Boolean
    Private MyDefaultValue As String = ""
    Private MyTableRef As DB_Table_Class


    ''' <summary>Returns the type of this db-item</summary>
    ''' <remarks>Possible Types -> String, Int, Byte, Bool, Date, Time</remarks>
    Public ReadOnly Property ValueType() As TypeCode
        Get
            ' Order matters because the first substring match wins. "tinyint(1)" gives Int32, not
            ' Boolean. "datetime" is caught by "date". "decimal(10,2)" falls through to String.
            If InStr(MyType, "int") > 0 Then
                ValueType = TypeCode.Int32
            ElseIf InStr(MyType, "char") > 0 Then
                ValueType = TypeCode.String
            ElseIf InStr(MyType, "byte") > 0 Then
                ValueType = TypeCode.Boolean
            ElseIf InStr(MyType, "bool") > 0 Then
                ValueType = TypeCode.Boolean
            ElseIf InStr(MyType, "date") > 0 Then
                ValueType = TypeCode.DateTime
            ElseIf InStr(MyType, "time") > 0 Then
                ValueType = TypeCode.DateTime
            Else
                ValueType = TypeCode.String
            End If

        End Get
    End Property
    ''' <summary>Returns the Emptyvalue of this DB-Item</summary>
    ''' <remarks>This is the Initvalue of this DB-Item</remarks>
    Public ReadOnly Property EmptyValue() As String
        Get
            ' This is the DESC default captured at construction. EmptyAllValues copies it back
            ' into MyValue.
            EmptyValue = MyDefaultValue
        End Get
    End Property
    
    Sub New(ByVal ThisTableIndex As Integer, ByVal ThisName As String, ByVal ThisTyp As String, ByVal ThisInitValue As String, ByVal ThisAllowNullValue As Boolean, ByVal ThisTableName As String, ByRef ThisTableRef As DB_Table_Class, ByVal ThisIsAutoIncrement As Boolean)
        MyTableIndex = ThisTableIndex
        MyDBName = ThisName
        ' A new item starts with its value equal to its default.
        MyValue = ThisInitValue
        MyType = ThisTyp
        MyAllowNull = ThisAllowNullValue
        ' Receives the name of the table that owns this item.
        MyRefTableName = ThisTableName
        MyTableRef = ThisTableRef
        MyIsAutoIncrement = ThisIsAutoIncrement
        MyDefaultValue = ThisInitValue
    End Sub
    ''' <summary>Frees the used Memory of this Object</summary>
    Public Sub EmptyAll()
        MyTableIndex = 0
        MyDBName = ""
        MyValue = ""
        MyType = ""
        MyAllowNull = False
        MyRefTableName = ""
        ' Releasing the table reference and default makes EmptyValue return "" from here on.
        MyTableRef = Nothing
        MyDefaultValue = ""
    End Sub
End Class
