Imports System.IO
Imports Updater.Modules
Imports Xunit

Public Class ModulesTests
    ''' <summary>
    ''' Built beside the tests, and carries the assembly Guid checked below.
    ''' </summary>
    Private Shared ReadOnly SampleApp As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SampleApp.exe")

    <Fact>
    Public Sub ReadAppConfigFindsTheKeyInItsOwnSectionElseTheDefault()
        Dim ini As String = Path.GetTempFileName()
        ' The key also appears in an earlier section, and spaces surround the "=".
        File.WriteAllLines(ini, {"[Other]", "ApplicationName=Wrong", "[Updater]", "ApplicationName = SampleApp"})

        Assert.Equal("SampleApp", Registry.READ_APP_CONFIG("Updater", "ApplicationName", ini, Nothing, 0, False))
        ' A key absent from its section gives the default, here Nothing.
        Assert.Null(Registry.READ_APP_CONFIG("Updater", "UpdateSoftwareURL", ini, Nothing, 0, False))
        Assert.Null(Registry.READ_APP_CONFIG("Missing", "ApplicationName", ini, Nothing, 0, False))
        Assert.Null(Registry.READ_APP_CONFIG("Updater", "ApplicationName", ini & ".missing", Nothing, 0, False))
        File.Delete(ini)
    End Sub

    <Fact>
    Public Sub CheckForUpdateIsTrueOnlyForANewerVersion()
        ' Uses CRLF endings and a trailing newline; RemoveEmptyEntries drops the empty pieces
        ' between CR and LF.
        Using server As New UpdateServer(New Dictionary(Of String, Byte()) From {{"update.txt", Text.Encoding.ASCII.GetBytes("2.0.0.0" & vbCrLf & "http://127.0.0.1/setup.exe" & vbCrLf)}})
            Dim versionFound As String = Nothing, versionURL As String = Nothing

            Assert.True(Network.CheckForUpdate(server.Url & "update.txt", "1.0.0.0", versionFound, versionURL))
            Assert.Equal("2.0.0.0", versionFound)
            Assert.Equal("http://127.0.0.1/setup.exe", versionURL)
            ' An equal version does not count as newer.
            Assert.False(Network.CheckForUpdate(server.Url & "update.txt", "2.0.0.0", versionFound, versionURL))
        End Using
    End Sub

    <Fact>
    Public Sub CheckForUpdateIsFalseWhenTheServerIsDown()
        Dim server As New UpdateServer(New Dictionary(Of String, Byte()))
        ' Disposed at once, so the port refuses connections and the WebException path returns
        ' False.
        server.Dispose()

        ' The ByRef arguments are not assigned on that path, so Nothing can be passed.
        Assert.False(Network.CheckForUpdate(server.Url & "update.txt", "1.0.0.0", Nothing, Nothing))
    End Sub

    <Fact>
    Public Sub ReadableByteValueUsesEachUnit()
        ' Below 1024, no division happens.
        Assert.Equal("512b", EMaths.getReadableByteValue(512))
        Assert.Equal("50Kb", EMaths.getReadableByteValue(50 * 1024))
        ' 3198157 / 1024 / 1024 is 3.0500..., which rounds to 3.05.
        Assert.Equal("3.05Mb", EMaths.getReadableByteValue(3198157))
        ' 2L keeps the product a Long; in Integer, 2^31 would overflow.
        Assert.Equal("2Gb", EMaths.getReadableByteValue(2L * 1024 * 1024 * 1024))
    End Sub

    <Fact>
    Public Sub GuidFromFileIsTheAssemblyGuidElseEmpty()
        Assert.Equal("3f2b8c1e-6d4a-4e59-9a07-5c1d2e8f7b40", EIO.get_GUID_From_File(SampleApp))
        ' The test assembly declares no Guid attribute, so the result is empty.
        Assert.Equal("", EIO.get_GUID_From_File(GetType(ModulesTests).Assembly.Location))
    End Sub
End Class
