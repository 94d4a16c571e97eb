Imports System.IO

Namespace AlviLor
''' <summary>
''' Shows the run log that InputDialogs.ShowMessage writes; empty when there is none yet.
''' </summary>
Public Class ETGWViewlogFR

    Private Sub ETGWViewlogFR_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If File.Exists(GeoTools.InputDialogs.LogPath) Then txtLog.Text = File.ReadAllText(GeoTools.InputDialogs.LogPath)
    End Sub
End Class
End Namespace
