''' <summary>
''' Drives frmMain's driver list through its own handlers and private members, which FormHelper
''' reaches by reflection. Modal windows are answered by OnNextDialog timers, which must be queued
''' before the handler that opens them, because ShowDialog blocks until they are answered. Each test
''' builds a form in a fresh data folder and often fills it by FeedRace from parsed RMonitor
''' records. It then acts on the form, checks grid cells, the driver lists or the queued Viz
''' commands, and disposes the form.
''' </summary>
Public Class DriverListTests

    ''' <summary>
    ''' Finds the box by its field name; a name the dialog lacks ends in a null reference rather
    ''' than a failed assertion.
    ''' </summary>
    Private Shared Sub SetText(ByVal oDialog As Form, ByVal sBox As String, ByVal sText As String)
        Member(Of TextBox)(oDialog, sBox).Text = sText
    End Sub

    <Fact>
    Public Sub AddDriverDialogRequiresNumbersThenAdds()
        Dim f As frmMain = NewForm()
        Dim sWarning As String = ""
        Dim bStillOpen As Boolean = False
        OnNextDialog(Sub(oDialog)
                         SetText(oDialog, "txtVNum", "12")
                         ' Queued inside the dialog's handler so that it catches the message box
                         ' raised by the first OK, since the dialog is already counted among the
                         ' forms open before it.
                         OnNextDialog(Sub(oMessage)
                                          sWarning = oMessage.Text
                                          Answer(oMessage)
                                      End Sub)
                         ' Only the number is filled in, so this OK is expected to warn and leave
                         ' the dialog open, which bStillOpen records before the rest is typed.
                         Member(Of Button)(oDialog, "OK_Button").PerformClick()
                         bStillOpen = oDialog.Visible
                         SetText(oDialog, "txtVehicleRegistrationNumber", "2001")
                         SetText(oDialog, "txtLastname", "Ford")
                         SetText(oDialog, "txtNationality", "GBR")
                         Member(Of Button)(oDialog, "OK_Button").PerformClick()
                     End Sub)

        ' Returns only after the dialog closes, since both queued handlers run inside its modal
        ' loop.
        Handler(f, "btnAddDriver_Click")

        Assert.Equal("Missing Values", sWarning)
        Assert.True(bStillOpen)
        ' Columns 0, 1, 4 and 7 of row 0 hold the number, registration, last name and nationality
        ' typed into the dialog.
        Assert.Equal({"12", "2001", "Ford", "GBR"}, {0, 1, 4, 7}.Select(Function(i) Cell(f, "dgvDriverInfo", 0, i)))
        Assert.Contains("NAT:GBR", Member(Of ListBox)(f, "lstAvailableFilters").Items.Cast(Of String))
        f.Dispose()
    End Sub

    <Fact>
    Public Sub NicknameEditReachesDriver()
        Dim f As frmMain = NewForm()
        FeedRace(f)
        ' Row 1 comes from the parsed record with registration 1002; the cell is set directly and
        ' the end-edit handler is called by hand, as no real edit takes place.
        Member(Of DataGridView)(f, "dgvDriverInfo").Rows(1).Cells(5).Value = "Bobby"

        CallPrivate(f, "dgvDriverInfo_CellEndEdit", f, New DataGridViewCellEventArgs(5, 1))

        Assert.Equal("Bobby", Member(Of List(Of clsDriver))(f, "_Drivers").Single(Function(d) d.VehicleRegistrationNumber = "1002").DriverNickName)
        f.Dispose()
    End Sub

    <Fact>
    Public Sub FeatureTickSendsDriverAndUntickClearsOnAir()
        Dim f As frmMain = NewForm()
        f._Settings.DriverLastName = True
        f._Settings.CarSpeed = True
        Dim lstQueue As List(Of String) = Member(Of List(Of String))(f, "lstVizCommands")
        FeedRace(f)

        ' Ticks row 0, whose driver 1001 the next assertion expects to be selected; the heartbeat
        ' after it is what queues the selected driver's fields.
        TelemetryTests.TickFeature(f, 0, True)
        Heartbeat(f)

        Assert.True(Member(Of List(Of clsDriver))(f, "_RaceField").Single(Function(d) d.VehicleRegistrationNumber = "1001").DriverSelected)
        ' The apostrophe in the parsed last name is gone, and each command ends with a null
        ' character.
        Assert.Contains("/SMM/SelectedDriver.DriverLastName|OBrien" & vbNullChar, Queued(f))

        ' Clearing first leaves only what unticking queues for the next check.
        lstQueue.Clear()
        TelemetryTests.TickFeature(f, 0, False)

        ' compared as one string, so that each null character counts
        Assert.Equal("/SMM/CarSpeed|" & vbNullChar & vbNullChar & "/SMM/SelectedDriver.DriverLastName|" & vbNullChar & vbNullChar, Queued(f))
        Assert.DoesNotContain(Member(Of List(Of clsDriver))(f, "_RaceField"), Function(d) d.DriverSelected)
        f.Dispose()
    End Sub

    <Fact>
    Public Sub ClearButtonsEmptyDriversFieldAndTrack()
        Dim f As frmMain = NewForm()
        FeedRace(f)
        ' A fresh OnNextDialog goes before each button, since each handler's timer stops after
        ' answering one confirmation.
        For Each sButton As String In {"btnClearDrivers_Click", "btnClearField_Click", "btnClearTrackInfo_Click"}
            OnNextDialog(Sub(oMessage) Answer(oMessage))
            Handler(f, sButton)
        Next

        Assert.Equal(0, Member(Of DataGridView)(f, "dgvDriverInfo").Rows.Count)
        Assert.Equal(0, Member(Of DataGridView)(f, "dgvRaceField").Rows.Count)
        Assert.Empty(Member(Of List(Of clsDriver))(f, "_Drivers"))
        Assert.Equal("", Label(f, "lblTrackNameVal").Text)
        f.Dispose()
    End Sub

End Class
