''' <summary>
''' Collector rated by a straight-line efficiency curve: Efic = YIntercept + Slope * (Ti - Ta) /
''' Icoltot, floored at zero.
''' </summary>
Public Class CollectorEcurveCls
    Inherits CollectorCls 'Collector class ancestor

    Private mTi As Double
    Private mTa As Double

    Private mYIntercept As Double
    Private mSlope As Double

    Private mEfic As Double
    Private mQout As Double

    Public Property Ti() As Double
        Get
            Return mTi
        End Get
        Set(ByVal val As Double)
            mTi = val
            ReCalcECurve()
        End Set
    End Property

    Public Property Ta() As Double
        Get
            Return mTa
        End Get
        Set(ByVal val As Double)
            mTa = val
            ReCalcECurve()
        End Set
    End Property

    Public Property Slope() As Double
        Get
            Return mSlope

        End Get
        Set(ByVal val As Double)
            mSlope = val
            ReCalcECurve()
        End Set
    End Property

    Public Property YIntercept() As Double
        Get
            Return mYIntercept

        End Get
        Set(ByVal val As Double)
            mYIntercept = val
            ReCalcECurve()
        End Set
    End Property

    Public ReadOnly Property Efic() As Double
        Get
            Return mEfic
        End Get
    End Property
    Public ReadOnly Property QOut() As Double
        Get
            Return mQout
        End Get
    End Property
    Public Sub New()
        MyBase.New()
        mSlope = -1.0F
        mYIntercept = 0.8
        mTi = 120.0F
        mTa = 30.0F
        ReCalcECurve()
    End Sub

    ''' <summary>
    ''' The base-class setters (Idn, Idif, SunVector, Area, Tilt, Azimuth) run ReCalc, which also
    ''' recomputes Efic and QOut here, so they always match the latest inputs.
    ''' </summary>
    Protected Overrides Sub ReCalc()
        ReCalcECurve()
    End Sub

    Private Sub ReCalcECurve()
           'same as base class -- but also recalcate efficiency
           MyBase.ReCalc()

        Dim TdiffOverIColTot As Double
        ' Below 0.1 of incident radiation the ratio would blow up, so 100 is used instead; with
        ' the defaults that gives 0.8 - 100, which is clamped to zero.
        If Icoltot < 0.1 Then
            TdiffOverIColTot = 100.0
        Else
            TdiffOverIColTot = (mTi - mTa) / Icoltot
        End If

        ' Example: Ti 120, Ta 30 and Icoltot 300 give a ratio of 0.3, so with the defaults Efic = 0.8 -
        ' 0.3 = 0.5 and QOut = 150 per unit of area.
        mEfic = mYIntercept + TdiffOverIColTot * mSlope
        If mEfic < 0.0 Then mEfic = 0.0
        mQout = mEfic * Icoltot * mArea

    End Sub

    Public Sub DumpEC()
        Dump()
        Console.WriteLine("  Eficiency              {0,6:F3}", mEfic)
        Console.WriteLine("  Qout                   {0,8:F0}", mQout)
        Console.WriteLine(" Yinter, Slope           {0,6:F3} {1,7:F3}", mYIntercept, mSlope)
    End Sub
End Class
