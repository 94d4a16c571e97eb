Namespace GeoTools
Partial Module GeoHelpers

    ''' <summary>
    ''' Fills RegistryNative.SecondIndexes: entry i is the number stored under the value named
    ''' TypeTable(i) of the licence key. Without the key, or where the native calls fail, the
    ''' entries stay 0 and the gates that read them stay shut. Nothing is written.
    ''' </summary>
    Public Sub FillValue()
        Dim values As Dictionary(Of String, String) = RegistryNative.ReadValues()
        For i As Integer = 0 To RegistryNative.SecondIndexes.Length - 1
            RegistryNative.SecondIndexes(i) = RegistryNative.NumberOf(values, RegistryNative.TypeTable(i))
        Next
    End Sub

    ''' <summary>
    ''' Tells the user, in a message box titled sTitle, that the product is not licensed. Adds no
    ''' geoprocessing message. Returns False.
    ''' </summary>
    Public Function ShowLicenseMessage(ByVal sTitle As String) As Boolean
        MessageBox.Show("This product is not licensed.", sTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Return False
    End Function

End Module
End Namespace
