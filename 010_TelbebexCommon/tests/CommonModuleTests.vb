Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Xunit

Public Class CommonModuleTests

    ' Prices and totals are rounded half away from zero; 2.675 is stored a little below the half as a
    ' Double and must still round up.
    <Theory>
    <InlineData(2.675, 2, 2.68)>
    Public Sub MIRoundRoundsHalfAwayFromZero(ByVal value As Double, ByVal digits As Integer, ByVal expected As Double)
        Assert.Equal(expected, MIRound(value, digits))
    End Sub

    <Fact>
    Public Sub MIRoundUpRaisesToTheNextStep()
        Assert.Equal(1.24, MIRoundUp(1.231, 2))
        Assert.Equal(1.23, MIRoundUp(1.23, 2))
    End Sub

    ' Texts are cut to the length of their database column; a missing value is an empty text.
    <Fact>
    Public Sub TruncateCutsToTheColumnLength()
        Assert.Equal("abc", Truncate("abcdef", 3))
        Assert.Equal("ab", Truncate("ab", 255))
        Assert.Equal(String.Empty, Truncate(Nothing, 10))
        Assert.Equal(String.Empty, Truncate(DBNull.Value, 10))
    End Sub

    <Fact>
    Public Sub NumberToTextWritesDollarsAndCents()
        Assert.Equal("One hundred twenty-three dollars and 45 cents", NumberToText.Convert(123.45, TLanguage.English, TCountry.USA))
        Assert.Equal("Two thousand one dollars and 00 cents", NumberToText.Convert(2001, TLanguage.English, TCountry.USA))
    End Sub

    <Fact>
    Public Sub NumberToTextWritesBulgarianLeva()
        Assert.Equal("Двадесет и един лв. и 05 ст.", NumberToText.Convert(21.05, TLanguage.Bulgarian, TCountry.Bulgaria))
        Assert.Equal("Хиляда и сто лв. и 00 ст.", NumberToText.Convert(1100, TLanguage.Bulgarian, TCountry.Bulgaria))
        Assert.Equal("Две хиляди сто и пет лв. и 50 ст.", NumberToText.Convert(2105.5, TLanguage.Bulgarian, TCountry.Bulgaria))
    End Sub

End Class
