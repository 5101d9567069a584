Imports CollectorCls.vectorCls
Imports CollectorCls.CollectorEcurveCls
Imports CollectorCls.SunCls

Module TestCol
    Const DegPerRad as single = 57.3
    Dim CollectorECur as New CollectorEcurveCls
    Dim Sun as New SunCls(21, 9,2000, 12.0, (45.0/DegPerRad),(120.0/DegPerRad),0.0)
    Dim ToSunVec as vectorCls = New VectorCls()

    Sub Main()
        Dim hour as Integer
        Dim qouttot as Double
    ' Lazy recalculation means nothing has been computed yet with the constructor's values.
    Sun.Latitude = 45.0/DegPerRad
    Sun.DayOfMonth = 21
    Sun.Month = 9
    CollectorECur.Area = 23.69
    CollectorECur.Slope = -1.323
    CollectorECur.YIntercept = .764
    CollectorECur.Tilt = 45.0/DegPerRad
    CollectorECur.Azimuth = 0.0
    
    qouttot = 0.0
    Console.WriteLine("hour, SunTot, IcolTot, Efic, Qout")
    ' Thirteen whole-hour samples; their sum stands in for the day's energy at one-hour steps.
    For hour = 6 to 18

        ' The hour is set first so that ToSunVector, Idn and Idiffuse reflect it; those values are
        ' then copied into the collector before QOut is read.
        Sun.ASThr = hour
        ToSunVec = Sun.ToSunVector()
        CollectorECur.SunVector=ToSunVec
        CollectorECur.Idn = Sun.Idn
        CollectorECur.Idif = Sun.Idiffuse
        ' Ta and Ti are reassigned with the same values on every pass, so all thirteen hours use
        ' identical temperatures.
        CollectorECur.Ta = 84
        CollectorECur.Ti = 120

        ' QOut is read here for the running sum and again for printing; the sum is reported once
        ' after the loop ends.
        qouttot = qouttot + CollectorECur.QOut
        Console.WriteLine(" {0,4:F0} {1,6:F0}  {2,6:F0} {3,6:F2} {4,8:F0}", _
        hour, sun.Itotal, CollectorECur.Icoltot, CollectorECur.Efic, CollectorECur.Qout)
    Next 
    Console.WriteLine("Qout sum for day  {0,8:F0}", qouttot)
    Console.WriteLine("hit return")
    ' ReadLine keeps the console window open until Enter is pressed.
    Console.ReadLine()
    End Sub
End Module
