' Shared helpers for exporting map layers: they classify a feature class's source, check points
' for missing Z, turn a fuzzy tolerance into a decimal precision, pick step sizes, and decide
' whether two spatial references match. ET_GetPrecisionFromFuzzy relies on ET_TrimRightZeroes and
' ET_BasicTrim, and ET_CompareSrefs relies on ET_CanProjectCoordSystems. Most functions catch
' their own errors and return a fixed fallback. LayerInfo holds one layer's export settings.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace GeoTools
Partial Module GeoHelpers

    ''' <summary>
    ''' Fills the RECT passed by reference with the window's screen rectangle, and returns nonzero
    ''' on success.
    ''' </summary>
    Public Declare Ansi Function GetWindowRect Lib "user32.dll" (ByVal hwnd As Integer, ByRef lpRect As NetworkData.RECT) As Integer

#Region "Common Functions"

    Public Function ET_GetSourceType(ByVal pFeatureClass As IFeatureClass) As String
        Dim pFeatureDataset As IDataset

        Try
            pFeatureDataset = DirectCast(pFeatureClass.FeatureDataset, IDataset)
            ' Both conditions must hold for "Shapefile". A class without a dataset but with an ID
            ' other than -1 counts as "GDB".
            If pFeatureDataset Is Nothing And pFeatureClass.FeatureClassID = -1 Then
                Return "Shapefile"
            Else
                Return "GDB"
            End If
        Catch ex As Exception
            InputDialogs.ShowMessage("Error Message: " & ex.Message & GetErrorInfo(), My.Resources.str23query, False)
            ' After the error dialog, a failure is reported as "GDB", the same as the normal
            ' fallback.
            Return "GDB"
        Finally
            pFeatureDataset = Nothing
        End Try

    End Function


    ''' <summary>
    ''' Returns True both when Z is NaN and when reading Z throws, so callers treat an unreadable Z
    ''' as missing.
    ''' </summary>
    Public Function IsZQNaN(ByVal pP As IPoint) As Boolean
        Try

            If Double.IsNaN(pP.Z) Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Return True
        End Try
    End Function


    Public Function ET_GetPrecisionFromFuzzy(ByVal dFuzzy As Double) As Integer
        Try
            Dim sDelimiter As String = Text_GetDecimalSeparator()

            Dim lDelim As Integer, lString As Integer, lPrecision As Integer
            Dim sPostFuzz As String, sGenFuzz As String
            Dim bTest As Boolean

            ' Formatting to 20 decimals and then stripping trailing zeroes leaves only the
            ' significant fraction, for example 0.0625 gives "0.0625" and 10 gives "10.".
            sGenFuzz = ET_TrimRightZeroes(FormatNumber(dFuzzy, 20))

            bTest = (InStr(1, sGenFuzz, sDelimiter) = 0)
            If bTest Then
                sPostFuzz = sGenFuzz
                sGenFuzz = "0"
            Else ' Find the 2nd number of the string
                ' sPostFuzz gets the integer part and sGenFuzz the fraction, despite the names.
                sPostFuzz = Split(sGenFuzz, sDelimiter)(0)
                sGenFuzz = Split(sGenFuzz, sDelimiter)(1)
            End If

            If Len(sPostFuzz) > 0 Then ' Precision has been set to the default of 4, even if the user specified fuzzy
                If CLng(sPostFuzz) <> 0 Then
                    lPrecision = 4
                Else

                    ' The precision is the count of leading zeroes in the fraction plus 3. For
                    ' 0.0625 the fraction is "0625" and trims to "625", so the result is 4 - 3 + 3
                    ' = 4. For 0.00390625 it is 2 + 3 = 5, and for 0.125 it is 3.
                    lDelim = Len(sGenFuzz)
                    Dim RemLeftZerosFuzz = ET_BasicTrim(sGenFuzz, "0")

                    lString = Len(RemLeftZerosFuzz)

                    lPrecision = lDelim - lString ' Takes the number of zeroes after the decimal point 
                    lPrecision = lPrecision + 3
                End If
            Else

                lDelim = Len(sGenFuzz)
                Dim RemLeftZerosFuzz = ET_BasicTrim(sGenFuzz, "0")

                lString = Len(RemLeftZerosFuzz)

                lPrecision = lDelim - lString ' Takes the number of zeroes after the decimal point 
                lPrecision = lPrecision + 3
            End If


            ' The result lies between 3 and 5. A parse failure, such as CLng on an unexpected
            ' integer part, also yields 5.
            If lPrecision > 5 Then lPrecision = 5

            Return lPrecision

        Catch ex As Exception
            Return 5
        End Try

    End Function

    ''' <summary>
    ''' Zeroes are removed one at a time until some other character is last, so "100" becomes "1".
    ''' Trim runs only afterwards, so a trailing space stops the zero removal. Empty input returns
    ''' empty.
    ''' </summary>
    Public Function ET_TrimRightZeroes(ByVal sString As String) As String
        'Returns a string with all trailing zeroes removed

        Dim Out As String = sString

        Dim tempstr As String = Right(Out, 1)

        Do While tempstr = "0"
            Out = Left(Out, Len(Out) - 1)
            tempstr = Right(Out, 1)
        Loop


        ET_TrimRightZeroes = Trim(Out)
    End Function

    ''' <summary>
    ''' Each word's c characters are swapped for spaces, Trim drops the outer ones, and the inner
    ''' ones are swapped back. So "1001" stays "1001" and "00100" becomes "1". Words are rejoined
    ''' with single spaces.
    ''' </summary>
    Public Function ET_BasicTrim(ByVal sString As String, ByVal c As String) As String
        'Removes the given character from both ends of each space-separated word of a string

        ET_BasicTrim = ""
        Dim pass As Integer
        Dim str As String()
        str = Split(sString, " ")
        For pass = 0 To UBound(str)

            str(pass) = Trim(Replace(str(pass), c, " "))
            str(pass) = Replace(str(pass), " ", c)
            ET_BasicTrim = ET_BasicTrim & " " & str(pass)
        Next pass
        ET_BasicTrim = Trim(ET_BasicTrim)
    End Function

    Public Function ET_GetStep(ByVal lCount As Long) As Integer
        Dim lStep As Integer

        Try

            ' The step is a power of ten that gives at most 100 steps per range, for example 5000
            ' gives 100 and 100000 gives 1000. Zero or negative counts give 1. Above 100000 the
            ' step stays 10000.
            If lCount <= 100 Then
                lStep = 1
            ElseIf lCount > 100 And lCount <= 1000 Then
                lStep = 10
            ElseIf lCount > 1000 And lCount <= 10000 Then
                lStep = 100
            ElseIf lCount > 10000 And lCount <= 100000 Then
                lStep = 1000
            ElseIf lCount > 100000 Then
                lStep = 10000
            End If

            ET_GetStep = lStep

            Exit Function
        Catch ex As Exception
            ET_GetStep = 1

        End Try
    End Function

    ''' <summary>
    ''' A null reference on either side counts as a match, and bCanProject is then left unchanged.
    ''' Otherwise bCanProject is set first, and a False result there ends the comparison.
    ''' </summary>
    Public Function ET_CompareSrefs(ByVal pSref1 As ISpatialReference, ByVal pSref2 As ISpatialReference, ByRef bCanProject As Boolean) As Boolean
        Dim pProjection1 As IProjection = Nothing
        Dim pProjection2 As IProjection = Nothing
        Dim pPcs1 As IProjectedCoordinateSystem = Nothing
        Dim pPcs2 As IProjectedCoordinateSystem = Nothing
        Dim pGcs1 As IGeographicCoordinateSystem2 = Nothing
        Dim pGcs2 As IGeographicCoordinateSystem2 = Nothing
        Dim sType1 As String
        Dim sType2 As String
        ' LineNumber records the last step reached, so the error dialog can show where a failure
        ' happened.
        Dim LineNumber As Long
        Try
            If pSref2 Is Nothing Or pSref1 Is Nothing Then Return True
            LineNumber = 1 : bCanProject = ET_CanProjectCoordSystems(pSref1, pSref2)
            If bCanProject = False Then Return False
            LineNumber = 11
            ' An unknown coordinate system on either side counts as a match once projection is
            ' possible.
            If TypeOf pSref2 Is IUnknownCoordinateSystem Or TypeOf pSref1 Is IUnknownCoordinateSystem Then Return True
            LineNumber = 12
            If TypeOf pSref1 Is IGeographicCoordinateSystem2 Then
                sType1 = "GEOGCS"
                pGcs1 = pSref1
            Else
                sType1 = "PROJCS"
                pPcs1 = pSref1
                pProjection1 = pPcs1.Projection
            End If
            LineNumber = 13
            If TypeOf pSref2 Is IGeographicCoordinateSystem2 Then
                sType2 = "GEOGCS"
                pGcs2 = pSref2
            Else
                sType2 = "PROJCS"
                pPcs2 = pSref2
                pProjection2 = pPcs2.Projection
            End If
            LineNumber = 14
            ' A geographic reference never matches a projected one, even when bCanProject is True.
            If sType1 <> sType2 Then Return False
            ' Geographic systems match only when the factory code, the prime meridian longitude
            ' and the unit factory code are all equal.
            If sType1 = "GEOGCS" Then
                If pGcs1.FactoryCode = pGcs2.FactoryCode Then
                    If pGcs1.PrimeMeridian.Longitude = pGcs2.PrimeMeridian.Longitude Then
                        If pGcs1.CoordinateUnit.FactoryCode = pGcs2.CoordinateUnit.FactoryCode Then Return True
                        Return False
                    End If
                    Return False
                End If
                Return False
            End If
            LineNumber = 15
            If pProjection1.FactoryCode = pProjection2.FactoryCode Then
                ' The central meridian is compared in degrees, and all values use exact Double
                ' equality.
                If pPcs1.CentralMeridian(True) = pPcs2.CentralMeridian(True) And pPcs1.FalseEasting = pPcs2.FalseEasting And pPcs1.FalseNorthing = pPcs2.FalseNorthing Then
                    Return True
                End If
                Return False
            End If
            Return False
        Catch ex As Exception
            ' Err.Description is shown with the step number as the dialog title.
            InputDialogs.ShowMessage(Err.Description & GetErrorInfo(), "at line: " & CStr(LineNumber), False)
            Return False
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Structure of parameters basic and general useful for layers in the map 
    ''' </summary>
    ''' <remarks></remarks>
    <ComVisibleAttribute(False)> _
    Friend Structure LayerInfo

        'layer data
        Dim layerName As String
        Dim layerType As String
        Dim layerFC As IFeatureClass
        ''' <summary>
        ''' The lists, dictionary and COM fields are references. A copied LayerInfo shares them with
        ''' the original, and they are Nothing until assigned.
        ''' </summary>
        Dim layerFields As List(Of String)
        Dim numFields As List(Of String)
        Dim hasZ As Boolean

        'layer spatial reference
        Dim spatialReference As ISpatialReference2

        'layer projection parameters
        Dim projectionType As String
        Dim transParam As IGeoTransformation
        Dim transDirection As Integer

        'optional elements
        Dim layerNameField As String
        Dim layerTransparency As Integer

        'elevation data parameters
        Dim layerZFrom As String
        Dim layerZValue As String
        Dim constZValue As Double
        Dim layerZUnits As String

        'KML layer options
        Dim settingAltitude As String
        Dim bExtrude As Boolean
        Dim bLabel As Boolean
        Dim labelSymbol As String

        'KML layer default style for labels
        Dim labelScale As Double


        'Style dictionary to be used in the KML file
        Dim styleDictionary As Dictionary(Of String, String)

    End Structure

End Module
End Namespace
