Imports PrFunc_ha45d001.Functions

Public Class CRangesTests

    ''' <summary>
    ''' A plain environment is enough for functions that show nothing and talk to no device.
    ''' </summary>
    Private ReadOnly m_Env As New CAppEnvironment

    <Fact>
    Public Sub BlockDistanceRangeAndDefaultRiseToTheMinimumOnlyWhenTheFlagIsClear()
        ' GetRange_BD: 0 minimum, 1 upper bound, 2 flag, 3 lower bound. GetDefault_BD: 0 value, 1 flag, 2 minimum.
        Assert.Equal("0.5..30", CRanges.GetRange_BD(Args("0.5", "30", "0", "0.2"), m_Env))
        ' With the flag set, the lower bound 0.2 replaces the minimum 0.5. With it clear, the
        ' range starts at the larger of the two: 0.5 against 0.2, then 0.8 against 0.5.
        Assert.Equal("0.2..30", CRanges.GetRange_BD(Args("0.5", "30", "1", "0.2"), m_Env))
        Assert.Equal("0.8..30", CRanges.GetRange_BD(Args("0.5", "30", "0", "0.8"), m_Env))
        ' A flag of 0 raises the default 0.2 to the minimum 0.5; a flag of 1 keeps 0.2.
        Assert.Equal("0.5", CRanges.GetDefault_BD(Args("0.2", "0", "0.5"), m_Env))
        Assert.Equal("0.2", CRanges.GetDefault_BD(Args("0.2", "1", "0.5"), m_Env))
    End Sub

    <Fact>
    Public Sub OutputFunctionsTableRowsAndUpperCaseFollowTheirArguments()
        ' Argument "2" allows the whole span 1..5, while "1" allows only the listed functions 1, 2
        ' and 5.
        Assert.Equal("1..5", CRanges.GetOutputFunctions(Args("2"), m_Env))
        Assert.Equal("1,2,5", CRanges.GetOutputFunctions(Args("1"), m_Env))

        ' The row index is the argument's name after two characters.
        Dim row() As IFunctionArgument = Args("", "4")
        ' "XY3" gives row 3. This is inside a table whose second argument is 4, but not one of 3,
        ' and a name with no index is never inside.
        CType(row(0), CFunctionArgument).Name = "XY3"
        Assert.True(CRanges.CheckIsInsideTable(row, m_Env))
        row(1).Value = "3"
        Assert.False(CRanges.CheckIsInsideTable(row, m_Env))
        CType(row(0), CFunctionArgument).Name = "X"
        Assert.False(CRanges.CheckIsInsideTable(row, m_Env))

        Dim text() As IFunctionArgument = Args("tag-a1")
        ' The value is upper-cased in place and the function returns True.
        Assert.True(CRanges.ConvertToUpperCase(text, m_Env))
        Assert.Equal("TAG-A1", text(0).Value)
    End Sub

    <Fact>
    Public Sub UpperBoundsTakeTheSmallerLimitAndSweepRangesFollowTheirSpanType()
        ' GetRange_AE: 0 maximum, 1 limit. GetRange_Frequency: 0 span type, 1 lower frequency, 2 upper frequency.
        Assert.Equal("0..10", CRanges.GetRange_AE(Args("12.5", "10"), m_Env))
        Assert.Equal("0..8", CRanges.GetRange_AE(Args("8", "10"), m_Env))
        ' Span type 0 builds the range from the upper frequency, type 1 from the lower one, and
        ' type 2 gives "0..0".
        Assert.Equal("8.525..9", CRanges.GetRange_Frequency(Args("0", "", "9.5"), m_Env))
        Assert.Equal("9.6..10.475", CRanges.GetRange_Frequency(Args("1", "9.1", ""), m_Env))
        Assert.Equal("0..0", CRanges.GetRange_Frequency(Args("2", "9.1", "9.5"), m_Env))
    End Sub

    <Fact>
    Public Sub ABlockingDistanceBelowItsMinimumIsRaisedAfterAWarningOnlyWhenTheFlagIsClear()
        ' SetValue_BD: 0 value, 1 flag, 2 minimum.
        Dim messages As New List(Of String)
        ' The environment records each message shown, so the test can count the warnings.
        Dim env As CAppEnvironment = Answering(messages)
        Dim low() As IFunctionArgument = Args("0.1", "0", "0.2")
        ' Only the clear-flag value below the minimum changes, raised to 0.2. The flagged 0.1 and
        ' the 0.3 above the minimum stay, so exactly one warning is shown.
        Assert.True(CRanges.SetValue_BD(low, env))
        Assert.Equal("0.2", low(0).Value)
        Dim flagged() As IFunctionArgument = Args("0.1", "1", "0.2")
        CRanges.SetValue_BD(flagged, env)
        Assert.Equal("0.1", flagged(0).Value)
        Dim above() As IFunctionArgument = Args("0.3", "0", "0.2")
        CRanges.SetValue_BD(above, env)
        Assert.Equal("0.3", above(0).Value)
        Assert.Equal({CExtraction.GetTranslatedString(env, "PrFunc_ha45d001", "msg_BD_SetToNearestValue")}, messages)
    End Sub

End Class
