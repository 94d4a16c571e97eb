Imports System.IO

Namespace GeoTools
Module StreamHelper

    ''' <summary>
    ''' Reads the stream to its end. Nothing (the resource is absent) gives Nothing, so the caller's
    ''' type initializer does not fail.
    ''' </summary>
    Public Function ReadAllBytes(ByVal stream As Stream) As Byte()
        If stream Is Nothing Then Return Nothing
        Using buffer As New MemoryStream()
            stream.CopyTo(buffer)
            Return buffer.ToArray()
        End Using
    End Function

End Module
End Namespace
