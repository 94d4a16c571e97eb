Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework

Namespace AlviLor
Public Class frmETGWCommand

    Dim mapp As IApplication
    Dim mdoc As IMxDocument

    WriteOnly Property Doc() As IMxDocument
        Set(ByVal value As IMxDocument)
            mdoc = value
        End Set
    End Property

    WriteOnly Property Application() As IApplication
        Set(ByVal value As IApplication)
            mapp = value
        End Set
    End Property

    ''' <summary>
    ''' The control the toolbar embeds: the panel, whose click opens AlternativeForm.
    ''' </summary>
    Public ReadOnly Property DocumentWindow() As System.Windows.Forms.Control
        Get
            Return EtgwPanel
        End Get
    End Property

    ''' <summary>
    ''' Unlike the panel, this path skips the edit-state check and the error message.
    ''' </summary>
    Private Sub RunButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RunButton.Click

        Dim wizard As New GeoTools.AlternativeForm
        If Not (Not wizard Is Nothing And Not wizard.Disposing) Then Return
        Dim dr As DialogResult = wizard.ShowDialog()
        wizard.Dispose()

    End Sub

    Private Sub EtgwPanel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EtgwPanel.Click
        Try
            Dim f As GeoTools.AlternativeForm
            Dim edt As ESRI.ArcGIS.Editor.IEditor = GeoTools.GeoHelpers.GetActiveEditor()
            ' While an edit session is open the dialog is not opened; the user is told to save and
            ' stop editing, and the handler exits.
            If edt.EditState = ESRI.ArcGIS.Editor.esriEditState.esriStateEditing Then
                Dim dr As MsgBoxResult = MsgBox("ArcMap is in edit mode. " + vbNewLine _
                                                + "Save your edits and stop the editing session " _
                                                + "before starting VelriVan.")
                Exit Sub
            End If

            f = New GeoTools.AlternativeForm
            If Not f Is Nothing And Not f.Disposing Then
                Dim dr As DialogResult = f.ShowDialog()
                f.Dispose()
            End If
        Catch ex As Exception
            ' Any exception above ends here, including one from a Nothing editor; Err.Description
            ' carries the caught exception's message.
            Dim dr As MsgBoxResult = MsgBox(Err.Description + " ET GeoWizards fails to start")
        End Try
    End Sub
End Class
End Namespace
