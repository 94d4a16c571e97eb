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

End Class
End Namespace
