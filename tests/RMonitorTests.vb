Imports System.Net
Imports System.Net.Sockets

Public Class RMonitorTests

    <Fact>
    Public Sub FeedConnectsFillsDriverListAndLogsRecords()
        Dim oListener As TcpListener = StartListener()
        Dim f As frmMain = NewForm()
        f._Settings.RMonitorIPAddress = "127.0.0.1"
        f._Settings.RMonitorIPPort = PortOf(oListener).ToString
        LoadBehindLicence(f)

        ' The tick handler is what opens the connection, so AcceptTcpClient below blocks until the
        ' form has dialled the listener set up above.
        Handler(f, "tmrRMonitorClientCheck_Tick")
        Using oPeer As TcpClient = oListener.AcceptTcpClient()
            ' Two records, each ended by CR LF: an $A driver record with seven fields after the
            ' tag, and an $F record whose last quoted field is the flag text "Green " with its
            ' trailing space.
            Dim bRecords As Byte() = Text.Encoding.ASCII.GetBytes("$A,""1001"",""7"",1,""Ann"",""Lee"",""USA"",1" & vbCrLf & "$F,10,""00:09:30"",""14:00:30"",""00:05:00"",""Green """ & vbCrLf)
            oPeer.GetStream.Write(bRecords, 0, bRecords.Length)
            ' The grid fills only after the bytes cross the socket, so the row count is polled
            ' rather than read once.
            Assert.True(WaitUntil(Function() Member(Of DataGridView)(f, "dgvDriverInfo").Rows.Count = 1))
            Assert.Equal(Color.LightGreen, Label(f, "lblRMonitorStatusDESC").BackColor)
        End Using
        oListener.Stop()

        ' Column 4 of the driver grid holds the last name, the same column order that
        ' RecordsFillGridsAndTrackInfo checks in full.
        Assert.Equal("Lee", Cell(f, "dgvDriverInfo", 0, 4))
        Assert.Matches("RMonitorLog_\d+\.txt$", f._sRMonitorLogPath)
        ' Each logged record is written after " >>> " and the file appears some time later, hence
        ' the polling on both existence and content.
        Assert.True(WaitUntil(Function() IO.File.Exists(f._sRMonitorLogPath) AndAlso IO.File.ReadAllText(f._sRMonitorLogPath).Contains(" >>> $A,""1001""")))
        Finish(f)
    End Sub

    <Fact>
    Public Sub FailedConnectShowsRed()
        Dim f As frmMain = NewForm()
        f._Settings.RMonitorIPAddress = "127.0.0.1"
        ' Nothing listens on this port, so the connect attempt made by the tick fails.
        f._Settings.RMonitorIPPort = FreePort.ToString

        Handler(f, "tmrRMonitorClientCheck_Tick")

        ' Connected is already false when the tick returns, but the red status may be set later,
        ' which is why only the colour is awaited.
        Assert.False(Member(Of clsTCPClient.SocketsClient)(f, "tcpRMonitor").Connected)
        Assert.True(WaitUntil(Function() Label(f, "lblRMonitorStatusDESC").BackColor = Color.Red))
        f.Dispose()
    End Sub

    <Fact>
    Public Sub RecordsFillGridsAndTrackInfo()
        Dim f As frmMain = NewForm()
        ' The setting is a pipe-separated list of text to strip from names; it is used on the "Ray
        ' Jr" record further down.
        f._Settings.RemoveTheseValues = "Jr|"
        FeedRace(f)

        ' Column 6 is built from first and last name: "Ann" and "OBrien" give "ann_obrien",
        ' lowercased and joined by an underscore.
        Assert.Equal({"7", "1001", "1", "Ann", "OBrien", "", "ann_obrien", "USA"},
                     Enumerable.Range(0, 8).Select(Function(i) Cell(f, "dgvDriverInfo", 0, i)))
        ' position, laps, total time, last lap, MPH, gap to leader, delta
        Assert.Equal({"1", "10", "00:05:00.000", "30.000", "60.000", "-0.000", "0.000"},
                     {0, 9, 10, 11, 12, 13, 14}.Select(Function(i) Cell(f, "dgvRaceField", 0, i)))
        ' The second car is 1.5 s behind the leader, so its gap and delta hold the same negative
        ' time.
        Assert.Equal({"2", "-1.500", "-1.500"}, {0, 13, 14}.Select(Function(i) Cell(f, "dgvRaceField", 1, i)))
        ' The third car is two laps down: the gap column switches to a lap count, while the delta
        ' column stays a time.
        Assert.Equal({"3", "-2 Laps", "-8.500"}, {0, 13, 14}.Select(Function(i) Cell(f, "dgvRaceField", 2, i)))
        Assert.Equal({"Test Speedway", "0.500", "1[Sportsman]", "Feature Race", "Green", "10"},
                     {"lblTrackNameVal", "lblTrackLengthVal", "lblRunClassVal", "lblRunDescVal", "lblFlagVal", "lblLapsToGoVal"}.Select(Function(s) Label(f, s).Text))

        ' the configured value is removed from names; a second CR does not repeat the record
        Dim lstRecords As List(Of String) = Member(Of List(Of String))(f, "lstRMonitorLogs")
        ' Emptied so that the single-entry check below counts only the record fed next.
        lstRecords.Clear()
        FeedRMonitor(f, "$A,""1004"",""10"",1,""Dan"",""Ray Jr"",""USA"",1" & vbCr)
        ' Stripping "Jr" also drops the space before it, leaving exactly "Ray".
        Assert.Equal("Ray", Member(Of List(Of clsDriver))(f, "_Drivers").Single(Function(d) d.VehicleRegistrationNumber = "1004").DriverLastName)
        Assert.Single(lstRecords)
        f.Dispose()
    End Sub

    <Fact>
    Public Sub PurgeWrongFieldCountAndTakenPosition()
        Dim f As frmMain = NewForm()
        FeedRace(f)

        ' six fields instead of seven: no driver
        FeedRMonitor(f, "$A,""1004"",""10"",""Dan"",""Eve"",""USA"",1")
        ' Still the three drivers from FeedRace; the short record is dropped without an error
        ' reaching this list.
        Assert.Equal(3, Member(Of List(Of clsDriver))(f, "_Drivers").Count)

        ' car 1002 takes position 1: the car holding it moves to 1000
        FeedRMonitor(f, "$G,1,""1002"",11,""00:05:30.000""")
        Dim oField As List(Of clsDriver) = Member(Of List(Of clsDriver))(f, "_RaceField")
        Assert.Equal(1000, oField.Single(Function(d) d.VehicleRegistrationNumber = "1001").iCurrentRacePosition)
        Assert.Equal(1, oField.Single(Function(d) d.VehicleRegistrationNumber = "1002").iCurrentRacePosition)

        ' a car already in the field at a position past the field's size is moved, not added again
        FeedRMonitor(f, "$G,5,""1003"",9,""00:05:20.000""")
        Assert.Equal(5, oField.Single(Function(d) d.VehicleRegistrationNumber = "1003").iCurrentRacePosition)
        Assert.Equal(3, oField.Count)

        FeedRMonitor(f, "$I,""14:10:00.000"",""15 Dec 26""")
        Heartbeat(f)
        Assert.Empty(Member(Of List(Of clsDriver))(f, "_Drivers"))
        Assert.Empty(Member(Of List(Of clsDriver))(f, "_RaceField"))
        Assert.Equal("", Label(f, "lblTrackNameVal").Text)
        f.Dispose()
    End Sub

    <Fact>
    Public Sub FieldWithGapOrBrokenOrderIsInvalid()
        ' 1, 2, 4: the last entry breaks the order; 1, 3, 4, 5: a gap before steps of one
        For Each iPositions As Integer() In {New Integer() {1, 2, 4}, New Integer() {1, 3, 4, 5}}
            Dim f As frmMain = NewForm()
            ' Builds one $G record per position, with cars 1001 upward and times one second apart;
            ' for {1, 3, 4, 5} that gives 1001 at 1, 1002 at 3, 1003 at 4, 1004 at 5.
            FeedRMonitor(f, iPositions.Select(Function(iPos, i) String.Format("$G,{0},""{1}"",10,""00:05:0{2}.000""", iPos, 1001 + i, i)).ToArray)
            Heartbeat(f)
            ' A failed check shows up only as a log line carrying the "ERROR! " prefix, so the log
            ' list is searched for it.
            Assert.Contains("ERROR! Heartbeat_CompareFieldInfo: ValidateRaceField_byRacePOS returned FALSE", Member(Of ListBox)(f, "lstLogs").Items.Cast(Of String))
            f.Dispose()
        Next

        ' after a new race, practice positions that end in 1000 still pass
        Dim f2 As frmMain = NewForm()
        SetField(f2, "bNewRace", False)
        ' Private state is set directly, skipping the feed; 1000 is the parking position a
        ' displaced car receives.
        SetField(f2, "_RaceField", {1, 2, 1000}.Select(Function(iPos) New clsDriver With {.iCurrentPracticePosition = iPos}).ToList)
        Assert.True(CBool(CallPrivate(f2, "ValidateRaceField_byPracPOS", Member(Of List(Of clsDriver))(f2, "_RaceField"))))
        f2.Dispose()
    End Sub

    <Fact>
    Public Sub HeartbeatShowsAndSendsTimeToGo()
        Dim f As frmMain = NewForm()
        f._Settings.TimeToGo = True

        ' The second field, 00:09:30, is the time to go; it is shown unchanged but sent as 9.30,
        ' with the colon turned into a dot and the zero hours and leading zero dropped.
        FeedRMonitor(f, "$F,24,""00:09:30"",""14:00:30"",""00:00:35"",""Green """)

        Assert.Equal("00:09:30", Label(f, "lblTimeToGoVal").Text)
        ' Each queued command ends with a NUL character.
        Assert.Contains("/SMM/TimeToGo|9.30" & Chr(0), Queued(f))
        f.Dispose()
    End Sub

End Class
