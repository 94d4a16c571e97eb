Option Explicit On

Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.ArcMapUI
Imports GeoTools

Namespace AlviLor

''' <summary>
''' Summary description for ETGWToolbar.
''' </summary>
<ComClass(ETGWToolbar.ClassId, ETGWToolbar.InterfaceId, ETGWToolbar.EventsId), _
 ProgId("VelriVan.ETGWToolbar")> _
Public NotInheritable Class ETGWToolbar
    Inherits BaseToolbar

#Region "COM GUIDs"
    Public Const ClassId As String = "8d95e2b8-46cc-46a5-91a1-e877cd1535e0"
    Public Const InterfaceId As String = "4f008282-ee7d-4cea-bf5e-633f5ead698d"
    Public Const EventsId As String = "a48a5700-a3b9-4bb4-9fe2-a504d3393434"
#End Region

#Region "COM Registration Function(s)"
    ''' <summary>
    ''' Registers the toolbar in the ArcMap command bars category, not the commands category that
    ''' the command classes use.
    ''' </summary>
    <ComRegisterFunction(), ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        Dim id As String = String.Format(EmbeddedResources.GetString(1), registerType.GUID)
        MxCommandBars.Register(id)
    End Sub

    ''' <summary>
    ''' Uses the same id format as RegisterFunction, so the same command bars entry is removed.
    ''' </summary>
    <ComUnregisterFunction(), ComVisible(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        Dim id As String = String.Format(EmbeddedResources.GetString(1), registerType.GUID)
        MxCommandBars.Unregister(id)
    End Sub
#End Region

    Public Sub New()
        MyBase.New()
        ' Each item is a command ProgID, and the call order sets the toolbar order. BeginGroup
        ' places a separator before the second item only.
        AddItem(EmbeddedResources.GetString(1740))
        BeginGroup()
        AddItem(EmbeddedResources.GetString(1789))

        ' Simply pass the commands ProgID to the add item method to create an instance
        ' of the command and add it to the toolbar.  IMPORTANT: The commands must be
        ' registered with ArcGIS Component Categories which marks them as 
        ' Desktop ArcGIS commands.  This is done automatically if you are using the
        ' commands base class from the ADF to create your command.
    End Sub

    Public Overrides ReadOnly Property Caption() As String
        Get
            ' Uses the same resource as the commands' m_category, so the toolbar title matches the
            ' category they are listed under.
            Return EmbeddedResources.GetString(214)
        End Get
    End Property

    Public Overrides ReadOnly Property Name() As String
        Get
            Return EmbeddedResources.GetString(1717)
        End Get
    End Property
End Class
End Namespace
