' Main window state for a race data viewer, declared as a partial designer form class that holds
' its shared fields. Two socket clients feed raw byte packets that several parser objects handle,
' while five background workers, each paired with a public Boolean cancel flag, cover
' transmission, logging and driver points. Driver, track and points data sit in lists, with
' matching "last sent" copies kept beside them. Log and settings folders are all built from the
' per-user local application data folder.
Imports Newtonsoft.Json
Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes sure the base form's Dispose still runs even if disposing the
        ' component container throws.
        Try
            ' The container is only disposed on an explicit Dispose call, not during finalization,
            ' and only if the designer created it.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents VehicleNumber As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents VehicleRegistrationNumber As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ClassNumber As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DriverFirstName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DriverLastName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DriverNickName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DriverImageName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DriverNationality As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DriverAdditional As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Feature As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents tmrReadDriverPoints As System.Windows.Forms.Timer
    Friend WithEvents DriverPointsSettingsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenProgramSettingsFolderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LoadDriverPointsJSONFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkTelem_IncludeSteering As System.Windows.Forms.CheckBox
    Friend WithEvents btnForceUpdate_TrackInfo As System.Windows.Forms.Button

    ''' <summary>
    ''' Two separate instances of the same client type keep the two connections independent, and
    ''' WithEvents lets each raise its own events.
    ''' </summary>
    Private WithEvents tcpRMonitor As New clsTCPClient.SocketsClient
    Private WithEvents tcpTelemetry As New clsTCPClient.SocketsClient

    ''' <summary>
    ''' Declaring the parsers WithEvents lets their events be handled with Handles clauses on this
    ''' form.
    ''' </summary>
    Private WithEvents RMP As New clsRMonitorParser
    Private WithEvents TelemParser As New clsTelemeteryParser
    Private WithEvents TelemParser_Indy As New clsIndyTelemeteryParser
    Private WithEvents myClsUnlock As New clsUnlock


    Private WithEvents _SendToSMM_TCP As New Vizrt.VizCommunication.SendToSMM
    ''' <summary>
    ''' This flag is a plain public Boolean and is separate from the worker's own
    ''' CancellationPending property.
    ''' </summary>
    Public WithEvents bgw_Xmit_TCP As New BackgroundWorker
    Public bgw_XmitTCPCancel As Boolean = False

    Public WithEvents bgw_XMitLog As New BackgroundWorker
    Public bgw_XMitLogCancel As Boolean = False

    Public WithEvents bgw_RMonitorLog As New BackgroundWorker
    Public bgw_RMonitorLogCancel As Boolean = False

    Public WithEvents bgw_TelemetryLog As New BackgroundWorker
    Public bgw_TelemetryLogCancel As Boolean = False


    Public WithEvents bgw_DriverPoints As New BackgroundWorker
    Public bgw_DriverPointsCancel As Boolean = False

    ''' <summary>
    ''' All four log paths begin at the same folder and end in a backslash, so a file name can be
    ''' appended directly. They are kept as separate fields so each one can be changed on its own.
    ''' </summary>
    Public _sVizLogPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\RaceDataViewer\"
    Public _sRMonitorLogPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\RaceDataViewer\"
    Public _sApplicationLogPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\RaceDataViewer\"
    Public _sTelemetryLogPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\RaceDataViewer\"
    ''' <summary>
    ''' Unlike the log paths, this has no trailing backslash, so a file name needs a separator, e.g.
    ''' the folder &amp; "\drivers.json".
    ''' </summary>
    Public _sDriverListFolder As String = System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\RaceDataViewer\Settings"

    Private _Drivers As New List(Of clsDriver) 'All drivers in the system [Driver Background worker fills this]
    Private _TrackInfo As New clsTrackInfo    'Current trackinfo 
    ''' <summary>
    ''' This holds only the subset of drivers in the current race, while _Drivers holds all of them.
    ''' </summary>
    Private _RaceField As New List(Of clsDriver) ' filtered list of current drivers in the race.

    Private _PointsLeaders As New List(Of clsDriverPoints)

    Public _Settings As New clsSettings

    Private bNewRace As Boolean = True

    ''' <summary>
    ''' Make a list of the lastset race field in case there are changes that need to be updates
    ''' On the screen (From other drivers) 
    ''' </summary>
    ''' <remarks></remarks>
    Private _LastSentRaceField As New List(Of clsDriver)

    ''' <summary>
    ''' Like the other last-sent copies, this starts as an empty instance rather than Nothing.
    ''' </summary>
    Private _LastSentDriverList As New List(Of clsDriver)

    Private _LastSentTrackInfo As New clsTrackInfo

    Private _lastSentSelectedDriverInfo As New clsDriver

    Private _SelectedFilter As String = ""
    Private _LastSentFilteredRaceField As New List(Of clsDriver)

    Private _LastUsedDriverListFullPath As String = ""


    Private _LicensePath As String = ""

    ''' <summary>
    ''' Assigning Nothing to a Date gives Date.MinValue, so these read as MinValue until a packet
    ''' time is stored.
    ''' </summary>
    Private _dtLastPacketArrival_RMonitor As Date = Nothing
    Private _dtLastPacketArrival_Telemetry As Date = Nothing

    ''' <summary>
    ''' These lists buffer raw received packets as byte arrays before parsing.
    ''' </summary>
    Private lRMonitorPackets As New List(Of Byte())
    Private iHeartbeatdelay As Integer = 0

    Private lTelemetryPackets As New List(Of Byte())

    Private lstVizCommands As New List(Of String)
    Private lstVizCommandsToLog As New List(Of String)

    Private lstRMonitorLogs As New List(Of String)

    Private lstTelemetryLogs As New List(Of String)

    Private lstLastSentPointsValues As New List(Of clsDriverPoints)

    ''' <summary>
    ''' InitializeComponent must run first so the designer-built controls exist before any other
    ''' code touches them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Orders the race field by race position, so drivers without a position (1000) come last.
    ''' </summary>
    Private Function CompareDrivers(ByVal d1 As clsDriver, ByVal d2 As clsDriver) As Integer
        ' This returns negative, zero or positive, e.g. positions 2 and 5 give a negative value,
        ' so 2 sorts first. If used with List.Sort, which is not stable, drivers with equal
        ' positions may swap order.
        Return d1.GetPosition.CompareTo(d2.GetPosition)
    End Function
End Class
