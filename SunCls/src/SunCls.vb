Imports System.Math
Imports CNC.zGraphics


Public Class SunCls
    Public Const RadPerDeg As Single = 0.017453225F
    Public Const DegPerRad As Single = 57.296F
    Public Const Isc As Single = 429 'W/m^2

    ''' <summary>
    ''' Day of year for each entry of A, B, C and EqnT. It must stay ascending, with the last entry
    ''' above 357, because the lookup loops in the parameter functions rely on both.
    ''' </summary>
    Public ReadOnly DayNo() As Double = New Double() {19.85, 54.06, 80, 110.47, 140.15, 172.5, _
                           201.84, 232.49, 265, 292.34, 324.2, 357.5}
    Public ReadOnly Decl() As Double = New Double() {-20, -10, 0, 11.6, 20, 23.45, 20.6, 12.3, 0, -10.5, -19.8, -23.45}
    ''' <summary>
    ''' Kept in step with DayNo: entry i applies on day DayNo(i).
    ''' </summary>
    Public ReadOnly A() As Double = New Double() {390, 385, 376, 360, 350, 345, 344, 351, 365, 378, 387, 391}
    Public ReadOnly B() As Double = New Double() {0.142, 0.144, 0.156, 0.18, 0.196, 0.205, 0.207, 0.201, 0.177, 0.16, 0.149, 0.142}
    Public ReadOnly C() As Double = New Double() {0.058, 0.06, 0.071, 0.097, 0.121, 0.134, 0.136, 0.122, 0.092, 0.073, 0.063, 0.057}

    ' These need to go from -11.2 to 1.6 for EqnT interpolation to work.
    Public ReadOnly EqnT() As Double = New Double() {-11.2, -13.9, -7.5, 1.1, 3.3, -1.4, -6.2, -2.4, _
                                          7.5, 15.0, 13.8, 1.6}

    Private mDayOfMonth As Integer
    Private mMonth As Integer
    Private mYear As Integer
    Private mASTHr As Double   ' Just the Solar time, as set by user.
    Private mLongitude As Double
    Private mLatitude As Double
    Private mAltitude As Double
    Private mDayOfYear As Integer
    Private mHrAng As Double
    Private mDeclination As Double
    Private mZenithAng As Double
    Private mAzimuthAng As Double
    Private mAltAng As Double

    Private mSunVec As New VectorCls
    Private mIoext As Double
    Private mIdn As Double
    Private mIdiffuse As Double
    Private mItotal As Double
    Private mIHorz As Double
    Private mSunRise As Double
    Private mSunSet As Double
    ''' <summary>
    ''' Cache flag. Every setter clears it, and every computed getter calls ReCalc while it is
    ''' False, so results are rebuilt lazily after any input change.
    ''' </summary>
    Private UpToDate As Boolean

    ''' <summary>
    ''' There are no range checks here, unlike the Month and DayOfMonth setters. Values go straight
    ''' to DateSerial on the first ReCalc.
    ''' </summary>
    Public Sub New(ByVal Day As Integer, ByVal Month As Integer, ByVal Year As Integer, _
                   ByVal ASThr As Double, ByVal Longitude As Double, _
                   ByVal Latitude As Double, ByVal Altitude As Double)

        ' Note that ASThr must be a double, as 
        ' it does take minutes and seconds counted as decimal fractions.
        ' Longitude is measured in radians pos east of Greenwich, lat is in radians
        ' altitude in meters above preferably sea level
        mDayOfMonth = Day
        mMonth = Month
        mYear = Year
        mASTHr = ASThr
        mLongitude = Longitude
        mLatitude = Latitude
        mAltitude = Altitude
        ' All other values will be created
        Me.UpToDate = False    ' So Dump method will call Me.ReCalc()
    End Sub

    ' Optional parameterless constructor just sets a reasonable time and place
    Public Sub New()
        mDayOfMonth = 21
        mMonth = 12
        mYear = 2003
        mASTHr = 12.0
        mLongitude = 0
        mLatitude = 3.14158F / 4
        mAltitude = 0
        ' All other values will be created
        Me.UpToDate = False    ' So Dump method will call Me.ReCalc()
    End Sub

    Public Property Year() As Integer
        Get
            Return mYear
        End Get
        Set(ByVal Value As Integer)
            mYear = Value
            Me.UpToDate = False
        End Set
    End Property

    Public Property Month() As Integer
        Get
            Return mMonth
        End Get
        Set(ByVal Value As Integer)
            ' Out-of-range values are ignored silently, and the old month and cached results stay.
            If Value < 13 And Value > 0 Then
                mMonth = Value
                Me.UpToDate = False
            End If
        End Set
    End Property

    Public Property DayOfMonth() As Integer
        Get
            Return mDayOfMonth
        End Get
        Set(ByVal Value As Integer)
            ' Any day from 1 to 31 is accepted for any month. DateSerial in ReCalc rolls an
            ' overflow forward, so day 31 in a 28-day month becomes day 3 of the next month.
            If Value < 32 And Value > 0 Then
                mDayOfMonth = Value
                Me.UpToDate = False
            End If
        End Set
    End Property

    Public Property ASThr() As Double
        Get
            Return mASTHr
        End Get
        Set(ByVal Value As Double)
            mASTHr = Value
            Me.UpToDate = False
        End Set
    End Property

    Public Property Longitude() As Double
        Get
            Return mLongitude
        End Get
        Set(ByVal Value As Double)
            mLongitude = Value
            Me.UpToDate = False
        End Set
    End Property

    Public Property Latitude() As Double
        Get
            Return mLatitude
        End Get
        Set(ByVal Value As Double)
            mLatitude = Value
            Me.UpToDate = False
        End Set
    End Property

    Public Property Altitude() As Double
        Get
            Return mAltitude
        End Get
        Set(ByVal Value As Double)
            mAltitude = Value
            Me.UpToDate = False
        End Set
    End Property


    ''' <summary>
    ''' Returned with the sign flipped, so morning hours come out positive. Example: ASThr 9 stores
    ''' -45 degrees and returns +45 degrees, in radians.
    ''' </summary>
    Public ReadOnly Property HrAng() As Double
        Get
            If Not UpToDate Then ReCalc()
            Return -mHrAng
        End Get
    End Property

    Public ReadOnly Property DayOfYear() As Double
        Get
            If Not UpToDate Then ReCalc()
            Return mDayOfYear
        End Get
    End Property

    Public ReadOnly Property Declination() As Double
        Get
            If Not UpToDate Then ReCalc()
            Return mDeclination
        End Get
    End Property

    Public ReadOnly Property ZenithAng() As Double
        Get
            If Not UpToDate Then ReCalc()
            Return mZenithAng
        End Get
    End Property

    ' Return just an azimuth angle for use with older routines. 
    ' In the Sun's coordinates South is 0 and east is negative, so flip sign
    Public ReadOnly Property AzimuthAng() As Double
        Get
            If Not UpToDate Then ReCalc()
            Return -mAzimuthAng
        End Get
    End Property

    Public ReadOnly Property AltAng() As Double
        Get
            If Not UpToDate Then ReCalc()
            Return mAltAng
        End Get
    End Property

    ''' <summary>
    ''' Returns a new vector on each call with Y negated. The stored mSunVec keeps the internal sign
    ''' convention.
    ''' </summary>
    Public ReadOnly Property ToSunVector() As VectorCls
        Get
            If Not UpToDate Then ReCalc()
            Return New VectorCls(mSunVec.X, -mSunVec.Y, mSunVec.Z)
        End Get
    End Property

    Public ReadOnly Property Ioext() As Double
        Get
            If Not UpToDate Then ReCalc()
            Return mIoext
        End Get
    End Property

    Public ReadOnly Property Idn() As Double
        Get
            If Not UpToDate Then ReCalc()
            Return mIdn
        End Get
    End Property

    Public ReadOnly Property Idiffuse() As Double
        Get
            If Not UpToDate Then ReCalc()
            Return mIdiffuse
        End Get
    End Property

    Public ReadOnly Property Itotal() As Double
        Get
            If Not UpToDate Then ReCalc()
            Return mItotal
        End Get
    End Property

    Public ReadOnly Property Ihorz() As Double
        Get
            If Not UpToDate Then ReCalc()
            Return mIHorz
        End Get
    End Property

    Public ReadOnly Property Sunrise() As Double
        Get
            If Not UpToDate Then ReCalc()
            Return mSunRise
        End Get
    End Property

    Public ReadOnly Property Sunset() As Double
        Get
            If Not UpToDate Then ReCalc()
            Return mSunSet
        End Get
    End Property

    ''' <summary>
    ''' UpToDate is set before any work because this method reads the Idn property further down.
    ''' With the flag still False, that getter would call ReCalc again and recurse without end.
    ''' </summary>
    Public Sub ReCalc()
        Me.UpToDate = True

        Dim CurrDate As Date = DateSerial(mYear, mMonth, mDayOfMonth)
        mDayOfYear = CurrDate.DayOfYear
        '
        ' Start with Solar Geometry (page 94-100)
        ' This constant fraction expresses the change in irradiance
        ' due to Sun's ellipitical orbit around earth.
        mIoext = Isc * (1 + 0.033 * Cos(360 * mDayOfYear / 370 * RadPerDeg))

        ' Uses Equations 3.1 and 3.8, note day 81 = pi/2 of max 
        ' So deduct 80 to set day 80 to 0 rad. Equation 3.8
        mDeclination = 0.40927813397720453 * Sin(((mDayOfYear - 80) / 370) * 360 * RadPerDeg)

        ' 15 degrees per hour from solar noon, negative before noon. Example: ASThr 15.5 gives
        ' 52.5 degrees, 0.916 rad.
        mHrAng = (mASTHr - 12) * 15 * RadPerDeg
        ' See Equations 3.10
        mAltAng = Asin(Cos(mLatitude) * Cos(mDeclination) * Cos(mHrAng) + Sin(mLatitude) * Sin(mDeclination))

        mZenithAng = 3.14158F / 2 - mAltAng

        Dim arg As Single = Cos(mDeclination) * Sin(mHrAng) / Cos(mAltAng)

        mAzimuthAng = Asin(arg)

        ' Asin only returns -pi/2..pi/2, so it cannot tell an azimuth from its mirror across the
        ' east-west line. altmax is the altitude at which the sun stands due east or west, and
        ' below it the angle is mirrored to +-pi minus itself. Example: lat 45 and decl -20 give
        ' altmax of about -28.9 degrees, so no daytime hour that month is mirrored. If
        ' Sin(decl)/Sin(lat) is beyond +-1, or lat is 0, altmax is NaN, the test is False and
        ' nothing is mirrored.
        Dim altmax As Double = Asin(Sin(mDeclination) / Sin(mLatitude))

        ' Use equations 3-102 when alt < altmax, and 3.103 when calc is > altmax
        If mAltAng < altmax Then


            If mAzimuthAng < 0 Then
                mAzimuthAng = -3.14158F - mAzimuthAng
            Else

                mAzimuthAng = 3.14158F - mAzimuthAng

            End If
        End If


        ' Built from the mirrored azimuth, so the vector agrees with AzimuthAng.
        mSunVec = VectorCls.AzElevVector(mAzimuthAng, mAltAng)

        ' Account for decreasing pressure as altitude increases.
        Dim AltRatio As Double
        ' Use equation 3.125/3.126 to adjust air pressure/density.
        ' using 3.61 x 10-5 instead of rounded 3.65 x 10 ^5
        ' Find also path lengths slopes - equations 3-122 and 3-123  (Independent of altitude)

        AltRatio = Exp(-0.0000361 * mAltitude)

        Dim AParam As Double = Aparm()   ' W/m^2
        Dim BParam As Double = Bparm()   ' Unitless
        Dim CParam As Double = Cparm()

        ' Assume irradiance is 0 when sun is below horizon. Equations 3.116 through 3.118
        If mAltAng > 0 Then
            ' Example at 5000 m: AltRatio = Exp(-0.1805) = 0.835. With A = 360, B = 0.18 and
            ' zenith 60 degrees, Idn = 360 * Exp(-0.835 * 0.18 / 0.5) = 360 * 0.740 = 266 W/m^2.
            mIdn = AParam * Exp(-1 * AltRatio * BParam / Cos(mZenithAng))
        Else
            mIdn = 0
        End If

        mIdiffuse = Idn * CParam    ' For sunny/cloudless day, Diff is always the same fraction of normal.

        ' Sum of normal direct and diffuse, with no surface angle applied.
        mItotal = mIdn + mIdiffuse

        ' On a horizontal surface - The Diffuse component is distributed equally so just find 
        ' Factor of Normal
        mIHorz = mIdn * Sin(mAltAng) + mIdiffuse

        ' Sun rise and set times
        Dim SRSSAngle As Double = Acos(-Tan(mLatitude) * Tan(mDeclination))
        ' SRSSAngle / (pi/12) turns radians into hours at 15 degrees per hour. Example: lat 45 and
        ' decl 23.45 give Acos(-0.434) = 115.7 degrees = 7.71 h, so sunrise is 4.29 and sunset
        ' 19.71 solar time. These depend only on date and latitude, not on ASThr or longitude.
        ' When |Tan(lat) * Tan(decl)| > 1, Acos gives NaN and both times are NaN.
        mSunRise = 12 - (SRSSAngle / (3.14158F / 12))
        mSunSet = 12 + (SRSSAngle / (3.14158F / 12))
    End Sub

#Region "Private functions"
    Friend Function Aparm() As Double
        ' The A variable is effectively the Solar constant, lessened by the density of the ozone.
        ' Here we interpolate across day of the year.
        Dim diff As Double
        Dim count As Integer    ' To find index to A() that is just above the DayOfYear
        Dim ansB As Double
        Dim ansA As Double

        ' Before the first table day the value runs from December's 391 at day 0 to January's 390
        ' at day 19.85, so the year wraps smoothly. From day 357 on it stays at 391.
        If mDayOfYear < 19.85 Then
            ansA = 391
            ansB = 390
            diff = mDayOfYear / 19.85
        ElseIf mDayOfYear >= 357 Then
            ansA = 391
            ansB = 391
            diff = 0
        Else
            count = 0
            ' Every day that reaches this loop is above DayNo(0), so count ends at 1 or more and
            ' count - 1 is a valid index. DayNo(11) = 357.5 stops the loop by index 11. Example:
            ' day 100 stops at count 3 (80 to 110.47), so diff = 20/30.47 = 0.656 and A = 376 - 16
            ' * 0.656 = 365.5.
            Do Until mDayOfYear <= DayNo(count)
                count = count + 1
            Loop
            ansA = A(count - 1)
            ansB = A(count)
            diff = (mDayOfYear - DayNo(count - 1)) / (DayNo(count) - DayNo(count - 1))
        End If

        Return ansA + (ansB - ansA) * diff
    End Function


    Friend Function Bparm() As Double
        Dim diff As Double
        Dim count As Integer    ' To find index to B() that is just above the DayOfYear
        Dim ansB As Double
        Dim ansA As Double

        ' B is 0.142 at both ends of the table, so the wrap needs no interpolation.
        If mDayOfYear < 19.85 Then
            ansA = 0.142
            ansB = 0.142
            diff = 0
        ElseIf mDayOfYear > 357 Then
            ansA = 0.142
            ansB = 0.142
            diff = 0
        Else
            count = 0
            Do Until mDayOfYear <= DayNo(count)
                count = count + 1
            Loop
            ansA = B(count - 1)
            ansB = B(count)
            diff = (mDayOfYear - DayNo(count - 1)) / (DayNo(count) - DayNo(count - 1))
        End If

        Return ansA + (ansB - ansA) * diff
    End Function

    Friend Function Cparm() As Double
        Dim diff As Double
        Dim count As Integer    ' To find index to C() that is just above the DayOfYear
        Dim ansB As Double
        Dim ansA As Double

        ' Wraps from December's 0.057 at day 0 to January's 0.058 at day 19.85.
        If mDayOfYear < 19.85 Then
            ansA = 0.057
            ansB = 0.058
            diff = mDayOfYear / 19.85
        ElseIf mDayOfYear > 357 Then
            ansA = 0.057
            ansB = 0.057
            diff = 0
        Else
            count = 0
            Do Until mDayOfYear <= DayNo(count)
                count = count + 1
            Loop
            ansA = C(count - 1)
            ansB = C(count)
            diff = (mDayOfYear - DayNo(count - 1)) / (DayNo(count) - DayNo(count - 1))
        End If

        Return ansA + (ansB - ansA) * diff
    End Function

    Friend Function EqnTparm() As Double
        Dim diff As Double
        Dim count As Integer    ' To find index to EqnT() that is just above the DayOfYear
        Dim ansB As Double
        Dim ansA As Double

        ' Wraps from the 1.6 entry at day 0 to -11.2 at day 19.85.
        If mDayOfYear < 19.85 Then
            ansA = 1.6
            ansB = -11.2
            diff = mDayOfYear / 19.85
        ElseIf mDayOfYear > 357 Then
            ansA = 1.6
            ansB = 1.6
            diff = 0
        Else
            count = 0
            Do Until mDayOfYear <= DayNo(count)
                count = count + 1
            Loop
            ansA = EqnT(count - 1)
            ansB = EqnT(count)
            diff = (mDayOfYear - DayNo(count - 1)) / (DayNo(count) - DayNo(count - 1))
        End If
        Return ansA + (ansB - ansA) * diff
    End Function
#End Region

    ''' <summary>
    ''' Month, day and year print as set, even when DateSerial rolled the date.
    ''' </summary>
    Public Sub Dump()
        If Not UpToDate Then ReCalc()
        Console.WriteLine("Sun Object:")
        Console.WriteLine("Date, DayOfYr           {0,2} {1,2} {2,4}      DOY {3,4}", Me.Month, Me.DayOfMonth, Year, _
                          Me.DayOfYear)
        Console.WriteLine("ASThr                   {0,4:F1}", Me.ASThr)
        Console.WriteLine("Long, Lat, Altitude     {0,4:F1}   {1,4:F1}   {2,4:F1}", _
                          Me.Longitude * DegPerRad, Me.Latitude * DegPerRad, Me.Altitude)
        Console.WriteLine("Declination, HrAngle    {0,4:F1}   {1,4:F1}", Me.Declination * DegPerRad, Me.HrAng * DegPerRad)
        Console.WriteLine("Azimuth, Altitude       {0,5:F1}   {1,5:F1}", Me.AzimuthAng * DegPerRad, Me.AltAng * DegPerRad)
        Console.WriteLine("ToSunVec X,Y,Z          {0,6:F3} {1,6:F3} {2,6:F3}", Me.ToSunVector.X, Me.ToSunVector.Y, Me.ToSunVector.Z)

        Console.WriteLine("Ioext                   {0,6:F1}", Me.Ioext)
        Console.WriteLine("Idn, Idif, Itot         {0,6:F1} {1,6:F1}  {2,6:F1}", Me.Idn, Me.Idiffuse, Me.Itotal)
        Console.WriteLine("Ihorz                   {0,6:F1}", Me.Ihorz)

        Console.WriteLine("SunRise, Sunset         {0,4:F1}  {1,4:F1}", Me.Sunrise, Me.Sunset)
    End Sub

End Class
