Imports System.Net
Imports Updater.Modules.basMain
Imports Updater.Modules
Imports Updater.Exceptions

''' <summary>
''' Main form of a two-stage updater. The first instance copies the updater folder to
''' UPDATER_EXPECTED_START_UP_PATH and starts that copy with a self flag, then closes. The copy
''' waits for the target application to be closed, checks for a newer version, downloads the
''' installer to a temporary path and runs it. If anything fails, it relaunches AppToRunOnExit.
''' </summary>
Public Class FrmMain
    ''' <summary>
    ''' COMM_KEY is both the application name and the section for every GetSetting/SaveSetting call
    ''' below. This lets the CROSS_ values written by the first instance be read back by the
    ''' relaunched copy.
    ''' </summary>
    Private Const COMM_KEY As String = "75771f5f7463481597c6e667dedb787766c04f8daee745f49a017d3678a9d70d"

    ''' <summary>
    ''' Stored as "1" or "0". CLng(True) is -1, so Math.Abs gives "1", and CBool("1") reads back as
    ''' True. The default "0" reads as False when nothing has been saved.
    ''' </summary>
    Private Property CROSS_RunningUpdate As Boolean
        Get
            Return CBool(GetSetting(COMM_KEY, COMM_KEY, "RunningUpdate", "0"))
        End Get

        Set(value As Boolean)
            SaveSetting(COMM_KEY, COMM_KEY, "RunningUpdate", Math.Abs(CLng(value)).ToString)
        End Set
    End Property

    Private Property CROSS_ApplicationName As String
        Get
            Return GetSetting(COMM_KEY, COMM_KEY, "CROSS_ApplicationName", "")
        End Get

        Set(value As String)
            SaveSetting(COMM_KEY, COMM_KEY, "CROSS_ApplicationName", value)
        End Set
    End Property

    Private Property CROSS_SetupIconFullPath As String
        Get
            Return GetSetting(COMM_KEY, COMM_KEY, "CROSS_SetupIconFullPath", "")
        End Get

        Set(value As String)
            SaveSetting(COMM_KEY, COMM_KEY, "CROSS_SetupIconFullPath", value)
        End Set
    End Property


    Private Property CROSS_GUID As String
        Get
            Return GetSetting(COMM_KEY, COMM_KEY, "CROSS_GUID", "")
        End Get

        Set(value As String)
            SaveSetting(COMM_KEY, COMM_KEY, "CROSS_GUID", value)
        End Set
    End Property

    ''' <summary>
    ''' Prefixes the stored application name with a parent-folder hop. For example, a name "App"
    ''' gives "\..\App".
    ''' </summary>
    Private ReadOnly Property CROSS_SetUpPackageRelative As String
        Get
            Return "\..\" & CROSS_ApplicationName
        End Get
    End Property

    ''' <summary>
    ''' Declared WithEvents so the DownloadProgressChanged and DownloadDataCompleted handlers below
    ''' receive this client's asynchronous download events.
    ''' </summary>
    Private WithEvents _Downloader As New WebClient


    ''' <summary>
    ''' This and the other config getters below read the "Updater" section of
    ''' APPLICATION_CONFIG_FILE_PATH on every access, so each use re-reads the file.
    ''' </summary>
    Private ReadOnly Property getApplicationName As String
        Get
            Return Registry.READ_APP_CONFIG("Updater", "ApplicationName", APPLICATION_CONFIG_FILE_PATH, Nothing, 0, False)
        End Get
    End Property

    Private ReadOnly Property getAppExecutorRelativePath As String
        Get
            Return Registry.READ_APP_CONFIG("Updater", "AppExecutorRelativePath", APPLICATION_CONFIG_FILE_PATH, Nothing, 0, False)
        End Get
    End Property

    Private ReadOnly Property UpdateSoftwareURL As String
        Get
            Return Registry.READ_APP_CONFIG("Updater", "UpdateSoftwareURL", APPLICATION_CONFIG_FILE_PATH, Nothing, 0, False)
        End Get
    End Property

    ''' <summary>
    ''' Fixed location for the downloaded installer. Every download overwrites the same file.
    ''' </summary>
    Private ReadOnly Property UpdateSoftwareLocalPath As String
        Get
            Return String.Format("{0}\NewDownload.exe", "C:\Windows\Temp")
        End Get
    End Property

    Private ReadOnly Property getSilentInstallIndicatorRelativePath As String
        Get
            Return Registry.READ_APP_CONFIG("Updater", "SilentInstallIndicatorRelativePath", APPLICATION_CONFIG_FILE_PATH, Nothing, 0, False)
        End Get
    End Property

    ''' <summary>
    ''' Setting this creates an empty marker file at the given path, creating its parent folder
    ''' first if needed. Failures are logged and not rethrown, so the caller continues either way.
    ''' </summary>
    Private WriteOnly Property setSilentInstallIndicatorRelativePath As String
        Set(value As String)
            Try
                If Not IO.Directory.Exists(FileIO.FileSystem.GetParentPath(value)) Then IO.Directory.CreateDirectory(FileIO.FileSystem.GetParentPath(value))
                IO.File.WriteAllText(value, Nothing)
            Catch ex As Exception
                MyLogFile.Log(ex)
            End Try
        End Set
    End Property

    Private ReadOnly Property IconRelativeFilePath As String
        Get
            Return Registry.READ_APP_CONFIG("Updater", "IconRelativeFilePath", APPLICATION_CONFIG_FILE_PATH, Nothing, 0, False)
        End Get
    End Property

    ''' <summary>
    ''' CurrentVersionFound and CurrentVersionURL are passed to Network.CheckForUpdate in the timer
    ''' tick. The download, the fallback link and the manual-download prompt all read
    ''' CurrentVersionURL afterwards.
    ''' </summary>
    Private CurrentVersionFound As String = String.Empty
    Private CurrentVersionURL As String = Nothing

    ''' <summary>
    ''' Decides in cmdFinish_Click whether the original application is relaunched. It is only set
    ''' True after the installer has been started.
    ''' </summary>
    Private isInstallationSuccessful As Boolean

    ''' <summary>
    ''' Shows the update URL as a link spanning its whole text, so the user can fetch the update by
    ''' hand.
    ''' </summary>
    Private Sub DownloadFailed()
        With Me.LinkLblURL
            .Text = Me.CurrentVersionURL
            .LinkArea = New LinkArea(0, .Text.Length)
            .Visible = True
        End With
    End Sub

    ''' <summary>
    ''' Prefixes the configured application name. For example, "Downloading Update ..." becomes
    ''' "MyApp: Downloading Update ...".
    ''' </summary>
    Private Sub setCaption(sCaption As String)
        lblCurrentAction.Text = String.Format("{0}: {1}", getApplicationName, sCaption)
    End Sub

    Private Sub setCaptionDetails(sCaption As String)
        lblCurrentActionDetail.Text = sCaption
    End Sub

    ''' <summary>
    ''' A String compared with Nothing using = treats it as empty, so empty arguments also leave the
    ''' current caption untouched.
    ''' </summary>
    Private Sub UpdateFailed(Optional sCaption As String = Nothing, Optional sCaptionDetails As String = Nothing)
        If Not sCaption = Nothing Then setCaption(sCaption)
        If Not sCaptionDetails = Nothing Then setCaptionDetails(sCaptionDetails)

        isInstallationSuccessful = False

        Me.cmdCancel.Visible = False
        Me.cmdFinish.Enabled = True

        ' With no user to press Finish in silent mode, finishing runs at once, which relaunches
        ' the application and closes the form.
        If SilentMode Then
            cmdFinish_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub FrmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Show()

        ' First stage: record the shared settings and hand off to a copy of the updater that runs
        ' from another folder.
        If Not SelfCalling Then

            CROSS_ApplicationName = getApplicationName
            CROSS_GUID = EIO.get_GUID_From_File(String.Format("{0}{1}", ApplicationPath, getAppExecutorRelativePath))

            Dim tmpIconFullPath As String = ApplicationPath & IconRelativeFilePath
            If Not IconRelativeFilePath = String.Empty And IO.File.Exists(tmpIconFullPath) Then CROSS_SetupIconFullPath = tmpIconFullPath
            CROSS_RunningUpdate = True

            ' The old copy is removed best-effort. A failed delete is ignored, and CopyDirectory
            ' with overwrite True then replaces the files in place.
            If FileIO.FileSystem.DirectoryExists(UPDATER_EXPECTED_START_UP_PATH) Then
                Try
                    FileIO.FileSystem.DeleteDirectory(UPDATER_EXPECTED_START_UP_PATH, FileIO.DeleteDirectoryOption.DeleteAllContents)
                Catch ex As Exception
                End Try
            End If

            FileIO.FileSystem.CopyDirectory(FileIO.FileSystem.GetParentPath(Application.ExecutablePath), UPDATER_EXPECTED_START_UP_PATH, True)

            ' The arguments carry the self flag, the optional silent-mode flag and the caller's
            ' executable path.
            Dim arguments As String = "-self"
            If SilentMode Then arguments = arguments & "-silentmode"
            arguments = arguments & String.Format("--caller={0}{1}", FileIO.FileSystem.GetParentPath(Application.ExecutablePath), getAppExecutorRelativePath)

            System.Threading.Thread.Sleep(1000)
            Process.Start(String.Format("{0}\{1}", UPDATER_EXPECTED_START_UP_PATH, EIO.getFileName(Application.ExecutablePath)), arguments)

            System.Threading.Thread.Sleep(1000)
            ' In this stage the tick only closes the form, because SelfCalling is False.
            With Me.tmrStartUpdate
                .Interval = 500
                .Enabled = True
            End With

        Else
            ' Second stage: wait 2000 ms before the timer starts the update check.
            With Me.tmrStartUpdate
                .Interval = 2000
                .Enabled = True
            End With

            setCaption("...")
            setCaptionDetails("Loading Components ...")

            Application.DoEvents()
        End If
    End Sub

    Private Sub tmrStartUpdate_Tick(sender As Object, e As EventArgs) Handles tmrStartUpdate.Tick
        ' Disabling the timer first makes each Tick a one-shot action.
        Me.tmrStartUpdate.Enabled = False

        If SelfCalling Then
            ' The running check matches by the executor's file name without extension, so any
            ' process with that name blocks the update.
            Dim runningProcess = Process.GetProcessesByName(EIO.getFileNameWithoutExtension(getAppExecutorRelativePath))

            If runningProcess.Length > 0 Then
                UpdateFailed("Update Failed!", "You have to close previous application to run this!!!")
            Else
                Try
                    setCaptionDetails("Checking for Updates...")
                    Application.DoEvents()

                    ' The installed version comes from the file version of AppToRunOnExit. The
                    ' found version and URL fields are passed so the check can fill them in for
                    ' the later steps.
                    If Network.CheckForUpdate(UpdateSoftwareURL, FileVersionInfo.GetVersionInfo(AppToRunOnExit).FileVersion, CurrentVersionFound, CurrentVersionURL) Then

                        If Not SilentMode AndAlso MsgBox(String.Format("A New Update has been found. Version: {0} " & Environment.NewLine & "Would you like to download and install the update now?", CurrentVersionFound), MsgBoxStyle.Question + MsgBoxStyle.YesNo, Nothing) = MsgBoxResult.No Then
                            UpdateFailed("Aborted", "User cancelled update")

                            Return
                        End If

                        ' An old download is removed before a new one is started.
                        If (FileIO.FileSystem.FileExists(UpdateSoftwareLocalPath)) Then FileIO.FileSystem.DeleteFile(UpdateSoftwareLocalPath)

                        Try
                            ' This returns immediately. The result is handled in
                            ' _Downloader_DownloadDataCompleted, and only errors raised while
                            ' starting the download land in this Catch.
                            Me._Downloader.DownloadDataAsync(New Uri(Me.CurrentVersionURL))

                            setCaption("Downloading Update ...")
                            setCaptionDetails("Downloading Version: " & Me.CurrentVersionFound)
                            Me.cmdCancel.Visible = True
                            Application.DoEvents()


                        Catch ex As Exception
                            MyLogFile.Log(New EException(ex))
                            DownloadFailed()
                            UpdateFailed(, "Download Failed")

                            Return
                        End Try
                    Else
                        UpdateFailed("No Update Found!!!", "You can try updating your software later." & vbNewLine & vbNewLine & "Perhaps, your software is up-to-date or this program can't connect to update server")
                    End If
                Catch ex As Exception
                    MyLogFile.Log(New EException(ex))

                    ' Unexpected errors during the check are logged and the form closes without
                    ' relaunching the application.
                    Me.Close()
                End Try
            End If
        Else
            Me.Close()
        End If
    End Sub

    Private Sub _Downloader_DownloadDataCompleted(sender As Object, e As DownloadDataCompletedEventArgs) Handles _Downloader.DownloadDataCompleted
        Me.DownloadProgressBar.Visible = False
        Me.lblStatusDownload.Visible = False

        Me.cmdCancel.Visible = False

        If IsNothing(e.Error) Then
            setCaptionDetails("Download Completed")
            Application.DoEvents()

            ' FileMode.Create truncates any existing file. On a write failure the Return still
            ' runs the Finally, so the stream is closed.
            With New IO.FileStream(Me.UpdateSoftwareLocalPath, IO.FileMode.Create, IO.FileAccess.Write)
                Try
                    .Write(e.Result, 0, e.Result.Length)
                    .Flush()
                Catch ex As Exception
                    MyLogFile.Log(New EException(ex))
                    DownloadFailed()
                    UpdateFailed(, "Download Failed")

                    Return
                Finally
                    .Close()
                End Try
            End With

            ' In silent mode the marker file is written before the installer starts.
            If SilentMode Then setSilentInstallIndicatorRelativePath = String.Format("{0}{1}", ApplicationPath, getSilentInstallIndicatorRelativePath)
            Shell(Me.UpdateSoftwareLocalPath, AppWinStyle.NormalFocus)
            ' Setting this before finishing stops cmdFinish_Click from clearing
            ' CROSS_RunningUpdate or relaunching the application.
            isInstallationSuccessful = True

            cmdFinish_Click(Nothing, Nothing)
        Else
            DownloadFailed()

            UpdateFailed("Download Failed", "An error occured when downloading!!! You can try updating your software later." & vbNewLine & vbNewLine & "Perhaps, your software is up-to-date or this program can't connect to update server" & vbNewLine & vbNewLine & "Details: " & e.Error.Message)

            ' In silent mode UpdateFailed has already finished and closed the form, so the
            ' manual-download prompt is offered only interactively.
            If Not SilentMode Then
                If MsgBox("Do you want to download the update manually?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton1 + MsgBoxStyle.SystemModal, "Download Update?") = MsgBoxResult.Yes Then
                    Try
                        Process.Start(Me.CurrentVersionURL)
                    Catch ex As Exception
                    End Try
                End If
            End If
        End If
    End Sub

    Private Sub _Downloader_DownloadProgressChanged(sender As Object, e As DownloadProgressChangedEventArgs) Handles _Downloader.DownloadProgressChanged
        With Me.DownloadProgressBar
            .Maximum = 100
            ' The percentage is only set when the total size is known. For example, 512 of 2048
            ' bytes gives 25.
            If e.TotalBytesToReceive > 0 Then .Value = CInt((e.BytesReceived / e.TotalBytesToReceive) * 100)

            Me.lblStatusDownload.Text = String.Format("{0} of {1} downloaded", EMaths.getReadableByteValue(e.BytesReceived), EMaths.getReadableByteValue(e.TotalBytesToReceive))

            .Visible = True
            Me.lblStatusDownload.Visible = True
        End With
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Try
            Me.cmdCancel.Visible = False
            ' Cancelling ends the download through DownloadDataCompleted, which hides the progress
            ' controls and reports the result.
            Me._Downloader.CancelAsync()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub cmdFinish_Click(sender As Object, e As EventArgs) Handles cmdFinish.Click
        ' On any unsuccessful outcome the running flag is cleared and the application is
        ' restarted, unless a process with its name is already running. After a successful start
        ' of the installer the flag stays True.
        If Not isInstallationSuccessful Then
            CROSS_RunningUpdate = False
            Try
                Dim runningProcess = Process.GetProcessesByName(EIO.getFileNameWithoutExtension(getAppExecutorRelativePath))
                If runningProcess.Length = 0 Then
                    Shell(AppToRunOnExit, AppWinStyle.NormalFocus)
                End If
            Catch ex As Exception
            End Try
        End If

        Me.Close()
    End Sub

    Private Sub LinkLblURL_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLblURL.LinkClicked
        MsgBox(String.Format("Please visit the link to download the standalone version. {0} Your web browser will open the website now.", vbNewLine))

        Try
            ' Failures to open the URL are ignored. The link text still shows the address for
            ' copying by hand.
            Process.Start(Me.CurrentVersionURL)
        Catch ex As Exception
        End Try
    End Sub
End Class
