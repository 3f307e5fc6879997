Imports System.IO
Imports System.Net
Imports System.Reflection
Imports System.Threading
Imports ValdeZa
Imports Xunit

' The jobs run against the stub download server on port 60060, so they run one at a time in this one class.
Public Class JobTests
    ''' <summary>
    ''' The test assembly's base folder, where DownloadServer.exe, Installer.exe and ValdeZa.exe are
    ''' looked up.
    ''' </summary>
    Private Shared ReadOnly Here As String = AppDomain.CurrentDomain.BaseDirectory
    ''' <summary>
    ''' The server binds only the loopback address, so requests through this host name reach it only
    ''' if the name resolves to loopback.
    ''' </summary>
    Private Const Site As String = "http://www.downloads.example:60060/"

    ' Starts the stub download server with these arguments, runs the job against it, then stops it.
    Private Shared Sub WithServer(job As Action, ParamArray args() As String)
        ' The arguments are joined with single spaces and not quoted, so a package path given here
        ' must hold no spaces or the server sees it as two arguments.
        Dim server As Process = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(Here, "DownloadServer.exe") & """ " & String.Join(" ", args)) With {.UseShellExecute = False})
        Try
            ' The server listens only some time after the process starts, so this polls up to 100
            ' times, 100 ms apart (about 10 s); if it never answers, the loop just ends and the
            ' job runs anyway.
            For i As Integer = 1 To 100
                Try
                    Using client As New WebClient()
                        ' Only a WebException counts as not ready; any answer that downloads
                        ' without one ends the wait.
                        client.DownloadString(Constant.WEBAPI_DOWNLOAD)
                    End Using
                    Exit For
                Catch ex As WebException
                    Thread.Sleep(100)
                End Try
            Next
            job()
        Finally
            ' Killing in Finally frees port 60060 even when an assertion in the job throws, and
            ' waiting for the exit keeps the next WithServer from starting a second server while
            ' this one still holds the port.
            server.Kill()
            server.WaitForExit()
        End Try
    End Sub

    ''' <summary>
    ''' Seeding Random with size gives the same bytes on every run for a given size; size 0 declares
    ''' bytes(-1), an empty array, so the file is empty.
    ''' </summary>
    Private Shared Function Package(name As String, size As Integer) As String
        Dim file As String = Path.Combine(Path.GetTempPath(), name)
        Dim bytes(size - 1) As Byte
        Call New Random(size).NextBytes(bytes)
        IO.File.WriteAllBytes(file, bytes)
        Return file
    End Function

    ' What a dialog says: the texts of its controls, and the message that a message box paints itself.
    Private Shared Function Said(form As Form) As String
        Dim texts As New List(Of String)
        Dim walk As Action(Of Control) =
            Sub(c)
                texts.Add(c.Text)
                For Each child As Control In c.Controls
                    walk(child)
                Next
            End Sub
        walk(form)
        ' Dialogs from other assemblies, such as a message box, also have their private string
        ' fields added, because such a dialog paints its message instead of holding it in a
        ' control.
        If form.GetType().Assembly IsNot GetType(Program).Assembly Then
            For Each field As FieldInfo In form.GetType().GetFields(BindingFlags.NonPublic Or BindingFlags.Instance)
                If field.FieldType Is GetType(String) Then texts.Add(field.GetValue(form))
            Next
        End If
        ' Entries are joined with LF, so a message holding CRLF stays whole, which the CRLF check
        ' in RefusedAnswersShowTheirMessageAndDownloadNothing relies on.
        Return String.Join(vbLf, texts)
    End Function

    ' Runs Program.Main on this thread as the program does; every dialog but the download dialog is read, then closed.
    Private Shared Function RunMain() As List(Of String)
        Dim seen As New List(Of String)
        ' Work posted through SynchronizationContext.Current then runs on this thread's message
        ' loop.
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        ' A Windows Forms timer ticks on this thread's message loop, so it keeps firing while
        ' Program.Main sits in a modal dialog's loop.
        Using timer As New Windows.Forms.Timer With {.Interval = 50}
            AddHandler timer.Tick,
                Sub()
                    ' Copied to a list first, because closing a form removes it from OpenForms
                    ' during the enumeration.
                    For Each form As Form In Application.OpenForms.Cast(Of Form)().ToList()
                        If TypeOf form Is dlgDownload Then Continue For
                        seen.Add(Said(form))
                        form.Close()
                    Next
                End Sub
            timer.Start()
            ' Once Main returns, seen holds one entry per closed dialog, in the order they were
            ' closed.
            Program.Main()
        End Using
        Return seen
    End Function

    <Fact>
    Public Sub UpdateDownloadsThePackageBesideTheProgramAndStartsIt()
        ' The installer executable is served under a .zip name; the test expects the program to
        ' save it beside itself as ValdeZaSetup.exe and to run it, which the printed line proves.
        Dim served As String = Path.Combine(Path.GetTempPath(), "ValdeZaSetup.zip")
        IO.File.Copy(Path.Combine(Here, "Installer.exe"), served, True)
        Dim saved As String = Path.Combine(Here, "ValdeZaSetup.exe")
        ' Deleting first keeps a file from an earlier run from satisfying the final byte
        ' comparison.
        IO.File.Delete(saved)
        WithServer(Sub()
                       Dim start As New ProcessStartInfo("mono", """" & Path.Combine(Here, "ValdeZa.exe") & """") With {.UseShellExecute = False, .RedirectStandardOutput = True}
                       ' MONO_IOMAP=all makes Mono resolve paths case-insensitively and accept
                       ' backslashes.
                       start.EnvironmentVariables("MONO_IOMAP") = "all"
                       Using program As Process = Process.Start(start)
                           ' Reading the output to its end before WaitForExit keeps a full pipe
                           ' from blocking the child.
                           Dim output As String = program.StandardOutput.ReadToEnd()
                           Assert.True(program.WaitForExit(60000))
                           Assert.Equal(0, program.ExitCode)
                           Assert.Contains("Installer stand-in ran", output)
                       End Using
                       Assert.Equal(IO.File.ReadAllBytes(served), IO.File.ReadAllBytes(saved))
                   End Sub, served, "2.0")
    End Sub

    <Fact>
    Public Sub RefusedAnswersShowTheirMessageAndDownloadNothing()
        ' With no server the program shows one dialog without this text; with a server started
        ' without a package the API body is empty; with odd.zip and version "1|2" the answer holds
        ' an extra bar and is shown raw after CRLF, its host taken from the Host header the
        ' program sent.
        Assert.DoesNotContain("No download file.", Assert.Single(RunMain()))
        WithServer(Sub() Assert.Contains("No download file.", Assert.Single(RunMain())))
        WithServer(Sub()
                       Dim seen As List(Of String) = RunMain()
                       Assert.Contains("No download file." & vbCrLf & "http://www.downloads.example:60060/odd.zip|1|2", Assert.Single(seen))
                   End Sub, Package("odd.zip", 10), "1|2")
    End Sub

    <Fact>
    Public Sub DownloadDialogShowsProgressAndKeepsANameWithoutZip()
        ' 1572864 bytes is 1.5 × 1048576, expected on screen as "1.5M/1.5M"; a name ending in .msi
        ' is expected to be saved unchanged.
        Dim served As String = Package("ValdeZaSetup.msi", 1572864)
        Dim saved As String = Path.Combine(Application.StartupPath, "ValdeZaSetup.msi")
        Dim counts As New List(Of ByteArgs)
        ' Downloaded and Total of each event are kept in a new ByteArgs for the checks made after
        ' the dialog closes.
        Dim count As BytesDownloadedEventHandler = Sub(e) counts.Add(New ByteArgs With {.Downloaded = e.Downloaded, .Total = e.Total})
        AddHandler WebData.BytesDownloaded, count
        Try
            WithServer(Sub()
                           SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
                           WebData.Package = Site & "ValdeZaSetup.msi"
                           Using dialog As New dlgDownload With {.Version = "2.0"}
                               Assert.Equal(DialogResult.OK, dialog.ShowDialog())
                               Assert.Contains("2.0", Said(dialog))
                               Assert.Contains("1.5M/1.5M", Said(dialog))
                           End Using
                       End Sub, served, "2.0")
            Assert.Equal(IO.File.ReadAllBytes(served), IO.File.ReadAllBytes(saved))
            ' The first event reports 0 and the last the full size, while every event reports the
            ' same total.
            Assert.Equal(0, counts.First().Downloaded)
            Assert.Equal(1572864, counts.Last().Downloaded)
            Assert.All(counts, Sub(e) Assert.Equal(1572864, e.Total))
        Finally
            ' The handler is on a Shared event, so it is removed in Finally, where it cannot fire
            ' in later tests.
            RemoveHandler WebData.BytesDownloaded, count
            IO.File.Delete(saved)
        End Try
    End Sub

    <Fact>
    Public Sub FailedDownloadShowsDownloadFailed()
        ' gone.zip is never written, so the API still hands out its url but the request for the
        ' file itself gets a 404.
        WithServer(Sub() Assert.Contains("Download failed.", Assert.Single(RunMain())), Path.Combine(Path.GetTempPath(), "gone.zip"), "2.0")
    End Sub

    <Fact>
    Public Sub CancelStopsTheDownloadSavingAndStartingNothing()
        ' cancel.zip is served, but the file expected beside the program is cancel.exe, the same
        ' .zip-to-.exe naming as in the first test.
        Dim saved As String = Path.Combine(Application.StartupPath, "cancel.exe")
        IO.File.Delete(saved)
        Dim shown As String = Nothing
        Dim press As BytesDownloadedEventHandler =
            Sub(e)
                ' Once shown is set, later progress events return at once, so only the first one
                ' presses Cancel.
                If shown IsNot Nothing Then Return
                Dim dialog As dlgDownload = Application.OpenForms.OfType(Of dlgDownload)().Single()
                ' Invoke runs the read and the click on the thread that owns the dialog.
                dialog.Invoke(Sub()
                                  shown = Said(dialog)
                                  dialog.CancelButton.PerformClick()
                              End Sub)
            End Sub
        AddHandler WebData.BytesDownloaded, press
        Try
            ' RunMain skips the download dialog, so an empty list means no other dialog appeared
            ' after the cancel.
            WithServer(Sub() Assert.Empty(RunMain()), Package("cancel.zip", 100000), "2.0")
            Assert.Contains("2.0", shown)
            Assert.False(IO.File.Exists(saved))
        Finally
            RemoveHandler WebData.BytesDownloaded, press
            IO.File.Delete(saved)
        End Try
    End Sub

    <Fact>
    Public Sub MessageDialogShowsItsMessageOrKeepsTheDesignerText()
        Dim shown As Func(Of String, String) =
            Function(message)
                Dim dialog As New dlgOK()
                Dim text As String = Nothing
                AddHandler dialog.Shown, Sub()
                                             text = Said(dialog)
                                             dialog.Close()
                                         End Sub
                dialog.Show(message)
                Return text
            End Function
        Dim designed As String = Said(New dlgOK())
        Assert.Contains("Saved.", shown("Saved."))
        ' An empty message leaves the designer's text, so the captured text equals that of a fresh
        ' dialog.
        Assert.Equal(designed, shown(""))
    End Sub

    <Fact>
    Public Sub ErrorsAreWrittenToTheEventLogUnderTheProcessName()
        Dim store As String = Path.Combine(Path.GetTempPath(), "ValdeZaEventLog")
        If Directory.Exists(store) Then Directory.Delete(store, True)
        ' The "local:" form makes Mono's EventLog write entries as files under this folder; the
        ' variable is cleared in Finally so later tests use the default log.
        Environment.SetEnvironmentVariable("MONO_EVENTLOG_TYPE", "local:" & store)
        Try
            Program.Application_UnhandledException(Nothing, New UnhandledExceptionEventArgs(New InvalidOperationException("unhandled fault"), False))
            Program.Application_ThreadException(Nothing, New ThreadExceptionEventArgs(New InvalidOperationException("thread fault")))
        Finally
            Environment.SetEnvironmentVariable("MONO_EVENTLOG_TYPE", Nothing)
        End Try
        Dim entries As String = String.Join(vbLf, Directory.GetFiles(Path.Combine(store, "Application"), "*", SearchOption.AllDirectories).Select(AddressOf IO.File.ReadAllText))
        Assert.Contains("unhandled fault", entries)
        Assert.Contains("thread fault", entries)
        ' The entry source is expected to be the name of the running process, here the test
        ' runner's.
        Assert.Contains("Source: " & Process.GetCurrentProcess().ProcessName, entries)
    End Sub
End Class
