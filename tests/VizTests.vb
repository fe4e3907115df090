Imports System.IO
Imports System.Net
Imports System.Net.Sockets

Public Class VizTests

    Private Shared Function ReadBytes(ByVal oPeer As TcpClient, ByVal iCount As Integer) As String
        Dim bData(iCount - 1) As Byte
        Dim iRead As Integer = 0
        ' With a receive timeout set, a stalled Read throws an IOException after five seconds
        ' instead of hanging the test.
        oPeer.ReceiveTimeout = 5000
        Do While iRead < iCount
            Dim n As Integer = oPeer.GetStream.Read(bData, iRead, iCount - iRead)
            ' A zero-byte read means the peer closed the connection; whatever was read so far is
            ' returned.
            If n <= 0 Then Exit Do
            iRead += n
        Loop
        Return Text.Encoding.UTF8.GetString(bData, 0, iRead)
    End Function

    ''' <summary>
    ''' The only two values switched on in NewVizForm, each command ending with a NUL.
    ''' </summary>
    Private Const TrackCommands As String = "/SMM/Flag|Green" & vbNullChar & "/SMM/LapsToGo|10" & vbNullChar

    Private Shared Function NewVizForm(ByVal sProtocol As String, ByVal iPort As Integer) As frmMain
        Dim f As frmMain = NewForm()
        f._Settings.Viz_Protocol = sProtocol
        f._Settings.Viz_Primary_IPAddress = "127.0.0.1"
        f._Settings.Viz_Primary_Port = iPort
        f._Settings.Flag = True
        f._Settings.LapsToGo = True
        Return f
    End Function

    <Fact>
    Public Sub TcpHostReceivesQueuedCommandsAndLogs()
        Dim oListener As TcpListener = StartListener()
        Dim f As frmMain = NewVizForm("TCP", PortOf(oListener))
        LoadBehindLicence(f)

        Using oPeer As TcpClient = oListener.AcceptTcpClient()
            Heartbeat(f)
            ' Reads exactly the command length, so any extra bytes on the wire would stay unread
            ' and not fail this check.
            Assert.Equal(TrackCommands, ReadBytes(oPeer, TrackCommands.Length))
        End Using
        oListener.Stop()

        ' The green status can be set after the bytes are received, so it is polled.
        Assert.True(WaitUntil(Function() Label(f, "lblVizRT_Pri_StatusDESC").BackColor = Color.LightGreen))
        Assert.True(WaitUntil(Function() File.Exists(f._sVizLogPath) AndAlso File.ReadAllText(f._sVizLogPath).Contains(TrackCommands)))
        Finish(f)
    End Sub

    <Fact>
    Public Sub UdpHostReceivesQueuedCommands()
        ' Port 0 lets the OS choose a free port, which the form is then pointed at.
        Using oPeer As New UdpClient(New IPEndPoint(IPAddress.Loopback, 0))
            oPeer.Client.ReceiveTimeout = 5000
            Dim f As frmMain = NewVizForm("UDP", CType(oPeer.Client.LocalEndPoint, IPEndPoint).Port)
            LoadBehindLicence(f)

            Heartbeat(f)

            ' Both commands arrive together in a single datagram.
            Assert.Equal(TrackCommands, Text.Encoding.UTF8.GetString(oPeer.Receive(Nothing)))
            Finish(f)
        End Using
    End Sub

    <Fact>
    Public Sub DeadPrimaryShowsRedAndBackupStillReceives()
        Dim oBackup As TcpListener = StartListener()
        ' The primary points at a port with no listener, so it fails while the backup, addressed
        ' by host name, still receives.
        Dim f As frmMain = NewVizForm("TCP", FreePort())
        f._Settings.Viz_Backup_IPAddress = "localhost"
        f._Settings.Viz_Backup_Port = PortOf(oBackup)
        LoadBehindLicence(f)

        Using oPeer As TcpClient = oBackup.AcceptTcpClient()
            Heartbeat(f)
            Assert.Equal(TrackCommands, ReadBytes(oPeer, TrackCommands.Length))
        End Using
        oBackup.Stop()

        Assert.True(WaitUntil(Function() Label(f, "lblVizRT_Pri_StatusDESC").BackColor = Color.Red))
        Assert.True(WaitUntil(Function() Label(f, "lblVizRT_BU_StatusDESC").BackColor = Color.LightGreen))
        Finish(f)
    End Sub

    <Fact>
    Public Sub HeartbeatQueuesChangedSwitchedOnValuesAndForceUpdateResends()
        Dim f As frmMain = NewForm()
        f._Settings.Flag = True
        f._Settings.TrackName = True
        ' LapsToGo is left off here, which the checks below rely on.
        f._Settings.DriverLastName = True
        Dim lstQueue As List(Of String) = Member(Of List(Of String))(f, "lstVizCommands")

        FeedRace(f)

        Dim sSent As String = Queued(f)
        Assert.Contains("/SMM/Flag|Green" & vbNullChar & "/SMM/TrackName|Test Speedway" & vbNullChar, sSent)
        Assert.DoesNotContain("/SMM/LapsToGo", sSent)
        Assert.DoesNotContain("/SMM/Pos1.DriverFirstName", sSent)
        ' The nickname field carries the last name "OBrien" and is queued right before it.
        Assert.Contains("/SMM/Pos1.DriverNickName|OBrien" & vbNullChar & "/SMM/Pos1.DriverLastName|OBrien" & vbNullChar, sSent)
        Assert.Contains("/SMM/Pos3.DriverLastName|Diaz" & vbNullChar, sSent)
        ' Flag appears exactly once in the queue.
        Assert.Single(lstQueue.Where(Function(s) s.Contains("/SMM/Flag|")))

        ' unchanged heartbeats send nothing
        lstQueue.Clear()
        ' Five heartbeats with unchanged data queue nothing, so only changed values are sent.
        For i As Integer = 1 To 5
            Heartbeat(f)
        Next
        Assert.Empty(lstQueue)

        ' Both force-update buttons resend values even though nothing has changed since the last
        ' send.
        Handler(f, "btnForceUpdate_Click")
        Handler(f, "btnForceUpdate_TrackInfo_Click")
        Assert.Contains("/SMM/Pos1.DriverLastName|OBrien" & vbNullChar, Queued(f))
        Assert.Contains("/SMM/Flag|Green" & vbNullChar, Queued(f))
        f.Dispose()
    End Sub

    <Fact>
    Public Sub FilterSendsMatchingDriversPaddedUntilCleared()
        Dim f As frmMain = NewForm()
        Dim lstQueue As List(Of String) = Member(Of List(Of String))(f, "lstVizCommands")
        ' a null entry sends nothing but keeps its slot
        f._Settings.DriverLastName = True
        ' The Nothing entry produces no command; the slot name comes from the driver's race
        ' position, so "Zed" goes to FilteredPos2.
        CallPrivate(f, "Transmit_FilteredField", New List(Of clsDriver) From {Nothing, New clsDriver With {.DriverLastName = "Zed", .iCurrentRacePosition = 2}})
        Assert.Equal({"/SMM/FilteredPos2.DriverNickName|Zed" & vbNullChar & "/SMM/FilteredPos2.DriverLastName|Zed" & vbNullChar}, lstQueue)
        f._Settings.DriverLastName = False
        FeedRace(f)
        Dim lstFilters As ListBox = Member(Of ListBox)(f, "lstAvailableFilters")
        ' Filter keys come from the field's classes and nations, listed in sorted order.
        Assert.Equal({"CLS:1", "CLS:2", "NAT:CAN", "NAT:USA"}, lstFilters.Items.Cast(Of String))

        ' the filter runs on every second heartbeat
        lstFilters.SelectedItem = "NAT:USA"
        lstQueue.Clear()
        Heartbeat(f)
        ' Two heartbeats are needed because the filter runs only on every second one.
        Heartbeat(f)
        Dim sSent As String = Queued(f)
        Assert.Contains("/SMM/FilteredPos1.DriverNickName|OBrien" & vbNullChar, sSent)
        Assert.Contains("/SMM/FilteredPos2.DriverNickName|Diaz" & vbNullChar, sSent)
        ' padded to the three drivers with a cleared slot
        Assert.Contains("/SMM/FilteredPos3.DriverNickName| " & vbNullChar, sSent)

        lstFilters.SelectedItem = "CLS:2"
        lstQueue.Clear()
        Heartbeat(f)
        Heartbeat(f)
        ' Only Lee is in class 2, so Lee takes filtered slot 1.
        Assert.Contains("/SMM/FilteredPos1.DriverNickName|Lee" & vbNullChar, Queued(f))

        ' a plain key is a nationality
        SetField(f, "_SelectedFilter", "CAN")
        lstQueue.Clear()
        Heartbeat(f)
        Heartbeat(f)
        Assert.Contains("/SMM/FilteredPos1.DriverNickName|Lee" & vbNullChar, Queued(f))

        ' After clearing, no filtered slots are sent at all, not even cleared ones.
        Handler(f, "btnClearFilter_Click")
        lstQueue.Clear()
        Heartbeat(f)
        Heartbeat(f)
        Assert.DoesNotContain("/SMM/FilteredPos", Queued(f))
        f.Dispose()
    End Sub

End Class
