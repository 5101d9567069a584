Imports System.IO

''' <summary>
''' Holds up to 25 runs plus title and axis settings, and writes them to a text file in a fixed line
''' order.
''' </summary>
Public Class PlotFileCls

    'class for writing plot file only
    'will be read by R code to do plot...independent of R.net platform
    Private Const mMaxRuns As Integer = 25
    Private mRuns(mMaxRuns) As RunCls
    Private mNextRun As Integer = 0
    Private mTitle As String = "Plot"
    Private mXAxisLabel As String = "X Axis"
    Private mYAxisLabel As String = "Y Axis"
    Private mRunsDefined As Boolean = False

    Public Property Title() As String
        'title of the plot
        Get
            Return mTitle
        End Get
        Set(ByVal Value As String)
            mTitle = Value
        End Set
    End Property
    Public Property XAxisLabel() As String
        'Label for the X axis
        Get
            Return mXAxisLabel
        End Get
        Set(ByVal Value As String)
            mXAxisLabel = Value
        End Set
    End Property

    Public Property YAxisLabel() As String
        'Label for the Y axis
        Get
            Return mYAxisLabel
        End Get
        Set(ByVal Value As String)
            mYAxisLabel = Value
        End Set
    End Property

    Public Property XAxisLo() As Single
        'Low end of X axis
        Get
            Return mXlo
        End Get
        Set(ByVal Value As Single)
            mXlo = Value
        End Set
    End Property

    Public Property XAxisHi() As Single
        'Hi end of X axis
        Get
            Return mXhi
        End Get
        Set(ByVal Value As Single)
            mXhi = Value
        End Set
    End Property

    Public Property XAxisTick() As Single
        'Tick marks on X axis
        Get
            Return mXTick
        End Get
        Set(ByVal Value As Single)
            mXTick = Value
        End Set
    End Property

    Public Property YAxisLo() As Single
        'Low end of Y axis
        Get
            Return mYlo
        End Get
        Set(ByVal Value As Single)
            mYlo = Value
        End Set
    End Property

    Public Property YAxisHi() As Single
        'Hi end of Y axis
        Get
            Return mYhi
        End Get
        Set(ByVal Value As Single)
            mYhi = Value
        End Set
    End Property

    Public Property YAxisTick() As Single
        'Tick marks on Y axis
        Get
            Return mYTick
        End Get
        Set(ByVal Value As Single)
            mYTick = Value
        End Set
    End Property

    Public ReadOnly Property RunsDefined() As Boolean
        'has any data been defined
        Get
            Return mRunsDefined
        End Get
    End Property

    ''' <summary>
    ''' Sets the label and range together, with no check that lo is below hi or that tick is
    ''' positive.
    ''' </summary>
    Public Sub Xaxis(ByVal xxLo As Single, ByVal xxHi As Single, ByVal xxTick As Single, ByVal SXLabel As String)
        'define X axis
        mXAxisLabel = SXLabel
        mXlo = xxLo
        mXhi = xxHi
        mXTick = xxTick
    End Sub


    Public Sub Yaxis(ByVal yyLo As Single, ByVal yyHi As Single, ByVal yyTick As Single, ByVal SYLabel As String)
        'Define Y axis
        mYAxisLabel = SYLabel
        mYlo = yyLo
        mYhi = yyHi
        mYTick = yyTick
    End Sub

    Public Sub AddRun(ByVal Run As RunCls)
        'add a run to the plot
        If mNextRun < mMaxRuns Then
            ' Stays true once any run is accepted; nothing here resets it.
            mRunsDefined = True
            ' Stores the reference, so points added to the run afterwards still appear in the
            ' file.
            mRuns(mNextRun) = Run
            mNextRun += 1
        Else
            Console.WriteLine("PlotCls:AddRun: too many runs")
        End If
    End Sub

    ''' <summary>
    ''' Writes a "Run: label" line, then a "color symbol linestyle" line, then one "x y" line per
    ''' point. No count is written, so a run's point lines end at the next "Run: " line or at end of
    ''' file.
    ''' </summary>
    Private Sub PlotRun(ByVal ip As Integer, ByRef sw As StreamWriter)
        'write one run of the runs already defined
        ' plotting is done in R
        'self contain variable and data
        sw.WriteLine("Run: " & mRuns(ip).Label)
        sw.WriteLine("{0} {1} {2}", mRuns(ip).Color, mRuns(ip).Symbol, mRuns(ip).LineStyle)
        Dim ir, np As Integer
        np = mRuns(ip).NoPoints
        For ir = 0 To np - 1
            sw.WriteLine(String.Format(CultureInfo.InvariantCulture, "{0} {1}", mRuns(ip).mPoints(ir).X, mRuns(ip).mPoints(ir).Y))
        Next

    End Sub


    ''' <summary>
    ''' The header is five lines in this order: title, X label, "lo hi tick" for X, Y label, "lo hi
    ''' tick" for Y. Runs follow in the order they were added.
    ''' </summary>
    Public Sub DoPlot(ByRef FN As String)
        'write the plot file
        Dim sw As New StreamWriter(FN)
        Try
        sw.WriteLine(Me.Title)
        sw.WriteLine(Me.XAxisLabel)
        ' Numbers are written with a decimal point whatever the machine's locale.
        sw.WriteLine(String.Format(CultureInfo.InvariantCulture, "{0} {1} {2}", Me.XAxisLo, Me.XAxisHi, XAxisTick))
        sw.WriteLine(Me.YAxisLabel)
        sw.WriteLine(String.Format(CultureInfo.InvariantCulture, "{0} {1} {2}", Me.YAxisLo, Me.YAxisHi, YAxisTick))

        If mNextRun > 0 Then
            Dim ip As Integer
            '	plot each run
            For ip = 0 To mNextRun - 1
                PlotRun(ip, sw)
            Next
        End If
        Finally
            sw.Close()
        End Try
    End Sub

    Private Function Xscl(ByVal X As Single) As Single
        'scale X to physical
        Return X * mXscale + mLM
    End Function

    Private Function Yscl(ByVal Y As Single, ByVal H As Integer) As Single
        'scale Y to physical
        Return H - (Y * mYscale + mBM)
    End Function

    Private mLM As Integer = 80
    Private mRM As Integer = 50
    Private mBM As Integer = 80
    Private mTM As Integer = 50

    ''' <summary>
    ''' With no axis calls, X runs from 0 to 1000 and Y from 0 to 100.
    ''' </summary>
    Private mXlo As Single = 0.0 'low X value
    Private mXhi As Single = 1000.0 'high X value
    Private mXTick As Single = 100.0 'spacing for X ticks
    Private mXscale As Single = 1.0 'X scale factor

    Private mYscale As Single = 1.0 'Y scale factor

    Private mYlo As Single = 0.0 'low Y value
    Private mYhi As Single = 100.0 'high Y value
    Private mYTick As Single = 100.0 'spacing for Y ticks

End Class
