''' <summary>
''' Serializable wrapper that lets a whole clsDriver list be persisted together.
''' </summary>
<Serializable()> _
Public Class clsSaveDrivers
    Public Property DriverList As New List(Of clsDriver)
End Class
