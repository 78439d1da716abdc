Imports System.ComponentModel

' The math library's structures: ranges and areas, regions, grid, parameters, singularities, points.
' Round trips go through SerializableBlock.Serialize and DeSerialize.
Public Class MathStructuresTests

    ''' <summary>
    ''' Carries RealVariableIsMain itself, so IsRealMain can read VariableMain.Imaginary from it;
    ''' Calc returns its argument unchanged because only the attribute matters here.
    ''' </summary>
    <RealVariableIsMain(VariableMain.Imaginary)> Private Class Marked : Implements ICalcU
        Public Function Calc(ByVal s As ComplexUndefinied) As ComplexUndefinied Implements ICalcU.Calc
            Return s
        End Function
    End Class
    ''' <summary>
    ''' Declares no attribute of its own, and the tests expect IsRealMain to report UnKnown for it,
    ''' so the base class's attribute is not picked up.
    ''' </summary>
    Private Class Unmarked : Inherits Marked
    End Class

    Private Shared Function RoundTrip(ByVal o As SerializableBlock) As SerializableBlock
        Return SerializableBlock.DeSerialize(SerializableBlock.Serialize(o))
    End Function

    <Fact> Public Sub RangesAreasAndConverters()
        ' In this text "k" stands for thousands and the comma is the decimal mark: 1k is 1000,
        ' 2,5k is 2500, and the centre is (1000 + 2500) / 2 = 1750.
        Dim r As New Range("(1k;2,5k)")
        Assert.Equal(1000, r.Min) : Assert.Equal(2500, r.Max) : Assert.Equal(1750, r.Center)
        Assert.True(r = New Range(r.Expresion)) : Assert.True(New Range(-123, 45678) = New Range(New Range(-123, 45678).Expresion))
        ' Eight-digit and extreme Integer values must come back unchanged after being written to
        ' Expresion and parsed again, so no shorthand in that text may drop digits.
        For Each v In {10000001, -12345678, Integer.MaxValue, Integer.MinValue}
            Assert.Equal(New Range(0, v), New Range(New Range(0, v).Expresion))
        Next
        Assert.True(r.Contains(2500)) : Assert.False(r.Contains(999))
        Dim f As New RangeF("(1k;2,5k)")
        Assert.Equal(1750.0!, f.Center) : Assert.True(f.Contains(1000))
        ' An area is "(x range) : (y range)", and the rectangle takes each Min as origin and Max -
        ' Min as size, so (10;30) : (20;60) gives x 10, y 20, width 20, height 40.
        Assert.Equal(New Rectangle(10, 20, 20, 40), New Area("(10;30) : (20;60)").ToRectangle)
        Assert.Equal(New RectangleF(1.5!, 2, 1, 3), New Areaf("(1.5;2.5) : (2;5)").ToRectangleF)
        Dim rc = TypeDescriptor.GetConverter(GetType(Range))
        Assert.Equal(New Range(1, 2), rc.ConvertFrom("(1;2)"))
        Assert.Equal(New RangeF(1, 2), TypeDescriptor.GetConverter(GetType(RangeF)).ConvertFrom("(1;2)"))
        Assert.Equal("(1;2)", rc.ConvertToString(New RangeF(2, 1))) : Assert.Equal("(1;2)", rc.ConvertToString(New Range(1, 2)))
        Dim ac = TypeDescriptor.GetConverter(GetType(Area))
        Assert.Equal("(1;2) : (3;4)", ac.ConvertToString(ac.ConvertFrom("(1;2) : (3;4)")))
        Dim afc = TypeDescriptor.GetConverter(GetType(Areaf))
        ' Unlike Area, the Areaf converter writes a space after each semicolon, so its text
        ' differs from the input it parsed.
        Assert.Equal("(1; 2) : (3; 4)", afc.ConvertToString(afc.ConvertFrom("(1;2) : (3;4)")))
    End Sub

    <Fact> Public Sub RealRegionExcludesItsLimits()
        Dim g As New RealRegion(New RangeF(0, 1))
        ' Only the real part decides: 0.5 lies in (0;1) even though the imaginary part 9 does not.
        Assert.True(g.IsInTo(New ComplexUndefinied(0.5, 9)))
        ' 1 is the upper bound, so it is not inside, yet IsAtLimit reports it even with imaginary
        ' part 9; 0.5 is inside and so not at a limit.
        Assert.False(g.IsInTo(1.0)) : Assert.True(g.IsAtLimit(New ComplexUndefinied(1, 9)))
        Assert.False(g.IsAtLimit(New ComplexUndefinied(0.5, 0)))
    End Sub

    <Fact> Public Sub GridSnapsToItsSpacing()
        Dim g As New GridBase(0.01!, 0.01!)
        ' Values are cut toward zero onto the 0.01 spacing: -4.5678 becomes -4.56, not the -4.57
        ' that rounding or flooring would give.
        Assert.Equal(1.23!, g.ConvertX(1.2345!), 5) : Assert.Equal(-4.56!, g.ConvertY(-4.5678!), 5)
        Assert.Equal(123.45!, g.ConvertX(123.45!), 3) : Assert.Equal(1.23!, g.ConvertX(1.23!), 5)
        ' Afterwards the results match a 0.1 spacing, again cut toward zero: 1.2345 to 1.2 and
        ' -7.77 to -7.7.
        g.GridUp()
        Assert.Equal(1.2!, g.ConvertX(1.2345!), 5) : Assert.Equal(-7.7!, g.ConvertX(-7.77!), 5)
        g = New GridBase(10, 10)
        Assert.Equal(10.0!, g.ConvertX(12.3!)) : Assert.Equal(1230.0!, g.ConvertY(1234))
    End Sub

    <Fact> Public Sub ParametersNamesEventsAndSerialization()
        Dim p1 As New Parameter, p2 As New Parameter, rp As New RealParameter
        ' p2 is made right after p1, so its default name is "P" followed by p1's number plus one.
        Assert.Equal("P" & (CInt(Mid(p1.Name, 2)) + 1), p2.Name)
        Assert.Equal("Parameters." & p1.Name, p1.FullName)
        Dim names, datas As Integer
        AddHandler p1.NameChange, Sub(s, e) names += 1
        AddHandler CType(p1, IDataChangeEvent).DataChanged, Sub(s, e) datas += 1
        p1.Name = "Gain" & p1.Name
        ' The second assignment repeats the same value, and the count below shows it raises no
        ' DataChanged.
        p1.Value = New ComplexUndefinied(1, 2) : p1.Value = New ComplexUndefinied(1, 2)
        Assert.Equal(1, names) : Assert.Equal(1, datas)
        Dim other As New Parameter("OtherParameters", "Q" & p1.Name)
        ' other lives in another namespace, yet taking p1's name is refused: MessageManager holds
        ' that message for other, and its old name stays.
        other.Name = p1.Name
        Assert.Equal("Name already exist", MessageManager.Message(other).Message)
        Assert.NotEqual(p1.Name, other.Name)
        rp.Value = 2.5!
        Dim q As Parameter = RoundTrip(p1)
        Assert.Equal(p1.Name, q.Name) : Assert.True(q.Value = p1.Value)
        Dim rq As RealParameter = RoundTrip(rp)
        Assert.Equal(rp.Name, rq.Name) : Assert.Equal(2.5!, rq.Value)
    End Sub

    <Fact> Public Sub SingularitiesConjugatesIconsAndSerialization()
        ' The Boolean picks the kind: True gives a pole, as the round trip below shows, and False
        ' a zero, as z shows.
        Dim s1 As New Singularity(1!, 2!, 2, True), s2 As New Singularity
        Dim z As New Singularity(0!, 0!, 1, False)
        Assert.Equal(SingType.Zero, z.SingularitieType) : Assert.True(z.IsAtOrigin)
        ' Linking one side links both: s1.Conjugate becomes s2, and s2 takes the mirrored value 1
        ' - 2i and order 2.
        s2.Conjugate = s1
        Assert.Same(s2, s1.Conjugate) : Assert.True(s2.Value = New ComplexUndefinied(1, -2))
        Assert.Equal(2, s2.Order)
        ' Later changes to s1 carry over: imaginary 3 gives s2 -3, and order changes, including
        ' increments and decrements, are copied.
        s1.Imaginary = 3 : s1.Order = 4
        Assert.Equal(-3.0, s2.Imaginary) : Assert.Equal(4, s2.Order)
        s1.IncrementOrder() : Assert.Equal(5, s2.Order) : s1.DecrementOrder() : Assert.Equal(4, s2.Order)
        Dim c As Singularity = s1.GetConjugate
        Assert.True(c.Value = New ComplexUndefinied(1, -3)) : Assert.False(c.IsConjugated)
        Dim props = TypeDescriptor.GetConverter(s1).GetProperties(s1)
        Assert.NotNull(props("Order")) : Assert.Null(props("Conjugate"))
        Dim g As New GraphicsSingularity(1!, 1!)
        Dim ico As New Icon(GetType(GraphicsSingularity), "Cero3D.ico")
        g.Icon = ico
        Assert.Same(ico, g.Icon)
        Dim q As Singularity = RoundTrip(s1)
        Assert.Equal(4, q.Order) : Assert.Equal(SingType.Polo, q.SingularitieType)
        Assert.True(q.Value = s1.Value) : Assert.True(q.Conjugate.Value = s2.Value)
    End Sub

    <Fact> Public Sub LaplaceToolsCompares()
        Dim t As New LaplaceTools, a As New Singularity(1!, 2!), b As New Singularity(1!, -2!)
        Assert.True(t.IsConjugate(a, b)) : Assert.False(t.IsEqual(a, b))
        Assert.True(t.IsEqual(a, a.Clone))
        Assert.Equal(LaplaceTools.ESingCompareResult.Conjugated, t.CompareSings(a, b))
        b.Conjugate = a
        Assert.Equal(LaplaceTools.ESingCompareResult.ConjugatedAndApareated, t.CompareSings(a, b))
        ' The negative margin is expected to be ignored, keeping 5: with -1 no offset could pass,
        ' yet below, while percentual, 0.1 passes and 0.2 fails.
        t.ErrorMargin = 5 : t.ErrorMargin = -1
        Assert.True(t.CompareRange(New Singularity(1.1!, 2!), a))
        Assert.False(t.CompareRange(New Singularity(1.2!, 2!), a))
        t.ErrorMarginIsPorcentual = False
        Assert.True(t.CompareRange(New Singularity(1.2!, 2!), a))
    End Sub

    <Fact> Public Sub PointsFromEveryForm()
        ' Modulus 5 at angle atan2(4, 3) is 3 + 4i; the second argument, 7, becomes Abscissa.
        Dim p As New PointC(New ComplexPolar(5, System.Math.Atan2(4, 3)), 7)
        Assert.Equal(3.0, p.Real, 6) : Assert.Equal(4.0, p.Imaginary, 6) : Assert.Equal(7.0, p.Abscissa)
        Dim b As New PointC(New ComplexBinomical(3, 4), 1)
        Assert.Equal(5.0, b.Module, 6)
        Assert.Equal(4.0, New PointC3D(1, 2, 3, 4).W.Imaginary)
    End Sub

    <Fact> Public Sub RealMainVariableFromTheAttribute()
        Assert.Equal(VariableMain.Imaginary, RealVariableIsMainAttribute.IsRealMain(New Marked))
        Assert.Equal(VariableMain.UnKnown, RealVariableIsMainAttribute.IsRealMain(New Unmarked))
        Assert.Equal(VariableMain.UnKnown, RealVariableIsMainAttribute.IsRealMain("x"))
    End Sub
End Class
