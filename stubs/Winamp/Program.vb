' Stand-in for the Winamp player, a host program this machine lacks. It plays nothing: it appends
' the command line it was started with (e.g. /ADD "list.m3u") as one line to winamp.log beside
' itself and exits, so that CommonObjs.Winamp_Class can start it and a caller can see what it sent.
Module Program
    Sub Main(ByVal thisArgs() As String)
        Dim aLog As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "winamp.log")
        IO.File.AppendAllText(aLog, String.Join(" ", thisArgs) & Environment.NewLine)
    End Sub
End Module
