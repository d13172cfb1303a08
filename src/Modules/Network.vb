Namespace Global.Updater.Modules
    Public Module Network
        ' The update information at url: the latest version on its first line, the URL of its setup package on the second.
        Public Function CheckForUpdate(url As String, currentVersion As String, ByRef versionFound As String, ByRef versionURL As String) As Boolean
            Dim lines As String()
            Try
                Using client As New Net.WebClient
                    lines = client.DownloadString(url).Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
                End Using
            Catch ex As Net.WebException
                Return False
            End Try

            If New Version(lines(0).Trim()) <= New Version(currentVersion) Then Return False

            versionFound = lines(0).Trim()
            versionURL = lines(1).Trim()
            Return True
        End Function
    End Module
End Namespace
