Namespace Global.Updater.Modules
    Public Class LogFile
        Private ReadOnly _FilePath As String

        Public Sub New(filePath As String)
            _FilePath = filePath
        End Sub

        Public Sub Log(ex As Exception)
            ' Appends a timestamped entry with the exception's full ToString, stack trace
            ' included; AppendAllText creates the file when it is missing.
            IO.File.AppendAllText(_FilePath, String.Format("{0:yyyy-MM-dd HH:mm:ss} {1}{2}", Now, ex, Environment.NewLine))
        End Sub
    End Class
End Namespace
