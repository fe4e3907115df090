''' <summary>
''' Turns a serial byte stream, fed one byte at a time through PassByte, into frames that start with
''' '$' and end with a carriage return, then decodes them into events. PassByte builds each frame in
''' myBytes, while rs and iNextBytePos carry progress between calls, so bytes must arrive in order.
''' On the closing byte, ValidatePacket copies the frame up to that byte and hands it to
''' ParsePacket. ParsePacket splits the text on '?', takes the first field as the command code and
''' routes the fields from index 4 on to a Command_ handler. Command_E and Command_H decode hex
''' fields with the conversion helpers and raise events, and NewPacket then carries the raw frame
''' text.
''' </summary>
Public Class clsIndyCar
    'DataFlow from serial port is character by character. These are the base enums and classes to control the read process.
    Public Enum ReadState As Integer
        Created = 0
        StartFound = 1
        InPacket = 2
        EndReached = 3
    End Enum

    ''' <summary>
    ''' Carries frame progress between PassByte calls; StartFound is set and replaced by InPacket in
    ''' the same '$' branch, so between calls rs is only Created, InPacket or EndReached.
    ''' </summary>
    Private rs As ReadState = ReadState.Created

    ''' <summary>
    ''' Next free slot in myBytes; data is written only to slots 1 through 1023, and reaching 1024
    ''' stops storage until a '$' resets it to 1.
    ''' </summary>
    Private iNextBytePos As Integer = 1024

    Private Const STX As Integer = 36 '$ = startprefix
    Private Const ETX As Integer = 13 ' = end_packet
    Private Const Delimiter As Integer = 63 '? = delimiter

    ''' <summary>
    ''' Holds 1025 bytes (indices 0 to 1024): slot 0 gets the '$', data follows from slot 1, and the
    ''' ETX lands in the next free slot, at most 1023.
    ''' </summary>
    Private myBytes(1024) As Byte


    Event I_PurgeData()
    ''' <summary>
    ''' Raised only by Command_E, which handles '$E' frames yet reports "$A" as CalledByCommand.
    ''' </summary>
    Event A_NewDriverInfo(ByVal sRegNum As String, ByVal sVehicleNum As String, ByVal sFirstName As String, ByVal sLastName As String, ByVal sNation As String, ByVal sClassNumber As String, ByVal sAdditional As String, ByVal CalledByCommand As String)
    Event B_NewTrackInfo_RaceInfo(ByVal sRaceId As String, ByVal sRaceDesc As String)
    Event C_NewTrackInfo_Class(ByVal sRaceClassID As String, ByVal sRaceClassDesc As String)
    Event E_NewTrackInfo_Trackname(ByVal sName As String)
    Event E_NewTrackInfo_TrackLength(ByVal sLen As String)
    ''' <summary>
    ''' Raised only by Command_H, whose payload order (flag, time of day, race time, laps to go,
    ''' time to go) differs from this argument order.
    ''' </summary>
    Event F_TrackHeartbeat(ByVal LapsToGo As String, ByVal TimeToGo As String, ByVal TimeOfDay As String, ByVal RaceTime As String, ByVal Flag As String)
    Event J_FieldPassingInfo(ByVal sRegNum As String, ByVal sLapTime As String, ByVal sTotalTime As String)
    Event H_FieldPracticeUpdate(ByVal VehiclePosition As String, ByVal VehicleRegistrationNumber As String, ByVal PracBestLap As String, ByVal PracBestTime As String)
    Event G_FieldRaceInformationUpdate(ByVal VehiclePosition As String, ByVal VehicleRegistrationNumber As String, ByVal sLaps As String, ByVal sTotalTime As String)
    ''' <summary>
    ''' Raised by ValidatePacket after ParsePacket returns, with the whole frame as ASCII text
    ''' including the leading '$' and trailing carriage return.
    ''' </summary>
    Event NewPacket(ByVal sMSG As String)

    Public Sub PassByte(ByVal bPass As Byte)
        Select Case (bPass)
            Case STX
                rs = ReadState.StartFound

                ' Each '$' starts a fresh zeroed buffer, so a '$' inside an unfinished frame
                ' discards what was gathered; the zeroing also lets ValidatePacket take the last
                ' ETX in the array as the newest one.
                ReDim myBytes(0 To 1024)

                myBytes(0) = bPass

                rs = ReadState.InPacket
                iNextBytePos = 1
            Case ETX
                ' Reached before any '$' has been seen, when the frame has filled the buffer, or
                ' after this frame's ETX. Either way the ETX is ignored and no packet is raised.
                If iNextBytePos = 1024 Or rs = ReadState.EndReached Then
                    Exit Sub
                End If


                ' Example: '$', 'E', '?' stored at 0 to 2 leave iNextBytePos at 3, so the ETX goes
                ' into slot 3 and ValidatePacket finds iETX = 3.
                myBytes(iNextBytePos) = bPass
                ' EndReached makes later ETX and data bytes be ignored until the next '$'.
                rs = ReadState.EndReached

                ValidatePacket(myBytes)

            Case Else

                ' Bytes are kept only while rs is InPacket, that is after a '$' and before its
                ' ETX; noise before the first '$' is dropped.
                If rs = ReadState.InPacket And (Not rs = ReadState.EndReached) Then
                    ' At 1024 the frame is full; further data bytes are dropped instead of written
                    ' past the buffer.
                    If iNextBytePos = 1024 Then
                        Exit Sub
                    End If

                    myBytes(iNextBytePos) = bPass
                    iNextBytePos += 1
                End If
        End Select

    End Sub

    Private Sub ValidatePacket(ByVal b() As Byte)
        ' Data bytes are never ETX, since those take the ETX branch, and the rest of the buffer is
        ' zero, so the last ETX is the one just stored; with none found iETX is -1 and bMSG is
        ' empty.
        Dim iETX As Integer = Array.FindLastIndex(b, AddressOf ETXFound)
        Dim bMSG(0 To iETX) As Byte

        ' An index of 1 means a bare '$' followed by ETX, so frames with nothing after '$' raise
        ' no event.
        If iETX > 1 Then
            For i = 0 To iETX
                bMSG(i) = b(i)
            Next

            ' Parsing runs first, so a frame's handler events reach listeners before its raw text
            ' does.
            ParsePacket(bMSG)
            Dim sPacket As String = System.Text.Encoding.ASCII.GetString(bMSG)
            RaiseEvent NewPacket(sPacket)
        End If
    End Sub

    Private Function ETXFound(ByVal b As Byte) As Boolean
        If b = ETX Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Sums bytes 0 through Length - 3, keeps the low 7 bits and lifts values under 32 by 32,
    ''' giving 32 to 127. Example: a sum of 257 gives 1, raised to 33; a sum of 300 gives 44, kept.
    ''' Fewer than three bytes give a sum of 0 and a result of 32.
    ''' </summary>
    Private Function GetChecksum(ByVal b() As Byte) As Byte
        Dim chksumTmp As Integer = 0
        Dim chksum As Byte
        Dim i As Integer
        Dim ib As Integer

        Dim indxstart As Integer = 0
        Dim indxend As Integer = b.Length - 3

        For i = indxstart To indxend
            chksumTmp += b(i)
        Next

        ib = (chksumTmp And 127)

        If (ib < 32) Then
            ib += 32
        End If

        chksum = ib
        Return chksum
    End Function


    ''' <summary>
    ''' Parses the individual commands from within the bytes/string.
    ''' </summary>
    ''' <param name="b">byte-array to be parsed/converted to string</param>
    Private Sub ParsePacket(ByVal b() As Byte)
        Dim sMSGArray() As String

        Dim sString As String = ""

        If Not b Is Nothing AndAlso b.Length > 0 Then
            sString = System.Text.Encoding.ASCII.GetString(b)



            ' The copied bytes include the ETX, which is cut off so the last field ends clean.
            sMSGArray = sString.TrimEnd(ChrW(ETX)).Split("?"c)
            If Not sMSGArray Is Nothing Then
                Dim sCommand As String = ""
                If sMSGArray.Length > 0 Then
                    ' Trim and ToUpper let " $e " match the "$E" case below.
                    sCommand = sMSGArray(0).Trim.ToUpper

                    ' A frame with fewer than four fields is dropped.
                    If Not sCommand Is Nothing AndAlso Not sCommand.Trim = "" AndAlso sMSGArray.Length > 3 Then

                        ' Fields 1 to 3 are held in sReg, sESC and sCheckSum; handlers receive
                        ' only the fields from index 4 on.
                        Dim sCmd As String = sMSGArray(0)
                        Dim sReg As String = sMSGArray(1)
                        Dim sESC As String = sMSGArray(2)
                        Dim sCheckSum As String = sMSGArray(3)

                        ' Exactly four fields leave no payload, so that frame reaches no handler.
                        ' Example: "$E?a?b?c?12?1F?Foo Bar" splits into seven fields and sResponse
                        ' becomes {"12", "1F", "Foo Bar"}.
                        If sMSGArray.Length > 4 Then


                            ' An upper bound of Length - 5 gives Length - 4 slots, matching the
                            ' copy count.
                            Dim sResponse(0 To sMSGArray.Length - 5) As String
                            Array.Copy(sMSGArray, 4, sResponse, 0, sMSGArray.Length - 4)

                            If Not sResponse Is Nothing AndAlso sResponse.Length > 0 Then
                                Select Case sCommand.Trim.ToUpper
                                    Case "$A"
                                        Command_A(sResponse)
                                    Case "$C"
                                        Command_C(sResponse)
                                    Case "$E"
                                        Command_E(sResponse)
                                    Case "$F"
                                        Command_F(sResponse)
                                    Case "$G"
                                        Command_G(sResponse)
                                    Case "$H"
                                        Command_H(sResponse)
                                    Case "$I"
                                        Command_I(sResponse)
                                    Case "$L"
                                        Command_L(sResponse)
                                    ' These four codes share one handler; codes not listed here
                                    ' reach no handler.
                                    Case "$M", "$O", "$Q", "$U"
                                        Command_M(sResponse)
                                    Case "$N"
                                        Command_N(sResponse)
                                    Case "$P"
                                        Command_P(sResponse)
                                    Case "$R"
                                        Command_R(sResponse)
                                    Case "$S"
                                        Command_S(sResponse)
                                    Case "$T"
                                        Command_T(sResponse)
                                    Case "$V"
                                        Command_V(sResponse)
                                    Case "$W"
                                        Command_W(sResponse)
                                    Case "$X"
                                        Command_X(sResponse)
                                    Case "$Y"
                                        Command_Y(sResponse)
                                End Select
                            End If
                        End If
                    End If
                End If
            End If

        End If
    End Sub

    Private Sub Command_A(ByVal sMSG() As String)
    End Sub

    Private Sub Command_C(ByVal sMSG() As String)
    End Sub

    Private Sub Command_D(ByVal sMSG() As String)
    End Sub

    ''' <summary>
    ''' Payload order is vehicle number, hex registration number, full name; {"12", "1F", "Foo Bar"}
    ''' gives vehicle "12", registration "31", "Foo" and "Bar". A missing field throws inside the
    ''' Try and no event is raised; nation, class number and additional text are always sent empty.
    ''' </summary>
    Private Sub Command_E(ByVal sMSG() As String)
        Dim sRegNum As String = ""
        Dim sVehicleNum As String = ""
        Dim sFirstName As String = ""
        Dim sLastName As String = ""
        Dim sNation As String = ""
        Dim sClassNumber As String = ""
        Try


            sVehicleNum = sMSG(0)
            ConvertHexStringToIntNumberString(sMSG(1), sRegNum)

            ConvertFullNameToFirstLast(sMSG(2), sFirstName, sLastName)

            RaiseEvent A_NewDriverInfo(sRegNum, sVehicleNum, sFirstName, sLastName, sNation, sClassNumber, "", "$A")
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Command_F(ByVal sMSG() As String)
    End Sub

    Private Sub Command_G(ByVal sMSG() As String)
    End Sub

    ''' <summary>
    ''' Payload order is flag letter, time of day (hex seconds), race time (hex milliseconds), laps
    ''' to go (hex), time to go (hex milliseconds). Fewer than five fields throw and no heartbeat is
    ''' raised; a field that fails to convert leaves its string empty.
    ''' </summary>
    Private Sub Command_H(ByVal sMSG() As String)
        Dim sLapsToGo As String = ""
        Dim sTimeToGo As String = ""
        Dim sTimeOfDay As String = ""
        Dim sTimeRace As String = ""
        Dim sFlag As String = ""
        Try

            ' Unknown letters leave the flag empty, the same as "U".
            Select Case (sMSG(0).ToUpper)
                Case "G"
                    sFlag = "Green"
                Case "Y"
                    sFlag = "Yellow"
                Case "R"
                    sFlag = "Red"
                Case "W"
                    sFlag = "White"
                Case "K"
                    sFlag = "Checkered"
                Case "U"
                    sFlag = ""
                Case "C"
                    sFlag = "Cold"
            End Select

            Dim sDate As String = ""
            Dim sFull As String = ""
            ConvertHexStringToDateTimeString(sMSG(1), sTimeOfDay, sDate, sFull)
            ConvertHexStringToHrsMinSec(sMSG(2), sTimeRace)
            ConvertHexStringToIntNumberString(sMSG(3), sLapsToGo)
            ConvertHexStringToHrsMinSec(sMSG(4), sTimeToGo)

            RaiseEvent F_TrackHeartbeat(sLapsToGo, sTimeToGo, sTimeOfDay, sTimeRace, sFlag)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Command_I(ByVal sMSG() As String)
    End Sub

    Private Sub Command_L(ByVal sMSG() As String)
    End Sub

    Private Sub Command_M(ByVal sMSG() As String)
    End Sub

    Private Sub Command_N(ByVal sMSG() As String)
    End Sub

    Private Sub Command_O(ByVal sMSG() As String)
    End Sub

    Private Sub Command_P(ByVal sMSG() As String)
    End Sub

    Private Sub Command_Q(ByVal sMSG() As String)
    End Sub

    Private Sub Command_R(ByVal sMSG() As String)
    End Sub

    Private Sub Command_S(ByVal sMSG() As String)
    End Sub

    Private Sub Command_T(ByVal sMSG() As String)
    End Sub

    Private Sub Command_U(ByVal sMSG() As String)
    End Sub

    Private Sub Command_V(ByVal sMSG() As String)
    End Sub

    Private Sub Command_W(ByVal sMSG() As String)
    End Sub

    Private Sub Command_X(ByVal sMSG() As String)
    End Sub

    Private Sub Command_Y(ByVal sMSG() As String)
    End Sub

#Region "Conversion"


    ''' <summary>
    ''' Reads the hex value as seconds from the Unix epoch: "3C" is 60 seconds, giving sTime
    ''' "12:01:00 AM" in a culture with AM/PM designators, while sDate and sFull use the current
    ''' culture's default formats. Blank or unparsable input returns False and leaves all three
    ''' outputs unchanged.
    ''' </summary>
    Private Function ConvertHexStringToDateTimeString(ByVal sHEX As String, ByRef sTime As String, ByRef sDate As String, ByRef sFull As String) As Boolean
        Dim err As Boolean
        Dim ul As UInt64

        If Not sHEX.Trim = "" Then
            err = False
            Try
                ' AllowHexSpecifier takes no "0x" prefix, sign or surrounding whitespace.
                ul = UInt64.Parse(sHEX, Globalization.NumberStyles.AllowHexSpecifier)
            Catch ex As Exception
                err = True
                'Quick & Dirty - ignore errors

            End Try

            If Not err Then
                Dim d As New DateTime(1970, 1, 1)
                ' A value past DateTime's range makes AddSeconds throw outside the Try, so that
                ' exception reaches the caller.
                Dim updated = d.AddSeconds(CType(ul, Double))

                sTime = updated.ToString("hh\:mm\:ss tt")
                sDate = updated.Date.ToString
                sFull = updated.ToString
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Turns a hex field into decimal text, "1F" becoming "31"; blank, unparsable or over-64-bit
    ''' input sets sResult empty and returns False. The blank test trims but Parse does not, so "
    ''' 1F" fails.
    ''' </summary>
    Private Function ConvertHexStringToIntNumberString(ByVal sHEX As String, ByRef sResult As String) As Boolean
        Dim err As Boolean
        Dim ul As UInt64

        If Not sHEX.Trim = "" Then
            err = False
            Try
                ul = UInt64.Parse(sHEX, Globalization.NumberStyles.AllowHexSpecifier)
            Catch ex As Exception
                err = True
                'Quick & Dirty - ignore errors

            End Try

            If Not err Then
                sResult = ul.ToString
                Return True
            Else
                sResult = ""
                Return False
            End If
        Else
            sResult = ""
            Return False
        End If
    End Function

    ''' <summary>
    ''' Treats the hex value as milliseconds: "EA60" is 60000 ms, giving "00:01:00". The hh part
    ''' shows only the hours component, so whole days drop out and 25 hours shows as "01:00:00".
    ''' </summary>
    Private Function ConvertHexStringToHrsMinSec(ByVal sHEX As String, ByRef sResult As String) As Boolean
        Dim err As Boolean
        Dim ts As TimeSpan
        Dim ul As UInt64

        If Not sHEX.Trim = "" Then
            err = False
            Try
                ul = UInt64.Parse(sHEX, Globalization.NumberStyles.AllowHexSpecifier)
            Catch ex As Exception
                err = True
                'Quick & Dirty - ignore errors

            End Try

            If Not err Then

                Try
                    ' FromMilliseconds throws beyond TimeSpan's range, so values that parsed as
                    ' UInt64 can still fail here.
                    ts = TimeSpan.FromMilliseconds(ul)
                Catch ex As Exception
                    err = True
                    'Quick & Dirty - ignore errors

                End Try

                If Not err Then
                    sResult = ts.ToString("hh\:mm\:ss")
                    Return True
                End If

            Else
                sResult = ""
                Return False
            End If
        Else
            sResult = ""
            Return False
        End If
    End Function
#End Region

#Region "Conversion2"
    ''' <summary>
    ''' Splits on single spaces and keeps the first and last pieces, so "Foo Q Bar" gives "Foo" and
    ''' "Bar". Text without a space goes wholly into sLastName and leaves sFirstName unchanged; a
    ''' leading space yields an empty first name, and blank text changes neither.
    ''' </summary>
    Private Function ConvertFullNameToFirstLast(ByVal sFullText As String, ByRef sFirstName As String, ByRef sLastName As String)
        If Not sFullText.Trim = "" Then
            If sFullText.Contains(" ") Then
                Dim splitted() As String = sFullText.Split(" "c)
                If Not splitted Is Nothing Then
                    If splitted.Length > 1 Then
                        sFirstName = splitted(0)
                        sLastName = splitted(splitted.Length - 1)
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            Else
                sLastName = sFullText
                Return False
            End If

        Else
            Return False
        End If
    End Function
#End Region

End Class
