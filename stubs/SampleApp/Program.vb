' Stand-in for the application that the updater serves (and, served again, for its setup package):
' it adds its command line to SampleApp.runs.txt beside itself, then stays running for the seconds given as its argument.
<Assembly: Runtime.InteropServices.Guid("3f2b8c1e-6d4a-4e59-9a07-5c1d2e8f7b40")>

Module Program
    Sub Main(args As String())
        IO.File.AppendAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SampleApp.runs.txt"), Environment.CommandLine & Environment.NewLine)
        If args.Length > 0 Then Threading.Thread.Sleep(CInt(args(0)) * 1000)
    End Sub
End Module
