Imports System.IO

Public Class StartTests

    <Fact>
    Public Sub LoadAsksLocationThenLicenceRefuses()
        Dim f As frmMain = NewForm()
        Dim sLicenceTitle As String = ""
        ' The handler for the following message box is registered inside the first one, before the
        ' input box is answered, so it is already armed when the licence error appears.
        OnNextDialog(Sub(oInputBox)
                         OnNextDialog(Sub(oMessage)
                                          sLicenceTitle = oMessage.Text
                                          oMessage.AcceptButton.PerformClick()
                                      End Sub)
                         Answer(oInputBox, "Track One")
                     End Sub)

        Handler(f, "Form1_Load")

        Assert.Equal("License Error", sLicenceTitle)
        ' The typed answer is saved as SystemName in the settings file under the data folder.
        Assert.Contains("<SystemName>Track One</SystemName>", File.ReadAllText(Path.Combine(DataFolder, "Settings", "ProgramSettings.pgm")))
        Assert.Matches("VizLog_\d+\.txt$", f._sVizLogPath)
        Assert.NotNull(f.Icon)
        ' nothing behind the licence check has started
        Assert.False(f.bgw_Xmit_TCP.IsBusy)
        f.Dispose()

        ' no licence file and no licence server: the check itself refuses
        Dim f2 As frmMain = NewForm()
        ' With an empty argument the check returns False on its own, without any dialog being
        ' involved.
        Assert.False(CBool(CallPrivate(f2, "LicenseCheck", "")))
        f2.Dispose()
    End Sub

End Class
