Imports Microsoft.Win32
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Framework

Namespace GeoTools
Partial Module GeoHelpers

    ''' <summary>
    ''' Puts the top-left corner of ArcMap's main window into iLeft and iTop, through GetWindowRect
    ''' on IApplication.hWnd. The form size is not needed for that corner. False, with iLeft and
    ''' iTop unchanged, when there is no application or window, or the call fails.
    ''' </summary>
    Public Function GetFormXY(ByRef iLeft As Integer, ByRef iTop As Integer, ByVal iWidth As Integer, ByVal iHeight As Integer) As Boolean
        Try
            Dim pApp As IApplication = CType(AppState.MxApplication, IApplication)
            If pApp Is Nothing OrElse pApp.hWnd = 0 Then Return False
            Dim rect As NetworkData.RECT
            If GetWindowRect(pApp.hWnd, rect) = 0 Then Return False
            iLeft = rect.Left
            iTop = rect.Top
            Return True
        Catch ex As Exception
            ' No user32 under Mono.
            Return False
        End Try
    End Function

    ''' <summary>The application's editor extension, Nothing when there is no application.</summary>
    Public Function GetActiveEditor() As IEditor
        Dim pApp As IApplication = CType(AppState.MxApplication, IApplication)
        If pApp Is Nothing Then Return Nothing
        Return TryCast(pApp.FindExtensionByName("ESRI Object Editor"), IEditor)
    End Function

    ''' <summary>
    ''' The default web browser: the program registered for http on Windows, the BROWSER
    ''' environment variable elsewhere, "" when there is none.
    ''' </summary>
    Public Function GetBrowser() As String
        If Environment.OSVersion.Platform <> PlatformID.Win32NT Then
            Return If(Environment.GetEnvironmentVariable("BROWSER"), "")
        End If
        Dim sCommand As String = TryCast(Registry.GetValue("HKEY_CLASSES_ROOT\http\shell\open\command", "", ""), String)
        If String.IsNullOrEmpty(sCommand) Then Return ""
        ' The command reads like "C:\path\browser.exe" -- "%1": keep the program only.
        If sCommand.StartsWith("""") Then Return sCommand.Substring(1, sCommand.IndexOf(""""c, 1) - 1)
        Return sCommand.Split(" "c)(0)
    End Function

    ''' <summary>
    ''' The folder of the installed ArcGIS, ending in a separator, so the installer can put the
    ''' path of a program below it; "" when ArcGIS is not installed.
    ''' </summary>
    Public Function esriVersion() As String
        Dim sFolder As String = EsriSetting("InstallDir")
        If sFolder <> "" AndAlso Not sFolder.EndsWith("\") Then sFolder &= "\"
        Return sFolder
    End Function

    ''' <summary>The installed ArcGIS version (e.g. "10.8.1"); "" when ArcGIS is not installed.</summary>
    Public Function ESRIcode() As String
        Return EsriSetting("RealVersion")
    End Function

    ''' <summary>A value of ArcGIS's own registry key, "" when absent.</summary>
    Private Function EsriSetting(ByVal sName As String) As String
        Try
            Return If(TryCast(Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\ESRI\ArcGIS", sName, ""), String), "")
        Catch ex As Exception
            Return ""
        End Try
    End Function

End Module
End Namespace
