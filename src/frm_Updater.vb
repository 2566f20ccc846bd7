Imports System.ComponentModel
Imports System.IO
Imports System.IO.Compression
Imports System.Net
Imports System.Threading

Public Class frm_Updater
    Private WithEvents client As New WebClient

    Private Sub frm_Updater_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Me.TopMost = True

        'Set the title label text
        title_lbl.Text = ProgramName & " is updating...Please Wait..."

        'Set the version and build date label text
        VersionBuild_lbl.Text = "Update Tool Version: " & UpdaterVersion & "       Build Date: " & UpdaterBuildDate


        'Set progress bar settings
        ProgressBar_Current.Minimum = 0
        ProgressBar_Current.Maximum = 100
        ProgressBar_Current.Value = 0

        status_current_lbl.Text = ""

        ProgressBar_Overall.Minimum = 0
        ProgressBar_Overall.Maximum = 100
        ProgressBar_Overall.Value = 3
        status_overall_lbl.Text = "Status: Attempting Connection..."

        Dim zipFilePathCheck As String = DownloadLocation & ZipFileName

        If System.IO.File.Exists(zipFilePathCheck) = True Then
            Try
                'Remove update
                My.Computer.FileSystem.DeleteFile(DownloadLocation & ZipFileName)
            Catch ex As Exception
                MsgBox("Error....Please Try Again Later.")
            End Try
        End If

        'Start update process
        T_Step1.Start()
    End Sub

    Private Sub T_Step1_Tick(sender As Object, e As EventArgs) Handles T_Step1.Tick
        'Stop timer1 action
        T_Step1.Stop()

        If Not System.IO.Directory.Exists(DownloadLocation) Then
            ' Create the directory if it does not exist
            Try
                System.IO.Directory.CreateDirectory(DownloadLocation)
            Catch ex As Exception

            End Try
        End If

        'Download file path
        Dim destinationPath As String = DownloadLocation & ZipFileName

        'Download file
        client.DownloadFileAsync(New Uri(DownloadURL), destinationPath)

        'Adjust progress bar
        ProgressBar_Overall.Value = 25

        'Adjust status label
        status_overall_lbl.Text = "Status: Connected...Downloading Update From Server..."

        'Adjust status label
        status_current_lbl.Text = "Downloading Zip File..."
    End Sub

    Private Sub client_DownloadProgressChanged(sender As Object, e As DownloadProgressChangedEventArgs) Handles client.DownloadProgressChanged
        ' Update the progress bar
        ProgressBar_Current.Value = e.ProgressPercentage
    End Sub

    Private Sub client_DownloadFileCompleted(sender As Object, e As AsyncCompletedEventArgs) Handles client.DownloadFileCompleted
        ' Handle the completion of the download
        If e.Error IsNot Nothing Then
            ' An error occurred during the download
            ProgressBar_Overall.Value = 0
            status_overall_lbl.Text = "Error: " & e.Error.Message
            status_current_lbl.Text = "Error: " & e.Error.Message
            MessageBox.Show("Error: " & e.Error.Message)

        Else
            ProgressBar_Current.Value = 0
            ' The download completed successfully
            status_overall_lbl.Text = "Status: Connected...Installing..."

            'Adjust status label
            status_current_lbl.Text = "Status: Extracting and Installing Update..."

            'Adjust progress bar
            ProgressBar_Overall.Value = 50

            'Start update process
            T_Step2.Start()

        End If
    End Sub

    Private Sub T_Step2_Tick(sender As Object, e As EventArgs) Handles T_Step2.Tick
        T_Step2.Stop()

        'Saved file paths
        Dim zipFilePath As String = DownloadLocation & ZipFileName
        Dim extractPath As String = InstallLocation

        'Unzip the file
        UnzipFile(zipFilePath, extractPath)

    End Sub

    Private Sub UnzipFile(zipPath As String, extractPath As String)
        Using archive As ZipArchive = ZipFile.OpenRead(zipPath)
            'The update opened as a zip, so the old program and its shortcut can go
            Dim extractPathCheck As String = InstallLocation & InstallName & ".exe"
            Dim shortcutPath As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Desktop), InstallName & ".lnk")

            If System.IO.File.Exists(extractPathCheck) = True Then
                Try
                    'Remove update
                    My.Computer.FileSystem.DeleteFile(extractPathCheck)
                Catch ex As Exception
                    MsgBox("Error....Please Try Again Later.")
                End Try
            End If

            If System.IO.File.Exists(shortcutPath) = True Then
                Try
                    'Remove update
                    My.Computer.FileSystem.DeleteFile(shortcutPath)
                Catch ex As Exception
                    MsgBox("Error....Please Try Again Later.")
                End Try
            End If

            'Get total number of files in zip file
            Dim totalFiles As Integer = archive.Entries.Count
            Dim extractedFiles As Integer = 0

            ' Create the extraction directory if it doesn't exist
            Directory.CreateDirectory(extractPath)

            ' Resolve the extraction directory so every entry can be kept inside it
            Dim extractRoot As String = Path.GetFullPath(extractPath)
            If Not extractRoot.EndsWith(Path.DirectorySeparatorChar) Then
                extractRoot &= Path.DirectorySeparatorChar
            End If

            For Each entry As ZipArchiveEntry In archive.Entries
                ' Ensure the entry is a file, not a directory
                If Not String.IsNullOrEmpty(entry.Name) Then
                    ' Construct the full path for the extracted file
                    Dim fullPath As String = Path.GetFullPath(Path.Combine(extractRoot, entry.FullName))
                    If Not fullPath.StartsWith(extractRoot, StringComparison.OrdinalIgnoreCase) Then
                        Throw New IOException("Archive entry lies outside the install folder: " & entry.FullName)
                    End If

                    ' Extract the file
                    Directory.CreateDirectory(Path.GetDirectoryName(fullPath))
                    entry.ExtractToFile(fullPath, True)

                    'Adjust progress bar
                    extractedFiles += 1
                    ' Update the progress bar
                    Dim progressPercentage As Integer = CInt(extractedFiles / totalFiles * 100)
                    ProgressBar_Current.Value = progressPercentage

                End If
            Next


        End Using

        'Adjust status label
        status_overall_lbl.Text = "Status: Finalizing...."
        status_current_lbl.Text = "Status: Creating shortcut on desktop..."
        ProgressBar_Current.Value = 0
        ProgressBar_Overall.Value = 75

        'Start update process
        T_Step3.Start()

    End Sub

    Private Sub T_Step3_Tick(sender As Object, e As EventArgs) Handles T_Step3.Tick

        T_Step3.Stop()


        'Define the shortcut path and target path
        Dim shortcutPath As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Desktop), InstallName & ".lnk")
        Dim targetPath As String = InstallLocation & InstallName & ".exe"


        ' Set the Progress Bar's minimum and maximum values
        ProgressBar_Current.Minimum = 0
        ProgressBar_Current.Maximum = 100

        ' Reset the Progress Bar's value
        ProgressBar_Current.Value = 0

        For i As Integer = 0 To 100
            ' Update the Progress Bar's value
            ProgressBar_Current.Value = i

            ' Simulate work being done (e.g., creating a shortcut)
            Thread.Sleep(10)
        Next


        Try
            ' Create the shortcut
            CreateShortcut(shortcutPath, targetPath)
        Catch ex As Exception

        End Try

        'Adjust status label
        ProgressBar_Current.Value = 0
        ProgressBar_Overall.Value = 95
        status_overall_lbl.Text = "Status: Cleaning up......"
        status_current_lbl.Text = ""

        'Start update process
        T_Step4.Start()

    End Sub

    Private Sub CreateShortcut(ByVal shortcutPath As String, ByVal targetPath As String)
        ' Create a new WshShell object
        Dim shell As Object = CreateObject("WScript.Shell")
        ' Create a shortcut object
        Dim shortcut As Object = shell.CreateShortcut(shortcutPath)

        ' Set the target path and working directory
        shortcut.TargetPath = targetPath
        shortcut.WorkingDirectory = Path.GetDirectoryName(targetPath)

        ' Save the shortcut
        shortcut.Save()
    End Sub

    Private Sub T_Step4_Tick(sender As Object, e As EventArgs) Handles T_Step4.Tick
        T_Step4.Stop()

        If System.IO.Directory.Exists(DownloadLocation) Then
            ' Delete the directory
            Try
                System.IO.Directory.Delete(DownloadLocation, True)
            Catch ex As Exception

            End Try
        End If

        System.Threading.Thread.Sleep(1000)

        ' Set the Progress Bar's value
        ProgressBar_Overall.Value = 100

        'Adjust status label
        status_overall_lbl.Text = "Status: Done"
        status_current_lbl.Text = "Status: Starting " & ProgramName & "..."
        EndTimer.Start()
    End Sub

    Private Sub EndTimer_Tick(sender As Object, e As EventArgs) Handles EndTimer.Tick

        EndTimer.Stop()
        'Adjust status label
        ' Set the Progress Bar's value
        ProgressBar_Overall.Value = 100
        status_overall_lbl.Text = "Status: Done"

        status_current_lbl.Text = "Status: Starting " & ProgramName & "..."

        Dim targetPath As String = InstallLocation & InstallName & ".exe"

        ' Set the Progress Bar's minimum and maximum values
        ProgressBar_Current.Minimum = 0
        ProgressBar_Current.Maximum = 100

        ' Reset the Progress Bar's value
        ProgressBar_Current.Value = 0

        For i As Integer = 0 To 100
            ' Update the Progress Bar's value
            ProgressBar_Current.Value = i

            ' Simulate work being done
            Thread.Sleep(10)
        Next


        If AppLaunch = "0" Then
            Try
                ' Start the application

                Process.Start(targetPath)
            Catch ex As Exception
                MessageBox.Show("Error launching application: " & ex.Message)
            Finally
                Application.Exit()
            End Try
        ElseIf AppLaunch = "1" Then
            'should end the program
            MsgBox("Update has successfully installed. Updater will now close.", , ProgramName)
            Application.Exit()
        ElseIf AppLaunch = "2" Then

            Try
                ' Configure the process start info to run as administrator
                Dim processStartInfo As New ProcessStartInfo()
                processStartInfo.FileName = InstallLocation & InstallName & ".exe"
                processStartInfo.Verb = "runas" ' This verb specifies that the process should run with elevated privileges

                ' Start the process
                Process.Start(processStartInfo)
            Catch ex As System.ComponentModel.Win32Exception
                ' Handle cases where the process doesn't start (e.g., user cancels the UAC prompt)
                MessageBox.Show("The process requires elevated permissions to run. Access was denied or canceled.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Catch ex As Exception
                ' Handle any other errors
                MessageBox.Show("An error occurred: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                ' Close the updater
                Application.Exit()
            End Try
        End If


    End Sub

    Private Sub Cancel_btn_Click(sender As Object, e As EventArgs) Handles Cancel_btn.Click
        End
    End Sub
End Class
