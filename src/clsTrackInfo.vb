''' <summary>
''' Holds eleven text values about a run and its track, trimming surrounding white space both when a
''' value is set and when it is read. The values are not parsed or checked in any way. The class is
''' marked Serializable, so formatters that honour that attribute can persist its private fields,
''' and Clone gives callers a separate instance with the same values.
''' </summary>
<Serializable()> Public Class clsTrackInfo
    Implements ICloneable
    ''' <summary>
    ''' Every backing field starts as an empty string, so a new instance returns "" from each getter
    ''' rather than Nothing.
    ''' </summary>
    Private _rid As String = ""
    Private _rdsc As String = ""
    Private _rcid As String = ""
    Private _rcd As String = ""
    Private _tl As String = ""
    Private _tn As String = ""
    Private _l2g As String = ""
    Private _t2g As String = ""
    Private _tod As String = ""
    Private _rt As String = ""
    Private _fg As String = ""

    Public Property RunID() As String
        Get
            Return _rid.Trim
        End Get
        Set(ByVal value As String)
            ' Assigning Nothing throws a NullReferenceException because Trim is called on the
            ' value. Every setter in this class works the same way.
            _rid = value.Trim
        End Set
    End Property
    Public Property RunDesc() As String
        Get
            Return _rdsc.Trim
        End Get
        Set(ByVal value As String)
            _rdsc = value.Trim
        End Set
    End Property
    Public Property RunClassID() As String
        Get
            Return _rcid.Trim
        End Get
        Set(ByVal value As String)
            _rcid = value.Trim
        End Set
    End Property
    Public Property RunClassDesc() As String
        Get
            Return _rcd.Trim
        End Get
        Set(ByVal value As String)
            _rcd = value.Trim
        End Set
    End Property
    Public Property TrackLength() As String
        Get
            Return _tl.Trim
        End Get
        Set(ByVal value As String)
            _tl = value.Trim
        End Set
    End Property
    Public Property TrackName() As String
        Get
            Return _tn.Trim
        End Get
        Set(ByVal value As String)
            _tn = value.Trim
        End Set
    End Property
    Public Property LapsToGo() As String
        Get
            Return _l2g.Trim
        End Get
        Set(ByVal value As String)
            _l2g = value.Trim
        End Set
    End Property
    Public Property TimeToGo() As String
        Get
            Return _t2g.Trim
        End Get
        Set(ByVal value As String)
            _t2g = value.Trim
        End Set
    End Property
    Public Property TimeOfDay() As String
        Get
            Return _tod.Trim
        End Get
        Set(ByVal value As String)
            _tod = value.Trim
        End Set
    End Property
    Public Property RaceTime() As String
        Get
            Return _rt.Trim
        End Get
        Set(ByVal value As String)
            _rt = value.Trim
        End Set
    End Property
    Public Property Flag() As String
        Get
            Return _fg.Trim
        End Get
        Set(ByVal value As String)
            _fg = value.Trim
        End Set
    End Property

    ''' <summary>
    ''' Builds a new instance and copies all eleven values through the public properties. The clone
    ''' therefore receives the already-trimmed getter results, and no other state exists to copy.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone

        Dim tObject As New clsTrackInfo
        tObject.RunID = RunID
        tObject.RunDesc = RunDesc
        tObject.RunClassID = RunClassID
        tObject.RunClassDesc = RunClassDesc
        tObject.TrackLength = TrackLength
        tObject.TrackName = TrackName
        tObject.LapsToGo = LapsToGo
        tObject.TimeToGo = TimeToGo
        tObject.TimeOfDay = TimeOfDay
        tObject.RaceTime = RaceTime
        tObject.Flag = Flag

        Return tObject
    End Function
End Class
