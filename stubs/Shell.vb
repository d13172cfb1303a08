' Stand-in for Mono's Visual Basic run-time: its Interaction.Shell refuses relative paths, so FrmMain's
' Shell calls land here and go on to Interaction.Shell with the full path. Compiled into the updater off Windows only.
Public Module MonoShell
    Public Function Shell(PathName As String, Style As AppWinStyle) As Integer
        Return Interaction.Shell(IO.Path.GetFullPath(PathName), Style)
    End Function
End Module
