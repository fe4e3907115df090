Imports System.Net

''' <summary>
''' Feeds driver points JSON to the form directly, from a file and over HTTP, and checks the Viz
''' commands it queues.
''' </summary>
Public Class PointsTests

    ''' <summary>
    ''' Ten drivers, or the given number, 1000 points down by 10 each; the second has the suffix "Jr".
    ''' </summary>
    Private Shared Function PointsJson(Optional ByVal iDrivers As Integer = 10) As String
        ' With the defaults, driver i+1 has 1000 - 10*i points, so positions 1, 8, 9 and 10 hold
        ' 1000, 930, 920 and 910.
        Return "[" & String.Join(",", Enumerable.Range(0, iDrivers).Select(Function(i) String.Format(
            "{{""points_position"":{0},""first_name"":""Dan{0}"",""last_name"":""Eve"",""driver_suffix"":""{1}"",""points"":{2}}}",
            i + 1, If(i = 1, "Jr", ""), 1000 - 10 * i))) & "]"
    End Function

    Private Shared Function NewPointsForm() As frmMain
        Dim f As frmMain = NewForm()
        ' Turns on the last name and the delta to the cutoff, the optional fields these tests look
        ' for.
        f._Settings.DriverPoints_VBL_LastName = True
        f._Settings.DriverPoints_VBL_Delta_To_Cutoff = True
        Return f
    End Function

    <Fact>
    Public Sub JsonQueuesPointsWithSuffixAndCutoffDeltasOnce()
        Dim f As frmMain = NewPointsForm()

        CallPrivate(f, "ProcessPointsJSON", PointsJson)

        Dim sSent As String = Queued(f)
        ' The suffix joins the last name with an underscore, and the graphics name lower-cases
        ' first name, last name and suffix joined the same way.
        Assert.Contains("/SMM/PTS1.points-position|1" & vbNullChar, sSent)
        Assert.Contains("/SMM/PTS2.last_name|Eve_Jr" & vbNullChar, sSent)
        Assert.Contains("/SMM/PTS2.driver_name4gfx|dan2_eve_jr" & vbNullChar, sSent)
        ' cutoff position 8: above it against the ninth, at or below it against the eighth
        Assert.Contains("/SMM/PTS1.deltatocutoff|+80" & vbNullChar, sSent)
        ' Worked from the data: 1000 - 920 = +80 and 930 - 920 = +10 for positions 1 and 8, then
        ' 920 - 930 = -10 and 910 - 930 = -20 for positions 9 and 10.
        Assert.Contains("/SMM/PTS8.deltatocutoff|+10" & vbNullChar, sSent)
        Assert.Contains("/SMM/PTS9.deltatocutoff|-10" & vbNullChar, sSent)
        Assert.Contains("/SMM/PTS10.deltatocutoff|-20" & vbNullChar, sSent)

        Member(Of List(Of String))(f, "lstVizCommands").Clear()
        ' The same JSON a second time queues nothing, so only changed values reach Viz.
        CallPrivate(f, "ProcessPointsJSON", PointsJson)
        Assert.Empty(Member(Of List(Of String))(f, "lstVizCommands"))
        f.Dispose()
    End Sub

    <Fact>
    Public Sub NoDriverBelowCutoffOrCancelledWorkerSendNoDeltas()
        Dim f As frmMain = NewPointsForm()

        ' eight drivers and cutoff position 8: nobody below the cutoff
        CallPrivate(f, "ProcessPointsJSON", PointsJson(8))
        Assert.Contains("/SMM/PTS8.last_name|Eve" & vbNullChar, Queued(f))
        ' With nobody below the cutoff, no positive delta is queued at all.
        Assert.DoesNotContain("deltatocutoff|+", Queued(f))

        Member(Of List(Of String))(f, "lstVizCommands").Clear()
        ' The third argument marks the work as cancelled, and such a completion must queue
        ' nothing.
        CallPrivate(f, "bgw_DriverPoints_RunWorkerCompleted", f, New ComponentModel.RunWorkerCompletedEventArgs(Nothing, Nothing, True))
        Assert.Empty(Member(Of List(Of String))(f, "lstVizCommands"))
        f.Dispose()
    End Sub

    <Fact>
    Public Sub LoadJsonFileStopsPollingAndQueuesPoints()
        Dim f As frmMain = NewPointsForm()
        ' A unique name keeps repeated runs from reading each other's file.
        Dim sFile As String = IO.Path.Combine(IO.Path.GetTempPath, Guid.NewGuid.ToString("N") & ".json")
        IO.File.WriteAllText(sFile, PointsJson)
        Dim tmrPoints As Timer = Member(Of Timer)(f, "tmrReadDriverPoints")
        ' Enabled first, so the test can show that loading a file turns polling off.
        tmrPoints.Enabled = True
        ' A message box comes first; the file dialog's handler is queued inside it, before Answer,
        ' so it is waiting when the file dialog opens.
        OnNextDialog(Sub(oMessage)
                         OnNextDialog(Sub(oDialog) AnswerFile(oDialog, sFile))
                         Answer(oMessage)
                     End Sub)

        Handler(f, "LoadDriverPointsJSONFileToolStripMenuItem_Click")

        Assert.False(tmrPoints.Enabled)
        Assert.Contains("/SMM/PTS2.last_name|Eve_Jr" & vbNullChar, Queued(f))
        f.Dispose()
    End Sub

    <Fact>
    Public Sub WorkerReadsUrlWithCredentials()
        Dim iPort As Integer = FreePort()
        ' Basic authentication makes the listener hand the credentials to the server thread as an
        ' HttpListenerBasicIdentity.
        Dim oServer As New HttpListener With {.AuthenticationSchemes = AuthenticationSchemes.Basic}
        oServer.Prefixes.Add("http://127.0.0.1:" & iPort & "/")
        oServer.Start()
        Dim sCredentials As String = ""
        ' Serves a single request on a background thread, so the test process can still end if
        ' none arrives.
        Dim oServe As New Threading.Thread(Sub()
                                               Dim oContext As HttpListenerContext = oServer.GetContext()
                                               Dim oUser As HttpListenerBasicIdentity = CType(oContext.User.Identity, HttpListenerBasicIdentity)
                                               sCredentials = oUser.Name & ":" & oUser.Password
                                               Dim bJson As Byte() = Text.Encoding.UTF8.GetBytes(PointsJson)
                                               oContext.Response.ContentType = "application/json"
                                               oContext.Response.OutputStream.Write(bJson, 0, bJson.Length)
                                               oContext.Response.Close()
                                           End Sub)
        oServe.IsBackground = True
        oServe.Start()

        Dim f As frmMain = NewPointsForm()
        With f._Settings
            .SupportsDriverPoints = True
            .DriverPoints_URL = "http://127.0.0.1:" & iPort & "/points"
            .DriverPoints_Username = "graphics"
            .DriverPoints_Password = "s3cret"
        End With
        ' Starts the workers; the timer tick is then called by hand instead of waiting for its
        ' interval.
        LoadBehindLicence(f)
        Handler(f, "tmrReadDriverPoints_Tick")

        ' WaitUntil pumps messages so the worker's completion runs on the form thread; the ninth
        ' driver's delta appears only once the fetched JSON has been processed.
        Assert.True(WaitUntil(Function() Queued(f).Contains("/SMM/PTS9.deltatocutoff|-10"), 10000))
        ' The server received the username and password from the settings, joined by a colon.
        Assert.Equal("graphics:s3cret", sCredentials)
        oServer.Stop()
        ' Finish sets the cancel flags before disposing, so the worker loops stop.
        Finish(f)
    End Sub

    <Fact>
    Public Sub SettingsDialogStoresCredentialsAndBlankKeepsOld()
        Dim f As frmMain = NewForm()
        f._Settings.DriverPoints_Password = "old"
        OnNextDialog(Sub(oDialog)
                         Member(Of TextBox)(oDialog, "txtAPILogin_Username").Text = "graphics"
                         ' A single space counts as blank, so the old password stays while the
                         ' username changes.
                         Member(Of TextBox)(oDialog, "txtAPILogin_Password").Text = " "
                         Member(Of Button)(oDialog, "OK_Button").PerformClick()
                     End Sub)

        Handler(f, "DriverPointsSettingsToolStripMenuItem_Click")

        Assert.Equal("graphics", f._Settings.DriverPoints_Username)
        Assert.Equal("old", f._Settings.DriverPoints_Password)
        ' The handler also writes the settings file in the data folder, so the change survives a
        ' restart.
        Assert.Contains("<DriverPoints_Username>graphics</DriverPoints_Username>", IO.File.ReadAllText(IO.Path.Combine(DataFolder, "Settings", "ProgramSettings.pgm")))
        f.Dispose()
    End Sub

End Class
