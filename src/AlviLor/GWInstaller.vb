' Registers this assembly for COM when setup runs and unregisters it on removal, and in both cases
' also runs an external registration tool against the assembly's file. Install and Uninstall
' follow the same steps: call the base installer, register or unregister through
' RegistrationServices, pick the tool from GeoHelpers.esriVersion, build arguments from embedded
' resource strings, the ESRIcode prefix and the assembly location, then start the tool and wait
' for it to exit.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Configuration.Install
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports GeoTools

Namespace AlviLor
<RunInstaller(True)> Public Class GWInstaller
    Inherits Installer

	Public Overrides Sub Install(ByVal stateSaver As System.Collections.IDictionary)
		MyBase.Install(stateSaver)

		Dim myRegistrationServices As New RegistrationServices
		' SetCodeBase writes the assembly's file path into the COM registration, so clients can
		' load it from wherever it was installed.
		myRegistrationServices.RegisterAssembly(Me.GetType.Assembly, AssemblyRegistrationFlags.SetCodeBase)

		Dim installationLocation As String
		Dim registrationTool As String
		Dim Esricode As String

        Dim EsriVersion As String = GeoHelpers.esriVersion()
		' Left keeps at most four characters, so a shorter code is used whole.
		Esricode = Left(GeoHelpers.ESRIcode(), 4)

        ' A version equal to this resource string selects a fixed tool path; any other version
        ' text becomes the prefix of the tool path.
        If EsriVersion = EmbeddedResources.GetString(54551) Then
            registrationTool = EmbeddedResources.GetString(125871)
        Else
            registrationTool = EsriVersion + EmbeddedResources.GetString(125982)

        End If
        installationLocation = Me.GetType.Assembly.Location
        Dim argument As String = installationLocation
        ' The pieces are joined in a fixed order: resource, code prefix, resource, assembly path,
        ' resource.
        Dim myArguments As String = EmbeddedResources.GetString(126019) + Esricode + EmbeddedResources.GetString(126048) + argument + EmbeddedResources.GetString(48671)
        Using Process As System.Diagnostics.Process = System.Diagnostics.Process.Start(registrationTool, myArguments)
            ' Blocks until the tool exits, so this install step does not finish before the
            ' external registration has run.
            Process.WaitForExit()
        End Using

	End Sub

	Public Overrides Sub Uninstall(ByVal savedState As System.Collections.IDictionary)
		MyBase.Uninstall(savedState)

		Dim myRegistrationServices As New RegistrationServices

		' Removes the registration that RegisterAssembly wrote in Install.
		Dim isSuccessful As Boolean = myRegistrationServices.UnregisterAssembly(Me.GetType.Assembly)

		Dim installationLocation As String
		Dim registrationTool As String
		Dim myArguments As String
		Dim Esricode As String

        Dim EsriVersion As String = GeoHelpers.esriVersion()
		Esricode = Left(GeoHelpers.ESRIcode(), 4)

        If EsriVersion = EmbeddedResources.GetString(54551) Then
            registrationTool = EmbeddedResources.GetString(125871)
        Else
            registrationTool = EsriVersion + EmbeddedResources.GetString(125982)

        End If
		installationLocation = Me.GetType.Assembly.Location
		Dim argument As String = installationLocation
        ' Matches the Install arguments except for the middle resource string.
        myArguments = EmbeddedResources.GetString(126019) + Esricode + EmbeddedResources.GetString(126059) + argument + EmbeddedResources.GetString(48671)
		Using Process As System.Diagnostics.Process = System.Diagnostics.Process.Start(registrationTool, myArguments)
			Process.WaitForExit()
		End Using
    End Sub

#Region "Component Designer generated code "
    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()
    End Sub

    'Installer overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Contained components are released only on explicit disposal, not during
            ' finalization.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  Do not modify it
    'using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub
#End Region

End Class
End Namespace
