' Defines an ArcMap menu built from command ProgIds. The constructor adds built-in zoom commands
' first. It then adds the toolbar control, the setup and register commands, an optional settings
' command and help, in groups divided by separators. The register functions add the class to the
' ArcMap command-bar category so it can be placed as a menu.
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic

Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports System
Imports GeoTools

Namespace AlviLor
<ComClass(ETGWMenu.ClassId, ETGWMenu.InterfaceId, ETGWMenu.EventsId)> _
<ProgId("VelriVan.ETGWMenu")> _
Public NotInheritable Class ETGWMenu : Inherits BaseMenu
#Region "COM GUIDs"
  Public Const ClassId As String = "560ded33-ec28-4c41-8f4a-28d30d2e789d"
  Public Const InterfaceId As String = "88289926-f52f-4128-902b-dc686257953f"
  Public Const EventsId As String = "cc6f12a6-cbba-4800-b93a-30cea5d34b71"
#End Region

  Public Sub New()
    MyBase.AddItem("ESRI_ArcMapUI.ZoomInFixedCommand")
    MyBase.AddItem("ESRI_ArcMapUI.ZoomOutFixedCommand")
    MyBase.AddItem("ESRI_ArcMapUI.ZoomToLastExtentBackCommand")
    MyBase.BeginGroup()

    ' Each string must match the target class's ProgId exactly, including its VelriVan or
    ' VelriVan101 prefix.
    MyBase.AddItem("VelriVan.ETGWCommand")
    MyBase.BeginGroup()

    MyBase.AddItem("VelriVan101.ETGWSetup")
    MyBase.AddItem("VelriVan.ETGWRegister")
    ' The settings entry is included only when AppState.IsActive is not True at the moment the
    ' menu is built. The constructor does not check the flag again later.
    If Not AppState.IsActive = True Then
      MyBase.AddItem("VelriVan.ETGWSettings")
    End If
    MyBase.BeginGroup()
    MyBase.AddItem("VelriVan.ETGWHelp")

  End Sub

#Region "Menu Registration"
  <ComVisible(False)> _
  <ComRegisterFunction()> _
  Public Shared Sub RegisterFunction(ByVal registerType As Type)
    ArcGISCategoryRegistration(registerType)
  End Sub

  <ComVisible(False)> _
  <ComUnregisterFunction()> _
  Public Shared Sub UnregisterFunction(ByVal registerType As Type)
    ArcGISCategoryUnregistration(registerType)
  End Sub

  Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
    Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
    ' Menus are registered under MxCommandBars, whereas the commands use MxCommands.
    MxCommandBars.Register(regKey)
  End Sub

  Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
    Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
    MxCommandBars.Unregister(regKey)
  End Sub

#End Region

#Region "Optional Override Properties"
  Public Overrides ReadOnly Property Caption() As String
    Get
      Return "ET GeoWizards"
    End Get
  End Property
  Public Overrides ReadOnly Property Name() As String
    Get
      ' This is the menu's internal name, which is separate from its ProgId and caption.
      Return "VelriVanMenu"
    End Get
  End Property
#End Region

End Class
End Namespace
