Imports System.Drawing

Public Class MathTests

    Private ReadOnly math As clMath = IoCServiceLocator.GetRdMath()

    <Fact>
    Public Sub MathHelpers()
        ' 3665 seconds is 1 h 1 min 5 s; the default form pads each part to two digits, and in the
        ' format passed next the backslashes make h, m and s literal letters.
        Assert.Equal("01:01:05", math.ConvertSecondsToTime(3665))
        Assert.Equal("1h01m05s", math.ConvertSecondsToTime(3665, "h\hmm\mss\s"))
        ' Both "." and "," are accepted as the decimal separator, so either spelling converts to
        ' the same value.
        Assert.Equal(1.5, math.ConvertStrToDbl("1.5"))
        Assert.Equal(1.5, math.ConvertStrToDbl("1,5"))
        ' In a mixed number the minus sign covers the whole value: -(10 + 1/4) = -10.25.
        Assert.Equal(-10.25, math.ConvertFractionToDbl("-10 1/4"))
        Assert.True(math.IsNumeric("1,5"))
        Assert.False(math.IsNumeric("1a"))
        Assert.Equal(6, math.GreatestCommonDivisor(12, 18))
        Assert.Equal(System.Math.PI, math.GetDegToRadValue(180))
        Assert.Equal(180, math.GetRadToDegValue(System.Math.PI))
        ' Numbers map to column letters from 1: 26 is "Z" and 27 wraps to "AA"; letters read back
        ' case-insensitively, "ab" = 1×26 + 2 = 28.
        Assert.Equal("AA", math.GetAlphaFromInteger(27))
        Assert.Equal(28, math.GetIntegerFromAlpha("ab"))
        Assert.Equal("AA", math.IncrementAlpha("Z", 1))
        ' The angle between the x and y unit vectors is π/2, compared to nine decimals.
        Assert.Equal(System.Math.PI / 2, math.GetAngleBetweenToVectors({1, 0, 0}, {0, 1, 0}), 9)
    End Sub

    <Fact>
    Public Sub FractionTextEdgeCases()
        Assert.Equal(0.25, math.ConvertFractionToDbl("1/4"))
        Assert.Equal(10, math.ConvertFractionToDbl("10"))
        ' Empty or non-numeric text gives 0 rather than an exception.
        Assert.Equal(0, math.ConvertFractionToDbl(""))
        Assert.Equal(0, math.ConvertFractionToDbl("a/b"))
    End Sub

    <Fact>
    Public Sub NearestFractions()
        Dim numerator, denominator, integerPart As Long
        ' The result is True only when the fraction is exact; for 1/3 + 0.0001 it is False, yet
        ' the nearest fraction 1/3 is still returned.
        Assert.True(math.GetFraction(-0.75, 3, numerator, denominator))
        Assert.Equal({-3L, 4L}, {numerator, denominator})
        Assert.False(math.GetFraction(1 / 3 + 0.0001, 3, numerator, denominator))
        Assert.Equal({1L, 3L}, {numerator, denominator})

        denominator = 4
        ' With a fixed denominator the numerator is the rounded product: 0.75×4 = 3 exactly gives
        ' True, 0.4×4 = 1.6 rounds to 2 and gives False, and a zero denominator gives False.
        Assert.True(math.GetFractionWithDenumerator(0.75, numerator, denominator))
        Assert.Equal(3, numerator)
        Assert.False(math.GetFractionWithDenumerator(0.4, numerator, denominator))
        Assert.Equal(2, numerator)
        denominator = 0
        Assert.False(math.GetFractionWithDenumerator(0.4, numerator, denominator))

        denominator = 4
        ' The integer part is split off first and keeps the sign: 2.3 gives 2 and 0.3×4 = 1.2 → 1,
        ' while -2.7 gives -2 and -0.7×4 = -2.8 → -3, both False as neither is exact.
        Assert.True(math.GetFractionWithDenumeratorAndIntegerPart(2.75, integerPart, numerator, denominator))
        Assert.Equal({2L, 3L}, {integerPart, numerator})
        Assert.False(math.GetFractionWithDenumeratorAndIntegerPart(2.3, integerPart, numerator, denominator))
        Assert.Equal({2L, 1L}, {integerPart, numerator})
        Assert.True(math.GetFractionWithDenumeratorAndIntegerPart(-2.75, integerPart, numerator, denominator))
        Assert.Equal({-2L, -3L}, {integerPart, numerator})
        Assert.False(math.GetFractionWithDenumeratorAndIntegerPart(-2.7, integerPart, numerator, denominator))
        Assert.Equal({-2L, -3L}, {integerPart, numerator})
        Assert.False(math.GetFractionWithDenumerator(-0.7, numerator, denominator))
        Assert.Equal(-3, numerator)
    End Sub

    <Fact>
    Public Sub ColumnLettersAtTheirBounds()
        ' Up to four letters are handled: 702 = 26 + 26² is "ZZ" and 475254 = 26 + 26² + 26³ + 26⁴
        ' is "ZZZZ"; 0 or anything larger gives "?", and five letters or a blank read back as -1.
        Assert.Equal("Z", math.GetAlphaFromInteger(26))
        Assert.Equal("ZZ", math.GetAlphaFromInteger(702))
        Assert.Equal("AAA", math.GetAlphaFromInteger(703))
        Assert.Equal("ZZZZ", math.GetAlphaFromInteger(475254))
        Assert.Equal("?", math.GetAlphaFromInteger(0))
        Assert.Equal("?", math.GetAlphaFromInteger(475255))
        Assert.Equal(475254, math.GetIntegerFromAlpha("ZZZZ"))
        Assert.Equal(-1, math.GetIntegerFromAlpha("AAAAA"))
        Assert.Equal(-1, math.GetIntegerFromAlpha(" "))
        Assert.Equal("Z", math.IncrementAlpha("AA", -1))
        ' Stepping back from "A" reaches 0, which is out of range, so "?" is returned.
        Assert.Equal("?", math.IncrementAlpha("A", -1))
    End Sub

    <Fact>
    Public Sub TangentPointsAndCircleIntersections()
        ' For the unit circle at the origin and the point (2, 0) the tangent points lie at x =
        ' r²/d = 0.5 and y = ±√(1 − 0.25), the negative one first.
        Dim tangents As PointF() = math.GetTangentePointsByExtPoint(New PointF(0, 0), 1, New PointF(2, 0))
        Assert.Equal(0.5, tangents(0).X, 5)
        Assert.Equal(-System.Math.Sqrt(0.75), tangents(0).Y, 5)
        Assert.Equal(System.Math.Sqrt(0.75), tangents(1).Y, 5)
        ' A zero radius returns the centre twice.
        Assert.Equal({New PointF(3, 4), New PointF(3, 4)}, math.GetTangentePointsByExtPoint(New PointF(3, 4), 0, New PointF(9, 9)))

        ' Centers at different heights take the first branch.
        Dim crossing As PointF() = math.IntersectionOfTwoCircles(New PointF(0, 0), 1, New PointF(1, 1), 1)
        ' Unit circles centred at (0, 0) and (1, 1) meet at (0, 1) and (1, 0), in that order.
        Assert.Equal(0, crossing(0).X, 5)
        Assert.Equal(1, crossing(0).Y, 5)
        Assert.Equal(1, crossing(1).X, 5)
        Assert.Equal(0, crossing(1).Y, 5)
        ' Centres √50 apart with radii 1 and 1 cannot meet, and the points come back as NaN rather
        ' than raising an error.
        Assert.True(Single.IsNaN(math.IntersectionOfTwoCircles(New PointF(0, 0), 1, New PointF(5, 5), 1)(0).X))
    End Sub

End Class
