' Stand-in for what .NET does and Mono doesn't: when FrmMain closes inside Application.DoEvents (a quick
' download failure), .NET hands the quit message on to Application.Run, while Mono's DoEvents swallows it and
' the updater waits forever with no window. Compiled into the updater off Windows only: it ends the process.
Partial Class FrmMain
    Private Sub FrmMain_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Environment.Exit(0)
    End Sub
End Class
