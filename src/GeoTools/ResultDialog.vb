Namespace GeoTools
''' <summary>
''' Shows a wizard's result message in lblTitle.
''' </summary>
Public Class ResultDialog
End Class
End Namespace
