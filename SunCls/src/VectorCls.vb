Public Class VectorCls

    Private Const Pi = 3.14159265
    Private Const Zero = 0.000001


    Private mX, mY, mZ As Double
    Public Property X() As Double
        Get
            Return mX
        End Get
        Set(ByVal Value As Double)
            mX = Value
        End Set
    End Property
    Public Property Y() As Double
        Get
            Return mY
        End Get
        Set(ByVal Value As Double)
            mY = Value
        End Set
    End Property
    Public Property Z() As Double
        Get
            Return mZ
        End Get
        Set(ByVal Value As Double)
            mZ = Value
        End Set
    End Property

    Public Sub New()
        mX = 0
        mY = 0
        mZ = 0
    End Sub
    Public Sub New(ByVal X, ByVal Y, ByVal Z)
        mX = X
        mY = Y
        mZ = Z
    End Sub
    Public Function Magnatude() As Double
        Return Math.Sqrt(mX * mX + mY * mY + mZ * mZ)
    End Function
    Public Function Unitize() As VectorCls
        'create the "unit vector" of the input vector
        Dim M As Double
        Dim U As VectorCls
        M = Magnatude()
        U = New VectorCls
        ' A zero-length vector has no direction, so the division is skipped and the zero vector is
        ' returned. Example: (3, 4, 0) has magnitude 5 and becomes (0.6, 0.8, 0).
        If M > 0 Then
            U.X = mX / M
            U.Y = mY / M
            U.Z = mZ / M
        End If
        Return U
    End Function
    Public Function Negate() As VectorCls
        'create the negative of the input vector
        Return New VectorCls(-mX, -mY, -mZ)
    End Function
    Public Function Null() As Boolean
        ' Each component is tested on its own against the 1e-6 tolerance, not the magnitude.
        If Math.Abs(mX) < Zero And Math.Abs(mY) < Zero And Math.Abs(mZ) < Zero Then
            Return True
        Else
            Return False
        End If

    End Function

    Public Function Add(ByVal B As VectorCls) As VectorCls
        'create the sum of two vectors
        'add by component
        Return New VectorCls(mX + B.X, mY + B.Y, mZ + B.Z)
    End Function
    Public Function Subtract(ByVal B As VectorCls) As VectorCls
        'create the difference of two vectors
        'subtract by component
        Return New VectorCls(mX - B.X, mY - B.Y, mZ - B.Z)
    End Function
    Public Function Dot(ByVal B As VectorCls) As Double
        'create the dot product of two vectors
        'unitless
        'sum of the products of the respective components
        Dot = mX * B.X + mY * B.Y + mZ * B.Z
    End Function
    Public Function Cross(ByVal B As VectorCls) As VectorCls
        'create the cross product of two vectors
        'i,j,k unit vectors
        'A.X, A.Y, A.Z	components of Vector A
        'i	j	k
        'A.X	A.Y	A.Z
        'B.X	B.Y	B.Z
        ' Order matters: A.Cross(B) is the negation of B.Cross(A). Example: (1,0,0) crossed with
        ' (0,1,0) gives (0,0,1).
        Return New VectorCls(mY * B.Z - mZ * B.Y, mZ * B.X - mX * B.Z, mX * B.Y - mY * B.X)
    End Function
    Public Function Multiply(ByVal MM As Double) As VectorCls
        'create a vector which is a scalar multiple of a vector
        'multiply each component
        Return New VectorCls(mX * MM, mY * MM, mZ * MM)
    End Function
    Public Function Divide(ByVal M As Double)
        'create a vector which is the quotient of a vector and a scalar
        'divide each component
        If M = 0 Then
            Throw New Exception("VectorCls:Divide: div by zero")
        End If
        Return New VectorCls(mX / M, mY / M, mZ / M)
    End Function
    Public Shared Function AzElevVector(ByVal Azimuth As Double, ByVal Elev As Double) As VectorCls
        'angles in radians
        Dim X, Y, Z As Double
        ' Azimuth runs from the X axis toward Y and elevation up from the XY plane, so the result
        ' always has magnitude 1. Example: azimuth 0, elevation 0 gives (1, 0, 0).
        X = Math.Cos(Elev) * Math.Cos(Azimuth)
        Y = Math.Cos(Elev) * Math.Sin(Azimuth)
        Z = Math.Sin(Elev)
        Return New VectorCls(X, Y, Z)
    End Function
    Public Sub Dump()
        Console.WriteLine("Vector:  {0}  {1}  {2}", mX, mY, mZ)
    End Sub


End Class
