Imports System.IO
Imports Xunit

' The rules of the sun, vector, collector and weather classes that the programs rest on.
Public Class RuleTests

    ''' <summary>
    ''' Angles passed to the sun constructors below are in radians, so a 45-degree argument is
    ''' written as 45 times this factor.
    ''' </summary>
    Private Const RadPerDeg As Double = Global.SunCls.SunCls.RadPerDeg

    <Fact>
    Public Sub SunClsIgnoresOutOfRangeDatesAndRecomputesAfterASetter()
        Dim sun As New Global.SunCls.SunCls(21, 6, 2003, 12.0, 0, 45 * RadPerDeg, 0)
        Dim juneIdn As Double = sun.Idn
        ' Months 13 and 0 and days 32 and 0 must each be ignored, leaving 21 June in place: day of
        ' year 31+28+31+30+31+21 = 172.
        sun.Month = 13
        sun.Month = 0
        sun.DayOfMonth = 32
        sun.DayOfMonth = 0
        Assert.Equal(6, sun.Month)
        Assert.Equal(21, sun.DayOfMonth)
        Assert.Equal(172.0, sun.DayOfYear)
        ' A valid setter must recompute everything, so 21 December gives 334+21 = 355 and Idn must
        ' differ from its June value.
        sun.Month = 12
        Assert.Equal(355.0, sun.DayOfYear)
        Assert.NotEqual(juneIdn, sun.Idn)
    End Sub

    <Fact>
    Public Sub SunClsGivesNoDirectBeamBelowTheHorizon()
        ' At hour 4 in December the altitude is negative, and then both the direct and total
        ' values must be exactly zero.
        Dim sun As New Global.SunCls.SunCls(21, 12, 2003, 4.0, 0, 45 * RadPerDeg, 0)
        Assert.True(sun.AltAng < 0)
        Assert.Equal(0.0, sun.Idn)
        Assert.Equal(0.0, sun.Itotal)
    End Sub

    <Fact>
    Public Sub EqnTparmTakesTheNovemberAndDecemberEntriesOfTheTable()
        ' 20 Nov is day 324, next to the 13.8 entry; 20 Dec, day 354, is near the 1.6 entry.
        Dim nov As New Global.SunCls.SunCls(20, 11, 2001, 12.0, 0, 45 * RadPerDeg, 0)
        Dim dec As New Global.SunCls.SunCls(20, 12, 2001, 12.0, 0, 45 * RadPerDeg, 0)
        ' The same dates are built from the sun class in the collector namespace as well; both
        ' classes must give equal days (304+20 = 324, 334+20 = 354) and equal results.
        Dim nov1 As New Global.CollectorCls.SunCls(20, 11, 2001, 12.0, 0, 45 * RadPerDeg, 0)
        Dim dec1 As New Global.CollectorCls.SunCls(20, 12, 2001, 12.0, 0, 45 * RadPerDeg, 0)
        Assert.Equal({324.0, 354.0, 324.0, 354.0}, {nov.DayOfYear, dec.DayOfYear, nov1.DayOfYear, dec1.DayOfYear})
        Assert.InRange(nov.EqnTparm(), 13.7, 13.9)
        Assert.InRange(dec.EqnTparm(), 2.8, 3.0)
        Assert.InRange(nov1.EqnTparm(), 13.7, 13.9)
        Assert.InRange(dec1.EqnTparm(), 2.8, 3.0)
    End Sub

    <Fact>
    Public Sub VectorClsDivideByZeroThrowsUnitizeKeepsZeroAndCrossHasAnOrder()
        Dim v As New Global.SunCls.VectorCls(3, 4, 0)
        ' xUnit's Throws requires the exact Exception type, so throwing a subclass such as
        ' DivideByZeroException would fail this check.
        Assert.Throws(Of Exception)(Function() v.Divide(0))
        ' A zero-length vector unitizes to zeros rather than to NaN.
        Dim u As Global.SunCls.VectorCls = New Global.SunCls.VectorCls().Unitize()
        Assert.Equal({0.0, 0.0, 0.0}, {u.X, u.Y, u.Z})
        Dim x As New Global.SunCls.VectorCls(1, 0, 0)
        Dim y As New Global.SunCls.VectorCls(0, 1, 0)
        ' x cross y is +z and y cross x is -z, so the order of the operand and argument matters.
        Assert.Equal(1.0, x.Cross(y).Z)
        Assert.Equal(-1.0, y.Cross(x).Z)
    End Sub

    <Fact>
    Public Sub CollectorClsSunBehindThePlaneHasNoDirectPartAndA90DegreeAngle()
        Dim col As New Global.CollectorCls.CollectorCls()
        ' With the sun behind the collector plane, the direct part is zero and the incidence angle
        ' is 90/57.3 radians, so the total equals the diffuse part alone.
        col.SunVector = New Global.CollectorCls.VectorCls(-0.707, 0, 0.707)
        Assert.Equal(0.0, col.Icoldir)
        Assert.Equal(90 / 57.3, col.IncidAngle, 5)
        Assert.Equal(col.Icoldif, col.Icoltot)
    End Sub

    <Fact>
    Public Sub CollectorEcurveClsClampsEficAtZeroAndForcesTheRatioWithNoSun()
        Dim col As New Global.CollectorCls.CollectorEcurveCls()
        ' An inlet temperature of 1000 drives the efficiency below zero, so it is held at 0 and
        ' QOut is 0 too.
        col.Ti = 1000
        Assert.Equal(0.0, col.Efic)
        Assert.Equal(0.0, col.QOut)
        ' With no direct sun, Idif set to 0 and a tiny negative slope, the efficiency must come
        ' out as exactly 0.7.
        col.SunVector = New Global.CollectorCls.VectorCls(-0.707, 0, 0.707)
        col.Idif = 0
        col.Slope = -0.001
        Assert.Equal(0.7, col.Efic, 9)
    End Sub

    <Fact>
    Public Sub CollectorEcurveClsRecomputesEficAndQOutWhenABaseInputChanges()
        Dim col As New Global.CollectorCls.CollectorEcurveCls()
        Dim oh As New OHSim.CollectorEcurveCls()
        ' Each property set must refresh Efic and QOut in both classes, which must satisfy 0.8 -
        ' 90/Icoltot and Efic*Icoltot*Area with Area 2.
        col.Ti = 120
        oh.Ti = 120
        col.Idn = 800
        oh.Idn = 800
        col.Area = 2
        oh.Area = 2
        Assert.Equal(0.8 - 90 / col.Icoltot, col.Efic, 9)
        Assert.Equal(col.Efic * col.Icoltot * 2, col.QOut, 9)
        Assert.Equal(0.8 - 90 / oh.Icoltot, oh.Efic, 9)
        Assert.Equal(oh.Efic * oh.Icoltot * 2, oh.QOut, 9)
    End Sub

    <Fact>
    Public Sub TMYclsReadsConvertsAndIndexesTheYear()
        Dim tmy As New TMYwx.TMYcls()
        ' A missing file makes ReadTMYFile return False instead of throwing.
        Assert.False(tmy.ReadTMYFile(Path.Combine(NewTempFolder(), "none.TM2")))
        Dim fileName As String = Path.Combine(NewTempFolder(), "year.TM2")
        WriteTmyYear(fileName)
        Assert.True(tmy.ReadTMYFile(fileName))
        Assert.Equal(" 99999 TESTTOWN", tmy.TMYHeader())
        ' Indexing is 1-based by month, day and hour, so 31 December hour 24 is record 8760.
        Assert.Equal(8760, tmy.TMYrecIndexForDate(12, 31, 24))

        Dim even As TMYwx.TMYstruc = tmy.TMYrecForDate(11, 4, 12)
        Assert.Equal({11.0, 4.0, 12.0}, {even.Month, even.Day, even.Hour})
        ' Fields are converted on reading: Idn by 0.317, Celsius to Fahrenheit, wind by 2.237 and
        ' pressure by 0.0145.
        Assert.Equal(600 * 0.317, even.Idn, 2)
        Assert.Equal(2 * 1.8 + 32, even.Tdb, 2)
        Assert.Equal(5.2 * 2.237, even.WindSpd, 2)
        Assert.Equal(1000 * 0.0145, even.Patm, 2)
        ' The even hour carries -1 for ceiling and last snow, and the odd hour carries real
        ' values.
        Assert.Equal(-1.0, even.Ceil)
        Assert.Equal(-1, even.LastSnow)
        Dim odd As TMYwx.TMYstruc = tmy.TMYrecForDate(11, 4, 13)
        Assert.Equal(3281 * 3.281, odd.Ceil, 0)
        Assert.Equal(5, odd.LastSnow)

        ' Indexes outside 1 to 8760 give an empty structure rather than an error.
        Assert.Equal(New TMYwx.TMYstruc(), tmy.TMYrec(-1))
        Assert.Equal(New TMYwx.TMYstruc(), tmy.TMYrec(9000))
    End Sub

    <Fact>
    Public Sub OutHouseSeasonWrapsFromRecord8760ToRecord1()
        Dim folder As String = NewTempFolder()
        WriteTmyYear(Path.Combine(folder, "Billings.TM2"))
        ' OHlist is shared state, so it is cleared before the run to keep rows from earlier runs
        ' out of the count.
        OHSim.OutHouse.OHlist.Clear()
        RunMainIn(folder, Sub() OHSim.OutHouse.Runsimulation())
        Dim hours As OHSim.OutHouse.OHstruc() = OHSim.OutHouse.OHlist.Cast(Of OHSim.OutHouse.OHstruc)().ToArray()
        ' 1 Oct hour 1 (record 6553) to the hour before 30 Mar hour 1 (record 2113).
        Assert.Equal(8760 - 6553 + 1 + 2112, hours.Length)
        ' The row after 31 December hour 24 must be 1 January hour 1, which shows the season
        ' wrapping to record 1.
        Dim last As Integer = Array.FindIndex(hours, Function(h) h.Month = 12 And h.Day = 31 And h.Hour = 24)
        Assert.Equal({1, 1, 1}, {hours(last + 1).Month, hours(last + 1).Day, hours(last + 1).Hour})
    End Sub

End Class
