' Builds a wizard form that runs one conversion on a layer of the active ArcMap map through
' WGTEGeneralFRClass. The mode key sFun, given to the constructor, selects the layer filter, the
' captions, the help topic and which run method Finish calls. The user picks a layer and then an
' output through the save dialog, and checkOKFinish enables Finish only when both are set. Finish
' reads the output class info that the save dialog stored, runs the conversion and reports the
' outcome in a ResultDialog before the wizard closes.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports GeoTools

Namespace AlviLor
Public Class FeaturesToEHPolygonsWizard

#Region "My variables"
    ''' <summary>
    ''' Set by AppState.FileDlg in cmdResultShape_Click. Finish reads its fullName, replacement flag
    ''' and location, so it depends on a successful save dialog having run first.
    ''' </summary>
    Dim m_pOutputFeatureclassName As AppState.ClassInfo
    Dim WGTEGeneralFR As GeoWizardsInterop.WGTEGeneralFRClass
    ''' <summary>
    ''' Mode key compared against "ET4" and resource strings in the constructor, both help handlers
    ''' and Finish. A key that matches no branch keeps the designer captions and opens no help.
    ''' </summary>
    Dim sFun As String
#End Region

#Region " Windows Form Designer generated code "

    Public Sub New(ByVal sFun As String)
        MyBase.New()

        System.Windows.Forms.Application.DoEvents()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.sFun = sFun

        Dim i As Integer, c As New Collection, sWhere As String

        'Fill Combos
        If sFun = "ET4" Then
            ' ET4 and the 72077 mode each have their own layer filter. Every other key, including
            ' unrecognised ones, falls through to the 61911 filter.
            sWhere = EmbeddedResources.GetString(61902)
            c = TinLayerLocator.FeatureLayerByType(sWhere)
        ElseIf sFun = EmbeddedResources.GetString(72077) Then
            sWhere = EmbeddedResources.GetString(61924)
            c = TinLayerLocator.FeatureLayerByType(sWhere)
        Else
            sWhere = EmbeddedResources.GetString(61911)
            c = TinLayerLocator.FeatureLayerByType(sWhere)
        End If

        ' A Nothing result and an empty collection give the same message and close the form.
        If c Is Nothing Then
            MsgBox("No suitable features available in the open ArcMap project.", MsgBoxStyle.OkOnly, "Error")
            Me.Close()
            Exit Sub
        End If

        'Control whether there are layers to select
        If c.Count = 0 Then
            Dim R As MsgBoxResult
            R = MsgBox("No suitable features available in the open ArcMap project.", MsgBoxStyle.OkOnly, "Error")
            Me.Close()
            Exit Sub
        Else
            ' Collection indexes start at 1. Each item is added unchanged, and the combo text
            ' later goes to the run as the layer name.
            For i = 1 To c.Count
                cmbLay.Items.Add(c.Item(i))
            Next i
        End If

        'Create the instance of the class WGTEGeneralFR
        WGTEGeneralFR = New GeoWizardsInterop.WGTEGeneralFRClass

        ' Only ET4 shows the orientation group, because Finish reads those option buttons only in
        ' ET4 mode.
        If sFun = EmbeddedResources.GetString(73049) Then
            Me.OrientationGroup.Visible = False
            Me.Text = EmbeddedResources.GetString(187585)
            Me.MainWizard.HelpTitle = EmbeddedResources.GetString(187642)
            Me.FirstPage.HelpText = EmbeddedResources.GetString(187685)
        ElseIf sFun = EmbeddedResources.GetString(73121) Then
            Me.OrientationGroup.Visible = False
            Me.Text = EmbeddedResources.GetString(188001)
            Me.MainWizard.HelpTitle = EmbeddedResources.GetString(188070)
            Me.FirstPage.HelpText = EmbeddedResources.GetString(188101)

        ElseIf sFun = EmbeddedResources.GetString(73191) Then
            Me.OrientationGroup.Visible = False
            Me.Text = EmbeddedResources.GetString(188395)
            Me.MainWizard.HelpTitle = EmbeddedResources.GetString(188458)
            Me.FirstPage.HelpText = EmbeddedResources.GetString(188491)
        ElseIf sFun = "ET4" Then
            Me.OrientationGroup.Visible = True
            Me.Text = EmbeddedResources.GetString(188813)
            Me.MainWizard.HelpTitle = EmbeddedResources.GetString(188866)
            Me.FirstPage.HelpText = EmbeddedResources.GetString(188905)
        ElseIf sFun = EmbeddedResources.GetString(72077) Then
            Me.OrientationGroup.Visible = False
            Me.Text = EmbeddedResources.GetString(189327)
            Me.MainWizard.HelpTitle = EmbeddedResources.GetString(42443)
            Me.FirstPage.HelpText = EmbeddedResources.GetString(42468)

        End If

    End Sub

#End Region

    'Dialog Box Help
    Private Sub FeaturesToEHPolygonsWizard_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode As Integer = eventArgs.KeyCode

        'Here's shown a Help File associated with the KeyDown Event
        If KeyCode = System.Windows.Forms.Keys.F1 Then
            ' Uses the same mode-to-topic mapping as Wizard1_HelpClick, so a new mode needs an
            ' entry in both.
            If sFun = EmbeddedResources.GetString(73049) Then
                Call HelpLauncher.OpenHTMLHelp(Me.Handle.ToInt32, EmbeddedResources.GetString(187295))
            ElseIf sFun = EmbeddedResources.GetString(73121) Then
                Call HelpLauncher.OpenHTMLHelp(Me.Handle.ToInt32, EmbeddedResources.GetString(187342))
            ElseIf sFun = EmbeddedResources.GetString(73191) Then
                Call HelpLauncher.OpenHTMLHelp(Me.Handle.ToInt32, EmbeddedResources.GetString(187399))
            ElseIf sFun = "ET4" Then
                Call HelpLauncher.OpenHTMLHelp(Me.Handle.ToInt32, EmbeddedResources.GetString(187442))
            ElseIf sFun = EmbeddedResources.GetString(72077) Then
                Call HelpLauncher.OpenHTMLHelp(Me.Handle.ToInt32, EmbeddedResources.GetString(187491))
            End If
        End If
    End Sub

    Private Sub Wizard1_HelpClick() Handles MainWizard.HelpClick
        If sFun = EmbeddedResources.GetString(73049) Then
            Call HelpLauncher.OpenHTMLHelp(Me.Handle.ToInt32, EmbeddedResources.GetString(187295))
        ElseIf sFun = EmbeddedResources.GetString(73121) Then
            Call HelpLauncher.OpenHTMLHelp(Me.Handle.ToInt32, EmbeddedResources.GetString(187342))
        ElseIf sFun = EmbeddedResources.GetString(73191) Then
            Call HelpLauncher.OpenHTMLHelp(Me.Handle.ToInt32, EmbeddedResources.GetString(187399))
        ElseIf sFun = "ET4" Then
            Call HelpLauncher.OpenHTMLHelp(Me.Handle.ToInt32, EmbeddedResources.GetString(187442))
        ElseIf sFun = EmbeddedResources.GetString(72077) Then
            Call HelpLauncher.OpenHTMLHelp(Me.Handle.ToInt32, EmbeddedResources.GetString(187491))
        End If
    End Sub

    Private Sub Wizard1_CancelClick() Handles MainWizard.CancelClick
        Dim R As MsgBoxResult
        ' Only Yes closes. No leaves the chosen layer and output untouched.
        R = MsgBox("Are you sure you want to exit?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Close")
        If R = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub

    Private Sub Wizard1_OnMoveNext(ByVal newPage As ETwizard.WizardPage) Handles MainWizard.OnMoveNext

    End Sub

    Private Sub Wizard1_FinishClick() Handles MainWizard.FinishClick
        Dim ok As Boolean

        Dim pArcApp As IApplication
        ' The map is taken from the document's focus map when Finish is clicked, not when the
        ' wizard opened.
        pArcApp = CType(AppState.MxApplication, IApplication)
        Dim pMxDoc As IMxDocument
        pMxDoc = CType(pArcApp.Document, IMxDocument)
        Dim pMap As IMap
        pMap = pMxDoc.FocusMap

        Dim pTitle As String = Me.Text
        Dim strLayer As String = Me.cmbLay.Text
        Dim outFile As String = m_pOutputFeatureclassName.fullName

        'Callback string
        Dim strCallback As String = String.Empty
        ' strCallback is read after the run as the failure text. If it is still empty, a generic
        ' message is shown instead.
        Dim sVerboseMode As String = EmbeddedResources.GetString(51364)

        ' When the output is marked for replacement, FindConflict must report an existing class at
        ' that location, name and category. Otherwise Finish stops with a red description and
        ' clears the output box, which also keeps Finish from being used again until a new output
        ' is chosen.
        If m_pOutputFeatureclassName.classReplace = True Then
            If Not AppState.FindConflict(m_pOutputFeatureclassName.locationPath, m_pOutputFeatureclassName.baseName, m_pOutputFeatureclassName.locationCategory) Then
                Me.MainWizard.labDescription.Text = "Input Layer: " & m_pOutputFeatureclassName.fullName & " not physically present. Please select another layer."
                Me.MainWizard.labDescription.ForeColor = System.Drawing.Color.Red
                Me.txtResult.Text = ""
                Exit Sub
            End If
        End If

        ' The dissolve choice is passed on by suffixing the mode in sMode; sFun stays as it is for
        ' the help and a later Finish. The three options share one group and option 0 starts
        ' checked, so exactly one branch applies.
        Dim sMode As String = sFun
        If sFun = "ET4" Then
            If Me.OrientationOption0.Checked Then
                sMode = "ET4_1"
            ElseIf Me.OrientationOption1.Checked Then
                sMode = "ET4_2"
            ElseIf Me.OrientationOption2.Checked Then
                sMode = "ET4_3"
            End If
        End If

        ' The result dialog is created before the run so that its title label can be set from the
        ' outcome and it can be shown afterwards.
        Dim frm As New ResultDialog
        frm.Text = pTitle
        Call InputDialogs.ShowMessage(EmbeddedResources.GetString(85004), pTitle, True)

        ' Compares a weighted sum of four RegistryNative.FirstIndexes entries with a fixed total.
        ' Any other sum shows the license message and exits before any conversion runs, and the
        ' result dialog is never shown.
        If 2 * RegistryNative.FirstIndexes(5) + RegistryNative.FirstIndexes(2) + RegistryNative.FirstIndexes(9) + 2 * RegistryNative.FirstIndexes(8) <> 28 Then
            GeoHelpers.ShowLicenseMessage(pTitle)
            Call InputDialogs.ShowMessage(EmbeddedResources.GetString(83470), pTitle, True)
            Exit Sub
        End If

        ' Only the fix-geometry mode uses ET_FixGeometryRun. Every other mode, including the three
        ' ET4 variants, is handed to ET_FeaturesToEHPolygonRun as sMode.
        If sFun = EmbeddedResources.GetString(72077) Then
            ok = WGTEGeneralFR.ET_FixGeometryRun(strLayer, outFile, sVerboseMode, pMap, strCallback)
        Else
            ok = WGTEGeneralFR.ET_FeaturesToEHPolygonRun(strLayer, outFile, EmbeddedResources.GetString(51940), sMode, sVerboseMode, pMap, strCallback)
        End If

        ' Success and failure differ only in the label text and the first message resource. Both
        ' then show the 83379 message with an empty title and False.
        If ok Then
            frm.lblTitle.Text = "There were no problems"
            Call InputDialogs.ShowMessage(EmbeddedResources.GetString(83470), pTitle, True)
            Call InputDialogs.ShowMessage(EmbeddedResources.GetString(83379), "", False)
        Else
            If strCallback = String.Empty Then
                frm.lblTitle.Text = "Problems analyzing input parameters."
            Else
                frm.lblTitle.Text = strCallback
            End If
            Call InputDialogs.ShowMessage(EmbeddedResources.GetString(83364), pTitle, True)
            Call InputDialogs.ShowMessage(EmbeddedResources.GetString(83379), "", False)
        End If
        ' The result dialog opens at the wizard's top-left corner with the same owner. The wizard
        ' closes only after the dialog is dismissed, because ShowDialog is modal.
        frm.StartPosition = FormStartPosition.Manual
        frm.Left = Me.Left
        frm.Top = Me.Top
        frm.Owner = Me.Owner
        frm.ShowDialog()
        Me.Close()
        Me.Finalize()

        ' The document and map COM references are released only after the result dialog has been
        ' dismissed. The early exits above return without reaching these calls.
        Call GeoHelpers.ET_ReleaseCOMObject(pMxDoc)
        Call GeoHelpers.ET_ReleaseCOMObject(pMap)
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        ' Any selection reveals the output controls. checkOKFinish still keeps Finish disabled
        ' until an output is chosen.
        Me.labS1.Visible = True
        Me.txtResult.Visible = True
        Me.cmdResultShape.Visible = True
        checkOKFinish()
    End Sub

    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click
        ' The output dialog is offered only after a layer is chosen. Without one, the user gets a
        ' message and nothing changes.
        If Me.cmbLay.SelectedIndex < 0 Then
            Dim msgResult As MsgBoxResult
            msgResult = MsgBox("Input layer is required.", MsgBoxStyle.OkOnly, EmbeddedResources.GetString(214))
            Exit Sub
        End If

        Dim sSaveText As String = "Save result"
        ' A confirmed dialog shows the chosen full name. A cancelled one empties the box, so
        ' checkOKFinish disables Finish again.
        If AppState.FileDlg(sSaveText, m_pOutputFeatureclassName, Me) Then
            Me.txtResult.Text = m_pOutputFeatureclassName.fullName
        Else
            Me.txtResult.Text = String.Empty
        End If

        checkOKFinish()
    End Sub

    ''' <summary>
    ''' Acts on the wizard's current page. Finish is enabled only when a layer is selected and the
    ''' output box is non-empty, and this method is called after every change to either.
    ''' </summary>
    Private Sub checkOKFinish()
        If Me.cmbLay.SelectedIndex < 0 Then
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        If Me.txtResult.Text = String.Empty Then
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        Else
            Me.MainWizard.CurrentPage.FinishEnabled = True
        End If
    End Sub

End Class
End Namespace
