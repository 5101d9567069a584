' Prints the sun's state for one case, then simulates a year at 45 degrees latitude on the 21st of
' each month, hour by hour through daylight. For each hour it compares three values: the full beam
' plus diffuse irradiance, the irradiance on a south-facing panel tilted at the latitude, and the
' irradiance on a horizontal surface. Hourly values are summed into daily totals and multiplied by
' 30 to give approximate yearly totals. A single SunCls object is updated through its Month and
' ASThr setters, and each read of a property then recalculates.
Imports System
Imports System.Math

Imports CNC.zGraphics

Module SunTest1
    Public Const RadPerDeg As Single = 0.017453225F
    Public Const DegPerRad As Single = 57.296F

    Public Sub Main()

        Dim CumIcumPanel As Double
        Dim CumIcumHorz As Double
        ' The wide, tall buffer lets about a dozen monthly tables of 100-column rows stay on
        ' screen for scrolling.
        Console.BufferWidth = 100
        Console.BufferHeight = 300
        Dim Lat As Double
        Dim [Long] As Double
        Dim Alt As Double
        Dim Day As Integer = 21
        Dim Month As Integer = 4
        Dim Year As Integer = 2001
        Dim ASThr As Double = 12.0

        ' The Sun object, cleverly named "Sun"
        Dim sun As SunCls
        ' The first object is only dumped; all the yearly sweep values come from this second
        ' object.
        Dim SunRadPanel As SunCls

        [Long] = 0
        Lat = 0.7853403141361257
        Alt = 5000.0
        sun = New SunCls(Day, Month, Year, ASThr, [Long], Lat, Alt)

        sun.Dump()
        Console.WriteLine("hit return")
        Console.ReadLine()


        '===========================================================================
        '                       COMPARISON TEST SOUTH and LAT
        '===========================================================================

        ' Test Daily Sweep.
        Day = 21
        Month = 1
        Year = 2003
        ASThr = 12.0
        [Long] = 0
        Lat = 45 * RadPerDeg
        Alt = 0

        Dim bAngle As Double = Lat
        ' A panel tilted by bAngle has its normal's elevation at the complement of that tilt, so a
        ' 45 degree tilt also gives a 45 degree normal elevation.
        Dim Pnl As VectorCls = VectorCls.AzElevVector(0, 3.14158F / 2 - bAngle)

        Console.WriteLine("Sun properties for year, and rad on test panel oriented S, and tilted Lat ")
        Console.WriteLine()
        SunRadPanel = New SunCls(Day, Month, Year, ASThr, [Long], Lat, Alt)
        Dim CumIcum As Double = 0
        For Month = 1 To 12
            Dim hi As Double = 0
            Dim hiPanel As Double = 0
            Dim hiHorz As Double = 0
            SunRadPanel.Month = Month
            ' Flooring sunrise and adding one hour past sunset's floor brackets the daylight;
            ' hours with the sun below the horizon are skipped by the Elev test.
            Dim StartHr As Double = Floor(CDec(SunRadPanel.Sunrise))
            Dim EndHr As Double = Floor(CDec(SunRadPanel.Sunset)) + 1
            Console.WriteLine("Month Hr    Az  Elev Idirnor Idif   Itot |Idirpnl Idifpnl Itotpnl | Ihorz")
            For Hr As Double = StartHr To EndHr
                SunRadPanel.ASThr = Hr
                Dim Az As Double = SunRadPanel.AzimuthAng()
                Dim Elev As Double = SunRadPanel.AltAng()
                Dim dz As Double
                If Elev > 0 Then
                    Dim vSun As VectorCls = SunRadPanel.ToSunVector
                    ' The printed last column is this angle in degrees, taken from the sun
                    ' vector's X and Z components.
                    dz = Atan(vSun.X / vSun.Z)
                    Dim Idn As Double = SunRadPanel.Idn
                    Dim Idif As Double = SunRadPanel.Idiffuse
                    Dim Itot As Double = Idn + Idif
                    ' Ihorz is Idn times sin(altitude) plus the full diffuse part.
                    Dim IHorz As Double = SunRadPanel.Ihorz
                    Dim IpnlDir As Double = SunRadPanel.Idn * vSun.Dot(Pnl)
                    ' When the sun is behind the panel, the negative projection is clamped to
                    ' zero.
                    If IpnlDir < 0 Then IpnlDir = 0
                    ' The panel sees the share of diffuse light given by (1 + cos tilt) / 2; at 45
                    ' degrees that is 0.5 + 0.5 × 0.707 ≈ 0.854 of Idif.
                    Dim IDifPnl As Double = Idif * (0.5 + 0.5 * Cos(bAngle))
                    Dim IPnlTot As Double = IpnlDir + IDifPnl
                    hi = hi + Itot
                    hiPanel = hiPanel + IPnlTot
                    hiHorz = hiHorz + IHorz
                    Console.WriteLine("{0,4:N0}{1,5:N1}{2,5:N0}{3,5:N0} {4,6:N0} {5,6:N0} {6,6:N0} | {7,6:N0} {8,6:N0}  {9,6:N0}  |{10,6:N0} {11,6:N1}", _
                                    Month, Hr, Az * DegPerRad, Elev * DegPerRad, Idn, Idif, Itot, IpnlDir, IDifPnl, IPnlTot, IHorz, dz * DegPerRad)
                End If


            Next
            Console.WriteLine("  Month    Day    Icum    Icumpnl   Icumhorz")
            Console.WriteLine("{0,6:D} {1,6:D}   {2,6:N0}     {3,6:N0}    {4,6:N0}", _
                            Month, Day, hi, hiPanel, hiHorz)
            Console.WriteLine()

            ' This assumes we have 30 days in each month.
            CumIcum = CumIcum + (hi * 30.0)
            ' These accumulators have no explicit initializer, so they rely on the Double default
            ' of zero.
            CumIcumPanel = CumIcumPanel + (hiPanel * 30.0)
            CumIcumHorz = CumIcumHorz + (hiHorz * 30.0)
        Next

        Console.WriteLine()
        ' Labeled approximate because only whole hours on the 21st are sampled and each month is
        ' counted as 30 days.
        Console.WriteLine("APROXIMATE  IcumYr        = {0,10:N0}", CumIcum)
        Console.WriteLine("APROXIMATE  Icum Panel Yr = {0,10:N0}", CumIcumPanel)
        Console.WriteLine("APROXIMATE  Icum Horz  Yr = {0,10:N0}", CumIcumHorz)

        Console.WriteLine("hit return")
        Console.ReadLine()
    End Sub
End Module
