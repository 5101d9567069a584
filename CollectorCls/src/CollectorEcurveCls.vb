' Adds a linear efficiency curve to the collector model, turning incident total irradiance into
' delivered heat. The setters here, and the base-class setters through the ReCalc override, all
' run ReCalcECurve. That method first refreshes the base irradiance and then derives efficiency
' and output.
Option Explicit On
Option Strict On

Public Class CollectorEcurveCls
    Inherits CollectorCls

    ' data members
    Dim mTi As Double                       ' Setpoint Ti
    Dim mTa As Double                    ' ambient inputs
    Dim mYIntercept As Double
    Dim mSlope As Double
    Dim mEfic As Double               ' efficiency
    Dim mQout As Double
    

    ''' <summary>
    ''' Nothing is computed here; every setter, here or in the base class, then recomputes Efic
    ''' and QOut through ReCalc.
    ''' </summary>
    Public Sub New()
        mSlope = -1.0
        mYIntercept = .8
        mTi = 120.0
        mTa = 30.0
    End Sub

    Public Property Ti() As Double
        Get
            Return mTi
        End Get
        Set
            mTi = Value
            ReCalcECurve()
        End Set
    End Property
    Public Property Ta() As Double
        Get
            Return mTa
        End Get
        Set
            mTa = Value
            ReCalcECurve()
        End Set
    End Property
    Public Property Slope() As Double
        Get
            Return mSlope
        End Get
        Set
            mSlope = Value
            ReCalcECurve()
        End Set
    End Property
    Public Property YIntercept() As Double
        Get
            Return mYIntercept
        End Get
        Set
            mYIntercept = Value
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

    Protected Overrides Sub ReCalc()
        ReCalcECurve()
    End Sub

    Private Sub ReCalcECurve()
        ' Calls the base version directly rather than the override, so there is no recursion. It
        ' must come first because the lines below read the freshly computed mIcoltot.
        MyBase.ReCalc()

        Dim TdiffOverIColTot As Double
        ' Below 0.1 the ratio is forced to 100 instead of dividing by a near-zero value; with the
        ' default slope of -1 the efficiency then clamps to 0.
        If (Icoltot < .1) Then
            TdiffOverIColTot = 100        ' force high
        Else
            TdiffOverIColTot = (mTi - mTa) / mIcoltot
        End If 
        ' Example with the defaults and Icoltot 450: (120-30)/450 = 0.2, so Efic = 0.8 - 0.2 = 0.6
        ' and QOut = 0.6 * 450 * 1 = 270.
        mEfic = mYIntercept + (TdiffOverIColTot * mSlope)
        If (mEfic < 0.0) Then mEfic = 0.0
        mQout = mEfic * mIcoltot * mArea
    End Sub

    Public Sub DumpEC()
        Dump()
        Console.WriteLine("  Eficiency              {0,6:F3}", mEfic)
        Console.WriteLine("  Qout                   {0,8:F0}", mQout)
        Console.WriteLine(" Yinter, Slope           {0,6:F3} {1,7:F3}", mYIntercept, mSlope)
    End Sub
End Class
