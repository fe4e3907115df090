Imports System.IO
Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Creates frmMain as My.Forms does, with its settings and files in a fresh folder, and reaches the
''' form's private members the way its own handlers do.
''' </summary>
Friend Module FormHelper

    Private Const AnyMember As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public

    ''' <summary>
    ''' A new form in a fresh data folder, or, with bSameFolder, the next start in the same one.
    ''' </summary>
    Friend Function NewForm(Optional ByVal bSameFolder As Boolean = False) As frmMain
        If Not bSameFolder Then
            Dim sData As String = Path.Combine(Path.GetTempPath, "rdv-" & Guid.NewGuid.ToString("N"))
            Directory.CreateDirectory(sData)
            Environment.SetEnvironmentVariable("XDG_DATA_HOME", sData)
        End If
        Dim f As New frmMain
        ' no Viz host unless a test names one
        f._Settings.Viz_Primary_IPAddress = ""
        f.CreateControl()
        Dim hWnd As IntPtr = f.Handle
        Return f
    End Function

    ''' <summary>
    ''' Runs Form1_Load as the program does, answering the location prompt on a first start and the
    ''' licence error.
    ''' </summary>
    Friend Sub LoadForm(ByVal f As frmMain)
        OnNextDialog(AddressOf AnswerStartDialog)
        Handler(f, "Form1_Load")
    End Sub

    Private Sub AnswerStartDialog(ByVal oDialog As Form)
        If AllControls(oDialog).OfType(Of TextBox).Any Then
            OnNextDialog(AddressOf AnswerStartDialog)
            Answer(oDialog, "Track One")
        Else
            Answer(oDialog)
        End If
    End Sub

    ''' <summary>
    ''' Loads the form, then runs what frmMain_SetUI runs behind a passing licence check.
    ''' </summary>
    Friend Sub LoadBehindLicence(ByVal f As frmMain)
        LoadForm(f)
        CallPrivate(f, "MatchUIToSettings")
        CallPrivate(f, "LoadVizRT_Hosts")
        CallPrivate(f, "StartTimers")
        For Each oWorker As ComponentModel.BackgroundWorker In {f.bgw_Xmit_TCP, f.bgw_XMitLog, f.bgw_RMonitorLog, f.bgw_TelemetryLog}
            oWorker.RunWorkerAsync()
        Next
        If f._Settings.SupportsDriverPoints Then Member(Of Timer)(f, "tmrReadDriverPoints").Enabled = True
    End Sub

    ''' <summary>
    ''' Stops the workers and timers as closing the form does, without its saving.
    ''' </summary>
    Friend Sub Finish(ByVal f As frmMain)
        f.bgw_XmitTCPCancel = True
        f.bgw_XMitLogCancel = True
        f.bgw_RMonitorLogCancel = True
        f.bgw_TelemetryLogCancel = True
        f.bgw_DriverPointsCancel = True
        f.Dispose()
    End Sub

    ''' <summary>
    ''' A listener on a free loopback port, standing in for a feed or a Viz host.
    ''' </summary>
    Friend Function StartListener() As Net.Sockets.TcpListener
        StartListener = New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        StartListener.Start()
    End Function

    Friend Function PortOf(ByVal oListener As Net.Sockets.TcpListener) As Integer
        Return CType(oListener.LocalEndpoint, Net.IPEndPoint).Port
    End Function

    ''' <summary>
    ''' A loopback port nobody listens on.
    ''' </summary>
    Friend Function FreePort() As Integer
        Dim oListener As Net.Sockets.TcpListener = StartListener()
        FreePort = PortOf(oListener)
        oListener.Stop()
    End Function

    Friend Function DataFolder() As String
        Return Path.Combine(Environment.GetEnvironmentVariable("XDG_DATA_HOME"), "RaceDataViewer")
    End Function

    ''' <summary>
    ''' Calls a method of the form, a handler or what frmMain_SetUI calls after the licence check.
    ''' </summary>
    Friend Function CallPrivate(ByVal o As Object, ByVal sName As String, ParamArray args() As Object) As Object
        Return o.GetType.GetMethod(sName, AnyMember).Invoke(o, args)
    End Function

    Friend Sub Handler(ByVal f As frmMain, ByVal sName As String)
        CallPrivate(f, sName, f, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' A field, or a control or WithEvents member, which VB compiles to a property.
    ''' </summary>
    Friend Function Member(Of T)(ByVal o As Object, ByVal sName As String) As T
        Dim oField As FieldInfo = o.GetType.GetField(sName, AnyMember)
        If oField IsNot Nothing Then Return DirectCast(oField.GetValue(o), T)
        Return DirectCast(o.GetType.GetProperty(sName, AnyMember).GetValue(o, Nothing), T)
    End Function

    Friend Sub SetField(ByVal o As Object, ByVal sName As String, ByVal value As Object)
        o.GetType.GetField(sName, AnyMember).SetValue(o, value)
    End Sub

    Friend Function Queued(ByVal f As frmMain) As String
        Return String.Join("", Member(Of List(Of String))(f, "lstVizCommands"))
    End Function

    Friend Function Cell(ByVal f As frmMain, ByVal sGrid As String, ByVal iRow As Integer, ByVal iCol As Integer) As String
        Return CStr(Member(Of DataGridView)(f, sGrid).Rows(iRow).Cells(iCol).Value)
    End Function

    Friend Function Label(ByVal f As frmMain, ByVal sName As String) As Label
        Return Member(Of Label)(f, sName)
    End Function

    ''' <summary>
    ''' Passes RMonitor records, each ended by CR, to the form's own parser.
    ''' </summary>
    Friend Sub FeedRMonitor(ByVal f As frmMain, ParamArray sRecords() As String)
        Dim oParser As clsRMonitorParser = Member(Of clsRMonitorParser)(f, "RMP")
        For Each sRecord As String In sRecords
            For Each b As Byte In Text.Encoding.ASCII.GetBytes(sRecord & vbCr)
                oParser.PassByte(b)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Three cars on a half-mile track, with one lap time, and five heartbeats so that the race field
    ''' is shown and sent (every fifth heartbeat).
    ''' </summary>
    Friend Sub FeedRace(ByVal f As frmMain)
        FeedRMonitor(f, "$I,""14:00:00.000"",""15 Dec 26""", "$B,5,""Feature Race""", "$C,1,""Sportsman""",
                     "$E,""TRACKNAME"",""Test Speedway""", "$E,""TRACKLENGTH"",""0.500""",
                     "$A,""1001"",""7"",12345,""Ann*"",""O'Brien"",""USA"",1",
                     "$COMP,""1002"",""8"",""2"",""Bob"",""Lee"",""CAN"",""""",
                     "$A,""1003"",""9"",12347,""Cal"",""Diaz"",""USA"",1",
                     "$G,1,""1001"",10,""00:05:00.000""", "$G,2,""1002"",10,""00:05:01.500""",
                     "$G,3,""1003"",8,""00:05:10.000""", "$J,""1001"",""00:00:30.000"",""00:05:00.000""")
        For i As Integer = 1 To 5
            Heartbeat(f)
        Next
    End Sub

    Friend Sub Heartbeat(ByVal f As frmMain)
        FeedRMonitor(f, "$F,10,""00:09:30"",""14:00:30"",""00:05:00"",""Green """)
    End Sub

    ''' <summary>
    ''' Pumps the form's messages, so BeginInvoke calls, timers and worker completions run, until the
    ''' condition holds or the time is up.
    ''' </summary>
    Friend Function WaitUntil(ByVal bCondition As Func(Of Boolean), Optional ByVal iTimeoutMs As Integer = 5000) As Boolean
        Dim dtEnd As Date = Now.AddMilliseconds(iTimeoutMs)
        Do
            Application.DoEvents()
            If bCondition() Then Return True
            Threading.Thread.Sleep(10)
        Loop While Now < dtEnd
        Return False
    End Function

    ''' <summary>
    ''' Hands the next modal window (a dialog or message box) to the handler once it is open, as a
    ''' person at the screen would.
    ''' </summary>
    ''' <summary>
    ''' Types the text, if given, into the window's text box and presses its default button.
    ''' </summary>
    Friend Sub Answer(ByVal frm As Form, Optional ByVal sText As String = Nothing)
        If sText IsNot Nothing Then
            For Each oBox As TextBox In AllControls(frm).OfType(Of TextBox)
                oBox.Text = sText
            Next
        End If
        frm.AcceptButton.PerformClick()
    End Sub

    ''' <summary>
    ''' Types the path into a file dialog's file name box and presses Open or Save.
    ''' </summary>
    Friend Sub AnswerFile(ByVal frm As Form, ByVal sPath As String)
        AllControls(frm).OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = sPath
        frm.AcceptButton.PerformClick()
    End Sub

    Friend Function AllControls(ByVal oParent As Control) As IEnumerable(Of Control)
        Return oParent.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

    Friend Sub OnNextDialog(ByVal oHandler As Action(Of Form))
        Dim oBefore As List(Of Form) = Application.OpenForms.Cast(Of Form).ToList
        Dim tmr As New Timer With {.Interval = 50}
        AddHandler tmr.Tick, Sub()
                                 Dim oDialog As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(frm) frm.Modal AndAlso frm.Visible AndAlso Not oBefore.Contains(frm))
                                 If oDialog IsNot Nothing Then
                                     tmr.Stop()
                                     oHandler(oDialog)
                                 End If
                             End Sub
        tmr.Start()
    End Sub

End Module
