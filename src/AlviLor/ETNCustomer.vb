' Defines two plain data holders that are filled in one constructor call and then read or changed
' through properties that perform no validation. ETNCustomer keeps X, Y and Z, an alternate X and
' Y, an object id, an Integer Center, and three Double costs. ETNFacility keeps X, Y and Z, an
' object id, and three Byte fields: Candidate, Center and Fixed.
Namespace AlviLor
#Region "define structures"

#Region " Customer "
Public Class ETNCustomer
    Protected _X As Double
    Protected _Y As Double
    Protected _Z As Double
    ''' <summary>
    ''' The alternate pair is a separate copy taken at construction, so later changes to X or Y do
    ''' not move AltX or AltY, and the reverse holds as well.
    ''' </summary>
    Protected _altX As Double
    Protected _altY As Double
    Protected _objectId As Integer
    ''' <summary>
    ''' Here Center is an Integer, while ETNFacility stores Center as a Byte. Copying a facility
    ''' value into a customer widens without loss, but going the other way needs a conversion that
    ''' fails for values outside 0 to 255.
    ''' </summary>
    Protected _Center As Integer
    Protected _Cost As Double
    Protected _WCost As Double
    Protected _CutOff As Double

    Public Sub New(ByVal xVal As Double, ByVal yVal As Double, ByVal zVal As Double, ByVal x1Val As Double, _
                   ByVal y1Val As Double, ByVal OIDVal As Integer, ByVal CenterVal As Integer, _
                   ByVal CostVal As Double, ByVal WCostVal As Double, ByVal CutOffVal As Double)
        _X = xVal
        _Y = yVal
        _Z = zVal
        ' AltX and AltY start equal to the xVal and yVal given to the constructor.
        _altX = xVal
        _altY = yVal
        _objectId = OIDVal
        _Center = CenterVal
        _Cost = CostVal
        _WCost = WCostVal
        _CutOff = CutOffVal
    End Sub

    ''' <summary>
    ''' Like every property here, this setter writes straight to the field, with no range, NaN or
    ''' infinity check.
    ''' </summary>
    Public Property X() As Double
        Get
            Return _X : End Get
        Set(ByVal Val As Double)
            _X = Val : End Set
    End Property

    Public Property Y() As Double
        Get
            Return _Y : End Get
        Set(ByVal Val As Double)
            _Y = Val : End Set
    End Property

    Public Property Z() As Double
        Get
            Return _Z : End Get
        Set(ByVal Val As Double)
            _Z = Val : End Set
    End Property

    Public Property AltX() As Double
        Get
            Return _altX : End Get
        Set(ByVal Val As Double)
            _altX = Val : End Set
    End Property

    Public Property AltY() As Double
        Get
            Return _altY : End Get
        Set(ByVal Val As Double)
            _altY = Val : End Set
    End Property

    Public Property ObjectId() As Integer
        Get
            Return _objectId : End Get
        Set(ByVal Val As Integer)
            _objectId = Val : End Set
    End Property

    Public Property Center() As Integer
        Get
            Return _Center : End Get
        Set(ByVal Val As Integer)
            _Center = Val : End Set
    End Property

    Public Property Cost() As Double
        Get
            Return _Cost : End Get
        Set(ByVal Val As Double)
            _Cost = Val : End Set
    End Property

    Public Property WCost() As Double
        Get
            Return _WCost : End Get
        Set(ByVal Val As Double)
            _WCost = Val : End Set
    End Property

    ''' <summary>
    ''' CutOff is stored beside Cost and WCost without any comparison to them, so any relation
    ''' between the three is left to callers.
    ''' </summary>
    Public Property CutOff() As Double
        Get
            Return _CutOff : End Get
        Set(ByVal Val As Double)
            _CutOff = Val : End Set
    End Property

End Class
#End Region

#Region " Facility "
Public Class ETNFacility
    Protected _X As Double
    Protected _Y As Double
    Protected _Z As Double
    Protected _objectId As Integer
    ''' <summary>
    ''' Byte fields hold only 0 to 255. Callers with Integer values must convert before calling, and
    ''' that conversion throws OverflowException outside the range.
    ''' </summary>
    Protected _Candidate As Byte
    Protected _Center As Byte
    Protected _Fixed As Byte

    Public Sub New(ByVal xVal As Double, ByVal yVal As Double, ByVal zVal As Double, ByVal OIDVal As Integer, _
                   ByVal CandVal As Byte, ByVal CenterVal As Byte, ByVal FixedVal As Byte)
        _X = xVal
        _Y = yVal
        _Z = zVal
        _objectId = OIDVal
        _Candidate = CandVal
        _Center = CenterVal
        _Fixed = FixedVal
    End Sub

    Public Property X() As Double
        Get
            Return _X : End Get
        Set(ByVal Val As Double)
            _X = Val : End Set
    End Property

    Public Property Y() As Double
        Get
            Return _Y : End Get
        Set(ByVal Val As Double)
            _Y = Val : End Set
    End Property

    Public Property Z() As Double
        Get
            Return _Z : End Get
        Set(ByVal Val As Double)
            _Z = Val : End Set
    End Property

    Public Property ObjectId() As Integer
        Get
            Return _objectId : End Get
        Set(ByVal Val As Integer)
            _objectId = Val : End Set
    End Property

    Public Property Candidate() As Byte
        Get
            Return _Candidate : End Get
        Set(ByVal Val As Byte)
            _Candidate = Val : End Set
    End Property

    Public Property Center() As Byte
        Get
            Return _Center : End Get
        Set(ByVal Val As Byte)
            _Center = Val : End Set
    End Property

    ''' <summary>
    ''' Fixed is a Byte rather than a Boolean, so any value from 0 to 255 can be stored here.
    ''' </summary>
    Public Property Fixed() As Byte
        Get
            Return _Fixed : End Get
        Set(ByVal Val As Byte)
            _Fixed = Val : End Set
    End Property

End Class
#End Region

#End Region
End Namespace
