' Builds display-update commands for the selected driver and for a filtered race field.
' Transmit_SelectedDriverInfo compares each enabled field of a driver with
' _lastSentSelectedDriverInfo. For each one that differs, it adds a
' "/SMM/SelectedDriver.<field>|<value>" entry ended by Chr(0), and joins the entries into one
' command that it adds to both lstVizCommands and lstVizCommandsToLog. FilterField parses
' _SelectedFilter and keeps clones of the drivers whose nationality or class matches. It pads that
' list with blank drivers up to the size of _Drivers, hands it to Transmit_FilteredField and
' records it in _LastSentFilteredRaceField. Both methods take their options from form state
' (_Settings, chkForceUppercase, _Drivers, _SelectedFilter) rather than from parameters.
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Commands list"
#End Region

#Region "Selected Driver - Does the commands"


    ''' <summary>
    ''' Sends only the fields that are enabled in _Settings and differ from
    ''' _lastSentSelectedDriverInfo. bForceUpdate = True sends every enabled field whatever its last
    ''' value. This method reads _lastSentSelectedDriverInfo but never assigns it, so the comparison
    ''' baseline is whatever the rest of the form has stored there.
    ''' </summary>
    Private Sub Transmit_SelectedDriverInfo(ByVal driver As clsDriver, Optional ByVal bForceUpdate As Boolean = False)

        ' Both objects must exist. If _lastSentSelectedDriverInfo is Nothing, nothing is queued,
        ' even when bForceUpdate is True.
        If Not driver Is Nothing And Not _lastSentSelectedDriverInfo Is Nothing Then
            ' Collects every changed field of this call into a single string, so the whole update
            ' goes out as one queued command.
            Dim FullDriverCommand As String = ""

            If _Settings.DriverNickName = True Then
                ' Text fields are compared after Trim and ToLower, so case or padding changes
                ' alone don't count. For example, "Smith " against a stored "smith" sends nothing
                ' unless bForceUpdate is True.
                If driver.DriverNickName.Trim.ToLower <> _lastSentSelectedDriverInfo.DriverNickName.Trim.ToLower Or bForceUpdate = True Then
                    Dim OneCommand As String = ""
                    ' With the uppercase option on, the trimmed uppercase value is written back
                    ' into the caller's driver object, not only into the command. Change detection
                    ' ran before this and ignores case, so it is unaffected.
                    If chkForceUppercase.Checked Then driver.DriverNickName = driver.DriverNickName.Trim.ToUpper
                    ' For example, "Jim" with uppercase on becomes
                    ' "/SMM/SelectedDriver.DriverNickName|JIM" followed by a Chr(0) terminator.
                    OneCommand = "/SMM/SelectedDriver.DriverNickName|" & driver.DriverNickName.Trim & Chr(0)
                    FullDriverCommand &= OneCommand
                End If
            End If

            If _Settings.DriverFirstName = True Then
                If driver.DriverFirstName.Trim.ToLower <> _lastSentSelectedDriverInfo.DriverFirstName.Trim.ToLower Or bForceUpdate = True Then
                    Dim OneCommand As String = ""
                    If chkForceUppercase.Checked Then driver.DriverFirstName = driver.DriverFirstName.Trim.ToUpper
                    OneCommand = "/SMM/SelectedDriver.DriverFirstName|" & driver.DriverFirstName.Trim & Chr(0)
                    FullDriverCommand &= OneCommand
                End If
            End If

            If _Settings.DriverLastName = True Then
                If driver.DriverLastName.Trim.ToLower <> _lastSentSelectedDriverInfo.DriverLastName.Trim.ToLower Or bForceUpdate = True Then
                    Dim OneCommand As String = ""
                    If chkForceUppercase.Checked Then driver.DriverLastName = driver.DriverLastName.Trim.ToUpper
                    OneCommand = "/SMM/SelectedDriver.DriverLastName|" & driver.DriverLastName.Trim & Chr(0)
                    FullDriverCommand &= OneCommand
                End If
            End If

            If _Settings.DriverImageName = True Then
                If driver.DriverImageName.Trim.ToLower <> _lastSentSelectedDriverInfo.DriverImageName.Trim.ToLower Or bForceUpdate = True Then
                    Dim OneCommand As String = ""
                    ' The image name is sent trimmed with its case kept and is not uppercased,
                    ' even when the uppercase option is on.
                    OneCommand = "/SMM/SelectedDriver.DriverImageName|" & driver.DriverImageName.Trim & Chr(0)
                    FullDriverCommand &= OneCommand
                End If
            End If
            If _Settings.DriverNationality = True Then

                If driver.DriverNationality.Trim.ToLower <> _lastSentSelectedDriverInfo.DriverNationality.Trim.ToLower Or bForceUpdate = True Then
                    Dim OneCommand As String = ""
                    ' Nationality is sent lowercased whatever the uppercase option says. The same
                    ' holds for vehicle number, registration number, class number and the practice
                    ' text fields below.
                    OneCommand = "/SMM/SelectedDriver.DriverNationality|" & driver.DriverNationality.Trim.ToLower & Chr(0)
                    FullDriverCommand &= OneCommand
                End If
            End If

            If _Settings.DriverAdditional = True Then

                If driver.DriverAdditional.Trim.ToLower <> _lastSentSelectedDriverInfo.DriverAdditional.Trim.ToLower Or bForceUpdate = True Then
                    Dim OneCommand As String = ""
                    If chkForceUppercase.Checked Then driver.DriverAdditional = driver.DriverAdditional.Trim.ToUpper
                    OneCommand = "/SMM/SelectedDriver.DriverAdditional|" & driver.DriverAdditional.Trim & Chr(0)
                    FullDriverCommand &= OneCommand
                End If
            End If

            If _Settings.VehicleNumber = True Then
                If driver.VehicleNumber.Trim.ToLower <> _lastSentSelectedDriverInfo.VehicleNumber.Trim.ToLower Or bForceUpdate = True Then
                    Dim OneCommand As String = ""
                    OneCommand = "/SMM/SelectedDriver.VehicleNumber|" & driver.VehicleNumber.Trim.ToLower & Chr(0)
                    FullDriverCommand &= OneCommand
                End If
            End If


            If _Settings.VehicleRegistrationNumber = True Then
                If driver.VehicleRegistrationNumber.Trim.ToLower <> _lastSentSelectedDriverInfo.VehicleRegistrationNumber.Trim.ToLower Or bForceUpdate = True Then
                    Dim OneCommand As String = ""
                    OneCommand = "/SMM/SelectedDriver.VehicleRegistrationNumber|" & driver.VehicleRegistrationNumber.Trim.ToLower & Chr(0)
                    FullDriverCommand &= OneCommand
                End If
            End If

            If _Settings.ClassNumber = True Then
                If driver.ClassNumber.Trim.ToLower <> _lastSentSelectedDriverInfo.ClassNumber.Trim.ToLower Or bForceUpdate = True Then
                    Dim OneCommand As String = ""
                    ' ClassNumber is sent lowercased, which matches the lowercase comparison
                    ' FilterField uses for "CLS" filters.
                    OneCommand = "/SMM/SelectedDriver.ClassNumber|" & driver.ClassNumber.Trim.ToLower & Chr(0)
                    FullDriverCommand &= OneCommand
                End If
            End If

            'Practice


            If _Settings.Practice_BestLap = True Then
                ' Practice results are held as strings, so they get the same trimmed,
                ' case-insensitive change test as the name fields.
                If driver.Practice_BestLap.Trim.ToLower <> _lastSentSelectedDriverInfo.Practice_BestLap.Trim.ToLower Or bForceUpdate = True Then
                    Dim OneCommand As String = ""
                    OneCommand = "/SMM/SelectedDriver.Practice_BestLap|" & driver.Practice_BestLap.Trim.ToLower & Chr(0)
                    FullDriverCommand &= OneCommand
                End If
            End If

            If _Settings.Practice_BestLapTime = True Then
                If driver.Practice_BestLapTime.Trim.ToLower <> _lastSentSelectedDriverInfo.Practice_BestLapTime.Trim.ToLower Or bForceUpdate = True Then
                    Dim OneCommand As String = ""
                    OneCommand = "/SMM/SelectedDriver.Practice_BestLapTime|" & driver.Practice_BestLapTime.Trim.ToLower & Chr(0)
                    FullDriverCommand &= OneCommand
                End If
            End If

            If _Settings.Practice_BestLapMPH = True Then
                If driver.Practice_BestLapMPH.Trim.ToLower <> _lastSentSelectedDriverInfo.Practice_BestLapMPH.Trim.ToLower Or bForceUpdate = True Then
                    Dim OneCommand As String = ""
                    OneCommand = "/SMM/SelectedDriver.Practice_BestLapMPH|" & driver.Practice_BestLapMPH.Trim.ToLower & Chr(0)
                    FullDriverCommand &= OneCommand
                End If
            End If

            If _Settings.iCurrentPracticePosition = True Then
                ' Positions, lap counts, times and speeds from here down are compared with <> on
                ' their raw values, without trimming or case folding, and sent through ToString.
                If driver.iCurrentPracticePosition <> _lastSentSelectedDriverInfo.iCurrentPracticePosition Or bForceUpdate = True Then
                    Dim OneCommand As String = ""
                    OneCommand = "/SMM/SelectedDriver.iCurrentPracticePosition|" & driver.iCurrentPracticePosition.ToString & Chr(0)
                    FullDriverCommand &= OneCommand
                End If
            End If


            If _Settings.Race_NumberOfLaps = True Then
                If driver.Race_NumberOfLaps <> _lastSentSelectedDriverInfo.Race_NumberOfLaps Or bForceUpdate = True Then
                    Dim OneCommand As String = ""
                    OneCommand = "/SMM/SelectedDriver.Race_NumberOfLaps|" & driver.Race_NumberOfLaps.ToString & Chr(0)
                    FullDriverCommand &= OneCommand
                End If
            End If
            If _Settings.Race_TotalTime = True Then
                If driver.Race_TotalTime <> _lastSentSelectedDriverInfo.Race_TotalTime Or bForceUpdate = True Then

                    Dim OneCommand As String = ""
                    OneCommand = "/SMM/SelectedDriver.Race_TotalTime|" & driver.Race_TotalTime.ToString & Chr(0)
                    FullDriverCommand &= OneCommand
                End If
            End If

            If _Settings.iCurrentRacePosition = True Then
                If driver.iCurrentRacePosition <> _lastSentSelectedDriverInfo.iCurrentRacePosition Or bForceUpdate = True Then
                    Dim OneCommand As String = ""
                    OneCommand = "/SMM/SelectedDriver.iCurrentRacePosition|" & driver.iCurrentRacePosition.ToString & Chr(0)
                    FullDriverCommand &= OneCommand
                End If
            End If

            If _Settings.Pass_LastLapTime = True Then
                If driver.Pass_LastLapTime <> _lastSentSelectedDriverInfo.Pass_LastLapTime Or bForceUpdate = True Then

                    Dim OneCommand As String = ""
                    OneCommand = "/SMM/SelectedDriver.Pass_LastLapTime|" & driver.Pass_LastLapTime.ToString & Chr(0)
                    FullDriverCommand &= OneCommand
                End If
            End If
            If _Settings.Pass_LastLapMPH = True Then
                If driver.Pass_LastLapMPH <> _lastSentSelectedDriverInfo.Pass_LastLapMPH Or bForceUpdate = True Then

                    Dim OneCommand As String = ""
                    OneCommand = "/SMM/SelectedDriver.Pass_LastLapMPH|" & driver.Pass_LastLapMPH.ToString & Chr(0)
                    FullDriverCommand &= OneCommand
                End If
            End If
            ' The setting flag is named TimeBehindLeader, but the value and command path come from
            ' Race_TimeBehindLeader.
            If _Settings.TimeBehindLeader = True Then

                If driver.Race_TimeBehindLeader <> _lastSentSelectedDriverInfo.Race_TimeBehindLeader Or bForceUpdate = True Then
                    Dim OneCommand As String = ""
                    OneCommand = "/SMM/SelectedDriver.Race_TimeBehindLeader|" & driver.Race_TimeBehindLeader.ToString & Chr(0)
                    FullDriverCommand &= OneCommand
                End If
            End If
            If _Settings.DeltaDriver = True Then
                If driver.Race_DeltaDriver <> _lastSentSelectedDriverInfo.Race_DeltaDriver Or bForceUpdate = True Then
                    Dim OneCommand As String = ""
                    ' The command path is "DeltaDriver", not the property name Race_DeltaDriver,
                    ' so the receiving side must listen for the shorter name.
                    OneCommand = "/SMM/SelectedDriver.DeltaDriver|" & driver.Race_DeltaDriver.ToString & Chr(0)

                    FullDriverCommand &= OneCommand
                End If
            End If
            ' Queues the joined command only when at least one field was added. A call in which
            ' nothing changed adds no empty entries to either list.
            If FullDriverCommand <> "" Then

                lstVizCommands.Add(FullDriverCommand)
                lstVizCommandsToLog.Add(FullDriverCommand)
            End If

            FullDriverCommand = ""

        End If


    End Sub

    ' Filters the racefield by the selected filter (nationality or class), pads it with empty drivers and transmits it
    Private Sub FilterField(ByRef _RF As List(Of clsDriver))
        ' An empty or whitespace-only filter makes the whole method do nothing: no transmit, and
        ' _LastSentFilteredRaceField is left as it was.
        If _SelectedFilter.Trim <> "" Then
            ' Uppercase or Lowercase not important on the input
            Dim prefix As String = "", key As String = ""

            ' "NAT:gb" gives prefix "NAT" and key "gb". A string with more than one colon, such as
            ' "a:b:c", splits into three parts, so prefix and key both stay empty.
            If _SelectedFilter.Contains(":") Then
                Try
                    Dim arr() As String = _SelectedFilter.Split(":"c)
                    If arr.Length = 2 Then
                        prefix = arr(0).Trim
                        key = arr(1).Trim
                    End If
                Catch ex As Exception

                End Try
            Else
                ' only key is given
                key = _SelectedFilter.Trim
            End If

            ' _RF is sorted by GetPosition in place, so the caller's list comes back reordered.
            If Not _RF Is Nothing AndAlso _RF.Count > 0 Then
                'validate the input field
                Dim bValidated As Boolean = False
                ' Sort the Racefield to Position (please give a sorted field if have the time)
                _RF.Sort(Function(d1, d2) d1.GetPosition.CompareTo(d2.GetPosition))
                bValidated = ValidateRaceField_byRacePOS(_RF) ' Validate the field, must start with driver in Position=1 - one position at a time
                ' The racefield to be sorted
                Dim _FilteredRaceField As New List(Of clsDriver)

                For Each driver In _RF
                    ' With no prefix (a plain filter, or a colon string that didn't split into
                    ' exactly two parts), the else branch below matches nationality against the
                    ' whole trimmed filter text.
                    If prefix.Trim <> "" Then
                        ' The prefix is matched without regard to case ("nat" works). An unknown
                        ' prefix matches no driver, so nothing is transmitted.
                        Select Case prefix.ToUpper
                            Case "NAT"
                                If driver.DriverNationality.Trim.ToLower = key.Trim.ToLower Then
                                    ' Clones go into the filtered list, so the padding and
                                    ' transmit steps below never touch the caller's driver
                                    ' objects.
                                    _FilteredRaceField.Add(driver.Clone)
                                End If
                            Case "CLS"
                                If driver.ClassNumber.Trim.ToLower = key.Trim.ToLower Then
                                    _FilteredRaceField.Add(driver.Clone)
                                End If
                        End Select
                    Else
                        ' For example, the filter "GB" keeps drivers whose nationality is "gb",
                        ' "GB " or "Gb".
                        If driver.DriverNationality.Trim.ToLower = _SelectedFilter.Trim.ToLower Then
                            _FilteredRaceField.Add(driver.Clone)
                        End If
                    End If
                Next

                ' If no driver matched, nothing is sent and the previously recorded filtered field
                ' stays in place.
                If Not _FilteredRaceField Is Nothing AndAlso _FilteredRaceField.Count > 0 Then
                    ' Sort the racefield to Position (please give a sorted field if have the time)
                    _FilteredRaceField.Sort(Function(d1, d2) d1.GetPosition.CompareTo(d2.GetPosition))

                    ' Add empty drivers to fill the field
                    If _Drivers.Count > _FilteredRaceField.Count Then
                        ' Pads the list to the length of _Drivers. For example, 20 entries in
                        ' _Drivers and 3 matches append 17 new blank drivers, giving 20 entries.
                        ' If the matches already number at least that many, no padding is added.
                        Dim Difference As Integer = _Drivers.Count - _FilteredRaceField.Count

                        For i = 0 To Difference - 1
                            _FilteredRaceField.Add(New clsDriver)
                        Next
                    End If

                    ' Transmit FilteredRaceField 
                    Transmit_FilteredField(_FilteredRaceField)

                    ' Replaces the record with exactly the list just transmitted, blank padding
                    ' drivers included.
                    _LastSentFilteredRaceField.Clear()
                    For Each d As clsDriver In _FilteredRaceField
                        _LastSentFilteredRaceField.Add(d)
                    Next
                End If
            End If
        End If
    End Sub

#End Region


End Class
