' Implements the database layer for MySQL on top of a base class. It keeps a table of open
' MySqlConnection objects keyed by integer cursor handles, and one of them is the active
' connection that every query runs on. CreateCursor opens a new connection from the server, user,
' password and database name held by the base class and makes it current, while SetCurrentCursor,
' CloseCursor and the save/reset pair switch between entries. Execute_SQL runs statements without
' results and Execute_SQL2 fills a result object with a reader; both reconnect when the active
' connection is down, pass the text through escaping and non-ASCII-to-entity conversion, and take
' turns through a shared busy flag. The schema helpers build SHOW, CREATE and ALTER statements and
' read the returned rows by column position.
Imports System.Data
Imports MySql.Data.MySqlClient

Public Class DB_Class_MySQL
    Inherits DB_Class

    ''' <summary>
    ''' Keys are Integer cursor handles and values are MySqlConnection objects; CursorCount reports
    ''' the number of entries.
    ''' </summary>
    Private MyConnections As New Hashtable
    ''' <summary>
    ''' All commands are created on this connection; CreateCursor and SetCurrentCursor replace it.
    ''' </summary>
    Private MyActiveConnection As MySqlConnection
    ''' <summary>
    ''' Set by StartTransaction and cleared again by EndTransaction.
    ''' </summary>
    Private MyTransaction As MySqlTransaction
    ''' <summary>
    ''' Shared, so one flag serves every instance of the class. WaitForExecution sets it, and each
    ''' exit path of the two execute methods clears it.
    ''' </summary>
    Private Shared MyQueryActive As Boolean = False

    Public Overrides ReadOnly Property CursorCount() As Integer
        Get
            Return MyConnections.Count
        End Get
    End Property

    Public ReadOnly Property ActiveConnectionIsConnected() As Boolean
        Get
            If MyActiveConnection Is Nothing Then Return False
            ' Open, Connecting, Executing and Fetching count as connected; Closed, Broken and any
            ' other state count as not connected.
            Select Case MyActiveConnection.State
                Case ConnectionState.Closed, ConnectionState.Broken
                    Return False
                Case ConnectionState.Open, ConnectionState.Connecting, ConnectionState.Executing, ConnectionState.Fetching
                    Return True
                Case Else
                    Return False
            End Select
        End Get
    End Property

    Public Overrides ReadOnly Property CurrentCursor() As Integer
        Get
            Return MyCurrentCursor
        End Get
    End Property

    'DB initialisation and connection
    Public Overrides Function Connect_DB(Optional ByRef MyException As System.Exception = Nothing) As Boolean
        ' Only a return of -1 fails here. When the server or user name is empty, CreateCursor
        ' returns 0, so this also reports True.
        Return CreateCursor() <> -1
    End Function

    ''' <summary>
    ''' With DoCloseCursors every stored connection is closed; otherwise only the active one is
    ''' closed, and only if it is connected. Entries stay in the table in both cases, and the first
    ''' Close that throws ends the method with False.
    ''' </summary>
    Public Overrides Function Disconnect_DB(Optional DoCloseCursors As Boolean = False) As Boolean
        If DoCloseCursors Then
            ' The loop variable is the MyActiveConnection field, so afterwards it refers to the
            ' last connection enumerated.
            For Each MyActiveConnection In MyConnections.Values
                Try
                    MyActiveConnection.Close()
                Catch ex As Exception
                    Err.Clear()
                    Return False
                End Try
            Next
        Else
            If ActiveConnectionIsConnected Then
                Try
                    MyActiveConnection.Close()
                Catch ex As Exception
                    Err.Clear()
                    Return False
                End Try
            End If
        End If
        Return True
    End Function

    'DB management
    Public Overrides Function CreateCursor(Optional ByRef MyLifeInstance As Object = Nothing) As Integer
        Dim ret As Integer
        ' The new object is assigned before the checks below, so even the early return leaves an
        ' unopened connection as the active one.
        MyActiveConnection = New MySqlConnection
        If Len(MyServerIP) = 0 OrElse Len(MyDB_Username) = 0 Then
            Return 0
        End If
        ' The database clause is added only for a non-empty name. pooling=false turns off provider
        ' pooling, so closing a cursor ends its server session.
        MyActiveConnection.ConnectionString = "server=" & _
            MyServerIP & ";user id=" & _
            MyDB_Username & "; password=" & _
            MyDB_Password & IIf(MyDB_DBName.Length > 0, "; database=" & MyDB_DBName, "") & "; pooling=false"
        Try
            MyActiveConnection.Open()
        Catch ex As Exception
            Err.Clear()
            ' A failed Open yields -1, which Connect_DB and the execute methods treat as no
            ' connection.
            Return -1
        End Try
        If Err.Number > 0 Or MyActiveConnection.State = ConnectionState.Closed Then
            Return -1
        Else
            ' Example: keys {0,1,2}, then cursor 1 is closed, leaving {0,2}. Count is 2 and key 2
            ' is taken, so the loop moves on and the new handle is 3.
            ret = MyConnections.Count
            ' The cursor handle is the table key: the number of connections before the add, or the
            ' next free key above it once a cursor below has been closed. The first connection is 0.
            While MyConnections.ContainsKey(ret)
                ret += 1
            End While
            MyCurrentCursor = ret
            MyConnections.Add(ret, MyActiveConnection)
        End If
        Return ret
    End Function

    ''' <summary>
    ''' The connection is closed and removed even when the follow-up switch fails. If neither
    ''' NewCurrentCursor nor 0 exists, for instance after closing cursor 0 with the default, the
    ''' result is False and the active connection field keeps its old value.
    ''' </summary>
    Public Overrides Function CloseCursor(MyCursor As Integer, Optional ByVal NewCurrentCursor As Integer = 0) As Boolean
        If MyConnections.ContainsKey(MyCursor) = False Then Return False
        MyConnections.Item(MyCursor).Close()
        MyConnections.Remove(MyCursor)
        If CursorExists(NewCurrentCursor) = False Then
            NewCurrentCursor = 0
        End If
        Return SetCurrentCursor(NewCurrentCursor)
    End Function

    ''' <summary>
    ''' An unknown handle leaves the active connection and MyCurrentCursor unchanged.
    ''' </summary>
    Public Overrides Function SetCurrentCursor(ByVal MyCursor As Integer) As Boolean
        If MyConnections.ContainsKey(MyCursor) = False Then Return False
        MyActiveConnection = MyConnections.Item(MyCursor)
        MyCurrentCursor = MyCursor
        Return True
    End Function

    Public Overrides Function CursorExists(ByVal MyCursor As Integer) As Boolean
        Return MyConnections.ContainsKey(MyCursor)
    End Function

    ''' <summary>
    ''' Each context string holds one saved handle, and saving again under the same context
    ''' overwrites it.
    ''' </summary>
    Public Overrides Function SaveCurrentCursor(ByVal MyContext As String) As Boolean
        If MySaveCursors.ContainsKey(MyContext) Then
            MySaveCursors.Remove(MyContext)
        End If
        MySaveCursors.Add(MyContext, MyCurrentCursor)
        Return True
    End Function

    ''' <summary>
    ''' The entry is removed after restoring, so each save can be reset once. The result of
    ''' SetCurrentCursor is ignored, so True comes back even if that cursor has been closed since.
    ''' </summary>
    Public Overrides Function ResetCurrentCursor(ByVal MyContext As String) As Boolean
        If MySaveCursors.ContainsKey(MyContext) = False Then Return False
        Me.SetCurrentCursor(MySaveCursors.Item(MyContext))
        MySaveCursors.Remove(MyContext)
        Return True
    End Function

    Public Overrides Function StartTransaction() As Boolean
        ' Begins on the current active connection; EndTransaction must follow before another
        ' StartTransaction replaces the field.
        MyTransaction = MyActiveConnection.BeginTransaction
        Return True
    End Function

    Public Overrides Function EndTransaction(DoCommit As Boolean) As Boolean
        If DoCommit Then
            MyTransaction.Commit()
        Else
            MyTransaction.Rollback()
        End If
        MyTransaction = Nothing
        Return True
    End Function

    'execute SQL
    Public Overrides Function Execute_SQL(ByRef MyString As String, Optional DoCommit As Boolean = True, Optional ByVal MyParameters As ArrayList = Nothing) As Boolean
        Dim MyMySQLCommand As MySqlCommand
        ' Blocks until no other query is marked active and then marks this one. Every exit below
        ' must clear the flag again, or later calls wait forever.
        WaitForExecution()
        If Not ActiveConnectionIsConnected Then
            ' Reconnecting goes through CreateCursor, which opens a fresh cursor and makes it
            ' current.
            If Not Connect_DB() Then
                Execute_SQL = False
                MyQueryActive = False
                Exit Function
            End If
        End If
        MyMySQLCommand = MyActiveConnection.CreateCommand
        ' Escape_String runs first and Replace_Special_Chars second with its default direction, so
        ' characters above code 127 reach the server as &#n; entities.
        MyMySQLCommand.CommandText = GetCommandText(MyString)
        If Not MyParameters Is Nothing Then
            For MyIndex As Integer = 0 To MyParameters.Count - 1
                ' Parameters are named by position, @p0, @p1 and so on, so the SQL text must use
                ' those names in ArrayList order.
                MyMySQLCommand.Parameters.AddWithValue("@p" & MyIndex, MyParameters(MyIndex))
            Next
        End If
        Try
            MyMySQLCommand.ExecuteNonQuery()
            ' A commit happens only when the command carries a transaction and DoCommit is set.
            If Not MyMySQLCommand.Transaction Is Nothing Then
                If DoCommit Then
                    MyMySQLCommand.Transaction.Commit()
                End If
            End If
            Execute_SQL = True
        Catch err As Exception
            ' On an error a message box appears, the text is kept in MyLast_SQL_Error, and the
            ' function returns False because it was never set to True.
            MsgBox("SQL-Error: " & err.Message)
            MyLast_SQL_Error = err.Message
        End Try
        MyQueryActive = False
    End Function

    Public Overrides Function Execute_SQL2(ByRef MyString As String, ByRef MyResult As DB_Result_Class, Optional ByVal MyCommandBehavior As System.Data.CommandBehavior = CommandBehavior.Default) As Boolean
        Dim MyMySQLCommand As MySqlCommand
        WaitForExecution()
        If Not ActiveConnectionIsConnected Then
            If Not Connect_DB() Then
                Execute_SQL2 = False
                MyResult = New DB_Result_Class_MySQL
                MyQueryActive = False
                Exit Function
            End If
        End If
        ' The result is ByRef: an existing one is closed and reused, and Nothing is replaced by a
        ' new DB_Result_Class_MySQL that the caller receives.
        If Not MyResult Is Nothing Then
            MyResult.Close()
        Else
            MyResult = New DB_Result_Class_MySQL
        End If
        MyMySQLCommand = MyActiveConnection.CreateCommand
        MyMySQLCommand.CommandText = GetCommandText(MyString)
        Try
            ' The reader is stored in MyObj and stays open until the result is closed, which is
            ' why each helper below calls Close after reading.
            MyResult.MyObj = MyMySQLCommand.ExecuteReader(MyCommandBehavior)
            If Not MyMySQLCommand.Transaction Is Nothing Then
                MyMySQLCommand.Transaction.Commit()
            End If
            Execute_SQL2 = True
        Catch err As Exception
            MsgBox("SQL-Error: " & err.Message)
            MyLast_SQL_Error = err.Message
            If MyResult Is Nothing Then
                MyMySQLCommand.Transaction.Rollback()
            End If
        End Try
        MyQueryActive = False
    End Function

    ''' <summary>
    ''' Polls every 500 ms. The check of the flag and the setting of it are two separate steps.
    ''' </summary>
    Private Shared Sub WaitForExecution()
        While MyQueryActive
            System.Threading.Thread.Sleep(500)
        End While
        MyQueryActive = True
    End Sub

    Private Function GetCommandText(ByVal MyStr As String) As String
        ' Escaping happens before entity conversion, so the "&#" and ";" produced by the
        ' conversion are not passed through Escape_String.
        GetCommandText = Me.Replace_Special_Chars(Me.Escape_String(MyStr))
    End Function

    Public Overrides Function Replace_Special_Chars(ByVal MyStr As String, Optional ByVal MyReplaceMode As Replace_Special_Chars_Direction = Replace_Special_Chars_Direction.Replace_Unicode2Hash) As String
        Dim MyCharCode As Integer
        Dim MyChar As Char
        Dim MyChars() As Char
        ' A Nothing input becomes "", so ToCharArray and InStr below work on an empty string.
        If Len(MyStr) = 0 Then MyStr = ""
        Select Case MyReplaceMode
            Case Replace_Special_Chars_Direction.Replace_Unicode2Hash
                MyChars = MyStr.ToCharArray
                MyStr = ""
                For Each MyChar In MyChars
                    MyCharCode = AscW(MyChar)
                    If MyCharCode > 127 Then
                        ' Example: "ä" (code 228) becomes "&#228;". Codes 0 to 127 pass through
                        ' unchanged.
                        MyStr = MyStr & "&#" & CStr(MyCharCode) & ";"
                    Else
                        MyStr = MyStr & CStr(MyChar)
                    End If
                Next
            Case Replace_Special_Chars_Direction.Replace_Hash2Unicode
                Dim MyLeft As Integer = InStr(MyStr, "&#")
                Dim MyRight As Integer
                While MyLeft > 0
                    MyRight = InStr(MyLeft, MyStr, ";", CompareMethod.Text)
                    ' Only an "&#" with a ";" fewer than 8 characters after it is decoded; other
                    ' occurrences are left as they are and the scan moves on.
                    If MyRight > 0 And MyRight - MyLeft < 8 Then
                        ' The length MyRight - 3 counts from the string start, so the slice can
                        ' run past the ";". Val reads only the leading digits. Example:
                        ' "ab&#228;c" gives MyLeft 3, MyRight 8, and the slice "228;c" gives 228,
                        ' so the result is "abäc".
                        MyStr = Mid(MyStr, 1, MyLeft - 1) & ChrW(CInt(Val(Mid(MyStr, MyLeft + 2, MyRight - 3)))) & Mid(MyStr, MyRight + 1)
                    End If
                    ' The search resumes one character past the current position, so a character
                    ' just decoded is not read again.
                    MyLeft = InStr(MyLeft + 1, MyStr, "&#")
                End While
        End Select
        Replace_Special_Chars = MyStr
    End Function

    Public Overrides Function SelectActiveDatabase(ByVal MyDBName As String) As Boolean
        ' Returns False by default when the statement fails, and the stored database name then
        ' stays unchanged.
        If Execute_SQL("use " & MyDBName) Then
            MyDB_DBName = MyDBName
            Return True
        End If
    End Function

    Public Overrides Function CreateDatabase(ByVal MyDBName As String) As Boolean
        ' "if not exists" lets this succeed when the database is already there.
        Return Execute_SQL("create database if not exists " & MyDBName)
    End Function

    Public Overrides Function DatabaseExists(ByVal MyDBName As String) As Boolean
        Dim MyDatabaseNames As ArrayList = GetDatabaseNames()
        ' ArrayList.Contains compares strings exactly, so case differences count as a mismatch.
        DatabaseExists = MyDatabaseNames.Contains(MyDBName)
    End Function

    Public Overrides Function GetDatabaseNames() As ArrayList
        Dim MyResult As DB_Result_Class

        Dim MyList As ArrayList = New ArrayList

        Execute_SQL2("show databases", MyResult)
        While MyResult.FetchNext
            ' Column 0 of each SHOW DATABASES row holds the name.
            MyList.Add(MyResult.GetValue(0, TypeCode.String))
        End While
        MyResult.Close()
        Return MyList
    End Function

    Public Overrides Function GetKeyColumns(ByVal MyTableName As String, ByVal MyKeyName As String) As ArrayList
        Dim MyIndexName As String
        Dim MyData As DB_Result_Class_MySQL
        Dim MyList As ArrayList = New ArrayList

        ' In SHOW INDEX rows, column 2 is the key name and column 4 the column name. The name
        ' comparison ignores case.
        Execute_SQL2("show index from " & MyTableName, MyData)
        While MyData.FetchNext
            MyIndexName = CStr(MyData.GetValue(2, TypeCode.String))
            If LCase(MyIndexName) = LCase(MyKeyName) Then
                MyList.Add(MyData.GetValue(4, TypeCode.String))
            End If
        End While
        MyData.Close()
        Return MyList
    End Function

#Region "Key-handling"
    Public Overrides Function CreateKey(ByVal MyTableName As String, ByVal MyKeyName As String, ByVal MyColumnName As String, ByVal MyKeyType As String) As Boolean
        Dim MyColumnString As String
        Dim MyKeyColumn As String
        Dim MySQLstring As String
        'the key types of DESC: PRI, UNI and MUL (a plain index)
        If InStr(UCase(MyKeyName), "UNIQUE") <> 0 Then
            MyKeyType = "UNIQUE"
        Else
            If UCase(MyKeyType) = "PRI" Then MyKeyType = "PRIMARY"
            If UCase(MyKeyType) = "UNI" Then MyKeyType = "UNIQUE"
            If UCase(MyKeyType) = "MUL" Then MyKeyType = ""
        End If
        'check wether key exists. Mysql does not give an error if we insert an already existing key. it simply replaces the key.
        If KeyExists(MyTableName, MyKeyName) Then
            'in this case a new combination of keycolumns cannot be inserted so we fetch all existing keycolumns and add the new one
            MyColumnString = ""
            For Each MyKeyColumn In GetKeyColumns(MyTableName, MyKeyName)
                MyColumnString = MyColumnString & MyKeyColumn & ","
            Next
            MyColumnString = MyColumnString & MyColumnName
            ' Example: key idx exists on (a,b), and c is added with type MUL, which maps to "".
            ' This gives "alter table t drop  index idx, add  index idx (a,b,c)". A primary key
            ' uses "PRIMARY KEY" in both halves instead.
            MySQLstring = "alter table " & MyTableName & " drop " & IIf(MyKeyType = "PRIMARY", "PRIMARY KEY", " index " & MyKeyName) & ", add " & IIf(MyKeyType = "PRIMARY", "PRIMARY KEY", MyKeyType & " index " & MyKeyName) & " (" & MyColumnString & ")"

            Return Execute_SQL(MySQLstring)
        Else
            ' A new primary key is added with ALTER TABLE; any other type becomes "create [UNIQUE]
            ' index name on table (column)".
            Return Execute_SQL(IIf(MyKeyType = "PRIMARY", "alter table " & MyTableName & " add PRIMARY KEY", "create " & MyKeyType & " index " & MyKeyName & " on " & MyTableName) & " (" & MyColumnName & ")")
        End If
    End Function

    Public Overrides Function KeyCount(ByVal MyTableName As String) As Integer
        Dim MyData As DB_Result_Class_MySQL
        Dim MyCounter As Integer

        ' One row comes back per column of each index, so a two-column key counts as 2.
        ' CreateField only asks whether the count is zero.
        Execute_SQL2("show index from " & MyTableName, MyData)
        MyCounter = 0
        While MyData.FetchNext
            MyCounter += 1
        End While
        MyData.Close()
        KeyCount = MyCounter
    End Function

    Public Overrides Function KeyExists(ByVal MyTableName As String, Optional ByVal MyKeyName As String = "", Optional ByVal MyKeyColumnName As String = "") As Boolean
        Dim MyData As DB_Result_Class_MySQL
        Dim MyExists As Boolean
        Dim MyKeyNameMatch As Boolean
        Dim MyKeyColumnNameMatch As Boolean

        Execute_SQL2("show index from " & MyTableName, MyData)
        While MyData.FetchNext()
            'defaults to true (used if condition is not to be checked)
            MyKeyNameMatch = True
            MyKeyColumnNameMatch = True
            ' With both names empty the first row matches, so KeyExists(table) reports whether the
            ' table has any index at all.
            If MyKeyName.Length > 0 Then
                'the parameters key and column name are to be checked
                If LCase(MyData.GetValue(2, TypeCode.String)) <> LCase(MyKeyName) Then
                    MyKeyNameMatch = False
                End If
            End If
            If MyKeyColumnName.Length > 0 Then
                'the parameters key and column name are to be checked
                If LCase(MyData.GetValue(4, TypeCode.String)) <> LCase(MyKeyColumnName) Then
                    MyKeyColumnNameMatch = False
                End If
            End If
            'the key is created and/or its creation row is currently handled
            If MyKeyNameMatch And MyKeyColumnNameMatch Then
                'here we have the existing key found
                MyExists = True
                Exit While
            End If
        End While
        MyData.Close()
        KeyExists = MyExists
    End Function

#End Region

#Region "Field handling"
    Public Overrides Function CreateField(ByVal MyTableName As String, ByVal MyFieldName As String, ByVal MyType As String, ByVal MyDefault As String, ByVal MyNull As Boolean, ByVal MyExtra As String) As Boolean
        Dim MySQLstring As String
        Dim MyReturn As Boolean
        ' Example: ("t","id","int","",False,"auto_increment") builds "alter table t add(id int
        ' NOT NULL auto_increment". A default is wrapped in double quotes and, when given,
        ' replaces the NULL word in the first slot.
        MySQLstring = "alter table " & MyTableName & " add(" & MyFieldName & " " & MyType & " " & IIf(MyDefault.Length > 0, " DEFAULT """ & MyDefault & """", IIf(MyNull, "NULL", "")) & " " & IIf(MyNull, "NULL", "NOT NULL") & " " & MyExtra
        'after creating the table the first key has to be created
        If KeyCount(MyTableName) = 0 Then
            MySQLstring = MySQLstring & " ,PRIMARY KEY (" & MyFieldName & ")"
        End If
        MySQLstring = MySQLstring & ")"
        MyReturn = Execute_SQL(MySQLstring)
        ' CreateTable makes the table with only the dummy column. The first CreateField that finds
        ' it drops it, once a real column exists to keep the table valid.
        If FieldExists(MyTableName, MY_DUMMY_FIELD_NAME) Then
            DeleteField(MyTableName, MY_DUMMY_FIELD_NAME)
        End If
        Return MyReturn
    End Function

    Public Overrides Function FieldExists(ByVal MyTableName As String, ByVal MyFieldName As String) As Boolean
        Dim MyResult As DB_Result_Class_MySQL
        ' The name is used as a LIKE pattern, so % and _ act as wildcards. HasRows is True when
        ' any column matches.
        Execute_SQL2("show fields from " & MyTableName & " like " & Chr(34) & MyFieldName & Chr(34), MyResult)
        FieldExists = MyResult.HasRows
        MyResult.Close()
    End Function

    Public Overrides Function DeleteField(ByVal MyTableName As String, ByVal MyFieldName As String) As Boolean
        Return Execute_SQL("alter table " & MyTableName & " drop " & MyFieldName)
    End Function
#End Region

#Region "Table handling"
    Public Overrides Function TableExists(ByVal MyTableName As String) As Boolean
        Dim MyTableAccess As DB_Result_Class_MySQL
        ' Same LIKE matching as FieldExists, applied to table names in the current database.
        Execute_SQL2("show tables like """ & MyTableName & """", MyTableAccess)
        TableExists = MyTableAccess.HasRows
        MyTableAccess.Close()
    End Function

    Private Function GetCharset(MyCollationName As String) As String
        Dim MyResult As DB_Result_Class_MySQL
        Execute_SQL2("show collation like """ & MyCollationName & """", MyResult)
        GetCharset = ""
        While MyResult.FetchNext
            ' Column 1 of SHOW COLLATION is the character set, and only the first row is read. No
            ' match leaves "", and CreateTable then omits the charset clause.
            GetCharset = MyResult.GetValue(1, TypeCode.String)
            Exit While
        End While
        MyResult.Close()
    End Function

    Public Overrides Function CreateTable(ByVal MyTableName As String, ByVal MyEngine As String, ByVal MyRowFormat As String, ByVal MyCollation As String) As Boolean
        Dim MyCharset As String

        MyCharset = GetCharset(MyCollation)
        ' Each empty option drops its clause, so CreateTable("t","","","") creates just the dummy
        ' int column with server defaults.
        CreateTable = Execute_SQL("create table " & MyTableName & "(" & MY_DUMMY_FIELD_NAME & " int) " & IIf(MyCharset.Length > 0, "DEFAULT CHARACTER SET " & MyCharset, "") & " " & IIf(MyCollation.Length > 0, "COLLATE " & MyCollation, "") & " " & IIf(MyEngine.Length > 0, "ENGINE = " & MyEngine, "") & " " & IIf(MyRowFormat.Length > 0, "ROW_FORMAT = " & MyRowFormat, ""))
    End Function

    'table related functions
    Public Overrides Function GetTableNames() As ArrayList
        Dim MyResult As DB_Result_Class

        Dim MyList As ArrayList = New ArrayList
        Execute_SQL2("show tables", MyResult)
        While MyResult.FetchNext
            MyList.Add(MyResult.GetValue(0, TypeCode.String))
        End While
        MyResult.Close()
        Return MyList
    End Function

    Public Overrides Function GetTableInfo(ByVal MyTableName As String, ByRef MyEngine As String, ByRef MyRowFormat As String, ByRef MyCollation As String) As Boolean
        Dim MyResult As DB_Result_Class
        ' SHOW TABLE STATUS columns read here: 0 name, 1 engine, 3 row format, 14 collation. Names
        ' match ignoring case. If the table is not found the result is False and the ByRef
        ' arguments are left untouched.
        Execute_SQL2("SHOW TABLE STATUS", MyResult)
        While MyResult.FetchNext
            If LCase(MyResult.GetValue(0, TypeCode.String)) = LCase(MyTableName) Then
                MyEngine = CStr(MyResult.GetValue(1, TypeCode.String))
                MyRowFormat = CStr(MyResult.GetValue(3, TypeCode.String))
                MyCollation = CStr(MyResult.GetValue(14, TypeCode.String))
                GetTableInfo = True
                Exit While
            End If
        End While
        MyResult.Close()
    End Function
#End Region

    Public Overrides Function Get_Order_Direction_String(ByVal MyDirection As DB_OrderDirection) As String
        ' Any value outside the three listed ones returns Nothing rather than "".
        Select Case MyDirection
            Case DB_OrderDirection.OrderAscending
                Get_Order_Direction_String = "ASC"
            Case DB_OrderDirection.OrderDescending
                Get_Order_Direction_String = "DESC"
            Case DB_OrderDirection.OrderDefault
                Get_Order_Direction_String = ""
        End Select
    End Function

    'initialisation
    Public Sub New(ByVal MyConfFilePath As String, DoConnect As Boolean)
        MyBase.New(MyConfFilePath, DoConnect)
        ' Connects only when DoConnect is set and the base class reports usable connection data
        ' from the configuration.
        If DoConnect And HasValidDBConnectionInfo Then
            Connect_DB()
        End If
    End Sub

    Public Sub New(Optional ByVal ThisServerIP As String = "", Optional ByVal ThisDB_Username As String = "", Optional ByVal ThisDB_Password As String = "", Optional ByVal ThisDBDSN As String = "", Optional ByVal DoConnect As Boolean = True)
        MyBase.New(ThisServerIP, ThisDB_Username, ThisDB_Password, ThisDBDSN)
        ' ThisDBDSN is passed to the base as its fourth argument. A connection is opened only when
        ' a server was given.
        If DoConnect And ThisServerIP.Length > 0 Then
            Connect_DB()
        End If
    End Sub

End Class
