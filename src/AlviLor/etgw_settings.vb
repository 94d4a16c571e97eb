Namespace AlviLor
''' <summary>
''' The Options dialog. Its one option, whether the run log is written, is kept in My.Settings.
''' </summary>
Public Class etgw_settings

    Private Sub etgw_settings_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        chkWriteLog.Checked = My.Settings.WriteRunLog
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        My.Settings.WriteRunLog = chkWriteLog.Checked
        My.Settings.Save()
    End Sub
End Class
End Namespace
