' Turns a byte stream into timing messages and raises one event for each message it recognizes.
' Callers feed bytes one at a time to PassByte. PassByte uses a buffer and a state flag to collect
' everything from a '$' byte (36) up to a carriage return (13). Each complete packet goes to
' ValidatePacket, which trims it, hands it to ParsePacket and then raises NewPacket with the raw
' text. ParsePacket splits the text on commas and picks a Command_ handler from the first field;
' each handler checks for an exact field count, strips double quotes and whitespace, and raises
' its event only when its required fields are present. Packets with an unknown command or the
' wrong field count raise only NewPacket.
Option Infer On

Public Class clsRMonitorParser

    ''' <summary>
    ''' Holds the packet being collected. New Byte(1024) gives 1025 slots: index 0 for the '$' and
    ''' at most 1023 more. The array is replaced with a zeroed one at every '$', so no bytes from an
    ''' earlier packet remain.
    ''' </summary>
    Private myBytes() As Byte
    Public Sub New()
        myBytes = New Byte(1024) {}

    End Sub
    Public Event I_PurgeData()
    ''' <summary>
    ''' CalledByCommand is "$A" or "$COMP", so a subscriber can tell which message filled the other
    ''' arguments; for "$A", sAdditional is always an empty string.
    ''' </summary>
    Public Event A_NewDriverInfo(sRegNum As String, sVehicleNum As String, sFirstName As String, sLastName As String, sNation As String, sClassNumber As String, sAdditional As String, CalledByCommand As String)
    Public Event B_NewTrackInfo_RaceInfo(sRaceId As String, sRaceDesc As String)
    Public Event C_NewTrackInfo_Class(sRaceClassID As String, sRaceClassDesc As String)
    Public Event E_NewTrackInfo_Trackname(sName As String)
    Public Event E_NewTrackInfo_TrackLength(sLen As String)
    Public Event F_TrackHeartbeat(LapsToGo As String, TimeToGo As String, TimeOfDay As String, RaceTime As String, Flag As String)
    Public Event J_FieldPassingInfo(sRegNum As String, sLapTime As String, sTotalTime As String)
    Public Event H_FieldPracticeUpdate(VehiclePosition As String, VehicleRegistrationNumber As String, PracBestLap As String, PracBestTime As String)
    Public Event G_FieldRaceInformationUpdate(VehiclePosition As String, VehicleRegistrationNumber As String, sLaps As String, sTotalTime As String)
    ''' <summary>
    ''' Raised for every packet that ValidatePacket accepts, after any command event for that
    ''' packet, with the text from the leading '$' through the trailing carriage return.
    ''' </summary>
    Event NewPacket(sMSG As String)


    ''' <summary>
    ''' StartFound is set and then replaced by InPacket within the same call, so between calls rs is
    ''' only Created, InPacket or EndReached.
    ''' </summary>
    Private rs As ReadState = ReadState.Created
    Public Enum ReadState
        Created = 0
        StartFound = 1
        InPacket = 2
        EndReached = 3
    End Enum
    ''' <summary>
    ''' STX is the ASCII '$' character and ETX is the carriage return that closes a packet.
    ''' </summary>
    Private Const STX As Integer = 36
    Private Const ETX As Integer = 13

    ''' <summary>
    ''' 1024 works as a sentinel: either no packet is open yet or the buffer is full, and in both
    ''' cases further data and the closing byte are ignored.
    ''' </summary>
    Private iNextBytePos As Integer = 1024

    'PUBLIC WRITE ACCESS FUNCTIONS

    Private Const Delimiter As Integer = 44
    ''' <summary>
    ''' Feeds one received byte into the framing state machine. Bytes must be passed in arrival
    ''' order, and the command event and NewPacket fire from inside the call that passes the
    ''' carriage return.
    ''' </summary>
    Public Sub PassByte(bPass As Byte)
        Select Case bPass
            ' A '$' anywhere restarts collection, so a '$' inside a field discards the bytes
            ' gathered so far and opens a fresh packet from that point.
            Case Is = STX
                'starting new packet -- set the read state to Start Found
                rs = ReadState.StartFound
                ' populate the first position of the byte array with the opening byte ($STX)
                myBytes = New Byte(1024) {}
                myBytes(0) = bPass
                rs = ReadState.InPacket
                iNextBytePos = 1

            Case Is = ETX
                ' At 1024, either no STX has been seen or the buffer is full. Data stops at index
                ' 1023, so a packet with more than 1022 bytes between STX and ETX is dropped
                ' whole. A second ETX after the packet's own waits for the next STX too.
                If iNextBytePos = 1024 Or rs = ReadState.EndReached Then Exit Sub
                ' The carriage return is stored without advancing iNextBytePos. ValidatePacket
                ' finds it as the last 13 in the buffer, and since data bytes never equal 13, that
                ' byte is this one.
                myBytes(iNextBytePos) = bPass
                rs = ReadState.EndReached

                ValidatePacket(myBytes)
            Case Else
                ' Bytes that arrive before any '$', or after a packet has closed, are dropped
                ' until the next '$'.
                If rs = ReadState.InPacket And Not (rs = ReadState.EndReached) Then
                    If iNextBytePos <> 1024 Then
                        myBytes(iNextBytePos) = bPass
                        iNextBytePos = iNextBytePos + 1
                    End If
                End If
        End Select

    End Sub
    ''' <summary>
    ''' Copies the packet, up to and including its carriage return, into an exact-size array, then
    ''' parses it and raises NewPacket.
    ''' </summary>
    Private Sub ValidatePacket(b() As Byte)
        Dim n As Integer = Array.FindLastIndex(b, AddressOf ETXFound)
        Dim bTrimmedPacket(n) As Byte
        ' n is the index of the carriage return, so n > 1 needs at least one byte between the '$'
        ' and the carriage return. For "$A" plus CR, n = 2 and the packet passes; a bare "$" plus
        ' CR gives n = 1 and is dropped without any event.
        If n > 1 Then
            Dim i As Integer = 0
            For i = 0 To n
                bTrimmedPacket(i) = b(i)
            Next
            ' Command events fire before NewPacket for the same packet.
            ParsePacket(bTrimmedPacket)
            Dim sMSG As String = System.Text.Encoding.ASCII.GetString(bTrimmedPacket)
            RaiseEvent NewPacket(sMSG)
        End If

    End Sub
    ''' <summary>
    ''' Predicate for Array.FindLastIndex that matches the carriage-return value.
    ''' </summary>
    Private Function ETXFound(b As Byte) As Boolean
        If b = ETX Then
            Return True
        Else
            Return False
        End If

    End Function

    Private Function GetChecksum(b() As Byte) As Byte
        Dim i As Integer = 0
        Dim ChkSum As Integer = 0

        For i = 0 To b.Length - 3
            ChkSum = ChkSum + b(i)

        Next

        Dim iCheck As Integer = ChkSum And 127
        If iCheck < 32 Then
            iCheck = iCheck + 32
        End If
        Dim retB As Byte
        retB = CByte(iCheck)
        Return retB


    End Function
    ''' <summary>
    ''' Splits the packet text on commas. The first field, trimmed and upper-cased, still carries
    ''' the '$' and selects the handler; the remaining fields are passed on untrimmed, so the last
    ''' field ends with the carriage return until the handler's Trim removes it.
    ''' </summary>
    Private Sub ParsePacket(b() As Byte)
        If b IsNot Nothing AndAlso b.Length > 0 Then
            Dim sPacket As String = ""
            sPacket = System.Text.Encoding.ASCII.GetString(b)
            '$A,"0001",3,"FIRST","LAST","USA",1,15
            Dim sParts() As String = sPacket.Split(New Char() {","c})
            ' String.Split does not honor double quotes, so a comma inside a quoted value adds an
            ' extra field, and the handler's exact field count then rejects the whole message.
            If sParts IsNot Nothing Then
                Dim sFirstEl As String = ""
                If sParts.Length > 0 Then
                    sFirstEl = sParts(0).Trim.ToUpper
                    If sFirstEl IsNot Nothing AndAlso sFirstEl.Trim <> "" Then
                        ' sMsg holds the fields after the command. With no comma at all it is
                        ' empty and nothing is dispatched, so even "$I" needs at least one comma
                        ' to reach Command_I.
                        Dim sMsg(sParts.Length - 1 - 1) As String
                        Array.Copy(sParts, 1, sMsg, 0, sParts.Length - 1)
                        If sMsg IsNot Nothing AndAlso sMsg.Length > 0 Then
                            Dim sCommand As String = sFirstEl.Trim.ToUpper
                            ' Matching ignores case because sCommand is upper-cased; any other
                            ' first field is ignored here, and the packet still reaches NewPacket.
                            Select Case sCommand
                                Case Is = "$A" : Command_A(sMsg)
                                Case Is = "$B" : Command_B(sMsg)
                                Case Is = "$C" : Command_C(sMsg)
                                Case Is = "$COMP" : Command_COMP(sMsg)
                                Case Is = "$E" : Command_E(sMsg)
                                Case Is = "$F" : Command_F(sMsg)
                                Case Is = "$G" : Command_G(sMsg)
                                Case Is = "$H" : Command_H(sMsg)
                                Case Is = "$I" : Command_I(sMsg)
                                Case Is = "$J" : Command_J(sMsg)
                            End Select
                        End If
                    End If
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Reads seven fields by position: 0 is the registration, 1 the vehicle number, and 3 to 6 the
    ''' first name, last name, nation and class; field 2 is not read. Blank optional fields become
    ''' "-", and the event is raised only when the registration and vehicle number are both
    ''' non-blank.
    ''' </summary>
    Private Sub Command_A(sMSG() As String)
        Dim sRegNum, sVehNum, sFname, sLname, sNation, sClass As String
        sRegNum = ""
        sVehNum = ""
        sFname = ""
        sLname = ""
        sNation = ""
        sClass = ""
        If sMSG IsNot Nothing AndAlso sMSG.Length = 7 Then
            If sMSG(0) IsNot Nothing Then sRegNum = sMSG(0).Trim.Replace(Chr(34), "").Trim
            If sMSG(1) IsNot Nothing Then sVehNum = sMSG(1).Trim.Replace(Chr(34), "").Trim
            If sMSG(3) IsNot Nothing Then
                sFname = sMSG(3).Trim.Replace(Chr(34), "").Trim
                If sFname.Trim = "" Then sFname = "-"
            End If
            If sMSG(4) IsNot Nothing Then
                sLname = sMSG(4).Trim.Replace(Chr(34), "").Trim
                If sLname.Trim = "" Then sLname = "-"
            End If
            If sMSG(5) IsNot Nothing Then
                sNation = sMSG(5).Trim.Replace(Chr(34), "").Trim
                If sNation.Trim = "" Then sNation = "-"
            End If
            If sMSG(6) IsNot Nothing Then
                sClass = sMSG(6).Trim.Replace(Chr(34), "").Trim
                If sClass.Trim = "" Then sClass = "-"
            End If

            If sRegNum.Trim <> "" And sVehNum.Trim <> "" Then
                RaiseEvent A_NewDriverInfo(sRegNum, sVehNum, sFname, sLname, sNation, sClass, "", "$A")
            End If

        End If
    End Sub
    ''' <summary>
    ''' Reads all seven fields in the order registration, vehicle, class, first name, last name,
    ''' nation and additional, and reports them through the same event as $A with "$COMP" as the
    ''' last argument. Blank values pass on as empty strings rather than "-", and registration,
    ''' vehicle, first name and last name must all be non-blank.
    ''' </summary>
    Private Sub Command_COMP(sMSG() As String)
        Dim sRegNum, sVehNum, sFname, sLname, sNation, sClass, sAdditional As String
        sRegNum = ""
        sVehNum = ""
        sFname = ""
        sLname = ""
        sNation = ""
        sClass = ""
        sAdditional = ""
        If sMSG IsNot Nothing AndAlso sMSG.Length = 7 Then
            If sMSG(0) IsNot Nothing Then sRegNum = sMSG(0).Trim.Replace(Chr(34), "").Trim
            If sMSG(1) IsNot Nothing Then sVehNum = sMSG(1).Trim.Replace(Chr(34), "").Trim
            If sMSG(2) IsNot Nothing Then sClass = sMSG(2).Trim.Replace(Chr(34), "").Trim
            If sMSG(3) IsNot Nothing Then sFname = sMSG(3).Trim.Replace(Chr(34), "").Trim
            If sMSG(4) IsNot Nothing Then sLname = sMSG(4).Trim.Replace(Chr(34), "").Trim
            If sMSG(5) IsNot Nothing Then sNation = sMSG(5).Trim.Replace(Chr(34), "").Trim
            If sMSG(6) IsNot Nothing Then sAdditional = sMSG(6).Trim.Replace(Chr(34), "").Trim

            If sRegNum.Trim <> "" And sVehNum.Trim <> "" And sFname.Trim <> "" And sLname.Trim <> "" Then
                RaiseEvent A_NewDriverInfo(sRegNum, sVehNum, sFname, sLname, sNation, sClass, sAdditional, "$COMP")
            End If
        End If

    End Sub
    ''' <summary>
    ''' Requires exactly two fields; the event is raised even when both are blank after quote
    ''' removal.
    ''' </summary>
    Private Sub Command_B(sMSG() As String)
        If sMSG IsNot Nothing AndAlso sMSG.Length = 2 Then
            Dim sRaceId, sRaceDesc As String
            sRaceId = ""
            If sMSG(0) IsNot Nothing Then sRaceId = sMSG(0).Trim.Replace(Chr(34), "").Trim
            sRaceDesc = ""
            If sMSG(1) IsNot Nothing Then sRaceDesc = sMSG(1).Trim.Replace(Chr(34), "").Trim
            RaiseEvent B_NewTrackInfo_RaceInfo(sRaceId, sRaceDesc)
        End If

    End Sub
    Private Sub Command_C(sMSG() As String)
        If sMSG IsNot Nothing AndAlso sMSG.Length = 2 Then
            Dim sRaceClassID, sRaceClassDesc As String
            sRaceClassID = ""
            sRaceClassDesc = ""
            If sMSG(0) IsNot Nothing And sMSG(1) IsNot Nothing Then
                ' A class with a blank description, quoted or not, is not reported.
                If sMSG(1).Replace(Chr(34), "").Trim <> "" Then
                    sRaceClassDesc = sMSG(1).Trim.Replace(Chr(34), "").Trim
                    sRaceClassID = sMSG(0).Trim.Replace(Chr(34), "").Trim
                    RaiseEvent C_NewTrackInfo_Class(sRaceClassID, sRaceClassDesc)
                End If
            End If

        End If

    End Sub
    ''' <summary>
    ''' The first field is a key compared without quotes and without regard to case. "TRACKNAME" and
    ''' "TRACKLENGTH" raise their events with the second field unquoted and trimmed, and any other
    ''' key is ignored; for example, $E,"TRACKNAME","Oval" raises E_NewTrackInfo_Trackname with
    ''' Oval.
    ''' </summary>
    Private Sub Command_E(sMSG() As String)
        If sMSG IsNot Nothing AndAlso sMSG.Length = 2 Then
            If sMSG(0) IsNot Nothing And sMSG(1) IsNot Nothing Then
                Dim sVal As String = ""
                If sMSG(0).Replace(Chr(34), "").Trim.ToUpper = "TRACKNAME" Then
                    sVal = sMSG(1).Replace(Chr(34), "").Trim
                    RaiseEvent E_NewTrackInfo_Trackname(sVal)
                ElseIf sMSG(0).Replace(Chr(34), "").Trim.ToUpper = "TRACKLENGTH" Then
                    sVal = sMSG(1).Replace(Chr(34), "").Trim
                    RaiseEvent E_NewTrackInfo_TrackLength(sVal)
                End If

            End If
        End If

    End Sub
    ''' <summary>
    ''' Raises I_PurgeData whatever the fields contain; the field count is not checked.
    ''' </summary>
    Private Sub Command_I(sMSG() As String)
        RaiseEvent I_PurgeData()
    End Sub
    ''' <summary>
    ''' Requires five fields: laps to go, time to go, time of day, race time and flag, each passed
    ''' on unquoted and trimmed.
    ''' </summary>
    Private Sub Command_F(sMSG() As String)
        If sMSG IsNot Nothing AndAlso sMSG.Length = 5 Then
            Dim sLapsToGo, sTimeToGo, sTimeOfDay, sRaceTime, sFlag As String
            sLapsToGo = ""
            If sMSG(0) IsNot Nothing Then
                sLapsToGo = sMSG(0).Trim.Replace(Chr(34), "").Trim
                ' Leading zeros are stripped from laps to go, so "0012" becomes "12" and "0000"
                ' becomes an empty string.
                sLapsToGo = sLapsToGo.TrimStart("0"c)
            End If
            sTimeToGo = ""
            If sMSG(1) IsNot Nothing Then sTimeToGo = sMSG(1).Trim.Replace(Chr(34), "").Trim
            sTimeOfDay = ""
            If sMSG(2) IsNot Nothing Then sTimeOfDay = sMSG(2).Replace(Chr(34), "").Trim
            sRaceTime = ""
            If sMSG(3) IsNot Nothing Then sRaceTime = sMSG(3).Replace(Chr(34), "").Trim
            sFlag = ""
            If sMSG(4) IsNot Nothing Then sFlag = sMSG(4).Replace(Chr(34), "").Trim
            RaiseEvent F_TrackHeartbeat(sLapsToGo, sTimeToGo, sTimeOfDay, sRaceTime, sFlag)
        End If
    End Sub
    ''' <summary>
    ''' Requires four fields: position, registration, laps and total time; a blank laps or time
    ''' value becomes "-".
    ''' </summary>
    Private Sub Command_G(sMSG() As String)
        ''$G,"0023","0001","2","15.4506"
        Dim sPos, sRegNum, sLaps, sTotalTime As String
        sPos = ""
        sRegNum = ""
        sLaps = ""
        sTotalTime = ""
        If sMSG IsNot Nothing AndAlso sMSG.Length = 4 Then
            If sMSG(0) IsNot Nothing Then sPos = sMSG(0).Trim.Replace(Chr(34), "").Trim
            If sMSG(1) IsNot Nothing Then sRegNum = sMSG(1).Trim.Replace(Chr(34), "").Trim
            If sMSG(2) IsNot Nothing Then
                sLaps = sMSG(2).Trim.Replace(Chr(34), "").Trim
                If sLaps.Trim = "" Then sLaps = "-"
            End If
            If sMSG(3) IsNot Nothing Then
                sTotalTime = sMSG(3).Trim.Replace(Chr(34), "").Trim
                If sTotalTime.Trim = "" Then sTotalTime = "-"
            End If
            ' The position must parse as a number. With the sample above, IsNumeric("0023") is
            ' true and the event fires with "0023" kept as is; a blank or non-numeric position, or
            ' a blank registration, drops the message.
            If sRegNum.Trim <> "" And (IsNumeric(sPos.Trim)) Then
                RaiseEvent G_FieldRaceInformationUpdate(sPos, sRegNum, sLaps, sTotalTime)
            End If

        End If
    End Sub
    ''' <summary>
    ''' Applies the same checks as Command_G, but fields 2 and 3 go out as the best lap and best
    ''' time of H_FieldPracticeUpdate.
    ''' </summary>
    Private Sub Command_H(sMSG() As String)
        Dim sPos, sRegNum, sLaps, sTotalTime As String
        sPos = ""
        sRegNum = ""
        sLaps = ""
        sTotalTime = ""
        If sMSG IsNot Nothing AndAlso sMSG.Length = 4 Then
            If sMSG(0) IsNot Nothing Then sPos = sMSG(0).Trim.Replace(Chr(34), "").Trim
            If sMSG(1) IsNot Nothing Then sRegNum = sMSG(1).Trim.Replace(Chr(34), "").Trim
            If sMSG(2) IsNot Nothing Then
                sLaps = sMSG(2).Trim.Replace(Chr(34), "").Trim
                If sLaps.Trim = "" Then sLaps = "-"
            End If
            If sMSG(3) IsNot Nothing Then
                sTotalTime = sMSG(3).Trim.Replace(Chr(34), "").Trim
                If sTotalTime.Trim = "" Then sTotalTime = "-"
            End If
            If sRegNum.Trim <> "" And (IsNumeric(sPos.Trim)) Then
                RaiseEvent H_FieldPracticeUpdate(sPos, sRegNum, sLaps, sTotalTime)
            End If

        End If

    End Sub
    ''' <summary>
    ''' Requires three fields; field 1 is passed as the event's lap time and field 2 as its total
    ''' time.
    ''' </summary>
    Private Sub Command_J(sMSG() As String)
        Dim sRegNum, sPlaceTime, sTransponderID As String
        sRegNum = ""
        sPlaceTime = ""
        sTransponderID = ""
        If sMSG IsNot Nothing AndAlso sMSG.Length = 3 Then
            If sMSG(0) IsNot Nothing Then sRegNum = sMSG(0).Trim.Replace(Chr(34), "").Trim
            If sMSG(1) IsNot Nothing Then sPlaceTime = sMSG(1).Trim.Replace(Chr(34), "").Trim
            ' This line runs outside the null check, so sPlaceTime is never blank afterwards and
            ' only the registration number can stop the event below.
            If sPlaceTime.Trim = "" Then sPlaceTime = "-"
            If sMSG(2) IsNot Nothing Then
                sTransponderID = sMSG(2).Trim.Replace(Chr(34), "").Trim
                If sTransponderID.Trim = "" Then sTransponderID = "-"
            End If
            If sRegNum.Trim <> "" And sPlaceTime.Trim <> "" Then
                RaiseEvent J_FieldPassingInfo(sRegNum, sPlaceTime, sTransponderID)
            End If
        End If
    End Sub
End Class
