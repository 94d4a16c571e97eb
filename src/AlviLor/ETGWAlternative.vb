' Provides the ArcMap command that opens AlternativeForm, gated by shared RegistryNative values
' and by license settings. OnCreate first loads values through RegistryNative and disables the
' command when their weighted sum is off. It then stores the application in AppState.MxApplication
' and sets m_enabled from LicenseStore results. OnClick refuses to run during an edit session and
' reports any exception in a message box.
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
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.AnalysisTools
Imports GeoTools

Namespace AlviLor
''' <summary>
''' Command that opens AlternativeForm. Its ProgId prefix is VelriVan101, so menus must use
''' exactly that string.
''' </summary>
<ComClass(ETGWAlternative.ClassId, ETGWAlternative.InterfaceId, ETGWAlternative.EventsId)> _
<ProgId("VelriVan101.ETGWAlternative")> _
Public NotInheritable Class ETGWAlternative : Inherits BaseCommand

#Region "COM GUIDs"
  Public Const ClassId As String = "9f5c3fb7-9516-46eb-b470-1c8f5f2efc31"
  Public Const InterfaceId As String = "b08562a2-6ba8-4075-9a83-7604af2ca88a"
  Public Const EventsId As String = "9f4ad5ef-cbcb-43fc-b666-43ad45a89948"
#End Region

  'A reference to the application object
  Dim m_applicationhook As IApplication


  Public Sub New()
    ' DoEvents processes pending window messages before the command's properties are set.
    Application.DoEvents()
    m_category = "ET_GeoWizards"
    m_caption = "Manage Hyperlink Relationship"
    m_message = "Contoso Geo-spatial Data Management Tool"
    m_toolTip = "Contoso Geo-spatial Data Management Tool"
    MyBase.m_name = "ETGW_ManageHLRelation"
    ' The toolbar image comes from the project's ResourceImages resources.
    m_bitmap = ResourceImages.etgw_small
  End Sub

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

  Public Overrides Sub OnCreate(ByVal hook As Object)
    ' FillValue must run before FirstIndexes is read. If twice entry 5 plus entries 2 and 9 plus
    ' twice entry 8 is not 28, the command is disabled. It then returns before the hook is stored,
    ' so this path leaves m_applicationhook and AppState.MxApplication unset.
    RegistryNative.FillValue()
    If 2 * RegistryNative.FirstIndexes(5) + RegistryNative.FirstIndexes(2) + RegistryNative.FirstIndexes(9) + 2 * RegistryNative.FirstIndexes(8) <> 28 Then
      m_enabled = False
      Exit Sub
    End If
    If Not hook Is Nothing Then
      m_applicationhook = CType(hook, IApplication)
      AppState.MxApplication = CType(hook, IMxApplication)

      'Disable if it is not ArcMap
      If TypeOf hook Is ESRI.ArcGIS.ArcMapUI.IMxApplication Then
        ' GetAPISetting runs before the getters are read. A non-empty licensee enables the command
        ' outright; an empty one falls back to the license flag.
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

  Public Overrides Sub OnClick()
    Dim frm As AlternativeForm

    Try
      Dim pEditor As IEditor = GeoHelpers.GetActiveEditor()

      ' The tool is blocked while editing, so the user must stop the edit session first. If
      ' GetActiveEditor returns Nothing, reading EditState throws and the Catch below reports it.
      If pEditor.EditState = esriEditState.esriStateEditing Then
        MsgBox("Close the edit session to run this tool")
        Exit Sub
      End If
      frm = New AlternativeForm
      ' The form is shown modally and disposed after it closes.
      If Not frm Is Nothing And frm.Disposing = False Then
        frm.ShowDialog()
        frm.Dispose()
      End If
    Catch ex As Exception
      Dim retval As MsgBoxResult
      ' Err.Description holds the caught exception's message, which is followed by a fixed suffix.
      retval = MsgBox(Err.Description & " in Contoso Let feature toolbar")
    End Try

  End Sub
End Class
End Namespace
