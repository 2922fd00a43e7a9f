''' <summary>
''' Shared helpers for the network state and for downloads from the build server. A download with
''' progress is moved on one part per call, so the caller can show how far it has come; a failed
''' download marks the network unavailable and ends the download in progress.
''' </summary>
Public Class Network

    Const DownloadPartSize As Integer = 65536

    Private Shared NetworkAvailable As Boolean

    'Download in progress
    Private Shared DownloadInProgress As Boolean
    Private Shared DownloadResponse As Net.WebResponse
    Private Shared DownloadStream As IO.Stream
    Private Shared DownloadFile As IO.FileStream
    Private Shared DownloadStats As Integer() = {0, 0}

    Friend Shared Function GetNetworkAvailable() As Boolean
        Return NetworkAvailable
    End Function

    Friend Shared Sub CheckNetworkState()
        NetworkAvailable = My.Computer.Network.IsAvailable
    End Sub

    Friend Shared Function GetDownloadInProgress() As Boolean
        Return DownloadInProgress
    End Function

    Friend Shared Sub SetDownloadInProgress(ByVal State As Boolean)
        ' Whatever the state, the download vars are reinitialised, so the next download starts anew.
        DownloadInProgress = State
        If DownloadFile IsNot Nothing Then DownloadFile.Close()
        If DownloadStream IsNot Nothing Then DownloadStream.Close()
        If DownloadResponse IsNot Nothing Then DownloadResponse.Close()
        DownloadFile = Nothing
        DownloadStream = Nothing
        DownloadResponse = Nothing
    End Sub

    Friend Shared Function GetDownloadStatus() As Integer
        If DownloadStats(1) <= 0 Then Return 0
        Return Convert.ToInt32(DownloadStats(0) * 100L \ DownloadStats(1))
    End Function

    ''' <summary>
    ''' Saves URL as Path\FileName. Without Progress the whole file is fetched at once. With
    ''' Progress, each call moves the download on from ProgressVal of ProgressMax bytes by one part
    ''' (ProgressVal 0 starts it) and returns the new {ProgressVal, ProgressMax}; the complete file
    ''' ends the download in progress.
    ''' </summary>
    Friend Shared Function DownloadItem(ByVal URL As String, ByVal FileName As String, ByVal Path As String, ByVal Progress As Boolean, ByVal ProgressVal As Integer, ByVal ProgressMax As Integer) As Integer()
        Try
            If Progress = False Then
                Using Client As New Net.WebClient
                    Client.DownloadFile(URL, Path & "\" & FileName)
                End Using
            Else
                If ProgressVal = 0 Then
                    DownloadResponse = Net.WebRequest.Create(URL).GetResponse()
                    DownloadStream = DownloadResponse.GetResponseStream()
                    DownloadFile = IO.File.Create(Path & "\" & FileName)
                    ProgressMax = Convert.ToInt32(DownloadResponse.ContentLength)
                End If
                Dim Buffer(DownloadPartSize - 1) As Byte
                Dim Count As Integer = DownloadStream.Read(Buffer, 0, Buffer.Length)
                DownloadFile.Write(Buffer, 0, Count)
                ProgressVal += Count
                If Count = 0 Then SetDownloadInProgress(False)
            End If
            NetworkAvailable = True
        Catch
            ' The server can't be reached (or has not got the file).
            NetworkAvailable = False
            SetDownloadInProgress(False)
        End Try
        DownloadStats = New Integer() {ProgressVal, ProgressMax}
        Return DownloadStats
    End Function

End Class
