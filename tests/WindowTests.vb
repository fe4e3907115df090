Imports System.IO
Imports System.Net
Imports System.Net.Sockets

Public Class WindowTests

    <Fact>
    Public Sub LogListAppLogAndClearLog()
        Dim f As frmMain = NewForm()
        LoadForm(f)

        CallPrivate(f, "LOG", "Reading Driver Points", False)
        ' The True flag adds "ERROR! " to the list entry, while the file gets the bare text.
        CallPrivate(f, "LOG", "RMon Error", True)

        Dim lstLogs As ListBox = Member(Of ListBox)(f, "lstLogs")
        Assert.Equal({"Reading Driver Points", "ERROR! RMon Error"}, lstLogs.Items.Cast(Of String))
        Assert.Matches("AppLog_\d+\.txt$", f._sApplicationLogPath)
        Assert.Equal("Reading Driver Points" & vbNewLine & "RMon Error" & vbNewLine, File.ReadAllText(f._sApplicationLogPath))

        ' Clears only the on-screen list; the file is not checked afterwards.
        Handler(f, "cmsClearLog_Click")
        Assert.Equal(0, lstLogs.Items.Count)
        f.Dispose()
    End Sub

    <Fact>
    Public Sub ResizeSplitsGridsUnderTrackInfo()
        Dim f As frmMain = NewForm()

        ' The layout below is computed from this outer height of 900, not the client height.
        f.Size = New Size(1200, 900)

        Dim oDrivers As DataGridView = Member(Of DataGridView)(f, "dgvDriverInfo")
        Dim oField As DataGridView = Member(Of DataGridView)(f, "dgvRaceField")
        Dim oTrack As GroupBox = Member(Of GroupBox)(f, "gbxTrackInfo")
        ' Space below the track box, shared between the grids: driver grid 40%, field grid 60%
        ' less 30. With a track bottom of 300, the split is 600, giving a 240-pixel driver grid
        ' and a 330-pixel field grid.
        Dim iSplit As Integer = 900 - oTrack.Bottom
        ' The driver grid spans from the left edge to 5 pixels short of the side bar.
        Assert.Equal(New Rectangle(0, oTrack.Bottom, Member(Of GroupBox)(f, "gbxSideBar").Left - 5, CInt(iSplit * 0.4)), oDrivers.Bounds)
        Assert.Equal(New Rectangle(0, oDrivers.Bottom, oDrivers.Width, CInt(iSplit * 0.6) - 30), oField.Bounds)
        f.Dispose()
    End Sub

    <Fact>
    Public Sub ClosingRemovesVizHostDisconnectsAndStopsWorkers()
        Dim oViz As TcpListener = StartListener()
        Dim oFeed As TcpListener = StartListener()
        Dim f As frmMain = NewForm()
        f._Settings.Viz_Primary_IPAddress = "127.0.0.1"
        f._Settings.Viz_Primary_Port = PortOf(oViz)
        f._Settings.RMonitorIPAddress = "127.0.0.1"
        f._Settings.RMonitorIPPort = PortOf(oFeed).ToString
        LoadBehindLicence(f)
        Handler(f, "tmrRMonitorClientCheck_Tick")

        Using oVizPeer As TcpClient = oViz.AcceptTcpClient(), oFeedPeer As TcpClient = oFeed.AcceptTcpClient()
            ' The closing handler is called directly, so the form stays undisposed and can be
            ' inspected afterwards.
            CallPrivate(f, "frmMain_FormClosing", f, New FormClosingEventArgs(CloseReason.UserClosing, False))

            oVizPeer.ReceiveTimeout = 5000
            oFeedPeer.ReceiveTimeout = 5000
            ' A zero-byte read means the form closed its end of the connection.
            Assert.Equal(0, oVizPeer.GetStream.Read(New Byte(9) {}, 0, 10))
            Assert.Equal(0, oFeedPeer.GetStream.Read(New Byte(9) {}, 0, 10))
        End Using
        oViz.Stop()
        oFeed.Stop()

        ' Or is used rather than OrElse, so every IsBusy property is read.
        Assert.False(f.bgw_Xmit_TCP.IsBusy Or f.bgw_XMitLog.IsBusy Or f.bgw_RMonitorLog.IsBusy Or f.bgw_TelemetryLog.IsBusy)
        Assert.False(Member(Of Timer)(f, "tmrRMonitorClientCheck").Enabled)
        f.Dispose()
    End Sub

End Class
