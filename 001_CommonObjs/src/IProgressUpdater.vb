''' <summary>
''' Receives progress reports from long-running work, such as loading dictionaries.
''' </summary>
Public Interface IProgressUpdater
    Sub UpdateProgress(ByVal thisStr As String, ByVal thisValue As Integer, ByVal thisTotal As Integer)
End Interface
