Option Explicit On

Imports MySql.Data.MySqlClient

Public Class DB_Result_Class_MySQL
  Inherits DB_Result_Class

  Public Overrides ReadOnly Property HasRows() As Boolean
    Get
      Return Not MyObj Is Nothing AndAlso MyObj.HasRows
    End Get
  End Property

  Public Overrides Sub Close()
    If Not MyObj Is Nothing Then MyObj.Close()
  End Sub

  Public Overrides Function FetchNext() As Boolean
    Return Not MyObj Is Nothing AndAlso MyObj.Read
  End Function

  Public Overrides Function GetFieldType(ByVal MyIndex As Integer) As System.Type
    Return MyObj.GetFieldType(MyIndex)
  End Function


  Public Overrides Function GetValue(ByVal MyIndex As Integer, ByVal MyType As TypeCode) As Object
    Try
      ' A NULL field reads as the type's empty value, without a message: "" as text, otherwise
      ' Nothing, which the caller takes as 0, False or the default Date.
      If MyType <> TypeCode.DBNull AndAlso MyObj.IsDBNull(MyIndex) Then Return IIf(MyType = TypeCode.String, "", Nothing)
      Select Case MyType
        Case TypeCode.Boolean
          Dim value As Object
          value = MyObj.GetValue(MyIndex)
          ' NULL reads as False, a byte converts numerically, an sbyte goes through its text
          ' form, empty text is False and exactly "YES" is True; anything else is left to
          ' GetBoolean.
          If LCase(TypeName(value)) = "dbnull" Then
            Return False
          ElseIf LCase(TypeName(value)) = "byte" Then
            Return CBool(value)
          ElseIf LCase(TypeName(value)) = "sbyte" Then
            Return CBool(value.ToString())
          ElseIf Len(value) = 0 Then
            Return False
          ElseIf value = "YES" Then
            Return True
          Else
            Return MyObj.GetBoolean(MyIndex)
          End If
        Case TypeCode.Byte
          Return MyObj.GetByte(MyIndex)
        Case TypeCode.Char
          Return MyObj.GetChar(MyIndex)
        Case TypeCode.DateTime
          Dim dt As MySql.Data.Types.MySqlDateTime
          dt = MyObj.GetMySqlDateTime(MyIndex)
          ' Invalid MySQL dates, such as all-zero dates, can't become a Date, so they return the
          ' default Date instead of throwing.
          If dt.IsValidDateTime Then
            Return MyObj.GetDateTime(MyIndex)
          Else
            Return New Date
          End If
        Case TypeCode.DBNull
          Return DBNull.Value
        Case TypeCode.Decimal
          Return MyObj.GetDecimal(MyIndex)
        Case TypeCode.Double
          Return MyObj.GetDouble(MyIndex)
        Case TypeCode.Empty
          Return String.Empty
        Case TypeCode.Int16
          Return MyObj.GetInt16(MyIndex)
        Case TypeCode.Int32
          Return MyObj.GetInt32(MyIndex)
        Case TypeCode.Int64
          Return MyObj.GetInt64(MyIndex)
        Case TypeCode.String
          Dim Ret As String = ""
          ' Stored text carries double quotes as &#34;, so they are restored before returning.
          Ret = Replace(MyObj.GetString(MyIndex), "&#34;", Chr(34))
          If Ret Is Nothing Then Return "" Else Return Ret
        Case TypeCode.Object
        Case TypeCode.Single

      End Select
    Catch ex As Exception
      ' Any other read or conversion error is shown to the user and cleared, and the function then
      ' returns Nothing.
      MsgBox(Err.Description)
      Err.Clear()
    End Try
  End Function
End Class
