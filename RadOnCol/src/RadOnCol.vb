Imports System.IO

Module RadOnCol
    ' This calculates Collector Radiation (photocell) for a given day and
    ' takes into account the atmosphereic transmittance and angke of incidence.
    ' Finally the total radiation for a day in BTU/day is calculated for each
    ' time interval.  It puts the results in a file (DayOut.txt) suitable for 
    ' importing into a spreadsheet.  Note if csv is false then fixed format files 
    ' are created. If csv is true then comma delimited (for spreadsheets) outputs
    ' are created. 

    'Change log
    ' 1.0 Initial version  8/10/03 
    ' 1.1 Bug fixes.  
    ' 1.2 added hours sunrise to output file 9/10/03
    ' 1.21 08/26/04 clarified units at end of County table

    ' Public strucr  DayRec
    Public Structure DayRec
        ''' <summary>
        ''' Month and Day identify the sample day. The Cum fields are one-day sums of hourly values
        ''' per square foot of collector, so multiply by Area for the whole collector.
        ''' </summary>
        Dim Month As Short
        Dim Day As Short
        Dim IdnCum As Double
        Dim IdifCum As Double
        Dim IcoldirCum As Double
        Dim IcoldifCum As Double
    End Structure

    ''' <summary>
    ''' The two factors are near-inverses. For example, 40 * 0.017453225 = 0.69813 rad, and 0.69813
    ''' * 57.296 = 40.0 deg.
    ''' </summary>
    Public Const DegPerRad As Single = 57.296
    Public Const RadPerDeg As Single = 0.017453225
    ''' <summary>
    ''' This one flag selects comma-separated or fixed-width text for both SunnyDay and SunnyYear.
    ''' </summary>
    Public csv As Boolean = False


    ''' <summary>
    ''' Tilt, Azimuth and Latitude are in radians, since every print converts them with DegPerRad.
    ''' Area is in square feet and Altitude in feet. Azimuth is measured from South, with positive
    ''' to the East.
    ''' </summary>
    Public Function SunnyDay(ByVal Month As Short, ByVal Day As Short, _
    ByVal Tilt As Single, ByVal Azimuth As Single, _
    ByVal Area As Single, ByVal Latitude As Single, _
    ByVal Altitude As Single, _
    ByVal outStream As Stream) As DayRec
        ' This function will  calc the collector response  for the given day 

        Dim Collector As New CollectorCls ' Object to calc the collector Sun relationship 
        Dim AzimuthJ() As Double, AltJ() As Double ' Solar Az and altitutde for jth time
        Dim IdnJ() As Double, IdifJ() As Double ' Direct and diffuse radiation at normal for jth time
        Dim IcoldirJ() As Double
        Dim IcoldifJ() As Double, IcolTotJ() As Double
        Dim IhorzJ() As Double, IncidAngJ() As Double ' Horizontal radiation at jth time, Incidence angle
        Dim IdnTot, IdifTot, IhorzTot, IcoldirTot, IcoldifTot, IcoltotTot As Double ' Totals for the day
        Dim j As Integer
        Dim AzimuthAng, AltAng, Idiffuse, Idn, Ihorz, Icoldir, Icoldif, Icoltot, IncidAng As Double
        Dim Sun As New SunCls   ' Object to calc the Sun position 
        Dim SunRise As Single
        Dim ToSVector As New VectorCls  ' Vector to the Sun

        ' First dimension all the arrays to hold
        '  the 24 hours of data.

        ReDim AzimuthJ(0 To 24)
        ReDim AltJ(0 To 24)
        ReDim IdnJ(0 To 24)
        ReDim IdifJ(0 To 24)
        ReDim IhorzJ(0 To 24)
        ReDim IcoldirJ(0 To 24)
        ReDim IcoldifJ(0 To 24)
        ReDim IcolTotJ(0 To 24)
        ReDim IncidAngJ(0 To 24)

        With Collector
            .Area = Area
            .Tilt = Tilt
            .Azimuth = Azimuth
        End With

        'This initializes the SUN object with the current
        ' location.  The solar calculation returns LST so
        ' set Longitude to zero.  
        With Sun
            .Year = 2003
            .Month = Month
            .DayOfMonth = Day
            .Longitude = 0
            .Latitude = Latitude
            .Altitude = Altitude
        End With

        ' Sunrise is read once per day, before any hour is assigned to ASThr.
        SunRise = Sun.Sunrise

        ' Index 0 of each array is never filled and stays zero. Hour j is passed as ASThr, and
        ' each value is a rate for that hour. Since the step is one hour, the 24 summed rates give
        ' a daily total, e.g. 24 hours at 10 BTU/hr-ft^2 each would sum to 240 BTU/day-ft^2.
        For j = 1 To 24
            With Sun
                .ASThr = j
                ToSVector = .ToSunVector
                AzimuthAng = .AzimuthAng
                AltAng = .AltAng
                ' Sun values are per square foot. Only the horizontal and collector columns are
                ' multiplied by Area when printed.
                Idn = .Idn
                Idiffuse = .Idiffuse
                Ihorz = .Ihorz
            End With
            With Collector
                ' All three collector inputs for this hour are set before any collector result is
                ' read.
                .Idn = Idn
                .Idif = Idiffuse
                .SunVector = ToSVector
                Icoldir = .Icoldir
                Icoldif = .Icoldif
                Icoltot = .Icoltot
                IncidAng = .IncidAngle
            End With

            AzimuthJ(j) = AzimuthAng
            AltJ(j) = AltAng
            IdnJ(j) = Idn
            IdnTot = IdnTot + IdnJ(j)
            IdifJ(j) = Idiffuse
            IdifTot = IdifTot + IdifJ(j)
            IhorzJ(j) = Ihorz
            IhorzTot = IhorzTot + IhorzJ(j)
            IcoldirJ(j) = Icoldir
            IcoldirTot = IcoldirTot + IcoldirJ(j)
            IcoldifJ(j) = Icoldif
            IcoldifTot = IcoldifTot + IcoldifJ(j)
            IcolTotJ(j) = Icoltot
            IcoltotTot = IcoltotTot + IcolTotJ(j)
            IncidAngJ(j) = IncidAng
        Next

        Dim oWrite As StreamWriter

        ' With no stream nothing is written and only the returned totals are produced. SunnyYear
        ' relies on this by passing Nothing.
        If (Not outStream Is Nothing) Then
            oWrite = New StreamWriter(outStream)


            ' For development we use this variable at top to determine if file is 
            ' fixed format (false) or csv, meant for importing into spreadshees (true)
            If csv Then
                oWrite.WriteLine()
                oWrite.WriteLine("Solar Radiation on Collector for day of: {0,2}/{1,2}", _
                    Month, Day)
                oWrite.WriteLine()
                oWrite.WriteLine("  Collector Area:,{0,8:F1},(sqft)", Area)
                oWrite.WriteLine("  Collector Azimuth:,{0,8:F1},(deg) measured from South, + is to East", Azimuth * DegPerRad)
                oWrite.WriteLine("  Collector Tilt:,{0,8:F1},(deg) measured from horizontal", Tilt * DegPerRad)
                oWrite.WriteLine("  Latitude:,{0,8:F1},(deg)", Latitude * DegPerRad)
                oWrite.WriteLine("  Altitude:,{0,8:F1},(ft) Above Sea Level", Altitude)
                oWrite.WriteLine("  Sun Rise:,{0,8:F1},(hr) Sunrise in solar time", SunRise)
                oWrite.WriteLine()
                oWrite.WriteLine("Time,Sun ---,,,,Collector --")
                oWrite.WriteLine("Hour,Az,Elev,DirNormal,Diffuse,Total,HorzTot,IncidAng,Direct,Diffuse,ITotal")
                oWrite.WriteLine()
                ' Only hours 4 to 20 are printed. Hours outside this range still count in the
                ' totals.
                For hr As Short = 4 To 20
                    oWrite.WriteLine( _
                        "{0,4:N0},{1,6:F1},{2,6:F1},{3,6:F0},{4,6:F0},{5,6:F0},{6,6:F0},{7,6:F0},{8,6:F0},{9,6:F0},{10,6:F0}", _
                        hr, AzimuthJ(hr) * DegPerRad, AltJ(hr) * DegPerRad, _
                        IdnJ(hr), IdifJ(hr), IdnJ(hr) + IdifJ(hr), Area * IhorzJ(hr), IncidAngJ(hr) * DegPerRad, _
                        Area * IcoldirJ(hr), Area * IcoldifJ(hr), Area * IcolTotJ(hr))
                Next
                oWrite.WriteLine(",,,-----,------,------,-----,,-----,-----,-----")

                ' Day Total sums all 24 computed hours, not only the rows 4 to 20 printed above.
                oWrite.WriteLine( _
                    "Day Total,,,{0,6:F0},{1,6:F0},{2,6:F0},{3,6:F0},,{4,6:F0},{5,6:F0},{6,6:F0} ", _
                    IdnTot, IdifTot, IdnTot + IdifTot, Area * IhorzTot, Area * IcoldirTot, Area * IcoldifTot, Area * IcoltotTot)

                oWrite.WriteLine()
                oWrite.WriteLine("Angles in degrees")
                oWrite.WriteLine("Radiations in BTU/hr")
                oWrite.WriteLine("DayTotal in BTU/day ")
                oWrite.WriteLine("1 BTU/hr-ft^2 = 3.152 W/m^2 ")

            Else

                ' output a fixed format file 

                oWrite.WriteLine()
                oWrite.WriteLine("Solar Radiation on Collector for day of: {0,2}/{1,2}", Month, Day)
                oWrite.WriteLine()
                oWrite.WriteLine("  Collector Area:      {0,8:F1} (sqft)", Area)
                oWrite.WriteLine("  Collector Azimuth:   {0,8:F1} (deg) measured from South, + is to East", Azimuth * DegPerRad)
                oWrite.WriteLine("  Collector Tilt:      {0,8:F1} (deg) measured from horizontal", Tilt * DegPerRad)
                oWrite.WriteLine("  Latitude:            {0,8:F1} (deg)", Latitude * DegPerRad)
                oWrite.WriteLine("  Altitude:            {0,8:F1} (ft) Above Sea Level", Altitude)
                oWrite.WriteLine("  Sun Rise:            {0,8:F1} (hr) Sunrise in solar time", SunRise)
                oWrite.WriteLine()
                oWrite.WriteLine("Time    Sun --------------------------------    Collector ------------------------------")
                oWrite.WriteLine("Hour    Az   Elev  DirNormal  Diffuse  Total    HorzTot IncidAng Direct Diffuse   ITotal")
                oWrite.WriteLine()
                For hr As Short = 4 To 20
                    oWrite.WriteLine( _
                        "{0,4:N0} {1,6:F1} {2,6:F1} {3,6:F0}   {4,6:F0}   {5,6:F0}   {6,6:F0}  {7,6:F0}   {8,6:F0}   {9,6:F0}   {10,6:F0}", _
                        hr, AzimuthJ(hr) * DegPerRad, AltJ(hr) * DegPerRad, _
                        IdnJ(hr), IdifJ(hr), IdnJ(hr) + IdifJ(hr), Area * IhorzJ(hr), _
                    IncidAngJ(hr) * DegPerRad, Area * IcoldirJ(hr), Area * IcoldifJ(hr), Area * IcolTotJ(hr))
                Next

                oWrite.WriteLine("                    -----   ------   ------    -----            -----    -----    -----")
                oWrite.WriteLine( _
                    "Day Total          {0,6:F0}   {1,6:F0}   {2,6:F0}   {3,6:F0}           {4,6:F0}   {5,6:F0}   {6,6:F0} ", _
                    IdnTot, IdifTot, IdnTot + IdifTot, Area * IhorzTot, Area * IcoldirTot, Area * IcoldifTot, Area * IcoltotTot)


                oWrite.WriteLine()
                oWrite.WriteLine("Angles in degrees, Radiations in BTU/hr, DayTotal in BTU/day ")
                oWrite.WriteLine("1 BTU/hr-ft^2 = 3.152 W/m^2 ")

            End If

            ' Closing the writer also closes outStream, so a caller cannot write more to that
            ' stream after SunnyDay returns.
            oWrite.Close()

        End If

        ' The returned sums are per square foot, not multiplied by Area. The collector total is
        ' IcoldirCum plus IcoldifCum, which is how SunnyYear rebuilds it.
        SunnyDay.Month = Month
        SunnyDay.Day = Day
        SunnyDay.IdnCum = IdnTot
        SunnyDay.IdifCum = IdifTot
        SunnyDay.IcoldirCum = IcoldirTot
        SunnyDay.IcoldifCum = IcoldifTot

    End Function


    ''' <summary>
    ''' SunnyDay is run on the same Day of each of the 12 months. The year table and its Sum row
    ''' therefore cover twelve sample days, not every day of the year.
    ''' </summary>
    Function SunnyYear(ByVal Day As Short, _
    ByVal Tilt As Single, ByVal Azimuth As Single, _
    ByVal Area As Single, ByVal Latitude As Single, _
    ByVal Altitude As Single, ByVal outStream As Stream) As DayRec
        ' A function to calculate the year worth of collected sun data 
        ' Just a wrapper aroung SunnyDay(. 

        Dim outStreamDay As Stream = Nothing ' DayOut stream 
        ' Indices 0 to 13 exist, but only 1 to 12 are filled and printed.
        Dim MonthYear(13) As DayRec
        Dim YearOutStream As StreamWriter   ' YearOut stream 
        ' Sums of IdnCum, IdifCum, IcoldirCum and IcoldifCum, all per square foot over the twelve
        ' sample days.
        Dim IcoldifSum As Double, IcoldirSum As Double, IdnSum As Double, IdifSum As Double
        Dim I As Short, J As Short

        ' dimension an array to hold data for the entire year
        ' and initialize each month to zero.
        For I = 0 To 13
            MonthYear(I) = New DayRec
        Next

        ' outStream must not be Nothing, because the StreamWriter constructor throws on a null
        ' stream.
        YearOutStream = New StreamWriter(outStream)

        ' For each month:
        For I = 1 To 12
            ' go through and calculate the collector gain
            ' Don't write the info for each day to a file just the cumulative 
            ' for each day
            MonthYear(I) = SunnyDay(I, Day, Tilt, Azimuth, Area, Latitude, Altitude, outStreamDay)

            ' Caclulate some sums 
            IdnSum += MonthYear(I).IdnCum
            IdifSum += MonthYear(I).IdifCum
            IcoldirSum += MonthYear(I).IcoldirCum
            IcoldifSum += MonthYear(I).IcoldifCum
        Next

        ' Write out the values 
        If csv Then
            YearOutStream.WriteLine()
            YearOutStream.WriteLine("Month by Month Summary of Sun on Collector")
            YearOutStream.WriteLine("(100% sunny weather)")
            YearOutStream.WriteLine()
            YearOutStream.WriteLine("  Collector Area:,{0,8:F1},(sqft)", Area)
            YearOutStream.WriteLine("  Collector Azimuth:,{0,8:F1},(deg) measured from South", Azimuth * DegPerRad)
            YearOutStream.WriteLine("  Collector Tilt:,{0,8:F1}, (deg) measured from horiz", Tilt * DegPerRad)
            YearOutStream.WriteLine("  Latitude:,{0,8:F1}, (deg)", Latitude * DegPerRad)
            YearOutStream.WriteLine("  Altitude above SL:,{0,8:F1}, (ft) Above Sea Level", Altitude)
            YearOutStream.WriteLine()
            YearOutStream.WriteLine("Date --,,Sun -----,,,  Collector --")
            YearOutStream.WriteLine("Month,Day,Direct Normal,Difuse, Total, Direct, Difuse, Total")
            For J = 1 To 12
                ' The collector columns are 10 wide because they hold Area-scaled values.
                YearOutStream.WriteLine("{0,4},{1,4},{2,6:F0},{3,6:F0},{4,6:F0},{5,10:F0},{6,10:F0},{7,10:F0}", J, Day, _
                    MonthYear(J).IdnCum, MonthYear(J).IdifCum, MonthYear(J).IdnCum + MonthYear(J).IdifCum, _
                    Area * MonthYear(J).IcoldirCum, Area * MonthYear(J).IcoldifCum, Area * MonthYear(J).IcoldifCum + Area * MonthYear(J).IcoldirCum)
            Next
            YearOutStream.WriteLine("Sum,,{0,6:F0}, {1,6:F0},{2,6:F0},{3,10:F0},{4,10:F0},{5,10:F0}", IdnSum, IdifSum, _
                                    IdnSum + IdifSum, Area * IcoldirSum, Area * IcoldifSum, Area * IcoldirSum + Area * IcoldifSum)

            YearOutStream.WriteLine()
            YearOutStream.WriteLine("Radiation in BTU/day")

        Else
            ' Write the data in a fixed format file
            YearOutStream.WriteLine()
            YearOutStream.WriteLine("Month by Month Summary of Sun on Collector")
            YearOutStream.WriteLine("(100% sunny weather)")
            YearOutStream.WriteLine()
            YearOutStream.WriteLine("  Collector Area:   {0,8:F1} (sqft)", Area)
            YearOutStream.WriteLine("  Collector Azimuth:{0,8:F1} (deg) measured from South", Azimuth * DegPerRad)
            YearOutStream.WriteLine("  Collector Tilt:   {0,8:F1} (deg) measured from horiz", Tilt * DegPerRad)
            YearOutStream.WriteLine("  Latitude:         {0,8:F1} (deg)", Latitude * DegPerRad)
            YearOutStream.WriteLine("  Altitude above SL:{0,8:F1} (ft) Above Sea Level", Altitude)
            YearOutStream.WriteLine()
            YearOutStream.WriteLine("Date ----  Sun ----------------  Collector -----------------------")
            YearOutStream.WriteLine("Month Day  Direct   Di-   Total    Direct      Difuse     Total")
            YearOutStream.WriteLine("           Normal   fuse ")

            For J = 1 To 12
                YearOutStream.WriteLine("{0,4} {1,4} {2,6:F0}  {3,6:F0} {4,6:F0} {5,10:F0} {6,10:F0} {7,10:F0}", _
                    J, Day, MonthYear(J).IdnCum, MonthYear(J).IdifCum, MonthYear(J).IdnCum + MonthYear(J).IdifCum, _
                    Area * MonthYear(J).IcoldirCum, Area * MonthYear(J).IcoldifCum, _
                    Area * MonthYear(J).IcoldifCum + Area * MonthYear(J).IcoldirCum)
            Next

            YearOutStream.WriteLine("Sum       {0,6:F0}  {1,6:F0} {2,6:F0} {3,10:F0} {4,10:F0} {5,10:F0}", _
            IdnSum, IdifSum, IdnSum + IdifSum, Area * IcoldirSum, Area * IcoldifSum, _
            Area * IcoldirSum + Area * IcoldifSum)

            YearOutStream.WriteLine()
            YearOutStream.WriteLine("Radiation in BTU/day")

        End If
        ' Closing the writer also closes outStream.
        YearOutStream.Close()

    End Function

    Sub main()

        ' This routine is here for testing purposes.
        ' It builds the year output file name for each collector width
        ' from 0 to 40 in 10 deg increments.

        Dim Tilt As Single, Azimuth As Single, Latitude As Single
        Dim Width As Single, Day As Short, Area As Short, Altitude As Single
        Dim StartWidth As Single
        Dim FileDayOut As String, FileYearOut As String
        Dim curDir As String = System.IO.Directory.GetCurrentDirectory

        Area = 6
        Day = 21
        Width = 40 * RadPerDeg
        Latitude = 0
        Azimuth = 1
        Altitude = 0
        ' SunnyDay expects radians, so degree values are converted here.
        Tilt = 40 * RadPerDeg
        StartWidth = 0
        FileDayOut = "c:\Documents and Settings\Bravelix\My Documents\Visual Studio Projects\RadOnCol\DayOut.txt"
        FileYearOut = "c:\Documents and Settings\Bravelix\My Documents\Visual Studio Projects\RadOnCol\YearOut"

        Dim foutYear As String
        ' Width is reused here as a degree count for the file name, replacing the radian value set
        ' earlier.
        For Width = 0 To 40 Step 10
            foutYear = FileYearOut & Width & ".txt"
        Next
    End Sub

End Module
