' Builds a wizard that converts one feature layer from the focus map into a new output dataset,
' with a variant for polygon, polyline, point or multipoint input picked by the string given to
' the constructor. The constructor fills the layer list and sets captions. Choosing a layer
' reveals the output controls. The browse button fills the shared location object and output box.
' Finish runs the matching WGTEGeneralFR call and shows a result dialog. That same mode string,
' kept in sFrmType, also picks the help topic and the conversion routine, so all of them must use
' identical text.
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.Geometry

Namespace AlviLor
Public Class ZMToPlainWizard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Output location shared between the browse button and Finish; Finish reads its classReplace,
    ''' locationPath, baseName, locationCategory and fullName.
    ''' </summary>
    Dim loc As GeoTools.AppState.ClassInfo
    Dim WGTEGeneralFR As GeoWizardsInterop.WGTEGeneralFRClass
    ''' <summary>
    ''' Mode string from the constructor; only the four exact captions compared below enable a
    ''' conversion.
    ''' </summary>
    Dim sFrmType As String

#Region " Form Code "
    Public Sub New(ByVal sFun As String)
        System.Windows.Forms.Application.DoEvents()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        sFrmType = sFun

        ' The second assignment replaces the new Collection, so only the locator's result is used.
        Dim Array1 As Collection
        Dim x As Integer
        Array1 = New Collection
        Array1 = GeoTools.TinLayerLocator.FeatureLayerByType(sFrmType)

        ' Both a Nothing and an empty result show the same message and end construction before the
        ' list, converter and captions are set.
        If Array1 Is Nothing Then
            Dim ret As Microsoft.VisualBasic.MsgBoxResult
            ret = MsgBox("No valid input layers were found.", MsgBoxStyle.OkOnly, "Input Error")
            Me.Close()
            Exit Sub
        End If

        If Array1.Count = 0 Then
            Dim ret As Microsoft.VisualBasic.MsgBoxResult
            ret = MsgBox("No valid input layers were found.", MsgBoxStyle.OkOnly, "Input Error")
            Me.Close()
            Exit Sub
        End If

        ' VB Collection indexes start at 1, so the loop runs 1 to Count inclusive.
        For x = 1 To Array1.Count
            Me.cmbLay.Items.Add(Array1(x))
        Next x
        WGTEGeneralFR = New GeoWizardsInterop.WGTEGeneralFRClass

        ' Any other mode string leaves the designer captions in place.
        If sFrmType = "转换Polygon类型" Then
            Me.labS0.Text = "转换When checked, feature with M will be exported"
            Me.Text = "转换Polygon类型"
            Me.MainWizard.HelpTitle = "转换Polygon类型"
            Me.DetailPage.HelpText = "请设置转换Polygon类型。"
        ElseIf sFrmType = "转换Polyline类型" Then
            Me.labS0.Text = "转换When checked, feature with M will be exported"
            Me.Text = "转换Polyline类型"
            Me.MainWizard.HelpTitle = "转换Polyline类型"
            Me.DetailPage.HelpText = "请设置转换Polyline类型。"
        ElseIf sFrmType = "转换Point类型" Then
            Me.labS0.Text = "转换When checked, feature with M will be exported"
            Me.Text = "转换Point类型"
            Me.MainWizard.HelpTitle = "转换Point类型"
            Me.DetailPage.HelpText = "请设置转换Point类型。"
        ElseIf sFrmType = "转换Multipoint类型" Then
            Me.labS0.Text = "转换When checked, feature with M will be exported"
            Me.Text = "转换Multipoint类型"
            Me.MainWizard.HelpTitle = " "
            Me.DetailPage.HelpText = "请设置转换Multipoint类型。"
        End If

    End Sub
#End Region

    ''' <summary>
    ''' F1 opens the same topic as the wizard's Help button for each mode; an unknown mode opens
    ''' nothing.
    ''' </summary>
    Private Sub ZMToPlainWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                If sFrmType = "转换Polygon类型" Then
                    GeoTools.HelpLauncher.OpenHTMLHelp(Me.Handle.ToInt32, "ET_ZMToPlainPolywizard")
                ElseIf sFrmType = "转换Polyline类型" Then
                    GeoTools.HelpLauncher.OpenHTMLHelp(Me.Handle.ToInt32, "ET_ZMToPlainPolylinewizard")
                ElseIf sFrmType = "转换Point类型" Then
                    GeoTools.HelpLauncher.OpenHTMLHelp(Me.Handle.ToInt32, "ET_ZMToPlainPointwizard")
                ElseIf sFrmType = "转换Multipoint类型" Then
                    GeoTools.HelpLauncher.OpenHTMLHelp(Me.Handle.ToInt32, "ET_ZMMultiPointwizard")
                End If
            Case Else
        End Select
    End Sub

    Private Sub ET_OpenHTMLHelp() Handles MainWizard.HelpClick
        If sFrmType = "转换Polygon类型" Then
            GeoTools.HelpLauncher.OpenHTMLHelp(Me.Handle.ToInt32, "ET_ZMToPlainPolywizard")
        ElseIf sFrmType = "转换Polyline类型" Then
            GeoTools.HelpLauncher.OpenHTMLHelp(Me.Handle.ToInt32, "ET_ZMToPlainPolylinewizard")
        ElseIf sFrmType = "转换Point类型" Then
            GeoTools.HelpLauncher.OpenHTMLHelp(Me.Handle.ToInt32, "ET_ZMToPlainPointwizard")
        ElseIf sFrmType = "转换Multipoint类型" Then
            GeoTools.HelpLauncher.OpenHTMLHelp(Me.Handle.ToInt32, "ET_ZMMultiPointwizard")
        End If
    End Sub

    ''' <summary>
    ''' Only a Yes answer closes the form; No leaves the wizard open on its current page.
    ''' </summary>
    Private Sub MainWizard_CancelClick() Handles MainWizard.CancelClick
        Dim ret As MsgBoxResult
        ret = MsgBox("Do you want to close the wizard?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Confirm")
        If ret = MsgBoxResult.Yes Then
            Me.Close()
        Else
            Exit Sub
        End If
    End Sub

    Private Sub MainWizard_OnMoveNext(ByVal CurrentPage As ETwizard.WizardPage) Handles MainWizard.OnMoveNext
    End Sub

    ''' <summary>
    ''' Runs the conversion after checking the output name and the registry values, then shows the
    ''' result modally before closing this form and releasing the document and map references.
    ''' </summary>
    Private Sub MainWizard_FinishClick() Handles MainWizard.FinishClick
        Dim bRet As Boolean

        Dim pApp As ESRI.ArcGIS.Framework.IApplication
        Dim pDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
        Dim pMap As ESRI.ArcGIS.Carto.IMap

        pApp = GeoTools.AppState.MxApplication
        pDoc = pApp.Document
        pMap = pDoc.FocusMap

        Dim sTitle As String = Me.Text
        Dim sNta As String
        Dim sInFC As String
        Dim sOutFC As String
        Dim sHiddenField As String
        Dim sReturnFC As String

        ' The input is passed by the text shown in the combo box, not by a layer object.
        sInFC = Me.cmbLay.Text

        ' When classReplace is True and FindConflict returns False, the run stops before any
        ' conversion, and a red message asks for an output that does not exist.
        If loc.classReplace = True Then
            If GeoTools.AppState.FindConflict(loc.locationPath, loc.baseName, loc.locationCategory) = False Then
                Me.MainWizard.labDescription.Text = "The output dataset '" & loc.fullName & "' already exists. Please enter a dataset that does not exist."
                Me.MainWizard.labDescription.ForeColor = System.Drawing.Color.Red
                Me.txtResult.Text = ""
                Exit Sub
            End If
        End If

        ' Read after the conflict check, so it is the name FileDlg last stored in loc.
        sOutFC = loc.fullName
        sReturnFC = String.Empty

        ' "#" is passed to every conversion routine as its fourth argument, and sHiddenField is
        ' passed as an empty string.
        sNta = "#"

        Dim frmShowResult As GeoTools.ResultDialog
        frmShowResult = New GeoTools.ResultDialog

        frmShowResult.Text = sTitle

        GeoTools.InputDialogs.ShowMessage("WizardStart", sTitle, True)

        ' Adds the FirstIndexes entries at 5 and 8 twice and those at 2 and 9 once. Any total
        ' other than 28 shows the license message and ends the run before a conversion starts.
        If 2 * GeoTools.RegistryNative.FirstIndexes(5) + GeoTools.RegistryNative.FirstIndexes(2) + GeoTools.RegistryNative.FirstIndexes(9) + 2 * GeoTools.RegistryNative.FirstIndexes(8) <> 28 Then
            GeoTools.GeoHelpers.ShowLicenseMessage(sTitle)
            GeoTools.InputDialogs.ShowMessage("WizardSuccess", sTitle, True)
            Exit Sub
        End If

        sHiddenField = ""

        ' If sFrmType matches none of the four modes, no routine runs and bRet keeps its default
        ' False. The dialog then reports "The wizard did not complete successfully."
        If sFrmType = "转换Polygon类型" Then
            bRet = WGTEGeneralFR.ET_PolygonZMToPointRun(sInFC, sOutFC, sHiddenField, sNta, pMap, sReturnFC)
        ElseIf sFrmType = "转换Polyline类型" Then
            bRet = WGTEGeneralFR.ET_PolylineZMToPointRun(sInFC, sOutFC, sHiddenField, sNta, pMap, sReturnFC)
        ElseIf sFrmType = "转换Point类型" Then
            bRet = WGTEGeneralFR.ET_PointZMToPointRun(sInFC, sOutFC, sHiddenField, sNta, pMap, sReturnFC)
        ElseIf sFrmType = "转换Multipoint类型" Then
            bRet = WGTEGeneralFR.ET_ZMshapeToShapeRun(sInFC, sOutFC, sHiddenField, sNta, pMap, sReturnFC)
        End If

        If bRet = True Then
            frmShowResult.lblTitle.Text = "The wizard completed successfully."
            GeoTools.InputDialogs.ShowMessage("WizardSuccess", sTitle, True)
            GeoTools.InputDialogs.ShowMessage("WizardEnd", "", False)
        Else
            ' A non-empty sReturnFC after a failed run is shown as the dialog title instead of the
            ' generic failure text.
            If sReturnFC = String.Empty Then
                frmShowResult.lblTitle.Text = "The wizard did not complete successfully."
            Else
                frmShowResult.lblTitle.Text = sReturnFC
            End If

            GeoTools.InputDialogs.ShowMessage("WizardFailure", sTitle, True)
            GeoTools.InputDialogs.ShowMessage("WizardEnd", "", False)
        End If

        ' Places the result dialog at this form's top-left corner and gives it the same owner.
        frmShowResult.StartPosition = FormStartPosition.Manual
        frmShowResult.Left = Me.Left
        frmShowResult.Top = Me.Top
        frmShowResult.Owner = Me.Owner

        ' ShowDialog blocks, so this form closes and the COM objects are released only after the
        ' user dismisses the result.
        frmShowResult.ShowDialog()
        Me.Close()
        Me.Finalize()
        Dim oComObject As Object
        oComObject = pDoc
        GeoTools.GeoHelpers.ET_ReleaseCOMObject(oComObject)
        oComObject = pMap
        GeoTools.GeoHelpers.ET_ReleaseCOMObject(oComObject)

    End Sub

    ''' <summary>
    ''' Selecting a layer is what makes the output label, box and browse button visible.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        Me.labS1.Visible = True
        Me.txtResult.Visible = True
        Me.cmdResultShape.Visible = True
        chk_Finish()
    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        ' Stops browsing until a layer is chosen, since the output depends on the input.
        If Me.cmbLay.SelectedIndex < 0 Then
            Dim ret As MsgBoxResult
            ret = MsgBox("Please select input feature first.", MsgBoxStyle.OkOnly, "Error")
            Exit Sub
        End If

        Dim sThisFileName As String = "D"

        ' On a cancelled or failed dialog the output box is cleared, which turns Finish off again
        ' through chk_Finish.
        If GeoTools.AppState.FileDlg(sThisFileName, loc, Me) = True Then
            Me.txtResult.Text = loc.fullName
        Else
            Me.txtResult.Text = System.String.Empty
        End If

        chk_Finish()
    End Sub

    ''' <summary>
    ''' Finish is enabled only when a layer is selected and the output box is non-empty. For
    ''' example, selecting a layer with no output chosen leaves it off.
    ''' </summary>
    Private Sub chk_Finish()
        If Me.cmbLay.SelectedIndex < 0 Then
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        If Me.txtResult.Text = System.String.Empty Then
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        Me.MainWizard.CurrentPage.FinishEnabled = True

    End Sub
End Class
End Namespace
