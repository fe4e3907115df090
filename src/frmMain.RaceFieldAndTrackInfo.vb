' Shows and checks the race field and track state on the main form and queues changed track values
' as outgoing command strings. PopulateRaceFieldDatagrid and PopulateTrackInfo copy a driver list
' and a clsTrackInfo into dgvRaceField and the track labels. The two ValidateRaceField functions
' test whether a driver list has unbroken race or practice positions, with 1000 marking where the
' scored field ends. Transmit_TrackInfo compares a new clsTrackInfo with _LastSentTrackInfo and
' adds one combined string to lstVizCommands and lstVizCommandsToLog. Practice validation reads
' and clears the form-level bNewRace flag, so its result depends on when it is called relative to
' that flag being set.
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Updates the existing rows in place when the row count matches the list, and otherwise
    ''' rebuilds the grid. A null or empty list leaves the grid with no rows.
    ''' </summary>
    Private Sub PopulateRaceFieldDatagrid(_RF As List(Of clsDriver))

        If _RF IsNot Nothing Then
            If _RF.Count >= 1 Then
                ' With equal counts, each list index maps to the grid row of the same index, so
                ' rows keep their place and only the cell values change.
                If _RF.Count = dgvRaceField.Rows.Count Then

                    Dim iR_Ctr As Integer = 0
                    For iR_Ctr = 0 To _RF.Count - 1
                        Dim bAbort As Boolean = False
                        Dim dgvR As System.Windows.Forms.DataGridViewRow
                        Try
                            ' If reading the row throws, the sub returns at once and rows already
                            ' written keep their new values while later rows keep their old ones.
                            dgvR = dgvRaceField.Rows(iR_Ctr)
                        Catch ex As Exception
                            bAbort = True
                        End Try

                        If bAbort = True Then Exit Sub

                        ' Cell indexes 0 to 17 must follow the grid's column order, and must match
                        ' the argument order of the Rows.Add call in the rebuild branch.
                        dgvR.Cells(0).Value = _RF(iR_Ctr).iCurrentRacePosition.ToString
                        dgvR.Cells(1).Value = _RF(iR_Ctr).iCurrentPracticePosition.ToString
                        dgvR.Cells(2).Value = _RF(iR_Ctr).VehicleNumber
                        dgvR.Cells(3).Value = _RF(iR_Ctr).VehicleRegistrationNumber
                        dgvR.Cells(4).Value = _RF(iR_Ctr).DriverFirstName
                        dgvR.Cells(5).Value = _RF(iR_Ctr).DriverLastName
                        dgvR.Cells(6).Value = _RF(iR_Ctr).DriverNickName
                        dgvR.Cells(7).Value = _RF(iR_Ctr).DriverNationality
                        dgvR.Cells(8).Value = _RF(iR_Ctr).DriverAdditional
                        dgvR.Cells(9).Value = _RF(iR_Ctr).Race_NumberOfLaps
                        dgvR.Cells(10).Value = _RF(iR_Ctr).Race_TotalTime
                        dgvR.Cells(11).Value = _RF(iR_Ctr).Pass_LastLapTime
                        dgvR.Cells(12).Value = _RF(iR_Ctr).Pass_LastLapMPH
                        dgvR.Cells(13).Value = _RF(iR_Ctr).Race_TimeBehindLeader
                        dgvR.Cells(14).Value = _RF(iR_Ctr).Race_DeltaDriver
                        dgvR.Cells(15).Value = _RF(iR_Ctr).Practice_BestLap
                        dgvR.Cells(16).Value = _RF(iR_Ctr).Practice_BestLapTime
                        dgvR.Cells(17).Value = _RF(iR_Ctr).Practice_BestLapMPH

                        ' Lets the UI process pending messages after each row, so the form keeps
                        ' repainting while a long field is written.
                        System.Windows.Forms.Application.DoEvents()
                    Next iR_Ctr

                Else
                    ' Rebuilding is the only path that changes the row count, so the next call
                    ' with a list of the same length takes the in-place branch.
                    dgvRaceField.Rows.Clear()

                    For Each DR As clsDriver In _RF.ToList
                        dgvRaceField.Rows.Add(
                                              DR.iCurrentRacePosition.ToString,
                                              DR.iCurrentPracticePosition.ToString,
                                              DR.VehicleNumber,
                                              DR.VehicleRegistrationNumber,
                                              DR.DriverFirstName,
                                              DR.DriverLastName,
                                              DR.DriverNickName,
                                              DR.DriverNationality,
                                              DR.DriverAdditional,
                                              DR.Race_NumberOfLaps,
                                              DR.Race_TotalTime,
                                              DR.Pass_LastLapTime,
                                              DR.Pass_LastLapMPH,
                                              DR.Race_TimeBehindLeader,
                                              DR.Race_DeltaDriver,
                                              DR.Practice_BestLap,
                                              DR.Practice_BestLapTime,
                                              DR.Practice_BestLapMPH
                                              )

                    Next
                End If
            Else
                dgvRaceField.Rows.Clear()
            End If

        Else
            dgvRaceField.Rows.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Returns True only when race positions step up by exactly 1 from one index to the next until
    ''' a position of 1000 or more, and no registration number is repeated among in-field drivers.
    ''' sVerboseErrorDesc receives the reason when a check fails, and is not cleared on success.
    ''' </summary>
    Private Function ValidateRaceField_byRacePOS(RF As List(Of clsDriver), Optional ByRef sVerboseErrorDesc As String = "") As Boolean
        Dim bRetVal As Boolean = False
        Dim iR_Ctr As Integer = 0
        If RF IsNot Nothing Then
            ' Lists with two or fewer drivers skip the ordering check and go straight to the
            ' duplicate check, so an empty list returns True.
            If RF.Count > 2 Then
                For iR_Ctr = 1 To RF.Count - 1
                    If RF.Item(iR_Ctr).iCurrentRacePosition > RF.Item(iR_Ctr - 1).iCurrentRacePosition Then

                        ' Positions of 1000 or more mark drivers outside the scored field, for
                        ' example 1,2,3,1000,1000 passes, and nothing after the first such entry
                        ' is compared.
                        If RF.Item(iR_Ctr).iCurrentRacePosition >= 1000 Then ' Reached the end of the race field, quit checking
                            Exit For
                        End If

                        ' A gap fails the check, for example 1,2,4 gives 4-2=2 and stops with the
                        ' difference message. A repeat such as 2,2 takes the else branch below.
                        Dim iVal As Integer = RF.Item(iR_Ctr).iCurrentRacePosition - RF.Item(iR_Ctr - 1).iCurrentRacePosition
                        If iVal = 1 Then
                            bRetVal = True
                        Else
                            bRetVal = False
                            sVerboseErrorDesc = "The difference between iCurrentRacePositon Val[" & RF.Item(iR_Ctr).iCurrentRacePosition.ToString & "] for IDX[" & iR_Ctr.ToString & "] did not = 1 when compared to previous IDX value of " & RF.Item(iR_Ctr - 1).iCurrentRacePosition.ToString
                            Exit For
                        End If
                    Else
                        bRetVal = False
                        sVerboseErrorDesc = "iCurrentRacePositon Val[" & RF.Item(iR_Ctr).iCurrentRacePosition.ToString & "] for IDX[" & iR_Ctr.ToString & "] was < or = to previous IDX value of " & RF.Item(iR_Ctr - 1).iCurrentRacePosition.ToString
                        Exit For
                    End If
                Next iR_Ctr
            Else
                If RF.Count <= 2 Then
                    bRetVal = True
                Else
                    sVerboseErrorDesc = "RF Count was <= 2"
                End If
            End If
        Else
            sVerboseErrorDesc = "RF is NULL"
        End If

        ' The duplicate check runs only after the ordering check has passed.
        If bRetVal = True Then
            Dim iMatches As Integer = 0
            Dim bSomethingBad As Boolean = False
            Dim sCandi As String
            Dim iR_Ctr2 As Integer
            iMatches = 0
            For iR_Ctr = 0 To RF.Count - 1
                sCandi = RF.Item(iR_Ctr).VehicleRegistrationNumber.Trim
                For iR_Ctr2 = 0 To RF.Count - 1
                    ' Only in-field drivers are counted, and the outer driver counts itself when
                    ' it is in the field, so a single occurrence gives 1. Two in-field drivers
                    ' both trimmed to "12" give 2 and fail.
                    If RF.Item(iR_Ctr2).iCurrentRacePosition < 1000 Then
                        If RF.Item(iR_Ctr2).VehicleRegistrationNumber.Trim = sCandi Then
                            iMatches = iMatches + 1
                        End If
                    End If
                Next iR_Ctr2

                ' On failure, the message names the first registration number found more than
                ' once, and the function returns False.
                If iMatches > 1 Then
                    sVerboseErrorDesc = "VehicleRegistrationNumber " & sCandi & " appeared " & iMatches.ToString & " times in the list"
                    bSomethingBad = True
                    Exit For
                End If
                iMatches = 0
            Next iR_Ctr
            If bSomethingBad = True Then

            Else
                Return True
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' Checks that practice positions run 1,2,3,... starting at 1, because iLastVal starts at 0.
    ''' The run may end at a position of 1000. 1,2,1000 passes, while 2,3 or 1,3 fail.
    ''' </summary>
    Private Function ValidateRaceField_byPracPOS(RF As List(Of clsDriver)) As Boolean
        Dim bRetVal As Boolean = False
        If RF IsNot Nothing Then
            If RF.Count > 0 Then
                ' On the first check after bNewRace is set, the argument itself is tested and must
                ' hold nearly as many entries as _Drivers.
                If bNewRace = True Then
                    ' For example, with 20 drivers the list needs at least 18 entries. Otherwise
                    ' the function returns False and bNewRace stays set, so the next call repeats
                    ' this branch.
                    If RF.Count >= (_Drivers.Count - 2) Then ' looking for 18,19 or 20 numbers for different tracks
                        Dim iLastVal As Integer = 0
                        Dim bInOrder As Boolean = True
                        For Each DR As clsDriver In RF.ToList
                            If DR.iCurrentPracticePosition > iLastVal Then
                                If DR.iCurrentPracticePosition = 1000 Then
                                    Exit For
                                Else
                                    If (DR.iCurrentPracticePosition - iLastVal) = 1 Then

                                    Else
                                        bInOrder = False
                                        Exit For
                                    End If
                                End If
                            Else
                                bInOrder = False
                                Exit For
                            End If
                            iLastVal = DR.iCurrentPracticePosition
                        Next
                        ' Once the size test passes, bNewRace is cleared whether or not the order
                        ' was valid, so later calls use the other branch.
                        bNewRace = False
                        Return bInOrder
                    Else
                        Return False
                    End If
                Else
                    ' After the first race check, the order test reads the form's _RaceField list.
                    ' RF only decides the null and empty cases, which return False.
                    Dim iLastVal As Integer = 0
                    Dim bInOrder As Boolean = True
                    For Each DR As clsDriver In _RaceField.ToList
                        If DR.iCurrentPracticePosition > iLastVal Then
                            ' As in a new race, a position of 1000 ends the check.
                            If DR.iCurrentPracticePosition = 1000 Then Exit For
                            Dim iTmp = DR.iCurrentPracticePosition - iLastVal
                            ' A jump of more than 1 means a practice position is missing from the
                            ' run, for example 3 after 1.
                            If iTmp > 1 Then
                                bInOrder = False
                                Exit For
                            ElseIf iTmp = 0 Then ' and thus this fails the compare
                                bInOrder = False
                                Exit For
                            End If
                        Else
                            bInOrder = False
                            Exit For
                        End If
                        iLastVal = DR.iCurrentPracticePosition
                    Next
                    Return bInOrder
                End If
            Else
                Return False
            End If

        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' A null argument leaves all labels unchanged. Every other call overwrites all ten labels.
    ''' </summary>
    Private Sub PopulateTrackInfo(ti As clsTrackInfo)
        If ti IsNot Nothing Then
            lblFlagVal.Text = ti.Flag
            lblLapsToGoVal.Text = ti.LapsToGo
            lblRaceTimeVal.Text = ti.RaceTime
            ' The run class is shown as ID followed by its description in brackets, for example
            ' "3[Pro]".
            lblRunClassVal.Text = ti.RunClassID & "[" & ti.RunClassDesc & "]"
            lblRunDescVal.Text = ti.RunDesc
            lblRunIDVal.Text = ti.RunID
            lblTimeOfDayVal.Text = ti.TimeOfDay
            lblTimeToGoVal.Text = ti.TimeToGo
            lblTrackLengthVal.Text = ti.TrackLength
            lblTrackNameVal.Text = ti.TrackName
        End If
    End Sub

    ''' <summary>
    ''' Nothing is queued unless both _TrackInfo and _LastSentTrackInfo exist. Each field is
    ''' compared against _LastSentTrackInfo, and this method does not assign that field, so the
    ''' baseline for "changed" is whatever it held on entry.
    ''' </summary>
    Private Sub Transmit_TrackInfo(tmpTI As clsTrackInfo)

        If (_TrackInfo IsNot Nothing) And (_LastSentTrackInfo IsNot Nothing) Then
            Dim sTotalTransmit As String = ""

            ' Only send the fields that have changed
            If _Settings.Flag = True Then
                ' Values are trimmed and lower-cased before comparing, so a change only in case or
                ' surrounding spaces is not sent.
                If tmpTI.Flag.Trim.ToLower <> _LastSentTrackInfo.Flag.Trim.ToLower Then
                    Dim sTransmit As String = ""
                    ' Each command has the form "/SMM/Name|value" and ends with a null char, which
                    ' separates commands when several are joined into one queued string.
                    sTransmit = "/SMM/Flag|" & tmpTI.Flag.Trim & vbNullChar
                    sTotalTransmit = sTotalTransmit & sTransmit
                End If
            End If

            If _Settings.LapsToGo = True Then
                If tmpTI.LapsToGo.Trim.ToLower <> _LastSentTrackInfo.LapsToGo.Trim.ToLower Then
                    Dim sTransmit As String = ""
                    sTransmit = "/SMM/LapsToGo|" & tmpTI.LapsToGo.Trim & vbNullChar
                    sTotalTransmit = sTotalTransmit & sTransmit
                End If
            End If

            If _Settings.RaceTime = True Then
                If tmpTI.RaceTime.Trim.ToLower <> _LastSentTrackInfo.RaceTime.Trim.ToLower Then
                    Dim sTransmit As String = ""
                    sTransmit = "/SMM/RaceTime|" & tmpTI.RaceTime.Trim & vbNullChar
                    sTotalTransmit = sTotalTransmit & sTransmit
                End If
            End If

            If _Settings.RunClassDesc = True Then
                If tmpTI.RunClassDesc.Trim.ToLower <> _LastSentTrackInfo.RunClassDesc.Trim.ToLower Then
                    Dim sTransmit As String = ""
                    sTransmit = "/SMM/RunClassDesc|" & tmpTI.RunClassDesc.Trim & vbNullChar
                    sTotalTransmit = sTotalTransmit & sTransmit
                End If
            End If

            If _Settings.RunClassID = True Then
                If tmpTI.RunClassID.Trim.ToLower <> _LastSentTrackInfo.RunClassID.Trim.ToLower Then
                    Dim sTransmit As String = ""
                    sTransmit = "/SMM/RunClassID|" & tmpTI.RunClassID.Trim & vbNullChar
                    sTotalTransmit = sTotalTransmit & sTransmit
                End If
            End If

            If _Settings.RunDesc = True Then
                If tmpTI.RunDesc.Trim.ToLower <> _LastSentTrackInfo.RunDesc.Trim.ToLower Then
                    Dim sTransmit As String = ""
                    sTransmit = "/SMM/RunDesc|" & tmpTI.RunDesc.Trim & vbNullChar
                    sTotalTransmit = sTotalTransmit & sTransmit
                End If
            End If

            If _Settings.RunID = True Then
                If tmpTI.RunID.Trim.ToLower <> _LastSentTrackInfo.RunID.Trim.ToLower Then
                    Dim sTransmit As String = ""
                    sTransmit = "/SMM/RunID|" & tmpTI.RunID.Trim & vbNullChar
                    sTotalTransmit = sTotalTransmit & sTransmit
                End If
            End If

            If _Settings.TimeOfDay = True Then
                If tmpTI.TimeOfDay.Trim.ToLower <> _LastSentTrackInfo.TimeOfDay.Trim.ToLower Then
                    Dim sTransmit As String = ""
                    sTransmit = "/SMM/TimeOfDay|" & tmpTI.TimeOfDay.Trim & vbNullChar
                    sTotalTransmit = sTotalTransmit & sTransmit
                End If
            End If

            If _Settings.TimeToGo = True Then
                If tmpTI.TimeToGo.Trim.ToLower <> _LastSentTrackInfo.TimeToGo.Trim.ToLower Then
                    ' A TimeToGo that changed to blank is never sent.
                    If tmpTI.TimeToGo.Trim <> "" Then
                        Dim bFailedToParseTimeToGo_And_WeWillTransmitAsWhatWeReceived As Boolean = False
                        Dim ts As TimeSpan
                        Try
                            ' A failed parse leaves ts at zero. In that case the raw text is sent
                            ' below instead of the converted value.
                            bFailedToParseTimeToGo_And_WeWillTransmitAsWhatWeReceived = Not TimeSpan.TryParse(tmpTI.TimeToGo.Trim, ts)
                        Catch ex As Exception
                            bFailedToParseTimeToGo_And_WeWillTransmitAsWhatWeReceived = True
                        End Try

                        Dim sTmpVal As String = ""
                        Dim sFractionOfMinutesAsStr As String = ""
                        ' TimeToGo is sent as whole minutes, a dot, then whole seconds, without
                        ' padding. "00:05:30" is 330 seconds and becomes "5.30", and "00:01:05"
                        ' becomes "1.5". TimeSpan.TryParse reads "5:30" as hours and minutes,
                        ' giving 19800 seconds and "330.0".
                        sTmpVal = CInt(Math.Floor(ts.TotalSeconds / 60)).ToString
                        sFractionOfMinutesAsStr = CInt(Math.Floor(ts.TotalSeconds Mod 60)).ToString
                        Dim sTransmit As String = ""
                        If bFailedToParseTimeToGo_And_WeWillTransmitAsWhatWeReceived = False Then
                            sTransmit = "/SMM/TimeToGo|" & sTmpVal & "." & sFractionOfMinutesAsStr & vbNullChar
                        Else
                            sTransmit = "/SMM/TimeToGo|" & tmpTI.TimeToGo.Trim & vbNullChar
                        End If
                        sTotalTransmit = sTotalTransmit & sTransmit
                    End If
                End If
            End If

            If _Settings.TrackLength = True Then
                If tmpTI.TrackLength.Trim.ToLower <> _LastSentTrackInfo.TrackLength.Trim.ToLower Then
                    Dim sTransmit As String = ""
                    sTransmit = "/SMM/TrackLength|" & tmpTI.TrackLength.Trim & vbNullChar
                    sTotalTransmit = sTotalTransmit & sTransmit
                End If
            End If

            If _Settings.TrackName = True Then
                If tmpTI.TrackName.Trim.ToLower <> _LastSentTrackInfo.TrackName.Trim.ToLower Then
                    Dim sTransmit As String = ""
                    sTransmit = "/SMM/TrackName|" & tmpTI.TrackName.Trim & vbNullChar
                    sTotalTransmit = sTotalTransmit & sTransmit
                End If
            End If

            ' All changed fields go out together as one queued entry. An entry is added to the log
            ' list only when it is also added to the command list.
            If sTotalTransmit <> "" Then
                lstVizCommands.Add(sTotalTransmit)
                lstVizCommandsToLog.Add(sTotalTransmit)
            End If
        End If

    End Sub

End Class
