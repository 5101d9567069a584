''' <summary>
''' Computes the solar irradiance reaching a flat plate collector from its tilt and azimuth
''' (radians), a to-sun vector, the direct-normal irradiance and the horizontal diffuse irradiance.
''' Every writable property stores its value and then calls ReCalc, so the read-only results
''' (Icoldir, Icoldif, Icoltot, IncidAngle) always reflect the latest inputs. ReCalc is overridable,
''' so a subclass can add its own results and have them kept current by the same setters.
''' </summary>
Public Class CollectorCls
    ' Flat Plate Collector Class
    Private Const DegPerRad As Single = 57.3F
    Protected mArea As Double
    Protected mTilt As Double
    Protected mAzimuth As Double
    Protected mSunVec As New VectorCls()
    Protected mIdn As Double
    Protected mIhorzdif As Double
    Protected mColNor As New VectorCls()
    Protected mIncidAngle As Double
    Protected mIcoltot As Double
    Protected mIcoldir As Double
    Protected mIcoldif As Double

    Public Property Area() As Double
        Get
            Return mArea
        End Get
        Set(ByVal val As Double)
            mArea = val
            ReCalc()
        End Set
    End Property

    Public Property Tilt() As Double
        Get
            Return mTilt
        End Get
        Set(ByVal val As Double)
            mTilt = val
            ReCalc()
        End Set
    End Property

    Public Property Azimuth() As Double
        Get
            Return mAzimuth
        End Get
        Set(ByVal val As Double)
            mAzimuth = val
            ReCalc()
        End Set
    End Property

    Public Property SunVector() As VectorCls
        Get
            Return mSunVec
        End Get
        Set(ByVal val As VectorCls)
            mSunVec = val
            ReCalc()
        End Set
    End Property

    Public Property Idn() As Double
        Get
            Return mIdn
        End Get
        Set(ByVal val As Double)
            mIdn = val
            ReCalc()
        End Set
    End Property

    Public Property Idif() As Double
        Get
            Return mIhorzdif
        End Get
        Set(ByVal val As Double)
            mIhorzdif = val
            ReCalc()
        End Set
    End Property
    'Readonly Properties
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
    Public Sub New()
        'set defaults
        mArea = 1.0
        ' 90 / 57.3 is about 1.571 rad. That gives a normal elevation of 0 in ReCalc, so the
        ' default plate stands vertical.
        mTilt = 90.0 / DegPerRad
        mAzimuth = 0.0
        ' A length near 1 keeps the dot product in ReCalc usable as the cosine of the incidence
        ' angle.
        mSunVec.X = 0.707
        mSunVec.Y = 0.0
        mSunVec.Z = 0.707
        mIdn = 400.0
        mIhorzdif = 20.0
        ReCalc()
    End Sub

    Protected Overridable Sub ReCalc()
        Dim SunDotCol As Double
        ' The normal's elevation is the complement of the tilt: tilt 0 points the normal straight
        ' up, and tilt 90° makes it horizontal.
        mColNor = VectorCls.AzElevVector(mAzimuth, 90 / DegPerRad - mTilt)
        SunDotCol = mColNor.Dot(mSunVec)
        ' Acos gives the angle between the normal and the sun only when both vectors have unit
        ' length.
        mIncidAngle = Math.Acos(SunDotCol)
        ' A negative dot product means the sun is behind the plate. The direct share is forced to
        ' zero and the angle is reported as 90°, so direct gain never goes negative.
        If SunDotCol < 0.0 Then 'sanity checks Night
            SunDotCol = 0.0
            mIncidAngle = 90 / DegPerRad
        End If
        mIcoldir = mIdn * SunDotCol
        ' The horizontal diffuse is scaled by the view factor (1 + cos tilt) / 2. Tilt 0 keeps all
        ' of it, and the default vertical plate keeps half, so 20 becomes 10.
        mIcoldif = mIhorzdif * ((1.0 + Math.Cos(mTilt)) / 2.0)
        ' The total equals mIcoldir plus mIcoldif. It uses the clamped dot product, so at night it
        ' is the diffuse alone.
        mIcoltot = mIdn * SunDotCol + mIcoldif
    End Sub

    Public Sub Dump()
        Console.WriteLine()
        Console.WriteLine("Sun:")
        Console.WriteLine("  ToSunVector            {0,6:F3}  {1,6:F3} {2,6:F3} ", mSunVec.X, mSunVec.Y, mSunVec.Z)
        Console.WriteLine("  Sun: Idn, Ihorzdif     {0,8:F1}  {1,8:F1} ", Idn, Idif)
        Console.WriteLine("Collector:")
        Console.WriteLine("  Area                   {0,8:F1} ", Area)
        ' Angles are stored in radians and converted to degrees only for display.
        Console.WriteLine("  Azimuth, Tilt:         {0,6:F2} {1,6:F2} ", Azimuth * DegPerRad, Tilt * DegPerRad)
        Console.WriteLine("  Incid Angle            {0,8:F1}", IncidAngle * DegPerRad)
        Console.WriteLine("  Icoltot, Icoldir, Icoldif  {0,8:F1} {1,8:F1} {2,8:F1}", mIcoltot, mIcoldir, _
                         mIcoldif)
    End Sub

End Class
