Namespace GeoTools
''' <summary>
''' The licensee and the licence flag, read from the licence key (RegistryNative.DefaultPath under
''' HKEY_CURRENT_USER). Nothing is written.
''' </summary>
Module LicenseStore

    Private m_licenseTo As String = ""
    Private m_licenseFlag As Boolean

    ''' <summary>Loads the licensee and the flag; "" and False when the key or value is absent.</summary>
    Public Sub GetAPISetting()
        Dim values As Dictionary(Of String, String) = RegistryNative.ReadValues()
        m_licenseTo = ""
        values.TryGetValue("LicenseTo", m_licenseTo)
        If m_licenseTo Is Nothing Then m_licenseTo = ""
        m_licenseFlag = RegistryNative.NumberOf(values, "LicenseFlag") <> 0
    End Sub

    ''' <summary>The licensee loaded by GetAPISetting, "" if none.</summary>
    Public Function GetAPILicenseTo() As String
        Return m_licenseTo
    End Function

    ''' <summary>The licence flag loaded by GetAPISetting.</summary>
    Public Function GetAPILicenseFlag() As Boolean
        Return m_licenseFlag
    End Function

End Module
End Namespace
