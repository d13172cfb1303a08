Imports System.Net

' Serves the given files at a free port on 127.0.0.1, as the update server does; 404 for any other path.
Friend NotInheritable Class UpdateServer
    Implements IDisposable

    Private ReadOnly Listener As New HttpListener
    Public ReadOnly Url As String
    Public ReadOnly Files As Dictionary(Of String, Byte())

    Public Sub New(files As Dictionary(Of String, Byte()))
        ' Binding port 0 makes the OS pick a free port, which is read and then released for the
        ' HttpListener.
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Url = String.Format("http://127.0.0.1:{0}/", CType(probe.LocalEndpoint, IPEndPoint).Port)
        probe.Stop()

        ' Keeps the caller's dictionary itself, so entries added later, as RunUpdater adds them,
        ' are served too.
        Me.Files = files
        Listener.Prefixes.Add(Url)
        Listener.Start()
        ' Serve runs on the thread pool until the listener closes.
        Threading.Tasks.Task.Run(AddressOf Serve)
    End Sub

    Private Sub Serve()
        Try
            While True
                Dim context = Listener.GetContext()
                Dim body As Byte() = Nothing
                ' The path without its leading slash is the key, so "/update.txt" looks up
                ' "update.txt".
                If Files.TryGetValue(context.Request.Url.AbsolutePath.TrimStart("/"c), body) Then
                    context.Response.ContentLength64 = body.Length
                    context.Response.OutputStream.Write(body, 0, body.Length)
                Else
                    context.Response.StatusCode = 404
                End If
                context.Response.Close()
            End While
        Catch ex As Exception
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Closing makes the blocked GetContext throw, which Serve catches to end its loop.
        Listener.Close()
    End Sub
End Class
