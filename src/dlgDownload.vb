''' <summary>
''' Shows download progress for a package while WebData.DownloadPackage runs on BackgroundWorker1,
''' which starts once the form is shown. The worker is handed to the download, and ProgressChanged
''' expects a ByteArgs user state. Cancel only requests a stop. Completion maps cancellation to
''' Cancel, a True result to OK and anything else to Retry, then closes. Set Version before loading,
''' since it fills the label's format placeholder.
''' </summary>
Public Class dlgDownload

    Public Version As String
    Private Const MEGA = 1024 * 1024

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' Only requests a stop; the dialog closes later in RunWorkerCompleted.
        BackgroundWorker1.CancelAsync()
    End Sub

    Private Sub BackgroundWorker1_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged
        Dim arg As ByteArgs = e.UserState

        ' Byte counts are shown in megabytes to one decimal, e.g. 1572864 of 10485760 bytes reads
        ' 1.5M/10.0M.
        lblPercent.Text = (arg.Downloaded / MEGA).ToString("0.0") + "M/" + (arg.Total / MEGA).ToString("0.0") + "M"
        Me.ProgressBar1.Value = e.ProgressPercentage
    End Sub

    Private Sub BackgroundWorker1_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        ' Cancelled is checked first, because reading Result of a cancelled run throws.
        If e.Cancelled = True Then
            DialogResult = Windows.Forms.DialogResult.Cancel
        ElseIf e.Result = True Then
            DialogResult = Windows.Forms.DialogResult.OK
        Else
            DialogResult = Windows.Forms.DialogResult.Retry
        End If
        Close()
    End Sub

    Private Sub dlgDownload_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        lblUpgrade.Text = String.Format(lblUpgrade.Text, Version)
    End Sub

    Private Sub dlgDownload_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Me.BackgroundWorker1.RunWorkerAsync()
    End Sub

    Private Sub BackgroundWorker1_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        e.Result = WebData.DownloadPackage(Me.BackgroundWorker1)
        ' A pending cancel marks the run cancelled even if the download returned.
        e.Cancel = Me.BackgroundWorker1.CancellationPending
    End Sub

End Class
