Imports System.Runtime.InteropServices
Imports System.Xml.Serialization
Imports System.Xml
Imports System.IO
Imports System.Text
Imports Newtonsoft
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Grays out each race-field column and track-info label whose matching _Settings flag is
    ''' False. Columns are addressed by fixed index 0 to 17, so reordering dgvRaceField's columns
    ''' means changing these indices too. The method only ever sets Gray. It never restores another
    ''' color, so switching a flag back on does not undo an earlier graying.
    ''' </summary>
    Private Sub SetDataGridColumnBGColors()


        ' With no settings loaded, nothing is grayed and every column keeps its designer color.
        If _Settings IsNot Nothing Then
            If _Settings.iCurrentRacePosition = False Then
                dgvRaceField.Columns(0).DefaultCellStyle.ForeColor = Color.Gray
            End If

            If _Settings.iCurrentPracticePosition = False Then
                dgvRaceField.Columns(1).DefaultCellStyle.ForeColor = Color.Gray
            End If


            If _Settings.VehicleNumber = False Then
                dgvRaceField.Columns(2).DefaultCellStyle.ForeColor = Color.Gray
            End If


            If _Settings.VehicleRegistrationNumber = False Then
                dgvRaceField.Columns(3).DefaultCellStyle.ForeColor = Color.Gray
            End If

            If _Settings.DriverFirstName = False Then
                dgvRaceField.Columns(4).DefaultCellStyle.ForeColor = Color.Gray
            End If

            If _Settings.DriverLastName = False Then
                dgvRaceField.Columns(5).DefaultCellStyle.ForeColor = Color.Gray
            End If

            If _Settings.DriverNickName = False Then
                dgvRaceField.Columns(6).DefaultCellStyle.ForeColor = Color.Gray
            End If

            If _Settings.DriverNationality = False Then
                dgvRaceField.Columns(7).DefaultCellStyle.ForeColor = Color.Gray
            End If

            If _Settings.DriverAdditional = False Then
                dgvRaceField.Columns(8).DefaultCellStyle.ForeColor = Color.Gray
            End If

            If _Settings.Race_NumberOfLaps = False Then
                dgvRaceField.Columns(9).DefaultCellStyle.ForeColor = Color.Gray
            End If

            If _Settings.Race_TotalTime = False Then
                dgvRaceField.Columns(10).DefaultCellStyle.ForeColor = Color.Gray
            End If

            If _Settings.Pass_LastLapTime = False Then
                dgvRaceField.Columns(11).DefaultCellStyle.ForeColor = Color.Gray
            End If

            If _Settings.Pass_LastLapMPH = False Then
                dgvRaceField.Columns(12).DefaultCellStyle.ForeColor = Color.Gray
            End If

            If _Settings.TimeBehindLeader = False Then
                dgvRaceField.Columns(13).DefaultCellStyle.ForeColor = Color.Gray
            End If

            If _Settings.DeltaDriver = False Then
                dgvRaceField.Columns(14).DefaultCellStyle.ForeColor = Color.Gray
            End If

            If _Settings.Practice_BestLap = False Then
                dgvRaceField.Columns(15).DefaultCellStyle.ForeColor = Color.Gray
            End If

            If _Settings.Practice_BestLapTime = False Then
                dgvRaceField.Columns(16).DefaultCellStyle.ForeColor = Color.Gray
            End If

            If _Settings.Practice_BestLapMPH = False Then
                dgvRaceField.Columns(17).DefaultCellStyle.ForeColor = Color.Gray
            End If

            ' From here the flags control single labels in the track-info area rather than grid
            ' columns.
            If _Settings.RunID = False Then
                lblRunIDVal.ForeColor = Color.Gray
            End If

            If _Settings.RunDesc = False Then
                lblRunDescVal.ForeColor = Color.Gray
            End If

            If _Settings.RunClassID = False Then
                lblRunClassVal.ForeColor = Color.Gray
            End If

            If _Settings.TrackLength = False Then
                lblTrackLengthVal.ForeColor = Color.Gray
            End If

            If _Settings.TrackName = False Then
                lblTrackNameVal.ForeColor = Color.Gray
            End If

            If _Settings.LapsToGo = False Then
                lblLapsToGoVal.ForeColor = Color.Gray
            End If

            If _Settings.TimeToGo = False Then
                lblTimeToGoVal.ForeColor = Color.Gray
            End If

            If _Settings.TimeOfDay = False Then
                lblTimeOfDayVal.ForeColor = Color.Gray
            End If

            If _Settings.RaceTime = False Then
                lblRaceTimeVal.ForeColor = Color.Gray
            End If

            If _Settings.Flag = False Then
                lblFlagVal.ForeColor = Color.Gray
            End If

        End If


    End Sub
    ''' <summary>
    ''' Enables the polling and feeder timers for each data source only when its connection details
    ''' are filled in. RMonitor needs both an address and a port. Telemetry also needs a non-blank
    ''' TelemetryType. Blank values leave that source's timers off, so it is never contacted.
    ''' </summary>
    Private Sub StartTimers()
        If _Settings.RMonitorIPAddress.Trim <> "" And _Settings.RMonitorIPPort.Trim <> "" Then
            tmrRMonitorClientCheck.Enabled = True
            tmrRMonitorFeeder.Enabled = True
        End If

        ' ToLower has no effect on blankness; only emptiness after trimming decides this test.
        If _Settings.TelemetryType.ToLower.Trim <> "" Then
            If _Settings.TelemetryIPAddress.Trim <> "" And _Settings.TelemetryIPPort.Trim <> "" Then
                tmrTelemetryClientCheck.Enabled = True
                tmrTelemFeeder.Enabled = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Lays out the two grids below the track-info box, filling the width up to the side bar. The
    ''' remaining height is split 40/60 between driver info on top and the race field below.
    ''' </summary>
    Private Sub frmMain_SizeChanged(sender As Object, e As EventArgs) Handles MyBase.SizeChanged
        Dim iFormHeight As Integer
        Dim iSplitRegion As Integer
        Dim iSideBarY As Integer
        Dim iSideBarX As Integer
        Dim iDriverInfoY As Integer
        Dim iRaceFieldY As Integer
        Dim iAdjustment As Integer

        iSideBarY = gbxTrackInfo.Location.Y + gbxTrackInfo.Size.Height
        iFormHeight = Me.Height
        ' Ends 5 pixels short of the side bar so the grids do not overlap it.
        iSideBarX = gbxSideBar.Location.X - 5
        iAdjustment = 30

        iSplitRegion = iFormHeight - iSideBarY

        ' Integer times Double is rounded back to Integer on assignment. For example, a form
        ' height of 800 with the track-info box ending at 200 gives a split of 600, so 240 for
        ' driver info and 360 for the race field.
        iDriverInfoY = iSplitRegion * 0.4
        iRaceFieldY = iSplitRegion * 0.6

        dgvDriverInfo.Location = New Point(0, iSideBarY)
        dgvDriverInfo.Size = New Size(iSideBarX, iDriverInfoY)

        ' The race field starts where the driver grid ends, and its height is cut by 30 pixels
        ' (360 becomes 330 in the example above).
        dgvRaceField.Location = New Point(0, iSideBarY + iDriverInfoY)
        dgvRaceField.Size = New Size(iSideBarX, iRaceFieldY - iAdjustment)

        Me.Refresh()


    End Sub

    ''' <summary>
    ''' Decides whether the program may run, returning True only for a valid license and otherwise
    ''' putting a reason in sReturnMessage. The license file holds either a trial end date or a
    ''' numeric unlock code, and a rejected file is deleted. With no file, each MAC address is
    ''' checked online, and if none yields a license the user is asked to type a key. Some paths
    ''' return False with sReturnMessage left empty, for example when no MAC addresses are found.
    ''' </summary>
    Private Function LicenseCheck(ByRef sReturnMessage As String) As Boolean
        ' _LicensePath is a field, so an already-set folder is kept and only a blank one falls
        ' back to the per-user local application data settings folder.
        If _LicensePath = "" Then
            _LicensePath = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) + "\RaceDataViewer\Settings"
        End If

        If Not Directory.Exists(_LicensePath) Then Directory.CreateDirectory(_LicensePath)

        ' From here on _LicensePath names the license file itself, not the folder.
        _LicensePath = _LicensePath & "\lpcfg32.dll"

        If File.Exists(_LicensePath) Then
            Dim sFileContent As String
            sFileContent = File.ReadAllText(_LicensePath)
            ' A file that is empty or only whitespace is deleted and reported with ErrorCode 105.
            If sFileContent.Trim <> "" Then
                sFileContent = sFileContent.Trim
                ' Content with a slash, backslash or dash is treated as a trial end date; anything
                ' else must be a numeric unlock code.
                If sFileContent.Contains("/") Or sFileContent.Contains("\") Or sFileContent.Contains("-") Then
                    ' The trial date is copied into the settings and saved before the day-count
                    ' check below changes DayOfLastEXE.
                    _Settings.SoftwareTempLicense = sFileContent.Trim.ToUpper
                    SaveGlobProgramSettings()
                    'Read application days
                    Dim startDate As DateTime = New DateTime(1970, 1, 1)
                    ' Rebuilding today's date from its year, month and day drops the time, so
                    ' differenceInDays.TotalDays is a whole number of days since startDate.
                    Dim dtCurrentDate As DateTime = New DateTime(Now.Date.Year.ToString, Now.Date.Month.ToString, Now.Date.Day.ToString)
                    Dim differenceInDays As TimeSpan = dtCurrentDate - startDate

                    ' DayOfLastEXE guards against the clock being set back. The value 255 means no
                    ' day is recorded yet. A stored count above 255 that is later than today fails
                    ' with ErrorCode 101. Example: stored 19800 and today 19790 deletes the file,
                    ' while today 19805 just records 19805. Values below 255 are left as they are.
                    ' These updates are not saved here; they reach disk on the next
                    ' SaveGlobProgramSettings call, such as at form closing.
                    If _Settings.DayOfLastEXE > 255 Then
                        If _Settings.DayOfLastEXE > differenceInDays.TotalDays Then
                            File.Delete(_LicensePath)
                            sReturnMessage = "Invalid License [ErrorCode 101]"
                            Return False
                        Else
                            _Settings.DayOfLastEXE = differenceInDays.TotalDays
                        End If

                    ElseIf _Settings.DayOfLastEXE = 255 Then
                        _Settings.DayOfLastEXE = differenceInDays.TotalDays
                    End If

                    ' TrialPeriodValid compares calendar days, so the trial still works on its end
                    ' day and fails with ErrorCode 102 from the day after.
                    If TrialPeriodValid(sFileContent) Then
                        Return True
                    Else
                        File.Delete(_LicensePath)
                        sReturnMessage = "Invalid License [ErrorCode 102]"
                        Return False
                    End If

                Else

                    Dim iLicenseCode As Integer = -1
                    Dim bIsError As Boolean = False
                    Try
                        ' Assigning a String to an Integer converts implicitly. Text that is not a
                        ' number throws, which sets bIsError and leads to ErrorCode 103.
                        iLicenseCode = sFileContent
                    Catch ex As Exception
                        bIsError = True
                    End Try
                    If bIsError Then
                        Try
                            File.Delete(_LicensePath)
                        Catch ex As Exception

                        End Try
                        sReturnMessage = "Invalid License [ErrorCode 103]"
                        Return False
                    Else
                        ' A code of 0 reaches no branch below, so the function ends returning
                        ' False with an empty message. Negative codes never get here, because
                        ' their dash sends them to the trial branch.
                        If iLicenseCode > 0 Then
                            ' The code must match one of this machine's MAC addresses. On success
                            ' the stored trial date is cleared from SoftwareTempLicense.
                            If myClsUnlock.Validate_UnlockAgainstAllMACs(iLicenseCode) Then

                                _Settings.SoftwareTempLicense = ""
                                SaveGlobProgramSettings()
                                Return True


                            Else
                                Try
                                    File.Delete(_LicensePath)
                                Catch
                                End Try
                                sReturnMessage = "Invalid License [ErrorCode 104]"
                                Return False
                            End If
                        End If
                    End If
                End If

            Else
                Try
                    File.Delete(_LicensePath)
                Catch ex As Exception


                End Try
                sReturnMessage = "Invalid License [ErrorCode 105]"
                Return False
            End If
        Else
            'check for license online
            Dim sMACList(-1) As String
            Dim sSendResult As String = ""
            Dim sError As String = ""
            ' Without a license file, each non-blank MAC is tried online in turn. The first
            ' non-empty reply is written as the license file and the user is told to restart. This
            ' run still returns False, and the next start reads the file through the branches
            ' above.
            If myClsUnlock.GetMACs(sMACList) Then
                If sMACList IsNot Nothing AndAlso sMACList.Length > 0 Then
                    Dim sMACToCheck As String = ""
                    For Each sMACToCheck In sMACList
                        If sMACToCheck.Trim.ToUpper <> "" Then
                            sSendResult = ""
                            sError = ""
                            If myClsUnlock.CheckLicenseOnline(sSendResult, sMACToCheck.Trim.ToUpper, sError) Then
                                If sSendResult.Trim <> "" Then
                                    File.WriteAllText(_LicensePath, sSendResult)
                                    _Settings.LastCallHomeDate = Now.Date.AddDays(-1)
                                    SaveGlobProgramSettings()
                                    sReturnMessage = "License was retrieved. Please restart application."
                                    Return False
                                End If
                            Else
                                sSendResult = "ASK"
                            End If
                        End If
                    Next

                    ' Overwriting sSendResult means the key prompt below always appears once no
                    ' online reply produced a license, whatever the loop left in it.
                    sSendResult = "ASK"
                    If sSendResult = "ASK" Or sSendResult = "" Then
                        If sMACList IsNot Nothing AndAlso sMACList.Length >= 1 AndAlso sMACList(0) IsNot Nothing Then
                            ' The first MAC is shown as the System ID. A blank or cancelled entry,
                            ' a non-numeric one, or a key that fails validation all return False
                            ' without a message.
                            Dim sLicenseKey As String = InputBox("Enter License Key." & vbNewLine & "System ID: " & sMACList(0).Trim.ToUpper, "License Key Not Found", "", 640, 0)
                            If sLicenseKey.Trim <> "" Then
                                If IsNumeric(sLicenseKey) Then
                                    Dim iLicenseCode As Integer = 0
                                    Dim bIsError As Boolean = False
                                    Try
                                        ' IsNumeric also accepts numbers too large for an Integer,
                                        ' so this conversion can still throw; that case returns
                                        ' False too.
                                        iLicenseCode = CType(sLicenseKey.Trim.ToUpper, Integer)
                                    Catch ex As Exception
                                        Return False
                                    End Try
                                    If bIsError Then
                                        Return False
                                    End If
                                    If myClsUnlock.Validate_UnlockAgainstAllMACs(iLicenseCode) Then
                                        ' Storing the accepted key lets later starts validate it
                                        ' from the file through the numeric-code branch.
                                        File.WriteAllText(_LicensePath, sLicenseKey.Trim.ToUpper)
                                        Return True

                                    Else
                                        Return False
                                    End If
                                Else
                                    Return False
                                End If

                            Else
                                Return False
                            End If

                        End If
                    End If

                End If

            End If

        End If

    End Function
    ''' <summary>
    ''' Handler for the unlock component's LicenseGenerationError event; the message is discarded.
    ''' </summary>
    Private Sub myClsUnlock_LicenseGenerationError(ByVal msg As String) Handles myClsUnlock.LicenseGenerationError

    End Sub
    ''' <summary>
    ''' Returns False once today is after EndDate, and also when EndDate cannot be parsed. Only the
    ''' date part of Now is compared, so an end date equal to today gives Compare = 0 and is still
    ''' valid. Parse throws on bad text before the comparison, which converts EndDate again through
    ''' CType.
    ''' </summary>
    Private Function TrialPeriodValid(ByVal EndDate As String) As Boolean
        Try
            Dim dtTrialPeriodEndDate As DateTime = DateTime.Parse(EndDate)
            If Date.Compare(Now.Date, CType(EndDate, Date)) > 0 Then
                Return False
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Appends a message to the on-screen log list and to the file at _sApplicationLogPath. The
    ''' list is emptied once it holds more than 10001 entries, so it never exceeds 10002, while the
    ''' file keeps growing. bError only adds an "ERROR! " prefix in the list; the file line is
    ''' written without it. File write failures are swallowed, so logging never throws to the
    ''' caller.
    ''' </summary>
    Private Sub LOG(ByVal sMSG As String, ByVal bError As Boolean)
        If lstLogs.Items.Count > 10001 Then
            lstLogs.Items.Clear()
        End If
        Dim sPrefix As String = ""
        If bError Then
            sPrefix = "ERROR! "
        Else
            sPrefix = ""
        End If
        lstLogs.Items.Add(sPrefix & sMSG)
        ' Selecting the last item scrolls the list to the newest message.
        lstLogs.SelectedIndex = lstLogs.Items.Count - 1

        Try
            My.Computer.FileSystem.WriteAllText(_sApplicationLogPath, sMSG & vbNewLine, True)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Clears only the on-screen list; the log file is left as it is.
    ''' </summary>
    Private Sub cmsClearLog_Click(sender As Object, e As EventArgs) Handles cmsClearLog.Click
        lstLogs.Items.Clear()
    End Sub
    ''' <summary>
    ''' Start-up sequence for the main form: it asks for a location name if none is stored, then
    ''' runs the license check. Only a passing check goes on to the settings-driven UI, host
    ''' loading, the optional reload of the last race, the timers and the background workers. On
    ''' failure the reason is shown and none of these start, so the form stays open but idle.
    ''' </summary>
    Private Sub frmMain_SetUI()

        SetDataGridColumnBGColors()
        If _Settings IsNot Nothing Then
            If _Settings.SystemName = "" Then
                ' A cancelled prompt returns an empty string, which is saved as-is, so the prompt
                ' appears again on the next start.
                Dim _SystemNameResult As String = InputBox("Please name this location", "Location Name Needed")

                _Settings.SystemName = _SystemNameResult
                SaveGlobProgramSettings()
            End If
        End If

        Dim sMessage As String = ""
        If LicenseCheck(sMessage) Then
            MatchUIToSettings()
            LoadVizRT_Hosts()

            'ask to load last used field of drivers
            Dim sLocation As String = _sDriverListFolder & "\field.xml"
            ' The reload is offered only when field.xml exists. Track, driver and field data are
            ' then read in that order.
            If File.Exists(sLocation) Then


                'ASK
                Dim MsgBoxRes As MsgBoxResult = MsgBox("Would you like to load the previous Race Info?", MsgBoxStyle.OkCancel, "Load Last Field")
                If MsgBoxRes = MsgBoxResult.Ok Or MsgBoxRes = MsgBoxResult.Yes Then
                    ReadLastTrackInfo()
                    ReadLastDriverInfo()
                    ReadLastRaceField()
                End If

            End If
            ' Timers are enabled only after any reload has finished.
            StartTimers()


            ' The IsBusy checks matter because RunWorkerAsync on a BackgroundWorker that is
            ' already running throws.
            If bgw_Xmit_TCP.IsBusy = False Then
                bgw_Xmit_TCP.RunWorkerAsync()
            End If


            If bgw_XMitLog.IsBusy = False Then
                bgw_XMitLog.RunWorkerAsync()
            End If

            If bgw_RMonitorLog.IsBusy = False Then
                bgw_RMonitorLog.RunWorkerAsync()
            End If

            If bgw_TelemetryLog.IsBusy = False Then
                bgw_TelemetryLog.RunWorkerAsync()
            End If

            ' Driver points are polled only when the settings mark them as supported.
            If _Settings.SupportsDriverPoints Then
                tmrReadDriverPoints.Enabled = True


            End If

        Else
            ' sMessage can be empty on some failing paths, giving an error box with no text.
            MsgBox(sMessage, MsgBoxStyle.Critical, "License Error")

        End If

    End Sub
    ''' <summary>
    ''' Saves settings, drivers, field and track info first, then removes output hosts, disconnects
    ''' inputs and stops timers and workers. Primary and backup hosts follow the same protocol rule.
    ''' "udp" in any case uses RemoveUdpHost, and every other value, including empty, is treated as
    ''' TCP.
    ''' </summary>
    Private Sub frmMain_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        SaveGlobProgramSettings()
        SaveDrivers()
        SaveField()
        SaveTrackInfo()
        If _Settings.Viz_Primary_IPAddress.Trim <> "" Then
            If _Settings.Viz_Protocol <> "" Then
                If _Settings.Viz_Protocol.ToLower = "tcp" Then
                    _SendToSMM_TCP.RemoveTcpHost(_Settings.Viz_Primary_IPAddress.Trim)
                ElseIf _Settings.Viz_Protocol.ToLower = "udp" Then
                    _SendToSMM_TCP.RemoveUdpHost(_Settings.Viz_Primary_IPAddress.Trim)
                Else
                    _SendToSMM_TCP.RemoveTcpHost(_Settings.Viz_Primary_IPAddress.Trim)
                End If
            Else
                _SendToSMM_TCP.RemoveTcpHost(_Settings.Viz_Primary_IPAddress.Trim)
            End If
        End If

        If Not _Settings.Viz_Backup_IPAddress.Trim = "" Then
            If _Settings.Viz_Protocol <> "" Then
                If _Settings.Viz_Protocol.ToLower = "tcp" Then
                    _SendToSMM_TCP.RemoveTcpHost(_Settings.Viz_Backup_IPAddress.Trim)
                ElseIf _Settings.Viz_Protocol.ToLower = "udp" Then
                    _SendToSMM_TCP.RemoveUdpHost(_Settings.Viz_Backup_IPAddress.Trim)
                Else
                    _SendToSMM_TCP.RemoveTcpHost(_Settings.Viz_Backup_IPAddress.Trim)
                End If
            Else
                _SendToSMM_TCP.RemoveTcpHost(_Settings.Viz_Backup_IPAddress.Trim)
            End If
        End If

        ' Cleanup runs only after both hosts have been removed from _SendToSMM_TCP.
        _SendToSMM_TCP.Cleanup()

        If tcpRMonitor.Connected Then
            tcpRMonitor.Disconnect()
        End If

        tmrRMonitorClientCheck.Stop()
        tmrRMonitorClientCheck.Enabled = False

        tmrRMonitorFeeder.Enabled = False

        If tcpTelemetry.Connected Then
            tcpTelemetry.Disconnect()
        End If

        tmrTelemetryClientCheck.Stop()
        tmrTelemetryClientCheck.Enabled = False


        tmrTelemFeeder.Enabled = False


        ' Each worker is told to stop through both CancelAsync and its own cancel flag field.
        bgw_TelemetryLog.CancelAsync()
        bgw_TelemetryLogCancel = True

        bgw_RMonitorLog.CancelAsync()
        bgw_RMonitorLogCancel = True

        bgw_TelemetryLog.CancelAsync()
        bgw_TelemetryLogCancel = True


        bgw_Xmit_TCP.CancelAsync()
        bgw_XmitTCPCancel = True


        bgw_XMitLog.CancelAsync()
        bgw_XMitLogCancel = True

        tmrReadDriverPoints.Stop()
        tmrReadDriverPoints.Enabled = False
        bgw_DriverPoints.CancelAsync()
        bgw_DriverPointsCancel = True

        ' Pumps messages until the four listed workers are no longer busy, so their completion
        ' events can run on the UI thread meanwhile. The loop has no time limit, so closing waits
        ' as long as any of them runs.
        Do While Not bgw_RMonitorLog.IsBusy = False Or Not bgw_TelemetryLog.IsBusy = False Or Not bgw_Xmit_TCP.IsBusy = False Or Not bgw_XMitLog.IsBusy = False
            Application.DoEvents()
        Loop


    End Sub


    ''' <summary>
    ''' Writes the whole _Settings object as indented UTF-8 XML to ProgramSettings.pgm in the
    ''' per-user settings folder, creating the folder first. FileMode.Create truncates any existing
    ''' file, so each save replaces the last one. If the serializer cannot be built for the settings
    ''' type, the method returns without touching the file.
    ''' </summary>
    Public Sub SaveGlobProgramSettings()


        'create new directory
        'create dir if it doesn't exisit

        Dim sLocation As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) + "\RaceDataViewer\Settings"
        If Not Directory.Exists(sLocation) Then Directory.CreateDirectory(sLocation)

        sLocation = sLocation + "\ProgramSettings.pgm"

        'SERIALIZE SETTINGS
        '________________________________________________________________________

        'create the serializer based on myServer object
        Dim ser As XmlSerializer = Nothing
        Dim bError As Boolean = False
        Try
            ser = New XmlSerializer(_Settings.GetType)
        Catch ex As Exception
            bError = True
        End Try

        If bError = False Then
            'create the stream to write
            Dim FS As New FileStream(sLocation, System.IO.FileMode.Create)
            If ser IsNot Nothing And FS IsNot Nothing Then
                'Create the xmltextwriter to write the xml.
                Using xmlTextWriter As New XmlTextWriter(FS, Encoding.UTF8)
                    xmlTextWriter.Formatting = Formatting.Indented
                    'serialize my data
                    ser.Serialize(xmlTextWriter, _Settings)

                    'flush the file
                    xmlTextWriter.Flush()
                    xmlTextWriter.Close()
                End Using
            End If
        End If

    End Sub

    ''' <summary>
    ''' Loads ProgramSettings.pgm into _Settings through XmlSerializer and Clone. A missing file
    ''' leaves _Settings unchanged. If deserializing fails, oInSettings still holds the freshly
    ''' constructed clsSettings, so _Settings is replaced from those defaults. The return value is
    ''' always True.
    ''' </summary>
    Public Function ReadGlobProgramSettings() As Boolean
        Dim sPath As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) + "\RaceDataViewer\Settings\ProgramSettings.pgm"
        If File.Exists(sPath) Then
            Dim FS As StreamReader = Nothing
            Dim oInSettings As New clsSettings

            'create the xerializer based on server object
            Dim ser As XmlSerializer = Nothing
            Try
                ser = New XmlSerializer(oInSettings.GetType)
                'create the reader
                FS = New StreamReader(sPath)

                'import the xml into a new server object
                oInSettings = DirectCast(ser.Deserialize(FS), clsSettings)
                FS.Close()
                FS.Dispose()
            Catch ex As Exception
                If ex.Message IsNot Nothing Then
                End If
                If FS IsNot Nothing Then FS.Close()
            End Try

            If oInSettings IsNot Nothing Then
                _Settings = DirectCast(oInSettings.Clone, clsSettings)

            End If

        End If
        Return True
    End Function
    ''' <summary>
    ''' Syncs the telemetry checkboxes with _Settings: they are enabled and filled from the Car
    ''' flags when a telemetry type is set, otherwise disabled and cleared. Each checkbox's
    ''' CheckedChanged handler writes back to _Settings, so clearing them here also leaves the
    ''' matching Car flags False.
    ''' </summary>
    Private Sub MatchUIToSettings()

        If _Settings IsNot Nothing Then

            If _Settings.TelemetryType <> "" Then
                'Enable telemetry options groupbox
                gbxTelemetryOptions.Enabled = True
                chkTelem_IncludeBreak.Checked = _Settings.CarBreak
                chkTelem_IncludeRPM.Checked = _Settings.CarRPM
                chkTelem_IncludeSpeed.Checked = _Settings.CarSpeed
                chkTelem_IncludeSteering.Checked = _Settings.CarSteering
                chkTelem_IncludeThrottle.Checked = _Settings.CarThrottle
            Else
                'Enable telemetry options groupbox
                gbxTelemetryOptions.Enabled = False
                chkTelem_IncludeBreak.Checked = False
                chkTelem_IncludeRPM.Checked = False
                chkTelem_IncludeSpeed.Checked = False
                chkTelem_IncludeSteering.Checked = False
                chkTelem_IncludeThrottle.Checked = False
            End If

        End If

    End Sub

    ''' <summary>
    ''' Edits the driver-points credentials in a dialog. They are trimmed and saved to disk only
    ''' when the dialog returns OK or Yes; otherwise _Settings is untouched.
    ''' </summary>
    Private Sub DriverPointsSettingsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DriverPointsSettingsToolStripMenuItem.Click
        If _Settings IsNot Nothing Then
            Dim myPointsSettingsDia As New diaPointsSettings
            myPointsSettingsDia.sUsername = _Settings.DriverPoints_Username
            myPointsSettingsDia.sPassword = _Settings.DriverPoints_Password
            Dim myResult As DialogResult = myPointsSettingsDia.ShowDialog(Me)
            If myResult = Windows.Forms.DialogResult.OK Or myResult = Windows.Forms.DialogResult.Yes Then
                With _Settings
                    .DriverPoints_Username = myPointsSettingsDia.sUsername.Trim
                    .DriverPoints_Password = myPointsSettingsDia.sPassword.Trim
                End With
                SaveGlobProgramSettings()

            End If

        End If

    End Sub

    Private Sub OpenProgramSettingsFolderToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OpenProgramSettingsFolderToolStripMenuItem.Click
        ' Opens in the system shell the per-user folder that holds the settings and license files.
        System.Diagnostics.Process.Start(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) + "\RaceDataViewer\Settings")

    End Sub
    ''' <summary>
    ''' This and the other four checkbox handlers copy the state straight into _Settings without
    ''' saving; it reaches disk on the next SaveGlobProgramSettings call.
    ''' </summary>
    Private Sub chkTelem_IncludeBreak_CheckedChanged(sender As Object, e As EventArgs) Handles chkTelem_IncludeBreak.CheckedChanged
        _Settings.CarBreak = chkTelem_IncludeBreak.Checked

    End Sub

    Private Sub chkTelem_IncludeRPM_CheckedChanged(sender As Object, e As EventArgs) Handles chkTelem_IncludeRPM.CheckedChanged
        _Settings.CarRPM = chkTelem_IncludeRPM.Checked

    End Sub

    Private Sub chkTelem_IncludeSpeed_CheckedChanged(sender As Object, e As EventArgs) Handles chkTelem_IncludeSpeed.CheckedChanged
        _Settings.CarSpeed = chkTelem_IncludeSpeed.Checked

    End Sub

    Private Sub chkTelem_IncludeThrottle_CheckedChanged(sender As Object, e As EventArgs) Handles chkTelem_IncludeThrottle.CheckedChanged
        _Settings.CarThrottle = chkTelem_IncludeThrottle.Checked

    End Sub


    Private Sub chkTelem_IncludeSteering_CheckedChanged(sender As Object, e As EventArgs) Handles chkTelem_IncludeSteering.CheckedChanged
        _Settings.CarSteering = chkTelem_IncludeSteering.Checked

    End Sub

    ''' <summary>
    ''' Writes _Drivers, wrapped in clsSaveDrivers, as indented UTF-8 XML. The target is
    ''' sFileFullPath or, when that is blank, drivers.xml in the driver-list folder. An empty list
    ''' returns at once, so it never overwrites an existing file. Otherwise FileMode.Create replaces
    ''' any file at the path.
    ''' </summary>
    Public Sub SaveDrivers(Optional ByVal sFileFullPath As String = "")
        If _Drivers.Count <= 0 Then Exit Sub

        Dim mySavedDrivers As New clsSaveDrivers
        mySavedDrivers.DriverList = _Drivers

        If Not Directory.Exists(_sDriverListFolder) Then Directory.CreateDirectory(_sDriverListFolder)

        If sFileFullPath.Trim = "" Then
            sFileFullPath = _sDriverListFolder & "\drivers.xml"
        End If

        'create the serializer based on myServer object
        Dim ser As XmlSerializer = Nothing
        Dim bError As Boolean = False
        Try
            ser = New XmlSerializer(mySavedDrivers.GetType)
        Catch ex As Exception
            bError = True
        End Try

        If bError = False Then
            'create the stream to write
            Dim FS As New FileStream(sFileFullPath, System.IO.FileMode.Create)
            If ser IsNot Nothing And FS IsNot Nothing Then
                'Create the xmltextwriter to write the xml.
                Using xmlTextWriter As New XmlTextWriter(FS, Encoding.UTF8)
                    xmlTextWriter.Formatting = Formatting.Indented
                    'serialize my data
                    ser.Serialize(xmlTextWriter, mySavedDrivers)

                    'flush the file
                    xmlTextWriter.Flush()
                    xmlTextWriter.Close()
                End Using
            End If
        End If

    End Sub

    ''' <summary>
    ''' Loads a driver list file into _Drivers and the driver grid, returning False only when the
    ''' file cannot be read as clsSaveDrivers. A missing file changes nothing and still returns
    ''' True.
    ''' </summary>
    Public Function ReadDrivers(ByVal sPath As String) As Boolean
        If File.Exists(sPath) Then
            Dim FS As StreamReader = Nothing
            Dim mySavedDrivers As New clsSaveDrivers

            'create the xerializer based on server object
            Dim ser As XmlSerializer = Nothing
            Try
                ser = New XmlSerializer(mySavedDrivers.GetType)
                'create the reader
                FS = New StreamReader(sPath)

                'import the xml into a new server object
                mySavedDrivers = DirectCast(ser.Deserialize(FS), clsSaveDrivers)
                FS.Close()
                FS.Dispose()
            Catch ex As Exception
                If ex.Message IsNot Nothing Then

                End If
                ' A file that is no driver list leaves the current list as it is.
                If FS IsNot Nothing Then FS.Close()
                Return False
            End Try

            ' Grid and list are reset only after a successful read, so the old data stays until
            ' then.
            dgvDriverInfo.Rows.Clear()
            _Drivers = New List(Of clsDriver)

            If mySavedDrivers IsNot Nothing Then
                _Drivers = mySavedDrivers.DriverList

                If Not _Drivers Is Nothing Then
                    For iIndex As Integer = 0 To _Drivers.Count - 1
                        If _Drivers(iIndex) IsNot Nothing Then
                            ' Selection state is not taken from the file; every loaded driver
                            ' starts unselected.
                            _Drivers(iIndex).DriverSelected = False

                            CleanOddCharacters(_Drivers(iIndex).DriverFirstName)
                            CleanOddCharacters(_Drivers(iIndex).DriverLastName)

                            ' A headshot image name is filled in only when none is stored and both
                            ' names are non-empty after cleaning.
                            If _Drivers(iIndex).DriverImageName = "" AndAlso _Drivers(iIndex).DriverFirstName <> "" And _Drivers(iIndex).DriverLastName <> "" Then
                                ReturnHeadshotImageName(_Drivers(iIndex).DriverFirstName, _Drivers(iIndex).DriverLastName, _Drivers(iIndex).DriverImageName)
                            End If
                        End If
                    Next
                End If

                PopulateDriverInfoDatagrid(_Drivers)



            End If

        End If
        Return True
    End Function


    ''' <summary>
    ''' Lets the user pick a driver list, starting in the driver-list folder.
    ''' _LastUsedDriverListFullPath changes only when ReadDrivers returns True.
    ''' </summary>
    Private Sub OpenDriverListToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OpenDriverListToolStripMenuItem.Click
        Dim OpenFileDia As New OpenFileDialog
        OpenFileDia.InitialDirectory = _sDriverListFolder

        Dim dtRes As DialogResult = OpenFileDia.ShowDialog(Me)
        If dtRes = Windows.Forms.DialogResult.OK Or dtRes = Windows.Forms.DialogResult.Yes Then
            If ReadDrivers(OpenFileDia.FileName) Then
                _LastUsedDriverListFullPath = OpenFileDia.FileName
            End If

        End If
        OpenFileDia.Dispose()
        OpenFileDia = Nothing
    End Sub

    Private Sub SaveDriverListAsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveDriverListAsToolStripMenuItem.Click
        SaveDriverListAs()

    End Sub
End Class
