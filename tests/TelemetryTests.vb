Imports System.Net
Imports System.Net.Sockets

Public Class TelemetryTests

    ''' <summary>
    ''' Car 1001 in the driver list, ticked as the feature driver, with every telemetry value on.
    ''' </summary>
    Private Shared Function NewTelemetryForm(ByVal sType As String) As frmMain
        Dim f As frmMain = NewForm()
        With f._Settings
            .TelemetryType = sType
            .CarSpeed = True
            .CarRPM = True
            .CarGear = True
            .CarThrottle = True
            .CarBreak = True
            .CarSteering = True
        End With
        CallPrivate(f, "MatchUIToSettings")
        FeedRMonitor(f, "$A,""1001"",""7"",1,""Ann"",""Lee"",""USA"",1", "$A,""1002"",""8"",1,""Bob"",""Ray"",""CAN"",1")
        Heartbeat(f)
        TickFeature(f, 0, True)
        Return f
    End Function

    Friend Shared Sub TickFeature(ByVal f As frmMain, ByVal iRow As Integer, ByVal bTicked As Boolean)
        Member(Of DataGridView)(f, "dgvDriverInfo").Rows(iRow).Cells(9).Value = bTicked
        CallPrivate(f, "dgvDriverInfo_CellEndEdit", f, New DataGridViewCellEventArgs(9, iRow))
    End Sub

    <Fact>
    Public Sub NascarFeedQueuesFeatureCarValuesAndLogsPackets()
        Dim oListener As New TcpListener(IPAddress.Loopback, 0)
        oListener.Start()
        Dim f As frmMain = NewTelemetryForm("nascar")
        f._Settings.TelemetryIPAddress = "127.0.0.1"
        f._Settings.TelemetryIPPort = CType(oListener.LocalEndpoint, IPEndPoint).Port.ToString

        Handler(f, "tmrTelemetryClientCheck_Tick")
        Using oPeer As TcpClient = oListener.AcceptTcpClient()
            Dim bPackets As Byte() = Text.Encoding.ASCII.GetBytes("$1002,150.0,8000,50,10" & vbCrLf & "$1001,182.4,9100,100,0" & vbCrLf)
            oPeer.GetStream.Write(bPackets, 0, bPackets.Length)
            Assert.True(WaitUntil(Function()
                                      Handler(f, "tmrTelemFeeder_Tick")
                                      Return Member(Of List(Of String))(f, "lstTelemetryLogs").Count = 2
                                  End Function))
            Assert.Equal(Color.LightGreen, Label(f, "lblTelemetryStatusDESC").BackColor)
        End Using
        oListener.Stop()

        Assert.Equal({"/SMM/CarSpeed|182.4" & vbNullChar, "/SMM/CarRPM|9100" & vbNullChar, "/SMM/CarThrottle|100" & vbNullChar, "/SMM/CarBrake|0" & vbNullChar},
                     Member(Of List(Of String))(f, "lstVizCommands"))
        Assert.Equal("$1001,182.4,9100,100,0" & vbCr, Member(Of List(Of String))(f, "lstTelemetryLogs")(1))
        f.Dispose()
    End Sub

    <Fact>
    Public Sub IndyPacketQueuesFeatureCarValuesWithClampedPedals()
        Dim f As frmMain = NewTelemetryForm("indy")

        For Each sPacket As String In {"$P~1002~0~0~0~0~0~0~150.0~9000~4~50~10~2.0", "$P~1001~0~0~0~0~0~0~176.0~11500~5~104.5~-3~-4.0"}
            CallPrivate(f, "_TelemByteArray", Text.Encoding.ASCII.GetBytes(sPacket & vbCrLf))
            Handler(f, "tmrTelemFeeder_Tick")
        Next

        Assert.Equal({"/SMM/CarSpeed|176.0" & vbNullChar, "/SMM/CarRPM|11500" & vbNullChar, "/SMM/CarGear|5" & vbNullChar,
                      "/SMM/CarThrottle|100" & vbNullChar, "/SMM/CarBrake|0" & vbNullChar, "/SMM/CarSteering|-4.0" & vbNullChar},
                     Member(Of List(Of String))(f, "lstVizCommands"))
        f.Dispose()
    End Sub

End Class
