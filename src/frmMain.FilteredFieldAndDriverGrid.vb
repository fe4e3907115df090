' Turns the filtered driver field into queued on-air commands and mirrors the same drivers into
' the driver info grid and the available filters list. Transmit_FilteredField builds, for each
' driver slot, up to two command strings made of "/SMM/FilteredPosN.Field|value" entries, each
' ended by Chr(0). It appends every string to both lstVizCommands and lstVizCommandsToLog. Most
' fields are sent only when they differ, ignoring case and surrounding spaces, from the matching
' entry in _LastSentFilteredRaceField. PopulateDriverInfoDatagrid either edits grid rows in place
' or rebuilds them, and passes each driver's nationality and class to two helpers that add
' prefixed, de-duplicated entries to lstAvailableFilters.
Imports System.Management

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Variables"

#End Region 'Variables

#Region "Private Subs & Functions"

    ''' <summary>
    ''' Main subroutine to process and transmit the finalized filtered drivers list.
    ''' </summary>
    ''' <param name="tmpField">The list of drivers that is locked in as our filtered list.</param>
    Private Sub Transmit_FilteredField(ByVal tmpField As List(Of clsDriver))
        ' A null list queues nothing and leaves the command lists unchanged.
        If tmpField Is Nothing Then Exit Sub
        ' An empty list also queues nothing, so there is never a call that only clears slots.
        If tmpField.Count <= 0 Then Exit Sub

        Dim i As Integer = 0

        Dim s As String = ""
        Dim bDoClear As Boolean

        For i = 0 To tmpField.Count - 1
            ' Slot numbers are i + 1, so only slots 1 to 999 are ever addressed; the 1000th driver
            ' and any after it are dropped without queuing anything.
            If i >= 999 Then Exit Sub
            ' Each slot starts with an empty buffer, so entries from one driver never spill into
            ' the next slot's command string.
            s = ""
            ' Null entries queue nothing, but they still use up their slot number.
            If Not tmpField(i) Is Nothing Then
                bDoClear = False
                ' A race position of 1000 or more marks the slot for clearing. For example, a
                ' driver with iCurrentRacePosition 1000 at index 4 gets "/SMM/FilteredPos5.X| "
                ' for every enabled field, whatever the driver's real values are.
                If tmpField(i).iCurrentRacePosition >= 1000 Then bDoClear = True

                'create new driver objects if we've not processed enough
                Do While _LastSentFilteredRaceField.Count <= i
                    ' Pads the comparison list with new clsDriver objects until index i exists.
                    ' The change checks below can then compare against a fresh object's values,
                    ' instead of failing when this slot has never been compared before.
                    Dim tmpDriver As New clsDriver
                    _LastSentFilteredRaceField.Add(tmpDriver)
                Loop

                ' Clearing sends a single space after the separator rather than an empty value.
                ' The same "| " form is used for every field below.
                If bDoClear Then
                    Dim sClear As String = "/SMM/FilteredPos" & CStr(i + 1) & ".DriverNickName| " & Chr(0)
                    s &= sClear
                Else
                    ' A blank or whitespace-only nickname falls back to the trimmed last name.
                    ' With chkForceUppercase checked, a last name of " Smith " gives
                    ' "/SMM/FilteredPos1.DriverNickName|SMITH" followed by Chr(0) for index 0.
                    If tmpField(i).DriverNickName.Trim = "" Then
                        Dim sNickname As String = ""
                        If chkForceUppercase.Checked Then
                            sNickname = "/SMM/FilteredPos" & CStr(i + 1) & ".DriverNickName|" & tmpField(i).DriverLastName.Trim.ToUpper & Chr(0)
                        Else
                            sNickname = "/SMM/FilteredPos" & CStr(i + 1) & ".DriverNickName|" & tmpField(i).DriverLastName.Trim & Chr(0)
                        End If

                        s &= sNickname
                    Else
                        ' The nickname entry is not compared with the last sent values. Each
                        ' non-null driver therefore always adds one, either a value or a clear, so
                        ' the first batch is never empty.
                        Dim sNickname As String = ""
                        If chkForceUppercase.Checked Then
                            sNickname = "/SMM/FilteredPos" & CStr(i + 1) & ".DriverNickName|" & tmpField(i).DriverNickName.Trim.ToUpper & Chr(0)
                        Else
                            sNickname = "/SMM/FilteredPos" & CStr(i + 1) & ".DriverNickName|" & tmpField(i).DriverNickName.Trim & Chr(0)
                        End If
                        s &= sNickname
                    End If
                End If

                'driver firstname
                If _Settings.DriverFirstName Then
                    If bDoClear Then
                        Dim sTmp As String = "/SMM/FilteredPos" & CStr(i + 1) & ".DriverFirstName| " & Chr(0)
                        s &= sTmp
                    Else
                        ' The check is case-insensitive after trimming, so a change from "smith"
                        ' to "SMITH" alone is not sent.
                        If tmpField(i).DriverFirstName.Trim.ToLower <> _LastSentFilteredRaceField(i).DriverFirstName.Trim.ToLower Then
                            ' When uppercase is forced, the driver object in the caller's list is
                            ' changed, not just the outgoing text. This happens only when the
                            ' value differs and is about to be sent.
                            If chkForceUppercase.Checked Then tmpField(i).DriverFirstName = tmpField(i).DriverFirstName.ToUpper
                            Dim sTmp As String = "/SMM/FilteredPos" & CStr(i + 1) & ".DriverFirstName|" & tmpField(i).DriverFirstName.Trim & Chr(0)
                            s &= sTmp
                        End If
                    End If
                End If

                'driver lastname
                If _Settings.DriverLastName Then
                    If bDoClear Then
                        Dim sTmp As String = "/SMM/FilteredPos" & CStr(i + 1) & ".DriverLastName| " & Chr(0)
                        s &= sTmp
                    Else
                        If tmpField(i).DriverLastName.Trim.ToLower <> _LastSentFilteredRaceField(i).DriverLastName.Trim.ToLower Then
                            If chkForceUppercase.Checked Then tmpField(i).DriverLastName = tmpField(i).DriverLastName.ToUpper
                            Dim sTmp As String = "/SMM/FilteredPos" & CStr(i + 1) & ".DriverLastName|" & tmpField(i).DriverLastName.Trim & Chr(0)
                            s &= sTmp
                        End If
                    End If
                End If

                'driver image name
                If _Settings.DriverImageName Then
                    If bDoClear Then
                        Dim sTmp As String = "/SMM/FilteredPos" & CStr(i + 1) & ".DriverImageName| " & Chr(0)
                        s &= sTmp
                    Else
                        ' Image names are compared the same way but are never uppercased. The
                        ' vehicle, class and timing fields below likewise keep their original
                        ' case.
                        If tmpField(i).DriverImageName.Trim.ToLower <> _LastSentFilteredRaceField(i).DriverImageName.Trim.ToLower Then
                            Dim sTmp As String = "/SMM/FilteredPos" & CStr(i + 1) & ".DriverImageName|" & tmpField(i).DriverImageName.Trim & Chr(0)
                            s &= sTmp
                        End If
                    End If
                End If

                'driver nationality
                If _Settings.DriverNationality Then
                    If bDoClear Then
                        Dim sTmp As String = "/SMM/FilteredPos" & CStr(i + 1) & ".DriverNationality| " & Chr(0)
                        s &= sTmp
                    Else
                        If tmpField(i).DriverNationality.Trim.ToLower <> _LastSentFilteredRaceField(i).DriverNationality.Trim.ToLower Then
                            If chkForceUppercase.Checked Then tmpField(i).DriverNationality = tmpField(i).DriverNationality.ToUpper
                            Dim sTmp As String = "/SMM/FilteredPos" & CStr(i + 1) & ".DriverNationality|" & tmpField(i).DriverNationality.Trim & Chr(0)
                            s &= sTmp
                        End If
                    End If
                End If

                'driver additional
                If _Settings.DriverAdditional Then
                    If bDoClear Then
                        Dim sTmp As String = "/SMM/FilteredPos" & CStr(i + 1) & ".DriverAdditional| " & Chr(0)
                        s &= sTmp
                    Else
                        If tmpField(i).DriverAdditional.Trim.ToLower <> _LastSentFilteredRaceField(i).DriverAdditional.Trim.ToLower Then
                            If chkForceUppercase.Checked Then tmpField(i).DriverAdditional = tmpField(i).DriverAdditional.ToUpper
                            Dim sTmp As String = "/SMM/FilteredPos" & CStr(i + 1) & ".DriverAdditional|" & tmpField(i).DriverAdditional.Trim & Chr(0)
                            s &= sTmp
                        End If
                    End If
                End If

                'vehicle number
                If _Settings.VehicleNumber Then
                    If bDoClear Then
                        Dim sTmp As String = "/SMM/FilteredPos" & CStr(i + 1) & ".VehicleNumber| " & Chr(0)
                        s &= sTmp
                    Else
                        ' Vehicle number, registration and class number are compared as trimmed,
                        ' lowercased strings, so padding or case changes alone queue nothing.
                        If tmpField(i).VehicleNumber.Trim.ToLower <> _LastSentFilteredRaceField(i).VehicleNumber.Trim.ToLower Then
                            Dim sTmp As String = "/SMM/FilteredPos" & CStr(i + 1) & ".VehicleNumber|" & tmpField(i).VehicleNumber.Trim & Chr(0)
                            s &= sTmp
                        End If
                    End If
                End If

                'vehicle registration number
                If _Settings.VehicleRegistrationNumber Then
                    If bDoClear Then
                        Dim sTmp As String = "/SMM/FilteredPos" & CStr(i + 1) & ".VehicleRegistrationNumber| " & Chr(0)
                        s &= sTmp
                    Else
                        If tmpField(i).VehicleRegistrationNumber.Trim.ToLower <> _LastSentFilteredRaceField(i).VehicleRegistrationNumber.Trim.ToLower Then
                            Dim sTmp As String = "/SMM/FilteredPos" & CStr(i + 1) & ".VehicleRegistrationNumber|" & tmpField(i).VehicleRegistrationNumber.Trim & Chr(0)
                            s &= sTmp
                        End If
                    End If
                End If

                'class number
                If _Settings.ClassNumber Then
                    If bDoClear Then
                        Dim sTmp As String = "/SMM/FilteredPos" & CStr(i + 1) & ".ClassNumber| " & Chr(0)
                        s &= sTmp
                    Else
                        If tmpField(i).ClassNumber.Trim.ToLower <> _LastSentFilteredRaceField(i).ClassNumber.Trim.ToLower Then
                            Dim sTmp As String = "/SMM/FilteredPos" & CStr(i + 1) & ".ClassNumber|" & tmpField(i).ClassNumber.Trim & Chr(0)
                            s &= sTmp
                        End If
                    End If
                End If

                ' Ends the first batch, which holds the name, image, nationality, additional,
                ' vehicle and class entries. The practice, race and pass fields that follow go
                ' into a separate command string for the same slot.
                If s <> "" Then
                    lstVizCommands.Add(s)
                    lstVizCommandsToLog.Add(s)
                    s = ""
                End If

                'practice_bestlap
                If _Settings.Practice_BestLap Then
                    If bDoClear Then
                        Dim sTmp As String = "/SMM/FilteredPos" & CStr(i + 1) & ".Practice_BestLap| " & Chr(0)
                        s &= sTmp
                    Else
                        ' Practice fields start the second batch. A slot whose timing values all
                        ' match the last sent values adds nothing here.
                        If tmpField(i).Practice_BestLap.Trim.ToLower <> _LastSentFilteredRaceField(i).Practice_BestLap.Trim.ToLower Then
                            Dim sTmp As String = "/SMM/FilteredPos" & CStr(i + 1) & ".Practice_BestLap|" & tmpField(i).Practice_BestLap.Trim & Chr(0)
                            s &= sTmp
                        End If
                    End If
                End If

                'practice_bestlaptime
                If _Settings.Practice_BestLapTime Then
                    If bDoClear Then
                        Dim sTmp As String = "/SMM/FilteredPos" & CStr(i + 1) & ".Practice_BestLapTime| " & Chr(0)
                        s &= sTmp
                    Else
                        If tmpField(i).Practice_BestLapTime.Trim.ToLower <> _LastSentFilteredRaceField(i).Practice_BestLapTime.Trim.ToLower Then
                            Dim sTmp As String = "/SMM/FilteredPos" & CStr(i + 1) & ".Practice_BestLapTime|" & tmpField(i).Practice_BestLapTime.Trim & Chr(0)
                            s &= sTmp
                        End If
                    End If
                End If

                'practice_bestlapmph
                If _Settings.Practice_BestLapMPH Then
                    If bDoClear Then
                        Dim sTmp As String = "/SMM/FilteredPos" & CStr(i + 1) & ".Practice_BestLapMPH| " & Chr(0)
                        s &= sTmp
                    Else
                        If tmpField(i).Practice_BestLapMPH.Trim.ToLower <> _LastSentFilteredRaceField(i).Practice_BestLapMPH.Trim.ToLower Then
                            Dim sTmp As String = "/SMM/FilteredPos" & CStr(i + 1) & ".Practice_BestLapMPH|" & tmpField(i).Practice_BestLapMPH.Trim & Chr(0)
                            s &= sTmp
                        End If
                    End If
                End If

                'iCurrentPracticePosition
                If _Settings.iCurrentPracticePosition Then
                    If bDoClear Then
                        Dim sTmp As String = "/SMM/FilteredPos" & CStr(i + 1) & ".iCurrentPracticePosition| " & Chr(0)
                        s &= sTmp
                    Else
                        ' The integer positions are compared through their string forms, so 3
                        ' against 3 is equal and 3 against 12 differs.
                        If tmpField(i).iCurrentPracticePosition.ToString.Trim.ToLower <> _LastSentFilteredRaceField(i).iCurrentPracticePosition.ToString.Trim.ToLower Then
                            Dim sTmp As String = "/SMM/FilteredPos" & CStr(i + 1) & ".iCurrentPracticePosition|" & tmpField(i).iCurrentPracticePosition.ToString.Trim & Chr(0)
                            s &= sTmp
                        End If
                    End If
                End If

                'race_numberoflaps
                If _Settings.Race_NumberOfLaps Then
                    If bDoClear Then
                        Dim sTmp As String = "/SMM/FilteredPos" & CStr(i + 1) & ".Race_NumberOfLaps| " & Chr(0)
                        s &= sTmp
                    Else
                        If tmpField(i).Race_NumberOfLaps.Trim.ToLower <> _LastSentFilteredRaceField(i).Race_NumberOfLaps.Trim.ToLower Then
                            Dim sTmp As String = "/SMM/FilteredPos" & CStr(i + 1) & ".Race_NumberOfLaps|" & tmpField(i).Race_NumberOfLaps.Trim & Chr(0)
                            s &= sTmp
                        End If
                    End If
                End If

                'race_totaltime
                If _Settings.Race_TotalTime Then
                    If bDoClear Then
                        Dim sTmp As String = "/SMM/FilteredPos" & CStr(i + 1) & ".Race_TotalTime| " & Chr(0)
                        s &= sTmp
                    Else
                        If tmpField(i).Race_TotalTime.Trim.ToLower <> _LastSentFilteredRaceField(i).Race_TotalTime.Trim.ToLower Then
                            Dim sTmp As String = "/SMM/FilteredPos" & CStr(i + 1) & ".Race_TotalTime|" & tmpField(i).Race_TotalTime.Trim & Chr(0)
                            s &= sTmp
                        End If
                    End If
                End If

                'iCurrentRacePosition
                If _Settings.iCurrentRacePosition Then
                    If bDoClear Then
                        Dim sTmp As String = "/SMM/FilteredPos" & CStr(i + 1) & ".iCurrentRacePosition| " & Chr(0)
                        s &= sTmp
                    Else
                        ' When the slot is being cleared, its race position is itself sent as a
                        ' space, even though that position value triggered the clear.
                        If tmpField(i).iCurrentRacePosition.ToString.Trim.ToLower <> _LastSentFilteredRaceField(i).iCurrentRacePosition.ToString.Trim.ToLower Then
                            Dim sTmp As String = "/SMM/FilteredPos" & CStr(i + 1) & ".iCurrentRacePosition|" & tmpField(i).iCurrentRacePosition.ToString.Trim & Chr(0)
                            s &= sTmp
                        End If
                    End If
                End If

                'pass_lastlaptime
                If _Settings.Pass_LastLapTime Then
                    If bDoClear Then
                        Dim sTmp As String = "/SMM/FilteredPos" & CStr(i + 1) & ".Pass_LastLapTime| " & Chr(0)
                        s &= sTmp
                    Else
                        If tmpField(i).Pass_LastLapTime.Trim.ToLower <> _LastSentFilteredRaceField(i).Pass_LastLapTime.Trim.ToLower Then
                            Dim sTmp As String = "/SMM/FilteredPos" & CStr(i + 1) & ".Pass_LastLapTime|" & tmpField(i).Pass_LastLapTime.Trim & Chr(0)
                            s &= sTmp
                        End If
                    End If
                End If

                'pass_lastlapmph
                If _Settings.Pass_LastLapMPH Then
                    If bDoClear Then
                        Dim sTmp As String = "/SMM/FilteredPos" & CStr(i + 1) & ".Pass_LastLapMPH| " & Chr(0)
                        s &= sTmp
                    Else
                        If tmpField(i).Pass_LastLapMPH.Trim.ToLower <> _LastSentFilteredRaceField(i).Pass_LastLapMPH.Trim.ToLower Then
                            Dim sTmp As String = "/SMM/FilteredPos" & CStr(i + 1) & ".Pass_LastLapMPH|" & tmpField(i).Pass_LastLapMPH.Trim & Chr(0)
                            s &= sTmp
                        End If
                    End If
                End If

                'timebehindleader
                If _Settings.TimeBehindLeader Then
                    ' The TimeBehindLeader setting writes the key Race_TimeBehindLeader, so the
                    ' setting name and the sent field name differ.
                    If bDoClear Then
                        Dim sTmp As String = "/SMM/FilteredPos" & CStr(i + 1) & ".Race_TimeBehindLeader| " & Chr(0)
                        s &= sTmp
                    Else
                        If tmpField(i).Race_TimeBehindLeader.Trim.ToLower <> _LastSentFilteredRaceField(i).Race_TimeBehindLeader.Trim.ToLower Then
                            Dim sTmp As String = "/SMM/FilteredPos" & CStr(i + 1) & ".Race_TimeBehindLeader|" & tmpField(i).Race_TimeBehindLeader.Trim & Chr(0)
                            s &= sTmp
                        End If
                    End If
                End If

                'deltadriver
                If _Settings.DeltaDriver Then
                    ' The DeltaDriver setting reads the driver's Race_DeltaDriver value but sends
                    ' it under the key DeltaDriver.
                    If bDoClear Then
                        Dim sTmp As String = "/SMM/FilteredPos" & CStr(i + 1) & ".DeltaDriver| " & Chr(0)
                        s &= sTmp
                    Else
                        If tmpField(i).Race_DeltaDriver.Trim.ToLower <> _LastSentFilteredRaceField(i).Race_DeltaDriver.Trim.ToLower Then
                            Dim sTmp As String = "/SMM/FilteredPos" & CStr(i + 1) & ".DeltaDriver|" & tmpField(i).Race_DeltaDriver.Trim & Chr(0)
                            s &= sTmp
                        End If
                    End If
                End If

                ' The second batch is queued only when at least one timing field changed or is
                ' being cleared. A slot can therefore add one or two strings per call.
                If s <> "" Then
                    lstVizCommands.Add(s)
                    lstVizCommandsToLog.Add(s)
                    s = ""
                End If

            End If 'tmpField(i) nothing?

        Next i

    End Sub

    ''' <summary>
    ''' Populate the driver info datagrid with the newly filtered drivers list.
    ''' </summary>
    ''' <param name="dvrs">The list of drivers to be shown.</param>
    Private Sub PopulateDriverInfoDatagrid(ByVal dvrs As List(Of clsDriver))
        If dvrs Is Nothing Then Exit Sub
        If dvrs.Count < 1 Then Exit Sub

        ' A grid with exactly as many rows as drivers is updated in place; any other count causes
        ' a full rebuild. For example, 20 drivers against 20 rows updates cells, while 21 drivers
        ' against 20 rows clears and re-adds all rows.
        If dvrs.Count = dgvDriverInfo.Rows.Count Then
            'update existing
            Dim i As Integer = 0
            Dim bError As Boolean = False
            Dim row As DataGridViewRow

            For i = 0 To dvrs.Count - 1
                bError = False

                'get row
                Try
                    ' Rows are matched to drivers by index, so row i always shows dvrs(i).
                    row = dgvDriverInfo.Rows.Item(i)
                Catch ex As Exception
                    bError = True
                End Try
                ' If a row cannot be fetched, the remaining rows are not updated and neither grid
                ' refresh runs.
                If bError Then Exit Sub

                ' Each cell is assigned only when its value differs. The column order 0 to 9 must
                ' match the argument order of Rows.Add in the rebuild branch.
                If row.Cells(0).Value <> dvrs(i).VehicleNumber Then row.Cells(0).Value = dvrs(i).VehicleNumber
                If row.Cells(1).Value <> dvrs(i).VehicleRegistrationNumber Then row.Cells(1).Value = dvrs(i).VehicleRegistrationNumber
                If row.Cells(2).Value <> dvrs(i).ClassNumber Then row.Cells(2).Value = dvrs(i).ClassNumber
                If row.Cells(3).Value <> dvrs(i).DriverFirstName Then row.Cells(3).Value = dvrs(i).DriverFirstName
                If row.Cells(4).Value <> dvrs(i).DriverLastName Then row.Cells(4).Value = dvrs(i).DriverLastName
                If row.Cells(5).Value <> dvrs(i).DriverNickName Then row.Cells(5).Value = dvrs(i).DriverNickName
                If row.Cells(6).Value <> dvrs(i).DriverImageName Then row.Cells(6).Value = dvrs(i).DriverImageName
                If row.Cells(7).Value <> dvrs(i).DriverNationality Then row.Cells(7).Value = dvrs(i).DriverNationality
                If row.Cells(8).Value <> dvrs(i).DriverAdditional Then row.Cells(8).Value = dvrs(i).DriverAdditional
                If row.Cells(9).Value <> dvrs(i).DriverSelected Then row.Cells(9).Value = dvrs(i).DriverSelected

                'AVAILABLE FILTER LIST
                AddNationalityToFilterList(dvrs(i).DriverNationality)
                ' Every driver shown is offered as a filter by nationality and by class. Repeated
                ' values add nothing, because the helpers check for an existing entry first.
                AddRaceClassToFilterList(dvrs(i).ClassNumber)

            Next

            dgvDriverInfo.Refresh()

        Else
            'rebuild fresh
            Try
                ' A failed clear is logged and the rebuild still goes ahead, adding rows after any
                ' rows that remain.
                dgvDriverInfo.Rows.Clear()
            Catch ex As Exception
                LOG("Cannot clear DriverInfo", True)
            End Try

            ' Iterates a copy made by ToList, so the loop does not run over the caller's list
            ' object directly.
            For Each drv As clsDriver In dvrs.ToList
                dgvDriverInfo.Rows.Add(drv.VehicleNumber, drv.VehicleRegistrationNumber, drv.ClassNumber, drv.DriverFirstName, drv.DriverLastName, drv.DriverNickName, drv.DriverImageName, drv.DriverNationality, drv.DriverAdditional, drv.DriverSelected)

                'AVAILABLE FILTER LIST
                AddNationalityToFilterList(drv.DriverNationality)
                AddRaceClassToFilterList(drv.ClassNumber)
            Next

            dgvDriverInfo.Refresh()
        End If

        ' Repaints the whole form after either branch, in addition to the grid refresh.
        Me.Refresh()

    End Sub

    ''' <summary>
    ''' Blank or whitespace-only nationalities are ignored. Others are stored as "NAT:" plus the
    ''' uppercased value, and the duplicate check uses that uppercased form. For example, "gbr" and
    ''' "GBR" both map to the single entry "NAT:GBR".
    ''' </summary>
    Private Sub AddNationalityToFilterList(ByVal sNAT As String)
        If sNAT.Trim <> "" Then
            sNAT = "NAT:" & sNAT
            If Not lstAvailableFilters.Items.Contains(sNAT.ToUpper) Then lstAvailableFilters.Items.Add(sNAT.ToUpper)
        End If
    End Sub

    ''' <summary>
    ''' Works like the nationality helper but with the "CLS:" prefix. For example, a class of "gt3"
    ''' is stored once as "CLS:GT3". Blank classes add nothing.
    ''' </summary>
    Private Sub AddRaceClassToFilterList(ByVal sCLS As String)
        If sCLS.Trim <> "" Then
            sCLS = "CLS:" & sCLS
            If Not lstAvailableFilters.Items.Contains(sCLS.ToUpper) Then lstAvailableFilters.Items.Add(sCLS.ToUpper)
        End If
    End Sub

#End Region 'Private Subs & Functions

End Class
