Imports System.Drawing

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Licence gate, the helpers that Standard hands out, and the library's text encoding.
''' </summary>
Public Class CoreTests

    ''' <summary>
    ''' Standard.GetInstance throws LicenceNotValidException for a well-formed key and for an empty
    ''' one alike, and CheckLicence returns False for the same key, so no licence gets through the
    ''' gate.
    ''' </summary>
    <Fact>
    Public Sub GetInstanceRefusesEveryLicence()
        Assert.Throws(Of LicenceNotValidException)(Function() Standard.GetInstance("ABCD-1234-EFGH-5678"))
        Assert.Throws(Of LicenceNotValidException)(Function() Standard.GetInstance(""))
        Assert.False(RdStandardShared.CheckLicence("ABCD-1234-EFGH-5678"))
    End Sub

    <Fact>
    Public Sub ProcessAndCollectionHelpersAreHandedOut()
        ' Each getter must return the same object on every call (Assert.Same), so the process and
        ' collection helpers are shared instances.
        Assert.IsAssignableFrom(Of IProcess)(IoCServiceLocator.GetRdProcess())
        Assert.Same(IoCServiceLocator.GetRdProcess(), IoCServiceLocator.GetRdProcess())
        Assert.IsAssignableFrom(Of myCADtools2020.RD.Librairies.RdStandard.ICollection)(IoCServiceLocator.GetRdCollection())
        Assert.Same(IoCServiceLocator.GetRdCollection(), IoCServiceLocator.GetRdCollection())
    End Sub

    <Fact>
    Public Sub EncodingTextRoundTripsWithItsKey()
        ' The input mixes an accented letter with XML-special characters, so the round trip also
        ' covers characters that would otherwise be escaped or lost.
        Dim encoded As String = RdStandardShared.EncodingText("mot de passe é<&>")
        Assert.NotEqual("mot de passe é<&>", encoded)
        Assert.Equal("mot de passe é<&>", RdStandardShared.DecodingText(encoded))
        ' Decoding with the explicit key "OL" gives the same text as decoding with no key, so the
        ' one-argument overloads use that key.
        Assert.Equal("mot de passe é<&>", RdStandardShared.DecodingText(encoded, "OL"))
        ' The key changes the output. Encoding with "XY" differs from the default encoding, and
        ' decoding the default output with "XY" does not restore the text.
        Assert.NotEqual(encoded, RdStandardShared.EncodingText("mot de passe é<&>", "XY"))
        Assert.NotEqual("mot de passe é<&>", RdStandardShared.DecodingText(encoded, "XY"))
        Assert.Equal("", RdStandardShared.DecodingText(RdStandardShared.EncodingText("")))
        ' Each byte maps to its unsigned value, so 255 stays 255 rather than becoming -1.
        Assert.Equal(New Integer() {0, 65, 255}, RdStandardShared.ConvertBytesToInt(New Byte() {0, 65, 255}))
    End Sub

    <Fact>
    Public Sub EquationEvaluatesFormulaWithParameters()
        Dim equation As IEquation = IoCServiceLocator.GetRdEquation()
        equation.Options = IEquation.OptionEquation.None
        equation.Formula = "Pow(x, 2) + y / 4"
        equation.Parameters = New List(Of Tuple(Of String, Double)) From {Tuple.Create("x", 3.0), Tuple.Create("y", 2.0)}
        ' With x = 3 and y = 2, Pow(3, 2) + 2 / 4 = 9 + 0.5 = 9.5. The result is parsed with
        ' CurrentCulture because Evaluate returns text formatted in the current culture's decimal
        ' separator.
        Assert.Equal(9.5, Double.Parse(equation.Evaluate(), Globalization.CultureInfo.CurrentCulture))
        equation.Formula = "x * y"
        ' A whole result such as 3 * 2 comes back as "6", with no decimal part.
        Assert.Equal("6", equation.Evaluate())
    End Sub

    <Fact>
    Public Sub EquationOptionReachesTheExpressionBeforeOrAfterFormula()
        Dim equation As IEquation = IoCServiceLocator.GetRdEquation()
        equation.Options = IEquation.OptionEquation.None
        equation.Formula = "ABS(-2)"
        ' With no options, the upper-case function name is not recognised and Evaluate throws.
        Assert.ThrowsAny(Of Exception)(Function() equation.Evaluate())
        ' The option is set after the formula and still applies, so options are read at evaluation
        ' time rather than when Formula is assigned.
        equation.Options = IEquation.OptionEquation.IgnoreCase
        Assert.Equal("2", equation.Evaluate())
        equation.Formula = "abs(-3)"
        Assert.Equal("3", equation.Evaluate())
        ' Puts the option back to None, so the equation object does not keep IgnoreCase past this
        ' point.
        equation.Options = IEquation.OptionEquation.None
    End Sub

    <Fact>
    Public Sub StringsHelpers()
        Dim strings As IStrings = IoCServiceLocator.GetRdStrings()
        ' By default, empty pieces between consecutive separators are dropped; passing False keeps
        ' them.
        Assert.Equal({"a", "b"}, strings.SplitString("a;;b", {";"}))
        Assert.Equal({"a", "", "b"}, strings.SplitString("a;;b", {";"}, False))
        ' The trailing "--" yields no extra empty element when the flag is True.
        Assert.Equal({"a", "b"}, strings.Split("a--b--", "--", True))
        ' An empty input gives Nothing, not an empty array.
        Assert.Null(strings.Split("", "-", True))
        Assert.Matches("^\d{8}_\d{6}$", strings.GetTimeStamp())
        ' Mono takes the local time zone from TZ: one where it is now the afternoon.
        Dim zone As String = Environment.GetEnvironmentVariable("TZ")
        Dim offset As Integer = 14 - Date.UtcNow.Hour
        Try
            Environment.SetEnvironmentVariable("TZ", "Etc/GMT" & If(offset > 0, "-", "+") & System.Math.Abs(offset))
            ' The cached local zone must be dropped, or TimeZoneInfo keeps the zone read before TZ
            ' changed.
            TimeZoneInfo.ClearCachedData()
            Assert.Matches("^\d{8}_1[45]\d{4}$", strings.GetTimeStamp())
        Finally
            Environment.SetEnvironmentVariable("TZ", zone)
            ' Restores the original TZ and clears the cache again, so later code sees the real
            ' local time.
            TimeZoneInfo.ClearCachedData()
        End Try

        Dim list As Array = Nothing
        Dim exists As Boolean
        ' AddArrayList creates the array when it is Nothing. With the check flag True it reports
        ' through exists whether the value is already present, and then it does not add it;
        ' without the flag a duplicate is appended. The calls leave {"a", "b", "a"}.
        strings.AddArrayList(list, "a")
        strings.AddArrayList(list, "b", True, exists)
        Assert.False(exists)
        strings.AddArrayList(list, "a", True, exists)
        Assert.True(exists)
        strings.AddArrayList(list, "a")
        Assert.Equal(New Object() {"a", "b", "a"}, list)

        Dim first As New Collection From {1, 2}
        Dim both As Collection = strings.AddCollection(first, New Collection From {3})
        Assert.Equal(New Object() {1, 2, 3}, both.Cast(Of Object)().ToArray())
        ' Two Nothing arguments give an empty Collection, not Nothing.
        Assert.Equal(0, strings.AddCollection(Nothing, Nothing).Count)

        Assert.Equal("Eleve a Noel, ca", strings.SuppressAccents("Élève à Noël, ça"))
    End Sub

    <Fact>
    Public Sub DrawingConvertsBetweenUnits()
        Dim drawing As IDrawing = IoCServiceLocator.GetRdDrawing()
        Assert.Equal(25.4, drawing.ConvertGraphicsUnit(1, GraphicsUnit.Inch, GraphicsUnit.Millimeter), 9)
        Assert.Equal(72, drawing.ConvertGraphicsUnit(1, GraphicsUnit.Inch, GraphicsUnit.Point), 9)
        ' 10 mm is 0.3937... in, and the last argument rounds it to two decimals, 0.39.
        Assert.Equal(0.39, drawing.ConvertGraphicsUnit(10, GraphicsUnit.Millimeter, GraphicsUnit.Inch, 2))
        ' A conversion involving Pixel or World returns -1 instead of a length.
        Assert.Equal(-1, drawing.ConvertGraphicsUnit(1, GraphicsUnit.Pixel, GraphicsUnit.Inch))
        Assert.Equal(-1, drawing.ConvertGraphicsUnit(1, GraphicsUnit.Inch, GraphicsUnit.World))
    End Sub

    <Fact>
    Public Sub SerializationRoundTrips()
        Dim serialization As ISerialization(Of List(Of String)) = IoCServiceLocator.GetRdSerialization(Of List(Of String))()
        Dim items As New List(Of String) From {"a", "é<b>"}
        ' XmlSerializer escapes < and > as entities but writes the accented letter as is.
        Assert.Contains("<string>é&lt;b&gt;</string>", serialization.Serialize(items))
        Assert.Equal(items, serialization.Deserialize(serialization.Serialize(items)))
        Assert.Equal(items, serialization.DeserializeData(serialization.SerializeData(items)))
    End Sub

    <Fact>
    Public Sub PatternSerializationRoundTrips()
        Dim serialization As ICreatePatternSerialization = CreatePatternSerialization.LoadCreatePatternSerialization()
        ' numDepart is set but not asserted after the round trip; only Type, Value, numFin and
        ' excLast are checked.
        Dim pattern As New CreatePatternSerialized With {.Type = "Number", .Value = "001", .numDepart = 1, .numFin = 9, .excLast = True}
        Dim back As CreatePatternSerialized = serialization.Deserialize(Of CreatePatternSerialized)(serialization.Serialize(pattern))
        Assert.Equal("Number", back.Type)
        Assert.Equal("001", back.Value)
        Assert.Equal(9, back.numFin)
        Assert.True(back.excLast)
    End Sub

End Class
