' Saves the race field, track info and driver list as indented UTF-8 XML in the driver-list folder
' and reads them back into the form's lists and grids. A heartbeat takes clones of the live data,
' compares them property by property with the copies it last sent, and repaints or transmits only
' when something differs. Runs follow the fixed order track info, driver list, race field, and
' share the _LastSent* baselines and the iHeartbeatdelay counter. The same code checks the
' RMonitor link, colours the RMonitor, telemetry and Viz status labels, and registers the Viz
' hosts.
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO
Imports Vizrt.VizCommunication

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    '-----------------------------------------

#Region "SAVE_LOAD_FROM_HD"

    ''' <summary>
    ''' Opens the dialog in the driver-list folder. A cancelled dialog leaves FileName empty, so
    ''' nothing is saved and the remembered path stays as it was. A chosen name is written through
    ''' SaveDrivers and kept, so later plain saves go straight to that file.
    ''' </summary>
    Private Sub SaveDriverListAs()
        Dim oSaveFileDialog As New SaveFileDialog()
        oSaveFileDialog.InitialDirectory = _sDriverListFolder
        oSaveFileDialog.Filter = "XML Files (*.xml)|*.xml"
        oSaveFileDialog.AddExtension = True
        oSaveFileDialog.ShowDialog(Me)

        If oSaveFileDialog.FileName <> "" Then
            SaveDrivers(oSaveFileDialog.FileName)
            '------------------------------------------------
            _LastUsedDriverListFullPath = oSaveFileDialog.FileName
        End If

        oSaveFileDialog.Dispose()
        oSaveFileDialog = Nothing

    End Sub

    Private Sub SaveDriverListToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles SaveDriverListToolStripMenuItem.Click
        ' A blank or whitespace-only remembered path counts as none and falls back to Save As. The
        ' field must not be Nothing here, because Trim is called on it directly.
        If _LastUsedDriverListFullPath.Trim <> "" Then
            SaveDrivers(_LastUsedDriverListFullPath)

        Else
            SaveDriverListAs()

        End If
    End Sub

#Region "SAVEFILES"

    ''' <summary>
    ''' An empty field returns at once, so an existing field.xml is never overwritten with an empty
    ''' list. The live list is wrapped in clsSaveDrivers so that ReadLastRaceField can deserialize
    ''' it as the same type.
    ''' </summary>
    Public Sub SaveField()
        If _RaceField.Count <= 0 Then Exit Sub
        '---------------------------------------
        Dim oSaveDriver As New clsSaveDrivers
        oSaveDriver.DriverList = _RaceField
        '--------------------------
        If Not IO.Directory.Exists(_sDriverListFolder) Then
            IO.Directory.CreateDirectory(_sDriverListFolder)
        End If

        ' ReadLastRaceField reads this same fixed path, so the two must change together.
        Dim FullFilePath As String = _sDriverListFolder & "\field.xml"
        Dim oSerializer As Xml.Serialization.XmlSerializer = Nothing
        Dim bError As Boolean = False

        Try
            ' A type that XmlSerializer cannot handle throws here. The error only sets bError, so
            ' the save is skipped without any message.
            oSerializer = New Xml.Serialization.XmlSerializer(oSaveDriver.GetType)
        Catch ex As Exception
            bError = True
        End Try

        If Not bError Then
            ' FileMode.Create truncates an existing field.xml before the new content is written.
            Dim oFS As New FileStream(FullFilePath, FileMode.Create)

            If oSerializer IsNot Nothing And oFS IsNot Nothing Then

                Using oTextWriter As XmlTextWriter = New XmlTextWriter(oFS, System.Text.Encoding.UTF8)
                    oTextWriter.Formatting = Formatting.Indented
                    oSerializer.Serialize(oTextWriter, oSaveDriver)
                    oTextWriter.Flush()
                    ' Closing the XmlTextWriter also closes the FileStream beneath it.
                    oTextWriter.Close()
                End Using

            End If
        End If
    End Sub

    ''' <summary>
    ''' Restores the field written by SaveField. A missing file changes nothing, and any read or
    ''' parse error is swallowed.
    ''' </summary>
    Private Sub ReadLastRaceField()
        Dim sFieldFile As String = _sDriverListFolder & "\field.xml"

        If File.Exists(sFieldFile) Then
            Dim oDriver As New clsSaveDrivers
            Dim mySerializer As XmlSerializer = Nothing

            Dim reader As StreamReader = Nothing
            Try
                mySerializer = New XmlSerializer(oDriver.GetType)
                reader = New StreamReader(sFieldFile)
                ' DirectCast throws if the XML root is not a clsSaveDrivers. That exception lands
                ' in the Catch below like any parse error.
                oDriver = DirectCast(mySerializer.Deserialize(reader), clsSaveDrivers)

                reader.Close()
                reader.Dispose()

            Catch ex As Exception
                ' Closes the file on failure so it is not left open.
                If reader IsNot Nothing Then reader.Close()
                If ex.Message IsNot Nothing Then
                End If
            End Try

            ' oDriver starts as a new instance and the Catch does not reset it. This test
            ' therefore also passes after a failed read, and _RaceField is then taken from a
            ' freshly constructed clsSaveDrivers.
            If oDriver IsNot Nothing Then
                _RaceField = oDriver.DriverList
                PopulateRaceFieldDatagrid(_RaceField)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Follows the same pattern as SaveField for track.xml. It is skipped only when _TrackInfo is
    ''' Nothing, and it builds the serializer from the object's runtime type.
    ''' </summary>
    Sub SaveTrackInfo()
        If _TrackInfo Is Nothing Then Exit Sub

        If Not IO.Directory.Exists(_sDriverListFolder) Then
            IO.Directory.CreateDirectory(_sDriverListFolder)
        End If

        Dim FullFilePath As String = _sDriverListFolder & "\track.xml"
        Dim oSerializer As Xml.Serialization.XmlSerializer = Nothing
        Dim bError As Boolean = False

        Try
            oSerializer = New Xml.Serialization.XmlSerializer(_TrackInfo.GetType)
        Catch ex As Exception
            bError = True
        End Try

        If Not bError Then
            Dim oFS As New FileStream(FullFilePath, FileMode.Create)

            If oSerializer IsNot Nothing And oFS IsNot Nothing Then

                Using oTextWriter As XmlTextWriter = New XmlTextWriter(oFS, System.Text.Encoding.UTF8)
                    oTextWriter.Formatting = Formatting.Indented
                    oSerializer.Serialize(oTextWriter, _TrackInfo)
                    oTextWriter.Flush()
                    oTextWriter.Close()
                End Using

            End If
        End If

    End Sub

#End Region

#Region "LoadFILES"
    ''' <summary>
    ''' Reads track.xml back. On success it replaces _TrackInfo and repaints it. After a swallowed
    ''' error, the test below still passes with a new clsTrackInfo, which then becomes _TrackInfo.
    ''' </summary>
    Private Sub ReadLastTrackInfo()
        Dim sFieldFile As String = _sDriverListFolder & "\track.xml"

        If File.Exists(sFieldFile) Then
            Dim oTrackInfo As New clsTrackInfo
            Dim mySerializer As XmlSerializer = Nothing

            Dim reader As StreamReader = Nothing
            Try
                mySerializer = New XmlSerializer(oTrackInfo.GetType)
                reader = New StreamReader(sFieldFile)
                oTrackInfo = DirectCast(mySerializer.Deserialize(reader), clsTrackInfo)

                reader.Close()
                reader.Dispose()

            Catch ex As Exception
                If reader IsNot Nothing Then reader.Close()
                If ex.Message IsNot Nothing Then
                End If
            End Try

            If oTrackInfo IsNot Nothing Then
                _TrackInfo = oTrackInfo
                PopulateTrackInfo(_TrackInfo)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Loads drivers.xml into _Drivers and normalises each entry before the grid shows it. Every
    ''' non-Nothing driver is deselected, its names are cleaned, and a missing headshot name is
    ''' filled in. Nothing entries are passed through untouched.
    ''' </summary>
    Private Sub ReadLastDriverInfo()
        Dim sFieldFile As String = _sDriverListFolder & "\drivers.xml"

        If File.Exists(sFieldFile) Then
            Dim oSaveInfo As New clsSaveDrivers
            Dim mySerializer As XmlSerializer = Nothing

            Dim reader As StreamReader = Nothing
            Try
                mySerializer = New XmlSerializer(oSaveInfo.GetType)
                reader = New StreamReader(sFieldFile)
                oSaveInfo = DirectCast(mySerializer.Deserialize(reader), clsSaveDrivers)

                reader.Close()
                reader.Dispose()

            Catch ex As Exception
                If reader IsNot Nothing Then reader.Close()
                If ex.Message IsNot Nothing Then
                End If
            End Try

            If oSaveInfo IsNot Nothing Then
                _Drivers = oSaveInfo.DriverList

                For t As Int32 = 0 To _Drivers.Count - 1
                    If _Drivers(t) IsNot Nothing Then
                        ' Deselecting everything means Heartbeat_SelectedDriver finds no selected
                        ' driver until one is chosen again.
                        _Drivers(t).DriverSelected = False
                        CleanOddCharacters(_Drivers(t).DriverFirstName)
                        ' The names are cleaned before the headshot name is derived from them
                        ' below.
                        CleanOddCharacters(_Drivers(t).DriverLastName)

                        If _Drivers(t).DriverImageName = "" Then
                            ' A headshot name is derived only when both names are non-empty. For
                            ' example, first name "Ann" with an empty last name leaves
                            ' DriverImageName empty.
                            If _Drivers(t).DriverFirstName <> "" And _Drivers(t).DriverLastName <> "" Then
                                ReturnHeadshotImageName(_Drivers(t).DriverFirstName, _Drivers(t).DriverLastName, _Drivers(t).DriverImageName)
                            End If
                        End If
                    End If
                Next

                PopulateDriverInfoDatagrid(_Drivers)
            End If
        End If
    End Sub


#End Region
#End Region

#Region "TIMER"

#Region "LOAD FROM FILES"

    ''' <summary>
    ''' Emptying the baseline makes the padded count, which is at least 1 here, differ from 0, so
    ''' bChanged is set. A value of 10 satisfies both 10 Mod 2 = 0 and 10 Mod 5 = 0. This one call
    ''' therefore filters, sends the selected driver, and repaints and transmits the field.
    ''' </summary>
    Private Sub btnForceUpdate_Click(sender As System.Object, e As System.EventArgs) Handles btnForceUpdate.Click
        _LastSentRaceField.Clear()
        iHeartbeatdelay = 10
        '------------------------------------------
        Heartbeat_CompareFieldInfo()
    End Sub

    Private Sub btnForceUpdate_TrackInfo_Click(sender As System.Object, e As System.EventArgs) Handles btnForceUpdate_TrackInfo.Click
        ' A fresh clsTrackInfo becomes the baseline, so any property that differs from a new
        ' instance makes Heartbeat_TrackInfo transmit. The full heartbeat then runs.
        _LastSentTrackInfo = New clsTrackInfo

        _RMonitorHeartbeat()
    End Sub

#End Region

#End Region

    Private Sub lstAvailableFilters_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles lstAvailableFilters.SelectedIndexChanged
        ' Clearing the selection (index -1) keeps the previous filter. Only btnClearFilter resets
        ' it.
        If lstAvailableFilters.SelectedIndex >= 0 Then
            _SelectedFilter = lstAvailableFilters.Items(lstAvailableFilters.SelectedIndex).ToString
        End If
    End Sub

    Private Sub btnClearFilter_Click(sender As System.Object, e As System.EventArgs) Handles btnClearFilter.Click
        _SelectedFilter = ""
        lstAvailableFilters.SelectedIndex = -1
    End Sub

    Private Sub tmrRMonitorClientCheck_Tick(sender As Object, e As EventArgs) Handles tmrRMonitorClientCheck.Tick
        Dim iDiff As Int32

        ' The timer stays off while Connect or Disconnect runs, so ticks cannot overlap. It is
        ' switched back on at the end.
        tmrRMonitorClientCheck.Enabled = False
        If Not tcpRMonitor.Connected Then
            LOG("Connect RMon " & _Settings.RMonitorIPAddress.ToString & " : " & _Settings.RMonitorIPPort, False)
            tcpRMonitor.Connect(_Settings.RMonitorIPAddress, CInt(_Settings.RMonitorIPPort))
        Else
            ' The Double difference is turned into whole seconds when it is assigned to iDiff.
            Dim dtnow As Date = Now
            ' 10 seconds or more without a packet and we will reconnect
            iDiff = dtnow.TimeOfDay.TotalSeconds - _dtLastPacketArrival_RMonitor.TimeOfDay.TotalSeconds
            ' A packet from before midnight counts on from the day before.
            If iDiff < 0 Then iDiff += 86400

            ' A reconnect happens only when 10 ≤ iDiff < 30000. Example: last packet at 23:59:55
            ' (86395 s) and now 00:00:03 (3 s) gives -86392 + 86400 = 8, so there is no reconnect.
            ' A gap of 30000 s or more is not treated as a timeout.
            If iDiff >= 10 And iDiff < 30000 Then
                LOG("TimeOut - Reconnect RMon", True)
                tcpRMonitor.Disconnect()
                ' The label shows the error state before the reconnect attempt starts.
                _tcpRMonitorConnection(TCPConnectionState._Error)

                tcpRMonitor.Connect(_Settings.RMonitorIPAddress, CInt(_Settings.RMonitorIPPort))
            End If
        End If
        tmrRMonitorClientCheck.Enabled = True
    End Sub

#Region "TCP_CONNECTION_STATES"

    ''' <summary>
    ''' Maps an RMonitor state to a label colour and a log line. Only _Error is logged with the
    ''' error flag. Unknown states get the dark-grey colour and no log entry.
    ''' </summary>
    Private Sub _tcpRMonitorConnection(cState As frmMain.TCPConnectionState)
        Select Case cState
            Case TCPConnectionState._Disconnected
                lblRMonitorStatusDESC.BackColor = Color.FromArgb(255, 64, 64, 64)
                LOG("RMon Disconnected.", False)

            Case TCPConnectionState._Connecting
                lblRMonitorStatusDESC.BackColor = Color.LightYellow
                LOG("RMon Connecting..", False)

            Case TCPConnectionState._Connected
                lblRMonitorStatusDESC.BackColor = Color.LightGreen
                LOG("RMon Connected.", False)

            Case TCPConnectionState._Error
                lblRMonitorStatusDESC.BackColor = Color.Red
                LOG("RMon Error", True)

            Case Else
                lblRMonitorStatusDESC.BackColor = Color.FromArgb(255, 64, 64, 64)

        End Select


    End Sub

    ''' <summary>
    ''' Uses the same colours as RMonitor but writes no log. _Disconnected falls through to Case
    ''' Else and shows dark grey.
    ''' </summary>
    Private Sub _tcpTelemetryConnection(cState As frmMain.TCPConnectionState)
        Select Case cState
            Case TCPConnectionState._Connecting
                lblTelemetryStatusDESC.BackColor = Color.LightYellow

            Case TCPConnectionState._Connected
                lblTelemetryStatusDESC.BackColor = Color.LightGreen

            Case TCPConnectionState._Error
                lblTelemetryStatusDESC.BackColor = Color.Red

            Case Else
                lblTelemetryStatusDESC.BackColor = Color.FromArgb(255, 64, 64, 64)

        End Select
    End Sub

    ''' <summary>
    ''' Matches the event's Host to the primary address first, then the backup, ignoring case and
    ''' surrounding spaces. Events from any other host change nothing. If both settings hold the
    ''' same address, only the primary label is updated.
    ''' </summary>
    Private Sub _tcpVizRTConnection(cState As StatusChangedEventArgs)
        Dim strLowerCase As String = ""

        If cState.Host.Trim.ToLower = _Settings.Viz_Primary_IPAddress.Trim.ToLower Then
            ' The status enum's name is lowered and compared as text. "datareceived" is coloured
            ' like a disconnect, and any unlisted status shows black.
            strLowerCase = cState.Status.ToString.ToLower

            If strLowerCase = "connecting" Then
                lblVizRT_Pri_StatusDESC.BackColor = Color.LightYellow

            ElseIf strLowerCase = "connected" OrElse strLowerCase = "sentok" Then
                lblVizRT_Pri_StatusDESC.BackColor = Color.LightGreen

            ElseIf strLowerCase = "sending" Then
                lblVizRT_Pri_StatusDESC.BackColor = Color.Green


            ElseIf strLowerCase = "disconnected" OrElse strLowerCase = "disconnecting" OrElse strLowerCase = "datareceived" Then
                lblVizRT_Pri_StatusDESC.BackColor = Color.Orange

            ElseIf strLowerCase = "error" Then
                lblVizRT_Pri_StatusDESC.BackColor = Color.Red

                If cState.Description IsNot Nothing Then LOG("VizPrimary - " & cState.Description, True)

            Else
                lblVizRT_Pri_StatusDESC.BackColor = Color.Black

            End If

            ' Refresh repaints the label at once instead of waiting for the next paint.
            lblVizRT_Pri_StatusDESC.Refresh()

        ElseIf cState.Host.Trim.ToLower = _Settings.Viz_Backup_IPAddress.Trim.ToLower Then
            strLowerCase = cState.Status.ToString.ToLower

            If strLowerCase = "connecting" Then
                lblVizRT_BU_StatusDESC.BackColor = Color.LightYellow

            ElseIf strLowerCase = "connected" OrElse strLowerCase = "sentok" Then
                lblVizRT_BU_StatusDESC.BackColor = Color.LightGreen

            ElseIf strLowerCase = "sending" Then
                lblVizRT_BU_StatusDESC.BackColor = Color.Green


            ElseIf strLowerCase = "disconnected" OrElse strLowerCase = "disconnecting" OrElse strLowerCase = "datareceived" Then
                lblVizRT_BU_StatusDESC.BackColor = Color.Orange

            ElseIf strLowerCase = "error" Then
                lblVizRT_BU_StatusDESC.BackColor = Color.Red

                If cState.Description IsNot Nothing Then LOG("VizBackup - " & cState.Description, True)

            Else
                lblVizRT_BU_StatusDESC.BackColor = Color.Black

            End If

            lblVizRT_BU_StatusDESC.Refresh()

        End If

    End Sub

#End Region

#Region "SendToSMM_TCP"

    ''' <summary>
    ''' Registers the primary host, then the backup. Each needs a non-blank address and a numeric
    ''' port. A protocol of "udp" in any letter case adds a UDP host; every other value, including
    ''' empty, adds a TCP host.
    ''' </summary>
    Private Sub LoadVizRT_Hosts()
        If _Settings IsNot Nothing Then
            If _Settings.Viz_Primary_IPAddress.Trim <> "" And IsNumeric(_Settings.Viz_Primary_Port) Then
                LOG("Loading Primary VizRT Server", False)
                LOG(_Settings.Viz_Primary_IPAddress.ToString & " : " & _Settings.Viz_Primary_Port.ToString & "[" & _Settings.Viz_Protocol.ToString & "]", False)

                If _Settings.Viz_Protocol <> "" Then

                    If _Settings.Viz_Protocol.ToLower = "tcp" Then
                        _SendToSMM_TCP.AddTcpHost(_Settings.Viz_Primary_IPAddress.Trim, _Settings.Viz_Primary_Port)

                    ElseIf _Settings.Viz_Protocol.ToLower = "udp" Then
                        _SendToSMM_TCP.AddUdpHost(_Settings.Viz_Primary_IPAddress.Trim, _Settings.Viz_Primary_Port)

                    Else
                        _SendToSMM_TCP.AddTcpHost(_Settings.Viz_Primary_IPAddress.Trim, _Settings.Viz_Primary_Port)

                    End If
                Else
                    _SendToSMM_TCP.AddTcpHost(_Settings.Viz_Primary_IPAddress.Trim, _Settings.Viz_Primary_Port)

                End If
            End If

            If _Settings.Viz_Backup_IPAddress.Trim <> "" And IsNumeric(_Settings.Viz_Backup_Port) Then
                LOG("Loading Backup VizRT Server", False)
                LOG(_Settings.Viz_Backup_IPAddress.ToString & " : " & _Settings.Viz_Backup_Port.ToString & "[" & _Settings.Viz_Protocol.ToString & "]", False)

                If _Settings.Viz_Protocol <> "" Then

                    If _Settings.Viz_Protocol.ToLower = "tcp" Then
                        _SendToSMM_TCP.AddTcpHost(_Settings.Viz_Backup_IPAddress.Trim, _Settings.Viz_Backup_Port)

                    ElseIf _Settings.Viz_Protocol.ToLower = "udp" Then
                        _SendToSMM_TCP.AddUdpHost(_Settings.Viz_Backup_IPAddress.Trim, _Settings.Viz_Backup_Port)

                    Else
                        _SendToSMM_TCP.AddTcpHost(_Settings.Viz_Backup_IPAddress.Trim, _Settings.Viz_Backup_Port)

                    End If
                Else
                    _SendToSMM_TCP.AddTcpHost(_Settings.Viz_Backup_IPAddress.Trim, _Settings.Viz_Backup_Port)

                End If

            End If
        End If

    End Sub

#End Region

#Region "READ_INPUT"

#Region "CHECK_HEARTBEAT"

    ''' <summary>
    ''' Runs the three comparisons in this fixed order. btnForceUpdate_TrackInfo relies on it to
    ''' push everything in one call.
    ''' </summary>
    Private Sub _RMonitorHeartbeat()
        Heartbeat_TrackInfo()

        Heartbeat_CompareDriverList()

        Heartbeat_CompareFieldInfo()
    End Sub

    Private Sub Heartbeat_TrackInfo()
        ' Works on a clone, so the comparison and the transmission use one snapshot even if
        ' _TrackInfo changes meanwhile.
        Dim oTrackInfo As clsTrackInfo = DirectCast(_TrackInfo.Clone, clsTrackInfo)

        Dim oTypeNew As Type = oTrackInfo.GetType
        Dim oTypeLast As Type = _LastSentTrackInfo.GetType
        Dim oPropsNew() As Reflection.PropertyInfo = oTypeNew.GetProperties
        Dim oPropsLast() As Reflection.PropertyInfo = oTypeLast.GetProperties
        Dim iProp As Int32 = 0
        Dim bChanged As Boolean = False
        Dim sNameNew, sNameLast, sValueNew, sValueLast As String

        For iProp = 0 To oPropsNew.Length - 1
            sNameNew = oPropsNew(iProp).Name
            ' Properties are paired by index. Values are compared only where the names match,
            ' ignoring case, so a pair with different names is skipped, not counted as a change.
            sNameLast = oPropsLast(iProp).Name

            If sNameNew.Trim.ToLower = sNameLast.Trim.ToLower Then
                sValueNew = oPropsNew(iProp).GetValue(oTrackInfo, Nothing).ToString.Trim
                sValueLast = oPropsLast(iProp).GetValue(_LastSentTrackInfo, Nothing).ToString.Trim

                ' Values compare as trimmed, case-insensitive text, so "Abc " and "abc" count as
                ' unchanged. The loop stops at the first difference.
                If sValueNew.ToLower <> sValueLast.ToLower Then
                    bChanged = True
                    Exit For
                End If
            End If
        Next

        If bChanged Then
            PopulateTrackInfo(oTrackInfo)
            Transmit_TrackInfo(oTrackInfo)
            ' A separate clone becomes the baseline instead of the object that was handed to
            ' PopulateTrackInfo and Transmit_TrackInfo.
            _LastSentTrackInfo = DirectCast(oTrackInfo.Clone, clsTrackInfo)
        End If

        oTrackInfo = Nothing
    End Sub

    Private Sub Heartbeat_CompareDriverList()
        ' An empty _Drivers never reaches the comparison, so emptying it leaves the grid and the
        ' baseline as they were.
        If _Drivers.Count > 0 Then
            Dim tmpDrivers As New List(Of clsDriver)

            For Each oDriver As clsDriver In _Drivers
                tmpDrivers.Add(DirectCast(oDriver.Clone, clsDriver))
            Next

            Dim bChanged As Boolean = False

            ' A different driver count is a change without any property check. Otherwise drivers
            ' are compared pairwise in list order.
            If tmpDrivers.Count <> _LastSentDriverList.Count Then
                bChanged = True
            Else
                For t As Int32 = 0 To tmpDrivers.Count - 1
                    If bChanged Then Exit For

                    Dim oTypeNew As Type
                    Dim oTypeLast As Type
                    Dim oPropsNew() As Reflection.PropertyInfo
                    Dim oPropsLast() As Reflection.PropertyInfo
                    Dim bError As Boolean = False

                    Try
                        oTypeNew = tmpDrivers(t).GetType
                        oTypeLast = _LastSentDriverList(t).GetType
                        oPropsNew = oTypeNew.GetProperties
                        oPropsLast = oTypeLast.GetProperties
                    Catch ex As Exception
                        bError = True
                    End Try

                    ' A reflection failure leaves the whole method, so this heartbeat neither
                    ' repaints nor updates the baseline.
                    If bError Then Exit Sub
                    If oTypeNew Is Nothing Or oTypeLast Is Nothing Or oPropsNew Is Nothing Or oPropsLast Is Nothing Then Exit Sub

                    Dim iProp As Int32 = 0
                    Dim sNameNew, sNameLast, sValueNew, sValueLast As String

                    For iProp = 0 To oPropsNew.Length - 1
                        sNameNew = oPropsNew(iProp).Name
                        sNameLast = oPropsLast(iProp).Name

                        If sNameNew.Trim.ToLower = sNameLast.Trim.ToLower Then
                            sValueNew = oPropsNew(iProp).GetValue(tmpDrivers(t), Nothing).ToString.Trim
                            sValueLast = oPropsLast(iProp).GetValue(_LastSentDriverList(t), Nothing).ToString.Trim

                            If sValueNew.ToLower <> sValueLast.ToLower Then
                                bChanged = True
                                Exit For
                            End If
                        End If
                    Next
                Next
            End If

            If bChanged Then
                ' A changed driver list is only repainted. Unlike track info and the race field,
                ' it is not transmitted here.
                PopulateDriverInfoDatagrid(tmpDrivers)

                _LastSentDriverList.Clear()
                For Each oDriver As clsDriver In tmpDrivers
                    _LastSentDriverList.Add(DirectCast(oDriver.Clone, clsDriver))
                Next
            End If

            tmpDrivers = Nothing
        End If
    End Sub

    Private Sub Heartbeat_CompareFieldInfo()
        If _RaceField.Count > 0 Then
            Dim tmpField As New List(Of clsDriver)

            For Each oDriver As clsDriver In _RaceField
                tmpField.Add(DirectCast(oDriver.Clone, clsDriver))
            Next

            ' Sorting by CompareDrivers makes the pairwise comparison below match entries by
            ' sorted order, not by insertion order.
            tmpField.Sort(New Comparison(Of clsDriver)(AddressOf CompareDrivers))

            Dim sValidationMessage As String = ""
            Dim bValid As Boolean = ValidateRaceField_byRacePOS(tmpField, sValidationMessage)

            ' An invalid order is logged with the current track timing. Comparison and
            ' transmission still go ahead, without the gap calculations.
            If Not bValid Then
                LOG("Heartbeat_CompareFieldInfo: ValidateRaceField_byRacePOS returned FALSE", True)
                LOG("INFO: TOD[" & _TrackInfo.TimeOfDay & "] TimeToGo[" & _TrackInfo.TimeToGo & "] RaceTime[" & _TrackInfo.RaceTime & "] LapsToGo[" & _TrackInfo.LapsToGo & "]", True)

                If sValidationMessage <> "" Then
                    LOG(sValidationMessage, True)
                End If
            End If

            If bValid Then
                ' Gaps to the leader and to the delta driver are computed only for a field that
                ' passed validation.
                FindTimeBehindLeader(tmpField)
                FindDeltaDriver(tmpField)
            End If

            Dim bChanged As Boolean = False

            ' The last-sent field holds the padding added below, so its count is compared with
            ' the padded count.
            If Math.Max(tmpField.Count, _Drivers.Count) <> _LastSentRaceField.Count Then
                bChanged = True
            Else
                ' Only the unpadded entries are compared. The padding is covered by the count
                ' check. Example: 20 in the field and 24 drivers stores 24 entries, and the next
                ' call finds Math.Max(20, 24) = 24 equal and compares the first 20.
                For t As Int32 = 0 To tmpField.Count - 1
                    If bChanged Then Exit For

                    Dim oTypeNew As Type
                    Dim oTypeLast As Type
                    Dim oPropsNew() As Reflection.PropertyInfo
                    Dim oPropsLast() As Reflection.PropertyInfo
                    Dim bError As Boolean = False

                    Try
                        oTypeNew = tmpField(t).GetType
                        oTypeLast = _LastSentRaceField(t).GetType
                        oPropsNew = oTypeNew.GetProperties
                        oPropsLast = oTypeLast.GetProperties
                    Catch ex As Exception
                        bError = True
                    End Try

                    ' Same early exit as in the driver-list comparison: no display or baseline
                    ' update on this call.
                    If bError Then Exit Sub
                    If oTypeNew Is Nothing Or oTypeLast Is Nothing Or oPropsNew Is Nothing Or oPropsLast Is Nothing Then Exit Sub

                    Dim iProp As Int32 = 0
                    Dim sNameNew, sNameLast, sValueNew, sValueLast As String

                    For iProp = 0 To oPropsNew.Length - 1
                        sNameNew = oPropsNew(iProp).Name
                        sNameLast = oPropsLast(iProp).Name

                        If sNameNew.Trim.ToLower = sNameLast.Trim.ToLower Then
                            sValueNew = oPropsNew(iProp).GetValue(tmpField(t), Nothing).ToString.Trim
                            sValueLast = oPropsLast(iProp).GetValue(_LastSentRaceField(t), Nothing).ToString.Trim

                            If sValueNew.Trim.ToLower <> sValueLast.Trim.ToLower Then
                                bChanged = True
                                Exit For
                            End If
                        End If
                    Next
                Next
            End If

            ' The padded list is what gets displayed, transmitted and stored as last sent.
            If _Drivers.Count > tmpField.Count Then
                ' Example: 24 drivers and 20 in the field add 4 empty clsDriver entries at the
                ' end.
                Dim iMissing As Int32 = _Drivers.Count - tmpField.Count
                Dim iAdd As Int32 = 0

                For iAdd = 0 To iMissing - 1
                    tmpField.Add(New clsDriver)
                Next
            End If

            ' The counter decides what runs: 4 filters only, 15 checks for transmission only, 10
            ' does both, 7 does neither. A change found on a call that is not a multiple of 5 does
            ' not update the baseline, so it is found again on the next call.
            If iHeartbeatdelay Mod 2 = 0 Then
                FilterField(tmpField)
                Heartbeat_SelectedDriver(tmpField)
            End If

            If iHeartbeatdelay Mod 5 = 0 Then
                If bChanged Then
                    PopulateRaceFieldDatagrid(tmpField)
                    Transmit_RaceField(tmpField)

                    _LastSentRaceField.Clear()
                    For Each oDriver As clsDriver In tmpField
                        _LastSentRaceField.Add(DirectCast(oDriver.Clone, clsDriver))
                    Next
                End If
            End If

            ' The counter is reset from 101 to 1 here. This method never increments it.
            If iHeartbeatdelay > 100 Then
                iHeartbeatdelay = 1
            End If

            tmpField = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Sends the first selected driver on every call that finds one, not only when it changed, and
    ''' records it as last sent. With no selection, nothing is sent.
    ''' </summary>
    Private Sub Heartbeat_SelectedDriver(tmpField As List(Of clsDriver))
        Dim bFound As Boolean
        Dim t As Int32 = 0

        bFound = False

        If tmpField IsNot Nothing Then
            Dim oDriver As clsDriver

            For t = 0 To tmpField.Count - 1
                If tmpField(t) IsNot Nothing AndAlso tmpField(t).DriverSelected Then
                    bFound = True
                    Exit For
                End If
            Next

            If bFound Then
                ' Exit For leaves t at the index of the driver that was found.
                oDriver = DirectCast(tmpField(t).Clone, clsDriver)

                Transmit_SelectedDriverInfo(oDriver, False)
                _lastSentSelectedDriverInfo = DirectCast(oDriver.Clone, clsDriver)

                oDriver = Nothing
            End If
        End If
    End Sub


#End Region

#End Region

End Class
