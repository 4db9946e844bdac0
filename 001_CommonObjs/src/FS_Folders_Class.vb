' Walks a folder tree through the late-bound Scripting.FileSystemObject. It either collects each
' visited folder into an in-memory list of SubFolder_Type records, or writes nested FOLDER (and
' optionally FILE) elements to a caller's XmlTextWriter. Read_Subfolders resets all counters,
' optionally records the start folder, then calls the recursive Read_Subfolder, which records each
' child before descending into it and tracks depth in a shared field. Get_Next_Folder then reads
' the list in order from the pointer set by the Move_ methods. An optional display object gets
' each path as status text.
Option Explicit On
Option Strict Off
Imports System.xml

Public Class FS_Folders_Class
	'variables for scripting.filesystemobject and the foldercollection

	Private Ignore_Folders As New Hashtable()

	''' <summary>
	''' Counts subfolder iterations that began with a pending error in Read_Subfolder; reset by
	''' every Read_Subfolders call.
	''' </summary>
	Public MyErrors As Integer

	Private MyAnz_Subfolders As Integer
	Private MyAnz_Files As Integer
	Private MyTotalFileSize As Long

	Private MyStartFolder As String
	Private MyActIndexPointer As Integer
	Private MyAct_DepthLimit As Integer
	Private MyAct_FolderLimit As Integer
	Private MyAct_Depth As Integer
	Private MySubfolders As New ArrayList
	Private MySubfolderItem As SubFolder_Type

	'variables to hold pointer to filesystemobject:
	Private fs As Object
	Private MyActFolder As Object
	Private MyActDisplayObj As Object

	Readonly Property Anz_Subfolders() As Integer
		Get
			Return MyAnz_Subfolders
		End Get
	End Property
	Readonly Property Anz_Files() As Integer
		Get
			Return MyAnz_Files
		End Get
	End Property
	ReadOnly Property Total_FileSize() As Long
		Get
			Return MyTotalFileSize
		End Get
	End Property

	''' <summary>
	''' Returns False with no state changed when the start folder is missing. A limit of -1 means
	''' none. With DepthLimit 1 the root is listed at depth 0 and its children at depth 1.
	''' Descending into a child raises the depth to 2, and 2 &lt;= 1 fails, so grandchildren are not
	''' listed. FolderLimit counts every entry, the root included.
	''' </summary>
	Public Function Read_Subfolders(ByVal MyStartFolder As String, _
	Optional ByVal DepthLimit As Integer = -1, _
	Optional ByVal FolderLimit As Integer = -1, _
	Optional ByVal DoNotEnterRootFolder As Boolean = False, _
	Optional ByRef MyDisplayObj As Object = Nothing, _
	Optional ByRef MyXMLWriter As XmlTextWriter = Nothing, _
	Optional ByVal EnterFilesInXML As Boolean = False) As Boolean

		If Not fs.folderexists(MyStartFolder) Then
			Return False
		Else
			MyAct_FolderLimit = FolderLimit
			MyAct_DepthLimit = DepthLimit

			MyAnz_Subfolders = 0
			MyAnz_Files = 0
			MyTotalFileSize = 0
			MyActIndexPointer = 0
			MyAct_Depth = 0
			MyErrors = 0
			MySubfolders.Clear()
			Err.Clear()

			MyActDisplayObj = MyDisplayObj

			' A trailing backslash turns "C:" into "C:\". Its length of 3 then makes the Len > 3
			' tests treat it as a drive root.
			If Right(MyStartFolder, 1) <> "\" Then
				MyStartFolder &= "\"
			End If

			If DoNotEnterRootFolder = False Then
				If MyXMLWriter Is Nothing Then
					EnterInList(MyStartFolder)
				Else
					EnterInListXML(MyStartFolder, MyXMLWriter, EnterFilesInXML)
				End If
			End If

			'SUBFOLDERS
			Read_Subfolder(MyStartFolder, MyXMLWriter, EnterFilesInXML, Not DoNotEnterRootFolder)

			Return True
		End If
	End Function
	Public Sub Move_First()
		MyActIndexPointer = 0
	End Sub
	Public Sub Move_Next()
		MyActIndexPointer += 1
	End Sub
	Public Sub Move_Last()
		' In XML mode the counter grows but the list stays empty, so Get_Next_Folder returns False
		' from this pointer.
		MyActIndexPointer = MyAnz_Subfolders - 1
	End Sub


	''' <summary>
	''' Returns the item at the pointer and moves past it. Returns False once every listed folder
	''' has been read.
	''' </summary>
	Function Get_Next_Folder(ByRef MySubFolder As SubFolder_Type) As Boolean

		If MyActIndexPointer < MySubfolders.Count Then

			MySubFolder = CType(MySubfolders.Item(MyActIndexPointer), SubFolder_Type)
			Move_Next()

			Return True
		Else
			Return False
		End If
	End Function


	''' <summary>
	''' Depth rises on entry and falls on exit, so MyAct_Depth equals the depth of the children
	''' being listed. DoCloseFolder is False only for a root that was not entered.
	''' </summary>
	Private Sub Read_Subfolder(ByRef MyFolder As String, _
	Optional ByRef MyXMLWriter As XmlTextWriter = Nothing, _
	Optional ByRef EnterFilesInXML As Boolean = False, _
	Optional ByVal DoCloseFolder As Boolean = True)

		MyAct_Depth += 1

		Dim MySubfolderObj As Object

		' A failure such as an unreadable folder does not stop the walk. An error still pending
		' when an iteration starts is counted, cleared and that child skipped.
		On Error Resume Next

		Dim Myparentfolder
		Myparentfolder = fs.getfolder(MyFolder)

		'*** SUBFOLDERS ***
		For Each MySubfolderObj In Myparentfolder.subfolders

			If Err.Number = 0 Then
				' Once the limit is reached, every level's loop exits on its next child, so the
				' walk unwinds without listing more.
				If MyAnz_Subfolders < MyAct_FolderLimit Or MyAct_FolderLimit = -1 Then
					If MyAct_Depth <= MyAct_DepthLimit Or MyAct_DepthLimit = -1 Then
						If Not Ignore_Folders.ContainsKey(MySubfolderObj.name) Then
							If MyXMLWriter Is Nothing Then
								EnterInList(MySubfolderObj.path)
								' List mode passes no writer, so the whole recursion stays in list
								' mode.
								Read_Subfolder(MySubfolderObj.path)
							Else
								EnterInListXML(MySubfolderObj.path, MyXMLWriter, EnterFilesInXML)
								Read_Subfolder(MySubfolderObj.path, MyXMLWriter, EnterFilesInXML)
							End If
						End If
					Else
						Exit For
					End If
				Else
					Exit For
				End If
			Else
				'error occurred:
				MyErrors += 1
				Err.Clear()
			End If

		Next

		If Not MyXMLWriter Is Nothing Then
			' Closes the FOLDER element that EnterInListXML opened just before this call, so each
			' EnterInListXML must be followed by its Read_Subfolder. An early Exit For still
			' reaches this line. A root folder that was not entered has no element to close.
			If DoCloseFolder Then MyXMLWriter.WriteEndElement()
			MyXMLWriter.Flush()
		End If

		MyAct_Depth -= 1
	End Sub

	Private Sub EnterInList(ByVal MyFolderPath As String)

		On Error Resume Next

		' Refreshing per folder lets the display repaint during a long walk.
		Do_Status(MyFolderPath, True)

		MyActFolder = fs.getfolder(MyFolderPath)
		With MySubfolderItem
			.Foldername = MyActFolder.name
			.FolderPath = MyActFolder.path
			.Drive = UCase(fs.GetDriveName(MyActFolder.path))

			' Drive roots such as "C:\" skip dates and attributes; those fields keep whatever
			' MySubfolderItem already held.
			If Len(MyFolderPath) > 3 Then
				.Date_Created = MyActFolder.DateCreated
				.Date_Modified = MyActFolder.DateLastModified
				.Date_Accessed = MyActFolder.DateLastAccessed
				' A nonzero masked bit gives True; for example, attributes 34 And Hidden (2) is 2,
				' which gives True.
				.Is_Hidden = CBool(MyActFolder.attributes And FileAttribute.Hidden)
				.Is_Archived = CBool(MyActFolder.attributes And FileAttribute.Archive)
				.Is_Readonly = CBool(MyActFolder.attributes And FileAttribute.ReadOnly)
			End If
			.FolderDepth = MyAct_Depth

		End With
		' SubFolder_Type is a structure, so the ArrayList stores a boxed copy. Refilling
		' MySubfolderItem for the next folder leaves stored entries unchanged.
		MySubfolders.Add(MySubfolderItem)
		MyAnz_Subfolders += 1

		Err.Clear()

	End Sub

	Private Sub EnterInListXML(ByVal MyFolderPath As String, _
	ByRef MyXMLWriter As XmlTextWriter, _
	ByRef EnterFiles As Boolean)

		Dim MyActFileObj As Object
		Dim MyFileCounter As Integer = 0

		On Error Resume Next

		Do_Status(MyFolderPath, True)

		MyActFolder = fs.getfolder(MyFolderPath)

		' This element is left open so child FOLDER elements nest inside it. Read_Subfolder closes
		' it.
		MyXMLWriter.WriteStartElement("FOLDER")

		MyXMLWriter.WriteAttributeString("NAME", MyActFolder.name)
		MyXMLWriter.WriteAttributeString("PATH", MyActFolder.path)
		MyXMLWriter.WriteAttributeString("DRIVE", UCase(fs.GetDriveName(MyActFolder.path)))

		If Len(MyFolderPath) > 3 Then
			MyXMLWriter.WriteAttributeString("DATE_CREATED", MyActFolder.DateCreated)
			MyXMLWriter.WriteAttributeString("DATE_MODIFIED", MyActFolder.DateLastModified)
			MyXMLWriter.WriteAttributeString("DATE_ACCESSED", MyActFolder.DateLastAccessed)

			MyXMLWriter.WriteAttributeString("IS_HIDDEN", Bool2Str(CBool(MyActFolder.attributes And FileAttribute.Hidden), MyBoolStyleEnum.BoolYesNo))
			MyXMLWriter.WriteAttributeString("IS_ARCHIVED", Bool2Str(CBool(MyActFolder.attributes And FileAttribute.Archive), MyBoolStyleEnum.BoolYesNo))
			MyXMLWriter.WriteAttributeString("IS_READONLY", Bool2Str(CBool(MyActFolder.attributes And FileAttribute.ReadOnly), MyBoolStyleEnum.BoolYesNo))
		End If

		MyXMLWriter.WriteAttributeString("FOLDER_DEPTH", CStr(MyAct_Depth))

		' XML mode counts folders just as list mode does, so Anz_Subfolders and FolderLimit behave
		' the same in both modes.
		MyAnz_Subfolders += 1

		If EnterFiles Then
			'*** FILES ***
			MyActFolder = fs.getfolder(MyFolderPath)

			For Each MyActFileObj In MyActFolder.files
				Do_Status(MyActFileObj.path, True)
				MyXMLWriter.WriteStartElement("FILE")

				MyXMLWriter.WriteAttributeString("NAME", MyActFileObj.name)
				MyXMLWriter.WriteAttributeString("SIZE", MyActFileObj.Size)


				MyXMLWriter.WriteAttributeString("DATE_CREATED", MyActFileObj.DateCreated)
				MyXMLWriter.WriteAttributeString("DATE_MODIFIED", MyActFileObj.DateLastModified)
				MyXMLWriter.WriteAttributeString("DATE_ACCESSED", MyActFileObj.DateLastAccessed)

				MyXMLWriter.WriteAttributeString("IS_HIDDEN", Bool2Str(CBool(MyActFileObj.attributes And FileAttribute.Hidden), MyBoolStyleEnum.BoolYesNo))
				MyXMLWriter.WriteAttributeString("IS_ARCHIVED", Bool2Str(CBool(MyActFileObj.attributes And FileAttribute.Archive), MyBoolStyleEnum.BoolYesNo))
				MyXMLWriter.WriteAttributeString("IS_READONLY", Bool2Str(CBool(MyActFileObj.attributes And FileAttribute.ReadOnly), MyBoolStyleEnum.BoolYesNo))

				MyXMLWriter.WriteEndElement()

				MyFileCounter += 1
				MyAnz_Files += 1
				' Only this path adds files, so Anz_Files and Total_FileSize stay 0 in list mode
				' or without EnterFilesInXML.
				MyTotalFileSize += MyActFileObj.Size
			Next

			' Marks a folder with no files so an empty FOLDER element is still distinguishable
			' from one whose files were not requested.
			If MyFileCounter = 0 Then
				MyXMLWriter.WriteComment("no files")
			End If

		End If

		Err.Clear()
	End Sub

	''' <summary>
	''' Late-bound, so the display object needs only a Text property and a Refresh method.
	''' </summary>
	Sub Do_Status(ByVal MyStr As String, Optional ByVal DoRefresh As Boolean = False)
		If Not MyActDisplayObj Is Nothing Then
			MyActDisplayObj.Text = MyStr
			If DoRefresh Then
				MyActDisplayObj.Refresh()
			End If
		End If
	End Sub

	Sub New(Optional ByVal MyInitFolder As String = "", Optional ByVal DoStartRead As Boolean = False)

		Ignore_Folders.Add("System Volume Information", Nothing)
		' Every other member calls fs, so it must be created before any read.
		fs = CreateObject("Scripting.Filesystemobject")

		MyStartFolder = MyInitFolder

		' Starts a read with no limits, the root included and list mode.
		If DoStartRead Then
			Read_Subfolders(MyInitFolder)
		End If

	End Sub

	''' <summary>
	''' Dates and attribute flags are filled only for non-root folders. FolderDepth is 0 for the
	''' start folder.
	''' </summary>
	Structure SubFolder_Type
		Dim Foldername As String
		Dim FolderPath As String
		Dim Drive As String
		Dim FolderDepth As Integer
		Dim Date_Created As DateTime
		Dim Date_Modified As DateTime
		Dim Date_Accessed As DateTime
		Dim Is_Hidden As Boolean
		Dim Is_Archived As Boolean
		Dim Is_Readonly As Boolean
	End Structure


End Class
