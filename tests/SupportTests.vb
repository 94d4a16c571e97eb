Imports System.IO
Imports System.Threading.Tasks
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports AlviLor
Imports GeoTools
Imports Xunit

''' <summary>
''' The support rules the jobs rest on: the layer filter, replacing an output, the log-or-dialog
''' rule and the licence gates staying shut without a key. No test waits on a modal dialog.
''' </summary>
<Collection("Forms")>
Public Class SupportTests

    Private ReadOnly m_folder As String = Path.Combine(Path.GetTempPath(), "supporttests_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(m_folder)
    End Sub

    ' An empty shapefile of the given geometry type in the test folder.
    Private Function NewClass(ByVal name As String, ByVal geometryType As esriGeometryType) As IFeatureClass
        Return NewShapefile(m_folder, name, geometryType, False, False)
    End Function

    <Fact>
    Public Sub MultipointFilterTakesOnlyMultipointLayers()
        Dim app As New ESRI.ArcGIS.ArcMap.Application()
        Dim map As IMap = CType(app.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument).FocusMap
        map.AddLayer(New FeatureLayer With {.Name = "points", .FeatureClass = NewClass("points", esriGeometryType.esriGeometryPoint)})
        map.AddLayer(New FeatureLayer With {.Name = "multipoints", .FeatureClass = NewClass("multipoints", esriGeometryType.esriGeometryMultipoint)})
        AppState.MxApplication = app
        Using wizard As New ZMToPlainWizard("转换Multipoint类型")
            Assert.Equal({"multipoints"}, wizard.cmbLay.Items.Cast(Of Object)().Select(Function(o) o.ToString()).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub ReplacedOutputIsDeletedAndOthersKept()
        NewClass("out", esriGeometryType.esriGeometryPoint)
        NewClass("other", esriGeometryType.esriGeometryPoint)
        Assert.True(AppState.FindConflict(m_folder, "out", "Folder"))
        Assert.False(File.Exists(Path.Combine(m_folder, "out.shp")))
        Assert.True(File.Exists(Path.Combine(m_folder, "other.shp")))
    End Sub

    <Theory>
    <InlineData("WizardStart", "Wizard title", True)>
    <InlineData("Run ended", "", False)>
    Public Sub MessageIsLoggedWithoutDialogWhenLogOnlyOrUntitled(ByVal sText As String, ByVal sTitle As String, ByVal bLogOnly As Boolean)
        Dim sMarked As String = sText & " " & Guid.NewGuid().ToString("N")
        ' A message box would keep the call from returning.
        Assert.True(Task.Run(Function() InputDialogs.ShowMessage(sMarked, sTitle, bLogOnly)).Wait(10000))
        Dim sLast As String = File.ReadAllLines(InputDialogs.LogPath).Last()
        Assert.EndsWith(vbTab & sTitle & vbTab & sMarked, sLast)
    End Sub

    <Fact>
    Public Sub RandomPointsOnALineTakeEachPositionOnceAtThePrecision()
        Dim line As IPointCollection = New Polyline
        line.AddPoint(New Point With {.X = 0, .Y = 0})
        line.AddPoint(New Point With {.X = 10, .Y = 0})
        Dim message As String = ""
        ' One decimal leaves eleven positions, so eleven points take each of them once.
        Dim points = SpatialTools.ET_PolylineRandomPoints(CType(line, IPolyline), 11, message, 1)
        Assert.Equal(Enumerable.Range(0, 11).Select(Function(i) i / 10), points.Keys.OrderBy(Function(d) d))
        Assert.Equal(3.0, points(0.3).X, 6)
    End Sub

    <Fact>
    Public Sub ToolbarControlGivesNoWindowWithoutAKey()
        Assert.Equal(0, New ETGWCommand().hWnd)
    End Sub

    <Fact>
    Public Sub LicenseStoreHasNoLicenseeOrFlagWithoutAKey()
        LicenseStore.GetAPISetting()
        Assert.Equal("", LicenseStore.GetAPILicenseTo())
        Assert.False(LicenseStore.GetAPILicenseFlag())
    End Sub

End Class
