' Runs an ArcMap command that, once a gate check passes, opens either a request form or a license
' manager dialog, chosen by AppState.IsActive. The constructor uses the same flag to pick the
' caption, message and tooltip from one of two resource entries. OnCreate calls
' RegistryNative.FillValue, then enables the command only when a weighted sum over
' RegistryNative.FirstIndexes equals 28 and the hook is an IMxApplication. The shared COM
' functions file and remove the class key in ArcMap's command category, so the type must be
' registered before ArcMap can list it.
Option Explicit On

Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports GeoTools

Namespace AlviLor

''' <summary>
''' Opens the License Manager to request a new license key or to enter a license key.
''' </summary>
<ComClass(ETGWRequest.ClassId, ETGWRequest.InterfaceId, ETGWRequest.EventsId), _
 ProgId("VelriVan.ETGWRequest")> _
Public NotInheritable Class ETGWRequest
    Inherits BaseCommand

#Region "COM GUIDs"
    Public Const ClassId As String = "207b9e81-3f1a-4238-a7f2-d044055b3a01"
    Public Const InterfaceId As String = "c5d70a1b-0f2e-4872-b028-221598669327"
    Public Const EventsId As String = "ae24b87b-410c-4729-acdc-7c36d2a6fe42"
#End Region

#Region "COM Registration Function(s)"
    <ComRegisterFunction(), ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        Dim id As String = String.Format(EmbeddedResources.GetString(1), registerType.GUID)
        ' The key is resource entry 1 formatted with the type GUID. UnregisterFunction builds it
        ' the same way, so both calls address the same entry.
        MxCommands.Register(id)
    End Sub

    <ComUnregisterFunction(), ComVisible(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        Dim id As String = String.Format(EmbeddedResources.GetString(1), registerType.GUID)
        MxCommands.Unregister(id)
    End Sub
#End Region

#Region "Private ivars"
    ''' <summary>
    ''' This is set in OnCreate only when the gate check passes and the hook is not Nothing.
    ''' </summary>
    Private m_application As IApplication
#End Region

    Public Sub New()
        MyBase.New()

        m_category = EmbeddedResources.GetString(214)
        ' The texts are fixed here at construction, so a later change of AppState.IsActive does
        ' not alter what this instance shows.
        If AppState.IsActive Then
            m_caption = EmbeddedResources.GetString(1517)
            m_message = EmbeddedResources.GetString(1517) ' localizable text 
            m_toolTip = EmbeddedResources.GetString(1517) ' localizable text 
        Else
            m_caption = EmbeddedResources.GetString(1568)
            m_message = EmbeddedResources.GetString(1568) ' localizable text 
            m_toolTip = EmbeddedResources.GetString(1568) ' localizable text 
        End If
        m_name = EmbeddedResources.GetString(1607) ' unique id, non-localizable
    End Sub

    ' A callback that is raised during the application initialization. It can be used to check for a license.
    Public Overrides Sub OnCreate(ByVal hook As Object)
        ' FillValue is called before FirstIndexes is read. When 2*(5) + (2) + (9) + 2*(8) of those
        ' entries is not 28, the command is disabled and returns before the hook is stored or
        ' checked.
        RegistryNative.FillValue()
        If Not (2 * RegistryNative.FirstIndexes(5) + RegistryNative.FirstIndexes(2) + RegistryNative.FirstIndexes(9) + 2 * RegistryNative.FirstIndexes(8) = 28) Then
            m_enabled = False
            Exit Sub
        End If
        ' A null hook leaves m_enabled untouched. CType throws if the hook is not an IApplication,
        ' before the IMxApplication test runs.
        If Not (hook Is Nothing) Then
            m_application = CType(hook, IApplication)

            If TypeOf (hook) Is IMxApplication Then
                m_enabled = True
            Else
                m_enabled = False
            End If
        End If
    End Sub

    Public Overrides Sub OnClick()
        Dim left, top As Integer
        Dim strPath As String = String.Empty
        Dim strLicInfo As String = String.Empty
        ' Any exception from creating or showing either form is swallowed by the empty Catch, so a
        ' failing click shows nothing.
        Try

            If AppState.IsActive Then
                Dim objETGWRequest As GeoWizardsInterop.WGTEGeneralFRClass = New GeoWizardsInterop.WGTEGeneralFRClass
                Dim frm As New WGTRequestFR

                Dim result As DialogResult = frm.ShowDialog()

                If objETGWRequest.IsLicensed(strPath, strLicInfo) = True Then
                    frm.rbEntrykey.Text = EmbeddedResources.GetString(91)
                Else
                    frm.rbEntrykey.Text = EmbeddedResources.GetString(164)
                End If
            Else
                ' The license manager is moved to the coordinates from GetFormXY only when that
                ' call returns True; otherwise it opens at its default position. In either case it
                ' is shown modally.
                Dim frmLM As New ETGWLM
                If GeoHelpers.GetFormXY(left, top, frmLM.Width, frmLM.Height) Then
                    frmLM.Left = left : frmLM.Top = top
                End If
                frmLM.ShowDialog()
            End If
        Catch
        End Try
    End Sub
End Class
End Namespace
