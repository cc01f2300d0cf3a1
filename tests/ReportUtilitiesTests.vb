Imports Autodesk.AECC.Interop.Land

''' <summary>
''' Checks the formatting helpers directly, with no drawing open.
''' </summary>
Public Class ReportUtilitiesTests

    <Fact>
    Public Sub RoundingRulesAndTheSignOfNegatives()
        ' Normal rounds 2.345 to 2.35, Up raises 2.341 to 2.35, and Truncate cuts 2.349 to 2.34.
        Assert.Equal("2.35", RoundVal(2.345, 2, AeccRoundingType.aeccRoundingNormal))
        Assert.Equal("2.35", RoundVal(2.341, 2, AeccRoundingType.aeccRoundingUp))
        Assert.Equal("2.34", RoundVal(2.349, 2, AeccRoundingType.aeccRoundingTruncate))
        ' The sign style decides whether -2.31 reads (2.3) or -2.3.
        Assert.Equal("(2.3)", FormatDistance(-2.31, AeccDrawingUnitType.aeccMetric, 1, AeccRoundingType.aeccRoundingNormal, AeccSignType.aeccSignParentheses, False))
        Assert.Equal("-2.3", FormatDistance(-2.31, AeccDrawingUnitType.aeccMetric, 1, AeccRoundingType.aeccRoundingNormal, AeccSignType.aeccSignMinus, False))
    End Sub

    <Fact>
    Public Sub StationTextReadsBackWithTheIncrementAndRejectsOtherText()
        ' The part before "+" counts increments: 0 × 1000 + 123.45 gives 123.45.
        Assert.Equal(123.45, GetRawStation("0+123.45", 1000, Nothing), 6)
        ' A leading minus negates the whole station: -(1 × 100 + 23.45) gives -123.45.
        Assert.Equal(-123.45, GetRawStation("-1+23.45", 100, Nothing), 6)
        Assert.Equal(50.5, GetRawStation("50.5", 100, Nothing), 6)
        ' More than one "+", or a sign after it, throws FormatException.
        Assert.Throws(Of FormatException)(Function() GetRawStation("1+2+3", 100, Nothing))
        Assert.Throws(Of FormatException)(Function() GetRawStation("1+-5", 100, Nothing))
    End Sub
End Class
