''' <summary>
''' Holds two serializable record types for a race display: one for a single driver's live car
''' readings, identity, and practice and race timing, and one for a driver's championship standing
''' and season tallies. Both keep their data in private backing fields exposed through read/write
''' properties. Both implement Clone by building a new instance and assigning each property from the
''' current one, so a caller can take a snapshot and later compare or alter it without touching the
''' original. Nearly every value is held as text; only the driver's selection flag and the two
''' position numbers are typed, and both positions start at 1000. The driver record trims car
''' readings, names and vehicle identifiers on the way in, while timing values and all points values
''' are stored exactly as given.
''' </summary>
<Serializable()> _
Public Class clsDriver
    Implements ICloneable
    ''' <summary>
    ''' Copies through the public properties rather than the fields, so the trimmed properties pass
    ''' their values through Trim again. Each field is a String, Boolean or Integer, and strings are
    ''' immutable, so the copy shares no mutable state with the source and changing either one
    ''' afterwards leaves the other alone.
    ''' </summary>
    Function Clone() As Object Implements System.ICloneable.Clone
        Dim tmpP As New clsDriver
        With tmpP
            .CarGear = Me.CarGear
            .CarSpeed = Me.CarSpeed
            .CarRPM = Me.CarRPM
            .CarThrottle = Me.CarThrottle
            .CarBreak = Me.CarBreak
            .CarSteering = Me.CarSteering
            .Practice_BestLapMPH = Me.Practice_BestLapMPH
            .DriverSelected = Me.DriverSelected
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
            ' Positions are Integers copied by value, so a clone of a driver never placed still
            ' carries 1000 in both positions.
            .iCurrentPracticePosition = Me.iCurrentPracticePosition
            .Race_NumberOfLaps = Me.Race_NumberOfLaps
            .Race_TotalTime = Me.Race_TotalTime
            .Race_TimeBehindLeader = Me.Race_TimeBehindLeader
            .iCurrentRacePosition = Me.iCurrentRacePosition
            .Pass_LastLapTime = Me.Pass_LastLapTime
            .Pass_LastLapMPH = Me.Pass_LastLapMPH
            .Race_DeltaDriver = Me.Race_DeltaDriver

        End With
        ' Returned as Object to satisfy ICloneable, so callers must cast back with DirectCast or
        ' CType to reach the properties.
        Return tmpP
    End Function
    ''' <summary>
    ''' The race position used to order drivers; 1000 means no position, so such drivers sort last.
    ''' A Function rather than a Property, so serialization and the property-by-property change
    ''' tests leave it out.
    ''' </summary>
    Public Function GetPosition() As Integer
        ' Reads only the race position; the practice position in iCurrentPracticePosition plays no
        ' part in this ordering.
        Return iCurrentRacePosition
    End Function
    ''' <summary>
    ''' Defaults to False, so a newly created driver is unselected until DriverSelected is set.
    ''' </summary>
    Private _DSel As Boolean
    ''' <summary>
    ''' String fields start empty rather than Nothing, so every getter on a fresh instance returns
    ''' empty text and the trimming getters below can call Trim without a null check.
    ''' </summary>
    Private _rTimeBL As String = ""
    Private _rDlTDrv As String = ""
    Private _P_BLMPH As String = ""

    ''' <summary>
    ''' Car readings are kept as text, not numbers, so a reading such as " 112 " is stored and
    ''' returned as "112", and any arithmetic on them needs parsing by the caller.
    ''' </summary>
    Private _CS As String = ""              'Car Speed
    Private _CR As String = ""              'Car RPM
    Private _CG As String = ""              'Gear
    Private _CT As String = ""              'Throttle
    Private _CB As String = ""              'Break
    Private _CSP As String = ""             'Steering

    Private _NickName As String = ""        'Drivers Name
    Private _FirstName As String = ""       'Drivers First Name
    Private _LastName As String = ""
    Private _ImageName As String = ""       '4 Character Name
    Private _Nationality As String = ""     'Driver´s Nationality
    Private _Additional As String = ""      'Additional Text

    Private _VNum As String = ""            'Vehicle´s Number
    Private _VRNum As String = ""           'Vehicle´s Registration Number
    Private _ClassNum As String = ""        'Class´s Number

    Private _pBestLap As String = ""
    Private _pBestTime As String = ""
    ''' <summary>
    ''' Practice position starts at the same 1000 as the race position and keeps it until a position
    ''' is assigned.
    ''' </summary>
    Private _PracPoss As Integer = 1000
    Private _rLaps As String = ""
    Private _rTotTime As String = ""
    ''' <summary>
    ''' Backs both iCurrentRacePosition and GetPosition, so GetPosition always returns the last
    ''' value assigned to iCurrentRacePosition.
    ''' </summary>
    Private _RacePoss As Integer = 1000
    Private _rLastLapTime As String = ""
    Private _rLastLapMPH As String = ""

    Public Property DriverSelected() As Boolean
        Get
            Return _DSel
        End Get
        Set(ByVal value As Boolean)
            _DSel = value
        End Set
    End Property

    ''' <summary>
    ''' This and the next two properties store the value untouched, unlike the car and driver
    ''' properties below, so leading or trailing spaces survive and Nothing can be stored and read
    ''' back as Nothing.
    ''' </summary>
    Public Property Race_TimeBehindLeader() As String
        Get
            Return _rTimeBL
        End Get
        Set(ByVal value As String)
            _rTimeBL = value
        End Set
    End Property

    Public Property Race_DeltaDriver() As String
        Get
            Return _rDlTDrv
        End Get
        Set(ByVal value As String)
            _rDlTDrv = value
        End Set
    End Property

    Public Property Practice_BestLapMPH() As String
        Get
            Return _P_BLMPH
        End Get
        Set(ByVal value As String)
            _P_BLMPH = value
        End Set
    End Property

    ''' <summary>
    ''' Trimmed on set, so " 5 " is stored as "5"; calling the setter with Nothing raises
    ''' NullReferenceException because Trim runs on the value, and the same holds for every trimming
    ''' setter in this class.
    ''' </summary>
    Public Property CarSpeed() As String
        Get
            Return _CS.Trim
        End Get
        Set(ByVal value As String)
            _CS = value.Trim
        End Set
    End Property

    Public Property CarRPM() As String
        Get
            Return _CR.Trim
        End Get
        Set(ByVal value As String)
            _CR = value.Trim
        End Set
    End Property
    Public Property CarGear() As String
        Get
            Return _CG.Trim
        End Get
        Set(ByVal value As String)
            _CG = value.Trim
        End Set
    End Property
    Public Property CarThrottle() As String
        Get
            Return _CT.Trim
        End Get
        Set(ByVal value As String)
            _CT = value.Trim
        End Set
    End Property
    Public Property CarBreak() As String
        Get
            Return _CB.Trim
        End Get
        Set(ByVal value As String)
            _CB = value.Trim
        End Set
    End Property
    Public Property CarSteering() As String
        Get
            Return _CSP.Trim
        End Get
        Set(ByVal value As String)
            _CSP = value.Trim
        End Set
    End Property

    ''' <summary>
    ''' Name properties follow the same trim rule, so a name keyed in with stray spaces reads back
    ''' without them and compares equal to the same name typed cleanly.
    ''' </summary>
    Public Property DriverNickName() As String
        Get
            Return _NickName.Trim      'Drivers Name
        End Get
        Set(ByVal value As String)
            _NickName = value.Trim
        End Set
    End Property

    Public Property DriverFirstName() As String
        Get
            Return _FirstName.Trim     'Drivers First Name
        End Get
        Set(ByVal value As String)
            _FirstName = value.Trim
        End Set
    End Property

    Public Property DriverLastName() As String
        Get
            Return _LastName.Trim     'Drivers Last Name
        End Get
        Set(ByVal value As String)
            _LastName = value.Trim
        End Set
    End Property

    Public Property DriverImageName() As String
        Get
            Return _ImageName.Trim   '4 Character Name
        End Get
        Set(ByVal value As String)
            _ImageName = value.Trim
        End Set
    End Property

    Public Property DriverNationality() As String
        Get
            Return _Nationality.Trim    'Drivers Nationality
        End Get
        Set(ByVal value As String)
            _Nationality = value.Trim
        End Set
    End Property

    Public Property DriverAdditional() As String
        Get
            Return _Additional.Trim    'Additional Text
        End Get
        Set(ByVal value As String)
            _Additional = value.Trim
        End Set
    End Property

    ''' <summary>
    ''' Vehicle identifiers are trimmed like the names, so " 24 " and "24" end up as the same stored
    ''' car number.
    ''' </summary>
    Public Property VehicleNumber() As String
        Get
            Return _VNum.Trim
            'Vehicles Number
        End Get
        Set(ByVal value As String)
            _VNum = value.Trim
        End Set
    End Property

    Public Property VehicleRegistrationNumber() As String
        Get
            Return _VRNum.Trim
            'Vehicles Registration Number
        End Get
        Set(ByVal value As String)
            _VRNum = value.Trim
        End Set
    End Property

    Public Property ClassNumber() As String
        Get
            Return _ClassNum.Trim
            'Vehicles Class Number
        End Get
        Set(ByVal value As String)
            _ClassNum = value.Trim
        End Set
    End Property

    ''' <summary>
    ''' Practice and race results from here to the end of the class are stored exactly as passed,
    ''' with no trimming, parsing or check on format.
    ''' </summary>
    Public Property Practice_BestLap() As String
        Get
            Return _pBestLap
        End Get
        Set(ByVal value As String)
            _pBestLap = value
        End Set
    End Property

    Public Property Practice_BestLapTime() As String
        Get
            Return _pBestTime
        End Get
        Set(ByVal value As String)
            _pBestTime = value
        End Set
    End Property


    ''' <summary>
    ''' Any Integer is accepted, including zero or negatives; nothing in this class resets it back
    ''' to 1000.
    ''' </summary>
    Public Property iCurrentPracticePosition() As Integer
        Get
            Return _PracPoss
        End Get
        Set(ByVal value As Integer)
            _PracPoss = value
        End Set
    End Property

    Public Property Race_NumberOfLaps() As String
        Get
            Return _rLaps
        End Get
        Set(ByVal value As String)
            _rLaps = value
        End Set
    End Property

    Public Property Race_TotalTime() As String
        Get
            Return _rTotTime
        End Get
        Set(ByVal value As String)
            _rTotTime = value
        End Set
    End Property

    ''' <summary>
    ''' No range check, so drivers are ordered exactly by the values assigned, and two drivers given
    ''' the same position tie when compared through GetPosition.
    ''' </summary>
    Public Property iCurrentRacePosition() As Integer
        Get
            Return _RacePoss
        End Get
        Set(ByVal value As Integer)
            _RacePoss = value
        End Set
    End Property

    ''' <summary>
    ''' Last-lap values are separate fields from the race totals, so updating Race_TotalTime does
    ''' not touch them and callers must set each one.
    ''' </summary>
    Public Property Pass_LastLapTime() As String
        Get
            Return _rLastLapTime
        End Get
        Set(ByVal value As String)
            _rLastLapTime = value
        End Set
    End Property

    Public Property Pass_LastLapMPH() As String
        Get
            Return _rLastLapMPH
        End Get
        Set(ByVal value As String)
            _rLastLapMPH = value
        End Set
    End Property

End Class

''' <summary>
''' Championship standing for one driver; every value, including counts, flags and deltas, is
''' untrimmed text, so a caller that sorts or sums must parse first, e.g. sorting PTS_Points as text
''' puts "9" after "10".
''' </summary>
<Serializable()> Public Class clsDriverPoints
    Implements ICloneable
    ''' <summary>
    ''' Assigns each property from this instance to a fresh one; no setter reads another field, so
    ''' the order of assignments does not affect the result, and since all backing fields are
    ''' strings the copy can be changed freely.
    ''' </summary>
    Function Clone() As Object Implements System.ICloneable.Clone
        Dim tmpP As New clsDriverPoints
        With tmpP
            .PTS_IsRookie = Me.PTS_IsRookie
            .PTS_IsPointsEligible = Me.PTS_IsPointsEligible
            .PTS_IsInChase = Me.PTS_IsInChase
            .PTS_CarNumber = Me.PTS_CarNumber
            .PTS_Delta_To_Cutoff = Me.PTS_Delta_To_Cutoff
            .PTS_PointsPosition = Me.PTS_PointsPosition
            .PTS_DriverNameForGraphics = Me.PTS_DriverNameForGraphics
            .PTS_Points = Me.PTS_Points
            .PTS_Bonus_Points = Me.PTS_Bonus_Points
            .PTS_Delta_Next = Me.PTS_Delta_Next
            .PTS_Delta_Leader = Me.PTS_Delta_Leader
            .PTS_Poles = Me.PTS_Poles
            .PTS_Wins = Me.PTS_Wins
            .PTS_Stage_1_Winner = Me.PTS_Stage_1_Winner
            .PTS_Stage_2_Winner = Me.PTS_Stage_2_Winner
            .PTS_Stage_3_Winner = Me.PTS_Stage_3_Winner
            .PTS_Stage_1_Points = Me.PTS_Stage_1_Points
            .PTS_Stage_2_Points = Me.PTS_Stage_2_Points
            .PTS_Stage_3_Points = Me.PTS_Stage_3_Points
            .PTS_PointsEarnedThisRace = Me.PTS_PointsEarnedThisRace
            .PTS_Top5s = Me.PTS_Top5s
            .PTS_Top10s = Me.PTS_Top10s
            .PTS_Driver_ID = Me.PTS_Driver_ID
            .PTS_Driver_FirstName = Me.PTS_Driver_FirstName
            .PTS_Driver_LastName = Me.PTS_Driver_LastName
        End With
        ' Returned as Object for ICloneable; cast to clsDriverPoints before use.
        Return tmpP
    End Function
    ''' <summary>
    ''' Backing fields start empty rather than Nothing, so a fresh instance reads empty text from
    ''' every property until filled in.
    ''' </summary>
    Private _pPOs As String = ""
    Private _pDN4gfx As String = ""
    Private _pDPts As String = ""
    Private _pDBPts As String = ""
    Private _pDDN As String = ""
    Private _pDDL As String = ""
    Private _pDPls As String = ""
    Private _pDWns As String = ""
    Private _pDWns1 As String = ""
    Private _pDWns2 As String = ""
    Private _pDWns3 As String = ""
    Private _pDs1p As String = ""
    Private _pDs2p As String = ""
    Private _pDs3p As String = ""
    Private _pDPetr As String = ""
    Private _pDT5 As String = ""
    Private _pDT10 As String = ""
    Private _pDID As String = ""
    Private _pDFN As String = ""
    Private _pDLN As String = ""
    Private _pDDcu As String = ""
    Private _pDCN As String = ""
    ''' <summary>
    ''' These flag fields are strings rather than Boolean, so what they mean depends on the text the
    ''' caller stores; nothing here converts or checks it.
    ''' </summary>
    Private _pDIIC As String = ""
    Private _pDIPE As String = ""
    Private _pDIR As String = ""

    ''' <summary>
    ''' Points position is text, so ranking by it needs a numeric parse, and nothing here ties it to
    ''' the value in PTS_Points.
    ''' </summary>
    Public Property PTS_PointsPosition() As String
        Get
            Return _pPOs
        End Get
        Set(ByVal value As String)
            _pPOs = value
        End Set
    End Property

    Public Property PTS_DriverNameForGraphics() As String
        Get
            Return _pDN4gfx
        End Get
        Set(ByVal value As String)
            _pDN4gfx = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the total as given; it is not computed from the bonus, stage or race points fields, so
    ''' the caller must keep them consistent.
    ''' </summary>
    Public Property PTS_Points() As String
        Get
            Return _pDPts
        End Get
        Set(ByVal value As String)
            _pDPts = value
        End Set
    End Property

    Public Property PTS_Bonus_Points() As String
        Get
            Return _pDBPts
        End Get
        Set(ByVal value As String)
            _pDBPts = value
        End Set
    End Property

    ''' <summary>
    ''' Gaps to the next driver and to the leader are stored as supplied, not derived from
    ''' PTS_Points here.
    ''' </summary>
    Public Property PTS_Delta_Next() As String
        Get
            Return _pDDN
        End Get
        Set(ByVal value As String)
            _pDDN = value
        End Set
    End Property

    Public Property PTS_Delta_Leader() As String
        Get
            Return _pDDL
        End Get
        Set(ByVal value As String)
            _pDDL = value
        End Set
    End Property

    Public Property PTS_Poles() As String
        Get
            Return _pDPls
        End Get
        Set(ByVal value As String)
            _pDPls = value
        End Set
    End Property

    Public Property PTS_Wins() As String
        Get
            Return _pDWns
        End Get
        Set(ByVal value As String)
            _pDWns = value
        End Set
    End Property

    ''' <summary>
    ''' Stage winners and stage points come in three separate pairs, one per stage; a fourth stage
    ''' would need new fields, properties and Clone assignments.
    ''' </summary>
    Public Property PTS_Stage_1_Winner() As String
        Get
            Return _pDWns1
        End Get
        Set(ByVal value As String)
            _pDWns1 = value
        End Set
    End Property
    Public Property PTS_Stage_2_Winner() As String
        Get
            Return _pDWns2
        End Get
        Set(ByVal value As String)
            _pDWns2 = value
        End Set
    End Property

    Public Property PTS_Stage_3_Winner() As String
        Get
            Return _pDWns3
        End Get
        Set(ByVal value As String)
            _pDWns3 = value
        End Set
    End Property

    Public Property PTS_Stage_1_Points() As String
        Get
            Return _pDs1p
        End Get
        Set(ByVal value As String)
            _pDs1p = value
        End Set
    End Property
    Public Property PTS_Stage_2_Points() As String
        Get
            Return _pDs2p
        End Get
        Set(ByVal value As String)
            _pDs2p = value
        End Set
    End Property

    Public Property PTS_Stage_3_Points() As String
        Get
            Return _pDs3p
        End Get
        Set(ByVal value As String)
            _pDs3p = value
        End Set
    End Property

    Public Property PTS_PointsEarnedThisRace() As String
        Get
            Return _pDPetr
        End Get
        Set(ByVal value As String)
            _pDPetr = value
        End Set
    End Property

    Public Property PTS_Top5s() As String
        Get
            Return _pDT5
        End Get
        Set(ByVal value As String)
            _pDT5 = value
        End Set
    End Property

    Public Property PTS_Top10s() As String
        Get
            Return _pDT10
        End Get
        Set(ByVal value As String)
            _pDT10 = value
        End Set
    End Property

    ''' <summary>
    ''' Driver ID, first and last name here are independent of the clsDriver name properties and,
    ''' unlike them, are not trimmed.
    ''' </summary>
    Public Property PTS_Driver_ID() As String
        Get
            Return _pDID
        End Get
        Set(ByVal value As String)
            _pDID = value
        End Set
    End Property

    Public Property PTS_Driver_FirstName() As String
        Get
            Return _pDFN
        End Get
        Set(ByVal value As String)
            _pDFN = value
        End Set
    End Property

    Public Property PTS_Driver_LastName() As String
        Get
            Return _pDLN
        End Get
        Set(ByVal value As String)
            _pDLN = value
        End Set
    End Property

    ''' <summary>
    ''' Delta to cutoff is kept apart from the next and leader deltas and must be filled in
    ''' separately.
    ''' </summary>
    Public Property PTS_Delta_To_Cutoff() As String
        Get
            Return _pDDcu
        End Get
        Set(ByVal value As String)
            _pDDcu = value
        End Set
    End Property

    Public Property PTS_CarNumber() As String
        Get
            Return _pDCN
        End Get
        Set(ByVal value As String)
            _pDCN = value
        End Set
    End Property

    Public Property PTS_IsInChase() As String
        Get
            Return _pDIIC
        End Get
        Set(ByVal value As String)
            _pDIIC = value
        End Set
    End Property

    Public Property PTS_IsPointsEligible() As String
        Get
            Return _pDIPE
        End Get
        Set(ByVal value As String)
            _pDIPE = value
        End Set
    End Property

    ''' <summary>
    ''' Like the other flags, accepts any text including Nothing, which a later Clone copies through
    ''' unchanged.
    ''' </summary>
    Public Property PTS_IsRookie() As String
        Get
            Return _pDIR
        End Get
        Set(ByVal value As String)
            _pDIR = value
        End Set
    End Property

End Class
