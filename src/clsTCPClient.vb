Imports System.Net.Sockets

''' <summary>
''' TCP clients of the RMonitor timing feed and of the telemetry feed.
''' </summary>
Public Class clsTCPClient

    ''' <summary>
    ''' Connects on the caller's thread and then receives on a background thread, so the events
    ''' after onConnect arrive off the UI thread. Each onDataArrival carries the bytes of one read.
    ''' </summary>
    Public Class SocketsClient

        Private _Client As TcpClient

        Public Event onConnect()
        Public Event onDataArrival(ByVal Data() As Byte, ByVal TotalBytes As Integer)
        Public Event onDisconnect()
        Public Event onError(ByVal Description As String)

        Public ReadOnly Property Connected() As Boolean
            Get
                Dim oClient As TcpClient = _Client
                Return oClient IsNot Nothing AndAlso oClient.Connected
            End Get
        End Property

        ''' <summary>
        ''' A failed connect raises onError and leaves Connected False, so the next check tries
        ''' again.
        ''' </summary>
        Public Sub Connect(ByVal sHost As String, ByVal iPort As Integer)
            Disconnect()

            Dim oClient As New TcpClient
            Try
                oClient.Connect(sHost, iPort)
            Catch ex As Exception
                oClient.Close()
                RaiseEvent onError(ex.Message)
                Exit Sub
            End Try

            _Client = oClient
            RaiseEvent onConnect()

            Dim tReceive As New Threading.Thread(AddressOf ReceiveLoop)
            tReceive.IsBackground = True
            tReceive.Start(oClient)
        End Sub

        Public Sub Disconnect()
            Dim oClient As TcpClient = _Client
            _Client = Nothing
            If oClient IsNot Nothing Then oClient.Close()
        End Sub

        Private Sub ReceiveLoop(ByVal oState As Object)
            Dim oClient As TcpClient = DirectCast(oState, TcpClient)
            Dim bBuffer(4095) As Byte
            Dim sError As String = ""

            Try
                Dim oStream As NetworkStream = oClient.GetStream
                Do
                    Dim iRead As Integer = oStream.Read(bBuffer, 0, bBuffer.Length)
                    If iRead <= 0 Then Exit Do

                    Dim bData(iRead - 1) As Byte
                    Array.Copy(bBuffer, bData, iRead)
                    RaiseEvent onDataArrival(bData, iRead)
                Loop
            Catch ex As Exception
                sError = ex.Message
            End Try

            ' A client closed by Disconnect is no longer current and ends quietly.
            If oClient IsNot _Client Then Exit Sub
            Disconnect()
            If sError = "" Then
                RaiseEvent onDisconnect()
            Else
                RaiseEvent onError(sError)
            End If
        End Sub

    End Class

End Class
