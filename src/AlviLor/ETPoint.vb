' Defines two small mutable holders. The first is a 2-D point with X and Y. The second pairs a
' string id with a Short node type and a Double angle. Each has an empty constructor that leaves
' defaults (0, or Nothing for the string) and a constructor that sets every field.
Namespace AlviLor
#Region " Point "
Public Class ETPoint
    ''' <summary>
    ''' ETPoint is a class, so it is shared by reference. Two ETLine objects holding the same point
    ''' see each other's edits.
    ''' </summary>
    Protected _x As Double
    Protected _y As Double

    Sub New()
    End Sub

    Sub New(ByVal x As Double, ByVal y As Double)
        _x = x
        _y = y
    End Sub

    Public Property X() As Double
        Get
            Return _x
        End Get
        Set(ByVal Val As Double)
            _x = Val
        End Set
    End Property

    Public Property Y() As Double
        Get
            Return _y
        End Get
        Set(ByVal Val As Double)
            _y = Val
        End Set
    End Property

End Class
#End Region

#Region " Polyline at Node "
Public Class ETPlAtNode
    Protected _planId As String
    Protected _nodeType As Short
    Protected _angle As Double

    Sub New()
    End Sub

    ''' <summary>
    ''' The values are stored as given, and the angle is not normalised to any range.
    ''' </summary>
    Sub New(ByVal plID As String, ByVal nodeType As Short, ByVal ang As Double)
        _planId = plID
        _nodeType = nodeType
        _angle = ang
    End Sub

    Public Property PlanId() As String
        Get
            Return _planId
        End Get
        Set(ByVal Val As String)
            _planId = Val
        End Set
    End Property

    Public Property nodeType() As Short
        Get
            Return _nodeType
        End Get
        Set(ByVal Val As Short)
            _nodeType = Val
        End Set
    End Property

    Public Property Angle() As Double
        Get
            Return _angle
        End Get
        Set(ByVal Val As Double)
            _angle = Val
        End Set
    End Property

End Class
#End Region
End Namespace
