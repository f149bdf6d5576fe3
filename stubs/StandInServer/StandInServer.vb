' Stand-in for the maker's hosts (the update site), which can't be reached from here: an HTTP server
' on 127.0.0.1 that the programs reach as their HTTP proxy. Whatever host a request names, its path is
' answered from the folder given on the command line.
' Usage: mono StandInServer.exe <site folder> [port, default 8080]
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Public Module StandInServer
    Sub Main(args As String())
        Dim port As Integer = If(args.Length > 1, CInt(args(1)), 8080)
        Start(args(0), port)
        Console.WriteLine("Serving " & Path.GetFullPath(args(0)) & " on 127.0.0.1:" & port)
        Thread.Sleep(Timeout.Infinite)
    End Sub

    Public Function Start(root As String, port As Integer) As TcpListener
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Dim acceptor As New Thread(
            Sub()
                Try
                    While True
                        Dim client As TcpClient = listener.AcceptTcpClient()
                        ThreadPool.QueueUserWorkItem(Sub(state) Serve(client, root))
                    End While
                Catch ex As SocketException
                    ' the listener was stopped
                End Try
            End Sub)
        acceptor.IsBackground = True
        acceptor.Start()
        Return listener
    End Function

    Private Sub Serve(client As TcpClient, root As String)
        Try
            Using client
                Dim stream As NetworkStream = client.GetStream()
                Dim reader As New StreamReader(stream, Encoding.UTF8)
                Dim requestLine() As String = reader.ReadLine().Split(" "c)
                Dim header As String = reader.ReadLine()
                While Not String.IsNullOrEmpty(header)
                    header = reader.ReadLine()
                End While
                Dim target As String = requestLine(1)
                If target.StartsWith("http", StringComparison.OrdinalIgnoreCase) Then target = New Uri(target).AbsolutePath
                Dim file As String = Path.Combine(root, Uri.UnescapeDataString(target).TrimStart("/"c).Replace("/"c, Path.DirectorySeparatorChar))
                If IO.File.Exists(file) Then
                    Respond(stream, "200 OK", IO.File.ReadAllBytes(file))
                Else
                    Respond(stream, "404 Not Found", Encoding.UTF8.GetBytes("Not found"))
                End If
            End Using
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try
    End Sub

    Private Sub Respond(stream As Stream, status As String, body As Byte())
        Dim head As Byte() = Encoding.ASCII.GetBytes("HTTP/1.1 " & status & vbCrLf & "Content-Length: " & body.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
        stream.Write(head, 0, head.Length)
        stream.Write(body, 0, body.Length)
    End Sub
End Module
