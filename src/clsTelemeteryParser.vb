''' <summary>
''' Turns the "nascar" telemetry byte stream into STX-to-ETX packets, raises each packet for the log
''' and the selected car's values as events. The packet layout is this program's own: after the
''' "$", comma-separated car registration number, speed, RPM, throttle and brake, ended by CR, for
''' example "$1001,182.4,9100,100,0".
''' </summary>
Public Class clsTelemeteryParser

    ''' <summary>
    ''' The buffer indexes run 0 to 1024, as in the Indy parser.
    ''' </summary>
    Private Const iMaxBytes As Integer = 1024
    Private myBytes(iMaxBytes) As Byte

    Private Const STX As Byte = &H24
    Private Const ETX As Byte = 13
    ''' <summary>
    ''' True from an STX until its ETX; bytes outside a packet are dropped.
    ''' </summary>
    Private bInPacket As Boolean = False
    Private iNextBytePos As Integer = 1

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
    Public Event CarThrottle(ByVal value As String)
    Public Event CarBreak(ByVal value As String)
    Public Event LogPacketData(ByVal Packet As String)

    Public Sub PassByte(ByVal bPass As Byte)

        Select Case bPass
            Case STX
                ' An STX in the middle of a packet discards what was collected; only bytes up to
                ' iNextBytePos are read, so the buffer is reused as it is.
                myBytes(0) = bPass
                bInPacket = True
                iNextBytePos = 1
            Case ETX
                If Not bInPacket Then Exit Sub
                bInPacket = False
                myBytes(iNextBytePos) = bPass
                ParsePacket(System.Text.Encoding.ASCII.GetString(myBytes, 0, iNextBytePos + 1))
            Case Else
                ' A full buffer cuts the packet short; ETX still closes it.
                If bInPacket And iNextBytePos < iMaxBytes - 1 Then
                    myBytes(iNextBytePos) = bPass
                    iNextBytePos += 1
                End If
        End Select

    End Sub

    ''' <summary>
    ''' The logged text keeps the leading "$" and the trailing CR, like the RMonitor parser's
    ''' NewPacket, so the log file gets one line per packet.
    ''' </summary>
    Private Sub ParsePacket(ByVal sPacket As String)

        RaiseEvent LogPacketData(sPacket)

        Dim pElmnts As String() = sPacket.Substring(1).Split(","c)
        If pElmnts.Length < 5 Then Exit Sub

        ' Matched like the Indy parser, trimmed and ignoring case; an empty selection matches no car.
        Dim sCar As String = pElmnts(0).Trim
        If sCar = "" Or sCar.ToLower <> _SelectedCar.Trim.ToLower Then Exit Sub

        RaiseEvent CarSpeed(pElmnts(1).Trim)
        RaiseEvent CarRPM(pElmnts(2).Trim)
        RaiseEvent CarThrottle(pElmnts(3).Trim)
        RaiseEvent CarBreak(pElmnts(4).Trim)

    End Sub

End Class
