Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.SystemUI
Imports AlviLor
Imports GeoTools
Imports Xunit

''' <summary>
''' The wizards' rules, the main window opening each wizard with its mode, the menu's items and the
''' licence forms. Forms are built (and shown non-modally where needed) under Xvfb; no test waits on a
''' modal dialog.
''' </summary>
<Collection("Forms")>
Public Class FormsTests
    Implements IDisposable

    ''' <summary>
    ''' A Windows Forms timer ticks on the UI thread, so it still fires inside the message loop that
    ''' a blocking ShowDialog runs, which lets the constructor's handler close a stuck modal form.
    ''' </summary>
    Private ReadOnly m_guard As New Timer With {.Interval = 2000}
    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test writes its shapefiles in a folder of
    ''' its own and never meets another test's files.
    ''' </summary>
    Private ReadOnly m_folder As String = Path.Combine(Path.GetTempPath(), "formstests_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(m_folder)
        Dim app As New ESRI.ArcGIS.ArcMap.Application()
        Dim map As IMap = CType(app.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument).FocusMap
        ' These four layers are added in this order, one for each geometry type. The tests below
        ' count on exactly this set: the ET4 wizard lists 4, and the Point-mode wizard lists only
        ' "points".
        map.AddLayer(NewLayer("polygons", esriGeometryType.esriGeometryPolygon))
        map.AddLayer(NewLayer("polylines", esriGeometryType.esriGeometryPolyline))
        map.AddLayer(NewLayer("points", esriGeometryType.esriGeometryPoint))
        map.AddLayer(NewLayer("multipoints", esriGeometryType.esriGeometryMultipoint))
        ' The wizards built in these tests fill their layer lists from this application's map, so
        ' it has to be set before any wizard is constructed.
        AppState.MxApplication = app
        ' Closes any dialog that a broken rule opens modally, so the test fails instead of waiting.
        AddHandler m_guard.Tick, Sub() Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal).ToList().ForEach(Sub(f) f.Close())
        ' The timer starts last, once the map is ready, and keeps running for the whole test.
        m_guard.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Disposing stops the timer, so one test's guard does not keep ticking into the next test
        ' of the "Forms" collection.
        m_guard.Dispose()
    End Sub

    ' A feature layer over an empty shapefile of the given geometry type.
    Private Function NewLayer(ByVal name As String, ByVal geometryType As esriGeometryType) As ILayer
        ' With bZ and bM False and no field specs, each class is plain 2D and has only FID and
        ' Shape.
        Return New FeatureLayer With {.Name = name, .FeatureClass = NewShapefile(m_folder, name, geometryType, False, False)}
    End Function

    Private Shared Function Items(ByVal combo As ComboBox) As String()
        ' Items are compared by their ToString text, so the assertions match layer names, not the
        ' item objects.
        Return combo.Items.Cast(Of Object)().Select(Function(o) o.ToString()).ToArray()
    End Function

    <Fact>
    Public Sub ZMWizardListsOnlyTheLayersOfItsMode()
        Using wizard As New ZMToPlainWizard("转换Point类型")
            ' The caption picks the geometry filter, and of the four layers only "points" passes
            ' it.
            Assert.Equal({"points"}, Items(wizard.cmbLay))
        End Using
    End Sub

    <Fact>
    Public Sub EHWizardListsEveryFeatureLayer()
        Using wizard As New FeaturesToEHPolygonsWizard("ET4")
            ' This wizard takes layers of every geometry type, so all four map layers appear.
            Assert.Equal(4, wizard.cmbLay.Items.Count)
        End Using
    End Sub

    <Fact>
    Public Sub FinishIsOnOnlyWithALayerAndAnOutput()
        Using wizard As New ZMToPlainWizard("转换Polygon类型")
            wizard.cmbLay.SelectedIndex = 0
            ' A layer alone is not enough here, because txtResult is still empty.
            Assert.False(wizard.MainWizard.btnFinish.Enabled)
            wizard.txtResult.Text = Path.Combine(m_folder, "out.shp")
            ' Clearing and then reselecting the layer shows that the button is re-evaluated when
            ' the layer changes, not only when the text changes.
            wizard.cmbLay.SelectedIndex = -1
            Assert.False(wizard.MainWizard.btnFinish.Enabled)
            wizard.cmbLay.SelectedIndex = 0
            Assert.True(wizard.MainWizard.btnFinish.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub ReplacingAnOutputThatCannotBeWrittenStopsFinishWithARedMessage()
        Using wizard As New ZMToPlainWizard("转换Polygon类型")
            wizard.cmbLay.SelectedIndex = 0
            ' What the save dialog leaves when the user agrees to replace an output in a missing folder.
            Dim field As FieldInfo = GetType(ZMToPlainWizard).GetField("loc", BindingFlags.NonPublic Or BindingFlags.Instance)
            Dim loc As New AppState.ClassInfo With {.baseName = "out", .locationPath = Path.Combine(m_folder, "missing"), .locationCategory = "Shapefile", .classReplace = True}
            loc.fullName = Path.Combine(loc.locationPath, "out.shp")
            ' Reflection writes this value into the private field loc in place of the save dialog.
            ' With classReplace True, Finish has to replace out.shp inside a folder that does not
            ' exist.
            field.SetValue(wizard, loc)
            wizard.txtResult.Text = loc.fullName
            ' Toggling the selection re-runs the Finish check against the injected output, which
            ' enables the button.
            wizard.cmbLay.SelectedIndex = -1
            wizard.cmbLay.SelectedIndex = 0
            ' PerformClick does nothing when the button cannot be selected, and a button on a form
            ' that is not shown cannot be, so the wizard is shown non-modally first.
            wizard.Show()
            wizard.MainWizard.btnFinish.PerformClick()
            Assert.Contains(loc.fullName, wizard.MainWizard.labDescription.Text)
            Assert.Equal(System.Drawing.Color.Red, wizard.MainWizard.labDescription.ForeColor)
            ' After the failed replace, the output box is expected to be empty.
            Assert.Equal("", wizard.txtResult.Text)
        End Using
    End Sub

    <Fact>
    Public Sub MainWindowOpensEachWizardWithItsMode()
        Using main As New AlternativeForm()
            Dim captions() As String = {"转换Polygon类型", "转换Polyline类型", "转换Point类型", "转换Multipoint类型"}
            ' Indexes 0 to 3 map to the four ZM-to-plain modes, in the caption order above.
            For i As Integer = 0 To 3
                Using wizard As Form = main.CreateWizard(i)
                    Assert.IsType(Of ZMToPlainWizard)(wizard)
                    Assert.Equal(captions(i), wizard.Text)
                End Using
            Next
            ' Only the "ET4" mode shows the dissolve options; the fix-geometry mode hides them.
            For Each entry In {(4, True), (5, False)}
                Using wizard = CType(main.CreateWizard(entry.Item1), FeaturesToEHPolygonsWizard)
                    ' Control.Visible reports False for every control on a form that has not been
                    ' shown, so the form is shown before the group is checked.
                    wizard.Show()
                    Assert.Equal(entry.Item2, wizard.OrientationGroup.Visible)
                End Using
            Next
        End Using
    End Sub

    <Fact>
    Public Sub MenuItemsResolveToCommandClasses()
        Dim menu As IMenuDef = New ETGWMenu()
        ' ToDictionary throws on a repeated key or a Nothing key, so every ICommand type in the
        ' assembly must carry its own distinct ProgId for this line to pass.
        Dim commands = GetType(ETGWMenu).Assembly.GetTypes().Where(Function(t) GetType(ICommand).IsAssignableFrom(t)).ToDictionary(Function(t) t.GetCustomAttribute(Of Runtime.InteropServices.ProgIdAttribute)()?.Value, Function(t) t)
        Dim own As Integer = 0
        For i As Integer = 0 To menu.ItemCount - 1
            Dim item As New ItemDef()
            menu.GetItemInfo(i, item)
            ' ESRI's own commands and the setup entry, which names no class here, are not the add-in's.
            If item.ID.StartsWith("ESRI_") OrElse item.ID.EndsWith(".ETGWSetup") Then Continue For
            Assert.True(commands.ContainsKey(item.ID), item.ID)
            own += 1
        Next
        ' Once ESRI's commands and the setup entry are skipped, exactly four menu items must
        ' belong to the add-in.
        Assert.Equal(4, own)
    End Sub

    ' Sets the Options dialog's one option as a user would.
    Private Shared Sub SetWriteRunLog(ByVal value As Boolean)
        Using options As New etgw_settings()
            ' The form is shown so that the checkbox change and the OK click take effect as a
            ' user's would.
            options.Show()
            options.chkWriteLog.Checked = value
            options.btnOK.PerformClick()
        End Using
    End Sub

    <Fact>
    Public Sub LogViewerShowsTheRunLogAndOptionsCanTurnItOff()
        ' A fresh GUID marks the entry, so an older line already in the same log cannot satisfy
        ' the assertion.
        Dim entry As String = Guid.NewGuid().ToString("N")
        ' The third argument True means log only, so no message box opens and the call returns at
        ' once.
        InputDialogs.ShowMessage(entry, "FormsTests", True)
        Using viewer As New ETGWViewlogFR()
            viewer.Show()
            Assert.Contains(entry, viewer.txtLog.Text)
        End Using
        SetWriteRunLog(False)
        Try
            InputDialogs.ShowMessage(entry & "off", "FormsTests", True)
            ' The log file is read directly after logging is turned off, and the suffixed text
            ' must not be in it.
            Assert.DoesNotContain(entry & "off", File.ReadAllText(InputDialogs.LogPath))
        Finally
            ' Logging is switched back on in Finally, so later tests that read the log still find
            ' their own entries even if the assertion fails.
            SetWriteRunLog(True)
        End Try
    End Sub

    <Fact>
    Public Sub LicenceManagerRefusesAKeyAndTheGateStaysShut()
        Using manager As New ETGWLM()
            ' The key is entered before the form is shown and Register is clicked, and the manager
            ' is expected to refuse it.
            manager.txtKey.Text = "ABCD-1234-EFGH-5678"
            manager.Show()
            manager.btnRegister.PerformClick()
            Assert.Equal("The key is not accepted.", manager.lblResult.Text)
        End Using
        Dim request As New ETGWRequest()
        ' The command is created against the shared application from the constructor, and with no
        ' accepted key it must stay disabled.
        request.OnCreate(AppState.MxApplication)
        Assert.False(request.Enabled)
    End Sub

End Class
