' Holds an X/Y coordinate with two extra Double values, Pos1 and Pos2. All four are set together
' by the four-argument constructor or one at a time through the properties. The empty constructor
' leaves them all at 0.
Namespace AlviLor
#Region " Point with Position "
Public Class ETPointPos
    Protected _X As Double
    Protected _Y As Double
    Protected _Pos1 As Double
    Protected _Pos2 As Double

    Sub New()
    End Sub

    Sub New(ByVal x As Double, ByVal y As Double, ByVal Pos1 As Double, ByVal Pos2 As Double)
        ' Values are assigned without range checks, so Pos1 and Pos2 may hold any Double,
        ' including negatives or NaN.
        _X = x : _Y = y
        _Pos1 = Pos1 : _Pos2 = Pos2
    End Sub

    Public Property X() As Double
        Get
            Return _X
        End Get
        Set(ByVal Val As Double)
            _X = Val
        End Set
    End Property

    Public Property Y() As Double
        Get
            Return _Y
        End Get
        Set(ByVal Val As Double)
            _Y = Val
        End Set
    End Property

    Public Property Pos1() As Double
        Get
            Return _Pos1
        End Get
        Set(ByVal Val As Double)
            _Pos1 = Val
        End Set
    End Property

    Public Property Pos2() As Double
        Get
            Return _Pos2
        End Get
        Set(ByVal Val As Double)
            _Pos2 = Val
        End Set
    End Property

End Class
#End Region
End Namespace
