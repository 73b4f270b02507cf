Imports PrFunc_ha45d001.Functions

Public Class CUtilsTests

    Private ReadOnly m_Env As New CAppEnvironment

    <Fact>
    Public Sub StatusBitIsSetOnceAndNamurStatusTakesTheLowestRaisedFlag()
        Dim bits() As IFunctionArgument = Args("5", "1")
        Assert.True(CUtils.SetBitToPrm(bits, m_Env))
        Assert.Equal(7, bits(0).IntValue)
        CUtils.SetBitToPrm(bits, m_Env)
        Assert.Equal(7, bits(0).IntValue)

        Assert.Equal("0", CUtils.CalculateDeviceNamurStatus(Args("0", "0", "0", "0", "0", "0", "0"), m_Env))
        Assert.Equal("7", CUtils.CalculateDeviceNamurStatus(Args("0", "0", "0", "0", "0", "0", "1"), m_Env))
        Assert.Equal("4", CUtils.CalculateDeviceNamurStatus(Args("0", "0", "0", "0", "1", "1", "0"), m_Env))
        Assert.Equal("1", CUtils.CalculateDeviceNamurStatus(Args("0", "0", "0", "1", "1", "0", "1"), m_Env))
        Assert.Equal("3", CUtils.CalculateDeviceNamurStatus(Args("0", "0", "1", "1", "1", "1", "1"), m_Env))
        Assert.Equal("255", CUtils.CalculateDeviceNamurStatus(Args("0", "0", "0", "0", "0", "0"), m_Env))
    End Sub

    <Fact>
    Public Sub FormattedValueFollowsThePrintfFormatWithoutSpacesAndPassesTextOn()
        Assert.Equal("-0.50", CUtils.GetFormattedValue("-.5", "%6.2lf"))
        Assert.Equal("1235", CUtils.GetFormattedValue("1234.5678", "%3.0lf"))
        Assert.Equal(CStr(2.5), CUtils.GetFormattedValue("2.50", ""))
        Assert.Equal("n/a", CUtils.GetFormattedValue("n/a", "%2.3lf"))
    End Sub

End Class
