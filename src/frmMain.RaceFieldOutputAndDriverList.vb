' Turns a list of drivers into Viz template commands and handles the form's driver-list editing.
' Transmit_RaceField walks the list by index and builds command strings made of
' "/SMM/PosN.Field|value" segments, each ended by a null character. It queues each string on both
' lstVizCommands and lstVizCommandsToLog. Most fields are sent only when their _Settings flag is
' on and the value differs from the matching _LastSentRaceField entry. Edits in dgvDriverInfo feed
' back into _Drivers and _RaceField: the last column picks the selected driver by registration
' number for telemetry, and column 5 stores a nickname. The clear buttons replace the shared lists
' after a confirmation, and incoming byte arrays are collected in lRMonitorPackets.
Imports System.Net.Sockets
Imports System.Runtime.Serialization.Formatters.Binary
Imports Newtonsoft.Json

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles slots in index order, and slot iCtr is addressed as Pos(iCtr+1). Per driver, the
    ''' identity fields (nickname through class number) go into one command and the timing fields
    ''' (practice, race, pass, gap, delta) into a second. A driver therefore yields zero, one or two
    ''' queued strings. Comparisons with _LastSentRaceField are trimmed and case-insensitive, so a
    ''' change only in letter case or surrounding spaces is not resent.
    ''' </summary>
    Private Sub Transmit_RaceField(ByVal tmpField As List(Of clsDriver))


        'Exit out if there are no drivers to report
        If IsNothing(tmpField) = True Then
            Exit Sub
        End If
        If tmpField.Count <= 0 Then
            Exit Sub
        End If

        Dim iCtr As Int32

        'Track if all drivers have been parsed
        For iCtr = 0 To tmpField.Count - 1

            'Exit out of procedure if driver count is at its max
            If iCtr >= 999 Then

                Exit Sub

            End If

            ' Reset for each driver. It stays empty when the entry is Nothing or nothing changed,
            ' and an empty string is never queued.
            Dim sLine As String = ""

            If IsNothing(tmpField.Item(iCtr)) = False Then 'Report if the driver entry exists

                Dim bPosition As Boolean = False
                ' A race position of 1000 or more switches this driver into blanking mode. Every
                ' enabled field, and the nickname, is then sent with no value (only the null
                ' terminator), and no comparison with the last-sent data is made.
                If tmpField.Item(iCtr).iCurrentRacePosition >= 1000 Then
                    bPosition = True
                End If

                'Make sure the last sent driver 
                If _LastSentRaceField.Count <= iCtr Then

                    Dim tmpDriver As New clsDriver()
                    _LastSentRaceField.Add(tmpDriver)

                End If

                If bPosition = True Then

                    Dim sDriverNickname As String = "/SMM/Pos" & iCtr + 1 & ".DriverNickName|" & ControlChars.NullChar 'Appends a null character to the end of the line to clear out the Viz template field before entering the next line. 

                    sLine = sLine & sDriverNickname

                Else

                    ' The nickname is sent on every call, whatever the settings and the last-sent
                    ' data. It falls back to the trimmed last name when the nickname is blank. For
                    ' example, index 2 with nickname "ace" and uppercase on gives
                    ' "/SMM/Pos3.DriverNickName|ACE" followed by a null character.
                    If tmpField.Item(iCtr).DriverNickName.Trim = "" Then

                        Dim sDriverNickname As String = ""

                        'Force display name uppercase, if applicable
                        If chkForceUppercase.Checked = True Then

                            sDriverNickname = "/SMM/Pos" & iCtr + 1 & ".DriverNickName|" & tmpField.Item(iCtr).DriverLastName.Trim.ToUpper & ControlChars.NullChar 'Appends a null character to the end of the line to clear out the Viz template field before entering the next line. 

                        Else

                            sDriverNickname = "/SMM/Pos" & iCtr + 1 & ".DriverNickName|" & tmpField.Item(iCtr).DriverLastName.Trim & ControlChars.NullChar 'Appends a null character to the end of the line to clear out the Viz template field before entering the next line. 

                        End If

                        sLine = sLine & sDriverNickname

                    Else

                        Dim sDriverNickname As String = ""

                        'Force display name uppercase, if applicable
                        If chkForceUppercase.Checked = True Then

                            sDriverNickname = "/SMM/Pos" & iCtr + 1 & ".DriverNickName|" & tmpField.Item(iCtr).DriverNickName.Trim.ToUpper & ControlChars.NullChar 'Appends a null character to the end of the line to clear out the Viz template field before entering the next line. 

                        Else

                            sDriverNickname = "/SMM/Pos" & iCtr + 1 & ".DriverNickName|" & tmpField.Item(iCtr).DriverNickName.Trim & ControlChars.NullChar 'Appends a null character to the end of the line to clear out the Viz template field before entering the next line. 

                        End If

                        sLine = sLine & sDriverNickname

                    End If

                End If

                ' Each remaining field follows the same pattern. It is skipped unless its
                ' _Settings flag is on and blanked in blanking mode. Otherwise it is added only
                ' when its trimmed lowercase value differs from the same field of
                ' _LastSentRaceField at this index.
                If _Settings.DriverFirstName = True Then

                    If bPosition = True Then

                        Dim sFirstName As String = "/SMM/Pos" & iCtr + 1 & ".DriverFirstName|" & ControlChars.NullChar

                        sLine = sLine & sFirstName

                    Else

                        If tmpField.Item(iCtr).DriverFirstName.Trim.ToLower <> _LastSentRaceField.Item(iCtr).DriverFirstName.Trim.ToLower Then

                            'Force driver full name to be displayed with uppercase, if applicable
                            If chkForceUppercase.Checked = True Then

                                ' Uppercasing writes back into the caller's driver object, not
                                ' just the outgoing text, so later reads of tmpField see the
                                ' uppercased value. It runs only after a change was detected,
                                ' which is why the case-insensitive comparison above still matches
                                ' afterwards.
                                tmpField.Item(iCtr).DriverFirstName = tmpField.Item(iCtr).DriverFirstName.ToUpper

                            End If

                            Dim sFirstName As String = "/SMM/Pos" & iCtr + 1 & ".DriverFirstName|" & tmpField.Item(iCtr).DriverFirstName.Trim & ControlChars.NullChar

                            sLine = sLine & sFirstName

                        End If

                    End If

                End If

                If _Settings.DriverLastName = True Then

                    If bPosition = True Then

                        Dim sLastName As String = "/SMM/Pos" & iCtr + 1 & ".DriverLastName|" & ControlChars.NullChar

                        sLine = sLine & sLastName

                    Else

                        If tmpField.Item(iCtr).DriverLastName.Trim.ToLower <> _LastSentRaceField.Item(iCtr).DriverLastName.Trim.ToLower Then

                            'Force driver full name to be displayed with uppercase, if applicable
                            If chkForceUppercase.Checked = True Then

                                ' Same write-back into tmpField as for the first name.
                                tmpField.Item(iCtr).DriverLastName = tmpField.Item(iCtr).DriverLastName.ToUpper

                            End If

                            Dim sLastName As String = "/SMM/Pos" & iCtr + 1 & ".DriverLastName|" & tmpField.Item(iCtr).DriverLastName.Trim & ControlChars.NullChar

                            sLine = sLine & sLastName

                        End If

                    End If

                End If

                ' Image name, vehicle number, registration number and class number are never
                ' uppercased, even with chkForceUppercase checked.
                If _Settings.DriverImageName = True Then

                    If bPosition = True Then

                        Dim sDriverImageName As String = "/SMM/Pos" & iCtr + 1 & ".DriverImageName|" & ControlChars.NullChar

                        sLine = sLine & sDriverImageName

                    Else

                        If tmpField.Item(iCtr).DriverImageName.Trim.ToLower <> _LastSentRaceField.Item(iCtr).DriverImageName.Trim.ToLower Then

                            Dim sDriverImageName As String = "/SMM/Pos" & iCtr + 1 & ".DriverImageName|" & tmpField.Item(iCtr).DriverImageName.Trim & ControlChars.NullChar

                            sLine = sLine & sDriverImageName

                        End If

                    End If

                End If

                If _Settings.DriverNationality = True Then

                    If bPosition = True Then

                        Dim sNationality As String = "/SMM/Pos" & iCtr + 1 & ".DriverNationality|" & ControlChars.NullChar

                        sLine = sLine & sNationality

                    Else

                        If tmpField.Item(iCtr).DriverNationality.Trim.ToLower <> _LastSentRaceField.Item(iCtr).DriverNationality.Trim.ToLower Then

                            'Force nationality to be displayed with uppercase, if applicable
                            If chkForceUppercase.Checked = True Then

                                ' Same write-back into tmpField as for the first name.
                                tmpField.Item(iCtr).DriverNationality = tmpField.Item(iCtr).DriverNationality.ToUpper

                            End If

                            Dim sNationality As String = "/SMM/Pos" & iCtr + 1 & ".DriverNationality|" & tmpField.Item(iCtr).DriverNationality.Trim & ControlChars.NullChar

                            sLine = sLine & sNationality

                        End If

                    End If

                End If

                If _Settings.DriverAdditional = True Then

                    If bPosition = True Then

                        Dim sAdditional As String = "/SMM/Pos" & iCtr + 1 & ".DriverAdditional|" & ControlChars.NullChar

                        sLine = sLine & sAdditional

                    Else

                        If tmpField.Item(iCtr).DriverAdditional.Trim.ToLower <> _LastSentRaceField.Item(iCtr).DriverAdditional.Trim.ToLower Then

                            'Force additional info to be displayed with uppercase, if applicable
                            If chkForceUppercase.Checked = True Then

                                ' Same write-back into tmpField as for the first name.
                                tmpField.Item(iCtr).DriverAdditional = tmpField.Item(iCtr).DriverAdditional.ToUpper

                            End If

                            Dim sAdditional As String = "/SMM/Pos" & iCtr + 1 & ".DriverAdditional|" & tmpField.Item(iCtr).DriverAdditional.Trim & ControlChars.NullChar

                            sLine = sLine & sAdditional

                        End If

                    End If

                End If

                If _Settings.VehicleNumber = True Then

                    If bPosition = True Then

                        Dim sVehicleNumber As String = "/SMM/Pos" & iCtr + 1 & ".VehicleNumber|" & ControlChars.NullChar

                        sLine = sLine & sVehicleNumber

                    Else

                        If tmpField.Item(iCtr).VehicleNumber.Trim.ToLower <> _LastSentRaceField.Item(iCtr).VehicleNumber.Trim.ToLower Then

                            Dim sVehicleNumber As String = "/SMM/Pos" & iCtr + 1 & ".VehicleNumber|" & tmpField.Item(iCtr).VehicleNumber.Trim & ControlChars.NullChar

                            sLine = sLine & sVehicleNumber

                        End If

                    End If

                End If

                If _Settings.VehicleRegistrationNumber = True Then

                    If bPosition = True Then

                        Dim sVehicleRegistrationNumber As String = "/SMM/Pos" & iCtr + 1 & ".VehicleRegistrationNumber|" & ControlChars.NullChar

                        sLine = sLine & sVehicleRegistrationNumber

                    Else

                        If tmpField.Item(iCtr).VehicleRegistrationNumber.Trim.ToLower <> _LastSentRaceField.Item(iCtr).VehicleRegistrationNumber.Trim.ToLower Then

                            Dim sVehicleRegistrationNumber As String = "/SMM/Pos" & iCtr + 1 & ".VehicleRegistrationNumber|" & tmpField.Item(iCtr).VehicleRegistrationNumber.Trim & ControlChars.NullChar

                            sLine = sLine & sVehicleRegistrationNumber

                        End If

                    End If

                End If

                If _Settings.ClassNumber = True Then

                    If bPosition = True Then

                        Dim sClassNumber As String = "/SMM/Pos" & iCtr + 1 & ".ClassNumber|" & ControlChars.NullChar

                        sLine = sLine & sClassNumber

                    Else

                        If tmpField.Item(iCtr).ClassNumber.Trim.ToLower <> _LastSentRaceField.Item(iCtr).ClassNumber.Trim.ToLower Then

                            Dim sClassNumber As String = "/SMM/Pos" & iCtr + 1 & ".ClassNumber|" & tmpField.Item(iCtr).ClassNumber.Trim & ControlChars.NullChar

                            sLine = sLine & sClassNumber

                        End If

                    End If

                End If

                ' Flushes the identity fields as their own command so the timing fields below
                ' start a new string. Both lists receive the same text.
                If sLine <> "" Then
                    lstVizCommands.Add(sLine)
                    lstVizCommandsToLog.Add(sLine)
                    sLine = ""
                End If

                ' The timing fields build a fresh sLine, emptied by the flush above.
                If _Settings.Practice_BestLap = True Then

                    If bPosition = True Then

                        Dim sPractice_BestLap As String = "/SMM/Pos" & iCtr + 1 & ".Practice_BestLap|" & ControlChars.NullChar

                        sLine = sLine & sPractice_BestLap

                    Else

                        If tmpField.Item(iCtr).Practice_BestLap.Trim.ToLower <> _LastSentRaceField.Item(iCtr).Practice_BestLap.Trim.ToLower Then

                            Dim sPractice_BestLap As String = "/SMM/Pos" & iCtr + 1 & ".Practice_BestLap|" & tmpField.Item(iCtr).Practice_BestLap.Trim & ControlChars.NullChar

                            sLine = sLine & sPractice_BestLap

                        End If

                    End If

                End If

                If _Settings.Practice_BestLapTime = True Then

                    If bPosition = True Then

                        Dim sPractice_BestLapTime As String = "/SMM/Pos" & iCtr + 1 & ".Practice_BestLapTime|" & ControlChars.NullChar

                        sLine = sLine & sPractice_BestLapTime

                    Else

                        If tmpField.Item(iCtr).Practice_BestLapTime.Trim.ToLower <> _LastSentRaceField.Item(iCtr).Practice_BestLapTime.Trim.ToLower Then

                            Dim sPractice_BestLapTime As String = "/SMM/Pos" & iCtr + 1 & ".Practice_BestLapTime|" & tmpField.Item(iCtr).Practice_BestLapTime.Trim & ControlChars.NullChar

                            sLine = sLine & sPractice_BestLapTime

                        End If

                    End If

                End If

                If _Settings.Practice_BestLapMPH = True Then

                    If bPosition = True Then

                        Dim sPractice_BestLapMPH As String = "/SMM/Pos" & iCtr + 1 & ".Practice_BestLapMPH|" & ControlChars.NullChar

                        sLine = sLine & sPractice_BestLapMPH

                    Else

                        If tmpField.Item(iCtr).Practice_BestLapMPH.Trim.ToLower <> _LastSentRaceField.Item(iCtr).Practice_BestLapMPH.Trim.ToLower Then

                            Dim sPractice_BestLapMPH As String = "/SMM/Pos" & iCtr + 1 & ".Practice_BestLapMPH|" & tmpField.Item(iCtr).Practice_BestLapMPH.Trim & ControlChars.NullChar

                            sLine = sLine & sPractice_BestLapMPH

                        End If

                    End If

                End If

                If _Settings.iCurrentPracticePosition = True Then

                    If bPosition = True Then

                        Dim siCurrentPracticePosition As String = "/SMM/Pos" & iCtr + 1 & ".iCurrentPracticePosition|" & ControlChars.NullChar

                        sLine = sLine & siCurrentPracticePosition

                    Else

                        ' The practice position is an integer and is compared and sent as its
                        ' ToString text.
                        If tmpField.Item(iCtr).iCurrentPracticePosition.ToString.Trim.ToLower <> _LastSentRaceField.Item(iCtr).iCurrentPracticePosition.ToString.Trim.ToLower Then

                            Dim siCurrentPracticePosition As String = "/SMM/Pos" & iCtr + 1 & ".iCurrentPracticePosition|" & tmpField.Item(iCtr).iCurrentPracticePosition.ToString.Trim & ControlChars.NullChar

                            sLine = sLine & siCurrentPracticePosition

                        End If

                    End If

                End If

                If _Settings.Race_NumberOfLaps = True Then

                    If bPosition = True Then

                        Dim sNumberOfLaps As String = "/SMM/Pos" & iCtr + 1 & ".Race_NumberOfLaps|" & ControlChars.NullChar

                        sLine = sLine & sNumberOfLaps

                    Else

                        If tmpField.Item(iCtr).Race_NumberOfLaps.Trim.ToLower <> _LastSentRaceField.Item(iCtr).Race_NumberOfLaps.Trim.ToLower Then

                            Dim sNumberOfLaps As String = "/SMM/Pos" & iCtr + 1 & ".Race_NumberOfLaps|" & tmpField.Item(iCtr).Race_NumberOfLaps.Trim & ControlChars.NullChar

                            sLine = sLine & sNumberOfLaps

                        End If

                    End If

                End If


                If _Settings.Race_TotalTime = True Then

                    If bPosition = True Then

                        Dim sTotalTime As String = "/SMM/Pos" & iCtr + 1 & ".Race_TotalTime|" & ControlChars.NullChar

                        sLine = sLine & sTotalTime

                    Else

                        If tmpField.Item(iCtr).Race_TotalTime.Trim.ToLower <> _LastSentRaceField.Item(iCtr).Race_TotalTime.Trim.ToLower Then

                            Dim sTotalTime As String = "/SMM/Pos" & iCtr + 1 & ".Race_TotalTime|" & tmpField.Item(iCtr).Race_TotalTime.Trim & ControlChars.NullChar

                            sLine = sLine & sTotalTime

                        End If

                    End If

                End If

                ' In blanking mode the race position itself is sent empty. Below 1000 it is sent
                ' as its plain number when it changed.
                If _Settings.iCurrentRacePosition = True Then

                    If bPosition = True Then

                        Dim siCurrentRacePosition As String = "/SMM/Pos" & iCtr + 1 & ".iCurrentRacePosition|" & ControlChars.NullChar

                        sLine = sLine & siCurrentRacePosition

                    Else

                        If tmpField.Item(iCtr).iCurrentRacePosition.ToString.Trim.ToLower <> _LastSentRaceField.Item(iCtr).iCurrentRacePosition.ToString.Trim.ToLower Then

                            Dim siCurrentRacePosition As String = "/SMM/Pos" & iCtr + 1 & ".iCurrentRacePosition|" & tmpField.Item(iCtr).iCurrentRacePosition.ToString.Trim & ControlChars.NullChar

                            sLine = sLine & siCurrentRacePosition

                        End If

                    End If

                End If

                If _Settings.Pass_LastLapTime = True Then

                    If bPosition = True Then

                        Dim sPass_LastLapTime As String = "/SMM/Pos" & iCtr + 1 & ".Pass_LastLapTime|" & ControlChars.NullChar

                        sLine = sLine & sPass_LastLapTime

                    Else

                        If tmpField.Item(iCtr).Pass_LastLapTime.Trim.ToLower <> _LastSentRaceField.Item(iCtr).Pass_LastLapTime.Trim.ToLower Then

                            Dim sPass_LastLapTime As String = "/SMM/Pos" & iCtr + 1 & ".Pass_LastLapTime|" & tmpField.Item(iCtr).Pass_LastLapTime.Trim & ControlChars.NullChar

                            sLine = sLine & sPass_LastLapTime

                        End If

                    End If

                End If

                If _Settings.Pass_LastLapMPH = True Then

                    If bPosition = True Then

                        Dim sPass_LastLapMPH As String = "/SMM/Pos" & iCtr + 1 & ".Pass_LastLapMPH|" & ControlChars.NullChar

                        sLine = sLine & sPass_LastLapMPH

                    Else

                        If tmpField.Item(iCtr).Pass_LastLapMPH.Trim.ToLower <> _LastSentRaceField.Item(iCtr).Pass_LastLapMPH.Trim.ToLower Then

                            Dim sPass_LastLapMPH As String = "/SMM/Pos" & iCtr + 1 & ".Pass_LastLapMPH|" & tmpField.Item(iCtr).Pass_LastLapMPH.Trim & ControlChars.NullChar

                            sLine = sLine & sPass_LastLapMPH

                        End If

                    End If

                End If

                ' The TimeBehindLeader flag reads Race_TimeBehindLeader and targets the template
                ' field of that same name.
                If _Settings.TimeBehindLeader = True Then

                    If bPosition = True Then

                        Dim sTimeBehindLeader As String = "/SMM/Pos" & iCtr + 1 & ".Race_TimeBehindLeader|" & ControlChars.NullChar

                        sLine = sLine & sTimeBehindLeader

                    Else

                        If tmpField.Item(iCtr).Race_TimeBehindLeader.Trim.ToLower <> _LastSentRaceField.Item(iCtr).Race_TimeBehindLeader.Trim.ToLower Then

                            Dim sTimeBehindLeader As String = "/SMM/Pos" & iCtr + 1 & ".Race_TimeBehindLeader|" & tmpField.Item(iCtr).Race_TimeBehindLeader.Trim & ControlChars.NullChar

                            sLine = sLine & sTimeBehindLeader

                        End If

                    End If

                End If


                ' The DeltaDriver flag reads Race_DeltaDriver but writes to the template field
                ' named DeltaDriver, without the Race_ prefix.
                If _Settings.DeltaDriver = True Then

                    If bPosition = True Then

                        Dim sDeltaDriver As String = "/SMM/Pos" & iCtr + 1 & ".DeltaDriver|" & ControlChars.NullChar

                        sLine = sLine & sDeltaDriver

                    Else

                        If tmpField.Item(iCtr).Race_DeltaDriver.Trim.ToLower <> _LastSentRaceField.Item(iCtr).Race_DeltaDriver.Trim.ToLower Then

                            Dim sDeltaDriver As String = "/SMM/Pos" & iCtr + 1 & ".DeltaDriver|" & tmpField.Item(iCtr).Race_DeltaDriver.Trim & ControlChars.NullChar

                            sLine = sLine & sDeltaDriver

                        End If

                    End If

                End If

            End If

            ' Queues the timing command, if any. For a Nothing entry sLine is still empty, so that
            ' slot sends nothing at all.
            If sLine <> "" Then
                lstVizCommands.Add(sLine)
                lstVizCommandsToLog.Add(sLine)
                sLine = ""
            End If

        Next

    End Sub

    ''' <summary>
    ''' After confirmation, empties the grid and assigns a new empty list to _Drivers rather than
    ''' clearing the old one, then calls _RMonitorHeartbeat. With OkCancel, OK is the result that
    ''' proceeds, and Cancel leaves everything as it was.
    ''' </summary>
    Private Sub btnClearDrivers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearDrivers.Click
        Dim iResult As MsgBoxResult = MsgBox("Are you sure?", MsgBoxStyle.OkCancel, "Confirm")

        If iResult = MsgBoxResult.Ok Or iResult = MsgBoxResult.Yes Then
            dgvDriverInfo.Rows.Clear()
            _Drivers = New List(Of clsDriver)
            _RMonitorHeartbeat()
        End If
    End Sub

    ''' <summary>
    ''' Same confirmation flow as clearing drivers, applied to dgvRaceField and _RaceField.
    ''' </summary>
    Private Sub btnClearField_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearField.Click
        Dim iResult As MsgBoxResult = MsgBox("Are you sure?", MsgBoxStyle.OkCancel, "Confirm")

        If iResult = MsgBoxResult.Ok Or iResult = MsgBoxResult.Yes Then
            dgvRaceField.Rows.Clear()
            _RaceField = New List(Of clsDriver)
            _RMonitorHeartbeat()
        End If
    End Sub

    ''' <summary>
    ''' Same confirmation flow. It replaces _TrackInfo with a new clsTrackInfo, and no grid is
    ''' cleared.
    ''' </summary>
    Private Sub btnClearTrackInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearTrackInfo.Click
        Dim iResult As MsgBoxResult = MsgBox("Are you sure?", MsgBoxStyle.OkCancel, "Confirm")

        If iResult = MsgBoxResult.Ok Or iResult = MsgBoxResult.Yes Then
            _TrackInfo = New clsTrackInfo
            _RMonitorHeartbeat()
        End If
    End Sub

    ''' <summary>
    ''' Routes a finished edit by column: the last column handles driver selection and column 5
    ''' handles nicknames. If column 5 were also the last column, the selection branch would win.
    ''' Edits in other columns are not copied back to _Drivers here.
    ''' </summary>
    Private Sub dgvDriverInfo_CellEndEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvDriverInfo.CellEndEdit
        If e.ColumnIndex = dgvDriverInfo.ColumnCount - 1 Then

            SelectDriverForTelemetryAndFeatures(e.RowIndex, e.ColumnIndex)

        ElseIf e.ColumnIndex = 5 Then

            AssignNickName(e.RowIndex, e.ColumnIndex)

        End If
    End Sub

    ''' <summary>
    ''' Reads the edited selection cell as text and acts only on "true" or "false" (trimmed, any
    ''' case). Any other text just resets _lastSentSelectedDriverInfo. Selection is keyed on the
    ''' registration number in column 1, matched trimmed and case-insensitive. Every driver sharing
    ''' that number is selected and all others are cleared, in both _Drivers and _RaceField.
    ''' </summary>
    Private Sub SelectDriverForTelemetryAndFeatures(ByVal iRow As Integer, ByVal iCol As Integer)

        ' Discards the remembered selected-driver data on every edit of this column, before the
        ' new value is checked.
        _lastSentSelectedDriverInfo = New clsDriver

        Dim sVal As String = dgvDriverInfo.Rows(iRow).Cells(iCol).Value.ToString

        If sVal.Trim.ToLower = "true" Then

            Dim sDriverRegistrationNumber As String = dgvDriverInfo.Rows(iRow).Cells(1).Value.ToString

            If sDriverRegistrationNumber.Trim <> "" Then

                ' The parsers get the car number only when a telemetry type is configured. The
                ' driver flags below are updated either way.
                If _Settings.TelemetryType <> "" Then

                    TelemParser.SelectedCarNumber = sDriverRegistrationNumber
                    TelemParser_Indy.SelectedCarNumber = sDriverRegistrationNumber

                End If


                For iCtr = 0 To _Drivers.Count - 1

                    If IsNothing(_Drivers.Item(iCtr)) = False Then

                        If _Drivers.Item(iCtr).VehicleRegistrationNumber.Trim.ToLower = sDriverRegistrationNumber.Trim.ToLower Then

                            If sVal.Trim.ToLower = "true" Then

                                _Drivers.Item(iCtr).DriverSelected = True

                            ElseIf sVal.Trim.ToLower = "false" Then

                                _Drivers.Item(iCtr).DriverSelected = False

                            End If

                        Else

                            _Drivers.Item(iCtr).DriverSelected = False

                        End If

                    End If

                Next

                ' Only the driver grid is redrawn here. The _RaceField flags set below change in
                ' memory only.
                PopulateDriverInfoDatagrid(_Drivers)

                For iCtr = 0 To _RaceField.Count - 1

                    If IsNothing(_RaceField.Item(iCtr)) = False Then

                        If _RaceField.Item(iCtr).VehicleRegistrationNumber.Trim.ToLower = sDriverRegistrationNumber.Trim.ToLower Then

                            If sVal.Trim.ToLower = "true" Then

                                _RaceField.Item(iCtr).DriverSelected = True

                            ElseIf sVal.Trim.ToLower = "false" Then

                                _RaceField.Item(iCtr).DriverSelected = False

                            End If

                        Else

                            _RaceField.Item(iCtr).DriverSelected = False

                        End If

                    End If

                Next

            Else

                'If the registration number of the selected row is empty...

                For iCtr = 0 To _Drivers.Count - 1

                    If IsNothing(_Drivers.Item(iCtr)) = False Then
                        _Drivers.Item(iCtr).DriverSelected = False
                    End If

                Next

                For iCtr = 0 To _RaceField.Count - 1

                    If IsNothing(_RaceField.Item(iCtr)) = False Then

                        _RaceField.Item(iCtr).DriverSelected = False

                    End If

                Next

                ' Unlike the selection branch, the parsers are cleared regardless of the telemetry
                ' type setting.
                TelemParser.SelectedCarNumber = ""
                TelemParser_Indy.SelectedCarNumber = ""

            End If

        ElseIf sVal.Trim.ToLower = "false" Then

            'Remove selected driver and remove from telemetry

            For iCtr = 0 To _Drivers.Count - 1

                If IsNothing(_Drivers.Item(iCtr)) = False Then
                    _Drivers.Item(iCtr).DriverSelected = False
                End If

            Next

            For iCtr = 0 To _RaceField.Count - 1

                If IsNothing(_RaceField.Item(iCtr)) = False Then
                    _RaceField.Item(iCtr).DriverSelected = False
                End If

            Next

            ' Sends null characters for each telemetry value so the telemetry output is emptied
            ' when no driver is selected.
            Transmit_TelmetryInfo(ControlChars.NullChar, ControlChars.NullChar, ControlChars.NullChar, ControlChars.NullChar, ControlChars.NullChar, "", False)

            ' Builds a driver whose text fields each hold a single null character, the same marker
            ' the race-field commands use to empty a template field, with both positions set to 0.
            Dim tmpDriverEmptied As New clsDriver()

            With tmpDriverEmptied

                .CarSpeed = ControlChars.NullChar
                .CarBreak = ControlChars.NullChar
                .CarRPM = ControlChars.NullChar
                .CarThrottle = ControlChars.NullChar
                .ClassNumber = ControlChars.NullChar
                .DriverAdditional = ControlChars.NullChar
                .DriverFirstName = ControlChars.NullChar
                .DriverLastName = ControlChars.NullChar
                .DriverNationality = ControlChars.NullChar
                .DriverNickName = ControlChars.NullChar
                .DriverImageName = ControlChars.NullChar
                .DriverSelected = "FALSE"
                .iCurrentPracticePosition = 0
                .iCurrentRacePosition = 0
                .Pass_LastLapMPH = ControlChars.NullChar
                .Pass_LastLapTime = ControlChars.NullChar
                .Practice_BestLap = ControlChars.NullChar
                .Practice_BestLapMPH = ControlChars.NullChar
                .Practice_BestLapTime = ControlChars.NullChar
                .Race_DeltaDriver = ControlChars.NullChar
                .Race_NumberOfLaps = ControlChars.NullChar
                .Race_TimeBehindLeader = ControlChars.NullChar
                .Race_TotalTime = ControlChars.NullChar
                .VehicleNumber = ControlChars.NullChar
                .VehicleRegistrationNumber = ControlChars.NullChar

            End With

            Transmit_SelectedDriverInfo(tmpDriverEmptied, True)

            TelemParser.SelectedCarNumber = ""
            TelemParser_Indy.SelectedCarNumber = ""
        End If
    End Sub

    ''' <summary>
    ''' Copies a non-empty nickname edit onto the first driver in _Drivers whose registration number
    ''' (column 1, trimmed, case-insensitive) matches. Later drivers with the same number are not
    ''' changed. An emptied cell or a row without a registration number changes nothing, so clearing
    ''' the cell keeps the stored nickname.
    ''' </summary>
    Private Sub AssignNickName(ByVal iRow As Integer, ByVal iCol As Integer)

        Dim sVal As String = dgvDriverInfo.Rows(iRow).Cells(iCol).Value.ToString

        If sVal.Trim <> "" Then

            Dim sDriverRegistrationNumber As String = dgvDriverInfo.Rows(iRow).Cells(1).Value.ToString

            If sDriverRegistrationNumber.Trim <> "" Then

                For iCtr = 0 To _Drivers.Count - 1

                    If IsNothing(_Drivers.Item(iCtr)) = False Then

                        If _Drivers.Item(iCtr).VehicleRegistrationNumber.Trim.ToLower = sDriverRegistrationNumber.Trim.ToLower Then

                            _Drivers.Item(iCtr).DriverNickName = sVal

                            Exit For

                        End If

                    End If

                Next

            End If

        End If

    End Sub

    ''' <summary>
    ''' Opens the new-driver dialog modally. On OK, copies its text boxes into a new clsDriver
    ''' exactly as typed, without trimming, and appends it, creating _Drivers first if it is
    ''' Nothing, then redraws the grid. Image name, positions and timing values keep their clsDriver
    ''' defaults.
    ''' </summary>
    Private Sub btnAddDriver_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddDriver.Click

        Dim diaNewDriver As New diaNewEditDriver
        Dim iResult As DialogResult = diaNewDriver.ShowDialog(Me)

        If iResult = DialogResult.OK Or iResult = DialogResult.Yes Then

            Dim tmpDriver As New clsDriver()

            With tmpDriver

                .VehicleNumber = diaNewDriver.txtVNum.Text
                .VehicleRegistrationNumber = diaNewDriver.txtVehicleRegistrationNumber.Text
                .ClassNumber = diaNewDriver.txtClassNumber.Text
                .DriverFirstName = diaNewDriver.txtFirstName.Text
                .DriverLastName = diaNewDriver.txtLastname.Text
                .DriverNickName = diaNewDriver.txtNickname.Text
                .DriverNationality = diaNewDriver.txtNationality.Text
                .DriverAdditional = diaNewDriver.txtAdditional.Text

            End With

            If IsNothing(_Drivers) = False Then
                _Drivers.Add(tmpDriver)
            Else
                _Drivers = New List(Of clsDriver)
                _Drivers.Add(tmpDriver)
            End If


            PopulateDriverInfoDatagrid(_Drivers)

        End If

    End Sub

    ''' <summary>
    ''' Appends each received byte array to lRMonitorPackets. The list holds the same array object,
    ''' not a copy, so later writes to that buffer by the caller show up in the stored packet.
    ''' </summary>
    Private Sub _RMonitorByteArray(ByVal b() As Byte)

        lRMonitorPackets.Add(b)

    End Sub

End Class
