''' <summary>
''' Abstract row cursor returned by the DB_Class queries: callers call FetchNext before reading
''' columns by zero-based index with GetValue, then call Close.
''' </summary>
Public MustInherit Class DB_Result_Class
    Public MyObj As Object
    Public Sub New()
    End Sub
    Public MustOverride Sub Close()
    Public MustOverride Function FetchNext() As Boolean
    Public MustOverride ReadOnly Property HasRows() As Boolean
    Public MustOverride Function GetValue(ByVal MyIndex As Integer, ByVal MyType As System.TypeCode) As Object
    Public MustOverride Function GetFieldType(ByVal MyIndex As Integer) As System.Type

End Class
