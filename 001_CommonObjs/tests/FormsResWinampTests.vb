Public Class FormsResWinampTests

    <Fact>
    Public Sub WorkingMsgShowsProgress()
        Dim aMsg As New WorkingMsg("Working", 10)
        aMsg.Show()
        aMsg.UpdateMsg("step one", 3)
        Assert.Equal("step one", aMsg.Label1.Text)
        Assert.Equal(3, aMsg.ProgressBar1.Value)
        aMsg.UpdateMsg()
        Assert.Equal("step one", aMsg.Label1.Text)
        Assert.Equal(4, aMsg.ProgressBar1.Value)
        aMsg.ResetProgress()
        aMsg.ProgressMax = 2
        Assert.Equal(0, aMsg.ProgressBar1.Value)
        Assert.Equal(2, aMsg.ProgressBar1.Maximum)
        aMsg.Dispose()
    End Sub

    ''' <summary>
    ''' A caller's own resource manager: its strings are embedded in this test assembly.
    ''' </summary>
    Private Class TestResManager
        Inherits ResManager_Class
        Public Sub New()
            MyBase.New("Strings", "CommonObjs.Tests")
        End Sub
    End Class

    <Fact>
    Public Sub ResManagerReplacesProductPlaceholders()
        ' The product is the one the library sees: the entry program's, or its own under the test host.
        Assert.Matches("^[^\[\]]+ version [0-9][^\[\]]*$", New TestResManager().GetStr("ABOUT"))
    End Sub

    ' Do_TrackList writes the list and hands it to the player, which the stand-in records.
    <Fact>
    Public Sub WinampGetsTrackListsOnItsCommandLine()
        Dim aDir As String = Path.Combine(Path.GetTempPath(), "wa_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(aDir)
        Dim aPlayer As String = Path.Combine(aDir, "winamp.exe")
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "winamp.exe"), aPlayer)
        Dim aTrack As String = Path.Combine(aDir, "one.mp3")
        File.WriteAllText(aTrack, "")
        Dim aLog As String = Path.Combine(aDir, "winamp.log")
        Dim aLines = Function() If(File.Exists(aLog), File.ReadAllLines(aLog), New String() {})

        ' Every call starts the player first, as none runs; the stand-in logs that as an empty line.
        Dim aWinamp As New Winamp_Class(aPlayer, aDir & Path.DirectorySeparatorChar)
        Assert.True(WaitFor(Function() aLines().Contains("")))
        Dim aList As String = Path.Combine(aDir, "temp_playlist.m3u")
        Assert.Equal(1, aWinamp.Do_TrackList(New ArrayList({aTrack}), Winamp_Class.WinampTrackListMode.DoEnqueue))
        Assert.Equal(aTrack & vbNewLine, File.ReadAllText(aList))
        Assert.True(WaitFor(Function() aLines().Contains("/ADD " & aList)))
        aWinamp.Do_TrackList(New ArrayList({aTrack}), Winamp_Class.WinampTrackListMode.DoPlay)
        Assert.True(WaitFor(Function() aLines().Contains(aList)))

        ' A missing track is reported, left out and makes the result 0.
        Assert.Equal({"Error"}, AnswerBoxes(Sub() Assert.Equal(0, aWinamp.Do_TrackList(New ArrayList({aTrack & ".gone", aTrack}), Winamp_Class.WinampTrackListMode.DoEnqueue))))
        Assert.Equal(aTrack & vbNewLine, File.ReadAllText(aList))

        Dim aM3U As String = Path.Combine(aDir, "list.m3u")
        File.WriteAllText(aM3U, "#EXTM3U" & vbCrLf & "#EXTINF:10,One" & vbCrLf & aTrack & vbCrLf & vbCrLf & "two.mp3" & vbCrLf)
        Dim aTracks As New ArrayList({"kept"})
        aWinamp.GetTracksFromM3U(aM3U, aTracks)
        Assert.Equal({"kept", aTrack, "two.mp3"}, aTracks.Cast(Of String).ToArray)
        File.WriteAllText(aM3U, aTrack & vbCrLf)
        aWinamp.GetTracksFromM3U(aM3U, aTracks)
        Assert.Equal(3, aTracks.Count)

        ' Without a player path no process is started, and the getters give 0.
        Dim aNoPlayer As New Winamp_Class("", aDir)
        Assert.Equal(0, aNoPlayer.GetTrackAttribs(Winamp_Class.WinampGetTrackAttribs.GetActPosition))
        Assert.Equal(0, aNoPlayer.GetPlaylistAttribs(Winamp_Class.WinampGetPlaylistAttribs.GetPLLength))
    End Sub

End Class
