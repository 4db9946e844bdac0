' Controls a Winamp player from this program by attaching to a running Winamp process or launching
' the executable, then sending Windows messages to its main window. WM_COMMAND messages replay
' player buttons and menu commands. WM_USER messages carry Winamp IPC requests, with the request
' code in lParam, its argument in wParam and the answer as the return value. Single files and
' whole track lists reach the player by running the executable with the file on its command line,
' and track lists travel as M3U files. Most public methods first call DoWinampAction with
' StartWinamp so the cached process is current; an empty executable path turns most of them into
' no-ops.
Imports System
Imports System.Diagnostics
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text

Public Class Winamp_Class

#Region "Declarations"

    ''' <summary>
    ''' Name of the M3U file written for Do_TrackList's enqueue and play modes; it is appended
    ''' straight to MyTempPlaylistPath, so that path must end with a directory separator.
    ''' </summary>
    Private Const MyTempPlayListName As String = "temp_playlist.m3u"
    ''' <summary>
    ''' File name under which Winamp's own playlist is expected, next to the executable, when
    ''' Do_TrackList reads the current list.
    ''' </summary>
    Private Const MyWinampTMPTrackListFileName As String = "Winamp.m3u"

    Private MyTempPlaylistPath As String
    Private MyWinampFilePath As String
    ''' <summary>
    ''' Process name for GetProcessesByName, which takes the name without the .exe extension.
    ''' </summary>
    Private MyWinampExeName As String = "winamp"

    Private MyWinampHwnd As Long
    Private MyWinampProcesses() As Process
    ''' <summary>
    ''' Process attached or started by StartWinamp; every message goes to its MainWindowHandle.
    ''' Stays Nothing until StartWinamp runs with a non-empty path.
    ''' </summary>
    Private MyWinampProcess As Process
    ''' <summary>
    ''' Window title seen by the previous title or number query in GetTrackAttribs, used to report
    ''' whether the track changed.
    ''' </summary>
    Private MyWinampLastTitle As String
    ''' <summary>
    ''' Full path of the playlist Winamp writes, derived from the executable path in InitClass.
    ''' </summary>
    Private MyWinampTMPTrackList As String

    ''' <summary>
    ''' ANSI SendMessage with every argument as a 32-bit integer; window handles are narrowed with
    ''' ToInt32 at each call.
    ''' </summary>
    Private Declare Ansi Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer


    ''' <summary>
    ''' Winamp's IPC requests use WM_USER as the message number: the request code goes in lParam and
    ''' its argument in wParam.
    ''' </summary>
    Private Const WM_USER As Integer = &H400
    Private Const WM_COPYDATA As Integer = &H4A
    ''' <summary>
    ''' WM_COMMAND with a command id in wParam acts like the matching Winamp button or menu entry.
    ''' </summary>
    Private Const WM_COMMAND As Integer = &H111
    Private Const WM_WA_IPC As Integer = WM_USER
    Private Const IPC_STARTPLAY As Integer = 102
    Private Const IPC_PLAYFILE As Integer = 100
    Private Const IPC_ENQUEUEFILE As Integer = 100
    Private Const IPC_DELETE As Integer = 101
    Private Const IPC_ISPLAYING As Integer = 104
    Private Const IPC_GETOUTPUTTIME As Integer = 105
    Private Const IPC_JUMPTOTIME As Integer = 106
    Private Const IPC_WRITEPLAYLIST As Integer = 120
    Private Const IPC_SETVOLUME As Integer = 122
    Private Const IPC_GETLISTLENGTH As Integer = 124
    Private Const IPC_GETLISTPOS As Integer = 125 ' Liefert Index des aktuellen Titels für 5k+ kann das Ergebnis fehlerhaft sein
    Private Const IPC_GETPLAYLISTFILE As Integer = 211
    Private Const IPC_GET_SHUFFLE As Integer = 250
    Private Const IPC_GET_REPEAT As Integer = 251
    Private Const IPC_SET_SHUFFLE As Integer = 252
    Private Const IPC_SET_REPEAT As Integer = 253
    Private Const IPC_GET_BASIC_FILE_INFO As Integer = 291
    Private Const IPC_SPAWNBUTTONPOPUP As Integer = 361
    Private Const IPC_MBURL As Integer = 1003
    Private Const IPC_MBGETCURURL As Integer = 1004
    Private Const IPC_MBGETDESC As Integer = 1005
    Private Const IPC_MBCHECKLOCFILE As Integer = 1006
    Private Const IPC_MBREFRESH As Integer = 1007
    Private Const IPC_MBGETDEFURL As Integer = 1008
    Private Const IPC_STATS_LIBRARY_ITEMCNT As Integer = 1300
    Private Const IPC_FF_FIRST As Integer = 2000
    Private Const IPC_FF_LAST As Integer = 3000
    Private Const IPC_GETDROPTARGET As Integer = 3001
    Private Const IPC_PLAYLIST_MODIFIED As Integer = 3002
    Private Const IPC_PLAYING_FILE As Integer = 3003
    Private Const IPC_FILE_TAG_MAY_HAVE_UPDATED As Integer = 3004
    Private Const IPC_ALLOW_PLAYTRACKING As Integer = 3007
    Private Const IPC_HOOK_OKTOQUIT As Integer = 3010
    Private Const IPC_WRITECONFIG As Integer = 3011
    Private Const IPC_REGISTER_WINAMP_IPCMESSAGE As Integer = 65536
    Private Const PLCMD_ADD As Integer = 0
    Private Const PLCMD_REM As Integer = 1
    Private Const PLCMD_SEL As Integer = 2
    Private Const PLCMD_MISC As Integer = 3
    Private Const PLCMD_LIST As Integer = 4
    Private Const IPC_MBCMD As Integer = 1001
    Private Const MBCMD_BACK As Integer = 0
    Private Const MBCMD_FORWARD As Integer = 1
    Private Const MBCMD_STOP As Integer = 2
    Private Const MBCMD_RELOAD As Integer = 3
    Private Const MBCMD_MISC As Integer = 4
    Private Const IPC_VIDCMD As Integer = 1002
    Private Const VIDCMD_FULLSCREEN As Integer = 0
    Private Const VIDCMD_1X As Integer = 1
    Private Const VIDCMD_2X As Integer = 2
    Private Const VIDCMD_LIB As Integer = 3
    Private Const VIDPOPUP_MISC As Integer = 4
    Private Const WINAMP_OPTIONS_EQ As Integer = 40036
    Private Const WINAMP_OPTIONS_PLEDIT As Integer = 40040
    Private Const WINAMP_VOLUMEUP As Integer = 40058
    Private Const WINAMP_VOLUMEDOWN As Integer = 40059
    Private Const WINAMP_FFWD5S As Integer = 40060
    Private Const WINAMP_REW5S As Integer = 40061
    ''' <summary>
    ''' DoWinampAction maps these buttons as 1 previous, 2 play, 3 pause, 4 stop and 5 next.
    ''' </summary>
    Private Const WINAMP_BUTTON1 As Integer = 40044
    Private Const WINAMP_BUTTON2 As Integer = 40045
    Private Const WINAMP_BUTTON3 As Integer = 40046
    Private Const WINAMP_BUTTON4 As Integer = 40047
    Private Const WINAMP_BUTTON5 As Integer = 40048
    Private Const WINAMP_BUTTON1_SHIFT As Integer = 40144
    Private Const WINAMP_BUTTON2_SHIFT As Integer = 40145
    Private Const WINAMP_BUTTON3_SHIFT As Integer = 40146
    Private Const WINAMP_BUTTON4_SHIFT As Integer = 40147
    Private Const WINAMP_BUTTON5_SHIFT As Integer = 40148
    Private Const WINAMP_BUTTON1_CTRL As Integer = 40154
    Private Const WINAMP_BUTTON2_CTRL As Integer = 40155
    Private Const WINAMP_BUTTON3_CTRL As Integer = 40156
    Private Const WINAMP_BUTTON4_CTRL As Integer = 40157
    Private Const WINAMP_BUTTON5_CTRL As Integer = 40158
    Private Const WINAMP_FILE_PLAY As Integer = 40029
    Private Const WINAMP_FILE_DIR As Integer = 40187
    Private Const WINAMP_OPTIONS_PREFS As Integer = 40012
    Private Const WINAMP_OPTIONS_AOT As Integer = 40019
    Private Const WINAMP_HELP_ABOUT As Integer = 40041
    Private Const WINAMP_JUMP As Integer = 40193
    Private Const WINAMP_JUMPFILE As Integer = 40194
    Private Const WINAMP_JUMP10FWD As Integer = 40195
    Private Const WINAMP_JUMP10BACK As Integer = 40197
    Private Const WINAMP_PREVSONG As Integer = 40198
    Private Const ID_MAIN_PLAY_AUDIOCD1 As Integer = 40323
    Private Const ID_MAIN_PLAY_AUDIOCD2 As Integer = 40323
    Private Const ID_MAIN_PLAY_AUDIOCD3 As Integer = 40323
    Private Const ID_MAIN_PLAY_AUDIOCD4 As Integer = 40323

#End Region

#Region "Winamp Go"
    ''' <summary>
    ''' Runs from the constructor and attaches to or starts Winamp, then derives the path of the
    ''' playlist Winamp writes. Without an executable path nothing is set and the process stays
    ''' Nothing.
    ''' </summary>
    Private Sub InitClass()
        If Len(MyWinampFilePath) = 0 Then
            Exit Sub
        End If
        'Find or Start Winamp
        DoWinampAction(WinampActionType.StartWinamp)
        ' Example: "C:\Apps\Winamp\winamp.exe" becomes "c:\apps\winamp\Winamp.m3u"; the whole path
        ' is lowercased, and the replacement only takes effect when the path contains winamp.exe
        ' in some letter case.
        MyWinampTMPTrackList = LCase(MyWinampFilePath).Replace("winamp.exe", MyWinampTMPTrackListFileName)
    End Sub
#End Region

#Region "Enums"
    ''' <summary>
    ''' Do_TrackList modes: append to the playlist, hand over and play, or read Winamp's current
    ''' list back.
    ''' </summary>
    Public Enum WinampTrackListMode
        DoEnqueue
        DoPlay
        DoGet
    End Enum

    Public Enum WinampGetPlaylistAttribs
        GetActPosition
        GetPLLength
    End Enum

    ''' <summary>
    ''' Selects whether GetSetShuffle and GetSetRepeat change the flag or read it.
    ''' </summary>
    Public Enum WinampGetSetMode
        WinampDoSet
        WinampDoGet
    End Enum

    ''' <summary>
    ''' The first two values are 0 and 1 and are passed unchanged as the IPC_GETOUTPUTTIME mode, so
    ''' their order matters.
    ''' </summary>
    Public Enum WinampGetTrackAttribs
        GetActPosition
        GetActTrackLength
        GetActTrackTitle
        GetActTrackNumber
    End Enum

    Public Enum WinampActionType
        StartWinamp
        QuitWinamp
        StartPlay
        StopPlay
        PausePlay
        NextPlay
        LastPlay
        ClearPlayList
        SetVolume
        VolumeUp
        VolumeDown
        NextPlay10
        LastPlay10
    End Enum

    ''' <summary>
    ''' IsStopped is 0, the value WinampPlaying also yields when the player's reply matches no known
    ''' state.
    ''' </summary>
    Public Enum WinampPlayStateType
        IsStopped
        IsPlaying
        IsPaused
    End Enum
#End Region

#Region "Winamp Start Actions"
    ''' <summary>
    ''' Central dispatcher for player commands; it does nothing without an executable path. Every
    ''' case except StartWinamp uses MyWinampProcess, so StartWinamp must have run first.
    ''' </summary>
    Public Sub DoWinampAction(ByVal MyActionId As WinampActionType, Optional ByVal AddParams As String = "")
        If Len(MyWinampFilePath) = 0 Then
            Exit Sub
        End If
        Select Case MyActionId
            Case WinampActionType.StartWinamp
                'Start or Get Process
                MyWinampProcesses = Process.GetProcessesByName(MyWinampExeName)
                If MyWinampProcesses.Length = 0 Then
                    MyWinampProcess = Process.Start(MyWinampFilePath)
                Else
                    MyWinampProcess = MyWinampProcesses(0)
                End If
            Case WinampActionType.QuitWinamp
                'Kill Winamp
                If MyWinampProcess.Id > 0 Then
                    MyWinampProcess.Kill()
                End If
            Case WinampActionType.StartPlay
                SendMessage(MyWinampProcess.MainWindowHandle.ToInt32, WM_COMMAND, WINAMP_BUTTON2, 0)
            Case WinampActionType.StopPlay
                SendMessage(MyWinampProcess.MainWindowHandle.ToInt32, WM_COMMAND, WINAMP_BUTTON4, 0)
            Case WinampActionType.PausePlay
                SendMessage(MyWinampProcess.MainWindowHandle.ToInt32, WM_COMMAND, WINAMP_BUTTON3, 0)
            Case WinampActionType.NextPlay
                SendMessage(MyWinampProcess.MainWindowHandle.ToInt32, WM_COMMAND, WINAMP_BUTTON5, 0)
            Case WinampActionType.LastPlay
                SendMessage(MyWinampProcess.MainWindowHandle.ToInt32, WM_COMMAND, WINAMP_BUTTON1, 0)
            Case WinampActionType.ClearPlayList
                ' IPC_DELETE in lParam empties the playlist; wParam carries no argument.
                SendMessage(MyWinampProcess.MainWindowHandle.ToInt32, WM_WA_IPC, 0, IPC_DELETE)
            Case WinampActionType.SetVolume
                ' AddParams is read with Val, so "128" gives 128 and non-numeric text gives 0;
                ' Winamp takes the volume in wParam on a 0 to 255 scale.
                SendMessage(MyWinampProcess.MainWindowHandle.ToInt32, WM_WA_IPC, CInt(Val(AddParams)), IPC_SETVOLUME)
            Case WinampActionType.VolumeUp
                SendMessage(MyWinampProcess.MainWindowHandle.ToInt32, WM_COMMAND, WINAMP_VOLUMEUP, 0)
            Case WinampActionType.VolumeDown
                SendMessage(MyWinampProcess.MainWindowHandle.ToInt32, WM_COMMAND, WINAMP_VOLUMEDOWN, 0)
            Case WinampActionType.LastPlay10
                SendMessage(MyWinampProcess.MainWindowHandle.ToInt32, WM_COMMAND, WINAMP_JUMP10BACK, 0)
            Case WinampActionType.NextPlay10
                SendMessage(MyWinampProcess.MainWindowHandle.ToInt32, WM_COMMAND, WINAMP_JUMP10FWD, 0)
        End Select
    End Sub

    Public Function WinampPlaying() As WinampPlayStateType
        If Len(MyWinampFilePath) = 0 Then
            Return WinampPlayStateType.IsStopped
        End If
        Dim MyTmpState As Integer
        ' Refreshing the process first means a restarted Winamp is found again.
        DoWinampAction(WinampActionType.StartWinamp)
        MyTmpState = SendMessage(MyWinampProcess.MainWindowHandle.ToInt32, WM_USER, 0, IPC_ISPLAYING)
        ' Any other reply leaves the Select without a Return, so the function yields the enum
        ' default, IsStopped.
        Select Case MyTmpState
            Case 0
                Return WinampPlayStateType.IsStopped
            Case 1
                Return WinampPlayStateType.IsPlaying
            Case 3
                Return WinampPlayStateType.IsPaused
        End Select
    End Function

    ''' <summary>
    ''' Hands the file to Winamp through its /ADD command-line switch, which appends it to the
    ''' playlist; nothing happens if the file or the executable is missing.
    ''' </summary>
    Public Sub EnqueueFile(ByVal MyFile As String)
        If Not File.Exists(MyFile) Or Not File.Exists(MyWinampFilePath) Then Exit Sub
        ' Shell does not wait for the command, so the file may not be in the playlist yet when
        ' this returns.
        Shell("""" & MyWinampFilePath & """ /ADD """ & MyFile & """", AppWinStyle.Hide)
    End Sub
    ''' <summary>
    ''' Passing the file without a switch makes Winamp open and play it; the same existence checks
    ''' apply.
    ''' </summary>
    Public Sub PlayFile(ByVal MyFile As String)
        If Not File.Exists(MyFile) Or Not File.Exists(MyWinampFilePath) Then Exit Sub
        Shell("""" & MyWinampFilePath & """ """ & MyFile & """", AppWinStyle.Hide)
    End Sub

    ''' <summary>
    ''' Position and length modes return Winamp's reply. Title and number modes read the main window
    ''' title. An unchanged title gives 0, with the last raw title in AddParams. A changed title
    ''' gives the track number in number mode. In title mode it gives 1, with the parsed title in
    ''' AddParams.
    ''' </summary>
    Public Function GetTrackAttribs(ByVal MyMode As WinampGetTrackAttribs, Optional ByRef AddParams As String = "") As Integer
        DoWinampAction(WinampActionType.StartWinamp)
        Dim MyTmp As Integer
        Dim MyTmpString As String

        ' Without an executable path StartWinamp does nothing and the process stays Nothing, so 0
        ' is returned.
        If MyWinampProcess Is Nothing Then Return 0
        If MyMode = WinampGetTrackAttribs.GetActPosition Or MyMode = WinampGetTrackAttribs.GetActTrackLength Then
            ' The enum value is the IPC mode: 0 asks for the playing position in milliseconds and
            ' 1 for the track length in seconds.
            MyTmp = SendMessage(MyWinampProcess.MainWindowHandle.ToInt32, WM_USER, MyMode, IPC_GETOUTPUTTIME)
        Else
            ' Refresh drops the cached window title, so MainWindowTitle reads the current one.
            MyWinampProcess.Refresh()
            MyTmpString = MyWinampProcess.MainWindowTitle
            If MyTmpString <> MyWinampLastTitle Then
                MyTmp = 1
                MyWinampLastTitle = MyTmpString
                If MyMode = WinampGetTrackAttribs.GetActTrackNumber Then
                    ' The track number is the text before the first dot, e.g. "12. Artist - Song -
                    ' Winamp" gives 12; a title without one gives 0.
                    MyTmpString = Mid(MyTmpString, 1, Math.Max(InStr(MyTmpString, ".") - 1, 0))
                    MyTmp = CInt(Val(MyTmpString))
                End If
                If MyMode = WinampGetTrackAttribs.GetActTrackTitle Then
                    ' Example: "12. Artist - Song - Winamp" has its first dot at 3, so text from
                    ' position 5 is taken and the suffix removed, giving "Artist - Song".
                    AddParams = Mid(MyTmpString, InStr(MyTmpString, ".") + 2).Replace(" - Winamp", "")
                End If
            Else
                ' Same title as last time: AddParams gets the full window title unparsed, and 0
                ' signals no change.
                AddParams = MyWinampLastTitle
                MyTmp = 0
            End If
        End If
        Return MyTmp
    End Function

    Public Function GetPlaylistAttribs(ByVal MyMode As WinampGetPlaylistAttribs) As Integer
        ' Unlike the other getters this does not call StartWinamp, so it works on the process
        ' found by an earlier call, and gives 0 without one.
        If MyWinampProcess Is Nothing Then Return 0
        Select Case MyMode
            Case WinampGetPlaylistAttribs.GetPLLength
                ' Number of entries in the current playlist.
                GetPlaylistAttribs = SendMessage(MyWinampProcess.MainWindowHandle.ToInt32, WM_USER, 0, IPC_GETLISTLENGTH)
            Case WinampGetPlaylistAttribs.GetActPosition
                ' Winamp counts list positions from 0; adding 1 reports the first track as 1.
                GetPlaylistAttribs = SendMessage(MyWinampProcess.MainWindowHandle.ToInt32, WM_USER, 0, IPC_GETLISTPOS) + 1
        End Select

    End Function

    Public Sub SetTrackPosition(ByVal ThisSec As Integer)
        DoWinampAction(WinampActionType.StartWinamp)
        ' The jump takes milliseconds, so 90 seconds becomes 90000; above 2147483 seconds the
        ' Integer multiplication overflows and throws an OverflowException.
        SendMessage(MyWinampProcess.MainWindowHandle.ToInt32, WM_USER, (ThisSec * 1000), IPC_JUMPTOTIME)
    End Sub

    ''' <summary>
    ''' In set mode the result is always False; only get mode returns the flag, with any nonzero
    ''' reply read as True.
    ''' </summary>
    Public Function GetSetShuffle(ByVal MyIfShuffle As Boolean, Optional ByVal Mode As WinampGetSetMode = WinampGetSetMode.WinampDoSet) As Boolean
        DoWinampAction(WinampActionType.StartWinamp)
        If Mode = WinampGetSetMode.WinampDoSet Then
            SendMessage(MyWinampProcess.MainWindowHandle.ToInt32, WM_USER, CInt(IIf(MyIfShuffle, 1, 0)), IPC_SET_SHUFFLE)
        Else
            Return CBool(SendMessage(MyWinampProcess.MainWindowHandle.ToInt32, WM_USER, 0, IPC_GET_SHUFFLE))
        End If
    End Function

    ''' <summary>
    ''' Works like GetSetShuffle, for the repeat flag.
    ''' </summary>
    Public Function GetSetRepeat(ByVal MyIfRepeat As Boolean, Optional ByVal Mode As WinampGetSetMode = WinampGetSetMode.WinampDoSet) As Boolean
        DoWinampAction(WinampActionType.StartWinamp)
        If Mode = WinampGetSetMode.WinampDoSet Then
            SendMessage(MyWinampProcess.MainWindowHandle.ToInt32, WM_USER, CInt(IIf(MyIfRepeat, 1, 0)), IPC_SET_REPEAT)
        Else
            Return CBool(SendMessage(MyWinampProcess.MainWindowHandle.ToInt32, WM_USER, 0, IPC_GET_REPEAT))
        End If
    End Function

#Region "Winamp Alternative Playlists"
    'Enqueue/Start Playlist with full Control of the List
    Public Function Do_TrackList(ByRef MyTracks As ArrayList, ByVal Mode As WinampTrackListMode) As Integer
        ' Returns 0 before StartWinamp is called, so it relies on a process attached by an earlier
        ' call.
        If MyWinampProcess Is Nothing Then Return 0
        'Create m3u File with Choosen Tracks
        DoWinampAction(WinampActionType.StartWinamp)
        If Mode = WinampTrackListMode.DoGet Then
            ' Removing the old file first means any file found afterwards was freshly written by
            ' Winamp.
            FS_CommonFuncs.Check_Delete_File(MyWinampTMPTrackList)
            ' IPC_WRITEPLAYLIST makes Winamp save its playlist to winamp.m3u in its own folder;
            ' its reply, the current list position, becomes the result.
            Do_TrackList = SendMessage(MyWinampProcess.MainWindowHandle.ToInt32, WM_USER, 0, IPC_WRITEPLAYLIST)
            ' Tracks are appended to the caller's list, which is not cleared first.
            If File.Exists(MyWinampTMPTrackList) Then GetTracksFromM3U(MyWinampTMPTrackList, MyTracks)
        Else
            'Enqueue
            Dim TrackPlayListContent As String
            Dim CurrentTrack As String
            ' Starts at 1 and drops to 0 if any listed file is missing; missing files are reported
            ' and left out, and the rest are still handed over.
            Do_TrackList = 1
            For Each CurrentTrack In MyTracks
                If File.Exists(CurrentTrack) Then
                    ' One path per line, each ended by CR LF, in list order.
                    TrackPlayListContent = TrackPlayListContent & CurrentTrack & vbNewLine
                Else
                    MsgBox("File " & CurrentTrack & " does not exist !", MsgBoxStyle.Exclamation, "Error")
                    Do_TrackList = 0
                End If
            Next
            ' The temporary file is rebuilt on every call, so the previous call's list never leaks
            ' into this one.
            FS_CommonFuncs.Check_Delete_File(MyTempPlaylistPath & MyTempPlayListName)
            FS_CommonFuncs.SetFileContent(MyTempPlaylistPath & MyTempPlayListName, TrackPlayListContent, Encoding.Default)
            ' Both modes pass the M3U file itself to Winamp; EnqueueFile and PlayFile skip it
            ' silently if it does not exist after writing.
            Select Case Mode
                Case WinampTrackListMode.DoEnqueue
                    EnqueueFile(MyTempPlaylistPath & MyTempPlayListName)
                Case WinampTrackListMode.DoPlay
                    PlayFile(MyTempPlaylistPath & MyTempPlayListName)
                Case Else
                    Exit Function
            End Select
        End If
    End Function

    ''' <summary>
    ''' Reads an extended M3U file and appends each path line to MyTracks; a file not starting with
    ''' #EXTM3U adds nothing.
    ''' </summary>
    Public Sub GetTracksFromM3U(ByVal MyFilePath As String, ByRef MyTracks As ArrayList)
        'WinampStart
        DoWinampAction(WinampActionType.StartWinamp)
        Dim MyFileContents As String
        Dim MyTrackList() As String
        Dim EndString As String
        Dim TrackString As String

        ' Encoding.Default is the system ANSI code page, the same encoding Do_TrackList uses when
        ' it writes its file.
        MyFileContents = FS_CommonFuncs.GetFileContent(MyFilePath, Encoding.Default)
        If Left(MyFileContents, Len("#EXTM3U")) = "#EXTM3U" Then
            ' Splits on CR LF pairs only, so a file with bare LF line ends comes back as a single
            ' line.
            MyTrackList = Split(MyFileContents, vbNewLine)
            For Each TrackString In MyTrackList
                ' Comparing the first seven characters drops the header line and the #EXTINF info
                ' lines.
                EndString = Left(TrackString, 7)
                If EndString <> "#EXTM3U" AndAlso EndString <> "#EXTINF" Then
                    If Len(TrackString) > 0 Then
                        MyTracks.Add(TrackString)
                    End If
                End If
            Next
        End If

    End Sub
#End Region

#End Region

    ''' <summary>
    ''' Both paths must be set before InitClass runs, because it starts or attaches to Winamp using
    ''' MyWinampFilePath.
    ''' </summary>
    Public Sub New(ByVal ThisWinamp_FilePath As String, ByVal ThisTempPlayListPath As String)
        MyTempPlaylistPath = ThisTempPlayListPath
        MyWinampFilePath = ThisWinamp_FilePath
        InitClass()
    End Sub

End Class
