Public MustInherit Class DB_Class
#Region "Properties"

#Region "Constants and Private Vars"

    ''' <summary>
    ''' Escape_String turns this placeholder into a single backslash after it has doubled the real
    ''' backslashes, so a caller can use it to get one backslash that is not doubled.
    ''' </summary>
    Public Const MyEscapeConst As String = "__ESCAPE__"
    Public Const MY_DUMMY_FIELD_NAME As String = "DummyField"

    Protected MyServerIP As String
    Protected MyDB_Username As String
    Protected MyDB_Password As String
    ''' <summary>
    ''' It starts empty, so HasValidDBConnectionInfo stays False until a database name is set.
    ''' </summary>
    Protected MyDB_DBName As String = ""

    Protected MyLast_SQL_Error As String
    Protected MyCurrentCursor As Integer = 0
    Protected MySaveCursors As New Hashtable

#End Region

#Region "Abstracts"

    Public MustOverride ReadOnly Property CursorCount() As Integer
    Public MustOverride ReadOnly Property CurrentCursor() As Integer

#End Region


#Region "Public Properties"
    Public Property ServerIP() As String
        Get
            Return MyServerIP
        End Get
        Set(ByVal Value As String)
            MyServerIP = Value
        End Set
    End Property
    Public Property DB_Username() As String
        Get
            Return MyDB_Username
        End Get
        Set(ByVal Value As String)
            MyDB_Username = Value
        End Set
    End Property
    Public Property DB_Password() As String
        Get
            Return MyDB_Password
        End Get
        Set(ByVal Value As String)
            MyDB_Password = Value
        End Set
    End Property
    Public Property DB_DBName() As String
        Get
            Return MyDB_DBName
        End Get
        Set(ByVal Value As String)
            MyDB_DBName = Value
        End Set
    End Property
    Public ReadOnly Property HasValidDBConnectionInfo() As Boolean
        Get
            ' Len of Nothing is 0, so an unset server or database name counts as invalid. A user
            ' name and password are not needed for this check.
            Return Len(MyServerIP) > 0 And Len(MyDB_DBName) > 0
        End Get
    End Property

    Public ReadOnly Property Last_SQL_Error()
        Get
            Return MyLast_SQL_Error
        End Get
    End Property

#End Region

#End Region

#Region "Functions"

#Region "Overloaded Get Single Value Functions"

    ''' <summary>
    ''' Builds "select column from table" plus an optional where clause, then reads column 0 of the
    ''' first row as a Boolean. If there is no row, the function returns its default, False. Unlike
    ''' the other getters, it opens the result with the default command behaviour, but it still
    ''' reads only one row.
    ''' </summary>
    Public Function Get_Single_Bool_Value(ByRef MyItemName As DB_Item_Class, Optional ByRef MyWhereString As String = "") As Boolean
        Dim MyBufferdSQL As String
        Dim MyResult As DB_Result_Class

        ' The where string is appended as SQL text, so the caller must supply any quoting its
        ' values need.
        MyBufferdSQL = "select " & MyItemName.MyDBName & " from " & MyItemName.MyRefTableName
        If Len(MyWhereString) > 0 Then
            MyBufferdSQL = MyBufferdSQL & " where " & MyWhereString
        End If
        Execute_SQL2(MyBufferdSQL, MyResult)
        If MyResult.FetchNext Then
            Get_Single_Bool_Value = MyResult.GetValue(0, TypeCode.Boolean)
        End If
        MyResult.Close()
    End Function

    ''' <summary>
    ''' Same pattern as the Boolean getter, but the first row is read with SingleRow behaviour. If
    ''' no row matches, the result is 0.
    ''' </summary>
    Public Function Get_Single_Num_Value(ByRef MyItemName As DB_Item_Class, Optional ByRef MyWhereString As String = "") As Integer
        Dim MyBufferdSQL As String
        Dim MyResult As DB_Result_Class

        MyBufferdSQL = "select " & MyItemName.MyDBName & " from " & MyItemName.MyRefTableName
        If Len(MyWhereString) > 0 Then
            MyBufferdSQL = MyBufferdSQL & " where " & MyWhereString
        End If
        Execute_SQL2(MyBufferdSQL, MyResult, CommandBehavior.SingleRow)
        If MyResult.FetchNext Then
            Get_Single_Num_Value = MyResult.GetValue(0, TypeCode.Int32)
        End If
        MyResult.Close()
    End Function

    ''' <summary>
    ''' The column expression and table come in as raw strings instead of a DB_Item_Class, so the
    ''' column can be any SQL expression, such as "max(id)".
    ''' </summary>
    Public Function Get_Single_Num_Value(ByVal MyItem As String, ByVal MyTableName As String, Optional ByRef MyWhereString As String = "") As Integer
        Dim MyBufferdSQL As String
        Dim MyResult As DB_Result_Class

        MyBufferdSQL = "select " & MyItem & " from " & MyTableName
        If Len(MyWhereString) > 0 Then
            MyBufferdSQL = MyBufferdSQL & " where " & MyWhereString
        End If
        Execute_SQL2(MyBufferdSQL, MyResult, CommandBehavior.SingleRow)
        If MyResult.FetchNext Then
            Get_Single_Num_Value = MyResult.GetValue(0, TypeCode.Int32)
        End If
        MyResult.Close()
    End Function


    ''' <summary>
    ''' The stored text is converted back with Replace_Hash2Unicode, the reverse of the encoding
    ''' Add_Parameter uses on write. If no row matches, the result is Nothing.
    ''' </summary>
    Public Function Get_Single_String_Value(ByRef MyItemName As DB_Item_Class, Optional ByRef MyWhereString As String = "") As String
        Dim MyBufferdSQL As String
        Dim MyResult As DB_Result_Class

        MyBufferdSQL = "select " & MyItemName.MyDBName & " from " & MyItemName.MyRefTableName
        If Len(MyWhereString) > 0 Then
            MyBufferdSQL = MyBufferdSQL & " where " & MyWhereString
        End If
        Execute_SQL2(MyBufferdSQL, MyResult, CommandBehavior.SingleRow)
        If MyResult.FetchNext Then
            Get_Single_String_Value = Replace_Special_Chars(MyResult.GetValue(0, TypeCode.String), Replace_Special_Chars_Direction.Replace_Hash2Unicode)
        End If
        MyResult.Close()
    End Function

    ''' <summary>
    ''' The table is optional. For example, Get_Single_String_Value("NOW()", "") runs "select NOW()"
    ''' with no from clause.
    ''' </summary>
    Public Function Get_Single_String_Value(ByRef MyItem As String, ByVal MyTableName As String, _
                                    Optional ByRef MyWhereString As String = "") As String

        Dim MyBufferdSQL As String
        Dim MyResult As DB_Result_Class

        MyBufferdSQL = "select " & MyItem
        If Len(MyTableName) > 0 Then
            MyBufferdSQL &= " from " & MyTableName
        End If
        If Len(MyWhereString) > 0 Then
            MyBufferdSQL &= " where " & MyWhereString
        End If
        Execute_SQL2(MyBufferdSQL, MyResult, CommandBehavior.SingleRow)
        If MyResult.FetchNext Then
            Get_Single_String_Value = Replace_Special_Chars(MyResult.GetValue(0, TypeCode.String), Replace_Special_Chars_Direction.Replace_Hash2Unicode)
        End If
        MyResult.Close()
    End Function

#End Region

#Region "Overloaded Update Single Value Functions"

    Public Function Set_Single_String_Value(ByRef MyItemName As DB_Item_Class, _
                                            Optional ByRef MyWhereString As String = "") As Boolean
        Dim MyBufferedSQL As String
        Dim MyParameters As New ArrayList
        MyBufferedSQL = "update " & MyItemName.MyRefTableName & " set " & MyItemName.MyDBName & " = " & Add_Parameter(MyParameters, MyItemName.MyValue)
        If Len(MyWhereString) > 0 Then
            MyBufferedSQL = MyBufferedSQL & " where " & MyWhereString
        End If

        Return Execute_SQL(MyBufferedSQL, True, MyParameters)
    End Function

#End Region

#Region "Overloaded Get Row Functions"

#End Region

#Region "Overloaded Insert Row Functions"
    ''' <summary>
    ''' Columns follow the SortedList's key order, and the table name is taken from the first item.
    ''' The result is the id produced by LAST_INSERT_ID() when the insert succeeds and
    ''' DoGetLastInsertedID is set, and 0 otherwise.
    ''' </summary>
    Public Function Insert_Single_Row(ByRef MyItems As SortedList, Optional ByVal DoGetLastInsertedID As Boolean = True) As Integer
        Dim MyIndex As Integer = 0
        Dim ThisItem As DB_Item_Class
        Dim MyBufferdSQL As String
        Dim MyResult As DB_Result_Class
        Dim MyParameters As New ArrayList

        'Generate the SQL String
        'Insert statement into table
        For Each ThisItem In MyItems.Values
            MyIndex += 1
            ' Only the first item opens the statement, so all items are taken to belong to that
            ' item's table.
            If MyIndex = 1 Then
                MyBufferdSQL = "insert into " & ThisItem.MyRefTableName & " ("
            End If
            'value item
            MyBufferdSQL = MyBufferdSQL & ThisItem.MyDBName & ", "
        Next
        'save everything and replace the last ", " by a ")"
        MyBufferdSQL = Mid(MyBufferdSQL, 1, Len(MyBufferdSQL) - 2)
        ' The Mid before this line removed the trailing ", " the loop left, so "insert into t (a,
        ' b, " became "insert into t (a, b".
        MyBufferdSQL = MyBufferdSQL & ") VALUES ("
        'values
        For Each ThisItem In MyItems.Values
            ' Empty values bypass the parameter list. Types that Needs_Char34 treats as text get a
            ' literal pair of double quotes, and all other types get 0, so an empty int column is
            ' inserted as 0.
            If Len(ThisItem.MyValue) = 0 Then
                If Needs_Char34(ThisItem.MyType, ThisItem.MyValue) Then
                    MyBufferdSQL = MyBufferdSQL & """" & """"
                Else
                    MyBufferdSQL = MyBufferdSQL & "0"
                End If
            Else
                ' A non-empty value becomes a parameter placeholder such as @p1, or stays literal
                ' if it is NOW(), TRUE, FALSE or NULL for an unquoted type.
                MyBufferdSQL = MyBufferdSQL & Needs_Char34(ThisItem, MyParameters)
            End If
            MyBufferdSQL = MyBufferdSQL & ", "
        Next
        'save everything and replace the last ", " by a ")"
        MyBufferdSQL = Mid(MyBufferdSQL, 1, Len(MyBufferdSQL) - 2)
        MyBufferdSQL = MyBufferdSQL & ")"
        ' A failed insert returns 0, not the id of an earlier row.
        If Execute_SQL(MyBufferdSQL, True, MyParameters) AndAlso DoGetLastInsertedID Then
            ' LAST_INSERT_ID() is the MySQL function that returns the auto-increment value
            ' produced by the most recent insert in the session.
            Execute_SQL2("select LAST_INSERT_ID()", MyResult)
            MyResult.FetchNext()
            Insert_Single_Row = MyResult.GetValue(0, TypeCode.Int32)
            MyResult.Close()
        End If
    End Function

#End Region

#Region "Overloaded Update Row Functions"
    ''' <summary>
    ''' The table name comes from the first item that has one. Auto-increment items are left out of
    ''' the SET list, and so are items without a column name or a type.
    ''' </summary>
    Public Function Update_Single_Row(ByVal MyItems As SortedList, ByVal MyWhere As String) As Boolean
        Dim ThisItem As DB_Item_Class
        Dim MyBufferdSQL As String
        Dim MyWhereString As String
        Dim MyParameters As New ArrayList

        'Generate the SQL String
        MyBufferdSQL = "update " & Check_Get_Table_Name_Of_Items(MyItems) & " SET "
        ' When MyWhere is empty, MyWhereString stays Nothing and adds nothing, so the update has
        ' no where clause.
        If Len(MyWhere) > 0 Then
            MyWhereString = " where " & MyWhere
        End If

        'fields
        For Each ThisItem In MyItems.Values
            If Not ThisItem.MyIsAutoIncrement Then
                Check_Empty_Add_Item_Update(ThisItem, MyBufferdSQL, MyParameters)
            End If
        Next

        'save everything and ...
        MyBufferdSQL = Mid(MyBufferdSQL, 1, Len(MyBufferdSQL) - 2) & MyWhereString

        Return Execute_SQL(MyBufferdSQL, True, MyParameters)
    End Function

    Public Function Update_Single_Row(ByVal MyItems As SortedList, Optional ByVal MyPrimaryKeyIndexInMyItems As Integer = 0) As Boolean
        Dim MyIndex As Integer
        Dim ThisItem As DB_Item_Class
        Dim MyBufferdSQL As String
        Dim MyWhereString As String
        Dim MyParameters As New ArrayList

        MyIndex = 0

        MyBufferdSQL = "update " & Check_Get_Table_Name_Of_Items(MyItems) & " SET "
        ' fields
        For Each ThisItem In MyItems.Values

            If MyIndex = MyPrimaryKeyIndexInMyItems Then
                MyWhereString = " where " & ThisItem.MyDBName & " = " & Needs_Char34(ThisItem, MyParameters)
            Else
                MyBufferdSQL = MyBufferdSQL & ThisItem.MyDBName & "=" & Needs_Char34(ThisItem, MyParameters) & ", "
            End If

            'increase index
            MyIndex += 1
        Next

        'save everything and ...
        MyBufferdSQL = Mid(MyBufferdSQL, 1, Len(MyBufferdSQL) - 2) & MyWhereString

        Return Execute_SQL(MyBufferdSQL, True, MyParameters)
    End Function
    ''' <summary>
    ''' MyItems and MyValues are parallel arrays matched by index. Values go into the SQL as text,
    ''' not as parameters, so NOW() or 5 are passed through unchanged.
    ''' </summary>
    Public Function Update_Single_Row(ByVal MyItems() As String, ByVal MyValues() As String, ByVal MyTable As String, ByVal MyWhereClause As String) As Boolean
        Dim MyIndex As Integer
        Dim ThisItem As String
        Dim MyBufferdSQL As String
        MyIndex = 0
        MyBufferdSQL = "update " & MyTable & " SET "
        'fields
        For Each ThisItem In MyItems
            MyBufferdSQL = MyBufferdSQL & MyItems(MyIndex) & "="

            If MyValues(MyIndex).StartsWith("""") AndAlso MyValues(MyIndex).EndsWith("""") Then
                ' Mid(value, 2, Len - 2) strips the outer quotes, so that only inner quotes become
                ' &#34;. For example, "a"b" with its outer quotes becomes "a&#34;b".
                MyBufferdSQL = MyBufferdSQL & """" & Escape_Char34(Mid(MyValues(MyIndex), 2, Len(MyValues(MyIndex)) - 2)) & """"
            Else
                MyBufferdSQL = MyBufferdSQL & MyValues(MyIndex)
            End If

            MyBufferdSQL = MyBufferdSQL & ", "

            MyIndex = MyIndex + 1
        Next
        'save everything and ...
        If Len(MyWhereClause) > 0 Then MyWhereClause = " where " & MyWhereClause
        ' The Mid removes the trailing ", " from the last column. The where keyword was added only
        ' when a clause was given.
        MyBufferdSQL = Mid(MyBufferdSQL, 1, Len(MyBufferdSQL) - 2) & MyWhereClause

        Update_Single_Row = Execute_SQL(MyBufferdSQL)
    End Function

#End Region

#Region "Overloaded Delete Row Functions"

    ''' <summary>
    ''' The clause is always put after " where " as SQL text.
    ''' </summary>
    Public Function Delete_Single_Row(ByVal MyTableName As String, ByVal MyWhereclause As String) As Boolean
        Dim MyBufferdSQL As String
        MyBufferdSQL = "delete from " & MyTableName & " where " & MyWhereclause

        Return Execute_SQL(MyBufferdSQL)
    End Function
#End Region

#Region "Overloaded Select functions"
    'Select_Data
    Public Function Select_Data(ByRef MySelectItems As SortedList, _
                                Optional ByVal MyWhereClause As String = "", _
                                Optional ByVal DoLoadInItems As Boolean = False, _
                                Optional ByVal OrderByClause As String = "", _
                                Optional ByVal FromTables As String = "") As DB_Result_Class
        'Select fields from table 
        Dim MyIndex As Integer
        Dim ThisItem As DB_Item_Class
        Dim MyBufferdSQL As String
        Dim MyResult As DB_Result_Class

        ' Columns are qualified as table.column. Items with an empty column name are left out of
        ' the select list.
        MyBufferdSQL = "select "
        'fields
        For Each ThisItem In MySelectItems.Values
            If Len(ThisItem.MyDBName) > 0 Then
                MyBufferdSQL = MyBufferdSQL & ThisItem.MyRefTableName & "." & ThisItem.MyDBName & ", "
            End If
        Next
        'save everything and ...
        MyBufferdSQL = Mid(MyBufferdSQL, 1, Len(MyBufferdSQL) - 2)
        ' Without FromTables, the from clause uses the table of the last item in the loop, because
        ' ThisItem keeps that value after For Each ends. Pass FromTables to select over a join of
        ' several tables.
        If Len(FromTables) = 0 Then
            MyBufferdSQL = MyBufferdSQL & " from " & ThisItem.MyRefTableName
        Else
            MyBufferdSQL = MyBufferdSQL & " from " & FromTables
        End If

        If Len(MyWhereClause) > 0 Then
            MyBufferdSQL = MyBufferdSQL & " where " & MyWhereClause
        End If
        If Len(OrderByClause) > 0 Then
            ' The prefix is added only when the clause does not already contain "order by" in any
            ' letter case, so "name desc" becomes " order by name desc".
            If InStr(LCase(OrderByClause), "order by") = 0 Then
                OrderByClause = " order by " & OrderByClause
            End If
        End If
        MyBufferdSQL = MyBufferdSQL & " " & OrderByClause
        Execute_SQL2(MyBufferdSQL, MyResult)

        MyIndex = 0
        ' With DoLoadInItems, the first row is copied into the items' MyValue fields and the
        ' result is closed before it is returned. Otherwise the caller must read the result and
        ' Close it.
        If DoLoadInItems Then
            If MyResult.HasRows Then
                MyResult.FetchNext()
                For Each ThisItem In MySelectItems.Values
                    ' Items without a name have no column in the select.
                    If Len(ThisItem.MyDBName) > 0 Then
                        ' Each value is fetched by the item's ValueType and mapped back from the
                        ' stored hash form, matching Add_Parameter's encoding on write.
                        ThisItem.MyValue = Replace_Special_Chars(MyResult.GetValue(MyIndex, ThisItem.ValueType), Replace_Special_Chars_Direction.Replace_Hash2Unicode)
                        MyIndex += 1
                    End If
                Next
            End If
            MyResult.Close()
        End If

        Return MyResult
    End Function
    ''' <summary>
    ''' With WithoutWhere, the clause is appended directly with no keyword and no space added. This
    ''' allows clauses such as " order by name", which must bring their own leading space. The
    ''' caller must close the returned result.
    ''' </summary>
    Public Function Select_Data(ByRef MyItems As String, ByVal MyTables As String, Optional ByVal MyWhereClause As String = "", Optional ByVal SelectAsDistinct As Boolean = False, Optional ByVal WithoutWhere As Boolean = False) As DB_Result_Class
        Dim MyBufferdSQL As String
        Dim MyResult As DB_Result_Class

        If SelectAsDistinct Then
            MyBufferdSQL = "select distinct " & MyItems
        Else
            MyBufferdSQL = "select " & MyItems
        End If
        MyBufferdSQL = MyBufferdSQL & " from " & MyTables

        If Len(MyWhereClause) > 0 Then
            If WithoutWhere Then
                MyBufferdSQL = MyBufferdSQL & MyWhereClause
            Else
                MyBufferdSQL = MyBufferdSQL & " where " & MyWhereClause
            End If
        End If
        Execute_SQL2(MyBufferdSQL, MyResult)

        Return MyResult
    End Function
    ''' <summary>
    ''' TRUNCATE TABLE removes every row. The success flag from Execute_SQL is discarded.
    ''' </summary>
    Public Sub Flush_Table(ByVal MyTableName As String)
        Dim MyBufferedSQL As String
        MyBufferedSQL = "TRUNCATE TABLE " & MyTableName
        Execute_SQL(MyBufferedSQL)
    End Sub
    Public Sub Flush_Table(ByVal MyTable As DB_Table_Class)
        Dim MyBufferedSQL As String
        MyBufferedSQL = "TRUNCATE TABLE " & MyTable.TableName
        Execute_SQL(MyBufferedSQL)
    End Sub
    ''' <summary>
    ''' The where keyword is added only when MyWhere does not already start with it. For "x=1" the
    ''' statement becomes "select count(*) from t where x=1", while for " WHERE x=1" only a space is
    ''' inserted. With no row, the result is 0.
    ''' </summary>
    Public Function GetCount(ByVal MyTables As String, ByVal MyWhere As String) As Integer
        Dim MyBufferdSQL As String
        Dim MyResult As DB_Result_Class
        MyBufferdSQL = "select count(*) from " & MyTables & _
                        IIf(Len(MyWhere) > 0, IIf(LCase(Left(MyWhere.TrimStart(" "c), 5)) = "where", " ", " where ") & MyWhere, "")
        Execute_SQL2(MyBufferdSQL, MyResult)
        If MyResult.HasRows Then
            MyResult.FetchNext()
            GetCount = MyResult.GetValue(0, TypeCode.Int32)
        End If
        MyResult.Close()
    End Function

#End Region

#End Region

#Region "PrivateFunctions"

#Region "Support Functions"

    ''' <summary>
    ''' Returns the table of the first item that has a table name, or Nothing if no item has one.
    ''' </summary>
    Private Function Check_Get_Table_Name_Of_Items(ByRef MyItems As SortedList) As String
        Dim ThisItem As DB_Item_Class
        For Each ThisItem In MyItems.Values
            If Len(ThisItem.MyRefTableName) > 0 Then
                Check_Get_Table_Name_Of_Items = ThisItem.MyRefTableName
                Exit Function
            End If
        Next
    End Function

    ''' <summary>
    ''' Adds "column = placeholder, " to the SQL. The caller trims the last ", ".
    ''' </summary>
    Private Sub Check_Empty_Add_Item_Update(ByRef MyItem As DB_Item_Class, ByRef MySQL As String, ByVal MyParameters As ArrayList)
        If MyItem.MyDBName <> "" And MyItem.MyType <> "" Then
            MySQL = MySQL & MyItem.MyDBName & " = " & Needs_Char34(MyItem, MyParameters) & ", "
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Builds "column = value" as SQL text with no parameter, wrapping the value in double quotes
    ''' for the types Needs_Char34 marks. A non-empty ThisValue takes the place of the item's own
    ''' value, so a varchar item name with the value bob gives name = "bob".
    ''' </summary>
    Private Function Build_Where_String(ByVal MyDB_Item As DB_Item_Class, Optional ByVal ThisValue As String = "") As String
        Dim Needs34 As Boolean = False
        Needs34 = Needs_Char34(MyDB_Item.MyType)
        Build_Where_String = MyDB_Item.MyDBName & " = "
        'open
        If Needs34 Then Build_Where_String = Build_Where_String & """"
        'value
        If Len(ThisValue) > 0 Then
            Build_Where_String = Build_Where_String & ThisValue
        Else
            Build_Where_String = Build_Where_String & MyDB_Item.MyValue
        End If
        If Needs34 Then Build_Where_String = Build_Where_String & """"

    End Function

    ''' <summary>
    ''' Decides from the first three letters of the lowercased type whether a value counts as quoted
    ''' text. For example, "int(11)" gives False and "varchar(64)" gives True. Types starting with
    ''' "tin", such as "tinyint(1)" and "tinytext", fall into Case Else and are decided by
    ''' substrings. Unmatched types such as "float" keep the default False.
    ''' </summary>
    Private Function Needs_Char34(ByVal MyType As String, Optional ByVal ThisValue As String = "") As Boolean 'MUST BE BOOLEAN
        Dim ThisItem As String = LCase(Mid(MyType, 1, 3))
        Select Case ThisItem
            Case "big", "int"
                Needs_Char34 = False
            Case "var", "lon", "med", "tex", "cha", "enu"
                Needs_Char34 = True
            Case "dat", "tim"
                ' NOW() in any letter case stays unquoted, so the server evaluates it instead of
                ' storing the text.
                If UCase(ThisValue) = "NOW()" Then
                    Needs_Char34 = False
                Else : Needs_Char34 = True
                End If
            Case Else
                If InStr(LCase(MyType), "varchar") > 0 Then Needs_Char34 = True
                If InStr(LCase(MyType), "tinyint") > 0 Then Needs_Char34 = False
                If InStr(LCase(MyType), "tinytext") > 0 Then Needs_Char34 = True
        End Select
    End Function

    ''' <summary>
    ''' The item's value as a parameter of the statement; only NOW(), and TRUE, FALSE or NULL for an
    ''' unquoted type, stay in the SQL text.
    ''' </summary>
    Private Function Needs_Char34(ByVal MyItem As DB_Item_Class, ByVal MyParameters As ArrayList) As String
        ' For type int and value null, the first test is False and the value is one of the
        ' keywords, so the literal null goes into the SQL. For type varchar and value NULL, the
        ' first test is True, so the four letters become a parameter.
        If Needs_Char34(MyItem.MyType, MyItem.MyValue) Or Array.IndexOf(New String() {"NOW()", "TRUE", "FALSE", "NULL"}, UCase(MyItem.MyValue)) < 0 Then
            Needs_Char34 = Add_Parameter(MyParameters, MyItem.MyValue)
        Else
            Needs_Char34 = MyItem.MyValue
        End If
    End Function

    ''' <summary>
    ''' Adds the value as the next parameter (@p0, @p1, ...) in the form quoted text is stored in:
    ''' quotes as &amp;#34;, non-ASCII characters as &amp;#NNN;. Returns the parameter's name.
    ''' </summary>
    Private Function Add_Parameter(ByVal MyParameters As ArrayList, ByVal MyValue As String) As String
        ' Quotes are escaped before Replace_Special_Chars runs with its default Unicode2Hash
        ' direction. Because the name comes from the count after the Add, all calls for one
        ' statement must share a single list, and the number in each name matches that value's
        ' position in the list.
        MyParameters.Add(Replace_Special_Chars(Escape_Char34(MyValue)))
        Return "@p" & (MyParameters.Count - 1)
    End Function
    ''' <summary>
    ''' The order matters. For a\b'c followed by the placeholder and n, doubling backslashes gives
    ''' a\\b'c, escaping the quote gives a\\b\'c, and the placeholder then adds a single backslash,
    ''' giving a\\b\'c\n. Escaping the quotes first would double their new backslashes.
    ''' </summary>
    Protected Function Escape_String(ByVal MyStr As String) As String
        ' first escape the backslash
        Escape_String = Replace(MyStr, "\", "\\")
        ' then escape the quotes
        Escape_String = Replace(Escape_String, "'", "\'")
        ' and finally replace the placeholder by a backslash
        Escape_String = Replace(Escape_String, MyEscapeConst, "\")
    End Function
#Region "Config file functions"

    ''' <summary>
    ''' Chr(34) is the double quote. It is stored as the numeric character reference &amp;#34;.
    ''' </summary>
    Protected Function Escape_Char34(ByVal MyStr As String) As String
        Return Replace(MyStr, Chr(34), "&#34;")
    End Function


    ''' <summary>
    ''' Reads the HOSTNAME, USERNAME, PASSWORD and DBNAME children of the DATABASE element into the
    ''' connection fields. A missing file changes nothing, and a file that ReadXML_File cannot read
    ''' returns silently. Any exception shows a critical message box and keeps the fields assigned
    ''' before it.
    ''' </summary>
    Public Sub InitConfigFile(ByVal MyConfDBFilePath As String)
        Dim myXMLWrapper As XMLWrapperClass
        Dim myNode As Xml.XmlNode

        If System.IO.File.Exists(MyConfDBFilePath) Then
            Try
                myXMLWrapper = New XMLWrapperClass
                If Not myXMLWrapper.ReadXML_File(MyConfDBFilePath) Then
                    Exit Sub
                End If

                myNode = myXMLWrapper.XMLDoc("DATABASE")
                MyServerIP = XMLWrapperClass.CheckGetElement(myNode, "HOSTNAME").InnerText
                MyDB_Username = XMLWrapperClass.CheckGetElement(myNode, "USERNAME").InnerText
                MyDB_Password = XMLWrapperClass.CheckGetElement(myNode, "PASSWORD").InnerText
                MyDB_DBName = XMLWrapperClass.CheckGetElement(myNode, "DBNAME").InnerText
            Catch ex As Exception
                ' Err.Clear resets the Visual Basic Err object. The exception is reported only
                ' through the message box below.
                Err.Clear()
                MsgBox("Configuration file " & MyConfDBFilePath & " could not be loaded !", MsgBoxStyle.Critical, "Error")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Writes the same element names that InitConfigFile reads, so a file saved here can be loaded
    ''' again by the file constructor. If the save fails, a message box is shown.
    ''' </summary>
    Public Sub SaveConfigFile(ByVal MyConfDBFilePath As String)
        ' save data in class
        Dim myXMLWrapper As New XMLWrapperClass
        Dim myNode As Xml.XmlNode

        myNode = myXMLWrapper.InitNewXMLDocument("DATABASE", "utf-8")
        XMLWrapperClass.AddElement(myNode, "HOSTNAME", MyServerIP, "")
        XMLWrapperClass.AddElement(myNode, "USERNAME", MyDB_Username, "")
        XMLWrapperClass.AddElement(myNode, "PASSWORD", MyDB_Password, "")
        XMLWrapperClass.AddElement(myNode, "DBNAME", MyDB_DBName, "")

        If Not myXMLWrapper.SaveXML_File(MyConfDBFilePath) Then
            MsgBox("Database configuration file could not be saved !", MsgBoxStyle.Critical, "Error")
            Exit Sub
        End If
    End Sub

#End Region

#Region "ctor and init"
    ''' <summary>
    ''' Only stores the values. Connecting is left to Connect_DB.
    ''' </summary>
    Public Sub Init_DB_Vars(ByVal ThisServerIP As String, ByVal ThisDB_Username As String, ByVal ThisDB_Password As String, ByVal ThisDBName As String)
        MyServerIP = ThisServerIP
        MyDB_Username = ThisDB_Username
        MyDB_Password = ThisDB_Password
        MyDB_DBName = ThisDBName
    End Sub

    ''' <summary>
    ''' MyDummy is never read. It only makes this signature differ from the optional-string
    ''' constructor, because New(path) with one argument would bind to that constructor.
    ''' </summary>
    Public Sub New(ByVal MyConfFilePath As String, ByVal MyDummy As Boolean)
        InitConfigFile(MyConfFilePath)
    End Sub

    ''' <summary>
    ''' The fourth argument is stored as the database name.
    ''' </summary>
    Public Sub New(Optional ByVal ThisServerIP As String = "", Optional ByVal ThisDB_Username As String = "", Optional ByVal ThisDB_Password As String = "", Optional ByVal ThisDBDSN As String = "")
        Init_DB_Vars(ThisServerIP, ThisDB_Username, ThisDB_Password, ThisDBDSN)
    End Sub
#End Region

    Public MustOverride Function Connect_DB(Optional ByRef MyException As Exception = Nothing) As Boolean
    Public MustOverride Function Disconnect_DB(Optional ByVal DoCloseCursors As Boolean = False) As Boolean

    Public MustOverride Function StartTransaction() As Boolean
    Public MustOverride Function EndTransaction(ByVal DoCommit As Boolean) As Boolean

    Public MustOverride Function Execute_SQL(ByRef MyString As String, Optional ByVal DoCommit As Boolean = True, Optional ByVal MyParameters As ArrayList = Nothing) As Boolean
    ''' <summary>
    ''' It hands back a DB_Result_Class through MyResult. The helpers above call FetchNext, GetValue
    ''' and Close on it.
    ''' </summary>
    Public MustOverride Function Execute_SQL2(ByRef MyString As String, ByRef MyResult As DB_Result_Class, Optional ByVal MyCommandBehavior As System.Data.CommandBehavior = CommandBehavior.Default) As Boolean


    Public Enum DB_OrderDirection
        OrderDefault = 0
        OrderAscending = 1
        OrderDescending = 2
    End Enum
    Public MustOverride Function Get_Order_Direction_String(ByVal MyDirection As DB_OrderDirection) As String

    Public Enum Replace_Special_Chars_Direction
        Replace_Unicode2Hash = 0
        Replace_Hash2Unicode = 1
    End Enum
    ''' <summary>
    ''' Unicode2Hash is the default and is used by Add_Parameter when storing. Hash2Unicode is
    ''' passed explicitly by the readers to reverse it.
    ''' </summary>
    Public MustOverride Function Replace_Special_Chars(ByVal MyStr As String, Optional ByVal MyReplaceMode As Replace_Special_Chars_Direction = Replace_Special_Chars_Direction.Replace_Unicode2Hash) As String


#Region "Overloaded Cursor Functions"
    Public MustOverride Function CreateCursor(Optional ByRef MyLifeInstance As Object = Nothing) As Integer
    Public MustOverride Function CloseCursor(ByVal MyCursor As Integer, Optional ByVal NewCurrentCursor As Integer = 0) As Boolean
    Public MustOverride Function SetCurrentCursor(ByVal MyCursor As Integer) As Boolean
    Public MustOverride Function CursorExists(ByVal MyCursor As Integer) As Boolean
    Public MustOverride Function SaveCurrentCursor(ByVal MyContext As String) As Boolean
    Public MustOverride Function ResetCurrentCursor(ByVal MyContext As String) As Boolean
#End Region

#Region "Overloaded Database Functions"
    Public MustOverride Function GetDatabaseNames() As ArrayList
    Public MustOverride Function DatabaseExists(ByVal MyDBName As String) As Boolean
    Public MustOverride Function CreateDatabase(ByVal MyDBName As String) As Boolean
    Public MustOverride Function SelectActiveDatabase(ByVal MyDBName As String) As Boolean
#End Region
#Region "Overloaded Table Functions"
    Public MustOverride Function GetTableNames() As ArrayList
    Public MustOverride Function TableExists(ByVal MyTableName As String) As Boolean
    Public MustOverride Function CreateTable(ByVal MyTableName As String, ByVal MyEngine As String, ByVal MyRowFormat As String, ByVal MyCollation As String) As Boolean
    Public MustOverride Function GetTableInfo(ByVal MyTableName As String, ByRef MyEngine As String, ByRef MyRowFormat As String, ByRef MyCollation As String) As Boolean
#End Region
#Region "Overloaded Field Functions"
    Public MustOverride Function FieldExists(ByVal MyTableName As String, ByVal MyFieldName As String) As Boolean
    Public MustOverride Function CreateField(ByVal MyTableName As String, ByVal MyFieldName As String, ByVal MyType As String, ByVal MyDefault As String, ByVal MyNull As Boolean, ByVal MyExtra As String) As Boolean
    Public MustOverride Function DeleteField(ByVal MyTableName As String, ByVal MyFieldName As String) As Boolean
#End Region
#Region "Overloaded Key Functions"
    Public MustOverride Function KeyExists(ByVal MyTableName As String, Optional ByVal MyKeyName As String = "", Optional ByVal MyKeyColumnName As String = "") As Boolean
    Public MustOverride Function CreateKey(ByVal MyTableName As String, ByVal MyKeyName As String, ByVal MyColumnName As String, ByVal MyKeyType As String) As Boolean
    Public MustOverride Function KeyCount(ByVal MyTableName As String) As Integer
    Public MustOverride Function GetKeyColumns(ByVal MyTableName As String, ByVal MyKeyName As String) As ArrayList
#End Region


#End Region

End Class
