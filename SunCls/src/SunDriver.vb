' Prints the sun's computed state for one fixed case, then compares two fixed panel orientations
' across a year and writes the results to out.txt. For each month it samples the 21st at whole
' solar hours from just before sunrise to just after sunset. It adds up each panel's hourly
' beam-plus-diffuse irradiance into a daily sum, then scales that by 30 days into a yearly total.
' One SunCls object is reused throughout, and its setters mark it stale so that the next property
' read recalculates.
Imports System
Imports System.math
Imports System.IO
Imports CNC.zGraphics

Module SunDriver
    Public Const RadPerDeg As Single = 0.017453225F
    Public Const DegPerRad As Single = 57.296F

    Public Sub Main()
        Dim Lat As Double
        Dim [Long] As Double
        Dim Alt As Double
        Dim Day As Integer = 21
        Dim Month As Integer = 4
        Dim Year As Integer = 2001
        Dim ASThr As Double = 12.0

        ' The Sun object, cleverly named "Sun"
        Dim sun As SunCls

        [Long] = 0
        Lat = 0.7853403141361257
        Alt = 5000.0
        ' The constructor expects latitude and longitude in radians and altitude in meters; the
        ' 5000 m altitude lowers AltRatio and so raises Idn.
        sun = New SunCls(Day, Month, Year, ASThr, [Long], Lat, Alt)

        ' Dump recalculates first because a new object starts out stale.
        sun.Dump()
        Console.ReadLine()




        '===========================================================================
        '                       COMPARISON TEST SOUTH and 15 WEST
        '===========================================================================

        Dim OutFile As New StreamWriter("out.txt")
        ' Test Daily Sweep.

        Dim AngleH As Double = 75 * RadPerDeg
        Dim AngleL As Double = 42 * RadPerDeg
        ' A normal with 75 degrees elevation means a surface tilted 15 degrees from horizontal,
        ' matching the header written to out.txt.
        Dim A15W As VectorCls = VectorCls.AzElevVector(-1.570790242721559, AngleH)
        Dim ALat As VectorCls = VectorCls.AzElevVector(0, AngleL)

        Day = 21
        Month = 1
        Year = 2003
        ASThr = 12.0
        [Long] = 0
        Lat = 45 * RadPerDeg
        Alt = 0
        OutFile.WriteLine("Comparison of panel at az = West, Tilt = 15 deg to a panel at Az = 0, Tilt = Lat")

        OutFile.WriteLine()
        sun = New SunCls(Day, Month, Year, ASThr, [Long], Lat, Alt)
        Dim CumIcum As Double = 0
        Dim IcumL As Double = 0
        For Month = 1 To 12
            Dim hi As Double = 0
            Dim hiL As Double = 0
            ' Day stays 21, so every month is sampled on the 21st only.
            sun.Month = Month

            '===============================================
            'This section adds the details. 
            ' For each month, list every hour's Idirnormal, IDiffuse and totals
            Dim StartHr As Double = Floor(CDec(sun.Sunrise))
            Dim EndHr As Double = Floor(CDec(sun.Sunset)) + 1
            OutFile.WriteLine("Month Hr    Az  Elev   Idn   Dir   Idif   Itot | Idir48  Idif   Itot48")
            For Hr As Double = StartHr To EndHr
                sun.ASThr = Hr
                Dim Az As Double = sun.AzimuthAng()
                Dim Elev As Double = sun.AltAng()
                ' Hours at the bracket edges can have the sun below the horizon, and the Elev test
                ' drops them.
                If Elev > 0 Then
                    Dim SunVec As VectorCls = VectorCls.AzElevVector(Az, Elev)

                    ' These hold variables to compare values
                    Dim Idn As Double = sun.Idn
                    Dim Idif As Double = sun.Idiffuse
                    Dim IdirT As Double = sun.Idn * SunVec.Dot(A15W)
                    ' A negative dot product means the sun is behind the panel, so the beam term
                    ' is clamped to zero; diffuse is still added at full strength.
                    If IdirT < 0 Then IdirT = 0
                    Dim Itot As Double = IdirT + Idif
                    ' Summing hourly W/m^2 samples at one-hour spacing approximates the day's
                    ' Wh/m^2.
                    hi += Itot

                    Dim IdirL As Double = sun.Idn * SunVec.Dot(ALat)
                    If IdirL < 0 Then IdirL = 0
                    Dim ItotL As Double = IdirL + Idif
                    hiL += ItotL
                    OutFile.WriteLine("{0,4:N0}{1,5:N1}{2,5:N0}{3,5:N0} {4,6:N0} {5,6:N0} {6,6:N0} {7,6:N0} {8,6:N0} {9,6:N0} {10,6:N0}", _
                        Month, Hr, Az * DegPerRad, Elev * DegPerRad, Idn, IdirT, Idif, Itot, IdirL, Idif, ItotL)


                End If

            Next
            OutFile.WriteLine(" Month   Day    Icum    Icum45")
            OutFile.WriteLine("  {0,6:D} {1,6:D}  {2,6:N0}  {3,6:N0}", Month, Day, hi, hiL)
            ' The 21st's sum stands in for every day of the month.
            CumIcum = CumIcum + (hi * 30)
            IcumL = IcumL + (hiL * 30)
            ' This assumes we have 30 days in each month.
        Next

        OutFile.WriteLine("IcumYr = {0,10:N0}     IcumYr45 = {1,10:N0}", CumIcum, IcumL)

        ' Closing flushes the buffered rows to out.txt.
        OutFile.Close()

        Console.ReadLine()
    End Sub
End Module
