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
        ' Called after the settings change so the form's controls reflect the switched-on values.
        CallPrivate(f, "MatchUIToSettings")
        ' A second car is loaded so that packets for a car that is not selected exist and can be
        ' shown to be ignored.
        FeedRMonitor(f, "$A,""1001"",""7"",1,""Ann"",""Lee"",""USA"",1", "$A,""1002"",""8"",1,""Bob"",""Ray"",""CAN"",1")
        Heartbeat(f)
        TickFeature(f, 0, True)
        Return f
    End Function

    Friend Shared Sub TickFeature(ByVal f As frmMain, ByVal iRow As Integer, ByVal bTicked As Boolean)
        ' Setting Value from code does not raise CellEndEdit in WinForms, so the handler is called
        ' by hand with the same column 9 and row.
        Member(Of DataGridView)(f, "dgvDriverInfo").Rows(iRow).Cells(9).Value = bTicked
        CallPrivate(f, "dgvDriverInfo_CellEndEdit", f, New DataGridViewCellEventArgs(9, iRow))
    End Sub

    <Fact>
    Public Sub NascarFeedSendsFeatureCarValuesAndLogsPackets()
        Dim oListener As TcpListener = StartListener()
        Dim oViz As TcpListener = StartListener()
        Dim f As frmMain = NewTelemetryForm("nascar")
        f._Settings.TelemetryIPAddress = "127.0.0.1"
        f._Settings.TelemetryIPPort = PortOf(oListener).ToString
        f._Settings.Viz_Primary_IPAddress = "127.0.0.1"
        f._Settings.Viz_Primary_Port = PortOf(oViz)
        LoadBehindLicence(f)
        ' Only car 1001's values are expected, and only four of them, matching the four numbers
        ' after the car number in each packet; gear and steering stay absent although switched on.
        Dim sExpected As String = "/SMM/CarSpeed|182.4" & vbNullChar & "/SMM/CarRPM|9100" & vbNullChar & "/SMM/CarThrottle|100" & vbNullChar & "/SMM/CarBrake|0" & vbNullChar

        Handler(f, "tmrTelemetryClientCheck_Tick")
        Using oPeer As TcpClient = oListener.AcceptTcpClient(), oVizPeer As TcpClient = oViz.AcceptTcpClient()
            Assert.True(WaitUntil(Function() Label(f, "lblTelemetryStatusDESC").BackColor = Color.LightGreen))
            ' The packet for 1002 comes first and must produce nothing on the graphics link.
            Dim bPackets As Byte() = Text.Encoding.ASCII.GetBytes("$1002,150.0,8000,50,10" & vbCrLf & "$1001,182.4,9100,100,0" & vbCrLf)
            oPeer.GetStream.Write(bPackets, 0, bPackets.Length)
            Dim bReceived(sExpected.Length - 1) As Byte
            Dim iRead As Integer = 0
            Assert.True(WaitUntil(Function()
                                      ' TCP may split the data, so reads accumulate until exactly
                                      ' the expected byte count has arrived.
                                      If oVizPeer.Available > 0 Then iRead += oVizPeer.GetStream.Read(bReceived, iRead, bReceived.Length - iRead)
                                      Return iRead = bReceived.Length
                                  End Function))
            Assert.Equal(sExpected, Text.Encoding.ASCII.GetString(bReceived))
        End Using
        oListener.Stop()
        oViz.Stop()

        ' The logged packet ends with CR, not CR LF.
        Assert.True(WaitUntil(Function() IO.File.Exists(f._sTelemetryLogPath) AndAlso IO.File.ReadAllText(f._sTelemetryLogPath).Contains(" >>> $1001,182.4,9100,100,0" & vbCr)))
        Finish(f)
    End Sub

    <Fact>
    Public Sub IndyPacketQueuesFeatureCarValuesWithClampedPedals()
        Dim f As frmMain = NewTelemetryForm("indy")

        ' Tilde-separated packets; the feature car's throttle 104.5 and brake -3 lie outside 0 to
        ' 100.
        For Each sPacket As String In {"$P~1002~0~0~0~0~0~0~150.0~9000~4~50~10~2.0", "$P~1001~0~0~0~0~0~0~176.0~11500~5~104.5~-3~-4.0"}
            CallPrivate(f, "_TelemByteArray", Text.Encoding.ASCII.GetBytes(sPacket & vbCrLf))
            ' The bytes are only handed over by the call above; this tick is what processes them
            ' and queues the commands.
            Handler(f, "tmrTelemFeeder_Tick")
        Next

        ' Throttle is clamped to 100 and brake to 0, while steering keeps its negative value of
        ' -4.0.
        Assert.Equal({"/SMM/CarSpeed|176.0" & vbNullChar, "/SMM/CarRPM|11500" & vbNullChar, "/SMM/CarGear|5" & vbNullChar,
                      "/SMM/CarThrottle|100" & vbNullChar, "/SMM/CarBrake|0" & vbNullChar, "/SMM/CarSteering|-4.0" & vbNullChar},
                     Member(Of List(Of String))(f, "lstVizCommands"))
        f.Dispose()
    End Sub

    <Fact>
    Public Sub IndyParserRaisesEachChangeOnceAlsoAfterACarSwitch()
        Dim oParser As New clsIndyTelemeteryParser
        Dim lstSpeeds As New List(Of String)
        AddHandler oParser.CarSpeed, Sub(sSpeed) lstSpeeds.Add(sSpeed)
        ' each packet ended by two CRs
        Dim Pass As Action(Of String, String) = Sub(sCar, sSpeed)
                                                   ' Bytes are passed one at a time, as they would
                                                   ' arrive from a stream.
                                                   For Each b As Byte In Text.Encoding.ASCII.GetBytes("$P~" & sCar & "~0~0~0~0~0~0~" & sSpeed & "~9000~4~50~10~2.0" & vbCr & vbCr)
                                                       oParser.PassByte(b)
                                                   Next
                                               End Sub

        oParser.SelectedCarNumber = "1001"
        Pass("1001", "176.0")
        Pass("1001", "180.0")
        ' After the switch, 180.0 for car 1002 is raised again even though the last speed raised
        ' was also 180.0, so change tracking restarts with the new car.
        oParser.SelectedCarNumber = "1002"
        Pass("1002", "150.0")
        Pass("1002", "180.0")

        Assert.Equal({"176.0", "180.0", "150.0", "180.0"}, lstSpeeds)
    End Sub

End Class
