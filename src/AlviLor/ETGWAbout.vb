' Provides an ArcMap command that shows an About dialog with the license status. OnCreate enables
' the command only when the hook is an ArcMap application. OnClick queries a license object and
' fills the AboutForm labels according to AppState.IsActive. It then positions the form through
' GeoHelpers.GetFormXY and shows it modally. The shared register functions add the class to the
' ArcMap command category during COM registration.
Imports System
Imports System.Runtime.InteropServices

Imports ESRI.ArcGIS.ADF.CATIDs

Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.esriSystem
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Framework
Imports GeoTools

Namespace AlviLor
<ComClass(ETGWAbout.ClassId, ETGWAbout.InterfaceId, ETGWAbout.EventsId)> _
<ProgId("VelriVan.ETGWAbout")> _
Public NotInheritable Class ETGWAbout : Inherits BaseCommand

#Region "COM GUIDs"
  Public Const ClassId As String = "ac658b72-0dbd-43cc-9e19-0a49915cfa83"
  Public Const InterfaceId As String = "20b43b78-9aa5-46b1-81d8-331651e945d5"
  Public Const EventsId As String = "12043a94-3017-4c63-a5f7-4c33491d12fa"
#End Region

  'A reference to the application object
  Dim m_applicationhook As IApplication


  Public Sub New()
    Me.m_category = "ET_GeoWizards"
    Me.m_caption = "About ET GeoWizards"
    Me.m_message = "About ET GeoWizards"
    Me.m_toolTip = "About ET GeoWizards"
    Me.m_name = "ETGW_About"
  End Sub

  'ArcMap must register the custom command with its categories.
  <ComVisible(False)> _
  <ComRegisterFunction()> _
  Shared Sub RegisterFunction(ByVal registerType As Type)
    ArcGISCategoryRegistration(registerType)
  End Sub
  <ComVisible(False)> _
  <ComUnregisterFunction()> _
  Shared Sub UnregisterFunction(ByVal registerType As Type)
    ArcGISCategoryUnregistration(registerType)
  End Sub

  Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
    ' Doubled braces are literal in String.Format, so for the class GUID this gives
    ' HKEY_CLASSES_ROOT\CLSID\{guid}.
    Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
    MxCommands.Register(regKey)
  End Sub
  Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
    Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
    MxCommands.Unregister(regKey)
  End Sub

  Public Overrides Sub OnCreate(ByVal hook As Object)
    ' With no hook, the command stores no application and keeps whatever m_enabled value the base
    ' class set.
    If Not hook Is Nothing Then
      m_applicationhook = CType(hook, IApplication)

      'Disable if it is not ArcMap
      If TypeOf hook Is ESRI.ArcGIS.ArcMapUI.IMxApplication Then
        m_enabled = True
      Else
        m_enabled = False
      End If
    End If
  End Sub

  Public Overrides Sub OnClick()
    Dim frmx, frmy, frmw, frmh As Integer
    Dim returnval As Boolean
    Dim Name As New AboutForm
    Dim WizError As String = String.Empty
    Dim ErrDesc As String = String.Empty
    Dim etasgsettings As New GeoWizardsInterop.WGTEGeneralFRClass

    ' IsLicensed is called before the branch because both branches use its outcome: one uses the
    ' Boolean result, the other uses the two strings handed to it.
    Dim returnval1 As Boolean = etasgsettings.IsLicensed(WizError, ErrDesc)

    ' The IsActive flag chooses the layout. When it is set, the extra labels are hidden and only
    ' the license-file status shows. Otherwise the WizError and ErrDesc strings are displayed.
    If AppState.IsActive = True Then
      Name.lblerror.Text = Name.lblerror.Text & "Error connecting to Professional Suite"
      Name.lblcover.Visible = False
      Name.cblic.Visible = False
      Name.lblcont.Visible = False
      If (returnval1 = True) Then
        Name.lblstatus.Text = "License File Found"
      Else
        Name.lblstatus.Text = "License File Not Found"
      End If
    Else
      Name.lblcover.Text = WizError
      Name.cblic.Text = ErrDesc
      Name.lblstatus.Text = "Registry Key found And Professional Suite Active"
      Name.lblcover.Visible = True
      Name.cblic.Visible = True
      Name.lblcont.Visible = True
    End If

    frmw = Name.Width
    frmh = Name.Height
    ' The form is moved to frmx and frmy only when GetFormXY reports success; otherwise it keeps
    ' its default position.
    returnval = GeoHelpers.GetFormXY(frmx, frmy, frmw, frmh)
    If returnval = True Then
      Name.Left = frmx
      Name.Top = frmy
    End If

    Name.ShowDialog()
    ' ShowDialog does not dispose the form when it closes, so it is disposed here.
    Name.Dispose()
  End Sub

End Class
End Namespace
