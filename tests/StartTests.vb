Public Class StartTests

    <Fact>
    Public Sub LicenceCheckRefusesWithoutLicence()
        Dim f As frmMain = NewForm()
        Assert.NotNull(f.Icon)
        Dim args() As Object = {""}
        Assert.False(CBool(CallPrivate(f, "LicenseCheck", args)))
        f.Dispose()
    End Sub

End Class
