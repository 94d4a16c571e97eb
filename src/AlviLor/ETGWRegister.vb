' Provides the ArcMap registration command, whose behaviour depends on AppState.IsActive. The
' constructor picks the caption from that flag. OnCreate runs the same RegistryNative weighted-sum
' check as other commands before it looks at the hook. OnClick either releases a license through
' WGTEGeneralFRClass or shows a RegisterForm positioned by GeoHelpers.GetFormXY.
Imports System
Imports System.Runtime.InteropServices

Imports ESRI.ArcGIS.ADF.CATIDs

Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports System.Windows.Forms
Imports GeoTools

Namespace AlviLor
<ComClass(ETGWRegister.ClassId, ETGWRegister.InterfaceId, ETGWRegister.EventsId)> _
<ProgId("VelriVan.ETGWRegister")> _
Public NotInheritable Class ETGWRegister : Inherits BaseCommand

#Region "COM GUIDs"
  Public Const ClassId As String = "5d8c6a22-cf8e-42b3-8999-f503102f9a7d"
  Public Const InterfaceId As String = "3143caa1-57d9-4620-9622-20e2c2d0fe6e"
  Public Const EventsId As String = "a5acdabb-b7c9-4ee2-a867-5dcee4d25d27"
#End Region

  'A reference to the application object
  Dim m_applicationhook As IApplication


  Public Sub New()
    m_category = "ET_GeoWizards"
    ' IsActive is read only once, when the command is constructed, so the caption does not follow
    ' later changes to the flag.
    If AppState.IsActive = True Then
      m_caption = "Register"
      m_message = "Register"
      m_toolTip = "Register"
    Else
      m_caption = "Registration"
      m_message = "Enter Registration Info"
      m_toolTip = "Enter Registration Info"
    End If
    m_name = "ETGW_Register"
  End Sub

  'ArcMap must register the custom command with its categories.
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
    MxCommands.Register(regKey)
  End Sub
  Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
    Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
    MxCommands.Unregister(regKey)
  End Sub

  Public Overrides Sub OnCreate(ByVal hook As Object)
    RegistryNative.FillValue()
    ' FillValue must run before FirstIndexes is read. If twice entry 5 plus entries 2 and 9 plus
    ' twice entry 8 is not 28, the command is disabled and the hook is never examined.
    If 2 * RegistryNative.FirstIndexes(5) + RegistryNative.FirstIndexes(2) + RegistryNative.FirstIndexes(9) + 2 * RegistryNative.FirstIndexes(8) <> 28 Then
      m_enabled = False
      Exit Sub
    End If
    If hook Is Nothing Then Exit Sub
    m_applicationhook = CType(hook, IApplication)

    'Disable if it is not ArcMap
    If TypeOf hook Is ESRI.ArcGIS.ArcMapUI.IMxApplication Then
      m_enabled = True
    Else
      m_enabled = False
    End If
  End Sub

  Public Overrides Sub OnClick()
    ' Every exception in this block is caught and discarded, so a failure shows the user no
    ' message.
    Try
      Dim FOX As String = String.Empty

      Dim frmx, frmy, frmw, frmh As Integer
      Dim returnval As Boolean
      If AppState.IsActive = True Then
        Dim ETGWETR As New GeoWizardsInterop.WGTEGeneralFRClass
        Dim ret1 As Boolean
        ' A True result from ETFReleaseLicense triggers the reminder message; a False result shows
        ' nothing.
        ret1 = ETGWETR.ETFReleaseLicense()
        If ret1 = True Then
          Dim retval As MsgBoxResult
          retval = MsgBox("License should be checked-in prior to uninstall.")
        End If
      Else
        Dim ETGWETR1 As New RegisterForm()
        frmw = ETGWETR1.Width
        frmh = ETGWETR1.Height
        ' The registration form is moved only when GetFormXY reports success, and it is then shown
        ' modally.
        returnval = GeoHelpers.GetFormXY(frmx, frmy, frmw, frmh)
        If returnval = True Then
          ETGWETR1.Left = frmx
          ETGWETR1.Top = frmy
        End If
        ETGWETR1.ShowDialog()
      End If

    Catch ex As Exception
    End Try
  End Sub

End Class
End Namespace
