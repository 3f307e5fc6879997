' Stand-in for the download web API at Constant.WEBAPI_DOWNLOAD, which can't be had here.
' Usage: DownloadServer.exe [package file] [version]; listens on the loopback address, port 60060.
' GET /api/download answers the JSON string "<package url>|<version>" (an empty body when started with no package);
' a GET of that url answers the package's bytes; anything else, a missing package too, is a 404.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

Module DownloadServer
    Sub Main(args As String())
        Dim package As String = If(args.Length > 0, args(0), Nothing)
        Dim version As String = If(args.Length > 1, args(1), "")
        Dim listener As New TcpListener(IPAddress.Loopback, 60060)
        listener.Start()
        Do
            Using client As TcpClient = listener.AcceptTcpClient()
                Try
                    Serve(client.GetStream(), package, version)
                Catch ex As Exception
                    Console.Error.WriteLine(ex.Message)
                End Try
            End Using
        Loop
    End Sub

    Private Sub Serve(stream As NetworkStream, package As String, version As String)
        Dim reader As New StreamReader(stream, Encoding.ASCII)
        Dim target As String = reader.ReadLine().Split(" "c)(1)
        Dim host As String = ""
        Dim line As String = reader.ReadLine()
        Do While line <> ""
            If line.StartsWith("Host:", StringComparison.OrdinalIgnoreCase) Then host = line.Substring(5).Trim()
            line = reader.ReadLine()
        Loop
        Dim status As String = "200 OK"
        Dim body As Byte() = {}
        If target = "/api/download" Then
            If package IsNot Nothing Then body = Encoding.UTF8.GetBytes("""http://" & host & "/" & Path.GetFileName(package) & "|" & version & """")
        ElseIf package IsNot Nothing AndAlso target = "/" & Path.GetFileName(package) AndAlso File.Exists(package) Then
            body = File.ReadAllBytes(package)
        Else
            status = "404 Not Found"
        End If
        Dim head As Byte() = Encoding.ASCII.GetBytes("HTTP/1.1 " & status & vbCrLf & "Content-Length: " & body.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
        stream.Write(head, 0, head.Length)
        stream.Write(body, 0, body.Length)
    End Sub
End Module
