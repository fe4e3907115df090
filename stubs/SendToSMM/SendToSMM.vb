' Stand-in for the Viz maker's Vizrt.VizCommunication library, which no package registry serves.
' It holds only what RaceDataViewer calls: it sends "/SMM/key|value" command strings, unchanged, to
' the registered Viz Engine hosts over TCP or UDP and reports each host's state by StatusChanged.
Imports System.Net.Sockets
Imports System.Text

Namespace Vizrt.VizCommunication

    Public Enum Status
        Connecting
        Connected
        Sending
        SentOK
        Disconnecting
        Disconnected
        [Error]
    End Enum

    Public Class StatusChangedEventArgs
        Inherits EventArgs

        Public ReadOnly Property Host As String
        Public ReadOnly Property Status As Status
        Public ReadOnly Property Description As String

        Public Sub New(ByVal sHost As String, ByVal eStatus As Status, ByVal sDescription As String)
            Host = sHost
            Status = eStatus
            Description = sDescription
        End Sub
    End Class

    Public Class SendToSMM

        Public Event StatusChanged(ByVal sender As Object, ByVal e As StatusChangedEventArgs)

        Private Class VizHost
            Public Host As String
            Public Port As Integer
            Public IsUdp As Boolean
            Public Client As TcpClient
        End Class

        Private ReadOnly _Hosts As New List(Of VizHost)

        ''' <summary>
        ''' Registers the host and connects at once; a failed connect is tried again on the next Send.
        ''' </summary>
        Public Sub AddTcpHost(ByVal sHost As String, ByVal iPort As Integer)
            Dim oHost As New VizHost With {.Host = sHost, .Port = iPort}
            SyncLock _Hosts
                _Hosts.Add(oHost)
            End SyncLock
            ConnectTcp(oHost)
        End Sub

        Public Sub AddUdpHost(ByVal sHost As String, ByVal iPort As Integer)
            SyncLock _Hosts
                _Hosts.Add(New VizHost With {.Host = sHost, .Port = iPort, .IsUdp = True})
            End SyncLock
        End Sub

        ''' <summary>
        ''' Sends the command's bytes to every host. A failure on one host is reported for that host
        ''' and does not stop the others or reach the caller.
        ''' </summary>
        Public Sub Send(ByVal sCommand As String)
            Dim bCommand As Byte() = Encoding.UTF8.GetBytes(sCommand)
            Dim oHosts As VizHost()
            SyncLock _Hosts
                oHosts = _Hosts.ToArray
            End SyncLock

            For Each oHost As VizHost In oHosts
                Try
                    If Not oHost.IsUdp AndAlso Not IsTcpConnected(oHost) Then
                        CloseTcp(oHost)
                        If Not ConnectTcp(oHost) Then Continue For
                    End If

                    OnStatus(oHost.Host, Status.Sending, "")
                    If oHost.IsUdp Then
                        Using oUdp As New UdpClient
                            oUdp.Send(bCommand, bCommand.Length, oHost.Host, oHost.Port)
                        End Using
                    Else
                        oHost.Client.GetStream.Write(bCommand, 0, bCommand.Length)
                    End If
                    OnStatus(oHost.Host, Status.SentOK, "")
                Catch ex As Exception
                    CloseTcp(oHost)
                    OnStatus(oHost.Host, Status.Error, ex.Message)
                End Try
            Next
        End Sub

        Public Sub RemoveTcpHost(ByVal sHost As String)
            RemoveHost(sHost, False)
        End Sub

        Public Sub RemoveUdpHost(ByVal sHost As String)
            RemoveHost(sHost, True)
        End Sub

        ''' <summary>
        ''' Closes and forgets every host still registered.
        ''' </summary>
        Public Sub Cleanup()
            Dim oHosts As VizHost()
            SyncLock _Hosts
                oHosts = _Hosts.ToArray
            End SyncLock
            For Each oHost As VizHost In oHosts
                RemoveHost(oHost.Host, oHost.IsUdp)
            Next
        End Sub

        Private Sub RemoveHost(ByVal sHost As String, ByVal bUdp As Boolean)
            Dim oRemoved As List(Of VizHost)
            SyncLock _Hosts
                oRemoved = _Hosts.FindAll(Function(h) h.IsUdp = bUdp AndAlso h.Host = sHost)
                _Hosts.RemoveAll(Function(h) oRemoved.Contains(h))
            End SyncLock
            For Each oHost As VizHost In oRemoved
                OnStatus(oHost.Host, Status.Disconnecting, "")
                CloseTcp(oHost)
                OnStatus(oHost.Host, Status.Disconnected, "")
            Next
        End Sub

        Private Function ConnectTcp(ByVal oHost As VizHost) As Boolean
            OnStatus(oHost.Host, Status.Connecting, "")
            Dim oClient As New TcpClient
            Try
                oClient.Connect(oHost.Host, oHost.Port)
            Catch ex As Exception
                oClient.Close()
                OnStatus(oHost.Host, Status.Error, ex.Message)
                Return False
            End Try
            oHost.Client = oClient
            OnStatus(oHost.Host, Status.Connected, "")
            Return True
        End Function

        ''' <summary>
        ''' A socket that reads as ready with nothing to read has been closed by the Viz host.
        ''' </summary>
        Private Function IsTcpConnected(ByVal oHost As VizHost) As Boolean
            Dim oClient As TcpClient = oHost.Client
            If oClient Is Nothing OrElse Not oClient.Connected Then Return False
            Return Not (oClient.Client.Poll(0, SelectMode.SelectRead) AndAlso oClient.Available = 0)
        End Function

        Private Sub CloseTcp(ByVal oHost As VizHost)
            If oHost.Client IsNot Nothing Then
                oHost.Client.Close()
                oHost.Client = Nothing
            End If
        End Sub

        Private Sub OnStatus(ByVal sHost As String, ByVal eStatus As Status, ByVal sDescription As String)
            RaiseEvent StatusChanged(Me, New StatusChangedEventArgs(sHost, eStatus, sDescription))
        End Sub

    End Class

End Namespace
