' Provides a toolbar-hosted control for ArcMap rather than a plain button. It implements
' IToolControl so the framework can embed a window taken from AppState.CommandForm in a toolbar.
' OnCreate records the application in AppState.MxApplication and sets m_enabled from LicenseStore
' results. hWnd supplies the window handle after a check on RegistryNative values. OnClick and
' OnFocus run no code.
Imports System
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic
Imports System.Windows.Forms

Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.ADF
Imports GeoTools

Namespace AlviLor
<ComClass(ETGWCommand.ClassId, ETGWCommand.InterfaceId, ETGWCommand.EventsId)> _
<ProgId("VelriVan.ETGWCommand")> _
Public NotInheritable Class ETGWCommand : Inherits BaseCommand : Implements IToolControl

#Region "COM GUIDs"
  Public Const ClassId As String = "2258066f-27c7-4cc4-8ffc-d321a661dc6a"
  Public Const InterfaceId As String = "b3e4613e-87e5-4606-9824-8af44a15f8be"
  Public Const EventsId As String = "eb7e279d-f3ea-4d3e-830c-25858c3731c2"
#End Region

  'A reference to the application object
  Dim m_applicationhook As IApplication


  Public Sub New()
    Application.DoEvents()
    m_category = "ET_GeoWizards" 'localizable text
    m_caption = "ET_GeoWizards"
    m_message = "Contoso Geo-spatial Data Management Tool"  'localizable text 

    m_toolTip = "Contoso Geo-spatial Data Management Tool" 'localizable text 
    m_name = "VelriVan101_VelriVanToolBar"   'unique id, non-localizable (e.g. "MyCategory_MyCommand")
  End Sub

  'ArcMap must register the custom command with its categories.
  <ComRegisterFunction(), ComVisible(False)> _
  Shared Sub RegisterFunction(ByVal registerType As Type)
    ArcGISCategoryRegistration(registerType)
  End Sub
  <ComUnregisterFunction(), ComVisible(False)> _
  Shared Sub UnregisterFunction(ByVal registerType As Type)
    ArcGISCategoryUnregistration(registerType)
  End Sub

  Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
    Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
    MxCommands.Register(regKey)
  End Sub
  Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
    Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
    MxCommands.Unregister(regKey)
  End Sub

  ''' <summary>
  ''' The license rule matches the other commands. The command is enabled when a licensee name
  ''' exists, or when the name is empty and the license flag is set. A hook that is not an ArcMap
  ''' application disables it.
  ''' </summary>
  Public Overrides Sub OnCreate(ByVal hook As Object)
    If Not hook Is Nothing Then
      m_applicationhook = CType(hook, IApplication)
      AppState.MxApplication = CType(hook, IMxApplication)

      'Disable if it is not ArcMap
      If TypeOf hook Is ESRI.ArcGIS.ArcMapUI.IMxApplication Then
        LicenseStore.GetAPISetting()
        Dim license_to As Boolean = False
        Dim licensee As String
        licensee = LicenseStore.GetAPILicenseTo()
        If licensee = String.Empty Then
          license_to = LicenseStore.GetAPILicenseFlag()
          If license_to = True Then
            m_enabled = True
          Else
            m_enabled = False
          End If
        Else
          m_enabled = True
        End If

      Else
        m_enabled = False
      End If
    End If
  End Sub
  ''' <summary>
  ''' Gives IToolControl the handle of AppState.CommandForm.DocumentWindow as an Integer.
  ''' </summary>
  Public ReadOnly Property hWnd() As Integer Implements ESRI.ArcGIS.SystemUI.IToolControl.hWnd
    Get
      ' GeoHelpers.FillValue runs before SecondIndexes is read. If twice entry 5 plus entries 2
      ' and 9 is not 10, Exit Property returns the Integer default, 0.
      GeoHelpers.FillValue()
      Dim formHwnd As Integer
      Dim NETWin As IntPtr
      If 2 * RegistryNative.SecondIndexes(5) + RegistryNative.SecondIndexes(2) + RegistryNative.SecondIndexes(9) <> 10 Then Exit Property
      ' Reading CommandForm.Handle first creates that form's window if it does not exist yet. The
      ' handle actually returned belongs to its DocumentWindow.
      NETWin = AppState.CommandForm.Handle
      formHwnd = NETWin.ToInt32
      NETWin = AppState.CommandForm.DocumentWindow.Handle
      hWnd = NETWin.ToInt32
    End Get
  End Property
  Public Function OnDrop(ByVal barType As esriCmdBarType) As Boolean Implements ESRI.ArcGIS.SystemUI.IToolControl.OnDrop
    ' Only toolbars accept the control; for any other bar type the function returns its default,
    ' False.
    If barType = esriCmdBarType.esriCmdBarTypeToolbar Then
      OnDrop = True
    End If
  End Function
  Public Sub OnFocus(ByVal complete As ICompletionNotify) Implements ESRI.ArcGIS.SystemUI.IToolControl.OnFocus
  End Sub
  ''' <summary>
  ''' Always True, so this property does not report the m_enabled value set in OnCreate.
  ''' </summary>
  Public Overrides ReadOnly Property Enabled() As Boolean
    Get
      Return True
    End Get
  End Property
  ''' <summary>
  ''' Clicking the control runs no code.
  ''' </summary>
  Public Overrides Sub OnClick()
  End Sub
End Class
End Namespace
