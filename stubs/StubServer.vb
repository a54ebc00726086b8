' Stand-in for the maker's web site (www.fennomex.com) and for the ping services that the sites list
' DB names, none of which can be reached here. The program uses it as its HTTP proxy, so every request
' arrives with its full URL: each GET is answered with the file <root>/<host><path> (query left off),
' or 404 when there is none, and its URL is printed.
' Usage: mono StubServer.exe PORT ROOT
Public Module Stub_Server

    Sub Main(ByVal args() As String)

        Dim stub_Listener As Net.Sockets.TcpListener = Start(Convert.ToInt32(args(0)), args(1))
        Console.WriteLine("Serving " & args(1) & " as proxy on " & stub_Listener.LocalEndpoint.ToString)
        Threading.Thread.Sleep(Threading.Timeout.Infinite)

    End Sub

    Public Function Start(ByVal stub_Port As Integer, ByVal stub_Root As String) As Net.Sockets.TcpListener

        Dim stub_Listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, stub_Port)
        stub_Listener.Start()

        ' Accepts until the listener is stopped.
        Dim stub_Thread As New Threading.Thread(Sub()
                                                    Try
                                                        While True
                                                            Dim stub_Client As Net.Sockets.TcpClient = stub_Listener.AcceptTcpClient()
                                                            Threading.ThreadPool.QueueUserWorkItem(Sub() Answer(stub_Client, stub_Root))
                                                        End While
                                                    Catch ex As Exception
                                                    End Try
                                                End Sub)
        stub_Thread.IsBackground = True
        stub_Thread.Start()

        Return stub_Listener

    End Function

    Private Sub Answer(ByVal stub_Client As Net.Sockets.TcpClient, ByVal stub_Root As String)

        Try
            Using stub_Client
                Dim stub_Stream As IO.Stream = stub_Client.GetStream()
                Dim stub_Reader As New IO.StreamReader(stub_Stream)

                ' "GET http://host/path?query HTTP/1.1", then the headers up to a blank line.
                Dim stub_Request() As String = stub_Reader.ReadLine().Split(" "c)
                While stub_Reader.ReadLine() <> ""
                End While

                Dim stub_URL As New Uri(stub_Request(1))
                Console.WriteLine(stub_Request(0) & " " & stub_URL.AbsoluteUri)

                Dim stub_File As String = IO.Path.Combine(stub_Root, stub_URL.Host & Uri.UnescapeDataString(stub_URL.AbsolutePath))
                Dim stub_Status As String = "404 Not Found"
                Dim stub_Body() As Byte = {}
                If IO.File.Exists(stub_File) Then
                    stub_Status = "200 OK"
                    stub_Body = IO.File.ReadAllBytes(stub_File)
                End If

                Dim stub_Head() As Byte = Text.Encoding.ASCII.GetBytes("HTTP/1.1 " & stub_Status & vbCrLf & "Content-Length: " & stub_Body.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
                stub_Stream.Write(stub_Head, 0, stub_Head.Length)
                stub_Stream.Write(stub_Body, 0, stub_Body.Length)
            End Using
        Catch ex As Exception
            Console.WriteLine("ERROR " & ex.Message)
        End Try

    End Sub

End Module
