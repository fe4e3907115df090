Imports System.Threading
Imports System.ComponentModel
Imports Newtonsoft
Imports Newtonsoft.Json.Linq
Imports Vizrt.VizCommunication

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'Background Workers

#Region "Form1_Load"

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Both flags must be set before any worker starts. BackgroundWorker throws
        ' InvalidOperationException on CancelAsync or ReportProgress when the matching flag is
        ' false. These workers must already exist by Form Load, since setting a property on
        ' Nothing throws.
        bgw_Xmit_TCP.WorkerSupportsCancellation = True
        bgw_Xmit_TCP.WorkerReportsProgress = True

        bgw_XMitLog.WorkerSupportsCancellation = True
        bgw_XMitLog.WorkerReportsProgress = True

        bgw_RMonitorLog.WorkerSupportsCancellation = True
        bgw_RMonitorLog.WorkerReportsProgress = True

        bgw_TelemetryLog.WorkerSupportsCancellation = True
        bgw_TelemetryLog.WorkerReportsProgress = True

        bgw_DriverPoints.WorkerSupportsCancellation = True
        bgw_DriverPoints.WorkerReportsProgress = True

        ' Settings load first because the lines below append file names to the log folder paths
        ' read here.
        ReadGlobProgramSettings()
        ' The date and time parts are zero-padded: a month of 3, day 7, hour 9 and minute 5 add
        ' "03070905" after the year. Now is read again on each line, so the four log names can
        ' differ if a minute boundary passes.
        _sVizLogPath = _sVizLogPath & "VizLog_" & Now.ToString("yyyyMMddHHmm") & ".txt"
        _sRMonitorLogPath = _sRMonitorLogPath & "RMonitorLog_" & Now.ToString("yyyyMMddHHmm") & ".txt"
        _sTelemetryLogPath = _sTelemetryLogPath & "TelemetryLog_" & Now.ToString("yyyyMMddHHmm") & ".txt"
        _sApplicationLogPath = _sApplicationLogPath & "AppLog_" & Now.ToString("yyyyMMddHHmm") & ".txt"
        Call frmMain_SetUI()
    End Sub

#End Region

End Class
