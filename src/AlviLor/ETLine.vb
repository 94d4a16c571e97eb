' Holds a segment as two ETPoint references, Start and End. The empty constructor leaves both as
' Nothing until they are set.
Namespace AlviLor

#Region "define structures"

#Region " Line "
Public Class ETLine
    Protected _start As ETPoint
    Protected _end As ETPoint

    Sub New()
    End Sub
    Sub New(ByVal p1 As ETPoint, ByVal p2 As ETPoint)
        ' Points are kept by reference, so later edits to p1 or p2 show through Start and End.
        _start = p1
        _end = p2
    End Sub

    Public Property Start() As ETPoint
        Get
            Return _start
        End Get
        Set(ByVal pVal As ETPoint)
            _start = pVal
        End Set
    End Property

    Public Property [End]() As ETPoint
        Get
            Return _end
        End Get
        Set(ByVal pVal As ETPoint)
            _end = pVal
        End Set
    End Property

End Class
#End Region

#End Region
End Namespace
