Imports System.IO
Imports System.Text.RegularExpressions
Imports Xunit

' Runs the built updater under mono as a user runs it, in a run folder laid out as an installation: the application's
' SampleApp.exe, the updater in Updater/ and its copy in tmp/UpdaterForms, and C:/Windows/Temp for the download.
Public Class JobTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets a fresh random folder, since xUnit builds a new instance for each test;
    ''' Dispose deletes it.
    ''' </summary>
    Private ReadOnly Run As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    ''' <summary>
    ''' These bytes serve as both the installed application and the setup package the server offers.
    ''' </summary>
    Private ReadOnly Setup As Byte() = File.ReadAllBytes(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SampleApp.exe"))
    Private ReadOnly UpdaterFolder As String = Path.Combine(Run, "Updater")
    Private ReadOnly CopyFolder As String = Path.Combine(Run, "tmp", "UpdaterForms")
    ''' <summary>
    ''' This Windows-style path is not rooted on Unix, so Combine places it inside Run, the
    ''' updater's working directory.
    ''' </summary>
    Private ReadOnly Download As String = Path.Combine(Run, "C:/Windows/Temp/NewDownload.exe")
    ''' <summary>
    ''' Arguments the copy receives: both flags run together, and a caller path that reaches
    ''' SampleApp.exe through Updater/.. .
    ''' </summary>
    Private ReadOnly CopyArguments As String = "-self-silentmode--caller=" & UpdaterFolder & "/../SampleApp.exe"

    Public Sub New()
        Directory.CreateDirectory(Path.GetDirectoryName(Download))
        ' Both updater folders get every file of the test output, Updater.ini included, so each
        ' can be configured and run on its own.
        For Each folder As String In {UpdaterFolder, CopyFolder}
            Directory.CreateDirectory(folder)
            For Each file As String In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory)
                IO.File.Copy(file, Path.Combine(folder, Path.GetFileName(file)))
            Next
        Next
        File.WriteAllBytes(Path.Combine(Run, "SampleApp.exe"), Setup)
    End Sub


    ' Runs the updater in folder with arguments against a server whose update information offers version, until the
    ' sample application has written expectedRun to its run file (Nothing: until the updater ends); returns that file.
    Private Function RunUpdater(folder As String, arguments As String, version As String, setupFile As String, expectedRun As String) As String
        Dim runs As String = Path.Combine(Run, "SampleApp.runs.txt")
        Using server As New UpdateServer(New Dictionary(Of String, Byte()) From {{"setup.exe", Setup}})
            ' Without a version, update.txt is not served and the updater gets a 404; otherwise
            ' the file gives the version, then the setup URL.
            If version IsNot Nothing Then server.Files("update.txt") = Text.Encoding.ASCII.GetBytes(version & vbLf & server.Url & setupFile)
            Dim config As String = Path.Combine(folder, "Updater.ini")
            ' Points this folder's Updater.ini at the server, replacing the rest of the
            ' UpdateSoftwareURL line.
            File.WriteAllText(config, Regex.Replace(File.ReadAllText(config), "UpdateSoftwareURL=.*", "UpdateSoftwareURL=" & server.Url & "update.txt"))

            Dim start As New ProcessStartInfo("mono", String.Format("""{0}"" {1}", Path.Combine(folder, "UpdaterForms.exe"), arguments)) With {.UseShellExecute = False, .WorkingDirectory = Run}
            ' MONO_IOMAP lets mono resolve Windows-style paths and match file names
            ' case-insensitively.
            start.EnvironmentVariables("MONO_IOMAP") = "all"
            start.EnvironmentVariables("MONO_PATH") = folder
            ' TMPDIR moves the temp path to Run/tmp, so the updater's UpdaterForms temp folder is
            ' CopyFolder.
            start.EnvironmentVariables("TMPDIR") = Path.Combine(Run, "tmp")
            ' HOME moves mono's per-user settings store into Run, where the first test reads it.
            start.EnvironmentVariables("HOME") = Run
            Using started As Process = Process.Start(start)
                Assert.True(started.WaitForExit(60000))
            End Using

            ' The sample may start after the updater exits, so its run line is awaited for up to
            ' 30 seconds.
            For second As Integer = 1 To 30
                If expectedRun Is Nothing OrElse (File.Exists(runs) AndAlso File.ReadAllText(runs).Contains(expectedRun)) Then Exit For
                Threading.Thread.Sleep(1000)
            Next
        End Using
        ' One more second lets a process that has just started finish writing before the file is
        ' read.
        Threading.Thread.Sleep(1000)
        Return If(File.Exists(runs), File.ReadAllText(runs), "")
    End Function

    <Fact>
    Public Sub FirstStageSavesTheSettingsCopiesItselfAndStartsTheCopy()
        ' Removed first so that the test sees the first stage create the copy.
        Directory.Delete(CopyFolder, True)
        ' With no update information served, the chain ends by starting the application, which
        ' shows the copy ran.
        Assert.Contains("/SampleApp.exe", RunUpdater(UpdaterFolder, "-silentmode", Nothing, "setup.exe", "/SampleApp.exe"))

        Assert.True(File.Exists(Path.Combine(CopyFolder, "UpdaterForms.exe")))
        ' Exactly one values.xml under HOME/.mono is expected to hold the saved settings.
        Dim settings As String = File.ReadAllText(Directory.GetFiles(Path.Combine(Run, ".mono"), "values.xml", SearchOption.AllDirectories).Single())
        Assert.Contains("3f2b8c1e-6d4a-4e59-9a07-5c1d2e8f7b40", settings)
        Assert.Contains(Path.Combine(UpdaterFolder, "Updater.ico"), settings)
    End Sub

    <Fact>
    Public Sub UpdateFoundIsDownloadedMarkedAndStarted()
        Dim runs As String = RunUpdater(CopyFolder, CopyArguments, "2.0.0.0", "setup.exe", "NewDownload.exe")

        Assert.Contains("NewDownload.exe", runs)
        ' When the new setup starts, the application itself is not relaunched.
        Assert.DoesNotContain("SampleApp.exe", runs)
        Assert.Equal(Setup, File.ReadAllBytes(Download))
        Assert.True(File.Exists(Path.Combine(Run, "SilentInstall.ind")))
    End Sub

    <Fact>
    Public Sub NoUpdateRelaunchesTheApplication()
        Assert.Contains("/SampleApp.exe", RunUpdater(CopyFolder, CopyArguments, "1.0.0.0", "setup.exe", "/SampleApp.exe"))
        Assert.False(File.Exists(Download))
    End Sub

    <Fact>
    Public Sub FailedDownloadSavesNothingAndRelaunchesTheApplication()
        ' The update is announced, but its setup URL answers with a 404.
        Assert.Contains("/SampleApp.exe", RunUpdater(CopyFolder, CopyArguments, "2.0.0.0", "missing.exe", "/SampleApp.exe"))
        Assert.False(File.Exists(Download))
    End Sub

    <Fact>
    Public Sub RunningApplicationStopsTheUpdate()
        ' Mono names a process after its runtime's file, so the application runs in a copy of it named SampleApp.
        Dim runtime As String = Path.Combine(Run, "SampleApp")
        File.Copy(Process.GetCurrentProcess().MainModule.FileName, runtime)
        ' Keeps the application alive for 60 seconds while the updater runs.
        Using application As Process = Process.Start(runtime, """" & Path.Combine(Run, "SampleApp.exe") & """ 60")
            Threading.Thread.Sleep(1000)
            Dim runs As String = RunUpdater(CopyFolder, CopyArguments, "2.0.0.0", "setup.exe", Nothing)
            application.Kill()

            ' Only the application's own run line is present: the updater started neither a setup
            ' nor a relaunch.
            Assert.Single(runs.Trim().Split({vbLf}, StringSplitOptions.None))
            Assert.False(File.Exists(Download))
        End Using
    End Sub

    ''' <summary>
    ''' Removes the run folder along with everything the test and the updater wrote.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Run, True)
    End Sub
End Class
