Imports AlviLor

Namespace GeoTools
''' <summary>
''' The main window: lists the wizards and opens the chosen one with its mode.
''' </summary>
Public Class AlternativeForm

    ''' <summary>
    ''' The mode each list entry passes, in list order: the four captions ZMToPlainWizard compares,
    ''' then "ET4" and the fix-geometry expression of FeaturesToEHPolygonsWizard.
    ''' </summary>
    Private ReadOnly m_modes() As String = {"转换Polygon类型", "转换Polyline类型", "转换Point类型", "转换Multipoint类型", "ET4", EmbeddedResources.GetString(72077)}

    ''' <summary>
    ''' Builds the wizard of list entry index with its mode. A wizard that finds no input layer closes
    ''' itself while it is built and comes back disposed.
    ''' </summary>
    Public Function CreateWizard(ByVal index As Integer) As Form
        If index < 4 Then Return New ZMToPlainWizard(m_modes(index))
        Return New FeaturesToEHPolygonsWizard(m_modes(index))
    End Function

    Private Sub btnOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOpen.Click, lstWizards.DoubleClick
        If lstWizards.SelectedIndex < 0 Then Exit Sub
        Dim wizard As Form = CreateWizard(lstWizards.SelectedIndex)
        If Not wizard.IsDisposed Then wizard.ShowDialog(Me)
    End Sub
End Class
End Namespace
