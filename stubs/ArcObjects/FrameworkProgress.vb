' Stand-in for ESRI ArcObjects (ESRI.ArcGIS.esriSystem): the progressor and extension members that the
' host side of the stand-in needs, not ArcObjects itself.
Namespace ESRI.ArcGIS.esriSystem

    Partial Public Interface IStepProgressor
        Property MinRange As Integer
        Property MaxRange As Integer
        Property StepValue As Integer
        Property Position As Integer
        Sub Show()
        Sub Hide()
    End Interface

    Public Interface IExtension
        ReadOnly Property Name As String
    End Interface

End Namespace
