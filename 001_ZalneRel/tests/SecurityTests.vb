Imports Xunit

Public Class SecurityTests

    <Fact>
    Public Sub EncryptAndDecryptRefuseACallerWithoutTheUnlockCode()
        ' A wrong unlock code makes both calls return an empty string rather than throw.
        Assert.Equal("", SecurityInfo.Encrypt("not the code", "text"))
        Assert.Equal("", SecurityInfo.Decrypt("not the code", "dGV4dA=="))
    End Sub

    <Fact>
    Public Sub LicenceStringsStayBehindTheSecurityKeyCheck()
        ' The last constructor argument is the key, and with a wrong one the licence string reads
        ' as empty.
        Dim key As New SecurityKey("Acme", 2, 3, 1, Today, Today, Today, "not the key")
        Assert.Equal("", key.LicenseString)
        ' Setting and then loading a licence still leaves it invalid, so the key check covers
        ' loading as well as reading.
        key.SetLicenseKey("any licence")
        key.LoadFromLicenseKey()
        Assert.False(key.LicenseValid)
    End Sub

    <Fact>
    Public Sub CompanyKeyIsTheFirstLetterAndTheHexSumOfTheCharacterCodes()
        Dim key As New SecurityKey("not the key")
        key.Company = "Acme"
        ' A 65 + c 99 + m 109 + e 101 = 374 = &H176
        Assert.Equal("A176", key.CompanyKey)
    End Sub

    <Fact>
    Public Sub DateKeyJoinsTheHexOfEachDate()
        Dim key As New SecurityKey("not the key")
        ' Each date is read as the number yyyyMMdd before its hex is taken, and the parts join
        ' with dots in the order PD, ED, MD.
        key.PD = New Date(2024, 1, 31)
        key.ED = New Date(2025, 12, 1)
        key.MD = New Date(2026, 6, 15)
        ' 20240131 = &H134D703, 20251201 = &H1350241, 20260615 = &H1352707
        Assert.Equal("134D703.1350241.1352707", key.DateKey)
    End Sub

End Class
