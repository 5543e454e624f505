' Btn_Download starts an asynchronous WebClient download, and the downloader's events then report
' progress and completion on the form. targetPath is set when the download starts and is read when
' it completes. Btn_Cancel cancels a download that is still running, then closes the form.
Imports System.Net

''' <summary>
''' Downloads the update file named in txtFileName to the user's TemporaryFiles folder and
''' reports where it was saved. Shown modeless by ThisAddIn when an update is offered.
''' </summary>
Public Class mainForm
    Private WithEvents downloader As WebClient
    Private targetPath As String

    Private Sub Btn_Download_Click(sender As Object, e As EventArgs) Handles Btn_Download.Click
        ' An empty box does nothing, and text that is not an absolute URI makes New Uri throw,
        ' which the Catch reports.
        If txtFileName.Text = "" Then Exit Sub
        Dim folder As String = "C:\ProgramData\PRISAREX\T_CAAT\" & Environment.UserName & "\TemporaryFiles"
        Try
            IO.Directory.CreateDirectory(folder)
            targetPath = IO.Path.Combine(folder, IO.Path.GetFileName(New Uri(txtFileName.Text).LocalPath))
            downloader = New WebClient
            ' The button stays disabled until DownloadFileCompleted re-enables it, so a second
            ' download cannot start while the first is running.
            Btn_Download.Enabled = False
            downloader.DownloadFileAsync(New Uri(txtFileName.Text), targetPath)
        Catch ex As Exception
            Btn_Download.Enabled = True
            MessageBox.Show("Download failed: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Sub downloader_DownloadProgressChanged(sender As Object, e As DownloadProgressChangedEventArgs) Handles downloader.DownloadProgressChanged
        ' ProgressPercentage runs from 0 to 100.
        ProgressBar1.Value = e.ProgressPercentage
    End Sub

    Private Sub downloader_DownloadFileCompleted(sender As Object, e As ComponentModel.AsyncCompletedEventArgs) Handles downloader.DownloadFileCompleted
        Btn_Download.Enabled = True
        ' A download cancelled from Btn_Cancel ends here without a message, because that handler
        ' is already closing the form.
        If e.Cancelled Then Exit Sub
        If e.Error IsNot Nothing Then
            MessageBox.Show("Download failed: " & e.Error.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Else
            MessageBox.Show("The update is saved as " & targetPath, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.Close()
        End If
    End Sub

    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        ' IsBusy keeps CancelAsync from being called when no download was started or the download
        ' has already finished.
        If downloader IsNot Nothing AndAlso downloader.IsBusy Then downloader.CancelAsync()
        Me.Close()
    End Sub
End Class
