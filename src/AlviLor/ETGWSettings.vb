' Runs an ArcMap command that opens the options form modally. The constructor fills the command
' texts from resource entries. OnCreate stores the hook and enables the command only when the hook
' is an IMxApplication. OnClick builds a fresh etgw_settings form on every click, places it, shows
' it and disposes it. The shared COM functions file and remove the class key in ArcMap's command
' category.
Option Explicit On

Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports GeoTools

Namespace AlviLor

''' <summary>
''' Implements the Options command.
''' </summary>
<ComClass(ETGWSettings.ClassId, ETGWSettings.InterfaceId, ETGWSettings.EventsId), _
 ProgId("VelriVan.ETGWSettings")> _
Public NotInheritable Class ETGWSettings
    Inherits BaseCommand

#Region "COM GUIDs"
    Public Const ClassId As String = "365D7217-8802-4bdf-985A-59EDF76295AE"
    Public Const InterfaceId As String = "FAA48E7D-1560-41ea-B61A-A838916A91C2"
    Public Const EventsId As String = "BF28E768-37A1-4aeb-8BE2-2763EDA82868"
#End Region

#Region "COM Registration Function(s)"
    <ComRegisterFunction(), ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        Dim id As String = String.Format(EmbeddedResources.GetString(1), registerType.GUID)
        ' The key must match the one built in UnregisterFunction, and both format resource entry 1
        ' with the type GUID.
        MxCommands.Register(id)
    End Sub

    <ComUnregisterFunction(), ComVisible(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        Dim id As String = String.Format(EmbeddedResources.GetString(1), registerType.GUID)
        MxCommands.Unregister(id)
    End Sub
#End Region

#Region "Standard Commands Ivars"
    Private m_application As IApplication
#End Region

    Public Sub New()
        MyBase.New()
        m_category = EmbeddedResources.GetString(214)
        m_caption = EmbeddedResources.GetString(1630)
        m_message = EmbeddedResources.GetString(1647)
        m_toolTip = EmbeddedResources.GetString(1647)
        m_name = EmbeddedResources.GetString(1692)
    End Sub
    Public Overrides Sub OnCreate(ByVal hook As Object)
        ' With no hook the method returns before m_application or m_enabled is touched.
        If (hook Is Nothing) Then Exit Sub
        m_application = CType(hook, IApplication)
        If TypeOf hook Is IMxApplication Then
            m_enabled = True
        Else
            m_enabled = False
        End If
    End Sub
    Public Overrides Sub OnClick()
        Dim left, top As Integer
        Dim frm As New etgw_settings
        ' Not binds tighter than And, and And evaluates both sides. A form just created with New
        ' is never Nothing, so the test fails only if the form disposed itself while being
        ' constructed.
        If Not frm Is Nothing And frm.IsDisposed = False Then
            ' GetFormXY signals by its return value whether left and top were filled. When it
            ' returns False the form keeps its default position.
            If GeoHelpers.GetFormXY(left, top, frm.Width, frm.Height) Then
                frm.Left = left : frm.Top = top
            End If
            Dim result As DialogResult = frm.ShowDialog()
            ' A form shown with ShowDialog is hidden, not disposed, when it closes, so it is
            ' released here explicitly after each click.
            frm.Dispose()
        End If
    End Sub
End Class
End Namespace
