''' <summary>
''' One series of up to 200 points with a label and colour, symbol and line style codes, which are
''' written to the plot file as plain numbers.
''' </summary>
Public Class RunCls

    '20070828
    'a class to hold data on a run in a plot
    Private mNexti As Integer = 0
    ''' <summary>
    ''' Add stops storing at 200 points, and later points are dropped without notice.
    ''' </summary>
    Private Const mMaxPts As Integer = 200
    ''' <summary>
    ''' Friend so PlotFileCls can read the points directly; only indices below NoPoints hold added
    ''' data.
    ''' </summary>
    Friend mPoints(mMaxPts) As PointS
    Private mLabel As String = ""       'Text label
    Private mSymbol As Short = 0      'What symbol to use
    Private Const mMaxSymbol As Integer = 10
    Private mLineStyle As Short = 0   'Style for joining data points
    Private Const mMaxLineStyle As Integer = 10
    Private mColor As Short = 0       'Color
    Private Const mMaxColor As Integer = 10

    Private mSymbolsOn As Boolean
    Private mLinesOn As Boolean

    Public Sub New()
        'constructor without arguments
        mNexti = 0
        mLinesOn = True         'default is lines on
        SymbolsOn = True
    End Sub

    ''' <summary>
    ''' Col, sym and ls go straight to the fields, so the 0 to 10 range check in the property
    ''' setters does not apply here.
    ''' </summary>
    Public Sub New(ByVal RLab As String, ByVal Col As Short, ByVal sym As Short, ByVal ls As Short)

        mNexti = 0
        mLabel = RLab
        mColor = Col
        mSymbol = sym
        mLineStyle = ls
        mLinesOn = True         'default is lines on
        SymbolsOn = True

    End Sub

    Public Property Label() As String
        'Text label
        Get
            Return mLabel
        End Get
        Set(ByVal Value As String)
            mLabel = Value
        End Set
    End Property

    Public Property Symbol() As Short
        'Symbol used to plot points in run
        Get
            Return mSymbol
        End Get
        Set(ByVal Value As Short)
            ' Out of range values reset to 0 rather than to the nearest limit, so 11 and -1 both
            ' give 0.
            If Value < 0 Or Value > RunCls.mMaxSymbol Then
                mSymbol = 0
            Else
                mSymbol = Value
            End If
        End Set
    End Property

    Public Property LineStyle() As Short
        'Style for joining line segments
        Get
            Return mLineStyle
        End Get
        Set(ByVal Value As Short)
            ' Same rule as Symbol: a value outside 0 to 10 gives 0.
            If Value < 0 Or Value > RunCls.mMaxLineStyle Then
                mLineStyle = 0
            Else
                mLineStyle = Value
            End If
        End Set
    End Property

    Public Property Color() As Short
        'Color
        Get
            Return mColor
        End Get
        Set(ByVal Value As Short)
            ' Same rule as Symbol: a value outside 0 to 10 gives 0.
            If Value < 0 Or Value > RunCls.mMaxColor Then
                mColor = 0
            Else
                mColor = Value
            End If
        End Set
    End Property

    Public Property SymbolsOn() As Boolean
        'set to true of the symbols are plotted
        Get
            Return mSymbolsOn
        End Get
        Set(ByVal Value As Boolean)
            mSymbolsOn = Value
        End Set
    End Property

    Public Property LinesOn() As Boolean
        'set to true of the lines are plotted
        Get
            Return mLinesOn
        End Get
        Set(ByVal Value As Boolean)
            mLinesOn = Value
        End Set
    End Property

    Public ReadOnly Property NoPoints() As Integer
        'Return the number of points in the run
        Get
            Return mNexti
        End Get
    End Property

    Public Sub Add(ByVal X As Single, ByVal Y As Single)
        'Add a point to the run
        If mNexti < mMaxPts Then
            mPoints(mNexti) = New PointS(X, Y)
            mNexti += 1
        End If

    End Sub

    Public Function GetPoint(ByVal PtIx As Integer) As PointS
        'return point
        If PtIx >= 0 And PtIx < mNexti Then
            Return mPoints(PtIx)
        Else
            Dim P As PointS
            Return P
        End If

    End Function

End Class
