'The values frm_Updater reads: the program it updates, where the update comes from and where it goes
Public Module UpdateSettings
    Public Const ProgramName As String = "FareScanner"
    Public Const InstallName As String = "FareScanner"
    Public Const ZipFileName As String = "FareScanner.zip"

    Public ReadOnly UpdaterVersion As String = My.Application.Info.Version.ToString()
    Public ReadOnly UpdaterBuildDate As String = File.GetLastWriteTime(Application.ExecutablePath).ToShortDateString()

    'The updater sits in the program's folder; the zip downloads into a folder of its own
    Public ReadOnly InstallLocation As String = My.Application.Info.DirectoryPath & Path.DirectorySeparatorChar
    Public ReadOnly DownloadLocation As String = Path.Combine(Path.GetTempPath(), ProgramName & "Update") & Path.DirectorySeparatorChar

    'Set in FareScannerUpdateTool.exe.config: "0" starts the program, "1" only says it is installed, "2" starts it elevated
    Public ReadOnly DownloadURL As String = ConfigurationManager.AppSettings("DownloadURL")
    Public ReadOnly AppLaunch As String = ConfigurationManager.AppSettings("AppLaunch")
End Module
