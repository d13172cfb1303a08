Namespace Global.Updater.Modules
    Public Module basMain
        ''' <summary>
        ''' Splits the raw command line once at "--caller=": the flags come before it, and
        ''' everything after it, spaces included, is the caller path.
        ''' </summary>
        Private ReadOnly CommandLine As String() = Command().Split({"--caller="}, 2, StringSplitOptions.None)

        ''' <summary>
        ''' These are substring checks, so the combined "-self-silentmode" sets both flags.
        ''' </summary>
        Public ReadOnly SelfCalling As Boolean = CommandLine(0).Contains("-self")
        Public ReadOnly SilentMode As Boolean = CommandLine(0).Contains("-silentmode")
        Public ReadOnly AppToRunOnExit As String = If(CommandLine.Length > 1, CommandLine(1), "")

        Public ReadOnly APPLICATION_CONFIG_FILE_PATH As String = IO.Path.Combine(Application.StartupPath, "Updater.ini")
        ''' <summary>
        ''' Folder under the temp path where the self-calling copy is expected to run.
        ''' </summary>
        Public ReadOnly UPDATER_EXPECTED_START_UP_PATH As String = IO.Path.Combine(IO.Path.GetTempPath(), "UpdaterForms")
        Public ReadOnly MyLogFile As New LogFile(IO.Path.Combine(Application.StartupPath, "Updater.log"))

        Public ReadOnly Property ApplicationPath As String
            Get
                ' Without -self, the updater's own folder is the application path.
                If Not SelfCalling Then Return Application.StartupPath

                Dim appExecutorRelativePath As String = Registry.READ_APP_CONFIG("Updater", "AppExecutorRelativePath", APPLICATION_CONFIG_FILE_PATH, Nothing, 0, False)
                ' Cuts the length of the relative executable path off the caller path; for
                ' example, a caller ending in "/SampleApp.exe" with "SampleApp.exe" configured
                ' keeps the path up to that slash, and a missing key (Len 0) keeps the whole path.
                Return AppToRunOnExit.Substring(0, AppToRunOnExit.Length - Len(appExecutorRelativePath))
            End Get
        End Property

        Public Sub Main()
            Application.Run(New Forms.FrmMain)
        End Sub
    End Module
End Namespace
