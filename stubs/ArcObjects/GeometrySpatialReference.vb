' Stand-in for ESRI ArcObjects (ESRI.ArcGIS.Geometry): the spatial references, not ArcObjects itself. They keep the WKT
' they were read from and parse only what their members give back.
Imports System.Globalization

Namespace ESRI.ArcGIS.Geometry

    ''' <summary>What every stand-in coordinate system shares: its WKT, parsed.</summary>
    Friend MustInherit Class CoordinateSystemBase
        Implements ISpatialReference2

        ''' <summary>The WKT text as read ("" when unknown).</summary>
        Friend Wkt As String = ""

        ''' <summary>The parsed WKT (Nothing when unknown).</summary>
        Friend Definition As WktNode

        Public ReadOnly Property Name As String Implements ISpatialReference.Name
            Get
                Return If(TryCast(Definition?.Values.FirstOrDefault(), String), "Unknown")
            End Get
        End Property

        ''' <summary>The EPSG code of the WKT's AUTHORITY, else 0.</summary>
        Public ReadOnly Property FactoryCode As Integer Implements ISpatialReference.FactoryCode
            Get
                Return If(Definition Is Nothing, 0, Definition.Authority)
            End Get
        End Property

        ''' <summary>True when the two are the same system, or either is missing or unknown.</summary>
        Friend Shared Function AreSame(first As ISpatialReference, second As ISpatialReference) As Boolean
            If first Is Nothing OrElse second Is Nothing OrElse first Is second Then Return True
            If TypeOf first Is IUnknownCoordinateSystem OrElse TypeOf second Is IUnknownCoordinateSystem Then Return True
            If first.FactoryCode > 0 AndAlso first.FactoryCode = second.FactoryCode Then Return True
            Return NtsBridge.SpatialReferenceToWkt(first) = NtsBridge.SpatialReferenceToWkt(second)
        End Function

    End Class

    Friend Class UnknownCoordinateSystem
        Inherits CoordinateSystemBase
        Implements IUnknownCoordinateSystem
    End Class

    Friend Class GeographicCoordinateSystem
        Inherits CoordinateSystemBase
        Implements IGeographicCoordinateSystem2

        Public ReadOnly Property PrimeMeridian As IPrimeMeridian Implements IGeographicCoordinateSystem2.PrimeMeridian
            Get
                Dim meridian = Definition.Child("PRIMEM")
                Return New PrimeMeridian(If(meridian Is Nothing, 0, meridian.Number(1)))
            End Get
        End Property

        Public ReadOnly Property CoordinateUnit As IAngularUnit Implements IGeographicCoordinateSystem2.CoordinateUnit
            Get
                Dim unit = Definition.Child("UNIT")
                ' Only the EPSG code of UNIT[...] is kept, and it is 0 when that node has no EPSG
                ' AUTHORITY. The unit's name and angle size given in the WKT are dropped, while an
                ' ArcObjects angular unit carries them.
                Return New AngularUnit(If(unit Is Nothing, 0, unit.Authority))
            End Get
        End Property

    End Class

    Friend Class ProjectedCoordinateSystem
        Inherits CoordinateSystemBase
        Implements IProjectedCoordinateSystem

        Public ReadOnly Property Projection As IProjection Implements IProjectedCoordinateSystem.Projection
            Get
                Dim method = Definition.Child("PROJECTION")
                ' Likewise only an EPSG code survives here, and PROJECTION[...] gives 0 unless it
                ' holds its own AUTHORITY. The projection name from the WKT is not kept, unlike
                ' ArcObjects, whose projection reports it.
                Return New Projection(If(method Is Nothing, 0, method.Authority))
            End Get
        End Property

        ''' <summary>The central meridian, in degrees or else in radians.</summary>
        Public ReadOnly Property CentralMeridian(inDegrees As Boolean) As Double Implements IProjectedCoordinateSystem.CentralMeridian
            Get
                Dim degrees = Definition.Parameter("central_meridian")
                Return If(inDegrees, degrees, degrees * Math.PI / 180)
            End Get
        End Property

        Public ReadOnly Property FalseEasting As Double Implements IProjectedCoordinateSystem.FalseEasting
            Get
                Return Definition.Parameter("false_easting")
            End Get
        End Property

        Public ReadOnly Property FalseNorthing As Double Implements IProjectedCoordinateSystem.FalseNorthing
            Get
                Return Definition.Parameter("false_northing")
            End Get
        End Property

    End Class

    Friend Class PrimeMeridian
        Implements IPrimeMeridian

        Friend Sub New(longitude As Double)
            Me.Longitude = longitude
        End Sub

        Public ReadOnly Property Longitude As Double Implements IPrimeMeridian.Longitude
    End Class

    Friend Class AngularUnit
        Implements IAngularUnit

        Friend Sub New(factoryCode As Integer)
            Me.FactoryCode = factoryCode
        End Sub

        Public ReadOnly Property FactoryCode As Integer Implements IAngularUnit.FactoryCode
    End Class

    Friend Class Projection
        Implements IProjection

        Friend Sub New(factoryCode As Integer)
            Me.FactoryCode = factoryCode
        End Sub

        Public ReadOnly Property FactoryCode As Integer Implements IProjection.FactoryCode
    End Class

    ''' <summary>One WKT node: KEYWORD[value, value, NODE[...], ...]; values are strings, numbers or nodes.</summary>
    Friend Class WktNode

        Friend Keyword As String
        Friend Values As New List(Of Object)

        ''' <summary>The first child node with the keyword, or Nothing.</summary>
        Friend Function Child(childKeyword As String) As WktNode
            Return Values.OfType(Of WktNode).FirstOrDefault(Function(n) n.Keyword = childKeyword)
        End Function

        ''' <summary>Value index as a number (0 when it is none).</summary>
        Friend Function Number(index As Integer) As Double
            Return If(index < Values.Count AndAlso TypeOf Values(index) Is Double, CDbl(Values(index)), 0)
        End Function

        ''' <summary>The value of PARAMETER["name", value] (name case-insensitive), 0 when absent.</summary>
        Friend Function Parameter(parameterName As String) As Double
            Dim found = Values.OfType(Of WktNode).FirstOrDefault(Function(n) n.Keyword = "PARAMETER" AndAlso
                String.Equals(TryCast(n.Values.FirstOrDefault(), String), parameterName, StringComparison.OrdinalIgnoreCase))
            Return If(found Is Nothing, 0, found.Number(1))
        End Function

        ''' <summary>The code of this node's AUTHORITY["EPSG", code], else 0.</summary>
        Friend Function Authority() As Integer
            Dim node = Child("AUTHORITY")
            If node Is Nothing OrElse node.Values.Count < 2 OrElse Not String.Equals(TryCast(node.Values(0), String), "EPSG", StringComparison.OrdinalIgnoreCase) Then Return 0
            Dim code As Integer
            Return If(Integer.TryParse(Convert.ToString(node.Values(1), CultureInfo.InvariantCulture), code), code, 0)
        End Function

        ''' <summary>Parses WKT text.</summary>
        Friend Shared Function Parse(text As String) As WktNode
            Dim position = 0
            Return ReadNode(text, position)
        End Function

        Private Shared Sub SkipSpace(text As String, ByRef position As Integer)
            While position < text.Length AndAlso Char.IsWhiteSpace(text(position))
                position += 1
            End While
        End Sub

        Private Shared Function ReadNode(text As String, ByRef position As Integer) As WktNode
            SkipSpace(text, position)
            Dim start = position
            While position < text.Length AndAlso (Char.IsLetterOrDigit(text(position)) OrElse text(position) = "_"c)
                position += 1
            End While
            Dim node As New WktNode With {.Keyword = text.Substring(start, position - start).ToUpperInvariant()}
            SkipSpace(text, position)
            If position >= text.Length OrElse (text(position) <> "["c AndAlso text(position) <> "("c) Then Return node
            position += 1
            Do
                SkipSpace(text, position)
                If position >= text.Length Then Exit Do
                Dim c = text(position)
                If c = """"c Then
                    Dim closing = text.IndexOf(""""c, position + 1)
                    node.Values.Add(text.Substring(position + 1, closing - position - 1))
                    position = closing + 1
                ElseIf Char.IsLetter(c) Then
                    node.Values.Add(ReadNode(text, position))
                ElseIf c <> "]"c AndAlso c <> ")"c Then
                    start = position
                    While position < text.Length AndAlso ",])".IndexOf(text(position)) < 0
                        position += 1
                    End While
                    Dim raw = text.Substring(start, position - start).Trim()
                    Dim value As Double
                    node.Values.Add(If(Double.TryParse(raw, NumberStyles.Float, CultureInfo.InvariantCulture, value), CObj(value), raw))
                End If
                SkipSpace(text, position)
                If position < text.Length AndAlso text(position) = ","c Then
                    position += 1
                Else
                    position += 1
                    Exit Do
                End If
            Loop
            Return node
        End Function

    End Class

End Namespace
