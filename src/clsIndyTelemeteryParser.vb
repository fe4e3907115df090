''' <summary>
''' Turns a stream of bytes into telemetry updates for one chosen car. PassByte is fed one byte at a
''' time and collects a packet between the STX and ETX bytes in a fixed buffer. Each completed
''' packet goes to ValidatePacket, which checks its header and hands it to ParsePacket. ParsePacket
''' decodes the bytes as ASCII, splits them on tildes and checks the car number against
''' SelectedCarNumber. For a match it reads six values and passes them to Update_RaiseEvents, which
''' raises the Car* events only for values that differ from the last ones sent. All framing state
''' lives in the instance, so bytes must be passed in stream order.
''' </summary>
Public Class clsIndyTelemeteryParser

    Private Const iMaxBytes As Integer = 1024
    ''' <summary>
    ''' VB array bounds are upper bounds, so this holds 1025 bytes (indexes 0 to 1024). Data is
    ''' stored up to index 1022 at most, and the end byte at index 1023 at most.
    ''' </summary>
    Private myBytes(iMaxBytes) As Byte
    Public Event DataReady(ByVal Data_Fields As String())
    Public Event DataEvent(ByVal EventDescription As String)

    Public Enum ReadState
        Created = 0
        StartFound = 1
        InPacket = 2
        EndReached = 3

    End Enum
    Private Const STX As Byte = &H24
    Private Const ETX As Byte = 13
    Private rs As ReadState = ReadState.Created
    ''' <summary>
    ''' -255 means no STX has been seen yet, so an ETX that arrives before any start byte is
    ''' ignored.
    ''' </summary>
    Private iNextBytePos As Integer = -255

    Private _SelectedCar As String = ""
    Public Property SelectedCarNumber() As String
        Get
            Return _SelectedCar
        End Get
        Set(ByVal value As String)
            _SelectedCar = value
        End Set
    End Property

    Public Event CarSpeed(ByVal value As String)
    Public Event CarRPM(ByVal value As String)
    Public Event CarGear(ByVal value As String)
    Public Event CarThrottle(ByVal value As String)
    Public Event CarBreak(ByVal value As String)
    Public Event CarSteering(ByVal value As String)
    Public Event LogPacketData(ByVal Packet As String)


    ''' <summary>
    ''' An STX byte anywhere, even in the middle of a packet, throws away the partial buffer and
    ''' starts a new packet. Data bytes outside a packet are dropped.
    ''' </summary>
    Public Sub PassByte(ByVal bPass As Byte)

        Select Case bPass
            Case STX
                rs = ReadState.StartFound
                ' ReDim without Preserve zeroes the buffer, so no bytes from an earlier packet
                ' remain for ValidatePacket's search.
                ReDim myBytes(iMaxBytes)
                myBytes(0) = bPass
                rs = ReadState.InPacket
                iNextBytePos = 1
            Case ETX
                ' A second ETX after the packet's own waits for the next STX.
                If iNextBytePos = -255 Or rs = ReadState.EndReached Then
                    Exit Sub
                End If
                myBytes(iNextBytePos) = bPass
                rs = ReadState.EndReached
                ValidatePacket(myBytes)
            Case Else
                If rs = ReadState.InPacket And rs <> ReadState.EndReached Then
                    ' Once index 1023 is reached, later data bytes are dropped but the packet
                    ' stays open. An over-long packet is therefore cut short but still validated
                    ' when its ETX arrives.
                    If iNextBytePos = iMaxBytes - 1 Then

                    Else
                        myBytes(iNextBytePos) = bPass
                        iNextBytePos += 1
                    End If
                End If
        End Select

    End Sub
    ''' <summary>
    ''' Copies the packet up to its ETX into an array of exactly that size. The packet goes to
    ''' ParsePacket only when the ETX is at index 2 or later and the packet begins with STX followed
    ''' by &amp;H50. Any other packet is discarded with no event.
    ''' </summary>
    Private Sub ValidatePacket(ByVal b As Byte())

        ' Returns -1 when no ETX is present. bPacket is then empty and the length check rejects it.
        Dim iLen As Integer = Array.FindLastIndex(b, AddressOf ETXFound)
        Dim bPacket(iLen) As Byte

        If iLen > 1 Then
            For i = 0 To iLen
                bPacket(i) = b(i)
            Next
            If bPacket IsNot Nothing Then

                If bPacket.Length > 2 Then
                    If bPacket(0) = STX And bPacket(1) = &H50 Then

                        ParsePacket(bPacket)

                    End If
                End If
            End If
        End If

    End Sub
    Private Function ETXFound(ByVal b As Byte) As Boolean

        If b = ETX Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' The decoder turns every non-ASCII byte into "~", so such bytes become extra separators after
    ''' the split. Example: with 14 fields, the car is at index 1 and the six values at 8 to 13.
    ''' With 15 fields, every index moves up by one. With 16 or more fields, the 14-field positions
    ''' are used.
    ''' </summary>
    Private Sub ParsePacket(ByVal b As Byte())


        Dim eObject As System.Text.Encoding
        Dim bConversionError As Boolean = False
        Dim sPacket As String = ""


        eObject = System.Text.Encoding.GetEncoding("us-ascii", New Text.EncoderReplacementFallback("~"), _
                New Text.DecoderReplacementFallback("~"))

        Try
            sPacket = eObject.GetString(b)
        Catch ex As Exception
            bConversionError = True
        End Try

        If bConversionError Then Exit Sub

        Dim pElmnts As String() = sPacket.Split("~")
        If pElmnts.Length < 14 Then
            Exit Sub
        End If


        Dim iAlt As Integer = 0  ' Alternative non-standard packet workaround.
        If pElmnts.Length = 15 Then
            iAlt = 1 ' Non-standard packet conaints an extra item because of a double ~~ prior to car drive #. This effects the locations of the following items.
        End If
        Dim sCar As String = ""
        Try
            sCar = pElmnts(1 + iAlt)
        Catch ex As Exception

            'This shouldn't happen unless the packet sent from the server is completely wrong.
            sCar = ""
        End Try
        sCar = sCar.Trim


        If sCar = "" Then Exit Sub


        If IsThisCarSelected(sCar) Then

            '8, 9, 10, 11, 12, 13
            Dim sSpeed As String = ""
            Dim sRPM As String = ""
            Dim sGear As String = ""
            Dim sThrottle As String = ""
            Dim sBreak As String = ""
            Dim sSteering As String = ""

            ReadOtherDataPoints(pElmnts, sSpeed, sRPM, sGear, sThrottle, sBreak, sSteering)


            Update_RaiseEvents(sCar, sSpeed, sGear, sRPM, sThrottle, sBreak, sSteering)
        End If

    End Sub

    ''' <summary>
    ''' The comparison ignores case and surrounding spaces. While SelectedCarNumber is empty, no
    ''' packet matches, because empty car numbers were already dropped.
    ''' </summary>
    Private Function IsThisCarSelected(ByVal sPassedCarNum As String) As Boolean
        If _SelectedCar.Trim.ToLower = sPassedCarNum.Trim.ToLower Then
            Return True
        Else
            Return False
        End If
    End Function
    Private Sub ReadOtherDataPoints(ByVal sElms As String(), ByRef sSpeed As String, ByRef sRPM As String, ByRef sGear As String, ByRef sThrottle As String, ByRef sBreak As String, ByRef sSteering As String)

        If sElms.Length < 14 Then Exit Sub
        Dim iOffset As Integer = 0
        If sElms.Length = 15 Then iOffset = 1
        sSpeed = sElms(8 + iOffset).Trim
        sRPM = sElms(9 + iOffset).Trim
        sGear = sElms(10 + iOffset).Trim
        sThrottle = sElms(11 + iOffset).Trim
        If IsNumeric(sThrottle) Then
            sThrottle = NormalizePercentage(sThrottle)
        End If
        sBreak = sElms(12 + iOffset).Trim
        If IsNumeric(sBreak) Then
            sBreak = NormalizePercentage(sBreak)
        End If
        ' With 14 or 15 fields, steering is the last field and still ends with the ETX byte. Trim
        ' removes it as white space.
        sSteering = sElms(13 + iOffset).Trim

    End Sub
    ''' <summary>
    ''' Clamps a number to the range 0 to 100 and returns the Decimal's string: "150" gives "100"
    ''' and "-3" gives "0". Text that CDec cannot parse is returned unchanged.
    ''' </summary>
    Private Function NormalizePercentage(ByVal sSRC As String) As String

        Dim dv As Decimal = -255.5D
        Try
            dv = CDec(sSRC)
        Catch ex As Exception
            dv = -255.5D
            Return sSRC

        End Try

        If Convert.ToDouble(dv) = -255.5 Then

            Return sSRC
        End If
        If dv < 0 Then dv = Decimal.Zero
        If dv > 100 Then dv = 100
        Return dv.ToString

    End Function

    Public Class DriverTelem
        Public sCar As String = ""
        Public sSpeed As String = ""
        Public sRPM As String = ""
        Public sThrottle As String = ""
        Public sBreak As String = ""
        Public sSteering As String = ""
        Public sGear As String = ""
    End Class
    ''' <summary>
    ''' Holds the values last sent to listeners; a switch to another car starts it anew.
    ''' </summary>
    Private LastTelemUpdateValues As New DriverTelem()

    ''' <summary>
    ''' The arguments are trimmed and lower-cased in place, so the snapshot and every raised value
    ''' are in that form. The snapshot's car starts empty and a matching car is never empty, so the
    ''' first matching packet always raises all six events.
    ''' </summary>
    Private Sub Update_RaiseEvents(ByRef sCarNum As String, ByRef sSpeed As String, ByRef sGear As String, ByRef sRPM As String, ByRef sThrottle As String, ByRef sBreak As String, ByRef sSteering As String)

        sCarNum = sCarNum.Trim.ToLower
        sSpeed = sSpeed.Trim.ToLower
        sRPM = sRPM.Trim.ToLower
        sGear = sGear.Trim.ToLower
        sThrottle = sThrottle.Trim.ToLower
        sBreak = sBreak.Trim.ToLower
        sSteering = sSteering.Trim.ToLower


        ' update if updated. Browsers designed to allow for only one of these events on a timer.
        If LastTelemUpdateValues.sCar <> _SelectedCar.Trim.ToLower Then
            RaiseEvent CarSpeed(sSpeed)
            RaiseEvent CarRPM(sRPM)
            RaiseEvent CarGear(sGear)
            RaiseEvent CarThrottle(sThrottle)
            RaiseEvent CarBreak(sBreak)
            RaiseEvent CarSteering(sSteering)
            LastTelemUpdateValues = New DriverTelem With {.sCar = _SelectedCar.Trim.ToLower, .sSpeed = sSpeed, .sRPM = sRPM, .sGear = sGear, .sThrottle = sThrottle, .sBreak = sBreak, .sSteering = sSteering}

        Else

            ' Each value is re-sent only when it differs from the last one sent.
            If LastTelemUpdateValues.sBreak <> sBreak Then
                RaiseEvent CarBreak(sBreak)
                LastTelemUpdateValues.sBreak = sBreak
            End If

            If LastTelemUpdateValues.sSpeed <> sSpeed Then
                RaiseEvent CarSpeed(sSpeed)
                LastTelemUpdateValues.sSpeed = sSpeed
            End If

            If LastTelemUpdateValues.sRPM <> sRPM Then
                RaiseEvent CarRPM(sRPM)
                LastTelemUpdateValues.sRPM = sRPM
            End If

            If LastTelemUpdateValues.sGear <> sGear Then
                RaiseEvent CarGear(sGear)
                LastTelemUpdateValues.sGear = sGear
            End If

            If LastTelemUpdateValues.sThrottle <> sThrottle Then
                RaiseEvent CarThrottle(sThrottle)
                LastTelemUpdateValues.sThrottle = sThrottle
            End If

            If LastTelemUpdateValues.sSteering <> sSteering Then
                RaiseEvent CarSteering(sSteering)
                LastTelemUpdateValues.sSteering = sSteering
            End If

        End If

    End Sub
End Class
