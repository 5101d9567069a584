''' <summary>
''' Runs an hourly heating simulation over a season of typical-year weather records. For each hour
''' it aims the sun vector and feeds the collector, adds the collector output to a storage tank
''' temperature, and then meets the house heat loss from the tank or, once the tank reaches its
''' floor, from a furnace. Each hour is appended as an OHstruc to the shared OHlist. The report
''' routines only read OHlist and the settings that Runsimulation assigns, so Main runs the report
''' only after Runsimulation returns True. Daily, monthly and yearly rows reuse OHstruc, with totals
''' summed from the hourly records.
''' </summary>
Module OutHouse
    ' Simulate a heating system (flat plate collector with selective surface)
    Private Const DegPerRad As Single = 57.3F
    ''' <summary>
    ''' Holds one boxed OHstruc per simulated hour, in simulation order. Only Runsimulation adds to
    ''' it, and nothing here clears it, so a second run would append to the first.
    ''' </summary>
    Public OHlist As New ArrayList()

    Dim Title As String
    Dim WxFileName As String
    Dim OutFileName As String
    Dim StartMonth As Integer
    Dim EndMonth As Integer
    ''Simulation options
    Dim Longitude, Latitude As Single
    Dim AltitudeMSL As Single
    ''' <summary>
    ''' Multiplied by the setpoint minus the outdoor dry-bulb temperature, this gives the hourly
    ''' house loss.
    ''' </summary>
    Dim HhouLoss As Single 'Watts/degK
    Dim Thou As Single
    Dim Whouse As Single
    'Collector parameters
    Dim ColArea As Single
    Dim ColAzimuth As Single 'radians
    Dim ColTilt As Single 'radians
    Dim ReflecFactor As Single
    Dim ColYIntercept As Single
    Dim ColSlope As Single
    'Storage parameters
    Dim Wstor As Single

    Function Runsimulation() As Boolean
        Title = "Example simulation -- Flat Plate Selective Collector"
        OutFileName = "FPColSelAbsorbOut.txt"
        ' The season runs October to March and crosses the year end, which is why the record index
        ' wraps in the loop.
        StartMonth = 10
        EndMonth = 3
        WxFileName = "Billings.TM2"
        Longitude = 1.895288 'radians
        Latitude = 0.8027923 'radians
        AltitudeMSL = 5000.0
        Wstor = 4000.0 'Watts*h/degK
        HhouLoss = 250.0 'Watts/degK
        Thou = 70.0 'House setpoint temp degF
        ColArea = 200.0
        ColAzimuth = 0 'degrees South
        ColTilt = 90 / DegPerRad 'radians
        ' Scales the direct-normal irradiance, so 800 becomes 880.
        ReflecFactor = 1.1
        ColYIntercept = 0.737
        ColSlope = -0.805
        'End of definitions

        Dim TS As New TMYcls()
        Dim OH As OHstruc
        Dim sunvec As New VectorCls()
        ' Fixed at 1, so the tank arithmetic below depends on Wstor alone.
        Dim Area As Single = 1.0
        Dim Efic As Single
        Dim OHloss As Single
        Dim Qcol As Single
        Dim Qnet, Qfurnace As Single
        Dim HtFrac As Single
        Dim StartOHRecNo As Integer
        Dim EndOHRecNo As Integer
        Dim Rec As TMYstruc
        Dim idn As Single
        Dim idif As Single
        Dim COL As New CollectorEcurveCls()
        Dim sun As New SunCls(1, StartMonth, 2001, 12, Longitude, Latitude, AltitudeMSL)
        sun.Latitude = Latitude
        sun.Longitude = Longitude
        sun.Altitude = AltitudeMSL
        sun.Year = 2001
        ' Each assignment triggers a full collector recalculation using all current fields, so the
        ' order of these settings does not change the result.
        COL.Area = ColArea
        COL.Azimuth = ColAzimuth
        COL.Tilt = ColTilt
        COL.Slope = ColSlope
        COL.YIntercept = ColYIntercept

        ' Tstor is the working tank temperature and Tmin the floor below which no heat is drawn
        ' from the tank.
        Dim Tstor As Single = 100.0
        Dim Tmin As Single = 90.0

        ' Returning False makes Main skip the report, since OHlist would be empty.
        If Not TS.ReadTMYFile(WxFileName) Then
            Console.WriteLine("Could not find or read the TMY Weather file: " & WxFileName)
            Console.WriteLine("The weather file is probably not in the current directory")
            Console.WriteLine("Your Current Directory is: " & System.IO.Directory.GetCurrentDirectory())
            Return False
        End If
        ' The loop runs from October 1 hour 1 up to, but not including, the record for March 30
        ' hour 1.
        StartOHRecNo = TS.TMYrecIndexForDate(StartMonth, 1, 1)
        EndOHRecNo = TS.TMYrecIndexForDate(EndMonth, 30, 1)
        Dim RecIndex As Integer
        RecIndex = StartOHRecNo
        ' The loop uses <> rather than <, so it ends only because the wrap at 8760 eventually
        ' reaches EndOHRecNo.
        Do While RecIndex <> EndOHRecNo
            Rec = TS.TMYrec(RecIndex)
            ' Compute Qcol -- radiation into collector
            sun.DayOfMonth = Rec.Day
            sun.Month = Rec.Month
            sun.ASThr = Rec.Hour
            sunvec = sun.ToSunVector()
            idn = Rec.Idn
            ' The horizontal diffuse is scaled by the collector's view factor before it is handed
            ' over. A vertical plate halves it.
            idif = Rec.Ihorzdif * (1.0 + Math.Cos(COL.Tilt)) / 2.0
            idn *= ReflecFactor
            'Compute OHloss, Qout and efic
            OHloss = HhouLoss * (Thou - Rec.Tdb)
            If OHloss <= 0.0 Then OHloss = 0.1
            ' Ti is set last from the current tank temperature, so Efic and QOut, read right
            ' after, reflect every input of this hour.
            COL.SunVector = sunvec
            COL.Idn = idn
            COL.Idif = idif
            COL.Ta = Rec.Tdb
            COL.Ti = Tstor
            Efic = COL.Efic
            Qcol = COL.QOut
            ' The tank gains Qcol / Wstor degrees. For example, 8000 with Wstor 4000 raises it by
            ' 2.
            Tstor += Qcol / Wstor

            ' Qnet is the heat stored above Tmin. At Tstor 102 it is 12 × 4000 = 48000, which
            ' exceeds a 10000 loss, so the tank drops 2.5 degrees to 99.5. Otherwise the tank is
            ' set to Tmin and the furnace supplies the shortfall.
            Qnet = (Tstor - Tmin) * Wstor * Area
            If Qnet > OHloss Then
                Tstor -= OHloss / (Wstor * Area)
                Qfurnace = 0.0
            Else
                Tstor = Tmin
                Qfurnace = OHloss - Qnet
            End If

            ' This can exceed 1 when the collector delivers more than the hour's loss.
            HtFrac = Qcol / OHloss

            ' 8760 is the last hourly record of the year, so the next index is 1.
            If RecIndex = 8760 Then
                RecIndex = 1     'Handle year wraparound
            Else
                RecIndex += 1
            End If

            ' "H" marks hourly rows. DaySum, MonthSum and YearSum use "D", "M" and "Y".
            OH.Code = "H"
            OH.Month = Rec.Month
            OH.Day = Rec.Day
            OH.Hour = Rec.Hour
            OH.Tamb = Rec.Tdb
            OH.Idn = idn
            OH.Idif = idif
            OH.Itot = idn + idif
            OH.Tstor = Tstor
            OH.QColOut = Qcol
            OH.Efic = Efic
            OH.HtFrac = HtFrac
            OH.QHouLoss = OHloss
            OH.THou = Thou
            OH.Qfurnace = Qfurnace
            ' OHstruc is a value type, so adding it boxes a copy and reusing OH on the next pass
            ' leaves earlier entries unchanged.
            OHlist.Add(OH)
        Loop
        Return True
    End Function

    Sub WriteOHDef(ByVal f As System.IO.StreamWriter)
        Dim aString As String
        f.WriteLine()
        aString = "Title: " & Title & " Town: " & WxFileName

        f.WriteLine(aString)
        aString = "House: Loss = {0,8:F0} "
        f.WriteLine(aString, HhouLoss)
        aString = "Collector: Area = {0,8:F0}  Azimuth = {1,6:F0}  Tilt = {2,6:F0} Yincept = {3,6:F2} Slope = {4,6:F2}"
        ' Angles are held in radians and printed in degrees.
        f.WriteLine(aString, ColArea, ColAzimuth * OutHouse.DegPerRad, ColTilt * OutHouse.DegPerRad, _
                      ColYIntercept, ColSlope)
        aString = "Storage: Wstor = {0,8:F0} "
        f.WriteLine(aString, Wstor)
        f.WriteLine()
    End Sub

    Sub WriteSummaryStuff(ByVal f As System.IO.StreamWriter)
        f.WriteLine()
        f.WriteLine("TstorHigh    = {0,6:F1}    TstorLow    = {1,6:F1}", TstorHigh(), TstorLow())
        f.WriteLine("TambientHigh = {0,6:F1}    TambientLow = {1,6:F1}", TambHigh(), TambLow())
        f.WriteLine()
    End Sub

    Sub WriteOHHeader(ByVal f As System.IO.StreamWriter)
        f.WriteLine("  Date----------  Temp    Sun-------  Storage  Collector ----------  House---------  Furnace")
        f.WriteLine("  Mon   Day   Hr  Tamb    Idn   Idif  Tstor    QColOut   Efic  Frac  QhouLoss  Thou  Qfurnace")
    End Sub

    Sub WriteOHSummaryHeader(ByVal f As System.IO.StreamWriter)
        f.WriteLine("  Mon   Day                                    QColOut         Frac  QhouLoss        Qfurnace")
    End Sub


    Sub WriteOHSummary(ByVal OHrec As OHstruc, ByVal f As System.IO.StreamWriter)
        Dim aString As String
        aString = "{0,1:C1}{1,4:F0}  {2,4:F0}                                  {3,9:F0}        {4,5:F2} {5,9:F0}       {6,8:F0} "
        f.WriteLine(aString, OHrec.Code, OHrec.Month, OHrec.Day, OHrec.QColOut, OHrec.HtFrac, OHrec.QHouLoss, _
                    OHrec.Qfurnace)
    End Sub

    Sub WriteOH(ByVal OHrec As OHstruc, ByVal f As System.IO.StreamWriter)
        Dim aString As String
        aString = "{0,1:C1}{1,4:F0}  {2,4:F0} {3,4:F0} {4,5:F1} {5,6:F1} {6,6:F1}{7,7:F1}  {8,9:F0}  {9,5:F2} {10,5:F2} {11,9:F0} {12,5:F0} {13,8:F0} "
        f.WriteLine(aString, OHrec.Code, OHrec.Month, OHrec.Day, OHrec.Hour, OHrec.Tamb, OHrec.Idn, _
                     OHrec.Idif, OHrec.Tstor, OHrec.QColOut, OHrec.Efic, OHrec.HtFrac, OHrec.QHouLoss, _
                     OHrec.THou, OHrec.Qfurnace)
    End Sub

    ''' <summary>
    ''' After each hour-24 row, the optional day summary and a fresh header are written. Each DaySum
    ''' call scans the whole list.
    ''' </summary>
    Sub YearByHour(ByVal DoSums As Boolean, ByVal f As System.IO.StreamWriter)
        Dim OHrec As OHstruc
        For Each OHrec In OHlist
            WriteOH(OHrec, f)
            If OHrec.Hour = 24 Then
                If DoSums Then
                    DaySum(OHrec.Month, OHrec.Day, f)
                End If
                WriteOHHeader(f)
            End If
        Next
    End Sub

    Sub MonthByHour(ByVal Month As Integer, ByVal f As System.IO.StreamWriter)
        Dim OHrec As OHstruc
        For Each OHrec In OHlist
            If OHrec.Month = Month Then
                WriteOH(OHrec, f)
            End If
        Next
    End Sub

    Sub DayByHour(ByVal Month As Integer, ByVal Day As Integer, ByVal f As System.IO.StreamWriter)
        Dim OHrec As OHstruc
        For Each OHrec In OHlist
            If OHrec.Month = Month And OHrec.Day = Day Then
                WriteOH(OHrec, f)
            End If
        Next
    End Sub

    Sub DaySum(ByVal Month As Integer, ByVal Day As Integer, ByVal f As System.IO.StreamWriter)
        Dim OHrec As OHstruc
        Dim DayOHS As New OHstruc()
        For Each OHrec In OHlist
            If OHrec.Month = Month And OHrec.Day = Day Then
                DayOHS.QColOut += OHrec.QColOut
                DayOHS.QHouLoss += OHrec.QHouLoss
                DayOHS.Qfurnace += OHrec.Qfurnace
            End If
        Next
        ' With no matching records both sums are 0 and the ratio is NaN. Otherwise QHouLoss is at
        ' least 0.1 per hour.
        DayOHS.HtFrac = DayOHS.QColOut / DayOHS.QHouLoss
        DayOHS.Month = Month
        DayOHS.Day = Day
        DayOHS.Code = "D"
        WriteOHSummary(DayOHS, f)
    End Sub

    Sub MonthSum(ByVal Month As Integer, ByVal f As System.IO.StreamWriter)
        Dim OHrec As OHstruc
        Dim MonOHS As New OHstruc()
        For Each OHrec In OHlist
            If OHrec.Month = Month Then
                MonOHS.QColOut += OHrec.QColOut
                MonOHS.QHouLoss += OHrec.QHouLoss
                MonOHS.Qfurnace += OHrec.Qfurnace
            End If
        Next
        MonOHS.HtFrac = MonOHS.QColOut / MonOHS.QHouLoss
        MonOHS.Month = Month
        MonOHS.Code = "M"
        ' Months with zero totals are skipped, which drops the months outside the simulated
        ' season.
        If MonOHS.QColOut <> 0.0 And MonOHS.QHouLoss <> 0.0 Then
            WriteOHSummary(MonOHS, f)
        End If
    End Sub


    Sub YearSum(ByVal f As System.IO.StreamWriter)
        Dim OHrec As OHstruc
        Dim YearOHS As New OHstruc()
        For Each OHrec In OHlist
            YearOHS.QColOut += OHrec.QColOut
            YearOHS.QHouLoss += OHrec.QHouLoss
            YearOHS.Qfurnace += OHrec.Qfurnace
        Next
        YearOHS.HtFrac = YearOHS.QColOut / YearOHS.QHouLoss
        YearOHS.Code = "Y"
        WriteOHSummary(YearOHS, f)
    End Sub

    Function TambLow() As Single
        Dim OHrec As OHstruc
        ' The sentinels are returned unchanged when OHlist is empty. The same holds for the other
        ' extreme finders.
        TambLow = 500.0
        For Each OHrec In OHlist
            If OHrec.Tamb < TambLow Then
                TambLow = OHrec.Tamb
            End If
        Next
    End Function

    Function TambHigh() As Single
        Dim OHrec As OHstruc
        TambHigh = -100.0
        For Each OHrec In OHlist
            If OHrec.Tamb > TambHigh Then
                TambHigh = OHrec.Tamb
            End If
        Next
    End Function

    Function IdnHigh() As Single
        Dim OHrec As OHstruc
        IdnHigh = -50.0
        For Each OHrec In OHlist
            If OHrec.Idn > IdnHigh Then
                IdnHigh = OHrec.Idn
            End If
        Next
    End Function

    Function TstorHigh() As Single
        Dim OHrec As OHstruc
        TstorHigh = -50.0
        For Each OHrec In OHlist
            If OHrec.Tstor > TstorHigh Then
                TstorHigh = OHrec.Tstor
            End If
        Next
    End Function

    Function TstorLow() As Single
        Dim OHrec As OHstruc
        TstorLow = 500.0
        For Each OHrec In OHlist
            If OHrec.Tstor < TstorLow Then
                TstorLow = OHrec.Tstor
            End If
        Next
    End Function

    Sub DoSimulationReport()
        ' The file is created in the current directory, replacing any existing one, and is closed
        ' at the end of this routine.
        Dim f As New System.IO.StreamWriter(OutFileName)
        Console.WriteLine("writing output to: " & System.IO.Directory.GetCurrentDirectory() & "\" & OutFileName)
        WriteOHDef(f)
        WriteSummaryStuff(f)
        f.WriteLine()
        f.WriteLine("Month Summaries:")
        WriteOHSummaryHeader(f)
        For i As Integer = 1 To 12
            MonthSum(i, f)
        Next
        f.WriteLine()
        f.WriteLine("Year Summary:")
        YearSum(f)
        f.WriteLine()
        f.WriteLine()
        f.WriteLine("Hourly output for a couple days that look interesting:")
        f.WriteLine("Warmish fall day with good sun -- tank mid temp -")
        WriteOHHeader(f)
        ' Each day is printed hour by hour and then followed by its "D" summary row.
        DayByHour(10, 9, f)
        DaySum(10, 9, f)
        f.WriteLine("Very Cold, but clear December day")
        WriteOHHeader(f)
        DayByHour(12, 10, f)
        DaySum(12, 10, f)
        f.WriteLine()
        f.WriteLine("Hourly Output for the entire simulation: ")
        WriteOHHeader(f)
        YearByHour(True, f)
        f.Close()
    End Sub

    Public Sub Main()
        ' The buffer is widened so the long report rows printed to the console are not wrapped.
        Console.BufferWidth = 140
        Console.BufferHeight = 500
        If Runsimulation() Then
            DoSimulationReport()
        End If
        Console.WriteLine("Done")
        Console.WriteLine("Hit <enter> to continue")
        Console.ReadLine()
    End Sub
    ''' <summary>
    ''' Holds one output row. Summary rows fill only the totals, HtFrac, Code and date fields and
    ''' leave the rest zero.
    ''' </summary>
    Public Structure OHstruc
        Dim Code As Char
        Dim Month As Integer
        Dim Day As Integer
        Dim Hour As Integer
        Dim Tamb As Single
        Dim Idn As Single
        Dim Idif As Single
        Dim Itot As Single
        Dim Tstor As Single
        Dim QColOut As Single
        Dim Efic As Single
        Dim HtFrac As Single
        Dim QHouLoss As Single
        Dim THou As Single
        Dim Qfurnace As Single
    End Structure
End Module
