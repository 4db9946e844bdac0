''' <summary>
''' Runs against the MariaDB (or MySQL) server named by COMMONOBJS_DB_HOST, COMMONOBJS_DB_USER,
''' COMMONOBJS_DB_PASSWORD and COMMONOBJS_DB_NAME; .ci/run creates that database and user.
''' </summary>
Public Class DatabaseTests

    Private Shared Function Setting(ByVal thisName As String, ByVal thisDefault As String) As String
        Dim aValue As String = Environment.GetEnvironmentVariable(thisName)
        Return If(String.IsNullOrEmpty(aValue), thisDefault, aValue)
    End Function

    ''' <summary>
    ''' xUnit builds a new instance of the test class for each test, so these settings are read
    ''' again for every test. An unset or empty variable falls back to the local defaults.
    ''' </summary>
    Private ReadOnly myHost As String = Setting("COMMONOBJS_DB_HOST", "localhost")
    Private ReadOnly myUser As String = Setting("COMMONOBJS_DB_USER", "commonobjs")
    Private ReadOnly myPassword As String = Setting("COMMONOBJS_DB_PASSWORD", "commonobjs")
    Private ReadOnly myDBName As String = Setting("COMMONOBJS_DB_NAME", "commonobjs_test")

    ''' <summary>
    ''' Each test gets its own connection. One open cursor is the sign that the login worked; the
    ''' refused login below leaves a count of 0.
    ''' </summary>
    Private Function Connect() As DB_Class_MySQL
        Dim aDB As New DB_Class_MySQL(myHost, myUser, myPassword, myDBName)
        Assert.Equal(1, aDB.CursorCount)
        Return aDB
    End Function

    ''' <summary>
    ''' A fresh table: id (auto_increment primary key), name and num, each with a default.
    ''' </summary>
    Private Function NewItemsTable(ByVal thisDB As DB_Class_MySQL) As String
        ' Guid "N" format gives 32 hex digits, and the first eight make the suffix. The tables are
        ' never dropped, so every run and test needs a new name.
        Dim aTable As String = "items_" & Guid.NewGuid.ToString("N").Substring(0, 8)
        ' GetTableInfo in CreatesAndReadsStructure reads the engine and collation back.
        Assert.True(thisDB.CreateTable(aTable, "InnoDB", "", "utf8mb4_general_ci"))
        ' An auto_increment id is reported as the PRIMARY key, so inserted rows get ids 1 and 2 in
        ' order.
        Assert.True(thisDB.CreateField(aTable, "id", "int(11)", "", False, "auto_increment"))
        ' The item built for this column reports "none" as its EmptyValue (see
        ' InsertsSelectsUpdatesAndDeletesRows).
        Assert.True(thisDB.CreateField(aTable, "name", "varchar(50)", "none", False, ""))
        Assert.True(thisDB.CreateField(aTable, "num", "int(11)", "0", False, ""))
        Return aTable
    End Function

    ' Connects by parameters and by a DB config file; a login is refused.
    <Fact>
    Public Sub ConnectsByParametersAndConfigFile()
        Dim aDB As DB_Class_MySQL = Connect()
        Assert.True(aDB.ActiveConnectionIsConnected)
        ' The full GUID keeps the config file apart from those of other runs in the shared temp
        ' folder.
        Dim aFile As String = Path.Combine(Path.GetTempPath(), "db_" & Guid.NewGuid.ToString("N") & ".xml")
        ' The second instance gets host and database name only from this file, yet connects and
        ' opens its cursor.
        aDB.SaveConfigFile(aFile)
        Dim aFromFile As New DB_Class_MySQL(aFile, True)
        Assert.Equal(myHost, aFromFile.ServerIP)
        Assert.Equal(myDBName, aFromFile.DB_DBName)
        Assert.Equal(1, aFromFile.CursorCount)
        Assert.True(aFromFile.Disconnect_DB(True))
        Assert.False(aFromFile.ActiveConnectionIsConnected)

        ' Appending "x" spoils the password. The constructor does not throw; it leaves no cursor,
        ' and a later Connect_DB returns False.
        Dim aRefused As New DB_Class_MySQL(myHost, myUser, myPassword & "x", myDBName)
        Assert.Equal(0, aRefused.CursorCount)
        Assert.False(aRefused.Connect_DB())
        aDB.Disconnect_DB()
    End Sub

    ' Databases, tables, fields and keys made and read back.
    <Fact>
    Public Sub CreatesAndReadsStructure()
        Dim aDB As DB_Class_MySQL = Connect()
        Dim aName As String = myDBName & "_extra"
        Assert.True(aDB.CreateDatabase(aName))
        Assert.True(aDB.DatabaseExists(aName))
        Assert.Contains(aName, aDB.GetDatabaseNames().Cast(Of String))
        ' Makes sure the tables below go into the test database, whichever database CreateDatabase
        ' left active.
        aDB.SelectActiveDatabase(myDBName)

        Dim aTable As String = NewItemsTable(aDB)
        Assert.True(aDB.TableExists(aTable))
        Assert.Contains(aTable, aDB.GetTableNames().Cast(Of String))
        Assert.True(aDB.FieldExists(aTable, "name"))
        Assert.False(aDB.FieldExists(aTable, DB_Class.MY_DUMMY_FIELD_NAME))
        Assert.True(aDB.KeyExists(aTable, "PRIMARY", "id"))
        Assert.False(aDB.KeyExists(aTable, "idx_name"))
        ' Calling CreateKey a second time with the same key name adds num to idx_name, so the key
        ' lists name and then num.
        Assert.True(aDB.CreateKey(aTable, "idx_name", "name", "UNI"))
        Assert.True(aDB.CreateKey(aTable, "idx_name", "num", "UNI"))
        Assert.Equal({"name", "num"}, aDB.GetKeyColumns(aTable, "idx_name").Cast(Of String).ToArray)
        ' KeyCount counts key columns: 1 for PRIMARY on id plus 2 for idx_name gives 3.
        Assert.Equal(3, aDB.KeyCount(aTable))
        Dim aEngine As String = "", aRowFormat As String = "", aCollation As String = ""
        Assert.True(aDB.GetTableInfo(aTable, aEngine, aRowFormat, aCollation))
        Assert.Equal("InnoDB", aEngine)
        Assert.Equal("utf8mb4_general_ci", aCollation)
        ' The nullable field with default "x" is made and removed only to check that DeleteField
        ' drops it.
        Assert.True(aDB.CreateField(aTable, "extra", "varchar(10)", "x", True, ""))
        Assert.True(aDB.DeleteField(aTable, "extra"))
        Assert.False(aDB.FieldExists(aTable, "extra"))

        ' A primary key added to a table without one, and a plain index on a number.
        Dim aPlain As String = aTable & "_plain"
        ' A plain table with no key at all, made through raw SQL. "PRI" then adds a primary key,
        ' "MUL" a plain index, and neither opens a box.
        Assert.True(aDB.Execute_SQL("create table " & aPlain & " (a int NOT NULL DEFAULT 0, b int NOT NULL DEFAULT 0)"))
        Assert.Empty(AnswerBoxes(Sub()
                                     Assert.True(aDB.CreateKey(aPlain, "PRIMARY", "a", "PRI"))
                                     Assert.True(aDB.CreateKey(aPlain, "idx_b", "b", "MUL"))
                                 End Sub))
        Assert.True(aDB.KeyExists(aPlain, "PRIMARY", "a"))
        Assert.True(aDB.KeyExists(aPlain, "idx_b", "b"))
        ' Removes the extra database through raw SQL; the result is not checked.
        aDB.Execute_SQL("drop database " & aName)
        aDB.Disconnect_DB()
    End Sub

    ' A row inserted through the table's items, read, changed, counted and deleted.
    <Fact>
    Public Sub InsertsSelectsUpdatesAndDeletesRows()
        Dim aDB As DB_Class_MySQL = Connect()
        Dim aTable As String = NewItemsTable(aDB)
        ' With these three fields, the table's 3 columns become 6. note and n are nullable.
        Assert.True(aDB.CreateField(aTable, "note", "text", "", True, ""))
        Assert.True(aDB.CreateField(aTable, "flag", "tinyint(1)", "0", False, ""))
        Assert.True(aDB.CreateField(aTable, "n", "int(11)", "", True, ""))
        ' DB_Table_Class makes one item per column of the table, so AnzDBitems is 6.
        Dim aItems As New DB_Table_Class(aTable, aDB)
        Assert.Equal(6, aItems.AnzDBitems)
        ' "NAME" finds the column "name", so Get_Index ignores case.
        Assert.Equal("none", CType(aItems.MyDBItems(aItems.Get_Index("NAME")), DB_Item_Class).EmptyValue)
        ' CJK text, a non-ASCII Latin letter and double quotes together exercise the encoding on
        ' write.
        aItems.MyDBItems(aItems.Get_Index("name")).MyValue = "漢字 ä ""q"""
        aItems.MyDBItems(aItems.Get_Index("num")).MyValue = "5"
        aItems.MyDBItems(aItems.Get_Index("flag")).MyValue = True
        aItems.MyDBItems(aItems.Get_Index("n")).MyValue = "NULL"
        ' Insert_Single_Row returns the new auto_increment id, here 1.
        Assert.Empty(AnswerBoxes(Sub() Assert.Equal(1, aDB.Insert_Single_Row(aItems.MyDBItems))))
        aItems.MyDBItems(aItems.Get_Index("name")).MyValue = "second"
        aItems.MyDBItems(aItems.Get_Index("note")).MyValue = "two words"
        ' The item values stay as set, so row 2 also gets num 5, flag 1 and n NULL. Only name and
        ' note differ.
        Assert.Equal(2, aDB.Insert_Single_Row(aItems.MyDBItems))
        ' A failed insert gives 0.
        aItems.MyDBItems(aItems.Get_Index("id")).MyValue = "1"
        ' Starting at -1 shows that the 0 below was really returned.
        Dim aId As Integer = -1
        Assert.Single(AnswerBoxes(Sub() aId = aDB.Insert_Single_Row(aItems.MyDBItems)))
        Assert.Equal(0, aId)
        ' A Boolean and NULL for numeric columns are stored as 1 and NULL.
        Assert.Equal(2, aDB.GetCount(aTable, "flag = 1 and n is null"))

        ' Non-ASCII text is stored as &#NNN; and read back as it was.
        Dim aRaw As DB_Result_Class = aDB.Select_Data("name", aTable, "id = 1")
        ' FetchNext must be called before reading the first row.
        Assert.True(aRaw.FetchNext)
        ' The raw column holds the &#NNN; form; the quotes are stored unchanged.
        Assert.Equal("&#28450;&#23383; &#228; ""q""", aRaw.GetValue(0, TypeCode.String))
        aRaw.Close()
        Assert.Equal("漢字 ä ""q""", aDB.Get_Single_String_Value("name", aTable, "id = 1"))
        ' Row 2 has num 5, carried over from the first insert's item values.
        Assert.Equal(5, aDB.Get_Single_Num_Value("num", aTable, "id = 2"))
        ' note was never set on row 1, and it reads as an empty string.
        Assert.Equal("", aDB.Get_Single_String_Value("note", aTable, "id = 1"))
        Assert.Equal("two words", aDB.Get_Single_String_Value("note", aTable, "id = 2"))
        ' NULL reads as 0, without a message.
        Assert.Empty(AnswerBoxes(Sub() Assert.Equal(0, aDB.Get_Single_Num_Value("max(num)", aTable, "num > 100"))))
        ' An "&#" without its ";" is left as it is.
        Dim aDecode = Task.Run(Function() aDB.Replace_Special_Chars("5 &# 6 &#228;", DB_Class.Replace_Special_Chars_Direction.Replace_Hash2Unicode))
        Assert.True(aDecode.Wait(10000))
        ' The broken "&# " stays, and the well-formed entity after it is still decoded.
        Assert.Equal("5 &# 6 ä", aDecode.Result)
        ' The one-argument call encodes, and Replace_Hash2Unicode turns the result back into the
        ' original text.
        Assert.Equal("漢字 ä ""q""", aDB.Replace_Special_Chars(aDB.Replace_Special_Chars("漢字 ä ""q"""), DB_Class.Replace_Special_Chars_Direction.Replace_Hash2Unicode))

        ' Clearing first shows that the following Select_Data really fills the items.
        aItems.EmptyAllValues()
        aDB.Select_Data(aItems.MyDBItems, "id = 2", True)
        Assert.Equal("second", aItems.MyDBItems(aItems.Get_Index("name")).MyValue)
        ' Row 2 changes from num 5, flag 1 to num 9, flag 0, which the counts below check.
        aItems.MyDBItems(aItems.Get_Index("num")).MyValue = "9"
        aItems.MyDBItems(aItems.Get_Index("flag")).MyValue = False
        aItems.MyDBItems(aItems.Get_Index("n")).MyValue = "NULL"
        Assert.Empty(AnswerBoxes(Sub() Assert.True(aDB.Update_Single_Row(aItems.MyDBItems, "id = 2"))))
        ' This overload takes its column and table from the item itself.
        Assert.Equal(9, aDB.Get_Single_Num_Value(aItems.MyDBItems(aItems.Get_Index("num")), "id = 2"))
        Assert.Equal(1, aDB.GetCount(aTable, "flag = 0 and n is null"))
        ' An item without a name is skipped when the row is loaded.
        Dim aSelect As New SortedList From {{0, aItems.MyDBItems(aItems.Get_Index("name"))}, {1, New DB_Item_Class(0, "", "", "", False, aTable, Nothing, False)}, {2, aItems.MyDBItems(aItems.Get_Index("num"))}}
        ' aSelect holds the same item objects as aItems, so loading through it shows up in aItems.
        aItems.EmptyAllValues()
        Assert.Empty(AnswerBoxes(Sub() aDB.Select_Data(aSelect, "id = 2", True)))
        Assert.Equal("second", aItems.MyDBItems(aItems.Get_Index("name")).MyValue)
        Assert.Equal("9", aItems.MyDBItems(aItems.Get_Index("num")).MyValue)
        ' Only row 2 (num 9) passes; row 1 keeps num 5.
        Assert.Equal(1, aDB.GetCount(aTable, "num > 5"))
        ' An empty condition counts every row: 2.
        Assert.Equal(2, aDB.GetCount(aTable, ""))

        ' The condition argument here carries an ORDER BY clause instead of a WHERE condition.
        Dim aResult As DB_Result_Class = aDB.Select_Data("id, name", aTable, " order by id", False, True)
        Assert.True(aResult.FetchNext)
        Assert.Equal(1, aResult.GetValue(0, TypeCode.Int32))
        Assert.True(aResult.FetchNext)
        Assert.Equal("second", aResult.GetValue(1, TypeCode.String))
        ' FetchNext returns False once the last row has been read.
        Assert.False(aResult.FetchNext)
        aResult.Close()

        Assert.True(aDB.Delete_Single_Row(aTable, "id = 1"))
        Assert.Equal(1, aDB.GetCount(aTable, ""))
        ' Flush_Table takes the DB_Table_Class and empties its table, leaving 0 rows.
        aDB.Flush_Table(aItems)
        Assert.Equal(0, aDB.GetCount(aTable, ""))
        aDB.Disconnect_DB()
    End Sub

    ' Cursors, a rolled back transaction and a bad statement.
    <Fact>
    Public Sub CursorsTransactionsAndErrors()
        Dim aDB As DB_Class_MySQL = Connect()
        Dim aTable As String = NewItemsTable(aDB)
        ' The connection already holds cursor 0. The new cursor gets key 1 and becomes current.
        Assert.Equal(1, aDB.CreateCursor())
        Assert.Equal(1, aDB.CurrentCursor)
        ' The cursor is saved under a name. ResetCurrentCursor restores it once; the second call
        ' returns False, so the saved entry is used up.
        Assert.True(aDB.SaveCurrentCursor("outer"))
        aDB.SetCurrentCursor(0)
        Assert.Equal(0, aDB.CurrentCursor)
        Assert.True(aDB.ResetCurrentCursor("outer"))
        Assert.Equal(1, aDB.CurrentCursor)
        Assert.False(aDB.ResetCurrentCursor("outer"))
        ' Closing the current cursor makes cursor 0 current again.
        Assert.True(aDB.CloseCursor(1))
        Assert.Equal(0, aDB.CurrentCursor)
        Assert.False(aDB.CursorExists(1))
        ' A cursor made after closing one below the last gets a key of its own.
        Assert.Equal(1, aDB.CreateCursor())
        Assert.Equal(2, aDB.CreateCursor())
        ' After this, cursors 0 and 2 remain. The next key is 3: one past the highest, and neither
        ' the freed 1 nor the count of 2.
        Assert.True(aDB.CloseCursor(1, 2))
        Assert.Equal(3, aDB.CreateCursor())
        Assert.Equal(3, aDB.CursorCount)
        ' And, unlike AndAlso, runs both closes even if the first fails.
        Assert.True(aDB.CloseCursor(3) And aDB.CloseCursor(2))

        Assert.True(aDB.StartTransaction())
        Assert.True(aDB.Execute_SQL("insert into " & aTable & " (name) values (""gone"")"))
        Assert.Equal(1, aDB.GetCount(aTable, ""))
        ' False rolls back, so the row inserted inside the transaction is gone.
        Assert.True(aDB.EndTransaction(False))
        Assert.Equal(0, aDB.GetCount(aTable, ""))

        Dim aOK As Boolean = True
        ' The unknown keyword opens exactly one message box. The call returns False, and
        ' Last_SQL_Error keeps the server's text.
        Assert.Single(AnswerBoxes(Sub() aOK = aDB.Execute_SQL("selectt 1")))
        Assert.False(aOK)
        Assert.Contains("SQL syntax", CStr(aDB.Last_SQL_Error))
        ' The connection stays usable after the failed statement.
        Assert.True(aDB.SelectActiveDatabase(myDBName))
        aOK = True
        ' A missing database fails with one box and leaves DB_DBName on the database already
        ' active.
        Assert.Single(AnswerBoxes(Sub() aOK = aDB.SelectActiveDatabase(myDBName & "_none")))
        Assert.False(aOK)
        Assert.Equal(myDBName, aDB.DB_DBName)

        ' A key check on a missing table, and a query on an instance with no server, report
        ' failure; the next query still runs.
        aOK = True
        Assert.Single(AnswerBoxes(Sub() aOK = aDB.KeyExists(aTable & "_none")))
        Assert.False(aOK)
        aOK = True
        ' A parameterless instance has no server: one box and False, while aDB keeps working.
        Assert.Single(AnswerBoxes(Sub() aOK = New DB_Class_MySQL().Execute_SQL("select 1")))
        Assert.False(aOK)
        Assert.True(aDB.Execute_SQL("select 1"))
        aDB.Disconnect_DB()
    End Sub

    ''' <summary>
    ''' Settings_Class as seen from outside: which calls write to the table and which only change
    ''' values in memory.
    ''' </summary>
    <Fact>
    Public Sub SettingsAreAddedSavedAndReadBack()
        Dim aDB As DB_Class_MySQL = Connect()
        Dim aTable As String = "settings_" & Guid.NewGuid.ToString("N").Substring(0, 8)
        ' The table of the README's CommonObjs section.
        Assert.True(aDB.Execute_SQL("CREATE TABLE " & aTable & " (MyKey VARCHAR(100) NOT NULL DEFAULT """", MyValue VARCHAR(255) NOT NULL DEFAULT """", PRIMARY KEY (MyKey))"))
        Dim aSettings As New Settings_Class(aTable, aDB)
        ' The missing key with a default is written to the table, so a new instance on the next
        ' line finds "red" and not "green".
        Assert.Equal("red", aSettings.GetSingleSetting("Color", False, "red"))
        Assert.Equal("red", New Settings_Class(aTable, aDB).GetSingleSetting("Color", False, "green"))
        ' Without True, the change stays in this instance; a fresh instance still reads "red".
        aSettings.SetSingleSetting("Color", "blue")
        Assert.Equal("red", New Settings_Class(aTable, aDB).GetSingleSetting("Color"))
        aSettings.SetSingleSetting("Color", "blue", True)
        Assert.Equal("blue", New Settings_Class(aTable, aDB).GetSingleSetting("Color"))
        ' With the last argument False, the unknown key is not added, so the table keeps only
        ' Color.
        Assert.Equal("", aSettings.GetSingleSetting("Unknown", False, "", False))
        Assert.Equal(1, aDB.GetCount(aTable, ""))

        ' Non-ASCII text is stored as &#NNN; and read back as it was given.
        aSettings.SetSingleSetting("Greeting", "Grüß Gott", True)
        ' The reloaded instance gets the encoded value from the table and hands back the text as
        ' it was given.
        Dim aReloaded As New Settings_Class(aTable, aDB)
        Assert.Equal("Grüß Gott", aReloaded.GetSingleSetting("Greeting"))
        ' With True, an existing key is overwritten in the table.
        aReloaded.SetSingleSetting("Greeting", "Tschüß", True)
        Assert.Equal("Tschüß", New Settings_Class(aTable, aDB).GetSingleSetting("Greeting"))
        aDB.Disconnect_DB()
    End Sub

End Class
