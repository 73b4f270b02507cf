Imports PrFunc_ha45d001.Functions

Public Class CRangesTests

    Private ReadOnly m_Env As New CAppEnvironment

    <Fact>
    Public Sub BlockDistanceRangeAndDefaultRiseToTheMinimumOnlyWhenTheFlagIsClear()
        ' GetRange_BD: 0 minimum, 1 upper bound, 2 flag, 3 lower bound. GetDefault_BD: 0 value, 1 flag, 2 minimum.
        Assert.Equal("0.5..30", CRanges.GetRange_BD(Args("0.5", "30", "0", "0.2"), m_Env))
        Assert.Equal("0.2..30", CRanges.GetRange_BD(Args("0.5", "30", "1", "0.2"), m_Env))
        Assert.Equal("0.8..30", CRanges.GetRange_BD(Args("0.5", "30", "0", "0.8"), m_Env))
        Assert.Equal("0.5", CRanges.GetDefault_BD(Args("0.2", "0", "0.5"), m_Env))
        Assert.Equal("0.2", CRanges.GetDefault_BD(Args("0.2", "1", "0.5"), m_Env))
    End Sub

    <Fact>
    Public Sub OutputFunctionsTableRowsAndUpperCaseFollowTheirArguments()
        Assert.Equal("1..5", CRanges.GetOutputFunctions(Args("2"), m_Env))
        Assert.Equal("1,2,5", CRanges.GetOutputFunctions(Args("1"), m_Env))

        ' The row index is the argument's name after two characters.
        Dim row() As IFunctionArgument = Args("", "4")
        CType(row(0), CFunctionArgument).Name = "XY3"
        Assert.True(CRanges.CheckIsInsideTable(row, m_Env))
        row(1).Value = "3"
        Assert.False(CRanges.CheckIsInsideTable(row, m_Env))
        CType(row(0), CFunctionArgument).Name = "X"
        Assert.False(CRanges.CheckIsInsideTable(row, m_Env))

        Dim text() As IFunctionArgument = Args("tag-a1")
        Assert.True(CRanges.ConvertToUpperCase(text, m_Env))
        Assert.Equal("TAG-A1", text(0).Value)
    End Sub

End Class
