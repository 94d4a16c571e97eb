' Runs an ArcMap command that shows the log viewer form. The constructor takes the caption,
' message and tooltip from a single resource entry. OnCreate enables the command only for an
' IMxApplication hook. Each OnClick creates a new ETGWViewlogFR, positions it through
' GeoHelpers.GetFormXY, shows it modally and disposes it afterwards. Registration formats resource
' entry 1 with the class GUID and files it with MxCommands.
Option Explicit On

Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework

Imports ESRI.ArcGIS.ArcMapUI
Imports GeoTools


Namespace AlviLor

''' <summary>
'''  Viewlog class
''' </summary>
<ComClass(ETGWViewlog.ClassId, ETGWViewlog.InterfaceId, ETGWViewlog.EventsId), _
 ProgId("VelriVan.ETGWViewlog")> _
Public NotInheritable Class ETGWViewlog
    Inherits BaseCommand

#Region "COM GUIDs"
    Public Const ClassId As String = "ED1CAC19-15D2-4912-9271-5EEC6B6C2396"
    Public Const InterfaceId As String = "6B1BCD13-FEB9-4176-B4B4-D5641C1DE94D"
    Public Const EventsId As String = "1076D69D-2BCE-4c7c-947C-71DC7C96DE9D"
#End Region

#Region "COM Registration Function(s)"
    <ComRegisterFunction(), ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        Dim id As String = String.Format(EmbeddedResources.GetString(1), registerType.GUID)
        ' The unregister function builds the same formatted key, so installing and removing the
        ' command touch the same category entry.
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
    Public Sub New()
        MyBase.New()
        m_category = EmbeddedResources.GetString(214)
        m_caption = EmbeddedResources.GetString(1832)
        m_message = EmbeddedResources.GetString(1832)
        m_toolTip = EmbeddedResources.GetString(1832)
        m_name = EmbeddedResources.GetString(1859)
    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)
        ' A null hook returns early, so m_application stays Nothing and m_enabled keeps its
        ' earlier value.
        If hook Is Nothing Then Exit Sub
        m_application = CType(hook, IApplication)

        If TypeOf hook Is IMxApplication Then
            m_enabled = True
        Else
            m_enabled = False
        End If
    End Sub

    Public Overrides Sub OnClick()
        Dim left, top As Integer
        Dim frm As New ETGWViewlogFR

        ' Because And evaluates both operands, IsDisposed is read as well. A newly built form
        ' passes unless it disposed itself during construction.
        If Not frm Is Nothing And frm.IsDisposed = False Then
            If GeoHelpers.GetFormXY(left, top, frm.Width, frm.Height) Then
                ' Both coordinates are applied only when GetFormXY returns True.
                frm.Left = left : frm.Top = top
            End If
            Dim result As DialogResult = frm.ShowDialog()
            ' Disposing right after the modal dialog returns frees the form, since closing a
            ' dialog shown with ShowDialog only hides it.
            frm.Dispose()
        End If
    End Sub
#End Region
End Class
End Namespace
