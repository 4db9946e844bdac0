' Stand-in for the Winamp player, a host program this machine lacks. It plays nothing: it appends
' the command line it was started with (e.g. /ADD "list.m3u") as one line to winamp.log beside
' itself and exits, so that CommonObjs.Winamp_Class can start it and a caller can see what it sent.
Module Program
    Sub Main(ByVal thisArgs() As String)
        Dim aLog As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "winamp.log")
        Dim aLine() As Byte = Text.Encoding.UTF8.GetBytes(String.Join(" ", thisArgs) & Environment.NewLine)
        ' Winamp_Class may start two at once (the player, then a command): each writes under the
        ' file's lock in turn, so neither line is lost.
        Using aStream As New IO.FileStream(aLog, IO.FileMode.OpenOrCreate, IO.FileAccess.Write, IO.FileShare.ReadWrite)
            For aTry As Integer = 1 To 200
                Try
                    aStream.Lock(0, 1)
                    Exit For
                Catch ex As IO.IOException
                    Threading.Thread.Sleep(25)
                End Try
            Next
            aStream.Seek(0, IO.SeekOrigin.End)
            aStream.Write(aLine, 0, aLine.Length)
        End Using
    End Sub
End Module
