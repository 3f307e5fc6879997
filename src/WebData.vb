Imports System.Net
Imports System.IO
Imports System.ComponentModel


''' <summary>
''' Receives the shared ByteArgs instance each time download progress changes.
''' </summary>
Public Delegate Sub BytesDownloadedEventHandler(ByVal e As ByteArgs)
Public Class WebData
#Region "Private and Public Fields"

    ''' <summary>
    ''' Raised with the same ByteArgs object at the start, after each chunk and at completion, so
    ''' handlers see one object change.
    ''' </summary>
    Public Shared Event BytesDownloaded As BytesDownloadedEventHandler

    Private Shared _Package As String
    Public Shared Property Package() As String
        Get
            Return _Package
        End Get
        Set(ByVal value As String)
            _Package = value
            ' Takes the text after the last slash and turns a .zip ending into .exe; for example
            ' a/b/Setup.zip gives Setup.exe, and with no slash the whole string is used because
            ' LastIndexOf returns -1.
            Dim i As Integer = _Package.LastIndexOf("/")
            _ExeFile = _Package.Substring(i + 1)
            If _ExeFile.EndsWith(".zip", StringComparison.OrdinalIgnoreCase) Then
                _ExeFile = _ExeFile.Substring(0, _ExeFile.Length - 4) & ".exe"
            End If
        End Set
    End Property

    Private Shared _ExeFile As String
    Public Shared DownloadPath As String

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Reads Package fully into memory while reporting progress through the event and the optional
    ''' worker, then writes it beside the application under the derived name; returns False on
    ''' cancellation or on any exception.
    ''' </summary>
    Public Shared Function DownloadPackage(Optional ByVal worker As BackgroundWorker = Nothing) As Boolean
        Dim response As WebResponse = Nothing
        Dim fs As FileStream = Nothing
        Try
            Dim args As New ByteArgs
            Dim packagebytes() As Byte
            Dim downBuffer() As Byte = New Byte(1024) {}
            Dim stream As Stream
            Dim fileLength As Integer
            Dim read As Integer
            Dim request As WebRequest = WebRequest.Create(_Package)
            response = request.GetResponse()
            stream = response.GetResponseStream()
            ' ContentLength is -1 when the server sends no length, so Total can be -1.
            fileLength = response.ContentLength
            args.Downloaded = 0
            args.Total = fileLength
            RaiseEvent BytesDownloaded(args)
            If Not IsNothing(worker) Then worker.ReportProgress(0, args)
            Dim ms As MemoryStream = New MemoryStream()
            While (True)
                If Not IsNothing(worker) AndAlso worker.CancellationPending Then Return False
                read = stream.Read(downBuffer, 0, downBuffer.Length)
                ' A zero-byte read marks the end of the stream; Downloaded is set to the reported
                ' length so the last report shows completion.
                If read = 0 Then
                    args.Downloaded = fileLength
                    RaiseEvent BytesDownloaded(args)
                    If Not IsNothing(worker) Then worker.ReportProgress(100, args)
                    Exit While
                End If
                ms.Write(downBuffer, 0, read)
                args.Downloaded += read
                RaiseEvent BytesDownloaded(args)
                ' The percentage is Downloaded divided by Total, times 100, or 0 when Total is
                ' unknown; for example 512 of 2048 bytes reports 25.
                If Not IsNothing(worker) Then worker.ReportProgress(If(args.Total > 0, args.Downloaded / args.Total * 100, 0), args)
            End While
            packagebytes = ms.ToArray()
            stream.Close()
            ms.Close()

            DownloadPath = Application.StartupPath & "\" & _ExeFile
            fs = New FileStream(DownloadPath, FileMode.Create)
            fs.Write(packagebytes, 0, packagebytes.Length)
            fs.Close()
            Return True
        Catch ex As Exception
            Return False
        Finally
            If Not IsNothing(fs) Then fs.Close()
            If Not IsNothing(response) Then response.Close()
        End Try
    End Function

#End Region

End Class
