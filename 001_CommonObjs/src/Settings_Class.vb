' Keeps a key/value settings table mirrored in an in-memory Hashtable. The constructor binds the
' table and loads every row. After that, reads and writes go to the cache. A new key is inserted
' into the table at once, but changed values reach the database only when SaveAllSettings runs,
' which writes each cached value against its key. Keys are matched case-sensitively in the cache.
Imports System.Data
Imports System.Data.OleDb

Public Class Settings_Class
    Private MP_Conf_Table_Name As String
    Private MyConn As DB_Class_MySQL
    Private MySettingsTable As DB_Table_Class
    Private MySettingsItem As MySettType
    Private MySettings As Hashtable = New Hashtable


#Region "Einstellungen laden und speichern"
    Public Function LoadAllSettings() As Boolean
        'Load all Settings
        Dim MyQueryTable As DB_Result_Class
        ' Clearing first lets a reload drop stale entries; a key stored twice in the table would
        ' make Hashtable.Add throw.
        MySettings.Clear()
        With MyConn
            MyQueryTable = .Select_Data("*", MySettingsTable.TableName, "", False, False)
            Do While MyQueryTable.FetchNext
                MySettingsItem.MyKey = MyQueryTable.GetValue(MySettingsTable.Get_Index("MyKey"), TypeCode.String)
                MySettingsItem.MyValue = .Replace_Special_Chars(MyQueryTable.GetValue(MySettingsTable.Get_Index("MyValue"), TypeCode.String), DB_Class.Replace_Special_Chars_Direction.Replace_Hash2Unicode)
                ' MySettingsItem is a structure, so Add stores a copy and the shared field can be
                ' reused for the next row.
                MySettings.Add(MySettingsItem.MyKey, MySettingsItem)
            Loop
            MyQueryTable.Close()
        End With
    End Function

    Public Function SaveAllSettings() As Boolean
        Dim MyValueItem As DB_Item_Class
        Dim MyUpdateString As String
        'Save All Settings
        With MyConn
            'set item
            MyValueItem = New DB_Item_Class(0, "MyValue", "", "", False, MySettingsTable.TableName, Nothing, False)
            For Each MySettingsItem In MySettings.Values
                ' The key is lowercased only for this check, so valid_chars in any letter case is
                ' skipped and never written back.
                Select Case LCase(MySettingsItem.MyKey)
                    Case "valid_chars" 'Do Nothing
                    Case Else
                        MyValueItem.MyValue = MySettingsItem.MyValue
                        ' Builds the row condition with the key in double quotes, doubling
                        ' backslashes and quotes, so the key a"b becomes MyKey = "a""b".
                        MyUpdateString = " MyKey = """ & Replace(Replace(MySettingsItem.MyKey, "\", "\\"), """", """""") & """"
                        .Set_Single_String_Value(MyValueItem, MyUpdateString)
                End Select
            Next
        End With
        Return False
    End Function
#End Region

#Region "Einstellungen hinzufügen, einstellen, auslesen"
    Public Function SetSingleSetting(ByVal MyKey As String, ByVal MyValue As String, Optional ByVal DoSaveInDB As Boolean = False) As Integer
        If Not MySettings.ContainsKey(MyKey) Then
            MySettingsTable.MyDBItems(MySettingsTable.Get_Index("MyKey")).MyValue = MyKey
            MySettingsTable.MyDBItems(MySettingsTable.Get_Index("MyValue")).MyValue = MyValue
            ' New keys are inserted here immediately, whatever DoSaveInDB says; the flag only
            ' decides whether every cached value is then saved.
            MyConn.Insert_Single_Row(MySettingsTable.MyDBItems, True)
            MySettingsItem.MyKey = MyKey
            MySettingsItem.MyValue = MyValue
            MySettings.Add(MySettingsItem.MyKey, MySettingsItem)
        Else
            ' Read, change and store back: the item is a structure, so editing only the retrieved
            ' copy would leave the cache unchanged.
            MySettingsItem = MySettings.Item(MyKey)
            MySettingsItem.MyValue = MyValue
            MySettings.Item(MyKey) = MySettingsItem
        End If

        ' Saving writes every cached setting, not just this one.
        If DoSaveInDB Then SaveAllSettings()
    End Function

    Public Function GetSingleSetting(ByRef MyKey As String, Optional ByVal DoReLoadFromDB As Boolean = False, Optional ByVal MyDefaultValue As String = "", Optional ByVal MyAddIfNotExists As Boolean = True) As String
        ' Reloading rebuilds the cache from the table, so unsaved changes to existing keys are
        ' lost.
        If DoReLoadFromDB Then LoadAllSettings()
        'Funktionen
        If Not MySettings.ContainsKey(MyKey) Then
            GetSingleSetting = MyDefaultValue
            ' With the defaults, a missing key is inserted into the table with the default value,
            ' so later reads find it there.
            If MyAddIfNotExists Then SetSingleSetting(MyKey, MyDefaultValue, False)
        Else
            ' Late-bound member access on the Object value the Hashtable returns.
            GetSingleSetting = CStr(MySettings(MyKey).MyValue)
        End If
    End Function
#End Region

#Region "Settings"
    Public Sub New(ByVal ThisConfTableName As String, ByRef ThisDBClass As DB_Class_MySQL)
        MP_Conf_Table_Name = ThisConfTableName
        MyConn = ThisDBClass
        MySettingsTable = New DB_Table_Class(MP_Conf_Table_Name, MyConn)
        ' Runs during construction, so the cache is filled before any getter is used.
        LoadAllSettings()
    End Sub

    Private Structure MySettType
        Dim MyKey As String
        Dim MyValue As String
    End Structure
#End Region

End Class
