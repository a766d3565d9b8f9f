Imports System.Drawing
Imports System.Windows.Forms

Public Class clMath
    Implements IMath

    Private Sub New()
    End Sub
    Private Shared instance As clMath
    ''' <summary>
    ''' Only GetInstance creates the object; the first call builds it and later calls return the
    ''' same one.
    ''' </summary>
    Friend Shared Function GetInstance() As clMath
        If instance Is Nothing Then
            instance = New clMath()
        End If
        Return instance
    End Function


    ''' <summary>
    ''' Conversion de _lgSeconds en secondes en format hh:mm:ss
    ''' </summary>
    ''' <param name="_lgSeconds">Valeur e converir en secondes</param>
    ''' <param name="_Format">Formatage de l'affichage</param>
    ''' <returns>Une représentation htxt de la valeur case hh:mm:ss</returns>
    ''' <remarks>
    '''      Le format par défaut "hh:mm:ss" peut être remplacés par ces formats numériques
    '''      Par exemple :
    '''      0       --> 00         =>    ConvertSecondsToTime(_lgSeconds, "0")
    '''      0       --> 00s        =>    ConvertSecondsToTime(_lgSeconds, "0\s")
    '''      3665    --> 61m05s     =>    ConvertSecondsToTime(_lgSeconds, "m\mss\s")
    '''      3665    --> 1h01m05s   =>    ConvertSecondsToTime(_lgSeconds, "h\hmm\mss\s")
    ''' </remarks>
    Public Function ConvertSecondsToTime(_lgSeconds As Long, Optional _Format As String = "") As String Implements IMath.ConvertSecondsToTime
        Try
            ' TimeSpan.FromSeconds throws OverflowException beyond the TimeSpan range. An empty
            ' format gives the constant form, e.g. 3665 as "01:01:05" and 90000 as "1.01:00:00".
            ' Literal characters in a custom format need a backslash, as in the examples.
            Dim dtSec As TimeSpan = TimeSpan.FromSeconds(_lgSeconds)

            Return dtSec.ToString(_Format)
        Catch ex As ArgumentException
            Throw
        Catch ex As OverflowException
            Throw
        Catch ex As FormatException
            Throw
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Convertie une valeur string en double en s'occupant du séparateurs décimaux
    ''' </summary>
    ''' <param name="_stValue">La valeur string à convertir</param>
    ''' <returns>Un double</returns>
    ''' <remarks></remarks>
    Function ConvertStrToDbl(_stValue As String) As Double Implements IMath.ConvertStrToDbl
        Try
            Dim DbValue As Double
            Dim Sep As String = GetCurrencyDecimalSeparator()
            ' Both "." and "," become the culture's separator, so either is read as the decimal
            ' point and neither can act as a thousands mark. Null input throws from Replace.
            _stValue = _stValue.Replace(".", Sep)
            _stValue = _stValue.Replace(",", Sep)
            DbValue = Convert.ToDouble(_stValue)
            Return DbValue
        Catch ex As OverflowException
            Throw
        Catch ex As FormatException
            Throw
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    '''     Convertie une valeur string "fraction" en double 
    ''' </summary>
    ''' <param name="stValue">La valeur string "fraction" eà convertir</param>
    ''' <returns>Un double</returns>
    ''' <remarks>
    ''' Exemples : 10 1/4     -10 1/4     1/4     10.0
    ''' </remarks>
    Public Function ConvertFractionToDbl(ByVal stValue As String) As Double Implements IMath.ConvertFractionToDbl
        Dim Signe As Integer
        Dim IntegerPart As String = String.Empty
        Dim Numerator As String = String.Empty

        Dim dbNumerator, dbDenominator, dbIntegerPart, dbResult As Double

        Dim SplitIntegerPart() As String
        Dim SplitFraction() As String

        Try
            If String.IsNullOrEmpty(stValue) Then
                Return 0
            End If
            ' Recup du Signe        
            Signe = If(stValue.Trim().StartsWith("-"), -1, 1)
            stValue = stValue.Trim()


            ' Splitting on the sign characters and spaces drops the sign and separates the whole
            ' part from the fraction: "-10 1/4" gives {"10", "1/4"}. Any other count leaves both
            ' parts empty, which ends as 0.
            SplitIntegerPart = stValue.Split(New Char() {"-"c, "+"c, " "c}, StringSplitOptions.RemoveEmptyEntries)
            Dim count = SplitIntegerPart.Count()
            If count = 2 Then
                IntegerPart = SplitIntegerPart(0)
                Numerator = SplitIntegerPart(1)
            ElseIf count = 1 Then
                Numerator = SplitIntegerPart(0)
            End If

            ' Unparsable text yields 0 rather than an exception, but an OverflowException from
            ' ToDecimal is not caught here and still propagates. Parsing uses the current culture
            ' with no separator replacement.
            Try
                SplitFraction = Numerator.Split(New Char() {"/"c})
                If SplitFraction.Count() = 2 Then
                    dbNumerator = Convert.ToDouble(Convert.ToDecimal(SplitFraction(0)))
                    dbDenominator = Convert.ToDouble(Convert.ToDecimal(SplitFraction(1)))
                    If String.IsNullOrEmpty(IntegerPart) Then
                        dbIntegerPart = 0
                    Else
                        dbIntegerPart = Convert.ToDouble(Convert.ToDecimal(IntegerPart))
                    End If
                    ' A zero denominator gives Infinity or NaN here, not an exception, because the
                    ' division is on Double.
                    dbResult = dbNumerator / dbDenominator
                    dbResult += dbIntegerPart
                Else
                    dbResult = Convert.ToDouble(Convert.ToDecimal(IntegerPart + Numerator))
                End If
            Catch eex As FormatException
                dbResult = 0
            Catch nreex As NullReferenceException
                dbResult = 0
            End Try

            Return dbResult * Signe
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Recherche la fraction la plus simple correspondant à une valeur
    ''' </summary>
    ''' <param name="_dbValue">La valeur à convertir</param>
    ''' <param name="_inPrecision">Nombre de décimales pour la comparaison</param>
    ''' <param name="_lgNumerator">Le numérateur trouvé</param>
    ''' <param name="_lgDenonimator">Le dénominateur trouvé</param>
    ''' <returns>True si la fraction est exacte à 12 décimales</returns>
    ''' <remarks></remarks>
    Public Function GetFraction(ByVal _dbValue As Double, ByVal _inPrecision As Integer, ByRef _lgNumerator As Long, ByRef _lgDenonimator As Long) As Boolean
        Try
            Dim inSign As Integer = Math.Sign(_dbValue)
            _dbValue = Math.Abs(_dbValue)
            _lgNumerator = 0
            _lgDenonimator = 1
            ' The numerator grows while the fraction is too small and the denominator while it is
            ' too large, until they agree at _inPrecision decimals. For 0.75 at 3 decimals the
            ' steps are 0/1, 1/1, 1/2, 2/2, 2/3, 3/3, 3/4. The iteration count grows with
            ' numerator plus denominator. Math.Round rejects a precision outside 0 to 15.
            Do
                Dim dbDiff As Double = Math.Round(_dbValue - _lgNumerator / _lgDenonimator, _inPrecision)
                Select Case True
                    Case dbDiff > 0
                        _lgNumerator += 1
                    Case dbDiff < 0
                        _lgDenonimator += 1
                    Case dbDiff = 0
                        If Math.Round(_dbValue, 12) = Math.Round(_lgNumerator / _lgDenonimator, 12) Then
                            _lgNumerator = inSign * _lgNumerator
                            Return True
                        End If
                        ' The fraction is not exact at 12 decimals, but the approximation is still
                        ' returned through the ByRef arguments.
                        _lgNumerator = inSign * _lgNumerator
                        Return False
                End Select
            Loop
        Catch ex As ArgumentOutOfRangeException
            Throw
        Catch ex As OverflowException
            Throw
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Retourne le plus grand commun diviseur de deux entiers
    ''' </summary>
    ''' <param name="a"></param>
    ''' <param name="b"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GreatestCommonDivisor(a As Integer, b As Integer) As Integer
        ' Euclid's algorithm: (12, 18) goes (18, 12), (12, 6), (6, 0) and gives 6. Mod keeps the
        ' sign of the dividend, so (4, -6) gives -2, and (0, 0) gives 0.
        Return If(b = 0, a, GreatestCommonDivisor(b, a Mod b))
    End Function

    ''' <summary>
    ''' Recherche le numérateur d'une valeur pour un dénominateur donné
    ''' </summary>
    ''' <param name="_dbValue">La valeur à convertir</param>
    ''' <param name="_lgNumerator">Le numérateur trouvé</param>
    ''' <param name="_lgDenonimator">Le dénominateur imposé</param>
    ''' <returns>True si la fraction est exacte à 6 décimales</returns>
    ''' <remarks></remarks>
    Public Function GetFractionWithDenumerator(ByVal _dbValue As Double, ByRef _lgNumerator As Long, ByRef _lgDenonimator As Long) As Boolean
        Try
            _lgNumerator = 0
            ' A denominator below 1 returns False with the numerator at 0. The denominator is
            ' never changed.
            If _lgDenonimator < 1 Then
                Return False
            End If
            Dim dbLastDiff As Double = 1.0E+12
            Dim dbDiff As Double
            Dim blPassed As Boolean = False
            ' The numerator moves away from zero, toward the value, until it passes the value, then
            ' steps back. The search ends on the nearest numerator, the one nearer zero on a tie.
            ' With denominator 4, 0.4 gives 2, 0.3 gives 1, 0.375 gives 1 and -0.7 gives -3, all
            ' returning False.
            Dim inSign As Integer = Math.Sign(_dbValue)
            Do
                dbDiff = Math.Round(_dbValue - _lgNumerator / _lgDenonimator, 6)
                Select Case dbDiff * inSign
                    Case Is > 0
                        _lgNumerator += inSign
                        If blPassed Then
                            If dbLastDiff < Math.Abs(dbDiff) Then
                                Return False
                            End If
                        End If
                    Case Is < 0
                        _lgNumerator -= inSign
                        If blPassed Then
                            Return False
                        End If
                        blPassed = True
                        dbLastDiff = Math.Abs(dbDiff)
                    Case 0
                        Return True
                End Select
            Loop
        Catch ex As ArgumentOutOfRangeException
            Throw
        Catch ex As OverflowException
            Throw
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Recherche la partie entière et le numérateur d'une valeur pour un dénominateur donné
    ''' </summary>
    ''' <param name="Value">La valeur à convertir</param>
    ''' <param name="IntegerPart">La partie entière trouvée</param>
    ''' <param name="Numerator">Le numérateur trouvé</param>
    ''' <param name="Denonimator">Le dénominateur imposé</param>
    ''' <returns>True si la fraction est exacte à 6 décimales</returns>
    ''' <remarks></remarks>
    Public Function GetFractionWithDenumeratorAndIntegerPart(ByVal Value As Double, ByRef IntegerPart As Long, ByRef Numerator As Long, ByRef Denonimator As Long) As Boolean
        Try
            Numerator = 0
            ' The whole part is truncated toward zero and set before any check, so it is valid
            ' even on a False return. 2.75 gives 2 and 0.75, then 3 with denominator 4; -2.75
            ' gives -2 and -0.75. CLng overflows for values beyond the Long range.
            IntegerPart = CLng(Math.Truncate(Value))
            Value -= IntegerPart
            If Denonimator < 1 Then
                Return False
            End If
            Dim dbLastDiff As Double = 1.0E+12
            Dim dbDiff As Double
            Dim blPassed As Boolean = False
            ' As in GetFractionWithDenumerator, the numerator moves away from zero, toward the value.
            Dim inSign As Integer = Math.Sign(Value)
            Do
                dbDiff = Math.Round(Value - Numerator / Denonimator, 6)
                Select Case dbDiff * inSign
                    Case Is > 0
                        Numerator += inSign
                        If blPassed Then
                            If dbLastDiff < Math.Abs(dbDiff) Then
                                Return False
                            End If
                        End If
                    Case Is < 0
                        Numerator -= inSign
                        If blPassed Then
                            Return False
                        End If
                        blPassed = True
                        dbLastDiff = Math.Abs(dbDiff)
                    Case 0
                        Return True
                End Select
            Loop
        Catch ex As ArgumentOutOfRangeException
            Throw
        Catch ex As OverflowException
            Throw
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Retourne la valeur convertie de radian en degre
    ''' </summary>
    ''' <param name="_dbValue">Valeur en radian</param>
    ''' <returns>La valeur en degre</returns>
    ''' <remarks></remarks>
    Public Function GetRadToDegValue(ByVal _dbValue As Double) As Double Implements IMath.GetRadToDegValue
        Try
            Return _dbValue * 180 / Math.PI
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Retourne la valeur convertie de degre en radian
    ''' </summary>
    ''' <param name="_dbValue">Valeur en degre</param>
    ''' <returns>La valeur en radian</returns>
    ''' <remarks></remarks>
    Public Function GetDegToRadValue(ByVal _dbValue As Double) As Double Implements IMath.GetDegToRadValue
        Try
            Return _dbValue * Math.PI / 180
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Renvoie True si le texte peut etre evalue comme nombre
    ''' </summary>
    ''' <param name="_stValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function IsNumeric(_stValue As String) As Boolean
        Try
            Dim Sep As String = GetCurrencyDecimalSeparator()
            _stValue = _stValue.Replace(".", Sep)
            _stValue = _stValue.Replace(",", Sep)
            ' The call is fully qualified because an unqualified IsNumeric here would bind to this
            ' method and recurse. Replacing both marks first keeps this test in step with
            ' ConvertStrToDbl.
            Return Microsoft.VisualBasic.IsNumeric(_stValue)
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Retourne le séparateur decimal de la langue systeme
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>La méthode groupSeparateor et  decimalSeparateor du System.Thread.CurrentThread.CurrentCulture.NumberFormat sont fausses
    ''' Elle inverses ces deux valeurs
    ''' Autre solutionCultureInfo.CurrentCulture.NumberFormat
    ''' </remarks>
    <NoModify(enmDevelopper.BELTAFEN, "Contournement des bugs en Francais suisse et autre qui ne retourne pas le bon séparateur décimal")>
    Function GetCurrencyDecimalSeparator() As String Implements IMath.GetCurrencyDecimalSeparator
        Try
            ' Formatting 1.5 with the current culture yields "1.5" or "1,5", so the character at
            ' index 1 is the decimal separator the culture really uses.
            Return (1.5).ToString.Substring(1, 1)
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Retourne un caractere en fonction du chiffre donné (1=A, 26=Z, 27=AA)
    ''' </summary>
    ''' <param name="inValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetAlphaFromInteger(inValue As Integer) As String Implements IMath.GetAlphaFromInteger
        Dim stValue As String
        Try
            ' 475254 is ZZZZ, the largest four-letter code: 26 + 26^2 + 26^3 + 26^4. Zero,
            ' negatives and anything larger return "?".
            If inValue <= 0 OrElse inValue > 475254 Then
                ' La valeur max possible pour une colonne dans un classeur Excel est XFD
                '      A    Z     AA    AZ     BA      ZZ    AAA     AAZ     ABA
                '      1    26    27    52     53     702    703    728    729  
                '            A    B     C     D      E       F      G      H
                Return "?"
            End If

            ' This is bijective base 26. Each higher letter is counted only above the end of the
            ' previous block (26, 702, 18278), so 27 gives AA, 702 gives ZZ and 703 gives AAA.
            Dim i1 As Integer = (inValue - 1) Mod 26
            Dim i2 As Integer = -1
            Dim i3 As Integer = -1
            Dim i4 As Integer = -1

            If inValue > 26 Then
                i2 = CInt((Math.Truncate((inValue - 27) / 26)) Mod 26)
            End If
            If inValue > 702 Then
                i3 = CInt((Math.Truncate((inValue - 703) / 26 ^ 2)) Mod 26)
            End If
            If inValue > 18278 Then
                i4 = CInt((Math.Truncate((inValue - 18279) / 26 ^ 3)) Mod 26)
            End If

            stValue = Chr(65 + i1)

            If i2 > -1 Then stValue = Chr(65 + i2) & stValue
            If i3 > -1 Then stValue = Chr(65 + i3) & stValue
            If i4 > -1 Then stValue = Chr(65 + i4) & stValue
            Return stValue

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Retourne un chiffre en fonction d'un mot
    ''' </summary>
    ''' <param name="stValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetIntegerFromAlpha(stValue As String) As Integer Implements IMath.GetIntegerFromAlpha
        'A=1  Z=26'
        'AA=27  AB=28     
        Dim v1, v2, v3, v4 As Integer
        Dim iResult As Integer
        Try
            stValue = stValue.ToUpper()
            stValue = stValue.Trim()
            ' Length is checked after trimming, and empty input or more than four letters gives
            ' -1. Weights from the right are 1, 26, 676 and 17576, so "AB" gives 2 + 26 = 28.
            If stValue.Length > 4 Or stValue.Length = 0 Then
                Return -1
            End If
            v1 = Asc(stValue.Substring(stValue.Length - 1, 1)) - 64
            v2 = -1
            If stValue.Length > 1 Then v2 = Asc(stValue.Substring(stValue.Length - 2, 1)) - 64
            v3 = -1
            If stValue.Length > 2 Then v3 = Asc(stValue.Substring(stValue.Length - 3, 1)) - 64
            v4 = -1
            If stValue.Length > 3 Then v4 = Asc(stValue.Substring(stValue.Length - 4, 1)) - 64

            iResult = v1
            If v2 > 0 Then iResult += v2 * 26
            If v3 > 0 Then iResult += v3 * 26 * 26
            If v4 > 0 Then iResult += v4 * 26 * 26 * 26
            Return iResult

        Catch ex As Exception
            Throw
        End Try


    End Function


    ''' <summary>
    ''' Réalise un incrément sur un mot 
    '''  Exemple : A + 1 = B       Z + 1 = AA       AA - 1 = Z
    ''' </summary>
    ''' <param name="_stValue"></param>
    ''' <param name="_Step"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function IncrementAlpha(_stValue As String, _Step As Integer) As String
        Dim i As Integer
        Try
            ' Results outside 1 to 475254 come back as "?", so "A" with step -1 gives "?".
            i = GetIntegerFromAlpha(_stValue)
            i += _Step
            _stValue = GetAlphaFromInteger(i)
            Return _stValue
        Catch ex As Exception
            Throw
        End Try


    End Function
    ' La formule optimisée:
    '   cos[a] = (v1.v2) / (|v1x||v2|)
    ''' <summary>
    ''' Retourne l'angle entre deux vecteurs
    ''' </summary>
    ''' <param name="_Vector1"></param>
    ''' <param name="_Vector2"></param>
    ''' <returns>Un double</returns>
    ''' <remarks>La formule optimisée:
    ''' cos[a] = (v1.v2) / (|v1x||v2|) 
    '''  </remarks>
    Function GetAngleBetweenToVectors(_Vector1() As Double, _Vector2() As Double) As Double Implements IMath.GetAngleBetweenToVectors

        Dim u, v, w, x, y, z As Double
        Dim angle As Double

        u = _Vector1(0)
        v = _Vector1(1)
        w = _Vector1(2)
        x = _Vector2(0)
        y = _Vector2(1)
        z = _Vector2(2)
        ' The result is in radians, from 0 to pi; (1,0,0) and (0,1,0) give pi/2. Only the first
        ' three elements are read, and each array needs at least three. A zero vector divides by
        ' zero and gives NaN.
        angle = Math.Acos((u * x + v * y + w * z) / Math.Sqrt((u ^ 2 + v ^ 2 + w ^ 2) * (x ^ 2 + y ^ 2 + z ^ 2)))

        Return angle
    End Function


    ''' <summary>
    ''' Return Tangente point of _PointCenter from extPoint to Circle 
    ''' </summary>
    ''' <param name="_PointCenter"></param>
    ''' <param name="_Radius"></param>
    ''' <param name="_PointExt"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetTangentePointsByExtPoint(_PointCenter As PointF, _Radius As Single, _PointExt As PointF) As PointF() Implements IMath.GetTangentePointsByExtPoint
        Dim midPoint As PointF
        Dim radiusMid As Single

        ' The tangent points see the segment from the center to the external point at a right
        ' angle, so they lie on the circle with that segment as diameter; that circle is
        ' intersected with the given one. An external point inside the given circle gives no
        ' intersection, and the coordinates come out NaN.
        midPoint = New PointF((_PointCenter.X + _PointExt.X) / 2, (_PointCenter.Y + _PointExt.Y) / 2) 'Milieu du segment
        ' Le rayon du cercle de mid vaut la moitie de la distance entre les points centers , extPt
        radiusMid = Math.Sqrt((_PointCenter.X - _PointExt.X) ^ 2 + (_PointCenter.Y - _PointExt.Y) ^ 2) / 2
        ' A zero radius returns the center twice instead of solving.
        If _Radius = 0 Then
            Return {_PointCenter, _PointCenter}
        Else
            Return Me.IntersectionOfTwoCircles(midPoint, radiusMid, _PointCenter, _Radius)
        End If

    End Function


    ' Return intersect points between two circles
    Function IntersectionOfTwoCircles(_Center0 As PointF, _R0 As Single, _Center1 As PointF, _R1 As Single) As PointF() Implements IMath.IntersectionOfTwoCircles

        Dim x0, y0, x1, y1 As Single

        x0 = _Center0.X
        y0 = _Center0.Y
        x1 = _Center1.X
        y1 = _Center1.Y

        ' Centers whose Y values agree to 3 decimals go to the second branch, which avoids
        ' dividing by a near-zero y0 - y1.
        If Math.Round(y0, 3) <> Math.Round(y1, 3) Then
            'Case 1 : Circles have two different centers : Y0 <> Y1

            Dim a As Double = (_R1 ^ 2 - _R0 ^ 2 - x1 ^ 2 + x0 ^ 2 - y1 ^ 2 + y0 ^ 2) / (2 * (y0 - y1))
            Dim b As Double = ((x0 - x1) / (y0 - y1)) ^ 2 + 1
            Dim c As Double = 2 * y0 * ((x0 - x1) / (y0 - y1)) - 2 * a * ((x0 - x1) / (y0 - y1)) - 2 * x0
            Dim d As Double = x0 ^ 2 + y0 ^ 2 + a ^ 2 - _R0 ^ 2 - 2 * y0 * a
            Dim res1, res2 As Double
            Dim pT1, pT2 As PointF
            Dim pList() As PointF

            ' A negative delta means the circles do not meet, and Math.Sqrt returns NaN. A zero
            ' delta, for touching circles, gives two equal points. Two points are always returned,
            ' the minus root first.
            Dim oDelta As Double = c ^ 2 - 4 * b * d
            'Delta
            res1 = (-c - Math.Sqrt(oDelta)) / (2 * b)
            ' Resolve X
            Dim xa1 As Single = res1
            Dim ya1 As Single = (a - xa1 * ((x0 - x1) / (y0 - y1)))
            ' Resolve Y

            res2 = (-c + Math.Sqrt(oDelta)) / (2 * b)
            ' Resolve X
            Dim xa2 As Single = res2
            Dim ya2 As Single = (a - xa2 * ((x0 - x1) / (y0 - y1)))


            pT1 = New PointF(xa1, ya1)
            pT2 = New PointF(xa2, ya2)
            pList = {pT1, pT2}
            Return pList

        Else


            'Case 2 :  Circles have centers with the same Y-value: y0 = y1 = y
            'Then X0 <> X1 
            Dim A As Double = 1
            Dim B As Double = -2 * y1
            ' With equal Y values the radical line is vertical, x = C, and putting it into circle
            ' 1 gives a quadratic in y. Equal X values as well divide by zero here.
            Dim C As Double = (_R1 ^ 2 - _R0 ^ 2 - x1 ^ 2 + x0 ^ 2) / (2 * (x0 - x1))
            Dim D As Double = x1 ^ 2 + C ^ 2 - 2 * x1 * C + y1 ^ 2 - _R1 ^ 2
            Dim delta As Double = B ^ 2 - 4 * A * D

            Dim res1 As Double = C
            Dim res2 As Double = C
            Dim pT1, pT2 As PointF
            Dim pList() As PointF

            Dim x3, x4, y3, y4 As Single
            x3 = res1
            x4 = res2
            y3 = (-B - Math.Sqrt(delta)) / (2 * A)
            y4 = (-B + Math.Sqrt(delta)) / (2 * A)

            pT1 = New PointF(x3, y3)
            pT2 = New PointF(x4, y4)
            pList = {pT1, pT2}
            Return pList

        End If

    End Function


End Class
