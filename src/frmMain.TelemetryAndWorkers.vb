Imports System.ComponentModel
Imports System.Threading
Imports System.IO

Imports Vizrt.VizCommunication
Imports Newtonsoft.Json

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' RMonitor client events are raised off the form's thread, so the state change is queued to
    ''' _tcpRMonitorConnection with BeginInvoke; any exception from that call, such as one while the
    ''' form has no window handle, is swallowed and the state change is dropped.
    ''' </summary>
    Private Sub tcpRMonitor_onDisconnect() Handles tcpRMonitor.onDisconnect
        Dim d As New _tcpRMonitorConnection_Delegate(AddressOf _tcpRMonitorConnection)
        Try
            Me.BeginInvoke(d, TCPConnectionState._Disconnected)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Errors go to the same handler with the _Error state; the Description text is not passed on.
    ''' </summary>
    Private Sub tcpRMonitor_onError(ByVal Description As String) Handles tcpRMonitor.onError
        Dim d As New _tcpRMonitorConnection_Delegate(AddressOf _tcpRMonitorConnection)
        Try
            Me.BeginInvoke(d, TCPConnectionState._Error)
        Catch ex As Exception

        End Try
    End Sub

    '/////////////////////////////////////////////////////////////////////////////Telemetry TCP

    Private Sub _TelemByteArray(ByVal b As Byte())
        ' Runs on the form's thread via BeginInvoke from tcpTelemetry_onDataArrival; each received
        ' buffer becomes one entry that tmrTelemFeeder_Tick later takes from the front.
        lTelemetryPackets.Add(b)
    End Sub

    ''' <summary>
    ''' The timer is disabled while it works, so a tick cannot start before the current packet has
    ''' been fed, and it is re-enabled at the end; at most one queued packet is consumed per tick,
    ''' oldest first.
    ''' </summary>
    Private Sub tmrTelemFeeder_Tick(sender As Object, e As EventArgs) Handles tmrTelemFeeder.Tick
        tmrTelemFeeder.Enabled = False
        If lTelemetryPackets IsNot Nothing Then
            If lTelemetryPackets.Count > 0 Then
                Dim bData As Byte() = lTelemetryPackets.Item(0)
                lTelemetryPackets.RemoveAt(0)
                For Each b As Byte In bData
                    ' The telemetry type is rechecked for every byte: a value containing "nascar"
                    ' goes to TelemParser, one containing "indy" goes to TelemParser_Indy, and any
                    ' other value drops the packet's bytes. The test is a substring match, so
                    ' "NASCAR Cup" also matches.
                    If _Settings.TelemetryType.ToLower.Trim.Contains("nascar") Then
                        TelemParser.PassByte(b)
                    ElseIf _Settings.TelemetryType.ToLower.Trim.Contains("indy") Then
                        TelemParser_Indy.PassByte(b)
                    End If
                Next
            End If
        End If
        tmrTelemFeeder.Enabled = True
    End Sub

    ''' <summary>
    ''' Brake, RPM, speed and throttle come from either parser. Each parser event fills exactly one
    ''' field of Transmit_TelmetryInfo, so one call builds at most one command segment.
    ''' </summary>
    Private Sub TelemParser_CarBreak(ByVal value As String) Handles TelemParser.CarBreak, TelemParser_Indy.CarBreak
        Transmit_TelmetryInfo(value, "", "", "", "", "", False)
    End Sub

    Private Sub TelemParser_CarRPM(ByVal value As String) Handles TelemParser.CarRPM, TelemParser_Indy.CarRPM
        Transmit_TelmetryInfo("", value, "", "", "", "", False)
    End Sub

    Private Sub TelemParser_CarSpeed(ByVal value As String) Handles TelemParser.CarSpeed, TelemParser_Indy.CarSpeed
        Transmit_TelmetryInfo("", "", value, "", "", "", False)
    End Sub

    Private Sub TelemParser_CarThrottle(ByVal value As String) Handles TelemParser.CarThrottle, TelemParser_Indy.CarThrottle
        Transmit_TelmetryInfo("", "", "", value, "", "", False)
    End Sub

    ''' <summary>
    ''' Steering and gear are raised only by the Indy parser.
    ''' </summary>
    Private Sub TelemParser_Indy_CarSteering(ByVal value As String) Handles TelemParser_Indy.CarSteering
        Transmit_TelmetryInfo("", "", "", "", value, "", False)
    End Sub

    Private Sub TelemParser_Indy_CarGear(ByVal value As String) Handles TelemParser_Indy.CarGear
        Transmit_TelmetryInfo("", "", "", "", "", value, False)
    End Sub

    ''' <summary>
    ''' Builds one string from a "/SMM/&lt;field&gt;|&lt;value&gt;" segment per field, each ending
    ''' with a NUL character, and queues it for both the sender and the log writer. A field is
    ''' included only when its setting is on, the value is not blank, and either bForceUpdate is set
    ''' or the trimmed lower-case value differs from the value last sent for that field in
    ''' _lastSentSelectedDriverInfo. Values are sent trimmed and lower-cased.
    ''' </summary>
    Private Sub Transmit_TelmetryInfo(Optional ByVal CarBrake As String = "", _
                                     Optional ByVal CarRPM As String = "", _
                                     Optional ByVal CarSpeed As String = "", _
                                     Optional ByVal CarThrottle As String = "", _
                                     Optional ByVal CarSteering As String = "", _
                                     Optional ByVal CarGear As String = "", _
                                     Optional ByVal bForceUpdate As Boolean = False)

        Dim sCmd As String = ""
        ' Example: brake " ON " after a last sent "on" is skipped, while "OFF" adds
        ' "/SMM/CarBrake|off" plus NUL and stores "off". NULL is sent as "-" but stored as "null",
        ' so a repeated NULL is not resent.
        If _Settings.CarBreak AndAlso CarBrake.Trim.ToLower <> "" AndAlso (CarBrake.Trim.ToLower <> _lastSentSelectedDriverInfo.CarBreak.Trim.ToLower Or bForceUpdate) Then
            Dim sCmd2 As String = ""
            If CarBrake.Trim.ToUpper = "NULL" Then
                sCmd2 = "/SMM/CarBrake" & "|" & "-" & Chr(0)
            Else
                sCmd2 = "/SMM/CarBrake" & "|" & CarBrake.Trim.ToLower & Chr(0)
            End If
            sCmd += sCmd2
            _lastSentSelectedDriverInfo.CarBreak = CarBrake.Trim.ToLower
        End If
        If _Settings.CarRPM AndAlso CarRPM.Trim.ToLower <> "" AndAlso (CarRPM.Trim.ToLower <> _lastSentSelectedDriverInfo.CarRPM.Trim.ToLower Or bForceUpdate) Then
            Dim sCmd2 As String = ""
            If CarRPM.ToUpper = "NULL" Then
                sCmd2 = "/SMM/CarRPM" & "|" & "-" & Chr(0)
            Else
                sCmd2 = "/SMM/CarRPM" & "|" & CarRPM.Trim.ToLower & Chr(0)
            End If
            sCmd += sCmd2
            _lastSentSelectedDriverInfo.CarRPM = CarRPM.Trim.ToLower
        End If
        If _Settings.CarGear AndAlso CarGear.Trim.ToLower <> "" AndAlso (CarGear.Trim.ToLower <> _lastSentSelectedDriverInfo.CarGear.Trim.ToLower Or bForceUpdate) Then
            Dim sCmd2 As String = ""
            If CarGear.ToUpper = "NULL" Then
                sCmd2 = "/SMM/CarGear" & "|" & "-" & Chr(0)
            Else
                sCmd2 = "/SMM/CarGear" & "|" & CarGear.Trim.ToLower & Chr(0)
            End If
            sCmd += sCmd2
            _lastSentSelectedDriverInfo.CarGear = CarGear.Trim.ToLower
        End If
        If _Settings.CarSpeed AndAlso CarSpeed.Trim.ToLower <> "" AndAlso (CarSpeed.Trim.ToLower <> _lastSentSelectedDriverInfo.CarSpeed.Trim.ToLower Or bForceUpdate) Then
            Dim sCmd2 As String = ""
            If CarSpeed.ToUpper = "NULL" Then
                sCmd2 = "/SMM/CarSpeed" & "|" & "-" & Chr(0)
            Else
                sCmd2 = "/SMM/CarSpeed" & "|" & CarSpeed.Trim.ToLower & Chr(0)
            End If
            sCmd += sCmd2
            _lastSentSelectedDriverInfo.CarSpeed = CarSpeed.Trim.ToLower
        End If
        If _Settings.CarThrottle AndAlso CarThrottle.Trim.ToLower <> "" AndAlso (CarThrottle.Trim.ToLower <> _lastSentSelectedDriverInfo.CarThrottle.Trim.ToLower Or bForceUpdate) Then
            Dim sCmd2 As String = ""
            If CarThrottle.ToUpper = "NULL" Then
                sCmd2 = "/SMM/CarThrottle" & "|" & "-" & Chr(0)
            Else
                sCmd2 = "/SMM/CarThrottle" & "|" & CarThrottle.Trim.ToLower & Chr(0)
            End If
            sCmd += sCmd2
            _lastSentSelectedDriverInfo.CarThrottle = CarThrottle.Trim.ToLower
        End If
        If _Settings.CarSteering AndAlso CarSteering.Trim.ToLower <> "" AndAlso (CarSteering.Trim.ToLower <> _lastSentSelectedDriverInfo.CarSteering.Trim.ToLower Or bForceUpdate) Then
            Dim sCmd2 As String = ""
            If CarSteering.ToUpper = "NULL" Then
                sCmd2 = "/SMM/CarSteering" & "|" & "-" & Chr(0)
            Else
                sCmd2 = "/SMM/CarSteering" & "|" & CarSteering.Trim.ToLower & Chr(0)
            End If
            sCmd += sCmd2
            _lastSentSelectedDriverInfo.CarSteering = CarSteering.Trim.ToLower
        End If

        ' An empty string means no field passed its test, so nothing is queued.
        If sCmd <> "" Then
            lstVizCommands.Add(sCmd)
            lstVizCommandsToLog.Add(sCmd)
        End If
    End Sub

    ''' <summary>
    ''' Connection events for the telemetry link are marshalled to _tcpTelemetryConnection in the
    ''' same way as the RMonitor events.
    ''' </summary>
    Private Sub tcpTelemetry_onConnect() Handles tcpTelemetry.onConnect
        Dim d As New _tcpTelemetryConnection_Delegate(AddressOf _tcpTelemetryConnection)
        Try
            Me.BeginInvoke(d, TCPConnectionState._Connected)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The byte array is wrapped in an object array so it arrives as the single argument of
    ''' _TelemByteArray, which appends it on the form's thread.
    ''' </summary>
    Private Sub tcpTelemetry_onDataArrival(ByVal Data As Byte(), ByVal TotalBytes As Integer) Handles tcpTelemetry.onDataArrival
        Dim d As New _TelemByteArray_Delegate(AddressOf _TelemByteArray)
        Try
            Me.BeginInvoke(d, New Object() {Data})
        Catch ex As Exception

        End Try
    End Sub

    Private Sub tcpTelemetry_onDisconnect() Handles tcpTelemetry.onDisconnect
        Dim d As New _tcpTelemetryConnection_Delegate(AddressOf _tcpTelemetryConnection)
        Try
            Me.BeginInvoke(d, TCPConnectionState._Disconnected)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub tcpTelemetry_onError(ByVal Description As String) Handles tcpTelemetry.onError
        Dim d As New _tcpTelemetryConnection_Delegate(AddressOf _tcpTelemetryConnection)
        Try
            Me.BeginInvoke(d, TCPConnectionState._Error)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Queued lines are timestamped and appended to the telemetry log file by
    ''' bgw_TelemetryLog_DoWork.
    ''' </summary>
    Private Sub TelemParser_LogPacketData(ByVal Packet As String) Handles TelemParser.LogPacketData
        lstTelemetryLogs.Add(Packet)
    End Sub

    ''' <summary>
    ''' The timer is disabled during the check and re-enabled at the end. A blank telemetry type
    ''' exits before the re-enable, so checks stop until something else enables the timer again.
    ''' </summary>
    Private Sub tmrTelemetryClientCheck_Tick(sender As Object, e As EventArgs) Handles tmrTelemetryClientCheck.Tick
        tmrTelemetryClientCheck.Enabled = False
        If _Settings.TelemetryType.Trim = "" Then Exit Sub

        ' A first connect attempt is made silently; if the link is still down right after it, a
        ' logged second attempt follows.
        If Not tcpTelemetry.Connected Then
            tcpTelemetry.Connect(_Settings.TelemetryIPAddress, CInt(_Settings.TelemetryIPPort))
        End If
        If Not tcpTelemetry.Connected Then
            LOG("Connect Telem " & _Settings.TelemetryIPAddress.ToString & " : " & _Settings.TelemetryIPPort, False)
            tcpTelemetry.Connect(_Settings.TelemetryIPAddress, CInt(_Settings.TelemetryIPPort))
        Else
            Dim dtNow As DateTime = Now
            Dim iSeconds As Integer
            ' Seconds since the last telemetry packet, taken from time of day only. Example: last
            ' packet at 14:00:00 and now 14:00:06 gives 6, so the link is dropped, flagged as an
            ' error and reconnected. A gap across midnight gives a negative value and gaps of
            ' 30000 seconds or more are ignored, so neither one forces a reconnect.
            iSeconds = CInt(dtNow.TimeOfDay.TotalSeconds - _dtLastPacketArrival_Telemetry.TimeOfDay.TotalSeconds)
            If iSeconds >= 5 And iSeconds < 30000 Then
                LOG("TimeOut - Reconnect Telem", True)
                tcpTelemetry.Disconnect()
                _tcpTelemetryConnection(TCPConnectionState._Error)
                tcpTelemetry.Connect(_Settings.TelemetryIPAddress, CInt(_Settings.TelemetryIPPort))
            End If
        End If
        tmrTelemetryClientCheck.Enabled = True
    End Sub

    ''' <summary>
    ''' The sender's status event args are passed unchanged to _tcpVizRTConnection on the form's
    ''' thread.
    ''' </summary>
    Private Sub _SendToSMM_StatusChanged(sender As Object, e As StatusChangedEventArgs) Handles _SendToSMM_TCP.StatusChanged
        Dim d As New _tcpVizRTConnection_Delegate(AddressOf _tcpVizRTConnection)
        Try
            Me.BeginInvoke(d, e)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Sends queued commands one at a time from the head of lstVizCommands until cancellation is
    ''' requested or bgw_XmitTCPCancel is set. Only non-blank commands containing "=" or "|" are
    ''' sent. The head entry is removed after each pass whether it was sent, skipped or failed, so a
    ''' failed send is not retried.
    ''' </summary>
    Private Sub bgw_Xmit_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bgw_Xmit_TCP.DoWork
        If bgw_Xmit_TCP.CancellationPending Or bgw_XmitTCPCancel Then
            e.Cancel = True
            bgw_Xmit_TCP.ReportProgress(100, "Cancelled")
        End If
        Do Until bgw_Xmit_TCP.CancellationPending Or bgw_XmitTCPCancel
            If lstVizCommands IsNot Nothing Then
                If lstVizCommands.Count > 0 Then
                    Dim sCmd As String = ""
                    sCmd = lstVizCommands.Item(0)
                    If sCmd IsNot Nothing Then
                        If sCmd.Trim <> "" And (sCmd.Contains("=") Or sCmd.Contains("|")) Then
                            Dim BadXmit As Boolean = False
                            Try
                                _SendToSMM_TCP.Send(sCmd)
                            Catch ex As Exception
                                BadXmit = True
                            End Try

                            If BadXmit Then
                                ' The progress text is reported, but the ProgressChanged handler
                                ' does nothing with it.
                                bgw_Xmit_TCP.ReportProgress(50, "XMIT Error " & sCmd)
                            Else
                                bgw_Xmit_TCP.ReportProgress(50, "XMIT " & sCmd)
                            End If
                            ' The pause between sends is Viz_UpdateSpeed in milliseconds, so "40"
                            ' gives 40 ms. A non-numeric value, or one that fails to convert to
                            ' Integer, falls back to 30 ms.
                            If IsNumeric(_Settings.Viz_UpdateSpeed) Then
                                Dim bError As Boolean
                                Dim numMS As Integer = 30
                                bError = False
                                Try
                                    numMS = _Settings.Viz_UpdateSpeed
                                Catch ex As Exception
                                    bError = True
                                End Try
                                If bError = False Then
                                    System.Threading.Thread.Sleep(numMS)
                                Else
                                    System.Threading.Thread.Sleep(30)
                                End If
                            Else
                                System.Threading.Thread.Sleep(30)
                            End If
                        End If
                    End If
                    lstVizCommands.RemoveAt(0)
                End If
            Else
                ' While the list does not exist, the loop waits in 100 ms steps.
                Thread.Sleep(100)
            End If
        Loop
    End Sub


    Private Sub bgw_Xmit_TCP_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles bgw_Xmit_TCP.ProgressChanged
    End Sub


    ''' <summary>
    ''' Writes each queued command to _sVizLogPath as "&lt;date time&gt;  &gt;  &lt;command&gt;"
    ''' followed by CRLF. The entry is removed even when the append fails, so a write error loses
    ''' that line. The loop pauses 20 ms after each entry and 100 ms when there is nothing to write.
    ''' </summary>
    Private Sub bgw_XMitLog_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bgw_XMitLog.DoWork
        If bgw_XMitLog.CancellationPending Or bgw_XMitLogCancel Then
            e.Cancel = True
            bgw_XMitLog.ReportProgress(100, "Cancelled")
        End If
        Do Until bgw_XMitLog.CancellationPending Or bgw_XMitLogCancel
            If lstVizCommandsToLog IsNot Nothing Then
                If lstVizCommandsToLog.Count > 0 Then
                    If lstVizCommandsToLog.Item(0) IsNot Nothing Then
                        Try
                            File.AppendAllText(_sVizLogPath, Now.ToString & "  >  " & lstVizCommandsToLog.Item(0) & vbCrLf)
                        Catch ex As Exception

                        End Try
                        lstVizCommandsToLog.RemoveAt(0)
                    End If
                    Thread.Sleep(20)
                Else
                    Thread.Sleep(100)
                End If
            Else
                Thread.Sleep(100)
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Appends queued RMonitor entries to _sRMonitorLogPath, each prefixed with an HHMMSS.mmm time,
    ''' so 9:05:03.007 gives "090503.007 &gt;&gt;&gt; ". The entry is removed only after a
    ''' successful write, so a failed write is retried on the next pass after 50 ms. No line break
    ''' is added to the text.
    ''' </summary>
    Private Sub bgw_RMonitorLog_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bgw_RMonitorLog.DoWork
        If bgw_RMonitorLog.CancellationPending Or bgw_RMonitorLogCancel Then
            e.Cancel = True
            bgw_RMonitorLog.ReportProgress(100, "Cancelled")
        End If
        Do Until bgw_RMonitorLog.CancellationPending Or bgw_RMonitorLogCancel
            If lstRMonitorLogs IsNot Nothing Then
                If lstRMonitorLogs.Count > 0 Then
                    Dim sHH As String = Now.TimeOfDay.Hours.ToString.PadLeft(2, "0"c)
                    Dim sMM As String = Now.TimeOfDay.Minutes.ToString.PadLeft(2, "0"c)
                    Dim sSS As String = Now.TimeOfDay.Seconds.ToString.PadLeft(2, "0"c)
                    Dim sms As String = Now.TimeOfDay.Milliseconds.ToString.PadLeft(3, "0"c)
                    Dim t As String = ""
                    Try
                        t = sHH & sMM & sSS & "." & sms & " >>> " & lstRMonitorLogs.Item(0).ToString
                        My.Computer.FileSystem.WriteAllText(_sRMonitorLogPath, t, True)
                        lstRMonitorLogs.RemoveAt(0)
                    Catch ex As Exception

                    End Try
                    Thread.Sleep(50)
                Else
                    Thread.Sleep(100)
                End If
            Else
                Thread.Sleep(100)
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Works like the RMonitor log writer, but for lstTelemetryLogs and _sTelemetryLogPath, and
    ''' waits 500 ms when there is nothing to write.
    ''' </summary>
    Private Sub bgw_TelemetryLog_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bgw_TelemetryLog.DoWork
        If bgw_TelemetryLog.CancellationPending Or bgw_TelemetryLogCancel Then
            e.Cancel = True
            bgw_TelemetryLog.ReportProgress(100, "Cancelled")
        End If
        Do Until bgw_TelemetryLog.CancellationPending Or bgw_TelemetryLogCancel
            If lstTelemetryLogs IsNot Nothing Then
                If lstTelemetryLogs.Count > 0 Then
                    Dim sHH As String = Now.TimeOfDay.Hours.ToString.PadLeft(2, "0"c)
                    Dim sMM As String = Now.TimeOfDay.Minutes.ToString.PadLeft(2, "0"c)
                    Dim sSS As String = Now.TimeOfDay.Seconds.ToString.PadLeft(2, "0"c)
                    Dim sms As String = Now.TimeOfDay.Milliseconds.ToString.PadLeft(3, "0"c)
                    Dim t As String = ""
                    Try
                        t = sHH & sMM & sSS & "." & sms & " >>> " & lstTelemetryLogs.Item(0).ToString
                        My.Computer.FileSystem.WriteAllText(_sTelemetryLogPath, t, True)
                        lstTelemetryLogs.RemoveAt(0)
                    Catch ex As Exception

                    End Try
                    Thread.Sleep(50)
                Else
                    Thread.Sleep(500)
                End If
            Else
                Thread.Sleep(500)
            End If
        Loop
    End Sub


#Region "ReadDriverPoints"
    ''' <summary>
    ''' Starts a fetch only if the previous one has finished. It then sets the interval to 15
    ''' seconds, so every tick after the first comes at that pace whatever the starting interval
    ''' was.
    ''' </summary>
    Private Sub tmrReadDriverPoints_Tick(sender As Object, e As EventArgs) Handles tmrReadDriverPoints.Tick
        tmrReadDriverPoints.Enabled = False
        LOG("Reading Driver Points", False)
        If bgw_DriverPoints.IsBusy <> True Then
            bgw_DriverPoints.RunWorkerAsync()
        End If
        tmrReadDriverPoints.Interval = 15000
        tmrReadDriverPoints.Enabled = True
    End Sub

    ''' <summary>
    ''' Runs on the worker thread. e.Result is set only to a non-blank JSON body and stays Nothing
    ''' otherwise, which RunWorkerCompleted treats as nothing to process.
    ''' </summary>
    Private Sub bgw_DriverPoints_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bgw_DriverPoints.DoWork
        If bgw_DriverPoints.CancellationPending Or bgw_DriverPointsCancel Then
            e.Cancel = True
            bgw_DriverPoints.ReportProgress(100, "Cancelled")
        Else
            Dim sJSON As String = ""
            If GetDrivePointsJSON(sJSON) Then
                If sJSON.Trim <> "" Then
                    e.Result = sJSON
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True and fills sJSON only for a 200 response with a non-blank body. Missing settings
    ''' or a blank DriverPoints_URL return False before any request is made. Exceptions from
    ''' creating or sending the request are reported as progress text and also return False.
    ''' Progress calls reach bgw_DriverPoints_ProgressChanged, which logs them.
    ''' </summary>
    Private Function GetDrivePointsJSON(ByRef sJSON As String) As Boolean
        Dim sYear As String = Now.Year.ToString
        Dim sURL As String = ""
        If _Settings IsNot Nothing Then
            If _Settings.DriverPoints_URL.Trim <> "" Then
                sURL = _Settings.DriverPoints_URL
            End If
        Else
            Return False
        End If
        If sURL = "" Then Return False

        bgw_DriverPoints.ReportProgress(10, "Loading Boxscore JSON from " & sURL)
        bgw_DriverPoints.ReportProgress(20, "Username [" & _Settings.DriverPoints_Username & "]")
        Try
            Dim request As System.Net.HttpWebRequest = System.Net.HttpWebRequest.Create(sURL)
            request.Method = "GET"
            ' The configured username and password are attached as network credentials with an
            ' empty domain.
            Dim NetCred As New System.Net.NetworkCredential
            With NetCred
                .Domain = ""
                .UserName = _Settings.DriverPoints_Username
                .Password = _Settings.DriverPoints_Password
            End With
            request.Credentials = NetCred
            request.Accept = "application/json"
            Try
                Dim response As System.Net.HttpWebResponse = request.GetResponse()
                Dim s As String = ""
                Dim receiveStream As IO.Stream
                ' Any other status is logged and treated as an empty body, which makes the
                ' function return False.
                If response.StatusCode = Net.HttpStatusCode.OK Then
                    bgw_DriverPoints.ReportProgress(30, "StatusCode : OK[200]")
                    receiveStream = response.GetResponseStream()
                    Dim readStream As New IO.StreamReader(receiveStream)
                    s = readStream.ReadToEnd()
                    readStream.Close()
                    readStream.Dispose()
                    readStream = Nothing
                    receiveStream.Close()

                Else 'not OK so send blank string
                    bgw_DriverPoints.ReportProgress(30, "ERROR> StatusCode : " & response.StatusCode.ToString)
                    s = ""
                End If
                receiveStream = Nothing
                response.Close()
                response = Nothing
                request = Nothing
                If s.Trim <> "" Then
                    sJSON = s
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                If ex.Message IsNot Nothing Then
                    bgw_DriverPoints.ReportProgress(100, "Error : " & ex.Message)
                End If
                Return False
            End Try
        Catch ex2 As Exception
            If ex2.Message IsNot Nothing Then
                bgw_DriverPoints.ReportProgress(100, "Error : " & ex2.Message)
            End If
            Return False
        End Try
    End Function

    Private Sub bgw_DriverPoints_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles bgw_DriverPoints.ProgressChanged
        LOG("Progress > " & e.UserState, False)
    End Sub


    Private Sub bgw_DriverPoints_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgw_DriverPoints.RunWorkerCompleted
        ' A cancelled worker has no result to read.
        If e.Cancelled Then Exit Sub
        ' e.Result is Nothing when the fetch failed, and IsNullOrEmpty covers that case.
        Dim PointsResultsJSON As String = e.Result
        If String.IsNullOrEmpty(PointsResultsJSON) = False Then
            ProcessPointsJSON(PointsResultsJSON)
        End If
    End Sub

    ''' <summary>
    ''' Deltas are filled in before the comparison and the transmit, so both see the same values.
    ''' The new list becomes lstLastSentPointsValues only after it is transmitted, so an unchanged
    ''' list keeps the previous one as the baseline.
    ''' </summary>
    Private Sub ProcessPointsJSON(PointsJSON As String)
        Dim lstPointsValues As New List(Of clsDriverPoints)
        ReadDriverPointsFromJSON(PointsJSON, lstPointsValues)
        Calculate_DeltaPoints_FromCutOff(lstPointsValues)

        If lstPointsValues IsNot Nothing AndAlso NeedToTransmit_PointsValues(lstPointsValues) Then 'test if changes from List SenTo and current points values
            'Viz Transmit
            Transmit_PointsLeaders(lstPointsValues)
            lstLastSentPointsValues = lstPointsValues
        End If
    End Sub

    ''' <summary>
    ''' Sets PTS_Delta_To_Cutoff on each driver as a signed string and treats the list index as the
    ''' standings position, so the list must already be sorted by position. With cutoff position P,
    ''' drivers at indices below P are measured against the first driver below the line (index P),
    ''' and all others against the last driver inside it (index P - 1).
    ''' </summary>
    Private Sub Calculate_DeltaPoints_FromCutOff(ByRef lstPointsValues As List(Of clsDriverPoints))
        If lstPointsValues IsNot Nothing Then
            If lstPointsValues.Count > 0 Then
                Dim iPointsIndex As Integer = 0
                Dim iPointsCutOffPosition As Integer = -1
                ' A cutoff of zero or less, or one with no driver below it, leaves every delta unset.
                If _Settings IsNot Nothing AndAlso _Settings.DriverPoints_Playoff_Cutoff_Position > 0 Then
                    Try
                        ' If reading the setting throws, the cutoff becomes -1 and no delta is
                        ' set.
                        iPointsCutOffPosition = _Settings.DriverPoints_Playoff_Cutoff_Position
                    Catch ex As Exception
                        iPointsCutOffPosition = -1
                    End Try
                End If

                ' P must be less than Count so that index P exists. Example with P = 16: index 0
                ' with 2000 points against index 16 with 1800 gives "+200", and index 20 with 1750
                ' against index 15 with 1810 gives "-60".
                If iPointsCutOffPosition > 0 And iPointsCutOffPosition < lstPointsValues.Count Then
                    For iPointsIndex = 0 To lstPointsValues.Count - 1
                        Dim iPTS_Points As Integer = -1
                        Try
                            iPTS_Points = lstPointsValues.Item(iPointsIndex).PTS_Points
                        Catch ex As Exception
                            iPTS_Points = -1
                        End Try
                        ' A driver whose points are negative or unreadable keeps whatever delta it
                        ' already had.
                        If iPTS_Points >= 0 Then
                            Dim iCutOff As Integer = 0
                            If iPointsIndex < iPointsCutOffPosition Then
                                iCutOff = iPTS_Points - lstPointsValues.Item(iPointsCutOffPosition).PTS_Points
                            Else
                                iCutOff = iPTS_Points - lstPointsValues.Item(iPointsCutOffPosition - 1).PTS_Points
                            End If

                            Dim sCutOff As String = ""
                            ' A tie with the reference driver shows as "+0".
                            If iCutOff >= 0 Then
                                sCutOff = "+" & iCutOff.ToString
                            Else
                                sCutOff = iCutOff.ToString
                            End If
                            lstPointsValues.Item(iPointsIndex).PTS_Delta_To_Cutoff = sCutOff
                        End If
                    Next
                End If
            End If
        End If
    End Sub

#End Region

End Class
