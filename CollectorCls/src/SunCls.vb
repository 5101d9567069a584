Option Explicit On
Option Strict On

''' <summary>
''' Computes sun position and clear-sky radiation. Setters only clear UpToDate; every result getter
''' reruns ReCalc when needed, so many inputs can change for one recalculation.
''' </summary>
Public Class SunCls
    ' This file contains the routine for the solar angle calc.
    '  all angles in radians
    Public Const RadPerDeg as single = .017453225
    Public Const DegPerRad as single = 57.296
    ''' <summary>
    ''' Scaled by the day-of-year factor in ReCalc, so Ioext stays within 3.3% of this value.
    ''' </summary>
    Public Const Isc as single = 429.0

    ' clear sky model tables
    Public ReadOnly DayNo as Double() = _             ' referring to beginning of month
        New Double() {19.85, 54.06, 80.0, 110.47, 140.15, 172.5, 201.84,  _
                    232.49, 265.0, 292.34, 324.2, 357.5}
    Public ReadOnly Decl as Double() = _              ' on the middle of the month
        New Double() {-20, -10, 0, 11.6, 20.0, 23.45, 20.6, 12.3, _
          0, -10.5, -19.8, -23.45}
    Public ReadOnly A as Double() = _ 
        New Double() {390.0, 385, 376, 360, 350, 345, 344, 351, 365, 378, 387, 391}
    Public ReadOnly B as Double() = _ 
        New Double() {0.142, 0.144, 0.156, 0.18, 0.196, 0.205, 0.207, 0.201, 0.177, 0.16, 0.149, 0.142}
    Public ReadOnly C as Double() = _ 
        New Double() {0.058, 0.06, 0.071, 0.097, 0.121, 0.134, 0.136, 0.122, 0.092, 0.073, 0.063, 0.057}

    Public ReadOnly EqnT as Double() = _ 
        New Double() {-11.2,-13.9,-7.5,1.1,3.3,-1.4,-6.2,-2.4,7.5,15.0,13.8,1.6}

    Private mDayOfMonth as Integer
    Private mMonth as Integer                  'month
    Private mYear as Integer              ' full year 1998, not 98
    Private mASTHr As Double                   'time of day in hours (15:30 would be 15.5) whatever tz
    Private mLongitude as Double           ' in radians
    Private mLatitude as Double            ' in radians, assume pos on N side
    Private mAltitude as Double          ' in m above sea level

    ' results
    Private mDayOfYear as Integer
    Private mHrAng as Double           'hour angle
    Private mDeclination As Double          ' Declination
    Private mZenithAng As Double           ' angle from sun to zenith (90 - altitude)
    Private mAzimuthAng AS Double          ' azimuth angle
    Private mAltAng As Double              ' Altitude angle - angle from sun to horizon
    Private mSunVec as vectorCls          ' vector from object to sun
    Private mIoext as Double              ' Sun's intensity outside of atmosphere, on NORMAL surface
    Private mIdn as Double                ' Sun's output on NORMAL surface (W/M^2)
    Private mIdiffuse as Double           ' Indirect radiation
    Private mItotal as Double             ' total irradiation for horizontal surface in ideal conditions
    Private mIHorz as Double              ' horizontal energy
    Private mSunRise as Double            ' in tz as mASThr
    Private mSunSet  as Double
    Private UpToDate as Boolean           ' flag for lazy calculation
    ' Constructor
    Public Sub New(Day as Integer,Month as integer, Year as Integer, ASThr As Double,Longitude as Double, Latitude as Double,Altitude as Double)
        mSunVec = New VectorCls()
        mDayOfMonth = Day
        mMonth = Month
        mYear = Year
        mASTHr = ASThr
        mLongitude = Longitude
        mLatitude = Latitude
        mAltitude = Altitude
        UpToDate = False          ' force lazy calc for derived table
    End Sub
    Public Sub New()
        mSunVec = New VectorCls()
        ' The default is 21 Dec 2003 at solar noon, latitude 45 degrees.
        mDayOfMonth = 21
        mMonth = 12
        mYear = 2003
        mASTHr = 12.0
        mLongitude = 0.0
        mLatitude = 45 * RadPerDeg
        mAltitude = 0.0
        UpToDate = False          ' force lazy calc for derived table

    End Sub

    '''''''''''''''''''''''''''''''' Properties of the _solarCalc object ''''''''''''''''''
    ' allows user to change an input parameter or retrieve a calculated result

    ' Note: the lazy idea's spreading through the design.  Here, Property get calls
    '    ReCalc only when it needs to calculate a result.  UpToDate is used as a flag.
    '  1.30.2004 everything lazy now.
    '  Note: hour angle sign convention is reversed (most references define it as negative
    '      in morning) so it's un-reversed for external use
    ' Year (key) - whenever the year is changed, all data is invalid
    '  but only recalc when need to
    Public Property Year As Integer
        Get
            Return mYear
        End Get
        Set
            mYear = Value
            UpToDate = False
        End Set
    End Property

    Public Property Month as Integer
        Get
            Return mMonth
        End Get
        Set
            ' An out-of-range month is ignored and the previous value is kept.
            If Value < 13 And Value > 0 Then   ' only change if within range
                mMonth = Value
                UpToDate = False
            End If
        End Set
    End Property

    Public Property DayOfMonth as Integer
        Get
            Return mDayOfMonth
        End Get
        Set
            ' Days 1..31 are accepted for any month; DateSerial carries the excess forward, so 31
            ' Feb 2003 becomes day of year 62.
            If Value < 32 And Value > 0 Then
                mDayOfMonth = Value
                UpToDate = False
            End If
        End Set
    End Property

    ' properties for inputs
    Public Property ASThr As Double
        Get
            Return mASThr
        End Get
        Set
            mASThr = Value
            UpToDate = False
        End Set
    End Property

    Public Property Longitude As Double
        Get
            Return mLongitude
        End Get
        Set
            mLongitude = Value
            UpToDate = False
        End Set
    End Property

    Public Property Latitude as Double
        Get
            Return mLatitude
        End Get
        Set
            mLatitude = Value
            UpToDate = False
        End Set
    End Property

    Public Property Altitude as Double
        Get
            Return mAltitude
        End Get
        Set
            mAltitude = Value
            UpToDate = False
        End Set
    End Property

    ' properties for outputs
    Public ReadOnly Property HrAng as Double
        Get
            If Not UpToDate Then
                ' values do not correspond to solarCalc object parameters
                ReCalc()
            End If
            ' The internal angle is negative before noon; this returns its negation, so 9:00 gives
            ' +45 degrees.
            Return -mHrAng
        End Get
    End Property

    Public ReadOnly Property DayOfYear As Double
        Get
            If Not UpToDate Then
                ' values do not correspond to solarCalc object parameters
                ReCalc()
            End If
            Return mDayOfYear
        End Get
    End Property
    
    Public ReadOnly Property Declination as Double
        Get
            If Not UpToDate Then
                ' values do not correspond to solarCalc object parameters
                ReCalc()
            End If
            Return mDeclination
        End Get
    End Property

    Public ReadOnly Property ZenithAng as Double
        Get
            If Not UpToDate Then
                ' values do not correspond to solarCalc object parameters
                ReCalc()
            End If
            Return mZenithAng
        End Get
    End Property
    Public ReadOnly Property AzimuthAng As Double ' neg morning, pos PM
        Get
            If Not UpToDate Then
                ' values do not correspond to solarCalc object parameters
                ReCalc()
            End If
            ' The internal angle has the sign of the hour angle; this returns its negation.
            Return -mAzimuthAng      ' negative in morning (rest of world)
        End Get
    End Property
    Public ReadOnly Property AltAng as Double
        Get
            If Not UpToDate Then
                ' values do not correspond to solarCalc object parameters
                ReCalc()
            End If
            Return mAltAng
        End Get
    End Property
    ' vector to sun, corrected for azimuth sign convention (so in US east is negative)
    Public ReadOnly Property ToSunVector as vectorCls
        Get
            If Not UpToDate Then
                ' values do not correspond to solarCalc object parameters
                ReCalc()
            End If
            ' flip the Y vector so negative is east, vector is positive
            ' A fresh vector is built on each call, so changing it leaves mSunVec untouched.
            Return New VectorCls(mSunVec.X, -mSunVec.Y, mSunVec.Z)
        End Get
    End Property
    ' extra-terrestrial intensity (watts per meter^2, normal)
    Public ReadOnly Property Ioext as Double
        Get
            If Not UpToDate Then
                ' values do not correspond to solarCalc object parameters
                ReCalc()
            End If
            Return mIoext
        End Get
    End Property
    Public ReadOnly Property Idn as double
        Get
            If Not UpToDate Then
                ' values do not correspond to solarCalc object parameters
                ReCalc()
            End If
            Return mIdn
        End Get
    End Property
   ' Indirect (diffuse) intensity (watts per meter^2) no sun normal
    Public ReadOnly Property Idiffuse as Double
        Get
            If Not UpToDate Then
                ' values do not correspond to solarCalc object parameters
                ReCalc()
            End If
            Return mIdiffuse
        End Get
    End Property
     Public ReadOnly Property Itotal as Double
        Get
            If Not UpToDate Then
                ' values do not correspond to solarCalc object parameters
                ReCalc()
            End If
            Return mItotal
        End Get
    End Property
   Public ReadOnly Property Ihorz as Double
        Get
            If Not UpToDate Then
                ' values do not correspond to solarCalc object parameters
                ReCalc()
            End If
            Return mIHorz
        End Get
    End Property
      Public ReadOnly Property Sunrise as Double
        Get
            If Not UpToDate Then
                ' values do not correspond to solarCalc object parameters
                ReCalc()
            End If
            Return mSunRise
        End Get
    End Property
      Public ReadOnly Property Sunset as Double
        Get
            If Not UpToDate Then
                ' values do not correspond to solarCalc object parameters
                ReCalc()
            End If
            Return mSunSet
        End Get
    End Property
    ' do some math  (normally triggered by changes to properties)
    Public sub ReCalc()
        ' base Calculation

        UpToDate = True           ' only cal this way if object's vars are up to date

        ' number of the day of the year (not needed for most calcs, but helpful diagnostic
        Dim newDate as Date = DateSerial(mYear,mMonth,mDayOfMonth)
        mDayOfYear = newdate.DayOfYear

        ' get extraterrestrial intensity for our date
        ' Io^ext = Isc  (1.00 + .033cos((360o*dayofyr)/370o))
        mIoext = Isc * (1 + (0.033 * Math.cos((360 * mDayofYear)/370.0 * RadPerDeg)))
        ' calc declination angle (note: hour angle sign convention is reversed for US)
        mDeclination = .40927813397720453 * Math.Sin((mDayofYear - 80)/370.0 * 360 * RadPerDeg)
        ' calc hour angle (degree 0 =south, -morning PM +
        mHrAng = (mASTHr - 12.0) * 15.0 * RadPerDeg         ' Convert ASThour to hour angle
        ' calc altitude angle
        mAltAng = Math.Asin( (Math.Cos(mLatitude) * Math.Cos(mDeclination) * Math.Cos(mHrAng)) + _
                      (Math.Sin(mLatitude) * Math.Sin(mDeclination)) )


        ' calc zenith angle
        mZenithAng = (90 * RadPerDeg) - mAltAng

        ' this is normal calc with a sign lookup.  If altitude below the sun's declination
        '  measured from due south, need to flip sign of azimuth
        Dim CosAzimuth as Single
        ' Asin only covers -90..90 degrees; the branch below moves the sun beyond due east or west
        ' when needed.
        CosAzimuth = CSng( (Math.Cos(mDeclination)*Math.Sin(mHrAng))/Math.Cos(mAltAng))
        mAzimuthAng = Math.Asin(CosAzimuth)
        Dim SunMaxAz as Double
        ' This is the altitude at which the sun crosses due east or west. It is NaN when |sin
        ' decl| > |sin lat|; comparison with NaN is False, so no flip follows.
        SunMaxAz = Math.Asin( Math.Sin(mDeclination) / Math.Sin(mLatitude))

        If mAltAng < SunMaxAz Then        ' when sun is not at its peak for the day
            If mAzimuthAng < 0 Then       ' in the morning
                ' For example, -30 degrees becomes -150 degrees: the same east-west side, but
                ' toward the north.
                mAzimuthAng = -180 * RadPerDeg - mAzimuthAng
            Else
                mAzimuthAng = 180 * RadPerDeg - mAzimuthAng
            End If
        End If

        ' Calc the sun vector to the object from azimuth and altitude
        mSunVec = VectorCls.azelevVector(mAzimuthAng, mAltAng)

        ' now - calculate the energy to hit the surface

        ' air mass, used in both calcs
        Dim HeightFactor as Double
        ' 0 m gives 1; 1000 m gives .965, thinning the attenuation exponent.
        HeightFactor = Math.Exp(-0.0000361*mAltitude)

        ' Idirect = Aparm * exp (-heightfactor * Bparm / cosZenith)
        Dim Aparam AS Double
        Aparam = Aparm()   ' just calc as needed
        Dim Bparam as Double
        Bparam = Bparm()
        ' Below the horizon cos(zenith) is zero or negative, which would make the exponent blow up
        ' or change sign.
        If (mAltAng > 0) Then                      ' only when the elevation is above the horizon
            ' For day 265 at noon, latitude 45: A = 365 and B = .177, so Idn = 365 *
            ' exp(-.177/.707) = 284.2.
            mIdn = Aparam *  Math.Exp(-HeightFactor *  Bparam / Math.Cos(mZenithAng))
        Else
            mIdn = 0
        End If

        ' Idif = Idndir * Cparm
        Dim Cparam as Double
        Cparam = Cparm()
        ' Reads the Idn getter, which returns the mIdn just set because UpToDate is already True.
        mIdiffuse  = Idn * Cparam
        mItotal = mIdn + mIdiffuse
        ' The total contribution to direct horizontal surface on earth
        mIHorz = mIdn * Math.Sin(mAltAng) + MIdiffuse

        ' sunrise sunset in ast
        Dim hrs as double
        ' cos(h0) = -tanL tanD. At declination 0, h0 is 90 degrees, giving 6.0 and 18.0. In polar
        ' day or night the Acos argument leaves [-1,1] and both results are NaN.
        hrs = Math.Acos(-Math.Tan(mLatitude)*Math.Tan(mDeclination))
        mSunRise = 12 - (hrs/(15*RadPerDeg))
        mSunSet = 12 + (hrs/(15*RadPerDeg))

    End Sub

    ' finds table values for a param based on day
    '  return low table val if low, high if high,
    '  else lin interp between 2 closest
  
    ' compare to et_table
    Friend Function Aparm() As Double
        Dim lval as double
        Dim hval as double
        Dim r as Double
        ' The outer branches keep the day inside DayNo's range, so the loop stops at index 1..11
        ' and index-1 is valid.
        if (mDayOfYear < 19.85) Then          ' below first table entry
             lval = 391
             hval = 390
             ' Early January ramps from the December value 391 toward January's 390; day 10 gives
             ' 390.5.
             r = mDayOfYear/(19.85)                       ' from 21 dec
        Elseif (mDayOfYear >= 357) Then    ' at or above last table entry
            hval = 391
            lval = 391
            r = 0                                  ' don't interp, table entry out of range.
        Else
            ' get interpolation between.
            ' find where in the tab
            Dim index as integer = 0
            ' Stops at the first entry at or above the day. Day 100 gives index 3, so r =
            ' (100-80)/30.47 = .656 and the result is 376 - 10.5 = 365.5.
            Do while (mDayOfYear > (DayNo(index)))
                index += 1
            Loop
            lval = A(index-1)
            hval = A(index)
            r = (mDayOfYear-DayNo(index-1))/(DayNo(index)-DayNo(index-1))
        End If

        Return lval + ((hval-lval)*r  )
    End Function

    Friend Function Bparm() As Double
        Dim lval as double
        Dim hval as double
        Dim r as Double
        if (mDayOfYear < 19.85) Then          ' below first table entry
             hval = .142
             lval = .142
             r = 0
        Elseif (mDayOfYear > 357) Then    ' at or above last table entry (or equiv Dec 22)
            hval = .142
            lval = .142
            r = 0                                  ' don't interp, table entry out of range.
        Else
            ' get interpolation between.
            ' find where in the tab
            Dim index as integer = 0
            Do while (mDayOfYear > (DayNo(index)))
                index += 1
            Loop
            lval = B(index-1)
            hval = B(index)
            r = (mDayOfYear-DayNo(index-1))/(DayNo(index)-DayNo(index-1))
        End If


        Return lval + ((hval-lval)*r  )
    End Function

    ' CtoI_ratio (atmospheric constant)

    Friend Function Cparm() As Double
        Dim lval as double
        Dim hval as double
        Dim r as Double

        ' this split sures that we always have tab above & below
        if (mDayOfYear < 19.85) Then          ' below first table entry
             lval = .057
             hval = .058
             r = mDayOfYear/(19.85)                       ' from 21 dec
        Elseif (mDayOfYear > 357) Then    ' at or above last table entry (or equiv Dec 22)
            hval = .057
            lval = .057
            r = 0                                  ' don't interp, table entry out of range.
        Else
            ' get interpolation between.
            ' find where in the tab
            Dim index as integer = 0
            Do while (mDayOfYear > (DayNo(index)))
                index += 1
            Loop
            lval = C(index-1)
            hval = C(index)
            r = (mDayOfYear-DayNo(index-1))/(DayNo(index)-DayNo(index-1))
        End If


        Return lval + ((hval-lval)*r  )

    End Function

    Friend Function EqnTparm() As Double
        Dim lval as double
        Dim hval as double
        Dim r as Double
        ' this split sures that we always have tab above & below
        if (mDayOfYear < 19.85) Then          ' below first table entry
             ' Ramps from the late-December value 1.6 toward January's -11.2; day 10 gives 1.6 -
             ' 12.8 * .504 = -4.85.
             lval = 1.6
             hval = -11.2
             r = mDayOfYear/(19.85)                       ' from 21 dec
        Elseif (mDayOfYear > 357) Then    ' at or above last table entry (or equiv Dec 22)
            hval = 1.6
            lval = 1.6

            r = 0                                  ' don't interp, table entry out of range.
        Else
            ' get interpolation between.
            ' find where in the tab
            Dim index as integer = 0
            Do while (mDayOfYear > (DayNo(index)))
                index += 1
            Loop
            lval = EqnT(index-1)
            hval = EqnT(index)
            r = (mDayOfYear-DayNo(index-1))/(DayNo(index)-DayNo(index-1))
        End If


        Return lval + ((hval-lval)*r  )


    End Function


    ' debug verify calcs
    public sub Dump()
        ' Each getter below would also recalculate; doing it once here keeps the printout from a
        ' single consistent state.
        If Not UpToDate Then ReCalc()
        Console.WriteLine("Sun Object:")
        Console.WriteLine("Date, DayOfYr           {0,2} {1,2} {2,4}      DOY {3,4}", Month, DayOfMonth, Year, DayOfYear)
        Console.WriteLine("ASThr                   {0,4:F1}", ASThr)
        Console.WriteLine("Long, Lat, Altitude     {0,4:F1}   {1,4:F1}   {2,4:F1}", Longitude*DegPerRad, Latitude*DegPerRad, Altitude)
        Console.WriteLine("Declination, HrAngle    {0,4:F1}   {1,4:F1}", Declination*DegPerRad, HrAng*DegPerRad)
        Console.WriteLine("Azimuth, Altitude       {0,5:F1}   {1,5:F1}", AzimuthAng*DegPerRad, AltAng*DegPerRad)
        Console.WriteLine("ToSunVec X,Y,Z          {0,6:F3} {1,6:F3} {2,6:F3}", ToSunVector.X, ToSunVector.Y, ToSunVector.Z)
        Console.WriteLine("Ioext                   {0,6:F1}", Ioext)
        Console.WriteLine("Idn, Idif, Itot         {0,6:F1} {1,6:F1}  {2,6:F1}", Idn, Idiffuse, Itotal)
        Console.WriteLine("Ihorz                   {0,6:F1}", Ihorz)
        Console.Writeline("SunRise, Sunset         {0,4:F1}  {1,4:F1}", Sunrise, Sunset)
    end sub
End Class
