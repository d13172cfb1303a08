Namespace Global.Updater.Modules
    Public Module Registry
        ' Reads key in [section] of the INI file at filePath; defaultValue when the file, the section or the key is missing.
        Public Function READ_APP_CONFIG(section As String, key As String, filePath As String, Optional defaultValue As String = Nothing, Optional mode As Integer = 0, Optional flag As Boolean = False) As String
            If Not IO.File.Exists(filePath) Then Return defaultValue

            ' Stays Nothing until the first header, so the lines before it belong to no section.
            Dim currentSection As String = Nothing
            For Each line As String In IO.File.ReadAllLines(filePath)
                line = line.Trim()
                If line.StartsWith("[") AndAlso line.EndsWith("]") Then
                    ' The header name is trimmed, so "[ Updater ]" matches the section Updater.
                    currentSection = line.Substring(1, line.Length - 2).Trim()
                ElseIf String.Equals(currentSection, section, StringComparison.OrdinalIgnoreCase) AndAlso line.Contains("=") Then
                    ' Splits at the first "=" only, so a value may itself contain "="; both sides
                    ' are trimmed, so "ApplicationName = SampleApp" yields SampleApp.
                    Dim pair As String() = line.Split({"="c}, 2)
                    ' Keys match case-insensitively, and the first match wins even if the key
                    ' repeats later in the file.
                    If String.Equals(pair(0).Trim(), key, StringComparison.OrdinalIgnoreCase) Then Return pair(1).Trim()
                End If
            Next

            Return defaultValue
        End Function
    End Module
End Namespace
