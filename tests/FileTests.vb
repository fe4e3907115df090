Imports System.IO

''' <summary>
''' Saves, reopens and reloads the driver list, race field and track through the form's file
''' handlers, reading the results back from its grids.
''' </summary>
Public Class FileTests

    ''' <summary>
    ''' Joins registration (column 1) and last name (column 4) of each row, so order and content
    ''' compare as one array.
    ''' </summary>
    Private Shared Function Registrations(ByVal f As frmMain) As String()
        Dim oGrid As DataGridView = Member(Of DataGridView)(f, "dgvDriverInfo")
        Return oGrid.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(1).Value) & "/" & CStr(r.Cells(4).Value)).ToArray
    End Function

    <Fact>
    Public Sub SaveAsOpenAndSaveDriverList()
        Dim f As frmMain = NewForm()
        FeedRace(f)
        Dim sList As String = Path.Combine(DataFolder, "race.xml")

        ' The path lies in the test's own data folder, so the file check reads what this handler
        ' wrote.
        OnNextDialog(Sub(oDialog) AnswerFile(oDialog, sList))
        Handler(f, "SaveDriverListAsToolStripMenuItem_Click")
        Assert.True(File.Exists(sList))

        ' NewForm(True) keeps the data folder, standing for a later start of the program.
        Dim f2 As frmMain = NewForm(True)
        OnNextDialog(Sub(oDialog) AnswerFile(oDialog, sList))
        Handler(f2, "OpenDriverListToolStripMenuItem_Click")
        Assert.Equal({"1001/OBrien", "1002/Lee", "1003/Diaz"}, Registrations(f2))

        ' a file that is no driver list leaves the list and the path to save to as they were
        Dim sOther As String = Path.Combine(DataFolder, "notes.xml")
        File.WriteAllText(sOther, "not a driver list")
        OnNextDialog(Sub(oDialog) AnswerFile(oDialog, sOther))
        Handler(f2, "OpenDriverListToolStripMenuItem_Click")
        Assert.Equal({"1001/OBrien", "1002/Lee", "1003/Diaz"}, Registrations(f2))

        ' File > Save Driver List writes to the list opened last, without asking
        Member(Of List(Of clsDriver))(f2, "_Drivers")(0).DriverNickName = "Annie"
        Handler(f2, "SaveDriverListToolStripMenuItem_Click")
        Assert.Contains("<DriverNickName>Annie</DriverNickName>", File.ReadAllText(sList))
        ' The rejected file is unchanged, so the save went only to the list opened before it.
        Assert.Equal("not a driver list", File.ReadAllText(sOther))
        f.Dispose()
        f2.Dispose()
    End Sub

    <Fact>
    Public Sub ClosingSavesAndNextStartReloads()
        Dim f As frmMain = NewForm()
        LoadForm(f)
        ' Changed after loading, so the check after restart shows that closing writes the settings
        ' too.
        f._Settings.Viz_Primary_Port = 2345
        FeedRace(f)

        ' Called with UserClosing as a real close would be; disposing f afterwards leaves the
        ' second form only what reached the disk.
        CallPrivate(f, "frmMain_FormClosing", f, New FormClosingEventArgs(CloseReason.UserClosing, False))
        f.Dispose()

        Dim f2 As frmMain = NewForm(True)
        LoadForm(f2)
        ' what answering OK to "Load Last Field" runs
        CallPrivate(f2, "ReadLastTrackInfo")
        CallPrivate(f2, "ReadLastDriverInfo")
        CallPrivate(f2, "ReadLastRaceField")

        Assert.Equal(2345, f2._Settings.Viz_Primary_Port)
        Assert.Equal({"1001/OBrien", "1002/Lee", "1003/Diaz"}, Registrations(f2))
        ' Column 0 holds positions 1 to 3 in the order of the G records, and column 10 of row 1
        ' the second car's race time.
        Assert.Equal({"1", "2", "3"}, Enumerable.Range(0, 3).Select(Function(i) Cell(f2, "dgvRaceField", i, 0)))
        Assert.Equal("00:05:01.500", Cell(f2, "dgvRaceField", 1, 10))
        Assert.Equal("Test Speedway", Label(f2, "lblTrackNameVal").Text)
        f2.Dispose()
    End Sub

End Class
