Imports System.Net
Imports System.IO
Imports System.Threading
Imports System.Reflection

Public Class Program
    <STAThread()>
    Public Shared Sub Main()
        ' Both handlers write the exception message and stack trace to the Windows event log; the
        ' first covers Windows Forms UI-thread exceptions, the second any other unhandled
        ' exception in the domain.
        AddHandler Application.ThreadException, AddressOf Application_ThreadException
        AddHandler Thread.GetDomain.UnhandledException, AddressOf Application_UnhandledException

        Dim request As WebRequest
        Dim response As WebResponse = Nothing
        Dim reader As StreamReader = Nothing
        Dim contentString As String
        Dim contents() As String
        Dim stream As Stream
        ' Exits silently when another copy of the same executable is already running in this
        ' session.
        If checkInstance() IsNot Nothing Then Return
        Try
            request = System.Net.WebRequest.Create(Constant.WEBAPI_DOWNLOAD)
            ' Sends the current user's Windows credentials with the query.
            request.Credentials = CredentialCache.DefaultCredentials
            response = request.GetResponse()
            stream = response.GetResponseStream()
            reader = New StreamReader(stream)
            contentString = reader.ReadToEnd()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Return
        Finally
            ' Closing the reader also closes the response stream; the response is closed whether
            ' or not the read succeeded.
            If reader IsNot Nothing Then reader.Close()
            If response IsNot Nothing Then response.Close()
        End Try
        If String.IsNullOrEmpty(contentString) Then
            MessageBox.Show("No download file.")
            Return
        End If
        ' The reply is expected as a package location and a version separated by a pipe, possibly
        ' wrapped in quotes; for example "pkg/Setup.zip|2.1" becomes {"pkg/Setup.zip", "2.1"}, and
        ' any reply not giving exactly two parts is rejected.
        contentString = contentString.Replace("""", "")
        contents = contentString.Split("|"c)
        If contents.Length <> 2 Then
            MessageBox.Show("No download file." & vbCrLf & contentString)
            Return
        End If
        ' Setting Package also derives the local executable name that WebData.DownloadPackage
        ' saves to.
        WebData.Package = contents(0)
        Dim dlgDownload As New dlgDownload()
        dlgDownload.Version = contents(1)
        Dim res As DialogResult = dlgDownload.ShowDialog
        Select Case res
            ' DownloadPath is assigned only by WebData.DownloadPackage once the file is saved; the
            ' downloaded program is started and this process ends.
            Case Windows.Forms.DialogResult.OK
                Try
                    Process.Start(WebData.DownloadPath)
                    System.Environment.Exit(0)
                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                End Try
            ' Retry is treated as a failed download.
            Case Windows.Forms.DialogResult.Retry
                Dim dlgOK As New dlgOK()
                dlgOK.Msg = "Download failed."
                dlgOK.ShowDialog()
        End Select
    End Sub

    Public Shared Function checkInstance() As Process
        Dim processes() As Process
        Dim currentProcess As Process = Process.GetCurrentProcess()
        Dim currentInstance As Process
        processes = Process.GetProcessesByName(currentProcess.ProcessName)
        For Each currentInstance In processes
            ' Matches another process with the same name in the same session whose executable path
            ' equals this assembly's; AndAlso keeps MainModule from being read for processes
            ' already excluded.
            If currentInstance.SessionId = currentProcess.SessionId AndAlso currentInstance.Id <> currentProcess.Id AndAlso Assembly.GetExecutingAssembly.Location = currentInstance.MainModule.FileName Then
                Return currentInstance
            End If
        Next
        Return Nothing
    End Function

    Public Shared Sub Application_ThreadException(ByVal sender As Object, ByVal e As ThreadExceptionEventArgs)
        Dim source As String = Process.GetCurrentProcess().ProcessName
        ' The event source is named after the process and registered on first use, which can
        ' require administrative rights.
        If Not EventLog.SourceExists(source) Then
            EventLog.CreateEventSource(source, "")
        End If
        EventLog.WriteEntry(source, e.Exception.Message + vbCrLf + e.Exception.StackTrace, EventLogEntryType.Error)
    End Sub

    Public Shared Sub Application_UnhandledException(ByVal sender As Object, ByVal e As UnhandledExceptionEventArgs)
        Dim source As String = Process.GetCurrentProcess().ProcessName
        If Not EventLog.SourceExists(source) Then
            EventLog.CreateEventSource(source, "")
        End If
        Dim ex As Exception = CType(e.ExceptionObject, Exception)
        EventLog.WriteEntry(source, ex.Message + vbCrLf + ex.StackTrace, EventLogEntryType.Error)
    End Sub

End Class
