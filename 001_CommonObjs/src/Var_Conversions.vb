' Formats values as display text: counts with a noun, booleans in three styles, byte counts with a
' unit, and seconds as a clock string. Str2Bool reads text back into a boolean, and a helper
' blanks out punctuation. The functions share no state.
Imports System
Imports System.Math

Module Var_Conversions
    ''' <summary>
    ''' Zero and one become the words "No" and "One", and any other value, negatives included, stays
    ''' as digits. For example, 3 with "file"/"files" gives "3 files".
    ''' </summary>
    Function Num2Str(ByVal MyNumber As Integer, Optional ByVal MySubjectSingular As String = "", Optional ByVal MySubjectPlural As String = "") As String
        Select Case MyNumber
            Case 0
                Return IIf(MySubjectPlural.Length = 0, "No", "No " & MySubjectPlural)
            Case 1
                Return IIf(MySubjectSingular.Length = 0, "One", "One " & MySubjectSingular)
            Case Else
                Return IIf(MySubjectPlural.Length = 0, MyNumber, MyNumber & " " & MySubjectPlural)
        End Select
    End Function

    Public Enum MyBoolStyleEnum
        Bool01 = 0
        BoolYesNo = 1
        BoolTrueFalse = 2
    End Enum

    Function Str2Bool(ByVal MyStr As String) As Boolean
        ' Matching ignores case, so "YES" gives True, and any other text gives False.
        Select Case LCase(MyStr)
            Case "true", "yes", "1"
                Return True
            Case Else
                Return False
        End Select
    End Function

    Function Bool2Str(ByVal MyBool As Boolean, Optional ByVal MyBoolStyle As MyBoolStyleEnum = MyBoolStyleEnum.Bool01) As String
        Select Case MyBoolStyle
            Case MyBoolStyleEnum.Bool01
                If MyBool = True Then
                    Return "1"
                Else
                    Return "0"
                End If
            Case MyBoolStyleEnum.BoolYesNo
                If MyBool = True Then
                    Return "Yes"
                Else
                    Return "No"
                End If
            Case MyBoolStyleEnum.BoolTrueFalse
                If MyBool = True Then
                    Return "True"
                Else
                    Return "False"
                End If
        End Select
    End Function

    Function Remove_Special_Chars(ByVal MyStr As String) As String
        MyStr = MyStr.Replace("."c, " "c)
        MyStr = MyStr.Replace("_"c, " "c)
        ' The double-space collapse runs once, before the bracket replacements, so "a_.b" becomes
        ' "a b" but "a(b)" becomes "a b ".
        MyStr = MyStr.Replace("  ", " ")
        MyStr = MyStr.Replace("["c, " "c)
        MyStr = MyStr.Replace("]"c, " "c)
        MyStr = MyStr.Replace("("c, " "c)
        MyStr = MyStr.Replace(")"c, " "c)
        Remove_Special_Chars = MyStr
    End Function

    Function FileSize_To_Str(ByVal MyFileSize As Integer, Optional ByVal MyPrecision As Integer = 1) As String
        If MyFileSize < 1024 Then
            FileSize_To_Str = MyFileSize & " Bytes"
        ElseIf MyFileSize >= 1024 And MyFileSize < 1048576 Then
            ' For example, 1536 with precision 1 gives "1.5 KB"; Math.Round rounds midpoints to
            ' even.
            FileSize_To_Str = Math.Round(MyFileSize / 1024, MyPrecision) & " KB"
        ElseIf MyFileSize >= 1048576 And MyFileSize < 1073741824 Then
            FileSize_To_Str = Math.Round(MyFileSize / (1024 * 1024), MyPrecision) & " MB"
        ElseIf MyFileSize >= 1073741824 Then
            FileSize_To_Str = Math.Round(MyFileSize / (1024 * 1024 * 1024), MyPrecision) & " GB"
        End If
    End Function

    Function Seconds2Time(ByVal MySeconds As Integer) As String
        Dim myModuli, myHours As Integer
        Dim myBuf As String

        ' For example, 3725 leaves 125 after whole hours (1), then 2 minutes and 5 seconds, giving
        ' "1:02:05". 65 gives "01:05".
        myModuli = MySeconds Mod 3600
        myHours = (MySeconds - myModuli) / 3600
        If myHours > 0 Then myBuf &= myHours

        MySeconds = MySeconds - (myHours * 3600)
        myModuli = MySeconds Mod 60
        ' myHours now holds whole minutes.
        myHours = (MySeconds - myModuli) / 60
        If myHours > 0 Or Len(myBuf) > 0 Then
            If Len(myBuf) > 0 Then myBuf += ":"
            ' Mid takes as many zeros as the number lacks to reach two digits, so 2 becomes "02".
            myBuf += Mid("00", 1, 2 - Len(Format(myHours, ""))) & myHours
        End If

        If Len(myBuf) > 0 Then myBuf += ":"
        myBuf += Mid("00", 1, 2 - Len(Format(myModuli, ""))) & myModuli

        Return myBuf
    End Function

End Module
