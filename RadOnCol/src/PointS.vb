''' <summary>
''' Holds one X,Y pair of single-precision coordinates for a plotted point.
''' </summary>
Public Structure PointS
    'defines a point
    Public X As Single
    Public Y As Single
    ''' <summary>
    ''' Stores both values as given, without range checks.
    ''' </summary>
    Public Sub New(ByVal xx As Single, ByVal yy As Single)
        X = xx
        Y = yy
    End Sub

End Structure
