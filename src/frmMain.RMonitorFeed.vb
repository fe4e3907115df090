Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ' Object section

#Region "RMonitor data feed"

    'Timer  used to determine if the last RMonitor packet arrived recently

    'Structure to store the RMonitor packages

#Region "RMonitor logs storage"

    ' Storage of RMonitor logs

    ' Datagridview Prac and race columns

    Private Sub tmrRMonitorFeeder_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrRMonitorFeeder.Tick

        ' The Windows Forms timer ticks on the UI thread. It stays off while a packet is fed, so
        ' the next interval counts from the end of this work.
        Me.tmrRMonitorFeeder.Enabled = False

        If Me.lRMonitorPackets Is Nothing OrElse Me.lRMonitorPackets.Count <= 0 Then

            ' nothing to do

        Else

            ' One packet per tick, oldest first, so packets reach the parser whole and in arrival
            ' order.
            Dim bPacket() As Byte = Me.lRMonitorPackets.Item(0)
            Me.lRMonitorPackets.RemoveAt(0)

            For Each b As Byte In bPacket
                Me.RMP.PassByte(b)
            Next

        End If

        Me.tmrRMonitorFeeder.Enabled = True

    End Sub

    ''' <summary>
    ''' Strips markers and configured values, then keeps only ASCII letters, digits and space.
    ''' </summary>
    Private Sub CleanOddCharacters(ByRef sCleanThis As String)

        If sCleanThis.Contains("*") Then
            sCleanThis = sCleanThis.Trim.Replace("*", "").Trim
        End If

        If sCleanThis.Contains("#") Then
            sCleanThis = sCleanThis.Trim.Replace("#", "").Trim
        End If

        If sCleanThis.Contains("(i)") Then
            sCleanThis = sCleanThis.Trim.Replace("(i)", "").Trim
        End If

        ' The configured list is only applied when it contains at least one "|". Its values are
        ' removed before the character filter, so they may contain punctuation the filter would
        ' drop.
        If _Settings IsNot Nothing AndAlso _Settings.RemoveTheseValues IsNot Nothing AndAlso _
            Not _Settings.RemoveTheseValues = "" AndAlso _Settings.RemoveTheseValues.Contains("|") Then

            For Each sNoMore As String In _Settings.RemoveTheseValues.Split(New Char() {"|"c}, StringSplitOptions.RemoveEmptyEntries)
                sCleanThis = sCleanThis.Trim.Replace(sNoMore, "").Trim
            Next

        End If

        Dim sCleaned As String = ""
        For Each c As Char In sCleanThis
            ' Only ASCII digits, letters and space survive, e.g. "O'Brien-Smith" becomes
            ' "OBrienSmith".
            If (Asc(c) >= 48 And Asc(c) <= 57) Or _
                (Asc(c) >= 65 And Asc(c) <= 90) Or _
                (Asc(c) >= 97 And Asc(c) <= 122) Or _
                (Asc(c) = 32) Then
                sCleaned = sCleaned & c
            End If
        Next

        sCleanThis = sCleaned

    End Sub

    Private Sub ReturnHeadshotImageName(ByVal sFirst As String, ByVal sLast As String, ByRef sImageName As String)

        ' Returns the image file name for the driver -- If no good file comes up, then by default it'll show the image not found image

        Dim sFullName As String = sFirst.Trim & " " & sLast.Trim
        Dim sHeadshotFilePath As String = ""

        ' "Ann" and "Lee Ward" give "ann_lee_ward". No extension is added, and two empty names
        ' still give "_", so the result is never empty.
        For Each c As Char In sFullName
            If Asc(c) = 32 Then
                sHeadshotFilePath = sHeadshotFilePath & "_"
            Else
                sHeadshotFilePath = sHeadshotFilePath & c
            End If
        Next

        sImageName = sHeadshotFilePath.ToLower

        Return

    End Sub

    ''' <summary>
    ''' Adds a driver keyed by registration number or updates the stored one. Names are cleaned
    ''' before the headshot name is built from them.
    ''' </summary>
    Private Sub RMP_A_NewDriverInfo(ByVal sRegNum As String, ByVal sVehicleNum As String, ByVal sFirstName As String, ByVal sLastName As String, ByVal sNation As String, _
                    ByVal sClassNumber As String, sAdditional As String, ByVal CalledByCommand As String) Handles RMP.A_NewDriverInfo

        ' This is called on driver entry and connect to race, new day
        _dtLastPacketArrival_RMonitor = Now()

        CleanOddCharacters(sFirstName)
        CleanOddCharacters(sLastName)

        ' Look for existing
        Dim bDoesExist As Boolean = False
        Dim bAnyChanges As Boolean = False
        Dim iPositionInQuestion As Integer = -1
        Dim _HeadshotImageName As String = ""

        ReturnHeadshotImageName(sFirstName, sLastName, _HeadshotImageName)

        If _Drivers IsNot Nothing Then
            ' Drivers are matched on registration number, ignoring case and outer spaces.
            For iPositionInQuestion = 0 To _Drivers.Count - 1
                If _Drivers(iPositionInQuestion).VehicleRegistrationNumber.Trim.ToLower = sRegNum.Trim.ToLower Then
                    bDoesExist = True
                    Exit For
                End If
            Next
        End If

        ' bDoesExist has to be checked. After a full loop with no match, the For variable is left
        ' at _Drivers.Count, which is not a valid index.
        If bDoesExist And iPositionInQuestion >= 0 Then

            ' This will set values if changed
            If Not _Drivers(iPositionInQuestion).VehicleRegistrationNumber.Trim.ToLower = sRegNum.Trim.ToLower Then
                _Drivers(iPositionInQuestion).VehicleRegistrationNumber = sRegNum.Trim.ToLower
                bAnyChanges = True
            End If
            If Not _Drivers(iPositionInQuestion).VehicleNumber.Trim.ToLower = sVehicleNum.Trim.ToLower Then
                _Drivers(iPositionInQuestion).VehicleNumber = sVehicleNum.Trim.ToLower
                bAnyChanges = True
            End If
            ' An empty incoming value keeps the stored one, and updated values are stored trimmed
            ' and lower-cased. The vehicle number above is the exception and is overwritten even
            ' when empty.
            If Not sClassNumber.Trim = "" AndAlso Not _Drivers(iPositionInQuestion).ClassNumber.Trim.ToLower = sClassNumber.Trim.ToLower Then
                _Drivers(iPositionInQuestion).ClassNumber = sClassNumber.Trim.ToLower
                bAnyChanges = True
            End If
            If Not sFirstName.Trim = "" AndAlso Not _Drivers(iPositionInQuestion).DriverFirstName.Trim.ToLower = sFirstName.Trim.ToLower Then
                _Drivers(iPositionInQuestion).DriverFirstName = sFirstName.Trim.ToLower
                bAnyChanges = True
            End If
            If Not sLastName.Trim = "" AndAlso Not _Drivers(iPositionInQuestion).DriverLastName.Trim.ToLower = sLastName.Trim.ToLower Then
                _Drivers(iPositionInQuestion).DriverLastName = sLastName.Trim.ToLower
                bAnyChanges = True
            End If
            If Not _HeadshotImageName.Trim = "" AndAlso Not _Drivers(iPositionInQuestion).DriverImageName.Trim.ToLower = _HeadshotImageName.Trim.ToLower Then
                _Drivers(iPositionInQuestion).DriverImageName = _HeadshotImageName.Trim.ToLower
                bAnyChanges = True
            End If
            If Not sNation.Trim = "" AndAlso Not _Drivers(iPositionInQuestion).DriverNationality.Trim.ToLower = sNation.Trim.ToLower Then
                _Drivers(iPositionInQuestion).DriverNationality = sNation.Trim.ToLower
                bAnyChanges = True
            End If
            If Not sAdditional.Trim.ToLower = "" Then
                If Not _Drivers(iPositionInQuestion).DriverAdditional.Trim.ToLower = sAdditional.Trim.ToLower Then
                    _Drivers(iPositionInQuestion).DriverAdditional = sAdditional.Trim.ToLower
                    bAnyChanges = True
                End If
            End If

        Else

            ' Add the driver
            Dim _Driver As New clsDriver
            With _Driver
                ' New entries keep values as received, not lower-cased. Comparisons ignore case,
                ' so later updates still match.
                .VehicleRegistrationNumber = sRegNum
                .VehicleNumber = sVehicleNum
                .ClassNumber = sClassNumber
                .DriverFirstName = sFirstName
                .DriverLastName = sLastName
                .DriverImageName = _HeadshotImageName
                .DriverNationality = sNation
            End With
            If Not sAdditional.Trim.ToLower = "" Then
                _Driver.DriverAdditional = sAdditional
            End If

            ' _Drivers must already exist here; RMP_PurgeData creates it.
            Me._Drivers.Add(_Driver.Clone)

            bAnyChanges = True

        End If

    End Sub

    Private Sub RMP_NewRaceClassInfo(ByVal sRaceClassID As String, ByVal sRaceClassDesc As String) Handles RMP.C_NewTrackInfo_Class
        ' Invoked once on connect or new day or if the class changes for the series (new/live/replay run)
        _dtLastPacketArrival_RMonitor = Now()

        ' pre class = [1,"SPORTSMAN F4 & F3 ALL 4-STROKES"]
        ' current class = [1 ,"Sportsman"]

        Me._TrackInfo.RunClassID = sRaceClassID
        Me._TrackInfo.RunClassDesc = sRaceClassDesc

    End Sub

    Private Sub RMP_NewRaceInfo(ByVal sRaceId As String, ByVal sRaceDesc As String) Handles RMP.B_NewTrackInfo_RaceInfo
        ' Invoked once on connect or new day or if the program changes for the series (from Live Qualifing to Live Final A)
        ' new run!
        _dtLastPacketArrival_RMonitor = Now()

        Me._TrackInfo.RunDesc = sRaceDesc.Trim
        Me._TrackInfo.RunID = sRaceId.Trim

    End Sub

    Private Sub RMP_NewRaceInfo_TrackLength(ByVal sLen As String) Handles RMP.E_NewTrackInfo_TrackLength
        ' Probably only sent once on connect, but could be sent again
        _dtLastPacketArrival_RMonitor = Now()

        Me._TrackInfo.TrackLength = sLen

    End Sub

    Private Sub RMP_NewRaceInfo_Trackname(ByVal sName As String) Handles RMP.E_NewTrackInfo_Trackname
        ' Probably only sent once on connect, but could be sent again
        _dtLastPacketArrival_RMonitor = Now()

        Me._TrackInfo.TrackName = sName


    End Sub

    ''' <summary>
    ''' Replaces the track info and both lists with new empty ones, dropping everything from earlier
    ''' runs. The Add calls in the driver and race handlers rely on the lists made here.
    ''' </summary>
    Private Sub RMP_PurgeData() Handles RMP.I_PurgeData
        ' Invoked every time there's a card Purge and sent in last Pre-Race Info packet at the end of re-entry phase

        _TrackInfo = New clsTrackInfo

        ' On a new day -- Delete old values
        _Drivers = New List(Of clsDriver)
        _RaceField = New List(Of clsDriver)

        bNewRace = True

    End Sub

    Private Sub RMP_TrackHeartbeat(ByVal LapsToGo As String, ByVal TimeToGo As String, ByVal TimeOfDay As String, ByVal RaceTime As String, ByVal Flag As String) Handles RMP.F_TrackHeartbeat
        ' Occurs only on 1st row of screen, but lots of info
        ' Dupe packages are not sent
        ' everytime a package comes in, it sends all the information of 1 scroll of the screen
        _dtLastPacketArrival_RMonitor = Now()

        With Me._TrackInfo
            .LapsToGo = LapsToGo
            .TimeToGo = TimeToGo
            .TimeOfDay = TimeOfDay
            .RaceTime = RaceTime
            .Flag = Flag
        End With

        ' Counted on every heartbeat, before _RMonitorHeartbeat runs.
        iHeartbeatdelay = iHeartbeatdelay + 1

        _RMonitorHeartbeat()

    End Sub

    Private Sub RMP_FieldPracticeUpdate(ByVal VehiclePosition As String, ByVal VRegistrationNumber As String, ByVal PracBestLap As String, ByVal PracBestTime As String) Handles RMP.H_FieldPracticeUpdate
        ' This is continuously posted during practice
        ' These packets update the object values
        _dtLastPacketArrival_RMonitor = Now()

        ' Updates with a blank or non-numeric position or a blank registration are dropped.
        If VehiclePosition.Trim = "" Then Return
        If VRegistrationNumber.Trim = "" Then Return

        If Not IsNumeric(VehiclePosition) Then Return

        ' Lets start doing driver

        Dim bDoesExist As Boolean = False

        ' Practice updates only change cars already in _RaceField. A car not there yet is not
        ' added.
        If _RaceField IsNot Nothing AndAlso _RaceField.Count > 0 Then

            For xx As Integer = 0 To _RaceField.Count - 1
                If _RaceField(xx).VehicleRegistrationNumber.Trim.ToLower = VRegistrationNumber.Trim.ToLower Then

                    ' Found it!

                    Dim MPH As String = ""
                    If Not PracBestTime.Trim = "" And Not PracBestTime.Trim = "-" Then

                        ' I need to convert the practice time to float
                        ' Record in seconds
                        Dim tsCurrentBestLap As TimeSpan
                        Try
                            ' TryParse does not throw. An unreadable time leaves tsCurrentBestLap
                            ' at zero, which gives "0.000", and CalculateMPH rejects that. A
                            ' readable one converts like "00:01:05.250" to "65.250".
                            TimeSpan.TryParse(PracBestTime, tsCurrentBestLap)
                            PracBestTime = tsCurrentBestLap.TotalSeconds.ToString("F3")
                        Catch ex As Exception
                            PracBestTime = ""
                        End Try

                        If Not PracBestTime.Trim = "" And Not _TrackInfo.TrackLength.Trim = "" Then
                            If IsNumeric(_TrackInfo.TrackLength.Trim) Then
                                CalculateMPH(MPH, PracBestTime, _TrackInfo.TrackLength.Trim)
                                If Not MPH = "" Then
                                    _RaceField(xx).Practice_BestLapMPH = MPH
                                End If
                            End If
                            If Not PracBestTime = "" Then
                                _RaceField(xx).Practice_BestLapTime = PracBestTime
                            End If
                        End If

                    End If

                    If Not PracBestLap = "" Then
                        _RaceField(xx).Practice_BestLap = PracBestLap
                    End If

                    ' We need to add the practice update place to driver info!
                    _RaceField(xx).iCurrentPracticePosition = VehiclePosition

                    Exit Sub

                End If

            Next

        End If

    End Sub

    Private Sub RMP_FieldRaceInformationUpdate(ByVal VehiclePosition As String, ByVal VRegistrationNumber As String, ByVal sLaps As String, ByVal sTotalTime As String) Handles RMP.G_FieldRaceInformationUpdate
        'On the final there was this string where byte T was 384 (not 780)"430033984T1943.741" so it looks like the total time can be included
        ' It usually happens when someone is about to cross the finish line -- Total lap time can be there or not
        ' Invoked 1-twice per car per lap :  until the T appears and then each time the car crosses the line for each time they cross
        ' "430032256L4" except for one car (G7RS) on the live stream there was "221B(printed here as 430032480" which went up as it made laps -- This car had failed scoring

        _dtLastPacketArrival_RMonitor = Now()

        If Not IsNumeric(VehiclePosition) Then Return
        If VRegistrationNumber.Trim = "" Then Return

        ' Lets start doing driver
        Dim bDoesExist As Boolean = False
        ' When the car is not yet in _Drivers, the entry starts with only its registration number
        ' plus any gap already held in _RaceField. Driver info can arrive just after the race
        ' field.
        Dim _DriverForThisField As New clsDriver
        _DriverForThisField.VehicleRegistrationNumber = VRegistrationNumber
        Dim bFoundTheDriver As Boolean = False
        Dim xx, yy, zz, vv As Integer

        If _Drivers IsNot Nothing AndAlso _Drivers.Count > 0 Then
            For xx = 0 To _Drivers.Count - 1
                If _Drivers(xx).VehicleRegistrationNumber.Trim.ToLower = VRegistrationNumber.Trim.ToLower Then
                    _DriverForThisField = _Drivers(xx).Clone
                    bFoundTheDriver = True
                    Exit For
                End If
            Next
        End If

        ' Sometimes the race stack updates the Driver stack miliseconds after the race field
        ' So when first crossing the finish line a driver may be in the field but not in the driver stack
        If Not bFoundTheDriver Then
            ' Chances are the time behind leader will be in the _RaceField already and could just port it here
            If _RaceField IsNot Nothing AndAlso _RaceField.Count > 0 Then
                For yy = 0 To _RaceField.Count - 1
                    If _RaceField(yy).VehicleRegistrationNumber.Trim.ToLower = VRegistrationNumber.Trim.ToLower Then
                        _DriverForThisField.Race_TimeBehindLeader = _RaceField(yy).Race_TimeBehindLeader
                        Exit For
                    End If
                Next
            End If
        End If

        ' Now we continue with this  race field thing
        _DriverForThisField.iCurrentRacePosition = VehiclePosition
        _DriverForThisField.Race_NumberOfLaps = sLaps
        _DriverForThisField.Race_TotalTime = sTotalTime

        ' Could have a driver swap here -- so dont ignore this part of the information!
        If _RaceField IsNot Nothing Then
            ' The first other entry already holding this position is moved to 1000, a marker
            ' FindDeltaDriver skips, so the reported car takes the slot alone in the gap
            ' calculation.
            For zz = 0 To _RaceField.Count - 1
                If _RaceField(zz).iCurrentRacePosition = _DriverForThisField.iCurrentRacePosition Then
                    _RaceField(zz).iCurrentRacePosition = 1000

                    ' in various classes, once the top 3 or so do not swap and think it's done, the series official changes the start time of the same 
                    ' class program to another "second chance" round so a driver may not show up but he's in for the second chance Final
                    ' This is done so the rest can go on about the day
                    Exit For
                End If
            Next
        End If

        ' If the driver is in the field replace it, otherwise add it with the regular encounter of a driver information
        bDoesExist = False
        If _RaceField IsNot Nothing AndAlso _RaceField.Count > 0 Then
            vv = 0
            For vv = 0 To _RaceField.Count - 1
                If _RaceField(vv).VehicleRegistrationNumber.Trim.ToLower = VRegistrationNumber.Trim.ToLower Then
                    bDoesExist = True

                    _RaceField(vv) = _DriverForThisField.Clone
                    _RaceField(vv).iCurrentRacePosition = VehiclePosition
                    _RaceField(vv).Race_NumberOfLaps = sLaps
                    _RaceField(vv).Race_TotalTime = sTotalTime
                    Exit For
                End If
            Next
        End If

        If Not bDoesExist Then
            ' _RaceField must already exist here; RMP_PurgeData creates it.
            _RaceField.Add(_DriverForThisField.Clone)
        End If

    End Sub

    Private Sub RMP_FieldPassingInfo(ByVal VRegistrationNumber As String, ByVal sLapTime As String, ByVal sTotalTime As String) Handles RMP.J_FieldPassingInfo
        ' VR#28 (RMonitor AMR truck driver) with 1.60 number of passing will cross the line separated but only prints the $T1536in$J1015in
        _dtLastPacketArrival_RMonitor = Now()

        Dim xx As Integer = -1
        ' All three values must be non-empty, or the pass is ignored.
        If Not VRegistrationNumber.Trim = "" And Not sLapTime.Trim = "" And Not sTotalTime.Trim = "" Then

            Dim tsLapTime As TimeSpan
            Try
                ' An unreadable lap time becomes "0.000" and is stored as the last lap time with
                ' no MPH.
                TimeSpan.TryParse(sLapTime, tsLapTime)
                sLapTime = tsLapTime.TotalSeconds.ToString("F3")
            Catch ex As Exception
                sLapTime = "0.000"
            End Try

            ' So now I need to resolve for the MPH numbers
            Dim MPH As String = ""

            ' MPH comes from the first matching field entry only. If the car is not in _RaceField,
            ' _Drivers gets the lap time but no MPH.
            If _RaceField IsNot Nothing AndAlso _RaceField.Count > 0 Then
                For xx = 0 To _RaceField.Count - 1
                    If _RaceField(xx).VehicleRegistrationNumber.Trim.ToLower = VRegistrationNumber.Trim.ToLower Then

                        ' No matter what
                        _RaceField(xx).Race_TotalTime = sTotalTime

                        If sLapTime.Trim = "" Then
                            ' Nothing to do here
                            Exit For
                        End If

                        If _TrackInfo IsNot Nothing AndAlso Not _TrackInfo.TrackLength.Trim = "" Then
                            CalculateMPH(MPH, sLapTime, _TrackInfo.TrackLength)
                            If Not MPH.Trim = "" Then
                                _RaceField(xx).Pass_LastLapMPH = MPH
                            End If
                        End If

                        _RaceField(xx).Pass_LastLapTime = sLapTime

                        ' Now get the driver info and set the same as above.
                        Exit For
                    End If
                Next
            End If

            If _Drivers IsNot Nothing AndAlso _Drivers.Count > 0 Then
                For xx = 0 To _Drivers.Count - 1

                    If _Drivers(xx).VehicleRegistrationNumber.Trim.ToLower = VRegistrationNumber.Trim.ToLower Then

                        _Drivers(xx).Race_TotalTime = sTotalTime

                        _Drivers(xx).Pass_LastLapTime = sLapTime
                        ' An empty MPH leaves the driver's previous MPH in place.
                        If MPH.Trim = "" Then Exit For
                        _Drivers(xx).Pass_LastLapMPH = MPH

                        Exit For

                    End If

                Next
            End If

        End If

    End Sub

    ''' <summary>
    ''' Converts a lap time in seconds and a track length in miles into mph text. sMPH is only
    ''' written when both parse and the lap time is above zero.
    ''' </summary>
    Private Sub CalculateMPH(ByRef sMPH As String, ByVal sLastLapTimeInSeconds As String, ByVal sTrackLength As String)

        If Not String.IsNullOrEmpty(sLastLapTimeInSeconds) And Not String.IsNullOrEmpty(sTrackLength) Then

            If IsNumeric(sTrackLength) Then

                Dim bError As Boolean = False

                ' lets operate
                Dim d_l As Double
                Try
                    d_l = CType(sLastLapTimeInSeconds, Double)
                Catch ex As Exception
                    bError = True
                End Try

                Dim tl As Double
                If bError = False Then
                    Try
                        tl = CType(sTrackLength, Double)
                    Catch ex As Exception
                        bError = True
                    End Try
                End If

                ' The d_l > 0 test keeps a zero lap time from dividing to Infinity; an unreadable
                ' time becomes zero. On any failure sMPH keeps the value it came in with.
                If bError = False And d_l > 0.0 Then
                    Const NumbOfFeetInMile As Double = 5280.0
                    Dim FeetPerSecond As Double = 0.0
                    Dim MilesPerHour As Double = 0.0

                    ' Track length is in miles -- feet covered divided by the laptime
                    Dim fltFeetPerSecond As Double = NumbOfFeetInMile * tl
                    ' A 0.5 mile track and a 30 s lap give 2640 ft / 30 = 88 ft/s, and 88 ×
                    ' 0.681818 rounds to 60.000 mph.
                    FeetPerSecond = (fltFeetPerSecond) / d_l

                    ' feet per second to miles per hour (3600 / 5280)
                    MilesPerHour = Math.Round(FeetPerSecond * 0.681818, 3)

                    ' "N3" adds group separators and follows the current culture, so 1234.5
                    ' becomes "1,234.500" under en-US.
                    sMPH = MilesPerHour.ToString("N3")

                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Fills each car's gap to the leader in _RF, _Drivers and _RaceField.
    ''' </summary>
    Private Sub FindTimeBehindLeader(ByRef _RF As List(Of clsDriver))

        If _RF Is Nothing OrElse _RF.Count <= 0 Then Return

        Dim sTimeBehindLeader As String
        Dim xx As Integer = 0
        Dim zz As Integer
        ' Entry 0 is taken as the leader and every other entry is measured against it. The list is
        ' not sorted here, so it has to arrive in race order.
        For xx = 0 To _RF.Count - 1

            ' Do the leader

            sTimeBehindLeader = ""
            ' "00:00:00.00" is matched exactly as "no time yet". A blank or differently formatted
            ' zero does not count.
            If Not _RF(0).Race_TotalTime = "00:00:00.00" And Not _RF(xx).Race_TotalTime = "00:00:00.00" Then

                Dim sVRN As String = ""

                ' For all vehicles with a laptime
                sVRN = _RF(xx).VehicleRegistrationNumber.Trim.ToLower
                ' This seeds the result with the stored gap. CalculateTimeBehindLeader leaves its
                ' ByRef argument untouched when the car is one lap down or the laps cannot be
                ' compared, so the old gap is written back.
                sTimeBehindLeader = _RF(xx).Race_TimeBehindLeader

                ' assignment code
                CalculateTimeBehindLeader(sTimeBehindLeader, _RF(0).Race_TotalTime, _RF(xx).Race_TotalTime, _
                                          _RF(0).Race_NumberOfLaps, _RF(xx).Race_NumberOfLaps)

                If Not sTimeBehindLeader.Trim = "" Then

                    ' Now I need to find the next guy
                    _RF(xx).Race_TimeBehindLeader = "-" & sTimeBehindLeader

                    ' The copy into _Drivers only runs when there are at least two drivers; the
                    ' same holds for _RaceField below.
                    If _Drivers.Count > 1 Then
                        For yy As Integer = 0 To _Drivers.Count - 1
                            If _Drivers(yy).VehicleRegistrationNumber.Trim.ToLower = sVRN Then
                                _Drivers(yy).Race_TimeBehindLeader = sTimeBehindLeader
                            End If
                        Next
                    End If

                    zz = 0
                    If _RaceField.Count > 1 Then
                        For zz = 0 To _RaceField.Count - 1
                            If _RaceField(zz).VehicleRegistrationNumber.Trim.ToLower = sVRN Then
                                _RaceField(zz).Race_TimeBehindLeader = sTimeBehindLeader
                            End If
                        Next
                    End If

                End If

            End If

        Next

    End Sub

    ''' <summary>
    ''' Sets sTBL to the gap between two cars: seconds when on the same lap, "N Laps" when two or
    ''' more down.
    ''' </summary>
    Private Sub CalculateTimeBehindLeader(ByRef sTBL As String, ByVal sLeaderTime As String, ByVal sCompareToLeaderTime As String, ByVal sLeaderLap As String, ByVal sCompareToLeaderLap As String)

        If Not String.IsNullOrEmpty(sLeaderTime) And Not String.IsNullOrEmpty(sCompareToLeaderTime) And Not String.IsNullOrEmpty(sLeaderLap) And Not String.IsNullOrEmpty(sCompareToLeaderLap) Then

            If IsNumeric(sLeaderLap) And IsNumeric(sCompareToLeaderLap) Then

                ' lets operate
                Dim _leader As Integer = -1
                Dim _comp As Integer = -1
                Dim bError As Boolean = False
                Try
                    _leader = CType(sLeaderLap, Integer)
                    _comp = CType(sCompareToLeaderLap, Integer)
                Catch ex As Exception
                    bError = True
                    _leader = -1
                    _comp = -1
                End Try

                ' Both lap counts must be positive and the leader's must be at least the car's.
                ' Otherwise sTBL is left as passed.
                If bError = False AndAlso _leader > 0 And _comp > 0 AndAlso _leader >= _comp Then

                    Dim i_lapDiff As Integer = -1
                    i_lapDiff = _leader - _comp

                    If i_lapDiff = 0 Then

                        ' Now we need to compare the time differential
                        Dim i_TBL As String = ""
                        Dim _l As New TimeSpan
                        TimeSpan.TryParse(sLeaderTime, _l)
                        Dim _c As New TimeSpan
                        TimeSpan.TryParse(sCompareToLeaderTime, _c)
                        ' With no leader time, sTBL is set to empty and the caller stores nothing.
                        If _l.TotalMilliseconds > 0 Then
                            If _c.TotalMilliseconds >= _l.TotalMilliseconds Then
                                Dim _d As TimeSpan = _c.Subtract(_l)

                                ' TIMESPAN TRIES TO AUTOCONVERT SECONDS GREATER THAN 59.999 TO ITS DATETIME EQUIVALENT (1:00:00) (0)*
                                Dim _TBL As String = ""
                                bError = False
                                Try
                                    ' TotalSeconds keeps whole minutes in the seconds count: a
                                    ' 65.5 s gap gives "65.500", not "1:05.500".
                                    _TBL = _d.TotalSeconds.ToString("F3")
                                Catch ex As Exception
                                    bError = True
                                End Try
                                If bError = False And Not _TBL.Trim = "" Then
                                    ' O.K. so 65 seconds didnt make it with .TotalSeconds
                                    sTBL = _TBL.Trim
                                End If

                            Else
                                ' This should never happen
                                sTBL = i_TBL
                            End If
                        Else
                            sTBL = i_TBL
                        End If

                    ElseIf i_lapDiff = 1 Then
                        ' A car one lap down keeps whatever gap the caller passed in.
                        ' FindTimeBehindLeader passes the car's stored gap.
                        sTBL = sTBL
                    ElseIf i_lapDiff >= 2 Then
                        ' Two or more laps down gives text such as "3 Laps" instead of seconds.
                        sTBL = i_lapDiff.ToString & " Laps"
                    End If

                End If


            End If

            If sLeaderLap.Trim.ToLower = sCompareToLeaderLap.Trim.ToLower Then

            End If

        End If

    End Sub

    ''' <summary>
    ''' Fills each car's gap to the entry before it in _RF, _Drivers and _RaceField. The leader gets
    ''' "0.000".
    ''' </summary>
    Private Sub FindDeltaDriver(ByRef _RF As List(Of clsDriver))

        If _RF Is Nothing OrElse _RF.Count <= 0 Then Return

        Dim sDeltaDriver As String
        Dim xx As Integer = 0
        Dim zz As Integer
        For xx = 0 To _RF.Count - 1

            ' Do the leader
            ' Find the N-1 vs N difference

            If xx = 0 Then
                _RF(xx).Race_DeltaDriver = "0.000"
            ElseIf Not _RF(xx - 1) Is Nothing And Not _RF(xx) Is Nothing AndAlso _RF(xx).iCurrentRacePosition <> 1000 Then

                ' For all vehicles with a laptime
                Dim sVRN As String = ""
                sVRN = _RF(xx).VehicleRegistrationNumber.Trim.ToLower

                sDeltaDriver = ""
                CalculateDeltaDriver(sDeltaDriver, _RF(xx - 1).Race_TotalTime, _RF(xx).Race_TotalTime)

                If Not sDeltaDriver = "" Then

                    ' Now I need to find the next guy
                    _RF(xx).Race_DeltaDriver = "-" & sDeltaDriver

                    If _Drivers.Count > 1 Then
                        For yy As Integer = 0 To _Drivers.Count - 1
                            If _Drivers(yy).VehicleRegistrationNumber.Trim.ToLower = sVRN Then
                                _Drivers(yy).Race_DeltaDriver = sDeltaDriver
                            End If
                        Next
                    End If

                    zz = 0
                    If _RaceField.Count > 1 Then
                        For zz = 0 To _RaceField.Count - 1
                            If _RaceField(zz).VehicleRegistrationNumber.Trim.ToLower = sVRN Then
                                _RaceField(zz).Race_DeltaDriver = sDeltaDriver
                            End If
                        Next
                    End If

                End If

            End If

        Next

    End Sub

    ''' <summary>
    ''' Sets sReturnDD to the seconds between the car ahead and this car. Missing inputs give an
    ''' empty result.
    ''' </summary>
    Private Sub CalculateDeltaDriver(ByRef sReturnDD As String, ByVal sLeaderTime As String, ByVal sFollowerTime As String)

        If Not String.IsNullOrEmpty(sLeaderTime) And Not String.IsNullOrEmpty(sFollowerTime) Then

            Dim sTX As String = ""
            ' Now we need to compare the time differential
            Dim _l As New TimeSpan
            ' An unreadable time parses as zero. So when the car ahead has no usable time, the
            ' follower's delta is its whole total time.
            TimeSpan.TryParse(sLeaderTime, _l)
            Dim _c As New TimeSpan

            TimeSpan.TryParse(sFollowerTime, _c)
            If _l.TotalMilliseconds >= 0 And _c.TotalMilliseconds >= 0 Then
                If _c.TotalMilliseconds >= _l.TotalMilliseconds Then
                    ' A car ahead at 00:05:00.00 and a follower at 00:05:01.50 give "1.500". A
                    ' follower time below the car ahead gives an empty result, and the stored
                    ' delta stays.
                    Dim _d As TimeSpan = _c.Subtract(_l)

                    ' TIMESPAN TRIES TO AUTOCONVERT SECONDS GREATER THAN 59.999 TO ITS DATETIME EQUIVALENT (1:00:00) (0)*
                    Dim _TBL As String = ""
                    Dim _b_error As Boolean = False
                    Try
                        _TBL = _d.TotalSeconds.ToString("F3")
                    Catch ex As Exception
                        _b_error = True
                    End Try
                    If _b_error = False And _TBL.Trim <> "" Then
                        ' O.K. so 65 seconds didnt make it with .TotalSeconds
                        sReturnDD = _TBL.Trim
                    ElseIf _b_error = False And _TBL.Trim = "" Then
                        Return
                    ElseIf _b_error = True Then

                    End If
                Else
                    sReturnDD = sTX
                End If
            Else
                sReturnDD = sTX
            End If
        Else
            sReturnDD = ""
        End If

    End Sub

    Private Sub RMP_NewPacket(ByVal sMSG As String) Handles RMP.NewPacket
        lstRMonitorLogs.Add(sMSG)
    End Sub

    Private Sub tcpRMonitor_onConnect() Handles tcpRMonitor.onConnect
        Dim d As _tcpRMonitorConnection_Delegate = AddressOf _tcpRMonitorConnection
        Try
            ' BeginInvoke queues the handler onto the form's UI thread instead of running it on
            ' the thread that raised the event. It throws when the form has no window handle, and
            ' such errors are dropped here.
            Me.BeginInvoke(d, TCPConnectionState._Connected)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub tcpRMonitor_onDataArrival(ByVal Data() As Byte, ByVal TotalBytes As Integer) Handles tcpRMonitor.onDataArrival
        Dim d As _RMonitorByteArray_Delegate = AddressOf _RMonitorByteArray
        Try
            ' Queued to the UI thread like the connect event. Only Data is passed on, not
            ' TotalBytes.
            Me.BeginInvoke(d, Data)
        Catch ex As Exception
        End Try
    End Sub

#End Region

#End Region

End Class
