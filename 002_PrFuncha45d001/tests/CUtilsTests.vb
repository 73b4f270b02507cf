Imports PrFunc_ha45d001.Functions
Imports System.Linq

Public Class CUtilsTests

    Private ReadOnly m_Env As New CAppEnvironment

    <Fact>
    Public Sub StatusBitIsSetOnceAndNamurStatusTakesTheLowestRaisedFlag()
        ' Bit 1 of 5 is set, giving 7; setting it again leaves 7, so the call is idempotent.
        Dim bits() As IFunctionArgument = Args("5", "1")
        Assert.True(CUtils.SetBitToPrm(bits, m_Env))
        Assert.Equal(7, bits(0).IntValue)
        CUtils.SetBitToPrm(bits, m_Env)
        Assert.Equal(7, bits(0).IntValue)

        ' All clear gives "0". Otherwise the lowest raised index decides: index 6 alone gives "7",
        ' 4 beats 5 with "4", 3 beats 4 and 6 with "1", and 2 beats the rest with "3".
        Assert.Equal("0", CUtils.CalculateDeviceNamurStatus(Args("0", "0", "0", "0", "0", "0", "0"), m_Env))
        Assert.Equal("7", CUtils.CalculateDeviceNamurStatus(Args("0", "0", "0", "0", "0", "0", "1"), m_Env))
        Assert.Equal("4", CUtils.CalculateDeviceNamurStatus(Args("0", "0", "0", "0", "1", "1", "0"), m_Env))
        Assert.Equal("1", CUtils.CalculateDeviceNamurStatus(Args("0", "0", "0", "1", "1", "0", "1"), m_Env))
        Assert.Equal("3", CUtils.CalculateDeviceNamurStatus(Args("0", "0", "1", "1", "1", "1", "1"), m_Env))
        ' Six arguments instead of seven give "255".
        Assert.Equal("255", CUtils.CalculateDeviceNamurStatus(Args("0", "0", "0", "0", "0", "0"), m_Env))
    End Sub

    <Fact>
    Public Sub FormattedValueFollowsThePrintfFormatWithoutSpacesAndPassesTextOn()
        ' Width padding is dropped while the precision stays: "-.5" becomes "-0.50", and 1234.5678
        ' rounds to "1235".
        Assert.Equal("-0.50", CUtils.GetFormattedValue("-.5", "%6.2lf"))
        Assert.Equal("1235", CUtils.GetFormattedValue("1234.5678", "%3.0lf"))
        ' An empty format hands back the number as CStr writes it, with the current culture's
        ' separator. Text that is not a number passes unchanged.
        Assert.Equal(CStr(2.5), CUtils.GetFormattedValue("2.50", ""))
        Assert.Equal("n/a", CUtils.GetFormattedValue("n/a", "%2.3lf"))
    End Sub

    <Fact>
    Public Sub SynchronizingUnitsSkipsTheValuesReadSinceAndClearsTheMask()
        ' 0 unit table, 1 unit, 2 previous unit, 3 mask, 4.. values: bit 0 of the mask keeps the first (ft from m).
        Dim synchronized() As IFunctionArgument = Args("LengthUnitTable", "44", "45", "1", "10", "0.5")
        ' Bit 0 of the mask leaves "10" as it was read, and only 0.5 is converted from m to ft.
        ' The mask is then cleared and the previous unit set to the current unit 44.
        Assert.True(CUtils.SynchronizeUnits(synchronized, m_Env))
        Assert.Equal("10", synchronized(4).Value)
        Assert.Equal(0.5 / 0.3048, synchronized(5).DoubleValue, 9)
        Assert.Equal("0", synchronized(3).Value)
        Assert.Equal("44", synchronized(2).Value)
    End Sub

    <Fact>
    Public Sub TheRangeValuesFollowTheConversionUnitOnlyWithAConversionOutput()
        ' 0-2 unit header, 3 and 4 range values, 5 output function, 6-35 table values (l from m3).
        Dim values = Function(a_Function As String) Args({"VolumeUnitTable", "41", "43", "1", "2", a_Function}.Concat(Enumerable.Repeat("1", 30)).ToArray())
        ' Output function 3 converts both range values and all 30 table values by 1000, from m3 to
        ' l. Output function 1 leaves every value, including the table, untouched.
        Dim conversion() As IFunctionArgument = values("3")
        Assert.True(CUtils.DoUnitConversionIfFunctionConv(conversion, m_Env))
        Assert.Equal({"1000", "2000", "3", "1000", "1000"}, {conversion(3).Value, conversion(4).Value, conversion(5).Value, conversion(6).Value, conversion(35).Value})
        Dim level() As IFunctionArgument = values("1")
        CUtils.DoUnitConversionIfFunctionConv(level, m_Env)
        Assert.Equal({"1", "2", "1", "1000", "1000"}, {level(3).Value, level(4).Value, level(5).Value, level(6).Value, level(35).Value})
    End Sub

    <Fact>
    Public Sub LengthValuesLeaveTheFirstTwoOutForDeviceTypesThreeToFive()
        ' 0-2 unit header (mm from m), 3-62 values, 63 device type.
        Dim values = Function(a_Type As String) Args({"LengthUnitTable", "49", "45"}.Concat(Enumerable.Repeat("1", 60)).Concat({a_Type}).ToArray())
        ' Device type 3 leaves arguments 3 and 4 unconverted and multiplies the rest by 1000. Type
        ' 1 converts all 60, and the type argument itself never changes.
        Dim typeThree() As IFunctionArgument = values("3")
        Assert.True(CUtils.DoLengthUnitConversion(typeThree, m_Env))
        Assert.Equal({"1", "1", "1000", "1000", "3"}, {typeThree(3).Value, typeThree(4).Value, typeThree(5).Value, typeThree(62).Value, typeThree(63).Value})
        Dim typeOne() As IFunctionArgument = values("1")
        CUtils.DoLengthUnitConversion(typeOne, m_Env)
        Assert.Equal({"1000", "1000", "1000", "1"}, {typeOne(3).Value, typeOne(4).Value, typeOne(62).Value, typeOne(63).Value})
    End Sub

    <Fact>
    Public Sub TheDeviceCheckWarnsOfflineAndTheQuestionTakesTheUsersAnswer()
        Dim messages As New List(Of String)
        ' The queued answers OK, Yes and No are consumed in order by the three dialogs that
        ' follow.
        Dim env As CAppEnvironment = Answering(messages, DialogResult.OK, DialogResult.Yes, DialogResult.No)
        ' Without communication the check shows its second argument and returns False, which uses
        ' up the OK answer.
        Assert.False(CUtils.IsDeviceConnected(Args("", "Not connected"), env))
        ' Once the simulated transmitter is attached as communication, the same check returns True
        ' and shows nothing.
        env.Communication = New Transmitter.CTransmitterCommunication(New Transmitter.CTransmitter(IO.Path.Combine(env.AppPath, "XMLData", "DTMDataModel.xml")), Nothing)
        Assert.True(CUtils.IsDeviceConnected(Args("", "Not connected"), env))
        ' 0 caption, 1 question.
        Assert.True(CUtils.Show_AreYouSure(Args("Caption", "Sure?"), env))
        Assert.False(CUtils.Show_AreYouSure(Args("Caption", "Sure?"), env))
        Assert.Equal({"Not connected", "Sure?", "Sure?"}, messages)
    End Sub

End Class
