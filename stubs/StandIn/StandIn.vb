' Stands in for the hosts RaceDataViewer talks to, which cannot be had here: a Viz Engine graphics
' host ("viz"), an RMonitor timing scoreboard or a telemetry server ("feed") and the driver points
' feed ("points"). Each listens on 127.0.0.1 only.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Module StandIn

    Function Main(ByVal args() As String) As Integer
        If args.Length = 2 AndAlso args(0) = "viz" Then
            Viz(CInt(args(1)))
        ElseIf args.Length = 3 AndAlso args(0) = "feed" Then
            Feed(CInt(args(1)), File.ReadAllLines(args(2)))
        ElseIf args.Length = 3 AndAlso args(0) = "points" Then
            Points(CInt(args(1)), File.ReadAllBytes(args(2)))
        Else
            Console.Error.WriteLine("usage: StandIn.exe viz PORT | feed PORT FILE | points PORT FILE")
            Return 2
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Prints every command received by TCP or UDP on its own line, split at Chr(0).
    ''' </summary>
    Sub Viz(ByVal iPort As Integer)
        Dim oUdp As New UdpClient(New IPEndPoint(IPAddress.Loopback, iPort))
        StartThread(Sub()
                        Dim oFrom As IPEndPoint = Nothing
                        Do
                            PrintCommands(Encoding.UTF8.GetString(oUdp.Receive(oFrom)) & Chr(0))
                        Loop
                    End Sub)

        Dim oListener As New TcpListener(IPAddress.Loopback, iPort)
        oListener.Start()
        Console.WriteLine("viz: listening on 127.0.0.1:" & iPort)
        Do
            Dim oClient As TcpClient = oListener.AcceptTcpClient()
            StartThread(Sub()
                            Dim oStream As NetworkStream = oClient.GetStream
                            Dim bBuffer(4095) As Byte
                            Dim sPending As String = ""
                            Do
                                Dim iRead As Integer = oStream.Read(bBuffer, 0, bBuffer.Length)
                                If iRead <= 0 Then Exit Do
                                sPending = PrintCommands(sPending & Encoding.UTF8.GetString(bBuffer, 0, iRead))
                            Loop
                            oClient.Close()
                        End Sub)
        Loop
    End Sub

    ''' <summary>
    ''' Prints each command ended by Chr(0) and returns what follows the last one.
    ''' </summary>
    Function PrintCommands(ByVal sText As String) As String
        Dim sParts() As String = sText.Split(Chr(0))
        SyncLock Console.Out
            For i As Integer = 0 To sParts.Length - 2
                If sParts(i) <> "" Then Console.WriteLine(sParts(i))
            Next
        End SyncLock
        Return sParts(sParts.Length - 1)
    End Function

    ''' <summary>
    ''' Writes the file's lines, each ended by CR LF, to every client, one every 250 ms, starting over
    ''' at the end, until the client goes.
    ''' </summary>
    Sub Feed(ByVal iPort As Integer, ByVal sLines() As String)
        Dim oListener As New TcpListener(IPAddress.Loopback, iPort)
        oListener.Start()
        Console.WriteLine("feed: listening on 127.0.0.1:" & iPort)
        Do
            Dim oClient As TcpClient = oListener.AcceptTcpClient()
            Console.WriteLine("feed: client connected")
            StartThread(Sub()
                            Try
                                Dim oStream As NetworkStream = oClient.GetStream
                                Do
                                    For Each sLine As String In sLines
                                        Dim bLine As Byte() = Encoding.ASCII.GetBytes(sLine & vbCrLf)
                                        oStream.Write(bLine, 0, bLine.Length)
                                        Thread.Sleep(250)
                                    Next
                                Loop
                            Catch ex As IOException
                                Console.WriteLine("feed: client gone")
                            End Try
                            oClient.Close()
                        End Sub)
        Loop
    End Sub

    ''' <summary>
    ''' Answers every HTTP GET with the file as application/json.
    ''' </summary>
    Sub Points(ByVal iPort As Integer, ByVal bJson() As Byte)
        Dim oListener As New HttpListener
        oListener.Prefixes.Add("http://127.0.0.1:" & iPort & "/")
        oListener.Start()
        Console.WriteLine("points: serving on http://127.0.0.1:" & iPort & "/")
        Do
            Dim oContext As HttpListenerContext = oListener.GetContext()
            Console.WriteLine("points: " & oContext.Request.HttpMethod & " " & oContext.Request.Url.ToString)
            oContext.Response.StatusCode = 200
            oContext.Response.ContentType = "application/json"
            oContext.Response.ContentLength64 = bJson.Length
            oContext.Response.OutputStream.Write(bJson, 0, bJson.Length)
            oContext.Response.Close()
        Loop
    End Sub

    Sub StartThread(ByVal oWork As ThreadStart)
        Dim oThread As New Thread(oWork)
        oThread.IsBackground = True
        oThread.Start()
    End Sub

End Module
