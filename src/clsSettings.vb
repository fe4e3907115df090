''' <summary>
''' Holds the program's settings as one serializable object: address and port strings for telemetry
''' and Viz output, driver-points feed options, license and call-home values, and a long run of
''' Boolean switches. Each public property reads and writes exactly one private field. The address,
''' port-string and protocol properties trim their text, and no property does any other checking.
''' Field initializers set the values a new instance starts with, and the Serializable mark puts
''' every private field into a serialized copy, the password included. Clone builds a fresh instance
''' and copies every property across one at a time, so it and the property list must be kept in
''' step.
''' </summary>
<Serializable()> Public Class clsSettings
    Implements ICloneable

    ''' <summary>
    ''' Starts as an empty string rather than Nothing, so SoftwareTempLicense returns a usable
    ''' string on a fresh instance; no trimming is ever applied to it.
    ''' </summary>
    Dim _SoftwareTmpLicense As String = ""
    ''' <summary>
    ''' Has no initializer, so a new instance holds DateTime.MinValue until LastCallHomeDate is
    ''' assigned.
    ''' </summary>
    Dim _LastCallHomeDate As DateTime
    ''' <summary>
    ''' CDbl turns the hex literal into the Double 255, so a fresh instance starts at 255 rather
    ''' than 0; nothing here limits what DayOfLastEXE may later be set to.
    ''' </summary>
    Dim _DayOfLastEXE As Double = CDbl(&HFF)
    ''' <summary>
    ''' Like the other string fields, this starts as an empty string, not Nothing, so its getter
    ''' never meets a null on a fresh instance.
    ''' </summary>
    Dim _SysName As String = ""
    Dim _TT As String = ""
    ''' <summary>
    ''' Backs RMonitorIPAddress; this field and the next three hold an address and a port as
    ''' strings, so the port is never parsed or range-checked here and any text, an empty string
    ''' included, is accepted.
    ''' </summary>
    Dim _RMIP As String = ""
    Dim _RMIPP As String = ""
    Dim _TIP As String = ""
    Dim _TIPP As String = ""
    ''' <summary>
    ''' Default text for Viz_Protocol; the setter trims it, so " TCP " is stored as "TCP", but
    ''' letter case is kept as given.
    ''' </summary>
    Dim _VP As String = "TCP"
    ''' <summary>
    ''' Default for RemoveTheseValues; unlike the address fields it is stored and returned
    ''' untouched, so any leading or trailing spaces in it survive.
    ''' </summary>
    Dim _STV As String = "(i)|*|#"
    ''' <summary>
    ''' The primary Viz address defaults to the loopback address, while the backup address starts
    ''' empty.
    ''' </summary>
    Dim _VIZTCP_P As String = "127.0.0.1"
    Dim _VIZTCP_B As String = ""
    ''' <summary>
    ''' The primary and backup Viz ports both default to 2222; no check keeps them apart or within
    ''' the 0 to 65535 port range.
    ''' </summary>
    Dim _VIZ_PP As Integer = 2222
    Dim _VIZ_BP As Integer = 2222
    ''' <summary>
    ''' Backs Viz_UpdateSpeed; this class fixes no unit for it and stores any Integer, zero or
    ''' negative included.
    ''' </summary>
    Dim _VIZ_UDP As Integer = 30
    Dim _SP As Boolean = False
    ''' <summary>
    ''' Default for DriverPoints_URL; it is stored and returned as given, without trimming.
    ''' </summary>
    Dim _DP_URL As String = "https://feed.nascar.com/api/DriverPoints"
    Dim _DP_Un As String = "YOUR_DRIVERPOINTS_USERNAME"
    ''' <summary>
    ''' The password starts empty and, having no NonSerialized mark, is written out with the rest of
    ''' the object whenever the object is serialized.
    ''' </summary>
    Dim _DP_PWD As String = ""
    ''' <summary>
    ''' DriverPoints_MaxNumberOfPointsLeaders defaults to 15 and
    ''' DriverPoints_Playoff_Cutoff_Position to 8; neither is checked against the other or against
    ''' zero.
    ''' </summary>
    Dim _DP_MX As Integer = 15
    Dim _DP_COP As Integer = 8
    ''' <summary>
    ''' Of the DriverPoints_VBL_ switches, seven start True: this one and the run from _DP_V_DN4gfx
    ''' through _DP_V_IR. All the others start False.
    ''' </summary>
    Dim _DP_V_POS As Boolean = True
    Dim _DP_V_PTS As Boolean = False
    Dim _DP_V_DTC As Boolean = False
    Dim _DP_V_BPTS As Boolean = False
    Dim _DP_V_DNXT As Boolean = False
    Dim _DP_V_DLDRPO As Boolean = False
    Dim _DP_V_Pls As Boolean = False
    Dim _DP_V_Wins As Boolean = False
    Dim _DP_V_S1W As Boolean = False
    Dim _DP_V_S1p As Boolean = False
    Dim _DP_V_S2p As Boolean = False
    Dim _DP_V_S3p As Boolean = False
    Dim _DP_V_S2W As Boolean = False
    Dim _DP_V_S3W As Boolean = False
    Dim _DP_V_T5 As Boolean = False
    Dim _DP_V_T10 As Boolean = False
    Dim _DP_V_DID As Boolean = False
    Dim _DP_V_D1stN As Boolean = False
    Dim _DP_V_DLN As Boolean = False
    Dim _DP_V_DN4gfx As Boolean = True
    Dim _DP_V_PETR As Boolean = True
    Dim _DP_V_CN As Boolean = True
    Dim _DP_V_IIC As Boolean = True
    Dim _DP_V_IPE As Boolean = True
    Dim _DP_V_IR As Boolean = True
    ''' <summary>
    ''' From here to the end of the field list every switch starts False, so on a new instance all
    ''' of them are off until something sets them.
    ''' </summary>
    Dim _rid As Boolean = False
    Dim _rdsc As Boolean = False
    Dim _rcid As Boolean = False
    Dim _rcd As Boolean = False
    Dim _tl As Boolean = False
    Dim _tN As Boolean = False
    Dim _L2G As Boolean = False
    Dim _T2G As Boolean = False
    Dim _TOD As Boolean = False
    Dim _RT As Boolean = False
    Dim _FG As Boolean = False
    Dim _DNN As Boolean = False
    Dim _DFN As Boolean = False
    Dim _DLN As Boolean = False
    Dim _DIN As Boolean = False
    Dim _DN As Boolean = False
    Dim _DA As Boolean = False
    Dim _VN As Boolean = False
    Dim _RN As Boolean = False
    Dim _CN As Boolean = False
    Dim _PBL As Boolean = False
    Dim _PBLT As Boolean = False
    Dim _CPP As Boolean = False
    Dim _RNL As Boolean = False
    Dim _RTT As Boolean = False
    Dim _CRP As Boolean = False
    Dim _LLT As Boolean = False
    Dim _LLMPH As Boolean = False
    ''' <summary>
    ''' Backs TimeBehindLeader.
    ''' </summary>
    Dim _TBH As Boolean = False
    Dim _DD As Boolean = False
    ''' <summary>
    ''' _TCS through _TCST back CarSpeed, CarRPM, CarGear, CarThrottle, CarBreak and CarSteering, in
    ''' that order.
    ''' </summary>
    Dim _TCS As Boolean = False
    Dim _TCR As Boolean = False
    Dim _TCG As Boolean = False
    Dim _TCT As Boolean = False
    Dim _TCB As Boolean = False
    Dim _TCST As Boolean = False
    ''' <summary>
    ''' Backs Practice_BestLapMPH, declared apart from the other practice switches at _PBL and
    ''' _PBLT.
    ''' </summary>
    Dim _PBLMPH As Boolean = False

    ''' <summary>
    ''' A plain pass-through: the value is stored and returned as given, so Nothing can be stored
    ''' and later returned.
    ''' </summary>
    Public Property SoftwareTempLicense() As String
        Get
            Return _SoftwareTmpLicense
        End Get
        Set(value As String)
            _SoftwareTmpLicense = value
        End Set
    End Property

    ''' <summary>
    ''' Holds whatever DateTime is assigned, its Kind included; no conversion to local or universal
    ''' time happens here.
    ''' </summary>
    Public Property LastCallHomeDate() As DateTime
        Get
            Return _LastCallHomeDate
        End Get
        Set(value As DateTime)
            _LastCallHomeDate = value
        End Set
    End Property

    ''' <summary>
    ''' As a Double this can hold fractional values; the getter returns exactly what was stored,
    ''' starting from 255.
    ''' </summary>
    Public Property DayOfLastEXE() As Double
        Get
            Return _DayOfLastEXE
        End Get
        Set(value As Double)
            _DayOfLastEXE = value
        End Set
    End Property

    ''' <summary>
    ''' SystemName and TelemetryType are stored as given, without the trimming that the address
    ''' properties below apply.
    ''' </summary>
    Public Property SystemName() As String
        Get
            Return _SysName
        End Get
        Set(value As String)
            _SysName = value
        End Set
    End Property

    Public Property TelemetryType() As String
        Get
            Return _TT
        End Get
        Set(value As String)
            _TT = value
        End Set
    End Property

    ''' <summary>
    ''' Trimming on both sides keeps surrounding spaces out of the stored and the returned value, so
    ''' "  host " is stored as "host". Assigning Nothing throws, because Trim is called on the
    ''' incoming value.
    ''' </summary>
    Public Property RMonitorIPAddress() As String
        Get
            Return _RMIP.Trim
        End Get
        Set(value As String)
            _RMIP = value.Trim
        End Set
    End Property

    ''' <summary>
    ''' The port is kept as text: " 5000 " is stored as "5000", but "abc" is accepted too, so code
    ''' that needs a number has to parse it.
    ''' </summary>
    Public Property RMonitorIPPort() As String
        Get
            Return _RMIPP.Trim
        End Get
        Set(value As String)
            _RMIPP = value.Trim
        End Set
    End Property

    ''' <summary>
    ''' Follows the same trimming rule as RMonitorIPAddress: an empty string stays empty and Nothing
    ''' throws in the setter.
    ''' </summary>
    Public Property TelemetryIPAddress() As String
        Get
            Return _TIP.Trim
        End Get
        Set(value As String)
            _TIP = value.Trim
        End Set
    End Property

    ''' <summary>
    ''' Trimmed on the way in and on the way out, like the other port string, with no numeric check.
    ''' </summary>
    Public Property TelemetryIPPort() As String
        Get
            Return _TIPP.Trim
        End Get
        Set(value As String)
            _TIPP = value.Trim
        End Set
    End Property

    ''' <summary>
    ''' Trimmed in both directions, so the value read back has no surrounding spaces; the default is
    ''' "TCP".
    ''' </summary>
    Public Property Viz_Protocol() As String
        Get
            Return _VP.Trim
        End Get
        Set(value As String)
            _VP = value.Trim
        End Set
    End Property

    ''' <summary>
    ''' Stored and returned exactly as given, surrounding spaces included; the setter does not
    ''' split, check or trim the contents.
    ''' </summary>
    Public Property RemoveTheseValues() As String
        Get
            Return _STV
        End Get
        Set(value As String)
            _STV = value
        End Set
    End Property

    ''' <summary>
    ''' Trimmed like the other address strings; with the default value it returns the loopback
    ''' address.
    ''' </summary>
    Public Property Viz_Primary_IPAddress() As String
        Get
            Return _VIZTCP_P.Trim
        End Get
        Set(value As String)
            _VIZTCP_P = value.Trim
        End Set
    End Property

    ''' <summary>
    ''' Starts empty, and because of the trim it also reads empty after a value of only spaces is
    ''' assigned.
    ''' </summary>
    Public Property Viz_Backup_IPAddress() As String
        Get
            Return _VIZTCP_B.Trim
        End Get
        Set(value As String)
            _VIZTCP_B = value.Trim
        End Set
    End Property

    ''' <summary>
    ''' Stored as an Integer without range checks; by default it equals Viz_Backup_Port.
    ''' </summary>
    Public Property Viz_Primary_Port() As Integer
        Get
            Return _VIZ_PP
        End Get
        Set(value As Integer)
            _VIZ_PP = value
        End Set
    End Property

    Public Property Viz_Backup_Port() As Integer
        Get
            Return _VIZ_BP
        End Get
        Set(value As Integer)
            _VIZ_BP = value
        End Set
    End Property

    ''' <summary>
    ''' Any Integer is kept as given, so zero and negative values reach whatever code reads this.
    ''' </summary>
    Public Property Viz_UpdateSpeed() As Integer
        Get
            Return _VIZ_UDP
        End Get
        Set(value As Integer)
            _VIZ_UDP = value
        End Set
    End Property

    Public Property SupportsDriverPoints() As Boolean
        Get
            Return _SP
        End Get
        Set(value As Boolean)
            _SP = value
        End Set
    End Property

    ''' <summary>
    ''' Not trimmed, so a URL assigned with trailing spaces keeps them.
    ''' </summary>
    Public Property DriverPoints_URL() As String
        Get
            Return _DP_URL
        End Get
        Set(value As String)
            _DP_URL = value
        End Set
    End Property

    Public Property DriverPoints_Username() As String
        Get
            Return _DP_Un
        End Get
        Set(value As String)
            _DP_Un = value
        End Set
    End Property

    ''' <summary>
    ''' Kept as plain text in memory and in any serialized copy of this object, and Clone copies it
    ''' to the new instance as well.
    ''' </summary>
    Public Property DriverPoints_Password() As String
        Get
            Return _DP_PWD
        End Get
        Set(value As String)
            _DP_PWD = value
        End Set
    End Property

    ''' <summary>
    ''' No check ties this to DriverPoints_Playoff_Cutoff_Position: with the defaults of 15 and 8
    ''' the cutoff falls within the leaders, but any pair of values is accepted.
    ''' </summary>
    Public Property DriverPoints_MaxNumberOfPointsLeaders() As Integer
        Get
            Return _DP_MX
        End Get
        Set(value As Integer)
            _DP_MX = value
        End Set
    End Property

    Public Property DriverPoints_Playoff_Cutoff_Position() As Integer
        Get
            Return _DP_COP
        End Get
        Set(value As Integer)
            _DP_COP = value
        End Set
    End Property

    ''' <summary>
    ''' Each DriverPoints_VBL_ property is a plain Boolean pass-through to the single field of
    ''' matching initials declared above.
    ''' </summary>
    Public Property DriverPoints_VBL_PointsPosition() As Boolean
        Get
            Return _DP_V_POS
        End Get
        Set(value As Boolean)
            _DP_V_POS = value
        End Set
    End Property

    Public Property DriverPoints_VBL_Points() As Boolean
        Get
            Return _DP_V_PTS
        End Get
        Set(value As Boolean)
            _DP_V_PTS = value
        End Set
    End Property

    Public Property DriverPoints_VBL_Delta_To_Cutoff() As Boolean
        Get
            Return _DP_V_DTC
        End Get
        Set(value As Boolean)
            _DP_V_DTC = value
        End Set
    End Property

    Public Property DriverPoints_VBL_BonusPoints() As Boolean
        Get
            Return _DP_V_BPTS
        End Get
        Set(value As Boolean)
            _DP_V_BPTS = value
        End Set
    End Property

    Public Property DriverPoints_VBL_DeltaNext() As Boolean
        Get
            Return _DP_V_DNXT
        End Get
        Set(value As Boolean)
            _DP_V_DNXT = value
        End Set
    End Property

    Public Property DriverPoints_VBL_DeltaLeaderPlayoff() As Boolean
        Get
            Return _DP_V_DLDRPO
        End Get
        Set(value As Boolean)
            _DP_V_DLDRPO = value
        End Set
    End Property

    Public Property DriverPoints_VBL_Poles() As Boolean
        Get
            Return _DP_V_Pls
        End Get
        Set(value As Boolean)
            _DP_V_Pls = value
        End Set
    End Property

    Public Property DriverPoints_VBL_Wins() As Boolean
        Get
            Return _DP_V_Wins
        End Get
        Set(value As Boolean)
            _DP_V_Wins = value
        End Set
    End Property

    Public Property DriverPoints_VBL_Stage1Wins() As Boolean
        Get
            Return _DP_V_S1W
        End Get
        Set(value As Boolean)
            _DP_V_S1W = value
        End Set
    End Property

    Public Property DriverPoints_VBL_Stage1Points() As Boolean
        Get
            Return _DP_V_S1p
        End Get
        Set(value As Boolean)
            _DP_V_S1p = value
        End Set
    End Property

    Public Property DriverPoints_VBL_Stage2Points() As Boolean
        Get
            Return _DP_V_S2p
        End Get
        Set(value As Boolean)
            _DP_V_S2p = value
        End Set
    End Property

    Public Property DriverPoints_VBL_Stage3Points() As Boolean
        Get
            Return _DP_V_S3p
        End Get
        Set(value As Boolean)
            _DP_V_S3p = value
        End Set
    End Property

    Public Property DriverPoints_VBL_Stage2Wins() As Boolean
        Get
            Return _DP_V_S2W
        End Get
        Set(value As Boolean)
            _DP_V_S2W = value
        End Set
    End Property

    Public Property DriverPoints_VBL_Stage3Wins() As Boolean
        Get
            Return _DP_V_S3W
        End Get
        Set(value As Boolean)
            _DP_V_S3W = value
        End Set
    End Property

    Public Property DriverPoints_VBL_Top5s() As Boolean
        Get
            Return _DP_V_T5
        End Get
        Set(value As Boolean)
            _DP_V_T5 = value
        End Set
    End Property

    Public Property DriverPoints_VBL_Top10s() As Boolean
        Get
            Return _DP_V_T10
        End Get
        Set(value As Boolean)
            _DP_V_T10 = value
        End Set
    End Property

    Public Property DriverPoints_VBL_DriverID() As Boolean
        Get
            Return _DP_V_DID
        End Get
        Set(value As Boolean)
            _DP_V_DID = value
        End Set
    End Property

    Public Property DriverPoints_VBL_FirstName() As Boolean
        Get
            Return _DP_V_D1stN
        End Get
        Set(value As Boolean)
            _DP_V_D1stN = value
        End Set
    End Property

    Public Property DriverPoints_VBL_LastName() As Boolean
        Get
            Return _DP_V_DLN
        End Get
        Set(value As Boolean)
            _DP_V_DLN = value
        End Set
    End Property

    ''' <summary>
    ''' One of the DriverPoints_VBL_ switches that start True.
    ''' </summary>
    Public Property DriverPoints_VBL_NameForGFX() As Boolean
        Get
            Return _DP_V_DN4gfx
        End Get
        Set(value As Boolean)
            _DP_V_DN4gfx = value
        End Set
    End Property

    Public Property DriverPoints_VBL_PointsEarnedThisRace() As Boolean
        Get
            Return _DP_V_PETR
        End Get
        Set(value As Boolean)
            _DP_V_PETR = value
        End Set
    End Property

    Public Property DriverPoints_VBL_CarNumber() As Boolean
        Get
            Return _DP_V_CN
        End Get
        Set(value As Boolean)
            _DP_V_CN = value
        End Set
    End Property

    Public Property DriverPoints_VBL_IsInChase() As Boolean
        Get
            Return _DP_V_IIC
        End Get
        Set(value As Boolean)
            _DP_V_IIC = value
        End Set
    End Property

    Public Property DriverPoints_VBL_IsPointsEligible() As Boolean
        Get
            Return _DP_V_IPE
        End Get
        Set(value As Boolean)
            _DP_V_IPE = value
        End Set
    End Property

    Public Property DriverPoints_VBL_IsRookie() As Boolean
        Get
            Return _DP_V_IR
        End Get
        Set(value As Boolean)
            _DP_V_IR = value
        End Set
    End Property

    ''' <summary>
    ''' The run, track, timing, driver and vehicle switches from here on are plain Boolean
    ''' pass-throughs that all start False.
    ''' </summary>
    Public Property RunID() As Boolean
        Get
            Return _rid
        End Get
        Set(value As Boolean)
            _rid = value
        End Set
    End Property

    Public Property RunDesc() As Boolean
        Get
            Return _rdsc
        End Get
        Set(value As Boolean)
            _rdsc = value
        End Set
    End Property

    Public Property RunClassID() As Boolean
        Get
            Return _rcid
        End Get
        Set(value As Boolean)
            _rcid = value
        End Set
    End Property

    Public Property RunClassDesc() As Boolean
        Get
            Return _rcd
        End Get
        Set(value As Boolean)
            _rcd = value
        End Set
    End Property

    Public Property TrackLength() As Boolean
        Get
            Return _tl
        End Get
        Set(value As Boolean)
            _tl = value
        End Set
    End Property

    Public Property TrackName() As Boolean
        Get
            Return _tN
        End Get
        Set(value As Boolean)
            _tN = value
        End Set
    End Property

    Public Property LapsToGo() As Boolean
        Get
            Return _L2G
        End Get
        Set(value As Boolean)
            _L2G = value
        End Set
    End Property

    Public Property TimeToGo() As Boolean
        Get
            Return _T2G
        End Get
        Set(value As Boolean)
            _T2G = value
        End Set
    End Property

    Public Property TimeOfDay() As Boolean
        Get
            Return _TOD
        End Get
        Set(value As Boolean)
            _TOD = value
        End Set
    End Property

    Public Property RaceTime() As Boolean
        Get
            Return _RT
        End Get
        Set(value As Boolean)
            _RT = value
        End Set
    End Property

    Public Property Flag() As Boolean
        Get
            Return _FG
        End Get
        Set(value As Boolean)
            _FG = value
        End Set
    End Property

    Public Property DriverNickName() As Boolean
        Get
            Return _DNN
        End Get
        Set(value As Boolean)
            _DNN = value
        End Set
    End Property

    Public Property DriverFirstName() As Boolean
        Get
            Return _DFN
        End Get
        Set(value As Boolean)
            _DFN = value
        End Set
    End Property

    Public Property DriverLastName() As Boolean
        Get
            Return _DLN
        End Get
        Set(value As Boolean)
            _DLN = value
        End Set
    End Property

    Public Property DriverImageName() As Boolean
        Get
            Return _DIN
        End Get
        Set(value As Boolean)
            _DIN = value
        End Set
    End Property

    Public Property DriverNationality() As Boolean
        Get
            Return _DN
        End Get
        Set(value As Boolean)
            _DN = value
        End Set
    End Property

    Public Property DriverAdditional() As Boolean
        Get
            Return _DA
        End Get
        Set(value As Boolean)
            _DA = value
        End Set
    End Property

    Public Property VehicleNumber() As Boolean
        Get
            Return _VN
        End Get
        Set(value As Boolean)
            _VN = value
        End Set
    End Property

    Public Property VehicleRegistrationNumber() As Boolean
        Get
            Return _RN
        End Get
        Set(value As Boolean)
            _RN = value
        End Set
    End Property

    Public Property ClassNumber() As Boolean
        Get
            Return _CN
        End Get
        Set(value As Boolean)
            _CN = value
        End Set
    End Property

    Public Property Practice_BestLap() As Boolean
        Get
            Return _PBL
        End Get
        Set(value As Boolean)
            _PBL = value
        End Set
    End Property

    Public Property Practice_BestLapTime() As Boolean
        Get
            Return _PBLT
        End Get
        Set(value As Boolean)
            _PBLT = value
        End Set
    End Property

    ''' <summary>
    ''' Despite the i prefix this is a Boolean, like its neighbours, and it is backed by _CPP.
    ''' </summary>
    Public Property iCurrentPracticePosition() As Boolean
        Get
            Return _CPP
        End Get
        Set(value As Boolean)
            _CPP = value
        End Set
    End Property

    Public Property Race_NumberOfLaps() As Boolean
        Get
            Return _RNL
        End Get
        Set(value As Boolean)
            _RNL = value
        End Set
    End Property

    Public Property Race_TotalTime() As Boolean
        Get
            Return _RTT
        End Get
        Set(value As Boolean)
            _RTT = value
        End Set
    End Property

    ''' <summary>
    ''' Also a Boolean despite the prefix, backed by _CRP.
    ''' </summary>
    Public Property iCurrentRacePosition() As Boolean
        Get
            Return _CRP
        End Get
        Set(value As Boolean)
            _CRP = value
        End Set
    End Property

    Public Property Pass_LastLapTime() As Boolean
        Get
            Return _LLT
        End Get
        Set(value As Boolean)
            _LLT = value
        End Set
    End Property

    Public Property Pass_LastLapMPH() As Boolean
        Get
            Return _LLMPH
        End Get
        Set(value As Boolean)
            _LLMPH = value
        End Set
    End Property

    Public Property TimeBehindLeader() As Boolean
        Get
            Return _TBH
        End Get
        Set(value As Boolean)
            _TBH = value
        End Set
    End Property

    Public Property DeltaDriver() As Boolean
        Get
            Return _DD
        End Get
        Set(value As Boolean)
            _DD = value
        End Set
    End Property

    ''' <summary>
    ''' The car switches read and write the _TC fields declared above; each is a plain pass-through.
    ''' </summary>
    Public Property CarSpeed() As Boolean
        Get
            Return _TCS
        End Get
        Set(value As Boolean)
            _TCS = value
        End Set
    End Property

    Public Property CarRPM() As Boolean
        Get
            Return _TCR
        End Get
        Set(value As Boolean)
            _TCR = value
        End Set
    End Property

    Public Property CarGear() As Boolean
        Get
            Return _TCG
        End Get
        Set(value As Boolean)
            _TCG = value
        End Set
    End Property

    Public Property CarThrottle() As Boolean
        Get
            Return _TCT
        End Get
        Set(value As Boolean)
            _TCT = value
        End Set
    End Property

    Public Property CarBreak() As Boolean
        Get
            Return _TCB
        End Get
        Set(value As Boolean)
            _TCB = value
        End Set
    End Property

    Public Property CarSteering() As Boolean
        Get
            Return _TCST
        End Get
        Set(value As Boolean)
            _TCST = value
        End Set
    End Property

    Public Property Practice_BestLapMPH() As Boolean
        Get
            Return _PBLMPH
        End Get
        Set(value As Boolean)
            _PBLMPH = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the new instance typed as Object, so callers cast it back to clsSettings; every
    ''' property is copied through its setter, one by one.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        'clone this class into a new class and return it
        Dim clsN As New RaceDataViewer.clsSettings
        ' Every property is assigned here; a property left out of this list would keep its default
        ' in the copy rather than take this object's value.
        With clsN
            ' The string is shared rather than duplicated, which has no effect on either object
            ' because strings cannot be changed in place.
            .RemoveTheseValues = Me.RemoveTheseValues
            .DriverPoints_VBL_IsRookie = Me.DriverPoints_VBL_IsRookie
            .DriverPoints_VBL_IsPointsEligible = Me.DriverPoints_VBL_IsPointsEligible
            .DriverPoints_VBL_IsInChase = Me.DriverPoints_VBL_IsInChase
            .DriverPoints_VBL_CarNumber = Me.DriverPoints_VBL_CarNumber
            .DriverPoints_VBL_PointsEarnedThisRace = Me.DriverPoints_VBL_PointsEarnedThisRace
            .DriverPoints_VBL_Delta_To_Cutoff = Me.DriverPoints_VBL_Delta_To_Cutoff
            .DriverPoints_VBL_Top10s = Me.DriverPoints_VBL_Top10s
            .DriverPoints_VBL_Top5s = Me.DriverPoints_VBL_Top5s
            .DriverPoints_VBL_Stage3Wins = Me.DriverPoints_VBL_Stage3Wins
            .DriverPoints_VBL_Stage2Wins = Me.DriverPoints_VBL_Stage2Wins
            .DriverPoints_VBL_Stage1Wins = Me.DriverPoints_VBL_Stage1Wins
            .DriverPoints_VBL_Stage1Points = Me.DriverPoints_VBL_Stage1Points
            .DriverPoints_VBL_Stage2Points = Me.DriverPoints_VBL_Stage2Points
            .DriverPoints_VBL_Stage3Points = Me.DriverPoints_VBL_Stage3Points
            .DriverPoints_VBL_Wins = Me.DriverPoints_VBL_Wins
            .DriverPoints_VBL_Poles = Me.DriverPoints_VBL_Poles
            .DriverPoints_VBL_DeltaLeaderPlayoff = Me.DriverPoints_VBL_DeltaLeaderPlayoff
            .DriverPoints_VBL_DeltaNext = Me.DriverPoints_VBL_DeltaNext
            .DriverPoints_VBL_BonusPoints = Me.DriverPoints_VBL_BonusPoints
            .DriverPoints_VBL_Points = Me.DriverPoints_VBL_Points
            .DriverPoints_VBL_NameForGFX = Me.DriverPoints_VBL_NameForGFX
            .DriverPoints_VBL_LastName = Me.DriverPoints_VBL_LastName
            .DriverPoints_VBL_FirstName = Me.DriverPoints_VBL_FirstName
            .DriverPoints_VBL_DriverID = Me.DriverPoints_VBL_DriverID
            .DriverPoints_VBL_PointsPosition = Me.DriverPoints_VBL_PointsPosition
            .DriverPoints_MaxNumberOfPointsLeaders = Me.DriverPoints_MaxNumberOfPointsLeaders
            .DriverPoints_Playoff_Cutoff_Position = Me.DriverPoints_Playoff_Cutoff_Position
            ' The password goes into the copy along with the username and URL.
            .DriverPoints_Password = Me.DriverPoints_Password
            .DriverPoints_Username = Me.DriverPoints_Username
            .DriverPoints_URL = Me.DriverPoints_URL
            .SupportsDriverPoints = Me.SupportsDriverPoints
            .Practice_BestLapMPH = Me.Practice_BestLapMPH
            .SystemName = Me.SystemName
            ' Double and DateTime are value types, so the copy gets its own values and later
            ' changes to either object do not reach the other.
            .DayOfLastEXE = Me.DayOfLastEXE
            .LastCallHomeDate = Me.LastCallHomeDate
            .SoftwareTempLicense = Me.SoftwareTempLicense
            .CarBreak = Me.CarBreak
            .CarSteering = Me.CarSteering
            .CarThrottle = Me.CarThrottle
            .CarRPM = Me.CarRPM
            .CarGear = Me.CarGear
            .CarSpeed = Me.CarSpeed
            ' Reading through the trimming getter and writing through the trimming setter leaves
            ' the copy's value equal to this object's, so "host" stays "host".
            .RMonitorIPAddress = Me.RMonitorIPAddress
            .RMonitorIPPort = Me.RMonitorIPPort
            .TelemetryIPAddress = Me.TelemetryIPAddress
            .TelemetryIPPort = Me.TelemetryIPPort
            .RunID = Me.RunID
            .RunDesc = Me.RunDesc
            .RunClassID = Me.RunClassID
            .RunClassDesc = Me.RunClassDesc
            .TrackLength = Me.TrackLength
            .TrackName = Me.TrackName
            .LapsToGo = Me.LapsToGo
            .TimeToGo = Me.TimeToGo
            .TimeOfDay = Me.TimeOfDay
            .RaceTime = Me.RaceTime
            .Flag = Me.Flag
            .DriverNickName = Me.DriverNickName
            .DriverFirstName = Me.DriverFirstName
            .DriverLastName = Me.DriverLastName
            .DriverImageName = Me.DriverImageName
            .DriverNationality = Me.DriverNationality
            .DriverAdditional = Me.DriverAdditional
            .VehicleNumber = Me.VehicleNumber
            .VehicleRegistrationNumber = Me.VehicleRegistrationNumber
            .ClassNumber = Me.ClassNumber
            .Practice_BestLap = Me.Practice_BestLap
            .Practice_BestLapTime = Me.Practice_BestLapTime
            .iCurrentPracticePosition = Me.iCurrentPracticePosition
            .Race_NumberOfLaps = Me.Race_NumberOfLaps
            .Race_TotalTime = Me.Race_TotalTime
            .iCurrentRacePosition = Me.iCurrentRacePosition
            .Pass_LastLapTime = Me.Pass_LastLapTime
            .Pass_LastLapMPH = Me.Pass_LastLapMPH
            .TimeBehindLeader = Me.TimeBehindLeader
            ' The order of these assignments has no effect, because each setter touches only its
            ' own field.
            .Viz_Backup_IPAddress = Me.Viz_Backup_IPAddress
            .Viz_Backup_Port = Me.Viz_Backup_Port
            .Viz_Primary_IPAddress = Me.Viz_Primary_IPAddress
            .Viz_Primary_Port = Me.Viz_Primary_Port
            .Viz_UpdateSpeed = Me.Viz_UpdateSpeed
            .Viz_Protocol = Me.Viz_Protocol
            .TelemetryType = Me.TelemetryType
            .DeltaDriver = Me.DeltaDriver
        End With
        ' Every field holds a string or a value type, so the copy shares no state that can be
        ' changed with this object, and later changes to one leave the other as it was.
        Return clsN
    End Function
End Class
