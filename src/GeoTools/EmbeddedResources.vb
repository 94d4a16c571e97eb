Imports System.IO
Imports System.Reflection

Namespace GeoTools
Friend Class EmbeddedResources

    Friend Shared ReadOnly ResourceBytes As Byte()

    Shared Sub New()
        Dim bytes As Byte() = ResourceBytes
        If bytes IsNot Nothing Then Return
        Dim asm As Assembly = Assembly.GetExecutingAssembly()
        ' The resource name is the assembly name written twice: an assembly named Geo reads the
        ' resource GeoGeo.
        Dim stream As Stream = asm.GetManifestResourceStream(asm.GetName().Name + asm.GetName().Name)
        ResourceBytes = StreamHelper.ReadAllBytes(stream)
    End Sub

    ''' <summary>
    ''' The text stored under the id. No resource blob ships and nothing is decoded, so every id
    ''' gives String.Empty.
    ''' </summary>
    Friend Shared Function GetString(ByVal id As Integer) As String
        Return String.Empty
    End Function

End Class
End Namespace
