Namespace Global.Updater.Modules
    Public Module EIO
        Public Function get_GUID_From_File(path As String) As String
            Try
                ' Loads the assembly at the full path and returns the value of the first
                ' GuidAttribute declared on the assembly itself, if any.
                For Each guid As Runtime.InteropServices.GuidAttribute In Reflection.Assembly.LoadFile(IO.Path.GetFullPath(path)).GetCustomAttributes(GetType(Runtime.InteropServices.GuidAttribute), False)
                    Return guid.Value
                Next
            Catch ex As Exception
            End Try

            ' Returns an empty string when there is no such attribute or loading throws, for
            ' example for a file that is not an assembly.
            Return ""
        End Function

        Public Function getFileName(path As String) As String
            Return IO.Path.GetFileName(path)
        End Function

        Public Function getFileNameWithoutExtension(path As String) As String
            Return IO.Path.GetFileNameWithoutExtension(path)
        End Function
    End Module
End Namespace
