' Stand-in for the maker's hosts (the update site, the connection check, the licence services), which
' can't be reached from here: an HTTP server on 127.0.0.1 that the programs reach as their HTTP proxy.
' Whatever host a request names, its path is answered from the folder given on the command line, except:
' - the web app's api/RegistrationApi/CheckSubscription, a licence check: it grants no year (403);
' - the SOAP service srv_mail.asmx, operation CdkeyBlock, a licence check: only when the server is
'   started with "cdkeyblock", and then it always answers blocked ("true"); otherwise it is not there.
' Usage: mono StandInServer.exe <site folder> [port, default 8080] [cdkeyblock]
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Public Module StandInServer
    Sub Main(args As String())
        Dim port As Integer = If(args.Length > 1, CInt(args(1)), 8080)
        Start(args(0), port, args.Contains("cdkeyblock"))
        Console.WriteLine("Serving " & Path.GetFullPath(args(0)) & " on 127.0.0.1:" & port)
        Thread.Sleep(Timeout.Infinite)
    End Sub

    Public Function Start(root As String, port As Integer, Optional cdkeyBlock As Boolean = False) As TcpListener
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Dim acceptor As New Thread(
            Sub()
                Try
                    While True
                        Dim client As TcpClient = listener.AcceptTcpClient()
                        ThreadPool.QueueUserWorkItem(Sub(state) Serve(client, root, cdkeyBlock))
                    End While
                Catch ex As SocketException
                    ' the listener was stopped
                End Try
            End Sub)
        acceptor.IsBackground = True
        acceptor.Start()
        Return listener
    End Function

    Private Sub Serve(client As TcpClient, root As String, cdkeyBlock As Boolean)
        Try
            Using client
                Dim stream As NetworkStream = client.GetStream()
                ' One byte is one character, so a body is read by its Content-Length.
                Dim reader As New StreamReader(stream, Encoding.GetEncoding(28591))
                Dim requestLine() As String = reader.ReadLine().Split(" "c)
                Dim length As Integer = 0
                Dim soapAction As String = ""
                Dim header As String = reader.ReadLine()
                While Not String.IsNullOrEmpty(header)
                    Dim name As String = header.Split(":"c)(0).Trim().ToLowerInvariant()
                    Dim value As String = header.Substring(header.IndexOf(":"c) + 1).Trim()
                    If name = "content-length" Then length = CInt(value)
                    If name = "soapaction" Then soapAction = value.Trim(""""c)
                    If name = "expect" Then Respond(stream, "100 Continue", Nothing)
                    header = reader.ReadLine()
                End While
                reader.ReadBlock(New Char(length) {}, 0, length)
                Dim target As String = requestLine(1)
                If target.StartsWith("http", StringComparison.OrdinalIgnoreCase) Then target = New Uri(target).AbsolutePath
                target = target.Split("?"c)(0)
                Dim file As String = Path.Combine(root, Uri.UnescapeDataString(target).TrimStart("/"c).Replace("/"c, Path.DirectorySeparatorChar))
                If target.EndsWith("/api/RegistrationApi/CheckSubscription", StringComparison.OrdinalIgnoreCase) Then
                    Respond(stream, "403 Forbidden", Encoding.UTF8.GetBytes("No subscription"))
                ElseIf cdkeyBlock AndAlso target.EndsWith("/srv_mail.asmx", StringComparison.OrdinalIgnoreCase) AndAlso soapAction = "http://tempuri.org/CdkeyBlock" Then
                    Respond(stream, "200 OK", Encoding.UTF8.GetBytes("<?xml version=""1.0"" encoding=""utf-8""?><soap:Envelope xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/""><soap:Body>" &
                        "<CdkeyBlockResponse xmlns=""http://tempuri.org/""><CdkeyBlockResult>true</CdkeyBlockResult></CdkeyBlockResponse></soap:Body></soap:Envelope>"), "text/xml; charset=utf-8")
                ElseIf IO.File.Exists(file) Then
                    Respond(stream, "200 OK", IO.File.ReadAllBytes(file))
                Else
                    Respond(stream, "404 Not Found", Encoding.UTF8.GetBytes("Not found"))
                End If
            End Using
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try
    End Sub

    ' Without a body only the status line goes out (the interim "100 Continue").
    Private Sub Respond(stream As Stream, status As String, body As Byte(), Optional contentType As String = "")
        If body Is Nothing Then
            Dim interim As Byte() = Encoding.ASCII.GetBytes("HTTP/1.1 " & status & vbCrLf & vbCrLf)
            stream.Write(interim, 0, interim.Length)
            Return
        End If
        Dim head As Byte() = Encoding.ASCII.GetBytes("HTTP/1.1 " & status & vbCrLf & If(contentType = "", "", "Content-Type: " & contentType & vbCrLf) & "Content-Length: " & body.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
        stream.Write(head, 0, head.Length)
        stream.Write(body, 0, body.Length)
    End Sub
End Module
