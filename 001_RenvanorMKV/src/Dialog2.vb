''' <summary>
''' Downloads a newer build from Web_update.Downuri with one shared WebClient. It either saves the
''' build to the temp folder and then runs it, or saves a dated copy to a chosen folder. Each start
''' button first detaches all event handlers and then attaches the progress handler plus exactly one
''' completion handler. This keeps the two completion behaviours from both firing and avoids
''' duplicate subscriptions on repeated clicks. Closing the form cancels any download still running.
''' </summary>
Public Class Dialog2
   ''' <summary>
   ''' One client is shared by both download paths and by FormClosed, which relies on IsBusy to know
   ''' whether to cancel.
   ''' </summary>
   Dim Client As New System.Net.WebClient
   Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
      Try
         ProgressBar1.Visible = True
         Me.Cursor = Cursors.WaitCursor
         ' Starting a second download while one is running makes WebClient throw, which lands in
         ' the Catch below.
         Client.DownloadFileAsync(New Uri(Web_update.Downuri), My.Computer.FileSystem.SpecialDirectories.Temp.ToString() + "\renvanor.MKV.exe")
         RemoveHandler Client.DownloadProgressChanged, AddressOf OnDownloadProgressChanged
         RemoveHandler Client.DownloadFileCompleted, AddressOf OnFileDownloadCompleted
         RemoveHandler Client.DownloadFileCompleted, AddressOf OnFileDownloadNoExecCompleted
         AddHandler Client.DownloadProgressChanged, AddressOf OnDownloadProgressChanged
         AddHandler Client.DownloadFileCompleted, AddressOf OnFileDownloadCompleted
      Catch ex As Exception
         wtrace(ex)
         MessageBox.Show("Téléchargement impossible", "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
      End Try
   End Sub

   Private Sub OnDownloadProgressChanged(ByVal sender As Object, ByVal e As System.Net.DownloadProgressChangedEventArgs)
      Dim receivedBytes As Long = e.BytesReceived
      Dim totalBytes As Long = e.TotalBytesToReceive
      Dim pctComplete As Integer = e.ProgressPercentage
      ' ProgressPercentage runs from 0 to 100, matching a progress bar left at its default range.
      ProgressBar1.Value = pctComplete
   End Sub

   Private Sub OnFileDownloadCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
      ProgressBar1.Visible = False
      Me.Cursor = Cursors.Default
      If e.Cancelled Then
         Me.Close()
      Else
         If e.Error IsNot Nothing Then
            MessageBox.Show("Téléchargement impossible", "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
         Else
            ' Runs the file just saved, then exits so the running copy no longer holds the
            ' application open.
            Process.Start(My.Computer.FileSystem.SpecialDirectories.Temp.ToString() + "\renvanor.MKV.exe")
            Application.Exit()
         End If
      End If
   End Sub

   Private Sub OnFileDownloadNoExecCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
      ProgressBar1.Visible = False
      Me.Cursor = Cursors.Default
      If e.Cancelled Then
         Me.Close()
      Else
         If e.Error IsNot Nothing Then
            MessageBox.Show("Téléchargement impossible", "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)

         End If
      End If
      ' Reached on every outcome, so this path always closes the dialog once the download ends.
      Me.Close()
   End Sub
   Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
      DialogResult = Windows.Forms.DialogResult.Cancel
      Me.Close()
   End Sub

   Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
      Dim test As DialogResult = FolderBrowserDialog1.ShowDialog
      If test = Windows.Forms.DialogResult.OK Then
         Try
            ProgressBar1.Visible = True
            Me.Cursor = Cursors.WaitCursor
            ' Slashes in the short date are replaced with dots because they are not allowed in
            ' file names, so a date such as 1/2/2020 becomes 1.2.2020 in the saved name.
            Client.DownloadFileAsync(New Uri(Web_update.Downuri), FolderBrowserDialog1.SelectedPath.ToString() + "\Renvanor.MKV_(" + DateTime.Today.ToShortDateString().ToString().Replace("/", ".") + ").exe")
            RemoveHandler Client.DownloadProgressChanged, AddressOf OnDownloadProgressChanged
            RemoveHandler Client.DownloadFileCompleted, AddressOf OnFileDownloadCompleted
            RemoveHandler Client.DownloadFileCompleted, AddressOf OnFileDownloadNoExecCompleted
            AddHandler Client.DownloadProgressChanged, AddressOf OnDownloadProgressChanged
            ' This path attaches the completion handler that only saves the file and never starts
            ' it.
            AddHandler Client.DownloadFileCompleted, AddressOf OnFileDownloadNoExecCompleted
         Catch ex As Exception
            wtrace(ex)
            MessageBox.Show("Téléchargement impossible", "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
         End Try
      End If
   End Sub

   Private Sub Dialog2_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
      If Client.IsBusy Then
         ' Cancelling raises DownloadFileCompleted with Cancelled set, which the active handler
         ' treats as a request to close.
         Client.CancelAsync()
      End If
   End Sub
End Class
