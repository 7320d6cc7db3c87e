Imports System.ComponentModel
Imports System.Net

Public Class Updater

    ''' <summary>
    ''' Set True just before every deliberate exit, so the closing handler knows the run has
    ''' finished and skips the cancel prompt.
    ''' </summary>
    Dim ReadyToClose As Boolean = False
    ''' <summary>
    ''' The download URI comes from the UpdateLink app setting.
    ''' </summary>
    Dim link As String = ConfigurationManager.AppSettings("UpdateLink")
    ''' <summary>
    ''' Started just before the download and stopped when it completes. The speed label divides by
    ''' its elapsed time.
    ''' </summary>
    Dim speedtimer As Stopwatch = New Stopwatch()
    Dim InstallPath As String

    Private Sub Updater_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Control.CheckForIllegalCrossThreadCalls = False
        ' The whole command-line argument text, unsplit, is the install directory that gets
        ' replaced and then launched.
        InstallPath = Command()
        Downloader.RunWorkerAsync()
    End Sub


    Private Sub Updater_Closing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If Not ReadyToClose Then
            ' Yes removes the temp folder, ignoring any failure, and ends the process. No cancels
            ' the close, so the update keeps running.
            If MsgBox("Do you want to cancel the update(s)?", vbQuestion + vbYesNo, "Global Access") = vbYes Then
                Try
                    My.Computer.FileSystem.DeleteDirectory("C:\GA_temp", FileIO.DeleteDirectoryOption.DeleteAllContents)
                Catch ex As Exception
                End Try
                End
            Else
                e.Cancel = True
            End If
        Else
            End
        End If
    End Sub

    Private Sub Downloader_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles Downloader.DoWork

        Try
            Dim client As New WebClient()
            ' Both handlers pass through Invoke, so the progress and completion methods run on the
            ' form's thread, not the worker's.
            AddHandler client.DownloadProgressChanged, Sub(s, args) Invoke(New DownloadProgressChangedEventHandler(AddressOf client_ProgressChanged), s, args)
            AddHandler client.DownloadFileCompleted, Sub(s, args) Invoke(New AsyncCompletedEventHandler(AddressOf client_DownloadCompleted), s, args)

            My.Computer.FileSystem.CreateDirectory("C:\GA_temp")

            Try
                ' Removes any zip left from an earlier run. The failure when none exists is
                ' ignored.
                My.Computer.FileSystem.DeleteFile("C:\GA_temp\files.zip")
            Catch ex As Exception
            End Try

            speedtimer.Start()

            ' DownloadFileAsync returns at once, so this worker finishes immediately. The rest of
            ' the flow is driven by the two client events.
            client.DownloadFileAsync(New Uri(link), "C:\GA_temp\files.zip")
        Catch ex As Exception
            MsgBox("Could not download the update(s)!", MsgBoxStyle.Critical, "Global Access")
            ReadyToClose = True
            End
        End Try

    End Sub


    Private Sub client_ProgressChanged(ByVal sender As Object, ByVal e As DownloadProgressChangedEventArgs)
        Dim bytesIn As Double = e.BytesReceived
        Dim totalBytes As Double = e.TotalBytesToReceive
        ' The guard gives 0 when the total is unknown or zero. For example, 5,120,000 of
        ' 10,240,000 bytes gives 50.
        Dim percentage As Double = If(totalBytes > 0, bytesIn / totalBytes * 100, 0)
        ' Megabytes here are bytes / 1024 / 1000, so 5,120,000 bytes shows as 5 MB.
        LabelSize.Text = "Downloaded: " & Math.Round((bytesIn / 1024) / 1000, 2).ToString() & " MB out of " & Math.Round((totalBytes / 1024) / 1000, 2).ToString() & " MB"
        ProgressBarSystem.Value = CInt(Math.Truncate(percentage))
        LabelPourcentage.Text = CInt(Math.Truncate(percentage)) & "%"
        ' This is the average since the timer started, not the current rate. For example, 5 MB
        ' after 2.5 s shows 2 MB/s.
        LabelSpeed.Text = "Speed: " & Math.Round(((bytesIn / 1024) / 1000) / speedtimer.Elapsed.TotalSeconds, 2).ToString() & " MB/s"
    End Sub

    Private Sub client_DownloadCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
        speedtimer.Stop()
        ' On an error or a cancellation the process ends here, so extraction never starts.
        If e.Error IsNot Nothing OrElse e.Cancelled Then
            MsgBox("Could not download the update(s)!", MsgBoxStyle.Critical, "Global Access")
            ReadyToClose = True
            End
        End If
        LabelSize.Text = "Installing..."
        Extractor.RunWorkerAsync()
    End Sub

    Private Sub Extractor_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles Extractor.DoWork

        Try
            ' Clears the extraction folder so old files can't count toward the item-count check
            ' below.
            My.Computer.FileSystem.DeleteDirectory("C:\GA_temp\files", FileIO.DeleteDirectoryOption.DeleteAllContents)
        Catch ex As Exception
        End Try
        Try
            My.Computer.FileSystem.CreateDirectory("C:\GA_temp\files")
        Catch ex As Exception
        End Try

        Try
            Dim Sh As Shell32.Shell = New Shell32.Shell
            Dim Destination As Shell32.Folder = Sh.NameSpace("C:\GA_temp\files")
            Dim Archive As Shell32.Folder = Sh.NameSpace("C:\GA_temp\files.zip")
            Destination.CopyHere(Archive.Items, 4)
            ' Polls every 100 ms until the destination holds as many top-level items as the
            ' archive.
            Do While Destination.Items.Count < Archive.Items.Count
                Threading.Thread.Sleep(100)
            Loop
            Try
                ' Empties the install directory first, so files dropped from the update don't
                ' linger.
                My.Computer.FileSystem.DeleteDirectory(InstallPath, FileIO.DeleteDirectoryOption.DeleteAllContents)
            Catch ex As Exception
            End Try
            My.Computer.FileSystem.CopyDirectory("C:\GA_temp\files", InstallPath, True)
        Catch ex As Exception
            ' Any failure in extraction or copying shows its message and ends the process, so the
            ' completion handler never launches the app.
            MsgBox(ex.Message, MsgBoxStyle.Critical)
            ReadyToClose = True
            End
        End Try

    End Sub

    Private Sub Extractor_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles Extractor.RunWorkerCompleted
        LabelSize.Text = "Starting..."

        Try
            ' Launches the freshly copied executable from the install directory, then exits.
            Process.Start(IO.Path.Combine(InstallPath, "Global Access.exe"))
            ReadyToClose = True
            End
        Catch ex As Exception
            MsgBox("Could not start Global Access!", MsgBoxStyle.Critical, "Global Access")
            ReadyToClose = True
            End
        End Try
    End Sub

    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        ' Close raises FormClosing, so the cancel button goes through the same confirmation
        ' prompt.
        Me.Close()
    End Sub

End Class
