' Computes the beam, diffuse and total irradiance striking a flat collector from its tilt and
' azimuth, a sun direction and sky intensities. Every input setter stores its value and then calls
' the overridable ReCalc. ReCalc refreshes the incidence angle and the three collector intensities
' that the ReadOnly properties return. The constructor fills in defaults without calling ReCalc,
' so those outputs stay zero until some setter runs. Angles are held in radians, and Dump converts
' them to degrees for printing.
Option Explicit On
Option Strict On

' Simple collector model
' ----------------------
Public Class CollectorCls

    ''' <summary>
    ''' Approximate degrees per radian; tilt, azimuth and incidence angle are all kept in radians,
    ''' and degree literals are divided by this to convert them.
    ''' </summary>
    Const DegPerRad as single = 57.3

    ' data members
    Protected mArea as Double
    Protected mTilt as Double
    Protected mAzimuth as Double
    
    Protected mSunVec as new VectorCls      ' vector from object to sun
    Protected mIdn as Double
    Protected mIhorzdif as Double
    Protected mColNor as New VectorCls
    Protected mIncidAngle as Double
    
    Protected mIcoltot as Double
    Protected mIcoldir as Double
    Protected mIcoldif as Double

    Public Sub New()
        mArea = 1.0
        ' A default tilt of 90 degrees gives the collector normal zero elevation, because ReCalc
        ' uses 90 degrees minus tilt as that elevation.
        mTilt = 90.0/DegPerRad
        mAzimuth = 0.0
        mSunVec.x = .707
        mSunVec.y = 0
        mSunVec.z = .707
        mIdn = 400
        mIhorzdif = 20
    End Sub
 
    Public Property Area() As Double
        Get
            Return mArea
        End Get
        Set
            mArea = Value
            ReCalc()
        End Set
    End Property

    Public Property Tilt() As Double
        Get
            Return mTilt
        End Get
        Set
            mTilt = Value
            ReCalc()
        End Set
    End Property

    Public Property Azimuth() As Double
        Get
            Return mAzimuth
        End Get
        Set
            mAzimuth = Value
            ReCalc()
        End Set
    End Property

    Public Property SunVector() As VectorCls
        Get
            Return mSunVec
        End Get
        Set
            mSunVec = Value
            ReCalc()
        End Set
    End Property

    Public Property Idn() As Double
        Get
            Return mIdn
        End Get
        Set
            mIdn = Value
            ReCalc()
        End Set
    End Property

    Public Property Idif() As Double
        Get
            Return mIhorzdif
        End Get
        Set
            mIhorzdif = Value
            ReCalc()
        End Set
    End Property

    Public ReadOnly Property Icoldir() As Double
        Get
            Return mIcoldir
        End Get
    End Property

    Public ReadOnly Property Icoldif() As Double
        Get
            Return mIcoldif
        End Get
    End Property

    Public ReadOnly Property Icoltot() As Double
        Get
            Return mIcoltot
        End Get
    End Property

    Public ReadOnly Property IncidAngle() As Double
        Get
            Return mIncidAngle
        End Get
    End Property

    ''' <summary>
    ''' Area is not read here, so every result is per unit of collector area.
    ''' </summary>
    Protected Overridable Sub ReCalc()
        ' This calc is for the energy striking the collector

        ' Isun = Idn * dot(colNor,SunVec) + Idif * 1/2(1+cos(slope))
        '   Idn, Idif from clear sky model for horiz surface.

            mColNor = VectorCls.AzElevVector(mAzimuth, (90 / DegPerRad) - mTilt)

        Dim SunDotCol AS Double
        SunDotCol = mColNor.Dot(mSunVec)
        mIncidAngle = Math.Acos(SunDotCol)    ' Incidence angle
        ' A negative dot product means the sun is behind the collector plane, so no beam reaches
        ' it: the cosine is clamped to zero and the angle is reported as 90 degrees.
        If (SunDotCol < 0) Then
            SunDotCol = 0.0
            mIncidAngle = 90 / DegPerRad
        End If

        mIcoldir = mIdn * SunDotCol
        ' Sky-view factor for diffuse light: tilt 0 receives all of the horizontal diffuse (20
        ' with the defaults), and a 90 degree tilt receives about half (10).
        mIcoldif = mIhorzdif * ((1.0 + Math.Cos(mTilt)) / 2.0)
        ' Equals mIcoldir plus mIcoldif, because the clamped SunDotCol is reused.
        mIcoltot = (mIdn * SunDotCol) + mIcoldif
    End Sub

    Public Sub Dump()
        Console.WriteLine()
        Console.WriteLine("Sun:")
        Console.WriteLine("  ToSunVector            {0,6:F3}  {1,6:F3} {2,6:F3} ", mSunVec.x, mSunVec.y, mSunVec.z)
        Console.WriteLine("  Sun: Idn, Ihorzdif     {0,8:F1}  {1,8:F1} ", Idn, Idif)
        Console.WriteLine("Collector:")
        Console.WriteLine("  Area                   {0,8:F1} ", Area)
        Console.WriteLine("  Azimuth, Tilt:         {0,6:F2} {1,6:F2} ", Azimuth * DegPerRad, Tilt * DegPerRad)
        Console.WriteLine("  Incid Angle            {0,8:F1}", IncidAngle * DegPerRad)
        Console.WriteLine("  Icoltot, Icoldir, Icoldif  {0,8:F1} {1,8:F1} {2,8:F1}", mIcoltot, mIcoldir, mIcoldif)
    End Sub

End Class
