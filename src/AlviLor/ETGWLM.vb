Namespace AlviLor
''' <summary>
''' The licence manager. No key is accepted here: every key entered is refused.
''' </summary>
Public Class ETGWLM

    Private Sub btnApply_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnApply.Click
        lblResult.Text = "The key is not accepted."
    End Sub
End Class
End Namespace
